// Stand-in for FarPoint Spread for Windows Forms: named styles, skins, grid lines, headers and the renderer settings callers set.
using System.Drawing;
using FarPoint.Win.Spread.CellType;

namespace FarPoint.Win.Spread
{
    /// <summary>A style: the look and cell type an area's cells fall back to.</summary>
    public class NamedStyle
    {
        internal readonly Props props = new Props();
        public NamedStyle() { }
        public NamedStyle(string name) { Name = name; }
        public NamedStyle(string name, string parent) { Name = name; Parent = parent; }
        public string Name { get; set; }
        public string Parent { get; set; }
        public Color BackColor { get { return props.BackColor; } set { props.BackColor = value; } }
        public Color ForeColor { get { return props.ForeColor; } set { props.ForeColor = value; } }
        public Font Font { get { return props.Font; } set { props.Font = value; } }
        public bool Locked { get { return props.Locked == true; } set { props.Locked = value; } }
        public BaseCellType CellType { get { return props.CellType; } set { props.CellType = value; } }
        public IBorder Border { get { return props.Border; } set { props.Border = value; } }
        public object Renderer { get { return props.Renderer; } set { props.Renderer = value; } }
        public bool CanFocus { get { return props.CanFocus != false; } set { props.CanFocus = value; } }
        public CellHorizontalAlignment HorizontalAlignment
        {
            get { return props.HAlign ?? CellHorizontalAlignment.General; }
            set { props.HAlign = value; }
        }
        public CellVerticalAlignment VerticalAlignment
        {
            get { return props.VAlign ?? CellVerticalAlignment.General; }
            set { props.VAlign = value; }
        }
        public Color NoteIndicatorColor { get; set; } = Color.Red;
        public VisualStyles VisualStyles { get; set; }
        public void ResetBorder() { props.Border = null; }
    }

    /// <summary>Colours and font of an area, set where a caller gives a header its look (it becomes that header's default style).</summary>
    public class StyleInfo
    {
        public Color BackColor { get; set; }
        public Color ForeColor { get; set; }
        public Font Font { get; set; }
        public static implicit operator NamedStyle(StyleInfo info)
        {
            if (info == null) return null;
            var style = new NamedStyle();
            if (!info.BackColor.IsEmpty) style.BackColor = info.BackColor;
            if (!info.ForeColor.IsEmpty) style.ForeColor = info.ForeColor;
            if (info.Font != null) style.Font = info.Font;
            return style;
        }
    }

    /// <summary>A set of colors and grid lines applied to a sheet at once.</summary>
    public class SheetSkin
    {
        public SheetSkin(SheetSkin skin)
            : this(skin.Name, skin.BackColor, skin.CellBackColor, skin.CellForeColor, skin.GridLineColor, skin.GridLines, skin.HeaderBackColor,
                   skin.HeaderForeColor, skin.SelectionBackColor, skin.SelectionForeColor, skin.EvenRowBackColor, skin.OddRowBackColor,
                   skin.FlatColumnHeader, skin.FlatRowHeader, skin.HeaderFontBold, skin.ShowColumnHeader, skin.ShowRowHeader) { }

        public SheetSkin(string name, Color backColor, Color cellBackColor, Color cellForeColor, Color gridLineColor, GridLines gridLines,
                         Color headerBackColor, Color headerForeColor, Color selectionBackColor, Color selectionForeColor,
                         Color evenRowBackColor, Color oddRowBackColor, bool flatColumnHeader, bool flatRowHeader, bool headerFontBold,
                         bool showColumnHeader, bool showRowHeader)
        {
            Name = name; BackColor = backColor; CellBackColor = cellBackColor; CellForeColor = cellForeColor; GridLineColor = gridLineColor;
            GridLines = gridLines; HeaderBackColor = headerBackColor; HeaderForeColor = headerForeColor; SelectionBackColor = selectionBackColor;
            SelectionForeColor = selectionForeColor; EvenRowBackColor = evenRowBackColor; OddRowBackColor = oddRowBackColor;
            FlatColumnHeader = flatColumnHeader; FlatRowHeader = flatRowHeader; HeaderFontBold = headerFontBold;
            ShowColumnHeader = showColumnHeader; ShowRowHeader = showRowHeader;
        }

        public SheetSkin(string name, Color backColor, Color cellBackColor, Color cellForeColor, Color gridLineColor, GridLines gridLines,
                         Color headerBackColor, Color headerForeColor, Color selectionBackColor, Color selectionForeColor,
                         Color evenRowBackColor, Color oddRowBackColor, Color otherColor, bool flatColumnHeader, bool flatRowHeader,
                         bool headerFontBold, bool showColumnHeader, bool showRowHeader)
            : this(name, backColor, cellBackColor, cellForeColor, gridLineColor, gridLines, headerBackColor, headerForeColor, selectionBackColor,
                   selectionForeColor, evenRowBackColor, oddRowBackColor, flatColumnHeader, flatRowHeader, headerFontBold, showColumnHeader, showRowHeader) { }

