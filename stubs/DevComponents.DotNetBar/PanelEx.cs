// Stand-in for the commercial DevComponents DotNetBar control library, written only with the members this project calls.
// A panel painted with its Style: back colour (gradient from BackColor1 to BackColor2) and border.
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;

namespace DevComponents.DotNetBar
{
    public class PanelEx : Panel
    {
        public PanelEx()
        {
            SetStyle(ControlStyles.SupportsTransparentBackColor | ControlStyles.ResizeRedraw, true);
        }

        public Color CanvasColor { get; set; }
        public ColorScheme ColorScheme { get; } = new ColorScheme();
        public eDotNetBarStyle ColorSchemeStyle { get; set; }
        public ItemStyle Style { get; } = new ItemStyle();

        protected override void OnPaintBackground(PaintEventArgs e)
        {
            base.OnPaintBackground(e);
            Rectangle rect = ClientRectangle;
            if (rect.Width <= 0 || rect.Height <= 0) return;
            Color color1 = Style.BackColor1.Color;
            Color color2 = Style.BackColor2.Color.IsEmpty ? color1 : Style.BackColor2.Color;
            if (!color1.IsEmpty)
            {
                using (Brush brush = new LinearGradientBrush(rect, color1, color2, Style.GradientAngle))
                { e.Graphics.FillRectangle(brush, rect); }
            }
            if (Style.Border != eBorderType.None)
            {
                Color border = Style.BorderColor.Color.IsEmpty ? SystemColors.ControlDark : Style.BorderColor.Color;
                ControlPaint.DrawBorder(e.Graphics, rect,
                    border, Side(eBorderSide.Left), ButtonBorderStyle.Solid, border, Side(eBorderSide.Top), ButtonBorderStyle.Solid,
                    border, Side(eBorderSide.Right), ButtonBorderStyle.Solid, border, Side(eBorderSide.Bottom), ButtonBorderStyle.Solid);
            }
        }

        private int Side(eBorderSide side)
        {
            return (Style.BorderSide & side) != 0 ? 1 : 0;
        }
    }
}
