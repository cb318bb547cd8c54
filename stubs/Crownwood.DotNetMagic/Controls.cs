// Stand-in for Crownwood DotNetMagic's controls (Crownwood.DotNetMagic.Controls): a tab control and tab
// pages, tabbed groups of leaves stacked in one direction and sized by their Space share, a title bar
// with an arrow button, and a button with a visual style, all built on Windows Forms' own controls.
// Written from the callers in 021_Report.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;
using Crownwood.DotNetMagic.Common;

namespace Crownwood.DotNetMagic.Controls
{
    public enum ArrowButton { None = 0, Up = 1, Down = 2, Left = 3, Right = 4 }
    public enum ActAsButton { No = 0, WholeControl = 1, JustArrow = 2 }
    public enum DisplayTabModes { ShowAll = 0, HideAll = 1, ShowActiveLeaf = 2 }

    /// <summary>A page of a TabControl: a panel with a title, or a host for another control.</summary>
    public class TabPage : Panel
    {
        private Control _control;

        public TabPage() { }
        public TabPage(string title) { Title = title; }
        public TabPage(string title, Control control) : this(title) { Control = control; }

        public string Title { get { return Text; } set { Text = value; } }
        public string ToolTip { get; set; }
        public bool Selected { get; set; } = true;
        public Color InactiveBackColor { get; set; }
        public Color InactiveTextBackColor { get; set; }
        public Color InactiveTextColor { get; set; }
        public Color SelectBackColor { get; set; }
        public Color SelectTextBackColor { get; set; }
        public Color SelectTextColor { get; set; }

        /// <summary>The control the page shows, filling it.</summary>
        public Control Control
        {
            get { return _control; }
            set
            {
                if (_control != null) Controls.Remove(_control);
                _control = value;
                if (value != null) { value.Dock = DockStyle.Fill; Controls.Add(value); }
            }
        }
    }

    /// <summary>The pages of a TabControl or a TabGroupLeaf.</summary>
    public class TabPageCollection : IEnumerable
    {
        private readonly List<TabPage> _list = new List<TabPage>();
        internal event EventHandler Changed;

        public int Count { get { return _list.Count; } }
        public TabPage this[int index] { get { return _list[index]; } }

        public TabPage this[string name]
        {
            get
            {
                foreach (var p in _list) if (string.Equals(p.Name, name, StringComparison.OrdinalIgnoreCase)) return p;
                return null;
            }
        }

        public int Add(TabPage page) { _list.Add(page); Changed?.Invoke(this, EventArgs.Empty); return _list.Count - 1; }
        public void AddRange(TabPage[] pages) { _list.AddRange(pages); Changed?.Invoke(this, EventArgs.Empty); }
        public void Remove(TabPage page) { if (page != null && _list.Remove(page)) Changed?.Invoke(this, EventArgs.Empty); }
        public void Clear() { _list.Clear(); Changed?.Invoke(this, EventArgs.Empty); }
        public int IndexOf(TabPage page) { return _list.IndexOf(page); }
        public IEnumerator GetEnumerator() { return _list.ToArray().GetEnumerator(); }
    }

    public delegate void SelectTabHandler(TabControl sender, TabPage oldPage, TabPage newPage);

    /// <summary>Tabs along the top, the selected page below them.</summary>
    public class TabControl : Control
    {
        private readonly System.Windows.Forms.TabControl _tabs = new System.Windows.Forms.TabControl { Dock = DockStyle.Top, Height = 22 };
        private readonly Panel _body = new Panel { Dock = DockStyle.Fill };
        private int _selected = -1;
        private bool _syncing;

        public TabControl()
        {
            TabPages = new TabPageCollection();
            TabPages.Changed += (s, e) => Sync();
            Controls.Add(_body);
            Controls.Add(_tabs);
            _tabs.SelectedIndexChanged += (s, e) => { if (!_syncing) SelectedIndex = _tabs.SelectedIndex; };
        }

