/*
 * Holds averaging counters and signal values for a teNBM.LFM dataset header: two integer sample
 * counts followed by five floats. Each property setter goes through the base class's typed Set
 * helpers. SerializeSpecialPart and DeserializeSpecialPart move the same seven values to and from
 * a stream in one fixed order. No sub-dataset type is linked, so AllowedDatasetFineType returns
 * null.
 */
using System;
using System.IO;
using Jalvanor.Constants.NBM;

namespace Jalvanor.Datasets.NBM
{
   public class CDatasetHeaderLFM : CDatasetHeader
   {
      #region Members

      int m_nAvgSamples;
      int m_nAvgSamplesProgress;
      float m_rRssAct;
      float m_rRssMin;
      float m_rRssAvg;
      float m_rRssMax;
      float m_rPeakFreq;

      #endregion

      #region Creation and Disposing

      public CDatasetHeaderLFM()
      {
      }

      /// <summary>
      /// Fills the header through the base DeserializeFromStream instead of setting the properties
      /// one by one.
      /// </summary>
      public CDatasetHeaderLFM(BinaryReader SourceStream)
      {
         DeserializeFromStream(SourceStream);
      }

      #endregion

      #region Properties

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

      public float RssAct
      {
         get { return m_rRssAct; }
         set { SetSingle(ref m_rRssAct, value); }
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

      public float PeakFreq
      {
         get { return m_rPeakFreq; }
         set { SetSingle(ref m_rPeakFreq, value); }
      }

      #endregion

      #region CDatasetHeader Members

      protected override int CurrentVersion
      {
         // Layout version 1; DeserializeSpecialPart reads all seven values regardless of Version.
         get { return 1; }
      }

      public override teNBM DatasetType
      {
         get { return teNBM.LFM; }
      }

      protected override teNBM[] eAllowedDatasetFineTypes
      {
         // Only LFM itself is listed as a fine type, and a new array is built on each access.
         get { return new teNBM[] { teNBM.LFM }; }
      }

      public override Type AllowedDatasetFineType
      {
         get { return null; }
      }

      protected override void SerializeSpecialPart(BinaryWriter bw)
      {
         // Layout: two Int32 values, then five floats, 28 bytes in all; the reader must take them
         // in this exact order.
         bw.Write(m_nAvgSamples);
         bw.Write(m_nAvgSamplesProgress);
         bw.Write(m_rRssAct);
         bw.Write(m_rRssMin);
         bw.Write(m_rRssAvg);
         bw.Write(m_rRssMax);
         bw.Write(m_rPeakFreq);
      }

      protected override void DeserializeSpecialPart(BinaryReader br)
      {
         // Mirrors the write order. Reading the floats before the counts would not fail; it would
         // silently put the wrong bit patterns into the wrong fields.
         m_nAvgSamples = br.ReadInt32();
         m_nAvgSamplesProgress = br.ReadInt32();

         m_rRssAct = br.ReadSingle();
         m_rRssMin = br.ReadSingle();
         m_rRssAvg = br.ReadSingle();
         m_rRssMax = br.ReadSingle();
         m_rPeakFreq = br.ReadSingle();
      }

      #endregion
   }
}
