// Stand-in for the commercial DevComponents DotNetBar control library, written only with the members this project calls.
// Items of a container; with a host control, the items' controls are kept in the host in the same order.
using System.Collections.ObjectModel;
using System.Windows.Forms;

namespace DevComponents.DotNetBar
{
    public class SubItemsCollection : Collection<BaseItem>
    {
        private readonly Control m_Host;

        internal SubItemsCollection(Control host)
        {
            m_Host = host;
        }

        public void AddRange(BaseItem[] items)
        {
            foreach (BaseItem item in items) Add(item);
        }

        protected override void InsertItem(int index, BaseItem item)
        {
            base.InsertItem(index, item);
            if (m_Host == null) return;
            m_Host.Controls.Add(item.Control);
            m_Host.Controls.SetChildIndex(item.Control, index);
        }

        protected override void RemoveItem(int index)
        {
            Release(this[index]);
            base.RemoveItem(index);
        }

        protected override void ClearItems()
        {
            foreach (BaseItem item in this) Release(item);
            base.ClearItems();
        }

        private void Release(BaseItem item)
        {
            if (m_Host != null && item.Control.Parent == m_Host) m_Host.Controls.Remove(item.Control);
        }
    }
}
