// Stand-in for GrapeCity ActiveReports section report controls (GrapeCity.ActiveReports.SectionReportModel):
// Label, TextBox, CheckBox, Picture, Line, Shape, RichTextBox on the report's sections. Sizes and
// positions are in inches. Each control draws itself onto a page of the document when the report runs.
// Written from the callers in 021_Report.
using System;
using System.ComponentModel;
using System.Drawing;
using System.IO;
using GrapeCity.ActiveReports.Document.Section;

namespace GrapeCity.ActiveReports.SectionReportModel
{
    public enum SizeModes { Clip = 0, Stretch = 1, Zoom = 2 }
    public enum PictureAlignment { TopLeft = 0, TopRight = 1, Center = 2, BottomLeft = 3, BottomRight = 4, NoAlign = 5 }
    public enum LineStyle { Solid = 1, Dash = 2, Dot = 3, DashDot = 4, DashDotDot = 5, Transparent = 0 }
    public enum BorderLineStyle { None = 0, Solid = 1, Dash = 2, Dot = 3, DashDot = 4, DashDotDot = 5 }

    /// <summary>Base of every control a section holds.</summary>
    public class ARControl : Component, ISupportInitialize
    {
        private float _left, _top, _width, _height;

        public string Name { get; set; } = "";
        public virtual float Left { get { return _left; } set { _left = value; } }
        public virtual float Top { get { return _top; } set { _top = value; } }
        public virtual float Width { get { return _width; } set { _width = value; } }
        public virtual float Height { get { return _height; } set { _height = value; } }
        public bool Visible { get; set; } = true;
        public object Tag { get; set; }
        public bool AnchorBottom { get; set; }
        /// <summary>The section the control sits on.</summary>
        public object Parent { get; internal set; }
        internal Section Section { get { return Parent as Section; } }

        public PointF Location
        {
            get { return new PointF(Left, Top); }
            set { Left = value.X; Top = value.Y; }
        }

        public SizeF Size
        {
            get { return new SizeF(Width, Height); }
            set { Width = value.Width; Height = value.Height; }
        }

        public RectangleF GetBounds() { return new RectangleF(Left, Top, Width, Height); }

        public void BringToFront() { Section?.Controls.Move(this, true); }
        public void SendToBack() { Section?.Controls.Move(this, false); }

        public void BeginInit() { }
        public void EndInit() { }

        /// <summary>Draws the control onto a page, its section's top at <paramref name="offsetY"/> inches.</summary>
        internal virtual void Render(Page page, float offsetX, float offsetY, StyleContext styles) { }

        internal virtual ARControl CloneControl()
        {
            var c = (ARControl)MemberwiseClone();
            c.Parent = null;
            return c;
        }

        public override string ToString() { return Name; }
    }

    /// <summary>The report's style sheet, seen by the controls while they draw.</summary>
    internal class StyleContext
    {
        public SectionReport Report;
        public System.Collections.Generic.Dictionary<string, string> Resolve(string className, string style)
        {
            // The chain of rules from the named class up through its parents, then the control's own style.
            var chain = new System.Collections.Generic.List<string> { style };
            string name = string.IsNullOrEmpty(className) ? "Normal" : className;
            for (int depth = 0; Report != null && name != null && depth < 8; depth++)
            {
                DDCssLib.StyleSheetRule rule = null;
                foreach (var r in Report.StyleSheet) if (string.Equals(r.Name, name, StringComparison.OrdinalIgnoreCase)) rule = r;
                if (rule == null) break;
                chain.Insert(0, rule.CssText);
                name = string.Equals(name, "Normal", StringComparison.OrdinalIgnoreCase) ? null : (rule.ParentName ?? "Normal");
            }
            return CssStyle.Merge(chain.ToArray());
        }
    }

    /// <summary>A control whose look comes from a style string (Label, TextBox, CheckBox).</summary>
    public class StyledControl : ARControl
    {
        public string Style { get; set; } = "";
        public string ClassName { get; set; } = "Normal";
        public virtual string Text { get; set; } = "";
        public bool MultiLine { get; set; } = true;
        public float Angle { get; set; }
        public WrapMode WrapMode { get; set; } = WrapMode.WordWrap;

        public Color BackColor
        {
            get { return CssStyle.ToColor(CssStyle.Get(Style, "background-color"), Color.Empty); }
            set { Style = CssStyle.Set(Style, "background-color", CssStyle.FromColor(value)); }
        }

        public Color ForeColor
        {
            get { return CssStyle.ToColor(CssStyle.Get(Style, "color"), Color.Black); }
            set { Style = CssStyle.Set(Style, "color", CssStyle.FromColor(value)); }
        }

        public Font Font
        {
            get { return CssStyle.ToFont(CssStyle.Parse(Style)); }
            set { Style = CssStyle.FromFont(Style, value); }
        }

