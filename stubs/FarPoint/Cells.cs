// Stand-in for FarPoint Spread for Windows Forms: Cell, Cells, Row, Rows, Column and Columns of a sheet area.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using FarPoint.Win.Spread.CellType;
using FarPoint.Win.Spread.Model;

namespace FarPoint.Win.Spread
{
    /// <summary>A cell or block of cells; setting a property sets it on every cell of the block, reading reads the first.</summary>
    public class Cell
    {
        internal readonly Area area;
        internal readonly int r1, c1, r2, c2;
        internal Cell(Area area, int row, int column, int row2, int column2) { this.area = area; r1 = row; c1 = column; r2 = row2; c2 = column2; }

        private CellInfo Get(bool create) { return area.Cell(r1, c1, create); }
        private void Each(Action<CellInfo> set)
        {
            for (int r = r1; r <= r2; r++) for (int c = c1; c <= c2; c++) set(area.Cell(r, c, true));
            area.Sheet.Invalidate();
        }

        public int Row2 { get { return r2; } }
        public int Column2 { get { return c2; } }
        public Row Row { get { return new Row(area, r1, r1); } }
        public Column Column { get { return new Column(area, c1, c1); } }

        public object Value
        {
            get { var i = Get(false); return i == null ? null : i.Value; }
            set { for (int r = r1; r <= r2; r++) for (int c = c1; c <= c2; c++) area.SetValue(r, c, value); }
        }
        public string Text
        {
            get { return area.TextAt(r1, c1); }
            set { for (int r = r1; r <= r2; r++) for (int c = c1; c <= c2; c++) area.SetText(r, c, value); }
        }
        public string Formula
        {
            get { var i = Get(false); return i == null ? null : i.Formula; }
            set { Each(i => i.Formula = value); }
        }
        public BaseCellType CellType
        {
            get { var i = Get(false); return i == null ? null : i.CellType; }
            set { Each(i => i.CellType = value); }
        }
        public Color BackColor
        {
            get { var i = Get(false); return i == null ? Color.Empty : i.BackColor; }
            set { Each(i => i.BackColor = value); }
        }
        public Color ForeColor
        {
            get { var i = Get(false); return i == null ? Color.Empty : i.ForeColor; }
            set { Each(i => i.ForeColor = value); }
        }
        public Font Font
        {
            get { return area.FontAt(r1, c1); }
            set { Each(i => i.Font = value); }
        }
        public CellHorizontalAlignment HorizontalAlignment
        {
            get { return area.HAlignAt(r1, c1); }
            set { Each(i => i.HAlign = value); }
        }
        public CellVerticalAlignment VerticalAlignment
        {
            get { return area.VAlignAt(r1, c1); }
            set { Each(i => i.VAlign = value); }
        }
        public bool Locked
        {
            get { return area.LockedAt(r1, c1); }
            set { Each(i => i.Locked = value); }
        }
        public bool CanFocus
        {
            get { var i = Get(false); return i == null || i.CanFocus != false; }
            set { Each(i => i.CanFocus = value); }
        }
        public IBorder Border
        {
            get { var i = Get(false); return i == null ? null : i.Border; }
            set { Each(i => i.Border = value); }
        }
        public string Note
        {
            get { var i = Get(false); return i == null ? null : i.Note; }
            set { Each(i => i.Note = value); }
        }
        public object Tag
        {
            get { var i = Get(false); return i == null ? null : i.Tag; }
            set { Each(i => i.Tag = value); }
        }
        public string StyleName
        {
            get { var i = Get(false); return i == null ? null : i.StyleName; }
            set { Each(i => i.StyleName = value); }
        }
        public int RowSpan
        {
            get { var i = Get(false); return i == null ? 1 : i.RowSpan; }
            set { var i = Get(true); i.RowSpan = Math.Max(1, value); area.Sheet.Invalidate(); }
        }
        public int ColumnSpan
        {
            get { var i = Get(false); return i == null ? 1 : i.ColumnSpan; }
            set { var i = Get(true); i.ColumnSpan = Math.Max(1, value); area.Sheet.Invalidate(); }
        }
        public void ResetBorder() { Each(i => i.Border = null); }
        /// <summary>
        /// ParseFormatString and ParseFormatInfo live only on this Cell object. Each Cells indexer
        /// call builds a new Cell, and Area.SetText parses without them, so a parse pattern set
        /// here is gone on the next lookup and is never applied. In Spread, these settings stay
        /// with the cell.
        /// </summary>
        public string ParseFormatString { get; set; }
        public System.IFormatProvider ParseFormatInfo { get; set; }
    }

