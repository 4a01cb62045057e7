/*
 * Sub-dataset holding an Rss float and an int storing time, serialized as eight bytes with the
 * float first and the int second.
 */
using System;
using System.IO;
using Jalvanor.Constants.NBM;

namespace Jalvanor.Datasets.NBM
{
  public class CSubDatasetS1 : CSubDataset
  {

    private float       m_rRss;
    private int         m_nStoringTime;
    


    public CSubDatasetS1()
      : base()
    {
    
    }

    public CSubDatasetS1(BinaryReader SourceStream, int Version)
      : this()
    {
      // Set before reading, so the version is available during DeserializeFromStream.
      m_nVersion = Version;
      DeserializeFromStream(SourceStream);
    }
    
    
    
    public float Rss
    {
      get { return m_rRss; }
      set { SetSingle(ref m_rRss, value); }
    }
    
    public int StoringTime
    {
      get { return m_nStoringTime; }
      set { SetInt32(ref m_nStoringTime, value); }
    }


    protected override void SerializeSpecialPart(BinaryWriter bw)
    {
      bw.Write(m_rRss);
      bw.Write(m_nStoringTime);
    }

    /// <summary>
    /// Reads 4 bytes as a float and then 4 as an int; the order must match SerializeSpecialPart,
    /// since both values are raw 4-byte fields.
    /// </summary>
    protected override void DeserializeSpecialPart(BinaryReader br)
    {
      m_rRss = br.ReadSingle();
      m_nStoringTime = br.ReadInt32();
    }



  }  // class CSubDatasetS1
}  // namespace Jalvanor.Datasets.NBM