        public TabPageCollection TabPages { get; }
        /// <summary>
        /// Drag reordering is stored but not acted on here, unlike the real control, where tabs can
        /// be dragged into a new order.
        /// </summary>
        public bool AllowDragReorder { get; set; }
        public bool BoldSelectedPage { get; set; }
        public BorderStyle BorderStyle { get; set; }
        public bool OfficeDockSides { get; set; }
        public bool ShowDropSelect { get; set; }
        public bool TextTips { get; set; }
        public bool IDEPixelBorder { get; set; }
        public int ControlLeftOffset { get; set; }
        public int ControlRightOffset { get; set; }
        public int ControlTopOffset { get; set; }
        public int ControlBottomOffset { get; set; }
        public VisualStyle Style { get; set; }

        /// <summary>Hides the strip of tabs (a leaf of a TabbedGroups with its tabs hidden).</summary>
        internal bool HideTabs { set { _tabs.Visible = !value; } }

        public event SelectTabHandler SelectionChanged;

        internal TabPage SelectedTab { get { return _selected >= 0 && _selected < TabPages.Count ? TabPages[_selected] : null; } }

        public int SelectedIndex
        {
            get { return _selected; }
            set
            {
                int count = TabPages.Count;
                int v = count == 0 ? -1 : Math.Max(0, Math.Min(value, count - 1));
                var old = SelectedTab;
                _selected = v;
                ShowSelected();
                if (old != SelectedTab) SelectionChanged?.Invoke(this, old, SelectedTab);
            }
        }

        private void Sync()
        {
            _syncing = true;
            try
            {
                _tabs.TabPages.Clear();
                foreach (TabPage p in TabPages) _tabs.TabPages.Add(new System.Windows.Forms.TabPage(p.Title ?? "") { ToolTipText = p.ToolTip ?? "" });
                if (_selected >= TabPages.Count) _selected = TabPages.Count - 1;
                if (_selected < 0 && TabPages.Count > 0) _selected = 0;
            }
            finally { _syncing = false; }
            ShowSelected();
        }

        private void ShowSelected()
        {
            _syncing = true;
            try
            {
                for (int i = 0; i < TabPages.Count && i < _tabs.TabPages.Count; i++) _tabs.TabPages[i].Text = TabPages[i].Title ?? "";
                if (_selected >= 0 && _selected < _tabs.TabPages.Count) _tabs.SelectedIndex = _selected;
            }
            finally { _syncing = false; }
            var page = SelectedTab;
            _body.SuspendLayout();
            foreach (Control c in _body.Controls) if (c != page) c.Visible = false;
            _body.Controls.Clear();
            if (page != null)
            {
                page.Dock = DockStyle.Fill;
                page.Visible = true;
                _body.Controls.Add(page);
            }
            _body.ResumeLayout();
        }
    }

    public abstract class TabGroupBase
    {
        public decimal Space { get; set; } = 100m;
        public Size MinimumSize { get; set; }
        public bool ResizeBarLock { get; set; }
        internal abstract Control View { get; }
    }

    /// <summary>A leaf of a TabbedGroups: one tab control and its pages.</summary>
    public class TabGroupLeaf : TabGroupBase
    {
        private readonly TabControl _tabControl = new TabControl();

        internal TabGroupLeaf(TabbedGroups owner)
        {
            // Here only HideAll hides a leaf's tabs. ShowActiveLeaf still shows tabs on every
            // leaf, where the real control shows them only on the active leaf.
            _tabControl.HideTabs = owner.DisplayTabMode == DisplayTabModes.HideAll;
            owner.OnTabControlCreated(_tabControl);
        }

        public TabPageCollection TabPages { get { return _tabControl.TabPages; } }
        internal override Control View { get { return _tabControl; } }
    }

    /// <summary>Leaves laid out one after another, each getting its Space share of the room.</summary>
    public class TabGroupSequence : TabGroupBase
    {
        private readonly List<TabGroupBase> _children = new List<TabGroupBase>();
        private readonly TabbedGroups _owner;

        internal TabGroupSequence(TabbedGroups owner) { _owner = owner; }
        internal override Control View { get { return _owner; } }

        public int Count { get { return _children.Count; } }
        public TabGroupBase this[int index] { get { return _children[index]; } }

        public TabGroupLeaf AddNewLeaf()
        {
            var leaf = new TabGroupLeaf(_owner);
            _children.Add(leaf);
            _owner.Controls.Add(leaf.View);
            Reposition();
            return leaf;
        }

