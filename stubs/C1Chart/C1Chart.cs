// Stand-in for ComponentOne C1.Win.C1Chart.C1Chart: a WinForms 2D chart control drawn with GDI+.
// Written from the parts' calls. It holds two chart groups of data series (group 0 on AxisY, group 1 on
// AxisY2), the chart area with its axes and alarm zones, labels, legend, header and footer; it draws them,
// converts between pixels and data values, and gives its picture as an image or a file.
//
// PropBag / SaveChartToString / LoadChartFromString use this stand-in's own XML form, for example
//   <Chart><Header Text="Title" Visible="True"/><Legend Visible="True"/>
//     <Axis Name="AxisY" Text="Volts" Min="0" Max="10"/>
//     <Group Index="0" ChartType="XYPlot"><Series Label="V1" LineColor="Red" Pattern="Solid" Symbol="None"/></Group>
//   </Chart>
// An empty PropBag leaves the defaults: two XYPlot groups with no series.
using System;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Drawing.Imaging;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Text;
using System.Windows.Forms;
using System.Xml;

namespace C1.Win.C1Chart
{
    public class C1Chart : Control, ISupportInitialize
    {
        private string _propBag = "";
        private bool _initializing;
        private BorderStyle _borderStyle = BorderStyle.None;
        private Layout _last;

        public C1Chart()
        {
            SetStyle(ControlStyles.AllPaintingInWmPaint | ControlStyles.OptimizedDoubleBuffer | ControlStyles.ResizeRedraw | ControlStyles.UserPaint | ControlStyles.SupportsTransparentBackColor, true);
            BackColor = Color.White;
            ResetAll();
        }

        private void ResetAll()
        {
            ChartGroups = new ChartGroups(this);
            ChartArea = new Area(this);
            ChartLabels = new ChartLabels(this);
            Legend = new Legend();
            Header = new Title(this, CompassEnum.North);
            Footer = new Title(this, CompassEnum.South);
            Style = new Style();
        }

        public ChartGroups ChartGroups { get; private set; }
        public Area ChartArea { get; private set; }
        public ChartLabels ChartLabels { get; private set; }
        public Legend Legend { get; private set; }
        public Title Header { get; private set; }
        public Title Footer { get; private set; }
        public Style Style { get; private set; }

        public BorderStyle BorderStyle { get => _borderStyle; set { _borderStyle = value; Invalidate(); } }

        /// <summary>The chart's layout as set by the form designer, in this stand-in's XML form (see the file top).</summary>
        [DefaultValue("")]
        public string PropBag
        {
            get => _propBag;
            set
            {
                _propBag = value ?? "";
                ResetAll();
                if (_propBag.Trim().Length > 0) ReadXml(_propBag);
                Changed();
            }
        }

        /// <summary>Raised once, when the chart is first created on its form.</summary>
        public event EventHandler Load;

        protected override void OnCreateControl()
        {
            base.OnCreateControl();
            Load?.Invoke(this, EventArgs.Empty);
        }

        public void BeginInit() { _initializing = true; }
        public void EndInit() { _initializing = false; Changed(); }

        /// <summary>Puts the chart back to its empty state.</summary>
        public void Reset() { ResetAll(); Changed(); }

        internal void Changed()
        {
            if (!_initializing && IsHandleCreated) Invalidate();
        }

        public string SaveChartToString() => WriteXml(true);
        public void LoadChartFromString(string s) { ResetAll(); if (!string.IsNullOrEmpty(s)) ReadXml(s); Changed(); }

        // ---------------------------------------------------------------- images

        public Image GetImage() => GetImage(ClientSize);
        /// <summary>
        /// The format argument is ignored here: the result is always a Bitmap of the client size,
        /// unlike the library, whose GetImage(ImageFormat) gives the picture in the format asked
        /// for.
        /// </summary>
        public Image GetImage(ImageFormat format) => GetImage(ClientSize);
        public Image GetImage(Size size) => GetImage(ImageFormat.Bmp, size);

        /// <summary>
        /// The format is ignored here as well and a Bitmap is always drawn, so a caller that asks
        /// for a vector format still gets a raster image.
        /// </summary>
        public Image GetImage(ImageFormat format, Size size)
        {
            if (size.Width <= 0 || size.Height <= 0) size = ClientSize;
            if (size.Width <= 0 || size.Height <= 0) size = new Size(400, 300);
            var bmp = new Bitmap(size.Width, size.Height);
            using (var g = Graphics.FromImage(bmp)) Render(g, new Rectangle(Point.Empty, size), false);
            return bmp;
        }

        public void SaveImage(string fileName, ImageFormat format) => SaveImage(fileName, format, ClientSize);
        public void SaveImage(string fileName, ImageFormat format, Size size)
        {
            using (var img = GetImage(size)) img.Save(fileName, format);
        }
        public void SaveImage(Stream stream, ImageFormat format) => SaveImage(stream, format, ClientSize);
        public void SaveImage(Stream stream, ImageFormat format, Size size)
        {
            using (var img = GetImage(size)) img.Save(stream, format);
        }

        /// <summary>Copies the chart's picture to the clipboard.</summary>
        public void CopyToClipboard()
        {
            using (var img = GetImage()) Clipboard.SetImage(img);
        }

        // ---------------------------------------------------------------- coordinates

