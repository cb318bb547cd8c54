// Stand-in for Microsoft.Office.Core (Office's shared object model): a document's custom properties and the ribbon
// control size, as the Word add-in's ribbon uses them.
using System.Collections;
using System.Collections.Generic;
using System.Linq;

namespace Microsoft.Office.Core
{
    public enum MsoDocProperties { msoPropertyTypeNumber = 1, msoPropertyTypeBoolean = 2, msoPropertyTypeDate = 3, msoPropertyTypeString = 4, msoPropertyTypeFloat = 5 }

    public enum RibbonControlSize { RibbonControlSizeRegular = 0, RibbonControlSizeLarge = 1 }

    /// <summary>One custom property of a document (File > Properties > Custom).</summary>
    public class DocumentProperty
    {
        private readonly DocumentProperties _owner;
        internal DocumentProperty(DocumentProperties owner, string name, MsoDocProperties type, object value)
        {
            _owner = owner; Name = name; Type = type; Value = value;
        }
        public string Name { get; }
        public MsoDocProperties Type { get; }
        public object Value { get; set; }
        public void Delete() { _owner.Items.Remove(this); }
    }

    /// <summary>A document's custom properties: added by name, found by name, enumerated in order.</summary>
    public class DocumentProperties : IEnumerable
    {
        internal readonly List<DocumentProperty> Items = new List<DocumentProperty>();

        public DocumentProperty this[object index]
        {
            get
            {
                if (index is string name)
                    return Items.FirstOrDefault(p => p.Name == name) ?? throw new System.ArgumentException("No property " + name);
                return Items[System.Convert.ToInt32(index) - 1];
            }
        }

        public int Count => Items.Count;

        /// <summary>Word refuses a second property of the same name; a string property keeps its value as text.</summary>
        public DocumentProperty Add(string Name, bool LinkToContent, object Type = null, object Value = null, object LinkSource = null)
        {
            if (Items.Any(p => p.Name == Name)) throw new System.ArgumentException("A property named " + Name + " exists");
            var type = Type == null ? MsoDocProperties.msoPropertyTypeString : (MsoDocProperties)System.Convert.ToInt32(Type);
            object value = type == MsoDocProperties.msoPropertyTypeString ? System.Convert.ToString(Value, System.Globalization.CultureInfo.InvariantCulture) : Value;
            var property = new DocumentProperty(this, Name, type, value);
            Items.Add(property);
            return property;
        }

        public IEnumerator GetEnumerator() => Items.ToList().GetEnumerator();
    }
}
