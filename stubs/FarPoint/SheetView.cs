// Stand-in for FarPoint Spread for Windows Forms: SheetView, one sheet of cells with its headers, selection, sorting and data binding.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using FarPoint.Win.Spread.CellType;
using FarPoint.Win.Spread.Model;

namespace FarPoint.Win.Spread
{
    public class SheetView : ISupportInitialize
    {
        internal readonly List<RowInfo> rows = new List<RowInfo>();
        internal readonly List<ColumnInfo> columns = new List<ColumnInfo>();
        internal readonly List<RowInfo> headerRows = new List<RowInfo>();
        internal readonly List<RowInfo> footerRows = new List<RowInfo>();
        internal readonly List<ColumnInfo> rowHeaderColumns = new List<ColumnInfo>();
        internal readonly Area DataArea, ColumnHeaderArea, RowHeaderArea, FooterArea, CornerArea;
        internal readonly List<CellRange> selections = new List<CellRange>();
        internal Color skinCellBack = Color.White, skinCellFore = Color.Black;
        internal FpSpread owner;
        private DataTable boundTable;
        private object dataSource;
        private int activeRow, activeColumn;

        public SheetView() : this("Sheet1") { }
        public SheetView(string name)
        {
            DataArea = new Area(this, AreaKind.Data);
            ColumnHeaderArea = new Area(this, AreaKind.ColumnHeader);
            RowHeaderArea = new Area(this, AreaKind.RowHeader);
            FooterArea = new Area(this, AreaKind.ColumnFooter);
            CornerArea = new Area(this, AreaKind.Corner);
            Init(name);
        }

        /// <summary>
        /// Init, which Reset also runs, leaves FrozenRowCount, FrozenColumnCount, Protect, Visible,
        /// Tag, ReferenceStyle, DataMember, a skin set through ActiveSkin and the child sheets
        /// untouched, so a reset sheet keeps them in this stub, whereas Spread's Reset returns the
        /// sheet's settings to their defaults.
        /// </summary>
        private void Init(string name)
        {
            SheetName = name;
            rows.Clear(); columns.Clear(); headerRows.Clear(); footerRows.Clear(); rowHeaderColumns.Clear(); selections.Clear();
            headerRows.Add(new RowInfo());
            footerRows.Add(new RowInfo());
            rowHeaderColumns.Add(new ColumnInfo { Width = 40 });
            DefaultStyle = new NamedStyle("DataAreaDefault");
            ColumnHeader = new SheetColumnHeader(this, ColumnHeaderArea);
            RowHeader = new SheetRowHeader(this, RowHeaderArea);
            ColumnFooter = new SheetColumnHeader(this, FooterArea) { Visible = false };
            FilterBar = new FilterBar();
            SheetCornerStyle = new NamedStyle("CornerDefault");
            FilterBarHeaderStyle = new NamedStyle("FilterBarHeaderDefault");
            ColumnFooterSheetCornerStyle = new NamedStyle("ColumnFooterCornerDefault");
            Cells = new Cells(DataArea);
            Rows = new Rows(DataArea);
            Columns = new Columns(DataArea);
            models = new DocumentModels(this);
            skinCellBack = Color.White; skinCellFore = Color.Black;
            GridLineColor = Color.LightGray;
            HorizontalGridLine = new GridLine(GridLineType.Flat, Color.LightGray);
            VerticalGridLine = new GridLine(GridLineType.Flat, Color.LightGray);
            activeRow = 0; activeColumn = 0;
            OperationMode = OperationMode.Normal;
            SelectionUnit = SelectionUnit.Cell;
            SelectionPolicy = SelectionPolicy.MultiRange;
            DataAutoCellTypes = true;
            DataAutoHeadings = true;
            AutoGenerateColumns = true;
            SelectionBackColor = Color.FromArgb(120, SystemColors.Highlight);
            boundTable = null; dataSource = null;
            RowCount = 500; ColumnCount = 26;
        }

        /// <summary>Back to a new sheet: 500 rows, 26 columns, nothing set.</summary>
        public void Reset() { Init(SheetName ?? "Sheet1"); }

        internal void Invalidate() { if (owner != null && !initializing) owner.SheetChanged(this); }
        private bool initializing;
        public void BeginInit() { initializing = true; }
        public void EndInit() { initializing = false; Invalidate(); }