    /// <summary>The cells of an area, got by row and column.</summary>
    public class Cells
    {
        internal readonly Area area;
        internal Cells(Area area) { this.area = area; }
        public Cell this[int row, int column] { get { return new Cell(area, row, column, row, column); } }
        public Cell this[int row, int column, int row2, int column2] { get { return new Cell(area, row, column, row2, column2); } }
        public Cell Get(int row, int column) { return this[row, column]; }
        public Cell Get(int row, int column, int row2, int column2) { return this[row, column, row2, column2]; }
    }

    /// <summary>A row or block of rows.</summary>
    public class Row
    {
        internal readonly Area area;
        internal readonly int i1, i2;
        private readonly RowInfo fixedInfo;
        internal Row(Area area, int index, int index2, RowInfo fixedInfo = null) { this.area = area; i1 = index; i2 = index2; this.fixedInfo = fixedInfo; }
        private RowInfo Info { get { return fixedInfo ?? area.Row(i1, true); } }
        private void Each(Action<RowInfo> set)
        {
            if (fixedInfo != null) set(fixedInfo);
            else if (i1 < 0) foreach (var r in area.Rows) set(r); // index -1: every row
            else for (int i = i1; i <= i2; i++) set(area.Row(i, true));
            area.Sheet.Invalidate();
        }

        public int Index { get { return i1; } }
        public float Height
        {
            get { return area.RowHeight(Info); }
            set { Each(r => r.Height = value); }
        }
        public bool Visible { get { return Info.Visible; } set { Each(r => r.Visible = value); } }
        public bool Resizable { get { return Info.Resizable; } set { Each(r => r.Resizable = value); } }
        /// <summary>The row's label as its header shows it: the text typed in the header's last column, else the row's label or number.</summary>
        public string Label
        {
            get
            {
                if (fixedInfo != null) return fixedInfo.Label;
                int c = area.Sheet.rowHeaderColumns.Count - 1;
                var typed = area.Sheet.RowHeaderArea.Cell(i1, c, false);
                return typed != null && typed.Value != null ? area.Sheet.RowHeaderArea.TextAt(i1, c) : area.Sheet.RowLabel(i1);
            }
            set { Each(r => r.Label = value); }
        }
        public object Tag { get { return Info.Tag; } set { Each(r => r.Tag = value); } }
        public Color BackColor { get { return Info.BackColor; } set { Each(r => r.BackColor = value); } }
        public Color ForeColor { get { return Info.ForeColor; } set { Each(r => r.ForeColor = value); } }
        public Font Font { get { return Info.Font; } set { Each(r => r.Font = value); } }
        public bool Locked { get { return Info.Locked == true; } set { Each(r => r.Locked = value); } }
        public BaseCellType CellType { get { return Info.CellType; } set { Each(r => r.CellType = value); } }
        public IBorder Border { get { return Info.Border; } set { Each(r => r.Border = value); } }
        public CellHorizontalAlignment HorizontalAlignment
        {
            get { return Info.HAlign ?? CellHorizontalAlignment.General; }
            set { Each(r => r.HAlign = value); }
        }
        public CellVerticalAlignment VerticalAlignment
        {
            get { return Info.VAlign ?? CellVerticalAlignment.General; }
            set { Each(r => r.VAlign = value); }
        }
        public bool CanFocus { get { return Info.CanFocus != false; } set { Each(r => r.CanFocus = value); } }
        public string StyleName { get { return Info.StyleName; } set { Each(r => r.StyleName = value); } }
        /// <summary>
        /// In this stub, VisualStyles lives only on this Row object, not in the row's RowInfo. Each
        /// Rows indexer call builds a new Row, so the setting is lost on the next lookup, unlike
        /// Spread, where it stays with the row.
        /// </summary>
        public VisualStyles VisualStyles { get; set; }
        /// <summary>The height that shows the tallest text of the row.</summary>
        public float GetPreferredHeight() { return area.Sheet.PreferredRowHeight(i1); }
        public void Remove() { area.Sheet.RemoveRows(i1, i2 - i1 + 1); }
    }

