// Stand-in for GrapeCity ActiveReports' Windows Forms viewer (GrapeCity.ActiveReports.Viewer.Win.Viewer):
// shows the pages of a SectionDocument one at a time with a toolbar (print, previous, next, zoom).
// Written from the callers in 021_Report.
using System;
using System.Drawing;
using System.Windows.Forms;
using GrapeCity.ActiveReports.Document;

namespace GrapeCity.Viewer.Common.Model
{
    /// <summary>
    /// Imitates the Windows Forms viewer. It draws one page at a time at 96 dpi times a zoom that
    /// the toolbar changes by a factor of 1.25 and keeps between 0.25 and 4. CurrentPage is clamped
    /// to the pages of the document. The stub stores ViewType, PreviewPages and the multipage
    /// column and row counts without reading them, so it always shows a single page, where the
    /// library can lay out continuous and multipage views. The sidebar and table of contents are
    /// created hidden.
    /// </summary>
    public enum ViewType { Normal = 0, Continuous = 1, Multipage = 2 }
}

namespace GrapeCity.ActiveReports.Viewer.Win
{
    public class Viewer : UserControl
    {
        private SectionDocument _document;
        private int _currentPage;
        private float _zoom = 1f;
        private readonly Panel _scroller;
        private readonly PageCanvas _canvas;
        private readonly ToolStripLabel _pageLabel;

        public Viewer()
        {
            Toolbar = new ViewerToolbar();
            Sidebar = new ViewerSidebar { Visible = false, Dock = DockStyle.Left };
            TableOfContents = new Panel { Visible = false };
            ReportViewer = new ReportViewerSettings(this);
            _canvas = new PageCanvas(this);
            _scroller = new Panel { Dock = DockStyle.Fill, AutoScroll = true, BackColor = SystemColors.AppWorkspace };
            _scroller.Controls.Add(_canvas);
            _scroller.Resize += (s, e) => PlaceCanvas();
            var ts = Toolbar.ToolStrip;
            ts.Items.Add(new ToolStripButton("Print", null, (s, e) => Print(true, true)) { Name = "Print" });
            ts.Items.Add(new ToolStripSeparator());
            ts.Items.Add(new ToolStripButton("<", null, (s, e) => CurrentPage = CurrentPage - 1) { Name = "PreviousPage", ToolTipText = "Previous page" });
            _pageLabel = new ToolStripLabel("0 / 0");
            ts.Items.Add(_pageLabel);
            ts.Items.Add(new ToolStripButton(">", null, (s, e) => CurrentPage = CurrentPage + 1) { Name = "NextPage", ToolTipText = "Next page" });
            ts.Items.Add(new ToolStripSeparator());
            ts.Items.Add(new ToolStripButton("-", null, (s, e) => Zoom(_zoom / 1.25f)) { Name = "ZoomOut", ToolTipText = "Zoom out" });
            ts.Items.Add(new ToolStripButton("+", null, (s, e) => Zoom(_zoom * 1.25f)) { Name = "ZoomIn", ToolTipText = "Zoom in" });
            Controls.Add(_scroller);
            Controls.Add(Sidebar);
            Controls.Add(ts);
        }

        public ViewerToolbar Toolbar { get; }
        public ViewerSidebar Sidebar { get; }
        public Panel TableOfContents { get; }
        public ReportViewerSettings ReportViewer { get; }
        public int PreviewPages { get; set; }

        public SectionDocument Document
        {
            get { return _document; }
            set
            {
                _document = value;
                _currentPage = 0;
                Refresh();
                PlaceCanvas();
            }
        }

        /// <summary>The page shown, counted from 0.</summary>
        public int CurrentPage
        {
            get { return _currentPage; }
            set
            {
                int count = _document?.Pages.Count ?? 0;
                _currentPage = Math.Max(0, Math.Min(value, count - 1));
                PlaceCanvas();
            }
        }

        public bool Print(bool showPrintDialog, bool showPrintProgressDialog)
        {
            return _document != null && _document.Print(showPrintDialog, showPrintProgressDialog);
        }

        private void Zoom(float z)
        {
            _zoom = Math.Max(0.25f, Math.Min(4f, z));
            PlaceCanvas();
        }

        internal Document.Section.Page Shown
        {
            get { return _document != null && _currentPage < _document.Pages.Count ? _document.Pages[_currentPage] : null; }
        }

        internal float Dpi { get { return 96f * _zoom; } }

        private void PlaceCanvas()
        {
            int count = _document?.Pages.Count ?? 0;
            _pageLabel.Text = count == 0 ? "0 / 0" : (_currentPage + 1) + " / " + count;
            var p = Shown;
            var size = p == null ? Size.Empty : new Size((int)(p.Width * Dpi), (int)(p.Height * Dpi));
            _canvas.Size = size;
            _canvas.Location = new Point(Math.Max(8, (_scroller.ClientSize.Width - size.Width) / 2) + _scroller.AutoScrollPosition.X, 8 + _scroller.AutoScrollPosition.Y);
            _canvas.Invalidate();
        }

        private class PageCanvas : Control
        {
            private readonly Viewer _viewer;
            public PageCanvas(Viewer v) { _viewer = v; DoubleBuffered = true; BackColor = Color.White; }

            protected override void OnPaint(PaintEventArgs e)
            {
                base.OnPaint(e);
                var p = _viewer.Shown;
                if (p != null) p.Draw(e.Graphics, _viewer.Dpi);
            }
        }
    }

    public class ViewerToolbar
    {
        public ToolStrip ToolStrip { get; } = new ToolStrip { Dock = DockStyle.Top, GripStyle = ToolStripGripStyle.Hidden };
        public Font Font { get { return ToolStrip.Font; } set { ToolStrip.Font = value; } }
    }

    /// <summary>The side panes (parameters, search, thumbnails, contents); kept hidden.</summary>
    public class ViewerSidebar : Panel
    {
        public Panel ParametersPanel { get; } = new Panel();
        public Panel SearchPanel { get; } = new Panel();
        public Panel ThumbnailsPanel { get; } = new Panel();
        public Panel TocPanel { get; } = new Panel();
    }

    public class ReportViewerSettings
    {
        private readonly Viewer _viewer;
        internal ReportViewerSettings(Viewer v) { _viewer = v; }
        public int CurrentPage { get { return _viewer.CurrentPage; } set { _viewer.CurrentPage = value; } }
        public int MultiplePageCols { get; set; } = 1;
        public int MultiplePageRows { get; set; } = 1;
        public GrapeCity.Viewer.Common.Model.ViewType ViewType { get; set; }
    }
}
