// Stand-in for the Word host program: the text of a document part (body, header, text box).
// As in Word, the text is one string: '\r' ends a paragraph, '\a' ends a table cell, '\f' is a page
// or section break, '\u0001' stands for an inline picture; the last '\r' is the document's final
// paragraph mark, after which nothing can be inserted. Ranges are live: every range made on the
// story moves with insertions before it, as Word's ranges do.
using System.Collections.Generic;
using System.Text;

namespace OfficeStandIns.Word
{
    internal class Story
    {
        private readonly StringBuilder m_Text = new StringBuilder("\r");
        private readonly List<Range> m_Ranges = new List<Range>();

        public Story(Document Document) { this.Document = Document; }

        public Document Document { get; }
        public List<string> Pictures { get; } = new List<string>();   // descriptions, in text order
        public List<Table> Tables { get; } = new List<Table>();
        public int Length { get { return m_Text.Length; } }
        public char this[int Index] { get { return m_Text[Index]; } }
        public string Text { get { return m_Text.ToString(); } }

        public Range NewRange(int Start, int End)
        {
            Range r = new Range(this, Start, End);
            m_Ranges.Add(r);
            return r;
        }

        /// <summary>inserts Text at Position (never after the final paragraph mark) and moves the
        /// ranges behind it; returns the position the text went to</summary>
        public int Insert(int Position, string Text)
        {
            Text = Text.Replace("\r\n", "\r").Replace('\n', '\r');
            if (Position > m_Text.Length - 1) Position = m_Text.Length - 1;
            m_Text.Insert(Position, Text);
            foreach (Range r in m_Ranges) r.Moved(Position, Text.Length);
            return Position;
        }

        public void InsertPicture(int Position, string Description)
        {
            Position = Insert(Position, "\u0001");
            Pictures.Insert(CountBefore('\u0001', Position), Description);
        }

        public int CountBefore(char c, int Position)
        {
            int n = 0;
            for (int i = 0; i < Position; i++) if (m_Text[i] == c) n++;
            return n;
        }

        /// <summary>the paragraphs as [start, end) with the end after their mark</summary>
        public List<int[]> Paragraphs()
        {
            List<int[]> l = new List<int[]>();
            int s = 0;
            for (int i = 0; i < m_Text.Length; i++)
            {
                if (m_Text[i] == '\r' || m_Text[i] == '\a')
                {
                    l.Add(new[] { s, i + 1 });
                    s = i + 1;
                }
            }
            return l;
        }

        /// <summary>the text as plain lines: tables (unless inside one) as rows of cells, pictures and
        /// breaks named</summary>
        public string Render(int Start, int End, bool Tables = true)
        {
            StringBuilder sb = new StringBuilder();
            for (int i = Start; i < End; i++)
            {
                Table t = Tables ? this.Tables.Find(x => x.Start == i) : null;
                if (t != null)
                {
                    sb.Append(t.Render());
                    i = t.End - 1;
                    continue;
                }
                switch (m_Text[i])
                {
                    case '\r': sb.Append('\n'); break;
                    case '\a': sb.Append(" | "); break;
                    case '\f': sb.Append(Document.IsSectionStart(this, i + 1) ? "\n----- section break -----\n" : "\n----- page break -----\n"); break;
                    case '\u0001': sb.Append("[" + Pictures[CountBefore('\u0001', i)] + "]"); break;
                    default: sb.Append(m_Text[i]); break;
                }
            }
            return sb.ToString();
        }
    }
}
