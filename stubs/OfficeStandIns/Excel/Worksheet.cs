// Stand-in for the Excel host program: a sheet of cells. A value given as text with a leading
// apostrophe is kept as that text without the apostrophe, as in Excel. Saved, a cell shows its
// value; numbers formatted as a date or time show as such (ISO).
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Text;

namespace OfficeStandIns.Excel
{
    public class Worksheet
    {
        private readonly Dictionary<long, Range> m_Cells = new Dictionary<long, Range>();
        private readonly Dictionary<int, double> m_ColumnWidths = new Dictionary<int, double>();

        internal Worksheet(string Name) { this.Name = Name; }

        public string Name { get; set; }

        public Range Cells(int Row, int Column)
        {
            long nKey = ((long)Row << 32) | (uint)Column;
            if (!m_Cells.ContainsKey(nKey)) m_Cells[nKey] = new Range(this, Row, Column);
            return m_Cells[nKey];
        }

        public Range Columns(int Column)
        {
            return new Range(this, 0, Column);
        }

        /// <summary>the column as wide as its longest shown value</summary>
        internal void AutoFit(int Column)
        {
            double rWidth = 8.43;
            foreach (Range r in m_Cells.Values)
                if (r.Column == Column) rWidth = Math.Max(rWidth, r.Text.Length + 1);
            m_ColumnWidths[Column] = rWidth;
        }

        internal string Render()
        {
            StringBuilder sb = new StringBuilder("=== sheet " + Name + " ===\n");
            int nRows = 0;
            foreach (Range r in m_Cells.Values) nRows = Math.Max(nRows, r.Row);
            for (int nRow = 1; nRow <= nRows; nRow++)
            {
                List<Range> l = new List<Range>();
                foreach (Range r in m_Cells.Values) if (r.Row == nRow && r.Value != null) l.Add(r);
                l.Sort((a, b) => a.Column.CompareTo(b.Column));
                int nCol = 1;
                foreach (Range r in l)
                {
                    for (; nCol < r.Column; nCol++) sb.Append('\t');
                    sb.Append(r.Text.Replace('\t', ' ').Replace('\r', ' ').Replace('\n', ' '));
                }
                sb.Append('\n');
            }
            return sb.ToString();
        }
    }

    /// <summary>a cell, or a whole column (Row 0)</summary>
    public class Range
    {
        private readonly Worksheet m_Sheet;
        private object m_Value;

        internal Range(Worksheet Sheet, int Row, int Column)
        {
            m_Sheet = Sheet;
            this.Row = Row;
            this.Column = Column;
        }

        internal int Row { get; }
        internal int Column { get; }
        public string NumberFormat { get; set; } = "General";
        public int HorizontalAlignment { get; set; } = 1;

        public object Value
        {
            get { return m_Value; }
            set
            {
                string str = value as string;
                m_Value = (str != null && str.StartsWith("'")) ? str.Substring(1) : value;
            }
        }

        public void AutoFit()
        {
            m_Sheet.AutoFit(Column);
        }

        /// <summary>the value as shown: numbers with a date/time format as ISO date and/or time</summary>
        internal string Text
        {
            get
            {
                if (m_Value is double || m_Value is float || m_Value is int)
                {
                    double d = Convert.ToDouble(m_Value, CultureInfo.InvariantCulture);
                    string f = NumberFormat.ToLowerInvariant();
                    bool fDate = f.Contains("y") || f.Contains("d"), fTime = f.Contains("h") || f.Contains("s");
                    if (fDate || fTime)
                        return DateTime.FromOADate(d).ToString((fDate ? "yyyy-MM-dd" : "") + (fDate && fTime ? " " : "") + (fTime ? "HH:mm:ss" : ""), CultureInfo.InvariantCulture);
                    return d.ToString("R", CultureInfo.InvariantCulture);
                }
                return Convert.ToString(m_Value, CultureInfo.InvariantCulture) ?? string.Empty;
            }
        }
    }
}
