// Stand-in for the Word host program: tables. A table is put in at the start of the range it is added at;
// its cells are ranges of the story, each ending with the end-of-cell mark '\a'.
using System.Drawing;
using System.IO;
using System.Text;

namespace OfficeStandIns.Word
{
    public class Tables
    {
        private readonly Story m_Story;

        internal Tables(Story Story) { m_Story = Story; }

        /// <summary>
        /// The table goes in before Range.Start and the range's own text stays, unlike Word, where
        /// a table replaces a range that is not collapsed.
        /// </summary>
        public Table Add(Range Range, int NumRows, int NumColumns)
        {
            Table t = new Table(m_Story, Range.Start, NumRows, NumColumns);
            m_Story.Tables.Add(t);
            return t;
        }
    }

    public class Table
    {
        private readonly Story m_Story;
        private readonly Cell[,] m_Cells;

        internal Table(Story Story, int Position, int NumRows, int NumColumns)
        {
            m_Story = Story;
            m_Cells = new Cell[NumRows, NumColumns];
            Position = Story.Insert(Position, new string('\a', NumRows * NumColumns));
            for (int r = 0; r < NumRows; r++)
                for (int c = 0; c < NumColumns; c++, Position++)
                    m_Cells[r, c] = new Cell(Story.NewRange(Position, Position + 1));
        }

        public Borders Borders { get; } = new Borders();
        internal int Start { get { return m_Cells[0, 0].Range.Start; } }
        internal int End { get { return m_Cells[m_Cells.GetLength(0) - 1, m_Cells.GetLength(1) - 1].Range.End; } }

        public Cell Cell(int Row, int Column)
        {
            return m_Cells[Row - 1, Column - 1];
        }

        /// <summary>the columns share the text width of the page equally</summary>
        public Column Columns(int Index)
        {
            // Index is ignored and each call gives a new Column, so a Width set on it changes
            // nothing, unlike Word, where setting a column's width resizes that column of the
            // table.
            PageSetup ps = m_Story.Document.PageSetup;
            return new Column((ps.PageWidth - ps.LeftMargin - ps.RightMargin) / m_Cells.GetLength(1));
        }

        public void Select()
        {
            m_Story.Document.Application.Selection.Select(m_Story.Document, Start, End);
        }

        internal string Render()
        {
            StringBuilder sb = new StringBuilder();
            for (int r = 0; r < m_Cells.GetLength(0); r++)
            {
                sb.Append("|");
                for (int c = 0; c < m_Cells.GetLength(1); c++)
                {
                    Range rg = m_Cells[r, c].Range;
                    sb.Append(" " + m_Story.Render(rg.Start, rg.End - 1, false).Replace("\n", " / ") + " |");
                }
                sb.Append("\n");
            }
            return sb.ToString();
        }
    }

    public class Cell
    {
        internal Cell(Range Range) { this.Range = Range; }

        public Range Range { get; }
    }

    public class Column
    {
        internal Column(float Width) { this.Width = Width; }

        public float Width { get; set; }
    }

    /// <summary>pictures in the text: one character each, at the start of the range</summary>
    public class InlineShapes
    {
        private readonly Story m_Story;
        private readonly Range m_Range;

        internal InlineShapes(Story Story, Range Range)
        {
            m_Story = Story;
            m_Range = Range;
        }

        public void AddPicture(string FileName)
        {
            m_Story.InsertPicture(m_Range.Start, Describe(FileName));
        }

        internal static string Describe(string FileName)
        {
            using (Image img = Image.FromFile(FileName))
                return "picture " + img.Width + " x " + img.Height + " px, " + new FileInfo(FileName).Length + " bytes";
        }
    }
}
