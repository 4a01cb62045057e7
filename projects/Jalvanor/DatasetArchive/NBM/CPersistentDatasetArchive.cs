using System;
using System.IO;
using System.Diagnostics;
using System.Drawing;
using Jalvanor.DatasetArchive.NBM;
using Jalvanor.Datasets.NBM;
using Jalvanor.Constants.NBM;
using System.Collections.Generic;

namespace Jalvanor.DatasetArchive.NBM
{
    /// <summary>
    /// Abstract base class of dataset archives, which stores labelled objects in a byte 
    /// array persistently in files. A label is generated out of the serial number of the
    /// source instrument (or a fake value) and the storage date of the dataset. The label 
    /// is unique per archive (increase of probability for pseudo uniqueness). 
    /// </summary>
    /// <status>Finished</status>  
    public abstract class CPersistentDatasetArchive : CDatasetArchive
    {
        /// <summary>
        /// Current version.
        /// </summary>    
        protected const int m_nCurrentVersion = 1;

        /// <summary>
        /// Number of byts magic bytes and index file version occupy
        /// within file.
        /// </summary>    
        protected const int m_nCountOfMagicBytesAndVersion = 18;

        /// <summary>
        /// Size in bytes of one dataset index entry.
        /// </summary>    
        protected const int m_nIndexEntrySize = 112;

        /// <summary>
        /// Constant extension for data files.
        /// </summary>    
        protected const string m_strDataFileExt = ".dat";

        /// <summary>
        /// Constant extension for text comment files.
        /// </summary>    
        protected const string m_strTextCommentFileExt = "ca.dat";

        /// <summary>
        /// Constant extension for voice comment files.
        /// </summary>    
        protected const string m_strVoiceCommentFileExt = "vc.wav";

        /// <summary>
        /// Constant extension for image files
        /// </summary>   
        protected const string m_strImageFileExt = "img$.dat"; // $ is replaced by the image index


        /// <summary>
        /// Format of file name.
        /// </summary>    
        protected const string m_strFileFormat = "0000000000";

        /// <summary>
        /// Character for filling text strings up to their string length.
        /// </summary>
        protected const char m_cStringFiller = '$';

        /// <summary>
        /// Encoding used for text strings.
        /// </summary>  
        protected System.Text.Encoding m_Encoding = System.Text.Encoding.Unicode;

        protected byte[] m_abMagicBytes = { (byte)'-', (byte)' ', (byte)'1', (byte)'#', (byte)' ', (byte)'2', (byte)'3', (byte)'2', (byte)'-', (byte)'!', (byte)',', (byte)'#', (byte)'2', (byte)' ' };
        //valid for global version 2.1.1
        protected byte[] m_abMagicBytes_G_2_1_1 = { (byte)'@', (byte)' ', (byte)'1', (byte)'#', (byte)' ', (byte)'2', (byte)'3', (byte)'2', (byte)'-', (byte)'!', (byte)',', (byte)'#', (byte)'2', (byte)' ' };


        /// <summary>
        /// Reader to read dataset files by number. Has to be overridden in
        /// derived classes.
        /// </summary>    
        /// <param name="FileNumber">File number (for read out of index file).</param>
        /// <returns>Streamreader.</returns>
        protected abstract BinaryReader NeedDataReader(int FileNumber);

        /// <summary>
        /// Reader to read text comment files by number. Has to be overridden in
        /// derived classes.
        /// </summary>    
        /// <param name="FileNumber">File number (for read out of index file).</param>
        /// <returns>Streamreader.</returns>
        protected abstract BinaryReader NeedTextCommentReader(int FileNumber);

        /// <summary>
        /// Stream to read voice comment files by number. Has to be overridden in
        /// derived classes.
        /// </summary>    
        /// <param name="FileNubmer">File number (for read out of index file).</param>
        /// <returns>Stream.</returns>
        protected abstract Stream NeedVoiceStream(int FileNubmer);

