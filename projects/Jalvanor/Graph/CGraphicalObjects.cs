/*
 * Defines chart shapes painted into a plot rectangle. Each shape keeps data coordinates in
 * m_aPoints, which IsVisible compares with the visible data range. It also keeps pixel coordinates
 * in m_aCalcPoints, relative to the plot's top-left corner, which the caller fills through
 * CalcPoints and to which Paint adds ClientRect's X and Y. Most shapes use two points, while text
 * and grid lines use one. Text draws with its brush; the other shapes use the pen, and filled
 * shapes create a temporary brush from the pen color.
 */
using System;
using System.Drawing;

namespace Jalvanor.Graph
{
	/// <summary>
	/// Graphical Object with parameter points, meaning each point has X and Y value
	/// </summary>
	public abstract class CGraphicalObject
	{
		/// <summary>
		/// Points defined with X and Y
		/// </summary>
		protected PointF[] m_aPoints;

		/// <summary>
		/// Calculated points defined with X and Y
		/// </summary>
		protected PointF[] m_aCalcPoints;

		/// <summary>
		/// Pen to paint graphical object
		/// </summary>
		protected Pen m_Pen;

		/// <summary>
		/// Brush to paint graphical object
		/// </summary>
		protected Brush m_Brush;

		/// <summary>
		/// Abstract function, use, if this object is visible within x and y values
		/// </summary>
		public abstract bool IsVisible(float XMin, float XMax, float YMin, float YMax);

        /// <summary>
		/// Abstract function, paint graphical object, use ClientRect as RectangleRelative for coordinates of calculated points
		/// </summary>
		public abstract void Paint(Graphics g, ref Rectangle ClientRect);

		/// <summary>
		/// Constructor
		/// </summary>
		public CGraphicalObject()
		{
			// Two entries suit lines, steps, rectangles and the crosshair. One-point shapes
			// replace both arrays in their constructors.
			m_aPoints = new PointF[2];
			m_aCalcPoints = new PointF[2];
		}

		/// <summary>
		/// get Points
		/// </summary>
		public PointF[] Points
		{
			get
			{
				return m_aPoints;
			}
		}

		/// <summary>
		/// get CalcPoints
		/// </summary>
		public PointF[] CalcPoints
		{
			get
			{
				// Returns the object's own array, so writing its elements sets the pixel positions
				// that Paint uses.
				return m_aCalcPoints;
			}
		}

        public Pen Pen
		{
            get
			{
                return m_Pen;
			}
            set
            {
                m_Pen = value;
            }
		}

		public Brush Brush
		{
			set
			{
				// Only CGraphicalObjectText draws with this brush.
				m_Brush = value;
			}
		}
	}

	/// <summary>
	/// Crosshair
	/// </summary>
	class CGraphicalObjectCrosshair : CGraphicalObject
	{
		public CGraphicalObjectCrosshair()
		{
		}

		public override bool IsVisible(float XMin, float XMax, float YMin, float YMax)
		{
			// Always visible, so the crosshair is painted whatever the data range.
			return true;
		}

		public override void Paint(Graphics g, ref Rectangle ClientRect)
		{
			float fXDraw;

			// A vertical line at X equal to the width would fall just right of the plot, so it
			// moves one pixel left: with width 200, X 200 is drawn at 199.
			if (m_aCalcPoints[0].X >= ClientRect.Width)
				fXDraw=m_aCalcPoints[0].X-1;
			else
				fXDraw=m_aCalcPoints[0].X;

			// Both lines span the whole plot and end at Bottom - 1 and Right - 1, the last pixel
			// row and column inside ClientRect.
			g.DrawLine(m_Pen, fXDraw+ClientRect.X, ClientRect.Y, fXDraw + ClientRect.X, ClientRect.Bottom - 1);
			g.DrawLine(m_Pen, ClientRect.X, m_aCalcPoints[0].Y + ClientRect.Y, ClientRect.Right - 1, m_aCalcPoints[0].Y + ClientRect.Y);
		}

	}

	/// <summary>
	/// Rrectangle, filled with pen color
	/// </summary>
	public class CGraphicalObjectFilledRectangle : CGraphicalObject
	{
		private System.Windows.Forms.Padding m_Padding = new System.Windows.Forms.Padding(0);

		public CGraphicalObjectFilledRectangle()
		{
		}

