// Stand-in for FarPoint Spread for Windows Forms: FpSpread, the spreadsheet control. It draws its active sheet
// (headers, cells, spans, selection, sort indicators, a sheet tab strip), scrolls, edits cells in place and raises the events callers handle.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using FarPoint.Win.Spread.CellType;
using FarPoint.Win.Spread.Model;

namespace FarPoint.Win.Spread
{
    public class SheetViewCollection : IEnumerable
    {
        private readonly FpSpread owner;
        private readonly List<SheetView> list = new List<SheetView>();
        internal SheetViewCollection(FpSpread owner) { this.owner = owner; }
        public int Count
        {
            get { return list.Count; }
            set
            {
                while (list.Count < value) Add(new SheetView("Sheet" + (list.Count + 1)));
                while (list.Count > value && list.Count > 0) RemoveAt(list.Count - 1);
            }
        }
        public SheetView this[int index] { get { return list[index]; } set { value.owner = owner; list[index] = value; owner.SheetsChanged(); } }
        public SheetView this[string name] { get { return list.Find(s => string.Equals(s.SheetName, name, StringComparison.OrdinalIgnoreCase)); } }
        public int Add(SheetView sheet) { sheet.owner = owner; list.Add(sheet); owner.SheetsChanged(); return list.Count - 1; }
        public void AddRange(SheetView[] sheets) { foreach (var s in sheets) { s.owner = owner; list.Add(s); } owner.SheetsChanged(); }
        public void Insert(int index, SheetView sheet) { sheet.owner = owner; list.Insert(index, sheet); owner.SheetsChanged(); }
        public void Remove(SheetView sheet) { list.Remove(sheet); owner.SheetsChanged(); }
        public void RemoveAt(int index) { list.RemoveAt(index); owner.SheetsChanged(); }
        public void Clear() { list.Clear(); owner.SheetsChanged(); }
        public int IndexOf(SheetView sheet) { return list.IndexOf(sheet); }
        public bool Contains(SheetView sheet) { return list.Contains(sheet); }
        public IEnumerator GetEnumerator() { return list.GetEnumerator(); }
    }

    public class NamedStyleCollection : IEnumerable
    {
        private readonly List<NamedStyle> list = new List<NamedStyle>();
        public int Count { get { return list.Count; } }
        public NamedStyle this[int index] { get { return list[index]; } }
        public NamedStyle this[string name] { get { return list.Find(n => n.Name == name); } }
        public int Add(NamedStyle style) { list.Add(style); return list.Count - 1; }
        public void AddRange(NamedStyle[] styles) { list.AddRange(styles); }
        public void Clear() { list.Clear(); }
        public IEnumerator GetEnumerator() { return list.GetEnumerator(); }
    }

    [ToolboxItem(true)]
    public partial class FpSpread : ScrollableControl, ISupportInitialize
    {
        private readonly VScrollBar vbar = new VScrollBar();
        private readonly HScrollBar hbar = new HScrollBar();
        private int activeSheetIndex;
        private int topRow, leftColumn;
        private Control editor;
        private int editRow = -1, editColumn = -1;
        private int resizeColumn = -1, resizeStartX;
        private float resizeStartWidth;
        private int anchorRow = -1, anchorColumn = -1;
        private bool initializing;
        private const int TabHeight = 20;

        public FpSpread()
        {
            SetStyle(ControlStyles.AllPaintingInWmPaint | ControlStyles.OptimizedDoubleBuffer | ControlStyles.UserPaint |
                     ControlStyles.ResizeRedraw | ControlStyles.Selectable | ControlStyles.SupportsTransparentBackColor, true);
            Sheets = new SheetViewCollection(this);
            BackColor = SystemColors.Control;
            vbar.Visible = false; hbar.Visible = false;
            vbar.Scroll += (s, e) => { topRow = vbar.Value; Invalidate(); };
            hbar.Scroll += (s, e) => { leftColumn = hbar.Value; Invalidate(); };
            Controls.Add(vbar); Controls.Add(hbar);
            Size = new Size(200, 100);
        }


        public void BeginInit() { initializing = true; }
        public void EndInit() { initializing = false; SheetsChanged(); }

        // ---- sheets ----
        public SheetViewCollection Sheets { get; private set; }
        public int ActiveSheetIndex
        {
            get { return activeSheetIndex; }
            set { if (value != activeSheetIndex) { EndEdit(true); activeSheetIndex = value; topRow = 0; leftColumn = 0; SheetsChanged(); ActiveSheetChanged?.Invoke(this, EventArgs.Empty); } }
        }
        public SheetView ActiveSheet
        {
            get { return activeSheetIndex >= 0 && activeSheetIndex < Sheets.Count ? Sheets[activeSheetIndex] : null; }
            set { int i = Sheets.IndexOf(value); if (i < 0) { Sheets.Add(value); i = Sheets.Count - 1; } ActiveSheetIndex = i; }
        }
        internal void SheetsChanged()
        {
            if (activeSheetIndex >= Sheets.Count) activeSheetIndex = Math.Max(0, Sheets.Count - 1);
            if (!initializing) { UpdateScrollBars(); Invalidate(); }
        }
        internal void SheetChanged(SheetView sheet)
        {
            if (initializing || sheet != ActiveSheet) return;
            if (InvokeRequired) { LayoutOnOwnThread(); return; }
            UpdateScrollBars();
            Invalidate();
        }
        // A sheet changed on another thread: the scroll bars
        // and the drawing are redone once on the control's own thread, as a window may only be changed there.
        private int layoutPosted;
        private void LayoutOnOwnThread()
        {
            if (System.Threading.Interlocked.Exchange(ref layoutPosted, 1) == 1) return;
            BeginInvoke((Action)(() => { layoutPosted = 0; UpdateScrollBars(); Invalidate(); }));
        }

