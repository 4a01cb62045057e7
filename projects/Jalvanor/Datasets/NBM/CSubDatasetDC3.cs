/*
 * Sub-dataset for the DC3 kinds (NewSubDataset uses it for both DC3_FFT and DC3_FIR), holding six
 * float readings and eleven teNBM flags. Each reading travels with its own flags. Total RT has one
 * range flag, and total act has a range flag and an overrange flag. X, Y and Z each have a range
 * flag and a polarity flag, and total max has a range flag and an overrange flag. The serialized
 * order interleaves readings and flags, so it differs from the order in which the fields are
 * declared.
 */
using System;
using Jalvanor.Constants.NBM;
using System.IO;

namespace Jalvanor.Datasets.NBM
{
  public class CSubDatasetDC3 : CSubDataset
  {
    private float       m_rTotalRT;
    private float       m_rTotalAct;
    private float       m_rXAct;
    private float       m_rYAct;
    private float       m_rZAct;
    private float       m_rTotalMax;
    /// <summary>
    /// The flag fields are declared in a different order than they are serialized; the
    /// serialization order, not this list, defines the stream layout.
    /// </summary>
    private teNBM         m_eMeasRangeTotalRTFlag;
    private teNBM         m_eMeasRangeTotalActFlag;
    private teNBM         m_eOverrangeActFlag;
    private teNBM         m_eMeasRangeXActFlag;
    private teNBM         m_ePolarityXActFlag;
    private teNBM         m_eMeasRangeYActFlag;
    private teNBM         m_ePolarityYActFlag;
    private teNBM         m_eMeasRangeZActFlag;
    private teNBM         m_ePolarityZActFlag;
    private teNBM         m_eMeasRangeTotalMaxFlag;
    private teNBM         m_eOverrangeMaxFlag;


    public CSubDatasetDC3()
      : base()
    {
      
    }

    /// <summary>
    /// Stores the version before reading, so it is set while DeserializeFromStream runs.
    /// </summary>
    public CSubDatasetDC3(BinaryReader SourceStream, int Version)
      : this()
    {
      m_nVersion = Version;
      DeserializeFromStream(SourceStream);
    }
    
    

    public float TotalRT
    {
      get { return m_rTotalRT; }
      set { SetSingle(ref m_rTotalRT, value); }
    }

