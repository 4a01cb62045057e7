/*
 * Sub-dataset holding three Rss floats (Rss, RssE, RssH) and an int storing time, like
 * CSubDatasetS1 with two extra floats.
 */
using System;
using System.IO;
using Jalvanor.Constants.NBM;

namespace Jalvanor.Datasets.NBM
{
  public class CSubDatasetS2 : CSubDataset
  {

    private float       m_rRss;
    private float       m_rRssE;
    private float       m_rRssH;
    private int         m_nStoringTime;
    
    


    public CSubDatasetS2()
      : base()
    {
    
    }

    public CSubDatasetS2(BinaryReader SourceStream, int Version)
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
    
    public int StoringTime
    {
      get { return m_nStoringTime; }
      set { SetInt32(ref m_nStoringTime, value); }
    }


    /// <summary>
    /// Writes 16 bytes: the three floats (12 bytes) and then the 4-byte int; DeserializeSpecialPart
    /// reads the same sequence.
    /// </summary>
    protected override void SerializeSpecialPart(BinaryWriter bw)
    {
      bw.Write(m_rRss);
      bw.Write(m_rRssE);
      bw.Write(m_rRssH);
      bw.Write(m_nStoringTime);
    }

    protected override void DeserializeSpecialPart(BinaryReader br)
    {
      m_rRss = br.ReadSingle();
      m_rRssE = br.ReadSingle();
      m_rRssH = br.ReadSingle();
      // Read last to mirror the writer; since the stream carries no type markers, any reordering
      // would read float bytes as the int.
      m_nStoringTime = br.ReadInt32();
    }



  }  // class CSubDatasetS2
}  // namespace Jalvanor.Datasets.NBM
