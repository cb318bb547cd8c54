// Stand-in for GrapeCity ActiveReports' SectionReport: a report made of sections holding controls.
// Run lays the sections out on pages (page header on top, page footer at the bottom, the detail
// split over as many pages as it needs), raising each section's Format event first, and yields a
// SectionDocument whose pages hold what the controls hold. SaveLayout/LoadLayout write and read the
// layout as XML under an ActiveReportsLayout root. Written from the callers in 021_Report.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Globalization;
using System.IO;
using System.Xml;
using GrapeCity.ActiveReports.Document;
using GrapeCity.ActiveReports.Document.Section;
using GrapeCity.ActiveReports.SectionReportModel;

namespace GrapeCity.ActiveReports
{
    public class SectionReport : Component, ISupportInitialize
    {
        private SectionDocument _document;

        public SectionReport()
        {
            Sections = new SectionCollection(this);
            PageSettings = new PageSettings();
        }

        public string Name { get; set; } = "";
        public SectionCollection Sections { get; }
        public PageSettings PageSettings { get; }
        /// <summary>Width of the layout, in inches.</summary>
        public float PrintWidth { get; set; } = 6.5f;
        public bool MasterReport { get; set; }
        public List<DDCssLib.StyleSheetRule> StyleSheet { get; } = new List<DDCssLib.StyleSheetRule>();

        /// <summary>The document of the last Run (empty before the first).</summary>
        public SectionDocument Document
        {
            get { return _document ?? (_document = new SectionDocument()); }
        }

        public static float CmToInch(float cm) { return cm / 2.54f; }
        public static float InchToCm(float inch) { return inch * 2.54f; }

        public void BeginInit() { }
        public void EndInit() { }

        public void Run() { Run(false); }

        /// <summary>
        /// Run places each section once, in collection order, and takes no data, while the
        /// ActiveReports SectionReport repeats its detail section for each record of its data
        /// source and raises FetchData for each one.
        /// </summary>
        public void Run(bool syncDocument)
        {
            var doc = new SectionDocument { Name = Name };
            new ReportLayout(this, doc).Lay();
            _document = doc;
        }

        #region Layout files

        public void SaveLayout(Stream stream)
        {
            var settings = new XmlWriterSettings { Indent = true, CloseOutput = false };
            using (var w = XmlWriter.Create(stream, settings)) LayoutXml.Write(this, w);
        }

        public void SaveLayout(string fileName)
        {
            using (var fs = File.Create(fileName)) SaveLayout(fs);
        }

        public void SaveLayout(XmlWriter writer) { LayoutXml.Write(this, writer); }

        public void LoadLayout(Stream stream)
        {
            var doc = new XmlDocument { XmlResolver = null };
            doc.Load(stream);
            LayoutXml.Read(this, doc);
        }

        public void LoadLayout(string fileName)
        {
            using (var fs = File.OpenRead(fileName)) LoadLayout(fs);
        }

        public void LoadLayout(XmlReader reader)
        {
            var doc = new XmlDocument { XmlResolver = null };
            doc.Load(reader);
            LayoutXml.Read(this, doc);
        }

        /// <summary>Loads a layout embedded in the assembly of <paramref name="type"/>.</summary>
        public void LoadLayout(Type type, string resourceName)
        {
            using (var s = type.Assembly.GetManifestResourceStream(resourceName))
            {
                if (s == null) throw new FileNotFoundException("Layout resource not found: " + resourceName);
                LoadLayout(s);
            }
        }

        #endregion
    }

    public class PageSettings
    {
        public PageMargins Margins { get; } = new PageMargins();
        public PageOrientation Orientation { get; set; } = PageOrientation.Default;
        /// <summary>Paper size in inches.</summary>
        public float PaperWidth { get; set; } = 8.5f;
        public float PaperHeight { get; set; } = 11f;

