using System;
using System.Windows.Forms;
using System.Globalization;
using System.Drawing;
using System.Drawing.Printing;
using DevComponents.DotNetBar;
using System.ComponentModel;
using System.Media;
using Jalvanor.Datasets.NBM;
using Jalvanor.DeviceCommunication;
using Jalvanor.DeviceCommunication.NBM;
using Jalvanor.DatasetArchive;
using Jalvanor.DatasetArchive.NBM;
using Jalvanor.Site;

namespace Jalvanor.NBM_TS
{
	/// <summary>
	/// Task View Container for Datalogger datasets
	/// </summary>
	public class TaskViewContainerDatalogger: TaskViewContainerCommBase
	{
		//Private Types...................................
		//...............................................
		private delegate void AfterReadOutOfSelectedDatasetsDelegate();
		private enum teVoiceComment {NOT_AVAILABLE, NOT_READ_OUT, READ_OUT}

		//Private Attributes...............................
		//.................................................
		private System.Windows.Forms.Timer timerVoiceStop;
		private DevComponents.DotNetBar.Bar toolbar1;
		private DevComponents.DotNetBar.ItemContainer ribbonBarDataset;
		private DevComponents.DotNetBar.ItemContainer itemContainerDataset1;
		private DevComponents.DotNetBar.LabelItem labelItemDataset;
		private DevComponents.DotNetBar.ItemContainer itemContainerDataset2;
		private DevComponents.DotNetBar.ButtonItem buttonItemExportCSV;
		private DevComponents.DotNetBar.ButtonItem buttonItemOpenInExcel;
		private DevComponents.DotNetBar.ButtonItem buttonItemSaveToDB;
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
		private DevComponents.DotNetBar.ButtonItem buttonItemOpenInWord;
		private System.ComponentModel.IContainer components;
		private System.Windows.Forms.Timer timerTimeToDisplay;

		private IndexDatalogger m_Index = new IndexDatalogger();
		private int m_nCmdQueueGroupID = 49128;
		private int m_nDLNumber = -1;
		private ExportImportProgressBox m_ImportBox = new ExportImportProgressBox();
		private TaskViewContainerDatalogger.AfterReadOutOfSelectedDatasetsDelegate AfterReadOutOfSelectedDatasets;
		private ItemContainer[] m_aToolBarGroups;
		private int m_nExportCounter;
		private bool m_fCurrentDSExported;
		private TaskViewDatasetBase[] m_aTaskViews;
		private System.Windows.Forms.UserControl m_ViewOptionsControl;
		private bool m_fActive;
		private CDataset m_CurrentDataset;
		private CGetDLInfoCmd m_GetDLInfoCmd;
		private CGetDLDataCmd m_GetDLDataCmdMarked;
		private CGetDLVoiceCmd m_GetDLVoiceCmdMarked;
		private CGetDLDataCmd m_GetDLDataCmdSelected;
		private CGetDLVoiceCmd m_GetDLVoiceCmdSelected;
		private TextCommentChangedDelegate m_TextCommentChanged;
		private AddressChangedDelegate m_AddressChanged;
		private ImageChangedDelegate m_ImageChanged;
		private int m_nReadOutDLInfos;
		private CDataset[] m_aDatasets;
		private teVoiceComment[] m_aeVoiceComments;
		private bool[] m_afAddressAutoFilled;
		private int m_nSaveIndex;
		private string m_strIndexEntryCorrupt;
		private bool m_fCorruptDatasets;
		private bool m_fNeedVoiceSelected;
		private int m_nCountSelected;
		private float m_rFreeMem;
		private System.Data.DataTable m_DataTableIndex;
		private bool m_fPrinterAvailable;
		private int m_nDatasetIndexToDisplay;

		//Construction.....................................
		//.................................................
		/// <summary>
		/// Construction
		/// </summary>
		public TaskViewContainerDatalogger()
		{
			InitializeComponent();

			//images are not assigned by the designer, maybe due to missing support for Byte[] resources
			buttonItemExportCSV.Text = string.Empty;
			buttonItemOpenInWord.Text = string.Empty;
			buttonItemOpenInExcel.Text = string.Empty;
			buttonItemSaveToDB.Text = string.Empty;
			buttonItemCopyScreen.Text = string.Empty;
			buttonItemPrintScreen.Text = string.Empty;
			buttonItemPrintReport.Text = string.Empty;
			buttonItemPrintPreviewReport.Text = string.Empty;
			buttonItemExportCSV.Image = global::Jalvanor.Properties.Resources.CSV_Export;
			buttonItemOpenInWord.Image = global::Jalvanor.Properties.Resources.Word_32;
			buttonItemOpenInExcel.Image = global::Jalvanor.Properties.Resources.Open_with_Excel;
			buttonItemSaveToDB.Image = global::Jalvanor.Properties.Resources.Save;
			buttonItemCopyScreen.Image = global::Jalvanor.Properties.Resources.Screen2Clip;
			buttonItemPrintScreen.Image = global::Jalvanor.Properties.Resources.Screen2Printer;
            buttonItemPrintReport.Image = global::Jalvanor.Properties.Resources.Report_Wizard;
            buttonItemPrintPreviewReport.Image = global::Jalvanor.Properties.Resources.PrintPreview;

			//this control holds the active dataset view's view options control
			m_ViewOptionsControl = new System.Windows.Forms.UserControl();
			m_ViewOptionsControl.Dock = System.Windows.Forms.DockStyle.Fill;
			m_ViewOptionsControl.BackColor = System.Drawing.Color.White;
			
			//fill the array after the controls instanciacion
			m_aToolBarGroups = new ItemContainer[]{ribbonBarDataset, ribbonBarSnapshot, ribbonBarCommunication, ribbonBarReport};

			//Message for DL Infos
			m_GetDLInfoCmd = new CGetDLInfoCmd();
			m_GetDLInfoCmd.ResponseHandler = new ResponseHandlerDelegate(HandleGetDLInfo);

			//Messages for actively marked DS
			m_GetDLDataCmdMarked = new CGetDLDataCmd();
			m_GetDLDataCmdMarked.ResponseHandler = new ResponseHandlerDelegate(HandleGetDLDataMarked);
			m_GetDLVoiceCmdMarked = new CGetDLVoiceCmd();
			m_GetDLVoiceCmdMarked.ResponseHandler = new ResponseHandlerDelegate(HandleGetDLVoiceMarked);

			//Messages for checked DS
			m_GetDLDataCmdSelected = new CGetDLDataCmd();
			m_GetDLDataCmdSelected.ResponseHandler = new ResponseHandlerDelegate(HandleGetDLDataSelected);
			m_GetDLVoiceCmdSelected = new CGetDLVoiceCmd();
			m_GetDLVoiceCmdSelected.ResponseHandler = new ResponseHandlerDelegate(HandleGetDLVoiceSelected);

			//delegates for comment-changed- and image-changed-events
			m_TextCommentChanged = new TextCommentChangedDelegate(DS_TextCommentChanged);
			m_AddressChanged = new AddressChangedDelegate(DS_AddressChanged);
			m_ImageChanged = new ImageChangedDelegate(DS_ImageChanged);
		}

