/*
 * Base for the sub-dataset kinds: NewSubDataset picks a concrete subclass from a teNBM value and
 * lets that subclass's stream constructor read it. This class adds the GPS fields that every
 * subclass shares and supplies the common part of serialization, while each subclass supplies its
 * own special part. m_nVersion holds the stream version handed in by the factory and is stored
 * before reading begins.
 */
using System;
using System.IO;
using Jalvanor.Constants.NBM;

namespace Jalvanor.Datasets.NBM
{
  public abstract class CSubDataset : CDatasetHeaderSubBase
  {
  
		/// <summary>
    /// Neues Sub-Dataset vom Typ SubDatasetType erzeugen
		/// </summary>
		public static CSubDataset NewSubDataset(teNBM SubDatasetType, BinaryReader SourceStream, int Version)
		{
      // Stays null when the type matches no case or when a constructor throws, so callers must
      // check the result for null.
      CSubDataset GenericSubDataset = null;
      // Any exception thrown while reading is swallowed here, and the stream position is left
      // wherever the failed read stopped.
      try 
      {
        switch( SubDatasetType )
        {
          case teNBM.HST: GenericSubDataset = new CSubDatasetHST(SourceStream, Version); break;

          case teNBM.S1:  GenericSubDataset = new CSubDatasetS1(SourceStream, Version); break;
          case teNBM.S2:  GenericSubDataset = new CSubDatasetS2(SourceStream, Version); break;

          case teNBM.T1:  GenericSubDataset = new CSubDatasetT1(SourceStream, Version); break;
          case teNBM.T2:  GenericSubDataset = new CSubDatasetT2(SourceStream, Version); break;

          case teNBM.C1:  GenericSubDataset = new CSubDatasetC1(SourceStream, Version); break;
          case teNBM.C2:  GenericSubDataset = new CSubDatasetC2(SourceStream, Version); break;

          case teNBM.LFS: GenericSubDataset = new CSubDatasetLFS(SourceStream, Version); break;
          // LFP is read with CSubDatasetLFST, not with a class of its own.
          case teNBM.LFP: GenericSubDataset = new CSubDatasetLFST(SourceStream, Version); break;
          case teNBM.LFT: GenericSubDataset = new CSubDatasetLFT(SourceStream, Version); break;

          // WPH and WPH2 share one class, as do the FFT and FIR variants of DC3 and DCT below.
          case teNBM.WPH:
          case teNBM.WPH2: GenericSubDataset = new CSubDatasetWPH(SourceStream, Version); break;

          case teNBM.DC3_FFT: 
          case teNBM.DC3_FIR: GenericSubDataset = new CSubDatasetDC3(SourceStream, Version); break;

          case teNBM.DCT_FFT:
          case teNBM.DCT_FIR: GenericSubDataset = new CSubDatasetDCT(SourceStream, Version); break;
        }
      }
      catch
      {
      }
      return GenericSubDataset;
		}



    

    /// <summary>
    /// Stream version passed to the stream constructors; subclasses set it before calling
    /// DeserializeFromStream.
    /// </summary>
    protected int m_nVersion;



    private teNBM          m_eGPSFlag;
    private double      m_dGPSLatitude;
    private double      m_dGPSLongitude;
    private float       m_rGPSAltitude;



    public teNBM GPSFlag
    {
      get { return m_eGPSFlag; }
      set { SetEnum(ref m_eGPSFlag, value); }
    }

    
    public double GPSLatitude
    {
      get { return m_dGPSLatitude; }
      set { SetDouble(ref m_dGPSLatitude, value); }
    }

    public double GPSLongitude
    {
      get { return m_dGPSLongitude; }
      set { SetDouble(ref m_dGPSLongitude, value); }
    }

    public float GPSAltitude
    {
      get { return m_rGPSAltitude; }
      set { SetSingle(ref m_rGPSAltitude, value); }
    }
    

    protected override void SerializeCommonPart(BinaryWriter bw)
    {
      // Common part layout: the GPS flag name as a length-prefixed string, then 8-byte latitude,
      // 8-byte longitude and 4-byte altitude, which is 20 bytes after the string.
      bw.Write(m_eGPSFlag.ToString());
      bw.Write(m_dGPSLatitude);
      bw.Write(m_dGPSLongitude);
      bw.Write(m_rGPSAltitude);
    }

    protected override void DeserializeCommonPart(BinaryReader br)
    {
      string s = br.ReadString();
      m_eGPSFlag = (teNBM)Enum.Parse(typeof(teNBM), s);
      m_dGPSLatitude = br.ReadDouble();
      m_dGPSLongitude = br.ReadDouble();
      m_rGPSAltitude = br.ReadSingle();
    }



  }  // class CSubDataset
}  // namespace Jalvanor.Datasets.NBM
