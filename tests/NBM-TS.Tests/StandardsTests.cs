using System;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using Xunit;
using Jalvanor.NBM_TS;
using Jalvanor.Standard.NBM;

namespace NBM_TS.Tests
{
	/// <summary>safety standards shipped beside the program (password-closed editing) and user standards files</summary>
	[Collection("MainForm")]
	public class StandardsTests
	{
		[Fact]
		public void ShippedSafetyStandardsLoadWithPublicLimitsAndWrongPasswordKeepsEditingClosed()
		{
			byte[] abMD5;
			CStandard[] aStnds = CStandardSet.LoadSafetyStandards(CSharedObjects.SafetyStandardsPath, out abMD5);
			Assert.Equal(new[] { "ICNIRP 1998 general public", "ICNIRP 1998 occupational" }, aStnds.Select(s => s.StandardName));
			// limit = value * f^steepness: general public E field 28 V/m at 100 MHz, 61 V/m at 10 GHz
			CStandardSRM Public = new CStandardSRM(aStnds[0]);
			Func<double, double> Limit = f => Enumerable.Range(0, Public.EFieldSegmentsCount).Select(Public.GetEFieldSegment)
				.Where(s => s.Frequency <= f).Select(s => s.Value * Math.Pow(f, s.Steepness)).Last();
			Assert.Equal(28.0, Limit(100e6), 3);
			Assert.Equal(61.0, Limit(10e9), 3);
			Assert.Contains(abMD5, b => b != 0);

			object[] aSaved = { CSharedObjects.SafetyStandards, CSharedObjects.SafetyStandardsMD5 };
			CSharedObjects.SafetyStandards = aStnds;
			CSharedObjects.SafetyStandardsMD5 = abMD5;
			try
			{
				using (TaskViewStandardsSafety View = new TaskViewStandardsSafety())
				{
					MethodInfo KeyPress = typeof(TaskViewStandardsBase).GetMethod("dataGridViewStandards_KeyPress", BindingFlags.Instance | BindingFlags.NonPublic);
					foreach (char c in "password\r")
						KeyPress.Invoke(View, new object[] { null, new KeyPressEventArgs(c) });
					PropertyInfo PWEntered = typeof(TaskViewStandardsSafety).GetProperty("m_fPWEntered", BindingFlags.Instance | BindingFlags.NonPublic);
					Assert.False((bool)PWEntered.GetValue(View));
					Assert.False(View.Controls.Find("buttonAddStnd", true)[0].Visible);
				}
			}
			finally
			{
				CSharedObjects.SafetyStandards = (CStandard[])aSaved[0];
				CSharedObjects.SafetyStandardsMD5 = (byte[])aSaved[1];
			}
		}

		[Fact]
		public void UserStandardsSavedByTheViewAreLoadedAgain()
		{
			string strDir = Path.Combine(Path.GetTempPath(), "nbm-stnds-" + Guid.NewGuid().ToString("N"));
			Directory.CreateDirectory(strDir);
			string strSavedDir = CApplicationSettings.DirectoryStandards;
			FieldInfo UserList = typeof(TaskViewStandardsBase).GetField("m_lUserStandards", BindingFlags.Static | BindingFlags.NonPublic);
			object SavedList = UserList.GetValue(null);
			CStandard[] aSavedUser = CSharedObjects.UserStandards;
			try
			{
				CApplicationSettings.DirectoryStandards = strDir;
				CStandardSRM Stnd = new CStandardSRM { StandardName = "USER Test", EStopFrequency = 3e9, HStopFrequency = 1e9 };
				Stnd.AddEFieldSegment(new CStandardSegment { Frequency = 1e5, Value = 20f, Steepness = 0f });
				Stnd.AddEFieldSegment(new CStandardSegment { Frequency = 1e9, Value = 0.002f, Steepness = 0.5f });
				Stnd.AddHFieldSegment(new CStandardSegment { Frequency = 1e6, Value = 5f, Steepness = 0f });
				UserList.SetValue(null, new System.Collections.Generic.List<CStandardSRM> { Stnd });
				using (TaskViewStandardsUser View = new TaskViewStandardsUser())
				{
					typeof(TaskViewConfigBase).GetProperty("SaveControlEnabled").GetSetMethod(true).Invoke(View, new object[] { true });
					View.Save();
				}
				Assert.True(File.Exists(Path.Combine(strDir, "USER Test.nbs")));

				CStandardSRM Loaded = new CStandardSRM(CStandardSet.LoadUserStandards(strDir).Single());
				Assert.Equal("USER Test", Loaded.StandardName);
				Assert.Equal(3e9, Loaded.EStopFrequency);
				Assert.Equal(1e9, Loaded.HStopFrequency);
				Assert.Equal(new[] { 1e5, 1e9 }, Enumerable.Range(0, 2).Select(i => Loaded.GetEFieldSegment(i).Frequency));
				Assert.Equal(0.5f, Loaded.GetEFieldSegment(1).Steepness);
				Assert.Equal(5f, Loaded.GetHFieldSegment(0).Value);
			}
			finally
			{
				CApplicationSettings.DirectoryStandards = strSavedDir;
				UserList.SetValue(null, SavedList);
				CSharedObjects.UserStandards = aSavedUser;
				Directory.Delete(strDir, true);
			}
		}
	}
}
