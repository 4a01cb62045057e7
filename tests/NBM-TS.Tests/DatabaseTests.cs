/*
 * Drives the Database container through its controls and checks the results in the index grid, the
 * views and CSharedObjects.DatasetArchive. Each test builds a database with OpenDatabase from
 * datasets made by NewXYZ and marks or ticks index rows with Mark. It then starts an action
 * through a tool bar item, a button or Wizard.ShowWizard, and WithDialogs answers the dialogs that
 * open. The window and the container are static fields that every test's constructor builds anew.
 * Dispose releases them together with the archive and the temp folder.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Runtime.ExceptionServices;
using System.Threading;
using System.Windows.Forms;
using Xunit;
using Jalvanor.Constants.NBM;
using Jalvanor.Datasets.NBM;
using Jalvanor.NBM_TS;
using Jalvanor.Site;

namespace NBM_TS.Tests
{
	/// <summary>
	/// The Database container over CSharedObjects.DatasetArchive (a temp *.nbd filled with datasets
	/// made by the library's classes), its device filter, delete wizard, CSV and zip export/import
	/// and the sites wizard. Each test shows the container in a window of its own thread (Mono's
	/// WinForms is not thread safe); dialogs are answered by a timer the way a user would answer them.
	/// </summary>
	public class DatabaseTests : IDisposable
	{
		/// <summary>
		/// These are static so the static helpers can reach them, and each new test instance
		/// replaces them with its own window.
		/// </summary>
		private static Form s_Form;
		private static TaskViewContainerDatabase s_Tvc;
		private readonly string m_strDir = Path.Combine(Path.GetTempPath(), "dbtest-" + Guid.NewGuid().ToString("N"));

		/// <summary>the main window's part: dictionary, the container in a window, its tool bar groups and index</summary>
		public DatabaseTests()
		{
			Directory.CreateDirectory(m_strDir);
			// Exports land in the test's own folder, where the CSV test later searches for them.
			CApplicationSettings.DirectoryExport = m_strDir;
			CDictionary.CreateDefaultDictionary();
			CDictionary.VariableDictionary = new Dictionary<string, string>();
			s_Form = new Form { Size = new Size(1200, 800) };
			s_Tvc = new TaskViewContainerDatabase { Dock = DockStyle.Fill };
			Panel left = new Panel { Dock = DockStyle.Left, Width = 330 };
			DevComponents.DotNetBar.Bar bar = new DevComponents.DotNetBar.Bar { Dock = DockStyle.Top, Height = 70 };
			s_Form.Controls.Add(s_Tvc);
			s_Form.Controls.Add(left);
			s_Form.Controls.Add(bar);
			s_Form.Show();
			bar.Items.AddRange(s_Tvc.ToolBarGroups);
			left.Controls.Add(s_Tvc.DockWindowIndexContent);
			s_Tvc.BecomeActive();
			Application.DoEvents();
		}

		public void Dispose()
		{
			// The archive is closed before the folder is deleted, since the open .nbd file lies in
			// it.
			CSharedObjects.DatasetArchive.CloseArchive();
			s_Form.Dispose();
			Directory.Delete(m_strDir, true);
		}

		#region Helpers

		/// <summary>runs the action as the window's thread (the test's own)</summary>
		private static void Ui(Action Action)
		{
			Action();
		}

		/// <summary>opens Action's dialogs one by one (a wizard: each of its states) and answers each with the next handler</summary>
		private static void WithDialogs(Action Open, params Action<Form>[] Answers)
		{
			// The queue holds the answers in the order the dialogs are expected to appear, and
			// each answer is used once.
			Queue<Action<Form>> q = new Queue<Action<Form>>(Answers);
			object LastDialog = null;
			List<Form> Busy = new List<Form>();
			// A WinForms timer ticks on this thread's message loop, which keeps running inside
			// every modal dialog, so it can answer dialogs while Open is blocked.
			System.Windows.Forms.Timer t = new System.Windows.Forms.Timer { Interval = 200 };
			ExceptionDispatchInfo Error = null;
			Stopwatch Watch = Stopwatch.StartNew();
			t.Tick += delegate
			{
				// only this thread's dialogs; one left unanswered fails the test instead of hanging it
				Form f = Application.OpenForms.Cast<Form>().LastOrDefault(x => x != s_Form && x.Visible && !x.InvokeRequired);
				// The 60 s count from the start of the whole sequence, not from each dialog. Only
				// the first error is kept, and closing the dialog lets Open return.
				if (f != null && Watch.ElapsedMilliseconds > 60000)
				{
					Error = Error ?? ExceptionDispatchInfo.Capture(new TimeoutException("dialog not answered: " + f.Text));
					f.Close();
					return;
				}
				// A wizard keeps one form and swaps its state page as its first control, so the
				// page, not the form, tells whether a new state is showing.
				object Dialog = f is Wizard && f.Controls.Count > 0 ? (object)f.Controls[0] : f;
				// Busy keeps a dialog from being answered again while its answer is still running.
				// LastDialog keeps a page that was already answered from taking the next answer.
				if (f == null || Busy.Contains(f) || Dialog == LastDialog || q.Count == 0)
					return;
				LastDialog = Dialog;
				Busy.Add(f);
				Action<Form> Answer = q.Dequeue();
				// answered outside the tick, so that the timer also answers the dialogs the answer opens
				s_Form.BeginInvoke((MethodInvoker)delegate
				{
					// A failing answer clears the queue so no later dialog takes an answer meant
					// for another, and it closes the dialog so Open can return.
					try { Answer(f); }
					catch (Exception e) { Error = ExceptionDispatchInfo.Capture(e); q.Clear(); f.Close(); }
					finally { Busy.Remove(f); }
				});
			};
			t.Start();
			try { Open(); }
			finally { t.Dispose(); }
			// The captured error is rethrown with its original stack trace.
			if (Error != null)
				Error.Throw();
			// Every answer must have been used, so a dialog that never opened fails the test.
			Assert.Empty(q);
		}

		private static T Find<T>(Control Parent, string Name) where T : Control
		{
			// Searches the whole control tree and takes the first match; a missing name throws
			// instead of returning null.
			return (T)Parent.Controls.Find(Name, true)[0];
		}

		private static void Click(Control Parent, string Name)
		{
			Find<Button>(Parent, Name).PerformClick();
		}

		/// <summary>clicks a tool bar button of the container</summary>
		private static void ClickItem(string Name)
		{
			// Clicks every item of that name in any group; FindItem walks nested ItemContainers
			// depth first.
			foreach (DevComponents.DotNetBar.ItemContainer Group in s_Tvc.ToolBarGroups)
				foreach (Control c in FindItem(Group, Name))
					((Button)c).PerformClick();
		}

		private static IEnumerable<Control> FindItem(DevComponents.DotNetBar.BaseItem Item, string Name)
		{
			if (Item.Name == Name)
				yield return Item.Control;
			if (Item is DevComponents.DotNetBar.ItemContainer)
				foreach (DevComponents.DotNetBar.BaseItem Sub in ((DevComponents.DotNetBar.ItemContainer)Item).SubItems)
					foreach (Control c in FindItem(Sub, Name))
						yield return c;
		}

		private static DevComponents.DotNetBar.TabControl Tabs
		{
			get { return s_Tvc.Controls.OfType<DevComponents.DotNetBar.TabControl>().Single(); }
		}

		private static DataGridView Index
		{
			get { return Find<DataGridView>(s_Tvc.DockWindowIndexContent, "dataGridViewIndex"); }
		}

		/// <summary>marks the index row (shows its dataset); Select also toggles its check box</summary>
		private static void Mark(int Row, bool Select)
		{
			((DataGridView01)Index).SetCurrentRow(Row);
			if (Select)
				Click(s_Tvc.DockWindowIndexContent, "buttonToggle");
			// DoEvents lets the views follow the new current row before the caller checks them.
			Application.DoEvents();
		}

		private static string[] IndexColumn(string Column)
		{
			return Index.Rows.Cast<DataGridViewRow>().Select(r => Convert.ToString(r.Cells[Column].Value)).ToArray();
		}

		private static CDataset NewXYZ(string SerialNumber, int Hour, float X, float Y, float Z)
		{
			CDatasetHeaderXYZ h = new CDatasetHeaderXYZ();
			h.DatasetFineType = teNBM.XYZ;
			h.DeviceProductName = "Jalvanor 550";
			h.DeviceSerialNumber = SerialNumber;
			h.StoringDateTime = new DateTime(2025, 3, 1, Hour, 0, 0);
			h.ProbeProductName = "JP-30 E-field probe";
			h.ProbeSerialNumber = "P-0815";
			h.ProbeFieldType = teNBM.E;
			h.ProbeEmaxA = 320f;
			h.StandardName = "---";
			h.AutoZeroInterval = "OFF";
			h.Unit = teNBM.V_m;
			h.FirstDisplayUnit = teNBM.V_m;
			h.ResultsFormat = teNBM.LIVEMEASDATA_RESULTS_FORMAT_LINEAR;
			h.ResultType = teNBM.ACT;
			h.XAct = X;
			h.YAct = Y;
			h.ZAct = Z;
			// Rss is the root of the sum of squares: (1, 2, 2) gives 3 and (1.5, 2.25, 0.5) gives
			// 2.75, the numbers the values test and the CSV test expect.
			h.RssAct = h.RssRT = (float)Math.Sqrt(X * X + Y * Y + Z * Z);
			return new CDataset(h);
		}

		/// <summary>a new database with the datasets, opened as the main window opens one</summary>
		private string OpenDatabase(string Name, params CDataset[] Datasets)
		{
			// Closes any open archive, records the path in the settings, then creates the file and
			// stores the datasets in the given order, which is the index order the tests assert.
			string strPath = Path.Combine(m_strDir, Name + ".nbd");
			CSharedObjects.DatasetArchive.CloseArchive();
			CApplicationSettings.OpenedDatasetArchivePath = strPath;
			CSharedObjects.DatasetArchive.CreateArchive(strPath);
			foreach (CDataset ds in Datasets)
				CSharedObjects.DatasetArchive.StoreDataset(ds);
			// The index is checked right after this returns, so the modification notice and
			// DoEvents run first.
			CSharedObjects.DatasetArchive.OnDatasetArchiveModified();
			Application.DoEvents();
			return strPath;
		}

		private void OpenThreeDatasets()
		{
			// Two datasets of device S-00142 at hours 10 and 11 and one of B-00999 at hour 9, in
			// index rows 0 to 2.
			OpenDatabase("Survey", NewXYZ("S-00142", 10, 1.5f, 2.25f, 0.5f), NewXYZ("S-00142", 11, 1f, 2f, 2f), NewXYZ("B-00999", 9, 0.5f, 0.5f, 0.5f));
		}

		#endregion

		[Fact]
		public void IndexListsTheDatabaseAndTheValuesViewShowsTheMarkedDataset()
		{
			Ui(delegate
			{
				OpenThreeDatasets();
				Assert.Equal(new[] { "1", "2", "3" }, IndexColumn("ColumnIndexIndex"));
				Assert.Equal(new[] { "S-00142", "S-00142", "B-00999" }, IndexColumn("ColumnIndexSN"));

				Mark(1, false);
				DataGridView Values = Find<DataGridView>(s_Tvc.TaskViews[0], "dataGridView1");
				Assert.True(Values.Visible);
				string[] Row = Values.Rows[0].Cells.Cast<DataGridViewCell>().Select(c => Convert.ToString(c.Value)).ToArray();
				// Row 1 is the hour 11 dataset with axes 1, 2, 2, so the five cells after the
				// first one hold 3, 1, 2, 2 and 3 with three significant digits.
				Assert.Equal(new[] { "3.00 V/m", "1.00 V/m", "2.00 V/m", "2.00 V/m", "3.00 V/m" }, Row.Skip(1).Take(5));
			});
		}

		[Fact]
		public void ShiftClickSortsTheUnsortedIndexAndAllTicksEveryDatasetOfAViewSortedByTheTicks()
		{
			Ui(delegate
			{
				OpenThreeDatasets();
				// OnColumnHeaderMouseClick is protected, so it is invoked by reflection with row
				// -1, the header row.
				Action<string> HeaderClick = Name => typeof(DataGridView).GetMethod("OnColumnHeaderMouseClick", BindingFlags.Instance | BindingFlags.NonPublic)
					.Invoke(Index, new object[] { new DataGridViewCellMouseEventArgs(Index.Columns[Name].Index, -1, 0, 0, new MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0)) });
				// Shift held down: Mono's X11 keyboard keeps the pressed keys in its state table
				object Keyboard = typeof(Control).Assembly.GetType("System.Windows.Forms.XplatUIX11").GetField("Keyboard", BindingFlags.Static | BindingFlags.NonPublic).GetValue(null);
				byte[] abKeys = (byte[])Keyboard.GetType().GetField("key_state_table", BindingFlags.Instance | BindingFlags.NonPublic).GetValue(Keyboard);
				// Shift is marked pressed in Mono's X11 key state table so the grid sees a
				// shift-click. The finally resets it, or every later click would be a shift-click
				// too.
				abKeys[(int)Keys.ShiftKey] = 0x80;
				try { HeaderClick("ColumnIndexSN"); }
				finally { abKeys[(int)Keys.ShiftKey] = 0; }
				// The index is now sorted by serial number in ascending order.
				Assert.Equal(new[] { "B-00999", "S-00142", "S-00142" }, IndexColumn("ColumnIndexSN"));

				// Sorting by the tick column and then Select All must tick all three datasets, so
				// SelectedDatasetIndices lists 0, 1 and 2.
				HeaderClick("ColumnIndexSel");
				Click(s_Tvc.DockWindowIndexContent, "buttonSelectAll");
				Assert.Equal(new[] { 0, 1, 2 }, s_Tvc.SelectedDatasetIndices);
			});
		}

		[Fact]
		public void InfoViewCommentAndSiteSurviveReopeningAndImageBoxShowsTheImage()
		{
			Ui(delegate
			{
				string strPath = OpenDatabase("Survey", NewXYZ("S-00142", 10, 1.5f, 2.25f, 0.5f));
				Mark(0, false);
				TaskViewBase Info = s_Tvc.TaskViews[1];
				MethodInfo OnLeave = typeof(Control).GetMethod("OnLeave", BindingFlags.NonPublic | BindingFlags.Instance);
				Find<TextBox>(Info, "textBoxComment").Text = "Roof, north side";
				// The test raises OnLeave by reflection after each edit and relies on the info
				// view taking the text over when its box is left.
				OnLeave.Invoke(Find<TextBox>(Info, "textBoxComment"), new object[] { EventArgs.Empty });
				Find<TextBox>(Info, "textBoxLocation").Text = "Main street 1";
				OnLeave.Invoke(Find<TextBox>(Info, "textBoxLocation"), new object[] { EventArgs.Empty });
				string strImage = Path.Combine(m_strDir, "photo.png");
				new Bitmap(40, 30).Save(strImage);
				// Image slot 2 is set directly on the archive's dataset; the third picture box of
				// the info view shows it.
				CSharedObjects.DatasetArchive.GetDataset(0).SetImage(2, Image.FromFile(strImage));
				Assert.Equal("Roof, north side", IndexColumn("ColumnIndexComment")[0]);

				// Reopening from the path reads the file again, so the comment, the address and
				// the image must have reached the disk.
				CSharedObjects.DatasetArchive.OpenArchive(strPath);
				CDataset Read = CSharedObjects.DatasetArchive.GetDataset(0);
				Assert.Equal("Roof, north side", Read.TextComment);
				Assert.Equal("Main street 1", Read.Address);
				Assert.Equal(new Size(40, 30), Read.GetImage(2).Size);

				// the image viewer shows the image the info view shows
				Tabs.SelectedTabIndex = 1;
				// The row is marked again after switching to the info tab so its picture box is
				// filled before it is clicked.
				Mark(0, false);
				PictureBox Picture = Find<PictureBox>(Info, "pictureBoxImage3");
				// OnClick is protected, so it is raised by reflection, and the opened viewer must
				// show the very same Image object.
				WithDialogs(delegate { typeof(Control).GetMethod("OnClick", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(Picture, new object[] { EventArgs.Empty }); },
					f => { Assert.Same(Picture.Image, Find<PictureBox>(f, "pictureBoxImage").Image); f.Close(); });
			});
		}

		[Fact]
		public void DeviceFilterNarrowsTheIndexAndKeepsOneDeviceChecked()
		{
			Ui(delegate
			{
				OpenThreeDatasets();
				// buttonB5 opens the device filter, which lists each serial number once, in index
				// order.
				WithDialogs(delegate { Click(s_Tvc.DockWindowIndexContent, "buttonB5"); }, f =>
				{
					CheckedListBox Devices = Find<CheckedListBox>(f, "checkedListBoxDevices");
					Assert.Equal(new object[] { "S-00142", "B-00999" }, Devices.Items.Cast<object>());
					Devices.SetItemChecked(0, false);
					Devices.SetItemChecked(1, false);
					// With no device checked Next is disabled, so at least one device always stays
					// checked.
					Assert.False(Find<Button>(f, "buttonWizardNext").Enabled);
					Devices.SetItemChecked(1, true);
					Click(f, "buttonWizardNext");
				});
				// Only the B-00999 dataset remains in the index, and the filter label names that
				// device.
				Assert.Equal(new[] { "B-00999" }, IndexColumn("ColumnIndexSN"));
				Assert.Equal("B-00999", Find<Label>(s_Tvc.DockWindowIndexContent, "labelIndexInfoB5").Text);
			});
		}

		[Fact]
		public void DeleteRemovesTheSelectedDatasetOrTheWholeDatabase()
		{
			Ui(delegate
			{
				OpenThreeDatasets();
				string strPath = CApplicationSettings.OpenedDatasetArchivePath;
				// Ticks row 1, the hour 11 dataset of S-00142.
				Mark(1, true);
				WithDialogs(delegate { ClickItem("buttonItemDelete"); }, f =>
				{
					// With a dataset ticked the wizard preselects deleting datasets.
					Assert.True(Find<RadioButton>(f, "radioButtonWSDelDatasets").Checked);
					Click(f, "buttonWizardNext");
				});
				Assert.Equal(2, CSharedObjects.DatasetArchive.CountOfDatasets);
				Assert.Equal(10, CSharedObjects.DatasetArchive.GetDataset(0).DatasetHeader.StoringDateTime.Hour);
				Assert.Equal("B-00999", CSharedObjects.DatasetArchive.GetDataset(1).DatasetHeader.DeviceSerialNumber);
				// The remaining datasets keep their order, and the index is renumbered 1 and 2.
				Assert.Equal(new[] { "1", "2" }, IndexColumn("ColumnIndexIndex"));

				// nothing selected: only the whole database can be deleted
				WithDialogs(delegate { ClickItem("buttonItemDelete"); }, f =>
				{
					Assert.False(Find<RadioButton>(f, "radioButtonWSDelDatasets").Enabled);
					Assert.True(Find<RadioButton>(f, "radioButtonWSDelArchive").Checked);
					Click(f, "buttonWizardNext");
				});
				// Deleting the database closes it and removes both the .nbd file and the data
				// folder beside it that is named after the database.
				Assert.False(CSharedObjects.DatasetArchive.IsOpened);
				Assert.False(File.Exists(strPath));
				Assert.False(Directory.Exists(Path.Combine(m_strDir, "Survey (Data)")));
				Assert.Empty(IndexColumn("ColumnIndexIndex"));
			});
		}

		[Fact]
		public void CsvExportWritesTheValuesWithTheSeparatorsOfTheSettings()
		{
			Ui(delegate
			{
				OpenThreeDatasets();
				// Tab as the column separator and comma as the decimal separator, with one file
				// per dataset.
				CApplicationSettings.ExportColumnSeparator = "\t";
				CApplicationSettings.ExportDecimalSeparator = ",";
				CApplicationSettings.ExportToOneFile = false;
				Mark(0, true);
				WithDialogs(delegate { ClickItem("buttonItemExportCSV"); }, f =>
				{
					Assert.StartsWith(CDictionary.GetDictionaryEntry("DatasetsExportedText"), Find<Label>(f, "labelText").Text);
					f.Close();
				});
				string[] Files = Directory.GetFiles(m_strDir, "*.csv", SearchOption.AllDirectories);
				// Only row 0 is ticked, so exactly one file is written, named after its index.
				Assert.Equal(new[] { "Index_000001.csv" }, Files.Select(Path.GetFileName));
				// The file is read as UTF-16, the encoding the export is expected to write.
				string[] Lines = File.ReadAllLines(Files[0], System.Text.Encoding.Unicode);
				Assert.Contains("Device Serial Number\tS-00142", Lines);
				// Row 0 holds (1.5, 2.25, 0.5) with RSS 2.75, written with decimal commas between
				// tabs.
				Assert.Contains(Lines, l => l.Contains("\t2,75\t1,5\t2,25\t0,5\t2,75"));
			});
		}

		[Fact]
		public void ZipExportOfTheTickedDatasetsThenImportIntoAnotherDatabaseBringsThemBackAndSkipsDuplicates()
		{
			Ui(delegate
			{
				OpenThreeDatasets();
				// Rows 1 and 2 are ticked: S-00142 at hour 11 and B-00999 at hour 9.
				Mark(1, true);
				Mark(2, true);
				// The export below passes through four wizard states: the choice, the page after
				// it, the file and the finish.
				string strZip = Path.Combine(m_strDir, "Survey.zip");
				// as the main window's File > Export Database (zip) starts it
				WithDialogs(delegate { Wizard.ShowWizard(CDictionary.GetDictionaryEntry("WizardZipExportTitle"), new WSZipExportComplSel(), new object[] { s_Tvc.SelectedDatasetIndices }); },
					f => { Assert.True(Find<RadioButton>(f, "radioButtonWSZipExportDatasets").Checked); Click(f, "buttonWizardNext"); },
					f =>
					{
						// Back returns to the choice, which keeps the marked datasets
						Click(f, "buttonWizardBack");
						Assert.True(Find<RadioButton>(f, "radioButtonWSZipExportDatasets").Checked);
						Click(f, "buttonWizardNext");
					},
					f => { Find<TextBox>(f, "textBoxFile").Text = strZip; Click(f, "buttonWizardNext"); },
					f => { Assert.True(Find<Label>(f, "labelWSZipExportFinished").Visible); Click(f, "buttonWizardNext"); });
				Assert.True(File.Exists(strZip));

				// The other database already holds the hour 11 dataset of S-00142, so of the two
				// exported datasets only B-00999 is new.
				OpenDatabase("Other", NewXYZ("S-00142", 11, 1f, 2f, 2f));
				WithDialogs(delegate { Wizard.ShowWizard(CDictionary.GetDictionaryEntry("WizardZipImportTitle"), new WSZipImportSelectFile(), null); },
					f => { Find<TextBox>(f, "textBoxFile").Text = strZip; Click(f, "buttonWizardNext"); },
					f => { Find<RadioButton>(f, "radioButtonWSZipImportComplete").Checked = true; Click(f, "buttonWizardNext"); },
					f =>
					{
						// The finish text counts one import and one skipped duplicate.
						Assert.Equal("1 datasets successfully imported.\n1 already existing datasets were not imported.", Find<Label>(f, "labelWSZipImportFinished").Text);
						Click(f, "buttonWizardNext");
					});
				Assert.Equal(new[] { "S-00142", "B-00999" }, IndexColumn("ColumnIndexSN"));
				// Imported datasets follow the existing one: hour 11 first, then hour 9.
				Assert.Equal(new[] { 11, 9 }, Enumerable.Range(0, 2).Select(i => CSharedObjects.DatasetArchive.GetDataset(i).DatasetHeader.StoringDateTime.Hour));
			});
		}

		[Theory]
		[InlineData(false, "ZipArchiveUnexpectedError")]
		[InlineData(true, "FileNotValidText")]
		public void ZipImportOfAFileThatIsNoExportShowsTheError(bool ZipWithoutIndex, string Message)
		{
			Ui(delegate
			{
				OpenThreeDatasets();
				string strFile = Path.Combine(m_strDir, "notes.zip");
				// One case is a valid zip whose contents are no export, the other a text file that
				// is no zip at all.
				if (ZipWithoutIndex)
				{
					Directory.CreateDirectory(Path.Combine(m_strDir, "notes"));
					File.WriteAllText(Path.Combine(m_strDir, "notes", "readme.txt"), "no datasets here");
					new ICSharpCode.SharpZipLib.Zip.FastZip().CreateZip(strFile, Path.Combine(m_strDir, "notes"), true, null);
				}
				else
					File.WriteAllText(strFile, "no zip file");
				// Three answers: the file, the error box, and then the wizard left open behind it,
				// which is cancelled.
				WithDialogs(delegate { Wizard.ShowWizard(CDictionary.GetDictionaryEntry("WizardZipImportTitle"), new WSZipImportSelectFile(), null); },
					f => { Find<TextBox>(f, "textBoxFile").Text = strFile; Click(f, "buttonWizardNext"); },
					f => { Assert.StartsWith(CDictionary.GetDictionaryEntry(Message), Find<Label>(f, "labelText").Text); f.Close(); },
					f => { Assert.True(f is Wizard); Click(f, "buttonWizardCancel"); });
				// Nothing was imported, so the three datasets remain.
				Assert.Equal(3, CSharedObjects.DatasetArchive.CountOfDatasets);
			});
		}

		[Fact]
		public void EditSitesChangesAndDeletesSitesOfTheList()
		{
			Ui(delegate
			{
				// The test relies on the site list holding only the two sites added next after
				// loading a file that does not exist.
				CSiteAutoFill.LoadSites(Path.Combine(m_strDir, "none.tab"));
				CSiteAutoFill.AddSite(48.5, 9.1, "Roof");
				CSiteAutoFill.AddSite(48.6, 9.2, "Parking lot");
				object[] Result = null;
				WithDialogs(delegate { Result = Wizard.ShowWizard(CDictionary.GetDictionaryEntry("WizardEditSitesTitle"), new WSEditSites(), new object[] { "DMS" }); }, f =>
				{
					DataGridView Sites = Find<DataGridView>(f, "dataGridViewSites");
					// Sites are shown in the format passed to the wizard: with DMS, 48.5° reads
					// 48°30'00.0''N.
					Assert.Equal("48°30'00.0''N", Sites.Rows[0].Cells[0].Value);
					Sites.Rows[0].Cells[2].Value = "Roof, north side";
					Sites.Rows.RemoveAt(1);
					Click(f, "buttonWizardNext");
				});
				// The wizard returns { true } after Next, and both the renamed site and the
				// removed row reach CSiteAutoFill.
				Assert.Equal(new object[] { true }, Result);
				Assert.Equal("Roof, north side", CSiteAutoFill.GetSiteDataWithIndex(0));
				Assert.Equal(1, CSiteAutoFill.DataTableSites.Rows.Count);
			});
		}
	}
}
