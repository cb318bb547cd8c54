// Stand-in for ScottPlot.WinForms.FormsPlot (the ScottPlot 5 Windows Forms control), written from the parts' calls.
// It shows the ScottPlot.Plot that the code builds: the real ScottPlot package renders the plot to an image at
// the control's size, and the control paints that image. Refresh renders again.
using System;
using System.Drawing;
using System.IO;
using System.Windows.Forms;

namespace ScottPlot.WinForms
{
    public class FormsPlot : UserControl
    {
        private Bitmap _frame;

        public FormsPlot()
        {
            SetStyle(ControlStyles.AllPaintingInWmPaint | ControlStyles.OptimizedDoubleBuffer | ControlStyles.UserPaint | ControlStyles.ResizeRedraw, true);
            Plot = new Plot();
        }

        /// <summary>The plot shown by this control.</summary>
        public Plot Plot { get; private set; }

        /// <summary>The right-click menu; Nothing leaves the control without one.</summary>
        public IPlotMenu Menu { get; set; }

        /// <summary>Renders the plot again at the control's size and repaints it.</summary>
        public override void Refresh()
        {
            RenderFrame();
            base.Refresh();
        }

        private void RenderFrame()
        {
            int w = Math.Max(1, ClientSize.Width), h = Math.Max(1, ClientSize.Height);
            byte[] png = Plot.GetImage(w, h).GetImageBytes(ScottPlot.ImageFormat.Png);
            var old = _frame;
            using (var ms = new MemoryStream(png)) using (var img = System.Drawing.Image.FromStream(ms)) _frame = new Bitmap(img);
            old?.Dispose();
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            if (_frame == null || _frame.Size != ClientSize) RenderFrame();
            e.Graphics.DrawImageUnscaled(_frame, 0, 0);
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing) { _frame?.Dispose(); _frame = null; }
            base.Dispose(disposing);
        }
    }
}
