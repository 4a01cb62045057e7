using System;

namespace Jalvanor.Graph
{
    /// <summary>
    /// Raised through UserZoomed with the value limits of a rubber-band rectangle. The pane does
    /// not change its own axis limits, so the handler has to set XMin, XMax, YMin and YMax and
    /// redraw.
    /// </summary>
    public delegate void UserZoomedDelegate(GraphPane sender, UserZoomedEventArgs e);

    public class UserZoomedEventArgs : EventArgs
    {
        private float m_rXMin;
        private float m_rXMax;
        private float m_rYMin;
        private float m_rYMax;

        public UserZoomedEventArgs(float xmin, float xmax, float ymin, float ymax)
        {
            m_rXMin = xmin;
            m_rXMax = xmax;
            m_rYMin = ymin;
            m_rYMax = ymax;
        }

        public float XMin
        {
            get { return m_rXMin; }
        }

        public float XMax
        {
            get { return m_rXMax; }
        }

        public float YMin
        {
            get { return m_rYMin; }
        }

        public float YMax
        {
            get { return m_rYMax; }
        }
    }
}
