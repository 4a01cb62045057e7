/*
 * Tests saving and loading setup files through CSetupSet. SaveSetups writes an array of 550 or 520
 * setups with a firmware version to a temp .nbc file. LoadSetups returns the array together with
 * the device type name and the version, and Dispose deletes the file.
 */
using System;
using System.IO;
using Xunit;
using Jalvanor.Constants.NBM;
using Jalvanor.Setup.NBM;

namespace Jalvanor.Tests
{
	public class SetupSetTests : IDisposable
	{
		private readonly string m_strPath = Path.Combine(Path.GetTempPath(), "setups-" + Guid.NewGuid().ToString("N") + ".nbc");

		public void Dispose()
		{
			File.Delete(m_strPath);
		}

		/// <summary>Slots marked as the setups 550 view marks them (ON = holds a setup, OFF = empty).</summary>
		[Fact]
		public void Setups550AreSavedAndLoaded()
		{
			CSetup550 Used = new CSetup550();
			Used.SetupAssignment = teNBM.ON;
			Used.AveragingTime = "6";
			Used.Unit = "V_m";
			Used.SuLabel = "Roof";
			CSetup550 Empty = new CSetup550();
			Empty.SetupAssignment = teNBM.OFF;

			// The flag is false here and true in the 510 test; the device type read back follows
			// it, "NBM-550" or "NIM-510".
			CSetupSet.SaveSetups(m_strPath, new CSetup550[] { Used, Empty }, false, new Version(2, 2, 4));
			Version FWVersion;
			string strDeviceType;
			// LoadSetups returns an object, so IsType checks that its exact array type matches
			// what was saved.
			CSetup550[] Loaded = Assert.IsType<CSetup550[]>(CSetupSet.LoadSetups(m_strPath, out FWVersion, out strDeviceType));

			Assert.Equal("NBM-550", strDeviceType);
			// Saved as 2.2.4, it reads back with four parts, so the comparison needs revision 0.
			Assert.Equal(new Version(2, 2, 4, 0), FWVersion);
			Assert.Equal(2, Loaded.Length);
			Assert.Equal(teNBM.ON, Loaded[0].SetupAssignment);
			Assert.Equal("6", Loaded[0].AveragingTime);
			Assert.Equal("V_m", Loaded[0].Unit);
			Assert.Equal("Roof", Loaded[0].SuLabel);
			Assert.Equal(teNBM.OFF, Loaded[1].SetupAssignment);
		}

		[Fact]
		public void ProductNameIsPutBeforeAFileNameWithoutFolder()
		{
			// A bare file name gets the prefix straight in front of it.
			Assert.Equal("550_site.nbc", CSetupSet.InsertProductNameInPath("site.nbc", "550_"));
		}

		/// <summary>The 520/510 view saves its one setup as CSetup520 constructs it.</summary>
		[Fact]
		public void Setup510IsSavedAndLoaded()
		{
			CSetup520 Setup = new CSetup520();
			Setup.AveragingTime = 6;
			Setup.Unit = teNBM.V_m;

			CSetupSet.SaveSetups(m_strPath, new CSetup520[] { Setup }, true, new Version(1, 4, 0));
			Version FWVersion;
			string strDeviceType;
			CSetup520[] Loaded = Assert.IsType<CSetup520[]>(CSetupSet.LoadSetups(m_strPath, out FWVersion, out strDeviceType));

			Assert.Equal("NIM-510", strDeviceType);
			Assert.Equal(6, Loaded[0].AveragingTime);
			Assert.Equal(teNBM.V_m, Loaded[0].Unit);
		}
	}
}