        public TextAlignment Alignment
        {
            get
            {
                switch ((CssStyle.Get(Style, "text-align") ?? "").ToLowerInvariant())
                {
                    case "right": return TextAlignment.Right;
                    case "center": return TextAlignment.Center;
                    case "justify": return TextAlignment.Justify;
                    default: return TextAlignment.Left;
                }
            }
            set { Style = CssStyle.Set(Style, "text-align", value.ToString().ToLowerInvariant()); }
        }

        public VerticalTextAlignment VerticalAlignment
        {
            get
            {
                switch ((CssStyle.Get(Style, "vertical-align") ?? "").ToLowerInvariant())
                {
                    case "middle": return VerticalTextAlignment.Middle;
                    case "bottom": return VerticalTextAlignment.Bottom;
                    default: return VerticalTextAlignment.Top;
                }
            }
            set { Style = CssStyle.Set(Style, "vertical-align", value.ToString().ToLowerInvariant()); }
        }

        internal virtual string DisplayText { get { return Text; } }

        internal override void Render(Page page, float ox, float oy, StyleContext styles)
        {
            var d = styles.Resolve(ClassName, Style);
            string v;
            var item = new TextItem
            {
                Bounds = new RectangleF(ox + Left, oy + Top, Width, Height),
                Text = DisplayText ?? "",
                Font = CssStyle.ToFont(d),
                ForeColor = CssStyle.ToColor(d.TryGetValue("color", out v) ? v : null, Color.Black),
                BackColor = CssStyle.ToColor(d.TryGetValue("background-color", out v) ? v : null, Color.Empty),
                Wrap = MultiLine && WrapMode != WrapMode.NoWrap,
            };
            switch ((d.TryGetValue("text-align", out v) ? v : "").ToLowerInvariant())
            {
                case "right": item.Alignment = StringAlignment.Far; break;
                case "center": item.Alignment = StringAlignment.Center; break;
            }
            switch ((d.TryGetValue("vertical-align", out v) ? v : "").ToLowerInvariant())
            {
                case "middle": item.LineAlignment = StringAlignment.Center; break;
                case "bottom": item.LineAlignment = StringAlignment.Far; break;
            }
            page.Items.Add(item);
        }
    }

    public class Label : StyledControl
    {
        public string HyperLink { get; set; }
    }

    /// <summary>
    /// Text is only what is set directly. The ActiveReports TextBox also fills itself from the
    /// DataField of the report's data source.
    /// </summary>
    public class TextBox : StyledControl
    {
        public string HyperLink { get; set; }
    }

    public class CheckBox : StyledControl
    {
        public bool Checked { get; set; }

        internal override void Render(Page page, float ox, float oy, StyleContext styles)
        {
            float box = Math.Min(Height, 0.14f);
            float top = oy + Top + (Height - box) / 2;
            page.Items.Add(new ShapeItem { Bounds = new RectangleF(ox + Left, top, box, box), LineColor = Color.Black, LineWeight = 1 });
            if (Checked)
            {
                page.Items.Add(new LineItem { X1 = ox + Left, Y1 = top, X2 = ox + Left + box, Y2 = top + box, Color = Color.Black, Weight = 1 });
                page.Items.Add(new LineItem { X1 = ox + Left + box, Y1 = top, X2 = ox + Left, Y2 = top + box, Color = Color.Black, Weight = 1 });
            }
            float shift = box + 0.05f;
            Left += shift; Width -= shift;
            try { base.Render(page, ox, oy, styles); }
            finally { Left -= shift; Width += shift; }
        }
    }

    /// <summary>An image on the report; ImageData carries the same image as a stream.</summary>
    public class Picture : ARControl
    {
        private Image _image;

        public Image Image { get { return _image; } set { _image = value; } }

        public Stream ImageData
        {
            get
            {
                if (_image == null) return null;
                var ms = new MemoryStream();
                _image.Save(ms, System.Drawing.Imaging.ImageFormat.Png);
                ms.Position = 0;
                return ms;
            }
            set
            {
                if (value == null) { _image = null; return; }
                using (var img = Image.FromStream(value)) _image = new Bitmap(img);
            }
        }

        public SizeModes SizeMode { get; set; } = SizeModes.Clip;
        public PictureAlignment PictureAlignment { get; set; } = PictureAlignment.Center;
        public Color LineColor { get; set; } = Color.Black;
        public LineStyle LineStyle { get; set; } = LineStyle.Transparent;
        public float LineWeight { get; set; } = 1f;
        public Color BackColor { get; set; } = Color.Empty;
        public string HyperLink { get; set; }
        public Border Border { get; } = new Border();