        // ---- settings the callers set ----
        public ScrollBarPolicy HorizontalScrollBarPolicy { get; set; }
        public ScrollBarPolicy VerticalScrollBarPolicy { get; set; }
        public SelectionBlockOptions SelectionBlockOptions { get; set; } = SelectionBlockOptions.Cells;
        public TabStripPolicy TabStripPolicy { get; set; }
        /// <summary>
        /// Tip policies, TextTipDelay and the two TipAppearance values are only stored; this stub
        /// shows no text or scroll tips, while Spread shows them as these settings ask.
        /// </summary>
        public TextTipPolicy TextTipPolicy { get; set; }
        public ScrollTipPolicy ScrollTipPolicy { get; set; }
        public ScrollBarTrackPolicy ScrollBarTrackPolicy { get; set; }
        /// <summary>
        /// Split boxes are never drawn and the control keeps a single viewport, so both split box
        /// policies are only stored here, while Spread shows boxes that split the view into
        /// viewports.
        /// </summary>
        public SplitBoxPolicy ColumnSplitBoxPolicy { get; set; }
        public SplitBoxPolicy RowSplitBoxPolicy { get; set; }
        public ButtonDrawModes ButtonDrawMode { get; set; }
        /// <summary>
        /// ClipboardOptions and AutoClipboard are only stored: no key in this stub copies, cuts or
        /// pastes, while Spread with AutoClipboard on handles the clipboard keys itself.
        /// </summary>
        public ClipboardOptions ClipboardOptions { get; set; }
        public TipAppearance TextTipAppearance { get; set; } = new TipAppearance();
        public TipAppearance ScrollTipAppearance { get; set; } = new TipAppearance();
        /// <summary>
        /// The three renderers and VisualStyles are only stored, and the drawing code never reads
        /// them, while Spread draws its interface, focus and selection with them.
        /// </summary>
        public object InterfaceRenderer { get; set; }
        /// <summary>
        /// These are plain stored objects, not tied to the scroll bars the control lays out and
        /// moves, unlike Spread, where they give the control's own scroll bars.
        /// </summary>
        public object HorizontalScrollBar { get; set; }
        public object VerticalScrollBar { get; set; }
        public object FocusRenderer { get; set; }
        public object SelectionRenderer { get; set; }
        public VisualStyles VisualStyles { get; set; }
        /// <summary>
        /// Drawing draws one flat solid line for every style but None, so Fixed3D looks the same as
        /// FixedSingle here, unlike the sunken border that Fixed3D gives in Windows Forms.
        /// </summary>
        public BorderStyle BorderStyle { get; set; } = BorderStyle.Fixed3D;
        /// <summary>
        /// The allow flags from here down, with EditModePermanent, EditModeReplace and
        /// RetainSelectionBlock, are only stored and never read. So no drag and drop, drag fill,
        /// row or column move, cell overflow, typed formula or zoom happens here, while Spread
        /// enables each one when it is set.
        /// </summary>
        public bool AllowDragDrop { get; set; }
        public bool AllowDragFill { get; set; }
        public bool AllowRowMove { get; set; }
        public bool AllowColumnMove { get; set; }
        public bool AllowCellOverflow { get; set; }
        public bool AllowUserFormulas { get; set; }
        public bool AutoClipboard { get; set; } = true;
        public bool EditModePermanent { get; set; }
        public bool EditModeReplace { get; set; }
        public bool MoveActiveOnFocus { get; set; } = true;
        public bool RetainSelectionBlock { get; set; } = true;
        public bool ScrollBarShowMax { get; set; } = true;
        public bool ScrollBarMaxAlign { get; set; } = true;
        public int TextTipDelay { get; set; } = 500;
        public Color ActiveSheetTabColor { get; set; } = SystemColors.Window;
        /// <summary>
        /// This is never read: DrawCell paints the note triangle for every cell with a note even
        /// when it is false, whereas Spread hides note indicators when it is false.
        /// </summary>
        public bool CellNoteIndicatorVisible { get; set; } = true;
        public bool AllowUserZoom { get; set; }
        public int HorizontalScrollBarHeight { get { return hbar.Height; } set { hbar.Height = value; } }
        public int VerticalScrollBarWidth { get { return vbar.Width; } set { vbar.Width = value; } }
        public NamedStyleCollection NamedStyles { get; private set; } = new NamedStyleCollection();
        private SpreadSkin skin;
        public SpreadSkin Skin { get { return skin; } set { skin = value; if (value != null) { value.Apply(this); Invalidate(); } } }
        private readonly Dictionary<CursorType, Cursor> cursors = new Dictionary<CursorType, Cursor>();
        /// <summary>The mouse pointer shown over one kind of area.</summary>
        public void SetCursor(CursorType type, Cursor cursor) { cursors[type] = cursor; }
        /// <summary>
        /// The empty body does nothing, since the control keeps one viewport, while Spread makes
        /// the given viewport active.
        /// </summary>
        public void SetActiveViewport(int sheetIndex, int rowViewportIndex, int columnViewportIndex) { }

        /// <summary>Binds the active sheet (a new one where there is none) to a DataSet, DataTable or DataView.</summary>
        public object DataSource
        {
            get { return ActiveSheet == null ? null : ActiveSheet.DataSource; }
            set { if (ActiveSheet == null) Sheets.Add(new SheetView()); ActiveSheet.DataMember = DataMember; ActiveSheet.DataSource = value; }
        }
        public string DataMember { get; set; }

        internal void RaiseChildViewCreated(SheetView child) { ChildViewCreated?.Invoke(this, new ChildViewCreatedEventArgs(child)); }

        /// <summary>How many pages of the given size the sheet's visible rows and columns (with headers) fill.</summary>
        public int GetOwnerPrintPageCount(Graphics g, Rectangle rect, int sheetIndex)
        {
            if (sheetIndex < 0 || sheetIndex >= Sheets.Count || rect.Width <= 0 || rect.Height <= 0) return 0;
            var s = Sheets[sheetIndex];
            float w = 0, h = 0;
            if (s.RowHeader.Visible) foreach (var c in s.rowHeaderColumns) if (c.Visible) w += s.RowHeaderArea.ColumnWidth(c);
            if (s.ColumnHeader.Visible) foreach (var r in s.headerRows) if (r.Visible) h += s.ColumnHeaderArea.RowHeight(r);
            foreach (var c in s.columns) if (c.Visible) w += s.DataArea.ColumnWidth(c);
            foreach (var r in s.rows) if (r.Visible) h += s.DataArea.RowHeight(r);
            return Math.Max(1, (int)Math.Ceiling(w / rect.Width)) * Math.Max(1, (int)Math.Ceiling(h / rect.Height));
        }

        // ---- events ----
        public event CellClickEventHandler CellClick;
        public event CellClickEventHandler CellDoubleClick;
        public event SelectionChangedEventHandler SelectionChanged;
        public event SelectionChangingEventHandler SelectionChanging;
        public event EditorNotifyEventHandler ButtonClicked;
        public event EditorNotifyEventHandler EditChange;
        public event EditorNotifyEventHandler ComboSelChange;
        public event EventHandler EditModeOn;
        public event EventHandler EditModeOff;
        public event ChangeEventHandler Change;
        public event AutoSortingColumnEventHandler AutoSortingColumn;
        public event AutoSortedColumnEventHandler AutoSortedColumn;
        public event EnterCellEventHandler EnterCell;
        public event LeaveCellEventHandler LeaveCell;
        public event ChildViewCreatedEventHandler ChildViewCreated;
        /// <summary>
        /// Expand, RowDragMove, RowDragMoveCompleted, DragFillBlock and DragDropBlock are never
        /// raised in this stub, which has no row expansion or drag code; Spread raises them for
        /// those user actions.
        /// </summary>
        public event ExpandEventHandler Expand;
        public event DragMoveEventHandler RowDragMove;
        public event DragMoveCompletedEventHandler RowDragMoveCompleted;
        public event DragFillBlockEventHandler DragFillBlock;
        public event DragDropBlockEventHandler DragDropBlock;
        public event EventHandler ActiveSheetChanged;

        private SpreadView View { get { return new SpreadView(this, ActiveSheet); } }

        internal void RaiseSelectionChanged(SheetView sheet, CellRange range)
        {
            if (sheet == ActiveSheet) SelectionChanged?.Invoke(this, new SelectionChangedEventArgs(View, range));
        }

        // ---- layout ----
        private struct Span { public int Index; public int Pos; public int Size; }

        private Rectangle DataBounds(out int rowHeaderWidth, out int headerHeight, out int footerHeight)
        {
            var s = ActiveSheet;
            rowHeaderWidth = 0; headerHeight = 0; footerHeight = 0;
            if (s == null) return Rectangle.Empty;
            if (s.RowHeader.Visible) foreach (var c in s.rowHeaderColumns) if (c.Visible) rowHeaderWidth += (int)s.RowHeaderArea.ColumnWidth(c);
            if (s.ColumnHeader.Visible) foreach (var r in s.headerRows) if (r.Visible) headerHeight += (int)s.ColumnHeaderArea.RowHeight(r);
            if (s.ColumnFooter.Visible) foreach (var r in s.footerRows) if (r.Visible) footerHeight += (int)s.FooterArea.RowHeight(r);
            int w = ClientSize.Width - (vbar.Visible ? vbar.Width : 0);
            int h = ClientSize.Height - (hbar.Visible ? hbar.Height : 0) - (ShowTabs ? TabHeight : 0);
            return new Rectangle(rowHeaderWidth, headerHeight, Math.Max(0, w - rowHeaderWidth), Math.Max(0, h - headerHeight - footerHeight));
        }

