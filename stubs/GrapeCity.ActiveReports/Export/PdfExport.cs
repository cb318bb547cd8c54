// Stand-in for GrapeCity ActiveReports' PDF export (GrapeCity.ActiveReports.Export.Pdf.Section.PdfExport):
// writes the pages of a SectionDocument to a PDF file through PDFsharp (text, pictures, lines, shapes).
// Written from the callers in 021_Report.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using GrapeCity.ActiveReports.Document;
using GrapeCity.ActiveReports.Document.Section;
using GrapeCity.ActiveReports.SectionReportModel;
using PdfSharp.Drawing;
using PdfSharp.Drawing.Layout;
using PdfSharp.Fonts;
using PdfSharp.Pdf;

namespace GrapeCity.ActiveReports.Export.Pdf.Section
{
    /// <summary>
    /// Writes a document to a PDF file with PDFsharp, one PDF page per document page with inches
    /// turned into points (1 in = 72 pt), or a single blank page when the document has none.
    /// Pictures go through ImageItem.Place and are redrawn into a bitmap passed on as PNG. A text
    /// is drawn as one line when it does not wrap, or has no newline and fits its box; otherwise
    /// XTextFormatter lays it out from the top with only the horizontal alignment. Before drawing,
    /// a SystemFontResolver becomes PDFsharp's global resolver if none is set; it indexes system
    /// .ttf files by name and picks serif, monospace or sans sets from words in the family name.
    /// For a style it tries the exact file, then the bold-only file with italic simulated, then the
    /// regular file with both simulated, and lastly PDFsharp's bundled fonts.
    /// </summary>
    public class PdfExport
    {
        public void Export(SectionDocument document, string filePath)
        {
            using (var fs = File.Create(filePath)) Export(document, fs);
        }

        private void Export(SectionDocument document, Stream stream)
        {
            SystemFontResolver.Install();
            using (var pdf = new PdfDocument())
            {
                if (!string.IsNullOrEmpty(document.Name)) pdf.Info.Title = document.Name;
                foreach (Page page in document.Pages)
                {
                    var pp = pdf.AddPage();
                    pp.Width = XUnit.FromInch(page.Width);
                    pp.Height = XUnit.FromInch(page.Height);
                    using (var g = XGraphics.FromPdfPage(pp)) foreach (var item in page.Items) Draw(g, item);
                }
                if (pdf.PageCount == 0) pdf.AddPage();
                pdf.Save(stream, false);
            }
        }

        private static double P(float inches) { return inches * 72.0; }
        private static XRect R(RectangleF r) { return new XRect(P(r.X), P(r.Y), P(r.Width), P(r.Height)); }
        private static XColor C(Color c) { return XColor.FromArgb(c.A, c.R, c.G, c.B); }

        private static XPen Pen(Color c, float weight, LineStyle style)
        {
            var pen = new XPen(C(c), Math.Max(weight, 0.5f));
            switch (style)
            {
                case LineStyle.Dash: pen.DashStyle = XDashStyle.Dash; break;
                case LineStyle.Dot: pen.DashStyle = XDashStyle.Dot; break;
                case LineStyle.DashDot: pen.DashStyle = XDashStyle.DashDot; break;
                case LineStyle.DashDotDot: pen.DashStyle = XDashStyle.DashDotDot; break;
            }
            return pen;
        }

        private static void Draw(XGraphics g, PageItem item)
        {
            switch (item)
            {
                case LineItem l:
                    g.DrawLine(Pen(l.Color, l.Weight, l.Style), P(l.X1), P(l.Y1), P(l.X2), P(l.Y2));
                    break;
                case ShapeItem s:
                    {
                        var r = R(s.Bounds);
                        XBrush fill = !s.FillColor.IsEmpty && s.FillColor.A > 0 ? new XSolidBrush(C(s.FillColor)) : null;
                        XPen pen = !s.LineColor.IsEmpty && s.LineColor.A > 0 ? Pen(s.LineColor, s.LineWeight, s.LineStyle) : null;
                        if (fill == null && pen == null) break;
                        if (fill != null) g.DrawRectangle(fill, r);
                        if (pen != null) g.DrawRectangle(pen, r);
                        break;
                    }
                case ImageItem im:
                    {
                        RectangleF dest, src;
                        im.Place(out dest, out src);
                        if (dest.Width <= 0 || dest.Height <= 0) break;
                        using (var part = new Bitmap(Math.Max(1, (int)Math.Round(src.Width)), Math.Max(1, (int)Math.Round(src.Height))))
                        {
                            using (var gg = Graphics.FromImage(part))
                                gg.DrawImage(im.Image, new Rectangle(0, 0, part.Width, part.Height), src, GraphicsUnit.Pixel);
                            var ms = new MemoryStream();
                            part.Save(ms, System.Drawing.Imaging.ImageFormat.Png);
                            ms.Position = 0;
                            using (var xi = XImage.FromStream(ms)) g.DrawImage(xi, R(dest));
                        }
                        break;
                    }
                case TextItem t:
                    {
                        var r = R(t.Bounds);
                        if (!t.BackColor.IsEmpty && t.BackColor.A > 0) g.DrawRectangle(new XSolidBrush(C(t.BackColor)), r);
                        if (t.Text.Length == 0) break;
                        var style = XFontStyleEx.Regular;
                        if (t.Font.Bold) style |= XFontStyleEx.Bold;
                        if (t.Font.Italic) style |= XFontStyleEx.Italic;
                        if (t.Font.Underline) style |= XFontStyleEx.Underline;
                        var font = new XFont(t.Font.Name, t.Font.SizeInPoints, style);
                        var brush = new XSolidBrush(C(t.ForeColor));
                        bool oneLine = !t.Wrap || (t.Text.IndexOf('\n') < 0 && g.MeasureString(t.Text, font).Width <= r.Width);
                        if (oneLine)
                        {
                            var fmt = new XStringFormat
                            {
                                Alignment = t.Alignment == StringAlignment.Far ? XStringAlignment.Far : t.Alignment == StringAlignment.Center ? XStringAlignment.Center : XStringAlignment.Near,
                                LineAlignment = t.LineAlignment == StringAlignment.Far ? XLineAlignment.Far : t.LineAlignment == StringAlignment.Center ? XLineAlignment.Center : XLineAlignment.Near,
                            };
                            g.DrawString(t.Text.Replace("\r", ""), font, brush, r, fmt);
                        }
                        else
                        {
                            var tf = new XTextFormatter(g)
                            {
                                Alignment = t.Alignment == StringAlignment.Far ? XParagraphAlignment.Right : t.Alignment == StringAlignment.Center ? XParagraphAlignment.Center : XParagraphAlignment.Left,
                            };
                            tf.DrawString(t.Text.Replace("\r", ""), font, brush, r, XStringFormats.TopLeft);
                        }
                        break;
                    }
            }
        }
    }

