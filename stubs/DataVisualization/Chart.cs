// Stand-in for System.Windows.Forms.DataVisualization.Charting (the MS Chart control), written from the parts' calls.
// A plain chart: it holds chart areas, series of data points, and legends, draws pie and doughnut series as rings
// of slices (from the top, clockwise, each point's Y its share) and other (enabled) series as lines on their area's axis
// range where it is set, and its HitTest finds the slice under a pixel with the same geometry it draws. Areas and inner
// plots are placed by their ElementPosition percentages, as the real control places them.
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Drawing;
using System.Linq;

namespace System.Windows.Forms.DataVisualization.Charting
{
    public enum SeriesChartType { Point, FastPoint, Line, FastLine, Spline, Column, Bar, Area, Pie, Doughnut }
    public enum ChartElementType { Nothing, Title, PlottingArea, Axis, TickMarks, Gridlines, StripLines, AxisLabelImage, AxisLabels, AxisTitle, ScrollBarThumbTracker, ScrollBarSmallDecrement, ScrollBarSmallIncrement, ScrollBarLargeDecrement, ScrollBarLargeIncrement, ScrollBarZoomReset, DataPoint, DataPointLabel, LegendArea, LegendTitle, LegendHeader, LegendItem, Annotation }
    public enum ChartImageAlignmentStyle { TopLeft, Top, TopRight, Right, BottomRight, Bottom, BottomLeft, Left, Center }
    public enum ChartImageWrapMode { Tile, TileFlipX, TileFlipXY, TileFlipY, Unscaled, Scaled }

    /// <summary>Place and size of an element, in percent of its container.</summary>
    public class ElementPosition
    {
        public ElementPosition() { Auto = true; }
        public ElementPosition(float x, float y, float width, float height) { X = x; Y = y; Width = width; Height = height; }
        public float X { get; set; }
        public float Y { get; set; }
        public float Width { get; set; }
        public float Height { get; set; }
        public bool Auto { get; set; }

        /// <summary>
        /// An Auto position returns the whole container here. The real control's automatic layout
        /// shrinks areas and plots to leave room for titles, legends and axis labels.
        /// </summary>
        internal RectangleF Within(RectangleF outer)
        {
            if (Auto) return outer;
            return new RectangleF(outer.X + outer.Width * X / 100f, outer.Y + outer.Height * Y / 100f, outer.Width * Width / 100f, outer.Height * Height / 100f);
        }
    }

    public abstract class ChartNamedElement
    {
        public string Name { get; set; }
        public object Tag { get; set; }
    }

    public class ChartNamedElementCollection<T> : Collection<T> where T : ChartNamedElement
    {
        public T this[string name]
        {
            get
            {
                var found = this.FirstOrDefault(e => e.Name == name);
                if (found == null) throw new ArgumentException("A chart element with the name '" + name + "' could not be found in the '" + GetType().Name + "'.");
                return found;
            }
        }
        internal Chart Owner { get; set; }
        /// <summary>
        /// Here only inserts and clears repaint the chart, and removing an element does not. The
        /// real control redraws after any change to these collections.
        /// </summary>
        protected override void InsertItem(int index, T item) { base.InsertItem(index, item); Owner?.Invalidate(); }
        protected override void ClearItems() { base.ClearItems(); Owner?.Invalidate(); }
    }

    public class ChartArea : ChartNamedElement
    {
        public ChartArea() : this("") { }
        public ChartArea(string name) { Name = name; Visible = true; Position = new ElementPosition(); InnerPlotPosition = new ElementPosition(); BackColor = Color.Empty; }
        public ElementPosition Position { get; set; }
        public ElementPosition InnerPlotPosition { get; set; }
        /// <summary>
        /// The back image and its alignment and wrap mode are stored but never drawn here, unlike
        /// the real control.
        /// </summary>
        public string BackImage { get; set; }
        public ChartImageAlignmentStyle BackImageAlignment { get; set; }
        public ChartImageWrapMode BackImageWrapMode { get; set; }
        public Color BackColor { get; set; }
        public bool Visible { get; set; }
        public Axis AxisX { get; } = new Axis();
        public Axis AxisY { get; } = new Axis();
    }

    public class LabelStyle { public string Format { get; set; } = ""; }