    /// <summary>The rows of an area.</summary>
    public class Rows : IEnumerable
    {
        internal readonly Area area;
        internal Rows(Area area) { this.area = area; }
        public int Count
        {
            get { return area.Rows.Count; }
            set { if (area.Kind == AreaKind.Data || area.Kind == AreaKind.RowHeader) area.Sheet.RowCount = value; else Resize(value); }
        }
        private void Resize(int n)
        {
            var rows = area.Rows;
            while (rows.Count < n) rows.Add(new RowInfo());
            if (rows.Count > n) rows.RemoveRange(n, rows.Count - n);
            area.Sheet.Invalidate();
        }
        public Row this[int index] { get { return new Row(area, index, index); } }
        public Row this[int index, int index2] { get { return new Row(area, index, index2); } }
        public Row Get(int index) { return this[index]; }
        public Row Get(int index, int index2) { return this[index, index2]; }
        public Row Default { get { return new Row(area, -1, -1, area.DefaultRow); } }
        public void Add(int index, int count) { area.Sheet.AddRows(index, count); }
        public void Remove(int index, int count) { area.Sheet.RemoveRows(index, count); }
        public void Clear() { area.Sheet.RowCount = 0; }
        public IEnumerator GetEnumerator()
        {
            for (int i = 0; i < Count; i++) yield return this[i];
        }
    }

    /// <summary>A column or block of columns.</summary>
    public class Column
    {
        internal readonly Area area;
        internal readonly int i1, i2;
        private readonly ColumnInfo fixedInfo;
        internal Column(Area area, int index, int index2, ColumnInfo fixedInfo = null) { this.area = area; i1 = index; i2 = index2; this.fixedInfo = fixedInfo; }
        private ColumnInfo Info { get { return fixedInfo ?? area.Column(i1, true); } }
        private void Each(Action<ColumnInfo> set)
        {
            if (fixedInfo != null) set(fixedInfo);
            else if (i1 < 0) foreach (var c in area.Columns) set(c); // index -1: every column
            else for (int i = i1; i <= i2; i++) set(area.Column(i, true));
            area.Sheet.Invalidate();
        }

