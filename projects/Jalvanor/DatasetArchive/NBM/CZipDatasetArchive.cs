using System;
using System.Collections.Generic;
using System.Collections;
using System.IO;
using Jalvanor.DatasetArchive.NBM;
using Jalvanor.Datasets.NBM;
using Jalvanor.Constants.NBM;
using System.Diagnostics;
using Jalvanor;

using ICSharpCode.SharpZipLib.Zip;

namespace Jalvanor.DatasetArchive.NBM
{
    /// <summary>
    /// This class helps to access dataset archives stored in an archiving format that is compatible
    /// with archive entities of the ICSharpCode.SharpZipLib-library.<para/>
    /// This dataset archive class is read only access.
    /// </summary>
    /// <status>Finished</status>
    public class CZipDatasetArchive : CPersistentDatasetArchive
    {
        /// <summary>
        /// Version of currently opened archive. Only available when archive was opened.
        /// </summary>        
        private Int32 m_nVersionOpenArchive;

        /// <summary>
        /// Full path to archive.
        /// </summary>        
        private string m_strZipFilePath;

        /// <summary>
        /// Instance of zip file class.
        /// </summary>        
        private ZipFile m_zipFile;

        /// <summary>
        /// The path to the parent directory including all files within the zip file of an opened archive.
        /// </summary>        
        private string m_strDataParentDirectory;

        /// <summary>
        /// The path to the data subdirectory of the parent directory including all files within the zip file 
        /// of an opened archive.
        /// </summary>
        private string m_strDataDirectory;

        /// <summary>
        /// The path to the objects directory including all files within the zip file of an opened archive.
        /// </summary>
        private string m_strObjectsDirectory;

        /// <summary>
        /// Data stream of index file.
        /// </summary>
        private MemoryStream m_IndexFileStream;

        /// <summary>
        /// Reader for access of dataset archive.
        /// </summary>
        private BinaryReader m_IndexBinReader;

        /// <summary>
        /// Converts a stream within a zip file to a memory stream.
        /// </summary>
        /// <param name="zipStream">The stream which resides within a zip file.</param>
        /// <returns>The memory stream from the one in the file.</returns>
        MemoryStream FromZipStreamToMemoryStream(Stream zipStream)
        {
            MemoryStream ms = new MemoryStream();
            // Read through the stream an copy every byte to the memory string
            const int nBytesToRead = 4096;
            byte[] abBuffer = new byte[nBytesToRead];
            int n;
            do
            {
                n = zipStream.Read(abBuffer, 0, abBuffer.Length);
                ms.Write(abBuffer, 0, n);

            } while (n > 0);
            ms.Seek(0, SeekOrigin.Begin);
            return ms;
        }

 

        /// <summary>
        /// Reads the content of a zipped index file and extracts archiving specific
        /// data out of the index file.
        /// </summary>  
        private void OpenArchive()
        {
            m_zipFile = new ZipFile(m_strZipFilePath);

            // Analyse entries of zip file and search for index file. The file
            // should be the only file in the root of the respective zip file.
            string strDataParentName; ;
            ZipEntry zipEntry = null;
            IEnumerator enu = m_zipFile.GetEnumerator();
            while (enu.MoveNext())
            {
                // All entries of a Zip file are ZipEntry objects.
                if (enu.Current.GetType() != typeof(ZipEntry))
                    continue;
                zipEntry = (ZipEntry)enu.Current;

                // Only one Index file per archive is included, search it within file elements only
                if (!zipEntry.IsFile)
                    continue;

                // Index file resides in the root of the zip file
                if (!zipEntry.Name.Contains("/"))
                {
                    // Read content.
                    Stream strmZipStream = m_zipFile.GetInputStream(zipEntry);
                    try
                    {
                        m_IndexFileStream = FromZipStreamToMemoryStream(strmZipStream);
                    }
                    catch
                    {
                        strmZipStream.Close();
                        m_zipFile.Close();
                        m_zipFile = null;
                        throw;
                    }
                    strmZipStream.Close();
                    strmZipStream = null;
                    break;
                }
            }
            // Index file not null?
            if (m_IndexFileStream == null)
            {
                Trace.WriteLine("0124");
                Trace.Flush();
                m_zipFile.Close();
                m_zipFile = null;
                throw new FileNotValidException();
            }

            // Check magic bytes
            bool bValid = true;
            for (int i = 0; i < m_abMagicBytes.Length; i++)
            {
                int MagicByte = m_IndexFileStream.ReadByte();
                if ((MagicByte != (int)m_abMagicBytes[i]) && (MagicByte != (int)m_abMagicBytes_G_2_1_1[i]))
                {
                    bValid = false;
                    Trace.WriteLine("0125");
                    Trace.Flush();
                    break;
                }
            }

            // Check number of rest of available bytes
            if (bValid)
            {
                if (((m_IndexFileStream.Length - (long)m_nCountOfMagicBytesAndVersion) % (long)m_nIndexEntrySize) != 0)
                {
                    bValid = false;
                    Trace.WriteLine("0126");
                    Trace.Flush();
                }
            }

            // Read version and compute base directory and index base paths
            if (bValid)
            {
                m_IndexBinReader = new BinaryReader(m_IndexFileStream, m_Encoding);
                m_nVersionOpenArchive = m_IndexBinReader.ReadInt32();

                // determine base directory and therewith index / data base directory
                strDataParentName = Path.GetFileNameWithoutExtension(zipEntry.Name);
                m_strDataParentDirectory = strDataParentName + " (Data)";
                m_strDataDirectory = m_strDataParentDirectory + "/" + "Data";
                m_strObjectsDirectory = m_strDataParentDirectory + "/" + "Objects";
            }
            else // invalid index file entry
            {
                m_IndexFileStream.Close();
                m_IndexFileStream = null;
                m_zipFile.Close();
                m_zipFile = null;
                throw new FileNotValidException();
            }

            // Raise event
            OnDatasetArchiveOpened();
        }

