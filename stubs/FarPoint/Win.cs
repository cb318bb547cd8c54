// Stand-in for FarPoint Spread for Windows Forms: the FarPoint.Win namespace (borders, pictures, visual style and editor settings).
using System.Drawing;

namespace FarPoint.Win
{
    public enum VisualStyles { Auto, On, Off, True, False }
    public enum BevelBorderType { Lowered, Raised }
    public enum ComplexBorderSideStyle { None, ThinLine, MediumLine, ThickLine, MediumDashDotDot }
    public enum HorizontalAlignment { Left, Center, Right }
    public enum ButtonTextAlign { TextBottomPictTop, TextTopPictBottom, Left, Right }

    /// <summary>A border drawn around a cell.</summary>
    public interface IBorder
    {
        void Paint(Graphics g, Rectangle r);
    }

    public class EmptyBorder : IBorder
    {
        public void Paint(Graphics g, Rectangle r) { }
    }

    public class LineBorder : IBorder
    {
        public Color Color { get; set; }
        public int Thickness { get; set; }
        public bool Left { get; set; } = true;
        public bool Top { get; set; } = true;
        public bool Right { get; set; } = true;
        public bool Bottom { get; set; } = true;
        public LineBorder(Color color) : this(color, 1) { }
        public LineBorder(Color color, int thickness) { Color = color; Thickness = thickness; }
        public LineBorder(Color color, int thickness, bool left, bool top, bool right, bool bottom) : this(color, thickness)
        {
            Left = left; Top = top; Right = right; Bottom = bottom;
        }
        public virtual void Paint(Graphics g, Rectangle r)
        {
            using (var p = new Pen(Color, Thickness))
            {
                int h = Thickness / 2;
                if (Left) g.DrawLine(p, r.Left + h, r.Top, r.Left + h, r.Bottom - 1);
                if (Top) g.DrawLine(p, r.Left, r.Top + h, r.Right - 1, r.Top + h);
                if (Right) g.DrawLine(p, r.Right - 1 - h, r.Top, r.Right - 1 - h, r.Bottom - 1);
                if (Bottom) g.DrawLine(p, r.Left, r.Bottom - 1 - h, r.Right - 1, r.Bottom - 1 - h);
            }
        }
    }

    /// <summary>
    /// Paints square corners exactly as LineBorder does, while Spread's RoundedLineBorder rounds
    /// them.
    /// </summary>
    public class RoundedLineBorder : LineBorder
    {
        public RoundedLineBorder(Color color) : base(color) { }
    }

    public class BevelBorder : IBorder
    {
        public BevelBorderType Type { get; set; }
        public Color HighlightColor { get; set; }
        public Color ShadowColor { get; set; }
        public int Thickness { get; set; }
        public BevelBorder(BevelBorderType type) : this(type, SystemColors.ControlLightLight, SystemColors.ControlDark, 1, true, true, true, true) { }
        /// <summary>
        /// The four side flags are ignored and Paint draws every side one pixel wide whatever
        /// Thickness holds, while Spread's bevel border draws only the chosen sides at the given
        /// thickness.
        /// </summary>
        public BevelBorder(BevelBorderType type, Color highlight, Color shadow, int thickness, bool left, bool top, bool right, bool bottom)
        {
            Type = type; HighlightColor = highlight; ShadowColor = shadow; Thickness = thickness;
        }
        public void Paint(Graphics g, Rectangle r)
        {
            Color tl = Type == BevelBorderType.Raised ? HighlightColor : ShadowColor;
            Color br = Type == BevelBorderType.Raised ? ShadowColor : HighlightColor;
            using (var p1 = new Pen(tl)) using (var p2 = new Pen(br))
            {
                g.DrawLine(p1, r.Left, r.Top, r.Right - 1, r.Top);
                g.DrawLine(p1, r.Left, r.Top, r.Left, r.Bottom - 1);
                g.DrawLine(p2, r.Right - 1, r.Top, r.Right - 1, r.Bottom - 1);
                g.DrawLine(p2, r.Left, r.Bottom - 1, r.Right - 1, r.Bottom - 1);
            }
        }
    }