        /// <summary>The chart element under a client pixel: PlotArea (= DataArea) inside the axes, ChartArea around them,
        /// Header, Footer, Legend/LegendEntry, else ChartBasic.</summary>
        public ChartRegionEnum ChartRegionFromCoord(int x, int y)
        {
            var m = _last ?? ComputeLayout(ClientRectangle, null);
            if (m.LegendEntries.Any(r => r.Contains(x, y))) return ChartRegionEnum.LegendEntry;
            if (m.Legend.Contains(x, y)) return ChartRegionEnum.Legend;
            if (m.Header.Contains(x, y)) return ChartRegionEnum.Header;
            if (m.Footer.Contains(x, y)) return ChartRegionEnum.Footer;
            if (m.Plot.Contains(x, y)) return ChartRegionEnum.PlotArea;
            if (m.Area.Contains(x, y)) return ChartRegionEnum.ChartArea;
            return ChartRegionEnum.ChartBasic;
        }

        internal Layout LayoutFor(ChartGroup group)
        {
            var m = _last ?? ComputeLayout(ClientRectangle, null);
            return m.ForGroup(group.Index);
        }

        /// <summary>Data range of the included series on one axis: 0 = X (both groups), 1 = Y (group 0), 2 = Y2 (group 1).</summary>
        internal void DataRange(int axis, ref double min, ref double max)
        {
            for (int gi = 0; gi < 2; gi++)
            {
                if (axis == 1 && gi != 0 || axis == 2 && gi != 1) continue;
                var g = ChartGroups[gi];
                bool polar = g.ChartType == Chart2DTypeEnum.Polar;
                foreach (ChartDataSeries s in g.ChartData.SeriesList)
                {
                    if (!s.IsIncluded || s.Length == 0) continue;
                    double lo, hi;
                    if (axis == 0 && !polar) { lo = s.MinX; hi = s.MaxX; }
                    else if (axis == 0) continue;
                    else { lo = s.MinY; hi = s.MaxY; if (g.ChartType == Chart2DTypeEnum.Bar || polar) { lo = Math.Min(lo, 0); } }
                    min = double.IsNaN(min) ? lo : Math.Min(min, lo);
                    max = double.IsNaN(max) ? hi : Math.Max(max, hi);
                }
            }
        }

        // ---------------------------------------------------------------- layout

        internal class Layout
        {
            public Rectangle Area, Plot, Header, Footer, Legend;
            public Rectangle[] LegendEntries = new Rectangle[0];
            public Axis.AxisScale X, Y, Y2;
            public int Group;

            public Layout ForGroup(int g) { var c = (Layout)MemberwiseClone(); c.Group = g; return c; }
            Axis.AxisScale YS => Group == 1 ? Y2 : Y;
            public double ToPixelX(double v) => Plot.Left + (v - X.Min) / (X.Max - X.Min) * Plot.Width;
            public double ToPixelY(double v) => Plot.Bottom - (v - YS.Min) / (YS.Max - YS.Min) * Plot.Height;
            public double ToDataX(double px) => X.Min + (px - Plot.Left) / Math.Max(1, Plot.Width) * (X.Max - X.Min);
            public double ToDataY(double py) => YS.Min + (Plot.Bottom - py) / Math.Max(1, Plot.Height) * (YS.Max - YS.Min);
        }

        private Layout ComputeLayout(Rectangle bounds, Graphics g)
        {
            bool own = g == null;
            Bitmap scratch = null;
            if (own) { scratch = new Bitmap(1, 1); g = Graphics.FromImage(scratch); }
            try
            {
                var m = new Layout();
                Rectangle r = Rectangle.Inflate(bounds, -4, -4);
                Font f = Font;
                if (Header.Visible && Header.Text.Length > 0)
                {
                    int h = (int)g.MeasureString(Header.Text, Header.Style.FontOr(HeaderFont), r.Width).Height + 4;
                    m.Header = Header.Location.X >= 0 && Header.Location.Y >= 0 ? new Rectangle(Header.Location, new Size(r.Width, h)) : new Rectangle(r.Left, r.Top, r.Width, h);
                    r = Rectangle.FromLTRB(r.Left, r.Top + h, r.Right, r.Bottom);
                }
                if (Footer.Visible && Footer.Text.Length > 0)
                {
                    int h = (int)g.MeasureString(Footer.Text, Footer.Style.FontOr(f), r.Width).Height + 4;
                    m.Footer = new Rectangle(r.Left, r.Bottom - h, r.Width, h);
                    r = Rectangle.FromLTRB(r.Left, r.Top, r.Right, r.Bottom - h);
                }
                var entries = LegendSeries().ToList();
                if (Legend.Visible && entries.Count > 0)
                {
                    Font lf = Legend.Style.FontOr(f);
                    int lh = f.Height + 2;
                    bool sideways = Legend.Compass == CompassEnum.East || Legend.Compass == CompassEnum.West;
                    int w = 26 + (int)entries.Max(s => g.MeasureString(s.Label, lf).Width);
                    var rects = new Rectangle[entries.Count];
                    if (sideways && Legend.Orientation != LegendOrientationEnum.Horizontal || sideways)
                    {
                        w = Math.Min(w + 8, Math.Max(40, r.Width / 2));
                        int x = Legend.Compass == CompassEnum.West ? r.Left : r.Right - w;
                        m.Legend = new Rectangle(x, r.Top, w, Math.Min(r.Height, lh * entries.Count + 6));
                        for (int i = 0; i < rects.Length; i++) rects[i] = new Rectangle(x + 3, r.Top + 3 + i * lh, w - 6, lh);
                        r = Legend.Compass == CompassEnum.West ? Rectangle.FromLTRB(r.Left + w + 4, r.Top, r.Right, r.Bottom) : Rectangle.FromLTRB(r.Left, r.Top, r.Right - w - 4, r.Bottom);
                    }
                    else
                    {
                        int perRow = Math.Max(1, r.Width / Math.Max(1, w));
                        int rows = (entries.Count + perRow - 1) / perRow;
                        int y = Legend.Compass == CompassEnum.North ? r.Top : r.Bottom - rows * lh - 6;
                        m.Legend = new Rectangle(r.Left, y, r.Width, rows * lh + 6);
                        for (int i = 0; i < rects.Length; i++) rects[i] = new Rectangle(r.Left + 3 + (i % perRow) * w, y + 3 + (i / perRow) * lh, w, lh);
                        r = Legend.Compass == CompassEnum.North ? Rectangle.FromLTRB(r.Left, r.Top + m.Legend.Height + 2, r.Right, r.Bottom) : Rectangle.FromLTRB(r.Left, r.Top, r.Right, r.Bottom - m.Legend.Height - 2);
                    }
                    m.LegendEntries = rects;
                }
                m.Area = r;
                m.X = ChartArea.AxisX.Scale();
                m.Y = ChartArea.AxisY.Scale();
                m.Y2 = ChartArea.AxisY2.Scale();

                int th = f.Height;
                var ax = ChartArea.AxisX; var ay = ChartArea.AxisY; var ay2 = ChartArea.AxisY2;
                bool labelsY = ay.Visible && ay.TickLabels != TickLabelsEnum.None;
                int left = 6, right = 10, top = th / 2 + 2, bottom = 6;
                if (ay.Visible)
                {
                    if (labelsY) left += (int)Math.Max(g.MeasureString(ay.Format(m.Y.Min), f).Width, g.MeasureString(ay.Format(m.Y.Max), f).Width) + 6;
                    if (ay.Text.Length > 0) left += th + 4;
                }
                if (ay2.Visible && GroupHasSeries(1))
                {
                    right += (int)Math.Max(g.MeasureString(ay2.Format(m.Y2.Min), f).Width, g.MeasureString(ay2.Format(m.Y2.Max), f).Width) + 6;
                    if (ay2.Text.Length > 0) right += th + 4;
                }
                if (ax.Visible)
                {
                    if (ax.TickLabels != TickLabelsEnum.None) bottom += th + 6;
                    if (ax.Text.Length > 0) bottom += th + 4;
                }
                m.Plot = Rectangle.FromLTRB(r.Left + left, r.Top + top, Math.Max(r.Left + left + 10, r.Right - right), Math.Max(r.Top + top + 10, r.Bottom - bottom));
                if (ChartGroups[0].ChartType == Chart2DTypeEnum.Polar)
                {
                    int side = Math.Min(m.Plot.Width, m.Plot.Height);
                    m.Plot = new Rectangle(m.Plot.Left + (m.Plot.Width - side) / 2, m.Plot.Top + (m.Plot.Height - side) / 2, side, side);
                }
                return m;
            }
            finally
            {
                if (own) { g.Dispose(); scratch.Dispose(); }
            }
        }