        internal override void Render(Page page, float ox, float oy, StyleContext styles)
        {
            var r = new RectangleF(ox + Left, oy + Top, Width, Height);
            // Only the left edge of the border is drawn. The ActiveReports Border also has top,
            // right and bottom styles and colors.
            if (Border.LeftStyle != BorderLineStyle.None)
                page.Items.Add(new LineItem { X1 = r.Left, Y1 = r.Top, X2 = r.Left, Y2 = r.Bottom, Color = Border.LeftColor, Weight = 1f, Style = (LineStyle)(int)Border.LeftStyle });
            if (!BackColor.IsEmpty && BackColor.A > 0) page.Items.Add(new ShapeItem { Bounds = r, FillColor = BackColor });
            if (_image != null)
                page.Items.Add(new ImageItem { Bounds = r, Image = (Image)_image.Clone(), SizeMode = SizeMode, Alignment = PictureAlignment });
            if (LineStyle != LineStyle.Transparent)
                page.Items.Add(new ShapeItem { Bounds = r, LineColor = LineColor, LineWeight = LineWeight, LineStyle = LineStyle });
        }

        internal override ARControl CloneControl()
        {
            var c = (Picture)base.CloneControl();
            if (_image != null) c._image = (Image)_image.Clone();
            return c;
        }
    }

    /// <summary>The border drawn along a control's edges.</summary>
    public class Border
    {
        public Color LeftColor { get; set; } = Color.Black;
        public BorderLineStyle LeftStyle { get; set; } = BorderLineStyle.None;
    }

    /// <summary>A straight line given by its two end points, in inches within its section.</summary>
    public class Line : ARControl
    {
        public float X1 { get; set; }
        public float Y1 { get; set; }
        public float X2 { get; set; }
        public float Y2 { get; set; }
        public Color LineColor { get; set; } = Color.Black;
        public float LineWeight { get; set; } = 1f;
        public LineStyle LineStyle { get; set; } = LineStyle.Solid;

        public override float Left { get { return Math.Min(X1, X2); } set { float d = value - Left; X1 += d; X2 += d; } }
        public override float Top { get { return Math.Min(Y1, Y2); } set { float d = value - Top; Y1 += d; Y2 += d; } }
        public override float Width
        {
            get { return Math.Abs(X2 - X1); }
            set { if (X2 >= X1) X2 = X1 + value; else X1 = X2 + value; }
        }
        public override float Height
        {
            get { return Math.Abs(Y2 - Y1); }
            set { if (Y2 >= Y1) Y2 = Y1 + value; else Y1 = Y2 + value; }
        }

        internal override void Render(Page page, float ox, float oy, StyleContext styles)
        {
            if (LineStyle == LineStyle.Transparent) return;
            page.Items.Add(new LineItem { X1 = ox + X1, Y1 = oy + Y1, X2 = ox + X2, Y2 = oy + Y2, Color = LineColor, Weight = LineWeight, Style = LineStyle });
        }
    }

    /// <summary>A rectangle.</summary>
    public class Shape : ARControl
    {
        public Color LineColor { get; set; } = Color.Black;
        public float LineWeight { get; set; } = 1f;
        public LineStyle LineStyle { get; set; } = LineStyle.Solid;
        public Color BackColor { get; set; } = Color.Empty;

        internal override void Render(Page page, float ox, float oy, StyleContext styles)
        {
            page.Items.Add(new ShapeItem
            {
                Bounds = new RectangleF(ox + Left, oy + Top, Width, Height),
                FillColor = BackColor,
                LineColor = LineStyle == LineStyle.Transparent ? Color.Empty : LineColor,
                LineWeight = LineWeight,
                LineStyle = LineStyle,
            });
        }
    }

    /// <summary>Formatted text held as RTF; the page gets its plain text in the control's default font.</summary>
    public class RichTextBox : ARControl
    {
        private string _rtf = "";

        public string RTF
        {
            get { return _rtf; }
            set { _rtf = value ?? ""; }
        }

        public string Text
        {
            get { return RtfText.ToPlainText(_rtf); }
            set { _rtf = RtfText.FromPlainText(value ?? "", Font); }
        }

        public bool AutoReplaceFields { get; set; }

        public void Clear() { _rtf = ""; }

        public string Html
        {
            // Only the plain text of the HTML is kept: tags are removed and entities decoded. The
            // ActiveReports RichTextBox keeps the HTML formatting as rich text.
            set { Text = HtmlText.ToPlainText(value); }
        }

        public Font Font { get; set; } = new Font("Arial", 10f);

        internal override void Render(Page page, float ox, float oy, StyleContext styles)
        {
            page.Items.Add(new TextItem
            {
                Bounds = new RectangleF(ox + Left, oy + Top, Width, Height),
                Text = Text,
                Font = RtfText.FirstFont(_rtf) ?? Font,
                Wrap = true,
            });
        }
    }


