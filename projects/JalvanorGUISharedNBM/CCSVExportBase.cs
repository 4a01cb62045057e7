/*
 * Provides an overridable hook for exporting a dataset to CSV; the base version writes nothing.
 */
using System.IO;
using System.Windows.Forms;

using Jalvanor.Datasets.NBM;
using Jalvanor.Constants.NBM;

namespace Jalvanor.NBM_TS
{
    public class CCSVExportBase
    {
        public virtual void ExportToCSV(CDataset Dataset, StreamWriter swCSV)
        {
        }
    }
}