        private Font HeaderFont => new Font(Font.FontFamily, Font.Size + 2, FontStyle.Bold);

        private bool GroupHasSeries(int gi) => ChartGroups[gi].ChartData.SeriesList.Items.Any(s => s.IsIncluded && s.Length > 0);

        private System.Collections.Generic.IEnumerable<ChartDataSeries> LegendSeries()
        {
            for (int gi = 0; gi < 2; gi++)
                foreach (ChartDataSeries s in ChartGroups[gi].ChartData.SeriesList)
                    if (s.InLegend) yield return s;
        }

        // ---------------------------------------------------------------- drawing

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            Render(e.Graphics, ClientRectangle, true);
        }

        private void Render(Graphics g, Rectangle bounds, bool keepLayout)
        {
            g.SmoothingMode = SmoothingMode.AntiAlias;
            g.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAlias;
            using (var b = new SolidBrush(Style.BackColor.A > 0 ? Style.BackColor : BackColor)) g.FillRectangle(b, bounds);
            var m = ComputeLayout(bounds, g);
            if (keepLayout) _last = m;
            Font f = Font;

            if (m.Header.Height > 0) DrawText(g, Header.Text, Header.Style.FontOr(HeaderFont), Header.Style.ForeColor, m.Header, StringAlignment.Center);
            if (m.Footer.Height > 0) DrawText(g, Footer.Text, Footer.Style.FontOr(f), Footer.Style.ForeColor, m.Footer, StringAlignment.Center);

            using (var pb = new SolidBrush(ChartArea.PlotArea.BackColor)) g.FillRectangle(pb, m.Plot);

            bool polar = ChartGroups[0].ChartType == Chart2DTypeEnum.Polar;
            if (polar) DrawPolarFrame(g, m, f); else DrawAxes(g, m, f);

            var clip = g.Clip;
            g.SetClip(m.Plot);
            if (!polar) DrawAlarmZones(g, m);
            for (int gi = 0; gi < 2; gi++)
            {
                var grp = ChartGroups[gi];
                if (!grp.Visible) continue;
                var gm = m.ForGroup(gi);
                var list = grp.ChartData.SeriesList.Items.Where(s => s.IsDrawn).ToList();
                for (int si = 0; si < list.Count; si++)
                {
                    // Only Polar and Bar get their own drawing in this stub, and every other chart
                    // type falls through to lines and symbols, unlike the library, which draws its
                    // other types, such as pie or area charts, in their own way.
                    if (grp.ChartType == Chart2DTypeEnum.Polar) DrawPolarSeries(g, gm, list[si]);
                    else if (grp.ChartType == Chart2DTypeEnum.Bar) DrawBars(g, gm, list[si], si, list.Count);
                    else DrawLineSeries(g, gm, list[si]);
                }
            }
            g.Clip = clip;
            if (ChartLabels.Visible) DrawLabels(g, m, f);
            if (m.Legend.Width > 0) DrawLegend(g, m);
            if (_borderStyle != BorderStyle.None)
                g.DrawRectangle(Pens.Gray, bounds.Left, bounds.Top, bounds.Width - 1, bounds.Height - 1);
        }

