/*
 * Hosts the datasets of the opened dataset archive: an index table docked outside, two dataset
 * task views in tabs, and three toolbar groups for export, screen snapshots and reports. Load
 * builds the task views and the index data table, registers for archive and index events, and
 * fills the index; archive events rebuild the index through FillIndex. Marking a row in the index
 * loads that dataset and hands it to every task view through ShowDataset. Ticking rows updates
 * m_nCountSelected, which, together with the shown dataset, decides through EnableButtons which
 * actions are enabled. Export, Excel, Word and report actions pass GetNextDatasetForExport to a
 * helper, which pulls datasets one at a time using the shared export counter.
 */
using System;
using System.IO;
using System.Windows.Forms;
using DevComponents.DotNetBar;
using Jalvanor.Datasets.NBM;
using Jalvanor.DatasetArchive.NBM;

namespace Jalvanor.NBM_TS
{
	/// <summary>
	/// Task View Container for the datasets of the opened database (dataset archive)
	/// </summary>
	public class TaskViewContainerDatabase : TaskViewContainerBase
	{
		#region Private Attributes

		private DevComponents.DotNetBar.Bar toolbar1;
		private DevComponents.DotNetBar.ItemContainer ribbonBarDataset;
		private DevComponents.DotNetBar.ItemContainer itemContainerDataset1;
		private DevComponents.DotNetBar.LabelItem labelItemDataset;
		private DevComponents.DotNetBar.ItemContainer itemContainerDataset2;
		private DevComponents.DotNetBar.ButtonItem buttonItemExportCSV;
		private DevComponents.DotNetBar.ButtonItem buttonItemOpenInExcel;
		private DevComponents.DotNetBar.ButtonItem buttonItemOpenInWord;
		private DevComponents.DotNetBar.ButtonItem buttonItemDelete;
		private DevComponents.DotNetBar.ItemContainer ribbonBarSnapshot;
		private DevComponents.DotNetBar.ItemContainer itemContainerSnapshot1;
		private DevComponents.DotNetBar.LabelItem labelItemSnapshot;
		private DevComponents.DotNetBar.ItemContainer itemContainerSnapshot2;
		private DevComponents.DotNetBar.ButtonItem buttonItemCopyScreen;
		private DevComponents.DotNetBar.ButtonItem buttonItemPrintScreen;
		private DevComponents.DotNetBar.ItemContainer ribbonBarReport;
		private DevComponents.DotNetBar.ItemContainer itemContainerReport1;
		private DevComponents.DotNetBar.LabelItem labelItemReport;
		private DevComponents.DotNetBar.ItemContainer itemContainerReport2;
		private DevComponents.DotNetBar.ButtonItem buttonItemPrintReport;
		private DevComponents.DotNetBar.ButtonItem buttonItemPrintPreviewReport;
		/// <summary>
		/// Runs while a voice comment plays; its interval comes from the playback call, and its
		/// tick only resets the stop button.
		/// </summary>
		private System.Windows.Forms.Timer timerVoiceStop;
		private System.ComponentModel.IContainer components;

		/// <summary>
		/// The index control returned as dock window content; its marking, ticking and play/stop
		/// events drive this container.
		/// </summary>
		private IndexDatabase m_Index = new IndexDatabase();
		/// <summary>
		/// The three toolbar groups, in the order they are returned by ToolBarGroups.
		/// </summary>
		private ItemContainer[] m_aToolBarGroups;
		/// <summary>
		/// Created in Load; stays null before that, which is why ShowDataset checks it.
		/// </summary>
		private TaskViewDatasetBase[] m_aTaskViews;
		/// <summary>
		/// Panel whose single child is swapped for the active tab's view options control.
		/// </summary>
		private System.Windows.Forms.UserControl m_ViewOptionsControl;
		/// <summary>
		/// One row per archive dataset, where row i is archive index i and the "Index" column holds
		/// i+1; null until Load, so it also marks whether Load has already run.
		/// </summary>
		private System.Data.DataTable m_DataTableIndex;
		/// <summary>
		/// Dataset shown in the task views; its TextCommentChanged event is subscribed only while
		/// it is current.
		/// </summary>
		private CDataset m_CurrentDataset;
		/// <summary>
		/// Created once in the constructor, so ShowDataset adds and removes the same delegate
		/// instance.
		/// </summary>
		private TextCommentChangedDelegate m_TextCommentChanged;
		/// <summary>
		/// Number of ticked rows; changed by one on each toggle and reset to zero by FillIndex.
		/// </summary>
		private int m_nCountSelected;
		/// <summary>
		/// Next row to inspect in GetNextDatasetForExport.
		/// </summary>
		private int m_nExportCounter;
		/// <summary>
		/// Set once the shown dataset has been handed out by the no-selection fallback of the
		/// current export pass.
		/// </summary>
		private bool m_fCurrentDSExported;
		/// <summary>
		/// Set once in Load from the installed printer list.
		/// </summary>
		private bool m_fPrinterAvailable;