    /// <summary>Reads the text out of RTF: skips groups of destinations, turns \par into line breaks.</summary>
    internal static class RtfText
    {
        public static string ToPlainText(string rtf)
        {
            if (string.IsNullOrEmpty(rtf)) return "";
            if (!rtf.TrimStart().StartsWith("{\\rtf")) return rtf;
            var sb = new System.Text.StringBuilder();
            var skipStack = new System.Collections.Generic.Stack<bool>();
            bool skip = false;
            int i = 0, n = rtf.Length;
            while (i < n)
            {
                char c = rtf[i];
                if (c == '{') { skipStack.Push(skip); i++; if (i < n && rtf[i] == '\\' && i + 1 < n && rtf[i + 1] == '*') skip = true; continue; }
                if (c == '}') { skip = skipStack.Count > 0 ? skipStack.Pop() : false; i++; continue; }
                if (c == '\r' || c == '\n') { i++; continue; }
                if (c != '\\') { if (!skip) sb.Append(c); i++; continue; }
                i++;
                if (i >= n) break;
                c = rtf[i];
                if (c == '\\' || c == '{' || c == '}') { if (!skip) sb.Append(c); i++; continue; }
                if (c == '\'') { if (i + 2 < n && !skip) { try { sb.Append((char)Convert.ToInt32(rtf.Substring(i + 1, 2), 16)); } catch (FormatException) { } } i += 3; continue; }
                if (!char.IsLetter(c)) { i++; continue; }
                int s = i;
                while (i < n && char.IsLetter(rtf[i])) i++;
                string word = rtf.Substring(s, i - s);
                int ps = i;
                if (i < n && (rtf[i] == '-' || char.IsDigit(rtf[i]))) { i++; while (i < n && char.IsDigit(rtf[i])) i++; }
                string num = rtf.Substring(ps, i - ps);
                if (i < n && rtf[i] == ' ') i++;
                switch (word)
                {
                    case "fonttbl": case "colortbl": case "stylesheet": case "info": case "pict": case "header": case "footer": case "generator":
                        skip = true; break;
                    case "par": case "line": if (!skip) sb.Append("\n"); break;
                    case "tab": if (!skip) sb.Append('\t'); break;
                    case "u": if (!skip && num.Length > 0) { int u = int.Parse(num); sb.Append((char)(u < 0 ? u + 65536 : u)); if (i < n && rtf[i] != '\\' && rtf[i] != '{' && rtf[i] != '}') i++; } break;
                }
            }
            return sb.ToString().TrimEnd('\n');
        }

        public static string FromPlainText(string text, Font font)
        {
            var sb = new System.Text.StringBuilder();
            sb.Append("{\\rtf1\\ansi\\deff0{\\fonttbl{\\f0 ").Append(font?.Name ?? "Arial").Append(";}}\\f0\\fs").Append((int)Math.Round((font?.SizeInPoints ?? 10f) * 2)).Append(' ');
            foreach (char ch in text)
            {
                if (ch == '\\' || ch == '{' || ch == '}') sb.Append('\\').Append(ch);
                else if (ch == '\n') sb.Append("\\par ");
                else if (ch == '\r') { }
                else if (ch > 127) sb.Append("\\u").Append((int)ch).Append('?');
                else sb.Append(ch);
            }
            sb.Append('}');
            return sb.ToString();
        }

        /// <summary>The font of the RTF's first font table entry and first \fs size, if it names them.</summary>
        public static Font FirstFont(string rtf)
        {
            if (string.IsNullOrEmpty(rtf)) return null;
            var m = System.Text.RegularExpressions.Regex.Match(rtf, @"\\fonttbl\s*\{[^;{}]*?\\f0[^ ;]*\s+([^;{}]+);");
            var z = System.Text.RegularExpressions.Regex.Match(rtf, @"\\fs(\d+)");
            if (!m.Success && !z.Success) return null;
            string family = m.Success ? m.Groups[1].Value.Trim() : "Arial";
            float size = z.Success ? int.Parse(z.Groups[1].Value) / 2f : 10f;
            bool bold = System.Text.RegularExpressions.Regex.IsMatch(rtf, @"\\b(?![a-z0-9])");
            try { return new Font(family, size, bold ? FontStyle.Bold : FontStyle.Regular); }
            catch (ArgumentException) { return new Font(FontFamily.GenericSansSerif, size); }
        }
    }

    internal static class HtmlText
    {
        public static string ToPlainText(string html)
        {
            if (string.IsNullOrEmpty(html)) return "";
            var s = System.Text.RegularExpressions.Regex.Replace(html, @"<\s*(br|/p|/div|/li)\s*/?>", "\n", System.Text.RegularExpressions.RegexOptions.IgnoreCase);
            s = System.Text.RegularExpressions.Regex.Replace(s, "<[^>]*>", "");
            return System.Net.WebUtility.HtmlDecode(s).Trim();
        }
    }
}
