using System;
using System.IO;
using Jalvanor.Datasets.NBM;
using System.Drawing;
using Jalvanor.Constants.NBM;
using System.Diagnostics;
using System.Runtime.InteropServices;

namespace Jalvanor.DatasetArchive.NBM
{
	/// <summary>
	/// Represents a file dataset archive.
	/// </summary>
	public class CFileDatasetArchive : CPersistentDatasetArchive
	{
		/// <summary>
		/// The last open archive's file version.
		/// </summary>
		private int m_nVersionOpenArchive;

		/// <summary>
		/// Counts the created dataset files.
		/// </summary>
		private int m_nCreatedDataFileCounter;

		/// <summary>
		/// The full pathname of the file "index.bin".
		/// </summary>
		private string m_strIndexFilePath;

		/// <summary>
		/// The parent directory path of "Data" and "Objects".
		/// </summary>
		private string m_strDataParentDirectoryPath;

		/// <summary>
		/// The full pathname of the directory "Data".
		/// </summary>
		private string m_strDataDirectoryPath;

		/// <summary>
		/// The full pathname of the directory "Objects".
		/// </summary>
		private string m_strObjectsDirectoryPath;

		/// <summary>
		/// Indicates, that the magic bytes G_2_1_1 are found in the index file of the open archive.
		/// </summary>
		private bool m_fMagicBytes_G_2_1_1;

		/// <summary>
		/// The stream used for reading and writing the file "index.bin".
		/// </summary>
		private FileStream m_IndexFileStream;

		/// <summary>
		/// The binary writer used for writing the file "index.bin".
		/// </summary>
		private BinaryWriter m_IndexBinWriter;

		/// <summary>
		/// The binary reader used for reading the file "index.bin".
		/// </summary>
		private BinaryReader m_IndexBinReader;

		/// <summary>
		/// Composes the full pathnames of all the data and object files.
		/// </summary>
		private void BuildFolderPaths()
		{
			string strDirectory = Path.GetDirectoryName(m_strIndexFilePath)+"\\";
			string strFileName;
			
			strFileName = Path.GetFileNameWithoutExtension(m_strIndexFilePath);
			strFileName = strDirectory+strFileName+" (Data)";

			m_strDataParentDirectoryPath = strFileName;
			m_strDataDirectoryPath = strFileName+"\\Data";
			m_strObjectsDirectoryPath = strFileName+"\\Objects";
		}

		/// <summary>
		/// Creates a new dataset archive.
		/// </summary>
		/// <param name="Path">The full pathname of the file "index.bin".</param>
		public void CreateArchive(string Path)
		{
			if(IsOpened)
			{
				CloseArchive();
			}
			m_strIndexFilePath = Path;
			BuildFolderPaths();
			try
			{
				if(Directory.Exists(m_strDataParentDirectoryPath))
				{
					Directory.Delete(m_strDataParentDirectoryPath, true);
				}
				Directory.CreateDirectory(m_strDataDirectoryPath);
				Directory.CreateDirectory(m_strObjectsDirectoryPath);

				FileStream FS = File.Create(Path);
				BinaryWriter BW = new BinaryWriter(FS, m_Encoding);
				BW.Write(m_abMagicBytes_G_2_1_1);
				BW.Write(1);
				FS.Close();
			}
			catch(Exception e)
			{
				throw new CreateArchiveException(e);
			}
			OpenArchive();
		}

		/// <summary>
		/// Opens the internal index file inside the data archive.
		/// </summary>
		private void OpenArchive()
		{
			bool fValidArchive;
			try
			{
				m_IndexFileStream = new FileStream(m_strIndexFilePath, FileMode.Open, FileAccess.ReadWrite, FileShare.Read);
			}
			catch(Exception e)
			{
				if(Marshal.GetLastWin32Error() == 32)
				{
					throw new FileInUseException();
				}
				throw e;
			}

			// Lesen
			fValidArchive = true;
			m_fMagicBytes_G_2_1_1 = false;
			for(int i = 0; i < m_abMagicBytes.Length; i++)
			{
				int iBuf = m_IndexFileStream.ReadByte();
				if((iBuf != m_abMagicBytes[i]) && (iBuf != m_abMagicBytes_G_2_1_1[i]))
				{
					fValidArchive = false;
					Trace.WriteLine("0022");
					Trace.Flush();
					break;
				}
				if((i == 0) && (iBuf == m_abMagicBytes_G_2_1_1[0])) 
				{
					m_fMagicBytes_G_2_1_1 = true;
				}
			}
			if(fValidArchive)
			{
				// Alle neuen Archive mit dieser V2.X Installation müssen 18 + n*112 Bytes lang sein.
				if( (m_IndexFileStream.Length-18) % 112 != 0)
				{
					fValidArchive = false;
					Trace.WriteLine("0023");
					Trace.Flush();
				}
			}
			if(fValidArchive)
			{
				m_IndexBinReader = new BinaryReader(m_IndexFileStream, m_Encoding);
				m_IndexBinWriter = new BinaryWriter(m_IndexFileStream, m_Encoding);
				m_nVersionOpenArchive = m_IndexBinReader.ReadInt32();
				m_nCreatedDataFileCounter = 0;
			}
			else
			{
				m_IndexFileStream.Close();
				m_IndexFileStream = null;
				throw new FileNotValidException();
			}
			OnDatasetArchiveOpened();
		}

