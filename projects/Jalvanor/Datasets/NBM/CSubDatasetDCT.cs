/*
 * Sub-dataset used by NewSubDataset for both DCT_FFT and DCT_FIR, holding one float total and its
 * MeasRange flag.
 */
using System;
using Jalvanor.Constants.NBM;
using System.IO;

namespace Jalvanor.Datasets.NBM
{
  public class CSubDatasetDCT : CSubDataset
  {
    private float       m_rTotal;
    private teNBM        m_eMeasRangeTotalFlag;


    public CSubDatasetDCT()
      : base()
    {
    }

    public CSubDatasetDCT(BinaryReader SourceStream, int Version)
      : this()
    {
      // The version is stored before deserializing, so it is set during the read.
      m_nVersion = Version;
      DeserializeFromStream(SourceStream);
    }
    


    public float Total
    {
      get { return m_rTotal; }
      set { SetSingle(ref m_rTotal, value); }
    }

    public teNBM MeasRangeTotal
    {
      get { return m_eMeasRangeTotalFlag; }
      set { SetEnum(ref m_eMeasRangeTotalFlag, value); }
    }



    /// <summary>
    /// Writes the 4-byte float and then the flag name as a length-prefixed string;
    /// DeserializeSpecialPart reads them back in the same order.
    /// </summary>
    protected override void SerializeSpecialPart(BinaryWriter bw)
    {
      bw.Write(m_rTotal);
      bw.Write(m_eMeasRangeTotalFlag.ToString());
    }

    protected override void DeserializeSpecialPart(BinaryReader br)
    {
      m_rTotal = br.ReadSingle();
      string s = br.ReadString();
      m_eMeasRangeTotalFlag = (teNBM)Enum.Parse(typeof(teNBM), s);
    }



  }  // class CSubDatasetDCT
}  // namespace Jalvanor.Datasets.NBM