        /// <summary>
        /// Stream to read image files by number. Has to be overridden in
        /// derived classes.
        /// </summary> 
        /// <param name="ImageIndex">Layer index.</param> 
        /// <param name="FileNumber">File number (for read out of index file).</param>
        /// <returns>Stream.</returns>
        protected abstract Stream NeedImageStream(int ImageIndex, int FileNumber);

        /// <summary>
        /// Members of an index file entry.
        /// </summary>
        protected enum teReadWritePos
        {
            /// <summary>
            /// position of string stream start-position.
            /// </summary>                
            HASH = 0,
            /// <summary>
            /// position of serial number string lead-in.
            /// </summary>                
            SN,
            /// <summary>
            /// position of voice comment marker.
            /// </summary>                    
            VOICE,
            /// <summary>
            /// position of storage date.
            /// </summary>                    
            STORE_DATE,
            /// <summary>
            /// position of text comment string lead-in.
            /// </summary>                    
            TXTCOMMENT,
            /// <summary>
            /// position of dataset  type annotation.
            /// </summary>                    
            TYPE,
            /// <summary>
            /// position of file number.
            /// </summary>                    
            FILE_NUMBER,
            /// <summary>
            /// position of count of subdatasets.
            /// </summary>                    
            COUNT_SUBS
        }

        /// <summary>
        /// Returns the byte position for read-out of a specified member 
        /// of an index file entry.
        /// </summary>
        /// <param name="Index">Zero relating dataset index.</param>
        /// <param name="ePos">Descriptor for member of index file entry.</param>
        /// <returns>Byte position.</returns>
        protected long GetReadWritePos(int Index, teReadWritePos ePos)
        {
            long nStreamPosition;

            nStreamPosition = (long)Index * (long)m_nIndexEntrySize + m_nCountOfMagicBytesAndVersion;
            if (ePos == teReadWritePos.HASH)
                return nStreamPosition;

            nStreamPosition += 16;
            if (ePos == teReadWritePos.SN)
                return nStreamPosition;

            nStreamPosition += 31;
            if (ePos == teReadWritePos.VOICE)
                return nStreamPosition;

            nStreamPosition += 1;
            if (ePos == teReadWritePos.STORE_DATE)
                return nStreamPosition;

            nStreamPosition += 8;
            if (ePos == teReadWritePos.TXTCOMMENT)
                return nStreamPosition;

            nStreamPosition += 41;
            if (ePos == teReadWritePos.TYPE)
                return nStreamPosition;

            nStreamPosition += 7;
            if (ePos == teReadWritePos.FILE_NUMBER)
                return nStreamPosition;

            nStreamPosition += 4;
            return nStreamPosition;
        }

        /// <summary>
        /// Returns an <see cref="CIndexEntry"/> that contains information within the dataset archive's
        /// index directory.<para/>
        /// Restrictions:<para/>
        /// -Only information like serial number (SN), voice comments as flag and text 
        /// comments  as shortened versions are included.<para/>
        /// -This function does not call "StartOfDatasetAccess" or "Endofdatasetaccess"
        /// respectively.<para/>
        /// -If no bool can be returned "null" is returned.
        /// </summary>
        /// <param name="Index">Zero relating dataset index.</param>
        /// <param name="IndexReader">Binary reader for index file (not necessarily opened or closed).</param>
        /// <returns><see cref="CIndexEntry"/> with SN and text comment or null if unknown.</returns>
        protected CIndexEntry GetIndexEntry(int Index, BinaryReader IndexReader)
        {
            CIndexEntry IndexEntry = new CIndexEntry();
            if (Index < 0)
            {
                Trace.WriteLine("0054");
                Trace.Flush();
                return null;
            }

            long nPosition = GetReadWritePos(Index, teReadWritePos.SN);
            if (nPosition >= IndexReader.BaseStream.Length)
            {
                Trace.WriteLine("0055");
                Trace.Flush();
                return null;
            }
            IndexReader.BaseStream.Seek(nPosition, SeekOrigin.Begin);

            // Read Device-SN
            string s = IndexReader.ReadString();
            IndexEntry.DeviceSerialNumber = s.TrimEnd(m_cStringFiller);

            // Flag, wether a voice comment is attached
            IndexEntry.VoiceCommentAvailable = IndexReader.ReadBoolean();

            // storage date and time string
            long lDate = (long)IndexReader.ReadInt64();
            IndexEntry.StoringDateTime = DateTime.FromBinary(lDate);

            // Read text comment
            s = IndexReader.ReadString();
            IndexEntry.ShortenedTextComment = s.TrimEnd(m_cStringFiller);
            s = IndexReader.ReadString();
            IndexEntry.DatasetType = (teNBM)Enum.Parse(typeof(teNBM), s);
            IndexReader.ReadInt32();

            // Determine with subdatasets this dataset consits. It is stored for performance reasons, only.
            IndexEntry.CountOfSubDatasets = IndexReader.ReadInt32();

            return IndexEntry;
        }