		#endregion

		#region Construction

		/// <summary>
		/// Construction
		/// </summary>
		public TaskViewContainerDatabase()
		{
			// Must run first, because every following line uses items it creates.
			InitializeComponent();

			//images are not assigned by the designer
			buttonItemExportCSV.Text = string.Empty;
			buttonItemOpenInExcel.Text = string.Empty;
			buttonItemOpenInWord.Text = string.Empty;
			buttonItemDelete.Text = string.Empty;
			buttonItemCopyScreen.Text = string.Empty;
			buttonItemPrintScreen.Text = string.Empty;
			buttonItemPrintReport.Text = string.Empty;
			buttonItemPrintPreviewReport.Text = string.Empty;
			buttonItemExportCSV.Image = global::Jalvanor.Properties.Resources.CSV_Export;
			buttonItemOpenInExcel.Image = global::Jalvanor.Properties.Resources.Open_with_Excel;
			buttonItemOpenInWord.Image = global::Jalvanor.Properties.Resources.Word_32;
			buttonItemDelete.Image = global::Jalvanor.Properties.Resources.Delete_321;
			buttonItemCopyScreen.Image = global::Jalvanor.Properties.Resources.Screen2Clip;
			buttonItemPrintScreen.Image = global::Jalvanor.Properties.Resources.Screen2Printer;
			buttonItemPrintReport.Image = global::Jalvanor.Properties.Resources.Report_Wizard;
			buttonItemPrintPreviewReport.Image = global::Jalvanor.Properties.Resources.PrintPreview;

			//this control holds the active dataset view's view options control
			m_ViewOptionsControl = new System.Windows.Forms.UserControl();
			m_ViewOptionsControl.Dock = System.Windows.Forms.DockStyle.Fill;
			m_ViewOptionsControl.BackColor = System.Drawing.Color.White;

			// toolbar1 is created hidden, so the three containers are shown only through
			// ToolBarGroups.
			m_aToolBarGroups = new ItemContainer[]{ribbonBarDataset, ribbonBarSnapshot, ribbonBarReport};

			m_TextCommentChanged = new TextCommentChangedDelegate(DS_TextCommentChanged);
		}

		#endregion

		#region Public Overridden Properties

		/// <summary>
		/// caption of task view, to be displayed on application's main menu
		/// </summary>
		public override string Caption
		{
			get { return CDictionary.GetDictionaryEntry("TVCDatabaseCaption"); }
		}
		/// <summary>
		/// must return an unique number of equal or greater than 20
		/// </summary>
		public override int Identifier
		{
			get { return 40; }
		}
		/// <summary>
		/// the index of the opened database, displayed in the application's dock window "index"
		/// </summary>
		public override System.Windows.Forms.UserControl DockWindowIndexContent
		{
			get { return m_Index; }
		}
		/// <summary>
		/// the selected task view's view options, displayed in the application's dock window "view options"
		/// </summary>
		public override System.Windows.Forms.UserControl DockWindowViewOptionsContent
		{
			get { return m_ViewOptionsControl; }
		}
		/// <summary>
		/// item containers to be displayed in the application's toolbar
		/// </summary>
		public override ItemContainer[] ToolBarGroups
		{
			get { return m_aToolBarGroups; }
		}

		#endregion

		#region Activation and Events

