// Stand-in for GrapeCity ActiveReports' document model (GrapeCity.ActiveReports.Document): the
// SectionDocument a report run yields, its pages and what they hold (text, pictures, lines, shapes),
// drawing the pages with System.Drawing and printing them through a PrintDocument.
// Written from the callers in 021_Report.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Drawing.Printing;
using System.Windows.Forms;
using GrapeCity.ActiveReports.Document.Section;
using GrapeCity.ActiveReports.SectionReportModel;

namespace GrapeCity.ActiveReports.Document
{
    /// <summary>
    /// Holds a report's pages, each a list of items placed in inches, and prints them through a
    /// Printer, a PrintDocument created on first use and kept for the document's lifetime. Print
    /// returns false for an empty document, otherwise takes the page range from the dialog or the
    /// printer settings. It then hooks QueryPageSettings, which sets landscape from each page's
    /// width and height, and PrintPage, which draws the page at 100 display units per inch. Both
    /// handlers read one shared counter that PrintPage advances, and both are unhooked afterwards.
    /// Page.Draw scales the graphics to inches and draws every item, while text items undo that
    /// scale and draw with a font resized by the units per inch against the graphics' page unit.
    /// PagesCollection clamps insert positions into range and enumerates a copy of its list.
    /// </summary>
    public class SectionDocument : IDisposable
    {
        private Extensibility.Printing.Printer _printer;

        public SectionDocument() { Pages = new PagesCollection(); }
        public SectionDocument(string name) : this() { Name = name; }

        public string Name { get; set; }
        public PagesCollection Pages { get; }

        public Extensibility.Printing.Printer Printer
        {
            get { return _printer ?? (_printer = new Extensibility.Printing.Printer()); }
        }

        /// <summary>Prints every page, after the print dialog when asked for.</summary>
        public bool Print(bool showPrintDialog, bool showPrintProgressDialog)
        {
            return Print(showPrintDialog, showPrintProgressDialog, false);
        }

        /// <summary>
        /// The usePrintingThread argument is ignored in this stub, so printing always runs on the
        /// calling thread, whereas ActiveReports prints on a separate thread when it is true.
        /// </summary>
        public bool Print(bool showPrintDialog, bool showPrintProgressDialog, bool usePrintingThread)
        {
            if (Pages.Count == 0) return false;
            var pd = Printer;
            if (showPrintDialog)
            {
                using (var dlg = new PrintDialog { Document = pd, AllowSomePages = true, UseEXDialog = true })
                {
                    dlg.PrinterSettings.MinimumPage = 1;
                    dlg.PrinterSettings.MaximumPage = Pages.Count;
                    dlg.PrinterSettings.FromPage = 1;
                    dlg.PrinterSettings.ToPage = Pages.Count;
                    if (dlg.ShowDialog() != DialogResult.OK) return false;
                }
            }
            int from = 0, to = Pages.Count - 1;
            if (pd.PrinterSettings.PrintRange == PrintRange.SomePages)
            {
                from = Math.Max(0, pd.PrinterSettings.FromPage - 1);
                to = Math.Min(Pages.Count - 1, pd.PrinterSettings.ToPage - 1);
            }
            int next = from;
            PrintPageEventHandler handler = (s, e) =>
            {
                var page = Pages[next];
                e.Graphics.PageUnit = GraphicsUnit.Display;
                // Display units are 1/100 inch; the page is drawn at its own size from the paper corner.
                e.Graphics.TranslateTransform(-e.PageSettings.HardMarginX, -e.PageSettings.HardMarginY);
                page.Draw(e.Graphics, 100f);
                next++;
                e.HasMorePages = next <= to;
            };
            QueryPageSettingsEventHandler query = (s, e) =>
            {
                var p = Pages[next];
                e.PageSettings.Landscape = p.Width > p.Height;
            };
            pd.PrintPage += handler;
            pd.QueryPageSettings += query;
            try
            {
                if (!showPrintProgressDialog) pd.PrintController = new StandardPrintController();
                pd.Print();
            }
            finally
            {
                pd.PrintPage -= handler;
                pd.QueryPageSettings -= query;
            }
            return true;
        }

        public void Dispose() { Pages.Clear(); }
    }

    /// <summary>The pages of a document; a page may be moved in from another document.</summary>
    public class PagesCollection : IEnumerable
    {
        private readonly List<Page> _list = new List<Page>();

        public int Count { get { return _list.Count; } }
        public Page this[int index] { get { return _list[index]; } }