        /// <summary>
        /// Reads a dataset with its dataset header, sub dataset(-s) and attachments.
        /// </summary>
        /// <param name="Index">Zero relating index.</param>
        /// <param name="IndexReader">Binary reader for index file.</param>
        /// <returns>Dataset or null if unsuccessful.</returns>
        protected Jalvanor.Datasets.NBM.CDataset GetDataset(int Index, BinaryReader IndexReader)
        {
            // Read File number
            long nPosition = GetReadWritePos(Index, teReadWritePos.TYPE);
            IndexReader.BaseStream.Seek(nPosition, SeekOrigin.Begin);

            string s = IndexReader.ReadString();
            teNBM Type = (teNBM)Enum.Parse(typeof(teNBM), s);
            int nFileNumber = IndexReader.ReadInt32();

            BinaryReader DataReader = NeedDataReader(nFileNumber);
            if (DataReader == null)
                return null;

            List<CSubDataset> SubDatasets = new List<CSubDataset>();
            CDatasetHeader Header;

            // Read dataset header and retrieve data of reader's stream to an object of a type 
            // that derives from CDatasetheader
            Header = CDatasetHeader.NewDatasetHeader(Type, DataReader);
            if (Header == null)
            {
                DataReader.Close();
                return null;
            }

            // Iterate file stream as long as dataset header or one of its sub dataset are 
            // read out (one sub dataset = only one BinaryReader.Read..-call!)
            CSubDataset CurrentSubDataset;
            while (DataReader.BaseStream.Position < DataReader.BaseStream.Length)
            {
                // depending on dataset type derived type of sub dataset is generated
                CurrentSubDataset = CSubDataset.NewSubDataset(Header.DatasetFineType, DataReader, Header.Version);
                if (CurrentSubDataset == null)
                {
                    DataReader.Close();
                    return null;
                }

                SubDatasets.Add(CurrentSubDataset);
            }
            DataReader.Close();

            // Generate dataset
            CDataset Dataset;
            try
            {
                Dataset = new CDataset(Index, Header, SubDatasets);
            }
            catch (NullReferenceException)
            {
                Trace.WriteLine("0040");
                Trace.Flush();
                return null;
            }
            catch (Exception)
            {
                Trace.WriteLine("0041");
                Trace.Flush();
                return null;
            }

            // Read text comments         
            Dataset.TextComment = ReadTextComment(teCommentType.COMMENT, nFileNumber);
            Dataset.Address = ReadTextComment(teCommentType.ADDRESS, nFileNumber);

            // Read attachements
            Dataset.VoiceComment = ReadVoiceComment(nFileNumber);
            for (int i = 0; i < 4; i++)
                Dataset.SetImage(i, ReadImage(i, nFileNumber));

            return Dataset;
        }

        [Flags]
        protected enum teCommentType
        {
            COMMENT = 0x01,
            ADDRESS = 0x02
        }