        public FpSpread FpSpread { get { return owner; } }
        public FpSpread Parent { get { return owner; } }
        public string SheetName { get; set; }
        public bool Visible { get; set; } = true;
        public ReferenceStyle ReferenceStyle { get; set; }
        public NamedStyle DefaultStyle { get; set; }
        public SheetColumnHeader ColumnHeader { get; private set; }
        public SheetRowHeader RowHeader { get; private set; }
        public SheetColumnHeader ColumnFooter { get; private set; }
        public FilterBar FilterBar { get; private set; }
        public NamedStyle SheetCornerStyle { get; set; }
        public NamedStyle FilterBarHeaderStyle { get; set; }
        public NamedStyle ColumnFooterSheetCornerStyle { get; set; }
        public Cells Cells { get; private set; }
        public Rows Rows { get; private set; }
        public Columns Columns { get; private set; }
        private DocumentModels models;
        /// <summary>The sheet's models; a null value (as from a missing designer resource) keeps the current ones.</summary>
        public DocumentModels Models { get { return models; } set { if (value != null) { value.Attach(this); models = value; } } }
        public object Tag { get; set; }
        public bool AllowTableCorner { get; set; }
        public int RowHeaderColumnCount { get { return RowHeader.ColumnCount; } set { RowHeader.ColumnCount = value; } }
        public int ColumnHeaderRowCount { get { return ColumnHeader.RowCount; } set { ColumnHeader.RowCount = value; } }
        public HeaderAutoText RowHeaderAutoText { get { return RowHeader.AutoText; } set { RowHeader.AutoText = value; } }
        public HeaderAutoText ColumnHeaderAutoText { get { return ColumnHeader.AutoText; } set { ColumnHeader.AutoText = value; } }
        /// <summary>The column last sorted by AutoSortColumn or a header click, -1 when none.</summary>
        public int ColumnAutoSorted { get; internal set; } = -1;
        /// <summary>For a child sheet: the name of the data relation it shows.</summary>
        public string ParentRelationName { get; internal set; }
        internal readonly Dictionary<long, SheetView> childViews = new Dictionary<long, SheetView>();

        public void AddColumnHeaderSpanCell(int row, int column, int rowCount, int columnCount)
        {
            var c = ColumnHeaderArea.Cell(row, column, true); c.RowSpan = Math.Max(1, rowCount); c.ColumnSpan = Math.Max(1, columnCount); Invalidate();
        }
        public void AddRowHeaderSpanCell(int row, int column, int rowCount, int columnCount)
        {
            var c = RowHeaderArea.Cell(row, column, true); c.RowSpan = Math.Max(1, rowCount); c.ColumnSpan = Math.Max(1, columnCount); Invalidate();
        }

        internal float PreferredRowHeight(int r)
        {
            float h = 12;
            using (var bmp = new Bitmap(1, 1))
            using (var g = Graphics.FromImage(bmp))
                for (int c = 0; c < columns.Count; c++)
                {
                    var t = DataArea.TextAt(r, c);
                    if (string.IsNullOrEmpty(t)) continue;
                    var ct = DataArea.CellTypeAt(r, c) as TextCellType;
                    float w = ct != null && (ct.WordWrap || ct.Multiline) ? DataArea.ColumnWidth(columns[c]) - 4 : 100000;
                    h = Math.Max(h, g.MeasureString(t, DataArea.FontAt(r, c) ?? SystemFonts.DefaultFont, (int)Math.Max(1, w)).Height + 4);
                }
            return (float)Math.Ceiling(h);
        }
        public OperationMode OperationMode { get; set; }
        public SelectionUnit SelectionUnit { get; set; }
        public SelectionPolicy SelectionPolicy { get; set; }
        public SelectionStyles SelectionStyle { get; set; } = SelectionStyles.SelectionColors;
        public Color SelectionBackColor { get; set; }
        public Color SelectionForeColor { get; set; } = Color.Empty;
        public Color LockBackColor { get; set; } = Color.Empty;
        public Color LockForeColor { get; set; } = Color.Empty;
        public Color GrayAreaBackColor { get; set; } = SystemColors.ControlDark;
        public Color GridLineColor { get; set; }
        public GridLine HorizontalGridLine { get; set; }
        public GridLine VerticalGridLine { get; set; }
        public int FrozenRowCount { get; set; }
        public int FrozenColumnCount { get; set; }
        public bool RestrictColumns { get; set; }
        public bool RestrictRows { get; set; }
        public bool Protect { get; set; } = true;
        public bool DataAutoCellTypes { get; set; }
        public bool DataAutoHeadings { get; set; }
        public bool DataAutoSizeColumns { get; set; }
        public bool AutoGenerateColumns { get; set; }
        public string DataMember { get; set; }
        public bool RowHeaderVisible { get { return RowHeader.Visible; } set { RowHeader.Visible = value; } }
        public bool ColumnHeaderVisible { get { return ColumnHeader.Visible; } set { ColumnHeader.Visible = value; } }
        public float DefaultRowHeight { get { return DataArea.RowHeight(new RowInfo()); } }
        public float DefaultColumnWidth { get { return DataArea.ColumnWidth(new ColumnInfo()); } }

