// Stand-in for the commercial DevComponents DotNetBar control library, written only with the members this project calls.
// A tab of a TabControl: shown as a header button in the tab strip; its AttachedControl is the page.
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace DevComponents.DotNetBar
{
    public class TabItem : Component
    {
        private Control m_AttachedControl;
        private eTabItemColor m_ePredefinedColor;

        public TabItem()
        {
            Header.Click += (s, e) => Parent?.Select(this);
        }

        public TabItem(IContainer container) : this()
        {
            container.Add(this);
        }

        internal RadioButton Header { get; } = new RadioButton { Appearance = Appearance.Button, AutoCheck = false, AutoSize = true, Margin = new Padding(1, 2, 1, 0) };
        internal TabControl Parent { get; set; }
        public string Name { get; set; }
        public object Tag { get; set; }

        public string Text
        {
            get { return Header.Text; }
            set { Header.Text = value; }
        }

        /// <summary>The page shown while this tab is selected (it must be in the TabControl's Controls).</summary>
        public Control AttachedControl
        {
            get { return m_AttachedControl; }
            set { m_AttachedControl = value; Parent?.UpdateTabs(); }
        }

        public eTabItemColor PredefinedColor
        {
            get { return m_ePredefinedColor; }
            set
            {
                m_ePredefinedColor = value;
                Header.BackColor = value == eTabItemColor.Default ? SystemColors.Control : ControlPaint.LightLight(Color.FromName(value.ToString()));
            }
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing) Header.Dispose();
            base.Dispose(disposing);
        }
    }
}
