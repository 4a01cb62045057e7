/*
 * Like CSubDatasetC1 but with two more floats (RssE, RssH) and two more condition flags, all set
 * through the base setter helpers and written as one fixed sequence.
 */
using System;
using Jalvanor.Constants.NBM;
using System.IO;

namespace Jalvanor.Datasets.NBM
{
  public class CSubDatasetC2 : CSubDataset
  {
    private float       m_rRss;
    private float       m_rRssE;
    private float       m_rRssH;
    private teNBM        m_eZeroingFlag;
    private teNBM        m_eConditionFlag;
    private teNBM        m_eConditionFlagE;
    private teNBM        m_eConditionFlagH;
    private int         m_nStoringTime;


    public CSubDatasetC2()
      : base()
    {
      
    }

    public CSubDatasetC2(BinaryReader SourceStream, int Version)
      : this()
    {
      // Set before reading, so the version is available while DeserializeFromStream runs.
      m_nVersion = Version;
      DeserializeFromStream(SourceStream);
    }
    
    
    
    public float Rss
    {
      get { return m_rRss; }
      set { SetSingle(ref m_rRss, value); }
    }

    public float RssE
    {
      get { return m_rRssE; }
      set { SetSingle(ref m_rRssE, value); }
    }

    public float RssH
    {
      get { return m_rRssH; }
      set { SetSingle(ref m_rRssH, value); }
    }

    public teNBM ZeroingFlag
    {
      get { return m_eZeroingFlag; }
      set { SetEnum(ref m_eZeroingFlag, value); }
    }

    public teNBM ConditionFlag
    {
      get { return m_eConditionFlag; }
      set { SetEnum(ref m_eConditionFlag, value); }
    }

    public teNBM ConditionFlagE
    {
      get { return m_eConditionFlagE; }
      set { SetEnum(ref m_eConditionFlagE, value); }
    }

    public teNBM ConditionFlagH
    {
      get { return m_eConditionFlagH; }
      set { SetEnum(ref m_eConditionFlagH, value); }
    }

    public int StoringTime
    {
      get { return m_nStoringTime; }
      set { SetInt32(ref m_nStoringTime, value); }
    }



    /// <summary>
    /// Writes the three floats first (12 bytes), then four enum names as length-prefixed strings,
    /// then the 4-byte storing time; the reader must mirror this order exactly.
    /// </summary>
    protected override void SerializeSpecialPart(BinaryWriter bw)
    {
      bw.Write(m_rRss);
      bw.Write(m_rRssE);
      bw.Write(m_rRssH);
      bw.Write(m_eZeroingFlag.ToString());
      bw.Write(m_eConditionFlag.ToString());
      bw.Write(m_eConditionFlagE.ToString());
      bw.Write(m_eConditionFlagH.ToString());
      bw.Write(m_nStoringTime);
    }

    protected override void DeserializeSpecialPart(BinaryReader br)
    {
      m_rRss = br.ReadSingle();
      m_rRssE = br.ReadSingle();
      m_rRssH = br.ReadSingle();
      // One string variable is reused for each of the four flag names, and each name is parsed
      // immediately after it is read.
      string s = br.ReadString();
      m_eZeroingFlag = (teNBM)Enum.Parse(typeof(teNBM), s);
      s = br.ReadString();
      m_eConditionFlag = (teNBM)Enum.Parse(typeof(teNBM), s);
      s = br.ReadString();
      m_eConditionFlagE = (teNBM)Enum.Parse(typeof(teNBM), s);
      s = br.ReadString();
      m_eConditionFlagH = (teNBM)Enum.Parse(typeof(teNBM), s);
      // Read last because it was written last; moving it ahead of the flag strings would shift
      // every value after it.
      m_nStoringTime = br.ReadInt32();
    }



  }  // class CSubDatasetC2
}  // namespace Jalvanor.Datasets.NBM