        private SheetSkin activeSkin;
        public SheetSkin ActiveSkin
        {
            // A sheet no skin was set on answers with its current look (the getter never gives null).
            get
            {
                return activeSkin ?? new SheetSkin("Default", skinCellBack, skinCellBack, skinCellFore, GridLineColor, GridLines.Both,
                    ColumnHeader.DefaultStyle.BackColor, ColumnHeader.DefaultStyle.ForeColor, SelectionBackColor, SelectionForeColor,
                    Color.Empty, Color.Empty, false, false, false, ColumnHeaderVisible, RowHeaderVisible);
            }
            set { activeSkin = value; if (value != null) value.Apply(this); Invalidate(); }
        }

        public int RowCount
        {
            get { return rows.Count; }
            set
            {
                if (value < 0) value = 0;
                while (rows.Count < value) rows.Add(new RowInfo());
                if (rows.Count > value) rows.RemoveRange(value, rows.Count - value);
                if (activeRow >= rows.Count) activeRow = Math.Max(0, rows.Count - 1);
                Invalidate();
            }
        }

        public int ColumnCount
        {
            get { return columns.Count; }
            set
            {
                if (value < 0) value = 0;
                while (columns.Count < value) columns.Add(new ColumnInfo());
                if (columns.Count > value) columns.RemoveRange(value, columns.Count - value);
                if (activeColumn >= columns.Count) activeColumn = Math.Max(0, columns.Count - 1);
                Invalidate();
            }
        }

        public void AddRows(int index, int count)
        {
            index = Math.Max(0, Math.Min(index, rows.Count));
            for (int i = 0; i < count; i++) rows.Insert(index, new RowInfo());
            Invalidate();
        }

        public void RemoveRows(int index, int count)
        {
            if (index < 0 || index >= rows.Count) return;
            rows.RemoveRange(index, Math.Min(count, rows.Count - index));
            if (activeRow >= rows.Count) activeRow = Math.Max(0, rows.Count - 1);
            Invalidate();
        }

        public void AddColumns(int index, int count)
        {
            index = Math.Max(0, Math.Min(index, columns.Count));
            for (int i = 0; i < count; i++) columns.Insert(index, new ColumnInfo());
            Invalidate();
        }

        public void RemoveColumns(int index, int count)
        {
            if (index < 0 || index >= columns.Count) return;
            columns.RemoveRange(index, Math.Min(count, columns.Count - index));
            if (activeColumn >= columns.Count) activeColumn = Math.Max(0, columns.Count - 1);
            Invalidate();
        }

        internal string ColumnLabel(int c)
        {
            var ci = DataArea.Column(c, false);
            if (ci != null && ci.Label != null) return ci.Label;
            if (ColumnHeader.AutoText == HeaderAutoText.Blank) return "";
            if (ReferenceStyle == ReferenceStyle.R1C1 || ColumnHeader.AutoText == HeaderAutoText.Numbers) return (c + 1).ToString();
            string s = ""; int n = c + 1;
            while (n > 0) { int m = (n - 1) % 26; s = (char)('A' + m) + s; n = (n - 1) / 26; }
            return s;
        }

        internal string RowLabel(int r)
        {
            var ri = DataArea.Row(r, false);
            if (ri != null && ri.Label != null) return ri.Label;
            return RowHeader.AutoText == HeaderAutoText.Blank ? "" : (r + 1).ToString();
        }

