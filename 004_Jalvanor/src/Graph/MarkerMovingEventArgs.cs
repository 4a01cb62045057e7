using System;

namespace Jalvanor.Graph
{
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
