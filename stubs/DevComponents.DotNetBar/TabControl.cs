// Stand-in for the commercial DevComponents DotNetBar control library, written only with the members this project calls.
// A tab strip over the pages: the selected tab's AttachedControl is shown, the others' are hidden.
// Selecting another tab (header click, SelectedTab, SelectedTabIndex) raises SelectedTabChanging
// (cancellable), then SelectedTabChanged. When tabs are added or removed the selection is kept
// (the first tab when none is selected) without events.
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace DevComponents.DotNetBar
{
    public class TabControl : Control, ISupportInitialize
    {
        private const int STRIP_HEIGHT = 26;
        private int m_nSelectedTabIndex = -1;
        private Font m_SelectedTabFont;

        public TabControl()
        {
            SetStyle(ControlStyles.SupportsTransparentBackColor, true);
            Strip = new FlowLayoutPanel { WrapContents = false, Height = STRIP_HEIGHT };
            Controls.Add(Strip);
            Tabs = new TabsCollection(this);
        }

        internal FlowLayoutPanel Strip { get; }
        public TabsCollection Tabs { get; }
        public ColorScheme ColorScheme { get; } = new ColorScheme();
        public bool CanReorderTabs { get; set; }
        public eTabLayoutType TabLayoutType { get; set; }

        public Font SelectedTabFont
        {
            get { return m_SelectedTabFont; }
            set { m_SelectedTabFont = value; UpdateTabs(); }
        }

        public event TabStripTabChangingEventHandler SelectedTabChanging;
        public event TabStripTabChangedEventHandler SelectedTabChanged;

        public TabItem SelectedTab
        {
            get { return m_nSelectedTabIndex >= 0 && m_nSelectedTabIndex < Tabs.Count ? Tabs[m_nSelectedTabIndex] : null; }
            set { Select(value); }
        }

        /// <summary>May be set before the tabs are added (as the designer does).</summary>
        public int SelectedTabIndex
        {
            get { return m_nSelectedTabIndex; }
            set
            {
                if (value >= 0 && value < Tabs.Count) Select(Tabs[value]);
                else { m_nSelectedTabIndex = value; UpdateTabs(); }
            }
        }

        /// <summary>Pages are laid out (docked) below the tab strip.</summary>
        public override Rectangle DisplayRectangle
        {
            get { return new Rectangle(0, STRIP_HEIGHT, Width, System.Math.Max(0, Height - STRIP_HEIGHT)); }
        }

        /// <summary>Makes a tab with a page (a TabControlPanel filling the page area) and adds both.</summary>
        public TabItem CreateTab(string text)
        {
            TabControlPanel panel = new TabControlPanel { Dock = DockStyle.Fill };
            TabItem tab = new TabItem { Text = text };
            Controls.Add(panel);
            panel.TabItem = tab;
            Tabs.Add(tab);
            return tab;
        }

        internal void Select(TabItem newTab)
        {
            TabItem oldTab = SelectedTab;
            if (newTab == oldTab || !Tabs.Contains(newTab)) return;
            TabStripTabChangingEventArgs e = new TabStripTabChangingEventArgs(oldTab, newTab);
            SelectedTabChanging?.Invoke(this, e);
            if (e.Cancel) return;
            m_nSelectedTabIndex = Tabs.IndexOf(newTab);
            UpdateTabs();
            SelectedTabChanged?.Invoke(this, new TabStripTabChangedEventArgs(oldTab, newTab));
        }

        internal void TabsChanged(TabItem selected)
        {
            int index = Tabs.IndexOf(selected);
            if (selected == null && m_nSelectedTabIndex >= 0 && m_nSelectedTabIndex < Tabs.Count) index = m_nSelectedTabIndex;
            m_nSelectedTabIndex = index < 0 && Tabs.Count > 0 ? 0 : index;
            UpdateTabs();
        }

        internal void UpdateTabs()
        {
            for (int n = 0; n < Tabs.Count; n++)
            {
                TabItem tab = Tabs[n];
                bool fSelected = n == m_nSelectedTabIndex;
                tab.Header.Checked = fSelected;
                tab.Header.Font = fSelected && m_SelectedTabFont != null ? m_SelectedTabFont : Font;
                if (tab.AttachedControl == null) continue;
                tab.AttachedControl.Visible = fSelected;
                if (fSelected) tab.AttachedControl.BringToFront();
            }
        }

        protected override void OnLayout(LayoutEventArgs levent)
        {
            base.OnLayout(levent);
            Strip.SetBounds(0, 0, Width, STRIP_HEIGHT);
        }

        public void BeginInit()
        {
        }

        public void EndInit()
        {
        }
    }
}
