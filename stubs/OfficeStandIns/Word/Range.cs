// Stand-in for the Word host program: a range of a story's text, [Start, End), that moves with the
// text. Inserting text after a range ending in the final paragraph mark or a cell's end mark puts
// the text before that mark, as in Word; the range then takes in the new text. Font and paragraph
// format are kept on the range they were set on; they do not change the text.
using System;

namespace OfficeStandIns.Word
{
    public class Range
    {
        private readonly Story m_Story;

        internal Range(Story Story, int Start, int End)
        {
            m_Story = Story;
            this.Start = Start;
            this.End = End;
        }

        public int Start { get; internal set; }
        public int End { get; internal set; }
        public Font Font { get; } = new Font();
        public ParagraphFormat ParagraphFormat { get; } = new ParagraphFormat();
        public InlineShapes InlineShapes { get { return new InlineShapes(m_Story, this); } }
        public Tables Tables { get { return new Tables(m_Story); } }
        internal Story Story { get { return m_Story; } }

        public void InsertAfter(string Text)
        {
            int nPos = End;
            if (nPos > Start && m_Story[nPos - 1] == '\a') nPos--;
            nPos = m_Story.Insert(nPos, Text);
            End = Math.Max(End, nPos + Text.Replace("\r\n", "\r").Length);
        }

        public void InsertParagraphAfter()
        {
            InsertAfter("\r");
        }

        /// <summary>1 (wdCollapseStart) or 0 (wdCollapseEnd)</summary>
        public void Collapse(int Direction = 1)
        {
            if (Direction == 1) End = Start; else Start = End;
        }

        /// <summary>7 (wdPageBreak) or 2 (wdSectionBreakNextPage): the break replaces the range</summary>
        public void InsertBreak(int Type = 7)
        {
            if (Start != End) throw new NotSupportedException("stand-in: breaks are inserted at collapsed ranges");
            if (Type != 7 && Type != 2) throw new ArgumentException("break type " + Type);
            int nPos = m_Story.Insert(Start, "\f");
            Start = End = nPos + 1;
            if (Type == 2) m_Story.Document.SplitSection(nPos + 1);
        }

        public void Select()
        {
            m_Story.Document.Application.Selection.Select(m_Story.Document, Start, End);
        }

        /// <summary>1 (wdStatisticLines): the lines of the range, one per paragraph or line break</summary>
        public int ComputeStatistics(int Statistic)
        {
            if (Statistic != 1) throw new ArgumentException("statistic " + Statistic);
            int nLines = 0;
            bool fText = false;
            for (int i = Start; i < End; i++)
            {
                char c = m_Story[i];
                if (c == '\r' || c == '\a' || c == '\v') { nLines++; fText = false; }
                else fText = true;
            }
            return fText ? nLines + 1 : nLines;
        }

        internal void Moved(int Position, int Count)
        {
            if (Start > Position) Start += Count;
            if (End > Position) End += Count;
        }
    }
}