        /// <summary>Page size in inches with the orientation applied.</summary>
        internal SizeF PageSize
        {
            get
            {
                float w = PaperWidth > 0 ? PaperWidth : 8.5f, h = PaperHeight > 0 ? PaperHeight : 11f;
                if (Orientation == PageOrientation.Landscape && w < h) return new SizeF(h, w);
                if (Orientation == PageOrientation.Portrait && w > h) return new SizeF(h, w);
                return new SizeF(w, h);
            }
        }
    }

    public class PageMargins
    {
        public float Top { get; set; } = 1f;
        public float Bottom { get; set; } = 1f;
        public float Left { get; set; } = 1f;
        public float Right { get; set; } = 1f;
    }

    /// <summary>Lays the sections of a report out on pages.</summary>
    internal class ReportLayout
    {
        private readonly SectionReport _report;
        private readonly SectionDocument _doc;
        private readonly StyleContext _styles;
        private readonly SizeF _size;
        private readonly PageMargins _m;
        private Section _header, _footer;
        private Page _page;
        private float _y, _limit;

        public ReportLayout(SectionReport report, SectionDocument doc)
        {
            _report = report; _doc = doc;
            _styles = new StyleContext { Report = report };
            _size = report.PageSettings.PageSize;
            _m = report.PageSettings.Margins;
        }

        public void Lay()
        {
            var bands = new List<Section>();
            foreach (Section s in _report.Sections)
            {
                if (s.Type == SectionType.PageHeader) _header = s;
                else if (s.Type == SectionType.PageFooter) _footer = s;
                else bands.Add(s);
            }
            NewPage();
            foreach (var s in bands) PlaceBand(s);
            EndPage();
        }

        private void NewPage()
        {
            _page = new Page(_size.Width, _size.Height);
            _doc.Pages.Add(_page);
            _y = _m.Top;
            _limit = _size.Height - _m.Bottom;
            if (_footer != null)
            {
                _footer.OnFormat();
                if (_footer.Visible) _limit -= _footer.Height;
            }
            if (_header != null)
            {
                _header.OnFormat();
                if (_header.Visible) { Draw(_header, 0f, float.MaxValue, _y); _y += _header.Height; }
            }
        }

        private void EndPage()
        {
            if (_footer != null && _footer.Visible) Draw(_footer, 0f, float.MaxValue, _limit);
        }

        private static float BandHeight(Section s)
        {
            float bottom = 0f;
            foreach (ARControl c in s.Controls)
                if (c.Visible) bottom = Math.Max(bottom, c.Top + c.Height);
            return s.CanShrink ? bottom : Math.Max(s.Height, bottom);
        }

        /// <summary>Places a section, splitting it over pages where it is taller than the room left.</summary>
        private void PlaceBand(Section s)
        {
            s.OnFormat();
            if (!s.Visible) return;
            float height = BandHeight(s);
            float full = _limit - (_m.Top + (_header != null && _header.Visible ? _header.Height : 0f));
            if (height > _limit - _y && height <= full && _y > _m.Top + 0.001f + (_header != null && _header.Visible ? _header.Height : 0f))
            {
                EndPage(); NewPage();
            }
            float start = 0f;
            while (true)
            {
                float room = _limit - _y;
                if (height - start <= room + 0.0001f)
                {
                    Draw(s, start, float.MaxValue, _y);
                    _y += height - start;
                    return;
                }
                float cut = start + room;
                foreach (ARControl c in s.Controls)
                    if (c.Visible && c.Top > start && c.Top < cut && c.Top + c.Height > cut && c.Height <= full)
                        cut = Math.Min(cut, c.Top);
                if (cut <= start + 0.0001f) cut = start + Math.Max(room, 0.01f);
                Draw(s, start, cut, _y);
                start = cut;
                EndPage(); NewPage();
            }
        }