		//Public Overridden Properties.....................
		//.................................................
		/// <summary>
		/// caption of task view, to be displayed on application's main menu
		/// </summary>
		public override string Caption
		{
			get { return CDictionary.GetDictionaryEntry("TVCDataloggerCaption"); }
		}
		/// <summary>
		/// must return an unique number of equal or greater than 20
		/// </summary>
		public override int Identifier
		{
			get { return 20; }
		}
		/// <summary>
		/// must return a control to be displayed in the application's dock window "index"
		/// (if null, will not be displayed)
		/// </summary>
		public override System.Windows.Forms.UserControl DockWindowIndexContent
		{
			get { return m_Index;}
		}
		/// <summary>
		/// must return a control to be displayed in the application's dock window "view options"
		/// (if null, will not be displayed)
		/// </summary>
		public override System.Windows.Forms.UserControl DockWindowViewOptionsContent
		{
			get{ return m_ViewOptionsControl;}
		}
		/// <summary>
		/// must return a list of item containers to be displayed in the application's toolbar
		/// (if null or empty, will not be displayed)
		/// </summary>
		public override ItemContainer[] ToolBarGroups
		{
			get { return m_aToolBarGroups; }
		}

		//Event Handlers...................................
		//.................................................
		/// <summary>
		/// is invoked before the active tab will be changed, because another tab is clicked
		/// </summary>
		protected override void SelectedTabChanging(TabStripTabChangingEventArgs e)
		{
		}
		/// <summary>
		/// is invoked after another tab was selected, it's the next active tab
		/// </summary>
		protected override void SelectedTabChanged(TabStripTabChangedEventArgs e)
		{
			m_ViewOptionsControl.Controls.Clear();
			TaskViewDatasetBase tvdb = e.NewTab.Tag as TaskViewDatasetBase;
			if(tvdb == null)
				return;
			if(tvdb.DockWindowViewOptionsContent != null)
				m_ViewOptionsControl.Controls.Add(tvdb.DockWindowViewOptionsContent);
		}