    public float TotalAct
    {
      get { return m_rTotalAct; }
      set { SetSingle(ref m_rTotalAct, value); }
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

    public float TotalMax
    {
      get { return m_rTotalMax; }
      set { SetSingle(ref m_rTotalMax, value); }
    }

    /// <summary>
    /// The flag properties drop the Flag suffix of their fields; for example, MeasRangeTotalRT
    /// wraps m_eMeasRangeTotalRTFlag.
    /// </summary>
    public teNBM MeasRangeTotalRT
    {
      get { return m_eMeasRangeTotalRTFlag; }
      set { SetEnum(ref m_eMeasRangeTotalRTFlag, value); }
    }

    public teNBM MeasRangeTotalAct
    {
      get { return m_eMeasRangeTotalActFlag; }
      set { SetEnum(ref m_eMeasRangeTotalActFlag, value); }
    }

    public teNBM OverrangeAct
    {
      get { return m_eOverrangeActFlag; }
      set { SetEnum(ref m_eOverrangeActFlag, value); }
    }

    /// <summary>
    /// The three MeasRange axis properties come before the Polarity ones here, but in the stream
    /// each axis writes its range flag and polarity flag together.
    /// </summary>
    public teNBM MeasRangeXAct
    {
      get { return m_eMeasRangeXActFlag; }
      set { SetEnum(ref m_eMeasRangeXActFlag, value); }
    }

    public teNBM MeasRangeYAct
    {
      get { return m_eMeasRangeYActFlag; }
      set { SetEnum(ref m_eMeasRangeYActFlag, value); }
    }

    public teNBM MeasRangeZAct
    {
      get { return m_eMeasRangeZActFlag; }
      set { SetEnum(ref m_eMeasRangeZActFlag, value); }
    }

    public teNBM PolarityXAct
    {
      get { return m_ePolarityXActFlag; }
      set { SetEnum(ref m_ePolarityXActFlag, value); }
    }

    public teNBM PolarityYAct
    {
      get { return m_ePolarityYActFlag; }
      set { SetEnum(ref m_ePolarityYActFlag, value); }
    }

    public teNBM PolarityZAct
    {
      get { return m_ePolarityZActFlag; }
      set { SetEnum(ref m_ePolarityZActFlag, value); }
    }

    public teNBM MeasRangeTotalMax
    {
      get { return m_eMeasRangeTotalMaxFlag; }
      set { SetEnum(ref m_eMeasRangeTotalMaxFlag, value); }
    }

    public teNBM OverrangeMax
    {
      get { return m_eOverrangeMaxFlag; }
      set { SetEnum(ref m_eOverrangeMaxFlag, value); }
    }



    /// <summary>
    /// Layout in groups: TotalRT with range; TotalAct with range and overrange; XAct with range and
    /// polarity; YAct and ZAct likewise; TotalMax with range and overrange. That adds up to six
    /// 4-byte floats (24 bytes) plus eleven length-prefixed enum names.
    /// </summary>
    protected override void SerializeSpecialPart(BinaryWriter bw)
    {
      bw.Write(m_rTotalRT);
      bw.Write(m_eMeasRangeTotalRTFlag.ToString());
      bw.Write(m_rTotalAct);
      bw.Write(m_eMeasRangeTotalActFlag.ToString());
      bw.Write(m_eOverrangeActFlag.ToString());
      bw.Write(m_rXAct);
      bw.Write(m_eMeasRangeXActFlag.ToString());
      bw.Write(m_ePolarityXActFlag.ToString());
      bw.Write(m_rYAct);
      bw.Write(m_eMeasRangeYActFlag.ToString());
      bw.Write(m_ePolarityYActFlag.ToString());
      bw.Write(m_rZAct);
      bw.Write(m_eMeasRangeZActFlag.ToString());
      bw.Write(m_ePolarityZActFlag.ToString());
      bw.Write(m_rTotalMax);
      bw.Write(m_eMeasRangeTotalMaxFlag.ToString());
      bw.Write(m_eOverrangeMaxFlag.ToString());
    }

    /// <summary>
    /// Reads the same groups in the same order as SerializeSpecialPart. Adding a field means
    /// inserting it at matching positions in both methods, or data written earlier will be read
    /// misaligned.
    /// </summary>
    protected override void DeserializeSpecialPart(BinaryReader br)
    {
      m_rTotalRT = br.ReadSingle();
      string s = br.ReadString();
      // A name that teNBM does not define makes Enum.Parse throw; when the object is constructed
      // through NewSubDataset, that exception ends in its catch and a null result.
      m_eMeasRangeTotalRTFlag = (teNBM)Enum.Parse(typeof(teNBM), s);
      m_rTotalAct = br.ReadSingle();
      s = br.ReadString();
      m_eMeasRangeTotalActFlag = (teNBM)Enum.Parse(typeof(teNBM), s);
      s = br.ReadString();
      m_eOverrangeActFlag = (teNBM)Enum.Parse(typeof(teNBM), s);
      m_rXAct = br.ReadSingle();
      s = br.ReadString();
      m_eMeasRangeXActFlag = (teNBM)Enum.Parse(typeof(teNBM), s);
      s = br.ReadString();
      m_ePolarityXActFlag = (teNBM)Enum.Parse(typeof(teNBM), s);
      m_rYAct = br.ReadSingle();
      s = br.ReadString();
      m_eMeasRangeYActFlag = (teNBM)Enum.Parse(typeof(teNBM), s);
      s = br.ReadString();
      m_ePolarityYActFlag = (teNBM)Enum.Parse(typeof(teNBM), s);
      m_rZAct = br.ReadSingle();
      s = br.ReadString();
      m_eMeasRangeZActFlag = (teNBM)Enum.Parse(typeof(teNBM), s);
      s = br.ReadString();
      m_ePolarityZActFlag = (teNBM)Enum.Parse(typeof(teNBM), s);
      m_rTotalMax = br.ReadSingle();
      s = br.ReadString();
      m_eMeasRangeTotalMaxFlag = (teNBM)Enum.Parse(typeof(teNBM), s);
      s = br.ReadString();
      m_eOverrangeMaxFlag = (teNBM)Enum.Parse(typeof(teNBM), s);
    }


  }  // class CSubDatasetDC3
}  // namespace Jalvanor.Datasets.NBM