        private static void DrawText(Graphics g, string text, Font font, Color color, RectangleF r, StringAlignment align)
        {
            using (var sf = new StringFormat { Alignment = align, LineAlignment = StringAlignment.Center })
            using (var b = new SolidBrush(color.A == 0 ? Color.Black : color))
                g.DrawString(text, font, b, r, sf);
        }

        // An axis without a finite range (an empty chart's may end at infinity) has no ticks; any other at most 501,
        // counted, so that the loop ends also where a step is too small to move the value along.
        private static System.Collections.Generic.IEnumerable<double> Ticks(double min, double max, double step)
        {
            if (double.IsNaN(max - min) || double.IsInfinity(max - min)) yield break;
            if (step <= 0 || (max - min) / step > 500) step = Axis.NiceStep((max - min) / 6);
            double first = Math.Ceiling(min / step - 1e-9) * step;
            for (int i = 0; i <= 500 && first + i * step <= max + step * 1e-9; i++) yield return first + i * step;
        }

        private void DrawAxes(Graphics g, Layout m, Font f)
        {
            var ax = ChartArea.AxisX; var ay = ChartArea.AxisY; var ay2 = ChartArea.AxisY2;
            var p = m.Plot;
            using (var gridPen = new Pen(Color.Gainsboro))
            {
                // grid
                if (ax.GridMajor.Visible || ax.GridMinor.Visible)
                {
                    double step = ax.GridMajor.Visible ? (ax.GridMajor.SpacingValue > 0 ? ax.GridMajor.SpacingValue : m.X.Major) : (ax.GridMinor.SpacingValue > 0 ? ax.GridMinor.SpacingValue : m.X.Minor);
                    gridPen.Color = ax.GridMajor.Visible ? ax.GridMajor.Color : ax.GridMinor.Color;
                    foreach (double v in Ticks(m.X.Min, m.X.Max, step)) { float x = (float)m.ToPixelX(v); g.DrawLine(gridPen, x, p.Top, x, p.Bottom); }
                }
                if (ay.GridMajor.Visible || ay.GridMinor.Visible)
                {
                    double step = ay.GridMajor.Visible ? (ay.GridMajor.SpacingValue > 0 ? ay.GridMajor.SpacingValue : m.Y.Major) : (ay.GridMinor.SpacingValue > 0 ? ay.GridMinor.SpacingValue : m.Y.Minor);
                    gridPen.Color = ay.GridMajor.Visible ? ay.GridMajor.Color : ay.GridMinor.Color;
                    foreach (double v in Ticks(m.Y.Min, m.Y.Max, step)) { float y = (float)m.ToPixelY(v); g.DrawLine(gridPen, p.Left, y, p.Right, y); }
                }
            }
            g.DrawRectangle(Pens.Black, p);
            using (var tb = new SolidBrush(Color.Black))
            using (var sfc = new StringFormat { Alignment = StringAlignment.Center })
            using (var sfr = new StringFormat { Alignment = StringAlignment.Far, LineAlignment = StringAlignment.Center })
            using (var sfl = new StringFormat { Alignment = StringAlignment.Near, LineAlignment = StringAlignment.Center })
            {
                if (ax.Visible)
                {
                    tb.Color = ax.ForeColor;
                    Font af = ax.Font ?? f;
                    float lastRight = float.MinValue;
                    foreach (double v in Ticks(m.X.Min, m.X.Max, m.X.Major))
                    {
                        float x = (float)m.ToPixelX(v);
                        if (ax.TickMajor != TickMarksEnum.None) g.DrawLine(Pens.Black, x, p.Bottom, x, p.Bottom + 4);
                        if (ax.TickLabels == TickLabelsEnum.None) continue;
                        string s = ax.Format(v);
                        float w = g.MeasureString(s, af).Width;
                        if (x - w / 2 < lastRight) continue;
                        g.DrawString(s, af, tb, x, p.Bottom + 5, sfc);
                        lastRight = x + w / 2 + 2;
                    }
                    if (ax.Text.Length > 0)
                        g.DrawString(ax.Text, af, tb, new RectangleF(p.Left, p.Bottom + 6 + (ax.TickLabels == TickLabelsEnum.None ? 0 : af.Height + 4), p.Width, af.Height + 2), sfc);
                }
                if (ay.Visible) DrawYAxis(g, m, ay, m.Y, f, tb, sfr, false);
                if (ay2.Visible && GroupHasSeries(1)) DrawYAxis(g, m, ay2, m.Y2, f, tb, sfl, true);
            }
        }

        private void DrawYAxis(Graphics g, Layout m, Axis a, Axis.AxisScale sc, Font f, SolidBrush tb, StringFormat sf, bool right)
        {
            var p = m.Plot;
            Font af = a.Font ?? f;
            tb.Color = a.ForeColor;
            var gm = m.ForGroup(right ? 1 : 0);
            float widest = 0;
            foreach (double v in Ticks(sc.Min, sc.Max, sc.Major))
            {
                float y = (float)gm.ToPixelY(v);
                float x0 = right ? p.Right : p.Left;
                if (a.TickMajor != TickMarksEnum.None) g.DrawLine(Pens.Black, x0, y, right ? x0 + 4 : x0 - 4, y);
                if (a.TickLabels == TickLabelsEnum.None) continue;
                string s = a.Format(v);
                widest = Math.Max(widest, g.MeasureString(s, af).Width);
                g.DrawString(s, af, tb, right ? x0 + 5 : x0 - 5, y, sf);
            }
            if (a.Text.Length > 0)
            {
                var state = g.Save();
                float x = right ? p.Right + 8 + widest : p.Left - 8 - widest - af.Height;
                g.TranslateTransform(x + af.Height / 2f, p.Top + p.Height / 2f);
                g.RotateTransform(right ? 90 : -90);
                using (var sfc = new StringFormat { Alignment = StringAlignment.Center, LineAlignment = StringAlignment.Center })
                    g.DrawString(a.Text, af, tb, 0, 0, sfc);
                g.Restore(state);
            }
        }