		/// <summary>
		/// will be active, because user has selected this task
		/// </summary>
		public override void BecomeActive()
		{
			base.BecomeActive();
			// Recomputes the button states from the current shared state each time the task
			// becomes active.
			EnableButtons();
		}
		/// <summary>
		/// is invoked after another tab was selected, it's the next active tab
		/// </summary>
		protected override void SelectedTabChanged(TabStripTabChangedEventArgs e)
		{
			// Cleared first so only the new tab's options remain; a tab whose Tag is not a
			// TaskViewDatasetBase, or that has no options, leaves the panel empty.
			m_ViewOptionsControl.Controls.Clear();
			TaskViewDatasetBase tvdb = e.NewTab.Tag as TaskViewDatasetBase;
			if(tvdb != null && tvdb.DockWindowViewOptionsContent != null)
				m_ViewOptionsControl.Controls.Add(tvdb.DockWindowViewOptionsContent);
		}
		/// <summary>
		/// texts of the tool bar groups
		/// </summary>
		private void AssignMultilingualTexts()
		{
			// Each dictionary key is the item's Name, so renaming a designer item changes the key
			// that is looked up.
			labelItemDataset.Text = CDictionary.GetDictionaryEntry(ribbonBarDataset.Name);
			buttonItemExportCSV.Tooltip = CDictionary.GetDictionaryEntry(buttonItemExportCSV.Name);
			buttonItemOpenInExcel.Tooltip = CDictionary.GetDictionaryEntry(buttonItemOpenInExcel.Name);
			buttonItemOpenInWord.Tooltip = CDictionary.GetDictionaryEntry(buttonItemOpenInWord.Name);
			buttonItemDelete.Tooltip = CDictionary.GetDictionaryEntry(buttonItemDelete.Name);
			labelItemSnapshot.Text = CDictionary.GetDictionaryEntry(ribbonBarSnapshot.Name);
			buttonItemCopyScreen.Tooltip = CDictionary.GetDictionaryEntry(buttonItemCopyScreen.Name);
			buttonItemPrintScreen.Tooltip = CDictionary.GetDictionaryEntry(buttonItemPrintScreen.Name);
			labelItemReport.Text = CDictionary.GetDictionaryEntry(ribbonBarReport.Name);
			buttonItemPrintReport.Tooltip = CDictionary.GetDictionaryEntry(buttonItemPrintReport.Name);
			buttonItemPrintPreviewReport.Tooltip = CDictionary.GetDictionaryEntry(buttonItemPrintPreviewReport.Name);
		}
		/// <summary>
		/// register to dataset archive and index events
		/// </summary>
		private void RegisterToEvents()
		{
			// Opening, closing and modifying the archive all go to the same handler, which
			// rebuilds the whole index.
			CSharedObjects.DatasetArchive.DatasetArchiveOpened += new DatasetArchiveOpenedDelegate(DatasetArchive_Changed);
			CSharedObjects.DatasetArchive.DatasetArchiveClosed += new DatasetArchiveClosedDelegate(DatasetArchive_Changed);
			CSharedObjects.DatasetArchive.DatasetArchiveModified += new DatasetArchiveModifiedDelegate(DatasetArchive_Changed);
			CSharedObjects.DatasetArchiveInUseChanged += new DatasetArchiveInUseDelegate(DatasetArchive_InUseChanged);

			m_Index.MarkedDatasetChanged += new MarkedDatasetChangedDelegate(Index_MarkedDatasetChanged);
			m_Index.ColumnSelectedClicked += new ColumnSelectedClickedDelegate(Index_ColumnSelectedClicked);
			m_Index.PlayInfoClicked += new PlayInfoButtonClickedDelegate(Index_PlayInfoClicked);
			m_Index.StopInfoClicked += new StopInfoButtonClickedDelegate(Index_StopInfoClicked);
		}

		#endregion

		#region Index

