// Stand-in for GrapeCity ActiveReports report sections (GrapeCity.ActiveReports.SectionReportModel):
// page header, detail, page footer (and report header/footer) holding the controls, with the
// Format event raised before a section is laid out on a page. Written from the callers in 021_Report.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using GrapeCity.ActiveReports.Document.Section;

namespace GrapeCity.ActiveReports.SectionReportModel
{
    /// <summary>
    /// Imitates the report sections and their control lists with plain in-memory lists: Create
    /// gives page header, page footer and detail their own classes and turns every other section
    /// type into an OtherSection, name lookups ignore case, and adding a control or section sets
    /// its Parent or Report. Enumerating either collection walks a copied array, so changing it
    /// during a loop does not throw. Format runs only when OnFormat is called.
    /// </summary>
    public class Section : Component
    {
        protected Section(SectionType type)
        {
            Type = type;
            Name = type.ToString();
            Controls = new ControlCollection(this);
        }

        public SectionType Type { get; }
        public string Name { get; set; }
        public float Height { get; set; } = 0.25f;
        public bool Visible { get; set; } = true;
        /// <summary>Lets the section shrink to the bottom of its lowest control.</summary>
        public bool CanShrink { get; set; }
        public Color BackColor { get; set; } = Color.Empty;
        public ControlCollection Controls { get; }
        public SectionReport Report { get; internal set; }

        /// <summary>Raised each time the section is laid out, before its controls are drawn.</summary>
        public event EventHandler Format;

        internal void OnFormat() { Format?.Invoke(this, EventArgs.Empty); }

        internal static Section Create(SectionType type)
        {
            switch (type)
            {
                case SectionType.PageHeader: return new PageHeader();
                case SectionType.PageFooter: return new PageFooter();
                case SectionType.Detail: return new Detail();
                default: return new OtherSection(type);
            }
        }

        public override string ToString() { return Name; }
    }

    public class PageHeader : Section { public PageHeader() : base(SectionType.PageHeader) { } }
    public class PageFooter : Section { public PageFooter() : base(SectionType.PageFooter) { } }
    public class Detail : Section { public Detail() : base(SectionType.Detail) { } }
    /// <summary>A report header/footer or group section read from a layout.</summary>
    internal class OtherSection : Section { public OtherSection(SectionType type) : base(type) { } }

    /// <summary>The controls of one section, in drawing order.</summary>
    public class ControlCollection : IEnumerable
    {
        private readonly List<ARControl> _list = new List<ARControl>();
        private readonly Section _owner;

        internal ControlCollection(Section owner) { _owner = owner; }

        public int Count { get { return _list.Count; } }
        public ARControl this[int index] { get { return _list[index]; } }

        /// <summary>The control of that name, or Nothing.</summary>
        public ARControl this[string name]
        {
            get
            {
                foreach (var c in _list) if (string.Equals(c.Name, name, StringComparison.OrdinalIgnoreCase)) return c;
                return null;
            }
        }

        public int Add(ARControl control)
        {
            control.Parent = _owner;
            _list.Add(control);
            return _list.Count - 1;
        }

        public void AddRange(ARControl[] controls) { foreach (var c in controls) Add(c); }

        public void Insert(int index, ARControl control) { control.Parent = _owner; _list.Insert(index, control); }

        public void Remove(ARControl control)
        {
            if (_list.Remove(control)) control.Parent = null;
        }

        public void RemoveAt(int index) { Remove(_list[index]); }
        public bool Contains(ARControl control) { return _list.Contains(control); }
        public int IndexOf(ARControl control) { return _list.IndexOf(control); }

        public void Clear()
        {
            foreach (var c in _list) c.Parent = null;
            _list.Clear();
        }

        internal void Move(ARControl c, bool toFront)
        {
            if (!_list.Remove(c)) return;
            if (toFront) _list.Add(c); else _list.Insert(0, c);
        }

        public IEnumerator GetEnumerator() { return _list.ToArray().GetEnumerator(); }
    }

    /// <summary>The sections of a report, in layout order.</summary>
    public class SectionCollection : IEnumerable
    {
        private readonly List<Section> _list = new List<Section>();
        private readonly SectionReport _report;

        internal SectionCollection(SectionReport report) { _report = report; }

        public int Count { get { return _list.Count; } }
        public Section this[int index] { get { return _list[index]; } }

        public Section this[string name]
        {
            get
            {
                foreach (var s in _list) if (string.Equals(s.Name, name, StringComparison.OrdinalIgnoreCase)) return s;
                return null;
            }
        }

        public Section this[SectionType type]
        {
            get
            {
                foreach (var s in _list) if (s.Type == type) return s;
                return null;
            }
        }

        public void Add(Section section)
        {
            section.Report = _report;
            _list.Add(section);
        }

        internal void Clear() { _list.Clear(); }

        public IEnumerator GetEnumerator() { return _list.ToArray().GetEnumerator(); }
    }
}