        internal IEnumerable<TabGroupLeaf> Leaves()
        {
            foreach (var c in _children) if (c is TabGroupLeaf l) yield return l;
        }

        /// <summary>Lays the leaves out again after a change of their Space.</summary>
        public void Reposition()
        {
            var area = _owner.ClientRectangle;
            bool vertical = _owner.RootDirection == LayoutDirection.Vertical;
            int total = vertical ? area.Height : area.Width;
            decimal spaces = 0;
            int minimum = 0;
            foreach (var c in _children) { spaces += Math.Max(0m, c.Space); minimum += vertical ? c.MinimumSize.Height : c.MinimumSize.Width; }
            int spare = Math.Max(0, total - minimum);
            int pos = 0;
            for (int i = 0; i < _children.Count; i++)
            {
                var c = _children[i];
                int min = vertical ? c.MinimumSize.Height : c.MinimumSize.Width;
                int size = min + (spaces > 0 ? (int)(spare * Math.Max(0m, c.Space) / spaces) : (i == 0 ? spare : 0));
                if (i == _children.Count - 1) size = Math.Max(min, total - pos);
                c.View.Bounds = vertical ? new Rectangle(area.X, area.Y + pos, area.Width, size) : new Rectangle(area.X + pos, area.Y, size, area.Height);
                pos += size;
            }
        }
    }

    public delegate void TabControlCreatedHandler(TabbedGroups tabbedGroups, TabControl tabControl);

    /// <summary>Groups of tab controls; here one root sequence of leaves.</summary>
    public class TabbedGroups : Control, ISupportInitialize
    {
        private TabGroupSequence _root;

        public TabbedGroups() { }

        public bool AtLeastOneLeaf { get; set; } = true;
        public DisplayTabModes DisplayTabMode { get; set; }
        public TabGroupLeaf ProminentLeaf { get; set; }
        /// <summary>
        /// The resize-bar colour and width are only stored. No bars are drawn between leaves here,
        /// so users cannot drag to resize leaves as they can in the real TabbedGroups.
        /// </summary>
        public Color ResizeBarColor { get; set; }
        public int ResizeBarVector { get; set; }
        public LayoutDirection RootDirection { get; set; } = LayoutDirection.Horizontal;

        public event TabControlCreatedHandler TabControlCreated;

        internal void OnTabControlCreated(TabControl tc) { TabControlCreated?.Invoke(this, tc); }

        /// <summary>The root sequence; it holds one leaf from the start when AtLeastOneLeaf is set.</summary>
        public TabGroupSequence RootSequence
        {
            get
            {
                if (_root == null)
                {
                    _root = new TabGroupSequence(this);
                    if (AtLeastOneLeaf) _root.AddNewLeaf();
                }
                return _root;
            }
        }

        public TabGroupLeaf FirstLeaf()
        {
            foreach (var l in RootSequence.Leaves()) return l;
            return null;
        }

        public TabGroupLeaf NextLeaf(TabGroupLeaf current)
        {
            bool found = false;
            foreach (var l in RootSequence.Leaves())
            {
                if (found) return l;
                if (l == current) found = true;
            }
            return null;
        }

        protected override void OnResize(EventArgs e)
        {
            base.OnResize(e);
            _root?.Reposition();
        }

        public void BeginInit() { }
        public void EndInit() { }
    }

    /// <summary>A caption bar: pre-text, text, post-text, and an arrow button that raises ButtonClick.</summary>
    public class TitleBar : Control
    {
        private string _preText = "", _postText = "";
        private ArrowButton _arrow = ArrowButton.Down;
        private bool _active;

        public TitleBar()
        {
            SetStyle(ControlStyles.AllPaintingInWmPaint | ControlStyles.OptimizedDoubleBuffer | ControlStyles.ResizeRedraw | ControlStyles.UserPaint, true);
            Height = 24;
        }