		/// <summary>
		/// fill the index with the entries of the opened database, all devices pass the filter
		/// </summary>
		private void FillIndex()
		{
			// Called before the rows are cleared, so the current dataset's comment handler is
			// detached and the views are emptied first.
			ShowDataset(null);
			m_nCountSelected = 0;
			m_Index.m_fDeSelectAll = true;
			m_DataTableIndex.Rows.Clear();
			CFileDatasetArchive dsa = CSharedObjects.DatasetArchive;
			if(dsa.IsOpened)
			{
				System.Collections.Generic.List<IndexDatabase.CDeviceFilter> lDevices = new System.Collections.Generic.List<IndexDatabase.CDeviceFilter>();
				// The loop stops at the first null entry, so the table can hold fewer rows than
				// CountOfDatasets.
				for(int i = 0; i < dsa.CountOfDatasets; i++)
				{
					CIndexEntry entry = dsa.GetIndexEntry(i);
					if(entry == null)
						break;
					System.Data.DataRow row = m_DataTableIndex.NewRow();
					// One-based display number; the index event handlers subtract 1 to get back to
					// the row and archive index.
					row["Index"] = i+1;
					row["Sub"] = entry.CountOfSubDatasets;
					row["Info"] = entry.VoiceCommentAvailable;
					row["Mode"] = CDictionary.GetDictionaryEntry(entry.DatasetType.ToString());
					row["DateTime"] = entry.StoringDateTime;
					row["SerialNumber"] = entry.DeviceSerialNumber;
					row["Comment"] = entry.ShortenedTextComment;
					m_DataTableIndex.Rows.Add(row);
					// Collects each distinct device serial number once, and each one starts
					// enabled in the filter.
					if(lDevices.Find(delegate(IndexDatabase.CDeviceFilter df) { return df.Device == entry.DeviceSerialNumber; }) == null)
						lDevices.Add(new IndexDatabase.CDeviceFilter(entry.DeviceSerialNumber, true));
				}
				m_Index.DeviceFilter = lDevices.ToArray();
				m_Index.FileNameOfDB = Path.GetFileName(CApplicationSettings.OpenedDatasetArchivePath);
				m_Index.DirectoryOfDB = Path.GetDirectoryName(CApplicationSettings.OpenedDatasetArchivePath);
				m_Index.SizeOfDB = BytesToString(dsa.SizeInBytes);
				try
				{
					// Free space on the drive that holds the archive; any exception from resolving
					// the path or reading the drive leaves the text empty.
					m_Index.FreeMemory = BytesToString(new DriveInfo(Path.GetPathRoot(Path.GetFullPath(CApplicationSettings.OpenedDatasetArchivePath))).AvailableFreeSpace);
				}
				catch
				{
					m_Index.FreeMemory = string.Empty;
				}
				m_Index.MarkFirstRowInTable();
			}
			else
			{
				m_Index.DeviceFilter = null;
				m_Index.FileNameOfDB = string.Empty;
				m_Index.DirectoryOfDB = string.Empty;
				m_Index.SizeOfDB = string.Empty;
				m_Index.FreeMemory = string.Empty;
			}
			EnableButtons();
		}
		private static string BytesToString(long Bytes)
		{
			// Binary units with one decimal in the shared number format, e.g. 512 gives 0.5 KB and
			// 1,572,864 is at least 1048576 but below 1073741824, so it gives 1.5 MB.
			if(Bytes < 1048576)
				return (Bytes / 1024.0).ToString("0.0", CSharedObjects.NumberFormatInfo) + " KB";
			if(Bytes < 1073741824)
				return (Bytes / 1048576.0).ToString("0.0", CSharedObjects.NumberFormatInfo) + " MB";
			return (Bytes / 1073741824.0).ToString("0.0", CSharedObjects.NumberFormatInfo) + " GB";
		}
		/// <summary>
		/// hand the dataset to all task views, null: none
		/// </summary>
		private void ShowDataset(CDataset Dataset)
		{
			// Detached before the dataset is replaced, so comment edits on the old dataset no
			// longer write into the table.
			if(m_CurrentDataset != null)
				m_CurrentDataset.TextCommentChanged -= m_TextCommentChanged;
			m_CurrentDataset = Dataset;
			if(Dataset != null)
			{
				// Zoom and temporary values are reset before the task views receive the dataset.
				CValuesChartHelpers.AssignDatasetZoom100Percent(Dataset);
				CValuesChartHelpers.ResetTempValues(Dataset.DatasetHeader);
				Dataset.TextCommentChanged += m_TextCommentChanged;
			}
			if(m_aTaskViews != null)
				foreach(TaskViewDatasetBase tvdb in m_aTaskViews)
					tvdb.DatasetToDisplayChanged(Dataset);
			// Any running playback timer is stopped; Play is enabled only when the new dataset has
			// a voice comment.
			timerVoiceStop.Enabled = false;
			m_Index.ButtonStopEnabled = false;
			m_Index.ButtonPlayEnabled = Dataset != null && Dataset.VoiceComment != null;
			EnableButtons();
		}
		private void EnableButtons()
		{
			// True when a row is ticked or a dataset is shown, which matches
			// GetNextDatasetForExport falling back to the shown dataset.
			bool fDatasets = m_nCountSelected > 0 || m_CurrentDataset != null;
			// Delete ignores the selection, because the wizard can also delete the whole archive;
			// it is blocked only while the archive is not open or is in use.
			buttonItemDelete.Enabled = CSharedObjects.DatasetArchive.IsOpened && !CSharedObjects.DatasetArchiveInUse;
			buttonItemExportCSV.Enabled = fDatasets;
			buttonItemOpenInExcel.Enabled = fDatasets && CSharedObjects.IsExcelAvailable;
			buttonItemOpenInWord.Enabled = fDatasets && CSharedObjects.IsWordAvailable;
			buttonItemPrintReport.Enabled = fDatasets && m_fPrinterAvailable;
			// Preview always follows the print button state.
			buttonItemPrintPreviewReport.Enabled = buttonItemPrintReport.Enabled;
		}

		#endregion

		#region Event Handlers