        /// <summary>Draws the controls whose top lies in [from, to) with the band's point "from" at page height y.</summary>
        private void Draw(Section s, float from, float to, float y)
        {
            if (!s.BackColor.IsEmpty && s.BackColor.A > 0)
            {
                float h = Math.Min(BandHeight(s), to) - from;
                _page.Items.Add(new ShapeItem { Bounds = new RectangleF(_m.Left, y, _report.PrintWidth, h), FillColor = s.BackColor });
            }
            foreach (ARControl c in s.Controls)
            {
                if (!c.Visible) continue;
                float top = c.Top;
                if (top < from - 0.0001f || top >= to) continue;
                c.Render(_page, _m.Left, y - from, _styles);
            }
        }
    }

    /// <summary>Writes and reads the report layout XML.</summary>
    internal static class LayoutXml
    {
        private static readonly CultureInfo Inv = CultureInfo.InvariantCulture;

        public static void Write(SectionReport r, XmlWriter w)
        {
            w.WriteStartElement("ActiveReportsLayout");
            w.WriteAttributeString("Version", "1");
            w.WriteAttributeString("PrintWidth", r.PrintWidth.ToString(Inv));
            var ps = r.PageSettings;
            w.WriteStartElement("PageSettings");
            w.WriteAttributeString("Orientation", ps.Orientation.ToString());
            w.WriteAttributeString("PaperWidth", ps.PaperWidth.ToString(Inv));
            w.WriteAttributeString("PaperHeight", ps.PaperHeight.ToString(Inv));
            w.WriteAttributeString("LeftMargin", ps.Margins.Left.ToString(Inv));
            w.WriteAttributeString("RightMargin", ps.Margins.Right.ToString(Inv));
            w.WriteAttributeString("TopMargin", ps.Margins.Top.ToString(Inv));
            w.WriteAttributeString("BottomMargin", ps.Margins.Bottom.ToString(Inv));
            w.WriteEndElement();
            w.WriteStartElement("StyleSheet");
            foreach (var rule in r.StyleSheet)
            {
                w.WriteStartElement("Style");
                w.WriteAttributeString("Name", rule.Name ?? "");
                w.WriteString(rule.CssText ?? "");
                w.WriteEndElement();
            }
            w.WriteEndElement();
            w.WriteStartElement("Sections");
            foreach (Section s in r.Sections)
            {
                w.WriteStartElement("Section");
                w.WriteAttributeString("Type", s.Type.ToString());
                w.WriteAttributeString("Name", s.Name ?? "");
                w.WriteAttributeString("Height", s.Height.ToString(Inv));
                w.WriteAttributeString("Visible", s.Visible.ToString());
                if (!s.BackColor.IsEmpty) w.WriteAttributeString("BackColor", s.BackColor.ToArgb().ToString(Inv));
                foreach (ARControl c in s.Controls) WriteControl(c, w);
                w.WriteEndElement();
            }
            w.WriteEndElement();
            w.WriteEndElement();
            w.Flush();
        }

        private static void Attr(XmlWriter w, string name, float v) { w.WriteAttributeString(name, v.ToString(Inv)); }
        private static void Attr(XmlWriter w, string name, Color c) { if (!c.IsEmpty) w.WriteAttributeString(name, c.ToArgb().ToString(Inv)); }

