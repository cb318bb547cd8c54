// Stand-in for ComponentOne C1.Win.C1Chart: line, symbol, text and border styles.
using System.Drawing;
using System.Drawing.Drawing2D;

namespace C1.Win.C1Chart
{
    /// <summary>
    /// Holds line, symbol, border and text styles as plain values. Styles built with an owning
    /// series call its Changed on each set. SetColorQuiet stores a color without notice, and
    /// OutlineColor and OutlineWidth never notify. LineStyle records whether its color was set
    /// through Color or CopyFrom. MakePen makes a GDI+ pen at least one pixel wide, which stays
    /// solid for None and Solid.
    /// </summary>
    public class LineStyle
    {
        private readonly ChartDataSeries _owner;
        private Color _color = Color.Black;
        private LinePatternEnum _pattern = LinePatternEnum.Solid;
        private int _thickness = 1;

        public LineStyle() { }
        internal LineStyle(ChartDataSeries owner) { _owner = owner; }

        internal bool ColorSet { get; private set; }
        internal void SetColorQuiet(Color c) => _color = c;

        public Color Color { get => _color; set { _color = value; ColorSet = true; _owner?.Changed(); } }
        public LinePatternEnum Pattern { get => _pattern; set { _pattern = value; _owner?.Changed(); } }
        public int Thickness { get => _thickness; set { _thickness = value; _owner?.Changed(); } }

        internal void CopyFrom(LineStyle o)
        {
            _color = o._color;
            ColorSet = true;
            _pattern = o._pattern;
            _thickness = o._thickness;
            _owner?.Changed();
        }

        internal Pen MakePen()
        {
            var pen = new Pen(_color, System.Math.Max(1, _thickness));
            switch (_pattern)
            {
                case LinePatternEnum.Dash: pen.DashStyle = DashStyle.Dash; break;
                case LinePatternEnum.Dot: pen.DashStyle = DashStyle.Dot; break;
                case LinePatternEnum.DashDot: pen.DashStyle = DashStyle.DashDot; break;
            }
            return pen;
        }
    }

    public class ChartLineStyle : LineStyle
    {
        public ChartLineStyle() { }
        internal ChartLineStyle(ChartDataSeries owner) : base(owner) { }
    }

    public class SymbolStyle
    {
        private readonly ChartDataSeries _owner;
        private Color _color = Color.Black;
        private SymbolShapeEnum _shape = SymbolShapeEnum.None;
        private int _size = 5;

        public SymbolStyle() { }
        internal SymbolStyle(ChartDataSeries owner) { _owner = owner; }

        internal void SetColorQuiet(Color c) => _color = c;

        public Color Color { get => _color; set { _color = value; _owner?.Changed(); } }
        public SymbolShapeEnum Shape { get => _shape; set { _shape = value; _owner?.Changed(); } }
        public int Size { get => _size; set { _size = value; _owner?.Changed(); } }
        public Color OutlineColor { get; set; } = Color.Empty;
        public int OutlineWidth { get; set; } = 1;

        internal void CopyFrom(SymbolStyle o)
        {
            _color = o._color;
            _shape = o._shape;
            _size = o._size;
            OutlineColor = o.OutlineColor;
            OutlineWidth = o.OutlineWidth;
            _owner?.Changed();
        }
    }

    public class ChartSymbolStyle : SymbolStyle
    {
        public ChartSymbolStyle() { }
        internal ChartSymbolStyle(ChartDataSeries owner) : base(owner) { }
    }

    public class Border
    {
        public BorderStyleEnum BorderStyle { get; set; } = BorderStyleEnum.None;
        public int Thickness { get; set; } = 1;
        public Color Color { get; set; } = Color.Black;
    }

    /// <summary>Text and background appearance of a chart element.</summary>
    public class Style
    {
        public Color ForeColor { get; set; } = Color.Black;
        public Color BackColor { get; set; } = Color.Transparent;
        public Color BackColor2 { get; set; } = Color.Empty;
        public Font Font { get; set; }
        public Border Border { get; } = new Border();
        public RotationEnum Rotation { get; set; } = RotationEnum.Rotate0;
        public AlignHorzEnum HorizontalAlignment { get; set; } = AlignHorzEnum.Center;
        public AlignVertEnum VerticalAlignment { get; set; } = AlignVertEnum.Center;

        internal Font FontOr(Font fallback) => Font ?? fallback;
    }
}
