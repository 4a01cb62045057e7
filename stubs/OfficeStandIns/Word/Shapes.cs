// Stand-in for the Word host program: floating shapes (a text box, a picture in the page header).
// They keep their text, picture and position.
using System.Collections.Generic;
using System.Drawing;

namespace OfficeStandIns.Word
{
    public class Shapes
    {
        private readonly Document m_Document;

        internal Shapes(Document Document) { m_Document = Document; }

        internal List<Shape> Items { get; } = new List<Shape>();

        /// <summary>a shape with a text frame (Type 1 is msoShapeRectangle)</summary>
        public Shape AddShape(int Type, float Left, float Top, float Width, float Height)
        {
            // Type is ignored and every shape gets a text frame, unlike Word, which draws the
            // AutoShape type it is given.
            Shape s = new Shape(new TextFrame(new Story(m_Document)), null, Width, Height);
            s.Left = Left;
            s.Top = Top;
            Items.Add(s);
            return s;
        }

        /// <summary>a picture in its size at its resolution (96 dpi if the file gives none), in points</summary>
        public Shape AddPicture(string FileName)
        {
            float w, h;
            using (Image img = Image.FromFile(FileName))
            {
                w = img.Width * 72f / (img.HorizontalResolution > 0 ? img.HorizontalResolution : 96f);
                h = img.Height * 72f / (img.VerticalResolution > 0 ? img.VerticalResolution : 96f);
            }
            Shape s = new Shape(null, InlineShapes.Describe(FileName), w, h);
            Items.Add(s);
            return s;
        }
    }

    public class Shape
    {
        private float m_rWidth, m_rHeight;

        internal Shape(TextFrame TextFrame, string Picture, float Width, float Height)
        {
            this.TextFrame = TextFrame;
            this.Picture = Picture;
            m_rWidth = Width;
            m_rHeight = Height;
        }

        public TextFrame TextFrame { get; }
        internal string Picture { get; }
        public Visibility Fill { get; } = new Visibility();
        public Visibility Line { get; } = new Visibility();
        public WrapFormat WrapFormat { get; } = new WrapFormat();
        public int RelativeHorizontalPosition { get; set; }
        public int RelativeVerticalPosition { get; set; }
        public float Left { get; set; }
        public float Top { get; set; }
        public bool LockAspectRatio { get; set; }

        /// <summary>with LockAspectRatio the height follows the width, and the other way round</summary>
        public float Width
        {
            get { return m_rWidth; }
            set
            {
                if (LockAspectRatio && m_rWidth > 0) m_rHeight *= value / m_rWidth;
                m_rWidth = value;
            }
        }

        public float Height
        {
            get { return m_rHeight; }
            set
            {
                if (LockAspectRatio && m_rHeight > 0) m_rWidth *= value / m_rHeight;
                m_rHeight = value;
            }
        }

        internal string Render()
        {
            string strWhat = Picture ?? "text box \"" + TextFrame.Story.Render(0, TextFrame.Story.Length - 1).Replace("\n", " / ") + "\"";
            return "[" + strWhat + string.Format(System.Globalization.CultureInfo.InvariantCulture, " at {0:0.#} / {1:0.#} pt, {2:0.#} x {3:0.#} pt]", Left, Top, Width, Height);
        }
    }

    public class TextFrame
    {
        internal TextFrame(Story Story)
        {
            this.Story = Story;
            TextRange = Story.NewRange(0, Story.Length);
        }

        internal Story Story { get; }
        public Range TextRange { get; }
        public float MarginTop { get; set; }
        public float MarginBottom { get; set; }
        public float MarginLeft { get; set; }
        public float MarginRight { get; set; }
    }

    public class Visibility
    {
        /// <summary>
        /// A bool here, where Word's Fill.Visible and Line.Visible take an MsoTriState value.
        /// </summary>
        public bool Visible { get; set; } = true;
    }

    public class WrapFormat
    {
        public int Type { get; set; }
        public int Side { get; set; }
    }
}