		/// <summary>
		/// Opens an existing dataset archive.
		/// </summary>
		/// <param name="Path">The full pathname of the file "index.bin".</param>
		public void OpenArchive(string Path)
		{
			if(!File.Exists(Path))
			{
				Trace.WriteLine("0024");
				Trace.Flush();
				throw new FileNotFoundException();
			}
			m_strIndexFilePath = Path;
			BuildFolderPaths();
			
			if(IsOpened)
			{
				CloseArchive();
			}
			OpenArchive();

			if(m_IndexFileStream.Length > 0x12)
			{
				this.m_IndexFileStream.Seek(-8, SeekOrigin.End);
				m_nCreatedDataFileCounter = this.m_IndexBinReader.ReadInt32();
			}
		}

		/// <summary>
		/// Creates and opens an enhanced dataset.
		/// In addition, turns on the dataset's optional event handles to avoid disk space waste.
		/// </summary>
		/// <param name="Dataset">The enhanced dataset.</param>
		/// <param name="DataFileBinaryWriter">The data file's binary writer.</param>
		private void CreateDataset(CDataset Dataset, out BinaryWriter DataFileBinaryWriter)
		{
			DataFileBinaryWriter = null;
			if(Dataset==null)
			{
				Trace.WriteLine("0025");
				Trace.Flush();
				return;		// Ein leerer Datensatz kann nicht gespeichert werden.
			}
			
			CDatasetHeader DatasetHeader = Dataset.DatasetHeader;
			string strBuf;

			// Datendatei "*.bin" anlegen
			int number = m_nCreatedDataFileCounter+1;
			string strDataFilePath = m_strDataDirectoryPath+"\\"+number.ToString(m_strFileFormat)+m_strDataFileExt;
			
			FileStream FS = null;
			try
			{
				FS = new FileStream(strDataFilePath, FileMode.CreateNew, FileAccess.Write, FileShare.None);
			}
			catch(Exception e)
			{
				Trace.WriteLine("0026\t"+e.GetType().ToString());
				Trace.Flush();
			    return;
			}
			DataFileBinaryWriter = new BinaryWriter(FS, m_Encoding);

			if(!m_fMagicBytes_G_2_1_1) // Falls Archiv Version < 2.1.1
			{
				m_IndexFileStream.Seek(0, SeekOrigin.Begin);
				m_IndexBinWriter.Write(m_abMagicBytes_G_2_1_1);
				m_fMagicBytes_G_2_1_1 = true;
			}

			// Neuen Messdatensatz in den Index schreiben
			m_nCreatedDataFileCounter++;

			m_IndexFileStream.Seek(0,SeekOrigin.End);
			m_IndexBinWriter.Write(Dataset.MD5Hash128Bit);

			strBuf = DatasetHeader.DeviceSerialNumber;
			if(strBuf.Length < 15)
			{
				int len = 15-strBuf.Length;
				strBuf = strBuf+(new string('$', len));
			}
			m_IndexBinWriter.Write(strBuf);
			m_IndexBinWriter.Write(Dataset.VoiceComment != null);
			m_IndexBinWriter.Write(DatasetHeader.StoringDateTime.ToBinary());

			strBuf = Dataset.TextComment;
			if(strBuf.Length > 20)
			{
				strBuf = strBuf.Substring(0,20);
			}
			else
			{
				int len = 20-strBuf.Length;
				strBuf = strBuf+(new string('$', len));
			}
			m_IndexBinWriter.Write(strBuf);
			m_IndexBinWriter.Write((DatasetHeader.DatasetType.ToString()));

			m_IndexBinWriter.Write(m_nCreatedDataFileCounter);
			if(DatasetHeader.DatasetType == teNBM.NBM_100_300 || DatasetHeader.DatasetType == teNBM.NBM_200_400)
			{
				int nCountOfSubDatasets = 1;
				m_IndexBinWriter.Write(nCountOfSubDatasets);
			}
			else
			{
				m_IndexBinWriter.Write(Dataset.SubDatasets.Count);
			}
			m_IndexBinWriter.Flush();
		}