        private bool ShowTabs
        {
            get { return TabStripPolicy == TabStripPolicy.Always || (TabStripPolicy == TabStripPolicy.AsNeeded && Sheets.Count > 1); }
        }

        private List<Span> RowLayout(SheetView s, Rectangle bounds)
        {
            var list = new List<Span>();
            int y = bounds.Top;
            int frozen = Math.Min(s.FrozenRowCount, s.RowCount);
            for (int r = 0; r < frozen && y < bounds.Bottom; r++)
                if (s.rows[r].Visible) { int h = (int)s.DataArea.RowHeight(s.rows[r]); list.Add(new Span { Index = r, Pos = y, Size = h }); y += h; }
            for (int r = Math.Max(topRow, frozen); r < s.RowCount && y < bounds.Bottom; r++)
                if (s.rows[r].Visible) { int h = (int)s.DataArea.RowHeight(s.rows[r]); list.Add(new Span { Index = r, Pos = y, Size = h }); y += h; }
            return list;
        }

        private List<Span> ColumnLayout(SheetView s, Rectangle bounds)
        {
            var list = new List<Span>();
            int x = bounds.Left;
            int frozen = Math.Min(s.FrozenColumnCount, s.ColumnCount);
            for (int c = 0; c < frozen && x < bounds.Right; c++)
                if (s.columns[c].Visible) { int w = (int)s.DataArea.ColumnWidth(s.columns[c]); list.Add(new Span { Index = c, Pos = x, Size = w }); x += w; }
            for (int c = Math.Max(leftColumn, frozen); c < s.ColumnCount && x < bounds.Right; c++)
                if (s.columns[c].Visible) { int w = (int)s.DataArea.ColumnWidth(s.columns[c]); list.Add(new Span { Index = c, Pos = x, Size = w }); x += w; }
            return list;
        }

        private void UpdateScrollBars()
        {
            var s = ActiveSheet;
            if (s == null) { vbar.Visible = hbar.Visible = false; return; }
            int rhw, hh, fh;
            var b = DataBounds(out rhw, out hh, out fh);
            int totalH = 0, totalW = 0;
            foreach (var r in s.rows) if (r.Visible) totalH += (int)s.DataArea.RowHeight(r);
            foreach (var c in s.columns) if (c.Visible) totalW += (int)s.DataArea.ColumnWidth(c);
            bool v = VerticalScrollBarPolicy == ScrollBarPolicy.Always || (VerticalScrollBarPolicy == ScrollBarPolicy.AsNeeded && totalH > b.Height + (vbar.Visible ? 0 : 0));
            bool h = HorizontalScrollBarPolicy == ScrollBarPolicy.Always || (HorizontalScrollBarPolicy == ScrollBarPolicy.AsNeeded && totalW > b.Width);
            int tabs = ShowTabs ? TabHeight : 0;
            vbar.Visible = v; hbar.Visible = h;
            vbar.SetBounds(ClientSize.Width - vbar.Width, 0, vbar.Width, Math.Max(0, ClientSize.Height - (h ? hbar.Height : 0) - tabs));
            hbar.SetBounds(0, ClientSize.Height - hbar.Height - tabs, Math.Max(0, ClientSize.Width - (v ? vbar.Width : 0)), hbar.Height);
            vbar.Minimum = 0; vbar.Maximum = Math.Max(0, s.RowCount - 1); vbar.LargeChange = Math.Max(1, b.Height / 20);
            hbar.Minimum = 0; hbar.Maximum = Math.Max(0, s.ColumnCount - 1); hbar.LargeChange = 1;
            if (topRow > vbar.Maximum) topRow = vbar.Maximum;
            if (leftColumn > hbar.Maximum) leftColumn = hbar.Maximum;
            vbar.Value = Math.Max(0, topRow); hbar.Value = Math.Max(0, leftColumn);
        }

        protected override void OnResize(EventArgs e) { base.OnResize(e); UpdateScrollBars(); }

        // ---- drawing ----
        protected override void OnPaint(PaintEventArgs e) { lock (Area.Sync) PaintSheet(e); }

        private void PaintSheet(PaintEventArgs e)
        {
            var g = e.Graphics;
            var s = ActiveSheet;
            g.Clear(s != null ? s.GrayAreaBackColor : BackColor);
            if (s == null) return;
            int rhw, hh, fh;
            var bounds = DataBounds(out rhw, out hh, out fh);
            var rowsL = RowLayout(s, bounds);
            var colsL = ColumnLayout(s, bounds);
            var font = Font;

            // data cells (spans first mark what they cover)
            var covered = new HashSet<long>();
            foreach (var rs in rowsL)
                foreach (var kv in s.rows[rs.Index].Cells)
                    if (kv.Value.RowSpan > 1 || kv.Value.ColumnSpan > 1)
                    {
                        int c0 = s.columns.IndexOf(kv.Key);
                        for (int r = rs.Index; r < rs.Index + kv.Value.RowSpan; r++)
                            for (int c = c0; c < c0 + kv.Value.ColumnSpan; c++)
                                if (r != rs.Index || c != c0) covered.Add(((long)r << 32) | (uint)c);
                    }
            g.SetClip(bounds);
            foreach (var rs in rowsL)
                foreach (var cs in colsL)
                {
                    if (covered.Contains(((long)rs.Index << 32) | (uint)cs.Index)) continue;
                    var rect = SpanRect(s, rs, cs);
                    DrawCell(g, s, s.DataArea, rs.Index, cs.Index, rect, font, true);
                }
            g.ResetClip();

            // column header
            if (s.ColumnHeader.Visible)
            {
                int y = 0;
                for (int hr = 0; hr < s.headerRows.Count; hr++)
                {
                    if (!s.headerRows[hr].Visible) continue;
                    int h = (int)s.ColumnHeaderArea.RowHeight(s.headerRows[hr]);
                    g.SetClip(new Rectangle(bounds.Left, 0, bounds.Width, hh));
                    foreach (var cs in colsL)
                    {
                        var info = s.ColumnHeaderArea.Cell(hr, cs.Index, false);
                        int w = cs.Size;
                        if (info != null && info.ColumnSpan > 1)
                            for (int c = cs.Index + 1; c < cs.Index + info.ColumnSpan && c < s.ColumnCount; c++) w += (int)s.DataArea.ColumnWidth(s.columns[c]);
                        DrawHeaderCell(g, s, s.ColumnHeaderArea, hr, cs.Index, new Rectangle(cs.Pos, y, w, h), font, hr == s.headerRows.Count - 1 ? s.columns[cs.Index].SortIndicator : SortIndicator.None);
                    }
                    g.ResetClip();
                    y += h;
                }
            }
            // row header
            if (s.RowHeader.Visible)
            {
                g.SetClip(new Rectangle(0, bounds.Top, rhw, bounds.Height));
                foreach (var rs in rowsL)
                {
                    int x = 0;
                    for (int hc = 0; hc < s.rowHeaderColumns.Count; hc++)
                    {
                        if (!s.rowHeaderColumns[hc].Visible) continue;
                        int w = (int)s.RowHeaderArea.ColumnWidth(s.rowHeaderColumns[hc]);
                        DrawHeaderCell(g, s, s.RowHeaderArea, rs.Index, hc, new Rectangle(x, rs.Pos, w, rs.Size), font, SortIndicator.None);
                        x += w;
                    }
                }
                g.ResetClip();
            }
            // corner
            if (rhw > 0 && hh > 0)
            {
                var cr = new Rectangle(0, 0, rhw, hh);
                var cb = s.SheetCornerStyle.BackColor.IsEmpty ? SystemColors.Control : s.SheetCornerStyle.BackColor;
                using (var br = new SolidBrush(cb)) g.FillRectangle(br, cr);
                ControlPaint.DrawBorder3D(g, cr, Border3DStyle.RaisedInner);
            }
            // footer
            if (s.ColumnFooter.Visible && fh > 0)
            {
                int y = bounds.Bottom;
                for (int fr = 0; fr < s.footerRows.Count; fr++)
                {
                    int h = (int)s.FooterArea.RowHeight(s.footerRows[fr]);
                    foreach (var cs in colsL) DrawHeaderCell(g, s, s.FooterArea, fr, cs.Index, new Rectangle(cs.Pos, y, cs.Size, h), font, SortIndicator.None);
                    y += h;
                }
            }
            // tab strip
            if (ShowTabs)
            {
                int ty = ClientSize.Height - TabHeight, x = 2;
                using (var br = new SolidBrush(SystemColors.Control)) g.FillRectangle(br, 0, ty, ClientSize.Width, TabHeight);
                for (int i = 0; i < Sheets.Count; i++)
                {
                    var name = Sheets[i].SheetName ?? ("Sheet" + (i + 1));
                    int w = (int)g.MeasureString(name, font).Width + 12;
                    var tr = new Rectangle(x, ty, w, TabHeight - 2);
                    using (var br = new SolidBrush(i == activeSheetIndex ? ActiveSheetTabColor : SystemColors.ControlLight)) g.FillRectangle(br, tr);
                    g.DrawRectangle(SystemPens.ControlDark, tr);
                    TextRenderer.DrawText(g, name, font, tr, SystemColors.ControlText, TextFormatFlags.HorizontalCenter | TextFormatFlags.VerticalCenter);
                    x += w + 1;
                }
            }
            if (BorderStyle != BorderStyle.None) ControlPaint.DrawBorder(g, ClientRectangle, SystemColors.ControlDark, ButtonBorderStyle.Solid);
        }