    /// <summary>An axis of a chart area: its title, label format and range (NaN: from the data).</summary>
    public class Axis
    {
        public string Title { get; set; } = "";
        public LabelStyle LabelStyle { get; } = new LabelStyle();
        public double Minimum { get; set; } = double.NaN;
        public double Maximum { get; set; } = double.NaN;
    }

    /// <summary>
    /// Legends are kept but never drawn here. The real control draws each legend with an entry per
    /// series, or per point for a pie.
    /// </summary>
    public class Legend : ChartNamedElement
    {
        public Legend() : this("") { }
        public Legend(string name) { Name = name; }
    }

    public class SmartLabelStyle { public bool Enabled { get; set; } = true; }

    public class DataPoint
    {
        public DataPoint() { Color = Color.Empty; BorderColor = Color.Empty; BorderWidth = 1; }
        public double XValue { get; set; }
        public double[] YValues { get; set; } = new double[] { 0 };
        public string AxisLabel { get; set; } = "";
        public string Label { get; set; } = "";
        public Color Color { get; set; }
        public Color BorderColor { get; set; }
        public int BorderWidth { get; set; }
        public object Tag { get; set; }
    }

    public class DataPointCollection : Collection<DataPoint>
    {
        internal Series Series { get; set; }

        /// <summary>A point at the next X (its index + 1) with the given Y; returns its index.</summary>
        public int AddY(object yValue)
        {
            Add(new DataPoint { XValue = Count + 1, YValues = new[] { Convert.ToDouble(yValue) } });
            return Count - 1;
        }

        /// <summary>A point with the given X and Y. A text X becomes the point's axis label, its X value its index + 1.</summary>
        public int AddXY(object xValue, object yValue)
        {
            var point = new DataPoint { YValues = new[] { Convert.ToDouble(yValue) } };
            if (xValue is string text) { point.AxisLabel = text; point.XValue = Count + 1; }
            else point.XValue = Convert.ToDouble(xValue);
            Add(point);
            return Count - 1;
        }

        protected override void InsertItem(int index, DataPoint item) { base.InsertItem(index, item); Series?.Changed(); }
        protected override void SetItem(int index, DataPoint item) { base.SetItem(index, item); Series?.Changed(); }
        protected override void ClearItems() { base.ClearItems(); Series?.Changed(); }
    }

    public class Series : ChartNamedElement
    {
        private readonly Dictionary<string, string> _custom = new Dictionary<string, string>();

        public Series() : this("") { }
        public Series(string name) { Name = name; Points = new DataPointCollection { Series = this }; ChartType = SeriesChartType.Column; BorderColor = Color.Empty; Color = Color.Empty; BorderWidth = 1; }
        public string ChartArea { get; set; } = "";
        public string Legend { get; set; } = "";
        public SeriesChartType ChartType { get; set; }
        public Color Color { get; set; }
        public Color BorderColor { get; set; }
        public int BorderWidth { get; set; }
        public DataPointCollection Points { get; private set; }
        public SmartLabelStyle SmartLabelStyle { get; } = new SmartLabelStyle();
        public string LegendText { get; set; } = "";
        private bool _enabled = true;
        /// <summary>A disabled series stays in the chart but is not drawn.</summary>
        public bool Enabled { get { return _enabled; } set { _enabled = value; Changed(); } }

        /// <summary>A custom property of the series, such as "DoughnutRadius".</summary>
        public string this[string name]
        {
            get { return _custom.TryGetValue(name, out var value) ? value : ""; }
            set { _custom[name] = value; Changed(); }
        }

        internal Chart Owner { get; set; }
        internal void Changed() { Owner?.Invalidate(); }
    }

    public class SeriesCollection : ChartNamedElementCollection<Series>
    {
        protected override void InsertItem(int index, Series item) { item.Owner = Owner; base.InsertItem(index, item); }
    }
    public class ChartAreaCollection : ChartNamedElementCollection<ChartArea> { }
    public class LegendCollection : ChartNamedElementCollection<Legend> { }

    public class HitTestResult
    {
        public ChartElementType ChartElementType { get; internal set; }
        public ChartArea ChartArea { get; internal set; }
        public Series Series { get; internal set; }
        public int PointIndex { get; internal set; } = -1;
    }

