// Stand-in for the Excel host program, made by CreateObject("Excel.Application") through its ProgId.
// It keeps the cells the program writes into its workbooks; when it is made visible (the user gets
// the workbooks) it saves each workbook as a plain text file into the stand-ins' output folder
// (OFFICE_STANDINS_DIR, else <temp>/office-standins): each sheet by name, one line per row, the
// cells separated by tabs.
using System.Collections.Generic;
using System.Runtime.InteropServices;

namespace OfficeStandIns.Excel
{
    [ProgId("Excel.Application")]
    public class Application
    {
        private readonly List<Workbook> m_Workbooks = new List<Workbook>();
        private bool m_fVisible;

        public Application()
        {
            Workbooks = new Workbooks(this, m_Workbooks);
        }

        public Workbooks Workbooks { get; }
        public int SheetsInNewWorkbook { get; set; } = 1;
        public bool UserControl { get; set; }

        public bool Visible
        {
            get { return m_fVisible; }
            set
            {
                m_fVisible = value;
                if (value) foreach (Workbook w in m_Workbooks) OutputFolder.Save("Excel", w.Render());
            }
        }
    }

    public class Workbooks
    {
        private readonly Application m_Application;
        private readonly List<Workbook> m_Workbooks;

        internal Workbooks(Application Application, List<Workbook> Workbooks)
        {
            m_Application = Application;
            m_Workbooks = Workbooks;
        }

        /// <summary>a new workbook with SheetsInNewWorkbook empty sheets</summary>
        public Workbook Add()
        {
            Workbook w = new Workbook("Book" + (m_Workbooks.Count + 1), m_Application.SheetsInNewWorkbook);
            m_Workbooks.Add(w);
            return w;
        }
    }
}
