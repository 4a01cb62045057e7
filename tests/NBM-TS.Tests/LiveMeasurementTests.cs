/*
 * Drives the Measurement container from the program's start. Each test goes through RunProgram,
 * connects to a DeviceStandIn whose state is rewritten to a steady 5 V/m, switches to Measurement
 * and waits for live sub-datasets. It then runs its own check. RunMeasurement afterwards switches
 * back to Configuration and asserts that the history stops growing. The container's private live
 * and held history datasets are read by reflection. Tests that want a database at start create it
 * in a temp folder of their own.
 */
using System;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using Xunit;
using Jalvanor.Constants.NBM;
using Jalvanor.Datasets.NBM;
using Jalvanor.NBM_TS;
using static NBM_TS.Tests.MainFormTests;

namespace NBM_TS.Tests
{
	/// <summary>
	/// The Measurement container (live values of the meter's stand-in, field 5 V/m without swing) from
	/// the program's start: connect, open the container, use its buttons and the timer recording.
	/// </summary>
	[Collection("MainForm")]
	public class LiveMeasurementTests : IDisposable
	{
		/// <summary>
		/// Only its constructor and Dispose are used: they move the user's settings file aside for
		/// this test and put it back afterwards.
		/// </summary>
		private readonly MainFormTests m_SettingsKeeper = new MainFormTests();
		/// <summary>
		/// A fresh folder per test instance, so database files created at start never meet those of
		/// another test; Dispose deletes it with its contents.
		/// </summary>
		private readonly string m_strFolder = Path.Combine(Path.GetTempPath(), "nbm-live-" + Guid.NewGuid().ToString("N"));

		public LiveMeasurementTests()
		{
			Directory.CreateDirectory(m_strFolder);
		}

		public void Dispose()
		{
			m_SettingsKeeper.Dispose();
			Directory.Delete(m_strFolder, true);
		}

		/// <summary>connects to the stand-in, opens Measurement and runs Check; leaving the container must stop the values</summary>
		private void RunMeasurement(Action<TaskViewContainerBase, DeviceStandIn> Check)
		{
			using (DeviceStandIn Device = new DeviceStandIn())
			{
				File.WriteAllText(Device.StatePath, File.ReadAllText(Device.StatePath)
					.Replace("\"field_v_per_m\": 3.5,", "\"field_v_per_m\": 5.0,").Replace("\"variation\": 0.3,", "\"variation\": 0.0,"));
				CApplicationSettings.SelectedCOMPort = CSharedObjects.AutoScanString;
				CApplicationSettings.LastSuccessfulCOMPort = Device.PortName;
				int nFinished = 0;
				// Counts completions of the commands run after connecting. The event is static, so
				// the handler is removed in finally; otherwise it would outlive this test.
				MainFormInitialCmdsFinishedDelegate Finished = delegate { nFinished++; };
				CSharedObjects.MainFormInitialCmdsFinished += Finished;
				try
				{
					RunProgram(delegate(MainForm Form)
					{
						((Button)ToolBarItem(Container(Form, "Configuration"), "buttonItemConnect")).PerformClick();
						// Connect returns before the initial commands end; pumping messages on
						// this GUI thread lets them finish.
						Assert.True(PumpUntil(() => nFinished > 0, 20000), "not connected");
						TaskViewContainerBase Meas = Container(Form, "Measurement");
						MenuItem(Form, "Measurement").PerformClick();
						// The history field stays null until values arrive. At least two
						// sub-datasets are awaited because the checks skip or index past the first
						// one.
						Assert.True(PumpUntil(() => History(Meas) != null && History(Meas).CountSubDataset >= 2, 15000), "no live values");
						Check(Meas, Device);

						// Leaving Measurement must stop the stream. After 500 ms for a value in
						// flight to land, the count is taken, and it must be unchanged 1.5 s
						// later.
						MenuItem(Form, "Configuration").PerformClick();
						PumpUntil(() => false, 500);
						int nCount = History(Meas).CountSubDataset;
						PumpUntil(() => false, 1500);
						Assert.Equal(nCount, History(Meas).CountSubDataset);
					});
				}
				finally
				{
					CSharedObjects.MainFormInitialCmdsFinished -= Finished;
					// The archive is static shared state; closing it keeps a database opened at
					// start from reaching the next test.
					CSharedObjects.DatasetArchive.CloseArchive();
				}
			}
		}

