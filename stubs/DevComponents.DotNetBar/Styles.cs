// Stand-in for the commercial DevComponents DotNetBar control library, written only with the members this project calls.
// Colour settings are kept; PanelEx paints with its ItemStyle, the rest is not drawn.
using System.Drawing;

namespace DevComponents.DotNetBar
{
    public class ColorScheme
    {
        public int DockSiteBackColorGradientAngle { get; set; }
        public Color ItemHotBackground { get; set; } = Color.FromArgb(255, 213, 140);
        public Color ItemDesignTimeBorder { get; set; }
        public Color TabBackground { get; set; }
        public Color TabBackground2 { get; set; }
        public Color TabItemBackground2 { get; set; }
        public Color TabItemHotBackground { get; set; }
        public Color TabItemHotBackground2 { get; set; }
        public Color TabItemSelectedBackground { get; set; }
        public Color TabItemSelectedBackground2 { get; set; }
        public Color TabPanelBackground { get; set; }
        public Color TabPanelBackground2 { get; set; }
    }

    public class ColorEx
    {
        public Color Color { get; set; }
        public eColorSchemePart ColorSchemePart { get; set; }
    }

    public class ItemStyle
    {
        public StringAlignment Alignment { get; set; }
        public ColorEx BackColor1 { get; } = new ColorEx();
        public ColorEx BackColor2 { get; } = new ColorEx();
        public ColorEx BorderColor { get; } = new ColorEx();
        public ColorEx ForeColor { get; } = new ColorEx();
        public eBorderType Border { get; set; }
        public eBorderSide BorderSide { get; set; } = eBorderSide.All;
        public int GradientAngle { get; set; }
    }
}