		/// <summary>
		/// Writes an image to archive.
		/// </summary>
		/// <param name="Img">The image to write.</param>
		/// <param name="ImageIndex">The index of the image.</param>
		/// <param name="FileNumber">The file number of the dataset the image belongs to.</param>
		private void WriteImage(Image Img, int ImageIndex, int FileNumber)
		{
			string strFileName = m_strObjectsDirectoryPath+"\\"+FileNumber.ToString(m_strFileFormat)+m_strImageFileExt.Replace("$", ImageIndex.ToString());

			if(File.Exists(strFileName) && Img == null)
			{
				try
				{
					File.Delete(strFileName);
				}
				catch
				{
					Trace.WriteLine("0027");
					Trace.Flush();
				}
				return;
			}

			if(Img == null)
			{
				return;
			}
			try
			{
				Img.Save(strFileName.Replace('\\', Path.DirectorySeparatorChar));
			}
			catch
			{
				Trace.WriteLine("0028");
				Trace.Flush();
			}
		}
		
		/// <summary>
		/// Writes a voice comment including dataset and file index.
		/// </summary>
		/// <param name="VoiceComment">The voice comment stream, it has to be a *.wav file.</param>
		/// <param name="FileNumber">The file number of the dataset the voice comment belongs to.</param>
		private void WriteVoiceComment(Stream VoiceComment, int FileNumber)
		{
			string strFileName = this.m_strObjectsDirectoryPath+"\\"+FileNumber.ToString(m_strFileFormat)+m_strVoiceCommentFileExt;

			if(File.Exists(strFileName) && VoiceComment == null)
			{
				try
				{
					File.Delete(strFileName);
				}
				catch
				{
					Trace.WriteLine("0030");
					Trace.Flush();
				}
				return;
			}

			if(VoiceComment == null)
			{
				return;
			}

			FileStream FS = null;
			try
			{
				FS = new FileStream(strFileName, FileMode.Create, FileAccess.Write, FileShare.None);
				VoiceComment.Seek(0, SeekOrigin.Begin);
				for(int i = VoiceComment.ReadByte() ; i >= 0 ; i = VoiceComment.ReadByte())
				{
					FS.WriteByte((byte)i);
				}
				VoiceComment.Seek(0, SeekOrigin.Begin);
			}
			catch(Exception e)
			{
				Trace.WriteLine("0031\t"+e.GetType().ToString());
				Trace.Flush();
				return;
			}
			finally
			{
				if(FS != null)
				{
					FS.Close();
				}
			}	
		}

		/// <summary>
		/// Writes a comment (text and/or address) to archive containing the data's index and file number.
		/// </summary>
		/// <param name="ct">Is a two bit flag indicating the updated or original comment(s).</param>
		/// <param name="Comment">The text comment.</param>
		/// <param name="Address">The file address (GPS LAT/LON).</param>
		/// <param name="FileNumber">The (unique) file number of the data file.</param>
		private void WriteTextComment(teCommentType ct, string Comment, string Address, int FileNumber)
		{
			string strComment;
			string strAddress;
			string strFileName;
			FileStream FS;
			bool fFileExists;

			strFileName = m_strObjectsDirectoryPath+"\\"+FileNumber.ToString(m_strFileFormat)+m_strTextCommentFileExt;
			fFileExists = File.Exists(strFileName);
			if(!fFileExists && Comment==string.Empty && Address==string.Empty)
			{
				return;
			}

			FS = null;
			try
			{
				FS = new FileStream(strFileName, FileMode.OpenOrCreate, FileAccess.ReadWrite, FileShare.None);
			}
			catch(Exception e)
			{
				Trace.WriteLine("0036\t"+e.GetType().ToString());
				Trace.Flush();
				return;
			}

			BinaryReader BinRdr = new BinaryReader(FS, m_Encoding);
			BinaryWriter BinWtr = new BinaryWriter(FS, m_Encoding);
			if(!fFileExists)
			{
				BinWtr.Write(string.Empty);
				BinWtr.Write(string.Empty);
			}

			// Set the readers position in the stream to heading of the file.
			FS.Seek(0, SeekOrigin.Begin);
			// Read the stored strings from the stream.
			strComment = BinRdr.ReadString();
			strAddress = BinRdr.ReadString();

			FS.SetLength(0);	// Trunciert den Filestream FS auf Länge 0.

			if((ct & teCommentType.COMMENT) > 0)
			{
				strComment = Comment;
			}

			if((ct & teCommentType.ADDRESS) > 0)
			{
				strAddress = Address;
			}

			BinWtr.Write(strComment);
			BinWtr.Write(strAddress);
			FS.Close();
		}

