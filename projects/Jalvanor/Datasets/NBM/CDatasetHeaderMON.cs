/*
 * Carries an averaging time and progress plus six RSS levels for one dataset kind, serialized
 * after the shared header fields. The reader handles two layouts. Streams with a Version below 2
 * lack the E and H RSS values, which are then set to zero. Newer streams hold those values between
 * RssAct and RssMin. The writer always produces the newer layout.
 */
using System;
using System.IO;
using Jalvanor.Constants.NBM;

namespace Jalvanor.Datasets.NBM
{
    public class CDatasetHeaderMON : CDatasetHeader
    {
        int m_nAvgTime;
        int m_nAvgProgress;
        float m_rRssAct;
        float m_rRssEAct;
        float m_rRssHAct;
        float m_rRssMin;
        float m_rRssAvg;
        float m_rRssMax;

        public CDatasetHeaderMON() { }

        public CDatasetHeaderMON(BinaryReader SourceStream)
        {
            DeserializeFromStream(SourceStream);
        }


        #region public properties
        public int AvgTime
        {
            get { return m_nAvgTime; }
            set { SetInt32(ref m_nAvgTime, value); }
        }

        public int AvgProgress
        {
            get { return m_nAvgProgress; }
            set { SetInt32(ref m_nAvgProgress, value); }
        }

        public float RssAct
        {
            get { return m_rRssAct; }
            set { SetSingle(ref m_rRssAct, value); }
        }

        public float RssEAct
        {
            get { return m_rRssEAct; }
            set { SetSingle(ref m_rRssEAct, value); }
        }

        public float RssHAct
        {
            get { return m_rRssHAct; }
            set { SetSingle(ref m_rRssHAct, value); }
        }

        public float RssMin
        {
            get { return m_rRssMin; }
            set { SetSingle(ref m_rRssMin, value); }
        }

        public float RssAvg
        {
            get { return m_rRssAvg; }
            set { SetSingle(ref m_rRssAvg, value); }
        }

        public float RssMax
        {
            get { return m_rRssMax; }
            set { SetSingle(ref m_rRssMax, value); }
        }

        #endregion public properties

        #region mandatory overrides
        protected override int CurrentVersion
        { get { return 3; } }

        public override teNBM DatasetType
        { get { return teNBM.MON; } }

        protected override teNBM[] eAllowedDatasetFineTypes
        {
            get { return new teNBM[] { teNBM.MON }; }
        }

        /// <summary>
        /// No subdataset type is tied to this header, so callers receive null.
        /// </summary>
        public override Type AllowedDatasetFineType
        { get { return null; } }

        #endregion mandatory overrides

        #region serialization
        protected override void SerializeSpecialPart(BinaryWriter bw)
        {
            // Writes all eight values in the layout used by Version 2 and later;
            // DeserializeSpecialPart depends on this order.
            bw.Write(m_nAvgTime);
            bw.Write(m_nAvgProgress);
            bw.Write(m_rRssAct);
            bw.Write(m_rRssEAct);
            bw.Write(m_rRssHAct);
            bw.Write(m_rRssMin);
            bw.Write(m_rRssAvg);
            bw.Write(m_rRssMax);
        }

        protected override void DeserializeSpecialPart(BinaryReader br)
        {
            m_nAvgTime = br.ReadInt32();
            m_nAvgProgress = br.ReadInt32();
            m_rRssAct = br.ReadSingle();
            // A Version 1 stream runs AvgTime, AvgProgress, RssAct, RssMin, RssAvg, RssMax, so
            // reading the E and H values here would shift every later field by eight bytes.
            if (Version < 2)
            {
                m_rRssEAct = 0;
                m_rRssHAct = 0;
            }
            else
            {
                m_rRssEAct = br.ReadSingle();
                m_rRssHAct = br.ReadSingle();
            }
            m_rRssMin = br.ReadSingle();
            m_rRssAvg = br.ReadSingle();
            m_rRssMax = br.ReadSingle();
        }
        #endregion serialization

    }
}
