// Stand-in for the commercial DevComponents DotNetBar control library, written only with the members this project calls.
using System.ComponentModel;

namespace DevComponents.DotNetBar
{
    public delegate void TabStripTabChangingEventHandler(object sender, TabStripTabChangingEventArgs e);

    /// <summary>Set Cancel to keep the old tab.</summary>
    public class TabStripTabChangingEventArgs : CancelEventArgs
    {
        public TabStripTabChangingEventArgs(TabItem oldTab, TabItem newTab)
        {
            OldTab = oldTab;
            NewTab = newTab;
        }

        public TabItem OldTab { get; }
        public TabItem NewTab { get; }
    }
}