    /// <summary>
    /// Finds TrueType files for PDFsharp: the Windows fonts folder where there is one, else the
    /// common free families under the system font folders (DejaVu, Liberation), else the fonts
    /// PDFsharp ships.
    /// </summary>
    internal class SystemFontResolver : IFontResolver
    {
        private static readonly object Gate = new object();
        private readonly Dictionary<string, string> _files = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);

        public static void Install()
        {
            lock (Gate)
            {
                if (GlobalFontSettings.FontResolver == null) GlobalFontSettings.FontResolver = new SystemFontResolver();
            }
        }

        private SystemFontResolver()
        {
            var dirs = new List<string>
            {
                Environment.GetFolderPath(Environment.SpecialFolder.Fonts),
                "/usr/share/fonts", "/usr/local/share/fonts",
                Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), ".fonts"),
            };
            foreach (var d in dirs)
            {
                if (string.IsNullOrEmpty(d) || !Directory.Exists(d)) continue;
                try
                {
                    foreach (var f in Directory.GetFiles(d, "*.ttf", SearchOption.AllDirectories))
                    {
                        var n = Path.GetFileName(f);
                        if (!_files.ContainsKey(n)) _files[n] = f;
                    }
                }
                catch (Exception) { }
            }
        }

        // File names per kind: regular, bold, italic, bold italic.
        private static readonly string[][] Sans = {
            new[] { "arial.ttf", "arialbd.ttf", "ariali.ttf", "arialbi.ttf" },
            new[] { "LiberationSans-Regular.ttf", "LiberationSans-Bold.ttf", "LiberationSans-Italic.ttf", "LiberationSans-BoldItalic.ttf" },
            new[] { "DejaVuSans.ttf", "DejaVuSans-Bold.ttf", "DejaVuSans-Oblique.ttf", "DejaVuSans-BoldOblique.ttf" } };
        private static readonly string[][] Serif = {
            new[] { "times.ttf", "timesbd.ttf", "timesi.ttf", "timesbi.ttf" },
            new[] { "LiberationSerif-Regular.ttf", "LiberationSerif-Bold.ttf", "LiberationSerif-Italic.ttf", "LiberationSerif-BoldItalic.ttf" },
            new[] { "DejaVuSerif.ttf", "DejaVuSerif-Bold.ttf", "DejaVuSerif-Italic.ttf", "DejaVuSerif-BoldItalic.ttf" } };
        private static readonly string[][] Mono = {
            new[] { "cour.ttf", "courbd.ttf", "couri.ttf", "courbi.ttf" },
            new[] { "LiberationMono-Regular.ttf", "LiberationMono-Bold.ttf", "LiberationMono-Italic.ttf", "LiberationMono-BoldItalic.ttf" },
            new[] { "DejaVuSansMono.ttf", "DejaVuSansMono-Bold.ttf", "DejaVuSansMono-Oblique.ttf", "DejaVuSansMono-BoldOblique.ttf" } };

        public FontResolverInfo ResolveTypeface(string familyName, bool bold, bool italic)
        {
            var f = (familyName ?? "").ToLowerInvariant();
            var sets = f.Contains("times") || f.Contains("serif") && !f.Contains("sans") || f.Contains("georgia") ? Serif
                     : f.Contains("courier") || f.Contains("mono") || f.Contains("consol") ? Mono : Sans;
            int k = (bold ? 1 : 0) + (italic ? 2 : 0);
            foreach (var set in sets)
            {
                if (_files.ContainsKey(set[k])) return new FontResolverInfo(set[k]);
                if (_files.ContainsKey(set[k & 1])) return new FontResolverInfo(set[k & 1], false, italic);
                if (_files.ContainsKey(set[0])) return new FontResolverInfo(set[0], bold, italic);
            }
            foreach (var set in Sans)
                if (_files.ContainsKey(set[0])) return new FontResolverInfo(set[0], bold, italic);
            return new FontResolverInfo(bold ? "*SegoeWPBold" : "*SegoeWP", false, italic);
        }

        public byte[] GetFont(string faceName)
        {
            if (faceName == "*SegoeWPBold") return PdfSharp.WPFonts.FontDataHelper.SegoeWPBold;
            if (faceName == "*SegoeWP") return PdfSharp.WPFonts.FontDataHelper.SegoeWP;
            return File.ReadAllBytes(_files[faceName]);
        }
    }
}