    public class CompoundBorder : IBorder
    {
        public IBorder Outer { get; }
        public IBorder Inner { get; }
        public CompoundBorder(IBorder outer, IBorder inner) { Outer = outer; Inner = inner; }
        public void Paint(Graphics g, Rectangle r)
        {
            Outer?.Paint(g, r);
            var i = r; i.Inflate(-1, -1);
            Inner?.Paint(g, i);
        }
    }

    public class ComplexBorderSide
    {
        public ComplexBorderSideStyle Style { get; set; }
        public Color Color { get; set; }
        public ComplexBorderSide(ComplexBorderSideStyle style) : this(style, Color.Black) { }
        public ComplexBorderSide(Color color) : this(ComplexBorderSideStyle.ThinLine, color) { }
        public ComplexBorderSide(ComplexBorderSideStyle style, Color color) { Style = style; Color = color; }
        internal void Draw(Graphics g, int x1, int y1, int x2, int y2)
        {
            if (Style == ComplexBorderSideStyle.None) return;
            int w = Style == ComplexBorderSideStyle.ThickLine ? 3 : Style == ComplexBorderSideStyle.ThinLine ? 1 : 2;
            using (var p = new Pen(Color, w))
            {
                if (Style == ComplexBorderSideStyle.MediumDashDotDot) p.DashStyle = System.Drawing.Drawing2D.DashStyle.DashDotDot;
                g.DrawLine(p, x1, y1, x2, y2);
            }
        }
    }

    public class ComplexBorder : IBorder
    {
        public ComplexBorderSide Left { get; set; }
        public ComplexBorderSide Top { get; set; }
        public ComplexBorderSide Right { get; set; }
        public ComplexBorderSide Bottom { get; set; }
        public ComplexBorder(ComplexBorderSide side) : this(side, side, side, side) { }
        public ComplexBorder(ComplexBorderSide left, ComplexBorderSide top, ComplexBorderSide right, ComplexBorderSide bottom)
        {
            Left = left; Top = top; Right = right; Bottom = bottom;
        }
        /// <summary>
        /// insideH, insideV and the diagonal flags are dropped, so only the four outer sides are
        /// ever drawn, while Spread's ComplexBorder keeps them and draws inside and diagonal lines.
        /// </summary>
        public ComplexBorder(ComplexBorderSide left, ComplexBorderSide top, ComplexBorderSide right, ComplexBorderSide bottom, ComplexBorderSide insideH, ComplexBorderSide insideV)
            : this(left, top, right, bottom) { }
        public ComplexBorder(ComplexBorderSide left, ComplexBorderSide top, ComplexBorderSide right, ComplexBorderSide bottom, ComplexBorderSide insideH, ComplexBorderSide insideV, bool diagUp, bool diagDown)
            : this(left, top, right, bottom) { }
        public void Paint(Graphics g, Rectangle r)
        {
            Left?.Draw(g, r.Left, r.Top, r.Left, r.Bottom - 1);
            Top?.Draw(g, r.Left, r.Top, r.Right - 1, r.Top);
            Right?.Draw(g, r.Right - 1, r.Top, r.Right - 1, r.Bottom - 1);
            Bottom?.Draw(g, r.Left, r.Bottom - 1, r.Right - 1, r.Bottom - 1);
        }
    }

    /// <summary>An image shown on a button or cell.</summary>
    public class Picture
    {
        public Image Image { get; set; }
        public HorizontalAlignment AlignHorz { get; set; } = HorizontalAlignment.Left;
        public Picture() { }
        public Picture(Image image) { Image = image; }
    }
}

namespace FarPoint.Win.SuperEdit
{
    public enum AcceptsArrowKeys
    {
        None, AllArrows, Both, Horizontal, Disabled, Never, Enhanced, ArrowsExitEditor, AcceptOnlyIfNotDirty,
        EditModeOnly, ReadOnly, Editing, NoFloatingEditor, AsInputMode, Standard, Reverse, AsInput
    }
}