        internal float PreferredColumnWidth(int c)
        {
            float w = 20;
            using (var bmp = new Bitmap(1, 1))
            using (var g = Graphics.FromImage(bmp))
            {
                var hf = SystemFonts.DefaultFont;
                w = Math.Max(w, g.MeasureString(ColumnLabel(c), hf).Width + 8);
                for (int r = 0; r < rows.Count; r++)
                {
                    var t = DataArea.TextAt(r, c);
                    if (!string.IsNullOrEmpty(t)) w = Math.Max(w, g.MeasureString(t, DataArea.FontAt(r, c) ?? hf).Width + 8);
                }
            }
            return (float)Math.Ceiling(w);
        }

        // ---- values ----
        public object GetValue(int row, int column) { var i = DataArea.Cell(row, column, false); return i == null ? null : i.Value; }
        public void SetValue(int row, int column, object value) { DataArea.SetValue(row, column, value); }
        public string GetText(int row, int column) { return DataArea.TextAt(row, column); }
        public void SetText(int row, int column, string text) { DataArea.SetText(row, column, text); }
        public void SetColumnWidth(int column, int width) { Columns[column].Width = width; }
        public void SetRowHeight(int row, int height) { Rows[row].Height = height; }
        public void AddSpanCell(int row, int column, int rowCount, int columnCount)
        {
            var c = DataArea.Cell(row, column, true); c.RowSpan = Math.Max(1, rowCount); c.ColumnSpan = Math.Max(1, columnCount); Invalidate();
        }
        public void ClearRange(int row, int column, int rowCount, int columnCount, bool dataOnly)
        {
            for (int r = row; r < row + rowCount && r < rows.Count; r++)
                for (int c = column; c < column + columnCount && c < columns.Count; c++)
                {
                    var info = DataArea.Cell(r, c, false);
                    if (info == null) continue;
                    if (dataOnly) info.Value = null; else rows[r].Cells.Remove(columns[c]);
                }
            Invalidate();
        }

        // ---- active cell and selection ----
        public int ActiveRowIndex
        {
            get { return activeRow; }
            set { activeRow = value; Invalidate(); }
        }
        public int ActiveColumnIndex
        {
            get { return activeColumn; }
            set { activeColumn = value; Invalidate(); }
        }
        public Row ActiveRow { get { return activeRow >= 0 && activeRow < rows.Count ? Rows[activeRow] : null; } }
        public Column ActiveColumn { get { return activeColumn >= 0 && activeColumn < columns.Count ? Columns[activeColumn] : null; } }
        public Cell ActiveCell { get { return activeRow >= 0 && activeRow < rows.Count ? Cells[activeRow, activeColumn] : null; } }
        public void SetActiveCell(int row, int column) { activeRow = row; activeColumn = column; Invalidate(); }
        public void SetActiveCell(int row, int column, bool clearSelection)
        {
            if (clearSelection) selections.Clear();
            SetActiveCell(row, column);
        }

        public int SelectionCount { get { return selections.Count; } }
        public CellRange[] GetSelections() { return selections.ToArray(); }
        public CellRange GetSelection(int index) { return index >= 0 && index < selections.Count ? selections[index] : null; }
        public void AddSelection(int row, int column, int rowCount, int columnCount)
        {
            if (SelectionPolicy == SelectionPolicy.Single) selections.Clear();
            selections.Add(new CellRange(row, column, rowCount, columnCount));
            Invalidate();
            if (owner != null) owner.RaiseSelectionChanged(this, selections[selections.Count - 1]);
        }
        public void ClearSelection() { selections.Clear(); Invalidate(); }
        public void RemoveSelection(int row, int column, int rowCount, int columnCount)
        {
            selections.RemoveAll(s => s.Row == row && s.Column == column && s.RowCount == rowCount && s.ColumnCount == columnCount);
            Invalidate();
        }
        public bool IsSelected(int row, int column)
        {
            foreach (var s in selections) if (s.Contains(row, column)) return true;
            return false;
        }
        internal void SelectOnly(CellRange range)
        {
            selections.Clear();
            if (range != null) selections.Add(range);
            Invalidate();
        }