        private void DrawPolarFrame(Graphics g, Layout m, Font f)
        {
            var p = m.Plot;
            var c = new PointF(p.Left + p.Width / 2f, p.Top + p.Height / 2f);
            double rmax = Math.Max(Math.Abs(m.Y.Max), 1e-12);
            using (var gridPen = new Pen(Color.Gainsboro))
            {
                foreach (double v in Ticks(0, rmax, m.Y.Major))
                {
                    float rr = (float)(v / rmax * p.Width / 2);
                    if (rr <= 0) continue;
                    g.DrawEllipse(gridPen, c.X - rr, c.Y - rr, 2 * rr, 2 * rr);
                    g.DrawString(ChartArea.AxisY.Format(v), f, Brushes.Gray, c.X + 2, c.Y - rr);
                }
                for (int deg = 0; deg < 360; deg += 30)
                {
                    double a = deg * Math.PI / 180;
                    g.DrawLine(gridPen, c, new PointF((float)(c.X + Math.Cos(a) * p.Width / 2), (float)(c.Y - Math.Sin(a) * p.Width / 2)));
                }
            }
            g.DrawEllipse(Pens.Black, p);
        }

        private PointF PolarPoint(Layout m, double angleDeg, double radius)
        {
            var p = m.Plot;
            double rmax = Math.Max(Math.Abs(m.Y.Max), 1e-12);
            double a = angleDeg * Math.PI / 180, r = radius / rmax * p.Width / 2;
            return new PointF((float)(p.Left + p.Width / 2.0 + Math.Cos(a) * r), (float)(p.Top + p.Height / 2.0 - Math.Sin(a) * r));
        }

        private void DrawPolarSeries(Graphics g, Layout m, ChartDataSeries s)
        {
            var pts = new System.Collections.Generic.List<PointF>();
            for (int i = 0; i < s.Length; i++)
            {
                double x = s.XAt(i), y = s.Y.GetDouble(i);
                if (s.IsHole(x) || s.IsHole(y)) continue;
                pts.Add(PolarPoint(m, x, y));
            }
            DrawPolyline(g, s, pts);
        }

        private void DrawLineSeries(Graphics g, Layout m, ChartDataSeries s)
        {
            int n = s.Length;
            var run = new System.Collections.Generic.List<PointF>(Math.Min(n, 100000));
            var all = new System.Collections.Generic.List<PointF>();
            using (var pen = s.LineStyle.MakePen())
            {
                for (int i = 0; i < n; i++)
                {
                    double x = s.XAt(i), y = s.Y.GetDouble(i);
                    if (s.IsHole(x) || s.IsHole(y))
                    {
                        if (run.Count > 1 && s.LineStyle.Pattern != LinePatternEnum.None) g.DrawLines(pen, run.ToArray());
                        run.Clear();
                        continue;
                    }
                    var pt = new PointF(Clamp(m.ToPixelX(x)), Clamp(m.ToPixelY(y)));
                    run.Add(pt);
                    all.Add(pt);
                }
                if (run.Count > 1 && s.LineStyle.Pattern != LinePatternEnum.None) g.DrawLines(pen, run.ToArray());
            }
            DrawSymbols(g, s, all, m);
        }

        private static float Clamp(double v) => (float)Math.Max(-100000, Math.Min(100000, v));

        private void DrawPolyline(Graphics g, ChartDataSeries s, System.Collections.Generic.List<PointF> pts)
        {
            if (pts.Count > 1 && s.LineStyle.Pattern != LinePatternEnum.None)
                using (var pen = s.LineStyle.MakePen()) g.DrawLines(pen, pts.ToArray());
            DrawSymbols(g, s, pts, null);
        }

        private static void DrawSymbols(Graphics g, ChartDataSeries s, System.Collections.Generic.List<PointF> pts, Layout m)
        {
            var st = s.SymbolStyle;
            if (st.Shape == SymbolShapeEnum.None || pts.Count > 5000) return;
            float h = Math.Max(2, st.Size) / 2f;
            using (var b = new SolidBrush(st.Color))
            using (var pen = new Pen(st.OutlineColor.IsEmpty ? st.Color : st.OutlineColor, Math.Max(1, st.OutlineWidth)))
                foreach (var p in pts)
                {
                    switch (st.Shape)
                    {
                        case SymbolShapeEnum.Dot: g.FillEllipse(b, p.X - h, p.Y - h, 2 * h, 2 * h); break;
                        case SymbolShapeEnum.Box: g.FillRectangle(b, p.X - h, p.Y - h, 2 * h, 2 * h); break;
                        case SymbolShapeEnum.Square: g.DrawRectangle(pen, p.X - h, p.Y - h, 2 * h, 2 * h); break;
                        case SymbolShapeEnum.Tri: g.FillPolygon(b, new[] { new PointF(p.X, p.Y - h), new PointF(p.X + h, p.Y + h), new PointF(p.X - h, p.Y + h) }); break;
                        case SymbolShapeEnum.InvertedTri: g.FillPolygon(b, new[] { new PointF(p.X, p.Y + h), new PointF(p.X + h, p.Y - h), new PointF(p.X - h, p.Y - h) }); break;
                        case SymbolShapeEnum.Cross: g.DrawLine(pen, p.X - h, p.Y - h, p.X + h, p.Y + h); g.DrawLine(pen, p.X - h, p.Y + h, p.X + h, p.Y - h); break;
                        case SymbolShapeEnum.VerticalLine:
                            if (m != null) g.DrawLine(pen, p.X, m.Plot.Top, p.X, m.Plot.Bottom); else g.DrawLine(pen, p.X, p.Y - h, p.X, p.Y + h);
                            break;
                    }
                }
        }

