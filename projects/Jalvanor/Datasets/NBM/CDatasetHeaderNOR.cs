/*
 * Holds a result type, an averaging time and progress, a probe-unit enum and six RSS levels, all
 * written after the shared header fields. Both enums are stored by name and parsed back with
 * Enum.Parse. The reader picks one of two layouts by Version: below 2 the ERT and HRT values are
 * absent and are set to 0. Its allowed fine types, N1 and N2, differ from the NOR value its
 * DatasetType reports.
 */
using System;
using System.IO;
using Jalvanor.Constants.NBM;

namespace Jalvanor.Datasets.NBM
{
    public class CDatasetHeaderNOR : CDatasetHeader
    {
        teNBM m_eResultType;
        int m_nAvgTime = 0;
        int m_nAvgProgress = 0;
        teNBM m_eCombiProbeUnits;
        float m_rRssRT = 0;
        float m_rRssAct = 0;
        float m_rRssERT = 0;
        /// <summary>
        /// Spelled with capital RSS, but it backs the RssHRT property.
        /// </summary>
        float m_rRSSHRT = 0;
        float m_rRssEAct = 0;
        float m_rRssHAct = 0;

        public CDatasetHeaderNOR() { }

        public CDatasetHeaderNOR(BinaryReader SourceStream)
        {
            DeserializeFromStream(SourceStream);
        }

        #region public properties
        public teNBM ResultType
        {
            get { return m_eResultType; }
            set { SetEnum(ref m_eResultType, value); }
        }
        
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

        public teNBM CombiProbeUnits
        {
            get { return m_eCombiProbeUnits; }
            set { SetEnum(ref m_eCombiProbeUnits, value); }
        }

        public float RssRT
        {
            get { return m_rRssRT; }
            set { SetSingle(ref m_rRssRT, value); }
        }

        public float RssAct
        {
            get { return m_rRssAct; }
            set { SetSingle(ref m_rRssAct, value); }
        }

        public float RssERT
        {
            get { return m_rRssERT; }
            set { SetSingle(ref m_rRssERT, value); }
        }

        public float RssHRT
        {
            get { return m_rRSSHRT; }
            set { SetSingle(ref m_rRSSHRT, value); }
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
        
        #endregion public properties

        #region mandatory overrides
        protected override int CurrentVersion
        { get { return 3; } }
        
        public override teNBM DatasetType
            { get { return teNBM.NOR; } }

        /// <summary>
        /// Accepts two fine types, neither of them equal to the NOR value that DatasetType returns.
        /// </summary>
        protected override teNBM[] eAllowedDatasetFineTypes
        {
            get { return new teNBM[] { teNBM.N1, teNBM.N2 }; }
        }

        public override Type AllowedDatasetFineType
        { get { return null; } }
        #endregion mandatory overrides

        #region serialization
        protected override void SerializeSpecialPart(BinaryWriter bw)
        {
            // Result type and probe units are written as strings, so the stream depends on the
            // teNBM member names; the order of the floats must match DeserializeSpecialPart.
            bw.Write(m_eResultType.ToString());
            bw.Write(m_nAvgTime);
            bw.Write(m_nAvgProgress);
            bw.Write(m_eCombiProbeUnits.ToString());
            bw.Write(m_rRssRT);
            bw.Write(m_rRssAct);
            bw.Write(m_rRssERT);
            bw.Write(m_rRSSHRT);
            bw.Write(m_rRssEAct);
            bw.Write(m_rRssHAct);
        }

        protected override void DeserializeSpecialPart(BinaryReader br)
        {
            string s = br.ReadString();
            m_eResultType = (teNBM)Enum.Parse(typeof(teNBM), s);
            m_nAvgTime = br.ReadInt32();
            m_nAvgProgress = br.ReadInt32();
            s = br.ReadString();
            m_eCombiProbeUnits = (teNBM)Enum.Parse(typeof(teNBM), s);
            m_rRssRT = br.ReadSingle();
            m_rRssAct = br.ReadSingle();
            // In a Version 1 stream the next eight bytes already belong to RssEAct and RssHAct, so
            // ERT and HRT are zeroed without reading. Version 2 and later put RssERT and RssHRT
            // between RssAct and RssEAct.
            if (Version < 2)
            {
                m_rRssERT = 0;
                m_rRSSHRT = 0;
            }
            else
            {
                m_rRssERT = br.ReadSingle();
                m_rRSSHRT = br.ReadSingle();
            }
            m_rRssEAct = br.ReadSingle();
            m_rRssHAct = br.ReadSingle();
        }
        #endregion serialization

    }
}