		//Public Overridden Events........................
		//................................................
		/// <summary>
		/// will be invoked after the current language was changed,
		/// so multilingual texts have to be assigned to controls during execution
		/// </summary>
		protected override void AssignMultilingualTexts()
		{
			base.AssignMultilingualTexts();

			//Multilingual Texts..................
			m_strIndexEntryCorrupt = CDictionary.GetDictionaryEntry("CORRUPT");

			labelItemDataset.Text = CDictionary.GetDictionaryEntry(ribbonBarDataset.Name);
			buttonItemExportCSV.Tooltip = CDictionary.GetDictionaryEntry(buttonItemExportCSV.Name);
			buttonItemOpenInWord.Tooltip = CDictionary.GetDictionaryEntry(buttonItemOpenInWord.Name);
			buttonItemOpenInExcel.Tooltip = CDictionary.GetDictionaryEntry(buttonItemOpenInExcel.Name);
			buttonItemSaveToDB.Tooltip = CDictionary.GetDictionaryEntry(buttonItemSaveToDB.Name);
			labelItemSnapshot.Text = CDictionary.GetDictionaryEntry(ribbonBarSnapshot.Name);
			buttonItemCopyScreen.Tooltip = CDictionary.GetDictionaryEntry(buttonItemCopyScreen.Name);
			buttonItemPrintScreen.Tooltip = CDictionary.GetDictionaryEntry(buttonItemPrintScreen.Name);
			labelItemReport.Text = CDictionary.GetDictionaryEntry(ribbonBarReport.Name);
			buttonItemPrintPreviewReport.Tooltip = CDictionary.GetDictionaryEntry(buttonItemPrintPreviewReport.Name);
			buttonItemPrintReport.Tooltip = CDictionary.GetDictionaryEntry(buttonItemPrintReport.Name);

			//Index clearing..................
			m_Index.DevicePN = string.Empty;
			m_Index.DeviceSN = string.Empty;
			m_Index.CalibrationDate = string.Empty;
			m_Index.FreeMemory = string.Empty;
			m_Index.NoOfIndices = string.Empty;
		}
		/// <summary>
		/// load all task views after language was set
		/// </summary>
		private void LoadTaskViews()
		{
			m_aTaskViews = new TaskViewDatasetBase[]
				{
					new TaskViewValuesDL(), 
					new TaskViewChartDL(),
					new TaskViewInfoDL(),
					new TaskViewGeneralDL()
				};
		}
		/// <summary>
		/// will be get active, because user has selected this task and
		/// it was inactive before
		/// have to refresh all displayed values,
		/// disable/enable menu entries and so on....
		/// </summary>
		public override void BecomeActive()
		{
			base.BecomeActive();
			m_fActive = true;
			if(m_nCountSelected > 0)
				buttonItemExportCSV.Enabled = true;
			else
				buttonItemExportCSV.Enabled = false;
			if(CSharedObjects.IsWordAvailable && m_nCountSelected > 0)
				buttonItemOpenInWord.Enabled = true;
			else
				buttonItemOpenInWord.Enabled = false;
			if(CSharedObjects.IsExcelAvailable && m_nCountSelected > 0)
				buttonItemOpenInExcel.Enabled = true;
			else
				buttonItemOpenInExcel.Enabled = false;
			if(m_fPrinterAvailable && m_nCountSelected > 0)
				buttonItemPrintReport.Enabled = true;
			else
				buttonItemPrintReport.Enabled = false;
			buttonItemPrintPreviewReport.Enabled = buttonItemPrintReport.Enabled;
			if(CSharedObjects.CommManager.IsConnected == false)
			{
				ClearIndex();
				AutoConnect();
			}
			else
			{
				if(CSharedObjects.CommManager.IsConnected == true && m_nDLNumber < 0 && CSharedObjects.ConnectedDeviceIs550)
					StartReadOutDSInfos();
			}
		}
		/// <summary>
		/// will be active no more, because user has selected ANOTHER task,
		/// have to free all helper data structures (etc.), if necessary
		/// </summary>
		/// <returns>true, if detaching from current task view was no problem</returns>
		public override bool BecomeInactive()
		{
			if(base.BecomeInactive() == false)
				return false;
			System.Windows.Forms.DialogResult dr = System.Windows.Forms.DialogResult.Yes;
			if(m_nCountSelected > 0)
				dr = YesNoBox.ShowDialog(CDictionary.GetDictionaryEntry("SelectedDSsQuestion"), 
					CDictionary.GetDictionaryEntry("MainFormTitle"),
					YesNoBox.teDefaultButton.SECOND);
			if(dr == System.Windows.Forms.DialogResult.Yes)
			{
				if(CSharedObjects.CommManager.IsCmdQueueLocked)
					CSharedObjects.CommManager.UnlockCmdQueue(m_nCmdQueueGroupID);
				m_fActive = false;
				return true;
			}
			else
				return false;
		}
		/// <summary>
		/// register to application level events and manager events
		/// </summary>
		protected override void RegisterToEvents() 
		{
			base.RegisterToEvents();

			//events raised by application
			CSharedObjects.MainFormInitialCmdsFinished += new MainFormInitialCmdsFinishedDelegate(MainForm_InitialCmdsFinished);

			//events raised by manager
			CSharedObjects.CommManager.Disconnected += new Jalvanor.DeviceCommunication.NBM.DisconnectedDelegate(CommManager_Disconnected);

			//events raised by shared objects
			CSharedObjects.DateFormatChanged += new DateFormatChangedDelegate(HandleDateFormatChanged);

			//events raised by dataset archiv
			CSharedObjects.DatasetArchive.DatasetArchiveOpened += new DatasetArchiveOpenedDelegate(DatasetArchive_Opened);
			CSharedObjects.DatasetArchive.DatasetArchiveClosed += new DatasetArchiveClosedDelegate(DatasetArchive_Closed);

			//events raised by index
			m_Index.MarkedDatasetChanged += new MarkedDatasetChangedDelegate(Index_MarkedDatasetChanged);
			m_Index.ColumnSelectedClicked += new ColumnSelectedClickedDelegate(Index_ColumnSelectedClicked);
			m_Index.PlayInfoClicked += new PlayInfoButtonClickedDelegate(Index_PlayInfoClicked);
			m_Index.StopInfoClicked += new StopInfoButtonClickedDelegate(Index_StopInfoClicked);

			//events raised by site auto fill
			CSiteAutoFill.SitesModified +=new SitesModifiedDelegate(CSiteAutoFill_SitesModified);
		}
		/// <summary>
		/// this procedure does all what's needed for getting all
		/// Datalogger Infos from a currently connected DLN 550, starting
		/// reading out the index, filling the table and sending 
		/// the DataTable as the one and only data source to the index
		/// </summary>
		private void StartReadOutDSInfos()
		{
			ClearIndex();
			CGetDLFreeMemCmd cmdFreeMem = new CGetDLFreeMemCmd();
			cmdFreeMem.ResponseHandler = new ResponseHandlerDelegate(HandleGetFreeMem);
			CSharedObjects.CommManager.EnqueueCmd(0, cmdFreeMem);
		}
		/// <summary>
		/// set the items in the index to default, without values
		/// </summary>
		private void ClearIndex()
		{
			m_Index.m_fDeSelectAll = true;
			m_aDatasets = null;
			m_aeVoiceComments = null;
			m_afAddressAutoFilled = null;
			m_Index.DevicePN = string.Empty;
			m_Index.DeviceSN = string.Empty;
			m_Index.CalibrationDate = string.Empty;
			m_Index.FreeMemory = string.Empty;
			m_Index.NoOfIndices = string.Empty;
			m_nCountSelected = 0;
			buttonItemExportCSV.Enabled = false;
			buttonItemOpenInWord.Enabled = false;
			buttonItemOpenInExcel.Enabled = false;
			buttonItemSaveToDB.Enabled = false;
			buttonItemPrintPreviewReport.Enabled = false;
			buttonItemPrintReport.Enabled = false;
			if(m_DataTableIndex != null)
				m_DataTableIndex.Rows.Clear();
		}
		private void SetColSelected(int RowIndex, bool Value)
		{
			int nCol = m_DataTableIndex.Columns.IndexOf("Selected");
			bool fOldValue = (bool)m_DataTableIndex.Rows[RowIndex][nCol];
			if(Value != fOldValue)
			{
				m_DataTableIndex.Rows[RowIndex][nCol] = Value;
				if(Value == true)
					m_nCountSelected++;
				else
					m_nCountSelected--;
				if(m_nCountSelected > 0)
				{
					buttonItemExportCSV.Enabled = true;
					if(CSharedObjects.IsWordAvailable)
						buttonItemOpenInWord.Enabled = true;
					if(CSharedObjects.IsExcelAvailable)
						buttonItemOpenInExcel.Enabled = true;
					if(CSharedObjects.DatasetArchive.IsOpened)
						buttonItemSaveToDB.Enabled = true;
					if(m_fPrinterAvailable)
					{
						buttonItemPrintReport.Enabled = true;
						buttonItemPrintPreviewReport.Enabled = true;
					}
				}
				else
				{
					buttonItemExportCSV.Enabled = false;
					buttonItemOpenInWord.Enabled = false;
					buttonItemOpenInExcel.Enabled = false;
					buttonItemSaveToDB.Enabled = false;
					buttonItemPrintReport.Enabled = false;
					buttonItemPrintPreviewReport.Enabled = buttonItemPrintReport.Enabled;
				}
			}
		}