        private void DrawBars(Graphics g, Layout m, ChartDataSeries s, int index, int count)
        {
            int n = s.Length;
            if (n == 0) return;
            double slot = (m.X.Max - m.X.Min) / Math.Max(1, n + 1);
            if (n > 1) slot = Math.Abs(s.XAt(n - 1) - s.XAt(0)) / (n - 1);
            double pxSlot = Math.Abs(m.ToPixelX(m.X.Min + slot) - m.ToPixelX(m.X.Min));
            float w = (float)Math.Max(1, pxSlot * ChartGroups[m.Group].Bar.ClusterWidth / 100.0 / Math.Max(1, count));
            float y0 = Math.Max(m.Plot.Top, Math.Min(m.Plot.Bottom, Clamp(m.ToPixelY(0))));
            using (var b = new SolidBrush(s.LineStyle.Color))
                for (int i = 0; i < n; i++)
                {
                    double x = s.XAt(i), y = s.Y.GetDouble(i);
                    if (s.IsHole(x) || s.IsHole(y)) continue;
                    float px = (float)m.ToPixelX(x) - w * count / 2 + w * index;
                    float py = Clamp(m.ToPixelY(y));
                    g.FillRectangle(b, px, Math.Min(py, y0), w, Math.Abs(y0 - py));
                }
        }

        private void DrawAlarmZones(Graphics g, Layout m)
        {
            foreach (AlarmZone z in ChartArea.PlotArea.AlarmZones)
            {
                if (!z.Visible) continue;
                var gm = m.ForGroup(z.GroupIndex);
                float x1 = Clamp(gm.ToPixelX(Math.Min(z.NearExtent, z.FarExtent))), x2 = Clamp(gm.ToPixelX(Math.Max(z.NearExtent, z.FarExtent)));
                float y1 = Clamp(gm.ToPixelY(Math.Max(z.UpperExtent, z.LowerExtent))), y2 = Clamp(gm.ToPixelY(Math.Min(z.UpperExtent, z.LowerExtent)));
                using (var b = new SolidBrush(z.BackColor)) g.FillRectangle(b, x1, y1, x2 - x1, y2 - y1);
            }
        }

        private void DrawLabels(Graphics g, Layout m, Font f)
        {
            foreach (Label l in ChartLabels.LabelsCollection)
            {
                if (!l.Visible || string.IsNullOrEmpty(l.Text)) continue;
                var gm = m.ForGroup(Math.Max(0, Math.Min(1, l.AttachMethodData.GroupIndex)));
                var d = l.AttachMethodData;
                PointF anchor;
                bool polar = ChartGroups[gm.Group].ChartType == Chart2DTypeEnum.Polar;
                switch (l.AttachMethod)
                {
                    case AttachMethodEnum.Coordinate:
                        anchor = new PointF((float)d.X, (float)d.Y);
                        break;
                    case AttachMethodEnum.DataCoordinate:
                        anchor = polar ? PolarPoint(gm, d.X, d.Y) : new PointF(Clamp(gm.ToPixelX(d.X)), Clamp(gm.ToPixelY(d.Y)));
                        break;
                    default:
                        var list = ChartGroups[gm.Group].ChartData.SeriesList;
                        if (d.SeriesIndex < 0 || d.SeriesIndex >= list.Count) continue;
                        var s = list[d.SeriesIndex];
                        if (d.PointIndex < 0 || d.PointIndex >= s.Length) continue;
                        double x = s.XAt(d.PointIndex);
                        double y = l.AttachMethod == AttachMethodEnum.DataIndexY ? d.Y : s.Y.GetDouble(d.PointIndex);
                        anchor = polar ? PolarPoint(gm, x, y) : new PointF(Clamp(gm.ToPixelX(x)), Clamp(gm.ToPixelY(y)));
                        break;
                }
                Font lf = l.Style.Font ?? ChartLabels.DefaultLabelStyle.Font ?? f;
                SizeF sz = g.MeasureString(l.Text, lf);
                float off = l.Offset + 2, dx = 0, dy = 0;
                switch (l.Compass)
                {
                    case LabelCompassEnum.North: dx = -sz.Width / 2; dy = -sz.Height - off; break;
                    case LabelCompassEnum.South: dx = -sz.Width / 2; dy = off; break;
                    case LabelCompassEnum.East: case LabelCompassEnum.Right: dx = off; dy = -sz.Height / 2; break;
                    case LabelCompassEnum.West: case LabelCompassEnum.Left: dx = -sz.Width - off; dy = -sz.Height / 2; break;
                    case LabelCompassEnum.NorthEast: dx = off; dy = -sz.Height - off; break;
                    case LabelCompassEnum.NorthWest: dx = -sz.Width - off; dy = -sz.Height - off; break;
                    case LabelCompassEnum.SouthEast: dx = off; dy = off; break;
                    case LabelCompassEnum.SouthWest: dx = -sz.Width - off; dy = off; break;
                    default: dx = -sz.Width / 2; dy = -sz.Height - off; break;
                }
                var box = new RectangleF(anchor.X + dx, anchor.Y + dy, sz.Width, sz.Height);
                if (l.Style.BackColor.A > 0) using (var bb = new SolidBrush(l.Style.BackColor)) g.FillRectangle(bb, box);
                if (l.Connected && l.Offset > 0)
                    using (var lp = new Pen(l.Style.ForeColor.A == 0 ? Color.Black : l.Style.ForeColor))
                        g.DrawLine(lp, anchor, new PointF(box.Left + box.Width / 2, dy < 0 ? box.Bottom : box.Top));
                using (var tb = new SolidBrush(l.Style.ForeColor.A == 0 ? Color.Black : l.Style.ForeColor))
                    g.DrawString(l.Text, lf, tb, box.Location);
            }
        }