		/// <summary>
		/// Handling for adding a new sub dataset.
		/// </summary>
		/// <param name="Dataset">The expanded dataset with sub datasets.</param>
		/// <param name="e">The event args.</param>
		private void SubDatasetAddedHandler(CDataset Dataset, SubDatasetAddedEventArgs e)
		{
			if(Dataset.Index < 0)
			{
				Trace.WriteLine("0140");
				Trace.Flush();
				e.SuccessfullyHandled = false;
				return;
			}

			// Dieser SubDataset gehört zu einem Datensatz, den es im Archiv nicht gibt.
			long lngFileNumberPos = GetReadWritePos(Dataset.Index, teReadWritePos.FILE_NUMBER);
			if(lngFileNumberPos >= m_IndexFileStream.Length)
			{
				Trace.WriteLine("0141");
				Trace.Flush();
				e.SuccessfullyHandled = false;
				return;
			}
			m_IndexFileStream.Seek(lngFileNumberPos, SeekOrigin.Begin);	// Stream FS positionieren
			int nFileNumber = m_IndexBinReader.ReadInt32();				// DateiNr lesen

			FileStream FS;
			string strDataFilePath = m_strDataDirectoryPath+"\\"+nFileNumber.ToString(m_strFileFormat)+m_strDataFileExt;
			try
			{
				FS = new FileStream(strDataFilePath, FileMode.Append, FileAccess.Write, FileShare.None);
			}
			catch(Exception ex)
			{
				Trace.WriteLine("0122\t"+ex.GetType().ToString());
				Trace.Flush();
				e.SuccessfullyHandled = false;
				return;
			}
			
			// Schreibe neuen SubDataset in den Datensatz
			BinaryWriter BW = new BinaryWriter(FS, m_Encoding);
			((CDatasetHeaderSubBase)Dataset.SubDatasets[e.SubDatasetIndex]).SerializeToStream(BW);
			BW.Close();

			// Schreibe Eintrag in die Indexdatei
			// Versionskennung (m_abMagicBytes_G_2_1_0) nicht nötig
			m_IndexBinWriter.Write(Dataset.SubDatasets.Count);
			m_IndexBinWriter.Flush();

			e.SuccessfullyHandled = true;
		}

		/// <summary>
		/// Called when dataset's text comment has been changed.
		/// </summary>
		/// <param name="Dataset">The expanded dataset containing all handlings.</param>
		private void TextCommentChangedHandler(CDataset Dataset)
		{
			if(Dataset.Index < 0)
			{
				Trace.WriteLine("0048");
				Trace.Flush();
				return;
			}

			// Dieser Kommentar gehört zu einem Datensatz, den es im Archiv nicht gibt.
			long lngFileNumberPos = GetReadWritePos(Dataset.Index, teReadWritePos.FILE_NUMBER);
			if(lngFileNumberPos >= m_IndexFileStream.Length)
			{
				Trace.WriteLine("0049");
				Trace.Flush();
				return;
			}
			m_IndexFileStream.Seek(lngFileNumberPos, SeekOrigin.Begin);	// Stream FS positionieren.
			int nFileNumber = m_IndexBinReader.ReadInt32();			// DateiNr lesen.
			// Kommentar schreiben
			WriteTextComment(teCommentType.COMMENT, Dataset.TextComment, string.Empty, nFileNumber);

			// Kommentar im Index aktualisieren
			lngFileNumberPos = GetReadWritePos(Dataset.Index, teReadWritePos.TXTCOMMENT);
			m_IndexFileStream.Seek(lngFileNumberPos, SeekOrigin.Begin);

			string strBuf = Dataset.TextComment;
			if(strBuf.Length > 20)
			{
				strBuf = strBuf.Substring(0,20);
			}
			else
			{
				int len = 20-strBuf.Length;
				strBuf = strBuf+(new string('$', len));
			}
			m_IndexBinWriter.Write(strBuf);
			m_IndexBinWriter.Flush();
		}

		/// <summary>
		/// Called when dataset's address has been changed.
		/// </summary>
		/// <param name="Dataset">The expanded dataset containing all handlings.</param>
		private void AddressChangedHandler(CDataset Dataset)
		{
			if(Dataset.Index < 0)
			{
				Trace.WriteLine("0050");
				Trace.Flush();
				return;
			}

			// Adresse gehört zu einem Datensatz, den es im Archiv nicht gibt.
			long lngFileNumberPos = GetReadWritePos(Dataset.Index, teReadWritePos.FILE_NUMBER);
			if(lngFileNumberPos >= m_IndexFileStream.Length)
			{
				Trace.WriteLine("0051");
				Trace.Flush();
				return;
			}
			m_IndexFileStream.Seek(lngFileNumberPos, SeekOrigin.Begin);	// Stream FS positionieren.
			int nFileNumber = m_IndexBinReader.ReadInt32();			// DateiNr lesen.
			// Adresse schreiben
			WriteTextComment(teCommentType.ADDRESS, string.Empty, Dataset.Address, nFileNumber);
		}