        public void Add(Page page) { _list.Add(page); }
        public void Insert(int index, Page page) { _list.Insert(Math.Min(Math.Max(index, 0), _list.Count), page); }
        public void InsertRange(int index, PagesCollection pages) { _list.InsertRange(Math.Min(Math.Max(index, 0), _list.Count), pages._list.ToArray()); }
        public void Remove(Page page) { _list.Remove(page); }
        public void Clear() { _list.Clear(); }
        public IEnumerator GetEnumerator() { return _list.ToArray().GetEnumerator(); }
    }
}

namespace GrapeCity.ActiveReports.Document.Section
{
    public enum PageOrientation { Default = 0, Portrait = 1, Landscape = 2 }
    public enum SectionType { ReportHeader = 0, ReportFooter = 1, PageHeader = 2, PageFooter = 3, GroupHeader = 4, GroupFooter = 5, Detail = 6 }
    public enum TextAlignment { Left = 0, Right = 1, Center = 2, Justify = 3 }
    public enum VerticalTextAlignment { Top = 0, Middle = 1, Bottom = 2 }
    public enum WrapMode { NoWrap = 0, WordWrap = 1, CharWrap = 2 }

    /// <summary>One page of a document: its size in inches and what is drawn on it.</summary>
    public class Page
    {
        internal readonly List<PageItem> Items = new List<PageItem>();

        public Page(float width, float height) { Width = width; Height = height; }

        public float Width { get; }
        public float Height { get; }

        /// <summary>Draws the page with <paramref name="unitsPerInch"/> graphics units to the inch.</summary>
        public void Draw(Graphics g, float unitsPerInch)
        {
            var state = g.Save();
            g.ScaleTransform(unitsPerInch, unitsPerInch);
            g.SmoothingMode = SmoothingMode.AntiAlias;
            g.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAlias;
            foreach (var item in Items)
            {
                if (item is TextItem t) t.Draw(g, unitsPerInch); else item.Draw(g);
            }
            g.Restore(state);
        }
    }

    /// <summary>Something drawn on a page; positions in inches from the page corner.</summary>
    internal abstract class PageItem
    {
        public abstract void Draw(Graphics g);

        internal static Pen MakePen(Color c, float weightPx, LineStyle style)
        {
            // Line weights are in 1/72 inch.
            var pen = new Pen(c, Math.Max(weightPx, 0.5f) / 72f);
            switch (style)
            {
                case LineStyle.Dash: pen.DashStyle = DashStyle.Dash; break;
                case LineStyle.Dot: pen.DashStyle = DashStyle.Dot; break;
                case LineStyle.DashDot: pen.DashStyle = DashStyle.DashDot; break;
                case LineStyle.DashDotDot: pen.DashStyle = DashStyle.DashDotDot; break;
            }
            return pen;
        }
    }

    internal class TextItem : PageItem
    {
        public RectangleF Bounds;
        public string Text = "";
        public Font Font;
        public Color ForeColor = Color.Black;
        public Color BackColor = Color.Empty;
        public StringAlignment Alignment = StringAlignment.Near;
        public StringAlignment LineAlignment = StringAlignment.Near;
        public bool Wrap = true;

        public override void Draw(Graphics g) { Draw(g, 1f); }

        /// <summary>Draws with the graphics scaled to inches by <paramref name="unitsPerInch"/>; the text itself is drawn unscaled.</summary>
        public void Draw(Graphics g, float unitsPerInch)
        {
            if (!BackColor.IsEmpty && BackColor.A > 0)
                using (var b = new SolidBrush(BackColor)) g.FillRectangle(b, Bounds);
            if (Text.Length == 0) return;
            var state = g.Save();
            g.ScaleTransform(1f / unitsPerInch, 1f / unitsPerInch);
            var r = new RectangleF(Bounds.X * unitsPerInch, Bounds.Y * unitsPerInch, Bounds.Width * unitsPerInch, Bounds.Height * unitsPerInch);
            // Point sizes follow the graphics' own page unit; scale them to the units per inch asked for.
            float implied;
            switch (g.PageUnit)
            {
                case GraphicsUnit.Display: implied = 100f; break;
                case GraphicsUnit.Point: implied = 72f; break;
                case GraphicsUnit.Inch: implied = 1f; break;
                case GraphicsUnit.Document: implied = 300f; break;
                case GraphicsUnit.Millimeter: implied = 25.4f; break;
                default: implied = g.DpiY; break;
            }
            using (var sf = new StringFormat { Alignment = Alignment, LineAlignment = LineAlignment, Trimming = StringTrimming.None })
            using (var b = new SolidBrush(ForeColor))
            using (var f = new Font(Font.FontFamily, Math.Max(1f, Font.SizeInPoints * unitsPerInch / implied), Font.Style, GraphicsUnit.Point))
            {
                if (!Wrap) sf.FormatFlags |= StringFormatFlags.NoWrap;
                g.DrawString(Text, f, b, r, sf);
            }
            g.Restore(state);
        }
    }

