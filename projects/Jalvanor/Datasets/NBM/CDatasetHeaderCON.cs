/*
 * Holds the type-specific header values of a teNBM.CON dataset: a sample rate, a store condition
 * and range, upper and lower thresholds, and a stop time with a GPS flag and position. Each
 * property setter hands the new value to one of the base class's typed Set helpers.
 * SerializeSpecialPart and DeserializeSpecialPart write and read these values as one fixed
 * sequence, so the order must match on both sides. The stored fine type, C1 or C2, decides which
 * sub-dataset class AllowedDatasetFineType reports.
 */
using System;
using System.IO;
using Jalvanor.Constants.NBM;

namespace Jalvanor.Datasets.NBM
{
   public class CDatasetHeaderCON : CDatasetHeader
   {
      #region Members

      int m_nSampleRate;
      teNBM m_eStoreCondition;
      teNBM m_eStoreRange;
      float m_rUpperThreshold;
      float m_rLowerThreshold;
      DateTime m_StopTime;
      teNBM m_eStopGPSFlag;
      double m_dStopGPSLatitude;
      double m_dStopGPSLongitude;
      float  m_rStopGPSAltitude ;

      #endregion

      #region Creation and Disposing

      public CDatasetHeaderCON()
      {
      }

      /// <summary>
      /// Fills the header by calling the base DeserializeFromStream, so the reader must be
      /// positioned at the start of a header of this type.
      /// </summary>
      public CDatasetHeaderCON(BinaryReader SourceStream)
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

      public teNBM StoreCondition
      {
         get { return m_eStoreCondition; }
         set { SetEnum(ref m_eStoreCondition, value); }
      }

      public teNBM StoreRange
      {
         get { return m_eStoreRange; }
         set { SetEnum(ref m_eStoreRange, value); }
      }


      public float UpperThreshold
      {
         get { return m_rUpperThreshold; }
         set { SetSingle(ref m_rUpperThreshold, value); }
      }

      public float LowerThreshold
      {
         get { return m_rLowerThreshold; }
         set { SetSingle(ref m_rLowerThreshold, value); }
      }


      public DateTime StopTime
      {
         get { return m_StopTime; }
         set { SetDateTime(ref m_StopTime, value); }
      }

      public teNBM StopGPSFlag
      {
         get { return m_eStopGPSFlag; }
         set { SetEnum(ref m_eStopGPSFlag, value); }
      }

      public double StopGPSLatitude
      {
         get { return m_dStopGPSLatitude; }
         set { SetDouble(ref m_dStopGPSLatitude, value); }
      }

      public double StopGPSLongitude
      {
         get { return m_dStopGPSLongitude; }
         set { SetDouble(ref m_dStopGPSLongitude, value); }
      }

      public float StopGPSAltitude
      {
         get { return m_rStopGPSAltitude; }
         set { SetSingle(ref m_rStopGPSAltitude, value); }
      }
     

      #region CDatasetHeader Members

      /// <summary>
      /// Layout version for this header type; DeserializeSpecialPart here does not check Version,
      /// so it reads every field every time.
      /// </summary>
      protected override int CurrentVersion
      {
         get { return 3; }
      }

      public override teNBM DatasetType
      {
         get { return teNBM.CON; }
      }

      protected override teNBM[] eAllowedDatasetFineTypes
      {
         // A new array is built on each access, and only C1 and C2 are listed as fine types for
         // this header.
         get { return new teNBM[]{teNBM.C1, teNBM.C2}; }
      }

      public override Type AllowedDatasetFineType
      {
         get
         {
            // Any fine type other than C1 maps to CSubDatasetC2, including a value that is not in
            // the allowed list.
            if (m_eDatasetFineType == teNBM.C1)
               return typeof(CSubDatasetC1);
            else
               return typeof(CSubDatasetC2);
         }
      }

      /// <summary>
	   /// Serializes the NBM specific part of the current dataset header 
	   /// into the specified stream.
	   /// </summary>
	   /// <param name="bw">The binary writer to use.</param>
      protected override void SerializeSpecialPart(BinaryWriter bw)
      {
         bw.Write(m_nSampleRate);
         // Enums are stored as their member names, so renaming a teNBM member stops older streams
         // from parsing on read.
         bw.Write(m_eStoreCondition.ToString());
         bw.Write(m_eStoreRange.ToString());

         bw.Write(m_rUpperThreshold);
         bw.Write(m_rLowerThreshold);
         // ToBinary packs the ticks and the DateTime Kind into one Int64, and FromBinary restores
         // both on read.
         bw.Write(m_StopTime.ToBinary());
         bw.Write(m_eStopGPSFlag.ToString());
         bw.Write(m_dStopGPSLatitude);
         bw.Write(m_dStopGPSLongitude);
         bw.Write(m_rStopGPSAltitude);
      }


      /// <summary>
      /// Deserialize the NBM specific part of the current dataset header 
	   /// from the specified stream.
	   /// </summary>
	   /// <param name="br">The binary reader to use.</param>
      protected override void DeserializeSpecialPart(BinaryReader br)
      {
         // Fields are read in exactly the order SerializeSpecialPart writes them; reordering or
         // inserting a field on one side only shifts every later value.
         m_nSampleRate = br.ReadInt32();
         String sValue = br.ReadString();
         // Enum.Parse throws ArgumentException when the stored name is not a teNBM member, which
         // stops deserialization of the header.
         m_eStoreCondition = (teNBM)Enum.Parse(typeof(teNBM), sValue);
         sValue = br.ReadString();
         m_eStoreRange = (teNBM)Enum.Parse(typeof(teNBM), sValue);
         m_rUpperThreshold = br.ReadSingle();
         m_rLowerThreshold = br.ReadSingle();
         Int64 nDateBinary = br.ReadInt64();
         m_StopTime = DateTime.FromBinary(nDateBinary);
         sValue = br.ReadString();
         m_eStopGPSFlag = (teNBM)Enum.Parse(typeof(teNBM), sValue);
         m_dStopGPSLatitude = br.ReadDouble();
         m_dStopGPSLongitude = br.ReadDouble();
         m_rStopGPSAltitude = br.ReadSingle();
      }

      #endregion

      #endregion
   }
}
