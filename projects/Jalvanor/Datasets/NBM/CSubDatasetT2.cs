/*
 * Holds nine single-precision statistics (a minimum, average and maximum for each of three groups:
 * plain, E and H) plus a teNBM flag, and moves them to and from a binary stream as the
 * type-specific part of a CSubDataset. The stream constructor stores the format version and then
 * passes the reader to the inherited DeserializeFromStream. The two override methods define the
 * byte layout, and both must keep the same order.
 */
using System;
using System.IO;

using Jalvanor.Constants;
using Jalvanor.Constants.NBM;
using Jalvanor.Datasets;
using Jalvanor.Datasets.NBM;

namespace Jalvanor.Datasets.NBM
{
    //****************************************************************
    /// <summary>
    /// Die Klasse enthält spezifische Zusatzdaten des CSubdatasets.
    /// </summary>
    public class CSubDatasetT2 : CSubDataset
    {
        /// <summary>
        /// The fields are grouped in triples per quantity, and both override methods process them
        /// in this declaration order.
        /// </summary>
        private float m_rRssMin;
        private float m_rRssAvg;
        private float m_rRssMax;

        private float m_rRssEMin;
        private float m_rRssEAvg;
        private float m_rRssEMax;

        private float m_rRssHMin;
        private float m_rRssHAvg;
        private float m_rRssHMax;

        private teNBM m_eZeroingFlag;

        //================================================================
        /// <Summary>
        /// Leerer Defaultkonstruktor.
        /// </Summary>
        public CSubDatasetT2()
        {
        }

        //================================================================
        /// <Summary>
        /// Konstruktor mit in der Verantwortung liegender exceptionsicherer Übergabe.
        /// </Summary>
        /// <param name="SourceStream">Stream mit den Rohdaten</param>
        public CSubDatasetT2(BinaryReader SourceStream, int Version)
        {
            // This is assigned first so the version is already in place when DeserializeFromStream
            // runs.
            m_nVersion = Version;
            DeserializeFromStream(SourceStream);
        }

        public float RssMin
        {
            // Every setter in this class assigns through the inherited SetSingle or SetEnum,
            // passing the field by reference, instead of writing the field directly.
            set { SetSingle(ref m_rRssMin, value); }
            get { return m_rRssMin; }
        }

        public float RssAvg
        {
            set { SetSingle(ref m_rRssAvg, value); }
            get { return m_rRssAvg; }
        }

        public float RssMax
        {
            set { SetSingle(ref m_rRssMax, value); }
            get { return m_rRssMax; }
        }

        public float RssEMin
        {
            set { SetSingle(ref m_rRssEMin, value); }
            get { return m_rRssEMin; }
        }

        public float RssEAvg
        {
            set { SetSingle(ref m_rRssEAvg, value); }
            get { return m_rRssEAvg; }
        }

        public float RssEMax
        {
            set { SetSingle(ref m_rRssEMax, value); }
            get { return m_rRssEMax; }
        }

        public float RssHMin
        {
            set { SetSingle(ref m_rRssHMin, value); }
            get { return m_rRssHMin; }
        }


        public float RssHAvg
        {
            set { SetSingle(ref m_rRssHAvg, value); }
            get { return m_rRssHAvg; }
        }

        public float RssHMax
        {
            set { SetSingle(ref m_rRssHMax, value); }
            get { return m_rRssHMax; }
        }

        public teNBM ZeroingFlag
        {
            set { SetEnum(ref m_eZeroingFlag, value); }
            get { return m_eZeroingFlag; }
        }

        protected override void SerializeSpecialPart(BinaryWriter bw)
        {
            // Each float takes 4 bytes, so the nine values fill 36 bytes ahead of the flag.
            // Reordering any Write here breaks reading of stored data.
            bw.Write(m_rRssMin);
            bw.Write(m_rRssAvg);
            bw.Write(m_rRssMax);

            bw.Write(m_rRssEMin);
            bw.Write(m_rRssEAvg);
            bw.Write(m_rRssEMax);

            bw.Write(m_rRssHMin);
            bw.Write(m_rRssHAvg);
            bw.Write(m_rRssHMax);

            // The flag is stored as its name in a length-prefixed string rather than as a number.
            // An undefined value is written as its digits.
            bw.Write(m_eZeroingFlag.ToString());
        }

        protected override void DeserializeSpecialPart(BinaryReader br)
        {
            m_rRssMin = br.ReadSingle();
            m_rRssAvg = br.ReadSingle();
            m_rRssMax = br.ReadSingle();

            m_rRssEMin = br.ReadSingle();
            m_rRssEAvg = br.ReadSingle();
            m_rRssEMax = br.ReadSingle();

            m_rRssHMin = br.ReadSingle();
            m_rRssHAvg = br.ReadSingle();
            m_rRssHMax = br.ReadSingle();

            // Enum.Parse is case-sensitive here and throws ArgumentException if the string is
            // neither a teNBM name nor a number. A stream that ends early makes ReadSingle or
            // ReadString throw EndOfStreamException.
            string tmpString = br.ReadString();
            m_eZeroingFlag =
                (teNBM)(Enum.Parse(typeof(teNBM), tmpString));
        }
    }
 }
