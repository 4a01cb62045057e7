/*
 * Draws a Windows Forms chart. Graphical objects hold points in value units, and the active scale
 * delegate converts them into pixel positions (CalcPoints) when objects are added, the control is
 * resized or the marker moves. Painting renders the objects into a cached bitmap, either fully
 * after Refresh or only for newly appended objects, then draws the crosshair and rubber-band
 * rectangle on top at every paint. Mouse and arrow keys move the crosshair through
 * OnMarker01Moving, and a left-button drag reports a rectangle through UserZoomed. Static helpers
 * compute axis ticks, and Print draws the same content onto any Graphics.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Drawing;
using System.Drawing.Drawing2D;

namespace Jalvanor.Graph
{


    /// <summary>
    /// Keeps the plotted objects in drawing order: later objects paint over earlier ones. The
    /// incremental paint path relies on new objects being appended at the end of the list.
    /// </summary>
    public class GraphPane : UserControl
    {
        /// <summary>
        /// Set by Refresh so that the next OnPaint rebuilds the cached bitmap from every object.
        /// Internal calls to base.Refresh leave it false and reuse the cache.
        /// </summary>
        private bool m_fRefreshBitmap = true;

        private delegate PointF CalcGraphicalPointFromValueDelegate(PointF ValuePoint);
        /// <summary>
        /// Active value-to-pixel mapping chosen by the SwitchTo methods; every CalcPoints entry is
        /// produced through it.
        /// </summary>
        private CalcGraphicalPointFromValueDelegate CalcGraphicalPointFromValue;

        private delegate PointF CalcValueFromGraphicalPointDelegate(PointF point);
        /// <summary>
        /// Inverse of the active mapping. It turns mouse, key and zoom positions back into axis
        /// values and is always swapped together with CalcGraphicalPointFromValue.
        /// </summary>
        private CalcValueFromGraphicalPointDelegate CalcValueFromGraphicalPoint;

        private List<CGraphicalObject> m_lGraphicalObjects = new List<CGraphicalObject>();

        /// <summary>
        /// Cache holding the rendered objects and borders, sized to the client area. The crosshair
        /// and the zoom rectangle are never drawn into it.
        /// </summary>
        private Bitmap m_Bitmap;
        /// <summary>
        /// Asks the next paint to draw only the objects appended after m_nLastPaintedObjectIndex
        /// onto the existing bitmap, instead of rebuilding it.
        /// </summary>
        private bool m_fUpdateBitmap;
        /// <summary>
        /// Index of the last object already drawn into m_Bitmap. A full rebuild sets it to Count -
        /// 1, which is -1 for an empty list.
        /// </summary>
        private int m_nLastPaintedObjectIndex;

        private bool m_fCrosshair01Visible = true;
        private bool m_fCrosshair01Movable = true;
        private bool m_fMouseZoomEnabled = true;
        private bool m_fBorderLeft = false;
        private bool m_fBorderBottom = false;
        private bool m_fBorderRight = false;
        private bool m_fLinearGradientBG = false;


        private CGraphicalObjectCrosshair m_Crosshair01;

        private Pen m_PenZoomRect;
        /// <summary>
        /// Point.Empty means no zoom drag is in progress; otherwise it holds the location of the
        /// left-button press.
        /// </summary>
        private Point m_MouseDownPosZoomRect = Point.Empty;
        /// <summary>
        /// Rubber-band rectangle in client pixels, kept with positive width and height;
        /// Rectangle.Empty hides it.
        /// </summary>
        private Rectangle m_ZoomRect = Rectangle.Empty;


        /// <summary>
        /// Delegate instances created once, so the SwitchTo methods can compare the active delegate
        /// against them. Delegates compare equal when their target and method match.
        /// </summary>
        private CalcGraphicalPointFromValueDelegate m_CalcGraphicalPointLinLin;
        private CalcGraphicalPointFromValueDelegate m_CalcGraphicalPointLogLin;
        private CalcGraphicalPointFromValueDelegate m_CalcGraphicalPointLogLog;

        private CalcValueFromGraphicalPointDelegate m_CalcValueLinLin;
        private CalcValueFromGraphicalPointDelegate m_CalcValueLogLin;
        private CalcValueFromGraphicalPointDelegate m_CalcValueLogLog;

        /// <summary>
        /// Axis limits in value units. The log mappings take Log10 of these, so they must be
        /// positive while a log scale is active. The defaults of 1 and 100 suit every scale type.
        /// </summary>
        private float m_rYMin = 1f;
        private float m_rYMax = 100f;
        private float m_rXMin = 1f;
        private float m_rXMax = 100f;
        private Color m_BGColor1 = Color.FromArgb(208, 215, 234);
        private Color m_BGColor2 = Color.FromArgb(228, 235, 246);
        private float m_rBGColorAngle;

        private System.ComponentModel.IContainer components;


        public event MarkerMovingDelegate MarkerMoving;
        public event UserZoomedDelegate UserZoomed;


        public GraphPane()
        {
            InitializeComponent();

            // Double buffering prevents flicker, since the cached bitmap, the crosshair and the
            // zoom rectangle are drawn in separate steps at each paint.
            this.DoubleBuffered = true;

            // Alpha 115 keeps the crosshair line semi-transparent, so plotted data stays visible
            // beneath it.
            Color color = Color.FromArgb(115, Color.Blue);
            Pen pen = new Pen(color, 2);


            m_Crosshair01 = new CGraphicalObjectCrosshair();
            // Starting value point of the crosshair. Its pixel position is computed only in
            // RecalcPoints or OnMarker01Moving.
            m_Crosshair01.Points[0] = new PointF(2, 2);
            m_Crosshair01.Pen = pen;

            color = Color.FromArgb(115, 25, 147, 240);
            m_PenZoomRect = new Pen(color, 2f);

            m_CalcGraphicalPointLinLin = new CalcGraphicalPointFromValueDelegate(CalcGraphicalPointFromValueLinLin);
            m_CalcGraphicalPointLogLin = new CalcGraphicalPointFromValueDelegate(CalcGraphicalPointFromValueLogLin);
            m_CalcGraphicalPointLogLog = new CalcGraphicalPointFromValueDelegate(CalcGraphicalPointFromValueLogLog);

            m_CalcValueLinLin = new CalcValueFromGraphicalPointDelegate(CalcValueFromGraphicalPointLinLin);
            m_CalcValueLogLin = new CalcValueFromGraphicalPointDelegate(CalcValueFromGraphicalPointLogLin);
            m_CalcValueLogLog = new CalcValueFromGraphicalPointDelegate(CalcValueFromGraphicalPointLogLog);

            // Sets both mapping delegates. They start out null, so the inequality test inside
            // SwitchToLinLin succeeds.
            SwitchToLinLin();

        }





        /// <summary>
        /// Recomputes every object's pixel positions from its value points with the active mapping.
        /// This is needed after a resize because the mappings scale by the current client size. A
        /// hidden crosshair is skipped and gets recomputed when it next moves.
        /// </summary>
        private void RecalcPoints()
        {

            foreach (CGraphicalObject obj in m_lGraphicalObjects)
            {
                for (int i = 0; i < obj.Points.Length; i++)
                {
                    // Assumes that CalcPoints is at least as long as Points for every object.
                    obj.CalcPoints[i] = CalcGraphicalPointFromValue(obj.Points[i]);
                }
            }

            if (m_fCrosshair01Visible)
            {
                m_Crosshair01.CalcPoints[0] = CalcGraphicalPointFromValue(m_Crosshair01.Points[0]);
            }

        }


        /// <summary>
        /// The first color of the linear gradient background.
        /// </summary>
        public Color BGColor1 { get { return m_BGColor1; } set { m_BGColor1 = value; base.Refresh(); } }

        /// <summary>
        /// The second color of the linear gradient background.
        /// </summary>
        public Color BGColor2 { get { return m_BGColor2; } set { m_BGColor2 = value; base.Refresh(); } }

        /// <summary>
        /// The color angle of the linear gradient background.
        /// </summary>
        public float BGAngle { get { return m_rBGColorAngle; } set { m_rBGColorAngle = value; base.Refresh(); } }


        #region Switching between different value/graphical coordinates

        #region Graphical point coordinates from value

        /// <summary>
        /// Value-to-pixel mapping with both axes linear. The LogLin variant keeps x linear and
        /// makes only y logarithmic; LogLog makes both logarithmic.
        /// </summary>
        public PointF CalcGraphicalPointFromValueLinLin(PointF ValuePoint)
        {
            return new PointF(CalcGraphicalXFromValueLin(ValuePoint.X), CalcGraphicalYFromValueLin(ValuePoint.Y));
        }
        public PointF CalcGraphicalPointFromValueLogLin(PointF ValuePoint)
        {
            return new PointF(CalcGraphicalXFromValueLin(ValuePoint.X), CalcGraphicalYFromValueLog(ValuePoint.Y));
        }
        public PointF CalcGraphicalPointFromValueLogLog(PointF ValuePoint)
        {
            return new PointF(CalcGraphicalXFromValueLog(ValuePoint.X), CalcGraphicalYFromValueLog(ValuePoint.Y));
        }

        #endregion

        #region Value point coordinates from graphical

        /// <summary>
        /// Pixel-to-value inverses of the three mappings above, using the same scale type on each
        /// axis.
        /// </summary>
        public PointF CalcValueFromGraphicalPointLinLin(PointF point)
        {
            return new PointF(CalcValueFromGraphicalXLin(point.X), CalcValueFromGraphicalYLin(point.Y));
        }
        public PointF CalcValueFromGraphicalPointLogLin(PointF point)
        {
            return new PointF(CalcValueFromGraphicalXLin(point.X), CalcValueFromGraphicalYLog(point.Y));
        }
        public PointF CalcValueFromGraphicalPointLogLog(PointF point)
        {
            return new PointF(CalcValueFromGraphicalXLog(point.X), CalcValueFromGraphicalYLog(point.Y));
        }

        #endregion

        #region value <-> graphical x

        /// <summary>
        /// Maps an x value to a pixel offset across the padded plot width, measured from the padded
        /// left edge (Padding.Left is not added). Example: XMin 1, XMax 100, client width 220 with
        /// left and right padding of 10 gives a width of 200, and the value 50.5 yields 49.5 / 99 *
        /// 200 = 100. Values outside the limits return -1 or Width + 1, just beyond the drawable
        /// area.
        /// </summary>
        public float CalcGraphicalXFromValueLin(float Value)
        {
            Rectangle rectClientArea = this.ClientRectangle;
            if (Value < m_rXMin)
            {
                return -1;
            }
            if (Value > m_rXMax)
            {
                return 1 + rectClientArea.Width;
            }
            rectClientArea.Width -= this.Padding.Left;
            rectClientArea.Width -= this.Padding.Right;
            // Clamping to 1 keeps the division defined when the padding consumes the whole width.
            if (rectClientArea.Width < 1)
            {
                rectClientArea.Width = 1;
            }
            // XMax must differ from XMin: with equal limits, float division yields NaN or infinity
            // rather than an exception.
            float PlotRange = m_rXMax - m_rXMin;
            return (Value - m_rXMin) / PlotRange * rectClientArea.Width;
        }

        /// <summary>
        /// Logarithmic x mapping, where positions are proportional to Log10 of the value. Example:
        /// XMin 1, XMax 100, plot width 200 and the value 10 give (1 - 0) / 2 * 200 = 100, so each
        /// decade takes half the width. The range checks run before any logarithm is taken.
        /// </summary>
        public float CalcGraphicalXFromValueLog(float Value)
        {
            Rectangle rectClientArea = this.ClientRectangle;
            if (Value < m_rXMin)
            {
                return -1;
            }
            if (Value > m_rXMax)
            {
                return 1 + rectClientArea.Width;
            }
            rectClientArea.Width -= this.Padding.Left;
            rectClientArea.Width -= this.Padding.Right;
            if (rectClientArea.Width < 1)
            {
                rectClientArea.Width = 1;
            }
            float ValueLog = (float)Math.Log10(Value);
            float MinLog = (float)Math.Log10(m_rXMin);
            float MaxLog = (float)Math.Log10(m_rXMax);
            float PlotRange = MaxLog - MinLog;
            return (ValueLog - MinLog) / PlotRange * rectClientArea.Width;
        }

        /// <summary>
        /// Inverse of the linear x mapping, with no range check: positions beyond the plot width
        /// extrapolate past XMax. Example: XMin 1, XMax 100, width 200 and x 100 give 100 / 200 *
        /// 99 + 1 = 50.5.
        /// </summary>
        public float CalcValueFromGraphicalXLin(float x)
        {

            Rectangle rectClientArea = ClientRectangle;
            rectClientArea.Width -= Padding.Left;
            rectClientArea.Width -= Padding.Right;
            if (rectClientArea.Width < 1)
            {
                rectClientArea.Width = 1;
            }

            float PlotRange = m_rXMax - m_rXMin;
            float Value = x / rectClientArea.Width * PlotRange + m_rXMin;

            return Value;

        }

        /// <summary>
        /// Inverse of the logarithmic x mapping: it interpolates in Log10 space and raises 10 to
        /// the result. Example: XMin 1, XMax 100, width 200 and x 100 give a log of 1, so the value
        /// is 10.
        /// </summary>
        public float CalcValueFromGraphicalXLog(float x)
        {
            Rectangle rectClientArea = this.ClientRectangle;
            rectClientArea.Width -= this.Padding.Left;
            rectClientArea.Width -= this.Padding.Right;
            if (rectClientArea.Width < 1)
            {
                rectClientArea.Width = 1;
            }
            float LogMin = (float)Math.Log10(m_rXMin);
            float LogMax = (float)Math.Log10(m_rXMax);
            float LogRange = LogMax - LogMin;
            float LogValue = x / rectClientArea.Width * LogRange;
            LogValue += LogMin;
            LogValue = (float)Math.Pow(10.0, LogValue);
            return LogValue;

        }


        #endregion

        #region value <-> graphical y



        /// <summary>
        /// Linear y mapping with pixel 0 at the top: YMax maps to 0 and YMin to the padded height.
        /// Example: YMin 0, YMax 10, plot height 100 and the value 2.5 give (10 - 2.5) / 10 * 100 =
        /// 75. Values below YMin go to Height + 1 and values above YMax go to -1.
        /// </summary>
        public float CalcGraphicalYFromValueLin(float Value)
        {

            Rectangle rectClientArea = ClientRectangle;
            if (Value < m_rYMin)
            {
                return 1 + rectClientArea.Height;
            }
            if (Value > m_rYMax)
            {
                return -1;
            }
            rectClientArea.Height -= Padding.Top;
            rectClientArea.Height -= Padding.Bottom;
            if (rectClientArea.Height < 1)
            {
                rectClientArea.Height = 1;
            }
            float PlotRange = m_rYMax - m_rYMin;
            return (PlotRange - (Value - m_rYMin)) / PlotRange * rectClientArea.Height;

        }


        /// <summary>
        /// Logarithmic y mapping with the same top-down orientation. Example: YMin 1, YMax 100,
        /// height 200 and the value 10 give (2 - 1) / 2 * 200 = 100.
        /// </summary>
        public float CalcGraphicalYFromValueLog(float Value)
        {

            Rectangle rectClientArea = ClientRectangle;
            if (Value < m_rYMin)
            {
                return 1 + rectClientArea.Height;
            }
            if (Value > m_rYMax)
            {
                return -1;
            }
            rectClientArea.Height -= Padding.Top;
            rectClientArea.Height -= Padding.Bottom;
            if (rectClientArea.Height < 1)
            {
                rectClientArea.Height = 1;
            }
            float ValueLog = (float)Math.Log10(Value);
            float MinLog = (float)Math.Log10(m_rYMin);
            float MaxLog = (float)Math.Log10(m_rYMax);
            float PlotRange = MaxLog - MinLog;
            return (PlotRange - (ValueLog - MinLog)) / PlotRange * rectClientArea.Height;

        }

        /// <summary>
        /// Inverse of the linear y mapping; subtracting from YMax flips the top-down pixel axis.
        /// Example: YMin 0, YMax 10, height 100 and y 75 give 10 - 0.75 * 10 = 2.5.
        /// </summary>
        public float CalcValueFromGraphicalYLin(float y)
        {
            Rectangle rectClientArea = ClientRectangle;
            rectClientArea.Height -= Padding.Top;
            rectClientArea.Height -= Padding.Bottom;
            if (rectClientArea.Height < 1)
            {
                rectClientArea.Height = 1;
            }

            float PlotRange = m_rYMax - m_rYMin;
            return m_rYMax - y / rectClientArea.Height * PlotRange;
        }

        /// <summary>
        /// Inverse of the logarithmic y mapping, interpolating downward from Log10(YMax). Example:
        /// YMin 1, YMax 100, height 200 and y 100 give 2 - 0.5 * 2 = 1, so the value is 10.
        /// </summary>
        public float CalcValueFromGraphicalYLog(float y)
        {
            float LogValue;
            Rectangle rectClientArea = this.ClientRectangle;
            rectClientArea.Height -= this.Padding.Top;
            rectClientArea.Height -= this.Padding.Bottom;
            if (rectClientArea.Height < 1)
            {
                rectClientArea.Height = 1;
            }

            float LogMin = (float)Math.Log10(m_rYMin);
            float LogMax = (float)Math.Log10(m_rYMax);
            float LogRange = LogMax - LogMin;
            LogValue = LogMax - y / rectClientArea.Height * LogRange;
            LogValue = (float)Math.Pow(10.0, LogValue);
            return LogValue;

        }

        #endregion

        #endregion


        #region Axes limits and scale. Borders


        /// <summary>
        /// These setters only store the flag. Borders are drawn during a full bitmap rebuild, so a
        /// change shows after the next Refresh.
        /// </summary>
        public bool BorderLeft { get { return m_fBorderLeft; } set { m_fBorderLeft = value; } }
        public bool BorderBottom { get { return m_fBorderBottom; } set { m_fBorderBottom = value; } }
        public bool BorderRight { get { return m_fBorderRight; } set { m_fBorderRight = value; } }

        /// <summary>
        /// Read by OnPaintBackground, so the change takes effect at the next paint of any kind.
        /// </summary>
        public bool LinearGradientBackground { get { return m_fLinearGradientBG; } set { m_fLinearGradientBG = value; } }

        /// <summary>
        /// Setting a limit neither recomputes CalcPoints nor repaints. Stored objects move to the
        /// new limits only when they are re-added or the control is resized. Objects that the Add
        /// methods rejected under earlier limits are not brought back.
        /// </summary>
        public float XMin { get { return m_rXMin; } set { m_rXMin = value; } }
        public float XMax { get { return m_rXMax; } set { m_rXMax = value; } }

        public float YMin { get { return m_rYMin; } set { m_rYMin = value; } }
        public float YMax { get { return m_rYMax; } set { m_rYMax = value; } }




        #endregion

        #region Marker01

        /// <summary>
        /// The line color of Marker01 (crosshair)
        /// </summary>
        public Color Marker01Color
        {
            // Changes the color of the shared crosshair pen in place; no repaint is triggered.
            get { return m_Crosshair01.Pen.Color; }
            set { m_Crosshair01.Pen.Color = value; }
        }
        /// <summary>
        /// Shows or hides Marker01 (crosshair)
        /// </summary>
        public bool Marker01Visible { get { return m_fCrosshair01Visible; } set { m_fCrosshair01Visible = value; } }


        /// <summary>
        /// Allows the user to move Marker01 (crosshair) with the mouse and the arrow keys.
        /// </summary>
        public bool Marker01UserMovable { get { return m_fCrosshair01Movable; } set { m_fCrosshair01Movable = value; } }


        /// <summary>
        /// Reading returns the crosshair's value point. Writing goes through OnMarker01Moving with
        /// mode Application, so MarkerMoving handlers may adjust the point, and it is ignored while
        /// the marker is hidden. Unless a handler sets Handled, only X is taken from the assigned
        /// point.
        /// </summary>
        public PointF Marker01Point
        {
            set
            {
                if (m_fCrosshair01Visible)
                {
                    OnMarker01Moving(value, MarkerMovingEventArgs.teMode.Application);
                }
            }
            get
            {
                return m_Crosshair01.Points[0];
            }
        }

        /// <summary>
        /// Moves the crosshair to the control's centre pixel and reports the move with mode Mouse.
        /// The centre is computed from the full Width and Height, not from the padded plot area.
        /// </summary>
        public void CenterMarker01()
        {
            float x = this.Width / 2f;
            float y = this.Height / 2f;
            PointF point = new PointF(x, y);
            OnMarker01Moving(CalcValueFromGraphicalPoint(point), MarkerMovingEventArgs.teMode.Mouse);
        }



        #endregion

        #region Mouse zoom (mark a rectangle holding the control's left mouse button pressed)



        /// <summary>
        /// MouseZoomEnabled controls if you can mark a zoom rectangle holding down the mouse's left button pressed.
        /// </summary>
        public bool MouseZoomEnabled { get { return m_fMouseZoomEnabled; } set { m_fMouseZoomEnabled = value; } }

        #endregion


        #region graphical objects

        /// <summary>
        /// Converts the object's value points to pixels and appends the object, but only when
        /// IsVisible accepts the current axis limits; otherwise the object is silently not stored.
        /// Refresh then rebuilds the whole bitmap.
        /// </summary>
        public void AddGraphicalObject(CGraphicalObject obj)
        {
            if (obj == null)
            {
                return;
            }
            if (obj.IsVisible(m_rXMin, m_rXMax, m_rYMin, m_rYMax))
            {
                for (int i = 0; i < obj.Points.Length; i++)
                {
                    obj.CalcPoints[i] = CalcGraphicalPointFromValue(obj.Points[i]);
                }
                m_lGraphicalObjects.Add(obj);
                Refresh();
            }
        }

        /// <summary>
        /// Adds a batch of objects and repaints once at the end, rather than once per object.
        /// </summary>
        public void AddGraphicalObjects(CGraphicalObject[] objs)
        {

            if (objs == null)
                return;

            AddGraphicalObjectsWithoutRefresh(objs);

            Refresh();
        }



        /// <summary>
        /// Null entries are skipped, and visibility filtering and point conversion work as in
        /// AddGraphicalObject. The caller must trigger a repaint.
        /// </summary>
        public void AddGraphicalObjectsWithoutRefresh(CGraphicalObject[] objs)
        {
            if (objs == null)
            {
                return;
            }
            foreach (CGraphicalObject obj in objs)
            {
                if (obj == null)
                {
                    continue;
                }
                if (obj.IsVisible(m_rXMin, m_rXMax, m_rYMin, m_rYMax))
                {
                    for (int i = 0; i < obj.Points.Length; i++)
                    {
                        obj.CalcPoints[i] = CalcGraphicalPointFromValue(obj.Points[i]);
                    }
                    this.m_lGraphicalObjects.Add(obj);
                }
            }
        }

        public void AddGraphicalObjectWithoutRefresh(CGraphicalObject obj)
        {
            if (obj == null)
            {
                return;
            }
            if (obj.IsVisible(m_rXMin, m_rXMax, m_rYMin, m_rYMax))
            {
                for (int i = 0; i < obj.Points.Length; i++)
                {
                    obj.CalcPoints[i] = CalcGraphicalPointFromValue(obj.Points[i]);
                }
                m_lGraphicalObjects.Add(obj);
            }
        }

        /// <summary>
        /// Appends objects and repaints only those. Setting m_fUpdateBitmap and calling
        /// base.Refresh, which leaves m_fRefreshBitmap false, makes OnPaint draw the new tail onto
        /// the cached bitmap through _Update. New objects go on top of everything already drawn.
        /// </summary>
        public void AddGraphicalObjectsUpdate(CGraphicalObject[] objs)
        {
            if (objs == null)
                return;

            AddGraphicalObjectsWithoutRefresh(objs);

            m_fUpdateBitmap = true;
            base.Refresh();
        }


        /// <summary>
        /// Single-object version of the incremental path above.
        /// </summary>
        public void AddGraphicalObjectUpdate(CGraphicalObject obj)
        {
            if (obj == null)
                return;

            AddGraphicalObjectWithoutRefresh(obj);

            m_fUpdateBitmap = true;
            base.Refresh();
        }


        /// <summary>
        /// An inserted object is drawn by a full Refresh, because the incremental path only draws
        /// objects after the last painted index.
        /// </summary>
        public void InsertGraphicalObject(int Index, CGraphicalObject obj)
        {
            if (obj == null)
            {
                return;
            }
            InsertGraphicalObjectWithoutRefresh(Index, obj);
            Refresh();
        }


        /// <summary>
        /// The points are converted before the visibility test, so a rejected object still has its
        /// CalcPoints updated.
        /// </summary>
        public void InsertGraphicalObjectWithoutRefresh(int Index, CGraphicalObject obj)
        {
            if (obj == null)
            {
                return;
            }
            for (int i = 0; i < obj.Points.Length; i++)
            {
                obj.CalcPoints[i] = CalcGraphicalPointFromValue(obj.Points[i]);
            }
            if (obj.IsVisible(m_rXMin, m_rXMax, m_rYMin, m_rYMax))
            {
                // An Index outside 0 to Count makes List.Insert throw. The empty catch means the
                // object is then simply not stored.
                try
                {
                    m_lGraphicalObjects.Insert(Index, obj);
                }
                catch
                {
                }
            }
        }

        /// <summary>
        /// Searches from the end and matches the exact runtime type, so subclasses of t do not
        /// count. Returns -1 when no object matches.
        /// </summary>
        public int LastIndexOfGraphicalObject(Type t)
        {
            int Index = -1;
            for (int i = m_lGraphicalObjects.Count - 1; i >= 0; i--)
            {
                if (m_lGraphicalObjects[i].GetType() == t)
                {
                    Index = i;
                    break;
                }
            }
            return Index;
        }

        /// <summary>
        /// Removes the first object that List.Remove finds equal. An object that is not in the list
        /// is ignored, and a full Refresh follows either way.
        /// </summary>
        public void RemoveGraphicalObject(CGraphicalObject obj)
        {
            m_lGraphicalObjects.Remove(obj);
            this.Refresh();
        }


        public void RemoveAllGraphicalObjects()
        {
            m_lGraphicalObjects.Clear();
            this.Refresh();
        }

        /// <summary>
        /// Keeps only the first StartIndex objects. Example: with 5 objects, StartIndex 2 removes
        /// indexes 2 to 4. A StartIndex of 5 or more returns without repainting.
        /// </summary>
        public void RemoveAllGraphicalObjectsFromStartIndex(int StartIndex)
        {
            if (StartIndex > m_lGraphicalObjects.Count - 1)
                return;

            m_lGraphicalObjects.RemoveRange(StartIndex, m_lGraphicalObjects.Count - StartIndex);
            this.Refresh();
        }
        #endregion


        #region Axes limits and scale converters

        #region scale switchers

        /// <summary>
        /// Uses a linear scale for both axes.
        /// </summary>
        public void SwitchToLinLin()
        {
            // Does nothing if this scale is already active. Switching neither recomputes
            // CalcPoints nor repaints, so existing objects keep the pixel positions of the
            // previous scale until they are recomputed.
            if ((CalcGraphicalPointFromValue != m_CalcGraphicalPointLinLin))
            {
                CalcGraphicalPointFromValue = m_CalcGraphicalPointLinLin;
                CalcValueFromGraphicalPoint = m_CalcValueLinLin;
            }
        }

        /// <summary>
        /// Uses a logarithmic scale for the vertical and a linear scale for the horizontal axis.
        /// </summary>
        public void SwitchToLogLin()
        {
            // Same pattern as SwitchToLinLin. Only y uses Log10, so YMin and YMax must be positive
            // afterwards.
            if ((CalcGraphicalPointFromValue != m_CalcGraphicalPointLogLin))
            {
                CalcGraphicalPointFromValue = m_CalcGraphicalPointLogLin;
                CalcValueFromGraphicalPoint = m_CalcValueLogLin;
            }
        }

        /// <summary>
        /// Uses a logarithmic scale for both axes.
        /// </summary>
        public void SwitchToLogLog()
        {
            // Same pattern as SwitchToLinLin. Both axes use Log10, so all four limits must be
            // positive.
            if ((CalcGraphicalPointFromValue != m_CalcGraphicalPointLogLog))
            {
                CalcGraphicalPointFromValue = m_CalcGraphicalPointLogLog;
                CalcValueFromGraphicalPoint = m_CalcValueLogLog;
            }
        }

        #endregion


        #endregion


        #region axes Ticks Calculation

        /// <summary>
        /// calculates a list of tick marks (not too many) for the given time range
        /// </summary>
        public static double[] CalcTickMarksSeconds(double AxisMin, double AxisMax, out double SecsPerDivision)
        {

            List<Double> plist = new List<Double>();
            double p;
            double range = AxisMax - AxisMin;
            int i = 0;
            int can;
            // Candidate step sizes in seconds, in ascending order from one second to two hours.
            double[] idealsecs = { 1.0, 2.0, 5.0, 10, 30, 60, 2 * 60, 5 * 60, 10 * 60, 30 * 60, 60 * 60, 60 * 120 };

            // Tries each candidate until one yields at most 20 whole divisions; the loop exits one
            // past that step, and the decrement below corrects this. Example: a range of 300 gives
            // 300, 150, 60 and 30 divisions for 1, 2, 5 and 10 s, then 10 for 30 s, so the step is
            // 30 s with 10 ticks. If even the largest step gives more than 20, it is used anyway.
            do
            {
                can = (int)(range / idealsecs[i]);
                i++;
            } while (can > 20 && i < idealsecs.Length);

            i--;
            can = (int)(range / idealsecs[i]);

            // Ticks start one step above AxisMin, so AxisMin itself is never included, and they
            // are offsets from AxisMin rather than multiples of the step. With AxisMin 0 in the
            // example above, the ticks are 30, 60 and so on up to 300. A range below one second
            // gives no ticks.
            p = AxisMin;
            for (int tick_c = 0; tick_c < can; tick_c++)
            {
                p = p + idealsecs[i];
                plist.Add(p);
            }

            SecsPerDivision = idealsecs[i];
            return plist.ToArray();
        }


        /// <summary>
        /// calculates a list of tick marks (not too many) for the given frequency range
        /// </summary>
        public static double[] CalcTickMarksHz(double AxisMin, double AxisMax, out double HzPerDivision)
        {

            List<Double> plist = new List<Double>();
            double p;
            double range = AxisMax - AxisMin;
            int i = 0;
            int can;
            // Candidate step sizes in hertz, in ascending order.
            double[] idealhz = { 1.0, 5.0, 10, 50, 100, 200, 500, 1000, 2000, 5000, 10000, 20000, 50000, 100000 };

            // Same selection as in the seconds version. Example: a range of 1000 gives 1000, 200
            // and 100 divisions for 1, 5 and 10 Hz, then 20 for 50 Hz. Twenty is not above 20, so
            // the step is 50 Hz with 20 ticks.
            do
            {
                can = (int)(range / idealhz[i]);
                i++;
            } while (can > 20 && i < idealhz.Length);

            i--;
            can = (int)(range / idealhz[i]);

            // As with seconds, the first tick is AxisMin plus one step.
            p = AxisMin;
            for (int tick_c = 0; tick_c < can; tick_c++)
            {
                p = p + idealhz[i];
                plist.Add(p);
            }


            HzPerDivision = idealhz[i];
            return plist.ToArray();
        }
















        /// <summary>
        /// Major ticks for a linear axis. The step starts at the power of ten at or below a fifth
        /// of the range and doubles until it reaches that fifth, so it is that power times 1, 2, 4,
        /// 8 and so on.
        /// </summary>
        public static double[] CalcMajorTickMarksLin(double AxisMin, double AxisMax)
        {
            List<double> plist = new List<double>();
            double range = (double)(AxisMax - AxisMin) / 5;
            double order = Math.Log10(range);
            order = Math.Floor(order);
            order = Math.Pow(10, order);
            double tmp = order;
            while (tmp < range)
            {
                tmp = tmp + tmp;
            }
            // Ticks are laid out upward from the power of ten itself, and only values from AxisMin
            // to AxisMax are kept. Example: the axis 0 to 100 has a fifth of 20, a power of 10 and
            // a step of 20, giving the ticks 10, 30, 50, 70 and 90. Values below that power of ten
            // are never produced.
            double tick_p = order;
            while (tick_p <= (double)(AxisMax))
            {
                if (tick_p >= AxisMin)
                {
                    plist.Add(tick_p);
                }
                tick_p = (double)(tick_p + (double)(tmp));
            }
            return plist.ToArray();
        }





        /// <summary>
        /// Same major ticks as CalcMajorTickMarksLin, plus a tick halfway between each step, giving
        /// twice as many marks. Example: the axis 0 to 100 has a step of 20 starting at 10, so the
        /// list is 10, 20, 30 and so on up to 100.
        /// </summary>
        public static double[] CalcTickMarksLin(double AxisMin, double AxisMax)
        {
            List<double> plist = new List<double>();
            double tick_p2;
            //first calculate the major scalings
            double range = (double)(AxisMax - AxisMin) / 5;
            double order = Math.Log10(range);
            order = Math.Floor(order);
            order = Math.Pow(10, order);
            double tmp = order;
            while (tmp < range)
            {
                tmp = tmp + tmp;
            }
            double tick_p = order;
            while (tick_p <= (double)(AxisMax))
            {
                if (tick_p >= AxisMin)
                {
                    plist.Add(tick_p);
                }
                // The midpoint is checked against both limits separately, because it can fall
                // inside the range when the major tick does not, or exceed AxisMax on the last
                // pass.
                tick_p2 = (double)((double)(tick_p) + (double)((double)(0.5 * tmp)));
                if ((tick_p2 >= AxisMin) && (tick_p2 <= AxisMax))
                {
                    plist.Add(tick_p2);
                }
                tick_p = (double)(tick_p + (double)(tmp));
            }
            return plist.ToArray();
        }





        /// <summary>
        /// Major ticks on a log axis are the powers of ten inside the range. Rounding
        /// Log10(AxisMin) up starts at the first decade at or above AxisMin. Example: the axis 3 to
        /// 2000 gives 10, 100 and 1000. AxisMin must be positive.
        /// </summary>
        public static double[] CalcMajorTickMarksLog(double AxisMin, double AxisMax)
        {
            List<double> plist = new List<double>();
            double tick_p;
            double order = Math.Log10(AxisMin);
            order = Math.Ceiling(order);
            tick_p = Math.Pow(10, order);
            while (tick_p <= (double)(AxisMax))
            {
                plist.Add(tick_p);
                order++;
                tick_p = Math.Pow(10, order);
            }
            return plist.ToArray();
        }







        /// <summary>
        /// Log-axis ticks at 1, 2 and 5 times each power of ten. The loop starts at the decade at
        /// or below AxisMin, and each value is filtered against the range. Example: the axis 3 to
        /// 600 gives 5, 10, 20, 50, 100, 200 and 500; 1 and 2 are below AxisMin, and 1000 ends the
        /// loop.
        /// </summary>
        public static double[] CalcTickMarksLog(double AxisMin, double AxisMax)
        {
            List<double> plist = new List<double>();
            double tick_p, tick_p2;
            double order = Math.Log10(AxisMin);
            order = Math.Floor(order);
            tick_p = Math.Pow(10, order);

            // The loop condition tests only the decade value, so the 2x and 5x marks of the last
            // decade are checked against AxisMax one by one.
            while (tick_p <= AxisMax)
            {
                if (tick_p >= AxisMin)
                {
                    plist.Add(tick_p);
                }
                tick_p2 = 2.0f * tick_p;
                if ((tick_p2 >= AxisMin) && (tick_p2 <= AxisMax))
                {
                    plist.Add(tick_p2);
                }
                tick_p2 = 5.0f * tick_p;
                if ((tick_p2 >= AxisMin) && (tick_p2 <= AxisMax))
                {
                    plist.Add(tick_p2);
                }
                order++;
                tick_p = Math.Pow(10, order);
            }
            return plist.ToArray();
        }
        #endregion



        #region overridden event handling methods

        /// <summary>
        /// Pixel positions depend on the client size, so they are recomputed and the bitmap is
        /// rebuilt before SizeChanged subscribers run in base.OnSizeChanged.
        /// </summary>
        protected override void OnSizeChanged(EventArgs e)
        {
            this.RecalcPoints();
            Refresh();
            base.OnSizeChanged(e);
        }



        /// <summary>
        /// Every marker move goes through this method. MarkerMoving handlers see the proposed value
        /// point and may replace it. If a handler sets Handled, its point is used whole; otherwise
        /// only the proposed X is taken and the crosshair keeps its previous Y. The pixel position
        /// is then recomputed, and base.Refresh repaints from the cached bitmap.
        /// </summary>
        private void OnMarker01Moving(PointF point, MarkerMovingEventArgs.teMode Mode)
        {

            MarkerMovingEventArgs args = new MarkerMovingEventArgs(Mode);

            args.Point = point;

            if (this.MarkerMoving != null)
                this.MarkerMoving(this, args);

            if (args.Handled)
            {
                m_Crosshair01.Points[0] = args.Point;
            }
            else
            {
                m_Crosshair01.Points[0] = new PointF(point.X, m_Crosshair01.Points[0].Y);
            }

            m_Crosshair01.CalcPoints[0] = CalcGraphicalPointFromValue(m_Crosshair01.Points[0]);
            base.Refresh();

        }






        /// <summary>
        /// Shows the VSplit cursor while the pointer is within 2 pixels of the crosshair line and
        /// no zoom drag is running. That cursor also marks a marker drag, because OnMouseDown and
        /// OnMouseUp skip zooming while it is shown.
        /// </summary>
        private void HandleMouseMoveCrosshair01(MouseEventArgs e)
        {
            if (e.X >= m_Crosshair01.CalcPoints[0].X - 2f && 
                e.X <= m_Crosshair01.CalcPoints[0].X + 2f && 
                m_MouseDownPosZoomRect == Point.Empty)
            {
                this.Cursor = Cursors.VSplit;
            }
            else
            {
                // VSplit stays while the left button is held, so a drag continues even when the
                // pointer outruns the line between move events.
                if (this.Cursor == Cursors.VSplit &&
                    e.Button != MouseButtons.Left)
                {
                    this.Cursor = Cursors.Default;
                }
            }

            if (e.Button == MouseButtons.Left)
            {
                if (this.Cursor == Cursors.VSplit)
                {

                    // Clamping to the control bounds keeps the marker within the pixel range even
                    // when a drag goes outside the control.
                    Point p = e.Location;
                    if (p.X < 0)
                    {
                        p.X = 0;
                    }
                    else if (p.X > this.Width)
                    {
                        p.X = this.Width;
                    }
                    if (p.Y < 0)
                    {
                        p.Y = 0;
                    }
                    else if (p.Y > this.Height)
                    {
                        p.Y = this.Height;
                    }


                    OnMarker01Moving(CalcValueFromGraphicalPoint(p), MarkerMovingEventArgs.teMode.Mouse);
                }
            }
        }

        /// <summary>
        /// Grows the rubber-band rectangle from the press point to the current pointer, clamped to
        /// the control. Math.Min and Math.Abs keep the width and height positive whichever way the
        /// user drags. Example: a press at (100, 80) with the pointer at (40, 120) gives X 40, Y
        /// 80, width 60 and height 40.
        /// </summary>
        private void HandleMouseMoveZoomRect(MouseEventArgs e)
        {
            if (m_MouseDownPosZoomRect != Point.Empty)
            {
                Point p = e.Location;
                if (p.X < 0)
                {
                    p.X = 0;
                }
                else if (p.X >= this.Width)
                {
                    p.X = this.Width;
                }
                if (p.Y < 0)
                {
                    p.Y = 0;
                }
                else if (p.Y >= this.Height)
                {
                    p.Y = this.Height;
                }

                m_ZoomRect = new Rectangle(Math.Min(m_MouseDownPosZoomRect.X, p.X), Math.Min(m_MouseDownPosZoomRect.Y, p.Y), Math.Abs(p.X - m_MouseDownPosZoomRect.X), Math.Abs(p.Y - m_MouseDownPosZoomRect.Y));
                // base.Refresh reuses the cached bitmap, so only the rectangle overlay is redrawn.
                base.Refresh();
            }
        }

        /// <summary>
        /// Both handlers run on each move. The VSplit check in OnMouseDown keeps a marker drag and
        /// a zoom drag from starting together.
        /// </summary>
        protected override void OnMouseMove(MouseEventArgs e)
        {

            if (m_fCrosshair01Visible && m_fCrosshair01Movable)
            {
                HandleMouseMoveCrosshair01(e);
            }

            if (m_fMouseZoomEnabled)
            {
                HandleMouseMoveZoomRect(e);
            }

            base.OnMouseMove(e);
        }

        /// <summary>
        /// A left press away from the crosshair records the start of a zoom drag. The point is
        /// recorded even when MouseZoomEnabled is false, but then no rectangle is tracked.
        /// </summary>
        protected override void OnMouseDown(MouseEventArgs e)
        {
            if (Cursor != Cursors.VSplit)
            {
                if (e.Button == MouseButtons.Left)
                {
                    m_MouseDownPosZoomRect = e.Location;
                }
            }
            base.OnMouseDown(e);
        }

        /// <summary>
        /// Ends a zoom drag. The drag state is cleared first; then a rectangle wider than 25 and
        /// taller than 17 pixels is converted to value limits and reported through UserZoomed. A
        /// smaller non-empty rectangle only triggers a repaint, which removes it from the screen.
        /// </summary>
        protected override void OnMouseUp(MouseEventArgs e)
        {
            if (Cursor != Cursors.VSplit)
            {
                if (e.Button == MouseButtons.Left)
                {
                    Rectangle zoomRect = m_ZoomRect;
                    m_MouseDownPosZoomRect = Point.Empty;
                    m_ZoomRect = Rectangle.Empty;

                    if (!zoomRect.IsEmpty && zoomRect.Width > 25 && zoomRect.Height > 17)
                    {
                        if (this.UserZoomed != null)
                        {
                            PointF upperLeft = CalcValueFromGraphicalPoint(zoomRect.Location);
                            PointF lowerRight = CalcValueFromGraphicalPoint(new PointF(zoomRect.Right, zoomRect.Bottom));
                            // Pixel y grows downward, so the lower-right corner gives the smaller
                            // y value. The arguments are the left x, right x, bottom y and top y,
                            // all in value units.
                            UserZoomedEventArgs args = new UserZoomedEventArgs(upperLeft.X, lowerRight.X, lowerRight.Y, upperLeft.Y);
                            this.UserZoomed(this, args);
                        }
                    }
                    else if (!zoomRect.IsEmpty)
                    {
                        base.Refresh();
                    }
                }
            }
            base.OnMouseUp(e);
        }

        /// <summary>
        /// Marker01 shortcuts
        /// </summary>
        protected override bool IsInputKey(Keys keyData)
        {
            // While the marker is movable, the arrow keys are declared input keys, so they reach
            // OnKeyDown instead of being used for focus navigation.
            if (m_fCrosshair01Movable)
            {
                switch (keyData)
                {
                    case Keys.Left:
                    case Keys.Up:
                    case Keys.Right:
                    case Keys.Down:
                        return true;
                    default:
                        return base.IsInputKey(keyData);
                }
            }
            else
            {
                return base.IsInputKey(keyData);
            }

        }
        /// <summary>
        /// Marker01 shortcuts
        /// </summary>
        protected override void OnKeyDown(KeyEventArgs e)
        {
            // KeyDown subscribers run first, so they can set Handled to stop the marker step.
            base.OnKeyDown(e);

            if (e.Handled)
            {
                return;
            }

            // Key values 37 and 40 are Keys.Left and Keys.Down. Both move the marker one pixel
            // left, stopping at pixel 0.
            if (e.KeyValue == 37 || e.KeyValue == 40)
            {
                float x1 = m_Crosshair01.CalcPoints[0].X;
                x1 -= 1;
                if (x1 < 0f)
                {
                    x1 = 0f;
                }
                PointF p = new PointF(x1, m_Crosshair01.CalcPoints[0].Y);
                OnMarker01Moving(CalcValueFromGraphicalPoint(p), MarkerMovingEventArgs.teMode.LeftArrow);
                e.Handled = true;
                return;
            }
            // Keys.Right (39) and Keys.Up (38) move the marker one pixel right, stopping at the
            // control Width. The step is applied in pixels and converted back to a value, so its
            // size in value units depends on the scale and the axis limits.
            if (e.KeyValue == 39 || e.KeyValue == 38)
            {
                float _width = m_Crosshair01.CalcPoints[0].X;
                _width += 1;
                if (_width > this.Width)
                {
                    _width = this.Width;
                }
                PointF p = new PointF(_width, m_Crosshair01.CalcPoints[0].Y);
                OnMarker01Moving(CalcValueFromGraphicalPoint(p), MarkerMovingEventArgs.teMode.RightArrow);
                e.Handled = true;
                return;
            }
        }










        /// <summary>
        /// Draws every object in list order, so later objects cover earlier ones.
        /// </summary>
        private void _Paint(Graphics g, ref Rectangle ClientRect)
        {
            foreach (CGraphicalObject obj in m_lGraphicalObjects)
            {
                obj.Paint(g, ref ClientRect);
            }
        }




        /// <summary>
        /// Draws only the objects appended since the last paint. Example: after three objects are
        /// painted the index is 2; if two more are appended, this draws indexes 3 and 4 and leaves
        /// the index at 4.
        /// </summary>
        private void _Update(Graphics g, ref Rectangle ClientRect)
        {
            int nFirstNewIndex = m_nLastPaintedObjectIndex + 1;
            for (int i = nFirstNewIndex; i < m_lGraphicalObjects.Count; i++)
            {
                CGraphicalObject obj = m_lGraphicalObjects[i];
                obj.Paint(g, ref ClientRect);
                m_nLastPaintedObjectIndex = i;
            }
        }

        /// <summary>
        /// Paints the client area's borders if m_fBorder... = true
        /// </summary>
        private void _PaintBorders(Graphics g, ref Rectangle ClientRect)
        {
            // The lines sit on the last pixel row and column (Bottom - 1 and Right - 1), so they
            // are drawn inside the rectangle.
            if (m_fBorderLeft)
            {
                g.DrawLine(Pens.Black, ClientRect.X, ClientRect.Y, ClientRect.X, ClientRect.Bottom - 1);
            }
            if (m_fBorderBottom)
            {
                g.DrawLine(Pens.Black, ClientRect.X, ClientRect.Bottom - 1, ClientRect.Right - 1, ClientRect.Bottom - 1);
            }
            if (m_fBorderRight)
            {
                g.DrawLine(Pens.Black, ClientRect.Right - 1, ClientRect.Y, ClientRect.Right - 1, ClientRect.Bottom - 1);
            }
        }





        /// <summary>
        /// Rebuilds the bitmap when Refresh asked for it or no bitmap exists; otherwise it may draw
        /// only new objects into it. It then copies the bitmap to the screen and overlays the
        /// crosshair and zoom rectangle, which are never cached.
        /// </summary>
        protected override void OnPaint(PaintEventArgs e)
        {
            // The rectangle handed to the objects is shifted by the top and left padding but keeps
            // the full client width and height.
            Rectangle rect = this.ClientRectangle;
            rect.Y += Padding.Top;
            rect.X += Padding.Left;

            if (m_fRefreshBitmap || m_Bitmap == null)
            {
                if (m_Bitmap != null)
                    m_Bitmap.Dispose();

                // A new Bitmap of this size starts fully transparent, so the background painted by
                // OnPaintBackground shows through around the objects.
                m_Bitmap = new Bitmap(this.ClientRectangle.Width, this.ClientRectangle.Height);

                Graphics _g = Graphics.FromImage(m_Bitmap);
                _Paint(_g, ref rect);
                // Marks every current object as drawn, so the incremental path continues after
                // them.
                m_nLastPaintedObjectIndex = m_lGraphicalObjects.Count - 1;
                _PaintBorders(_g, ref rect);
                _g.Dispose();
                m_fRefreshBitmap = false;
            }
            else
                if (m_fUpdateBitmap)
                {
                    Graphics _g = Graphics.FromImage(m_Bitmap);
                    _Update(_g, ref rect);
                    m_fUpdateBitmap = false;
                    _g.Dispose();
                }

            // Copies the cached image at 1:1 pixel scale, with the client rectangle as both source
            // and destination.
            e.Graphics.DrawImage(m_Bitmap, this.ClientRectangle, this.ClientRectangle, GraphicsUnit.Pixel);


            if (m_fCrosshair01Visible)
            {
                m_Crosshair01.Paint(e.Graphics, ref rect);
            }

            if (m_fMouseZoomEnabled)
            {
                if (m_ZoomRect != Rectangle.Empty)
                {
                    e.Graphics.DrawRectangle(m_PenZoomRect, m_ZoomRect);
                }
            }


        }

        /// <summary>
        /// With the gradient enabled, the background is filled with a brush spanning the client
        /// rectangle at BGAngle; otherwise the base background painting runs.
        /// </summary>
        protected override void OnPaintBackground(PaintEventArgs e)
        {
            if (m_fLinearGradientBG)
            {
                LinearGradientBrush brush = new LinearGradientBrush(this.ClientRectangle, BGColor1, BGColor2, BGAngle);
                e.Graphics.FillRectangle(brush, this.ClientRectangle);
                brush.Dispose();       
            }
            else
            {
                base.OnPaintBackground(e);
            }
        }
        
        
        
        
        
        
        /// <summary>
        /// Every public Refresh forces a full rebuild of the cached bitmap; internal repaints call
        /// base.Refresh to skip the rebuild.
        /// </summary>
        public override void Refresh()
        {
            m_fRefreshBitmap = true;

            base.Refresh();
        }


        /// <summary>
        /// Renders objects, borders and the crosshair directly onto g without using the bitmap, for
        /// example onto a printer page. Objects are clipped to one pixel inside ClientRect. The
        /// clip is then widened by one pixel on every side for the borders and crosshair, and the
        /// caller's clip is restored at the end.
        /// </summary>
        public void Print(Graphics g, Rectangle ClientRect)
        {
            Rectangle _r = ClientRect;
            _r.Y += Padding.Top;
            _r.X += Padding.Left;


            Region oldClip = g.Clip;
            Region reg = new Region(new Rectangle(ClientRect.X, ClientRect.Y, ClientRect.Width - 1, ClientRect.Height - 1));
            g.Clip = reg;

            _Paint(g, ref _r);

            reg.Dispose();

            reg = new Region(new Rectangle(ClientRect.X - 1, ClientRect.Y - 1, ClientRect.Width + 1, ClientRect.Height + 1));
            g.Clip = reg;
            _PaintBorders(g, ref _r);

            if (m_fCrosshair01Visible)
                m_Crosshair01.Paint(g, ref _r);


            g.Clip = oldClip;

            reg.Dispose();
        }



        #endregion

        #region Framework-generated code

        /// <summary> 
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            // Disposes designer-created components only when called from Dispose, not from the
            // finalizer.
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            if (disposing)
            {
                if (m_Bitmap != null)
                {
                    m_Bitmap.Dispose();
                    m_Bitmap = null;
                }
                if (m_PenZoomRect != null)
                {
                    m_PenZoomRect.Dispose();
                }
                if (m_Crosshair01 != null && m_Crosshair01.Pen != null)
                {
                    m_Crosshair01.Pen.Dispose();
                }
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        /// <summary>
        /// Designer-maintained setup: creates the components container and sets font-based auto
        /// scaling.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
        }

        #endregion
        #endregion
    }

}
