// Stand-in for the Word host program: a document with its body text, sections (each with its page
// setup), the primary page header, floating shapes and fields. Saved as a plain text file (see
// Application.Visible).
using System;
using System.Collections.Generic;
using System.Text;

namespace OfficeStandIns.Word
{
    public class Document
    {
        private readonly Story m_Body;
        private readonly List<Section> m_Sections = new List<Section>();

        internal Document(Application Application, string Name)
        {
            this.Application = Application;
            this.Name = Name;
            m_Body = new Story(this);
            m_Sections.Add(new Section(m_Body.NewRange(0, m_Body.Length), new HeaderFooter(this)));
            Shapes = new Shapes(this);
        }

        internal Application Application { get; }
        internal Story Body { get { return m_Body; } }
        internal string Name { get; }
        public Window ActiveWindow { get; } = new Window();
        public bool UserControl { get; set; }
        public Shapes Shapes { get; }
        public PageSetup PageSetup { get { return m_Sections[0].PageSetup; } }
        public Fields Fields { get { return new Fields(); } }
        public Paragraphs Paragraphs { get { return new Paragraphs(m_Body); } }
        public Sections Sections { get { return new Sections(m_Sections); } }

        public Range Range(int Start, int End)
        {
            return m_Body.NewRange(Start, End);
        }

        /// <summary>a section break just before Position: the section holding it ends there, the new
        /// one starts with its page setup</summary>
        internal void SplitSection(int Position)
        {
            Section s = SectionAt(Position - 1);
            Range r = m_Body.NewRange(Position, s.Range.End);
            s.Range.End = Position;
            Section sNew = new Section(r, s.Headers(1));
            sNew.PageSetup.CopyFrom(s.PageSetup);
            m_Sections.Insert(m_Sections.IndexOf(s) + 1, sNew);
        }

        internal Section SectionAt(int Position)
        {
            return m_Sections.FindLast(s => s.Range.Start <= Position);
        }

        internal bool IsSectionStart(Story Story, int Position)
        {
            return Story == m_Body && m_Sections.Exists(s => s.Range.Start == Position);
        }

        /// <summary>pages: one more at every break, and one more for every page the lines fill</summary>
        internal int CountPages()
        {
            int nPages = 0, nLines = 1, nStart = 0;
            string strText = m_Body.Text;
            for (int i = 0; i <= strText.Length; i++)
            {
                if (i == strText.Length || strText[i] == '\f')
                {
                    PageSetup ps = SectionAt(nStart).PageSetup;
                    // Pages are estimated at one line per 12 points of printable height, for
                    // example A4 portrait (841.9 - 72 - 72) / 12 gives 58 lines a page, whereas
                    // Word counts pages by laying out the text.
                    int nLinesPerPage = (int)((ps.PageHeight - ps.TopMargin - ps.BottomMargin) / 12f);
                    nPages += (nLines + nLinesPerPage - 1) / nLinesPerPage;
                    nLines = 1;
                    nStart = i + 1;
                }
                else if (strText[i] == '\r' || strText[i] == '\v') nLines++;
            }
            return nPages;
        }

        internal string Render()
        {
            StringBuilder sb = new StringBuilder();
            sb.Append("Word document (stand-in): " + Name + "\n");
            sb.Append("== page header ==\n");
            HeaderFooter hf = m_Sections[0].Headers(1);
            sb.Append(hf.Story.Render(0, hf.Story.Length - 1) + "\n");
            foreach (Shape s in hf.Shapes.Items) sb.Append(s.Render() + "\n");
            sb.Append("== shapes ==\n");
            foreach (Shape s in Shapes.Items) sb.Append(s.Render() + "\n");
            for (int i = 0; i < m_Sections.Count; i++)
            {
                Section s = m_Sections[i];
                sb.Append("== section " + (i + 1) + (s.PageSetup.Orientation == 1 ? " (landscape)" : " (portrait)") + " ==\n");
                sb.Append(m_Body.Render(s.Range.Start, Math.Min(s.Range.End, m_Body.Length - 1)) + "\n");
            }
            return sb.ToString();
        }
    }

    public class Paragraphs
    {
        private readonly Story m_Story;

        internal Paragraphs(Story Story) { m_Story = Story; }

        public int Count { get { return m_Story.Paragraphs().Count; } }

        public Paragraph this[int Index]
        {
            get
            {
                int[] p = m_Story.Paragraphs()[Index - 1];
                return new Paragraph(m_Story.NewRange(p[0], p[1]));
            }
        }
    }

    public class Paragraph
    {
        internal Paragraph(Range Range) { this.Range = Range; }

        public Range Range { get; }
    }

    public class Sections
    {
        private readonly List<Section> m_Sections;

        internal Sections(List<Section> Sections) { m_Sections = Sections; }

        public int Count { get { return m_Sections.Count; } }
        public Section this[int Index] { get { return m_Sections[Index - 1]; } }
    }

    /// <summary>a part of the document with its own page setup; all share the first one's header</summary>
    public class Section
    {
        private readonly HeaderFooter m_Header;

        internal Section(Range Range, HeaderFooter Header)
        {
            this.Range = Range;
            m_Header = Header;
        }

        public Range Range { get; }
        public PageSetup PageSetup { get; } = new PageSetup();

        /// <summary>1 (wdHeaderFooterPrimary)</summary>
        public HeaderFooter Headers(int Index)
        {
            // Only the primary header is served, while Word also serves the first-page and
            // even-page headers for indexes 2 and 3, which throw here.
            if (Index != 1) throw new ArgumentException("header " + Index);
            return m_Header;
        }
    }

    public class HeaderFooter
    {
        internal HeaderFooter(Document Document)
        {
            Story = new Story(Document);
            Shapes = new Shapes(Document);
        }

        internal Story Story { get; }
        public Range Range { get { return Story.NewRange(0, Story.Length); } }
        public Shapes Shapes { get; }
    }

    public class Fields
    {
        /// <summary>33 (wdFieldPage): the page number, kept as its field code</summary>
        public void Add(Range Range, int Type)
        {
            // Only the page-number field is accepted, and any other type throws, while Word adds
            // fields of many types. The field is kept as the literal text {PAGE}, so it takes up
            // story positions as text.
            if (Type != 33) throw new ArgumentException("field type " + Type);
            Range.Story.Insert(Range.Start, "{PAGE}");
        }
    }

    public class Window
    {
        public View View { get; } = new View();
    }

    public class View
    {
        public int Type { get; set; }
    }
}