        public int Index { get { return i1; } }
        public float Width
        {
            get { return area.ColumnWidth(Info); }
            set { Each(c => c.Width = value); }
        }
        public bool Visible { get { return Info.Visible; } set { Each(c => c.Visible = value); } }
        public bool Resizable { get { return Info.Resizable; } set { Each(c => c.Resizable = value); } }
        public string Label
        {
            get { return fixedInfo != null ? fixedInfo.Label : area.Sheet.ColumnLabel(i1); }
            set
            {
                Each(c => c.Label = value);
                // The label is the text of the header's last row: a text set there before (the designer's) gives way to it.
                if (area.Kind == AreaKind.Data)
                    for (int i = i1; i >= 0 && i <= i2; i++)
                    {
                        var header = area.Sheet.ColumnHeaderArea.Cell(area.Sheet.headerRows.Count - 1, i, false);
                        if (header != null && header.Value != null) header.Value = value;
                    }
            }
        }
        public string DataField { get { return Info.DataField; } set { Each(c => c.DataField = value); area.Sheet.RefillBoundRows(); } }
        public object Tag { get { return Info.Tag; } set { Each(c => c.Tag = value); } }
        public Color BackColor { get { return Info.BackColor; } set { Each(c => c.BackColor = value); } }
        public Color ForeColor { get { return Info.ForeColor; } set { Each(c => c.ForeColor = value); } }
        public Font Font { get { return Info.Font; } set { Each(c => c.Font = value); } }
        public bool Locked { get { return Info.Locked == true; } set { Each(c => c.Locked = value); } }
        public BaseCellType CellType { get { return Info.CellType; } set { Each(c => c.CellType = value); } }
        public IBorder Border { get { return Info.Border; } set { Each(c => c.Border = value); } }
        public CellHorizontalAlignment HorizontalAlignment
        {
            get { return Info.HAlign ?? CellHorizontalAlignment.General; }
            set { Each(c => c.HAlign = value); }
        }
        public CellVerticalAlignment VerticalAlignment
        {
            get { return Info.VAlign ?? CellVerticalAlignment.General; }
            set { Each(c => c.VAlign = value); }
        }
        public bool CanFocus { get { return Info.CanFocus != false; } set { Each(c => c.CanFocus = value); } }
        public string StyleName { get { return Info.StyleName; } set { Each(c => c.StyleName = value); } }
        public SortIndicator SortIndicator { get { return Info.SortIndicator; } set { Each(c => c.SortIndicator = value); } }
        public bool AllowAutoSort { get { return Info.AllowAutoSort; } set { Each(c => c.AllowAutoSort = value); } }
        /// <summary>
        /// MergePolicy is a bool in this stub. In Spread it takes a MergePolicy value (None, Always
        /// or Restricted) that says how equal neighbouring cells of the column are merged.
        /// </summary>
        public bool MergePolicy { get { return Info.MergePolicy; } set { Each(c => c.MergePolicy = value); } }
        public bool ShowSortIndicator { get { return Info.ShowSortIndicator; } set { Each(c => c.ShowSortIndicator = value); } }
        /// <summary>
        /// In this stub, VisualStyles lives only on this Column object, not in its ColumnInfo. Each
        /// Columns indexer call builds a new Column, so the setting is lost on the next lookup,
        /// unlike Spread, where it stays with the column.
        /// </summary>
        public VisualStyles VisualStyles { get; set; }
        /// <summary>The width that shows the widest text of the column.</summary>
        public float GetPreferredWidth() { return area.Sheet.PreferredColumnWidth(i1); }
    }

    /// <summary>The columns of an area.</summary>
    public class Columns : IEnumerable
    {
        internal readonly Area area;
        internal Columns(Area area) { this.area = area; }
        public int Count
        {
            get { return area.Columns.Count; }
            set
            {
                if (area.Kind == AreaKind.RowHeader || area.Kind == AreaKind.Corner)
                {
                    var cols = area.Columns;
                    while (cols.Count < value) cols.Add(new ColumnInfo { Width = 40 });
                    if (cols.Count > value) cols.RemoveRange(value, cols.Count - value);
                    area.Sheet.Invalidate();
                }
                else area.Sheet.ColumnCount = value;
            }
        }
        public Column this[int index] { get { return new Column(area, index, index); } }
        public Column this[int index, int index2] { get { return new Column(area, index, index2); } }
        public Column Get(int index) { return this[index]; }
        public Column Get(int index, int index2) { return this[index, index2]; }
        public Column Default { get { return new Column(area, -1, -1, area.DefaultColumn); } }
        public void Add(int index, int count) { area.Sheet.AddColumns(index, count); }
        public void Remove(int index, int count) { area.Sheet.RemoveColumns(index, count); }
        public void Clear() { area.Sheet.ColumnCount = 0; }
        public IEnumerator GetEnumerator()
        {
            for (int i = 0; i < Count; i++) yield return this[i];
        }
    }
}