        private Rectangle SpanRect(SheetView s, Span rs, Span cs)
        {
            var info = s.DataArea.Cell(rs.Index, cs.Index, false);
            int w = cs.Size, h = rs.Size;
            if (info != null)
            {
                for (int c = cs.Index + 1; c < cs.Index + info.ColumnSpan && c < s.ColumnCount; c++) if (s.columns[c].Visible) w += (int)s.DataArea.ColumnWidth(s.columns[c]);
                for (int r = rs.Index + 1; r < rs.Index + info.RowSpan && r < s.RowCount; r++) if (s.rows[r].Visible) h += (int)s.DataArea.RowHeight(s.rows[r]);
            }
            return new Rectangle(cs.Pos, rs.Pos, w, h);
        }

        private void DrawCell(Graphics g, SheetView s, Area area, int r, int c, Rectangle rect, Font controlFont, bool isData)
        {
            var back = area.BackColorAt(r, c);
            bool selected = isData && s.IsSelected(r, c) && !(r == s.ActiveRowIndex && c == s.ActiveColumnIndex && s.SelectionCount <= 1 && s.OperationMode == OperationMode.Normal);
            if (isData && s.OperationMode == OperationMode.ReadOnly && r == s.ActiveRowIndex && s.SelectionUnit == SelectionUnit.Row) selected = true;
            using (var br = new SolidBrush(back)) g.FillRectangle(br, rect);
            if (selected && s.SelectionStyle != SelectionStyles.None)
                using (var br = new SolidBrush(Color.FromArgb(90, s.SelectionBackColor.IsEmpty ? SystemColors.Highlight : s.SelectionBackColor))) g.FillRectangle(br, rect);
            // grid lines
            if (s.VerticalGridLine == null || s.VerticalGridLine.Type != GridLineType.None)
                using (var p = new Pen(s.VerticalGridLine != null ? s.VerticalGridLine.Color : s.GridLineColor)) g.DrawLine(p, rect.Right - 1, rect.Top, rect.Right - 1, rect.Bottom - 1);
            if (s.HorizontalGridLine == null || s.HorizontalGridLine.Type != GridLineType.None)
                using (var p = new Pen(s.HorizontalGridLine != null ? s.HorizontalGridLine.Color : s.GridLineColor)) g.DrawLine(p, rect.Left, rect.Bottom - 1, rect.Right - 1, rect.Bottom - 1);
            var border = area.BorderAt(r, c);
            if (border != null) border.Paint(g, rect);

            if (editor != null && r == editRow && c == editColumn && area == s.DataArea) return;
            var ct = area.CellTypeAt(r, c);
            var fore = area.ForeColorAt(r, c);
            if (selected && !s.SelectionForeColor.IsEmpty) fore = s.SelectionForeColor;
            var font = area.FontAt(r, c) ?? controlFont;
            var inner = Rectangle.Inflate(rect, -2, -1);
            var info = area.Cell(r, c, false);
            object value = info == null ? null : info.Value;
            if (ct is CheckBoxCellType)
            {
                var cb = (CheckBoxCellType)ct;
                int sz = Math.Min(13, Math.Min(inner.Width, inner.Height));
                bool hasCaption = !string.IsNullOrEmpty(cb.Caption);
                var box = new Rectangle(hasCaption ? inner.Left : inner.Left + (inner.Width - sz) / 2, inner.Top + (inner.Height - sz) / 2, sz, sz);
                if (sz > 2) ControlPaint.DrawCheckBox(g, box, (CheckBoxCellType.IsChecked(value) ? ButtonState.Checked : ButtonState.Normal) | ButtonState.Flat);
                if (hasCaption) TextRenderer.DrawText(g, cb.Caption, font, new Rectangle(box.Right + 3, inner.Top, inner.Right - box.Right - 3, inner.Height), fore, TextFormatFlags.VerticalCenter | TextFormatFlags.Left);
            }
            else if (ct is ButtonCellType)
            {
                var bt = (ButtonCellType)ct;
                var br2 = Rectangle.Inflate(rect, -1, -1);
                using (var b = new SolidBrush(bt.ButtonColor)) g.FillRectangle(b, br2);
                ControlPaint.DrawBorder3D(g, br2, Border3DStyle.Raised);
                if (bt.Picture != null && string.IsNullOrEmpty(bt.Text))
                {
                    var img = bt.Picture;
                    g.DrawImage(img, br2.Left + (br2.Width - img.Width) / 2, br2.Top + (br2.Height - img.Height) / 2, img.Width, img.Height);
                }
                TextRenderer.DrawText(g, bt.Text ?? area.TextAt(r, c), font, br2, fore, TextFormatFlags.HorizontalCenter | TextFormatFlags.VerticalCenter | TextFormatFlags.EndEllipsis);
            }
            else if (value is Image)
            {
                var img = (Image)value;
                g.DrawImage(img, inner.Left + Math.Max(0, (inner.Width - img.Width) / 2), inner.Top + Math.Max(0, (inner.Height - img.Height) / 2), Math.Min(img.Width, inner.Width), Math.Min(img.Height, inner.Height));
            }
            else
            {
                var text = area.TextAt(r, c);
                var gen = ct as EditBaseCellType;
                if (gen != null && gen.BackgroundImage != null && gen.BackgroundImage.Image != null)
                {
                    var img = gen.BackgroundImage.Image;
                    int ih = Math.Min(img.Height, inner.Height), iw = img.Height > 0 ? img.Width * ih / img.Height : 0;
                    var align = gen.BackgroundImage.AlignHorz;
                    int ix = align == FarPoint.Win.HorizontalAlignment.Center ? inner.Left + (inner.Width - iw) / 2 : align == FarPoint.Win.HorizontalAlignment.Right ? inner.Right - iw : inner.Left;
                    g.DrawImage(img, ix, inner.Top + (inner.Height - ih) / 2, iw, ih);
                    if (align == FarPoint.Win.HorizontalAlignment.Left) { inner.X += iw + 2; inner.Width -= iw + 2; }
                }
                if (!string.IsNullOrEmpty(text))
                {
                    var flags = TextFormatFlags.NoPrefix | TextFormatFlags.EndEllipsis;
                    var ha = area.HAlignAt(r, c);
                    if (ha == CellHorizontalAlignment.General) ha = value != null && !(value is string) && !(value is bool) && NumberCellType.TryNumber(value, out _) ? CellHorizontalAlignment.Right : CellHorizontalAlignment.Left;
                    flags |= ha == CellHorizontalAlignment.Center ? TextFormatFlags.HorizontalCenter : ha == CellHorizontalAlignment.Right ? TextFormatFlags.Right : TextFormatFlags.Left;
                    var va = area.VAlignAt(r, c);
                    flags |= va == CellVerticalAlignment.Top ? TextFormatFlags.Top : va == CellVerticalAlignment.Bottom ? TextFormatFlags.Bottom : TextFormatFlags.VerticalCenter;
                    var tt = ct as TextCellType;
                    if (tt != null && (tt.WordWrap || tt.Multiline)) flags |= TextFormatFlags.WordBreak;
                    if (ct is ComboBoxCellType && isData && r == s.ActiveRowIndex && c == s.ActiveColumnIndex && IsEditable(s, r, c)) inner.Width -= 14;
                    TextRenderer.DrawText(g, text, font, inner, fore, flags);
                }
            }
            if (ct is ComboBoxCellType && isData && r == s.ActiveRowIndex && c == s.ActiveColumnIndex && IsEditable(s, r, c))
                ControlPaint.DrawComboButton(g, new Rectangle(rect.Right - 15, rect.Top + 1, 14, rect.Height - 3), ButtonState.Flat);
            if (info != null && !string.IsNullOrEmpty(info.Note))
                using (var br = new SolidBrush(s.DefaultStyle.NoteIndicatorColor)) g.FillPolygon(br, new[] { new Point(rect.Right - 6, rect.Top), new Point(rect.Right - 1, rect.Top), new Point(rect.Right - 1, rect.Top + 5) });
            if (isData && s.OperationMode == OperationMode.Normal && r == s.ActiveRowIndex && c == s.ActiveColumnIndex && Focused)
                using (var p = new Pen(Color.Black) { DashStyle = System.Drawing.Drawing2D.DashStyle.Dot }) g.DrawRectangle(p, rect.X, rect.Y, rect.Width - 2, rect.Height - 2);
        }

