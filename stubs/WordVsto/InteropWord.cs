// Stand-in for Microsoft.Office.Interop.Word (Microsoft Word's object model): the application with its active document and
// selection, the document's content controls and custom properties, as the Word add-in's ribbon uses them. The document
// keeps its body as an ordered list of text and content controls with one insertion point.
using System.Collections;
using System.Collections.Generic;
using System.Linq;

namespace Microsoft.Office.Interop.Word
{
    public enum WdContentControlType
    {
        wdContentControlRichText = 0, wdContentControlText = 1, wdContentControlPicture = 2, wdContentControlComboBox = 3,
        wdContentControlDropdownList = 4, wdContentControlBuildingBlockGallery = 5, wdContentControlDate = 6,
        wdContentControlGroup = 7, wdContentControlCheckBox = 8
    }

    public enum WdContentControlAppearance { wdContentControlBoundingBox = 0, wdContentControlTags = 1, wdContentControlHidden = 2 }

    public enum WdUnits { wdCharacter = 1, wdWord = 2, wdSentence = 3, wdParagraph = 4, wdLine = 5, wdStory = 6 }

    public enum WdMovementType { wdMove = 0, wdExtend = 1 }

    /// <summary>Word with one open document (the one the add-in works on).</summary>
    public class Application
    {
        public Application() { ActiveDocument = new Document(); }
        public Document ActiveDocument { get; }
        public Selection Selection => ActiveDocument.Selection;
    }

    /// <summary>A document: its body (text and content controls, in order), its custom properties and its selection.</summary>
    public class Document
    {
        internal readonly List<object> BodyItems = new List<object>();
        private int _lastId;

        public Document()
        {
            Selection = new Selection(this);
            ContentControls = new ContentControls(this);
        }

        internal Selection Selection { get; }
        public ContentControls ContentControls { get; }
        public Core.DocumentProperties CustomDocumentProperties { get; } = new Core.DocumentProperties();

        /// <summary>The body in document order: each item a String (text, a new line is a paragraph end) or a ContentControl.</summary>
        public IReadOnlyList<object> Body => BodyItems.AsReadOnly();

        internal string NextId() => (++_lastId).ToString();

        internal event System.EventHandler BeforeSave;

        /// <summary>Word's save of the document: first tells the document's handlers (VSTO's BeforeSave); the host then writes the file.</summary>
        public void Save() => BeforeSave?.Invoke(this, System.EventArgs.Empty);
    }

    /// <summary>The insertion point: typing and new controls go there, and it moves past what is put in.</summary>
    public class Selection
    {
        private readonly Document _doc;
        internal int Position;
        internal Selection(Document doc) { _doc = doc; }

        /// <summary>Moves to the end of the unit; wdStory is the whole document.</summary>
        public int EndOf(ref object Unit, ref object Extend)
        {
            if (System.Convert.ToInt32(Unit) == (int)WdUnits.wdStory) Position = _doc.BodyItems.Count;
            return Position;
        }

        public void InsertAfter(string Text) => Insert(Text);

        public void TypeText(string Text) => Insert(Text);

        internal void Insert(object item)
        {
            if (Position > _doc.BodyItems.Count) Position = _doc.BodyItems.Count;
            _doc.BodyItems.Insert(Position, item);
            Position++;
        }
    }

    /// <summary>The document's content controls, in document order.</summary>
    public class ContentControls : IEnumerable
    {
        private readonly Document _doc;
        internal ContentControls(Document doc) { _doc = doc; }

        private IEnumerable<ContentControl> All => _doc.BodyItems.OfType<ContentControl>();

        public int Count => All.Count();

        /// <summary>The control at a 1-based position in the document, as Word's Item.</summary>
        public ContentControl this[object Index] => All.ElementAt(System.Convert.ToInt32(Index) - 1);

        /// <summary>A new, empty control of the type at the selection.</summary>
        public ContentControl Add(WdContentControlType Type = WdContentControlType.wdContentControlRichText, object Range = null)
        {
            var control = new ContentControl(_doc, Type, _doc.NextId());
            _doc.Selection.Insert(control);
            return control;
        }

        public IEnumerator GetEnumerator() => All.ToList().GetEnumerator();
    }

    /// <summary>A content control: its type, tag, title, placeholder text, appearance and (a picture control) its picture.</summary>
    public class ContentControl
    {
        private readonly Document _doc;
        internal ContentControl(Document doc, WdContentControlType type, string id) { _doc = doc; Type = type; ID = id; }

        public string ID { get; }
        public WdContentControlType Type { get; }
        public string Tag { get; set; } = "";
        public string Title { get; set; } = "";
        public WdContentControlAppearance Appearance { get; set; }
        public string PlaceholderText { get; private set; } = "";
        /// <summary>The picture a picture control shows (set through the VSTO wrapper).</summary>
        public System.Drawing.Image Picture { get; set; }

        public void SetPlaceholderText(object BuildingBlock = null, object Range = null, string Text = "") { PlaceholderText = Text; }

        /// <summary>Takes the control out of the document (an empty control holds nothing to keep).</summary>
        public void Delete(bool DeleteContents = false)
        {
            int index = _doc.BodyItems.IndexOf(this);
            if (index < 0) return;
            _doc.BodyItems.RemoveAt(index);
            if (_doc.Selection.Position > index) _doc.Selection.Position--;
        }
    }
}
