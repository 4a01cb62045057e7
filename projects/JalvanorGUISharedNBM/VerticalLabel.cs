/*
 * Draws a label's text turned on its side, reading from bottom to top, with TextAlign mapped onto
 * the rotated layout. OnPaint builds a vertical StringFormat and picks an alignment along the text
 * and an offset across the label. It then flips the graphics by 180 degrees and draws the text
 * into the client rectangle.
 */
using System.Drawing;
using System.Windows.Forms;

namespace Jalvanor.NBM_TS
{
    public class VerticalLabel: Label 
    {
        public VerticalLabel()
        {
        }

        protected override void OnPaint(PaintEventArgs e)
        {
             Graphics gf = e.Graphics;

            RectangleF rectf = (RectangleF)ClientRectangle;

            SizeF size = gf.MeasureString(Text, this.Font);
            // Line height of the text laid out horizontally; once rotated, this is the width the
            // text column takes across the label.
            float height = size.Height;

            StringFormat drawformat = new StringFormat();
            drawformat.Trimming = StringTrimming.None;

            drawformat.FormatFlags = StringFormatFlags.DirectionVertical;

            float yPos = 0;

            // Top cases use Far and bottom cases Near because the flip moves the vertical text's
            // far end to the top. Example with width 30 and height 13: Left gives offset 17,
            // Center 8.5 and Right 0.
            switch (TextAlign)
            {
                case ContentAlignment.TopLeft:
                    drawformat.Alignment = StringAlignment.Far;
                    yPos = rectf.Width - height;
                    break;
                case ContentAlignment.TopCenter:
                    drawformat.Alignment = StringAlignment.Far;
                    yPos = (rectf.Width - height)/2;
                    break;
                case ContentAlignment.TopRight:
                    drawformat.Alignment = StringAlignment.Far;
                    yPos = 0;
                    break;
                case ContentAlignment.MiddleLeft:
                    drawformat.Alignment = StringAlignment.Center;
                    yPos = rectf.Width - height;
                    break;
                case ContentAlignment.MiddleCenter:
                    drawformat.Alignment = StringAlignment.Center;
                    yPos = (rectf.Width - height)/2;
                    break;
                case ContentAlignment.MiddleRight:
                    drawformat.Alignment = StringAlignment.Center;
                    yPos = 0;
                    break;
                case ContentAlignment.BottomLeft:
                    drawformat.Alignment = StringAlignment.Near;
                    yPos = rectf.Width - height;
                    break;
                case ContentAlignment.BottomCenter:
                    drawformat.Alignment = StringAlignment.Near;
                    yPos = (rectf.Width - height)/2;
                    break;
                case ContentAlignment.BottomRight:
                    drawformat.Alignment = StringAlignment.Near;
                    yPos = 0;
                    break;
            }

            Brush bsh = new SolidBrush(ForeColor);

            System.Drawing.Drawing2D.Matrix mOld = gf.Transform;

            // Rotating by 180 and translating by minus the width and height maps the client
            // rectangle onto itself upside down. This turns the downward text that
            // DirectionVertical writes so that it reads upward.
            gf.RotateTransform(180);
            gf.TranslateTransform(-rectf.Width, -rectf.Height);

            gf.TranslateTransform(yPos, 0);

            gf.DrawString(Text, this.Font, bsh, rectf, drawformat);
            // Restoring the saved transform keeps the rotation from affecting later drawing on the
            // same Graphics.
            gf.Transform = mOld;
            mOld.Dispose();

            bsh.Dispose();
            drawformat.Dispose();
        }
    }
}