		//Event Handlers for Communication Manager........
		//................................................
		/// <summary>
		/// gets called when the dataset archive has been opened
		/// </summary>
		private void DatasetArchive_Opened(CDatasetArchive sender, EventArgs e)
		{
			if(m_nCountSelected > 0)
				buttonItemSaveToDB.Enabled = true;
		}
		/// <summary>
		/// gets called when the dataset archive has been closed
		/// </summary>
		private void DatasetArchive_Closed(CDatasetArchive sender, EventArgs e)
		{
			buttonItemSaveToDB.Enabled = false;
		}
		/// <summary>
		/// event is invoked if all initial commands were finished
		/// </summary>
		private void MainForm_InitialCmdsFinished(EventArgs e)
		{
			if(m_fActive == true && CSharedObjects.ConnectedDeviceIs550)
				StartReadOutDSInfos();
		}
		/// <summary>
		/// event is invoked if a device will be disconnected
		/// </summary>
		private void CommManager_Disconnected(CCommunicationManager sender, EventArgs e)
		{
			m_ViewOptionsControl.Enabled = true;
			m_Index.Enabled = true;
			ClearIndex();
			m_nDLNumber = -1;
		}
		/// <summary>
		/// this one gets called by CSharedObjects if the DateFormat was changed
		/// </summary>
		private void HandleDateFormatChanged(System.EventArgs e)
		{
			if(m_nDLNumber >= 0)
				m_Index.CalibrationDate = CSharedObjects.ConnectedDeviceCalibrationDate.ToString(
					CApplicationSettings.DateFormat, CSharedObjects.DateTimeFormatInfo);
		}
		/// <summary>
		/// if free memory data value of datalogger 550 was received,
		/// have to request the number of existing datasets
		/// </summary>
		private void HandleGetFreeMem(CResponse Resp)
		{
			CSingleResp resp = (CSingleResp)Resp;
			m_rFreeMem = resp.rParam01;

			CGetDLNumberCmd cmdDLNumber = new CGetDLNumberCmd();
			cmdDLNumber.ResponseHandler = new ResponseHandlerDelegate(HandleGetDLNumber);
			CSharedObjects.CommManager.EnqueueCmd(0, cmdDLNumber);
		}
		/// <summary>
		/// if requested number of existing datasets was successfully retrieved,
		/// have to create some helper data structures and read out 
		/// the next single dataset information, after filling index with filled up infos
		/// if there are no datasets, only the index infos are filled
		/// </summary>
		private void HandleGetDLNumber(CResponse Resp)
		{
			CIntegerResp resp = (CIntegerResp)Resp;
			m_nDLNumber = resp.nParam01;
			if(m_nDLNumber > 0)
			{
				m_aDatasets = new CDataset[m_nDLNumber];
				m_aeVoiceComments = new teVoiceComment[m_nDLNumber];
				m_afAddressAutoFilled = new bool[m_nDLNumber];
				CSharedObjects.CommManager.LockCmdQueue(m_nCmdQueueGroupID);
				m_nReadOutDLInfos = 1;
				m_GetDLInfoCmd.Index = m_nReadOutDLInfos;
				CSharedObjects.CommManager.EnqueueCmd(m_nCmdQueueGroupID, m_GetDLInfoCmd);
			}
			else //this is an empty device
				FillIndexInfos();
		}
		/// <summary>
		/// if all dataset infos could be read out, is called as last step of 
		/// infos read out, also if dataset count is 0, no further cmds
		/// </summary>
		private void FillIndexInfos()
		{
			m_Index.DeviceSN = CSharedObjects.ConnectedDeviceSerialNumber;
			m_Index.DevicePN = CSharedObjects.ConnectedDeviceProductName;
			m_Index.CalibrationDate = CSharedObjects.ConnectedDeviceCalibrationDate.ToString(
				CApplicationSettings.DateFormat, CSharedObjects.DateTimeFormatInfo);
			m_Index.NoOfIndices = m_nDLNumber.ToString();
			m_Index.FreeMemory = m_rFreeMem.ToString("0.#", CSharedObjects.NumberFormatInfo) + "%";
		}
		/// <summary>
		/// after requested number of existing datasets was successfully retrieved,
		/// have to create some helper data structures and read out the next single dataset information,
		/// finally fill a table with DS infos and send it to the index
		/// scan the table for corrupt datasets and show message, if there are some
		/// </summary>
		private void HandleGetDLInfo(CResponse Resp)
		{
			if(m_afAddressAutoFilled == null || m_afAddressAutoFilled.Length == 0)
				return;
			CDLInfoResp resp = (CDLInfoResp)Resp;
			m_afAddressAutoFilled[m_nReadOutDLInfos-1] = false;
			if(resp.IsDatasetCorrupt == true)
			{
				m_fCorruptDatasets = true;
				System.Data.DataRow row = m_DataTableIndex.NewRow();
				row["Index"] = m_nReadOutDLInfos;
				row["Mode"] = m_strIndexEntryCorrupt;
				m_DataTableIndex.Rows.Add(row);
			}
			else
			{
				if(resp.SuccessfullyParsed == false)
					return;
				//fill a row with dataset info fields
				System.Data.DataRow rowDatasetInfo = m_DataTableIndex.NewRow();
				rowDatasetInfo["Index"] = m_nReadOutDLInfos;
				rowDatasetInfo["Sub"] = resp.NoOfSubDatasets;
				rowDatasetInfo["Mode"] = CDictionary.GetDictionaryEntry(resp.DatasetType.ToString());
				if(resp.VoiceCommentAvailable == Constants.NBM.teNBM._ID_YES)
				{
					rowDatasetInfo["Info"] = true;
					m_aeVoiceComments[m_nReadOutDLInfos-1] = teVoiceComment.NOT_READ_OUT;
				}
				else
				{
					rowDatasetInfo["Info"] = false;
					m_aeVoiceComments[m_nReadOutDLInfos-1] = teVoiceComment.NOT_AVAILABLE;
				}
				rowDatasetInfo["DateTime"] = resp.StoringDateTime;
				//add row to table
				m_DataTableIndex.Rows.Add(rowDatasetInfo);
			}
			//read out of dataset info finished?
			m_nReadOutDLInfos++;
			if(m_nReadOutDLInfos <= m_nDLNumber)
			{
				if(CSharedObjects.CommManager.IsCmdQueueLocked)
				{
					m_GetDLInfoCmd.Index = m_nReadOutDLInfos;
					if(CSharedObjects.CommManager.EnqueueCmd(m_nCmdQueueGroupID, m_GetDLInfoCmd) == false)
					{
						ClearIndex();
						m_nDLNumber = -1;
					}
				}
				else
				{
					ClearIndex();
					m_nDLNumber = -1;
				}
			}
			else //read out finished, do finishing touches:
			{
				CSharedObjects.CommManager.UnlockCmdQueue(m_nCmdQueueGroupID);
				FillIndexInfos();
				if(m_fCorruptDatasets)
				{
					m_fCorruptDatasets = false;
					OKBox.ShowDialog(CDictionary.GetDictionaryEntry("CorruptDatasetsText"), 
						CDictionary.GetDictionaryEntry("MainFormTitle"), OKBox.teIcon.EXCLAMATION);
				}
				m_Index.MarkFirstRowInTable();
			}
		}
		private void DoCommonDSAssignment(ref CDataset ds)
		{
			ds.DatasetHeader.DeviceProductName = CSharedObjects.ConnectedDeviceProductName;
			ds.DatasetHeader.DeviceSerialNumber = CSharedObjects.ConnectedDeviceSerialNumber;
			CValuesChartHelpers.AssignDatasetZoom100Percent(ds);
			CValuesChartHelpers.ResetTempValues(ds.DatasetHeader);
			if(ds.DatasetHeader.HasGPS && CApplicationSettings.GPSSiteDataAutoFill)
			{
				m_afAddressAutoFilled[ds.Index] = true;
				System.Data.DataRow row = CSiteAutoFill.GetNearestSite(ds.DatasetHeader.GPSLatitude, 
					ds.DatasetHeader.GPSLongitude, CApplicationSettings.GPSSiteAutoFillRadius);
				if (row != null)
					ds.Address = (string)row["Site"];
			}
			//register to dataset events
			ds.TextCommentChanged += m_TextCommentChanged;
			ds.AddressChanged += m_AddressChanged;
			ds.ImageChanged += m_ImageChanged;
		}
		/// <summary>
		/// this procedure is specific for actively marked DS
		/// </summary>
		private void HandleGetDLDataMarked(CResponse Resp)
		{
			CDLDatasetResp resp = (CDLDatasetResp)Resp;
			m_ViewOptionsControl.Enabled = true;
			m_Index.Enabled = true;
			CSharedObjects.OnCommSequenceEnded();
			if(resp.IsDatasetCorrupt || !resp.SuccessfullyParsed)
			{
				foreach(TaskViewDatasetBase tvdb in m_aTaskViews)	//tell active task views to stop displaying a dataset
					tvdb.DatasetToDisplayChanged(null);
				m_CurrentDataset = null;
				if(resp.IsDatasetCorrupt)
				{
					OKBox.ShowDialog(CDictionary.GetDictionaryEntry("CorruptDatasetsText"), 
						CDictionary.GetDictionaryEntry("MainFormTitle"), 
						OKBox.teIcon.EXCLAMATION);
				}
				return;
			}
			CDataset ds = CDataset.OverwriteIndex(resp.Dataset, m_nSaveIndex);
			DoCommonDSAssignment(ref ds);
			m_aDatasets[m_nSaveIndex] = ds;
			foreach(TaskViewDatasetBase tvdb in m_aTaskViews)
				tvdb.DatasetToDisplayChanged(ds);
			m_CurrentDataset = ds;
			if(m_aeVoiceComments[m_nSaveIndex] != teVoiceComment.NOT_AVAILABLE)
				m_Index.ButtonPlayEnabled = true;
			m_Index.SetFocusToIndex();
		}
		/// <summary>
		/// this procedure is specific for actively marked DS
		/// </summary>
		private void HandleGetDLVoiceMarked(CResponse Resp)
		{
			CDLVoiceResp resp = (CDLVoiceResp)Resp;
			m_ViewOptionsControl.Enabled = true;
			m_Index.Enabled = true;
			CSharedObjects.OnCommSequenceEnded();
			if(resp.IsVoiceCorrupt)
			{
				OKBox.ShowDialog(CDictionary.GetDictionaryEntry("CorruptDatasetsText"), 
					CDictionary.GetDictionaryEntry("MainFormTitle"), 
					OKBox.teIcon.EXCLAMATION);
			}
			else if(resp.SuccessfullyParsed == true && m_aDatasets[m_nSaveIndex] != null)
			{
				m_aeVoiceComments[m_nSaveIndex] = teVoiceComment.READ_OUT;
				m_aDatasets[m_nSaveIndex].VoiceComment = resp.VoiceStream;
				timerVoiceStop.Interval = CTVCDataBaseLoggerHelper.PlayWaveStream(m_aDatasets[m_nSaveIndex].VoiceComment);
				timerVoiceStop.Enabled = true;
				m_Index.ButtonStopEnabled = true;
			}
		}
		private void HandleGetDLDataSelected(CResponse Resp)
		{
			CDLDatasetResp resp = (CDLDatasetResp)Resp;
			if(resp.IsDatasetCorrupt == true)
			{
				m_fCorruptDatasets = true;
				m_nSaveIndex++;
				ReadOutSelectedDatasets();
			}
			else if(resp.SuccessfullyParsed == true)
			{
				CDataset ds = CDataset.OverwriteIndex(resp.Dataset, m_nSaveIndex);
				DoCommonDSAssignment(ref ds);
				m_aDatasets[m_nSaveIndex] = ds;
				if(m_fNeedVoiceSelected == false) //if voice is needed, stay here to read out the voice next
					m_nSaveIndex++;
				ReadOutSelectedDatasets();
			}
			else
			{
				m_ViewOptionsControl.Enabled = true;
				m_Index.Enabled = true;
				CSharedObjects.OnCommSequenceEnded();
			}
		}
		private void HandleGetDLVoiceSelected(CResponse Resp)
		{
			CDLVoiceResp resp = (CDLVoiceResp)Resp;
			if(resp.IsVoiceCorrupt == true)
			{
				m_fCorruptDatasets = true;
				m_nSaveIndex++;
				ReadOutSelectedDatasets();
			}
			else if(resp.SuccessfullyParsed == true)
			{
				if(m_aDatasets[m_nSaveIndex] != null)
				{
					m_aeVoiceComments[m_nSaveIndex] = teVoiceComment.READ_OUT;
					m_aDatasets[m_nSaveIndex].VoiceComment = resp.VoiceStream;
				}
				m_nSaveIndex++;
				ReadOutSelectedDatasets();
			}
			else
			{
				m_ViewOptionsControl.Enabled = true;
				m_Index.Enabled = true;
				CSharedObjects.OnCommSequenceEnded();
			}
		}
		//Event Handlers for datasets..................
		//.............................................
		private void DS_TextCommentChanged(CDataset Dataset)
		{
			string str = Dataset.TextComment;
			if(str.Length > 20)
				str = str.Substring(0, 20);
			m_DataTableIndex.Rows[Dataset.Index]["Comment"] = str;
            if (Dataset.TextComment != string.Empty)
                SetColSelected(Dataset.Index, true);
		}
		private void DS_AddressChanged(CDataset Dataset)
		{
			m_afAddressAutoFilled[Dataset.Index] = false;
            if (Dataset.Address != string.Empty)
                SetColSelected(Dataset.Index, true);
		}
		private void DS_ImageChanged(CDataset Dataset, ImageChangedEventArgs e)
		{
            if(Dataset.HasImages)
                SetColSelected(Dataset.Index, true);
		}
		//Events from designer.........................
		//.............................................
		private void TaskViewContainerDatalogger_Load(object sender, System.EventArgs e)
		{
			//the table to be displayed will be needed at first time index is displayed, 
			//so create here and assign static values
			m_Index.Dock = System.Windows.Forms.DockStyle.Fill;
			LoadTaskViews();
			CreateTabsAndShowTabControl(m_aTaskViews);

			//we need to know if a printer is installed
			m_fPrinterAvailable = System.Drawing.Printing.PrinterSettings.InstalledPrinters.Count > 0;
			buttonItemPrintScreen.Enabled = m_fPrinterAvailable;

			//don't initialize more than once
			if(m_DataTableIndex == null)
			{
				CTVCDataBaseLoggerHelper.InitDataTable(ref m_DataTableIndex);
				m_Index.AssignDataSource(m_DataTableIndex);

				//index must be added to container AFTER view options, 
				//otherwise it won't be displayed after a tab change
				Controls.Add(m_Index);
			}
		}
		/// <summary>
		/// gets called by the index if another dataset should be shown in the active task view
		/// </summary>
		private void Index_MarkedDatasetChanged(IndexBase sender, IndexEventArgs e)
		{
			timerTimeToDisplay.Enabled = false;
			m_Index.ButtonPlayEnabled = false;
			if(e.DatasetIndex == -1)
			{
				foreach(TaskViewDatasetBase tvdb in m_aTaskViews)	//tell active task views to stop displaying a dataset
					tvdb.DatasetToDisplayChanged(null);
				m_CurrentDataset = null;
				return;
			}
			if(m_aDatasets == null || e.DatasetIndex > m_aDatasets.Length)
			{
				e.Handled = false;	//so index is not allowed to change as user expects
				return;				//this occurs if user clicks the index while another task view is active
			}
			m_nDatasetIndexToDisplay = e.DatasetIndex-1;
			if(m_aDatasets[m_nDatasetIndexToDisplay] == null && CSharedObjects.CommManager.IsCmdQueueLocked)
			{
				foreach(TaskViewDatasetBase tvdb in m_aTaskViews)	//tell active task views to stop displaying a dataset
					tvdb.DatasetToDisplayChanged(null);
				m_CurrentDataset = null;
				e.Handled = false;	//so index is not allowed to change as user expects
				return;
			}
			timerTimeToDisplay.Enabled = true;
		}
		private void ItIsTimeToDisplayTheDataset()
		{
			int nCurrentDatasetIndex = m_nDatasetIndexToDisplay;
			if(m_aDatasets[nCurrentDatasetIndex] != null)
			{
				//dataset already read out, so take it:
				CDataset ds = m_aDatasets[nCurrentDatasetIndex];
				CValuesChartHelpers.AssignDatasetZoom100Percent(ds);
				CValuesChartHelpers.ResetTempValues(ds.DatasetHeader);
				foreach(TaskViewDatasetBase tvdb in m_aTaskViews)
					tvdb.DatasetToDisplayChanged(ds);
				m_CurrentDataset = ds;
				if(m_aeVoiceComments[nCurrentDatasetIndex] != teVoiceComment.NOT_AVAILABLE)
					m_Index.ButtonPlayEnabled = true;
			}
			else
			{
				//read out the dataset now:
				m_nSaveIndex = nCurrentDatasetIndex;
				m_GetDLDataCmdMarked.Index = nCurrentDatasetIndex+1;
				if(CSharedObjects.CommManager.EnqueueCmd(0, m_GetDLDataCmdMarked))
				{
					m_ViewOptionsControl.Enabled = false;
					m_Index.Enabled = false;
					CSharedObjects.OnCommSequenceStarting();
				}
			}
		}
		private void Index_ColumnSelectedClicked(IndexBase sender, IndexEventArgs e)
		{
			int nCurrentDatasetIndex = e.DatasetIndex-1;
			//if the item will be deselected and comment or images are available, ask if you want that
			bool fSelected = (bool)m_DataTableIndex.Rows[nCurrentDatasetIndex]["Selected"];
			if(fSelected == true && m_aDatasets[nCurrentDatasetIndex] != null)
			{
				//there are comments if there is a text comment 
				//or at least one image or an address (not first, but react on auto filled)
				if(m_aDatasets[nCurrentDatasetIndex].TextComment != string.Empty ||
					((m_aDatasets[nCurrentDatasetIndex].Address != string.Empty &&
					!m_afAddressAutoFilled[nCurrentDatasetIndex]) |
					m_aDatasets[nCurrentDatasetIndex].HasImages))
				{
					//comment or images available
					if(YesNoBox.ShowDialog(CDictionary.GetDictionaryEntry("DeselectDSQuestion"), 
						CDictionary.GetDictionaryEntry("MainFormTitle")) != 
						DialogResult.Yes)
						return; //abort operation
				}
			}
			SetColSelected(nCurrentDatasetIndex, !fSelected);
		}
		private void Index_PlayInfoClicked(IndexBase sender, IndexEventArgs e)
		{
			int nCurrentDatasetIndex = e.DatasetIndex-1;
			if(m_aDatasets[nCurrentDatasetIndex] != null)
			{
				timerVoiceStop.Enabled = false;
				m_Index.ButtonStopEnabled = false;
				if(m_aeVoiceComments[nCurrentDatasetIndex] == teVoiceComment.READ_OUT)
				{
					if(m_aDatasets[nCurrentDatasetIndex].VoiceComment != null)
					{
						//voice already read out so just play:
						timerVoiceStop.Interval = 
							CTVCDataBaseLoggerHelper.PlayWaveStream(
							m_aDatasets[e.DatasetIndex-1].VoiceComment);
						timerVoiceStop.Enabled = true;
						m_Index.ButtonStopEnabled = true;
					}
				}
				else if(m_aeVoiceComments[nCurrentDatasetIndex] == teVoiceComment.NOT_READ_OUT)
				{
					//read out the voice stream now, use single message here, not queue:
					m_nSaveIndex = nCurrentDatasetIndex;
					m_GetDLVoiceCmdMarked.Index = e.DatasetIndex;
					if(CSharedObjects.CommManager.EnqueueCmd(0, m_GetDLVoiceCmdMarked))
					{
						m_ViewOptionsControl.Enabled = false;
						m_Index.Enabled = false;
						CSharedObjects.OnCommSequenceStarting();
					}
				}
			}
		}
		private void Index_StopInfoClicked(IndexBase sender, System.EventArgs e)
		{
			timerVoiceStop.Enabled = false;
			m_Index.ButtonStopEnabled = false;
			CTVCDataBaseLoggerHelper.StopWaveStream();
		}
		/// <summary>
		/// obtain new sites for all already read out datasets
		/// </summary>
		private void CSiteAutoFill_SitesModified(EventArgs e)
		{
			System.Data.DataRow row;
			for(int i = 0; i < m_nDLNumber; i++)
			{
				if(m_afAddressAutoFilled[i] && m_aDatasets[i] != null)
				{
					m_aDatasets[i].AddressChanged -= m_AddressChanged;
					row = CSiteAutoFill.GetNearestSite(m_aDatasets[i].DatasetHeader.GPSLatitude, 
						m_aDatasets[i].DatasetHeader.GPSLongitude, CApplicationSettings.GPSSiteAutoFillRadius);
					if (row != null)
						m_aDatasets[i].Address = (string)row["Site"];
					m_aDatasets[i].AddressChanged += m_AddressChanged;
				}
			}
		}

