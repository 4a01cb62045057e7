/*
 * Sub-dataset holding one float Spectrum value; NewSubDataset builds this class for teNBM.LFP, and
 * its layout is identical to CSubDatasetLFS.
 */
using System;
using Jalvanor.Constants.NBM;
using System.IO;

namespace Jalvanor.Datasets.NBM
{
  public class CSubDatasetLFST : CSubDataset
  {
    private float       m_rSpectrum;

    public CSubDatasetLFST()
      : base()
    {
    }

    public CSubDatasetLFST(BinaryReader SourceStream, int Version)
      : this()
    {
      // Set before reading, so the version is available during DeserializeFromStream.
      m_nVersion = Version;
      DeserializeFromStream(SourceStream);
    }
    
    
    public float Spectrum
    {
      get { return m_rSpectrum; }
      set { SetSingle(ref m_rSpectrum, value); }
    }
    

    protected override void SerializeSpecialPart(BinaryWriter bw)
    {
      bw.Write(m_rSpectrum);
    }

    /// <summary>
    /// Reads four bytes, mirroring SerializeSpecialPart.
    /// </summary>
    protected override void DeserializeSpecialPart(BinaryReader br)
    {
      m_rSpectrum = br.ReadSingle();
    }



  }  // class CSubDatasetLFST
}  // namespace Jalvanor.Datasets.NBM