		/// <summary>
		/// The corners are normalized with Min and Max, so the point order does not matter. The
		/// rectangle is visible when it overlaps the range on both axes, touching edges included.
		/// </summary>
		public override bool IsVisible(float XMin, float XMax, float YMin, float YMax)
		{
			// Rectangle is inside the box, if it overlaps the box
			float x1 = Math.Min(m_aPoints[0].X, m_aPoints[1].X);
			float x2 = Math.Max(m_aPoints[0].X, m_aPoints[1].X);
			float y1 = Math.Min(m_aPoints[0].Y, m_aPoints[1].Y);
			float y2 = Math.Max(m_aPoints[0].Y, m_aPoints[1].Y);

			if (x2 < XMin)
				return false;

			if (x1 > XMax)
				return false;

			if (y2 < YMin)
				return false;

			if (y1 > YMax)
				return false;

			return true;
		}

		/// <summary>
		/// Set padding
		/// </summary>
		public System.Windows.Forms.Padding Padding
		{
			set
			{
				m_Padding = value;
			}
		}

		/// <summary>
		/// Paint rectangle
		/// </summary>
		public override void Paint(Graphics g, ref Rectangle ClientRect)
		{
			float fLeft;
			float fWidth;

			// Normalizes the pixel corners so that width and height are never negative, whichever
			// corner comes first.
			if (m_aCalcPoints[0].X <= m_aCalcPoints[1].X)
			{
				fLeft = m_aCalcPoints[0].X;
				fWidth = m_aCalcPoints[1].X - m_aCalcPoints[0].X;
			}
			else
			{
				fLeft = m_aCalcPoints[1].X;
				fWidth = m_aCalcPoints[0].X - m_aCalcPoints[1].X;
			}

			float fTop;
			float fHeight;

			if (m_aCalcPoints[0].Y <= m_aCalcPoints[1].Y)
			{
				fTop = m_aCalcPoints[0].Y;
				fHeight = m_aCalcPoints[1].Y - m_aCalcPoints[0].Y;
			}
			else
			{
				fTop = m_aCalcPoints[1].Y;
				fHeight = m_aCalcPoints[0].Y - m_aCalcPoints[1].Y;
			}

			// Padding
			if (fWidth > m_Padding.Left + m_Padding.Right)
			{
				// Padding is applied only if space remains after it. Width 10 with left 2 and
				// right 3 shifts left by 2 and leaves width 5, while width 5 gives width 0.
				fLeft += m_Padding.Left;
				fWidth -= m_Padding.Left + m_Padding.Right;
			}
			else
				fWidth = 0;		// Less available space than padding, no padding and width=0

			// Padding
			if (fHeight > m_Padding.Top + m_Padding.Bottom)
			{
				fTop += m_Padding.Top;
				fHeight -= m_Padding.Top + m_Padding.Bottom;
			}
			else
				fHeight = 0;	    // Less available space than padding, no padding and height=0

			// Use pen color for brush color, so rectangle will painted with that color
			Brush aBrush = new SolidBrush(m_Pen.Color);
            // The fill color comes from the pen, so Pen must be set; the brush is created for each
            // paint and disposed right after.
            g.FillRectangle(aBrush, fLeft + ClientRect.X, fTop + ClientRect.Y, fWidth, fHeight);
            aBrush.Dispose();
		}

	}

	/// <summary>
	/// Line
	/// </summary>
	public class CGraphicalObjectLine : CGraphicalObject
	{
		/// <summary>
		/// Flag if line will be forced painted even it exceeds the lower boundary 
		/// </summary>
		private bool m_fForceMinPainting = true;

		/// <summary>
		/// With ForceMinPainting on, which is the default, a line lying wholly below YMin still
		/// counts as visible, so Paint can pin it to the bottom edge.
		/// </summary>
		public override bool IsVisible(float XMin, float XMax, float YMin, float YMax)
		{
			// Line is inside the box, if one of its points is inside the box
			float x1=Math.Min(m_aPoints[0].X, m_aPoints[1].X);
			float x2=Math.Max(m_aPoints[0].X, m_aPoints[1].X);
			float y1=Math.Min(m_aPoints[0].Y, m_aPoints[1].Y);
			float y2=Math.Max(m_aPoints[0].Y, m_aPoints[1].Y);

			if(x2<XMin)
				return false;

			if(x1>XMax)
				return false;

			if(!m_fForceMinPainting && y2<YMin)
				return false;

			if(y1>YMax)
				return false;

			return true;
		}