    [DesignerCategory("code")]
    public class Chart : Control, ISupportInitialize
    {
        public Chart()
        {
            SetStyle(ControlStyles.AllPaintingInWmPaint | ControlStyles.OptimizedDoubleBuffer | ControlStyles.ResizeRedraw | ControlStyles.UserPaint, true);
            Series = new SeriesCollection { Owner = this };
            ChartAreas = new ChartAreaCollection { Owner = this };
            Legends = new LegendCollection { Owner = this };
            BorderlineColor = Color.Empty;
        }

        public SeriesCollection Series { get; }
        public ChartAreaCollection ChartAreas { get; }
        public LegendCollection Legends { get; }
        /// <summary>
        /// Here any non-empty colour draws a one-pixel border. The real control draws it only when
        /// BorderlineDashStyle is also set, and this class has no such property.
        /// </summary>
        public Color BorderlineColor { get; set; }

        public void BeginInit() { }
        public void EndInit() { Invalidate(); }

        private RectangleF AreaRect(ChartArea area) { return area.Position.Within(new RectangleF(0, 0, ClientSize.Width, ClientSize.Height)); }
        private RectangleF PlotRect(ChartArea area) { return area.InnerPlotPosition.Within(AreaRect(area)); }

        private IEnumerable<Series> SeriesOf(ChartArea area)
        {
            return Series.Where(s => s.ChartArea == area.Name || (s.ChartArea == "" && ChartAreas.Count > 0 && ChartAreas[0] == area));
        }

        private static bool IsRing(Series s) { return s.ChartType == SeriesChartType.Pie || s.ChartType == SeriesChartType.Doughnut; }

        /// <summary>The ring of a pie or doughnut series: centre, outer and inner radius in pixels.</summary>
        private void Ring(ChartArea area, Series s, out PointF centre, out float outer, out float inner)
        {
            var plot = PlotRect(area);
            centre = new PointF(plot.X + plot.Width / 2f, plot.Y + plot.Height / 2f);
            outer = Math.Min(plot.Width, plot.Height) / 2f;
            inner = 0f;
            if (s.ChartType == SeriesChartType.Doughnut)
            {
                float width = float.TryParse(s["DoughnutRadius"], Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, out var w) ? w : 60f;
                inner = outer * (1f - width / 100f);
            }
        }

        /// <summary>Start and sweep, in degrees clockwise from the top, of each point's slice.</summary>
        private static List<Tuple<float, float>> Slices(Series s)
        {
            double total = s.Points.Sum(p => Math.Abs(p.YValues[0]));
            var slices = new List<Tuple<float, float>>();
            float start = 0f;
            foreach (var p in s.Points)
            {
                float sweep = total > 0 ? (float)(360.0 * Math.Abs(p.YValues[0]) / total) : 0f;
                slices.Add(Tuple.Create(start, sweep));
                start += sweep;
            }
            return slices;
        }

        /// <summary>
        /// Here HitTest finds only pie and doughnut slices and the whole area rectangle. The real
        /// HitTest also reports points of other chart types, as well as axes, legends and titles.
        /// </summary>
        public HitTestResult HitTest(int x, int y)
        {
            foreach (var area in ChartAreas.Where(a => a.Visible).Reverse())
            {
                foreach (var s in SeriesOf(area).Where(IsRing))
                {
                    Ring(area, s, out var centre, out var outer, out var inner);
                    double dx = x - centre.X, dy = y - centre.Y, distance = Math.Sqrt(dx * dx + dy * dy);
                    if (distance > outer || distance < inner) continue;
                    double angle = (Math.Atan2(dx, -dy) * 180.0 / Math.PI + 360.0) % 360.0;
                    var slices = Slices(s);
                    for (int i = 0; i < slices.Count; i++)
                    {
                        if (slices[i].Item2 > 0 && angle >= slices[i].Item1 && angle < slices[i].Item1 + slices[i].Item2)
                            return new HitTestResult { ChartElementType = ChartElementType.DataPoint, ChartArea = area, Series = s, PointIndex = i };
                    }
                }
                if (AreaRect(area).Contains(x, y)) return new HitTestResult { ChartElementType = ChartElementType.PlottingArea, ChartArea = area };
            }
            return new HitTestResult { ChartElementType = ChartElementType.Nothing };
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            var g = e.Graphics;
            g.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.AntiAlias;
            foreach (var area in ChartAreas.Where(a => a.Visible))
            {
                if (!area.BackColor.IsEmpty && area.BackColor != Color.Transparent)
                    using (var back = new SolidBrush(area.BackColor)) g.FillRectangle(back, AreaRect(area));
                // Here every type other than Pie and Doughnut, Column and Bar included, is drawn
                // as a plain polyline. No axes, gridlines, axis titles or legends are drawn,
                // unlike the real control.
                foreach (var s in SeriesOf(area).Where(x => x.Enabled))
                {
                    if (IsRing(s)) PaintRing(g, area, s); else PaintLine(g, area, s);
                }
            }
            if (!BorderlineColor.IsEmpty)
                using (var pen = new Pen(BorderlineColor)) g.DrawRectangle(pen, 0, 0, ClientSize.Width - 1, ClientSize.Height - 1);
        }