        private static void WriteControl(ARControl c, XmlWriter w)
        {
            w.WriteStartElement("Control");
            w.WriteAttributeString("Type", c.GetType().Name);
            w.WriteAttributeString("Name", c.Name ?? "");
            w.WriteAttributeString("Visible", c.Visible.ToString());
            if (c.Tag is string tag) w.WriteAttributeString("Tag", tag);
            if (c is Line l)
            {
                Attr(w, "X1", l.X1); Attr(w, "Y1", l.Y1); Attr(w, "X2", l.X2); Attr(w, "Y2", l.Y2);
                Attr(w, "LineColor", l.LineColor); Attr(w, "LineWeight", l.LineWeight);
                w.WriteAttributeString("LineStyle", l.LineStyle.ToString());
            }
            else
            {
                Attr(w, "Left", c.Left); Attr(w, "Top", c.Top); Attr(w, "Width", c.Width); Attr(w, "Height", c.Height);
            }
            switch (c)
            {
                case StyledControl t:
                    w.WriteAttributeString("Style", t.Style ?? "");
                    w.WriteAttributeString("ClassName", t.ClassName ?? "");
                    w.WriteAttributeString("MultiLine", t.MultiLine.ToString());
                    if (t is CheckBox cb) w.WriteAttributeString("Checked", cb.Checked.ToString());
                    w.WriteElementString("Text", t.Text ?? "");
                    break;
                case Picture p:
                    w.WriteAttributeString("SizeMode", p.SizeMode.ToString());
                    w.WriteAttributeString("PictureAlignment", p.PictureAlignment.ToString());
                    w.WriteAttributeString("LineStyle", p.LineStyle.ToString());
                    Attr(w, "LineColor", p.LineColor); Attr(w, "LineWeight", p.LineWeight);
                    if (p.Image != null)
                    {
                        using (var ms = (MemoryStream)p.ImageData) w.WriteElementString("ImageData", Convert.ToBase64String(ms.ToArray()));
                    }
                    break;
                case Shape sh:
                    w.WriteAttributeString("LineStyle", sh.LineStyle.ToString());
                    Attr(w, "LineColor", sh.LineColor); Attr(w, "LineWeight", sh.LineWeight); Attr(w, "BackColor", sh.BackColor);
                    break;
                case SectionReportModel.RichTextBox rt:
                    w.WriteElementString("RTF", rt.RTF ?? "");
                    break;
            }
            w.WriteEndElement();
        }

        public static void Read(SectionReport r, XmlDocument doc)
        {
            var root = doc.DocumentElement;
            if (root == null || root.Name != "ActiveReportsLayout") throw new XmlException("Not a report layout.");
            r.Sections.Clear();
            r.StyleSheet.Clear();
            r.PrintWidth = F(root, "PrintWidth", r.PrintWidth);
            var ps = root["PageSettings"];
            if (ps != null)
            {
                PageOrientation o;
                if (Enum.TryParse(ps.GetAttribute("Orientation"), out o)) r.PageSettings.Orientation = o;
                r.PageSettings.PaperWidth = F(ps, "PaperWidth", r.PageSettings.PaperWidth);
                r.PageSettings.PaperHeight = F(ps, "PaperHeight", r.PageSettings.PaperHeight);
                r.PageSettings.Margins.Left = F(ps, "LeftMargin", r.PageSettings.Margins.Left);
                r.PageSettings.Margins.Right = F(ps, "RightMargin", r.PageSettings.Margins.Right);
                r.PageSettings.Margins.Top = F(ps, "TopMargin", r.PageSettings.Margins.Top);
                r.PageSettings.Margins.Bottom = F(ps, "BottomMargin", r.PageSettings.Margins.Bottom);
            }
            var sheet = root["StyleSheet"];
            if (sheet != null)
                foreach (XmlElement st in sheet.GetElementsByTagName("Style"))
                    r.StyleSheet.Add(new DDCssLib.StyleSheetRule(st.InnerText, st.GetAttribute("Name")));
            var sections = root["Sections"];
            if (sections == null) return;
            foreach (XmlElement se in sections.ChildNodes.Elements("Section"))
            {
                SectionType t;
                Enum.TryParse(se.GetAttribute("Type"), out t);
                var s = Section.Create(t);
                s.Name = se.GetAttribute("Name");
                s.Height = F(se, "Height", s.Height);
                s.Visible = B(se, "Visible", true);
                s.BackColor = C(se, "BackColor", Color.Empty);
                foreach (XmlElement ce in se.ChildNodes.Elements("Control"))
                {
                    var c = ReadControl(ce);
                    if (c != null) s.Controls.Add(c);
                }
                r.Sections.Add(s);
            }
        }

        private static IEnumerable<XmlElement> Elements(this XmlNodeList nodes, string name)
        {
            foreach (XmlNode n in nodes) if (n is XmlElement e && e.Name == name) yield return e;
        }