		/// <summary>
		/// Returns null before the first live values arrive, which the wait in RunMeasurement
		/// allows for.
		/// </summary>
		private static CDataset History(TaskViewContainerBase Meas)
		{
			return (CDataset)Meas.GetType().GetField("m_CDatasetHistoryAct", BindingFlags.Instance | BindingFlags.NonPublic).GetValue(Meas);
		}

		private static void ClickToolBar(TaskViewContainerBase Meas, string Name)
		{
			Control Button = ToolBarItem(Meas, Name);
			// A disabled item fails here under its own name, rather than as a missing effect
			// later.
			Assert.True(Button.Enabled, Name);
			((Button)Button).PerformClick();
		}

		[Fact]
		public void ActivatingStreamsFieldValuesIntoHistoryWithGpsAndLeavingStopsThem()
		{
			RunMeasurement(delegate(TaskViewContainerBase Meas, DeviceStandIn Device)
			{
				CDataset History = LiveMeasurementTests.History(Meas);
				Assert.Equal(teNBM.HST, History.DatasetHeader.DatasetFineType);
				// firmware 2.3.0 measures with GPS: the stand-in's position arrives
				Assert.Equal(48.5216, History.DatasetHeader.GPSLatitude, 3);
				// the meter sends squared field strengths, the unit of the history says so
				Assert.Equal(teNBM.UNIT_schwachfeld_Vm, History.DatasetHeader.Unit);
				// The first sub-dataset is skipped. Each later one holds a squared field, so its
				// root must lie near 5 V/m: RssAvg 25.0 gives 5.0.
				Assert.All(History.SubDatasets.Cast<CSubDatasetHST>().Skip(1), s => Assert.InRange(Math.Sqrt(s.RssAvg), 4.8, 5.2));

				// no database open (the start's prompt answered No, Open cancelled): nothing can be stored
				Assert.False(ToolBarItem(Meas, "buttonItemSaveToDB").Enabled);
				// Selecting the Timer tab shows its parameters; with no database open, its
				// immediate start button must be disabled as well.
				DevComponents.DotNetBar.TabControl Tabs = Meas.Controls.OfType<DevComponents.DotNetBar.TabControl>().Single();
				Tabs.SelectedTab = Tabs.Tabs.Cast<DevComponents.DotNetBar.TabItem>().Single(t => t.Text == "Timer");
				Assert.False(Meas.DockWindowMeasParamsContent.Controls.Find("buttonStartImmediately", true)[0].Enabled);
			});
		}

		[Fact]
		public void ZeroSendsItsCommandAndTheZeroFlagShowsInTheHistory()
		{
			RunMeasurement(delegate(TaskViewContainerBase Meas, DeviceStandIn Device)
			{
				ClickToolBar(Meas, "buttonItemMeasZero");
				// Only sub-datasets received after the zero command carry the flag, hence the wait
				// of up to 10 s.
				Assert.True(PumpUntil(() => History(Meas).SubDatasets.Cast<CSubDatasetHST>().Any(s => s.ZeroingFlag == teNBM.Dataset_field_strength_zero), 10000));
			});
		}

		[Fact]
		public void PauseHoldsTheShownHistoryAndResetStartsItAgain()
		{
			RunMeasurement(delegate(TaskViewContainerBase Meas, DeviceStandIn Device)
			{
				ClickToolBar(Meas, "buttonItemMeasPause");
				// Pause keeps a separate held dataset in a private field, read by reflection.
				FieldInfo Hold = Meas.GetType().GetField("m_CDatasetHistoryHold", BindingFlags.Instance | BindingFlags.NonPublic);
				int nHeld = ((CDataset)Hold.GetValue(Meas)).CountSubDataset;
				Assert.True(nHeld >= 2);
				// Exceeding nHeld + 1 means at least two values arrived after the pause: with 3
				// held, the live history must reach 5 while the held count stays 3.
				Assert.True(PumpUntil(() => History(Meas).CountSubDataset > nHeld + 1, 10000));
				Assert.Equal(nHeld, ((CDataset)Hold.GetValue(Meas)).CountSubDataset);
				// The second click resumes before Reset is tried.
				ClickToolBar(Meas, "buttonItemMeasPause");

				ClickToolBar(Meas, "buttonItemMeasReset");
				// Reset empties the history; a value may arrive right after it, so 0 or 1 is
				// accepted.
				Assert.InRange(History(Meas).CountSubDataset, 0, 1);
			});
		}

