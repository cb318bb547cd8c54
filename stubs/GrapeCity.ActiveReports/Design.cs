// Stand-in for GrapeCity ActiveReports' report designer (GrapeCity.ActiveReports.Design): a plain
// control that shows the report's sections as bands with their controls drawn in them, selects the
// control clicked, and carries out the simple designer actions (font toggles, text alignment,
// z-order, same size, open/save layout). Also the report explorer, a tree of sections and controls.
// Written from the callers in 021_Report.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using GrapeCity.ActiveReports.Document.Section;
using GrapeCity.ActiveReports.SectionReportModel;

namespace GrapeCity.ActiveReports.Design
{
    public enum MeasurementUnits { Inches = 0, Metric = 1, Cm = 1, Centimeters = 1 }

    public enum LayoutChangeType { Default = 0, ControlAdd = 1, ControlDelete = 2, SectionAdd = 3, SectionDelete = 4, ControlMove = 5, ControlSize = 6 }

    public enum DesignerAction
    {
        None = 0, OpenReport, SaveReport, PageSetup, EditScript, ReorderGroups, ViewGrid,
        Bold, Italic, Underline, ToggleBold, ToggleItalic, ToggleUnderline, Bullets, ToggleBullets, IncreaseIndent, DecreaseIndent,
        AlignLeft, AlignCenter, AlignRight, AlignJustify, AlignTop, AlignMiddle, AlignBottom,
        CenterHorizontally, CenterVertically, BringToFront, SendToBack, SizeToGrid,
        MakeSameWidth, MakeSameHeight, MakeSameSize,
        MakeHorizSpaceEqual, IncrHorizSpace, DecrHorizSpace, RemoveHorizSpace,
        MakeVertSpaceEqual, IncrVertSpace, DecrVertSpace, RemoveVertSpace,
    }

    public class LayoutChangedArgs : EventArgs
    {
        public LayoutChangedArgs(LayoutChangeType type) { Type = type; }
        public LayoutChangeType Type { get; }
    }

    public class ContextMenuOpenArgs : EventArgs
    {
        public ContextMenuOpenArgs(Point location) { Location = location; }
        public Point Location { get; }
        public bool Cancel { get; set; }
    }

    public delegate void ContextMenuOpenEventHandler(object sender, ContextMenuOpenArgs e);
    public delegate void LayoutChangedEventHandler(object sender, LayoutChangedArgs e);

    /// <summary>The controls selected in the designer.</summary>
    public class Selection : IEnumerable
    {
        private readonly List<object> _items = new List<object>();
        private readonly Designer _owner;
        internal Selection(Designer owner) { _owner = owner; }

        public int Count { get { return _items.Count; } }
        public object this[int index] { get { return _items[index]; } }

        /// <summary>Makes the object the selection; Nothing clears it.</summary>
        public void Select(object component)
        {
            _items.Clear();
            if (component != null) _items.Add(component);
            _owner.OnSelectionChanged();
        }

        public void Clear()
        {
            if (_items.Count == 0) return;
            _items.Clear();
            _owner.OnSelectionChanged();
        }

        public IEnumerator GetEnumerator() { return _items.ToArray().GetEnumerator(); }
    }

    public class Designer : UserControl
    {
        private const int BarHeight = 18;
        private SectionReport _report;

        public Designer()
        {
            Selection = new Selection(this);
            DoubleBuffered = true;
            AutoScroll = true;
            BackColor = SystemColors.AppWorkspace;
            var r = new SectionReport();
            r.Sections.Add(new PageHeader());
            r.Sections.Add(new Detail { Height = 2f });
            r.Sections.Add(new PageFooter());
            Report = r;
        }

        public SectionReport Report
        {
            get { return _report; }
            set { _report = value; Selection.Clear(); OnLayoutChanged(LayoutChangeType.Default); }
        }

        public Selection Selection { get; }
        public MeasurementUnits DesignerUnits { get; set; } = MeasurementUnits.Inches;
        public bool ReportTabsVisible { get; set; } = true;
        public bool LockControls { get; set; }
        public bool ShowDataSourceIcon { get; set; } = true;
        /// <summary>
        /// DrawGrid is only stored: OnPaint draws no grid when it is true, while the ActiveReports
        /// designer shows its layout grid.
        /// </summary>
        public bool DrawGrid { get; set; } = true;

        /// <summary>The toolbox item to place on the next click (its name), or Nothing for the pointer.</summary>
        public object ToolBoxItem
        {
            get { return _toolBoxItem; }
            // Setting it only raises ToolboxItemChanged; a click in this stub selects a control or
            // section and never places the chosen item, while the ActiveReports designer adds that
            // control where the user draws it.
            set { _toolBoxItem = value; ToolboxItemChanged?.Invoke(this, EventArgs.Empty); }
        }
        private object _toolBoxItem;

