// Stand-in for FarPoint Spread for Windows Forms: settings enumerations of FarPoint.Win.Spread and FarPoint.Win.Spread.Model.
namespace FarPoint.Win.Spread
{
    public enum CellHorizontalAlignment { General, Left, Center, Right }
    public enum CellVerticalAlignment { General, Top, Center, Bottom }
    public enum ScrollBarPolicy { AsNeeded, Always, Never }
    public enum SelectionBlockOptions { None = 0, Cells = 1, Rows = 2, Columns = 4, Sheet = 8 }
    public enum TabStripPolicy { AsNeeded, Always, Never }
    public enum OperationMode { Normal, ReadOnly, RowMode, SingleSelect, MultiSelect, ExtendedSelect }
    public enum GridLines { None, Horizontal, Vertical, Both }
    public enum GridLineType { None, Flat, Raised, Lowered }
    public enum CursorType { Normal, ColumnHeader, RowHeader, Corner }
    public enum HorizontalPosition { Nearest, Left, Center, Right }
    public enum VerticalPosition { Nearest, Top, Center, Bottom }
    public enum ButtonDrawModes { Always = 0, CurrentCell = 1, CurrentRow = 2, CurrentColumn = 4, AlwaysPrimaryButton = 8 }
    public enum TextTipPolicy { Off, Fixed, Floating, FixedFocusOnly, FloatingFocusOnly }
    public enum ScrollTipPolicy { Off, Horizontal, Vertical, Both }
    public enum ScrollBarTrackPolicy { Off, Horizontal, Vertical, Both }
    public enum SplitBoxPolicy { AsNeeded, Always, Never }
    public enum SelectionStyles { None, SelectionColors, SelectionRenderer, Both }
    public enum ClipboardOptions { NoHeaders, AllHeaders, ColumnHeadersOnly, RowHeadersOnly }
    public enum HeaderAutoText { Blank, Numbers, Letters }
}

namespace FarPoint.Win.Spread.Model
{
    public enum ReferenceStyle { A1, R1C1 }
    public enum SortIndicator { None, Ascending, Descending }
    public enum SelectionUnit { Cell, Row, Column }
    public enum SelectionPolicy { Single, Range, MultiRange }
}