		/// <summary>
		/// read first checked dataset out of device, if already read out, step ahead to next read out
		/// </summary>
		private void ReadOutSelectedDatasets()
		{
			if(m_DataTableIndex == null)
				return;
			if(CSharedObjects.CommManager.IsCmdQueueLocked)
				return;
			int nCol = m_DataTableIndex.Columns.IndexOf("Selected");
			int i;
			Jalvanor.DeviceCommunication.CCommand cmd = null;
			for(i = m_nSaveIndex; i < m_nDLNumber; i++)
			{
				m_nSaveIndex = i;
				if((bool)m_DataTableIndex.Rows[i][nCol])
				{
					//there is a DS to read out, find out if DS and/or voice is necessary
					if(m_aDatasets[i] == null)
					{
						m_GetDLDataCmdSelected.Index = i+1;
						cmd = m_GetDLDataCmdSelected;
					}
					else if(m_fNeedVoiceSelected && m_aeVoiceComments[i] == teVoiceComment.NOT_READ_OUT)
					{
						m_GetDLVoiceCmdSelected.Index = i+1;
						cmd = m_GetDLVoiceCmdSelected;
					}
					if(cmd != null)
					{
						if(CSharedObjects.CommSequenceStarted == false)
						{
							m_ViewOptionsControl.Enabled = false;
							m_Index.Enabled = false;
							CSharedObjects.OnCommSequenceStarting();
						}
						CSharedObjects.CommManager.EnqueueCmd(0, cmd);
						return;
					}
				}
			}
			if(i >= m_nDLNumber)
			{
				m_ViewOptionsControl.Enabled = true;
				m_Index.Enabled = true;
				CSharedObjects.OnCommSequenceEnded();
				if(m_fCorruptDatasets)
				{
					m_fCorruptDatasets = false;
					SystemSounds.Exclamation.Play();
					OKBox.ShowDialog(CDictionary.GetDictionaryEntry("CorruptDatasetsText"), 
						CDictionary.GetDictionaryEntry("MainFormTitle"), 
						OKBox.teIcon.EXCLAMATION);
				}
				AfterReadOutOfSelectedDatasets.Invoke();
			}
		}
		private void AfterReadOutOfSelectedDatasetsSaveToDB()
		{
			m_ImportBox.ShowModalImportDatasets(new ExportImportProgressBox.ExportImportDelegate(
				AfterReadOutOfSelectedDatasetsSaveToDB_), m_nCountSelected);
		}
		private void AfterReadOutOfSelectedDatasetsSaveToDB_()
		{
			int nCol = m_DataTableIndex.Columns.IndexOf("Selected");
			int nDatasetsImported = 0;
			int nDatasetsAlreadyExist = 0;
			for(int i = 0; i < m_nDLNumber; i++)
			{
				if((bool)m_DataTableIndex.Rows[i][nCol])
				{
					if(m_aDatasets[i] != null)
					{
						//check if dataset already exists
						if(CSharedObjects.DatasetArchive.DatasetExists(m_aDatasets[i].MD5Hash128Bit) == false)
						{
							CSharedObjects.DatasetArchive.StoreDataset(m_aDatasets[i]);
							nDatasetsImported++;
						}
						else
							nDatasetsAlreadyExist++;
					}
					SetColSelected(i, false);
					m_ImportBox.ExportedImportedItems++;
				}
			}
			string strMessage = CDictionary.GetDictionaryEntry("XDatasetsImported");
			strMessage = strMessage.Replace("$01$", nDatasetsImported.ToString());
			if(nDatasetsAlreadyExist > 0)
			{
				strMessage += "\n" + CDictionary.GetDictionaryEntry("XDatasetsAlreadyExist");
				strMessage = strMessage.Replace("$01$", nDatasetsAlreadyExist.ToString());
			}
			OKBox.ShowDialog(strMessage, 
				CDictionary.GetDictionaryEntry("MainFormTitle"), 
				OKBox.teIcon.INFORMATION);
			CSharedObjects.DatasetArchive.OnDatasetArchiveModified();
		}
		/// <summary>
		/// get next dataset to export after an index reset, 
		/// if no dataset in device is checked, getting the current displayed dataset
		/// </summary>
		private CDataset GetNextDatasetForExportWithCurrent(bool Reset)
		{
			if(Reset)
				m_fCurrentDSExported = false;
			CDataset ds = GetNextDatasetForExport(Reset);
			if(ds != null)
				return ds;
			if(m_fCurrentDSExported == false && m_CurrentDataset != null)
			{
				m_fCurrentDSExported = true;
				return m_CurrentDataset;
			}
			return null;
		}
		/// <summary>
		/// get next dataset to export after an index reset,
		/// valid checked boxes are expected
		/// the desired dataset might not be read out yet, so care about that
		/// and restore original zoom level!
		/// </summary>
		private CDataset GetNextDatasetForExport(bool Reset)
		{
			if(Reset)
				m_nExportCounter = 0;
			CDataset RetDataset;
			int nCol = m_DataTableIndex.Columns.IndexOf("Selected");
			for(int i = m_nExportCounter; i < m_DataTableIndex.Rows.Count; i++)
			{
				m_nExportCounter = i;
				if((bool)m_DataTableIndex.Rows[i][nCol] == true)
				{
					RetDataset = m_aDatasets[i];
					if(RetDataset != null)
					{
						if(RetDataset != m_CurrentDataset)
						{
							CValuesChartHelpers.AssignDatasetZoom100Percent(RetDataset);
							CValuesChartHelpers.ResetTempValues(RetDataset.DatasetHeader);
						}
						else
							m_fCurrentDSExported = true;
						m_nExportCounter++;
						return RetDataset;
					}
				}
			}
			return null;
		}
		private void AfterReadOutOfSelectedDatasetsExportCSV()
		{
			CTVCDataBaseLoggerHelper.ExportDatasetsToCSV(
				new CTVCDataBaseLoggerHelper.GetNextDatasetForExportDelegate(GetNextDatasetForExport));
		}
		private void AfterReadOutOfSelectedDatasetsOpenWord()
		{
			CTVCDataBaseLoggerHelper.OpenDatasetsInWord(
				new CTVCDataBaseLoggerHelper.GetNextDatasetForExportDelegate(GetNextDatasetForExport));
		}
		private void AfterReadOutOfSelectedDatasetsOpenExcel()
		{
			CTVCDataBaseLoggerHelper.OpenDatasetsInExcel(
				new CTVCDataBaseLoggerHelper.GetNextDatasetForExportDelegate(GetNextDatasetForExport));
		}
		private void AfterReadOutOfSelectedDatasetsPrintReport()
		{
			CTVCDataBaseLoggerHelper.PrintReport(
				new CTVCDataBaseLoggerHelper.GetNextDatasetForExportDelegate(GetNextDatasetForExport), false);
		}
		private void AfterReadOutOfSelectedDatasetsPrintReportPreview()
		{
			CTVCDataBaseLoggerHelper.PrintReport(
				new CTVCDataBaseLoggerHelper.GetNextDatasetForExportDelegate(GetNextDatasetForExport), true);
		}
		private void buttonItemExportCSV_Click(object sender, System.EventArgs e)
		{
			m_nSaveIndex = 0;			//will read out all selected datasets, starting at dataset index 0
			m_fNeedVoiceSelected = false;	//NO voice read out
			AfterReadOutOfSelectedDatasets = AfterReadOutOfSelectedDatasetsExportCSV;
			ReadOutSelectedDatasets();
		}

