/*
 * Tests the file-based dataset archive end to end on disk. Each test instance gets its own temp
 * folder, and CFileDatasetArchive creates or opens "Survey.nbd" in it. Datasets built by TestData
 * are stored and then read back both through index entries and through GetDataset by position.
 * Dispose closes the archive and deletes the folder with everything the archive put there, even in
 * the test where no archive was ever opened.
 */
using System;
using System.IO;
using Xunit;
using Jalvanor.Constants.NBM;
using Jalvanor.DatasetArchive.NBM;
using Jalvanor.Datasets.NBM;

namespace Jalvanor.Tests
{
	public class DatasetArchiveTests : IDisposable
	{
		/// <summary>
		/// xUnit makes a new instance for each test, so every test gets a new GUID folder and no
		/// test sees another's archive.
		/// </summary>
		private readonly string m_strDir = Path.Combine(Path.GetTempPath(), "nbd-" + Guid.NewGuid().ToString("N"));
		private readonly string m_strPath;
		private readonly CFileDatasetArchive m_Archive = new CFileDatasetArchive();

		public DatasetArchiveTests()
		{
			Directory.CreateDirectory(m_strDir);
			m_strPath = Path.Combine(m_strDir, "Survey.nbd");
		}

		public void Dispose()
		{
			m_Archive.CloseArchive();
			// The delete is recursive because storing a dataset also creates a data folder beside
			// the archive file.
			Directory.Delete(m_strDir, true);
		}

		[Fact]
		public void StoredDatasetIsReadBack()
		{
			m_Archive.CreateArchive(m_strPath);
			CDataset Stored = TestData.NewHstDataset("B-0042", new DateTime(2024, 5, 6, 7, 8, 9));
			Stored.TextComment = "Roof, north side";
			Stored.Address = "Main street 1";
			m_Archive.StoreDataset(Stored);

			// The data folder is named after the archive file without its extension, here "Survey
			// (Data)", with a "Data" folder inside.
			Assert.True(Directory.Exists(Path.Combine(m_strDir, "Survey (Data)", "Data")));
			Assert.Equal(1, m_Archive.CountOfDatasets);
			CIndexEntry Entry = m_Archive.GetIndexEntry(0);
			Assert.Equal("B-0042", Entry.DeviceSerialNumber);
			Assert.Equal("Roof, north side", Entry.ShortenedTextComment);
			Assert.Equal(teNBM.HST, Entry.DatasetType);
			// Two, because TestData always builds two sub datasets.
			Assert.Equal(2, Entry.CountOfSubDatasets);

			CDataset Read = m_Archive.GetDataset(0);
			Assert.Equal("Roof, north side", Read.TextComment);
			Assert.Equal("Main street 1", Read.Address);
			Assert.Equal(new DateTime(2024, 5, 6, 7, 8, 9), Read.DatasetHeader.StoringDateTime);
			Assert.Equal(8, ((CDatasetHeaderHST)Read.DatasetHeader).SampleRate);
			Assert.Equal(2, Read.SubDatasets.Count);
			// The second sub dataset has RssMax 2.5 + 1 = 3.5.
			Assert.Equal(3.5f, ((CSubDatasetHST)Read.SubDatasets[1]).RssMax);
		}

		[Fact]
		public void StoredDatasetIsFoundByItsHash()
		{
			m_Archive.CreateArchive(m_strPath);
			m_Archive.StoreDataset(TestData.NewHstDataset("B-0042", new DateTime(2024, 5, 6)));

			// The hash is checked with a freshly built dataset: the same serial number and time
			// give the same MD5Hash128Bit, and one day later gives another.
			Assert.True(m_Archive.DatasetExists(TestData.NewHstDataset("B-0042", new DateTime(2024, 5, 6)).MD5Hash128Bit));
			Assert.False(m_Archive.DatasetExists(TestData.NewHstDataset("B-0042", new DateTime(2024, 5, 7)).MD5Hash128Bit));
		}

		[Fact]
		public void ReopenedArchiveStoresIntoANewFile()
		{
			m_Archive.CreateArchive(m_strPath);
			m_Archive.StoreDataset(TestData.NewHstDataset("B-0001", new DateTime(2024, 5, 6)));
			// Closing and reopening makes the next store go to a new file, but the index still
			// lists both datasets in the order they were stored.
			m_Archive.CloseArchive();
			m_Archive.OpenArchive(m_strPath);
			m_Archive.StoreDataset(TestData.NewHstDataset("B-0002", new DateTime(2024, 5, 7)));

			Assert.Equal(2, m_Archive.CountOfDatasets);
			Assert.Equal("B-0001", m_Archive.GetDataset(0).DatasetHeader.DeviceSerialNumber);
			Assert.Equal("B-0002", m_Archive.GetDataset(1).DatasetHeader.DeviceSerialNumber);
		}

		[Fact]
		public void FileOfAnotherKindIsNoArchive()
		{
			File.WriteAllText(m_strPath, "not an archive");

			// A plain text file at the archive path is rejected on opening with
			// FileNotValidException.
			Assert.Throws<FileNotValidException>(() => m_Archive.OpenArchive(m_strPath));
		}
	}
}