        // ---- sorting ----
        public bool SortRows(int column, bool ascending, bool showIndicator)
        {
            if (column < 0 || column >= columns.Count) return false;
            SortRows(0, rows.Count, new[] { new SortInfo(column, ascending) });
            for (int c = 0; c < columns.Count; c++) columns[c].SortIndicator = SortIndicator.None;
            if (showIndicator) columns[column].SortIndicator = ascending ? SortIndicator.Ascending : SortIndicator.Descending;
            Invalidate();
            return true;
        }

        public bool SortRows(int row, int count, SortInfo[] sortInfo)
        {
            if (sortInfo == null || sortInfo.Length == 0 || row < 0 || row >= rows.Count) return false;
            count = Math.Min(count, rows.Count - row);
            var part = rows.GetRange(row, count);
            var order = new List<int>();
            for (int i = 0; i < part.Count; i++) order.Add(i);
            order.Sort((a, b) =>
            {
                foreach (var si in sortInfo)
                {
                    if (si.Index < 0 || si.Index >= columns.Count) continue;
                    object va, vb;
                    CellInfo ca, cb;
                    va = part[a].Cells.TryGetValue(columns[si.Index], out ca) ? ca.Value : null;
                    vb = part[b].Cells.TryGetValue(columns[si.Index], out cb) ? cb.Value : null;
                    int cmp = si.Comparer != null ? si.Comparer.Compare(va, vb) : CompareValues(va, vb);
                    if (cmp != 0) return si.Ascending ? cmp : -cmp;
                }
                return a.CompareTo(b);
            });
            var activeInfo = activeRow >= 0 && activeRow < rows.Count ? rows[activeRow] : null;
            for (int i = 0; i < count; i++) rows[row + i] = part[order[i]];
            if (activeInfo != null) activeRow = rows.IndexOf(activeInfo);
            Invalidate();
            return true;
        }

        internal static int CompareValues(object a, object b)
        {
            bool na = a == null || a is DBNull || (a is string && (string)a == "");
            bool nb = b == null || b is DBNull || (b is string && (string)b == "");
            if (na || nb) return na && nb ? 0 : na ? -1 : 1;
            double da, db;
            if (IsNumber(a, out da) && IsNumber(b, out db)) return da.CompareTo(db);
            if (a is DateTime && b is DateTime) return ((DateTime)a).CompareTo((DateTime)b);
            if (a is bool && b is bool) return ((bool)a).CompareTo((bool)b);
            return string.Compare(Convert.ToString(a), Convert.ToString(b), StringComparison.CurrentCultureIgnoreCase);
        }

        private static bool IsNumber(object v, out double d)
        {
            d = 0;
            if (v is string || v is DateTime || v is bool) return false;
            if (v is IConvertible) { try { d = Convert.ToDouble(v); return true; } catch (Exception) { return false; } }
            return false;
        }

        /// <summary>Sorts by a column as a click on its header does, showing the indicator.</summary>
        public void AutoSortColumn(int column) { AutoSortColumn(column, columns[column].SortIndicator != SortIndicator.Ascending, true); }
        public void AutoSortColumn(int column, bool ascending) { AutoSortColumn(column, ascending, true); }
        public void AutoSortColumn(int column, bool ascending, bool showIndicator)
        {
            if (SortRows(column, ascending, showIndicator && columns[column].ShowSortIndicator)) ColumnAutoSorted = column;
        }

        /// <summary>The child sheets made so far for the rows of this sheet (see GetChildView).</summary>
        public ArrayList GetChildSheets() { return new ArrayList(new List<SheetView>(childViews.Values)); }

        /// <summary>The sheet of the rows related to a bound row through the bound table's relation number relationIndex.</summary>
        public SheetView GetChildView(int row, int relationIndex)
        {
            if (row < 0 || row >= rows.Count || rows[row].DataRow == null) return null;
            var dr = rows[row].DataRow;
            if (relationIndex < 0 || relationIndex >= dr.Table.ChildRelations.Count) return null;
            long key = ((long)row << 16) | (uint)relationIndex;
            SheetView child;
            var rowsKey = rows[row];
            foreach (var kv in childViews) if (kv.Value.parentRow == rowsKey && kv.Value.parentRelation == relationIndex) return kv.Value;
            var rel = dr.Table.ChildRelations[relationIndex];
            child = new SheetView("") { owner = owner, ParentRelationName = rel.RelationName, parentRow = rowsKey, parentRelation = relationIndex };
            child.BindRows(rel.ChildTable, dr.GetChildRows(rel));
            while (childViews.ContainsKey(key)) key++;
            childViews[key] = child;
            if (owner != null) owner.RaiseChildViewCreated(child);
            return child;
        }
        private RowInfo parentRow;
        private int parentRelation;

