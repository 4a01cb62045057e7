/*
 * A Panel that can draw a one-pixel line along its bottom and right edges over the normal
 * painting. Each line has its own color, and a padding shortens the right line at both ends. All
 * options default to off, white or zero.
 */
using System.Drawing;
using System.Windows.Forms;

namespace Jalvanor.NBM_TS
{
  public class PanelWithBorders : Panel
  {
    #region Members

    Color m_BorderBottomColor = Color.White;
    Color m_BorderRightColor = Color.White;
    bool m_fBorderBottom = false;
    bool m_fBorderRight = false;
    int m_nBorderRightPadding = 0;

    #endregion

    #region Properties

    public Color BorderBottomLineColor
    {
      get { return m_BorderBottomColor; }
      set { m_BorderBottomColor = value; }
    }

    public bool BorderBottom
    {
      get { return m_fBorderBottom; }
      set { m_fBorderBottom = value; }
    }

    /// <summary>
    /// Pixels left free at both the top and the bottom of the right border line.
    /// </summary>
    public int BorderRightPadding
    {
      get { return m_nBorderRightPadding; }
      set { m_nBorderRightPadding = value; }
    }

    public Color BorderRightLineColor
    {
      get { return m_BorderRightColor; }
      set { m_BorderRightColor = value; }
    }

    public bool BorderRight
    {
      get { return m_fBorderRight; }
      set { m_fBorderRight = value; }
    }

    #endregion


    protected override void OnPaint( PaintEventArgs e )
    {
      // Base painting comes first so the lines are drawn over the panel's background.
      base.OnPaint( e );

      if (m_fBorderBottom == true)
      {
        Pen BorderPen = new Pen( m_BorderBottomColor );
        // Height - 1 is the last visible row, so the line sits inside the panel. A new pen is made
        // per paint and disposed after use.
        e.Graphics.DrawLine( BorderPen, 0, Height - 1, Width, Height - 1 );
        BorderPen.Dispose();
      }

      if ( m_fBorderRight == true )
      {
        Pen BorderPen = new Pen( m_BorderRightColor );
        // With Height 100 and padding 5, the line runs from y = 5 to y = 95.
        e.Graphics.DrawLine( BorderPen, Width - 1, m_nBorderRightPadding, Width - 1, Height - m_nBorderRightPadding );
        BorderPen.Dispose();
      }
    }
  }
}