        private void DrawHeaderCell(Graphics g, SheetView s, Area area, int r, int c, Rectangle rect, Font controlFont, SortIndicator sort)
        {
            var back = area.BackColorAt(r, c);
            using (var br = new SolidBrush(back)) g.FillRectangle(br, rect);
            ControlPaint.DrawBorder3D(g, rect, Border3DStyle.RaisedInner);
            var info = area.Cell(r, c, false);
            string text;
            if (info != null && info.Value != null) text = area.TextAt(r, c);
            else if (area.Kind == AreaKind.ColumnHeader && r == s.headerRows.Count - 1) text = s.ColumnLabel(c);
            else if (area.Kind == AreaKind.RowHeader && c == s.rowHeaderColumns.Count - 1) text = s.RowLabel(r);
            else text = "";
            var font = area.FontAt(r, c) ?? controlFont;
            var inner = Rectangle.Inflate(rect, -2, -1);
            if (sort != SortIndicator.None)
            {
                inner.Width -= 10;
                int cx = rect.Right - 9, cy = rect.Top + rect.Height / 2;
                var pts = sort == SortIndicator.Ascending
                    ? new[] { new Point(cx - 4, cy + 2), new Point(cx + 4, cy + 2), new Point(cx, cy - 3) }
                    : new[] { new Point(cx - 4, cy - 2), new Point(cx + 4, cy - 2), new Point(cx, cy + 3) };
                g.FillPolygon(SystemBrushes.ControlDark, pts);
            }
            var ha = area.HAlignAt(r, c);
            var flags = TextFormatFlags.NoPrefix | TextFormatFlags.EndEllipsis | TextFormatFlags.WordBreak |
                        (ha == CellHorizontalAlignment.Left ? TextFormatFlags.Left : ha == CellHorizontalAlignment.Right ? TextFormatFlags.Right : TextFormatFlags.HorizontalCenter);
            var va = area.VAlignAt(r, c);
            flags |= va == CellVerticalAlignment.Top ? TextFormatFlags.Top : va == CellVerticalAlignment.Bottom ? TextFormatFlags.Bottom : TextFormatFlags.VerticalCenter;
            TextRenderer.DrawText(g, text, font, inner, area.ForeColorAt(r, c), flags);
        }

        // ---- hit testing ----
        private enum Hit { None, Cell, ColumnHeader, RowHeader, Corner, Tab }

        private Hit HitTest(Point p, out int row, out int column)
        {
            row = -1; column = -1;
            var s = ActiveSheet;
            if (s == null) return Hit.None;
            if (ShowTabs && p.Y >= ClientSize.Height - TabHeight)
            {
                using (var g = CreateGraphics())
                {
                    int x = 2;
                    for (int i = 0; i < Sheets.Count; i++)
                    {
                        int w = (int)g.MeasureString(Sheets[i].SheetName ?? "", Font).Width + 12;
                        if (p.X >= x && p.X < x + w) { column = i; return Hit.Tab; }
                        x += w + 1;
                    }
                }
                return Hit.None;
            }
            int rhw, hh, fh;
            var bounds = DataBounds(out rhw, out hh, out fh);
            var rowsL = RowLayout(s, bounds);
            var colsL = ColumnLayout(s, bounds);
            foreach (var cs in colsL) if (p.X >= cs.Pos && p.X < cs.Pos + cs.Size) column = cs.Index;
            foreach (var rs in rowsL) if (p.Y >= rs.Pos && p.Y < rs.Pos + rs.Size) row = rs.Index;
            if (p.Y < hh && p.X < rhw) return Hit.Corner;
            if (p.Y < hh)
            {
                int y = 0;
                for (int hr = 0; hr < s.headerRows.Count; hr++) { int h = (int)s.ColumnHeaderArea.RowHeight(s.headerRows[hr]); if (p.Y >= y && p.Y < y + h) row = hr; y += h; }
                return column >= 0 ? Hit.ColumnHeader : Hit.None;
            }
            if (p.X < rhw) return row >= 0 ? Hit.RowHeader : Hit.None;
            if (row < 0 || column < 0) return Hit.None;
            // a click inside a span belongs to its anchor
            for (int r = row; r >= 0 && r >= row - 50; r--)
                for (int c = column; c >= 0 && c >= column - 50; c--)
                {
                    var info = s.DataArea.Cell(r, c, false);
                    if (info != null && (info.RowSpan > 1 || info.ColumnSpan > 1) && r + info.RowSpan > row && c + info.ColumnSpan > column) { row = r; column = c; return Hit.Cell; }
                }
            return Hit.Cell;
        }

