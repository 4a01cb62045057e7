/*
 * Holds the type-specific header values of a teNBM.HST dataset and derives timing figures from
 * them. SampleRate, HistoryTimeScale and TimeProgressCurrentSegment feed Interval and GetDuration,
 * which give the spacing of partial results and the total time covered, both in seconds. The
 * persisted fields pass through SerializeSpecialPart and DeserializeSpecialPart in one fixed
 * order, and the last two are read only from streams of Version 2 or later. CopyDatasetHeader
 * copies the base header and the persisted fields; the Temp* values are in-memory scratch that is
 * neither stored nor copied.
 */
using System;
using System.IO;
using Jalvanor.Constants.NBM;

namespace Jalvanor.Datasets.NBM
{
   public class CDatasetHeaderHST : CDatasetHeader
   {
      #region Static members

      public static void CopyDatasetHeader
         (CDatasetHeaderHST Source, CDatasetHeaderHST Destination)
      {
         // Copies the base header part first. A new persisted field must be added here as well as
         // to both serialization methods, or copies will lose it.
         CDatasetHeader.CopyDatasetHeader(Source, Destination);
         Destination.m_nSampleRate = Source.m_nSampleRate;
         Destination.m_eResultType = Source.m_eResultType;
         Destination.m_nAvgTime = Source.m_nAvgTime;
         Destination.m_nAvgProgress = Source.m_nAvgProgress;
         Destination.m_nHistoryTimeScale = Source.m_nHistoryTimeScale;
         Destination.m_nTimeProgressCurrentSegment =
            Source.m_nTimeProgressCurrentSegment;
         Destination.m_rRssRT = Source.m_rRssRT;
         Destination.m_rRssAct = Source.m_rRssAct;
         Destination.m_rRssEAct = Source.m_rRssEAct;
         Destination.m_rRssHAct = Source.m_rRssHAct;
      }

      #endregion

      #region Members

      int m_nSampleRate;
      teNBM m_eResultType;
      int m_nAvgTime;
      int m_nAvgProgress;
      int m_nHistoryTimeScale;
      int m_nTimeProgressCurrentSegment;
      float m_rRssRT;
      float m_rRssAct;
		float m_rRssEAct;
		float m_rRssHAct;

      /// <summary>
      /// Scratch values exposed through the Temp* properties; they are left out of serialization
      /// and out of CopyDatasetHeader.
      /// </summary>
      int[] m_anTempValidPostAvgTimes;
      int m_nTempPostAvgTime;
      double[] m_adPostAvgValues;
      #endregion

      #region Creation and Disposing

      public CDatasetHeaderHST()
      {
      }

      public CDatasetHeaderHST(BinaryReader SourceStream)
      {
         DeserializeFromStream(SourceStream);
      }

      #endregion

      #region Properties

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

      public int HistoryTimeScale
      {
         get { return m_nHistoryTimeScale; }
         set { SetInt32(ref m_nHistoryTimeScale, value); }
      }

      /// <summary>
      /// returns the time interval in seconds between two 
      /// partial results in a history segment
      /// = HistoryTimeScale [min] * 60 / 200
      /// </summary>
      public double Interval
      {
         // The cast to double keeps the division from truncating. Example: HistoryTimeScale 10
         // gives 10 * 60 / 200 = 3.0 seconds.
         get { return ((double)HistoryTimeScale) * 60.0 / 200.0; }
      }

      /// <summary>
      /// returns the overall duration in seconds for this dataset
      /// </summary>
      public double GetDuration(int Count)
      {
         // A count of zero or less returns a duration of zero instead of a negative value.
         if (Count < 1)
            return 0.0;

         // The last segment is only partly filled, so its length is its progress count divided by
         // SampleRate. A SampleRate of 0 makes this double division give Infinity or NaN rather
         // than throw.
         double rLast =
            ((double)TimeProgressCurrentSegment) / ((double)SampleRate);
         // Example: Count 4, Interval 3.0, progress 500 and SampleRate 100 give 3.0 * 3 + 5.0 =
         // 14.0 seconds.
         return ((Interval) * (Count - 1)) + rLast;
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

      public int[] TempValidPostAvgTimes
      {
         get { return m_anTempValidPostAvgTimes; }
         // Plain assignment bypasses the base Set helpers. The array is kept by reference, so a
         // caller that changes its own array also changes the one this header holds.
         set { m_anTempValidPostAvgTimes = value; }
      }

      public int TempPostAvgTime
      {
         get { return m_nTempPostAvgTime; }
         set { m_nTempPostAvgTime = value; }
      }

      public double[] TempPostAvgValues
      {
         get { return m_adPostAvgValues; }
         set { m_adPostAvgValues = value; }
      }

      #endregion       

      #region CDatasetHeader Members

      protected override int CurrentVersion
      {
         get { return 3; }
      }

      /// <summary>
      /// the type of the dataset
      /// </summary>
      public override teNBM DatasetType
      {
         get { return teNBM.HST; }
      }

      protected override teNBM[] eAllowedDatasetFineTypes
      {
         get { return new teNBM[] { teNBM.HST }; }
      }

      public override Type AllowedDatasetFineType
      {
         get { return typeof(CSubDatasetHST); }
      }

      /// <summary>
      /// Serializes the NBM specific part of the current dataset header 
      /// into the specified stream.
      /// </summary>
      /// <param name="bw">The binary writer to use.</param>
      protected override void SerializeSpecialPart(BinaryWriter bw)
      {
         // Both later values are always written, so the output matches the layout that
         // DeserializeSpecialPart expects for Version 2 and above.
         bw.Write(m_nSampleRate);
         bw.Write(m_eResultType.ToString());
         bw.Write(m_nAvgTime);
         bw.Write(m_nAvgProgress);
         bw.Write(m_nHistoryTimeScale);
         bw.Write(m_nTimeProgressCurrentSegment);
         bw.Write(m_rRssRT);
         bw.Write(m_rRssAct);
         bw.Write(m_rRssEAct);
         bw.Write(m_rRssHAct);
      }


      /// <summary>
      /// Deserialize the NBM specific part of the current dataset header 
      /// from the specified stream.
      /// </summary>
      /// <param name="br">The binary reader to use.</param>
      protected override void DeserializeSpecialPart(BinaryReader br)
      {
         m_nSampleRate = br.ReadInt32();
         string sValue = br.ReadString();
         // Like the other enum fields, the result type is stored by name, and Enum.Parse throws if
         // that name is no longer a teNBM member.
         m_eResultType = (teNBM)Enum.Parse(typeof(teNBM), sValue);
         m_nAvgTime = br.ReadInt32();
         m_nAvgProgress = br.ReadInt32();
         m_nHistoryTimeScale = br.ReadInt32();
         m_nTimeProgressCurrentSegment = br.ReadInt32();
         m_rRssRT = br.ReadSingle();
         m_rRssAct = br.ReadSingle();
         // Streams older than Version 2 end after RssAct, so the two later values are set to 0
         // instead of being read. Reading them anyway would consume bytes beyond this header's
         // data.
         if (this.Version < 2)
         {
            m_rRssEAct = 0;
            m_rRssHAct = 0;
         }
         else
         {
            m_rRssEAct = br.ReadSingle();
            m_rRssHAct = br.ReadSingle();
         }
      }

      #endregion

   }
}