        /// <summary>
        /// Opens an archive for read access.
        /// </summary>
        /// <param name="Path">Full path to archive.</param>
        public void OpenArchive(string Path)
        {
            if (!File.Exists(Path))
            {
                Trace.WriteLine("0123");
                Trace.Flush();
                throw new FileNotFoundException();
            }

            m_strZipFilePath = Path;

            // Close archive, if already open
            if (this.IsOpened)
                CloseArchive();

            OpenArchive();
        }



        /// <summary>
        /// Getter of count of datasets.
        /// </summary>
        /// <status>Finished</status>
        public override int CountOfDatasets
        {
            get
            {
                return (int)((m_IndexFileStream.Length - (long)m_nCountOfMagicBytesAndVersion) / (long)m_nIndexEntrySize);
            }
        }

        /// <summary>
        /// Returns @c true, when archive is available for access.
        /// </summary>
        /// <status>Finished</status>
        public override bool IsOpened
        {
            get { return m_IndexFileStream != null; }
        }

        /// <summary>
        /// Returns size in bytes, which is occupied by the whole archive.
        /// </summary>
        public override long SizeInBytes
        {
            get { throw new Exception("Not available"); }
        }


        /// <summary>
        /// Closes an access to the currently opened archive.
        /// </summary>
        /// <status>Finished</status>
        public override void CloseArchive()
        {
            if (m_IndexFileStream != null)
            {
                m_IndexFileStream.Close(); // State if not open ==> Exception!
                m_IndexBinReader = null;
                m_IndexFileStream = null;
            }
            if (m_zipFile != null)
            {
                m_zipFile.Close();
                m_zipFile = null;
            }

            OnDatasetArchiveClosed();
        }

        /// <summary>
        /// Implementation is not available within this class.
        /// </summary>
        /// <param name="Dataset"></param>
        public override void StoreDataset(Jalvanor.Datasets.NBM.CDataset Dataset) { throw new Exception("Not available"); }

        /// <summary>
        /// Implementation is not available within this class.
        /// </summary>
        /// <param name="Dataset"></param>
        public override Jalvanor.Datasets.NBM.CDataset StoreDatasetWithSubDatasetAddedHandler(Jalvanor.Datasets.NBM.CDataset Dataset) { throw new Exception("Not available"); }

        /// <summary>
        /// Returns an <see cref="CIndexEntry"/> that contains information within the dataset archive's
        /// index directory.<para/>
        /// Restrictions:<para/>
        /// -Only information like serial number (SN), voice comments as flag and text 
        /// comments  as shortened versions are included.<para/>
        /// -If no bool can be returned "null" is returned.
        /// </summary>
        /// <param name="Index">Zero relating dataset index.</param>
        /// <returns><see cref="CIndexEntry"/> with SN and text comment or null if unknown.</returns>
        public override CIndexEntry GetIndexEntry(int Index) { return GetIndexEntry(Index, m_IndexBinReader); }

