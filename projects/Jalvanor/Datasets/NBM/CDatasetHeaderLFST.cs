/*
 * Holds the extra header values of one dataset kind on top of the shared CDatasetHeader fields.
 * These are a result type, averaging sample counts, three RSS levels, a peak frequency, a
 * frequency resolution and the first valid spectrum bin. Values arrive through the property
 * setters or from a BinaryReader, where the base DeserializeFromStream reads the common part and
 * then calls DeserializeSpecialPart here. SerializeSpecialPart writes the same fields in the same
 * order, so the two methods must always be changed together. CopyDatasetHeader copies every field
 * of a header into another instance.
 */
using System;
using System.IO;
using Jalvanor.Constants.NBM;

namespace Jalvanor.Datasets.NBM
{
    public class CDatasetHeaderLFST : CDatasetHeader
    {
        teNBM m_eResultType;
        int m_nAvgSamples = 0;
        int m_nAvgSamplesProgress = 0;
        float m_rRssRT = 0;
        float m_rRssAct = 0;
        float m_rRssMax = 0;
        float m_rPeakFreq = 0;
        int m_nFirstValidBinOfSpectrum = 0;
        double m_dFreqResolution;

        public CDatasetHeaderLFST() { }

        public CDatasetHeaderLFST(BinaryReader SourceStream)
        {
            // Reads the common part and then this class's special part from the stream; a
            // truncated stream or an unknown enum name makes the constructor throw.
            DeserializeFromStream(SourceStream);
        }
        
        public static void CopyDatasetHeader(CDatasetHeaderLFST Source, CDatasetHeaderLFST Destination)
        {
            // The two base copies run first, so the shared fields are set before the LFST-specific
            // ones; the assignments that follow are plain value copies and their order does not
            // matter.
            CDatasetHeader.CopyDatasetHeader(Source, Destination);
            CDatasetHeader.CopyDatasetHeaderForEHP_DCT_DC3(Source, Destination);
            Destination.m_eResultType = Source.m_eResultType;
            Destination.m_nAvgSamples = Source.m_nAvgSamples;
            Destination.m_nAvgSamplesProgress = Source.m_nAvgSamplesProgress;
            Destination.m_rRssRT = Source.m_rRssRT;
            Destination.m_rRssAct = Source.m_rRssAct;
            Destination.m_rRssMax = Source.m_rRssMax;
            Destination.m_rPeakFreq = Source.m_rPeakFreq;
            Destination.m_nFirstValidBinOfSpectrum = Source.m_nFirstValidBinOfSpectrum;
            Destination.m_dFreqResolution = Source.m_dFreqResolution;
        }

        #region public properties

        public teNBM ResultType
        {
            get { return m_eResultType; }
            set { SetEnum(ref m_eResultType, value); }
        }

        public int AvgSamples
        {
            get { return m_nAvgSamples; }
            set { SetInt32(ref m_nAvgSamples, value); }
        }

        public int AvgSamplesProgress
        {
            get { return m_nAvgSamplesProgress; }
            set { SetInt32(ref m_nAvgSamplesProgress, value); }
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

        public float PeakFreq
        {
            get { return m_rPeakFreq; }
            set { SetSingle(ref m_rPeakFreq, value); }
        }

        public int FirstValidBinOfSpectrum
        {
            get { return m_nFirstValidBinOfSpectrum; }
            set { SetInt32(ref m_nFirstValidBinOfSpectrum, value); }
        }

        public double FrequResolution
        {
            get { return m_dFreqResolution; }
            set { SetDouble(ref m_dFreqResolution, value); }
        }
        #endregion public properties

        #region mandatory overrides
        /// <summary>
        /// The special-part reader below reads one fixed layout, whatever Version the stream
        /// carries.
        /// </summary>
        protected override int CurrentVersion
        { get { return 1; } }

        public override teNBM DatasetType
        { get { return teNBM.LFP; } }

        /// <summary>
        /// A new array is built on each read, so a caller cannot change the list the class reports.
        /// </summary>
        protected override teNBM[] eAllowedDatasetFineTypes
        {
            get { return new teNBM[] { teNBM.LFP }; }
        }

        public override Type AllowedDatasetFineType
        {
            get { return typeof(Jalvanor.Datasets.NBM.CSubDatasetLFST); }
        }
        #endregion mandatory overrides

        #region serialization
        /// <summary>
        /// The enum is stored as its name string, not its number, so renaming a teNBM member makes
        /// existing streams unreadable, while reordering members does not. FreqResolution is
        /// written before FirstValidBinOfSpectrum, which differs from the field declaration order.
        /// </summary>
        protected override void SerializeSpecialPart(BinaryWriter bw)
        {
            bw.Write(m_eResultType.ToString());
            bw.Write(m_nAvgSamples);
            bw.Write(m_nAvgSamplesProgress);
            bw.Write(m_rRssRT);
            bw.Write(m_rRssAct);
            bw.Write(m_rRssMax);
            bw.Write(m_rPeakFreq);
            bw.Write(m_dFreqResolution);
            bw.Write(m_nFirstValidBinOfSpectrum);
        }

        protected override void DeserializeSpecialPart(BinaryReader br)
        {
            // Reads back in exactly the order SerializeSpecialPart writes; Enum.Parse throws
            // ArgumentException when the stored name is not a teNBM member.
            string s = br.ReadString();
            m_eResultType = (teNBM)Enum.Parse(typeof(teNBM), s);
            m_nAvgSamples = br.ReadInt32();
            m_nAvgSamplesProgress = br.ReadInt32();
            m_rRssRT = br.ReadSingle();
            m_rRssAct = br.ReadSingle();
            m_rRssMax = br.ReadSingle();
            m_rPeakFreq = br.ReadSingle();
            m_dFreqResolution = br.ReadDouble();
            m_nFirstValidBinOfSpectrum = br.ReadInt32();
        }
        #endregion serialization
    }
}
