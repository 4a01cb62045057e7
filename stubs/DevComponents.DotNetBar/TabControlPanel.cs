// Stand-in for the commercial DevComponents DotNetBar control library, written only with the members this project calls.

namespace DevComponents.DotNetBar
{
    /// <summary>The page of a TabItem: setting TabItem also makes this panel the tab's AttachedControl.</summary>
    public class TabControlPanel : PanelEx
    {
        private TabItem m_TabItem;

        public TabItem TabItem
        {
            get { return m_TabItem; }
            set { m_TabItem = value; if (value != null) value.AttachedControl = this; }
        }
    }
}