        public event EventHandler SelectionChanged;
        public event LayoutChangedEventHandler LayoutChanged;
        public event EventHandler StatusChanged;
        public event EventHandler ToolboxItemChanged;
        public event ContextMenuOpenEventHandler ContextMenuOpen;

        internal void OnSelectionChanged()
        {
            Invalidate();
            SelectionChanged?.Invoke(this, EventArgs.Empty);
            StatusChanged?.Invoke(this, EventArgs.Empty);
        }

        private void OnLayoutChanged(LayoutChangeType t)
        {
            UpdateScrollSize();
            Invalidate();
            LayoutChanged?.Invoke(this, new LayoutChangedArgs(t));
        }

        private float Dpi { get { using (var g = CreateGraphics()) return g.DpiX; } }

        /// <summary>The pixel band (in client coordinates, scroll included) where a section's controls are drawn.</summary>
        private Rectangle SectionArea(Section s)
        {
            float dpi = Dpi;
            int y = AutoScrollPosition.Y;
            foreach (Section sec in _report.Sections)
            {
                y += BarHeight;
                int h = (int)Math.Ceiling(sec.Height * dpi);
                if (sec == s) return new Rectangle(8 + AutoScrollPosition.X, y, (int)Math.Ceiling(_report.PrintWidth * dpi), h);
                y += h;
            }
            return Rectangle.Empty;
        }

        /// <summary>A screen point in pixels from the top-left corner of the section.</summary>
        public Point PointToSection(Section section, Point screenPoint)
        {
            var client = PointToClient(screenPoint);
            var area = SectionArea(section);
            return new Point(client.X - area.X, client.Y - area.Y);
        }

        private void UpdateScrollSize()
        {
            if (_report == null) return;
            float dpi = Dpi, h = 0;
            foreach (Section s in _report.Sections) h += BarHeight + s.Height * dpi;
            AutoScrollMinSize = new Size((int)(_report.PrintWidth * dpi) + 16, (int)h + 8);
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            if (_report == null) return;
            var g = e.Graphics;
            float dpi = g.DpiX;
            var styles = new StyleContext { Report = _report };
            foreach (Section s in _report.Sections)
            {
                var area = SectionArea(s);
                var bar = new Rectangle(area.X, area.Y - BarHeight, area.Width, BarHeight);
                g.FillRectangle(SystemBrushes.Control, bar);
                g.DrawRectangle(SystemPens.ControlDark, bar);
                TextRenderer.DrawText(g, s.Name, Font, bar, SystemColors.ControlText, TextFormatFlags.VerticalCenter | TextFormatFlags.Left);
                g.FillRectangle(Brushes.White, area);
                // The controls draw themselves as they would on a page.
                var page = new Page(s.Height, _report.PrintWidth);
                foreach (ARControl c in s.Controls) if (c.Visible) c.Render(page, 0f, 0f, styles);
                var state = g.Save();
                g.SetClip(area);
                g.TranslateTransform(area.X, area.Y);
                page.Draw(g, dpi);
                g.Restore(state);
                foreach (ARControl c in s.Controls)
                {
                    var r = new Rectangle(area.X + (int)(c.Left * dpi), area.Y + (int)(c.Top * dpi), Math.Max(1, (int)(c.Width * dpi)), Math.Max(1, (int)(c.Height * dpi)));
                    bool selected = false;
                    foreach (var o in Selection) if (o == c) selected = true;
                    using (var p = new Pen(selected ? Color.Blue : Color.LightGray) { DashStyle = selected ? System.Drawing.Drawing2D.DashStyle.Solid : System.Drawing.Drawing2D.DashStyle.Dot })
                        g.DrawRectangle(p, r);
                }
            }
        }

        /// <summary>
        /// A click only picks the topmost control under the pointer (the last in the section's
        /// list), else the section; this stub has no dragging, so controls cannot be moved or
        /// resized with the mouse as they can in the ActiveReports designer, and ControlMove or
        /// ControlSize changes are never raised.
        /// </summary>
        protected override void OnMouseDown(MouseEventArgs e)
        {
            Focus();
            if (_report != null)
            {
                float dpi = Dpi;
                object hit = null;
                foreach (Section s in _report.Sections)
                {
                    var area = SectionArea(s);
                    if (!area.Contains(e.Location)) continue;
                    var pt = new PointF((e.X - area.X) / dpi, (e.Y - area.Y) / dpi);
                    hit = s;
                    for (int i = s.Controls.Count - 1; i >= 0; i--)
                        if (s.Controls[i].GetBounds().Contains(pt)) { hit = s.Controls[i]; break; }
                }
                if (e.Button == MouseButtons.Right)
                {
                    var args = new ContextMenuOpenArgs(e.Location);
                    ContextMenuOpen?.Invoke(this, args);
                    if (!args.Cancel && ContextMenu != null) ContextMenu.Show(this, e.Location);
                }
                else if (!LockControls || !(hit is ARControl)) Selection.Select(hit);
                else Selection.Select(hit);
            }
            base.OnMouseDown(e);
        }

