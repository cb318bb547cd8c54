// Stand-in for Microsoft.Office.Tools.Word (the VSTO runtime's Word document wrapper): the add-in's factory, the
// document's host controls and its picture content control, as the Word add-in's ribbon uses them.
using System.Collections.Generic;
using WordDoc = Microsoft.Office.Interop.Word;

namespace Microsoft.Office.Tools.Word
{
    /// <summary>What VSTO hands a Word add-in as Globals.Factory: the ribbon factory and the document wrapper.</summary>
    public class ApplicationFactory
    {
        private readonly Dictionary<WordDoc.Document, Document> _wrappers = new Dictionary<WordDoc.Document, Document>();

        public Ribbon.RibbonFactory GetRibbonFactory() => new Ribbon.RibbonFactory();

        /// <summary>The one wrapper of a Word document.</summary>
        public Document GetVstoObject(WordDoc.Document document)
        {
            if (!_wrappers.TryGetValue(document, out var wrapper)) _wrappers[document] = wrapper = new Document(document);
            return wrapper;
        }
    }

    public class Document
    {
        internal Document(WordDoc.Document inner)
        {
            InnerObject = inner;
            Controls = new ControlCollection();
            inner.BeforeSave += (sender, e) => BeforeSave?.Invoke(this, new SaveEventArgs());
        }
        public WordDoc.Document InnerObject { get; }
        public ControlCollection Controls { get; }

        /// <summary>Raised when Word saves the document.</summary>
        public event SaveEventHandler BeforeSave;
    }

    public class ControlCollection
    {
        private readonly Dictionary<string, object> _byName = new Dictionary<string, object>();

        /// <summary>Wraps a picture content control under a name of its own (VSTO refuses a name twice).</summary>
        public PictureContentControl AddPictureContentControl(WordDoc.ContentControl contentControl, string name)
        {
            if (contentControl.Type != WordDoc.WdContentControlType.wdContentControlPicture) throw new System.ArgumentException("Not a picture content control");
            if (_byName.ContainsKey(name)) throw new System.ArgumentException("A control named " + name + " exists");
            var control = new PictureContentControl(contentControl);
            _byName[name] = control;
            return control;
        }
    }

    public class PictureContentControl
    {
        private readonly WordDoc.ContentControl _inner;
        internal PictureContentControl(WordDoc.ContentControl inner) { _inner = inner; }

        /// <summary>The picture the control shows.</summary>
        public System.Drawing.Image Image
        {
            get => _inner.Picture;
            set => _inner.Picture = value;
        }
    }

    public delegate void SaveEventHandler(object sender, SaveEventArgs e);

    public class SaveEventArgs : System.ComponentModel.CancelEventArgs
    {
        public bool ShowSaveAsDialog { get; set; }
    }
}
