/*
 * Adds a timer interval and a timer duration to the shared header and serializes only those two
 * values, with the duration stored as a tick count. Its fine type may be T1 or T2, and
 * AllowedDatasetFineType returns the matching subdataset class. The Temp* properties keep arrays
 * and a time value in memory only; they are not written, read or copied.
 */
using System;
using System.IO;
using Jalvanor.Constants.NBM;

namespace Jalvanor.Datasets.NBM
{
    public class CDatasetHeaderTIM : CDatasetHeader
    {
        int m_nTimerInterval;
        TimeSpan m_TimerDuration;
        private int[] m_anTempValidPostAvgTimes;
        private int m_nTempPostAvgTime;
        private double[] m_adPostAvgValuesE;
        private double[] m_adPostAvgValuesH;
        private double[] m_adPostAvgValuesS;

        public CDatasetHeaderTIM() { }

        public CDatasetHeaderTIM(BinaryReader SourceStream)
        {
            DeserializeFromStream(SourceStream);
        }


        public static void CopyDatasetHeader(CDatasetHeaderTIM Source, CDatasetHeaderTIM Destination)
        {
            // Runs the base copy and then copies the two timer fields; the Temp* members of
            // Destination stay unchanged.
            CDatasetHeader.CopyDatasetHeader(Source, Destination);
            Destination.m_nTimerInterval = Source.m_nTimerInterval;
            Destination.m_TimerDuration = Source.m_TimerDuration;
        }

        #region public properties

        #region TIM specific

        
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
        /// Hands out the stored array itself, so element changes made by a caller show up in this
        /// header.
        /// </summary>
        public int[] TempValidPostAvgTimes
        {
            get { return m_anTempValidPostAvgTimes; }
            set { m_anTempValidPostAvgTimes = value; }
        }

        public int TempPostAvgTime
        {
            get { return m_nTempPostAvgTime; }
            set { m_nTempPostAvgTime = value; }
        }

        public double[] TempPostAvgValuesE
        {
            get { return m_adPostAvgValuesE; }
            set { m_adPostAvgValuesE = value; }
        }

        public double[] TempPostAvgValuesH
        {
            get { return m_adPostAvgValuesH; }
            set { m_adPostAvgValuesH = value; }
        }

        public double[] TempPostAvgValuesS
        {
            get { return m_adPostAvgValuesS; }
            set { m_adPostAvgValuesS = value; }
        }
        #endregion TIM specific
        #endregion public properties

        #region mandatory overrides
        protected override int CurrentVersion
        { get { return 3; } }

        public override teNBM DatasetType
        { get { return teNBM.TIM; } }

        protected override teNBM[] eAllowedDatasetFineTypes
        {
            get { return new teNBM[] { teNBM.T1, teNBM.T2 }; }
        }

        public override Type AllowedDatasetFineType
        {
            get
            {
                // T1 maps to CSubDatasetT1; any other fine type falls through to CSubDatasetT2.
                if (m_eDatasetFineType == teNBM.T1)
                    return typeof(CSubDatasetT1);
                else
                    return typeof(CSubDatasetT2);
            }
        }

        #endregion mandatory overrides

        #region serialization
        protected override void SerializeSpecialPart(BinaryWriter bw)
        {
            bw.Write(m_nTimerInterval);
            // The 64-bit tick count round-trips the TimeSpan exactly; the reader must take an
            // Int32 and then an Int64.
            bw.Write(m_TimerDuration.Ticks);
        }

        protected override void DeserializeSpecialPart(BinaryReader br)
        {
            m_nTimerInterval = br.ReadInt32();
            m_TimerDuration = TimeSpan.FromTicks(br.ReadInt64());
        }
        #endregion serialization
    }
}
