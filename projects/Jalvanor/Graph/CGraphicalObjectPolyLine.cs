/*
 * Draws a polyline through many points, kept as data coordinates for visibility tests and as pixel
 * coordinates relative to the plot rectangle for painting. Setting Points replaces the data array
 * and allocates a zeroed pixel array of the same length, which the caller must fill through
 * CalcPoints before Paint.
 */
using System;
using System.Collections.Generic;
using System.Drawing;

namespace Jalvanor.Graph
{
	public class CGraphicalObjectPolyLine : CGraphicalObject
	{
		public CGraphicalObjectPolyLine()
		{
		}

        public PointF[] Points
        {
            get
            {
                return m_aPoints;
            }
            set
            {
                m_aPoints = value;
                m_aCalcPoints = new PointF[value.Length];
            }
        }

		/// <summary>
		/// Check visibility
		/// </summary>
		public override bool IsVisible(float XMin, float XMax, float YMin, float YMax)
		{
			// Return false if we have less than two points
			Int32 iLength=m_aPoints.Length;
			// The first-X and last-X checks assume the points are ordered by ascending X.
			if (iLength < 2)
				return false;

			// Check, if first point is completely left outside graph area
			if (m_aPoints[0].X > XMax)
				return false;

			// Check, if last point is completely left outside graph area
			if (m_aPoints[iLength-1].X <XMin)
				return false;

			// Check the points' ordinates against YMin and YMax: a line may cross the range with no point inside
			float yLow = float.MaxValue, yHigh = float.MinValue;
			for (int i = 0; i < iLength; i++)
			{
				yLow = Math.Min(yLow, m_aPoints[i].Y);
				yHigh = Math.Max(yHigh, m_aPoints[i].Y);
			}

			return yHigh >= YMin && yLow <= YMax;
		}

		public override void Paint(Graphics g, ref Rectangle ClientRect)
		{
			Int32 iLength=m_aCalcPoints.Length;
			List<PointF> alPointF = new List<PointF>(iLength);
			Int32 iWidthRect = ClientRect.Width;

			// Points left of the plot are dropped and points inside are kept. The first point past
			// the right edge is also kept so the line reaches the border, and then the loop stops.
			// With width 100 and X values -5, 20, 80, 130 and 160, it draws 20, 80 and 130.
			for (int i = 0; i < iLength; i++)
			{
				// Remind point inside rectangle
				if (m_aCalcPoints[i].X >= 0.0 && m_aCalcPoints[i].X <= iWidthRect)
				{
					alPointF.Add(new PointF(m_aCalcPoints[i].X + ClientRect.X,
											  m_aCalcPoints[i].Y + ClientRect.Y));
				}
				// Remind point outside rectangle
				else if (m_aCalcPoints[i].X > iWidthRect)
				{
					alPointF.Add(new PointF(m_aCalcPoints[i].X + ClientRect.X,
											  m_aCalcPoints[i].Y + ClientRect.Y));
					// Stop the loop after outside point is found
					break;
				}
			}

			if (alPointF.Count >= 2)
				g.DrawLines(base.m_Pen, alPointF.ToArray());
		}

	}
}
