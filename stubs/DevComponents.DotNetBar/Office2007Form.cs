// Stand-in for the commercial DevComponents DotNetBar control library, written only with the members this project calls.
using System.Windows.Forms;

namespace DevComponents.DotNetBar
{
    /// <summary>A plain form (the custom window frame is not drawn).</summary>
    public class Office2007Form : Form
    {
        protected virtual bool IsCustomFormStyleEnabled()
        {
            return false;
        }
    }
}
