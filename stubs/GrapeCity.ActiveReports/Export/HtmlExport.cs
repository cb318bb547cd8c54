// Stand-in for GrapeCity ActiveReports' HTML export (GrapeCity.ActiveReports.Export.Html.Section.HtmlExport):
// writes the pages of a SectionDocument to one HTML file, texts as positioned blocks, pictures as
// embedded PNGs, lines and shapes as SVG. Written from the callers in 021_Report.
using System;
using System.Drawing;
using System.Globalization;
using System.IO;
using System.Net;
using System.Text;
using GrapeCity.ActiveReports.Document;
using GrapeCity.ActiveReports.Document.Section;
using GrapeCity.ActiveReports.SectionReportModel;

namespace GrapeCity.ActiveReports.Export.Html.Section
{
    /// <summary>
    /// Turns a document into one UTF-8 HTML file built in memory. Each page becomes a fixed-size
    /// div whose first child is an SVG in points holding the lines and rectangles, followed by the
    /// pictures and texts as absolutely positioned elements in inches. Pictures are cropped and
    /// sized by ImageItem.Place, redrawn into a new bitmap and embedded as base64 PNG data. Texts
    /// carry their font, size, color, alignment, wrapping and background as inline CSS, with the
    /// text HTML-encoded and newlines turned into line breaks.
    /// </summary>
    public class HtmlExport
    {
        private static readonly CultureInfo Inv = CultureInfo.InvariantCulture;

        public void Export(SectionDocument document, string filePath)
        {
            File.WriteAllText(filePath, ToHtml(document), Encoding.UTF8);
        }

        private static string In(float v) { return v.ToString("0.###", Inv) + "in"; }
        private static string Css(Color c) { return c.A == 255 ? ColorTranslator.ToHtml(Color.FromArgb(c.R, c.G, c.B)) : string.Format(Inv, "rgba({0},{1},{2},{3:0.##})", c.R, c.G, c.B, c.A / 255f); }
        private static string Pt(float inches) { return (inches * 72f).ToString("0.##", Inv); }

        internal static string ToHtml(SectionDocument document)
        {
            var sb = new StringBuilder();
            sb.Append("<!DOCTYPE html>\n<html><head><meta charset=\"utf-8\"><title>").Append(WebUtility.HtmlEncode(document.Name ?? "Report")).Append("</title>\n");
            sb.Append("<style>body{background:#888;margin:0}.page{position:relative;background:#fff;margin:12px auto;overflow:hidden}.page>*{position:absolute}</style></head><body>\n");
            foreach (Page page in document.Pages)
            {
                sb.AppendFormat("<div class=\"page\" style=\"width:{0};height:{1}\">\n", In(page.Width), In(page.Height));
                sb.AppendFormat(Inv, "<svg style=\"left:0;top:0\" width=\"{0}\" height=\"{1}\" viewBox=\"0 0 {2} {3}\">", In(page.Width), In(page.Height), Pt(page.Width), Pt(page.Height));
                foreach (var item in page.Items)
                {
                    if (item is LineItem l)
                        sb.AppendFormat(Inv, "<line x1=\"{0}\" y1=\"{1}\" x2=\"{2}\" y2=\"{3}\" stroke=\"{4}\" stroke-width=\"{5}\"/>", Pt(l.X1), Pt(l.Y1), Pt(l.X2), Pt(l.Y2), Css(l.Color), Math.Max(l.Weight, 0.5f));
                    else if (item is ShapeItem s)
                    {
                        string fill = !s.FillColor.IsEmpty && s.FillColor.A > 0 ? Css(s.FillColor) : "none";
                        string stroke = !s.LineColor.IsEmpty && s.LineColor.A > 0 ? Css(s.LineColor) : "none";
                        sb.AppendFormat(Inv, "<rect x=\"{0}\" y=\"{1}\" width=\"{2}\" height=\"{3}\" fill=\"{4}\" stroke=\"{5}\" stroke-width=\"{6}\"/>", Pt(s.Bounds.X), Pt(s.Bounds.Y), Pt(s.Bounds.Width), Pt(s.Bounds.Height), fill, stroke, s.LineWeight);
                    }
                }
                sb.Append("</svg>\n");
                foreach (var item in page.Items)
                {
                    if (item is ImageItem im)
                    {
                        RectangleF dest, src;
                        im.Place(out dest, out src);
                        if (dest.Width <= 0 || dest.Height <= 0) continue;
                        using (var part = new Bitmap(Math.Max(1, (int)Math.Round(src.Width)), Math.Max(1, (int)Math.Round(src.Height))))
                        using (var ms = new MemoryStream())
                        {
                            using (var g = Graphics.FromImage(part)) g.DrawImage(im.Image, new Rectangle(0, 0, part.Width, part.Height), src, GraphicsUnit.Pixel);
                            part.Save(ms, System.Drawing.Imaging.ImageFormat.Png);
                            sb.AppendFormat("<img style=\"left:{0};top:{1};width:{2};height:{3}\" src=\"data:image/png;base64,{4}\">\n", In(dest.X), In(dest.Y), In(dest.Width), In(dest.Height), Convert.ToBase64String(ms.ToArray()));
                        }
                    }
                    else if (item is TextItem t)
                    {
                        sb.AppendFormat("<div style=\"left:{0};top:{1};width:{2};height:{3};font-family:'{4}';font-size:{5}pt;color:{6};text-align:{7}",
                            In(t.Bounds.X), In(t.Bounds.Y), In(t.Bounds.Width), In(t.Bounds.Height), t.Font.Name, t.Font.SizeInPoints.ToString("0.##", Inv), Css(t.ForeColor),
                            t.Alignment == StringAlignment.Far ? "right" : t.Alignment == StringAlignment.Center ? "center" : "left");
                        if (t.Font.Bold) sb.Append(";font-weight:bold");
                        if (t.Font.Italic) sb.Append(";font-style:italic");
                        if (!t.Wrap) sb.Append(";white-space:nowrap");
                        if (!t.BackColor.IsEmpty && t.BackColor.A > 0) sb.Append(";background:").Append(Css(t.BackColor));
                        sb.Append("\">").Append(WebUtility.HtmlEncode(t.Text).Replace("\n", "<br>")).Append("</div>\n");
                    }
                }
                sb.Append("</div>\n");
            }
            sb.Append("</body></html>\n");
            return sb.ToString();
        }
    }
}