		/// <summary>
		/// Called when dataset's image has been changed.
		/// </summary>
		/// <param name="Dataset">The expanded dataset.</param>
		/// <param name="e">The event args.</param>
		private void ImageChangedHandler(CDataset Dataset, ImageChangedEventArgs e)
		{
			if(Dataset.Index < 0)
			{
				Trace.WriteLine("0052");
				Trace.Flush();
				return;
			}

			// Das Bild gehört zu einem Datensatz, den es im Archiv nicht gibt.
			long lngFileNumberPos = GetReadWritePos(Dataset.Index, teReadWritePos.FILE_NUMBER);
			if(lngFileNumberPos >= m_IndexFileStream.Length)
			{
				Trace.WriteLine("0053");
				Trace.Flush();
				return;
			}
			m_IndexFileStream.Seek(lngFileNumberPos, SeekOrigin.Begin);			// Stream FS positionieren
			int nFileNumber = m_IndexBinReader.ReadInt32();					// Read file number
			WriteImage(Dataset.GetImage(e.ImageIndex), e.ImageIndex, nFileNumber);
		}

		/// <summary>
		/// Gets the number of files that make up the dataset archive.
		/// </summary>
		public int NumberOfFiles
		{
			get
			{
				if(!IsOpened)
				{
					return 0;
				}

				DirectoryInfo directoryInfo = new DirectoryInfo(m_strDataParentDirectoryPath);
				return directoryInfo.GetFiles("*.*", SearchOption.AllDirectories).Length+1;
			}
		}

		/// <summary>
		/// Gets the number of datasets stored in the archive.
		/// </summary>
		public override int CountOfDatasets
		{
			get
			{
				return (int)((m_IndexFileStream.Length-18)/112);
			}
		}

		/// <summary>
		/// Indicates whether the archive is open.
		/// </summary>
		public override bool IsOpened
		{
			get
			{
				return m_IndexFileStream != null;
			}
		}

		private long GetDirectorySize(DirectoryInfo di)
		{
			long nSize = 0;
			FileInfo[] fi = di.GetFiles();
			foreach(FileInfo f in fi)
			{
				nSize += f.Length;
			}

			DirectoryInfo[] sdi = di.GetDirectories();
			foreach(DirectoryInfo ssdi in sdi)
			{
				nSize += GetDirectorySize(ssdi);
			}

			return nSize;
		}

		/// <summary>
		/// Gets the archives size in Bytes.
		/// </summary>
		public override long SizeInBytes
		{
			get
			{
				long nSize = 0;
				if(!IsOpened)
				{
					return 0;
				}

				try
				{
					nSize += m_IndexFileStream.Length;
					DirectoryInfo IndexedData = new DirectoryInfo(m_strDataParentDirectoryPath);
					nSize += GetDirectorySize(IndexedData);
				}
				catch
				{
					return 0;
				}
			
				return nSize;
			}
		}

		private void CloseArchive(bool DeletingArchive)
		{
			if(m_IndexFileStream != null)
			{
				m_IndexFileStream.Close();
				m_IndexBinReader = null;
				m_IndexBinWriter = null;
				m_IndexFileStream = null;
			}
			if(!DeletingArchive)
			{
				OnDatasetArchiveClosed();
			}
		}

		/// <summary>
		/// Closes the archive.
		/// This method is always called when the archive object is disposed implicitly or explicitly.
		/// </summary>
		public override void CloseArchive()
		{
			CloseArchive(false);
		}

		/// <summary>
		///	Stores an enhanced dataset.
		/// </summary>
		/// <param name="Dataset">The enhanced dataset.</param>
		public override void StoreDataset(CDataset Dataset)
		{
			BinaryWriter DataFileBinaryWriter;
			CreateDataset(Dataset, out DataFileBinaryWriter); // Creates the data file.
			if(DataFileBinaryWriter==null)
			{
				return;
			}

			// Serialize dataset header
			((CDatasetHeaderSubBase)Dataset.DatasetHeader).SerializeToStream(DataFileBinaryWriter);

			// Serialize sub datasets
			foreach(CSubDataset SubDataset in Dataset.SubDatasets)
			{
				((CDatasetHeaderSubBase)SubDataset).SerializeToStream(DataFileBinaryWriter);
			}

			// Write comments (text and/or address) to object file.
			WriteTextComment(teCommentType.COMMENT|teCommentType.ADDRESS, Dataset.TextComment, Dataset.Address, m_nCreatedDataFileCounter);

			// Write voice comment to data folder.
			WriteVoiceComment(Dataset.VoiceComment, m_nCreatedDataFileCounter);

			// Write dataset's images to data folder.
			for(int i = 0 ; i < 4 ; i++)
			{
				WriteImage(Dataset.GetImage(i), i, m_nCreatedDataFileCounter);
			}
			DataFileBinaryWriter.Close();
		}

