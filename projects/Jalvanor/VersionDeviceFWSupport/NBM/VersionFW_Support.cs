/*
 * Holds a single shared System.Version value, 2.2.4, for other code to read.
 */
namespace Jalvanor.VersionDeviceFWSupport.NBM
{
    public static class VersionFW_Support
    {
        public static System.Version Version_DeviceFW_SUPPORT_HP01 = new System.Version(2, 2, 4);
    }
}