		[Fact]
		public void SaveWritesTheHistoryIntoTheDatabaseCreatedAtStart()
		{
			// Must be set before RunMeasurement: RunProgram's watchdog answers the start's
			// no-database prompt with Yes and types this path into the file dialog. RunProgram
			// clears the field again.
			DatabaseAtStart = Path.Combine(m_strFolder, "live.nbd");
			RunMeasurement(delegate(TaskViewContainerBase Meas, DeviceStandIn Device)
			{
				ClickToolBar(Meas, "buttonItemSaveToDB");
				// The database is new at start, so the saved history is its only dataset, at index
				// 0.
				Assert.Equal(1, CSharedObjects.DatasetArchive.CountOfDatasets);
				CDataset Saved = CSharedObjects.DatasetArchive.GetDataset(0);
				Assert.Equal(teNBM.HST, Saved.DatasetHeader.DatasetFineType);
				Assert.Equal("P-0815", Saved.DatasetHeader.ProbeSerialNumber);
				Assert.True(Saved.CountSubDataset >= 2);
				Assert.InRange(Math.Sqrt(((CSubDatasetHST)Saved.SubDatasets[1]).RssAvg), 4.8, 5.2);
			});
		}

		[Fact]
		public void TimerRecordingStartedFromMeasParamsWritesTimDataset()
		{
			// Set before the program starts, so the recording started below uses them.
			CApplicationSettings.LiveMeasTimerInterval = 1;
			CApplicationSettings.LiveMeasTimerDuration = 60;
			DatabaseAtStart = Path.Combine(m_strFolder, "live.nbd");
			RunMeasurement(delegate(TaskViewContainerBase Meas, DeviceStandIn Device)
			{
				DevComponents.DotNetBar.TabControl Tabs = Meas.Controls.OfType<DevComponents.DotNetBar.TabControl>().Single();
				Tabs.SelectedTab = Tabs.Tabs.Cast<DevComponents.DotNetBar.TabItem>().Single(t => t.Text == "Timer");
				UserControl Params = Meas.DockWindowMeasParamsContent;
				((DevComponents.DotNetBar.ButtonX)Params.Controls.Find("buttonStartImmediately", true)[0]).PerformClick();
				// The recording writes straight into the archive as its first dataset, growing it
				// while it runs.
				Assert.True(PumpUntil(() => CSharedObjects.DatasetArchive.CountOfDatasets == 1 && CSharedObjects.DatasetArchive.GetDataset(0).CountSubDataset >= 3, 15000), "no timer values");
				((DevComponents.DotNetBar.ButtonX)Params.Controls.Find("buttonStop", true)[0]).PerformClick();

				CDataset Timer = CSharedObjects.DatasetArchive.GetDataset(0);
				Assert.Equal(teNBM.T1, Timer.DatasetHeader.DatasetFineType);
				// A timer recording is stored with type T1 and CSubDatasetT1 values, unlike the
				// HST history; each value must still be near 5 V/m.
				Assert.All(Timer.SubDatasets.Cast<CSubDatasetT1>(), s => Assert.InRange(Math.Sqrt(s.RssAvg), 4.8, 5.2));
				// the Database container's index shows every recorded value
				DataGridView Index = (DataGridView)Container((MainForm)Meas.FindForm(), "Database").DockWindowIndexContent.Controls.Find("dataGridViewIndex", true)[0];
				// The index row's sub count must equal the dataset's, showing that the Database
				// container's index follows the recording.
				Assert.Equal(Timer.CountSubDataset, Convert.ToInt32(Index.Rows[0].Cells["ColumnIndexSub"].Value));
				string strPath = CApplicationSettings.OpenedDatasetArchivePath;
				// Closing and reopening from the recorded path shows the values were written to
				// the file, not only held in memory.
				CSharedObjects.DatasetArchive.CloseArchive();
				CSharedObjects.DatasetArchive.OpenArchive(strPath);
				Assert.True(CSharedObjects.DatasetArchive.GetDataset(0).CountSubDataset >= 3);
			});
		}
	}
}
