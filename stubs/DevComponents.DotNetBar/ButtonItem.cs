// Stand-in for the commercial DevComponents DotNetBar control library, written only with the members this project calls.
// Shown as a button with image and text; a click on it raises Click with the item as sender.
using System.Drawing;
using System.Windows.Forms;

namespace DevComponents.DotNetBar
{
    public class ButtonItem : BaseItem
    {
        public ButtonItem() : base(new Button { AutoSize = true, AutoSizeMode = AutoSizeMode.GrowAndShrink, TextImageRelation = TextImageRelation.ImageAboveText })
        {
            Control.Click += (s, e) => RaiseClick();
        }

        public Image Image
        {
            get { return ((Button)Control).Image; }
            set { ((Button)Control).Image = value; }
        }

        public bool CanCustomize { get; set; }
    }
}