    internal class ImageItem : PageItem
    {
        public RectangleF Bounds;
        public Image Image;
        public SizeModes SizeMode;
        public PictureAlignment Alignment;

        /// <summary>Where the image lands, and which part of it, under the size mode and alignment.</summary>
        public void Place(out RectangleF dest, out RectangleF src)
        {
            float iw = Image.Width / (Image.HorizontalResolution > 0 ? Image.HorizontalResolution : 96f);
            float ih = Image.Height / (Image.VerticalResolution > 0 ? Image.VerticalResolution : 96f);
            src = new RectangleF(0, 0, Image.Width, Image.Height);
            float w = iw, h = ih;
            if (SizeMode == SizeModes.Stretch) { w = Bounds.Width; h = Bounds.Height; }
            else if (SizeMode == SizeModes.Zoom && iw > 0 && ih > 0)
            {
                float s = Math.Min(Bounds.Width / iw, Bounds.Height / ih);
                w = iw * s; h = ih * s;
            }
            float x = Bounds.Left, y = Bounds.Top;
            switch (Alignment)
            {
                case PictureAlignment.Center: x += (Bounds.Width - w) / 2; y += (Bounds.Height - h) / 2; break;
                case PictureAlignment.TopRight: x += Bounds.Width - w; break;
                case PictureAlignment.BottomLeft: y += Bounds.Height - h; break;
                case PictureAlignment.BottomRight: x += Bounds.Width - w; y += Bounds.Height - h; break;
            }
            dest = new RectangleF(x, y, w, h);
            if (SizeMode == SizeModes.Clip)
            {
                // Cut to the frame.
                var clipped = RectangleF.Intersect(dest, Bounds);
                if (clipped.Width <= 0 || clipped.Height <= 0) { dest = RectangleF.Empty; return; }
                float sx = Image.Width / w, sy = Image.Height / h;
                src = new RectangleF((clipped.Left - x) * sx, (clipped.Top - y) * sy, clipped.Width * sx, clipped.Height * sy);
                dest = clipped;
            }
        }

        public override void Draw(Graphics g)
        {
            RectangleF dest, src;
            Place(out dest, out src);
            if (dest.Width <= 0 || dest.Height <= 0) return;
            g.DrawImage(Image, dest, src, GraphicsUnit.Pixel);
        }
    }

    internal class LineItem : PageItem
    {
        public float X1, Y1, X2, Y2;
        public Color Color = Color.Black;
        public float Weight = 1f;
        public LineStyle Style = LineStyle.Solid;

        public override void Draw(Graphics g)
        {
            using (var p = MakePen(Color, Weight, Style)) g.DrawLine(p, X1, Y1, X2, Y2);
        }
    }

    internal class ShapeItem : PageItem
    {
        public RectangleF Bounds;
        public Color FillColor = Color.Empty;
        public Color LineColor = Color.Empty;
        public float LineWeight = 1f;
        public LineStyle LineStyle = LineStyle.Solid;

        public override void Draw(Graphics g)
        {
            if (!FillColor.IsEmpty && FillColor.A > 0)
                using (var b = new SolidBrush(FillColor)) g.FillRectangle(b, Bounds);
            if (!LineColor.IsEmpty && LineColor.A > 0)
                using (var p = MakePen(LineColor, LineWeight, LineStyle)) g.DrawRectangle(p, Bounds.X, Bounds.Y, Bounds.Width, Bounds.Height);
        }
    }
}

namespace GrapeCity.ActiveReports.Extensibility.Printing
{
    /// <summary>The printer a document prints on.</summary>
    public class Printer : PrintDocument
    {
        public string PrinterName
        {
            get { return PrinterSettings.PrinterName; }
            set { PrinterSettings.PrinterName = value; }
        }
    }
}

namespace GrapeCity.ActiveReports
{
    public static class PrintExtension
    {
        public static bool Print(Document.SectionDocument document, bool showPrintDialog, bool showPrintProgressDialog, bool usePrintingThread)
        {
            return document.Print(showPrintDialog, showPrintProgressDialog, usePrintingThread);
        }
    }
}