        public string PreText { get { return _preText; } set { _preText = value ?? ""; Invalidate(); } }
        public string PostText { get { return _postText; } set { _postText = value ?? ""; Invalidate(); } }
        public ArrowButton ArrowButton { get { return _arrow; } set { _arrow = value; Invalidate(); } }
        public ActAsButton ActAsButton { get; set; } = ActAsButton.No;
        /// <summary>
        /// The hover colour is stored but never painted here.
        /// </summary>
        public Color MouseOverColor { get; set; }
        public VisualStyle Style { get; set; }
        public bool Active { get { return _active; } set { _active = value; Invalidate(); } }

        public event EventHandler ButtonClick;

        private Rectangle ArrowArea { get { return new Rectangle(Width - Height, 0, Height, Height); } }

        protected override void OnTextChanged(EventArgs e) { base.OnTextChanged(e); Invalidate(); }

        protected override void OnPaint(PaintEventArgs e)
        {
            var g = e.Graphics;
            using (var b = new LinearGradientBrush(ClientRectangle.Width > 0 && ClientRectangle.Height > 0 ? ClientRectangle : new Rectangle(0, 0, 1, 1),
                _active ? SystemColors.ActiveCaption : SystemColors.Control, _active ? SystemColors.GradientActiveCaption : SystemColors.ControlLight, LinearGradientMode.Vertical))
                g.FillRectangle(b, ClientRectangle);
            var text = string.Join(" ", new[] { _preText, Text, _postText }).Trim();
            var color = _active ? SystemColors.ActiveCaptionText : SystemColors.ControlText;
            TextRenderer.DrawText(g, text, Font, new Rectangle(4, 0, Math.Max(0, Width - Height - 4), Height), color, TextFormatFlags.VerticalCenter | TextFormatFlags.EndEllipsis);
            if (_arrow != ArrowButton.None)
            {
                var a = ArrowArea;
                int cx = a.X + a.Width / 2, cy = a.Y + a.Height / 2, s = Math.Max(3, a.Height / 5);
                Point[] tri;
                switch (_arrow)
                {
                    case ArrowButton.Up: tri = new[] { new Point(cx - s, cy + s / 2), new Point(cx + s, cy + s / 2), new Point(cx, cy - s / 2) }; break;
                    case ArrowButton.Left: tri = new[] { new Point(cx + s / 2, cy - s), new Point(cx + s / 2, cy + s), new Point(cx - s / 2, cy) }; break;
                    case ArrowButton.Right: tri = new[] { new Point(cx - s / 2, cy - s), new Point(cx - s / 2, cy + s), new Point(cx + s / 2, cy) }; break;
                    default: tri = new[] { new Point(cx - s, cy - s / 2), new Point(cx + s, cy - s / 2), new Point(cx, cy + s / 2) }; break;
                }
                using (var b = new SolidBrush(color)) g.FillPolygon(b, tri);
            }
        }

        protected override void OnMouseClick(MouseEventArgs e)
        {
            base.OnMouseClick(e);
            if (e.Button != MouseButtons.Left) return;
            if (ActAsButton == ActAsButton.WholeControl || (_arrow != ArrowButton.None && ArrowArea.Contains(e.Location)))
                ButtonClick?.Invoke(this, EventArgs.Empty);
        }
    }

    /// <summary>A flat button drawn in the chosen visual style.</summary>
    public class ButtonWithStyle : Button
    {
        private VisualStyle _style;

        public ButtonWithStyle() { FlatStyle = FlatStyle.Flat; FlatAppearance.BorderColor = SystemColors.ControlDark; }

        public VisualStyle Style
        {
            get { return _style; }
            set
            {
                _style = value;
                FlatAppearance.MouseOverBackColor = value == VisualStyle.Plain ? SystemColors.ControlLight : Color.FromArgb(193, 210, 238);
                FlatAppearance.MouseDownBackColor = value == VisualStyle.Plain ? SystemColors.ControlDark : Color.FromArgb(152, 181, 226);
            }
        }

        public ButtonStyle ButtonStyle { get; set; }
        public bool IDE2005GradBack { get; set; }

        /// <summary>Pushed-in state of a toggle button, shown by its back colour.</summary>
        public bool Pushed
        {
            get { return _pushed; }
            set { _pushed = value; BackColor = value ? Color.FromArgb(152, 181, 226) : SystemColors.Control; UseVisualStyleBackColor = !value; }
        }
        private bool _pushed;

        public void ResetPushed() { Pushed = false; }
    }
}
