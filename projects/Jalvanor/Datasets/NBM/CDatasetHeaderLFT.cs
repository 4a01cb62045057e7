/*
 * Extends the shared dataset header with a timer interval and a timer duration, which are the only
 * values this class writes to and reads from a stream. The Temp* properties hold arrays and values
 * in memory only. They bypass the Set* helpers, are never serialized, and are not copied by
 * CopyDatasetHeader. Reading goes through the base DeserializeFromStream, which calls
 * DeserializeSpecialPart after the common part.
 */
using System;
using System.IO;
using Jalvanor.Constants.NBM;

namespace Jalvanor.Datasets.NBM
{
    public class CDatasetHeaderLFT : CDatasetHeader
    {
        int m_nTimerInterval;
        TimeSpan m_TimerDuration;
        private int[] m_anTempValidPostAvgTimes;
        private int m_nTempPostAvgRmsTime;
        private int m_nTempPostAvgMeanTime;
        private double[] m_adPostAvgRmsValues;
        private double[] m_adPostAvgMeanValues;
        private double m_dActMedianValue;

        public CDatasetHeaderLFT() { }

        public CDatasetHeaderLFT(BinaryReader SourceStream)
        {
            DeserializeFromStream(SourceStream);
        }

        public static void CopyDatasetHeader(CDatasetHeaderLFT Source, CDatasetHeaderLFT Destination)
        {
            // Copies the base and shared fields first, then the two timer fields; the Temp*
            // members of Destination are left as they were.
            CDatasetHeader.CopyDatasetHeader(Source, Destination);
            CDatasetHeader.CopyDatasetHeaderForEHP_DCT_DC3(Source, Destination);
            Destination.m_nTimerInterval = Source.m_nTimerInterval;
            Destination.m_TimerDuration = Source.m_TimerDuration;
        }

        #region public properties

        #region LFT specific
        public int TimerInterval
        {
            get { return m_nTimerInterval; }
            set { SetInt32(ref m_nTimerInterval, value); }
        }

        public TimeSpan TimerDuration
        {
            get { return m_TimerDuration; }
            set { SetTimeSpan(ref m_TimerDuration, value); }
        }

        /// <summary>
        /// Returns and stores the array reference itself, so a caller that changes the elements
        /// changes what this header holds.
        /// </summary>
        public int[] TempValidPostAvgTimes
        {
            get { return m_anTempValidPostAvgTimes; }
            set { m_anTempValidPostAvgTimes = value; }
        }

        public int TempPostAvgRmsTime
        {
            get { return m_nTempPostAvgRmsTime; }
            set { m_nTempPostAvgRmsTime = value; }
        }

        public int TempPostAvgMeanTime
        {
            get { return m_nTempPostAvgMeanTime; }
            set { m_nTempPostAvgMeanTime = value; }
        }

        public double[] TempPostAvgRmsValues
        {
            get { return m_adPostAvgRmsValues; }
            set { m_adPostAvgRmsValues = value; }
        }

        public double[] TempPostAvgMeanValues
        {
            get { return m_adPostAvgMeanValues; }
            set { m_adPostAvgMeanValues = value; }
        }

        public double TempActMedianValue
        {
            get { return m_dActMedianValue; }
            set { m_dActMedianValue = value; }
        }
        #endregion LFT specific
        #endregion public properties

        #region mandatory overrides
        protected override int CurrentVersion
        { get { return 1; } }

        public override teNBM DatasetType
        { get { return teNBM.LFT; } }

        protected override teNBM[] eAllowedDatasetFineTypes
        {
            get { return new teNBM[] { teNBM.LFT }; }
        }

        /// <summary>
        /// One subdataset type, whatever fine type is set.
        /// </summary>
        public override Type AllowedDatasetFineType
        { get { return typeof(CSubDatasetLFT); } }
        #endregion mandatory overrides

        #region serialization
        protected override void SerializeSpecialPart(BinaryWriter bw)
        {
            bw.Write(m_nTimerInterval);
            // The duration is stored as a 64-bit tick count, which TimeSpan.FromTicks turns back
            // into exactly the same value.
            bw.Write(m_TimerDuration.Ticks);
        }

        protected override void DeserializeSpecialPart(BinaryReader br)
        {
            // Must read the Int32 and then the Int64, in the order SerializeSpecialPart writes
            // them.
            m_nTimerInterval = br.ReadInt32();
            m_TimerDuration = TimeSpan.FromTicks(br.ReadInt64());
            
        }
        #endregion serialization
    }
}
