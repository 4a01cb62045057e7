/*
 * Sub-dataset holding minimum, average and maximum Rss floats plus a zeroing flag; its fields and
 * stream layout match CSubDatasetT1.
 */
using System;
using Jalvanor.Constants.NBM;
using System.IO;

namespace Jalvanor.Datasets.NBM
{
  public class CSubDatasetHST : CSubDataset
  {
    private float       m_rRssMin;
    private float       m_rRssAvg;
    private float       m_rRssMax;
    private teNBM        m_eZeroingFlag;


    public CSubDatasetHST()
      : base()
    { 
    }

    public CSubDatasetHST(BinaryReader SourceStream, int Version)
      : this()
    {
      // Stored first, so the version is set before DeserializeFromStream reads anything.
      m_nVersion = Version;
      DeserializeFromStream(SourceStream);
    }
    


    /// <summary>
    /// Setters route through the base helper, and no ordering between min, avg and max is enforced
    /// here.
    /// </summary>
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

    public teNBM ZeroingFlag
    {
      get { return m_eZeroingFlag; }
      set { SetEnum(ref m_eZeroingFlag, value); }
    }



    /// <summary>
    /// Layout: three 4-byte floats (12 bytes) in min, avg, max order, then the zeroing flag name as
    /// a length-prefixed string.
    /// </summary>
    protected override void SerializeSpecialPart(BinaryWriter bw)
    {
      bw.Write(m_rRssMin);
      bw.Write(m_rRssAvg);
      bw.Write(m_rRssMax);
      bw.Write(m_eZeroingFlag.ToString());
    }

    protected override void DeserializeSpecialPart(BinaryReader br)
    {
      m_rRssMin = br.ReadSingle();
      m_rRssAvg = br.ReadSingle();
      m_rRssMax = br.ReadSingle();
      string s = br.ReadString();
      m_eZeroingFlag = (teNBM)Enum.Parse(typeof(teNBM), s);
    }



  }  // class CSubDatasetHST
}  // namespace Jalvanor.Datasets.NBM