		/// <summary>
		/// get or set m_fForceMinPainting
		/// </summary>
		public bool ForceMinPainting
		{
			get
			{
				return m_fForceMinPainting;
			}
			set
			{
				m_fForceMinPainting = value;
			}
		}

		public override void Paint(Graphics g, ref Rectangle ClientRect)
		{
			float fStartY;
			float fEndY;

			// Pixel Y grows downward, so values at or past Height - 1 lie on or below the bottom
			// edge. Such ends are pinned to Height - 2: with height 100, Y 150 becomes 98. Ends
			// above the plot are not moved.
			if (m_fForceMinPainting)
			{
				if (m_aCalcPoints[0].Y >= ClientRect.Height - 1)
					fStartY = ClientRect.Height - 2;
				else
					fStartY = m_aCalcPoints[0].Y;

				if (m_aCalcPoints[1].Y >= ClientRect.Height - 1)
					fEndY = ClientRect.Height - 2;
				else
					fEndY = m_aCalcPoints[1].Y;
			}
			else
			{
				fStartY = m_aCalcPoints[0].Y;
				fEndY = m_aCalcPoints[1].Y;
			}

			g.DrawLine(m_Pen,
					   m_aCalcPoints[0].X + ClientRect.X, fStartY + ClientRect.Y,
					   m_aCalcPoints[1].X + ClientRect.X, fEndY + ClientRect.Y);
		}
	}

	/// <summary>
	/// Diamond, Quadrat or circle point  
	/// </summary>
	public class CGraphicalObjectPoint : CGraphicalObject
	{
		/// <summary>
		/// Flag if line will be forced painted even it exceeds the lower boundary 
		/// </summary>
		private bool m_fForceMinPainting = true;

		/// <summary>
		/// Form of point
		/// </summary>
		public enum teForm { DIAMOND, QUADRAT, CIRCLE };

		/// <summary>
		/// Form of point
		/// </summary>
		private teForm m_eForm;

		/// <summary>
		/// Constructor
		/// </summary>
		/// <param name="Form"></param>
		public CGraphicalObjectPoint(teForm Form)
		{
			m_eForm = Form;
		}

		/// <summary>
		/// Only the first point is used. X must lie within the range, and Y must be at least YMin
		/// only when ForceMinPainting is off.
		/// </summary>
		public override bool IsVisible(float XMin, float XMax, float YMin, float YMax)
		{
			// Point is visible, if is inside the box
			if (m_aPoints[0].X<XMin || m_aPoints[0].X>XMax)
				return false;

			if(!m_fForceMinPainting && m_aPoints[0].Y<YMin)
				return false;

			if(m_aPoints[0].Y>YMax)
				return false;

			return true;
		}

		/// <summary>
		/// get or set m_fForceMinPainting
		/// </summary>
		public bool ForceMinPainting
		{
			get
			{
				return m_fForceMinPainting;
			}
			set
			{
				m_fForceMinPainting = value;
			}
		}

		private void PaintDiamond(Graphics g, ref Rectangle ClientRect, Brush b)
		{
			// This is the half-diagonal of a diamond with 6-pixel sides, about 4.24. The four
			// vertices sit that far above, right of, below and left of the centre.
			float s = 6.0F / (float)Math.Sqrt(2);

			float x = ClientRect.X + m_aCalcPoints[0].X;
			float y;

			if (m_fForceMinPainting)
			{
				if (m_aCalcPoints[0].Y >= ClientRect.Height - 1)
					y = ClientRect.Height - 2;
				else
					y = m_aCalcPoints[0].Y;
			}
			else
				y = m_aCalcPoints[0].Y;

			y += ClientRect.Y;

			PointF[] PFs = new PointF[4] { new PointF(x, y - s), new PointF(x + s, y), new PointF(x, y + s), new PointF(x - s, y) };
			g.FillPolygon(b, PFs);
		}

		private void PaintQuadrat(Graphics g, ref Rectangle ClientRect, Brush b)
		{
			float x;
			float y;

			// The square is 6 by 6, and the -3 offsets on X and Y centre it on the point.
			float s = 6;

			x = ClientRect.X + m_aCalcPoints[0].X - 3;

			if (m_fForceMinPainting)
			{
				if (m_aCalcPoints[0].Y >= ClientRect.Height - 1)
					y = ClientRect.Height - 2;
				else
					y = m_aCalcPoints[0].Y;
			}
			else
				y = m_aCalcPoints[0].Y;

			y += ClientRect.Y - 3;

			g.FillRectangle(b, x, y, s, s);
		}

