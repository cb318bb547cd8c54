// Stand-in for ComponentOne C1.Win.C1Chart: chart groups, chart data, data series and their value arrays.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;

namespace C1.Win.C1Chart
{
    /// <summary>The two chart groups of a chart: group 0 plots on AxisY, group 1 on AxisY2.</summary>
    public class ChartGroups : IEnumerable
    {
        internal readonly C1Chart Chart;
        private readonly ChartGroup[] _groups;

        internal ChartGroups(C1Chart chart)
        {
            Chart = chart;
            _groups = new[] { new ChartGroup(chart, 0), new ChartGroup(chart, 1) };
        }

        public ChartGroup this[int index] => _groups[index];
        public int Count => _groups.Length;
        public ChartGroup Group(int index) => _groups[index];
        public ChartGroup Group0 => _groups[0];
        public ChartGroup Group1 => _groups[1];
        public ChartGroups ChartGroupsCollection => this;
        public IEnumerator GetEnumerator() => _groups.GetEnumerator();
    }

    public class ChartGroup
    {
        internal readonly C1Chart Chart;
        internal readonly int Index;
        private Chart2DTypeEnum _chartType = Chart2DTypeEnum.XYPlot;
        private bool _visible = true;

        internal ChartGroup(C1Chart chart, int index)
        {
            Chart = chart;
            Index = index;
            ChartData = new ChartData(chart);
            Name = "Group" + index;
        }

        public ChartData ChartData { get; }
        public string Name { get; set; }
        public BarStyle Bar { get; } = new BarStyle();
        public bool Use3D { get; set; }
        public Chart2DTypeEnum ChartType { get => _chartType; set { _chartType = value; Chart?.Changed(); } }
        public bool Visible { get => _visible; set { _visible = value; Chart?.Changed(); } }

        /// <summary>Converts a client pixel position to data values of this group's axes.</summary>
        public bool CoordToDataCoord(int x, int y, ref double xData, ref double yData)
        {
            var m = Chart.LayoutFor(this);
            xData = m.ToDataX(x);
            yData = m.ToDataY(y);
            return m.Plot.Contains(x, y);
        }

        public bool CoordToDataCoord(int x, int y, ref float xData, ref float yData)
        {
            double dx = 0, dy = 0;
            bool inside = CoordToDataCoord(x, y, ref dx, ref dy);
            xData = (float)dx;
            yData = (float)dy;
            return inside;
        }

        /// <summary>Converts data values of this group's axes to a client pixel position.</summary>
        public bool DataCoordToCoord(double xData, double yData, ref int x, ref int y)
        {
            var m = Chart.LayoutFor(this);
            x = (int)Math.Round(m.ToPixelX(xData));
            y = (int)Math.Round(m.ToPixelY(yData));
            return m.Plot.Contains(x, y);
        }
    }

    public class BarStyle
    {
        /// <summary>Bar width as a percentage of the space between points.</summary>
        public int ClusterWidth { get; set; } = 80;
    }

    public class ChartData
    {
        internal readonly C1Chart Chart;
        private float _hole = float.MaxValue;

        internal ChartData(C1Chart chart)
        {
            Chart = chart;
            SeriesList = new ChartDataSeriesCollection(chart);
        }

        public ChartDataSeriesCollection SeriesList { get; }
        public ChartDataSeries this[int index] => SeriesList[index];
        public Chart2DLayoutEnum Layout { get; set; }

        /// <summary>The value that marks a gap in a series: such points are not drawn.</summary>
        public object Hole { get => _hole; set { _hole = Convert.ToSingle(value); Chart?.Changed(); } }

        internal bool IsHole(double v) => double.IsNaN(v) || Math.Abs(v - _hole) < 1e-30 || (float)v == _hole;

        public double MinX => Extent(s => s.MinX, Math.Min, true);
        public double MaxX => Extent(s => s.MaxX, Math.Max, false);
        public double MinY => Extent(s => s.MinY, Math.Min, true);
        public double MaxY => Extent(s => s.MaxY, Math.Max, false);

        private double Extent(Func<ChartDataSeries, double> f, Func<double, double, double> pick, bool min)
        {
            double r = double.NaN;
            foreach (ChartDataSeries s in SeriesList)
            {
                if (!s.IsIncluded || s.Length == 0) continue;
                double v = f(s);
                if (double.IsNaN(v)) continue;
                r = double.IsNaN(r) ? v : pick(r, v);
            }
            return double.IsNaN(r) ? 0 : r;
        }
    }