        /// <summary>The cell under a point of the control, or -1 where there is none.</summary>
        public CellRange GetCellFromPixel(int rowViewportIndex, int columnViewportIndex, int x, int y)
        {
            int r, c;
            var hit = HitTest(new Point(x, y), out r, out c);
            if (hit == Hit.Cell) return new CellRange(r, c, 1, 1);
            if (hit == Hit.ColumnHeader) return new CellRange(-1, c, 1, 1);
            if (hit == Hit.RowHeader) return new CellRange(r, -1, 1, 1);
            return new CellRange(-1, -1, 0, 0);
        }

        private Rectangle CellRect(int row, int column)
        {
            var s = ActiveSheet;
            int rhw, hh, fh;
            var bounds = DataBounds(out rhw, out hh, out fh);
            var rowsL = RowLayout(s, bounds);
            var colsL = ColumnLayout(s, bounds);
            var rs = rowsL.Find(x => x.Index == row);
            var cs = colsL.Find(x => x.Index == column);
            if (rs.Size == 0 || cs.Size == 0) return Rectangle.Empty;
            return SpanRect(s, rs, cs);
        }

        // ---- mouse ----
        private bool IsEditable(SheetView s, int r, int c)
        {
            if (s.OperationMode != OperationMode.Normal && s.OperationMode != OperationMode.RowMode) return false;
            if (s.Protect && s.DataArea.LockedAt(r, c)) return false;
            var ct = s.DataArea.CellTypeAt(r, c);
            return ct == null || !ct.ReadOnly;
        }

        protected override void OnMouseDown(MouseEventArgs e)
        {
            base.OnMouseDown(e);
            Focus();
            var s = ActiveSheet;
            if (s == null) return;
            int r, c;
            var hit = HitTest(e.Location, out r, out c);
            switch (hit)
            {
                case Hit.Tab:
                    ActiveSheetIndex = c;
                    return;
                case Hit.ColumnHeader:
                    {
                        var rect = CellRect(s.ActiveRowIndex, c);
                        int right = 0;
                        int rhw, hh, fh;
                        var bounds = DataBounds(out rhw, out hh, out fh);
                        foreach (var cs in ColumnLayout(s, bounds)) if (cs.Index == c) right = cs.Pos + cs.Size;
                        if (e.Button == MouseButtons.Left && right - e.X <= 3 && s.columns[c].Resizable)
                        {
                            resizeColumn = c; resizeStartX = e.X; resizeStartWidth = s.DataArea.ColumnWidth(s.columns[c]);
                            return;
                        }
                        EndEdit(true);
                        // A header click selects its column where the sheet allows column blocks (read-only or not) and does not sort on it.
                        if (e.Button == MouseButtons.Left && !s.columns[c].AllowAutoSort && (SelectionBlockOptions & SelectionBlockOptions.Columns) != 0)
                        {
                            MoveActive(s, Math.Max(0, s.ActiveRowIndex), c);
                            ChangeSelection(s, new CellRange(-1, c, -1, 1), ModifierKeys);
                        }
                        var args = new CellClickEventArgs(View, r, c, e.X, e.Y, e.Button, true, false);
                        CellClick?.Invoke(this, args);
                        if (!args.Cancel && e.Button == MouseButtons.Left && s.columns[c].AllowAutoSort) DoAutoSort(s, c);
                        return;
                    }
                case Hit.RowHeader:
                    {
                        EndEdit(true);
                        var args = new CellClickEventArgs(View, r, c, e.X, e.Y, e.Button, false, true);
                        CellClick?.Invoke(this, args);
                        if (!args.Cancel && e.Button == MouseButtons.Left)
                        {
                            MoveActive(s, r, Math.Max(0, s.ActiveColumnIndex));
                            ChangeSelection(s, new CellRange(r, -1, 1, -1), ModifierKeys);
                        }
                        return;
                    }
                case Hit.Cell:
                    {
                        if (editor != null && (r != editRow || c != editColumn)) EndEdit(true);
                        var args = new CellClickEventArgs(View, r, c, e.X, e.Y, e.Button, false, false);
                        if (e.Button == MouseButtons.Left || s.OperationMode == OperationMode.ReadOnly || !s.IsSelected(r, c))
                        {
                            if (!MoveActive(s, r, c)) return;
                            ChangeSelection(s, SelectionFor(s, r, c), ModifierKeys);
                        }
                        CellClick?.Invoke(this, args);
                        if (args.Cancel || e.Button != MouseButtons.Left) return;
                        var ct = s.DataArea.CellTypeAt(r, c);
                        if (ct is CheckBoxCellType && IsEditable(s, r, c))
                        {
                            s.DataArea.SetValue(r, c, !CheckBoxCellType.IsChecked(s.GetValue(r, c)));
                            ButtonClicked?.Invoke(this, new EditorNotifyEventArgs(View, this, r, c));
                            Change?.Invoke(this, new ChangeEventArgs(View, r, c));
                        }
                        else if (ct is ButtonCellType && s.OperationMode != OperationMode.ReadOnly && !(s.Protect && s.DataArea.LockedAt(r, c) && ct.ReadOnly))
                        {
                            ButtonClicked?.Invoke(this, new EditorNotifyEventArgs(View, this, r, c));
                        }
                        else if (ct is ComboBoxCellType && IsEditable(s, r, c))
                        {
                            var rect = CellRect(r, c);
                            if (e.X >= rect.Right - 16) BeginEdit(s, r, c, null);
                        }
                        return;
                    }
            }
        }

        private CellRange SelectionFor(SheetView s, int r, int c)
        {
            switch (s.OperationMode)
            {
                case OperationMode.RowMode: case OperationMode.SingleSelect: case OperationMode.MultiSelect: case OperationMode.ExtendedSelect:
                    return new CellRange(r, -1, 1, -1);
            }
            if (s.SelectionUnit == SelectionUnit.Row) return new CellRange(r, -1, 1, -1);
            if (s.SelectionUnit == SelectionUnit.Column) return new CellRange(-1, c, -1, 1);
            return new CellRange(r, c, 1, 1);
        }

        private void ChangeSelection(SheetView s, CellRange range, Keys modifiers)
        {
            bool shift = (modifiers & Keys.Shift) != 0 && s.SelectionPolicy != SelectionPolicy.Single && s.OperationMode != OperationMode.SingleSelect && anchorRow >= 0;
            bool ctrl = (modifiers & Keys.Control) != 0 && s.SelectionPolicy == SelectionPolicy.MultiRange && s.OperationMode != OperationMode.SingleSelect;
            if (shift)
            {
                int r0 = Math.Min(anchorRow, s.ActiveRowIndex), r1 = Math.Max(anchorRow, s.ActiveRowIndex);
                int c0 = Math.Min(anchorColumn, s.ActiveColumnIndex), c1 = Math.Max(anchorColumn, s.ActiveColumnIndex);
                range = range.Column == -1 ? new CellRange(r0, -1, r1 - r0 + 1, -1) : new CellRange(r0, c0, r1 - r0 + 1, c1 - c0 + 1);
            }
            else { anchorRow = s.ActiveRowIndex; anchorColumn = s.ActiveColumnIndex; }
            var changing = new SelectionChangingEventArgs(View, range, s.ActiveRowIndex);
            SelectionChanging?.Invoke(this, changing);
            if (changing.Cancel) return;
            if (ctrl || s.OperationMode == OperationMode.MultiSelect)
            {
                var existing = s.selections.Find(x => x.Row == range.Row && x.Column == range.Column && x.RowCount == range.RowCount && x.ColumnCount == range.ColumnCount);
                if (existing != null && s.OperationMode == OperationMode.MultiSelect) s.selections.Remove(existing);
                else s.selections.Add(range);
                s.Invalidate();
            }
            else s.SelectOnly(range);
            SelectionChanged?.Invoke(this, new SelectionChangedEventArgs(View, range));
        }

