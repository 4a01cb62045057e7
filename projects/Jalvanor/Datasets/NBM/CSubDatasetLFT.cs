/*
 * Sub-dataset holding an Rss float and a PeakFreq float, serialized as eight bytes in that order.
 */
using System;
using System.IO;
using Jalvanor.Constants.NBM;

namespace Jalvanor.Datasets.NBM
{
  public class CSubDatasetLFT : CSubDataset
  {
    private float       m_rRss;
    private float       m_rPeakFreq;


    public CSubDatasetLFT()
      : base()
    {
    }

    public CSubDatasetLFT(BinaryReader SourceStream, int Version)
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

    public float PeakFreq
    {
      get { return m_rPeakFreq; }
      set { SetSingle(ref m_rPeakFreq, value); }
    }


    
    /// <summary>
    /// Rss is written first, then PeakFreq; changing the order in only one of the two methods would
    /// swap the two values on reading.
    /// </summary>
    protected override void SerializeSpecialPart(BinaryWriter bw)
    {
      bw.Write(m_rRss);
      bw.Write(m_rPeakFreq);
    }

    protected override void DeserializeSpecialPart(BinaryReader br)
    {
      m_rRss = br.ReadSingle();
      m_rPeakFreq = br.ReadSingle();
    }



  }  // class CSubDatasetLFT
}  // namespace Jalvanor.Datasets.NBM