		/// <summary>
		/// Stores an enhanced dataset with sub dataset added handler.
		/// </summary>
		/// <param name="Dataset">The enhanced dataset.</param>
		public override CDataset StoreDatasetWithSubDatasetAddedHandler(CDataset Dataset)
		{
			int nIndex = this.CountOfDatasets;

			CDataset ModifiedDataset = CDataset.OverwriteIndex(Dataset, nIndex);

			// Store dataset with index
			StoreDataset(ModifiedDataset);

			// Store dataset's sub dataset handler.
			ModifiedDataset.SubDatasetAdded += new SubDatasetAddedDelegate(SubDatasetAddedHandler);

			return ModifiedDataset;
		}

		/// <summary>
		/// Gets the index entry at specified index.
		/// </summary> 
		/// <param name="Index">The (zero-based) dataset index.</param> 
		/// <returns>Index entry.</returns> 
		public override CIndexEntry GetIndexEntry(int Index)
		{
			return GetIndexEntry(Index, m_IndexBinReader);
		}

		/// <summary>
		/// Gets the data file reader of a given file number.
		/// </summary>
		/// <param name="FileNumber">The dataset's file number.</param>
		protected override BinaryReader NeedDataReader(int FileNumber)
		{
			string file = m_strDataDirectoryPath+"\\"+FileNumber.ToString(m_strFileFormat)+m_strDataFileExt;
			FileStream FS;
			try
			{
				FS = new FileStream(file, FileMode.Open, FileAccess.Read, FileShare.Read);
			}
			catch(Exception e)
			{
				Trace.WriteLine("0122\t"+e.GetType().ToString());
				Trace.Flush();
			    return null;
			}

			return new BinaryReader(FS, m_Encoding);
		}

		/// <summary>
		/// Gets the text comment and address reader of a given file number.
		/// </summary>
		/// <param name="FileNumber">The dataset's file number.</param>
		protected override BinaryReader NeedTextCommentReader(int FileNumber)
		{
			string file = m_strObjectsDirectoryPath+"\\"+FileNumber.ToString(m_strFileFormat)+m_strTextCommentFileExt;
			if(!File.Exists(file))
			{
				return null;
			}

			FileStream FS = null;
			try
			{
				FS = new FileStream(file, FileMode.Open, FileAccess.Read, FileShare.None);
			}
			catch
			{
				Trace.WriteLine("0037");
				Trace.Flush();
				return null;
			}

			return new BinaryReader(FS, m_Encoding);
		}

		/// <summary>
		/// Gets the voice comment stream of a given file number.
		/// </summary>
		/// <param name="FileNumber">The dataset's file number.</param>
		protected override Stream NeedVoiceStream(int FileNumber)
		{
			string file = m_strObjectsDirectoryPath+"\\"+FileNumber.ToString(m_strFileFormat)+m_strVoiceCommentFileExt;
			if(!File.Exists(file))
			{
				return null;
			}

			FileStream FS = null;
			try
			{
				FS = new FileStream(file, FileMode.Open, FileAccess.Read, FileShare.None);
			}
			catch
			{
				Trace.WriteLine("0032");
				Trace.Flush();
			}
			return FS;
		}

		/// <summary>
		/// Gets an image stream of a given file number.
		/// </summary>
		/// <param name="ImageIndex">The image index in the set of 4 possible images of a dataset.</param>
		/// <param name="FileNumber">The dataset's file number.</param>
		protected override Stream NeedImageStream(int ImageIndex, int FileNumber)
		{
			string file = m_strObjectsDirectoryPath+"\\"+FileNumber.ToString(m_strFileFormat)+m_strImageFileExt.Replace("$", ImageIndex.ToString());
			if(!File.Exists(file))
			{
				return null;
			}

			FileStream FSImage;
			MemoryStream MSImage = null;
			try
			{
				FSImage = new FileStream(file, FileMode.Open, FileAccess.Read, FileShare.None);
				if(FSImage.Length > 20971520) // > 20 MB = 20971520 Byte
				{
					Trace.WriteLine("0130");
					Trace.Flush();
					FSImage.Close();
					return null;			// Image too large.
				}

				MSImage = new MemoryStream((int)FSImage.Length);
				byte[] buffer = new byte[4096];
				int bytesRead;
				do
				{
					bytesRead = FSImage.Read(buffer, 0, buffer.Length);
					MSImage.Write(buffer, 0, bytesRead);
				} while(bytesRead > 0);
				MSImage.Seek(0, SeekOrigin.Begin);
				FSImage.Close();
			}
			catch
			{
				Trace.WriteLine("0029");
				Trace.Flush();
			}
			return MSImage;
		}