        // ---- data binding ----
        public object DataSource
        {
            get { return dataSource; }
            set { dataSource = value; Bind(); }
        }

        private DataTable ResolveTable(out DataView view)
        {
            view = dataSource as DataView;
            if (view != null) return view.Table;
            var ds = dataSource as DataSet;
            if (ds != null)
            {
                if (!string.IsNullOrEmpty(DataMember) && ds.Tables.Contains(DataMember)) return ds.Tables[DataMember];
                return ds.Tables.Count > 0 ? ds.Tables[0] : null;
            }
            // A source that is not a DataView, DataSet or DataTable resolves to no table, so Bind
            // returns and leaves the rows as they were; in this stub such sources show nothing,
            // unlike Spread, which also binds IList and IListSource sources.
            return dataSource as DataTable;
        }

        private void Bind()
        {
            if (boundTable != null)
            {
                boundTable.RowChanged -= OnTableRowChanged;
                boundTable.RowDeleted -= OnTableRowDeleted;
                boundTable.TableCleared -= OnTableCleared;
            }
            DataView view;
            boundTable = ResolveTable(out view);
            if (boundTable == null)
            {
                if (dataSource == null) { RowCount = 0; }
                return;
            }
            if (AutoGenerateColumns || columns.Count == 0 || !HasDataFields())
            {
                ColumnCount = boundTable.Columns.Count;
                for (int c = 0; c < boundTable.Columns.Count; c++)
                {
                    var dc = boundTable.Columns[c];
                    columns[c].DataField = dc.ColumnName;
                    if (DataAutoHeadings) columns[c].Label = string.IsNullOrEmpty(dc.Caption) ? dc.ColumnName : dc.Caption;
                    if (DataAutoCellTypes)
                    {
                        if (dc.DataType == typeof(bool)) columns[c].CellType = new CheckBoxCellType();
                        else if (dc.DataType == typeof(DateTime)) columns[c].CellType = new DateTimeCellType();
                    }
                }
            }
            rows.Clear();
            if (view != null) foreach (DataRowView drv in view) AddBoundRow(drv.Row);
            else foreach (DataRow dr in boundTable.Rows) if (dr.RowState != DataRowState.Deleted) AddBoundRow(dr);
            if (DataAutoSizeColumns) for (int c = 0; c < columns.Count; c++) columns[c].Width = PreferredColumnWidth(c);
            boundTable.RowChanged += OnTableRowChanged;
            boundTable.RowDeleted += OnTableRowDeleted;
            boundTable.TableCleared += OnTableCleared;
            activeRow = 0; activeColumn = 0;
            selections.Clear();
            Invalidate();
        }

        /// <summary>Shows the given rows of a table (the rows of a child relation).</summary>
        internal void BindRows(DataTable table, DataRow[] dataRows)
        {
            ColumnCount = table.Columns.Count;
            for (int c = 0; c < table.Columns.Count; c++) { columns[c].DataField = table.Columns[c].ColumnName; columns[c].Label = table.Columns[c].ColumnName; }
            rows.Clear();
            foreach (var dr in dataRows) AddBoundRow(dr);
        }

        private bool HasDataFields()
        {
            foreach (var c in columns) if (!string.IsNullOrEmpty(c.DataField)) return true;
            return false;
        }

        /// <summary>The bound rows' cells read again from their data rows (a column's data field was changed after binding).</summary>
        internal void RefillBoundRows()
        {
            foreach (var ri in rows)
                if (ri.DataRow != null && ri.DataRow.RowState != DataRowState.Deleted && ri.DataRow.RowState != DataRowState.Detached) FillRow(ri);
        }

        private void AddBoundRow(DataRow dr)
        {
            var ri = new RowInfo { DataRow = dr };
            rows.Add(ri);
            FillRow(ri);
        }