    public class ChartDataSeriesCollection : IEnumerable
    {
        internal readonly C1Chart Chart;
        private readonly List<ChartDataSeries> _list = new List<ChartDataSeries>();

        internal ChartDataSeriesCollection(C1Chart chart) { Chart = chart; }
        /// <summary>An empty list not tied to a chart (the code fills one by hand to hand series around).</summary>
        public ChartDataSeriesCollection() { }

        public ChartDataSeries this[int index] => _list[index];
        public int Count => _list.Count;

        public ChartDataSeries AddNewSeries()
        {
            var s = new ChartDataSeries();
            Add(s);
            return s;
        }

        public int Add(ChartDataSeries series)
        {
            series.Attach(Chart, _list.Count);
            _list.Add(series);
            Chart?.Changed();
            return _list.Count - 1;
        }

        public void Insert(int index, ChartDataSeries series)
        {
            series.Attach(Chart, index);
            _list.Insert(index, series);
            Chart?.Changed();
        }

        public void Remove(ChartDataSeries series) { _list.Remove(series); Chart?.Changed(); }
        public void RemoveAt(int index) { _list.RemoveAt(index); Chart?.Changed(); }
        public void RemoveAll() { _list.Clear(); Chart?.Changed(); }
        public void Clear() => RemoveAll();
        public int IndexOf(ChartDataSeries series) => _list.IndexOf(series);
        public IEnumerator GetEnumerator() => _list.GetEnumerator();
        internal List<ChartDataSeries> Items => _list;
    }

    public class ChartDataSeries
    {
        private static readonly Color[] Palette =
        {
            Color.Blue, Color.Red, Color.Green, Color.DarkOrange, Color.Purple, Color.Teal,
            Color.Brown, Color.Magenta, Color.Olive, Color.Navy, Color.Gray, Color.DarkCyan
        };

        internal C1Chart Chart;
        private SeriesDisplayEnum _display = SeriesDisplayEnum.Show;
        private string _label = "";

        public ChartDataSeries()
        {
            X = new ChartDataArray(this);
            Y = new ChartDataArray(this);
            _lineStyle = new ChartLineStyle(this);
            _symbolStyle = new ChartSymbolStyle(this);
        }

        internal void Attach(C1Chart chart, int index)
        {
            Chart = chart;
            if (!_lineStyle.ColorSet)
            {
                _lineStyle.SetColorQuiet(Palette[index % Palette.Length]);
                _symbolStyle.SetColorQuiet(Palette[index % Palette.Length]);
            }
        }

        public PointData PointData => new PointData(this);
        public ChartDataArray X { get; }
        public ChartDataArray Y { get; }
        private readonly ChartLineStyle _lineStyle;
        private readonly ChartSymbolStyle _symbolStyle;

        /// <summary>Assigning a style copies its settings into this series' own style.</summary>
        public LineStyle LineStyle { get => _lineStyle; set { if (value != null) _lineStyle.CopyFrom(value); } }
        public SymbolStyle SymbolStyle { get => _symbolStyle; set { if (value != null) _symbolStyle.CopyFrom(value); } }
        public string Label { get => _label; set { _label = value ?? ""; Chart?.Changed(); } }
        /// <summary>Whether the series has its entry (its Label) in the legend.</summary>
        public bool LegendEntry { get => _legendEntry; set { _legendEntry = value; Chart?.Changed(); } }
        private bool _legendEntry = true;
        public object Tag { get; set; }
        public int Offset { get; set; }
        public SeriesDisplayEnum Display { get => _display; set { _display = value; Chart?.Changed(); } }

        /// <summary>Number of points: the shorter of the X and Y arrays (X may be left empty: index order).</summary>
        public int Length
        {
            get => X.Length == 0 ? Y.Length : Math.Min(X.Length, Y.Length);
            set { X.Resize(value); Y.Resize(value); }
        }

        public double MinX => Stat(X, Math.Min);
        public double MaxX => Stat(X, Math.Max);
        public double MinY => Stat(Y, Math.Min);
        public double MaxY => Stat(Y, Math.Max);

        internal bool IsDrawn => _display == SeriesDisplayEnum.Show || _display == SeriesDisplayEnum.ClipData;
        internal bool IsIncluded => _display != SeriesDisplayEnum.Exclude && _display != SeriesDisplayEnum.ExcludeFromLegend;
        internal bool InLegend => IsIncluded && _legendEntry && _label.Length > 0;