        /// <summary>
        /// Read text comment to given dataset.
        /// </summary>
        /// <param name="ct">Comment string or address text.</param>
        /// <param name="FileNumber">File number to read from.</param>
        /// <returns>Text comment or empty if unsuccessful.</returns>
        private string ReadTextComment(teCommentType ct, int FileNumber)
        {
            // Get reader for text comment file
            BinaryReader CommentReader = NeedTextCommentReader(FileNumber);
            if (CommentReader == null)
                return string.Empty;

            // Read text comment
            string strTextComment = CommentReader.ReadString();

            // If requested get address out of text comment
            if (ct == teCommentType.ADDRESS)
            {
                strTextComment = CommentReader.ReadString();
            }

            CommentReader.Close();
            return strTextComment;
        }

        /// <summary>
        /// Read voice comment. Memory stream will be positionened at the beginning of the wave data.
        /// </summary>
        /// <param name="FileNumber">File number to read from.</param>
        /// <returns>Memory stream or null if unsuccessful.</returns>
        private MemoryStream ReadVoiceComment(int FileNumber)
        {
            MemoryStream VoiceCommentMemory;

            // File stream for voice comment.
            Stream VoiceCommentStream = NeedVoiceStream(FileNumber);
            if (VoiceCommentStream == null)
                return null;

            // Check length. Should be less than 10 mb
            if (VoiceCommentStream.Length > (long)10 * 1024 * 1024)
            {
                Trace.WriteLine("0033");
                Trace.Flush();
                VoiceCommentStream.Close();
                return null;
            }

            // Copy stream to memory stream.

            if (VoiceCommentStream.GetType() == typeof(MemoryStream))
            {
                VoiceCommentMemory = (MemoryStream)VoiceCommentStream;
            }
            else
            {
                VoiceCommentMemory = new MemoryStream(15000);
                int n = VoiceCommentStream.ReadByte();
                while (n >= 0)
                {
                    VoiceCommentMemory.WriteByte((byte)n);
                    n = VoiceCommentStream.ReadByte();
                }
                VoiceCommentStream.Close();

            }

            // Check header
            VoiceCommentMemory.Seek(0, SeekOrigin.Begin);
            if ((char)VoiceCommentMemory.ReadByte() != 'R' || (char)VoiceCommentMemory.ReadByte() != 'I' || (char)VoiceCommentMemory.ReadByte() != 'F' || (char)VoiceCommentMemory.ReadByte() != 'F')
            {
                Trace.WriteLine("0034");
                Trace.Flush();
                return null;
            }
            VoiceCommentMemory.Seek(8, SeekOrigin.Begin);
            if ((char)VoiceCommentMemory.ReadByte() != 'W' || (char)VoiceCommentMemory.ReadByte() != 'A' || (char)VoiceCommentMemory.ReadByte() != 'V' || (char)VoiceCommentMemory.ReadByte() != 'E')
            {
                Trace.WriteLine("0035");
                Trace.Flush();
                return null;
            }


            // Position on beginning of audio data
            VoiceCommentMemory.Seek(0, SeekOrigin.Begin);

            return VoiceCommentMemory;
        }

        /// <summary>
        /// Read image.
        /// </summary>
        /// <param name="ImageIndex">Layer index.</param>
        /// <param name="FileNumber">File number to read from.</param>
        /// <returns>Image or null if not successful.</returns>
        private Image ReadImage(int ImageIndex, int FileNumber)
        {
            Image Image = null;

            // Stream of image
            Stream ImageStream = NeedImageStream(ImageIndex, FileNumber);
            if (ImageStream == null)
                return null;

            // There is no limitation to file size

            // Get image
            try
            {
                Image = Image.FromStream(ImageStream);
            }
            catch
            {
                Image = null;
                ImageStream.Close();
                Trace.WriteLine("0029");
                Trace.Flush();
            }

            return Image;
        }
    }
}
