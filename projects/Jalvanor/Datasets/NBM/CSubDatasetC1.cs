/*
 * Sub-dataset with one float reading, two teNBM flags and an int, built either empty or straight
 * from a stream, as NewSubDataset does.
 */
using System;
using Jalvanor.Constants.NBM;
using System.IO;

namespace Jalvanor.Datasets.NBM
{
  public class CSubDatasetC1 : CSubDataset
  {
    private float       m_rRss;
    private teNBM        m_eZeroingFlag;
    private teNBM        m_eConditionFlag;
    private int         m_nStoringTime;


    public CSubDatasetC1()
      : base()
    {
      
    }

    public CSubDatasetC1(BinaryReader SourceStream, int Version)
      : this()
    {
      // The version is stored before DeserializeFromStream runs, so it is already set while the
      // stream is read.
      m_nVersion = Version;
      DeserializeFromStream(SourceStream);
    }
    
    
    
    public float Rss
    {
      get { return m_rRss; }
      set { SetSingle(ref m_rRss, value); }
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

    public int StoringTime
    {
      get { return m_nStoringTime; }
      set { SetInt32(ref m_nStoringTime, value); }
    }


    
    /// <summary>
    /// The order is float, zeroing flag name, condition flag name, then int; DeserializeSpecialPart
    /// below reads in exactly this order.
    /// </summary>
    protected override void SerializeSpecialPart(BinaryWriter bw)
    {
      bw.Write(m_rRss);
      bw.Write(m_eZeroingFlag.ToString());
      bw.Write(m_eConditionFlag.ToString());
      bw.Write(m_nStoringTime);
    }

    protected override void DeserializeSpecialPart(BinaryReader br)
    {
      m_rRss = br.ReadSingle();
      string s = br.ReadString();
      // Each flag name is parsed back with Enum.Parse, which throws on a name that teNBM does not
      // define.
      m_eZeroingFlag = (teNBM)Enum.Parse(typeof(teNBM), s);
      s = br.ReadString();
      m_eConditionFlag = (teNBM)Enum.Parse(typeof(teNBM), s);
      m_nStoringTime = br.ReadInt32();
    }



  }  // class CSubDatasetC1
}  // namespace Jalvanor.Datasets.NBM