        /// <summary>
        /// The gradient colours, the three gradient flags and the five style names are dropped, so
        /// this stub builds the same skin as the shorter constructors, while Spread's SheetSkin
        /// keeps them and paints gradient headers and named area styles from them.
        /// </summary>
        public SheetSkin(string name, Color backColor, Color cellBackColor, Color cellForeColor, Color gridLineColor, GridLines gridLines,
                         Color headerBackColor, Color headerForeColor, Color selectionBackColor, Color selectionForeColor,
                         Color evenRowBackColor, Color oddRowBackColor, Color headerGradientTop, Color headerGradientBottom,
                         bool flatColumnHeader, bool flatRowHeader, bool headerFontBold, bool showColumnHeader, bool showRowHeader,
                         bool headerGradient, bool selectionGradient, bool cellGradient,
                         string columnHeaderStyle, string rowHeaderStyle, string cornerStyle, string dataAreaStyle, string footerStyle)
            : this(name, backColor, cellBackColor, cellForeColor, gridLineColor, gridLines, headerBackColor, headerForeColor, selectionBackColor,
                   selectionForeColor, evenRowBackColor, oddRowBackColor, flatColumnHeader, flatRowHeader, headerFontBold, showColumnHeader, showRowHeader) { }

        public string Name { get; set; }
        public Color BackColor { get; set; }
        public Color CellBackColor { get; set; }
        public Color CellForeColor { get; set; }
        public Color GridLineColor { get; set; }
        public GridLines GridLines { get; set; }
        public Color HeaderBackColor { get; set; }
        public Color HeaderForeColor { get; set; }
        public Color SelectionBackColor { get; set; }
        public Color SelectionForeColor { get; set; }
        public Color EvenRowBackColor { get; set; }
        public Color OddRowBackColor { get; set; }
        public bool FlatColumnHeader { get; set; }
        public bool FlatRowHeader { get; set; }
        public bool HeaderFontBold { get; set; }
        public bool ShowColumnHeader { get; set; }
        public bool ShowRowHeader { get; set; }

        /// <summary>
        /// EvenRowBackColor, OddRowBackColor, the flat-header and bold-header flags and
        /// ShowColumnHeader/ShowRowHeader are never read here, so applying a skin in this stub
        /// gives no alternating row colours and neither hides nor flattens headers, unlike applying
        /// a skin in Spread.
        /// </summary>
        internal void Apply(SheetView sheet)
        {
            sheet.skinCellBack = !CellBackColor.IsEmpty ? CellBackColor : !BackColor.IsEmpty ? BackColor : Color.White;
            sheet.skinCellFore = !CellForeColor.IsEmpty ? CellForeColor : Color.Black;
            if (!GridLineColor.IsEmpty) sheet.GridLineColor = GridLineColor;
            var lineColor = sheet.GridLineColor;
            bool h = GridLines == GridLines.Both || GridLines == GridLines.Horizontal;
            bool v = GridLines == GridLines.Both || GridLines == GridLines.Vertical;
            sheet.HorizontalGridLine = new GridLine(h ? GridLineType.Flat : GridLineType.None, lineColor);
            sheet.VerticalGridLine = new GridLine(v ? GridLineType.Flat : GridLineType.None, lineColor);
            if (!HeaderBackColor.IsEmpty) { sheet.ColumnHeader.DefaultStyle.BackColor = HeaderBackColor; sheet.RowHeader.DefaultStyle.BackColor = HeaderBackColor; }
            if (!HeaderForeColor.IsEmpty) { sheet.ColumnHeader.DefaultStyle.ForeColor = HeaderForeColor; sheet.RowHeader.DefaultStyle.ForeColor = HeaderForeColor; }
            if (!SelectionBackColor.IsEmpty) sheet.SelectionBackColor = SelectionBackColor;
            if (!SelectionForeColor.IsEmpty) sheet.SelectionForeColor = SelectionForeColor;
        }
    }

    /// <summary>Look of the whole control (kept for the callers that set it).</summary>
    public class SpreadSkin
    {
        public SpreadSkin() { }
        public string Name { get; set; }
        public NamedStyle DefaultStyle { get; set; }
        public NamedStyle ColumnHeaderDefaultStyle { get; set; }
        public NamedStyle RowHeaderDefaultStyle { get; set; }
        public NamedStyle CornerDefaultStyle { get; set; }
        public NamedStyle FilterBarDefaultStyle { get; set; }
        public NamedStyle FilterBarHeaderDefaultStyle { get; set; }
        public NamedStyle ColumnFooterDefaultStyle { get; set; }
        public object SelectionRenderer { get; set; }
        public object ScrollBarRenderer { get; set; }
        public object InterfaceRenderer { get; set; }
        public object FocusRenderer { get; set; }

