/*
 * Extends the shared header with a sample rate and a spatial averaging mode, serialized as an
 * Int32 followed by the mode's enum name. Its fine type may be S1 or S2, and
 * AllowedDatasetFineType picks the matching subdataset class from the fine type held in the base.
 * Reading goes through the base DeserializeFromStream, which calls DeserializeSpecialPart after
 * the common part.
 */
using System;
using System.IO;
using Jalvanor.Constants.NBM;

namespace Jalvanor.Datasets.NBM
{
    public class CDatasetHeaderSPA : CDatasetHeader
    {
        int m_nSampleRate;
        teNBM m_eSpatialAvgMode;

        #region Constructors

        //------------------------------------------------------------------------------------
        // NAME         : CDatasetHeaderSPA
        // ACCESS       : public
        // SYNTAX       : void CDatasetHeaderSPA(void)
        // DESCRIPTION  : Default constructor
        //------------------------------------------------------------------------------------
        public CDatasetHeaderSPA() { }

        //------------------------------------------------------------------------------------
        // NAME         : CDatasetHeaderSPA
        // ACCESS       : public
        // SYNTAX       : void CDatasetHeaderSPA(BinaryReader)
        // DESCRIPTION  : Constructs and initializes object from byte stream
        //------------------------------------------------------------------------------------
        public CDatasetHeaderSPA(BinaryReader SourceStream)
        {
            DeserializeFromStream(SourceStream);
        }
        
        #endregion Constructors


        #region public properties
        public int SampleRate
        {
            get { return m_nSampleRate; }
            set { SetInt32(ref m_nSampleRate, value); }
        }

        public teNBM SpatialAvgMode
        {
            get { return m_eSpatialAvgMode; }
            set { SetEnum(ref m_eSpatialAvgMode, value); }
        }

        #endregion public properties

        #region mandatory overrides
        protected override int CurrentVersion
        { get { return 3; } }

        public override teNBM DatasetType
            { get { return teNBM.SPA; } }

        protected override teNBM[] eAllowedDatasetFineTypes
        {
            get { return new teNBM[] { teNBM.S1, teNBM.S2 }; }
        }

        public override Type AllowedDatasetFineType
        { 
            get {
                // Only S1 maps to CSubDatasetS1; every other value, including an unset fine type,
                // yields CSubDatasetS2.
                if (m_eDatasetFineType == teNBM.S1)
                    return typeof(CSubDatasetS1);
                else
                    return typeof(CSubDatasetS2);
            }
        }
        #endregion mandatory overrides

        #region serialization
        protected override void SerializeSpecialPart(BinaryWriter bw)
        {
            bw.Write(m_nSampleRate);
            // Stored by name, so renaming a teNBM member breaks the reading of existing streams.
            bw.Write(m_eSpatialAvgMode.ToString());
        }

        protected override void DeserializeSpecialPart(BinaryReader br)
        {
            // Same order as SerializeSpecialPart, the Int32 first and then the string; Enum.Parse
            // throws when the name is unknown.
            m_nSampleRate = br.ReadInt32();
            string s = br.ReadString();
            m_eSpatialAvgMode = (teNBM)Enum.Parse(typeof(teNBM), s);
        }
        #endregion serialization

    }
}