		private void PaintCircle(Graphics g, ref Rectangle ClientRect, Brush b)
		{
			float x;
			float y;

			// FillEllipse takes a bounding box, so 6 is the box size and the -3 offsets centre a
			// 6-pixel circle on the point.
			float fRadius = 6;

			x = ClientRect.X + m_aCalcPoints[0].X - 3;

			if (m_fForceMinPainting)
			{
				if (m_aCalcPoints[0].Y >= ClientRect.Height - 1)
					y = ClientRect.Height - 2;
				else
					y = m_aCalcPoints[0].Y;
			}
			else
				y = m_aCalcPoints[0].Y;

			y += ClientRect.Y - 3;

			g.FillEllipse(b, x, y, fRadius, fRadius);
		}

		public override void Paint(Graphics g, ref Rectangle ClientRect)
		{
			// One brush in the pen color serves every form and is disposed after drawing.
			Brush b = new SolidBrush(m_Pen.Color);

			switch (m_eForm)
			{
				case teForm.DIAMOND:
					PaintDiamond(g, ref ClientRect,b);
					break;

				case teForm.QUADRAT:
					PaintQuadrat(g, ref ClientRect, b);
					break;

				case teForm.CIRCLE:
					PaintCircle(g, ref ClientRect, b);
					break;
			}

			b.Dispose();
		}

	}

	/// <summary>
	/// Pulse
	/// </summary>
	public class CGraphicalObjectStep : CGraphicalObject
	{
		/// <summary>
		/// Flag if step will be forced painted even it exceeds the lower boundary 
		/// </summary>
		private bool m_fForceMinPainting = true;

		public CGraphicalObjectStep()
		{
		}

		/// <summary>
		/// Same bounding-box test as CGraphicalObjectLine, including skipping the YMin check while
		/// ForceMinPainting is on.
		/// </summary>
		public override bool IsVisible(float XMin, float XMax, float YMin, float YMax)
		{
			// Line is inside the box, if one of its points is inside the box
			float x1 = Math.Min(m_aPoints[0].X, m_aPoints[1].X);
			float x2 = Math.Max(m_aPoints[0].X, m_aPoints[1].X);
			float y1 = Math.Min(m_aPoints[0].Y, m_aPoints[1].Y);
			float y2 = Math.Max(m_aPoints[0].Y, m_aPoints[1].Y);

			if (x2 < XMin)
				return false;

			if (x1 > XMax)
				return false;

			if (!m_fForceMinPainting && y2 < YMin)
				return false;

			if (y1 > YMax)
				return false;

			return true;
		}

		/// <summary>
		/// get or set m_fForceMinPainting
		/// </summary>
		public bool ForceMinPainting
		{
			get
			{
				return m_fForceMinPainting;
			}
			set
			{
				m_fForceMinPainting = value;
			}
		}

		/// <summary>
		/// Draws an L shape: a vertical segment at the first X from start Y to end Y, then a
		/// horizontal one at end Y to the second X. Points (10, 50) and (30, 20) give x 10 from y
		/// 50 to 20, then y 20 from x 10 to 30. Ends are pinned to the bottom as in
		/// CGraphicalObjectLine.
		/// </summary>
		public override void Paint(Graphics g, ref Rectangle ClientRect)
		{
			float fStartY;
			float fEndY;

			if (m_fForceMinPainting)
			{
				if (m_aCalcPoints[0].Y >= ClientRect.Height - 1)
					fStartY = ClientRect.Height - 2;
				else
					fStartY = m_aCalcPoints[0].Y;

				if (m_aCalcPoints[1].Y >= ClientRect.Height - 1)
					fEndY = ClientRect.Height - 2;
				else
					fEndY = m_aCalcPoints[1].Y;
			}
			else
			{
				fStartY = m_aCalcPoints[0].Y;
				fEndY = m_aCalcPoints[1].Y;
			}

			g.DrawLine(m_Pen,
					   m_aCalcPoints[0].X + ClientRect.X, fStartY + ClientRect.Y,
					   m_aCalcPoints[0].X + ClientRect.X, fEndY + ClientRect.Y);

			g.DrawLine(m_Pen,
					   m_aCalcPoints[0].X + ClientRect.X, fEndY + ClientRect.Y,
					   m_aCalcPoints[1].X + ClientRect.X, fEndY + ClientRect.Y);
		}

	}

