// Stand-in for ComponentOne C1.Win.C1Chart: chart area, axes, plot area and alarm zones.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;

namespace C1.Win.C1Chart
{
    public class Area
    {
        internal readonly C1Chart Chart;

        internal Area(C1Chart chart)
        {
            Chart = chart;
            AxisX = new Axis(chart, 0) { Compass = CompassEnum.South };
            AxisY = new Axis(chart, 1) { Compass = CompassEnum.West };
            AxisY2 = new Axis(chart, 2) { Compass = CompassEnum.East, Visible = false };
            Axes = new AxesCollection(this);
            PlotArea = new PlotArea(chart);
        }

        public Axis AxisX { get; }
        public Axis AxisY { get; }
        public Axis AxisY2 { get; }
        public AxesCollection Axes { get; }
        public PlotArea PlotArea { get; }
        public Style Style { get; } = new Style();
        public bool Inverted { get; set; }
        public bool Visible { get; set; } = true;
        public object Tag { get; set; }
    }

    public class AxesCollection : IEnumerable
    {
        private readonly Area _area;
        internal AxesCollection(Area area) { _area = area; }

        public Axis this[int index] => index == 0 ? _area.AxisX : index == 1 ? _area.AxisY : _area.AxisY2;
        public int Count => 3;
        public IEnumerator GetEnumerator() => new[] { _area.AxisX, _area.AxisY, _area.AxisY2 }.GetEnumerator();
    }

    public class ChartGridStyle
    {
        private readonly C1Chart _chart;
        private object _spacing = 0.0;
        internal ChartGridStyle(C1Chart chart, bool visible) { _chart = chart; Visible = visible; }

        public bool Visible { get; set; }
        public Color Color { get; set; } = Color.Gainsboro;
        public LinePatternEnum Pattern { get; set; } = LinePatternEnum.Solid;
        public int Thickness { get; set; } = 1;
        public bool AutoSpace { get; set; } = true;
        /// <summary>Grid line spacing in data units (0: the axis' tick spacing).</summary>
        public object Spacing { get => _spacing; set { _spacing = value; AutoSpace = false; _chart?.Changed(); } }
        internal double SpacingValue => AutoSpace ? 0 : ChartDataArray.ToDouble(_spacing);
    }

    public class AxisScrollBar
    {
        public bool Visible { get; set; }
        public double Min { get; set; }
        public double Max { get; set; }
    }

    public class Axis
    {
        internal readonly C1Chart Chart;
        internal readonly int Kind; // 0 = X, 1 = Y, 2 = Y2
        private double _min, _max = 1, _unitMajor = 1, _unitMinor = 0.5, _origin;
        private bool _autoMin = true, _autoMax = true, _autoMajor = true, _autoMinor = true, _autoOrigin = true;
        private string _text = "";
        private bool _visible = true;

        internal Axis(C1Chart chart, int kind)
        {
            Chart = chart;
            Kind = kind;
            // The callers tell the axes apart by name: "X", "Y", "Y2".
            Name = kind == 0 ? "X" : kind == 1 ? "Y" : "Y2";
            GridMajor = new ChartGridStyle(chart, false);
            GridMinor = new ChartGridStyle(chart, false);
        }

        public string Name { get; set; }
        public string Text { get => _text; set { _text = value ?? ""; Chart?.Changed(); } }
        public bool Visible { get => _visible; set { _visible = value; Chart?.Changed(); } }
        public CompassEnum Compass { get; set; }
        public RotationEnum Rotation { get; set; } = RotationEnum.Rotate0;
        public TickLabelsEnum TickLabels { get; set; } = TickLabelsEnum.NextToAxis;
        public TickMarksEnum TickMajor { get; set; } = TickMarksEnum.Outside;
        public TickMarksEnum TickMinor { get; set; } = TickMarksEnum.None;
        public ChartGridStyle GridMajor { get; }
        public ChartGridStyle GridMinor { get; }
        public AxisScrollBar ScrollBar { get; } = new AxisScrollBar();
        public bool OnTop { get; set; }
        public bool NoAnnoOverlap { get; set; }
        public bool Reversed { get; set; }
        public Font Font { get; set; }
        public Color ForeColor { get; set; } = Color.Black;
        public int Thickness { get; set; } = 1;
        /// <summary>.NET format string for the tick labels ("" = general).</summary>
        public string AnnoFormatString { get; set; } = "";
        /// <summary>
        /// AnnoFormat and AnnoMethod are plain ints in this stub, where C1Chart uses its FormatEnum
        /// and AnnotationMethodEnum. Nothing in this file reads them: tick labels are formatted
        /// only from AnnoFormatString, through Format.
        /// </summary>
        public int AnnoFormat { get; set; }
        public int AnnoMethod { get; set; }
        public int AnnotationRotation { get; set; }

