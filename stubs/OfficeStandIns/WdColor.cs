// Stand-in for the Word interop assembly's WdColor enum (Microsoft.Office.Interop.Word), with the one value the VB part names.
namespace Microsoft.Office.Interop.Word
{
    public enum WdColor
    {
        wdColorAutomatic = -16777216
    }
}