        private void DrawLegend(Graphics g, Layout m)
        {
            Font lf = Legend.Style.FontOr(Font);
            if (Legend.Style.BackColor.A > 0) using (var b = new SolidBrush(Legend.Style.BackColor)) g.FillRectangle(b, m.Legend);
            var entries = LegendSeries().ToList();
            using (var tb = new SolidBrush(Legend.Style.ForeColor.A == 0 ? Color.Black : Legend.Style.ForeColor))
                for (int i = 0; i < entries.Count && i < m.LegendEntries.Length; i++)
                {
                    var r = m.LegendEntries[i];
                    var s = entries[i];
                    float cy = r.Top + r.Height / 2f;
                    if (s.LineStyle.Pattern != LinePatternEnum.None)
                        using (var pen = s.LineStyle.MakePen()) g.DrawLine(pen, r.Left, cy, r.Left + 18, cy);
                    DrawSymbols(g, s, new System.Collections.Generic.List<PointF> { new PointF(r.Left + 9, cy) }, null);
                    var color = s.IsDrawn ? tb : Brushes.Gray;
                    g.DrawString(s.Label, lf, color, r.Left + 22, r.Top);
                }
        }

        // ---------------------------------------------------------------- XML form

        private static string Num(double v) => v.ToString("R", CultureInfo.InvariantCulture);
        private static double ParseNum(string s) => double.Parse(s, NumberStyles.Float, CultureInfo.InvariantCulture);

        private string WriteXml(bool withData)
        {
            var sb = new StringBuilder();
            using (var w = XmlWriter.Create(sb, new XmlWriterSettings { OmitXmlDeclaration = true }))
            {
                w.WriteStartElement("Chart");
                WriteTitle(w, "Header", Header);
                WriteTitle(w, "Footer", Footer);
                w.WriteStartElement("Legend");
                w.WriteAttributeString("Visible", Legend.Visible.ToString());
                w.WriteAttributeString("Compass", Legend.Compass.ToString());
                w.WriteEndElement();
                foreach (Axis a in ChartArea.Axes)
                {
                    w.WriteStartElement("Axis");
                    w.WriteAttributeString("Name", a.Name);
                    w.WriteAttributeString("Text", a.Text);
                    w.WriteAttributeString("Visible", a.Visible.ToString());
                    if (!a.AutoMin) w.WriteAttributeString("Min", Num(a.Min));
                    if (!a.AutoMax) w.WriteAttributeString("Max", Num(a.Max));
                    if (!a.AutoMajor) w.WriteAttributeString("UnitMajor", Num(a.UnitMajor));
                    if (a.AnnoFormatString.Length > 0) w.WriteAttributeString("Format", a.AnnoFormatString);
                    w.WriteAttributeString("Grid", a.GridMajor.Visible.ToString());
                    w.WriteEndElement();
                }
                for (int gi = 0; gi < 2; gi++)
                {
                    var grp = ChartGroups[gi];
                    w.WriteStartElement("Group");
                    w.WriteAttributeString("Index", gi.ToString());
                    w.WriteAttributeString("ChartType", grp.ChartType.ToString());
                    foreach (ChartDataSeries s in grp.ChartData.SeriesList)
                    {
                        w.WriteStartElement("Series");
                        w.WriteAttributeString("Label", s.Label);
                        w.WriteAttributeString("Display", s.Display.ToString());
                        w.WriteAttributeString("LineColor", ColorTranslator.ToHtml(s.LineStyle.Color));
                        w.WriteAttributeString("Pattern", s.LineStyle.Pattern.ToString());
                        w.WriteAttributeString("Thickness", s.LineStyle.Thickness.ToString());
                        w.WriteAttributeString("Symbol", s.SymbolStyle.Shape.ToString());
                        w.WriteAttributeString("SymbolColor", ColorTranslator.ToHtml(s.SymbolStyle.Color));
                        w.WriteAttributeString("SymbolSize", s.SymbolStyle.Size.ToString());
                        if (withData)
                        {
                            w.WriteAttributeString("X", string.Join(" ", Enumerable.Range(0, s.X.Length).Select(i => Num(s.X.GetDouble(i)))));
                            w.WriteAttributeString("Y", string.Join(" ", Enumerable.Range(0, s.Y.Length).Select(i => Num(s.Y.GetDouble(i)))));
                        }
                        w.WriteEndElement();
                    }
                    w.WriteEndElement();
                }
                if (withData)
                    foreach (Label l in ChartLabels.LabelsCollection)
                    {
                        w.WriteStartElement("Label");
                        w.WriteAttributeString("Text", l.Text);
                        w.WriteAttributeString("Name", l.Name);
                        w.WriteAttributeString("Visible", l.Visible.ToString());
                        w.WriteAttributeString("Compass", l.Compass.ToString());
                        w.WriteAttributeString("Attach", l.AttachMethod.ToString());
                        w.WriteAttributeString("Group", l.AttachMethodData.GroupIndex.ToString());
                        w.WriteAttributeString("Series", l.AttachMethodData.SeriesIndex.ToString());
                        w.WriteAttributeString("Point", l.AttachMethodData.PointIndex.ToString());
                        w.WriteAttributeString("X", Num(l.AttachMethodData.X));
                        w.WriteAttributeString("Y", Num(l.AttachMethodData.Y));
                        w.WriteAttributeString("Color", ColorTranslator.ToHtml(l.Style.ForeColor));
                        w.WriteEndElement();
                    }
                w.WriteEndElement();
            }
            return sb.ToString();
        }

