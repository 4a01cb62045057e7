// Stand-in for the Word host program, made by CreateObject("Word.Application") through its ProgId.
// It keeps what the program writes into its documents; when it is made visible (the user gets the
// documents) it saves each document as a plain text file into the stand-ins' output folder
// (OFFICE_STANDINS_DIR, else <temp>/office-standins): header, shapes, then the text of each section
// with tables as rows of cells, pictures by size and page/section breaks.
using System;
using System.Collections.Generic;
using System.Runtime.InteropServices;

namespace OfficeStandIns.Word
{
    [ProgId("Word.Application")]
    public class Application
    {
        private readonly List<Document> m_Documents = new List<Document>();
        private bool m_fVisible;

        public Application()
        {
            Documents = new Documents(this, m_Documents);
            Selection = new Selection();
        }

        public Documents Documents { get; }
        public Selection Selection { get; }

        public bool Visible
        {
            get { return m_fVisible; }
            set
            {
                m_fVisible = value;
                if (value) foreach (Document d in m_Documents) OutputFolder.Save("Word", d.Render());
            }
        }

        public float CentimetersToPoints(float Centimeters)
        {
            return Centimeters * 72f / 2.54f;
        }
    }

    public class Documents
    {
        private readonly Application m_Application;
        private readonly List<Document> m_Documents;

        internal Documents(Application Application, List<Document> Documents)
        {
            m_Application = Application;
            m_Documents = Documents;
        }

        /// <summary>a new empty document, which becomes the active one (the selection is at its start)</summary>
        public Document Add()
        {
            Document d = new Document(m_Application, "Document" + (m_Documents.Count + 1));
            m_Documents.Add(d);
            m_Application.Selection.Select(d, 0, 0);
            return d;
        }
    }

    /// <summary>the selection in the active document</summary>
    public class Selection
    {
        private Document m_Document;

        public int Start { get; set; }
        public int End { get; set; }
        public Font Font { get; } = new Font();
        public Range Range { get { return m_Document.Body.NewRange(Start, End); } }
        public PageSetup PageSetup { get { return m_Document.SectionAt(Start).PageSetup; } }

        /// <summary>4 (wdNumberOfPagesInDocument)</summary>
        public int Information(int Type)
        {
            if (Type != 4) throw new ArgumentException("information " + Type);
            return m_Document.CountPages();
        }

        internal void Select(Document Document, int Start, int End)
        {
            m_Document = Document;
            this.Start = Start;
            this.End = End;
        }
    }
}