		/// <summary>
		/// Reads an enhanced dataset of a given index.
		/// </summary>
		/// <param name="Index">The dataset's index.</param>
		public override CDataset GetDataset(int Index)
		{
			CDataset Dataset = GetDataset(Index, m_IndexBinReader);
			
			// Store event handles to enable saving of edited text and address comment.
			if(Dataset != null)
			{
				Dataset.TextCommentChanged += new TextCommentChangedDelegate(TextCommentChangedHandler);
				Dataset.AddressChanged += new AddressChangedDelegate(AddressChangedHandler);
				Dataset.ImageChanged += new ImageChangedDelegate(ImageChangedHandler);
			}
			return Dataset;
		}

		/// <summary>
		/// Deletes the dataset at the given index together with its files from the archive.
		/// </summary>
		public override bool DeleteDataset(int Index)
		{
			if(Index < 0)
			{
				Trace.WriteLine("0056");
				Trace.Flush();
				return false;
			}

			string strDataDirectoryInParent	= m_strDataDirectoryPath+"\\index.tmp";
			FileStream fsTempIndex;
			try
			{
				fsTempIndex = new FileStream(strDataDirectoryInParent, FileMode.Create, FileAccess.ReadWrite, FileShare.None, 4096, FileOptions.DeleteOnClose);
			}
			catch(Exception e)
			{
				Trace.WriteLine("0047\t"+e.GetType().ToString());
				Trace.Flush();
				return false;
			}

			// Index Datei kopieren
			m_IndexFileStream.Seek(0, SeekOrigin.Begin);
			byte[] byteArray = new byte[4096];
			int bytesRead;
			do
			{
				bytesRead = m_IndexFileStream.Read(byteArray, 0, byteArray.Length);
				fsTempIndex.Write(byteArray, 0, bytesRead);
			}
			while(bytesRead > 0);

			// Read file number
			long lngFileNumberPos = GetReadWritePos(Index, teReadWritePos.FILE_NUMBER);
			if(lngFileNumberPos >= m_IndexFileStream.Length)
			{
				Trace.WriteLine("0057");
				Trace.Flush();
				fsTempIndex.Close();
				return false;
			}
			// Load file number
			m_IndexFileStream.Seek(lngFileNumberPos, SeekOrigin.Begin);	// Position the stream fs.
			int nFileNumber = m_IndexBinReader.ReadInt32();			// Read file number.
			
			// Delete textcomment file
			string strTxtCommentFilePath = this.m_strObjectsDirectoryPath+"\\"+nFileNumber.ToString(m_strFileFormat)+m_strTextCommentFileExt;
			if(File.Exists(strTxtCommentFilePath))
			{
				try
				{
					File.Delete(strTxtCommentFilePath);
				}
				catch
				{
					Trace.WriteLine("0042");
					Trace.Flush();
					fsTempIndex.Close();
					return false;
				}
			}
			
			// Delete voicecommentfiles
			strTxtCommentFilePath = this.m_strObjectsDirectoryPath+"\\"+nFileNumber.ToString(m_strFileFormat)+m_strVoiceCommentFileExt;
			if(File.Exists(strTxtCommentFilePath))
			{
				try
				{
					File.Delete(strTxtCommentFilePath);
				}
				catch
				{
					Trace.WriteLine("0043");
					Trace.Flush();
					fsTempIndex.Close();
					return false;
				}
			}
			
			// Delete imagefile
			for(int i = 0 ; i < 4 ; i++)
			{
				strTxtCommentFilePath = this.m_strObjectsDirectoryPath+"\\"+nFileNumber.ToString(m_strFileFormat)+m_strImageFileExt.Replace("$", i.ToString());
				if(File.Exists(strTxtCommentFilePath))
				{
					try
					{
						File.Delete(strTxtCommentFilePath);
					}
					catch
					{
						Trace.WriteLine("0044");
						Trace.Flush();
						fsTempIndex.Close();
						return false;
					}
				}
			}
			
			// Delete actual Datafile
			strTxtCommentFilePath = this.m_strDataDirectoryPath+"\\"+nFileNumber.ToString(m_strFileFormat)+m_strDataFileExt;
			if(File.Exists(strTxtCommentFilePath))
			{
				try
				{
					File.Delete(strTxtCommentFilePath);
				}
				catch
				{
					Trace.WriteLine("0045");
					Trace.Flush();
					fsTempIndex.Close();
					return false;
				}
			}
			lngFileNumberPos = GetReadWritePos(Index, teReadWritePos.HASH);
			fsTempIndex.Seek(0, SeekOrigin.Begin);
			m_IndexFileStream.SetLength(0);
			bytesRead = 1;
			while(fsTempIndex.Position <= lngFileNumberPos - 4096 && bytesRead > 0)
			{
				bytesRead = fsTempIndex.Read(byteArray, 0, byteArray.Length);
				m_IndexFileStream.Write(byteArray, 0, bytesRead);
			}

			byteArray = new byte[lngFileNumberPos - fsTempIndex.Position];
			bytesRead = fsTempIndex.Read(byteArray, 0, byteArray.Length);
			m_IndexFileStream.Write(byteArray, 0, bytesRead);

			// Seek to next dataset after erased one.
			fsTempIndex.Seek(GetReadWritePos(Index+1, teReadWritePos.HASH), SeekOrigin.Begin);
			byteArray = new byte[4096];
			do
			{
				bytesRead = fsTempIndex.Read(byteArray, 0, byteArray.Length);
				m_IndexFileStream.Write(byteArray, 0, bytesRead);
			}
			while(bytesRead > 0);

			m_IndexFileStream.Flush();
			fsTempIndex.Close();
			return true;
		}