	/// <summary>
	/// Text
	/// </summary>
	public class CGraphicalObjectText : CGraphicalObject
	{
		/// <summary>
		/// Text to print
		/// </summary>
		private string m_Text = string.Empty;

		/// <summary>
		/// Font 
		/// </summary>
		private Font m_Font;

		/// <summary>
		/// Vertical align
		/// </summary>
		private StringAlignment m_VerticalAlign;

		/// <summary>
		/// Horizontal align
		/// </summary>
		private StringAlignment m_HorizontalAlign;

		/// <summary>
		/// Constructor
		/// </summary>
		public CGraphicalObjectText()
		{
			// A single anchor point, around which the alignments place the text.
			m_aPoints = new PointF[1];
			m_aCalcPoints = new PointF[1];
		}

		public Font Font
		{
			set
			{
				m_Font = value;
			}
		}

		public StringAlignment VerticalAlignment
		{
			set
			{
				m_VerticalAlign = value;
			}
		}

		public StringAlignment HorizontalAlignment
		{
			set
			{
				m_HorizontalAlign = value;
			}
		}

		public string Text
		{
			set
			{
				m_Text = value;
			}
		}

		/// <summary>
		/// Unlike lines and points, text is hidden as soon as its anchor leaves the range on either
		/// axis, with no bottom pinning.
		/// </summary>
		public override bool IsVisible(float XMin, float XMax, float YMin, float YMax)
		{
			if (m_aPoints[0].X < XMin || m_aPoints[0].X > XMax)
				return false;

			if (m_aPoints[0].Y < YMin || m_aPoints[0].Y > YMax)
				return false;

			return true;
		}

		public override void Paint(Graphics g, ref Rectangle ClientRect)
		{
			// Alignment sets horizontal placement and LineAlignment sets vertical placement
			// relative to the anchor, so Center for both centres the text on the point.
			StringFormat aStrformat = new StringFormat();
			aStrformat.Alignment = m_HorizontalAlign;
			aStrformat.LineAlignment = m_VerticalAlign;
			// The hint is set on the shared Graphics and stays in effect for whatever is drawn
			// after this text.
			g.TextRenderingHint = System.Drawing.Text.TextRenderingHint.SingleBitPerPixelGridFit;
			// Draws with m_Brush rather than the pen, so Brush and Font must be set before
			// painting.
			g.DrawString(m_Text, m_Font, m_Brush, m_aCalcPoints[0].X + ClientRect.X, m_aCalcPoints[0].Y + ClientRect.Y, aStrformat);
            aStrformat.Dispose();
		}
	}

	/// <summary>
	/// Horizontal grid line:
	/// Aligned orthogonal to X-Axis at given point X
	/// </summary>
	public class CGraphicalObjectXGridLine : CGraphicalObject
	{
		public CGraphicalObjectXGridLine()
		{
			this.m_aPoints = new PointF[1];
			this.m_aCalcPoints = new PointF[1];
		}

		public override bool IsVisible(float XMin, float XMax, float YMin, float YMax)
		{
			// Only X matters, because the line spans the whole plot height.
			if (m_aPoints[0].X < XMin || m_aPoints[0].X > XMax)
				return false;

			return true;
		}

		public override void Paint(Graphics g, ref Rectangle ClientRect)
		{
			g.DrawLine(this.m_Pen, this.m_aCalcPoints[0].X + ClientRect.X, ClientRect.Y, this.m_aCalcPoints[0].X + ClientRect.X, ClientRect.Bottom - 1);
		}
	}

	/// <summary>
	/// Vertical grid line: 
	/// Aligned orthogonal to Y-Axis at given point Y
	/// </summary>
	public class CGraphicalObjectYGridLine : CGraphicalObject
	{
		public CGraphicalObjectYGridLine()
		{
			this.m_aPoints = new PointF[1];
			this.m_aCalcPoints = new PointF[1];
		}

		public override bool IsVisible(float XMin, float XMax, float YMin, float YMax)
		{
			// Only Y matters, because the line spans the whole plot width.
			if (m_aPoints[0].Y < YMin || m_aPoints[0].Y > YMax)
				return false;

			return true;
		}

		public override void Paint(Graphics g, ref Rectangle ClientRect)
		{
			g.DrawLine(this.m_Pen, ClientRect.X, this.m_aCalcPoints[0].Y + ClientRect.Y, ClientRect.Right - 1, this.m_aCalcPoints[0].Y + ClientRect.Y);
		}
	}

}