		/// <summary>
		/// the dataset archive has been opened, closed or modified
		/// </summary>
		private void DatasetArchive_Changed(CDatasetArchive sender, EventArgs e)
		{
			FillIndex();
		}
		/// <summary>
		/// no datasets are deleted while a timer recording writes into the archive
		/// </summary>
		private void DatasetArchive_InUseChanged(bool InUse)
		{
			EnableButtons();
		}
		private void DS_TextCommentChanged(CDataset Dataset)
		{
			// The index column holds at most 20 characters. Dataset.Index addresses the row
			// directly, which relies on rows matching archive order.
			string str = Dataset.TextComment;
			if(str.Length > 20)
				str = str.Substring(0, 20);
			m_DataTableIndex.Rows[Dataset.Index]["Comment"] = str;
		}
		/// <summary>
		/// gets called by the index if another dataset should be shown in the active task view
		/// </summary>
		private void Index_MarkedDatasetChanged(IndexBase sender, IndexEventArgs e)
		{
			// -1 means no row is marked; otherwise the value is the 1-based "Index" column, hence
			// the -1 for the archive call.
			if(e.DatasetIndex == -1 || !CSharedObjects.DatasetArchive.IsOpened)
				ShowDataset(null);
			else
				ShowDataset(CSharedObjects.DatasetArchive.GetDataset(e.DatasetIndex-1));
		}
		private void Index_ColumnSelectedClicked(IndexBase sender, IndexEventArgs e)
		{
			// The 1-based index is converted to a row. Ticking rows 2 and 5 makes the count 2, and
			// unticking 5 makes it 1 again.
			System.Data.DataRow row = m_DataTableIndex.Rows[e.DatasetIndex-1];
			bool fSelected = !(bool)row["Selected"];
			row["Selected"] = fSelected;
			m_nCountSelected += fSelected ? 1 : -1;
			EnableButtons();
		}
		private void Index_PlayInfoClicked(IndexBase sender, IndexEventArgs e)
		{
			if(m_CurrentDataset == null || m_CurrentDataset.VoiceComment == null)
				return;
			// The timer interval is the value returned by the playback call, so the tick fires
			// when playback ends and disables the stop button.
			timerVoiceStop.Interval = CTVCDataBaseLoggerHelper.PlayWaveStream(m_CurrentDataset.VoiceComment);
			timerVoiceStop.Enabled = true;
			m_Index.ButtonStopEnabled = true;
		}
		private void Index_StopInfoClicked(IndexBase sender, EventArgs e)
		{
			timerVoiceStop.Enabled = false;
			m_Index.ButtonStopEnabled = false;
			CTVCDataBaseLoggerHelper.StopWaveStream();
		}
		private void timerVoiceStop_Tick(object sender, System.EventArgs e)
		{
			// Disables itself, so it fires only once per playback.
			timerVoiceStop.Enabled = false;
			m_Index.ButtonStopEnabled = false;
		}
		private void TaskViewContainerDatabase_Load(object sender, System.EventArgs e)
		{
			// Skipped in the designer, and skipped when the table already exists, so views, events
			// and the index are set up at most once.
			if(DesignMode || m_DataTableIndex != null)
				return;
			m_Index.Dock = System.Windows.Forms.DockStyle.Fill;
			// The array order is the tab order, and ShowDataset hands each dataset to these views
			// in this order.
			m_aTaskViews = new TaskViewDatasetBase[]
				{
					new TaskViewValuesDB(),
					new TaskViewInfoDB()
				};
			CreateTabsAndShowTabControl(m_aTaskViews);

			//we need to know if a printer is installed
			m_fPrinterAvailable = System.Drawing.Printing.PrinterSettings.InstalledPrinters.Count > 0;
			buttonItemPrintScreen.Enabled = m_fPrinterAvailable;

			// The table has to exist and be bound before RegisterToEvents and FillIndex, because
			// both use it.
			CTVCDataBaseLoggerHelper.InitDataTable(ref m_DataTableIndex);
			m_Index.AssignDataSource(m_DataTableIndex);

			AssignMultilingualTexts();
			RegisterToEvents();
			FillIndex();
		}

		#endregion

		#region Export, Delete