		/// <summary>
		/// Closes the archive and deletes its index file and data folder.
		/// </summary>
		public void DeleteDatasetArchive()
		{
			CloseArchive(true);
			if(!File.Exists(m_strIndexFilePath))
			{
				Trace.WriteLine("0058");
				Trace.Flush();
				return;
			}
			if(m_strDataParentDirectoryPath.Contains(Path.GetDirectoryName(m_strIndexFilePath)) == false)
			{
				Trace.WriteLine("0059");
				Trace.Flush();
				return; // Where are we going to delete?
			}
			try
			{
				File.Delete(m_strIndexFilePath);
				Directory.Delete(m_strDataParentDirectoryPath, true);
			}
			catch(Exception e)
			{
				Trace.WriteLine("0060\t"+e.GetType().ToString());
				Trace.Flush();
			}
			OnDatasetArchiveClosed();
		}

		/// <summary>
		/// Checks the existens of a dataset in the open archive.
		/// </summary>
		/// <param name="HashValue">The hashvalue.</param>
		/// <returns>True if exists, else false.</returns>
		public override bool DatasetExists(byte[ ] HashValue)
		{
			if(HashValue == null || HashValue.Length != 16)
			{
				return false;
			}

			int count = this.CountOfDatasets;
			long lngHashValuePos;
			byte[] HashArrayValue;
			bool fHashValue;
			for(int i = 0 ; i < count ; i++)
			{
				lngHashValuePos = GetReadWritePos(i, teReadWritePos.HASH);
				m_IndexFileStream.Seek(lngHashValuePos, SeekOrigin.Begin);
				HashArrayValue = m_IndexBinReader.ReadBytes(16);

				// Compare hash values directly rather than using byte compare method due to latency.
				fHashValue = true;
				for(int j = 0 ; j < 16 ; j++)
				{
					if(HashArrayValue[j] != HashValue[j])
					{
						fHashValue = false;
						break;
					}
				}
				if(fHashValue)
				{
					return true;
				}
			}
			return false;
		}

	}

	/// <summary>
	/// Indicates that the persistent storage file is not a valid archive.
	/// </summary>
	public class FileNotValidException : System.Exception
	{
		/// <summary>
		/// Initializes a new instance of the FileNotValidException class.
		/// </summary> 
		public FileNotValidException()
		{
		}
	}
	
	/// <summary>
	/// Indicate that persistent storage file cannot be opened because it is in use.
	/// </summary>
	public class FileInUseException : System.Exception
	{
		/// <summary>
		/// Initializes a new instance of the FileInUseException class.
		/// </summary> 
		public FileInUseException()
		{
		}
	}

	/// <summary>
	/// Indicates that the archive could not be created.
	/// </summary>
	public class CreateArchiveException : System.Exception
	{
		/// <summary>
		/// Initializes a new instance of the CreateArchiveException class.
		/// </summary> 
		public CreateArchiveException(System.Exception innerException)
			: base(string.Empty, innerException)
		{
		}
	}
}