        public bool AutoMin { get => _autoMin; set { _autoMin = value; Chart?.Changed(); } }
        public bool AutoMax { get => _autoMax; set { _autoMax = value; Chart?.Changed(); } }
        public bool AutoMajor { get => _autoMajor; set { _autoMajor = value; Chart?.Changed(); } }
        public bool AutoMinor { get => _autoMinor; set { _autoMinor = value; Chart?.Changed(); } }
        public bool AutoOrigin { get => _autoOrigin; set { _autoOrigin = value; Chart?.Changed(); } }

        /// <summary>Lower end of the axis; reading gives the value in force (computed from the data while AutoMin).</summary>
        public double Min { get => Scale().Min; set { _min = value; _autoMin = false; Chart?.Changed(); } }
        public double Max { get => Scale().Max; set { _max = value; _autoMax = false; Chart?.Changed(); } }
        public double UnitMajor { get => Scale().Major; set { _unitMajor = value; _autoMajor = false; Chart?.Changed(); } }
        public double UnitMinor { get => Scale().Minor; set { _unitMinor = value; _autoMinor = false; Chart?.Changed(); } }
        public double Origin { get => _autoOrigin ? Scale().Min : _origin; set { _origin = value; _autoOrigin = false; Chart?.Changed(); } }

        internal struct AxisScale { public double Min, Max, Major, Minor; }

        /// <summary>The scale in force: fixed values where set, otherwise rounded from the data of the groups on this axis.</summary>
        internal AxisScale Scale()
        {
            double dMin = double.NaN, dMax = double.NaN;
            if (Chart != null && (_autoMin || _autoMax || _autoMajor || _autoMinor))
                Chart.DataRange(Kind, ref dMin, ref dMax);
            if (double.IsNaN(dMin)) { dMin = 0; dMax = 1; }
            double lo = _autoMin ? dMin : _min, hi = _autoMax ? dMax : _max;
            if (hi < lo) { var t = hi; hi = lo; lo = t; }
            if (hi == lo) { if (_autoMax) hi = lo + (lo == 0 ? 1 : Math.Abs(lo) * 0.1); else lo = hi - (hi == 0 ? 1 : Math.Abs(hi) * 0.1); }
            double major = _autoMajor || _unitMajor <= 0 ? NiceStep((hi - lo) / 6) : _unitMajor;
            if (_autoMin) lo = Math.Floor(lo / major) * major;
            if (_autoMax) hi = Math.Ceiling(hi / major) * major;
            if (hi <= lo) hi = lo + major;
            double minor = _autoMinor || _unitMinor <= 0 ? major / 2 : _unitMinor;
            return new AxisScale { Min = lo, Max = hi, Major = major, Minor = minor };
        }

        internal static double NiceStep(double raw)
        {
            if (raw <= 0 || double.IsNaN(raw) || double.IsInfinity(raw)) return 1;
            double p = Math.Pow(10, Math.Floor(Math.Log10(raw)));
            double f = raw / p;
            return (f <= 1 ? 1 : f <= 2 ? 2 : f <= 2.5 ? 2.5 : f <= 5 ? 5 : 10) * p;
        }

        internal string Format(double v)
        {
            if (Math.Abs(v) < 1e-12) v = 0;
            try { return string.IsNullOrEmpty(AnnoFormatString) ? v.ToString("G6") : v.ToString(AnnoFormatString); }
            catch (FormatException) { return v.ToString("G6"); }
        }
    }

    public class PlotArea
    {
        internal PlotArea(C1Chart chart) { AlarmZones = new AlarmZonesCollection(chart); }
        public AlarmZonesCollection AlarmZones { get; }
        public Color BackColor { get; set; } = Color.White;
    }

    /// <summary>A shaded box in data units: NearExtent..FarExtent on X, LowerExtent..UpperExtent on Y.</summary>
    public class AlarmZone
    {
        public string Name { get; set; } = "";
        public Color BackColor { get; set; } = Color.FromArgb(100, Color.Red);
        public double NearExtent { get; set; }
        public double FarExtent { get; set; }
        public double UpperExtent { get; set; }
        public double LowerExtent { get; set; }
        public bool Visible { get; set; } = true;
        public int GroupIndex { get; set; }
    }

    public class AlarmZonesCollection : IEnumerable
    {
        private readonly C1Chart _chart;
        private readonly List<AlarmZone> _zones = new List<AlarmZone>();
        internal AlarmZonesCollection(C1Chart chart) { _chart = chart; }

        public AlarmZone this[int index] => _zones[index];
        public AlarmZone this[string name] => _zones.Find(z => string.Equals(z.Name, name, StringComparison.OrdinalIgnoreCase));
        public int Count => _zones.Count;
        public AlarmZone AddNewZone() { var z = new AlarmZone(); _zones.Add(z); _chart?.Changed(); return z; }
        public void Remove(AlarmZone zone) { _zones.Remove(zone); _chart?.Changed(); }
        public void Clear() { _zones.Clear(); _chart?.Changed(); }
        public IEnumerator GetEnumerator() => _zones.GetEnumerator();
    }
}
