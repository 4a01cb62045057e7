/*
 * Tests files of standards. Safety standards are saved with a 16-byte MD5 to one .nbs file and
 * loaded back, while user standards are saved into a folder. Long names are cut, and a file of
 * another kind is rejected. m_strPath is a file in some tests and a folder in others, so Dispose
 * deletes whichever exists.
 */
using System;
using System.IO;
using Xunit;
using Jalvanor.Standard.NBM;

namespace Jalvanor.Tests
{
	public class StandardSetTests : IDisposable
	{
		private readonly string m_strPath = Path.Combine(Path.GetTempPath(), "stnd-" + Guid.NewGuid().ToString("N") + ".nbs");

		public void Dispose()
		{
			if (Directory.Exists(m_strPath))
				Directory.Delete(m_strPath, true);
			else
				File.Delete(m_strPath);
		}

		private static CStandardSegment Segment(double Frequency, float Value, float Steepness)
		{
			CStandardSegment Seg = new CStandardSegment();
			Seg.Frequency = Frequency;
			Seg.Value = Value;
			Seg.Steepness = Steepness;
			return Seg;
		}

		/// <summary>As the safety standards view does: edited as CStandardSRM, saved as CStandard, loaded and edited again.</summary>
		[Fact]
		public void SafetyStandardsAreSavedAndLoaded()
		{
			CStandardSRM Edited = new CStandardSRM();
			Edited.StandardName = "Safety A";
			Edited.AddEFieldSegment(Segment(1e6, 87f, 0f));
			// Added after the 1e6 segment, yet read back at index 0: segments come back ordered by
			// frequency.
			Edited.AddEFieldSegment(Segment(1e5, 61f, -1f));
			Edited.EStopFrequency = 3e8;
			Edited.AddHFieldSegment(Segment(2e5, 5f, 0.5f));
			Edited.HStopFrequency = 1e9;
			byte[] abMD5 = new byte[16];
			// One byte is set so that a read back which loses the bytes does not go unnoticed.
			abMD5[3] = 0x5A;

			// Saved as a CStandard built from the edited standard, then reloaded and wrapped in a
			// CStandardSRM again.
			CStandardSet.SaveSafetyStandards(m_strPath, new CStandard[] { new CStandard(Edited) }, abMD5);
			byte[] abMD5Read;
			CStandard[] Loaded = CStandardSet.LoadSafetyStandards(m_strPath, out abMD5Read);
			CStandardSRM Reedited = new CStandardSRM(Loaded[0]);

			Assert.Equal(abMD5, abMD5Read);
			Assert.Single(Loaded);
			Assert.Equal("Safety A", Reedited.StandardName);
			Assert.Equal(2, Reedited.EFieldSegmentsCount);
			Assert.Equal(1e5, Reedited.GetEFieldSegment(0).Frequency);
			Assert.Equal(61f, Reedited.GetEFieldSegment(0).Value);
			Assert.Equal(-1f, Reedited.GetEFieldSegment(0).Steepness);
			Assert.Equal(1e6, Reedited.GetEFieldSegment(1).Frequency);
			Assert.Equal(87f, Reedited.GetEFieldSegment(1).Value);
			Assert.Equal(3e8, Reedited.EStopFrequency);
			Assert.Equal(2e5, Reedited.GetHFieldSegment(0).Frequency);
			Assert.Equal(0.5f, Reedited.GetHFieldSegment(0).Steepness);
			Assert.Equal(1e9, Reedited.HStopFrequency);
		}

		[Fact]
		public void LongStandardNameIsCutToItsFirst30Characters()
		{
			CStandard Stnd = new CStandard();
			// The name is 38 characters long; only its first 30, up to "wh", are kept.
			Stnd.StandardName = "ICNIRP 2020 general public, whole body";

			Assert.Equal("ICNIRP 2020 general public, wh", Stnd.StandardName);
		}

		[Fact]
		public void UserStandardsAfterOneThatCannotBeWrittenAreSavedAndTheFailureIsReported()
		{
			CStandard First = new CStandard(), Second = new CStandard();
			First.StandardName = "USER A";
			Second.StandardName = "USER B";
			// a folder of the first standard's file name: its file cannot be created
			Directory.CreateDirectory(Path.Combine(m_strPath, "USER A.nbs"));

			// The folder "USER A.nbs" blocks the first file, yet "USER B" is still written before
			// the UnauthorizedAccessException reaches the caller.
			Assert.Throws<UnauthorizedAccessException>(() => CStandardSet.SaveUserStandards(m_strPath, new CStandard[] { First, Second }));
			CStandard[] Loaded = CStandardSet.LoadUserStandards(m_strPath);

			Assert.NotNull(Loaded);
			// The blocked folder yields nothing, so only USER B loads.
			Assert.Equal("USER B", Assert.Single(Loaded).StandardName);
			// a safety standards file that cannot be created is reported too
			Assert.Throws<UnauthorizedAccessException>(() => CStandardSet.SaveSafetyStandards(m_strPath, new CStandard[] { First }, new byte[16]));
		}

		[Fact]
		public void FileOfAnotherKindIsNoStandardsFile()
		{
			File.WriteAllText(m_strPath, "not a standards file");
			byte[] abMD5;

			// Plain text at the path is rejected with FileNotValidException.
			Assert.Throws<FileNotValidException>(() => CStandardSet.LoadSafetyStandards(m_strPath, out abMD5));
		}
	}
}
