/*
 * Tests CGraphicalObjectPolyLine. PolyLine builds points with x equal to their index and the given
 * y values. One test checks visibility against the y range 0 to 100; the other paints into a 100 ×
 * 100 bitmap after setting the calculated points directly.
 */
using System.Drawing;
using Xunit;
using Jalvanor.Graph;

namespace Jalvanor.Tests
{
	public class GraphTests
	{
		private static CGraphicalObjectPolyLine PolyLine(params float[] Y)
		{
			CGraphicalObjectPolyLine Line = new CGraphicalObjectPolyLine();
			PointF[] aPoints = new PointF[Y.Length];
			for (int i = 0; i < Y.Length; i++)
				aPoints[i] = new PointF(i, Y[i]);
			Line.Points = aPoints;
			return Line;
		}

		[Fact]
		public void PolyLineIsVisibleOnlyWhereItMeetsTheYRange()
		{
			Assert.False(PolyLine(150f, 200f).IsVisible(0f, 10f, 0f, 100f));
			Assert.False(PolyLine(-50f, -20f).IsVisible(0f, 10f, 0f, 100f));
			// Both points lie outside 0..100, but the segment between them crosses it, so the line
			// counts as visible.
			Assert.True(PolyLine(-50f, 150f).IsVisible(0f, 10f, 0f, 100f));
		}

		[Fact]
		public void PolyLineWithOnePointInThePlotIsPainted()
		{
			CGraphicalObjectPolyLine Line = PolyLine(10f, 20f);
			Line.Pen = Pens.Black;
			// The first point lies left of the client rectangle; the test passes if Paint does not
			// throw.
			Line.CalcPoints[0] = new PointF(-10f, 5f);
			Line.CalcPoints[1] = new PointF(50f, 5f);
			Rectangle ClientRect = new Rectangle(0, 0, 100, 100);

			using (Bitmap Bmp = new Bitmap(100, 100))
			using (Graphics g = Graphics.FromImage(Bmp))
				Line.Paint(g, ref ClientRect);
		}
	}
}
