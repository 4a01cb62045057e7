// Stand-in for the commercial DevComponents DotNetBar control library, written only with the members this project calls.
using System.Drawing;
using System.Windows.Forms;

namespace DevComponents.DotNetBar
{
    public class LabelItem : BaseItem
    {
        private eBorderType m_eBorderType;

        public LabelItem() : base(new Label { AutoSize = true, TextAlign = ContentAlignment.MiddleCenter })
        {
        }

        public Color ForeColor
        {
            get { return Control.ForeColor; }
            set { Control.ForeColor = value; }
        }

        public eBorderType BorderType
        {
            get { return m_eBorderType; }
            set { m_eBorderType = value; ((Label)Control).BorderStyle = value == eBorderType.None ? BorderStyle.None : BorderStyle.FixedSingle; }
        }
    }
}
