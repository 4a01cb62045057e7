/*
 * Describes a time history header: sample rate, result type, a time scale, the progress within the
 * current segment, three RSS levels and three enum states. Interval and GetDuration derive timing
 * from these stored values instead of storing it. All ten values are serialized after the shared
 * fields, with enums stored by name, and the reader takes them back in the same order. WPH and
 * WPH2 are both accepted as fine types, and both map to CSubDatasetWPH.
 */
using System;
using System.IO;
using Jalvanor.Constants.NBM;

namespace Jalvanor.Datasets.NBM
{
    public class CDatasetHeaderWPH : CDatasetHeader
    {
        int m_nSampleRate; // Unit: [Hz]
        teNBM m_eResultType;
        int m_nHistoryTimeScaleWPeakMethod;
        int m_nTimeProgressCurrentSegment;
        float m_rRssRT;
        float m_rRssAct;
        float m_rRssMax;
        teNBM m_eAxisWPeakMethod;
        teNBM m_eOverdrivenAct;
        teNBM m_eOverdrivenMax;

        public CDatasetHeaderWPH() { }

        public CDatasetHeaderWPH(BinaryReader SourceStream)
        {
            DeserializeFromStream(SourceStream);
        }


        #region public properties
        public int SampleRate
        {
            get { return m_nSampleRate; }
            set { SetInt32(ref m_nSampleRate, value); }
        }

        public teNBM ResultType
        {
            get { return m_eResultType; }
            set { SetEnum(ref m_eResultType, value); }
        }

        public int HistoryTimeScaleWPeakMethod
        {
            get { return m_nHistoryTimeScaleWPeakMethod; }
            set { SetInt32(ref m_nHistoryTimeScaleWPeakMethod, value); }
        }

        /// <summary>
        /// Returns the time interval of the values in this time history
        /// </summary>
        public double Interval
        {
            // Divides the scale by 200 in floating point, so a scale of 400 gives 2.0 and a scale
            // of 1 gives 0.005; integer division would truncate such values.
            get { return HistoryTimeScaleWPeakMethod / 200.0; }
        }

        /// <summary>
        /// Returns the duration of the total history, including
        /// the number of samples and the interval (Count - 1) * Interval + TimeProgress in sec
        /// </summary>
        /// <param name="Count">Number of data values</param>
        /// <returns></returns>
        public double GetDuration(int Count)
        {
            // An empty history has no duration, and returning here also skips the division by
            // SampleRate.
            if (Count < 1)
                return 0;
            // For example, scale 400, Count 5, TimeProgressCurrentSegment 500 and SampleRate 1000
            // give 2.0 * 4 + 0.5 = 8.5. The last value counts only as far as its segment has
            // progressed.
            double tLast = (double)TimeProgressCurrentSegment / (double)SampleRate;
            return (this.Interval * (Count - 1) + tLast);
        }

        public int TimeProgressCurrentSegment
        {
            get { return m_nTimeProgressCurrentSegment; }
            set { SetInt32(ref m_nTimeProgressCurrentSegment, value); }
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
        { get { return teNBM.WPH; } }

        protected override teNBM[] eAllowedDatasetFineTypes
        {
            get { return new teNBM[] { teNBM.WPH, teNBM.WPH2 }; }
        }

        public override Type AllowedDatasetFineType
        { get { return typeof(CSubDatasetWPH); } }

        #endregion mandatory overrides

        #region serialization
        protected override void SerializeSpecialPart(BinaryWriter bw)
        {
            // The enums follow the floats in the order OverdrivenAct, OverdrivenMax,
            // AxisWPeakMethod, which differs from the field order; the reader follows this stream
            // order.
            bw.Write(m_nSampleRate);
            bw.Write(m_eResultType.ToString());
            bw.Write(m_nHistoryTimeScaleWPeakMethod);
            bw.Write(m_nTimeProgressCurrentSegment);
            bw.Write(m_rRssRT);
            bw.Write(m_rRssAct);
            bw.Write(m_rRssMax);
            bw.Write(m_eOverdrivenAct.ToString());
            bw.Write(m_eOverdrivenMax.ToString());
            bw.Write(m_eAxisWPeakMethod.ToString());
        }

        protected override void DeserializeSpecialPart(BinaryReader br)
        {
            m_nSampleRate = br.ReadInt32();
            // Enum.Parse throws ArgumentException if a stored name no longer exists in teNBM, and
            // that aborts the whole header read.
            string s = br.ReadString();
            m_eResultType = (teNBM)Enum.Parse(typeof(teNBM), s);
            m_nHistoryTimeScaleWPeakMethod = br.ReadInt32();
            m_nTimeProgressCurrentSegment = br.ReadInt32();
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
