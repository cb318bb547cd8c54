// Stand-in for ComponentOne C1.Win.C1Chart: the enumerations the parts name.
namespace C1.Win.C1Chart
{
    // The parts name one state by several names (Show/Showing/Shown/Visible/Normal, Hide/Hidden/Hiding): each pair is one value.
    public enum SeriesDisplayEnum { Show, Hide, Exclude, ExcludeFromLegend, ClipData, Showing = Show, Shown = Show, Visible = Show, Normal = Show, Hidden = Hide, Hiding = Hide }
    public enum Chart2DTypeEnum { XYPlot, XY, Bar, Polar }
    public enum Chart2DLayoutEnum { Normal, ClusterOverlay }
    public enum SymbolShapeEnum { None, Dot, Box, Square, Tri, InvertedTri, Cross, VerticalLine }
    public enum LinePatternEnum { None, Solid, Dash, Dot, DashDot }
    public enum AttachMethodEnum { Coordinate, DataCoordinate, DataIndex, DataIndexY }
    public enum RotationEnum { Rotate0, Rotate90, Rotate180, Rotate270 }
    public enum AlignImageEnum { Center, CenterTopTangent, VBottom, Left, Right, Top, Bottom }
    public enum AlignHorzEnum { Near, Center, Far }
    public enum AlignVertEnum { Top, Center, Bottom }
    public enum BorderStyleEnum { None, Solid, Groove }
    public enum TickMarksEnum { None, Inside, Outside, Cross }
    public enum TickLabelsEnum { None, Low, High, NextToAxis }
    public enum CompassEnum { North, South, East, West }
    public enum LabelCompassEnum { Auto, North, South, East, West, NorthEast, NorthWest, SouthEast, SouthWest, Left, Right }
    // PlotArea and DataArea name the same region here: the rectangle inside the axes, where the data is drawn.
    public enum ChartRegionEnum { ChartBasic, PlotArea, ChartArea, Header, Footer, Legend, LegendEntry, DataArea = PlotArea }
    public enum LegendOrientationEnum { Vertical, Horizontal }
}