        /// <summary>Moves the active cell, raising LeaveCell (which may cancel) and EnterCell.</summary>
        private bool MoveActive(SheetView s, int r, int c)
        {
            if (r == s.ActiveRowIndex && c == s.ActiveColumnIndex) return true;
            var leave = new LeaveCellEventArgs(View, s.ActiveRowIndex, s.ActiveColumnIndex, r, c);
            LeaveCell?.Invoke(this, leave);
            if (leave.Cancel) return false;
            s.SetActiveCell(r, c);
            EnterCell?.Invoke(this, new EnterCellEventArgs(View, r, c));
            return true;
        }

        private void DoAutoSort(SheetView s, int c)
        {
            bool ascending = s.columns[c].SortIndicator != SortIndicator.Ascending;
            var sorting = new AutoSortingColumnEventArgs(c, ascending);
            AutoSortingColumn?.Invoke(this, sorting);
            if (sorting.Cancel) return;
            s.AutoSortColumn(c, sorting.Ascending, sorting.ShowSortIndicator);
            AutoSortedColumn?.Invoke(this, new AutoSortedColumnEventArgs(c, sorting.Ascending));
        }

        protected override void OnMouseMove(MouseEventArgs e)
        {
            base.OnMouseMove(e);
            var s = ActiveSheet;
            if (s == null) return;
            if (resizeColumn >= 0 && e.Button == MouseButtons.Left)
            {
                s.columns[resizeColumn].Width = Math.Max(4, resizeStartWidth + e.X - resizeStartX);
                UpdateScrollBars(); Invalidate();
                return;
            }
            int r, c;
            var hit = HitTest(e.Location, out r, out c);
            bool edge = false;
            if (hit == Hit.ColumnHeader)
            {
                int rhw, hh, fh;
                var bounds = DataBounds(out rhw, out hh, out fh);
                foreach (var cs in ColumnLayout(s, bounds)) if (cs.Index == c && cs.Pos + cs.Size - e.X <= 3) edge = true;
            }
            Cursor c0;
            Cursor = edge ? Cursors.VSplit : cursors.TryGetValue(hit == Hit.ColumnHeader ? CursorType.ColumnHeader : hit == Hit.RowHeader ? CursorType.RowHeader : hit == Hit.Corner ? CursorType.Corner : CursorType.Normal, out c0) ? c0 : Cursors.Default;
        }

        protected override void OnMouseUp(MouseEventArgs e)
        {
            base.OnMouseUp(e);
            if (resizeColumn >= 0) { resizeColumn = -1; UpdateScrollBars(); Invalidate(); }
        }

        protected override void OnMouseDoubleClick(MouseEventArgs e)
        {
            base.OnMouseDoubleClick(e);
            var s = ActiveSheet;
            if (s == null) return;
            int r, c;
            var hit = HitTest(e.Location, out r, out c);
            if (hit != Hit.Cell && hit != Hit.ColumnHeader && hit != Hit.RowHeader) return;
            var args = new CellClickEventArgs(View, r, c, e.X, e.Y, e.Button, hit == Hit.ColumnHeader, hit == Hit.RowHeader);
            CellDoubleClick?.Invoke(this, args);
            if (args.Cancel || hit != Hit.Cell || e.Button != MouseButtons.Left) return;
            var ct = s.DataArea.CellTypeAt(r, c);
            if (!(ct is CheckBoxCellType) && !(ct is ButtonCellType) && !(ct is EmptyCellType) && IsEditable(s, r, c)) BeginEdit(s, r, c, null);
        }

        protected override void OnMouseWheel(MouseEventArgs e)
        {
            base.OnMouseWheel(e);
            var s = ActiveSheet;
            if (s == null) return;
            EndEdit(true);
            topRow = Math.Max(0, Math.Min(Math.Max(0, s.RowCount - 1), topRow - Math.Sign(e.Delta) * 3));
            UpdateScrollBars(); Invalidate();
        }

        // ---- keyboard ----
        protected override bool IsInputKey(Keys keyData)
        {
            switch (keyData & Keys.KeyCode)
            {
                case Keys.Up: case Keys.Down: case Keys.Left: case Keys.Right: case Keys.Enter: case Keys.Escape: return true;
            }
            return base.IsInputKey(keyData);
        }

        protected override void OnKeyDown(KeyEventArgs e)
        {
            base.OnKeyDown(e);
            if (e.Handled) return;
            var s = ActiveSheet;
            if (s == null || s.RowCount == 0 || s.ColumnCount == 0) return;
            int r = s.ActiveRowIndex, c = s.ActiveColumnIndex;
            switch (e.KeyCode)
            {
                case Keys.Up: r--; break;
                case Keys.Down: case Keys.Enter: r++; break;
                case Keys.Left: c--; break;
                case Keys.Right: case Keys.Tab: c++; break;
                case Keys.PageDown: r += 10; break;
                case Keys.PageUp: r -= 10; break;
                case Keys.F2: if (IsEditable(s, r, c)) BeginEdit(s, r, c, null); return;
                default: return;
            }
            r = Math.Max(0, Math.Min(s.RowCount - 1, r));
            c = Math.Max(0, Math.Min(s.ColumnCount - 1, c));
            if (MoveActive(s, r, c))
            {
                ChangeSelection(s, SelectionFor(s, r, c), e.Modifiers);
                ShowCell(r, c);
            }
            e.Handled = true;
        }

        protected override void OnKeyPress(KeyPressEventArgs e)
        {
            base.OnKeyPress(e);
            var s = ActiveSheet;
            if (e.Handled || s == null || char.IsControl(e.KeyChar)) return;
            int r = s.ActiveRowIndex, c = s.ActiveColumnIndex;
            var ct = s.DataArea.CellTypeAt(r, c);
            if (r < s.RowCount && c < s.ColumnCount && IsEditable(s, r, c) && !(ct is CheckBoxCellType) && !(ct is ButtonCellType))
            {
                BeginEdit(s, r, c, e.KeyChar.ToString());
                e.Handled = true;
            }
        }

        /// <summary>Scrolls so that a cell is in view.</summary>
        private void ShowCell(int r, int c)
        {
            var s = ActiveSheet;
            int rhw, hh, fh;
            var bounds = DataBounds(out rhw, out hh, out fh);
            if (r < topRow) topRow = r;
            else
            {
                var rl = RowLayout(s, bounds);
                while (topRow < r && (rl.Count == 0 || rl[rl.Count - 1].Index < r || rl[rl.Count - 1].Pos + rl[rl.Count - 1].Size > bounds.Bottom))
                { topRow++; rl = RowLayout(s, bounds); }
            }
            if (c < leftColumn) leftColumn = c;
            else
            {
                var cl = ColumnLayout(s, bounds);
                while (leftColumn < c && (cl.Count == 0 || cl[cl.Count - 1].Index < c || cl[cl.Count - 1].Pos + cl[cl.Count - 1].Size > bounds.Right))
                { leftColumn++; cl = ColumnLayout(s, bounds); }
            }
            UpdateScrollBars(); Invalidate();
        }