        private void PaintRing(Graphics g, ChartArea area, Series s)
        {
            Ring(area, s, out var centre, out var outer, out var inner);
            if (outer <= 0) return;
            var slices = Slices(s);
            for (int i = 0; i < slices.Count; i++)
            {
                if (slices[i].Item2 <= 0) continue;
                var p = s.Points[i];
                using (var path = new System.Drawing.Drawing2D.GraphicsPath())
                {
                    float start = slices[i].Item1 - 90f, sweep = slices[i].Item2;
                    path.AddArc(centre.X - outer, centre.Y - outer, 2 * outer, 2 * outer, start, sweep);
                    if (inner > 0) path.AddArc(centre.X - inner, centre.Y - inner, 2 * inner, 2 * inner, start + sweep, -sweep);
                    else path.AddLine(centre, centre);
                    path.CloseFigure();
                    // A point with no colour is filled SteelBlue here. The real control gives each
                    // such point its own palette colour.
                    using (var fill = new SolidBrush(p.Color.IsEmpty ? Color.SteelBlue : p.Color)) g.FillPath(fill, path);
                    var border = p.BorderColor.IsEmpty ? s.BorderColor : p.BorderColor;
                    if (!border.IsEmpty) using (var pen = new Pen(border, p.BorderWidth)) g.DrawPath(pen, path);
                }
                string text = p.Label != "" ? p.Label : p.AxisLabel;
                if (text != "")
                {
                    double mid = (slices[i].Item1 + slices[i].Item2 / 2f - 90f) * Math.PI / 180.0;
                    float r = (outer + inner) / 2f;
                    var size = g.MeasureString(text, Font);
                    g.DrawString(text, Font, Brushes.Black, centre.X + (float)(r * Math.Cos(mid)) - size.Width / 2f, centre.Y + (float)(r * Math.Sin(mid)) - size.Height / 2f);
                }
            }
        }

        private void PaintLine(Graphics g, ChartArea area, Series s)
        {
            if (s.Points.Count < 2) return;
            var plot = PlotRect(area);
            // Here a NaN bound comes from this series' points alone, with no rounding. The real
            // control scales over all series on the axis and rounds to even intervals.
            double minX = double.IsNaN(area.AxisX.Minimum) ? s.Points.Min(p => p.XValue) : area.AxisX.Minimum;
            double maxX = double.IsNaN(area.AxisX.Maximum) ? s.Points.Max(p => p.XValue) : area.AxisX.Maximum;
            double minY = double.IsNaN(area.AxisY.Minimum) ? s.Points.Min(p => p.YValues[0]) : area.AxisY.Minimum;
            double maxY = double.IsNaN(area.AxisY.Maximum) ? s.Points.Max(p => p.YValues[0]) : area.AxisY.Maximum;
            if (maxX == minX) maxX = minX + 1;
            if (maxY == minY) maxY = minY + 1;
            var line = s.Points.Select(p => new PointF(plot.X + (float)((p.XValue - minX) / (maxX - minX) * plot.Width),
                                                        plot.Bottom - (float)((p.YValues[0] - minY) / (maxY - minY) * plot.Height))).ToArray();
            using (var pen = new Pen(s.Color.IsEmpty ? Color.SteelBlue : s.Color, s.BorderWidth)) g.DrawLines(pen, line);
        }
    }
}