        /// <summary>Gives every sheet of the control this skin's default styles.</summary>
        internal void Apply(FpSpread spread)
        {
            // Only the sheet, header, corner and footer styles are copied; the filter-bar styles
            // and the four renderers are kept but never applied, whereas a Spread skin also puts
            // its renderers on the control.
            foreach (SheetView s in spread.Sheets)
            {
                if (DefaultStyle != null) s.DefaultStyle = DefaultStyle;
                if (ColumnHeaderDefaultStyle != null) s.ColumnHeader.DefaultStyle = ColumnHeaderDefaultStyle;
                if (RowHeaderDefaultStyle != null) s.RowHeader.DefaultStyle = RowHeaderDefaultStyle;
                if (CornerDefaultStyle != null) s.SheetCornerStyle = CornerDefaultStyle;
                if (ColumnFooterDefaultStyle != null) s.ColumnFooter.DefaultStyle = ColumnFooterDefaultStyle;
            }
        }
    }

    public class GridLine
    {
        public GridLine(GridLineType type) : this(type, Color.LightGray) { }
        public GridLine(GridLineType type, Color color) { Type = type; Color = color; }
        /// <summary>
        /// highlightColor and shadowColor are ignored in this stub, while Spread's GridLine keeps
        /// both for its raised and lowered line types.
        /// </summary>
        public GridLine(GridLineType type, Color color, Color highlightColor, Color shadowColor, int width) : this(type, color) { Width = width; }
        public GridLineType Type { get; private set; }
        public Color Color { get; private set; }
        public int Width { get; private set; } = 1;
    }

    public class TipAppearance
    {
        public TipAppearance() { }
        public TipAppearance(Color backColor, Color foreColor, Font font) { BackColor = backColor; ForeColor = foreColor; Font = font; }
        public Color BackColor { get; set; } = SystemColors.Info;
        public Color ForeColor { get; set; } = SystemColors.InfoText;
        public Font Font { get; set; }
    }

    /// <summary>The column header (or footer) of a sheet (reached as SheetView.ColumnHeader / ColumnFooter): its rows sit above the sheet's columns.</summary>
    public class SheetColumnHeader
    {
        internal readonly SheetView sheet;
        internal readonly Area area;
        internal SheetColumnHeader(SheetView sheet, Area area)
        {
            this.sheet = sheet; this.area = area;
            Cells = new Cells(area); Rows = new Rows(area); Columns = new Columns(area);
            DefaultStyle = new NamedStyle(area.Kind == AreaKind.ColumnFooter ? "ColumnFooterDefault" : "ColumnHeaderDefault");
        }
        public bool Visible { get; set; } = true;
        public int RowCount { get { return Rows.Count; } set { Rows.Count = value; } }
        public Cells Cells { get; private set; }
        public Rows Rows { get; private set; }
        public Columns Columns { get; private set; }
        public NamedStyle DefaultStyle { get; set; }
        public HeaderAutoText AutoText { get; set; } = HeaderAutoText.Letters;
        public int AutoTextIndex { get; set; } = -1;
        public GridLine HorizontalGridLine { get; set; }
        public GridLine VerticalGridLine { get; set; }
    }

    /// <summary>The row header of a sheet: its columns sit left of the sheet's rows.</summary>
    public class SheetRowHeader
    {
        internal readonly SheetView sheet;
        internal readonly Area area;
        internal SheetRowHeader(SheetView sheet, Area area)
        {
            this.sheet = sheet; this.area = area;
            Cells = new Cells(area); Rows = new Rows(area); Columns = new Columns(area);
            DefaultStyle = new NamedStyle("RowHeaderDefault");
        }
        public bool Visible { get; set; } = true;
        public int ColumnCount { get { return Columns.Count; } set { Columns.Count = value; } }
        public Cells Cells { get; private set; }
        public Rows Rows { get; private set; }
        public Columns Columns { get; private set; }
        public NamedStyle DefaultStyle { get; set; }
        public HeaderAutoText AutoText { get; set; } = HeaderAutoText.Numbers;
        public int AutoTextIndex { get; set; } = -1;
        public GridLine HorizontalGridLine { get; set; }
        public GridLine VerticalGridLine { get; set; }
    }

    /// <summary>The filter bar row's style (the filter bar itself is not shown).</summary>
    public class FilterBar
    {
        public NamedStyle DefaultStyle { get; set; } = new NamedStyle("FilterBarDefault");
    }

    // Renderers callers assign for the look of headers, scroll bars and focus; this stand-in draws its own plain look.
    public class EnhancedInterfaceRenderer
    {
        public Color TabStripBackgroundColor { get; set; }
        public Color SheetTabUpperNormalColor { get; set; }
        public Color SheetTabUpperActiveColor { get; set; }
        public Color SheetTabLowerNormalColor { get; set; }
        public Color SheetTabLowerActiveColor { get; set; }
        public Color ScrollBoxBackgroundColor { get; set; }
    }
    public class EnhancedScrollBarRenderer { }
    public class EnhancedFocusIndicatorRenderer { }
    public class DefaultSelectionRenderer { }
}