		private void buttonItemSaveToDB_Click(object sender, System.EventArgs e)
		{
			m_nSaveIndex = 0;			//will read out all selected datasets, starting at dataset index 0
			m_fNeedVoiceSelected = true;	//voice read out
			AfterReadOutOfSelectedDatasets = AfterReadOutOfSelectedDatasetsSaveToDB;
			ReadOutSelectedDatasets();
		}

		private void buttonItemOpenInWord_Click(object sender, System.EventArgs e)
		{
			m_nSaveIndex = 0;			//will read out all selected datasets, starting at dataset index 0
			m_fNeedVoiceSelected = false;	//NO voice read out
			AfterReadOutOfSelectedDatasets = AfterReadOutOfSelectedDatasetsOpenWord;
			ReadOutSelectedDatasets();
		}

		private void buttonItemOpenInExcel_Click(object sender, System.EventArgs e)
		{
			m_nSaveIndex = 0;			//will read out all selected datasets, starting at dataset index 0
			m_fNeedVoiceSelected = false;	//NO voice read out
			AfterReadOutOfSelectedDatasets = AfterReadOutOfSelectedDatasetsOpenExcel;
			ReadOutSelectedDatasets();
		}
		private void buttonItemCopyScreen_Click(object sender, System.EventArgs e)
		{
			CopyScreenToClipboard();
		}
		private void buttonItemPrintScreen_Click(object sender, System.EventArgs e)
		{
			CopyScreenToPrinter();
		}
		private void timerVoiceStop_Tick(object sender, System.EventArgs e)
		{
			timerVoiceStop.Enabled = false;
			m_Index.ButtonStopEnabled = false;
		}