        private static void WriteTitle(XmlWriter w, string name, Title t)
        {
            w.WriteStartElement(name);
            w.WriteAttributeString("Text", t.Text);
            w.WriteAttributeString("Visible", t.Visible.ToString());
            w.WriteEndElement();
        }

        private static string Attr(XmlElement e, string name) => e.HasAttribute(name) ? e.GetAttribute(name) : null;
        private static T EnumAttr<T>(XmlElement e, string name, T fallback) where T : struct
            => Attr(e, name) != null && Enum.TryParse(Attr(e, name), true, out T v) ? v : fallback;
        private static bool BoolAttr(XmlElement e, string name, bool fallback)
            => Attr(e, name) != null && bool.TryParse(Attr(e, name), out bool v) ? v : fallback;

        private void ReadXml(string xml)
        {
            var doc = new XmlDocument();
            doc.LoadXml(xml);
            foreach (XmlNode n in doc.DocumentElement.ChildNodes)
            {
                if (!(n is XmlElement e)) continue;
                switch (e.Name)
                {
                    case "Header":
                    case "Footer":
                        var t = e.Name == "Header" ? Header : Footer;
                        t.Text = Attr(e, "Text") ?? "";
                        t.Visible = BoolAttr(e, "Visible", t.Text.Length > 0);
                        break;
                    case "Legend":
                        Legend.Visible = BoolAttr(e, "Visible", true);
                        Legend.Compass = EnumAttr(e, "Compass", Legend.Compass);
                        break;
                    case "Axis":
                        Axis a = null;
                        foreach (Axis x in ChartArea.Axes) if (string.Equals(x.Name, Attr(e, "Name"), StringComparison.OrdinalIgnoreCase) || string.Equals("Axis" + x.Name, Attr(e, "Name"), StringComparison.OrdinalIgnoreCase)) a = x;
                        if (a == null) break;
                        a.Text = Attr(e, "Text") ?? "";
                        a.Visible = BoolAttr(e, "Visible", a.Visible);
                        if (Attr(e, "Min") != null) a.Min = ParseNum(Attr(e, "Min"));
                        if (Attr(e, "Max") != null) a.Max = ParseNum(Attr(e, "Max"));
                        if (Attr(e, "UnitMajor") != null) a.UnitMajor = ParseNum(Attr(e, "UnitMajor"));
                        if (Attr(e, "Format") != null) a.AnnoFormatString = Attr(e, "Format");
                        a.GridMajor.Visible = BoolAttr(e, "Grid", false);
                        break;
                    case "Group":
                        int gi = int.Parse(Attr(e, "Index") ?? "0", CultureInfo.InvariantCulture);
                        var grp = ChartGroups[gi];
                        grp.ChartType = EnumAttr(e, "ChartType", Chart2DTypeEnum.XYPlot);
                        foreach (XmlNode sn in e.ChildNodes)
                        {
                            if (!(sn is XmlElement se) || se.Name != "Series") continue;
                            var s = grp.ChartData.SeriesList.AddNewSeries();
                            s.Label = Attr(se, "Label") ?? "";
                            s.Display = EnumAttr(se, "Display", SeriesDisplayEnum.Show);
                            if (Attr(se, "LineColor") != null) s.LineStyle.Color = ColorTranslator.FromHtml(Attr(se, "LineColor"));
                            s.LineStyle.Pattern = EnumAttr(se, "Pattern", LinePatternEnum.Solid);
                            if (Attr(se, "Thickness") != null) s.LineStyle.Thickness = int.Parse(Attr(se, "Thickness"), CultureInfo.InvariantCulture);
                            s.SymbolStyle.Shape = EnumAttr(se, "Symbol", SymbolShapeEnum.None);
                            s.SymbolStyle.Color = Attr(se, "SymbolColor") != null ? ColorTranslator.FromHtml(Attr(se, "SymbolColor")) : s.LineStyle.Color;
                            if (Attr(se, "SymbolSize") != null) s.SymbolStyle.Size = int.Parse(Attr(se, "SymbolSize"), CultureInfo.InvariantCulture);
                            if (!string.IsNullOrEmpty(Attr(se, "X"))) s.X.CopyDataIn(Attr(se, "X").Split(' ').Select(ParseNum).ToArray());
                            if (!string.IsNullOrEmpty(Attr(se, "Y"))) s.Y.CopyDataIn(Attr(se, "Y").Split(' ').Select(ParseNum).ToArray());
                        }
                        break;
                    case "Label":
                        var l = ChartLabels.LabelsCollection.AddNewLabel();
                        l.Text = Attr(e, "Text") ?? "";
                        l.Name = Attr(e, "Name") ?? "";
                        l.Visible = BoolAttr(e, "Visible", true);
                        l.Compass = EnumAttr(e, "Compass", LabelCompassEnum.North);
                        l.AttachMethod = EnumAttr(e, "Attach", AttachMethodEnum.Coordinate);
                        l.AttachMethodData.GroupIndex = int.Parse(Attr(e, "Group") ?? "0", CultureInfo.InvariantCulture);
                        l.AttachMethodData.SeriesIndex = int.Parse(Attr(e, "Series") ?? "0", CultureInfo.InvariantCulture);
                        l.AttachMethodData.PointIndex = int.Parse(Attr(e, "Point") ?? "0", CultureInfo.InvariantCulture);
                        l.AttachMethodData.X = ParseNum(Attr(e, "X") ?? "0");
                        l.AttachMethodData.Y = ParseNum(Attr(e, "Y") ?? "0");
                        if (Attr(e, "Color") != null) l.Style.ForeColor = ColorTranslator.FromHtml(Attr(e, "Color"));
                        break;
                }
            }
        }
    }
}
