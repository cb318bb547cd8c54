// Stand-in for FarPoint Spread for Windows Forms: event arguments and handlers of FpSpread's events.
using System;
using System.Windows.Forms;
using FarPoint.Win.Spread.Model;

namespace FarPoint.Win.Spread
{
    public class CellClickEventArgs : EventArgs
    {
        public CellClickEventArgs(SpreadView view, int row, int column, int x, int y, MouseButtons button, bool columnHeader, bool rowHeader)
        {
            View = view; Row = row; Column = column; X = x; Y = y; Button = button; ColumnHeader = columnHeader; RowHeader = rowHeader;
        }
        public SpreadView View { get; private set; }
        public int Row { get; private set; }
        public int Column { get; private set; }
        public int X { get; private set; }
        public int Y { get; private set; }
        public MouseButtons Button { get; private set; }
        public bool ColumnHeader { get; private set; }
        public bool RowHeader { get; private set; }
        /// <summary>
        /// ColumnFooter is never assigned in this stub, so it is always false, unlike Spread, which
        /// reports true for a click in the column footer.
        /// </summary>
        public bool ColumnFooter { get; private set; }
        public bool Cancel { get; set; }
    }

    public class EditorNotifyEventArgs : EventArgs
    {
        public EditorNotifyEventArgs(SpreadView view, Control editingControl, int row, int column)
        { View = view; EditingControl = editingControl; Row = row; Column = column; }
        public SpreadView View { get; private set; }
        public Control EditingControl { get; private set; }
        public int Row { get; private set; }
        public int Column { get; private set; }
    }

    public class ChangeEventArgs : EventArgs
    {
        public ChangeEventArgs(SpreadView view, int row, int column) { View = view; Row = row; Column = column; }
        public SpreadView View { get; private set; }
        public int Row { get; private set; }
        public int Column { get; private set; }
    }

    public class SelectionChangedEventArgs : EventArgs
    {
        public SelectionChangedEventArgs(SpreadView view, CellRange range) { View = view; Range = range; }
        public SpreadView View { get; private set; }
        public CellRange Range { get; private set; }
    }

    public class SelectionChangingEventArgs : EventArgs
    {
        public SelectionChangingEventArgs(SpreadView view, CellRange range, int currentRow) { View = view; Range = range; CurrentRow = currentRow; }
        /// <summary>The row the selection change is going to.</summary>
        public int CurrentRow { get; private set; }
        public SpreadView View { get; private set; }
        public CellRange Range { get; private set; }
        public bool Cancel { get; set; }
    }

    public class AutoSortingColumnEventArgs : EventArgs
    {
        public AutoSortingColumnEventArgs(int column, bool ascending) { Column = column; Ascending = ascending; ShowSortIndicator = true; }
        public int Column { get; private set; }
        public bool Ascending { get; set; }
        public bool ShowSortIndicator { get; set; }
        public bool Cancel { get; set; }
    }

    public class AutoSortedColumnEventArgs : EventArgs
    {
        public AutoSortedColumnEventArgs(int column, bool ascending) { Column = column; Ascending = ascending; }
        public int Column { get; private set; }
        public bool Ascending { get; private set; }
    }

    public class EnterCellEventArgs : EventArgs
    {
        public EnterCellEventArgs(SpreadView view, int row, int column) { View = view; Row = row; Column = column; }
        public SpreadView View { get; private set; }
        public int Row { get; private set; }
        public int Column { get; private set; }
    }

    public class LeaveCellEventArgs : EventArgs
    {
        public LeaveCellEventArgs(SpreadView view, int row, int column, int newRow, int newColumn)
        { View = view; Row = row; Column = column; NewRow = newRow; NewColumn = newColumn; }
        public SpreadView View { get; private set; }
        public int Row { get; private set; }
        public int Column { get; private set; }
        public int NewRow { get; private set; }
        public int NewColumn { get; private set; }
        public bool Cancel { get; set; }
    }

    public class ChildViewCreatedEventArgs : EventArgs
    {
        public ChildViewCreatedEventArgs(SheetView sheetView) { SheetView = sheetView; }
        public SheetView SheetView { get; private set; }
    }