        /// <summary>
        /// Controls are matched by bare class names such as Label, and positions are read in
        /// inches. Layout files saved by ActiveReports name types such as AR.Field and give
        /// positions in twips, so their controls come back null here and are left out of the
        /// section.
        /// </summary>
        private static ARControl ReadControl(XmlElement e)
        {
            ARControl c;
            switch (e.GetAttribute("Type"))
            {
                case "Label": c = new SectionReportModel.Label(); break;
                case "TextBox": c = new SectionReportModel.TextBox(); break;
                case "CheckBox": c = new SectionReportModel.CheckBox(); break;
                case "Picture": c = new Picture(); break;
                case "Line": c = new Line(); break;
                case "Shape": c = new Shape(); break;
                case "RichTextBox": c = new SectionReportModel.RichTextBox(); break;
                default: return null;
            }
            c.Name = e.GetAttribute("Name");
            c.Visible = B(e, "Visible", true);
            if (e.HasAttribute("Tag")) c.Tag = e.GetAttribute("Tag");
            if (c is Line l)
            {
                l.X1 = F(e, "X1", 0); l.Y1 = F(e, "Y1", 0); l.X2 = F(e, "X2", 0); l.Y2 = F(e, "Y2", 0);
                l.LineColor = C(e, "LineColor", l.LineColor); l.LineWeight = F(e, "LineWeight", l.LineWeight);
                l.LineStyle = En(e, "LineStyle", l.LineStyle);
                return l;
            }
            c.Left = F(e, "Left", 0); c.Top = F(e, "Top", 0); c.Width = F(e, "Width", 0); c.Height = F(e, "Height", 0);
            switch (c)
            {
                case StyledControl t:
                    t.Style = e.GetAttribute("Style");
                    t.ClassName = e.GetAttribute("ClassName");
                    t.MultiLine = B(e, "MultiLine", true);
                    if (t is CheckBox cb) cb.Checked = B(e, "Checked", false);
                    t.Text = e["Text"]?.InnerText ?? "";
                    break;
                case Picture p:
                    p.SizeMode = En(e, "SizeMode", p.SizeMode);
                    p.PictureAlignment = En(e, "PictureAlignment", p.PictureAlignment);
                    p.LineStyle = En(e, "LineStyle", p.LineStyle);
                    p.LineColor = C(e, "LineColor", p.LineColor); p.LineWeight = F(e, "LineWeight", p.LineWeight);
                    var data = e["ImageData"];
                    if (data != null && data.InnerText.Length > 0)
                        p.ImageData = new MemoryStream(Convert.FromBase64String(data.InnerText));
                    break;
                case Shape sh:
                    sh.LineStyle = En(e, "LineStyle", sh.LineStyle);
                    sh.LineColor = C(e, "LineColor", sh.LineColor); sh.LineWeight = F(e, "LineWeight", sh.LineWeight);
                    sh.BackColor = C(e, "BackColor", Color.Empty);
                    break;
                case SectionReportModel.RichTextBox rt:
                    rt.RTF = e["RTF"]?.InnerText ?? "";
                    break;
            }
            return c;
        }

        private static float F(XmlElement e, string name, float dflt)
        {
            float v;
            return e.HasAttribute(name) && float.TryParse(e.GetAttribute(name), NumberStyles.Float, Inv, out v) ? v : dflt;
        }

        private static bool B(XmlElement e, string name, bool dflt)
        {
            bool v;
            return e.HasAttribute(name) && bool.TryParse(e.GetAttribute(name), out v) ? v : dflt;
        }

        private static Color C(XmlElement e, string name, Color dflt)
        {
            int v;
            return e.HasAttribute(name) && int.TryParse(e.GetAttribute(name), NumberStyles.Integer, Inv, out v) ? Color.FromArgb(v) : dflt;
        }

        private static T En<T>(XmlElement e, string name, T dflt) where T : struct
        {
            T v;
            return Enum.TryParse(e.GetAttribute(name), out v) ? v : dflt;
        }
    }
}
