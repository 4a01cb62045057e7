/*
 * Models one stored dataset: a required header, a list of sub-datasets whose exact runtime type
 * the header dictates, and optional attachments (a text comment, an address, a voice recording
 * stream and up to four images). The comment, address and image setters and AddSubDataset raise
 * events so listeners can react. A SubDatasetAdded listener can also reject the new entry, which
 * is then removed again. The header fields and the sub-dataset count feed an MD5 fingerprint, and
 * Dispose releases the stream and images the object holds.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Security.Cryptography;
using System.Text;
using Jalvanor.Constants.NBM;
using Jalvanor.Datasets;

namespace Jalvanor.Datasets.NBM
{

    public class CDataset 
    {
        public event TextCommentChangedDelegate TextCommentChanged;
        public event AddressChangedDelegate AddressChanged;
        public event ImageChangedDelegate ImageChanged;
        public event SubDatasetAddedDelegate SubDatasetAdded;

        /// <summary>
        /// Position assigned by the caller; -1 means none was given, as set by the constructors
        /// without an index and by the copy constructor.
        /// </summary>
        private int m_nIndex;
        private CDatasetHeader m_DatasetHeader;

        private List<CSubDataset> m_alSubDatasets;
        private string m_strTextComment = String.Empty;
        private string m_strAddress = String.Empty;
        private MemoryStream m_VoiceCommentStream = null;
        /// <summary>
        /// Fixed-size slots; a null entry means that slot has no image.
        /// </summary>
        private Image[] m_aImages = new Image[ImageCount];

        public const int ImageCount = 4;

        #region constructors

        public CDataset(CDatasetHeader DatasetHeader)
            : this(-1, DatasetHeader, null)
        {
        }

        public CDataset(CDatasetHeader DatasetHeader, List<CSubDataset> SubDatasets)
          : this(-1, DatasetHeader, SubDatasets)
        {
        }

        /// <summary>
        /// A null header throws NullReferenceException. Only the first sub-dataset's exact runtime
        /// type is checked against AllowedDatasetFineType, so a derived type fails and a mismatch
        /// throws. A non-empty list is kept by reference, so later changes by the caller show up
        /// here.
        /// </summary>
        public CDataset(int Index, CDatasetHeader DatasetHeader, List<CSubDataset> SubDatasets)
        {
            if (DatasetHeader == null) { throw new NullReferenceException(); }
            m_DatasetHeader = DatasetHeader;
            if (SubDatasets == null || SubDatasets.Count == 0) { m_alSubDatasets = new List<CSubDataset>(0); }
            else
            {
                if (SubDatasets[0].GetType() == DatasetHeader.AllowedDatasetFineType) { m_alSubDatasets = SubDatasets; }
                else { throw new Exception(); }
            }
            m_nIndex = Index;
        }

        /// <summary>
        /// Copies the header through the TIM or HST copy helper and throws for any other header
        /// type. The sub-dataset list is new but holds the same entries as the source. The index
        /// goes back to -1, and comment, address, voice and images are not carried over.
        /// </summary>
        public CDataset(CDataset SourceDS)
        {
            if (SourceDS.DatasetHeader.GetType() == typeof(CDatasetHeaderTIM))
            {
                CDatasetHeaderTIM dh = new CDatasetHeaderTIM();
                CDatasetHeaderTIM.CopyDatasetHeader((CDatasetHeaderTIM)SourceDS.DatasetHeader, dh);
                m_DatasetHeader = dh;
            }
            else if (SourceDS.DatasetHeader.GetType() == typeof(CDatasetHeaderHST))
            {
                CDatasetHeaderHST dh = new CDatasetHeaderHST();
                CDatasetHeaderHST.CopyDatasetHeader((CDatasetHeaderHST)SourceDS.DatasetHeader, dh);
                m_DatasetHeader = dh;
            }
            else { throw new Exception(); }

            m_alSubDatasets = new List<CSubDataset>(SourceDS.SubDatasets.Count);
            foreach (CSubDataset sd in SourceDS.SubDatasets)
            {
                m_alSubDatasets.Add(sd);
            }
            m_nIndex = -1;
        }

        #endregion

        /// <summary>
        /// Releases the voice stream and every stored image and nulls their slots, so a second call
        /// finds nothing left to release.
        /// </summary>
        public void Dispose()
        {
            if(m_VoiceCommentStream != null) 
            { 
                m_VoiceCommentStream.Dispose();
                m_VoiceCommentStream = null;
            }
            for (int i = 0; i < ImageCount; i ++)
            {
                if (m_aImages[i] != null) 
                { 
                    m_aImages[i].Dispose();
                    m_aImages[i] = null;
                }
            }
        }

        /// <summary>
        /// Static so it can take a possibly null dataset; a null is returned unchanged.
        /// </summary>
        public static CDataset OverwriteIndex(CDataset Dataset, int NewIndex)
        {
            if (Dataset != null) { Dataset.m_nIndex = NewIndex; }
            return Dataset;
        }

        /// <summary>
        /// Hashes only the header's device serial number, storing time and type name plus the
        /// sub-dataset count. Two datasets that match in those four give the same 16 bytes even if
        /// their comments, images or sub-dataset contents differ.
        /// </summary>
        public byte[] MD5Hash128Bit
        {
            get
            {
                byte[] baHash;
                MemoryStream ms = new MemoryStream();

                // Strings are written length-prefixed in UTF-16, so changing the encoding changes
                // every hash.
                BinaryWriter bw = new BinaryWriter(ms, Encoding.Unicode);
                bw.Write(m_DatasetHeader.DeviceSerialNumber);
                bw.Write(m_DatasetHeader.StoringDateTime.ToBinary());
                bw.Write(m_DatasetHeader.DatasetType.ToString());
                bw.Write(m_alSubDatasets.Count);

                MD5CryptoServiceProvider cm = new MD5CryptoServiceProvider();
                // Rewinds to the start so ComputeHash reads everything just written.
                ms.Seek(0, SeekOrigin.Begin);
                baHash = cm.ComputeHash(ms);
                cm.Clear();
                ms.Dispose();
                return baHash;
            }
        }

        #region properties

        public int Index { get { return m_nIndex; } }

        public string TextComment 
        { 
            get { return m_strTextComment; } 
            // Null is stored as an empty string, and the event fires on every set, even when the
            // text is unchanged.
            set
            {
                if (value == null) { m_strTextComment = string.Empty; }
                else { m_strTextComment = value; }
                if (TextCommentChanged != null) { TextCommentChanged(this); }
            } 
        }

        public string Address 
        { 
            get { return m_strAddress; } 
            // Same rule as TextComment: null becomes empty and AddressChanged fires on every set.
            set
            {
                if (value == null) { m_strAddress = string.Empty; }
                else { m_strAddress = value; }
                if (AddressChanged != null) { AddressChanged(this); }
            } 
        }

        public MemoryStream VoiceComment { get { return m_VoiceCommentStream; } set {  m_VoiceCommentStream = value ; } }

        public bool HasImages
        {
            get
            {
                bool bHasImages = false;
                for (int i = 0; i < ImageCount; i++)
                {
                    if (m_aImages[i] != null) 
                    {
                        bHasImages = true;
                        break;
                    }
                }
                return bHasImages;
            }
        }

        public Image GetImage(int ImageIndex)
        {
            // Indexes at or above ImageCount give null rather than an exception.
            if (ImageIndex >= ImageCount) { return null; }
            return m_aImages[ImageIndex];
        }

        public void SetImage(int ImageIndex, Image Img)
        {
            // The replaced image is disposed here, so callers must not keep using it after storing
            // a new one.
            if (m_aImages[ImageIndex] != null) { m_aImages[ImageIndex].Dispose(); }
            m_aImages[ImageIndex] = Img;
            if (ImageChanged != null) 
            {
                ImageChangedEventArgs e = new ImageChangedEventArgs(ImageIndex);
                this.ImageChanged(this, e);
            }
        }

        public CDatasetHeader DatasetHeader
        {
            get
            {
                return m_DatasetHeader;
            }
        }

        /// <summary>
        /// The entry must have exactly the header's AllowedDatasetFineType, otherwise this throws.
        /// With a SubDatasetAdded listener, the entry is added first and the listener gets its
        /// index; unless SuccessfullyHandled is set, the entry is removed and false is returned.
        /// Example: with 2 entries the new one gets index 2, and a listener that leaves the flag
        /// false brings the count back to 2. Without listeners it returns true.
        /// </summary>
        public bool AddSubDataset(CSubDataset SubDataset)
        {
            if (SubDataset.GetType() == m_DatasetHeader.AllowedDatasetFineType)
            {
                m_alSubDatasets.Add(SubDataset);
                if (this.SubDatasetAdded != null)
                {
                    int nIndex = m_alSubDatasets.Count - 1;
                    SubDatasetAddedEventArgs e = new SubDatasetAddedEventArgs(nIndex);
                    SubDatasetAdded(this, e);
                    if (e.SuccessfullyHandled) { return true; }
                    m_alSubDatasets.RemoveAt(m_alSubDatasets.Count - 1);
                    return false;
                }
                return true;
            }
            throw new Exception();
        }

        /// <summary>
        /// For NOR, XYZ, MON, LF3, LFM and WPV the count is forced to 1 whatever is stored; other
        /// types pass Count through. Example: Count 5 gives 1 for NOR and 5 for any unlisted type.
        /// </summary>
        public static int GetCountSubDatasets(int Count, teNBM DatasetType)
        {
            if ((DatasetType == teNBM.NOR) || (DatasetType == teNBM.XYZ) || 
                (DatasetType == teNBM.MON) || 
                (DatasetType == teNBM.LF3) || (DatasetType == teNBM.LFM) ||
                (DatasetType == teNBM.WPV) ) 
            { return 1; }
            return Count;
        }

        /// <summary>
        /// May differ from SubDatasets.Count; see GetCountSubDatasets.
        /// </summary>
        public int CountSubDataset
        {
            get
            {
                return GetCountSubDatasets(SubDatasets.Count, DatasetHeader.DatasetType);
            }
        }

        /// <summary>
        /// Returns the live list, so adding through it skips the type check and the SubDatasetAdded
        /// event.
        /// </summary>
        public List<CSubDataset> SubDatasets
        {
            get { return m_alSubDatasets; }
        }

        #endregion

    }

    #region Event args classes

    public class ImageChangedEventArgs : EventArgs
    {
        private int m_nImageIndex;

        public ImageChangedEventArgs(int ImgIndex)
        {
            m_nImageIndex = ImgIndex;
        }
        public int ImageIndex { get { return m_nImageIndex; } }
    }

    public class SubDatasetAddedEventArgs : EventArgs
    {
        private int m_nIndex;
        /// <summary>
        /// Defaults to false, so a listener must set it to true or AddSubDataset removes the entry
        /// again. All listeners share this one object, so a later listener sees what an earlier one
        /// set.
        /// </summary>
        public bool SuccessfullyHandled;
        public SubDatasetAddedEventArgs(int SubDatasetIndex)
        {
            m_nIndex = SubDatasetIndex;
        }
        public int SubDatasetIndex
        {
            get { return m_nIndex; }
        }
    }

    #endregion


}
