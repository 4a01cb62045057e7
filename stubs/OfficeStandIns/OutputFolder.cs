// Stand-ins for the Word and Excel host programs: where they save what the program wrote into them
// (OFFICE_STANDINS_DIR, else <temp>/office-standins), one plain text file per document or workbook.
using System;
using System.IO;
using System.Text;
using System.Threading;

namespace OfficeStandIns
{
    internal static class OutputFolder
    {
        private static int s_nCount;

        public static string Path
        {
            get
            {
                string str = Environment.GetEnvironmentVariable("OFFICE_STANDINS_DIR");
                return string.IsNullOrEmpty(str) ? System.IO.Path.Combine(System.IO.Path.GetTempPath(), "office-standins") : str;
            }
        }

        /// <summary>writes Text to a new file named after the program and the time; returns its path</summary>
        public static string Save(string Program, string Text)
        {
            Directory.CreateDirectory(Path);
            string strFile = System.IO.Path.Combine(Path, Program + "-" + DateTime.Now.ToString("yyyyMMdd-HHmmss-fff") + "-" + Interlocked.Increment(ref s_nCount) + ".txt");
            File.WriteAllText(strFile, Text, Encoding.UTF8);
            return strFile;
        }
    }
}
