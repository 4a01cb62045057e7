/*
 * A check box that can draw a one-pixel line along its bottom edge after normal painting, in a
 * chosen color that starts as white.
 */
using System.Windows.Forms;
using System.Drawing;

namespace Jalvanor.NBM_TS
{
    public class CheckBoxWithBorders : CheckBox
    {
        private Color m_BorderBottomColor = Color.White;
        public Color BorderBottomLineColor { get { return m_BorderBottomColor; } set { m_BorderBottomColor = value; } }
        bool m_fBorderBottom;
        public bool BorderBottom { get { return m_fBorderBottom; } set { m_fBorderBottom = value; } }
        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            // The line is drawn after base painting so it sits on top; Height - 1 is the last
            // visible pixel row.
            if(m_fBorderBottom)
            {
                Pen pen = new Pen(m_BorderBottomColor);
                e.Graphics.DrawLine(pen, 0, Height - 1, Width, Height - 1);
                pen.Dispose();
            }
        }
    }
}