        /// <summary>
        /// sheetIndex and position are ignored: the row always becomes the top row of the active
        /// sheet's view, while Spread scrolls the given sheet so the row sits at the requested
        /// position.
        /// </summary>
        public void ShowRow(int sheetIndex, int row, VerticalPosition position) { topRow = Math.Max(0, row); UpdateScrollBars(); Invalidate(); }
        /// <summary>
        /// sheetIndex and position are ignored: the column always becomes the leftmost scrolled
        /// column of the active sheet, while Spread places it on the given sheet at the requested
        /// position.
        /// </summary>
        public void ShowColumn(int sheetIndex, int column, HorizontalPosition position) { leftColumn = Math.Max(0, column); UpdateScrollBars(); Invalidate(); }
        /// <summary>
        /// Viewport indices and both positions are ignored. The cell is only scrolled just far
        /// enough into view, as the private ShowCell does, rather than placed where Spread would
        /// put it.
        /// </summary>
        public void ShowCell(int rowViewportIndex, int columnViewportIndex, int row, int column, VerticalPosition v, HorizontalPosition h) { ShowCell(row, column); }
        /// <summary>
        /// Both positions are ignored, so the active cell is only scrolled just into view.
        /// </summary>
        public void ShowActiveCell(VerticalPosition v, HorizontalPosition h)
        {
            var s = ActiveSheet;
            if (s != null) ShowCell(s.ActiveRowIndex, s.ActiveColumnIndex);
        }
        /// <summary>
        /// Every SetViewportTopRow overload ignores its viewport indices and sets the one top row
        /// the view has. Viewports that Spread would scroll apart therefore share a single position
        /// here.
        /// </summary>
        public void SetViewportTopRow(int rowViewportIndex, int row) { topRow = Math.Max(0, row); UpdateScrollBars(); Invalidate(); }
        public void SetViewportTopRow(int row) { SetViewportTopRow(0, row); }
        public void SetViewportTopRow(int rowViewportIndex, int columnViewportIndex, int row) { SetViewportTopRow(rowViewportIndex, row); }
        /// <summary>
        /// The same top row is returned for any viewport index.
        /// </summary>
        public int GetViewportTopRow(int rowViewportIndex) { return topRow; }
        /// <summary>
        /// The viewport index is ignored, and the control's single left column is set for any
        /// index.
        /// </summary>
        public void SetViewportLeftColumn(int columnViewportIndex, int column) { leftColumn = Math.Max(0, column); UpdateScrollBars(); Invalidate(); }
        /// <summary>
        /// The same left column is returned for any viewport index.
        /// </summary>
        public int GetViewportLeftColumn(int columnViewportIndex) { return leftColumn; }

        // ---- editing ----
        public bool EditMode
        {
            get { return editor != null; }
            set
            {
                var s = ActiveSheet;
                if (value && editor == null && s != null && IsEditable(s, s.ActiveRowIndex, s.ActiveColumnIndex)) BeginEdit(s, s.ActiveRowIndex, s.ActiveColumnIndex, null);
                else if (!value) EndEdit(true);
            }
        }
        public Control EditingControl { get { return editor; } }

        private void BeginEdit(SheetView s, int r, int c, string firstChar)
        {
            EndEdit(true);
            var rect = CellRect(r, c);
            if (rect.IsEmpty) return;
            var ct = s.DataArea.CellTypeAt(r, c);
            editRow = r; editColumn = c;
            var combo = ct as ComboBoxCellType;
            if (combo != null)
            {
                var cb = new ComboBox { DropDownStyle = combo.Editable ? ComboBoxStyle.DropDown : ComboBoxStyle.DropDownList, Font = s.DataArea.FontAt(r, c) ?? Font };
                cb.Items.AddRange(combo.Items);
                var text = s.GetText(r, c);
                int i = Array.IndexOf(combo.Items, text);
                if (i >= 0) cb.SelectedIndex = i; else if (combo.Editable) cb.Text = text;
                cb.SelectedIndexChanged += (o, e) =>
                {
                    if (editor != cb) return;
                    ComboSelChange?.Invoke(this, new EditorNotifyEventArgs(View, cb, r, c));
                };
                cb.SelectionChangeCommitted += (o, e) => BeginInvokeEnd();
                cb.TextChanged += (o, e) => { if (editor == cb) EditChange?.Invoke(this, new EditorNotifyEventArgs(View, cb, r, c)); };
                editor = cb;
            }
            else
            {
                var tt = ct as TextCellType;
                var tb = new TextBox { BorderStyle = BorderStyle.None, Font = s.DataArea.FontAt(r, c) ?? Font, Text = s.GetText(r, c) };
                if (tt != null) { tb.Multiline = tt.Multiline; tb.MaxLength = tt.MaxLength; tb.CharacterCasing = tt.CharacterCasing; if (tt.PasswordChar != '\0') tb.PasswordChar = tt.PasswordChar; }
                tb.BackColor = s.DataArea.BackColorAt(r, c);
                tb.ForeColor = s.DataArea.ForeColorAt(r, c);
                tb.TextChanged += (o, e) => { if (editor == tb) EditChange?.Invoke(this, new EditorNotifyEventArgs(View, tb, r, c)); };
                editor = tb;
                if (firstChar != null) { tb.Text = firstChar; }
            }
            editor.KeyDown += EditorKeyDown;
            editor.LostFocus += (o, e) => { if (editor == o && !ContainsFocus) EndEdit(true); };
            editor.Bounds = new Rectangle(rect.X + 1, rect.Y + 1, Math.Max(10, rect.Width - 2), Math.Max(10, rect.Height - 2));
            Controls.Add(editor);
            editor.BringToFront();
            editor.Focus();
            var box = editor as TextBox;
            if (box != null) box.SelectionStart = box.Text.Length;
            if (combo != null && ((ComboBox)editor).DropDownStyle == ComboBoxStyle.DropDownList) ((ComboBox)editor).DroppedDown = true;
            EditModeOn?.Invoke(this, EventArgs.Empty);
            Invalidate();
        }

        private void BeginInvokeEnd()
        {
            if (IsHandleCreated) BeginInvoke(new Action(() => EndEdit(true))); else EndEdit(true);
        }

        private void EditorKeyDown(object sender, KeyEventArgs e)
        {
            if (e.KeyCode == Keys.Escape) { EndEdit(false); e.Handled = true; Focus(); }
            else if (e.KeyCode == Keys.Enter && !(editor is TextBox && ((TextBox)editor).Multiline && !e.Control)) { EndEdit(true); e.Handled = true; Focus(); }
            else if ((e.KeyCode == Keys.Up || e.KeyCode == Keys.Down) && editor is TextBox && !((TextBox)editor).Multiline)
            {
                EndEdit(true); Focus(); OnKeyDown(new KeyEventArgs(e.KeyData)); e.Handled = true;
            }
        }

        /// <summary>Leaves edit mode, keeping (commit) or dropping what was typed.</summary>
        private void EndEdit(bool commit)
        {
            if (editor == null) return;
            var ed = editor; int r = editRow, c = editColumn;
            var s = ActiveSheet;
            editor = null; editRow = editColumn = -1;
            if (commit && s != null && r < s.RowCount && c < s.ColumnCount)
            {
                string before = s.GetText(r, c);
                var cb = ed as ComboBox;
                string text = cb != null ? (cb.SelectedItem != null ? cb.SelectedItem.ToString() : cb.Text) : ed.Text;
                if (text != before)
                {
                    s.DataArea.SetText(r, c, text);
                    Change?.Invoke(this, new ChangeEventArgs(View, r, c));
                }
            }
            Controls.Remove(ed);
            ed.Dispose();
            EditModeOff?.Invoke(this, EventArgs.Empty);
            Invalidate();
        }

        public void StopCellEditing() { EndEdit(true); }
        public void StartCellEditing() { EditMode = true; }
        public void CancelCellEditing() { EndEdit(false); }

        protected override void OnGotFocus(EventArgs e) { base.OnGotFocus(e); Invalidate(); }
        protected override void OnLostFocus(EventArgs e) { base.OnLostFocus(e); Invalidate(); }
    }
}
