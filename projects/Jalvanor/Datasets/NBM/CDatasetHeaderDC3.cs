/*
 * Dataset header for DC3 data that adds result type, averaging sample count and progress, axis
 * method, temperature and humidity to the shared header. CopyDatasetHeader fills these after the
 * two shared base copies. SerializeSpecialPart and DeserializeSpecialPart write and read them in
 * one fixed order, and the two must stay in step. Both enum values are stored by their teNBM
 * names, so renaming a member makes streams written earlier unreadable.
 */
using System;
using System.IO;
using Jalvanor.Constants.NBM;


namespace Jalvanor.Datasets.NBM
{
   public class CDatasetHeaderDC3 : CDatasetHeader
   {
      #region Static members

      public static void CopyDatasetHeader
         (CDatasetHeaderDC3 Source, CDatasetHeaderDC3 Destination)
      {
         CDatasetHeader.CopyDatasetHeader(Source, Destination);
         CDatasetHeader.CopyDatasetHeaderForEHP_DCT_DC3(Source, Destination);
         Destination.m_eResultType = Source.m_eResultType;

         Destination.m_nAvgSamples = Source.m_nAvgSamples;
         Destination.m_nAvgSamplesProgress = Source.m_nAvgSamplesProgress;;
         Destination.m_eAxis = Source.m_eAxis;
         Destination.m_rfTemperature = Source.m_rfTemperature;
         Destination.m_rfHumidity = Source.m_rfHumidity;
      }

      #endregion

      #region Members

      teNBM m_eResultType;
      int m_nAvgSamples;
      int m_nAvgSamplesProgress;
      teNBM m_eAxis;
      float m_rfTemperature;
      float m_rfHumidity;

      #endregion

      #region Creation and Disposing

      public CDatasetHeaderDC3()
      {
      }

      public CDatasetHeaderDC3(BinaryReader SourceStream)
      {
         DeserializeFromStream(SourceStream);
      }

      #endregion

      #region Properties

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

      public teNBM AxisMethod
      {
         get { return m_eAxis; }
         set { SetEnum(ref m_eAxis, value); }
      }


      /// <summary>
      /// Unlike the properties above, Temperature and Humidity assign the field directly instead of
      /// going through the base Set helpers.
      /// </summary>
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
         get { return teNBM.DC3; }
      }

      /// <summary>
      /// Returns a new array on each call, so a caller that changes it cannot alter the allowed
      /// fine types.
      /// </summary>
      protected override teNBM[] eAllowedDatasetFineTypes
      {
         get { return new teNBM[] { teNBM.DC3_FIR, teNBM.DC3_FFT }; }
      }

      public override Type AllowedDatasetFineType
      {
         get { return typeof(CSubDatasetDC3); }
      }

      protected override void SerializeSpecialPart(BinaryWriter bw)
      {
         // Layout: the result type name as a length-prefixed string, two Int32 values, the axis
         // name as a string, then two Single values. That is 16 bytes besides the two strings.
         bw.Write(m_eResultType.ToString());
         bw.Write(m_nAvgSamples);
         bw.Write(m_nAvgSamplesProgress);
         bw.Write(m_eAxis.ToString());
         bw.Write(m_rfTemperature);
         bw.Write(m_rfHumidity);
      }

      protected override void DeserializeSpecialPart(BinaryReader br)
      {
         string sValue = br.ReadString();
         m_eResultType = (teNBM)Enum.Parse(typeof(teNBM), sValue);
         m_nAvgSamples = br.ReadInt32();
         m_nAvgSamplesProgress = br.ReadInt32();
         sValue = br.ReadString();
         // Enum.Parse throws ArgumentException for a name that is not a teNBM member. For the axis
         // this happens after result type and both sample counts were already replaced.
         m_eAxis = (teNBM)Enum.Parse(typeof(teNBM), sValue);

         m_rfTemperature = br.ReadSingle();
         m_rfHumidity = br.ReadSingle();
      }

      #endregion
   }
}
