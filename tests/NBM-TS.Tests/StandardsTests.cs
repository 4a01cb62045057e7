/*
 * Exercises the standards views end to end: the shipped safety standards file, saving and
 * reloading user standards files, and sending standards to a connected meter. Each test swaps
 * shared static state and puts the earlier values back in a finally block, because the program
 * keeps that state between tests. That state is CSharedObjects, CApplicationSettings and the
 * views' private static standard lists, which are reached by reflection. The two meter tests drive
 * a full MainForm through MainFormTests.RunProgram, click toolbar buttons, and pump messages until
 * a condition holds or the wait runs out.
 */
using System;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Text.RegularExpressions;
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
		/// <summary>
		/// Loads the shipped safety standards and checks their names and two E-field limits. It
		/// then opens the safety view with those standards and types a password that does not open
		/// editing.
		/// </summary>
		[Fact]
		public void ShippedSafetyStandardsLoadWithPublicLimitsAndWrongPasswordKeepsEditingClosed()
		{
			byte[] abMD5;
			CStandard[] aStnds = CStandardSet.LoadSafetyStandards(CSharedObjects.SafetyStandardsPath, out abMD5);
			Assert.Equal(new[] { "ICNIRP 1998 general public", "ICNIRP 1998 occupational" }, aStnds.Select(s => s.StandardName));
			// limit = value * f^steepness: general public E field 28 V/m at 100 MHz, 61 V/m at 10 GHz
			CStandardSRM Public = new CStandardSRM(aStnds[0]);
			// Picks the last segment, in list order, whose start frequency is at or below f, and
			// evaluates value * f^steepness for it. With segments in ascending order that is the
			// segment covering f. Last throws when f lies below every segment.
			Func<double, double> Limit = f => Enumerable.Range(0, Public.EFieldSegmentsCount).Select(Public.GetEFieldSegment)
				.Where(s => s.Frequency <= f).Select(s => s.Value * Math.Pow(f, s.Steepness)).Last();
			Assert.Equal(28.0, Limit(100e6), 3);
			Assert.Equal(61.0, Limit(10e9), 3);
			Assert.Contains(abMD5, b => b != 0);

			// The view takes its standards from CSharedObjects, so the loaded array and hash are
			// placed there for the test and the previous values are restored in finally.
			object[] aSaved = { CSharedObjects.SafetyStandards, CSharedObjects.SafetyStandardsMD5 };
			CSharedObjects.SafetyStandards = aStnds;
			CSharedObjects.SafetyStandardsMD5 = abMD5;
			try
			{
				using (TaskViewStandardsSafety View = new TaskViewStandardsSafety())
				{
					// The key handler is private on the base view, so it is reached by reflection.
					// It is fed one character at a time, ending with a carriage return, as a
					// keyboard would send them.
					MethodInfo KeyPress = typeof(TaskViewStandardsBase).GetMethod("dataGridViewStandards_KeyPress", BindingFlags.Instance | BindingFlags.NonPublic);
					foreach (char c in "password\r")
						KeyPress.Invoke(View, new object[] { null, new KeyPressEventArgs(c) });
					// The private flag and the hidden add button both show that a wrong password
					// leaves editing closed.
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

		/// <summary>
		/// Writes one user standard into a fresh temporary directory through the user view's Save.
		/// It then reads it back with CStandardSet.LoadUserStandards and compares the name, stop
		/// frequencies and segments.
		/// </summary>
		[Fact]
		public void UserStandardsSavedByTheViewAreLoadedAgain()
		{
			// A GUID in the directory name keeps runs apart; the directory and all its files are
			// deleted in finally.
			string strDir = Path.Combine(Path.GetTempPath(), "nbm-stnds-" + Guid.NewGuid().ToString("N"));
			Directory.CreateDirectory(strDir);
			string strSavedDir = CApplicationSettings.DirectoryStandards;
			// The view saves what is in this private static list, so the test puts its own single
			// standard there and restores the earlier list afterwards.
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
					// SaveControlEnabled has a non-public setter, so it is switched on by
					// reflection before Save is called.
					typeof(TaskViewConfigBase).GetProperty("SaveControlEnabled").GetSetMethod(true).Invoke(View, new object[] { true });
					View.Save();
				}
				// The file is named after StandardName with the .nbs extension.
				Assert.True(File.Exists(Path.Combine(strDir, "USER Test.nbs")));

				CStandardSRM Loaded = new CStandardSRM(CStandardSet.LoadUserStandards(strDir).Single());
				Assert.Equal("USER Test", Loaded.StandardName);
				Assert.Equal(3e9, Loaded.EStopFrequency);
				Assert.Equal(1e9, Loaded.HStopFrequency);
				// Segment order survives the round trip, with 1e5 first and 1e9 second.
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

		/// <summary>
		/// Pads the safety standard list past what the meter keeps, then checks that sending shows
		/// the add-error text from CDictionary.
		/// </summary>
		[Fact]
		public void SafetyStandardRefusedByTheMeterShowsTheErrorNotTheSuccess()
		{
			FieldInfo SafetyList = typeof(TaskViewStandardsBase).GetField("m_lSafetyStandards", BindingFlags.Static | BindingFlags.NonPublic);
			using (new MainFormTests())
			using (MainFormTests.DeviceStandIn Device = new MainFormTests.DeviceStandIn())
			{
				CApplicationSettings.SelectedCOMPort = CSharedObjects.AutoScanString;
				CApplicationSettings.LastSuccessfulCOMPort = Device.PortName;
				try
				{
					MainFormTests.RunProgram(delegate(MainForm Form)
					{
						TaskViewContainerBase Config = MainFormTests.Container(Form, "Configuration");
						bool fFinished = false;
						// The MainFormInitialCmdsFinished event sets the flag. The handler is
						// removed before the assert, so it is detached whether or not the wait
						// succeeded.
						MainFormInitialCmdsFinishedDelegate Finished = delegate { fFinished = true; };
						CSharedObjects.MainFormInitialCmdsFinished += Finished;
						((Button)MainFormTests.ToolBarItem(Config, "buttonItemConnect")).PerformClick();
						bool fConnected = MainFormTests.PumpUntil(() => fFinished, 20000);
						CSharedObjects.MainFormInitialCmdsFinished -= Finished;
						Assert.True(fConnected, "not connected");
						DevComponents.DotNetBar.TabControl Tabs = Config.Controls.OfType<DevComponents.DotNetBar.TabControl>().Single();
						Tabs.SelectedTab = Tabs.Tabs.Cast<DevComponents.DotNetBar.TabItem>().Single(t => t.Text == "Safety Standards");
						// one standard more than the meter keeps (20)
						var Stnds = (System.Collections.Generic.List<CStandardSRM>)SafetyList.GetValue(null);
						// Repeats the first standard while the list holds 20 or fewer entries, so
						// the loop stops at exactly 21.
						while (Stnds.Count <= 20)
							Stnds.Add(Stnds[0]);

						string strMessage = null;
						// A timer ticking every 100 ms while messages are pumped closes each
						// visible OKBox with OK and keeps its label text. If several boxes are
						// open in one tick, the last one read wins.
						using (Timer Answer = new Timer { Interval = 100 })
						{
							Answer.Tick += delegate
							{
								foreach (OKBox Box in Application.OpenForms.OfType<OKBox>().Where(b => b.Visible).ToArray())
								{
									strMessage = Box.Controls.Find("labelText", true)[0].Text.Trim();
									Box.DialogResult = DialogResult.OK;
								}
							};
							Answer.Start();
							((Button)MainFormTests.ToolBarItem(Config, "buttonItemSendToDevice")).PerformClick();
							Assert.True(MainFormTests.PumpUntil(() => strMessage != null, 30000), "no message");
						}
						// The wait ends at the first captured text. A success box appearing before
						// the error box would therefore make this comparison fail.
						Assert.Equal(CDictionary.GetDictionaryEntry("SafetyStndsAddError"), strMessage);
					});
				}
				finally
				{
					// Setting the static list to null drops the padded 21 entries.
					SafetyList.SetValue(null, null);
				}
			}
		}

			/// <summary>
			/// Starts the program with one user standard file in the standards directory and no
			/// settings file. It checks that the view lists the standard and that the meter's user
			/// standard changes after sending, then checks the state file written by Device.
			/// </summary>
			[Fact]
		public void UserStandardLoadedAtStartAndSentArrivesInTheMeter()
		{
			// The settings file is kept as bytes and deleted so the run does not read the stored
			// settings. In finally it is written back, or a settings file created by the run is
			// deleted when none existed before.
			string strSettings = Environment.GetFolderPath(Environment.SpecialFolder.Personal) + "/JalvanorSafety/NBM-TS/Settings.xml";
			byte[] abSettings = File.Exists(strSettings) ? File.ReadAllBytes(strSettings) : null;
			string strDir = Path.Combine(Path.GetTempPath(), "nbm-stnds-" + Guid.NewGuid().ToString("N"));
			Directory.CreateDirectory(strDir);
			FieldInfo UserList = typeof(TaskViewStandardsBase).GetField("m_lUserStandards", BindingFlags.Static | BindingFlags.NonPublic);
			string strSavedDir = CApplicationSettings.DirectoryStandards;
			CStandardSRM Stnd = new CStandardSRM { StandardName = "USER Roof", EStopFrequency = 3e9, HStopFrequency = 1e9 };
			Stnd.AddEFieldSegment(new CStandardSegment { Frequency = 1e5, Value = 28f, Steepness = 0f });
			Stnd.AddEFieldSegment(new CStandardSegment { Frequency = 4e8, Value = 1.375f, Steepness = 0.5f });
			Stnd.AddHFieldSegment(new CStandardSegment { Frequency = 1e6, Value = 5f, Steepness = 0f });
			// The file is written before the program starts and the static list is set to null, so
			// the user view has to read the standard from the directory itself.
			CStandardSet.SaveUserStandards(strDir, new[] { new CStandard(Stnd) });
			try
			{
				if (abSettings != null)
					File.Delete(strSettings);
				UserList.SetValue(null, null);
				CApplicationSettings.StartWithTVC = 10;
				CApplicationSettings.DirectoryStandards = strDir;
				using (MainFormTests.DeviceStandIn Device = new MainFormTests.DeviceStandIn())
				{
					CApplicationSettings.SelectedCOMPort = CSharedObjects.AutoScanString;
					CApplicationSettings.LastSuccessfulCOMPort = Device.PortName;
					MainFormTests.RunProgram(delegate(MainForm Form)
					{
						TaskViewContainerBase Config = MainFormTests.Container(Form, "Configuration");
						bool fFinished = false;
						MainFormInitialCmdsFinishedDelegate Finished = delegate { fFinished = true; };
						CSharedObjects.MainFormInitialCmdsFinished += Finished;
						((Button)MainFormTests.ToolBarItem(Config, "buttonItemConnect")).PerformClick();
						bool fConnected = MainFormTests.PumpUntil(() => fFinished, 20000);
						CSharedObjects.MainFormInitialCmdsFinished -= Finished;
						Assert.True(fConnected, "not connected");
						DevComponents.DotNetBar.TabControl Tabs = Config.Controls.OfType<DevComponents.DotNetBar.TabControl>().Single();
						Tabs.SelectedTab = Tabs.Tabs.Cast<DevComponents.DotNetBar.TabItem>().Single(t => t.Text == "User Standards");
						// The label first shows the user standard already in the meter, then the
						// name of the one just sent.
						Control Device550 = Config.SelectedTaskView.Controls.Find("labelUserStndDeviceValue", true)[0];
						Assert.True(MainFormTests.PumpUntil(() => Device550.Text == "USER 10 V per m", 20000), "user standard of the meter not read");

						DataGridView List = (DataGridView)Config.SelectedTaskView.Controls.Find("dataGridViewStandards", true)[0];
						Assert.Equal("USER Roof", List.Rows.Cast<DataGridViewRow>().Single().Cells[0].Value);
						List.Rows[0].Selected = true;
						Control Send = MainFormTests.ToolBarItem(Config, "buttonItemSendToDevice");
						Assert.True(Send.Enabled, "send not enabled");
						((Button)Send).PerformClick();
						Assert.True(MainFormTests.PumpUntil(() => Device550.Text == "USER Roof", 20000), "not sent");
						// All whitespace is removed before comparing, which is why the name
						// appears as USERRoof.
						string strState = Regex.Replace(File.ReadAllText(Device.StatePath), @"\s", "");
						// Each segment is stored with the start of the next one as its end, and
						// the stop frequency closes the last. E starts at 1e5 with [4e8, 28, 0]
						// and [3e9, 1.375, 0.5], where 3e9 is EStopFrequency. H starts at 1e6 with
						// one segment ending at HStopFrequency 1e9.
						Assert.Contains("\"user\":{\"name\":\"USERRoof\",\"e_start\":100000.0,\"e\":[[400000000.0,28.0,0.0],[3000000000.0,1.375,0.5]],\"h_start\":1000000.0,\"h\":[[1000000000.0,5.0,0.0]]}", strState);
					});
				}
			}
			finally
			{
				CApplicationSettings.DirectoryStandards = strSavedDir;
				UserList.SetValue(null, null);
				if (abSettings != null)
					File.WriteAllBytes(strSettings, abSettings);
				else if (File.Exists(strSettings))
					File.Delete(strSettings);
				Directory.Delete(strDir, true);
				// The box classes keep a static MainForm reference, which is cleared here because
				// the form of this run is gone.
				OKBox.MainForm = ThreeButtonBox.MainForm = YesNoBox.MainForm = null;
			}
		}
	}
}
