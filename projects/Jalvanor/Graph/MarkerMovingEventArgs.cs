using System;

namespace Jalvanor.Graph
{
    /// <summary>
    /// Raised through MarkerMoving whenever the crosshair is moved by mouse, arrow keys or the
    /// application. A handler can replace the point and set Handled to decide where the crosshair
    /// lands.
    /// </summary>
    public delegate void MarkerMovingDelegate(GraphPane sender, MarkerMovingEventArgs e);

    public class MarkerMovingEventArgs : EventArgs
    {
        public enum teMode
        {
            LeftArrow,
            RightArrow,
            Mouse,
            Application
        }

        private teMode m_eMoveMode;
        public bool Handled;
        public System.Drawing.PointF Point;

        public MarkerMovingEventArgs( teMode moveMode )
        {
            m_eMoveMode = moveMode;
        }

        public teMode MoveMode
        {
            get { return m_eMoveMode; }
        }
    }
}