        private void FillRow(RowInfo ri)
        {
            var dr = ri.DataRow;
            foreach (var ci in columns)
            {
                if (string.IsNullOrEmpty(ci.DataField) || !dr.Table.Columns.Contains(ci.DataField)) continue;
                object v = dr[ci.DataField];
                CellInfo cell;
                if (!ri.Cells.TryGetValue(ci, out cell)) { cell = new CellInfo(); ri.Cells[ci] = cell; }
                cell.Value = v is DBNull ? null : v;
            }
        }

        private void OnTableRowChanged(object sender, DataRowChangeEventArgs e)
        {
            var ri = rows.Find(x => x.DataRow == e.Row);
            if (ri == null) { if (e.Action == DataRowAction.Add) AddBoundRow(e.Row); }
            else FillRow(ri);
            Invalidate();
        }

        private void OnTableRowDeleted(object sender, DataRowChangeEventArgs e)
        {
            rows.RemoveAll(x => x.DataRow == e.Row);
            Invalidate();
        }

        private void OnTableCleared(object sender, DataTableClearEventArgs e)
        {
            rows.RemoveAll(x => x.DataRow != null);
            Invalidate();
        }

        public override string ToString() { return SheetName; }

        /// <summary>The models of a sheet that callers reach: the selection and the spans.</summary>
        [Serializable]
        public class DocumentModels
        {
            [NonSerialized] private DefaultSheetSelectionModel selection;
            [NonSerialized] private SpanModel span;
            public DocumentModels() { }
            internal DocumentModels(SheetView sheet) { Attach(sheet); }
            internal void Attach(SheetView sheet) { selection = new DefaultSheetSelectionModel(sheet); span = new SpanModel(sheet); }
            public DefaultSheetSelectionModel Selection { get { return selection; } }
            public SpanModel Span { get { return span; } }
        }
    }


    public class SpanModel
    {
        private readonly SheetView sheet;
        internal SpanModel(SheetView sheet) { this.sheet = sheet; }
        public void Add(int row, int column, int rowCount, int columnCount) { sheet.AddSpanCell(row, column, rowCount, columnCount); }
        public void Clear()
        {
            foreach (var r in sheet.rows) foreach (var c in r.Cells.Values) { c.RowSpan = 1; c.ColumnSpan = 1; }
            sheet.Invalidate();
        }
    }

    /// <summary>Sort key: column index and direction, and an optional comparer.</summary>
    public class SortInfo
    {
        public SortInfo() { Ascending = true; }
        public SortInfo(int index, bool ascending) { Index = index; Ascending = ascending; }
        public SortInfo(int index, bool ascending, IComparer comparer) : this(index, ascending) { Comparer = comparer; }
        public int Index { get; set; }
        public bool Ascending { get; set; }
        public IComparer Comparer { get; set; }
    }
}

namespace FarPoint.Win.Spread.Model
{
    /// <summary>A block of cells; -1 for Row or Column means all rows or all columns.</summary>
    public class CellRange
    {
        public CellRange(int row, int column, int rowCount, int columnCount) { Row = row; Column = column; RowCount = rowCount; ColumnCount = columnCount; }
        public int Row { get; private set; }
        public int Column { get; private set; }
        public int RowCount { get; private set; }
        public int ColumnCount { get; private set; }
        public bool Contains(int row, int column)
        {
            bool rowIn = Row == -1 || (row >= Row && row < Row + RowCount);
            bool colIn = Column == -1 || (column >= Column && column < Column + ColumnCount);
            return rowIn && colIn;
        }
        public override string ToString() { return string.Format("R{0}C{1}:{2}x{3}", Row, Column, RowCount, ColumnCount); }
    }

    public class DefaultSheetSelectionModel
    {
        private readonly SheetView sheet;
        internal DefaultSheetSelectionModel(SheetView sheet) { this.sheet = sheet; }
        public int AnchorRow { get { return sheet.ActiveRowIndex; } }
        public int AnchorColumn { get { return sheet.ActiveColumnIndex; } }
        public void SetSelection(int row, int column, int rowCount, int columnCount)
        {
            sheet.SelectOnly(new CellRange(row, column, rowCount, columnCount));
        }
        public void AddSelection(int row, int column, int rowCount, int columnCount) { sheet.AddSelection(row, column, rowCount, columnCount); }
        public void ClearSelection() { sheet.ClearSelection(); }
        public bool IsSelected(int row, int column) { return sheet.IsSelected(row, column); }
    }
}
