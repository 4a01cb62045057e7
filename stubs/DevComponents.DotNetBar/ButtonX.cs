// Stand-in for the commercial DevComponents DotNetBar control library, written only with the members this project calls.
// A button; with AutoExpandOnClick and sub items a click raises PopupOpen and drops down a menu of the sub items.
using System;
using System.Windows.Forms;

namespace DevComponents.DotNetBar
{
    public class ButtonX : Button
    {
        private string m_strTooltip;

        public ButtonX()
        {
            TextImageRelation = TextImageRelation.ImageBeforeText;
            SubItems = new SubItemsCollection(null);
        }

        public eButtonColor ColorTable { get; set; }
        public ColorScheme ColorScheme { get; } = new ColorScheme();
        public eDotNetBarStyle Style { get; set; }
        public bool AutoExpandOnClick { get; set; }
        public SubItemsCollection SubItems { get; }

        public string Tooltip
        {
            get { return m_strTooltip; }
            set { m_strTooltip = value; BaseItem.ToolTips.SetToolTip(this, value); }
        }

        public event EventHandler PopupOpen;

        /// <summary>Raises Click whatever the button's state (the project clicks buttons it has just disabled).</summary>
        public new void PerformClick()
        {
            OnClick(EventArgs.Empty);
        }

        protected override void OnClick(EventArgs e)
        {
            base.OnClick(e);
            if (!AutoExpandOnClick || SubItems.Count == 0) return;
            PopupOpen?.Invoke(this, EventArgs.Empty);
            if (ContextMenuStrip == null) ContextMenuStrip = new ContextMenuStrip();
            ContextMenuStrip.Items.Clear();
            foreach (BaseItem item in SubItems)
            {
                BaseItem subItem = item;
                ToolStripMenuItem menuItem = new ToolStripMenuItem(item.Text, (item as ButtonItem)?.Image, (s, a) => subItem.RaiseClick());
                menuItem.Enabled = item.Enabled;
                menuItem.Visible = item.Visible;
                ContextMenuStrip.Items.Add(menuItem);
            }
            ContextMenuStrip.Show(this, 0, Height);
        }
    }
}