        internal double XAt(int i) => X.Length == 0 ? i : X.GetDouble(i);

        private double Stat(ChartDataArray a, Func<double, double, double> pick)
        {
            double r = double.NaN;
            int n = a == X && X.Length == 0 ? Y.Length : a.Length;
            for (int i = 0; i < n; i++)
            {
                double v = a == X ? XAt(i) : a.GetDouble(i);
                if (double.IsNaN(v) || IsHole(v)) continue;
                r = double.IsNaN(r) ? v : pick(r, v);
            }
            return double.IsNaN(r) ? 0 : r;
        }

        internal bool IsHole(double v)
        {
            if (double.IsNaN(v)) return true;
            if (Chart == null) return (float)v == float.MaxValue;
            foreach (ChartGroup g in new[] { Chart.ChartGroups[0], Chart.ChartGroups[1] })
                if (g.ChartData.SeriesList.Items.Contains(this)) return g.ChartData.IsHole(v);
            return false;
        }

        internal void Changed() => Chart?.Changed();
    }

    /// <summary>The number of points of a series; setting it grows or cuts both value arrays.</summary>
    public class PointData : IEnumerable
    {
        private readonly ChartDataSeries _s;
        internal PointData(ChartDataSeries s) { _s = s; }
        public int Length { get => _s.Length; set => _s.Length = value; }

        /// <summary>The series' points as (X, Y).</summary>
        public IEnumerator GetEnumerator()
        {
            for (int i = 0; i < _s.Length; i++)
                yield return new PointF(Convert.ToSingle(_s.X[i] ?? 0.0), Convert.ToSingle(_s.Y[i] ?? 0.0));
        }
    }

    /// <summary>The X or Y values of a series. Values are kept as given (numbers or dates).</summary>
    public class ChartDataArray : IEnumerable
    {
        private readonly ChartDataSeries _owner;
        private readonly List<object> _values = new List<object>();

        internal ChartDataArray(ChartDataSeries owner) { _owner = owner; }

        public object this[int index]
        {
            get => index < _values.Count ? _values[index] : null;
            set
            {
                while (_values.Count <= index) _values.Add(0.0);
                _values[index] = value;
                _owner.Changed();
            }
        }

        public int Length => _values.Count;
        public int Count => _values.Count;

        /// <summary>Replaces the values with a copy of the given array (or one-dimensional collection). Text that is no
        /// number is no value the chart takes: that point stays at its index, as in a series without X values
        /// (FormTrendPlotChart gives its X as time labels and reads its points by index).</summary>
        public void CopyDataIn(object data)
        {
            _values.Clear();
            if (data is IEnumerable e && !(data is string))
                foreach (object o in e) _values.Add(o is string s && !double.TryParse(s, out _) ? (double)_values.Count : o);
            else if (data != null)
                _values.Add(data);
            _owner.Changed();
        }

        /// <summary>Returns a copy of the values as an array of the given element type.</summary>
        public Array CopyDataOut(Type type)
        {
            Array a = Array.CreateInstance(type, _values.Count);
            for (int i = 0; i < _values.Count; i++) a.SetValue(ConvertTo(_values[i], type), i);
            return a;
        }

        public Array CopyDataOut() => CopyDataOut(typeof(double));

        public int Add(object value) { _values.Add(value); _owner.Changed(); return _values.Count - 1; }
        public void Clear() { _values.Clear(); _owner.Changed(); }

        internal void Resize(int n)
        {
            while (_values.Count > n) _values.RemoveAt(_values.Count - 1);
            while (_values.Count < n) _values.Add(0.0);
            _owner.Changed();
        }

        internal double GetDouble(int i) => i < _values.Count ? ToDouble(_values[i]) : double.NaN;

        internal static double ToDouble(object o)
        {
            switch (o)
            {
                case null: return double.NaN;
                case DBNull _: return double.NaN;
                case DateTime d: return d.ToOADate();
                case string s: return double.TryParse(s, out double r) ? r : double.NaN;
                default:
                    try { return Convert.ToDouble(o); } catch { return double.NaN; }
            }
        }

        private static object ConvertTo(object o, Type t)
        {
            if (t == typeof(object)) return o;
            if (t == typeof(DateTime)) return o is DateTime ? o : DateTime.FromOADate(ToDouble(o));
            if (o is DateTime d) o = d.ToOADate();
            return Convert.ChangeType(o ?? 0.0, t);
        }

        public IEnumerator GetEnumerator() => _values.GetEnumerator();
    }
}
