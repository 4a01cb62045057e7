// Stand-in for the commercial DevComponents DotNetBar control library, written only with the members this project calls.
// A tool bar: lays out its items' controls in a row.
using System.ComponentModel;
using System.Windows.Forms;

namespace DevComponents.DotNetBar
{
    public class Bar : FlowLayoutPanel, ISupportInitialize
    {
        public Bar()
        {
            WrapContents = false;
            Items = new SubItemsCollection(this);
        }

        public SubItemsCollection Items { get; }
        public eDotNetBarStyle Style { get; set; }

        public void BeginInit()
        {
        }

        public void EndInit()
        {
        }
    }
}