        protected override BinaryReader NeedDataReader(int FileNumber)
        {
            // find requested data file
            string strDataFileName = m_strDataDirectory + "/" + FileNumber.ToString(m_strFileFormat) + m_strDataFileExt;
            ZipEntry zipEntry = m_zipFile.GetEntry(strDataFileName);
            if (zipEntry == null)
            {
                Trace.WriteLine("0128");
                Trace.Flush();
                return null;
            }

            // Get stream for Zip-Archive
            Stream streamData = m_zipFile.GetInputStream(zipEntry);

            // make a memory stream and close data stream
            BinaryReader DataReader = new BinaryReader(FromZipStreamToMemoryStream(streamData), m_Encoding);
            streamData.Close();
            streamData = null;

            return DataReader;
        }

        protected override BinaryReader NeedTextCommentReader(int FileNumber)
        {
            // find requested text comment file
            string strCommanetFileName = m_strObjectsDirectory + "/" + FileNumber.ToString(m_strFileFormat) + m_strTextCommentFileExt;
            ZipEntry zipEntry = m_zipFile.GetEntry(strCommanetFileName);
            if (zipEntry == null)
                return null;

            // Check length - < 5 MB
            if (zipEntry.Size > (long)5 * 1024 * 1024)
            {
                Trace.WriteLine("0132");
                return null;
            }

            // get stream for zip file
            Stream streamComment = m_zipFile.GetInputStream(zipEntry);

            // make a memory stream and close comment stream
            BinaryReader CommentReader = new BinaryReader(FromZipStreamToMemoryStream(streamComment), m_Encoding);
            streamComment.Close();
            streamComment = null;

            return CommentReader;
        }

        protected override Stream NeedVoiceStream(int FileNumber)
        {
            // find requested voice comment file
            string strVoiceFileName = m_strObjectsDirectory + "/" + FileNumber.ToString(m_strFileFormat) + m_strVoiceCommentFileExt;
            ZipEntry zipEntry = m_zipFile.GetEntry(strVoiceFileName);
            if (zipEntry == null) return null;

            // Check length - < 10 MB
            if (zipEntry.Size > (long)10 * 1024 * 1024)
            {
                Trace.WriteLine("0129");
                Trace.Flush();
                return null;
            }

            // get stream for zip file
            Stream streamVoice = m_zipFile.GetInputStream(zipEntry);

            // make a memory stream and close voice stream
            MemoryStream memstrmVC = FromZipStreamToMemoryStream(streamVoice);
            streamVoice.Close();
            streamVoice = null;

            return memstrmVC;
        }

        protected override Stream NeedImageStream(int ImageIndex, int FileNumber)
        {
            // find requested image file
            string strImageFileName = m_strObjectsDirectory + "/" + FileNumber.ToString(m_strFileFormat) + m_strImageFileExt.Replace("$", ImageIndex.ToString());
            ZipEntry zipEntry = m_zipFile.GetEntry(strImageFileName);
            if (zipEntry == null) return null;

            // Check length - < 20 MB
            if (zipEntry.Size > (long)20 * 1024 * 1024)
            {
                Trace.WriteLine("0131");
                Trace.Flush();
                return null;
            }

            // get stream for zip file
            Stream streamImage = m_zipFile.GetInputStream(zipEntry);

            // make a memory stream and close image stream
            MemoryStream memstrmImage = FromZipStreamToMemoryStream(streamImage);
            streamImage.Close();
            streamImage = null;

            return memstrmImage;
        }

        /// <summary>
        /// Returns a dataset.
        /// </summary>
        /// <param name="Index">Zero relating dataset index.</param>
        /// <returns>Dataset if successfully performed, else null.</returns>
        public override CDataset GetDataset(int Index) { return GetDataset(Index, m_IndexBinReader); }

        /// <summary>
        /// Implementation is not available within this class.
        /// </summary>
        /// <param name="Index">Zero relating dataset index.</param>
        public override bool DeleteDataset(int Index) { throw new Exception("Not available"); }

        /// <summary>
        /// Implementation is not (yet) available within this class.
        /// </summary>
        /// <param name="HashValue">8 byte hash code for a dataset.</param>
        public override bool DatasetExists(byte[] HashValue) { throw new Exception("Not available"); }
    }
}
