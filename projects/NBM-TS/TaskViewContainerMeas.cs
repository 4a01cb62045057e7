/*
 * Drives the live-measurement screen of a connected measuring device. It runs a chain of start-up
 * commands, starts continuous cable-in-between measurement, and passes each response into a
 * CMeasFlow instance, which raises timer, history and live-value events. Those events fill two
 * working datasets: a timer dataset that is stored in the archive on its first segment, and a
 * rolling history of at most 200 sub-datasets. Both are drawn in chart task views unless Hold
 * freezes the display on a copied snapshot. All commands go to one queue group that is locked
 * while the view is active, and each response handler advances the chain by calling
 * SetGeneralRequest again. Toolbar buttons and parameter panels are recomputed through
 * CheckSelectedTaskView after most state changes, and deactivation pumps the message loop until
 * the device side has stopped.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using Jalvanor.Constants.NBM;
using Jalvanor.DeviceCommunication;
using Jalvanor.DeviceCommunication.NBM;
using Jalvanor.VersionDeviceFWSupport.NBM;
using Jalvanor.Datasets.NBM;
using Jalvanor.Properties;

namespace Jalvanor.NBM_TS
{
	/// <summary>
	/// Command response handlers, CMeasFlow events and UI handlers all read and write the same
	/// fields without locks. The stop waits in BecomeInactive pump Application.DoEvents so that
	/// responses can still be handled while those waits spin.
	/// </summary>
	public class TaskViewContainerMeas : TaskViewContainerCommBase
	{
		//----- Enums -----
		public enum teTCSState
		{
			/// <summary>
			/// STOP is the default value (0), so a new instance starts with the timer stopped.
			/// PREPARE and RUNNING both make ExitOfTimerMode refuse tab changes and deactivation.
			/// </summary>
			STOP = 0,
			PREPARE,
			RUNNING
		}
		/// <summary>
		/// Handshake between BecomeInactive and GetGeneralDataFromDevice. BecomeInactive sets
		/// STOP_CMD_LOOP, the next restart attempt answers with STOPPED_CMD_LOOP instead of
		/// restarting, and BecomeInactive then resets the value to NO_REACTION.
		/// </summary>
		public enum teCmdLoop
		{
			NO_REACTION = 0,
			STOP_CMD_LOOP,
			STOPPED_CMD_LOOP
		}
		/// <summary>
		/// SetStatusLineMessage rewrites the shared status line only when the value differs from
		/// m_eStatusLineMessage. EMPTY_STRING (0) falls to the default branch and clears the line.
		/// </summary>
		public enum teStatusLineMessage
		{
			EMPTY_STRING = 0,
			NO_PROBE,
			MEAS_RUNNING,
            ZEROING,
            EHP_MODE_ON
		}
		/// <summary>
		/// Controls Save on the history view. Only ENABLED (while live) and ENABLED_NO_NEW_DATA
		/// (after live data stopped) enable the button, and then only when the dataset archive is
		/// open.
		/// </summary>
		public enum teButtonSaveState
		{
			DISABLED_NODATA = 0, // es wurde noch kein Datensatz beendet
			DISABLED_HOLD, // HOLD hat zu einem Abbruch des letzten Datensatzes geführt, ein Datensatz mit bisher fertig gestellten Messungen wurde gespeichert
			DISABLED_RELEASE, // letzte Datensatz wurde beendet, ein neuer Datensatz ist angelegt worden
			ENABLED, // neue Ergebnisse wurden für den in Arbeit befindlichen Datensatz generiert
			ENABLED_NO_NEW_DATA, // es wurde ein Datensatz beendet (DISABLED_RELEASE), danach ohne neuen gespeichert zu werden "Reset" betätigen 
			DISABLEDD_NO_NEW_DATA // es wurde ein Datensatz beendet, danach ein neuer Datensatz gespeichert und "Reset" betätigen 
		}
        /// <summary>
        /// The SetSampleRate setter turns 5 Hz into 1/5 s = 200 ms per sample. That period is
        /// subtracted from the timer countdown on each measurement response.
        /// </summary>
        private const int m_nSampleRateLiveMeas_Hz = 5;
        
        /// <summary>
        /// Written by BecomeInactive and read by GetGeneralDataFromDevice, following the handshake
        /// described on teCmdLoop.
        /// </summary>
        private TaskViewContainerMeas.teCmdLoop m_eCmdLoop;
		private TaskViewContainerMeas.teStatusLineMessage m_eStatusLineMessage;
		/// <summary>
		/// HistoryMeasStart resets this to DISABLED_NODATA (0). CheckSelectedTaskView_History, the
		/// Save click, ChangeHold_ForHistory and the timerHistorySave tick move it on from there.
		/// </summary>
		private TaskViewContainerMeas.teButtonSaveState m_eHistoryButtonSaveState;
		/// <summary>
		/// True while the last sub-dataset in m_CDatasetHistoryAct is a snapshot of the
		/// still-running segment rather than a finished one. HST_RemoveNotFinishedDataSet removes
		/// that entry and clears the flag before the next finished segment is appended.
		/// </summary>
		private bool m_fAddNotFinishSubDataSetToHistoryAct;
		
		/// <summary>
		/// Current chart results display choice. It is copied into each dataset header's
		/// TempGraphResultsDisplay whenever a dataset is handed to a chart view.
		/// </summary>
		private Constants.NBM.teNBM m_eResultDisplay = Constants.NBM.teNBM.DSP_ONLY_AVG_AVG;


		//----- Delegates -----
		private delegate void InitCmdMethodsDelegate ();
		/// <summary>
		/// Start-up steps that SetGeneralRequest runs in array order. Command steps advance from
		/// their response handler, while the local steps SetDataforGeneralView and Finish_DeviceIni
		/// call SetGeneralRequest themselves.
		/// </summary>
		private InitCmdMethodsDelegate[] m_aInitCmdMethods;
		/// <summary>
		/// Per-step enable flags, indexed like m_aInitCmdMethods. SetGeneralRequest takes its loop
		/// bound from this array's length and skips any index whose flag is false.
		/// </summary>
		private bool[] m_afInitCmdGeneralMethods;
		/// <summary>
		/// Index of the next start-up step. SetGeneralRequest increments it before invoking a step,
		/// so a reentrant call from that step's handler moves on to the following index.
		/// </summary>
		private int m_nGeneralRequest;


		/// <summary>
		/// Returned unchanged by ToolBarGroups, in the order set in the constructor.
		/// </summary>
		private DevComponents.DotNetBar.ItemContainer[] m_aToolBarGroups;
		/// <summary>
		/// Tab order passed to CreateTabsAndShowTabControl: history, timer, general.
		/// </summary>
		private TaskViewDatasetBase[] m_aTaskViews;
		private UserControl m_ViewOptions;
		private MeasParams m_MeasParas;
		private CMeasFlow m_MeasFlow;
		/// <summary>
		/// Floating live-value window fed by HandleMeasFlowNewActData. It is created in
		/// LoadTaskViews, which runs from the Load event, so the field is null before that.
		/// </summary>
		private LiveValueForm m_LiveValueForm;
		/// <summary>
		/// The pause button image also serves as the Hold flag. HoldButtonState reports true when
		/// the button shows m_StartImage, comparing by reference, so these two image fields must
		/// stay the instances that the button is given.
		/// </summary>
		private Image m_PauseImage = Jalvanor.Properties.Resources.Pause_32;
		private Image m_StartImage = Jalvanor.Properties.Resources.Start_32;
		private bool m_fActive;
		/// <summary>
		/// Cleared by Cmd_StopCableInBetween and set by HandleCmd_MeasStopCIB. BecomeInactive spins
		/// on it while pumping messages.
		/// </summary>
		private bool m_bStopCIBResp;
		/// <summary>
		/// Queue group for every command this view enqueues. BecomeActive locks it and
		/// BecomeInactive unlocks it.
		/// </summary>
		int m_nCmdQueueGroupID_LiveMeas = 199;

		//- NBM-Commands -
		private CMeasurementStopCIBCmd m_CMeasurementStopCIBCmd;
		/// <summary>
		/// One of two variants of the continuous measurement start. Cmd_StartCableInBetween picks
		/// the variant by firmware version, and both responses end in TempHandle1Cmd_MeasStartCIB
		/// and TempHandle2Cmd_MeasStartCIB.
		/// </summary>
		private CMeasurementStartCIBCmd m_CMeasurementStartCIBCmd;
		private CMeasurementStartCIBExt0Cmd m_CMeasurementStartCIBExt0Cmd;
		/// <summary>
		/// Enqueued by TempHandle1Cmd_MeasStartCIB when a measurement response reports IS_STOPPED.
		/// </summary>
		private CEmptyCommand m_CEmptyCommand;
		private CGetSampleRateCmd m_CGetSampleRateCmd;
		private CSetSampleRateCmd m_CSetSampleRateCmd;
		private CGetProbeDataCmd m_CGetProbeDataCmd;
		private CGetProbeInfoCmd m_CGetProbeInfoCmd;
		private CGetBatteryCmd m_CGetBatteryCmd;
		/// <summary>
		/// Created without a ResponseHandler, so its response takes no part in the start-up chain.
		/// </summary>
		private CZeroNACmd m_CZeroNACmd;
		private CGetEHPModeCmd m_CGetEHPModeCmd;

		//- Datasets -
		private CDataset m_CDatasetGeneral; // zur Ansteuerung der drei Häkchenfelder (CableInBetween, Reset, ZeroOut)
		/// <summary>
		/// After the first timer segment this is replaced by the instance the archive returns, so
		/// later segments are added to that instance.
		/// </summary>
		private CDataset m_CDatasetTimerAct; // während der Messung zur Ansteuerung der Anzeige
		private CDataset m_CDatasetTimerHold; // Messergebnis mit Hold-Pause zur Ansteuerung der Anzeige
		/// <summary>
		/// Capped at 200 sub-datasets; once that count is reached, the oldest entry is dropped
		/// before each append.
		/// </summary>
		private CDataset m_CDatasetHistoryAct; // während der Messung zur Ansteuerung der Anzeige, für den Export und für den Hold-Pause-Button 
		private CDataset m_CDatasetHistoryHold; // für den Export bei aktiviertem Pause-Button

		//- TaskView -
		private TaskViewGeneralMeas m_TaskViewGeneral;
		/// <summary>
		/// Timer measurement phase. Only RUNNING makes measurement responses count
		/// m_nActTimerDuration_ms down.
		/// </summary>
		private TaskViewContainerMeas.teTCSState m_eTimerRunning;
		private TaskViewChartMeas m_TaskViewTimer;
		private TaskViewChartMeas m_TaskViewHistory;
		private TaskViewValuesDL m_TaskViewMonXYZ;

		/// <summary>
		/// True from the first non-stopped measurement response until MeasStopAll. It decides which
		/// toolbar buttons are enabled, whether the digital display button comes back, and which
		/// stop path BecomeInactive takes.
		/// </summary>
		private bool m_fDataReceivedFromCableInBetween;

		/// <summary>
		/// Kept from the probe-data step so that Finish_DeviceIni can pass it to the parameter
		/// panel and to CMeasFlow.
		/// </summary>
		private CProbeDataResp m_CProbeDataResp;

		private int m_nSampleRateLiveMeas_ms;

		/// <summary>
		/// Full timer duration and remaining time in ms. While RUNNING, the remaining value drops
		/// by m_nSampleRateLiveMeas_ms per response, and the timer stops when it reaches exactly
		/// zero.
		/// </summary>
		private int m_nTimerDuration_ms;
		private int m_nActTimerDuration_ms;

		/// <summary>
		/// Set by HistoryMeasStart to the TimeScale seconds times 1000, so 600 s gives 600000 ms.
		/// </summary>
		private int m_nHistoryDuration_ms;
		private int m_nActHistoryDuration_ms;

		/// <summary>
		/// Timer segment count reported by CMeasFlow. Pause on the timer view needs it above zero.
		/// </summary>
		private int m_nActTimerMeas;
		/// <summary>
		/// Number of sub-datasets in the live history dataset after the last append.
		/// </summary>
		private int m_nActHistoryMeas;

		/// <summary>
		/// Creates the command objects and wires each response to its handler, defines the start-up
		/// step order, and primes CMeasFlow with the panel's time scale, averaging time and result
		/// type. It then calls MeasStopAll to reset the live state and Hold.
		/// </summary>
		public TaskViewContainerMeas ()
		{
			InitializeComponent ();
			// The toolbar buttons show images only; their text goes into the tooltips.
			buttonItemSaveToDB.Text = String.Empty;
			buttonItemCopyScreen.Text = String.Empty;
			buttonItemPrintScreen.Text = String.Empty;

			buttonItemMeasPause.Text = String.Empty;
			buttonItemMeasReset.Text = String.Empty;
			buttonItemMeasZero.Text = String.Empty;
			buttonItemMeasDigitalDisplay.Text = String.Empty;

			buttonItemSaveToDB.Image = Resources.Save;
			buttonItemCopyScreen.Image = Resources.Screen2Clip;
			buttonItemPrintScreen.Image = Resources.Screen2Printer;

			buttonItemMeasReset.Image = Resources.Reset_32;
			buttonItemMeasZero.Image = Resources.Zero_Waage_32;
			buttonItemMeasDigitalDisplay.Image = Resources.Digit_Display_32;

			buttonItemMeasReset.Tooltip = CDictionary.GetDictionaryEntry ("ResetTooltypText");
			buttonItemMeasZero.Tooltip = CDictionary.GetDictionaryEntry ("ZeroTooltypText");
			buttonItemMeasDigitalDisplay.Tooltip = CDictionary.GetDictionaryEntry ("DigitalDisplayTooltypText");

			// Puts m_PauseImage on the button, which makes HoldButtonState read false from the
			// start.
			HoldButtonState = false;

			// Indices 0 to 9 are: get rate, set rate, probe data, probe info, battery, general
			// view, EHP mode, finish, start measurement, EHP mode. HandleCmd_GetSampleRateCmd
			// skips index 1 when the device already reports 5.
			m_aInitCmdMethods = new InitCmdMethodsDelegate[] { Cmd_GetSampleRate_fromDevice,
															   Cmd_SetSampleRate_toDevice,
															   Cmd_GetProbeDataParam_fromDevice,
															   Cmd_GetProbeInfoParam_fromDevice,
															   Cmd_GetBattery_fromDevice,
															   SetDataforGeneralView,
															   Cmd_GetEHPModeParam_fromDevice,
															   Finish_DeviceIni,
															   Cmd_StartCableInBetween,
															   Cmd_GetEHPModeParam_fromDevice
															 };

			// Nine entries, for indices 0 to 8, all set to true.
			m_afInitCmdGeneralMethods = new bool[] { true,
													 true,
													 true,
													 true,
													 true,
													 true,
													 true,
													 true,
													 true
												   };
			m_ViewOptions = new UserControl ();
			m_ViewOptions.BackColor = Color.White;
			m_ViewOptions.Dock = DockStyle.Fill;
			m_MeasParas = new MeasParams ();
			m_MeasParas.Dock = DockStyle.Fill;
			m_MeasFlow = new CMeasFlow ();

			m_CEmptyCommand = new CEmptyCommand ();
			m_CMeasurementStartCIBCmd = new CMeasurementStartCIBCmd ();
			m_CMeasurementStartCIBCmd.ResponseHandler = new ResponseHandlerDelegate (HandleCmd_MeasStartCIB);
			m_CMeasurementStartCIBExt0Cmd = new CMeasurementStartCIBExt0Cmd ();
			m_CMeasurementStartCIBExt0Cmd.ResponseHandler = new ResponseHandlerDelegate (HandleCmd_MeasStartCIBExt0);
			m_CMeasurementStopCIBCmd = new CMeasurementStopCIBCmd ();
			m_CMeasurementStopCIBCmd.ResponseHandler = new ResponseHandlerDelegate (HandleCmd_MeasStopCIB);
			m_CGetSampleRateCmd = new CGetSampleRateCmd ();
			m_CGetSampleRateCmd.ResponseHandler = new ResponseHandlerDelegate (HandleCmd_GetSampleRateCmd);
			m_CSetSampleRateCmd = new CSetSampleRateCmd ();
			m_CSetSampleRateCmd.ResponseHandler = new ResponseHandlerDelegate (HandleCmd_SetSampleRateCmd);
			m_CGetProbeDataCmd = new CGetProbeDataCmd ();
			m_CGetProbeDataCmd.ResponseHandler = new ResponseHandlerDelegate (HandleCmd_GetProbeDataCmd);
			m_CGetProbeInfoCmd = new CGetProbeInfoCmd ();
			m_CGetProbeInfoCmd.ResponseHandler = new ResponseHandlerDelegate (HandleCmd_GetProbeInfoCmd);
			m_CGetBatteryCmd = new CGetBatteryCmd ();
			m_CGetBatteryCmd.ResponseHandler = new ResponseHandlerDelegate (HandleCmd_GetBatteryCmd);
			m_CZeroNACmd = new CZeroNACmd ();
			m_CGetEHPModeCmd = new CGetEHPModeCmd ();
			m_CGetEHPModeCmd.ResponseHandler = new ResponseHandlerDelegate (HandleCmd_GetEHPModeCmd);

            CDatasetHeaderNOR CDatasetHeaderNor = new CDatasetHeaderNOR ();
			// Holds the device and probe details gathered by the start-up steps.
			// SetHistoryMeasDataSet and SetTimerMeasDataSet copy its header into each new dataset.
			m_CDatasetGeneral = new CDataset (CDatasetHeaderNor);

			m_aToolBarGroups = new DevComponents.DotNetBar.ItemContainer[] { ribbonBarDataset, 
																ribbonBarSnapshot,
																ribbonBarCommunication,
																ribbonBarMeasControl
															 };
			// 5 Hz becomes 200 ms per sample and is also passed on to CMeasFlow.
			SetSampleRate = m_nSampleRateLiveMeas_Hz;
			
			m_MeasFlow.SetHistory_TimeScale ((int)m_MeasParas.TimeScale);
			m_MeasFlow.ZeroingIni (false);		
			m_MeasFlow.Set_AvgTime ((int)m_MeasParas.AveragingTime);
			m_MeasFlow.Set_ResultTyp ((Constants.NBM.teNBM)m_MeasParas.ResultTyp);
			// Resets the live flag, the timer state and Hold before the control is shown.
			MeasStopAll ();

			// Hides the four diagnostic labels.
			Test_Show = false;
		}

		/// <summary>
		/// Turns a rate in Hz into a sample period in ms by truncating 1000/value: 5 gives 200, and
		/// 3 would give 333.
		/// </summary>
		int SetSampleRate
		{
			set{
				double rdSipmleRate_sec = 1.0/ (double)value;
				m_nSampleRateLiveMeas_ms = (int)(rdSipmleRate_sec*1000.0);
				m_MeasFlow.SetSampleRate = value;
			}
		}

		public override string Caption
		{
			get{
				return CDictionary.GetDictionaryEntry ("TVCMeasCaption");
			}
		}

		public override int Identifier
		{
			get {
				return 30;
			}
		}

		public override UserControl DockWindowViewOptionsContent
		{
			get{
				return m_ViewOptions;
			}
		}

		public override UserControl DockWindowMeasParamsContent
		{
			get{
				return m_MeasParas;
			}
		}

		/// <summary>
		/// Connects parameter-panel changes to CMeasFlow reconfiguration, and CMeasFlow's output
		/// events to the dataset builders. This runs after the base class registrations.
		/// </summary>
		protected override void RegisterToEvents ()
		{
			base.RegisterToEvents ();

			//Messparameter-Panel
			m_MeasParas.MonXYZMeasParamsDisplayChanged += new MonXYZMeasParamsDisplayChangedDelegate (HandleMonXYZMeasParamsDisplayChanged);
			m_MeasParas.HistoryMeasParamsTimeScaleChanged += new HistoryMeasParamsTimeScaleChangedDelegate (HandleHistoryMeasParamsTimeScaleChanged);
			m_MeasParas.MonXYZHistoryMeasParamsResultTypChanged += new MonXYZHistoryMeasParamsResultTypChangedDelegate (HandleMonXYZHistoryMeasParamsResultTypChanged);
			m_MeasParas.MonXYZHistoryMeasParamsAvgTimeChanged += new MonXYZHistoryMeasParamsAvgTimeChangedDelegate (HandleMonXYZHistoryMeasParamsAvgTimeChanged);

			m_MeasParas.GeneralMeasParamsFreqCorrChanged += new GeneralMeasParamsFreqCorrChangedDelegate (HandleGeneralMeasParamsFreqCorrChanged);
			m_MeasParas.GeneralMeasParamsAutoZeroChanged += new GeneralMeasParamsAutoZeroChangedDelegate (HandleGeneralMeasParamsAutoZeroChanged);
			m_MeasParas.TimerMeasParamsChanged += new TimerMeasParamsChangedDelegate (HandleTimerMeasParamsChanged);

			m_MeasParas.TimerMeasPrepare += new TimerMeasPrepareDelegate (HandleTimerMeasPrepare);
			m_MeasParas.TimerMeasStart += new TimerMeasStartDelegate (HandleTimerMeasStart);
			m_MeasParas.TimerMeasStop += new TimerMeasStopDelegate (HandleTimerMeasStop);
			m_MeasFlow.MeasFlowNewTimerData += new MeasFlowNewTimerDataDelegate (HandleMeasFlowNewTimerData);
			m_MeasFlow.MeasFlowNewHistoryData += new MeasFlowNewHistoryDataDelegate (HandleMeasFlowNewHistoryData);
			m_MeasFlow.MeasFlowNewActData += new MeasFlowNewActDataDelegate (HandleMeasFlowNewActData);
			m_MeasFlow.MeasFlowCmdZeroing += new MeasFlowCmdZeroingDelegate (HandleMeasFlowCmdZeroing);
		}

		#region Panel-Value-Changed

		void HandleMonXYZMeasParamsDisplayChanged (EventArgs e)
		{
		}

		/// <summary>
		/// Passes the new result type straight to CMeasFlow; the history collected so far is kept.
		/// </summary>
		void HandleMonXYZHistoryMeasParamsResultTypChanged (EventArgs e)
		{
			m_MeasFlow.Set_ResultTyp ((Constants.NBM.teNBM)m_MeasParas.ResultTyp);
		}

		/// <summary>
		/// Passes the new averaging time straight to CMeasFlow without restarting history.
		/// </summary>
		void HandleMonXYZHistoryMeasParamsAvgTimeChanged (EventArgs e)
		{
			m_MeasFlow.Set_AvgTime ((int)m_MeasParas.AveragingTime);
		}

		/// <summary>
		/// A time-scale change restarts history: a new empty history dataset replaces the one
		/// collected so far.
		/// </summary>
		void HandleHistoryMeasParamsTimeScaleChanged (EventArgs e)
		{
			m_MeasFlow.SetHistory_TimeScale ((int)m_MeasParas.TimeScale);
			HistoryMeasStart ();
		}

		/// <summary>
		/// The general header always receives the new correction. CMeasFlow and both working
		/// datasets are rebuilt only when the probe serial number is neither "0" nor null, since
		/// "0" marks a missing probe (see HandleCmd_GetProbeDataCmd).
		/// </summary>
		void HandleGeneralMeasParamsFreqCorrChanged (EventArgs e)
		{
			SetFreqCorrToGenralMeasParam((Constants.NBM.teNBM)m_MeasParas.FrequencyCorrection, m_MeasParas.Frequency);

			if ((m_CDatasetGeneral.DatasetHeader.ProbeSerialNumber != "0") && (m_CDatasetGeneral.DatasetHeader.ProbeSerialNumber != null))
			{
				m_MeasFlow.SetFreqCorr((Constants.NBM.teNBM)m_MeasParas.FrequencyCorrection, m_MeasParas.Frequency);
				HistoryMeasStart();
				SetTimerMeasDataSet(false);
				CheckSelectedTaskView();
			}
		}

		void SetFreqCorrToGenralMeasParam (Constants.NBM.teNBM eFreqCorr, double rdFreq)
		{
			m_CDatasetGeneral.DatasetHeader.FrequencyCorrection = eFreqCorr;
			m_CDatasetGeneral.DatasetHeader.Frequency = rdFreq;
		}

		/// <summary>
		/// Reinitialises zeroing with true, whereas the constructor passes false, then refreshes
		/// panels and toolbar.
		/// </summary>
		void HandleGeneralMeasParamsAutoZeroChanged (EventArgs e)
		{
			m_MeasFlow.ZeroingIni (true);
			CheckSelectedTaskView ();
		}

		/// <summary>
		/// Rebuilds the timer header using the panel's start date. Segments held in the previous
		/// timer dataset are no longer the ones shown.
		/// </summary>
		void HandleTimerMeasParamsChanged (EventArgs e)
		{
			SetTimerMeasDataSet (false);
			CheckSelectedTaskView ();
		}

		/// <summary>
		/// Forwards the panel's prepare request to TimerMeasPrepare, which puts the timer into
		/// PREPARE.
		/// </summary>
		void HandleTimerMeasPrepare (EventArgs e)
		{
			TimerMeasPrepare ();
		}

		void HandleTimerMeasStart (EventArgs e)
		{
			TimerMeasStart ();
		}

		void HandleTimerMeasStop (EventArgs e)
		{
			TimerMeasStop ();
		}

		#endregion

		#region Meas-Flow-Events

		/// <summary>
		/// Appends each finished timer segment and updates the chart at index nCountSegments - 1,
		/// so the third segment updates index 2. On the first segment the GPS values go into the
		/// header and the dataset is stored in the archive.
		/// </summary>
		void HandleMeasFlowNewTimerData (EventArgs e)
		{
			int nCountSegments;
			CSubDatasetT1 SubDatasetT1 = new CSubDatasetT1 ();
			m_MeasFlow.GetSubDataSetT1 (ref SubDatasetT1, out nCountSegments);

			m_CDatasetTimerAct.AddSubDataset (SubDatasetT1);
			// While Hold is on, segments are still collected but the chart keeps showing the hold
			// copy.
			if (!HoldButtonState)
			{
				m_TaskViewTimer.UpdateGraphT1 ((CDatasetHeaderTIM)m_CDatasetTimerAct.DatasetHeader,
												m_CDatasetTimerAct.SubDatasets, nCountSegments - 1);
			}
			m_nActTimerMeas = nCountSegments;
			if (m_nActTimerMeas == 1)
			{
				m_CDatasetTimerAct.DatasetHeader.GPSFlag = SubDatasetT1.GPSFlag;
				m_CDatasetTimerAct.DatasetHeader.GPSAltitude = SubDatasetT1.GPSAltitude;
				m_CDatasetTimerAct.DatasetHeader.GPSLatitude = SubDatasetT1.GPSLatitude;
				m_CDatasetTimerAct.DatasetHeader.GPSLongitude = SubDatasetT1.GPSLongitude;
				CheckSelectedTaskView (); // aktiviert ToolBar-Buttons auch HOLD, StatusleistenFortschrittobalken 
				m_CDatasetTimerAct = CSharedObjects.DatasetArchive.StoreDatasetWithSubDatasetAddedHandler (m_CDatasetTimerAct);
                CSharedObjects.DatasetArchive.OnDatasetArchiveModified();
			}

			Test_ShowTimerMeas(SubDatasetT1);
		}

		/// <summary>
		/// Drops the unfinished snapshot left by Hold or Save first, so finished segments stay in
		/// order, then trims before appending. With 200 entries, index 0 is removed and the new
		/// segment becomes index 199.
		/// </summary>
		void HandleMeasFlowNewHistoryData (EventArgs e)
		{
			CDatasetHeaderHST HistoryHeader = (CDatasetHeaderHST)m_CDatasetHistoryAct.DatasetHeader;
			HST_RemoveNotFinishedDataSet (ref m_CDatasetHistoryAct);

			if (m_CDatasetHistoryAct.CountSubDataset == 200)
			{
				m_CDatasetHistoryAct.SubDatasets.RemoveAt (0);
			}
			MeasFlowAddHistoryData (ref m_CDatasetHistoryAct);
			if (!HoldButtonState)
			{
				m_TaskViewHistory.UpdateGraphHST ((CDatasetHeaderHST)m_CDatasetHistoryAct.DatasetHeader,
												   m_CDatasetHistoryAct.SubDatasets);
			}

			m_nActHistoryMeas = m_CDatasetHistoryAct.CountSubDataset;
			// The first entry triggers CheckSelectedTaskView, which enables Pause, Reset, Zero
			// and, on the history view, Save.
			if (m_nActHistoryMeas == 1) // für Belegung des HEADERs
			{
				CheckSelectedTaskView (); // aktiviert ToolBar-Buttons, Statusleistenfortschrittsbalken
			}		

			// Shows the newest sub-dataset on the diagnostic history label.
			Test_ShowHistoryMeas((CSubDatasetHST)m_CDatasetHistoryAct.SubDatasets [m_CDatasetHistoryAct.SubDatasets.Count - 1]);
		}

		/// <summary>
		/// Passes each live value to the floating window together with the history header's unit
		/// and shaped-probe flag and the current live unit and format settings.
		/// </summary>
		void HandleMeasFlowNewActData (float fActVal)
		{
            m_LiveValueForm.SetValueAct(fActVal, 
										m_CDatasetHistoryAct.DatasetHeader.IsShapedProbe, 
										m_CDatasetHistoryAct.DatasetHeader.Unit, 
                                        CApplicationSettings.LiveMeasUnit, 
                                        CApplicationSettings.LiveMeasResultsFormat);
		}

		/// <summary>
		/// Takes the current history sub-dataset and header values from CMeasFlow and writes both
		/// into the given dataset. It is used for finished segments and also for the unfinished
		/// snapshot that Hold and Save append.
		/// </summary>
		void MeasFlowAddHistoryData (ref CDataset CDataSet)
		{
			CDatasetHeaderHST HistoryHeader = (CDatasetHeaderHST) CDataSet.DatasetHeader;

			CMeasFlow.sDATA_HISTORY_HEADER_TEMP HistoryParams;
			CSubDatasetHST HistorySub = new CSubDatasetHST ();
			m_MeasFlow.GetSubDataSetHST (ref HistorySub, out HistoryParams);
			CDataSet.AddSubDataset (HistorySub);

			HistoryHeader.StoringDateTime = HistoryParams.StoringDateTime;
            HistoryHeader.AvgProgress = HistoryParams.nAvgProgress;
			HistoryHeader.RssAct = HistoryParams.rfRssAct;
			HistoryHeader.RssRT = HistoryParams.rfRssRT;
			HistoryHeader.TimeProgressCurrentSegment = HistoryParams.nCurrentSegment;
			HistoryHeader.GPSFlag = HistoryParams.sGPSVal.eGPSFlag;
			HistoryHeader.GPSAltitude = HistoryParams.sGPSVal.rfGPSAltitude;
			HistoryHeader.GPSLatitude = HistoryParams.sGPSVal.rdGPSLatitude;
			HistoryHeader.GPSLongitude = HistoryParams.sGPSVal.rdGPSLongitude;
		}

		/// <summary>
		/// Called when CMeasFlow raises its zeroing event. It sends the device zero command and
		/// marks it on the diagnostic label.
		/// </summary>
		void HandleMeasFlowCmdZeroing (EventArgs e)
		{
			Cmd_ZeroNA ();
		}

		#endregion

		public override DevComponents.DotNetBar.ItemContainer[] ToolBarGroups
		{
			get{
				return m_aToolBarGroups;
			}
		}

		/// <summary>
		/// Creates the chart and general views. Their unit, number-format and results-display
		/// changes are subscribed so they are written back to application settings or to
		/// m_eResultDisplay.
		/// </summary>
		private void LoadTaskViews()
		{
			m_TaskViewGeneral = new TaskViewGeneralMeas();
			m_TaskViewTimer = new TaskViewChartMeas(CDictionary.GetDictionaryEntry("TimerText"));
			m_TaskViewHistory = new TaskViewChartMeas(CDictionary.GetDictionaryEntry("HistoryText"));
			m_TaskViewMonXYZ = new TaskViewValuesDL();

			m_TaskViewHistory.UnitChanged += new EnumValueChangedDelegate(HandleUnitChanged);
			m_TaskViewTimer.UnitChanged += new EnumValueChangedDelegate(HandleUnitChanged);
			m_TaskViewTimer.NumberFormatChanged += new EnumValueChangedDelegate(HandleNumberFormatChanged);
			m_TaskViewHistory.NumberFormatChanged += new EnumValueChangedDelegate(HandleNumberFormatChanged);
			m_TaskViewTimer.ResultsDisplayChanged += new EnumValueChangedDelegate(HandleResultsDisplayChanged);
			m_TaskViewHistory.ResultsDisplayChanged += new EnumValueChangedDelegate(HandleResultsDisplayChanged);
			
			m_LiveValueForm = new LiveValueForm(this);
			m_LiveValueForm.LiveValueFormQuitChanged += new LiveValueFormQuitChangedDelegate(HandleLiveValueFormQuitChanged);
			m_LiveValueForm.LiveValueFormHideChanged += new LiveValueFormHideChangedDelegate(HandleLiveValueFormHideChanged);
			

			CSharedObjects.PenSettingsChanged += new PenSettingsChangedDelegate(HandlePenSettingsChanged);
			m_aTaskViews = new TaskViewDatasetBase[] {
													   m_TaskViewHistory,
													   m_TaskViewTimer,
													   m_TaskViewGeneral,
													 };
		}

		/// <summary>
		/// The task views and the live-value form are built only here, so handlers that use them
		/// depend on Load having run. The connection and disconnection events are subscribed here
		/// too.
		/// </summary>
		private void TaskViewContainerMeas_Load (object sender, EventArgs e)
		{
			LoadTaskViews();
			CreateTabsAndShowTabControl ((TaskViewBase[])m_aTaskViews);
			CSharedObjects.MainFormInitialCmdsFinished += new MainFormInitialCmdsFinishedDelegate(HandleConnected);
			CSharedObjects.CommManager.Disconnected += new DisconnectedDelegate(CommManager_Disconnected);
		}

		/// <summary>
		/// Cancels switching away from the timer tab while a timer measurement is prepared or
		/// running; ExitOfTimerMode shows the warning.
		/// </summary>
		protected override void SelectedTabChanging (DevComponents.DotNetBar.TabStripTabChangingEventArgs e)
		{
			object oOldTab = e.OldTab.Tag;
			if (!ExitOfTimerMode())
			{
				e.Cancel = true;
			}
		}

		/// <summary>
		/// Swaps the view-options content. When the view is active and a probe is connected, it
		/// hands the matching dataset to the newly selected chart with the current unit, number
		/// format and results display.
		/// </summary>
		protected override void SelectedTabChanged (DevComponents.DotNetBar.TabStripTabChangedEventArgs e)
		{
			TaskViewDatasetBase CTVDS = e.NewTab.Tag as TaskViewDatasetBase;
			if(null == CTVDS)
				return;

			// Removes the previous view's options before adding the new view's content.
			this.m_ViewOptions.Controls.Clear();
			if(null != CTVDS.DockWindowViewOptionsContent)
				this.m_ViewOptions.Controls.Add(CTVDS.DockWindowViewOptionsContent);

			if(m_fActive)
			{
				if (CSharedObjects.CommManager.IsConnected && m_CDatasetGeneral.DatasetHeader.ProbeSerialNumber != "0")
				{
					if (SelectedTaskView == m_TaskViewTimer)
					{
						// HoldButtonState is one flag shared by both chart views, so entering the
						// timer view clears it and marks history Save as ENABLED.
						HoldButtonState = false;
						m_eHistoryButtonSaveState = teButtonSaveState.ENABLED;
						if (m_CDatasetTimerAct != null)
						{
							m_CDatasetTimerAct.DatasetHeader.TempUnit = CApplicationSettings.LiveMeasUnit;
							m_CDatasetTimerAct.DatasetHeader.TempResultsFormat = CApplicationSettings.LiveMeasResultsFormat;
							m_CDatasetTimerAct.DatasetHeader.TempGraphResultsDisplay = m_eResultDisplay;
							m_TaskViewTimer.DatasetToDisplayChangedLive(m_CDatasetTimerAct);
						}
					}
					if (SelectedTaskView == m_TaskViewHistory)
					{
						// The history view shows the frozen hold copy while Hold is on, and the
						// live dataset otherwise.
						if (HoldButtonState)
						{
							if (m_CDatasetHistoryHold != null)
							{
								m_CDatasetHistoryHold.DatasetHeader.TempUnit = CApplicationSettings.LiveMeasUnit;
								m_CDatasetHistoryHold.DatasetHeader.TempResultsFormat = CApplicationSettings.LiveMeasResultsFormat;
								m_CDatasetHistoryHold.DatasetHeader.TempGraphResultsDisplay = m_eResultDisplay;
								m_TaskViewHistory.DatasetToDisplayChangedHold(m_CDatasetHistoryHold);
							}
						}
						else
						{
							if (m_CDatasetHistoryAct != null)
							{
								m_CDatasetHistoryAct.DatasetHeader.TempUnit = CApplicationSettings.LiveMeasUnit;
								m_CDatasetHistoryAct.DatasetHeader.TempResultsFormat = CApplicationSettings.LiveMeasResultsFormat;
								m_CDatasetHistoryAct.DatasetHeader.TempGraphResultsDisplay = m_eResultDisplay;
								m_TaskViewHistory.DatasetToDisplayChangedLive(m_CDatasetHistoryAct);
							}
						}
					}
				}
				Ini_MessparameterControl ();
                CheckSelectedTaskView ();
			}
		}
		
		protected override void AssignMultilingualTexts ()
		{
			base.AssignMultilingualTexts ();
			this.labelItemDataset.Text=CDictionary.GetDictionaryEntry ("ribbonBarDataset");
			this.labelItemSnapshot.Text=CDictionary.GetDictionaryEntry ("ribbonBarSnapshot");

			// Tooltips are looked up using each button's Name as the dictionary key.
			this.buttonItemSaveToDB.Tooltip=CDictionary.GetDictionaryEntry (this.buttonItemSaveToDB.Name);
			this.buttonItemCopyScreen.Tooltip=CDictionary.GetDictionaryEntry (this.buttonItemCopyScreen.Name);
			this.buttonItemPrintScreen.Tooltip=CDictionary.GetDictionaryEntry (this.buttonItemPrintScreen.Name);
		}

		/// <summary>
		/// Marks the view active and loads panel settings for the selected tab. When a device is
		/// connected, it locks the command queue group and restarts the start-up chain at step 0.
		/// </summary>
		public override void BecomeActive ()
		{
			base.BecomeActive ();
			m_fActive = true;

			Ini_MessparameterControl ();
            CheckSelectedTaskView();

			if (CSharedObjects.CommManager.IsConnected)
			{
				CSharedObjects.CommManager.LockCmdQueue (m_nCmdQueueGroupID_LiveMeas);
				GetGeneralDataFromDevice ();
			}
			// The digital display button stays off until CableInBetween_FirstMeas enables it on
			// the first live response.
			buttonItemMeasDigitalDisplay.Enabled = false;
		}

		/// <summary>
		/// Returns false, leaving the view active, when a timer measurement is prepared or running
		/// on the timer tab. Otherwise it stops the device side first. With live data it sends the
		/// stop command and pumps messages until the stop response arrives. Without live data it
		/// asks the start-up chain to halt and pumps until that is acknowledged or data arrives.
		/// </summary>
		public override bool BecomeInactive ()
		{ 
			if (CSharedObjects.CommManager.IsConnected)
			{
				if (!ExitOfTimerMode ())
				{
					return false;
				}
				if (m_fDataReceivedFromCableInBetween)
				{
					Cmd_StopCableInBetween ();
					do
					{
						Application.DoEvents (); //wichtig ! - Warten auf die Antwort des Device
					}
					while (!m_bStopCIBResp);
				}
				else
				{
					// Stop der Cmd-Queue wenn Cmd-Loop aktiv ist und keine Ergebnisse empfangen worden sind !
					m_eCmdLoop = teCmdLoop.STOP_CMD_LOOP;
					// Leaves the loop on either STOPPED_CMD_LOOP, set by GetGeneralDataFromDevice,
					// or the first measurement response. If neither comes, the loop keeps pumping.
					do
					{
						Application.DoEvents (); //wichtig ! - Warten auf Stop der Cmd-Queue
						if (m_eCmdLoop == teCmdLoop.STOPPED_CMD_LOOP)
						{
							m_eCmdLoop = teCmdLoop.NO_REACTION;
							break;
						}
					}
					while (!m_fDataReceivedFromCableInBetween);
					if (m_fDataReceivedFromCableInBetween)
					{
						// Data arrived during the wait, so the recursive call sends the stop
						// command and completes the deactivation. Control then returns here and
						// the remaining steps run once more.
						BecomeInactive();
					}
				}
				// Releases the queue group locked in BecomeActive.
				CSharedObjects.CommManager.UnlockCmdQueue (m_nCmdQueueGroupID_LiveMeas);
			}
			m_fActive = false;
			m_eCmdLoop = teCmdLoop.NO_REACTION;
			// MeasStopAll clears the live flag and Hold, so its toolbar refresh switches the live
			// buttons off.
			MeasStopAll ();
			SetStatusLineMessage (teStatusLineMessage.EMPTY_STRING);
			m_LiveValueForm.FormHide ();
			buttonItemMeasDigitalDisplay.Enabled = false;
			return true;
		}

		/// <summary>
		/// Central refresh of panels and toolbar for the selected view. Any view other than the
		/// general, timer and history views takes the MonXYZ branch.
		/// </summary>
		private void CheckSelectedTaskView ()
		{
			if (SelectedTaskView == m_TaskViewGeneral)
			{
				CheckSelectedTaskView_General ();
			}
			else if (SelectedTaskView == m_TaskViewTimer)
			{
				CheckSelectedTaskView_Timer ();
			}
			else if (SelectedTaskView == m_TaskViewHistory)
			{
				CheckSelectedTaskView_History ();
			}
			else // TaskeViewMonXYZ
			{
				CheckSelectedTaskView_MonXYZ ();
			}
		}

		/// <summary>
		/// The general view has no live controls, so every measurement panel and button is turned
		/// off.
		/// </summary>
		private void CheckSelectedTaskView_General ()
		{
			m_MeasParas.TimeSettingsPanelVisible = false;
			m_MeasParas.HistoryPanelVisible = false;
			m_MeasParas.ActMeasurementPanelVisible = false;
			m_MeasParas.GeneralSettingsActMeasurementPanelVisible = false;

			buttonItemMeasPause.Enabled = false;
			buttonItemMeasReset.Enabled = false;
			buttonItemMeasZero.Enabled = false;
			buttonItemSaveToDB.Enabled = false;
		}

		/// <summary>
		/// Shows the history panels. Button state depends on whether live data flows, on Hold, and
		/// on the Save state machine.
		/// </summary>
		private void CheckSelectedTaskView_History ()
		{
			m_MeasParas.TimeSettingsPanelVisible = false;
			m_MeasParas.ActMeasurementPanelVisible = false;
			m_MeasParas.GeneralSettingsActMeasurementPanelVisible = true;
			m_MeasParas.HistoryPanelVisible = true;
			// With live data, the DISABLED_NODATA left by HistoryMeasStart is promoted to ENABLED
			// here, so Save becomes available as soon as the view is refreshed.
			if (this.m_fDataReceivedFromCableInBetween)
			{
				if (m_eHistoryButtonSaveState == 0) // Ist für das Schreiben ins DB wichtig
				{
					m_eHistoryButtonSaveState = teButtonSaveState.ENABLED;
				}
				if (m_eHistoryButtonSaveState == teButtonSaveState.ENABLED)
				{
					buttonItemSaveToDB.Enabled = CSharedObjects.DatasetArchive.IsOpened;
				}
				else
				{
					buttonItemSaveToDB.Enabled = false;
				}
				buttonItemMeasPause.Enabled = true;
				// Reset and Zero stay off in Hold, and the panel buttons are labelled for Hold.
				if (HoldButtonState)
				{
					m_MeasParas.LabelButton_ForHistory_Hold_Modus ();
					buttonItemMeasReset.Enabled = false; // wichtig ! während Hold-Betrieb nicht erlaubt 
					buttonItemMeasZero.Enabled = false;  // wichtig ! während Hold-Betrieb nicht erlaubt 
				}
				else
				{
					m_MeasParas.LabelButton_ForHistory_SetParam ();
					buttonItemMeasReset.Enabled = true;
					buttonItemMeasZero.Enabled = true;
				}
			}
			else // Live-Messung ist nicht gestartet worden
			{
				m_MeasParas.LabelButton_ForHistory_SetParam ();
				buttonItemMeasPause.Enabled = false;
				buttonItemMeasReset.Enabled = false;
				buttonItemMeasZero.Enabled = false;
				// Without live data, unsaved results move to ENABLED_NO_NEW_DATA. A later Save
				// then goes to DISABLEDD_NO_NEW_DATA instead of starting the re-enable timer.
				if (m_eHistoryButtonSaveState == teButtonSaveState.ENABLED || m_eHistoryButtonSaveState == teButtonSaveState.ENABLED_NO_NEW_DATA)
				{	// wenn die Live-Messung unterbrochen wurde, es aber zu speichernde Daten gibt
					m_eHistoryButtonSaveState = teButtonSaveState.ENABLED_NO_NEW_DATA;
					buttonItemSaveToDB.Enabled = CSharedObjects.DatasetArchive.IsOpened;
				}
				else
				{	// wenn die Live-Messung unterbrochen wurde, es aber keine zu speichernde Daten gibt
					buttonItemSaveToDB.Enabled = false;
				}
			}
		}

		/// <summary>
		/// The MonXYZ layout shows the actual-measurement panels and switches off Pause, Reset and
		/// Zero.
		/// </summary>
		private void CheckSelectedTaskView_MonXYZ ()
		{
			m_MeasParas.TimeSettingsPanelVisible = false;
			m_MeasParas.HistoryPanelVisible = false;
			m_MeasParas.ActMeasurementPanelVisible = true;
			m_MeasParas.GeneralSettingsActMeasurementPanelVisible = true;

			buttonItemMeasPause.Enabled = false;
			buttonItemMeasReset.Enabled = false;
			buttonItemMeasZero.Enabled = false;
		}

		/// <summary>
		/// Reset, Zero and Save are never enabled on the timer view. Pause needs at least one
		/// segment and a timer in PREPARE or RUNNING.
		/// </summary>
		private void CheckSelectedTaskView_Timer ()
		{
			m_MeasParas.TimeSettingsPanelVisible = true;
			buttonItemSaveToDB.Enabled = false;
			m_MeasParas.HistoryPanelVisible = false;
			m_MeasParas.ActMeasurementPanelVisible = false;

			buttonItemMeasReset.Enabled = false;
			buttonItemMeasZero.Enabled = false;

			
			if (m_nActTimerMeas > 0)
			{
				if (m_eTimerRunning == teTCSState.STOP)
				{
					buttonItemMeasPause.Enabled = false;
				}
				else
				{
					buttonItemMeasPause.Enabled = true;
				}
			}
			else
			{
				buttonItemMeasPause.Enabled = false;
			}

			// Panel button labels are chosen by Hold first, then timer state, then whether live
			// data arrives. PREPARE with live data uses the running labels.
			if (HoldButtonState)
			{
				m_MeasParas.LabelButton_ForTimer_Hold_Modus ();
			}
			else
			{
				m_MeasParas.GeneralSettingsActMeasurementPanelVisible = true;
				m_MeasParas.TimeSettingsPanelEnabled = true;
				if (m_eTimerRunning == teTCSState.RUNNING)
				{
					m_MeasParas.LabelButton_ForTimer_Running ();
				}
				else
				{
					if (m_fDataReceivedFromCableInBetween)
					{
						if (m_eTimerRunning == teTCSState.PREPARE)
						{
							m_MeasParas.LabelButton_ForTimer_Running ();
						}
						else
						{
							m_MeasParas.LabelButton_ForTimer_NoRunning ();
						}
					}
					else
					{
						m_MeasParas.LabelButton_ForTimer_NoRunningNoData ();
					}
				}
			}
		}

		/// <summary>
		/// Ignored while the view is inactive. If IsConnected already reports false, BecomeInactive
		/// skips the device handshake and only resets local state.
		/// </summary>
		private void CommManager_Disconnected (CCommunicationManager sender, DisconnectedEventArgs e)
		{
			if (!m_fActive)
				return;

			BecomeInactive ();
			// Keeping m_fActive true lets HandleConnected call BecomeActive again when the device
			// reconnects.
			m_fActive = true;		// switch back "ON" so that the settings will also be cleared.
			m_eCmdLoop = TaskViewContainerMeas.teCmdLoop.NO_REACTION;
		}

		/// <summary>
		/// Restarts the start-up chain from step 0 unless BecomeInactive has asked for a stop; in
		/// that case it acknowledges with STOPPED_CMD_LOOP and returns. BecomeActive,
		/// Finish_DeviceIni and stopped measurement responses all call it, which together form a
		/// polling loop.
		/// </summary>
		private void GetGeneralDataFromDevice ()
		{
			if (!m_fActive)
				return;
			if (m_eCmdLoop == teCmdLoop.STOP_CMD_LOOP)
			{
				m_eCmdLoop = teCmdLoop.STOPPED_CMD_LOOP;
				return;
			}
			CheckSelectedTaskView ();
			if (CheckDatasetArchivOpen ())
			{
				SetGeneralRequest (true);
			}
		}

		/// <summary>
		/// Returns true, so GetGeneralDataFromDevice never skips the restart because of this check.
		/// </summary>
		bool CheckDatasetArchivOpen ()
		{
			return true;
		}

		#region Form-Handling

		/// <summary>
		/// Manual zeroing goes through CMeasFlow. The device command itself is sent from
		/// HandleMeasFlowCmdZeroing when CMeasFlow raises that event.
		/// </summary>
		private void buttonItemMeasZero_Click (object sender, EventArgs e)
		{
			m_MeasFlow.ZeroingManSet ();
		}

		/// <summary>
		/// Toggles Hold for the selected chart view; the other views ignore the click.
		/// </summary>
		private void buttonItemMeasPause_Click (object sender, EventArgs e)
		{
			if (SelectedTaskView == m_TaskViewTimer)
			{
				ChangeHold_ForTimer ();
			}
			if (SelectedTaskView == m_TaskViewHistory)
			{
				ChangeHold_ForHistory ();
			}
		}

		private void buttonItemCopyScreen_Click (object sender, EventArgs e)
		{
			CopyScreenToClipboard ();
		}

		private void buttonItemPrintScreen_Click (object sender, EventArgs e)
		{
			CopyScreenToPrinter ();
		}

		/// <summary>
		/// Saves only from the history view. In Hold the frozen copy is stored as it is. Otherwise
		/// a copy of the live dataset plus a snapshot of the current segment is stored, and the
		/// live dataset carries on. Both paths first record the current live unit and format in the
		/// stored header.
		/// </summary>
		private void buttonItemSaveToDB_Click (object sender, EventArgs e)
		{
			if (SelectedTaskView == m_TaskViewHistory)
			{
				if (HoldButtonState)
				{
					// DISABLED_HOLD remains until Hold is released, which sets the state back to
					// ENABLED.
					m_eHistoryButtonSaveState = teButtonSaveState.DISABLED_HOLD;
					CheckSelectedTaskView ();
					m_CDatasetHistoryHold.DatasetHeader.FirstDisplayUnit = CApplicationSettings.LiveMeasUnit;
					m_CDatasetHistoryHold.DatasetHeader.ResultsFormat = CApplicationSettings.LiveMeasResultsFormat;
					CSharedObjects.DatasetArchive.StoreDataset (m_CDatasetHistoryHold);
				}
				else
				{
					switch (m_eHistoryButtonSaveState)
					{
						case teButtonSaveState.ENABLED_NO_NEW_DATA:
							m_eHistoryButtonSaveState = teButtonSaveState.DISABLEDD_NO_NEW_DATA;
							break;
						default:
							m_eHistoryButtonSaveState = teButtonSaveState.DISABLED_RELEASE;
							break;
					}
					CheckSelectedTaskView ();
					CDataset CDataSetCopy;
					HST_CopyDataSetToSave (ref m_CDatasetHistoryAct, out CDataSetCopy);
					CDataSetCopy.DatasetHeader.FirstDisplayUnit = CApplicationSettings.LiveMeasUnit;
					CDataSetCopy.DatasetHeader.ResultsFormat = CApplicationSettings.LiveMeasResultsFormat;
					CSharedObjects.DatasetArchive.StoreDataset (CDataSetCopy);
					// After a live save the button stays off for one timerHistorySave interval of
					// 1000 ms. The tick then re-enables it if live data still flows without Hold.
					if (m_eHistoryButtonSaveState == teButtonSaveState.DISABLED_RELEASE)
					{
						timerHistorySave.Enabled = true;
					}
				}
                 CSharedObjects.DatasetArchive.OnDatasetArchiveModified ();
			}
		}

		// Reihenfolge in der die Methoden aufgerufen werden sind wichtig !
		private void HST_CopyDataSetToSave (ref CDataset CDataSet, out CDataset CDatasetHistorySave)
		{
			// The copy starts from the live dataset. If it ends with an unfinished snapshot, that
			// entry is removed from the copy only. The flag is then set again so that the next
			// finished segment removes the snapshot from the live dataset.
			CDatasetHistorySave = new CDataset (CDataSet); // Kopiere Act-DataSet
			if (HST_RemoveNotFinishedDataSet (ref CDatasetHistorySave))
			{	// falls die Messung läuft setze den «nicht-fertig«-DS auf «fertig«
				// der überzählige DS wird bei einem erneuten Start der Messung wieder aus dem CDatasetHistoryAct entfernt
				m_fAddNotFinishSubDataSetToHistoryAct = true; 
			}
			// Appends a fresh snapshot of the running segment to the copy, trimming the oldest
			// entry when 200 are present.
			HST_ActData (ref CDatasetHistorySave);
		}

		/// <summary>
		/// Trims at 200 and then appends the current CMeasFlow state, so the dataset never grows
		/// past 200 entries.
		/// </summary>
		private void HST_ActData (ref CDataset CDataSet)
		{
			if (CDataSet.CountSubDataset == 200)
			{
				CDataSet.SubDatasets.RemoveAt (0);
			}
			MeasFlowAddHistoryData (ref CDataSet);
		}

		/// <summary>
		/// Removes the last sub-dataset only when the flag marks it as an unfinished snapshot, and
		/// returns whether it did. The flag is false afterwards in both cases.
		/// </summary>
		private bool HST_RemoveNotFinishedDataSet (ref CDataset CDataSet)
		{
			if (m_fAddNotFinishSubDataSetToHistoryAct)
			{
				CDataSet.SubDatasets.RemoveAt (CDataSet.SubDatasets.Count - 1);
				m_fAddNotFinishSubDataSetToHistoryAct = false;
				return true;
			}
			return false;
		}

		/// <summary>
		/// Freezes the history. It removes any old snapshot, copies the live dataset to the hold
		/// dataset, appends the current segment snapshot there and shows it as hold. The same
		/// snapshot and progress header values are then added to the live dataset and marked
		/// unfinished, so live and hold end alike until the next finished segment replaces it.
		/// </summary>
		private void HST_CopyDataSetToHold ()
		{
			HST_RemoveNotFinishedDataSet (ref m_CDatasetHistoryAct);
			m_CDatasetHistoryHold = new CDataset (m_CDatasetHistoryAct);
			HST_ActData (ref m_CDatasetHistoryHold);
			m_CDatasetHistoryHold.DatasetHeader.TempUnit = CApplicationSettings.LiveMeasUnit;
			m_CDatasetHistoryHold.DatasetHeader.TempResultsFormat = CApplicationSettings.LiveMeasResultsFormat;
			m_CDatasetHistoryHold.DatasetHeader.TempGraphResultsDisplay = m_eResultDisplay;
			m_TaskViewHistory.DatasetToDisplayChangedHold (m_CDatasetHistoryHold);
			if (m_CDatasetHistoryAct.CountSubDataset == 200)
			{
				m_CDatasetHistoryAct.SubDatasets.RemoveAt (0);
			}
			CDatasetHeaderHST HistoryHeaderAct = (CDatasetHeaderHST)m_CDatasetHistoryAct.DatasetHeader;
			CDatasetHeaderHST HistoryHeaderHold = (CDatasetHeaderHST)m_CDatasetHistoryHold.DatasetHeader;
			// Adds the hold dataset's last sub-dataset to the live dataset instead of querying
			// CMeasFlow a second time.
			m_CDatasetHistoryAct.AddSubDataset (m_CDatasetHistoryHold.SubDatasets [m_CDatasetHistoryHold.SubDatasets.Count - 1]);
			HistoryHeaderAct.StoringDateTime = HistoryHeaderHold.StoringDateTime;
			HistoryHeaderAct.AvgProgress = HistoryHeaderHold.AvgProgress;
			HistoryHeaderAct.RssAct  = HistoryHeaderHold.RssAct;
			HistoryHeaderAct.RssRT = HistoryHeaderHold.RssRT;
			HistoryHeaderAct.TimeProgressCurrentSegment = HistoryHeaderHold.TimeProgressCurrentSegment;
			m_fAddNotFinishSubDataSetToHistoryAct = true;
		}

		/// <summary>
		/// Timer hold needs no snapshot: the finished segments are copied and shown as hold with
		/// the current display settings.
		/// </summary>
		private void TCS_CopyDataSetToHold ()
		{
			m_CDatasetTimerHold = new CDataset (m_CDatasetTimerAct);
			m_CDatasetTimerHold.DatasetHeader.TempUnit = CApplicationSettings.LiveMeasUnit;
			m_CDatasetTimerHold.DatasetHeader.TempResultsFormat = CApplicationSettings.LiveMeasResultsFormat;
			m_CDatasetTimerHold.DatasetHeader.TempGraphResultsDisplay = m_eResultDisplay;
			m_TaskViewTimer.DatasetToDisplayChangedHold (m_CDatasetTimerHold);
		}

		// Hold für Zeitmodus
		private void ChangeHold_ForTimer ()
		{
			// Turning Hold on copies the timer data to hold and shows it. Turning it off shows the
			// live timer dataset again with the current unit, format and results display.
			bool fChegedState = !(HoldButtonState);
            HoldButtonState = fChegedState;

			if (fChegedState)
			{	// bei unterbrochene Messung bestehendes DS-Unit und DS-Format kopieren
                
				TCS_CopyDataSetToHold ();       
				CheckSelectedTaskView ();
			}
			else
			{	// bei Messfortsetzung bestehendes DS-Unit und DS-Format kopieren 
				
				m_CDatasetTimerAct.DatasetHeader.TempUnit = CApplicationSettings.LiveMeasUnit;
				m_CDatasetTimerAct.DatasetHeader.TempResultsFormat = CApplicationSettings.LiveMeasResultsFormat;
				m_CDatasetTimerAct.DatasetHeader.TempGraphResultsDisplay = m_eResultDisplay;
				m_TaskViewTimer.DatasetToDisplayChangedLive(m_CDatasetTimerAct);
				CheckSelectedTaskView ();
			}
		}

		// Hold für Historymodus
		private void ChangeHold_ForHistory ()
		{
			// Turning Hold on changes a post-save DISABLED_RELEASE into DISABLED_HOLD. Turning it
			// off sets Save back to ENABLED and shows the live dataset.
			bool fChegedState = !(HoldButtonState);
            HoldButtonState = fChegedState;
			if (fChegedState)
			{   
				if (m_eHistoryButtonSaveState == teButtonSaveState.DISABLED_RELEASE)
				{
					m_eHistoryButtonSaveState = teButtonSaveState.DISABLED_HOLD;
				}
				HST_CopyDataSetToHold ();     
				
				CheckSelectedTaskView ();
			}
			else
			{
                m_eHistoryButtonSaveState = teButtonSaveState.ENABLED;
				m_CDatasetHistoryAct.DatasetHeader.TempUnit = CApplicationSettings.LiveMeasUnit;
				m_CDatasetHistoryAct.DatasetHeader.TempResultsFormat = CApplicationSettings.LiveMeasResultsFormat;
				m_CDatasetHistoryAct.DatasetHeader.TempGraphResultsDisplay = m_eResultDisplay;
				m_TaskViewHistory.DatasetToDisplayChangedLive(m_CDatasetHistoryAct);
				CheckSelectedTaskView ();
			}
		}

		// schaltet die Screen-Anzeige zwischen Hold oder Messung um
		private bool HoldButtonState
		{
			// Compares the button image by reference with m_StartImage.
			get
			{ 
				if (buttonItemMeasPause.Image == m_StartImage)
				{
					return true;
				}
				return false;
			}
			set
			{
				// Hold shows the start image and live shows the pause image, each with its own
				// tooltip key.
				if (value)
				{
					buttonItemMeasPause.Image = m_StartImage;
					buttonItemMeasPause.Tooltip = CDictionary.GetDictionaryEntry ("PauseTooltypLiveText");
				}
				else
				{
					buttonItemMeasPause.Image = m_PauseImage;
					buttonItemMeasPause.Tooltip = CDictionary.GetDictionaryEntry ("PauseTooltypHoldText");
				}
			}
		}

		/// <summary>
		/// Discards the collected history by starting a new empty history dataset.
		/// </summary>
		private void buttonItemMeasReset_Click (object sender, EventArgs e)
		{
			HistoryMeasStart ();
		}
		#endregion

		/// <summary>
		/// The button is disabled while the live-value window is shown. The window's quit and hide
		/// events re-enable it while live data flows.
		/// </summary>
		private void buttonItemMeasDigitalDisplay_Click (object sender, EventArgs e)
		{
			buttonItemMeasDigitalDisplay.Enabled = false;
			m_LiveValueForm.FormShow ();
		}

		#region Request-Reaction

		//Request-Reaction Allgemein -----------------------------------------------------------

		private void SetGeneralRequest (params bool [] fReset)
		{
			// Passing true restarts at step 0; a call without arguments continues from the current
			// index.
			if ((fReset.Length > 0) && (fReset [0]))
			{
				m_nGeneralRequest = 0;
			}

			// The bound is the flag array's length, nine, so indexes 0 to 8 are the ones this loop
			// can run.
			int nCount = (m_afInitCmdGeneralMethods != null) ? m_afInitCmdGeneralMethods.Length : 0;
			for (; m_nGeneralRequest < nCount; )
			{
				if (m_afInitCmdGeneralMethods [m_nGeneralRequest])
				{
					int nIndex = m_nGeneralRequest;
					m_nGeneralRequest++;
					// Blocks the calling thread for 100 ms before each step.
					System.Threading.Thread.Sleep (100);
					// Only one step runs per call; the next starts when its response handler or
					// the step itself calls back. For example, index 5 (SetDataforGeneralView)
					// ends with SetGeneralRequest, which immediately runs index 6.
					m_aInitCmdMethods [nIndex].Invoke ();
					return;
				}
				else
				{
					m_nGeneralRequest++;
				}
			}
		}

		//Requests-Methoden -----------------------------------------------------------

		private void Cmd_GetSampleRate_fromDevice ()
		{
			CSharedObjects.CommManager.EnqueueCmd (m_nCmdQueueGroupID_LiveMeas, m_CGetSampleRateCmd);
		}

		private void Cmd_SetSampleRate_toDevice ()
		{
			// Always requests 5, the same value as m_nSampleRateLiveMeas_Hz.
			m_CSetSampleRateCmd.SampleRate = 5;
			CSharedObjects.CommManager.EnqueueCmd (m_nCmdQueueGroupID_LiveMeas, m_CSetSampleRateCmd);
		}

		private void Cmd_GetProbeDataParam_fromDevice ()
		{
			CSharedObjects.CommManager.EnqueueCmd (m_nCmdQueueGroupID_LiveMeas, m_CGetProbeDataCmd);
		}

		private void Cmd_GetProbeInfoParam_fromDevice ()
		{
			CSharedObjects.CommManager.EnqueueCmd (m_nCmdQueueGroupID_LiveMeas, m_CGetProbeInfoCmd);
		}
		
		private void Cmd_GetBattery_fromDevice ()
		{
			CSharedObjects.CommManager.EnqueueCmd (m_nCmdQueueGroupID_LiveMeas, m_CGetBatteryCmd);
		}

		private void Cmd_StartCableInBetween ()
		{
			// Firmware at or above the HP01 support version gets the extended command, whose
			// response carries GPS values. Older firmware gets the plain command, and GPS is
			// filled in as invalid.
			if (CSharedObjects.ConnectedDeviceFWVersion >= VersionFW_Support.Version_DeviceFW_SUPPORT_HP01)
			{
				CSharedObjects.CommManager.EnqueueCmd (m_nCmdQueueGroupID_LiveMeas, m_CMeasurementStartCIBExt0Cmd);
			}
			else
			{
				CSharedObjects.CommManager.EnqueueCmd (m_nCmdQueueGroupID_LiveMeas, m_CMeasurementStartCIBCmd);
			}

		}

		private void Cmd_StopCableInBetween ()
		{
			// The flag is cleared after enqueueing; BecomeInactive then waits for
			// HandleCmd_MeasStopCIB to set it.
			CSharedObjects.CommManager.EnqueueCmd (m_nCmdQueueGroupID_LiveMeas, m_CMeasurementStopCIBCmd);
			m_bStopCIBResp = false;
		}

		private void Cmd_ZeroNA ()
		{
			// Shows "NA Zero" on the diagnostic label; Test_ShowActMeas clears it after 15 further
			// measurement responses.
			Test_ShowCmd (true);
			CSharedObjects.CommManager.EnqueueCmd(m_nCmdQueueGroupID_LiveMeas, m_CZeroNACmd);
		}

		private void Cmd_GetEHPModeParam_fromDevice ()
		{
			CSharedObjects.CommManager.EnqueueCmd (m_nCmdQueueGroupID_LiveMeas, m_CGetEHPModeCmd);
		}

		//Requests-Reaction-Handles -----------------------------------------------------------

		private void HandleConnected (EventArgs e)
		{
			// Runs after the main form's initial commands. It records the device identity and
			// applies the fixed standard defaults. If this view was active, including after a
			// disconnect, it re-enters BecomeActive to restart the chain.
			m_CDatasetGeneral.DatasetHeader.DeviceProductName = CSharedObjects.ConnectedDeviceProductName;
			m_CDatasetGeneral.DatasetHeader.DeviceSerialNumber = CSharedObjects.ConnectedDeviceSerialNumber;
			m_CDatasetGeneral.DatasetHeader.DeviceCalDueDate = CSharedObjects.ConnectedDeviceCalDueDate;

            m_CDatasetGeneral.DatasetHeader.ApplyStandard = Constants.NBM.teNBM.STANDARD_BRD; // ISO08998 = 4 = Breitband 
			m_CDatasetGeneral.DatasetHeader.ErefE = 1.0f;  // ISO08998 = 1.0f 
			m_CDatasetGeneral.DatasetHeader.ErefH = 1.0f; // ISO08998= 1.0f 
			m_CDatasetGeneral.DatasetHeader.AutoZeroInterval = string.Empty;
			if (m_fActive)
			{   // falls der User im Vordergrund ist
				BecomeActive ();
			}
		}

		private void HandleCmd_MeasStopCIB (CResponse CResp)
		{
			// Releases the wait loop in BecomeInactive.
			m_bStopCIBResp = true;
		}

		// Bearbeitung des Responses der CMeasurementStartCIBCmd
		private void HandleCmd_MeasStartCIB (CResponse CResp)
		{
			// Auswertung der gemessenen Daten und ggf. übergabe der Werte z.B. GPS-Werte in die Datenbank
			CMeasFlow.sFLOW_VALUE_CIB sFlowVal = new CMeasFlow.sFLOW_VALUE_CIB ();
			CMeasurementCIBResp CMeasResp = (CMeasurementCIBResp)CResp;
			bool bFirstMeas = false;
			// Unparsed responses are dropped. Parsed ones are copied into the CMeasFlow input
			// structure with GPS marked invalid.
			if (!CMeasResp.SuccessfullyParsed)
			{
				return;
			}
			sFlowVal.rdResult1 = CMeasResp.Result1;
			sFlowVal.rdResult2 = CMeasResp.Result2;
			sFlowVal.rdResult3 = CMeasResp.Result3;
			sFlowVal.eStopFlag = CMeasResp.StopFlag;
			sFlowVal.eZeroFlag = CMeasResp.ZeroFlag;
			CSharedObjects.BatteryCap = CMeasResp.BatteryCap;
			sFlowVal.sGPSVal.eGPSConnected = Constants.NBM.teNBM.NO_GPS;// für CIB unbenutzt
			sFlowVal.sGPSVal.eGPSFlag = Constants.NBM.teNBM.GPS_PARAM_INVALID; // für CIB unbenutzt
			sFlowVal.sGPSVal.rdGPSLatitude = 0.0;// für CIB unbenutzt
			sFlowVal.sGPSVal.rdGPSLongitude = 0.0;// für CIB unbenutzt
			sFlowVal.sGPSVal.rfGPSAltitude = 0.0f;// für CIB unbenutzt
			sFlowVal.fTimerRunning = false;

			// Order matters here. TempHandle1 sets the status and handles the stop or
			// first-measurement state, then the diagnostic label is updated, then TempHandle2
			// feeds CMeasFlow with the first-measurement flag from TempHandle1.
			TempHandle1Cmd_MeasStartCIB (ref sFlowVal, ref bFirstMeas);
			Test_ShowActMeas(CMeasResp);
			TempHandle2Cmd_MeasStartCIB (ref sFlowVal, ref bFirstMeas);
		}

		// Bearbeitung des Responses der CMeasurementStartCIBExt0Cmd
		private void HandleCmd_MeasStartCIBExt0 (CResponse CResp)
		{
			// Same path as HandleCmd_MeasStartCIB, except that GPS connection, flag and
			// coordinates come from the response.
			CMeasFlow.sFLOW_VALUE_CIB sFlowVal = new CMeasFlow.sFLOW_VALUE_CIB ();
			CMeasurementCIBEXT0Resp CMeasRespExt = (CMeasurementCIBEXT0Resp)CResp;
			bool bFirstMeas = false;

			if (!CMeasRespExt.SuccessfullyParsed)
				return;

			sFlowVal.rdResult1 = CMeasRespExt.Result1;
			sFlowVal.rdResult2 = CMeasRespExt.Result2;
			sFlowVal.rdResult3 = CMeasRespExt.Result3;
			sFlowVal.eStopFlag = CMeasRespExt.StopFlag;
			sFlowVal.eZeroFlag = CMeasRespExt.ZeroFlag;
			CSharedObjects.BatteryCap = CMeasRespExt.BatteryCap;
			sFlowVal.sGPSVal.eGPSConnected = CMeasRespExt.GPSConnected;
			sFlowVal.sGPSVal.eGPSFlag = CMeasRespExt.GPSFlag;
			sFlowVal.sGPSVal.rdGPSLatitude = CMeasRespExt.GPSLatitude;
			sFlowVal.sGPSVal.rdGPSLongitude = CMeasRespExt.GPSLongitude;
			sFlowVal.sGPSVal.rfGPSAltitude = CMeasRespExt.GPSAltitude;
			sFlowVal.fTimerRunning = false;

			TempHandle1Cmd_MeasStartCIB (ref sFlowVal, ref bFirstMeas);
			Test_ShowActMeas (CMeasRespExt);
			TempHandle2Cmd_MeasStartCIB (ref sFlowVal, ref bFirstMeas);
		}

		private void TempHandle1Cmd_MeasStartCIB (ref CMeasFlow.sFLOW_VALUE_CIB sFlowVal, ref bool bFirstMeas)
		{
			// A stopped response queues an empty command and resets live state through
			// MeasStopAll. The first non-stopped response after that runs CableInBetween_FirstMeas
			// and reports bFirstMeas true; later ones report false.
			bFirstMeas = false;
			if (sFlowVal.eZeroFlag == Constants.NBM.teNBM.MEAS_FLOW_ZERO_VAL)
			{
				SetStatusLineMessage (teStatusLineMessage.ZEROING);
			}
			else
			{
				SetStatusLineMessage (teStatusLineMessage.MEAS_RUNNING);
			}
			if (sFlowVal.eStopFlag == Constants.NBM.teNBM.IS_STOPPED)
			{
				CSharedObjects.CommManager.EnqueueCmd (m_nCmdQueueGroupID_LiveMeas, m_CEmptyCommand);
				MeasStopAll ();
			}
			else
			{
				if (!m_fDataReceivedFromCableInBetween)
				{
					CableInBetween_FirstMeas ();
					bFirstMeas = true;
				}
				else
				{
					m_fDataReceivedFromCableInBetween = true;
					bFirstMeas = false;
				}
			}
		}

		private void TempHandle2Cmd_MeasStartCIB (ref CMeasFlow.sFLOW_VALUE_CIB sFlowVal, ref bool bFirstMeas)
		{
			// Tells CMeasFlow whether a timer is running, then counts the timer down by one sample
			// period per response. A LiveMeasTimerDuration of 60 gives 60000 ms, which reaches
			// exactly 0 after 300 responses of 200 ms and stops the timer.
			if (m_eTimerRunning == teTCSState.RUNNING)
			{
				sFlowVal.fTimerRunning = true;
			}
			else
			{
				sFlowVal.fTimerRunning = false;
			}

			m_MeasFlow.GetMeasDataCIB (ref sFlowVal, bFirstMeas);

			if (sFlowVal.fTimerRunning) // stop Timer nach Programmdurchlauf wenn seine Zeit des Intervalls abgelaufen ist
			{
				m_nActTimerDuration_ms = m_nActTimerDuration_ms - m_nSampleRateLiveMeas_ms;
				// The remaining-time display is frozen while Hold is on, though the countdown
				// continues.
				if (!HoldButtonState)
				{
					m_MeasParas.SetActRemainingTime (m_nActTimerDuration_ms);
				}
				if (m_nActTimerDuration_ms == 0) // Intervall abgelaufen
				{
					TimerMeasStop ();
				}
			}

			if (sFlowVal.eStopFlag == Constants.NBM.teNBM.IS_STOPPED)
			{	// falls die Datenbank geschlossen wurde, während Messdaten aus dem NB-Device kommen
				// Restarts the start-up chain, which ends by starting measurement again once a
				// probe is present without EHP mode.
				GetGeneralDataFromDevice ();
			}
		}

		private void HandleCmd_GetSampleRateCmd (CResponse CResp)
		{
			// A response that fails to parse returns without calling SetGeneralRequest, so the
			// chain does not advance from this step.
			CIntegerResp CIntegerResponse = (CIntegerResp)CResp;
			if (!CIntegerResponse.SuccessfullyParsed)
			{
				return;
			}
			// A reply of 5 skips the set-rate step. The counter is 1 after step 0 runs, the reply
			// makes it 2, and SetGeneralRequest then runs the probe-data step.
			if (CIntegerResponse.nParam01 == 5)
			{
				m_nGeneralRequest++;
			}
			SetGeneralRequest ();
		}

		private void HandleCmd_SetSampleRateCmd (CResponse CResp)
		{
			// The set-rate response is not inspected; the chain simply moves on.
			SetGeneralRequest ();
		}

		private void HandleCmd_GetProbeDataCmd (CResponse CResp)
		{
			// Copies probe name, limits and standard into the general header. A serial number of
			// "0" is treated as no probe: the status line says so, and Finish_DeviceIni later
			// restarts the chain instead of starting measurement.
			CProbeDataResp CProbeDataResponse = (CProbeDataResp)CResp;
			if (!CProbeDataResponse.SuccessfullyParsed)
			{
				return;
			}
			m_CProbeDataResp = CProbeDataResponse;
			m_CDatasetGeneral.DatasetHeader.ProbeProductName = CProbeDataResponse.ProbeName;
			m_CDatasetGeneral.DatasetHeader.ProbeSerialNumber = CProbeDataResponse.SerialNumber;
			m_CDatasetGeneral.DatasetHeader.ProbeConnectionType = CProbeDataResponse.ConnectionType;
			m_CDatasetGeneral.DatasetHeader.ProbeEminA = CProbeDataResponse.ProbePartA.Emin;
			m_CDatasetGeneral.DatasetHeader.ProbeEmaxA = CProbeDataResponse.ProbePartA.Emax;
			m_CDatasetGeneral.DatasetHeader.ProbeEminB = CProbeDataResponse.ProbePartB.Emin;
			m_CDatasetGeneral.DatasetHeader.ProbeEmaxB = CProbeDataResponse.ProbePartB.Emax;
			m_CDatasetGeneral.DatasetHeader.ProbeLowerFreqLimitA = CProbeDataResponse.ProbePartA.Fmin;
			m_CDatasetGeneral.DatasetHeader.ProbeUpperFreqLimitA = CProbeDataResponse.ProbePartA.Fmax;
			m_CDatasetGeneral.DatasetHeader.ProbeLowerFreqLimitB = CProbeDataResponse.ProbePartB.Fmin;
			m_CDatasetGeneral.DatasetHeader.ProbeUpperFreqLimitB = CProbeDataResponse.ProbePartB.Fmax;
			m_CDatasetGeneral.DatasetHeader.ShapedProbe = CProbeDataResponse.IsShapedProbe ? Constants.NBM.teNBM.YES : Constants.NBM.teNBM.NO;
			m_CDatasetGeneral.DatasetHeader.StandardID = CProbeDataResponse.StandardID;
			m_CDatasetGeneral.DatasetHeader.StandardName = CProbeDataResponse.StandardName;

			if (m_CDatasetGeneral.DatasetHeader.ProbeSerialNumber == "0")
			{
				SetStatusLineMessage (teStatusLineMessage.NO_PROBE);
			}
			SetGeneralRequest (); // HandleCmd_GetProbeDataCmd
		}

		private void HandleCmd_GetProbeInfoCmd (CResponse CResp)
		{
			// Stores the calibration due date and the field type; the field type decides the unit
			// switch in CheckUnitForProbe.
			CProbeInfoResp CInfoResponse = (CProbeInfoResp)CResp;
			if (!CInfoResponse.SuccessfullyParsed)
			{
				return;
			}
			m_CDatasetGeneral.DatasetHeader.ProbeCalDueDate = CInfoResponse.CalibrationDueDate;
			m_CDatasetGeneral.DatasetHeader.ProbeFieldType = CInfoResponse.FieldType;
			CProbeCalWarning.ProbeCalWarning(CInfoResponse);
			SetGeneralRequest ();
		}

		private void HandleCmd_GetBatteryCmd (CResponse CResp)
		{
			// Stores the battery level in CSharedObjects.BatteryCap, which every measurement
			// response also updates.
			CIntegerResp CIntegerResponse = (CIntegerResp)CResp;
			if (!CIntegerResponse.SuccessfullyParsed)
			{
				return;
			}
			CSharedObjects.BatteryCap = CIntegerResponse.nParam01;
			SetGeneralRequest ();
		}

		private void HandleCmd_GetEHPModeCmd (CResponse CResp)
		{
			CEnumResp CEnumResponse = (CEnumResp)CResp; // not SuccessfullyParsed is not implemented for CEnumResp !!
			// EHP mode ON sets the status message and makes Finish_DeviceIni restart the chain
			// instead of starting measurement.
			m_CDatasetGeneral.DatasetHeader.EHPMode = CEnumResponse.eParam01;
			if (m_CDatasetGeneral.DatasetHeader.EHPMode == Constants.NBM.teNBM.EHP_MODE_ON)
			{
				SetStatusLineMessage (teStatusLineMessage.EHP_MODE_ON);
			}
			SetGeneralRequest ();
		}

		// Finish Allgemein ------------------

		// für Combi- und Einzelsystem relevante Daten
		private void SetDataforGeneralView ()
		{
			// Local step 5: refreshes the frequency correction, shows the general header in the
			// general view, and continues the chain synchronously.
			SetFreqCorrToGenralMeasParam ((Constants.NBM.teNBM)m_MeasParas.FrequencyCorrection, m_MeasParas.Frequency);
			m_TaskViewGeneral.DatasetToDisplayChanged(m_CDatasetGeneral);
			m_TaskViewGeneral.HideRows(m_TaskViewGeneral.m_anRowIndices);
			SetGeneralRequest (); // SetDataforGeneralView()
		}

		// Neubelegung der Einstellungsparameter nach Wechsel des Anzeigefensters
		private void Ini_MessparameterControl ()
		{
			// Loads the application settings for the selected chart view; the general view loads
			// nothing.
			if (SelectedTaskView == m_TaskViewTimer)
			{
				m_MeasParas.TakeAppSettingsForTimer ();
			}
			else if (SelectedTaskView == m_TaskViewHistory)
			{
				m_MeasParas.TakeAppSettingsForHistory ();
			}
			else if (SelectedTaskView == m_TaskViewMonXYZ)
			{
				m_MeasParas.TakeAppSettingsForMonXYZ();
			}
		}

		private void Finish_DeviceIni ()
		{
			// Step 7 hands the probe data to the panel and CMeasFlow, adjusts the live unit to the
			// probe type, and clears Hold if no timer segment exists.
			m_MeasParas.SetProbeData (m_CProbeDataResp);
			m_MeasFlow.SetProbeData (m_CProbeDataResp);
			CheckUnitForProbe ();

			Ini_MessparameterControl ();

			if (m_nActTimerMeas == 0)
			{
				HoldButtonState = false;
			}

			// Without a probe, with a null serial number, or in EHP mode, the chain restarts from
			// step 0. Otherwise the frequency correction is set and the chain continues to step 8,
			// which starts the measurement.
			if ((m_CDatasetGeneral.DatasetHeader.ProbeSerialNumber == "0") ||
				(m_CDatasetGeneral.DatasetHeader.ProbeSerialNumber == null) ||
				(m_CDatasetGeneral.DatasetHeader.EHPMode == Constants.NBM.teNBM.EHP_MODE_ON))
			{ // sehr langsame Abfrageschleife
				GetGeneralDataFromDevice ();
			}
			else
			{ // normale Geschwindigkeit
				m_MeasFlow.SetFreqCorr ((Constants.NBM.teNBM)m_MeasParas.FrequencyCorrection, m_MeasParas.Frequency);
				SetGeneralRequest ();
			}
		}

		private void CheckUnitForProbe ()
		{
			// Only corrects a unit of the wrong field kind: an ML01 probe turns kV/m into A/m, and
			// an EL01 probe turns A/m into kV/m. Other units and other field types stay unchanged.
			if (m_CDatasetGeneral.DatasetHeader.ProbeSerialNumber == "0")
			{
				return;
			}
			switch (m_CDatasetGeneral.DatasetHeader.ProbeFieldType)
			{
				case Constants.NBM.teNBM.ML01: //sonde ist magnetisch
					if (CApplicationSettings.LiveMeasUnit == Constants.NBM.teNBM.UNIT_kVDIVm)
					{
						CApplicationSettings.LiveMeasUnit = Constants.NBM.teNBM.UNIT_AmDIVm;
					}
					break;
				case Constants.NBM.teNBM.EL01: // Sonde ist elektrisch
					if (CApplicationSettings.LiveMeasUnit == Constants.NBM.teNBM.UNIT_AmDIVm)
					{
						CApplicationSettings.LiveMeasUnit = Constants.NBM.teNBM.UNIT_kVDIVm;
					}
					break;
			}
		}

		private void CableInBetween_FirstMeas ()
		{
			// Runs on the first live response. It enables the live buttons and the digital
			// display, starts the progress marquee, rebuilds the timer header and starts a new
			// history dataset.
			m_fDataReceivedFromCableInBetween = true;
			buttonItemMeasDigitalDisplay.Enabled = true;

			CSharedObjects.StatusLineProgressMarqueeMode = true;

			CheckSelectedTaskView (); // alle Buttons in der ToolBar werden je nach Bedürfnis aktiviert
			SetTimerMeasDataSet(false); // sicherheitshalber wird der DataSetHeader zur Anzeige gesetzt

			HistoryMeasStart (); // löst bei ersten Mal ein Clear-Screen aus	
		}

		private void SetStatusLineMessage (teStatusLineMessage eStatusLineMessage)
		{
			// The chart labels are set on every call for NO_PROBE and EHP_MODE_ON. The shared
			// status line is rewritten only when the message differs from the last one, so
			// repeated calls per response leave it untouched.
			switch (eStatusLineMessage)
			{
				case teStatusLineMessage.NO_PROBE:
					m_TaskViewTimer.SetLabelMsgText (CDictionary.GetDictionaryEntry ("NoProbeConnectedText"));
					m_TaskViewHistory.SetLabelMsgText (CDictionary.GetDictionaryEntry ("NoProbeConnectedText"));
					break;
				case teStatusLineMessage.EHP_MODE_ON:
					m_TaskViewTimer.SetLabelMsgText (CDictionary.GetDictionaryEntry ("EHPModeOnText"));
					m_TaskViewHistory.SetLabelMsgText (CDictionary.GetDictionaryEntry ("EHPModeOnText"));
					break;
			}

			if (m_eStatusLineMessage == eStatusLineMessage)
			{
				return;
			}
			m_eStatusLineMessage = eStatusLineMessage;
			switch (eStatusLineMessage)
			{
				case teStatusLineMessage.MEAS_RUNNING:
					CSharedObjects.StatusLineMessage = CDictionary.GetDictionaryEntry ("MeasurementRunningText");
					break;
				case teStatusLineMessage.NO_PROBE:
					CSharedObjects.StatusLineMessage = CDictionary.GetDictionaryEntry ("NoProbeConnectedText");
					break;
				case teStatusLineMessage.ZEROING:
					CSharedObjects.StatusLineMessage = CDictionary.GetDictionaryEntry ("ZeroTooltypText");
					break;
				case teStatusLineMessage.EHP_MODE_ON:
					CSharedObjects.StatusLineMessage = CDictionary.GetDictionaryEntry ("EHPModeOnText");
					break;
				default:
					CSharedObjects.StatusLineMessage = string.Empty;
					break;
			}
		}

		private void MeasStopAll ()
		{
			// Shared reset used for a stopped device, for deactivation and by the constructor. It
			// clears the live flag first, so TimerMeasStop and CheckSelectedTaskView see no live
			// data. It then stops a prepared or running timer, releases Hold and turns off the
			// marquee.
			m_fDataReceivedFromCableInBetween = false;
			if ((m_eTimerRunning == teTCSState.RUNNING) ||
				(m_eTimerRunning == teTCSState.PREPARE)) // Re-Init des Timers falls CIB-Messung beendet wird
			{
				TimerMeasStop ();
			}
			HoldButtonState = false; // nach Reset wird der Hold-Pause unterbrochen
			CSharedObjects.StatusLineProgressMarqueeMode = false;
			CheckSelectedTaskView ();
		}


		// Dataflow-Logik Zeitstimmung-Messung -------------------------------

		private void TimerMeasPrepare ()
		{
			// Enters PREPARE: loads the duration (seconds times 1000) and builds the timer header
			// with the panel's date, without starting CMeasFlow's timer.
			m_eTimerRunning = teTCSState.PREPARE;
			m_nTimerDuration_ms = CApplicationSettings.LiveMeasTimerDuration * 1000;
			m_nActTimerDuration_ms = m_nTimerDuration_ms;
			SetTimerMeasDataSet (false); // es soll nur der Header angelegt und gesetzt werden
			m_nActTimerMeas = 0;
			CheckSelectedTaskView ();
		}

		private void TimerMeasStart ()
		{
			// The duration is read again from the settings at start, so a changed setting since
			// prepare is the one used.
			m_nTimerDuration_ms = CApplicationSettings.LiveMeasTimerDuration * 1000;
			m_nActTimerDuration_ms = m_nTimerDuration_ms;

			m_MeasFlow.StartTimerMeas (); // ! Muss vor der Messparameterübergabe erfolgen

			SetTimerMeasDataSet (true); // es soll nur der Header angelegt und gesetzt werden und die Startzeit auf die aktuelle Zeit

			m_eTimerRunning = teTCSState.RUNNING;

			// Marks the archive in use until TimerMeasStop clears the mark.
			CSharedObjects.DatasetArchiveInUse = true;
			m_nActTimerMeas = 0;
			CheckSelectedTaskView ();
		}

		private void TimerMeasStop ()
		{
			// Leaves Hold first so the timer view returns to live. It then resets the state and
			// countdown and stops CMeasFlow's timer.
			if (HoldButtonState)
			{
                ChangeHold_ForTimer ();
			}

			m_eTimerRunning = teTCSState.STOP;
			m_nActTimerDuration_ms = 0;
			m_MeasParas.SetStartDateTimeControl = false;
			m_MeasFlow.StopTimerMeas ();
			// If any segment exists, the result is copied to the hold dataset and shown there
			// while the button stays in live state, and the archive is told it changed.
			if (m_nActTimerMeas>0)
			{
                TCS_CopyDataSetToHold();
                CSharedObjects.DatasetArchive.OnDatasetArchiveModified();
			}
            CSharedObjects.DatasetArchiveInUse = false;
			CheckSelectedTaskView ();
		}

		private bool ExitOfTimerMode ()
		{
			// Only the timer view with a prepared or running timer blocks leaving; the warning
			// dialog is shown and false is returned.
			if (SelectedTaskView == m_TaskViewTimer)
			{
				if ((m_eTimerRunning == teTCSState.RUNNING) || (m_eTimerRunning == teTCSState.PREPARE))
				{
					OKBox.ShowDialog (CDictionary.GetDictionaryEntry ("NoChangeOfTimerModeText"),
									  CDictionary.GetDictionaryEntry ("MainFormTitle"),
									  OKBox.teIcon.WARNING);
					return false;
				}
			}
			return true;
		}

		// Dataflow-Logik Historymessung -------------------------------

		// --- History ---
		private void HistoryMeasStart ()
		{
			// Starts a fresh history. It clears the snapshot flag, resets the duration and
			// CMeasFlow's time scale, builds a new empty dataset and sets Save to DISABLED_NODATA
			// before the toolbar refresh.
			m_fAddNotFinishSubDataSetToHistoryAct = false;
			m_nHistoryDuration_ms = (int)m_MeasParas.TimeScale * 1000;
			m_nActHistoryDuration_ms = m_nHistoryDuration_ms;
			m_MeasFlow.SetHistory_TimeScale ((int)m_MeasParas.TimeScale);

			SetHistoryMeasDataSet (); // nur DataSetHeader wird angelegt und gesetzt
			m_eHistoryButtonSaveState = teButtonSaveState.DISABLED_NODATA;
			
			CheckSelectedTaskView ();

			m_nActHistoryMeas = 0;
		}

		private bool SetHistoryMeasDataSet ()
		{
			// Without a connection or with no probe, the chart is cleared with null and false is
			// returned, leaving m_CDatasetHistoryAct as it was.
			if (!CSharedObjects.CommManager.IsConnected || m_CDatasetGeneral.DatasetHeader.ProbeSerialNumber == "0")
			{
				m_TaskViewHistory.DatasetToDisplayChangedLive (null);
				return false;
			}

			CDatasetHeaderHST CDatasetHeaderHistory = new CDatasetHeaderHST ();
            CDatasetHeader.CopyDatasetHeader(m_CDatasetGeneral.DatasetHeader, CDatasetHeaderHistory);
			// Records a sample rate of 5, the same rate requested from the device.
			CDatasetHeaderHistory.SampleRate = 5;
			CDatasetHeaderHistory.StoringDateTime = System.DateTime.Now;
			CDatasetHeaderHistory.DatasetFineType = Constants.NBM.teNBM.HST;
			CDatasetHeaderHistory.GPSFlag = Constants.NBM.teNBM.GPS_PARAM_INVALID;// Unbekannt bei der Anlage des DataSet
			CDatasetHeaderHistory.GPSLatitude = 0;
			CDatasetHeaderHistory.GPSLongitude = 0;
			CDatasetHeaderHistory.GPSAltitude = 0;
			CDatasetHeaderHistory.Frequency = m_MeasParas.Frequency;
			CDatasetHeaderHistory.FrequencyCorrection = (Constants.NBM.teNBM)m_MeasParas.FrequencyCorrection;
			CDatasetHeaderHistory.ResultType = (Constants.NBM.teNBM)m_MeasParas.ResultTyp;
			CDatasetHeaderHistory.AvgTime = (int)m_MeasParas.AveragingTime;
			CDatasetHeaderHistory.AvgProgress = 0;
			CDatasetHeaderHistory.Unit = Constants.NBM.teNBM.UNIT_schwachfeld_Vm;
			CDatasetHeaderHistory.CombiProbeUse = Constants.NBM.teNBM.CP_STRICT;
			CDatasetHeaderHistory.ResultsFormat = CApplicationSettings.LiveMeasResultsFormat;
			CDatasetHeaderHistory.AutoZeroInterval = m_MeasParas.GetAutoZeroInterval;
			
			// The scale is stored in whole minutes by integer division: 600 s gives 10, and 90 s
			// gives 1.
			CDatasetHeaderHistory.HistoryTimeScale = ((int)m_MeasParas.TimeScale) / 60;
			CDatasetHeaderHistory.TimeProgressCurrentSegment = 0;
			CDatasetHeaderHistory.FirstDisplayUnit = CApplicationSettings.LiveMeasUnit;
			CDatasetHeaderHistory.TempUnit = CDatasetHeaderHistory.FirstDisplayUnit;
			// The x axis spans minus the time scale to 0, for example -600 to 0.
			float rfHistoryXMin = (int)m_MeasParas.TimeScale;
			CDatasetHeaderHistory.TempXMin = -rfHistoryXMin;
			CDatasetHeaderHistory.TempXMax = 0;
			CValuesChartHelpers.AssignDatasetZoomY100Percent (CDatasetHeaderHistory);
			CValuesChartHelpers.ResetTempValues (CDatasetHeaderHistory);
			CDatasetHeaderHistory.TempGraphResultsDisplay = m_eResultDisplay;
			m_CDatasetHistoryAct = new CDataset (CDatasetHeaderHistory);
			m_TaskViewHistory.DatasetToDisplayChangedLive (m_CDatasetHistoryAct); // setzt den PickList-Index des Kachelmenü

			return true;
		}

		// --- Timer ---
		private void SetTimerMeasDataSet (bool bActDate)
		{
			// Same guard as for history: no connection or no probe clears the timer chart and
			// keeps the previous dataset.
			if (!CSharedObjects.CommManager.IsConnected || m_CDatasetGeneral.DatasetHeader.ProbeSerialNumber == "0")
			{
				m_TaskViewTimer.DatasetToDisplayChangedLive (null);
				return;
			}

			CDatasetHeaderTIM CDatasetHeaderTimer = new CDatasetHeaderTIM ();
            CDatasetHeader.CopyDatasetHeader(m_CDatasetGeneral.DatasetHeader, CDatasetHeaderTimer);
			if (bActDate)
			{
				CDatasetHeaderTimer.StoringDateTime = System.DateTime.Now;
			}
			else
			{ // Benutzt für Änderungen der Zeitparameter und Wiederaufnahme nach Hold
				CDatasetHeaderTimer.StoringDateTime = m_MeasParas.DateTime;
			}
			CDatasetHeaderTimer.DatasetFineType = Constants.NBM.teNBM.T1;// Zeitstimmungsmessung
			CDatasetHeaderTimer.GPSFlag = Constants.NBM.teNBM.GPS_PARAM_INVALID;// Unbekannt bei der Anlage des DataSet
			CDatasetHeaderTimer.GPSLatitude = 0;
			CDatasetHeaderTimer.GPSLongitude = 0;
			CDatasetHeaderTimer.GPSAltitude = 0;
			CDatasetHeaderTimer.Frequency = m_MeasParas.Frequency;
			CDatasetHeaderTimer.FrequencyCorrection = (Constants.NBM.teNBM)m_MeasParas.FrequencyCorrection;		
			CDatasetHeaderTimer.Unit = Constants.NBM.teNBM.UNIT_schwachfeld_Vm;
			CDatasetHeaderTimer.CombiProbeUse = Constants.NBM.teNBM.CP_STRICT;
			CDatasetHeaderTimer.ResultsFormat = CApplicationSettings.LiveMeasResultsFormat;
			CDatasetHeaderTimer.AutoZeroInterval = m_MeasParas.GetAutoZeroInterval;
			CDatasetHeaderTimer.TimerInterval = m_MeasParas.Interval;
			CDatasetHeaderTimer.TimerDuration = m_MeasParas.GetDurationInTimeSpan;		
			CDatasetHeaderTimer.FirstDisplayUnit = CApplicationSettings.LiveMeasUnit;
			CDatasetHeaderTimer.TempUnit = CDatasetHeaderTimer.FirstDisplayUnit;
			CDatasetHeaderTimer.TempXMin = 0;
			// The x axis spans 0 to the configured duration in seconds.
			CDatasetHeaderTimer.TempXMax = (float)m_MeasParas.DurationInSec;
			CValuesChartHelpers.AssignDatasetZoomY100Percent (CDatasetHeaderTimer);
			CValuesChartHelpers.ResetTempValues (CDatasetHeaderTimer);
			CDatasetHeaderTimer.TempGraphResultsDisplay = m_eResultDisplay;
			m_CDatasetTimerAct = new CDataset (CDatasetHeaderTimer);
			m_TaskViewTimer.DatasetToDisplayChangedLive (m_CDatasetTimerAct);

			// Passes the interval scaled by 5, the same figure as the 5 Hz rate, so an Interval of
			// 6 passes 30.
			m_MeasFlow.TCSParam_Set (m_MeasParas.Interval * 5);
		}

		private void HandleUnitChanged(object sender, Constants.NBM.teNBM Value)
		{
			// Chart unit changes are written to the application settings, which are read again
			// whenever a dataset is shown or saved.
			CApplicationSettings.LiveMeasUnit = Value;
		}

		private void HandleNumberFormatChanged(object sender, Constants.NBM.teNBM Value)
		{
			CApplicationSettings.LiveMeasResultsFormat = Value;
		}

		private void HandleResultsDisplayChanged(object sender, Constants.NBM.teNBM Value)
		{
			// Kept only in this instance and applied on the next dataset hand-over to a chart.
			this.m_eResultDisplay = Value;
		}

		private void HandlePenSettingsChanged (EventArgs e)
		{
		}

		#endregion

		#region ...for test

		/// <summary>
		/// Counts measurement responses since the last zero command, for the diagnostic command
		/// label.
		/// </summary>
		private long m_lTestCmd;
		/// <summary>
		/// Write-only switch for the four diagnostic labels; the constructor sets it to false.
		/// </summary>
		public bool Test_Show
		{
			set
			{
				label_TimerMeas.Visible = value;
				label1.Visible = value;
				label_History.Visible = value;
				label_Cmd.Visible = value;
			}
		}

		private void Test_ShowCmd (bool fSet)
		{
			if (fSet)
			{
				label_Cmd.Text = "NA Zero";
				m_lTestCmd = 0;
			}
			else
			{
				label_Cmd.Text = String.Empty;
			}
		}

		private void Test_ShowTimerMeas (CSubDatasetT1 subT1)
		{
			label_TimerMeas.Text = "Timer Erg:   " + m_nActTimerMeas.ToString () + "#     Min:  " + subT1.RssMin.ToString () +
									 "  Max:  " + subT1.RssMax.ToString () + "  Avg:  " + subT1.RssAvg.ToString ();
		}

		private void Test_ShowHistoryMeas (CSubDatasetHST subH)
		{
				label_History.Text = "History Erg:   " + m_nActHistoryMeas.ToString () + "#     Min:  " + subH.RssMin.ToString () +
										 "  Max:  " + subH.RssMax.ToString () + "  Avg:  " + subH.RssAvg.ToString ();

		}

		private void Test_ShowActMeas (CMeasurementCIBResp CMeasResp)
		{
			// The counter is reset to 0 when Cmd_ZeroNA calls Test_ShowCmd(true), so "NA Zero" is
			// cleared exactly once, at the 15th response after each zero command.
			m_lTestCmd++;
			if (m_lTestCmd == 15)
			{
				Test_ShowCmd (false);
			}
			if (CMeasResp.StopFlag == Constants.NBM.teNBM.IS_STOPPED)
			{
				label1.Text = "stopped: " + CMeasResp.ValuesString;
			}
			else
			{
				if (m_eTimerRunning == teTCSState.RUNNING)
				{
					if (HoldButtonState)
					{
						label1.Text = "Hold  Timer-running: Nr : " + m_nActTimerMeas.ToString () + "    #" + CMeasResp.ValuesString; ;
					}
					else
					{
						label1.Text = "Live Timer-running: Nr : " + m_nActTimerMeas.ToString () + "    #" + CMeasResp.ValuesString; ;
					}
				}
				else
				{
					label1.Text = "running:" + CMeasResp.ValuesString;
				}
			}
		}

		private void Test_ShowActMeas (CMeasurementCIBEXT0Resp CMeasResp)
		{
			// Same diagnostic output for the extended response type.
			m_lTestCmd++;
			if (m_lTestCmd == 15)
			{
				Test_ShowCmd (false);
			}
			if (CMeasResp.StopFlag == Constants.NBM.teNBM.IS_STOPPED)
			{
				label1.Text = "stopped: " + CMeasResp.ValuesString;
			}
			else
			{
				if (m_eTimerRunning == teTCSState.RUNNING)
				{
					if (HoldButtonState)
					{
						label1.Text = "Hold  Timer-running: Nr : " + m_nActTimerMeas.ToString () + "    #" + CMeasResp.ValuesString; ;
					}
					else
					{
						label1.Text = "Live Timer-running: Nr : " + m_nActTimerMeas.ToString () + "    #" + CMeasResp.ValuesString; ;
					}
				}
				else
				{
					label1.Text = "running:" + CMeasResp.ValuesString;
				}
			}
		}
		#endregion
		private void timerHistorySave_Tick (object sender, EventArgs e)
		{
			// One-shot tick: the timer disables itself, then re-enables Save only if live data
			// still flows and Hold is off. Otherwise the state stays as the save left it.
			timerHistorySave.Enabled = false;
            if (!HoldButtonState && m_fDataReceivedFromCableInBetween)
			{
				m_eHistoryButtonSaveState = teButtonSaveState.ENABLED;
				CheckSelectedTaskView ();
			}
		}

		private void HandleLiveValueFormQuitChanged (EventArgs e)
		{
			// Closing the live-value window re-enables its button only while live data flows.
			if (m_fDataReceivedFromCableInBetween)
			{
				buttonItemMeasDigitalDisplay.Enabled = true;
			}
		}

		private void HandleLiveValueFormHideChanged (EventArgs e)
		{
			// Hiding the live-value window follows the same rule as quitting it.
			if (m_fDataReceivedFromCableInBetween)
			{
				buttonItemMeasDigitalDisplay.Enabled = true;
			}
		}

		protected override void Dispose (bool disposing)
		{
			if (disposing && (components != null))
			{
				components.Dispose ();
			}
			base.Dispose (disposing);
		}

		#region Component Designer generated code

		/// <summary>
		/// Designer layout. toolbar1 is created hidden, and its item containers are also returned
		/// through ToolBarGroups. The four diagnostic labels are switched by Test_Show.
		/// </summary>
		private void InitializeComponent ()
		{
			this.components = new System.ComponentModel.Container ();
			this.toolbar1 = new DevComponents.DotNetBar.Bar ();
			this.ribbonBarDataset = new DevComponents.DotNetBar.ItemContainer ();
			this.itemContainerDataset1 = new DevComponents.DotNetBar.ItemContainer ();
			this.labelItemDataset = new DevComponents.DotNetBar.LabelItem ();
			this.itemContainerDataset2 = new DevComponents.DotNetBar.ItemContainer ();
			this.buttonItemSaveToDB = new DevComponents.DotNetBar.ButtonItem ();
			this.ribbonBarSnapshot = new DevComponents.DotNetBar.ItemContainer ();
			this.itemContainerSnapshot1 = new DevComponents.DotNetBar.ItemContainer ();
			this.labelItemSnapshot = new DevComponents.DotNetBar.LabelItem ();
			this.itemContainerSnapshot2 = new DevComponents.DotNetBar.ItemContainer ();
			this.buttonItemCopyScreen = new DevComponents.DotNetBar.ButtonItem ();
			this.buttonItemPrintScreen = new DevComponents.DotNetBar.ButtonItem ();
			this.ribbonBarMeasControl = new DevComponents.DotNetBar.ItemContainer ();
			this.buttonItemMeasPause = new DevComponents.DotNetBar.ButtonItem ();
			this.buttonItemMeasReset = new DevComponents.DotNetBar.ButtonItem ();
			this.buttonItemMeasZero = new DevComponents.DotNetBar.ButtonItem ();
			this.buttonItemMeasDigitalDisplay = new DevComponents.DotNetBar.ButtonItem ();
			this.label1 = new System.Windows.Forms.Label ();
			this.label_History = new System.Windows.Forms.Label ();
			this.label_TimerMeas = new System.Windows.Forms.Label ();
			this.label_Cmd = new System.Windows.Forms.Label ();
			this.timerHistorySave = new System.Windows.Forms.Timer (this.components);
			((System.ComponentModel.ISupportInitialize)(this.toolbar1)).BeginInit ();
			this.SuspendLayout ();
			// 
			// toolbar1
			// 
			this.toolbar1.Items.AddRange (new DevComponents.DotNetBar.BaseItem[] {
				this.ribbonBarDataset,
				this.ribbonBarSnapshot,
				this.ribbonBarMeasControl});
			this.toolbar1.Location = new System.Drawing.Point (28, 384);
			this.toolbar1.Name = "toolbar1";
			this.toolbar1.Size = new System.Drawing.Size (469, 40);
			this.toolbar1.Style = DevComponents.DotNetBar.eDotNetBarStyle.VS2005;
			this.toolbar1.TabIndex = 3;
			this.toolbar1.TabStop = false;
			this.toolbar1.Visible = false;
			// 
			// ribbonBarDataset
			// 
			this.ribbonBarDataset.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical;
			this.ribbonBarDataset.MinimumSize = new System.Drawing.Size (0, 0);
			this.ribbonBarDataset.Name = "ribbonBarDataset";
			this.ribbonBarDataset.SubItems.AddRange (new DevComponents.DotNetBar.BaseItem[] {
				this.itemContainerDataset1,
				this.itemContainerDataset2});
			// 
			// itemContainerDataset1
			// 
			this.itemContainerDataset1.BeginGroup = true;
			this.itemContainerDataset1.HorizontalItemAlignment = DevComponents.DotNetBar.eHorizontalItemsAlignment.Center;
			this.itemContainerDataset1.MinimumSize = new System.Drawing.Size (0, 0);
			this.itemContainerDataset1.Name = "itemContainerDataset1";
			this.itemContainerDataset1.SubItems.AddRange (new DevComponents.DotNetBar.BaseItem[] {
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
			this.itemContainerDataset2.HorizontalItemAlignment = DevComponents.DotNetBar.eHorizontalItemsAlignment.Center;
			this.itemContainerDataset2.MinimumSize = new System.Drawing.Size (0, 0);
			this.itemContainerDataset2.Name = "itemContainerDataset2";
			this.itemContainerDataset2.SubItems.AddRange (new DevComponents.DotNetBar.BaseItem[] {
				this.buttonItemSaveToDB});
			// 
			// buttonItemSaveToDB
			// 
			this.buttonItemSaveToDB.Name = "buttonItemSaveToDB";
			this.buttonItemSaveToDB.Text = "Save";
			this.buttonItemSaveToDB.Click += new System.EventHandler (this.buttonItemSaveToDB_Click);
			// 
			// ribbonBarSnapshot
			// 
			this.ribbonBarSnapshot.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical;
			this.ribbonBarSnapshot.MinimumSize = new System.Drawing.Size (0, 0);
			this.ribbonBarSnapshot.Name = "ribbonBarSnapshot";
			this.ribbonBarSnapshot.SubItems.AddRange (new DevComponents.DotNetBar.BaseItem[] {
				this.itemContainerSnapshot1,
				this.itemContainerSnapshot2});
			// 
			// itemContainerSnapshot1
			// 
			this.itemContainerSnapshot1.BeginGroup = true;
			this.itemContainerSnapshot1.HorizontalItemAlignment = DevComponents.DotNetBar.eHorizontalItemsAlignment.Center;
			this.itemContainerSnapshot1.MinimumSize = new System.Drawing.Size (0, 0);
			this.itemContainerSnapshot1.Name = "itemContainerSnapshot1";
			this.itemContainerSnapshot1.SubItems.AddRange (new DevComponents.DotNetBar.BaseItem[] {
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
			this.itemContainerSnapshot2.MinimumSize = new System.Drawing.Size (0, 0);
			this.itemContainerSnapshot2.Name = "itemContainerSnapshot2";
			this.itemContainerSnapshot2.SubItems.AddRange (new DevComponents.DotNetBar.BaseItem[] {
				this.buttonItemCopyScreen,
				this.buttonItemPrintScreen});
			// 
			// buttonItemCopyScreen
			// 
			this.buttonItemCopyScreen.Name = "buttonItemCopyScreen";
			this.buttonItemCopyScreen.Text = "Copy";
			this.buttonItemCopyScreen.Click += new System.EventHandler (this.buttonItemCopyScreen_Click);
			// 
			// buttonItemPrintScreen
			// 
			this.buttonItemPrintScreen.Name = "buttonItemPrintScreen";
			this.buttonItemPrintScreen.Text = "Print";
			this.buttonItemPrintScreen.Click += new System.EventHandler (this.buttonItemPrintScreen_Click);
			// 
			// ribbonBarMeasControl
			// 
			this.ribbonBarMeasControl.MinimumSize = new System.Drawing.Size (0, 0);
			this.ribbonBarMeasControl.Name = "ribbonBarMeasControl";
			this.ribbonBarMeasControl.SubItems.AddRange (new DevComponents.DotNetBar.BaseItem[] {
				this.buttonItemMeasPause,
				this.buttonItemMeasReset,
				this.buttonItemMeasZero,
				this.buttonItemMeasDigitalDisplay});
			this.ribbonBarMeasControl.VerticalItemAlignment = DevComponents.DotNetBar.eVerticalItemsAlignment.Middle;
			// 
			// buttonItemMeasPause
			// 
			this.buttonItemMeasPause.Name = "buttonItemMeasPause";
			this.buttonItemMeasPause.Text = "Pause";
			this.buttonItemMeasPause.Click += new System.EventHandler (this.buttonItemMeasPause_Click);
			// 
			// buttonItemMeasReset
			// 
			this.buttonItemMeasReset.Name = "buttonItemMeasReset";
			this.buttonItemMeasReset.Text = "Reset";
			this.buttonItemMeasReset.Click += new System.EventHandler (this.buttonItemMeasReset_Click);
			// 
			// buttonItemMeasZero
			// 
			this.buttonItemMeasZero.Name = "buttonItemMeasZero";
			this.buttonItemMeasZero.Text = "Zero";
			this.buttonItemMeasZero.Click += new System.EventHandler (this.buttonItemMeasZero_Click);
			// 
			// buttonItemMeasDigitalDisplay
			// 
			this.buttonItemMeasDigitalDisplay.Name = "buttonItemMeasDigitalDisplay";
			this.buttonItemMeasDigitalDisplay.Text = "DigitalDisplay";
			this.buttonItemMeasDigitalDisplay.Click += new System.EventHandler (this.buttonItemMeasDigitalDisplay_Click);
			// 
			// label1
			// 
			this.label1.AutoSize = true;
			this.label1.Location = new System.Drawing.Point (191, 59);
			this.label1.Name = "label1";
			this.label1.Size = new System.Drawing.Size (35, 13);
			this.label1.TabIndex = 4;
			this.label1.Text = "label1";
			// 
			// label_History
			// 
			this.label_History.AutoSize = true;
			this.label_History.Location = new System.Drawing.Point (191, 158);
			this.label_History.Name = "label_History";
			this.label_History.Size = new System.Drawing.Size (67, 13);
			this.label_History.TabIndex = 5;
			this.label_History.Text = "label_History";
			// 
			// label_TimerMeas
			// 
			this.label_TimerMeas.AutoSize = true;
			this.label_TimerMeas.Location = new System.Drawing.Point (194, 93);
			this.label_TimerMeas.Name = "label_TimerMeas";
			this.label_TimerMeas.Size = new System.Drawing.Size (87, 13);
			this.label_TimerMeas.TabIndex = 6;
			this.label_TimerMeas.Text = "label_TimerMeas";
			// 
			// label_Cmd
			// 
			this.label_Cmd.AutoSize = true;
			this.label_Cmd.Location = new System.Drawing.Point (191, 26);
			this.label_Cmd.Name = "label_Cmd";
			this.label_Cmd.Size = new System.Drawing.Size (50, 13);
			this.label_Cmd.TabIndex = 7;
			this.label_Cmd.Text = "labelCmd";
			// 
			// timerHistorySave
			// 
			this.timerHistorySave.Interval = 1000;
			this.timerHistorySave.Tick += new System.EventHandler (this.timerHistorySave_Tick);
			// 
			// TaskViewContainerMeas
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF (6F, 13F);
			this.Controls.Add (this.label_Cmd);
			this.Controls.Add (this.label_TimerMeas);
			this.Controls.Add (this.label_History);
			this.Controls.Add (this.label1);
			this.Controls.Add (this.toolbar1);
			this.Name = "TaskViewContainerMeas";
			this.Load += new System.EventHandler (this.TaskViewContainerMeas_Load);
			this.Controls.SetChildIndex (this.toolbar1, 0);
			this.Controls.SetChildIndex (this.label1, 0);
			this.Controls.SetChildIndex (this.label_History, 0);
			this.Controls.SetChildIndex (this.label_TimerMeas, 0);
			this.Controls.SetChildIndex (this.label_Cmd, 0);
			((System.ComponentModel.ISupportInitialize)(this.toolbar1)).EndInit ();
			this.ResumeLayout (false);
			this.PerformLayout ();
		}

		#endregion

		private System.ComponentModel.IContainer components;
		private DevComponents.DotNetBar.Bar toolbar1;
		private DevComponents.DotNetBar.ItemContainer ribbonBarDataset;
		private DevComponents.DotNetBar.ItemContainer itemContainerDataset1;
		private DevComponents.DotNetBar.ItemContainer itemContainerDataset2;
		private DevComponents.DotNetBar.LabelItem labelItemDataset;
		private DevComponents.DotNetBar.ButtonItem buttonItemSaveToDB;
		private DevComponents.DotNetBar.ItemContainer ribbonBarSnapshot;
		private DevComponents.DotNetBar.ItemContainer itemContainerSnapshot1;
		private DevComponents.DotNetBar.ItemContainer itemContainerSnapshot2;
		private DevComponents.DotNetBar.LabelItem labelItemSnapshot;
		private DevComponents.DotNetBar.ButtonItem buttonItemCopyScreen;
		private DevComponents.DotNetBar.ButtonItem buttonItemPrintScreen;
		private DevComponents.DotNetBar.ItemContainer ribbonBarMeasControl;
		private DevComponents.DotNetBar.ButtonItem buttonItemMeasPause;
		private DevComponents.DotNetBar.ButtonItem buttonItemMeasReset;
		private DevComponents.DotNetBar.ButtonItem buttonItemMeasZero;
		private DevComponents.DotNetBar.ButtonItem buttonItemMeasDigitalDisplay;
		private System.Windows.Forms.Label label1;
		private System.Windows.Forms.Label label_History;
		private System.Windows.Forms.Label label_TimerMeas;
		private System.Windows.Forms.Label label_Cmd;
		private System.Windows.Forms.Timer timerHistorySave;
	}
}
