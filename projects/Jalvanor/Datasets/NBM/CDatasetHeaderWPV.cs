/*
 * Holds a result type, three RSS levels and three enum states for one dataset kind, written after
 * the shared header fields. It has the same special fields as the WPH header minus the sample rate
 * and timing values, and no subdataset type. Enums go to the stream as names, so reading depends
 * on the teNBM member names staying the same.
 */
using System;
using System.IO;
using Jalvanor.Constants.NBM;

namespace Jalvanor.Datasets.NBM
{
    public class CDatasetHeaderWPV : CDatasetHeader
    {
        teNBM m_eResultType;
        float m_rRssRT;
        float m_rRssAct;
        float m_rRssMax;
        teNBM m_eOverdrivenAct;
        teNBM m_eOverdrivenMax;
        teNBM m_eAxisWPeakMethod;

        public CDatasetHeaderWPV() { }

        public CDatasetHeaderWPV(BinaryReader SourceStream)
        {
            DeserializeFromStream(SourceStream);
        }


        #region public properties
        public teNBM ResultType
        {
            get { return m_eResultType; }
            set { SetEnum(ref m_eResultType, value); }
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

        public float RssMax
        {
            get { return m_rRssMax; }
            set { SetSingle(ref m_rRssMax, value); }
        }

        public teNBM OverdrivenAct
        {
            get { return m_eOverdrivenAct; }
            set { SetEnum(ref m_eOverdrivenAct, value); }
        }

        public teNBM OverdrivenMax
        {
            get { return m_eOverdrivenMax; }
            set { SetEnum(ref m_eOverdrivenMax, value); }
        }

        public teNBM AxisWPeakMethod
        {
            get { return m_eAxisWPeakMethod; }
            set { SetEnum(ref m_eAxisWPeakMethod, value); }
        }

        #endregion public properties

        #region mandatory overrides
        protected override int CurrentVersion
        { get { return 1; } }

        public override teNBM DatasetType
        { get { return teNBM.WPV; } }

        protected override teNBM[] eAllowedDatasetFineTypes
        {
            get { return new teNBM[] { teNBM.WPV }; }
        }

        /// <summary>
        /// No subdataset class belongs to this header, so null is returned.
        /// </summary>
        public override Type AllowedDatasetFineType
        { get { return null; } }

        #endregion mandatory overrides

        #region serialization
        protected override void SerializeSpecialPart(BinaryWriter bw)
        {
            // The order is result type, the three floats, the two overdrive states and then the
            // axis; DeserializeSpecialPart must consume exactly this sequence.
            bw.Write(m_eResultType.ToString());
            bw.Write(m_rRssRT);
            bw.Write(m_rRssAct);
            bw.Write(m_rRssMax);
            bw.Write(m_eOverdrivenAct.ToString());
            bw.Write(m_eOverdrivenMax.ToString());
            bw.Write(m_eAxisWPeakMethod.ToString());
        }

        protected override void DeserializeSpecialPart(BinaryReader br)
        {
            // Each enum string is parsed separately, so an unknown name throws and leaves the
            // fields read so far already set.
            string s = br.ReadString();
            m_eResultType = (teNBM)Enum.Parse(typeof(teNBM), s);
            m_rRssRT = br.ReadSingle();
            m_rRssAct = br.ReadSingle();
            m_rRssMax = br.ReadSingle();
            s = br.ReadString();
            m_eOverdrivenAct = (teNBM)Enum.Parse(typeof(teNBM), s);
            s = br.ReadString();
            m_eOverdrivenMax = (teNBM)Enum.Parse(typeof(teNBM), s);
            s = br.ReadString();
            m_eAxisWPeakMethod = (teNBM)Enum.Parse(typeof(teNBM), s);
        }
        #endregion serialization

    }
}
