/*
 * Runs the whole program through MainFormTests.RunProgram with a device object whose port is set
 * as the last successful one. It opens Device Memory, connects, waits until the datalogger index
 * is read out, and then checks the index, the values view and saving into a database. Meanwhile a
 * timer on the UI thread answers the boxes. It says No to questions, records the text of each OK
 * box, and records and closes a progress box that stays visible for more than 10 s, so a hang
 * shows up as a recorded text that the tests compare.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using Xunit;
using Jalvanor.NBM_TS;

namespace NBM_TS.Tests
{
	/// <summary>
	/// Device Memory from the program's start: the index of the stand-in's datalogger memory, the
	/// download of a marked dataset into the views, and saving the selected datasets into the open
	/// database. Boxes are answered by a timer the way a user would answer them.
	/// </summary>
	[Collection("MainForm")]
	public class DataloggerTests : IDisposable
	{
		/// <summary>
		/// A MainFormTests instance is created with this class and disposed with it, so its setup
		/// and cleanup wrap these tests. The MainForm collection keeps them from running alongside
		/// the main form tests.
		/// </summary>
		private readonly MainFormTests m_SettingsKeeper = new MainFormTests();

		public void Dispose()
		{
			m_SettingsKeeper.Dispose();
		}

		/// <summary>connects, opens Device Memory and waits for the index; the answers of the boxes shown meanwhile are collected in Boxes</summary>
		private static void RunDeviceMemory(MainFormTests.DeviceStandIn Device, List<string> Boxes, Action<MainForm, TaskViewContainerBase, DataGridView> Check)
		{
			// With auto scan selected, the device's port as the last successful one is what the
			// connection starts from.
			CApplicationSettings.SelectedCOMPort = CSharedObjects.AutoScanString;
			CApplicationSettings.LastSuccessfulCOMPort = Device.PortName;
			MainFormTests.RunProgram(delegate(MainForm Form)
			{
				DateTime Shown = DateTime.MaxValue;
				using (Timer Answer = new Timer { Interval = 100 })
				{
					Answer.Tick += delegate
					{
						foreach (Form f in Application.OpenForms.Cast<Form>().Where(f => !f.InvokeRequired && f.Visible).ToArray())
						{
							if (f is YesNoBox)
								f.DialogResult = DialogResult.No;	// the device clock question
							else if (f is OKBox)
							{
								// Box texts are recorded trimmed so they can be compared exactly.
								Boxes.Add(f.Controls.Find("labelText", true)[0].Text.Trim());
								f.DialogResult = DialogResult.OK;
							}
							else if (f is ExportImportProgressBox && (Shown = Shown == DateTime.MaxValue ? DateTime.Now : Shown) < DateTime.Now.AddSeconds(-10))
							{
								// The assignment in the condition stores when a progress box was
								// first seen, and more than 10 s later it counts as stuck.
								Boxes.Add("progress box stuck: " + f.Controls[0].Text);
								f.Close();
							}
						}
						// Once no progress box is visible the clock resets, so the next box gets
						// its own 10 s.
						if (!Application.OpenForms.OfType<ExportImportProgressBox>().Any(f => f.Visible))
							Shown = DateTime.MaxValue;
					};
					Answer.Start();
					TaskViewContainerBase Tvc = MainFormTests.Container(Form, "Device Memory");
					MainFormTests.MenuItem(Form, "Device Memory").PerformClick();
					((Button)MainFormTests.ToolBarItem(Tvc, "buttonItemConnect")).PerformClick();
					DataGridView Index = (DataGridView)Tvc.DockWindowIndexContent.Controls.Find("dataGridViewIndex", true)[0];
					// Four index rows and an unlocked command queue mean the read out is finished;
					// the wait gives up after 30 s.
					Assert.True(MainFormTests.PumpUntil(() => Index.Rows.Count == 4 && CSharedObjects.CommManager.IsCmdQueueLocked == false, 30000), "index read out");
					Check(Form, Tvc, Index);
				}
			});
		}

		private static string[] Cells(DataGridView Grid, int Row)
		{
			return Grid.Rows[Row].Cells.Cast<DataGridViewCell>().Select(c => Convert.ToString(c.FormattedValue)).ToArray();
		}

		private static double Number(string Text)
		{
			// Takes the number before the blank and parses it with a dot: "3.00 V/m" gives 3.
			return double.Parse(Text.Split(' ')[0], System.Globalization.CultureInfo.InvariantCulture);
		}

		[Fact]
		public void IndexListsTheStandInsDatasetsAndAMarkedRowShowsTheValuesItHolds()
		{
			using (MainFormTests.DeviceStandIn Device = new MainFormTests.DeviceStandIn())
			{
				// the XYZ dataset's axes in the ratio 3:4:0
				File.WriteAllText(Device.StatePath, Regex.Replace(File.ReadAllText(Device.StatePath), "\"xyz\": \\[[^\\]]*\\]", "\"xyz\": [3, 4, 0]"));
				// The xyz values were written into the state file before the program starts, so
				// the values read out are known.
				List<string> Boxes = new List<string>();
				RunDeviceMemory(Device, Boxes, delegate(MainForm Form, TaskViewContainerBase Tvc, DataGridView Index)
				{
					// Sub dataset counts per row: the XYZ dataset has one, the history dataset
					// 120.
					Assert.Equal(new[] { "1", "120", "30", "12" }, Index.Rows.Cast<DataGridViewRow>().Select(r => Convert.ToString(r.Cells["ColumnIndexSub"].Value)));
					Assert.Equal(new object[] { false, true, false, true }, Index.Rows.Cast<DataGridViewRow>().Select(r => r.Cells["ColumnIndexInfo"].Value));
					Assert.All(Index.Rows.Cast<DataGridViewRow>(), r => Assert.Equal("Standard", r.Cells["ColumnIndexMode"].Value));

					// the first row is marked after the read out: the XYZ dataset
					DataGridView Values = (DataGridView)Tvc.TaskViews[0].Controls.Find("dataGridView1", true)[0];
					Assert.True(MainFormTests.PumpUntil(() => Values.Rows.Count == 1 && Values.Columns.Count >= 6 && Values.Columns[2].HeaderText == "Actual X", 20000), "XYZ values shown");
					string[] astrXYZ = Cells(Values, 0);
					Assert.Equal("E-Field", astrXYZ[0]);
					// Axes 3, 4, 0 give an RSS of 5, so X/RSS is 0.6 and Y/RSS is 0.8, compared to
					// one decimal.
					Assert.Equal(0.6, Number(astrXYZ[2]) / Number(astrXYZ[5]), 1);
					Assert.Equal(0.8, Number(astrXYZ[3]) / Number(astrXYZ[5]), 1);

					// the history dataset: 120 sub datasets, the state's zero flags on sub datasets 41 and 42
					((DataGridView01)Index).SetCurrentRow(1);
					Assert.True(MainFormTests.PumpUntil(() => Values.Rows.Count == 120, 20000), "history values shown");
					Assert.Equal("Max (E-Field)", Values.Columns[3].HeaderText);
					// Rows whose third cell is not empty are the flagged ones, and their numbers
					// are compared as sorted strings.
					Assert.Equal(new[] { "41", "42" }, Values.Rows.Cast<DataGridViewRow>().Where(r => !string.IsNullOrEmpty(Convert.ToString(r.Cells[2].FormattedValue))).Select(r => Convert.ToString(r.Cells[0].Value)).OrderBy(s => s));
				});
				// No OK box may appear during the whole run.
				Assert.Empty(Boxes);
			}
		}

		[Fact]
		public void SavingTheSameDatasetsTwiceStoresThemOnce()
		{
			using (MainFormTests.DeviceStandIn Device = new MainFormTests.DeviceStandIn())
			{
				string strDb = Path.Combine(Device.Folder, "Survey.nbd");
				List<string> Boxes = new List<string>();
				RunDeviceMemory(Device, Boxes, delegate(MainForm Form, TaskViewContainerBase Tvc, DataGridView Index)
				{
					CSharedObjects.DatasetArchive.CreateArchive(strDb);
					Button SelectAll = (Button)Tvc.DockWindowIndexContent.Controls.Find("buttonSelectAll", true)[0];
					Button Save = (Button)MainFormTests.ToolBarItem(Tvc, "buttonItemSaveToDB");
					for (int i = 1; i <= 2; i++)
					{
						SelectAll.PerformClick();
						if (!Save.Enabled)
							SelectAll.PerformClick();	// the button toggles: after the first save it deselected
						Assert.True(Save.Enabled, "save enabled");
						Save.PerformClick();
						// Each save ends with an OK box, so the count of recorded boxes tells when
						// save number i is done.
						Assert.True(MainFormTests.PumpUntil(() => Boxes.Count == i, 30000), "box after saving");
					}
					// There are still four datasets after the second save, and two of them carry a
					// voice comment.
					Assert.Equal(4, CSharedObjects.DatasetArchive.CountOfDatasets);
					Assert.Equal(2, Enumerable.Range(0, 4).Count(i => CSharedObjects.DatasetArchive.GetIndexEntry(i).VoiceCommentAvailable));
					// The archive is closed inside the run, before the program ends.
					CSharedObjects.DatasetArchive.CloseArchive();
				});
				// The first save imports all four datasets, and the second finds each of them
				// already stored.
				Assert.Equal(new[] { "4 datasets successfully imported.", "0 datasets successfully imported.\n4 already existing datasets were not imported." }, Boxes);
			}
		}
	}
}