        private IEnumerable<StyledControl> SelectedText()
        {
            foreach (var o in Selection) if (o is StyledControl t) yield return t;
        }

        private IEnumerable<ARControl> SelectedControls()
        {
            foreach (var o in Selection) if (o is ARControl c) yield return c;
        }

        private ARControl FirstSelected()
        {
            foreach (var c in SelectedControls()) return c;
            return null;
        }

        public bool QueryActionEnabled(DesignerAction action)
        {
            switch (action)
            {
                case DesignerAction.OpenReport: case DesignerAction.SaveReport: case DesignerAction.PageSetup: case DesignerAction.ViewGrid:
                    return true;
                case DesignerAction.Bold: case DesignerAction.Italic: case DesignerAction.Underline:
                case DesignerAction.ToggleBold: case DesignerAction.ToggleItalic: case DesignerAction.ToggleUnderline:
                case DesignerAction.AlignLeft: case DesignerAction.AlignCenter: case DesignerAction.AlignRight: case DesignerAction.AlignJustify:
                    foreach (var t in SelectedText()) return true;
                    return false;
                case DesignerAction.BringToFront: case DesignerAction.SendToBack:
                    return FirstSelected() != null && !LockControls;
                case DesignerAction.MakeSameWidth: case DesignerAction.MakeSameHeight: case DesignerAction.MakeSameSize:
                case DesignerAction.AlignTop: case DesignerAction.AlignMiddle: case DesignerAction.AlignBottom:
                    return Selection.Count > 1 && !LockControls;
                // Every action not listed above, such as CenterHorizontally, the spacing actions,
                // EditScript or ReorderGroups, reports disabled here and ExecuteAction returns
                // without a change, while the ActiveReports designer carries them out.
                default:
                    return false;
            }
        }

        public bool QueryActionChecked(DesignerAction action)
        {
            foreach (var t in SelectedText())
            {
                var f = t.Font;
                switch (action)
                {
                    case DesignerAction.Bold: case DesignerAction.ToggleBold: return f.Bold;
                    case DesignerAction.Italic: case DesignerAction.ToggleItalic: return f.Italic;
                    case DesignerAction.Underline: case DesignerAction.ToggleUnderline: return f.Underline;
                    case DesignerAction.AlignLeft: return t.Alignment == TextAlignment.Left;
                    case DesignerAction.AlignCenter: return t.Alignment == TextAlignment.Center;
                    case DesignerAction.AlignRight: return t.Alignment == TextAlignment.Right;
                    case DesignerAction.AlignJustify: return t.Alignment == TextAlignment.Justify;
                }
                return false;
            }
            return false;
        }

