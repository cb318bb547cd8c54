// Stand-in for FarPoint Spread for Windows Forms: the sheet's internal cell store (rows, columns and cells of each area).
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using FarPoint.Win.Spread.CellType;
using FarPoint.Win.Spread.Model;

namespace FarPoint.Win.Spread
{
    /// <summary>Style settings that a cell, row, column or named style may set; unset values fall through.</summary>
    internal class Props
    {
        public Color BackColor = Color.Empty;
        public Color ForeColor = Color.Empty;
        public Font Font;
        public CellHorizontalAlignment? HAlign;
        public CellVerticalAlignment? VAlign;
        public bool? Locked;
        public BaseCellType CellType;
        public IBorder Border;
        public bool? CanFocus;
        public string Note;
        public object Tag;
        public string StyleName;
        public object Renderer;
    }

    internal sealed class CellInfo : Props
    {
        public object Value;
        public int RowSpan = 1;
        public int ColumnSpan = 1;
        public string Formula;
    }

    internal sealed class RowInfo : Props
    {
        public float Height = -1;
        public bool Visible = true;
        public bool Resizable = true;
        public string Label;
        public DataRow DataRow;
        public readonly Dictionary<ColumnInfo, CellInfo> Cells = new Dictionary<ColumnInfo, CellInfo>();
    }

    internal sealed class ColumnInfo : Props
    {
        public float Width = -1;
        public bool Visible = true;
        public bool Resizable = true;
        public string Label;
        public string DataField;
        public SortIndicator SortIndicator;
        public bool AllowAutoSort;
        public bool MergePolicy;
        public bool ShowSortIndicator = true;
    }

    internal enum AreaKind { Data, ColumnHeader, RowHeader, ColumnFooter, Corner }

    /// <summary>One block of cells of a sheet: its rows, its columns and its default style.</summary>
    internal sealed class Area
    {
        public readonly SheetView Sheet;
        public readonly AreaKind Kind;
        public Area(SheetView sheet, AreaKind kind) { Sheet = sheet; Kind = kind; }

        public List<RowInfo> Rows
        {
            get
            {
                switch (Kind)
                {
                    case AreaKind.ColumnHeader: case AreaKind.Corner: return Sheet.headerRows;
                    case AreaKind.ColumnFooter: return Sheet.footerRows;
                    default: return Sheet.rows;
                }
            }
        }

        public List<ColumnInfo> Columns
        {
            get { return Kind == AreaKind.RowHeader || Kind == AreaKind.Corner ? Sheet.rowHeaderColumns : Sheet.columns; }
        }

        public NamedStyle DefaultStyle
        {
            get
            {
                switch (Kind)
                {
                    case AreaKind.ColumnHeader: return Sheet.ColumnHeader.DefaultStyle;
                    case AreaKind.RowHeader: return Sheet.RowHeader.DefaultStyle;
                    case AreaKind.ColumnFooter: return Sheet.ColumnFooter.DefaultStyle;
                    case AreaKind.Corner: return Sheet.SheetCornerStyle;
                    default: return Sheet.DefaultStyle;
                }
            }
        }

        public bool IsHeader { get { return Kind != AreaKind.Data; } }

        /// <summary>Rows.Default / Columns.Default of this area: the size and style rows and columns fall back to.</summary>
        public readonly RowInfo DefaultRow = new RowInfo();
        public readonly ColumnInfo DefaultColumn = new ColumnInfo();

        public float RowHeight(RowInfo ri)
        {
            if (ri.Height >= 0) return ri.Height;
            if (DefaultRow.Height >= 0) return DefaultRow.Height;
            return Kind == AreaKind.RowHeader ? Sheet.DataArea.RowHeight(ri) : 20;
        }

        public float ColumnWidth(ColumnInfo ci)
        {
            if (ci.Width >= 0) return ci.Width;
            if (DefaultColumn.Width >= 0) return DefaultColumn.Width;
            if (Kind == AreaKind.ColumnHeader || Kind == AreaKind.ColumnFooter) return Sheet.DataArea.ColumnWidth(ci);
            return Kind == AreaKind.Data ? 60 : 40;
        }

        /// <summary>Guards the cell store: callers fill a sheet from several threads while it paints.</summary>
        internal static readonly object Sync = new object();

        public RowInfo Row(int r, bool grow)
        {
            lock (Sync)
            {
                var rows = Rows;
                if (r < 0) return null;
                if (r >= rows.Count)
                {
                    if (!grow) return null;
                    if (Kind == AreaKind.Data || Kind == AreaKind.RowHeader) Sheet.RowCount = r + 1;
                    else while (rows.Count <= r) rows.Add(new RowInfo());
                }
                return rows[r];
            }
        }