		/// <summary>
		/// archive indices of the ticked datasets (the zip export's selected datasets)
		/// </summary>
		public int[] SelectedDatasetIndices
		{
			get
			{
				System.Collections.Generic.List<int> lIndices = new System.Collections.Generic.List<int>();
				// Returns 0-based archive indices, unlike the 1-based "Index" column.
				for(int i = 0; i < m_DataTableIndex.Rows.Count; i++)
					if((bool)m_DataTableIndex.Rows[i]["Selected"])
						lIndices.Add(i);
				return lIndices.ToArray();
			}
		}
		/// <summary>
		/// get next selected dataset to export after an index reset,
		/// if no dataset is selected, the displayed one
		/// </summary>
		private CDataset GetNextDatasetForExport(bool Reset)
		{
			// A caller starts a pass with Reset true and keeps calling with false until null comes
			// back. For example, with rows 1 and 4 ticked, the calls return dataset 1, dataset 4,
			// then null.
			if(Reset)
			{
				m_nExportCounter = 0;
				m_fCurrentDSExported = false;
			}
			for(int i = m_nExportCounter; i < m_DataTableIndex.Rows.Count; i++)
			{
				// The counter advances before the checks, so the next call resumes after this row
				// even when it is returned or skipped.
				m_nExportCounter = i+1;
				if((bool)m_DataTableIndex.Rows[i]["Selected"])
				{
					// The shown dataset is reused instead of being loaded again from the archive.
					if(m_CurrentDataset != null && m_CurrentDataset.Index == i)
						return m_CurrentDataset;
					// A ticked row whose dataset cannot be loaded is skipped and the search goes
					// on.
					CDataset ds = CSharedObjects.DatasetArchive.GetDataset(i);
					if(ds != null)
					{
						CValuesChartHelpers.AssignDatasetZoom100Percent(ds);
						CValuesChartHelpers.ResetTempValues(ds.DatasetHeader);
						return ds;
					}
				}
			}
			// With nothing ticked, the shown dataset is returned once per pass; the second call
			// returns null. If no dataset is shown, the first call already returns null.
			if(m_nCountSelected == 0 && !m_fCurrentDSExported)
			{
				m_fCurrentDSExported = true;
				return m_CurrentDataset;
			}
			return null;
		}
		private void buttonItemExportCSV_Click(object sender, System.EventArgs e)
		{
			// The helper receives GetNextDatasetForExport as its source of datasets to export.
			CTVCDataBaseLoggerHelper.ExportDatasetsToCSV(
				new CTVCDataBaseLoggerHelper.GetNextDatasetForExportDelegate(GetNextDatasetForExport));
		}
		private void buttonItemOpenInExcel_Click(object sender, System.EventArgs e)
		{
			CTVCDataBaseLoggerHelper.OpenDatasetsInExcel(
				new CTVCDataBaseLoggerHelper.GetNextDatasetForExportDelegate(GetNextDatasetForExport));
		}
		private void buttonItemOpenInWord_Click(object sender, System.EventArgs e)
		{
			CTVCDataBaseLoggerHelper.OpenDatasetsInWord(
				new CTVCDataBaseLoggerHelper.GetNextDatasetForExportDelegate(GetNextDatasetForExport));
		}
		private void buttonItemPrintReport_Click(object sender, System.EventArgs e)
		{
			CTVCDataBaseLoggerHelper.PrintReport(
				new CTVCDataBaseLoggerHelper.GetNextDatasetForExportDelegate(GetNextDatasetForExport), false);
		}
		private void buttonItemPrintPreviewReport_Click(object sender, System.EventArgs e)
		{
			CTVCDataBaseLoggerHelper.PrintReport(
				new CTVCDataBaseLoggerHelper.GetNextDatasetForExportDelegate(GetNextDatasetForExport), true);
		}
		private void buttonItemCopyScreen_Click(object sender, System.EventArgs e)
		{
			CopyScreenToClipboard();
		}
		private void buttonItemPrintScreen_Click(object sender, System.EventArgs e)
		{
			CopyScreenToPrinter();
		}
		/// <summary>
		/// delete the selected datasets or the whole database, as chosen in the wizard
		/// </summary>
		private void buttonItemDelete_Click(object sender, System.EventArgs e)
		{
			// The wizard's option for deleting the selected datasets is enabled only when at least
			// one row is ticked; a null or empty result means it was cancelled.
			object[] aobjResult = Wizard.ShowWizard(CDictionary.GetDictionaryEntry("WizardDelDatasetsCaption"),
				new WSDelDatasetsOrArchive(), new object[]{m_nCountSelected > 0 ?
				WSDelDatasetsOrArchive.RadioButtonSelDatasetsEnabled : WSDelDatasetsOrArchive.RadioButtonSelDatasetsDisabled});
			if(aobjResult == null || aobjResult.Length == 0)
				return;
			// The views are emptied before anything is deleted, so no view keeps a deleted
			// dataset.
			ShowDataset(null);
			// Deleting the whole archive returns here, without the modified event raised below.
			if((int)aobjResult[0] == WSDelDatasetsOrArchive.RadioButtonArchiveChecked)
			{
				CSharedObjects.DatasetArchive.DeleteDatasetArchive();
				return;
			}
			// Walks backwards, so any renumbering caused by a deletion only affects higher indices
			// that are already processed.
			for(int i = m_DataTableIndex.Rows.Count-1; i >= 0; i--)
				if((bool)m_DataTableIndex.Rows[i]["Selected"])
					CSharedObjects.DatasetArchive.DeleteDataset(i);
			// One modified event after all deletions, which reaches DatasetArchive_Changed and
			// rebuilds the index.
			CSharedObjects.DatasetArchive.OnDatasetArchiveModified();
		}

		#endregion

		#region Component Designer generated code