        public void ExecuteAction(DesignerAction action)
        {
            switch (action)
            {
                case DesignerAction.OpenReport:
                    using (var dlg = new OpenFileDialog { Filter = "Report layout (*.rpx;*.xml)|*.rpx;*.xml|All files|*.*" })
                        if (dlg.ShowDialog(this) == DialogResult.OK) { _report.LoadLayout(dlg.FileName); Report = _report; }
                    return;
                case DesignerAction.SaveReport:
                    using (var dlg = new SaveFileDialog { Filter = "Report layout (*.rpx)|*.rpx|All files|*.*" })
                        if (dlg.ShowDialog(this) == DialogResult.OK) _report.SaveLayout(dlg.FileName);
                    return;
                case DesignerAction.PageSetup:
                    PageSetup();
                    break;
                case DesignerAction.Bold: case DesignerAction.ToggleBold: ToggleFont(FontStyle.Bold); break;
                case DesignerAction.Italic: case DesignerAction.ToggleItalic: ToggleFont(FontStyle.Italic); break;
                case DesignerAction.Underline: case DesignerAction.ToggleUnderline: ToggleFont(FontStyle.Underline); break;
                case DesignerAction.AlignLeft: foreach (var t in SelectedText()) t.Alignment = TextAlignment.Left; break;
                case DesignerAction.AlignCenter: foreach (var t in SelectedText()) t.Alignment = TextAlignment.Center; break;
                case DesignerAction.AlignRight: foreach (var t in SelectedText()) t.Alignment = TextAlignment.Right; break;
                case DesignerAction.AlignJustify: foreach (var t in SelectedText()) t.Alignment = TextAlignment.Justify; break;
                case DesignerAction.BringToFront: foreach (var c in SelectedControls()) c.BringToFront(); break;
                case DesignerAction.SendToBack: foreach (var c in SelectedControls()) c.SendToBack(); break;
                case DesignerAction.MakeSameWidth: case DesignerAction.MakeSameHeight: case DesignerAction.MakeSameSize:
                case DesignerAction.AlignTop: case DesignerAction.AlignMiddle: case DesignerAction.AlignBottom:
                    {
                        if (LockControls) return;
                        var first = FirstSelected();
                        if (first == null) return;
                        foreach (var c in SelectedControls())
                        {
                            if (action == DesignerAction.MakeSameWidth || action == DesignerAction.MakeSameSize) c.Width = first.Width;
                            if (action == DesignerAction.MakeSameHeight || action == DesignerAction.MakeSameSize) c.Height = first.Height;
                            if (action == DesignerAction.AlignTop) c.Top = first.Top;
                            if (action == DesignerAction.AlignMiddle) c.Top = first.Top + (first.Height - c.Height) / 2;
                            if (action == DesignerAction.AlignBottom) c.Top = first.Top + first.Height - c.Height;
                        }
                        break;
                    }
                default:
                    return;
            }
            OnLayoutChanged(LayoutChangeType.Default);
            StatusChanged?.Invoke(this, EventArgs.Empty);
        }

        private void ToggleFont(FontStyle flag)
        {
            foreach (var t in SelectedText())
            {
                var f = t.Font;
                t.Font = new Font(f.FontFamily, f.SizeInPoints, f.Style ^ flag, GraphicsUnit.Point);
            }
        }

        private void PageSetup()
        {
            var ps = _report.PageSettings;
            var sys = new System.Drawing.Printing.PageSettings
            {
                Landscape = ps.Orientation == PageOrientation.Landscape,
                Margins = new System.Drawing.Printing.Margins((int)(ps.Margins.Left * 100), (int)(ps.Margins.Right * 100), (int)(ps.Margins.Top * 100), (int)(ps.Margins.Bottom * 100)),
            };
            using (var dlg = new PageSetupDialog { PageSettings = sys, EnableMetric = false })
            {
                if (dlg.ShowDialog(this) != DialogResult.OK) return;
                ps.Orientation = sys.Landscape ? PageOrientation.Landscape : PageOrientation.Portrait;
                ps.Margins.Left = sys.Margins.Left / 100f; ps.Margins.Right = sys.Margins.Right / 100f;
                ps.Margins.Top = sys.Margins.Top / 100f; ps.Margins.Bottom = sys.Margins.Bottom / 100f;
            }
        }
    }
}

namespace GrapeCity.ActiveReports.Design.ReportExplorer
{
    /// <summary>A tree of the designer's report: its sections and their controls; choosing one selects it.</summary>
    public class ReportExplorer : UserControl
    {
        private readonly TreeView _tree = new TreeView { Dock = DockStyle.Fill, HideSelection = false };
        private Designer _designer;

        public ReportExplorer()
        {
            Controls.Add(_tree);
            _tree.AfterSelect += (s, e) => { if (_designer != null && e.Action != TreeViewAction.Unknown) _designer.Selection.Select(e.Node.Tag); };
        }

        public Designer ReportDesigner
        {
            get { return _designer; }
            set
            {
                if (_designer != null) _designer.LayoutChanged -= OnLayout;
                _designer = value;
                if (_designer != null) _designer.LayoutChanged += OnLayout;
                Fill();
            }
        }

        private void OnLayout(object sender, LayoutChangedArgs e) { Fill(); }

        private void Fill()
        {
            _tree.BeginUpdate();
            _tree.Nodes.Clear();
            var report = _designer?.Report;
            if (report != null)
            {
                // Only sections and their controls are listed, while the ActiveReports report
                // explorer also shows the report's fields and parameters.
                var root = _tree.Nodes.Add("Report");
                foreach (Section s in report.Sections)
                {
                    var sn = root.Nodes.Add(s.Name);
                    sn.Tag = s;
                    foreach (ARControl c in s.Controls) sn.Nodes.Add(c.Name).Tag = c;
                }
                root.Expand();
            }
            _tree.EndUpdate();
        }
    }
}
