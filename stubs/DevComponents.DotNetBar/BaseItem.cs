// Stand-in for the commercial DevComponents DotNetBar control library, written only with the members this project calls.
// An item is shown by a plain control of its own (Control); its properties go to that control.
using System;
using System.ComponentModel;
using System.Windows.Forms;

namespace DevComponents.DotNetBar
{
    public abstract class BaseItem : Component
    {
        internal static readonly ToolTip ToolTips = new ToolTip();
        private bool m_fVisible = true;
        private bool m_fEnabled = true;
        private bool m_fBeginGroup;
        private string m_strTooltip;

        protected BaseItem(Control control)
        {
            Control = control;
        }

        /// <summary>The control that shows this item (put it into a form or tool bar to show the item).</summary>
        public Control Control { get; }
        public string Name { get; set; }

        public virtual string Text
        {
            get { return Control.Text; }
            set { Control.Text = value; }
        }

        public bool Visible
        {
            get { return m_fVisible; }
            set { m_fVisible = value; Control.Visible = value; }
        }

        public bool Enabled
        {
            get { return m_fEnabled; }
            set { m_fEnabled = value; Control.Enabled = value; }
        }

        public string Tooltip
        {
            get { return m_strTooltip; }
            set { m_strTooltip = value; ToolTips.SetToolTip(Control, value); }
        }

        /// <summary>Starts a new group: the item keeps a wider gap to the one before.</summary>
        public bool BeginGroup
        {
            get { return m_fBeginGroup; }
            set { m_fBeginGroup = value; Control.Margin = new Padding(value ? 12 : 3, 3, 3, 3); }
        }

        public event EventHandler Click;

        internal void RaiseClick()
        {
            Click?.Invoke(this, EventArgs.Empty);
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing) Control.Dispose();
            base.Dispose(disposing);
        }
    }
}
