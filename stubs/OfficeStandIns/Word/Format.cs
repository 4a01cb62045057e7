// Stand-in for the Word host program: character and paragraph formatting, page setup. They keep the
// values set on them.
using System.Collections.Generic;

namespace OfficeStandIns.Word
{
    public class Font
    {
        public string Name { get; set; } = "Times New Roman";
        public float Size { get; set; } = 12;
        public bool Bold { get; set; }
        public bool Underline { get; set; }
        public int Color { get; set; } = -16777216;
    }

    public class ParagraphFormat
    {
        public int Alignment { get; set; }
        public float SpaceAfter { get; set; }
        public float SpaceBefore { get; set; }
        public TabStops TabStops { get; } = new TabStops();
        public Borders Borders { get; } = new Borders();
    }

    public class TabStops
    {
        private readonly List<KeyValuePair<float, int>> m_Stops = new List<KeyValuePair<float, int>>();

        public int Count { get { return m_Stops.Count; } }

        public void Add(float Position, int Alignment = 0)
        {
            // Only the position and alignment are kept and nothing is returned, while Word's
            // TabStops.Add also takes a leader and returns the new tab stop.
            m_Stops.Add(new KeyValuePair<float, int>(Position, Alignment));
        }

        public void ClearAll()
        {
            m_Stops.Clear();
        }
    }

    /// <summary>the borders of a paragraph (by WdBorderType) or of a table (inside/outside lines)</summary>
    public class Borders
    {
        private readonly Dictionary<int, Border> m_Borders = new Dictionary<int, Border>();

        public Border this[int Index]
        {
            get
            {
                if (!m_Borders.ContainsKey(Index)) m_Borders[Index] = new Border();
                return m_Borders[Index];
            }
        }

        public int InsideLineStyle { get; set; }
        public int InsideLineWidth { get; set; }
        public int OutsideLineStyle { get; set; }
        public int OutsideLineWidth { get; set; }
    }

    public class Border
    {
        public int LineStyle { get; set; }
        public int LineWidth { get; set; }
    }

    /// <summary>A4; setting the orientation swaps page width and height, as in Word</summary>
    public class PageSetup
    {
        private int m_nOrientation;

        public int Orientation
        {
            get { return m_nOrientation; }
            set
            {
                if (value != m_nOrientation)
                {
                    float f = PageWidth;
                    PageWidth = PageHeight;
                    PageHeight = f;
                }
                m_nOrientation = value;
            }
        }

        public float PageWidth { get; set; } = 595.3f;
        public float PageHeight { get; set; } = 841.9f;
        public float TopMargin { get; set; } = 72f;
        public float BottomMargin { get; set; } = 72f;
        public float LeftMargin { get; set; } = 72f;
        public float RightMargin { get; set; } = 72f;
        public float HeaderDistance { get; set; } = 35.4f;
        public bool DifferentFirstPageHeaderFooter { get; set; }

        internal void CopyFrom(PageSetup Other)
        {
            m_nOrientation = Other.m_nOrientation;
            PageWidth = Other.PageWidth;
            PageHeight = Other.PageHeight;
            TopMargin = Other.TopMargin;
            BottomMargin = Other.BottomMargin;
            LeftMargin = Other.LeftMargin;
            RightMargin = Other.RightMargin;
            HeaderDistance = Other.HeaderDistance;
        }
    }
}
