/*
 * Holds the XYZ header values (a result-type enum, two ints and five floats) on top of
 * CDatasetHeader and maps them to and from a binary stream. The stream constructor builds a
 * default instance and then fills it through the inherited DeserializeFromStream.
 * SerializeSpecialPart and DeserializeSpecialPart must keep the same field order, since nothing in
 * the data marks where one value ends and the next begins.
 */
using System;
using Jalvanor.Constants.NBM;
using System.IO;

namespace Jalvanor.Datasets.NBM
{
  public class CDatasetHeaderXYZ : CDatasetHeader
  {
    private teNBM       m_eResultType;
    private int         m_nAvgTime;
    private int         m_nAvgProgress;
    private float       m_rRssRT;
    private float       m_rRssAct;
    private float       m_rXAct;
    private float       m_rYAct;
    private float       m_rZAct;


    public CDatasetHeaderXYZ()
      : base()
    { 
    }
    
    /// <summary>
    /// Chaining to this() leaves the instance fully constructed before any bytes are read.
    /// </summary>
    public CDatasetHeaderXYZ(BinaryReader SourceStream)
      : this()
    {
      DeserializeFromStream(SourceStream);
    }


    /// <summary>
    /// Setters go through the base's SetEnum, SetInt32 and SetSingle helpers rather than assigning
    /// the field directly.
    /// </summary>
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


    protected override int CurrentVersion
    {
      get { return 3; }
    }

    public override teNBM DatasetType
    {
      get { return teNBM.XYZ; }
    }

    /// <summary>
    /// A new one-element array is built on each read, so a caller that changes it cannot affect
    /// later reads.
    /// </summary>
    protected override teNBM[] eAllowedDatasetFineTypes
    {
      get { return new teNBM[] { teNBM.XYZ }; }
    }

    /// <summary>
    /// Returns null here, while the enum array above names the single allowed fine type.
    /// </summary>
    public override Type AllowedDatasetFineType
    {
      get
      {
        return null;
      }
    }
    

    /// <summary>
    /// The enum is written by name as a length-prefixed string, followed by 28 fixed bytes: two
    /// 4-byte ints and five 4-byte floats.
    /// </summary>
    protected override void SerializeSpecialPart(BinaryWriter bw)
    {
      bw.Write(m_eResultType.ToString());

      bw.Write(m_nAvgTime);
      bw.Write(m_nAvgProgress);
      bw.Write(m_rRssRT);
      bw.Write(m_rRssAct);
      bw.Write(m_rXAct);
      bw.Write(m_rYAct);
      bw.Write(m_rZAct);
    }

    protected override void DeserializeSpecialPart(BinaryReader br)
    {
      string s = br.ReadString();
      // Enum.Parse accepts only a defined name or a numeric string, so a misaligned or corrupt
      // stream throws here instead of yielding a bogus value.
      m_eResultType = (teNBM)Enum.Parse(typeof(teNBM), s);

      m_nAvgTime = br.ReadInt32();
      m_nAvgProgress = br.ReadInt32();
      m_rRssRT = br.ReadSingle();
      m_rRssAct = br.ReadSingle();
      m_rXAct = br.ReadSingle();
      m_rYAct = br.ReadSingle();
      m_rZAct = br.ReadSingle();
    }



  }  // class CDatasetHeaderXYZ
}  // namespace Jalvanor.Datasets.NBM
