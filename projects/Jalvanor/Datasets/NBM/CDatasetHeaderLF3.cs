/*
 * Holds five single-precision values for a teNBM.LF3 dataset header and writes and reads them as a
 * fixed sequence of floats. Each property setter goes through the base class's SetSingle helper,
 * and the stream constructor fills the header through the base DeserializeFromStream.
 */
using System;
using System.IO;
using Jalvanor.Constants.NBM;

namespace Jalvanor.Datasets.NBM
{
   public class CDatasetHeaderLF3 : CDatasetHeader
   {
      #region Members

      float m_rRssAct;
      float m_rXAct;
      float m_rYAct;
      float m_rZAct;
      float m_rPeakFreq;

      #endregion

      #region Creation and Disposing

      public CDatasetHeaderLF3()
      {
      }

      public CDatasetHeaderLF3(BinaryReader SourceStream)
      {
         DeserializeFromStream(SourceStream);
      }

      #endregion

      #region Properties

      public float RssAct
      {
         get { return m_rRssAct; }
         set { SetSingle(ref m_rRssAct, value); }
      }

      public float XAct
      {
         get { return m_rXAct; }
         set { SetSingle(ref m_rXAct, value); }
      }

      public float YAct
      {
         get { return m_rYAct; }
         set { SetSingle(ref m_rYAct, value); }
      }

      public float ZAct
      {
         get { return m_rZAct; }
         set { SetSingle(ref m_rZAct, value); }
      }

      public float PeakFreq
      {
         get { return m_rPeakFreq; }
         set { SetSingle(ref m_rPeakFreq, value); }
      }

      #endregion

      #region CDatasetHeader Members

      /// <summary>
      /// Version 1 layout; DeserializeSpecialPart reads all five floats without checking Version.
      /// </summary>
      protected override int CurrentVersion
      {
         get { return 1; }
      }

      public override teNBM DatasetType
      {
         get { return teNBM.LF3; }
      }

      protected override teNBM[] eAllowedDatasetFineTypes
      {
         get { return new teNBM[] { teNBM.LF3 }; }
      }

      public override Type AllowedDatasetFineType
      {
         // No sub-dataset class is linked to this type, so callers get null rather than a Type.
         get { return null; }
      }

      protected override void SerializeSpecialPart(BinaryWriter bw)
      {
         // Writes five 4-byte floats, 20 bytes in all, in the same order that
         // DeserializeSpecialPart reads them back.
         bw.Write(m_rRssAct);
         bw.Write(m_rXAct);
         bw.Write(m_rYAct);
         bw.Write(m_rZAct);
         bw.Write(m_rPeakFreq);
      }

      protected override void DeserializeSpecialPart(BinaryReader br)
      {
         m_rRssAct = br.ReadSingle();
         m_rXAct = br.ReadSingle();
         m_rYAct = br.ReadSingle();
         m_rZAct = br.ReadSingle();
         m_rPeakFreq = br.ReadSingle();
      }

      #endregion
   }
}
