// Stand-in for Crownwood DotNetMagic's shared enums (Crownwood.DotNetMagic.Common): visual and button
// styles and layout direction. Written from the callers in 021_Report.
namespace Crownwood.DotNetMagic.Common
{
    public enum VisualStyle { Plain = 0, IDE2005 = 1, Office2003 = 2 }
    public enum ButtonStyle { Standard = 0, Style3DXP = 1 }
    public enum LayoutDirection { Horizontal = 0, Vertical = 1 }
}
