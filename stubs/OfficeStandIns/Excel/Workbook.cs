// Stand-in for the Excel host program: a workbook and its sheets. A new sheet goes in before the
// active sheet and becomes the active one, as in Excel.
using System.Collections.Generic;
using System.Text;

namespace OfficeStandIns.Excel
{
    public class Workbook
    {
        private readonly string m_strName;

        internal Workbook(string Name, int CountSheets)
        {
            m_strName = Name;
            Sheets = new Sheets();
            for (int i = 0; i < CountSheets; i++) Sheets.Items.Add(new Worksheet("Sheet" + (i + 1)));
        }

        public Sheets Sheets { get; }

        internal string Render()
        {
            StringBuilder sb = new StringBuilder("Excel workbook (stand-in): " + m_strName + "\n");
            foreach (Worksheet s in Sheets.Items) sb.Append(s.Render());
            return sb.ToString();
        }
    }

    public class Sheets
    {
        private int m_nActive;

        internal List<Worksheet> Items { get; } = new List<Worksheet>();

        public int Count { get { return Items.Count; } }
        public Worksheet this[int Index] { get { return Items[Index - 1]; } }

        public Worksheet Add()
        {
            Worksheet s = new Worksheet("Sheet" + (Items.Count + 1));
            Items.Insert(m_nActive, s);
            return s;
        }
    }
}
