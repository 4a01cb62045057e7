// Stand-in for the commercial DevComponents DotNetBar control library, written only with the members this project calls.
// A group of items: its Control is a panel that lays out the sub items' controls in a row or a column.
using System.Drawing;
using System.Windows.Forms;

namespace DevComponents.DotNetBar
{
    public class ItemContainer : BaseItem
    {
        private eOrientation m_eLayoutOrientation;

        public ItemContainer() : base(new FlowLayoutPanel { AutoSize = true, AutoSizeMode = AutoSizeMode.GrowAndShrink, WrapContents = false, Margin = Padding.Empty })
        {
            SubItems = new SubItemsCollection(Control);
        }

        public SubItemsCollection SubItems { get; }

        public eOrientation LayoutOrientation
        {
            get { return m_eLayoutOrientation; }
            set
            {
                m_eLayoutOrientation = value;
                ((FlowLayoutPanel)Control).FlowDirection = value == eOrientation.Vertical ? FlowDirection.TopDown : FlowDirection.LeftToRight;
            }
        }

        public Size MinimumSize
        {
            get { return Control.MinimumSize; }
            set { Control.MinimumSize = value; }
        }

        public eHorizontalItemsAlignment HorizontalItemAlignment { get; set; }
        public eVerticalItemsAlignment VerticalItemAlignment { get; set; }
    }
}