		private void buttonItemPrintReport_Click(object sender, System.EventArgs e)
		{
			m_nSaveIndex = 0;			//will read out all selected datasets, starting at dataset index 0
			m_fNeedVoiceSelected = false;	//NO voice read out
			AfterReadOutOfSelectedDatasets = AfterReadOutOfSelectedDatasetsPrintReport;
			ReadOutSelectedDatasets();
		}

		private void buttonItemPrintPreviewReport_Click(object sender, System.EventArgs e)
		{
			m_nSaveIndex = 0;			//will read out all selected datasets, starting at dataset index 0
			m_fNeedVoiceSelected = false;	//NO voice read out
			AfterReadOutOfSelectedDatasets = AfterReadOutOfSelectedDatasetsPrintReportPreview;
			ReadOutSelectedDatasets();
		}
		private void timerTimeToDisplay_Tick(object sender, System.EventArgs e)
		{
			timerTimeToDisplay.Enabled = false;
			ItIsTimeToDisplayTheDataset();
		}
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

		#region Component Designer generated code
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
            this.buttonItemSaveToDB = new DevComponents.DotNetBar.ButtonItem();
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
            this.buttonItemOpenInWord = new DevComponents.DotNetBar.ButtonItem();
            this.timerTimeToDisplay = new System.Windows.Forms.Timer(this.components);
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
            this.buttonItemSaveToDB});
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
            // buttonItemSaveToDB
            // 
            this.buttonItemSaveToDB.Enabled = false;
            this.buttonItemSaveToDB.Name = "buttonItemSaveToDB";
            this.buttonItemSaveToDB.Text = "Save";
            this.buttonItemSaveToDB.Click += new System.EventHandler(this.buttonItemSaveToDB_Click);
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
            this.buttonItemPrintPreviewReport,
            this.buttonItemOpenInWord});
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
            // buttonItemOpenInWord
            // 
            this.buttonItemOpenInWord.Enabled = false;
            this.buttonItemOpenInWord.Name = "buttonItemOpenInWord";
            this.buttonItemOpenInWord.Text = "Word";
            this.buttonItemOpenInWord.Click += new System.EventHandler(this.buttonItemOpenInWord_Click);
            // 
            // timerTimeToDisplay
            // 
            this.timerTimeToDisplay.Interval = 550;
            this.timerTimeToDisplay.Tick += new System.EventHandler(this.timerTimeToDisplay_Tick);
            // 
            // TaskViewContainerDatalogger
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.Controls.Add(this.toolbar1);
            this.Name = "TaskViewContainerDatalogger";
            this.Load += new System.EventHandler(this.TaskViewContainerDatalogger_Load);
            this.Controls.SetChildIndex(this.toolbar1, 0);
            ((System.ComponentModel.ISupportInitialize)(this.toolbar1)).EndInit();
            this.ResumeLayout(false);

		}
		#endregion

	}
}