		/// <summary>
		/// Visual Studio Component Designer generated code....
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if (components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}

		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			this.timerVoiceStop = new System.Windows.Forms.Timer(this.components);
			this.toolbar1 = new DevComponents.DotNetBar.Bar();
			this.ribbonBarDataset = new DevComponents.DotNetBar.ItemContainer();
			this.itemContainerDataset1 = new DevComponents.DotNetBar.ItemContainer();
			this.labelItemDataset = new DevComponents.DotNetBar.LabelItem();
			this.itemContainerDataset2 = new DevComponents.DotNetBar.ItemContainer();
			this.buttonItemExportCSV = new DevComponents.DotNetBar.ButtonItem();
			this.buttonItemOpenInExcel = new DevComponents.DotNetBar.ButtonItem();
			this.buttonItemOpenInWord = new DevComponents.DotNetBar.ButtonItem();
			this.buttonItemDelete = new DevComponents.DotNetBar.ButtonItem();
			this.ribbonBarSnapshot = new DevComponents.DotNetBar.ItemContainer();
			this.itemContainerSnapshot1 = new DevComponents.DotNetBar.ItemContainer();
			this.labelItemSnapshot = new DevComponents.DotNetBar.LabelItem();
			this.itemContainerSnapshot2 = new DevComponents.DotNetBar.ItemContainer();
			this.buttonItemCopyScreen = new DevComponents.DotNetBar.ButtonItem();
			this.buttonItemPrintScreen = new DevComponents.DotNetBar.ButtonItem();
			this.ribbonBarReport = new DevComponents.DotNetBar.ItemContainer();
			this.itemContainerReport1 = new DevComponents.DotNetBar.ItemContainer();
			this.labelItemReport = new DevComponents.DotNetBar.LabelItem();
			this.itemContainerReport2 = new DevComponents.DotNetBar.ItemContainer();
			this.buttonItemPrintReport = new DevComponents.DotNetBar.ButtonItem();
			this.buttonItemPrintPreviewReport = new DevComponents.DotNetBar.ButtonItem();
			((System.ComponentModel.ISupportInitialize)(this.toolbar1)).BeginInit();
			this.SuspendLayout();
			// 
			// timerVoiceStop
			// 
			this.timerVoiceStop.Tick += new System.EventHandler(this.timerVoiceStop_Tick);
			// 
			// toolbar1
			// 
			this.toolbar1.Items.AddRange(new DevComponents.DotNetBar.BaseItem[] {
			this.ribbonBarDataset,
			this.ribbonBarSnapshot,
			this.ribbonBarReport});
			this.toolbar1.Location = new System.Drawing.Point(29, 470);
			this.toolbar1.Name = "toolbar1";
			this.toolbar1.Size = new System.Drawing.Size(496, 40);
			this.toolbar1.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2003;
			this.toolbar1.TabIndex = 5;
			this.toolbar1.TabStop = false;
			this.toolbar1.Visible = false;
			// 
			// ribbonBarDataset
			// 
			this.ribbonBarDataset.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical;
			this.ribbonBarDataset.MinimumSize = new System.Drawing.Size(0, 0);
			this.ribbonBarDataset.Name = "ribbonBarDataset";
			this.ribbonBarDataset.SubItems.AddRange(new DevComponents.DotNetBar.BaseItem[] {
			this.itemContainerDataset1,
			this.itemContainerDataset2});
			// 
			// itemContainerDataset1
			// 
			this.itemContainerDataset1.BeginGroup = true;
			this.itemContainerDataset1.HorizontalItemAlignment = DevComponents.DotNetBar.eHorizontalItemsAlignment.Center;
			this.itemContainerDataset1.MinimumSize = new System.Drawing.Size(0, 0);
			this.itemContainerDataset1.Name = "itemContainerDataset1";
			this.itemContainerDataset1.SubItems.AddRange(new DevComponents.DotNetBar.BaseItem[] {
			this.labelItemDataset});
			// 
			// labelItemDataset
			// 
			this.labelItemDataset.BorderType = DevComponents.DotNetBar.eBorderType.None;
			this.labelItemDataset.ForeColor = System.Drawing.Color.Gray;
			this.labelItemDataset.Name = "labelItemDataset";
			this.labelItemDataset.Text = "ribbonBarDataset";
			// 
			// itemContainerDataset2
			// 
			this.itemContainerDataset2.MinimumSize = new System.Drawing.Size(0, 0);
			this.itemContainerDataset2.Name = "itemContainerDataset2";
			this.itemContainerDataset2.SubItems.AddRange(new DevComponents.DotNetBar.BaseItem[] {
			this.buttonItemExportCSV,
			this.buttonItemOpenInExcel,
			this.buttonItemOpenInWord,
			this.buttonItemDelete});
			// 
			// buttonItemExportCSV
			// 
			this.buttonItemExportCSV.Enabled = false;
			this.buttonItemExportCSV.Name = "buttonItemExportCSV";
			this.buttonItemExportCSV.Text = "CSV";
			this.buttonItemExportCSV.Click += new System.EventHandler(this.buttonItemExportCSV_Click);
			// 
			// buttonItemOpenInExcel
			// 
			this.buttonItemOpenInExcel.Enabled = false;
			this.buttonItemOpenInExcel.Name = "buttonItemOpenInExcel";
			this.buttonItemOpenInExcel.Text = "Excel";
			this.buttonItemOpenInExcel.Click += new System.EventHandler(this.buttonItemOpenInExcel_Click);
			// 
			// buttonItemOpenInWord
			// 
			this.buttonItemOpenInWord.Enabled = false;
			this.buttonItemOpenInWord.Name = "buttonItemOpenInWord";
			this.buttonItemOpenInWord.Text = "Word";
			this.buttonItemOpenInWord.Click += new System.EventHandler(this.buttonItemOpenInWord_Click);
			// 
			// buttonItemDelete
			// 
			this.buttonItemDelete.Enabled = false;
			this.buttonItemDelete.Name = "buttonItemDelete";
			this.buttonItemDelete.Text = "Delete";
			this.buttonItemDelete.Click += new System.EventHandler(this.buttonItemDelete_Click);
			// 
			// ribbonBarSnapshot
			// 
			this.ribbonBarSnapshot.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical;
			this.ribbonBarSnapshot.MinimumSize = new System.Drawing.Size(0, 0);
			this.ribbonBarSnapshot.Name = "ribbonBarSnapshot";
			this.ribbonBarSnapshot.SubItems.AddRange(new DevComponents.DotNetBar.BaseItem[] {
			this.itemContainerSnapshot1,
			this.itemContainerSnapshot2});
			// 
			// itemContainerSnapshot1
			// 
			this.itemContainerSnapshot1.BeginGroup = true;
			this.itemContainerSnapshot1.HorizontalItemAlignment = DevComponents.DotNetBar.eHorizontalItemsAlignment.Center;
			this.itemContainerSnapshot1.MinimumSize = new System.Drawing.Size(0, 0);
			this.itemContainerSnapshot1.Name = "itemContainerSnapshot1";
			this.itemContainerSnapshot1.SubItems.AddRange(new DevComponents.DotNetBar.BaseItem[] {
			this.labelItemSnapshot});
			// 
			// labelItemSnapshot
			// 
			this.labelItemSnapshot.BorderType = DevComponents.DotNetBar.eBorderType.None;
			this.labelItemSnapshot.ForeColor = System.Drawing.Color.Gray;
			this.labelItemSnapshot.Name = "labelItemSnapshot";
			this.labelItemSnapshot.Text = "ribbonBarSnapshot";
			// 
			// itemContainerSnapshot2
			// 
			this.itemContainerSnapshot2.MinimumSize = new System.Drawing.Size(0, 0);
			this.itemContainerSnapshot2.Name = "itemContainerSnapshot2";
			this.itemContainerSnapshot2.SubItems.AddRange(new DevComponents.DotNetBar.BaseItem[] {
			this.buttonItemCopyScreen,
			this.buttonItemPrintScreen});
			// 
			// buttonItemCopyScreen
			// 
			this.buttonItemCopyScreen.Name = "buttonItemCopyScreen";
			this.buttonItemCopyScreen.Text = "Copy";
			this.buttonItemCopyScreen.Click += new System.EventHandler(this.buttonItemCopyScreen_Click);
			// 
			// buttonItemPrintScreen
			// 
			this.buttonItemPrintScreen.Name = "buttonItemPrintScreen";
			this.buttonItemPrintScreen.Text = "Print";
			this.buttonItemPrintScreen.Click += new System.EventHandler(this.buttonItemPrintScreen_Click);
			// 
			// ribbonBarReport
			// 
			this.ribbonBarReport.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical;
			this.ribbonBarReport.MinimumSize = new System.Drawing.Size(0, 0);
			this.ribbonBarReport.Name = "ribbonBarReport";
			this.ribbonBarReport.SubItems.AddRange(new DevComponents.DotNetBar.BaseItem[] {
			this.itemContainerReport1,
			this.itemContainerReport2});
			// 
			// itemContainerReport1
			// 
			this.itemContainerReport1.BeginGroup = true;
			this.itemContainerReport1.HorizontalItemAlignment = DevComponents.DotNetBar.eHorizontalItemsAlignment.Center;
			this.itemContainerReport1.MinimumSize = new System.Drawing.Size(0, 0);
			this.itemContainerReport1.Name = "itemContainerReport1";
			this.itemContainerReport1.SubItems.AddRange(new DevComponents.DotNetBar.BaseItem[] {
			this.labelItemReport});
			// 
			// labelItemReport
			// 
			this.labelItemReport.BorderType = DevComponents.DotNetBar.eBorderType.None;
			this.labelItemReport.ForeColor = System.Drawing.Color.Gray;
			this.labelItemReport.Name = "labelItemReport";
			this.labelItemReport.Text = "ribbonBarReport";
			// 
			// itemContainerReport2
			// 
			this.itemContainerReport2.MinimumSize = new System.Drawing.Size(0, 0);
			this.itemContainerReport2.Name = "itemContainerReport2";
			this.itemContainerReport2.SubItems.AddRange(new DevComponents.DotNetBar.BaseItem[] {
			this.buttonItemPrintReport,
			this.buttonItemPrintPreviewReport});
			// 
			// buttonItemPrintReport
			// 
			this.buttonItemPrintReport.Enabled = false;
			this.buttonItemPrintReport.Name = "buttonItemPrintReport";
			this.buttonItemPrintReport.Text = "Report";
			this.buttonItemPrintReport.Click += new System.EventHandler(this.buttonItemPrintReport_Click);
			// 
			// buttonItemPrintPreviewReport
			// 
			this.buttonItemPrintPreviewReport.Enabled = false;
			this.buttonItemPrintPreviewReport.Name = "buttonItemPrintPreviewReport";
			this.buttonItemPrintPreviewReport.Text = "Prev";
			this.buttonItemPrintPreviewReport.Click += new System.EventHandler(this.buttonItemPrintPreviewReport_Click);
			// 
			// TaskViewContainerDatabase
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
			this.Controls.Add(this.toolbar1);
			this.Name = "TaskViewContainerDatabase";
			this.Load += new System.EventHandler(this.TaskViewContainerDatabase_Load);
			((System.ComponentModel.ISupportInitialize)(this.toolbar1)).EndInit();
			this.ResumeLayout(false);

		}
		#endregion
	}
}
