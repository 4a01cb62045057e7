// Stand-in for the commercial DevComponents DotNetBar control library, written only with the members this project calls.
// The tabs of a TabControl; their headers are kept in the tab strip in the same order.
using System.Collections.ObjectModel;

namespace DevComponents.DotNetBar
{
    public class TabsCollection : Collection<TabItem>
    {
        private readonly TabControl m_Owner;

        internal TabsCollection(TabControl owner)
        {
            m_Owner = owner;
        }

        protected override void InsertItem(int index, TabItem item)
        {
            TabItem selected = m_Owner.SelectedTab;
            base.InsertItem(index, item);
            item.Parent = m_Owner;
            m_Owner.Strip.Controls.Add(item.Header);
            m_Owner.Strip.Controls.SetChildIndex(item.Header, index);
            m_Owner.TabsChanged(selected);
        }

        protected override void RemoveItem(int index)
        {
            TabItem selected = m_Owner.SelectedTab;
            Release(this[index]);
            base.RemoveItem(index);
            m_Owner.TabsChanged(selected);
        }

        protected override void ClearItems()
        {
            foreach (TabItem item in this) Release(item);
            base.ClearItems();
            m_Owner.TabsChanged(null);
        }

        private void Release(TabItem item)
        {
            item.Parent = null;
            m_Owner.Strip.Controls.Remove(item.Header);
            if (item.AttachedControl != null) item.AttachedControl.Visible = false;
        }
    }
}