        public ColumnInfo Column(int c, bool grow)
        {
            lock (Sync)
            {
                var cols = Columns;
                if (c < 0) return null;
                if (c >= cols.Count)
                {
                    if (!grow) return null;
                    if (Kind == AreaKind.RowHeader || Kind == AreaKind.Corner) while (cols.Count <= c) cols.Add(new ColumnInfo { Width = 40 });
                    else Sheet.ColumnCount = c + 1;
                }
                return cols[c];
            }
        }

        public CellInfo Cell(int r, int c, bool create)
        {
            lock (Sync)
            {
                var ri = Row(r, create); var ci = Column(c, create);
                if (ri == null || ci == null) return null;
                CellInfo info;
                if (!ri.Cells.TryGetValue(ci, out info) && create) { info = new CellInfo(); ri.Cells[ci] = info; }
                return info;
            }
        }

        /// <summary>The effective style value: cell, then row, then column, then the area's default style.</summary>
        public T Resolve<T>(int r, int c, System.Func<Props, T> get, System.Func<T, bool> isSet, T fallback)
        {
            var cell = Cell(r, c, false);
            if (cell != null && isSet(get(cell))) return get(cell);
            var ri = Row(r, false);
            if (ri != null && isSet(get(ri))) return get(ri);
            var ci = Column(c, false);
            if (ci != null && isSet(get(ci))) return get(ci);
            if (isSet(get(DefaultRow))) return get(DefaultRow);
            if (isSet(get(DefaultColumn))) return get(DefaultColumn);
            var d = DefaultStyle;
            if (d != null && isSet(get(d.props))) return get(d.props);
            return fallback;
        }

        public BaseCellType CellTypeAt(int r, int c) { return Resolve(r, c, p => p.CellType, v => v != null, null); }
        public Color BackColorAt(int r, int c) { return Resolve(r, c, p => p.BackColor, v => !v.IsEmpty, IsHeader ? SystemColors.Control : Sheet.skinCellBack); }
        public Color ForeColorAt(int r, int c) { return Resolve(r, c, p => p.ForeColor, v => !v.IsEmpty, IsHeader ? SystemColors.ControlText : Sheet.skinCellFore); }
        public Font FontAt(int r, int c) { return Resolve(r, c, p => p.Font, v => v != null, null); }
        public bool LockedAt(int r, int c) { return Resolve(r, c, p => p.Locked, v => v.HasValue, (bool?)false).Value; }
        public CellHorizontalAlignment HAlignAt(int r, int c) { return Resolve(r, c, p => p.HAlign, v => v.HasValue && v.Value != CellHorizontalAlignment.General, (CellHorizontalAlignment?)CellHorizontalAlignment.General).Value; }
        public CellVerticalAlignment VAlignAt(int r, int c) { return Resolve(r, c, p => p.VAlign, v => v.HasValue && v.Value != CellVerticalAlignment.General, (CellVerticalAlignment?)CellVerticalAlignment.Center).Value; }
        public IBorder BorderAt(int r, int c) { return Resolve(r, c, p => p.Border, v => v != null, null); }

        public string TextAt(int r, int c)
        {
            var cell = Cell(r, c, false);
            var v = cell == null ? null : cell.Value;
            var ct = CellTypeAt(r, c);
            if (ct != null) return ct.Format(v);
            return BaseCellType.FormatGeneral(v);
        }

        public void SetText(int r, int c, string text)
        {
            var ct = CellTypeAt(r, c);
            SetValue(r, c, ct != null ? ct.Parse(text) : text);
        }

        public void SetValue(int r, int c, object value)
        {
            var cell = Cell(r, c, true);
            cell.Value = value is System.DBNull ? null : value;
            if (Kind == AreaKind.Data)
            {
                var ri = Rows[r]; var ci = Columns[c];
                if (ri.DataRow != null && !string.IsNullOrEmpty(ci.DataField) && ri.DataRow.Table.Columns.Contains(ci.DataField)
                    && ri.DataRow.RowState != DataRowState.Deleted && ri.DataRow.RowState != DataRowState.Detached)
                {
                    try { ri.DataRow[ci.DataField] = value ?? System.DBNull.Value; } catch (System.Exception) { }
                }
            }
            Sheet.Invalidate();
        }
    }
}