    public class ExpandEventArgs : EventArgs
    {
        public ExpandEventArgs(SheetView sheet, int row, int column, bool expand) { Sheet = sheet; Row = row; Column = column; Expand = expand; }
        public SheetView Sheet { get; private set; }
        public int Row { get; private set; }
        public int Column { get; private set; }
        public bool Expand { get; private set; }
    }

    public class DragMoveEventArgs : EventArgs
    {
        public DragMoveEventArgs(SpreadView view, int row, int column, int count) { View = view; Row = row; Column = column; Count = count; }
        public SpreadView View { get; private set; }
        public int Row { get; private set; }
        public int Column { get; private set; }
        public int Count { get; private set; }
        public bool Cancel { get; set; }
    }

    public class DragMoveCompletedEventArgs : EventArgs
    {
        public DragMoveCompletedEventArgs(SpreadView view, int fromIndex, int toIndex, int count) { View = view; FromIndex = fromIndex; ToIndex = toIndex; Count = count; }
        public SpreadView View { get; private set; }
        public int FromIndex { get; private set; }
        public int ToIndex { get; private set; }
        public int Count { get; private set; }
    }

    public class DragFillBlockEventArgs : EventArgs
    {
        public DragFillBlockEventArgs(SpreadView view, CellRange range) { View = view; Range = range; }
        public SpreadView View { get; private set; }
        public CellRange Range { get; private set; }
        public bool Cancel { get; set; }
    }

    public class DragDropBlockEventArgs : EventArgs
    {
        public DragDropBlockEventArgs(SpreadView view, int row, int column, int toRow, int toColumn, int rowCount, int columnCount)
        { View = view; Row = row; Column = column; ToRow = toRow; ToColumn = toColumn; RowCount = rowCount; ColumnCount = columnCount; }
        public SpreadView View { get; private set; }
        public int Row { get; private set; }
        public int Column { get; private set; }
        public int ToRow { get; private set; }
        public int ToColumn { get; private set; }
        public int RowCount { get; private set; }
        public int ColumnCount { get; private set; }
        public bool Cancel { get; set; }
    }

    public delegate void CellClickEventHandler(object sender, CellClickEventArgs e);
    public delegate void EditorNotifyEventHandler(object sender, EditorNotifyEventArgs e);
    public delegate void ChangeEventHandler(object sender, ChangeEventArgs e);
    public delegate void SelectionChangedEventHandler(object sender, SelectionChangedEventArgs e);
    public delegate void SelectionChangingEventHandler(object sender, SelectionChangingEventArgs e);
    public delegate void AutoSortingColumnEventHandler(object sender, AutoSortingColumnEventArgs e);
    public delegate void AutoSortedColumnEventHandler(object sender, AutoSortedColumnEventArgs e);
    public delegate void EnterCellEventHandler(object sender, EnterCellEventArgs e);
    public delegate void LeaveCellEventHandler(object sender, LeaveCellEventArgs e);
    public delegate void ChildViewCreatedEventHandler(object sender, ChildViewCreatedEventArgs e);
    public delegate void ExpandEventHandler(object sender, ExpandEventArgs e);
    public delegate void DragMoveEventHandler(object sender, DragMoveEventArgs e);
    public delegate void DragMoveCompletedEventHandler(object sender, DragMoveCompletedEventArgs e);
    public delegate void DragFillBlockEventHandler(object sender, DragFillBlockEventArgs e);
    public delegate void DragDropBlockEventHandler(object sender, DragDropBlockEventArgs e);

    /// <summary>The view an event comes from: the control and the sheet it showed.</summary>
    public class SpreadView
    {
        internal SpreadView(FpSpread owner, SheetView sheet) { Owner = owner; Sheets = owner.Sheets; ActiveSheetIndex = owner.Sheets.IndexOf(sheet); sheetView = sheet; }
        private readonly SheetView sheetView;
        public FpSpread Owner { get; private set; }
        public SheetViewCollection Sheets { get; private set; }
        public int ActiveSheetIndex { get; private set; }
        public SheetView GetSheetView() { return sheetView; }
    }
}
