/*
 * Dataset header for DCT data that adds a timer interval and duration, axis method, temperature
 * and humidity to the shared header. It also has post-averaging times, RMS and mean arrays and a
 * median value that can be set in memory. CopyDatasetHeader copies only the timer, axis and
 * climate fields, and SerializeSpecialPart writes only those fields. DeserializeSpecialPart reads
 * them back in the same order.
 */
using System;
using System.IO;
using Jalvanor.Constants.NBM;


namespace Jalvanor.Datasets.NBM
{
   public class CDatasetHeaderDCT : CDatasetHeader
   {
      #region Static members

      public static void CopyDatasetHeader
         (CDatasetHeaderDCT Source, CDatasetHeaderDCT Destination)
      {
         CDatasetHeader.CopyDatasetHeader(Source, Destination);
         CDatasetHeader.CopyDatasetHeaderForEHP_DCT_DC3(Source, Destination);
         Destination.m_nTimerInterval = Source.m_nTimerInterval;
         Destination.m_TimerDuration = Source.m_TimerDuration;
         Destination.m_eAxis = Source.m_eAxis;
         Destination.m_rfTemperature = Source.m_rfTemperature;
         Destination.m_rfHumidity = Source.m_rfHumidity;
      }

      #endregion

      #region Members

      teNBM m_eAxis;
      int m_nTimerInterval;
      TimeSpan m_TimerDuration;
      int[] m_anTempValidPostAvgTimes;
      int m_nTempPostAvgRmsTime;
      int m_nTempPostAvgMeanTime;
      double[] m_adPostAvgRmsValues;
      double[] m_adPostAvgMeanValues;
      double m_dActMedianValue;
      float m_rfTemperature;
      float m_rfHumidity;

      #endregion

      #region Creation and Disposing

      public CDatasetHeaderDCT()
      {
      }

      public CDatasetHeaderDCT(BinaryReader SourceStream)
      {
         DeserializeFromStream(SourceStream);
      }

      #endregion

      #region Properties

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
		/// The array is handed out and stored by reference, so changes a caller makes through it
		/// show up in this header.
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

      public teNBM AxisMethod
      {
         get { return m_eAxis; }
      	set { SetEnum(ref m_eAxis, value); }
      }

      public float Temperature
      {
         get { return m_rfTemperature; }
         set { m_rfTemperature = value; }
      }

      public float Humidity
      {
         get { return m_rfHumidity; }
         set { m_rfHumidity = value; }
      }

      #endregion

      #region CDatasetHeader Members

      protected override int CurrentVersion
      {
         get { return 1; } 
      }

      public override teNBM DatasetType
      {
         get { return teNBM.DCT; }
      }

      /// <summary>
      /// Returns a new two-element array on each call.
      /// </summary>
      protected override teNBM[] eAllowedDatasetFineTypes
      {
         get { return new teNBM[] { teNBM.DCT_FIR, teNBM.DCT_FFT }; }
      }

      public override Type AllowedDatasetFineType
      {
         get { return typeof(CSubDatasetDCT); }
      }

      protected override void SerializeSpecialPart(BinaryWriter bw)
      {
         bw.Write(m_nTimerInterval);
         // The duration is stored as Int64 ticks of 100 ns and restored exactly with
         // TimeSpan.FromTicks. For example, 6 minutes is written as 3,600,000,000.
         bw.Write(m_TimerDuration.Ticks);
         // The interval and tick count take 12 bytes ahead of the axis name string, which is
         // followed by two 4-byte Singles.
         bw.Write(m_eAxis.ToString());
         bw.Write(m_rfTemperature);
         bw.Write(m_rfHumidity);
      }

      protected override void DeserializeSpecialPart(BinaryReader br)
      {
         m_nTimerInterval = br.ReadInt32();
         m_TimerDuration = TimeSpan.FromTicks(br.ReadInt64());
         string sValue = br.ReadString();
         // Enum.Parse throws ArgumentException for a name that is not a teNBM member, after the
         // interval and duration have already been replaced.
         m_eAxis = (teNBM)Enum.Parse(typeof(teNBM), sValue);

         m_rfTemperature = br.ReadSingle();
         m_rfHumidity = br.ReadSingle();
      }


      #endregion
   }
}
