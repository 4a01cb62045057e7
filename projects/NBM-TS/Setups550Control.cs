/*
 * Reads the nine stored setup slots of a connected meter, shows them as a two-column list, lets
 * the user rename them, saves them to file and writes them back to the device. All device traffic
 * runs as a chain of queued commands: each response handler stores its result and enqueues the
 * next command. Shared fields carry the position between callbacks: the slot cursor, the
 * per-parameter step counters, and the setup being filled or sent. ReadFromDevice first fetches
 * each slot's assignment, then fetches data either as one block per slot or parameter by
 * parameter, chosen by a read position derived from the device firmware version. SendToDevice
 * deletes every slot and rewrites the assigned ones the same way. NextStep02 closes both
 * sequences, releasing the display freeze and then either reporting the write result or refreshing
 * the list.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Diagnostics;
using System.Windows.Forms;
using DevComponents.DotNetBar;
using Jalvanor.DeviceCommunication;
using Jalvanor.DeviceCommunication.NBM;
using Jalvanor.Setup.NBM;
using Jalvanor.Constants.NBM;

namespace Jalvanor.NBM_TS
{
	public class Setups550Control : System.Windows.Forms.UserControl
	{
		/// <summary>
		/// Number of setup slots read from and written to the device; slot 0 is shown as the
		/// default setup.
		/// </summary>
		private const int NSETUPS = 9;
		/// <summary>
		/// One query object is reused for every slot: only its Index changes between sends, and its
		/// handler is wired once in the constructor.
		/// </summary>
		private CGetSetupAssignmentCmd m_GetSetupAssignmentCmd;
		/// <summary>
		/// Slot cursor shared by the read and write chains. Handlers read it to know which slot the
		/// pending response belongs to, and NextStep01 and NextStep02 advance it.
		/// </summary>
		private int m_nSetupIndex550;
		/// <summary>
		/// In parameter mode this holds the device's working settings, read before any slot is
		/// recalled and written back after the last slot is read.
		/// </summary>
		private CSetup550 m_CurrentSetup550;
		/// <summary>
		/// The setup the running get or set chain fills or sends; it is pointed at a slot or at
		/// m_CurrentSetup550 before each chain starts.
		/// </summary>
		private CSetup550 m_CommSetup550;
		/// <summary>
		/// Slot array shared with the file and the list. It is null until a read or Open, and again
		/// after ClearReadOutSetups drops read-out data.
		/// </summary>
		private CSetup550[] m_aSetups550;
		/// <summary>
		/// Position in the parameter read chain; case n of HandleGetSetupPara handles the answer to
		/// the n-th query for the current setup.
		/// </summary>
		private int m_nGetSetupParaState;
		/// <summary>
		/// Position in the parameter write chain. It runs one step behind the value sent, because
		/// averaging time is sent before the chain starts and step 0 handles its acknowledgement.
		/// </summary>
		private int m_nSetSetupParaState;
		/// <summary>
		/// True while writing slots to the device, false while reading; NextStep02 and write step
		/// 49 branch on it.
		/// </summary>
		private bool m_fSendSetupsToDevice;
		public TaskViewSetups.teSetupsDisplayState SetupsDisplayState;
		/// <summary>
		/// Firmware version the listed setups came from: the connected device after a read, or the
		/// value passed to Open. It is used for saving, rename permission and the write version
		/// check.
		/// </summary>
		private Version m_DisplayedSetupsFWVersion;
		/// <summary>
		/// Rows are sized for more entries than NSETUPS; rows past the slot count stay blank.
		/// </summary>
		private LabelWithBorders[] labelNames = new LabelWithBorders[NSETUPS+6]; 
		private LabelWithBorders[] labelValues = new LabelWithBorders[NSETUPS+6];
		private DevComponents.DotNetBar.ButtonX[] buttonSetupName = new DevComponents.DotNetBar.ButtonX[NSETUPS+6];
		public TaskViewSetups Owner;
		private CSetupBlockResp m_SetupBlockResp;
		/// <summary>
		/// Per-slot failure flags for the end-of-write report; entry 9 is reported as original
		/// data.
		/// </summary>
		private bool[] afSetupsFailedIndex = new bool [10];
		/// <summary>
		/// Set when any block write returns an error code, which switches the final message to the
		/// failure list.
		/// </summary>
		private bool m_fSetupFailed;
		private CSetup550Version m_CSetup550Version =new CSetup550Version();
		/// <summary>
		/// How setup data is read. IN_SETUP_BLOCK_TRMS and IN_SETUP_BLOCK_EHP read one block per
		/// slot. The other positions read parameter by parameter: NOT_AVAILABLE reads no EHP
		/// values, and IN_SETUP_EHP adds the two WPeak values at the end.
		/// </summary>
		private CSetup550Version.teReadWritePos  m_eReadEHPDataVersionfromDevice;
		/// <summary>
		/// How setup data is written. It sets which EHP steps the parameter write chain skips and
		/// is passed to the block write command.
		/// </summary>
		private CSetup550Version.teReadWritePos  m_eWriteEHPDataVersiontoDevice;
		private System.ComponentModel.IContainer components = null;
		private System.Windows.Forms.Panel panelLeft;
		private System.Windows.Forms.Panel panelRight;
		private System.Windows.Forms.Panel panelName;


		/// <summary>
		/// Builds all rows before any data arrives. Each row index gets a name label, a value label
		/// and a hidden rename button whose name ends in that index, which the click handler
		/// matches back.
		/// </summary>
		public Setups550Control()
		{
			InitializeComponent();
			for (int indx = 0; indx < labelNames.Length; indx++)
			{
				labelNames[indx]  = new LabelWithBorders();
				labelValues[indx] = new LabelWithBorders();
				buttonSetupName[indx] = new DevComponents.DotNetBar.ButtonX();
				labelNames[indx].AutoSize = false;
				labelNames[indx].BackColor = System.Drawing.Color.White;
				labelNames[indx].BorderBottom = true;
				labelNames[indx].BorderBottomLineColor = System.Drawing.Color.Gray;
				labelNames[indx].BorderRight = true;
				labelNames[indx].BorderRightLineColor = System.Drawing.Color.Gray;
				labelNames[indx].Margin = new System.Windows.Forms.Padding(0);
				labelNames[indx].Padding = new System.Windows.Forms.Padding(10, 4, 0, 0);
				labelNames[indx].Dock = System.Windows.Forms.DockStyle.Top;
				labelNames[indx].Height = 23;
				labelValues[indx].AutoSize = false;
				labelValues[indx].BackColor = System.Drawing.Color.LightGray;
				labelValues[indx].BorderBottom = true;
				labelValues[indx].BorderBottomLineColor = System.Drawing.Color.Gray;
				labelValues[indx].Margin = new System.Windows.Forms.Padding(0);
				labelValues[indx].Padding = new System.Windows.Forms.Padding(5, 4, 0, 0);
				labelValues[indx].Dock = System.Windows.Forms.DockStyle.Top;
				labelValues[indx].Height = 23;
				buttonSetupName[indx].AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton;
				buttonSetupName[indx].ColorScheme.DockSiteBackColorGradientAngle = 0;
				buttonSetupName[indx].ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground;
				buttonSetupName[indx].Name = "buttonSetupName" + indx;
				// Buttons are placed by position rather than docked, so row i sits at i*23 px,
				// matching the 23 px label rows; for example, row 3 sits at y=69.
				buttonSetupName[indx].Location = new System.Drawing.Point(0, indx * 23);
				buttonSetupName[indx].Height = 23;
				buttonSetupName[indx].Width = 20;
				buttonSetupName[indx].Text = "...";
				buttonSetupName[indx].Visible = false;
				buttonSetupName[indx].Click+=new EventHandler(buttonSetupName_Click);
			}
			// Docked-top controls stack with the last added at the top, so adding in reverse order
			// puts row 0 at the top of each panel.
			for (int indx = labelNames.Length-1; indx >= 0; indx--)
			{
				this.panelLeft.Controls.Add(labelNames[indx]);
				this.panelRight.Controls.Add(labelValues[indx]);
				this.panelName.Controls.Add(buttonSetupName[indx]);
			}
			// The assignment query's response handler is set once here; ReadFromDevice and its
			// handler only change the Index.
			m_GetSetupAssignmentCmd = new CGetSetupAssignmentCmd();
			m_GetSetupAssignmentCmd.ResponseHandler = HandleGetSetupAssignment;
		}
		/// <summary>
		/// Sends the GUI freeze command with the enum name as its argument: RD when a sequence
		/// starts and RL when it ends. Nothing is queued while disconnected.
		/// </summary>
		private void SetDisplayFreeze(teNBM eDisplayPara)
		{
			CCommand command = null;
			command = new CSetGUIFreezeCmd();
			((CSetGUIFreezeCmd)command).GUIFreezeFunction = eDisplayPara.ToString();
			if (command != null && CSharedObjects.CommManager.IsConnected)
			{
				command.ResponseHandler = HandleSetGUIFreezePara;
				CSharedObjects.CommManager.EnqueueCmd(0, command);
			}
		}
		/// <summary>
		/// Starts the read chain by queuing the assignment query for slot 0;
		/// HandleGetSetupAssignment walks the remaining slots. A fresh array replaces whatever was
		/// shown, and the working-settings holder is marked ON.
		/// </summary>
		public void ReadFromDevice()
		{
			m_CurrentSetup550 = new CSetup550();
			m_CurrentSetup550.SetupAssignment = teNBM.ON;
			m_aSetups550 = new CSetup550[NSETUPS];
			CSharedObjects.OnCommSequenceStarting();
			SetDisplayFreeze(teNBM.RD);
			m_nSetupIndex550 = 0;
			m_GetSetupAssignmentCmd.Index = 0;
			CSharedObjects.CommManager.EnqueueCmd(0, m_GetSetupAssignmentCmd);
			// The read position set here is what the handlers consult once the assignment answers
			// are in. It also decides whether a later SendToDevice writes blocks or parameters.
			m_CSetup550Version.GetReadVersionForSetup(CSharedObjects.ConnectedDeviceFWVersion, out m_eReadEHPDataVersionfromDevice);
		}
		/// <summary>
		/// Only a parsed, nonzero error code is traced; the sequence continues either way.
		/// </summary>
		private void HandleSetGUIFreezePara(CResponse Resp)
		{
			CErrorCodeResp errorResp = (CErrorCodeResp)Resp;
			if (errorResp.SuccessfullyParsed && errorResp.ErrorCode != 0)
			{
				Trace.WriteLine("0160\t" + errorResp.ErrorCode.ToString());
				Trace.Flush();
			}
		}
		/// <summary>
		/// Requires m_aSetups550 to hold all slots. Each slot is deleted first. An assigned slot is
		/// then rewritten; an unassigned one stays deleted, and its delete answer moves on to the
		/// next slot.
		/// </summary>
		public void SendToDevice()
		{
			m_fSendSetupsToDevice = true;
			m_nSetSetupParaState = 0;
			m_nSetupIndex550 = 0;
			bool bWrongNBMFWVersion = true;

			m_fSetupFailed = false;
			for (int indx = 0; indx < afSetupsFailedIndex.Length; indx++)
			{
				afSetupsFailedIndex[indx] = false;
			}
			// The first call only gives an initial value. The check below overwrites it and
			// decides whether the listed setups' firmware fits the connected device.
			m_CSetup550Version.GetReadVersionForSetup_Ini(out m_eWriteEHPDataVersiontoDevice);
			m_CSetup550Version.Check_WriteEHPDataVersionToDevice(m_DisplayedSetupsFWVersion,
																				  CSharedObjects.ConnectedDeviceFWVersion,
																				  out m_eWriteEHPDataVersiontoDevice,
																				  out bWrongNBMFWVersion);
			// Returns before any command is queued or the display frozen, so no sequence is
			// started.
			if (bWrongNBMFWVersion)
			{
				OKBox.ShowDialog(CDictionary.GetDictionaryEntry("WrongNBMVersionText"), CDictionary.GetDictionaryEntry("MainFormTitle"), OKBox.teIcon.ERROR);
				return;
			}
			CSharedObjects.OnCommSequenceStarting();
			SetDisplayFreeze(teNBM.RD);
			// For an assigned slot the delete answer is ignored and the write chain is queued
			// right behind it. For an unassigned slot the delete answer itself drives NextStep02
			// to the next slot.
			if (m_aSetups550[0].SetupAssignment == teNBM.ON)
			{
				CSetupDeleteCmd setupDeleteAllCmd = new CSetupDeleteCmd();
				setupDeleteAllCmd.Index = 0;
				setupDeleteAllCmd.ResponseHandler = HandleSetupOnlyDelete;
				CSharedObjects.CommManager.EnqueueCmd(0, setupDeleteAllCmd);
				this.m_CommSetup550 = m_aSetups550[0];
				SetFirstCmdForSetSetup();
			}
			else
			{
				CSetupDeleteCmd setupDeleteAllCmd = new CSetupDeleteCmd();
				setupDeleteAllCmd.Index = 0;
				setupDeleteAllCmd.ResponseHandler = HandleSetupSaveDelete;
				CSharedObjects.CommManager.EnqueueCmd(0, setupDeleteAllCmd);
			}
		}
		/// <summary>
		/// The product tag is inserted into the path, and the displayed firmware version is stored
		/// with the setups so it comes back when the file is opened.
		/// </summary>
		public void Save(string FileName)
		{
			string sFileName = CSetupSet.InsertProductNameInPath(FileName, "550_");
			CSetupSet.SaveSetups( sFileName, m_aSetups550, false, m_DisplayedSetupsFWVersion);
		}
		/// <summary>
		/// Keeps the caller's array itself rather than a copy, so later renames edit it. The state
		/// marks the list as file data, which ClearReadOutSetups leaves alone.
		/// </summary>
		public void Open(CSetup550[] Setups, Version FWVersion)
		{
			m_DisplayedSetupsFWVersion = FWVersion;
			m_aSetups550 = Setups;
			SetupsDisplayState = TaskViewSetups.teSetupsDisplayState.LOADED_SETUP;
			DisplaySetups550();
		}
		/// <summary>
		/// Drops only setups read from the device; file-loaded setups and an empty list are
		/// untouched.
		/// </summary>
		public void ClearReadOutSetups()
		{
			if (SetupsDisplayState == TaskViewSetups.teSetupsDisplayState.READ_OUT_SETUP)
			{
				SetupsDisplayState = TaskViewSetups.teSetupsDisplayState.NO_SETUP;
				m_aSetups550 = null;
			}
		}
		/// <summary>
		/// Each answer creates slot m_nSetupIndex550 as ON, or as OFF for any other value, then
		/// queues the same query for the next slot until all nine are known.
		/// </summary>
		private void HandleGetSetupAssignment(CResponse Resp)
		{
			CEnumResp eResp = (CEnumResp)Resp;
			m_aSetups550[m_nSetupIndex550] = new CSetup550();
			if (eResp.eParam01 == teNBM.ON)
			{
				m_aSetups550[m_nSetupIndex550].SetupAssignment = teNBM.ON;
			}
			else
			{
				m_aSetups550[m_nSetupIndex550].SetupAssignment = teNBM.OFF;
			}
			m_nSetupIndex550++;
			if (m_nSetupIndex550 < m_aSetups550.Length)
			{
				m_GetSetupAssignmentCmd.Index = m_nSetupIndex550;
				CSharedObjects.CommManager.EnqueueCmd(0, m_GetSetupAssignmentCmd);
				return;
			}
			// With no assigned slot there is nothing to fetch, so the chain goes straight to
			// NextStep02 in read mode, which refreshes the list.
			bool bNeedData = false;
			foreach (CSetup550 setupAux in m_aSetups550)
			{
				if (setupAux.SetupAssignment == teNBM.ON)
				{
					bNeedData = true;
					break;
				}
			}
			if (bNeedData)
			{
				m_nSetupIndex550 = 0;
				m_nGetSetupParaState = 0;
				// Block mode jumps to the first assigned slot. Parameter mode first reads the
				// working settings into m_CurrentSetup550 through the same parameter chain; that
				// chain's last step calls NextStep01, which then walks the slots.
				if (m_eReadEHPDataVersionfromDevice == CSetup550Version.teReadWritePos.IN_SETUP_BLOCK_TRMS ||
					 m_eReadEHPDataVersionfromDevice == CSetup550Version.teReadWritePos.IN_SETUP_BLOCK_EHP)
				{
					NextStep01();
				}
				else
				{
					m_CommSetup550 = m_CurrentSetup550;
					SetFirstCmdForGetSetup();
				}
			}
			else
			{
				m_fSendSetupsToDevice = false;
				NextStep02();
			}
		}
		/// <summary>
		/// Moves the cursor to the next assigned slot, starts fetching it, then moves the cursor
		/// past it so the next call resumes after it. For example, with slots 0, 3 and 5 assigned
		/// and the cursor at 1, it fetches slot 3 and leaves the cursor at 4. When no slot remains,
		/// it takes the write position for the connected firmware and, in parameter mode, writes
		/// m_CurrentSetup550 back to the device.
		/// </summary>
		private void NextStep01()
		{
			while (m_nSetupIndex550 < m_aSetups550.Length &&
				m_aSetups550[m_nSetupIndex550].SetupAssignment != teNBM.ON)
			{
				m_nSetupIndex550++;
			}
			if (m_nSetupIndex550 < m_aSetups550.Length)
			{
				m_CommSetup550 = m_aSetups550[m_nSetupIndex550];
				if (m_eReadEHPDataVersionfromDevice != CSetup550Version.teReadWritePos.IN_SETUP_BLOCK_TRMS &&
					 m_eReadEHPDataVersionfromDevice != CSetup550Version.teReadWritePos.IN_SETUP_BLOCK_EHP)
				{
					// In parameter mode the slot is recalled first, queued without a response
					// handler of its own, and the queries queued after it start again at step 0.
					CSetupRecallCmd setupRecallCmd = new CSetupRecallCmd();
					setupRecallCmd.Index = m_nSetupIndex550;
					CSharedObjects.CommManager.EnqueueCmd(0, setupRecallCmd);
					m_nGetSetupParaState = 0;
				}
				SetFirstCmdForGetSetup();
				m_nSetupIndex550++;

			}
			else
			{
				m_CSetup550Version.GetWriteVersionForSetup(CSharedObjects.ConnectedDeviceFWVersion, out m_eWriteEHPDataVersiontoDevice);

				// Clearing the write flag makes step 49 of the write chain end with NextStep02 in
				// read mode instead of saving into a slot.
				m_fSendSetupsToDevice = false;
				// In block mode nothing is queued here; HandleGetSetupBlockPara calls NextStep02
				// itself based on the cursor.
				if (m_eReadEHPDataVersionfromDevice != CSetup550Version.teReadWritePos.IN_SETUP_BLOCK_TRMS &&
					 m_eReadEHPDataVersionfromDevice != CSetup550Version.teReadWritePos.IN_SETUP_BLOCK_EHP)
				{
					m_nSetSetupParaState = 0;
					m_CommSetup550 = m_CurrentSetup550;
					SetFirstCmdForSetSetup();
				}
			}
		}
		/// <summary>
		/// Called after each slot is finished. In write mode it moves to the next slot and repeats
		/// SendToDevice's delete-and-rewrite step, or, past the last slot, ends the sequence and
		/// reports. In read mode it ends the sequence and shows the setups.
		/// </summary>
		private void NextStep02()
		{
			if (m_fSendSetupsToDevice)
			{
				// The parameter write chain restarts at step 0 for every slot.
				m_nSetSetupParaState = 0;
				m_nSetupIndex550++;
				if (m_nSetupIndex550 < m_aSetups550.Length)
				{
					if (m_aSetups550[m_nSetupIndex550].SetupAssignment == teNBM.ON)
					{
						CSetupDeleteCmd setupDeleteAllCmd = new CSetupDeleteCmd();
						setupDeleteAllCmd.Index = m_nSetupIndex550;
						setupDeleteAllCmd.ResponseHandler = HandleSetupOnlyDelete;
						CSharedObjects.CommManager.EnqueueCmd(0, setupDeleteAllCmd);
						m_CommSetup550 = m_aSetups550[m_nSetupIndex550];
						SetFirstCmdForSetSetup();
					}
					else
					{
						CSetupDeleteCmd setupDeleteAllCmd = new CSetupDeleteCmd();
						setupDeleteAllCmd.Index = m_nSetupIndex550;
						setupDeleteAllCmd.ResponseHandler = HandleSetupSaveDelete;
						CSharedObjects.CommManager.EnqueueCmd(0, setupDeleteAllCmd);
					}
				}
				else
				{
					SetDisplayFreeze(teNBM.RL);
					CSharedObjects.OnCommSequenceEnded();

					// Builds the failure list in slot order with a trailing comma; for example,
					// failures in slots 0 and 3 give "Setup failed: Default Setup, Setup 3,".
					if (m_fSetupFailed)
					{
						string sMsg = "Setup failed: ";
						for (int indx = 0; indx < afSetupsFailedIndex.Length; indx++)
						{
							if (indx != 9 && afSetupsFailedIndex[indx])
							{
								if (indx == 0)
								{
									sMsg = sMsg + "Default Setup,";
								}
								else
								{
									sMsg = sMsg + " Setup " + indx + ",";
								}
							}
							if (indx == 9 && afSetupsFailedIndex[indx])
							{
								sMsg = sMsg + " Orginal Data ,";
							}

						}
						OKBox.ShowDialog(sMsg, CDictionary.GetDictionaryEntry("MainFormTitle"), OKBox.teIcon.ERROR);
					}
					else
					{
						OKBox.ShowDialog(CDictionary.GetDictionaryEntry("SetupsSentText"), 
											  CDictionary.GetDictionaryEntry("MainFormTitle"), OKBox.teIcon.INFORMATION);
					}
				}
			}
			else
			{
				SetDisplayFreeze(teNBM.RL);
				CSharedObjects.OnCommSequenceEnded();

				// The read-out list is stamped with the connected device's firmware, so later
				// saving, renaming and the write check use it.
				m_DisplayedSetupsFWVersion = CSharedObjects.ConnectedDeviceFWVersion;
				SetupsDisplayState = TaskViewSetups.teSetupsDisplayState.READ_OUT_SETUP;
				DisplaySetups550();
			}
		}

		/// <summary>
		/// One step of the parameter read. Case n casts the answer to the response type of the n-th
		/// query, stores it in m_CommSetup550 and picks the next query; step 0 answers the
		/// averaging time query from SetFirstCmdForGetSetup. The counter advances only when a query
		/// is actually queued, so while disconnected the chain stops without reaching NextStep01.
		/// </summary>
		private void HandleGetSetupPara(CResponse Resp)
		{
			CCommand command = null;
			CStringResp strResp = default(CStringResp);
			CIntegerResp intResp;
			CDoubleResp dResp;
			switch (m_nGetSetupParaState)
			{
				case 0:
					intResp = (CIntegerResp)Resp;
					m_CommSetup550.AvgTime = intResp.nParam01;
					command = new CGetFrequencyCorrectionCmd();
					break;
				case 1:
					strResp = (CStringResp)Resp;
					m_CommSetup550.FrequencyCorrection = strResp.StringParam01;
					command = new CGetFrequencyCmd();
					break;
				case 2:
					dResp = (CDoubleResp)Resp;
					m_CommSetup550.Freq = dResp.dParam01;
					command = new CGetApplyStandardCmd();
					break;
				case 3:
					strResp = (CStringResp)Resp;
					m_CommSetup550.ApplyStandard = strResp.StringParam01;
					command = new CGetStandardSelectedCmd();
					break;
				case 4:
					CStandardSelectedResp stndRsp = (CStandardSelectedResp)Resp;
					m_CommSetup550.StndSelected = stndRsp.Index;
					command = new CGetAlarmCmd();
					break;
				case 5:
					strResp = (CStringResp)Resp;
					m_CommSetup550.AlarmFunction = strResp.StringParam01;
					command = new CGetAlarmThrNormalCmd();
					break;
				case 6:
					intResp = (CIntegerResp)Resp;
					m_CommSetup550.AlarmThrNormal = intResp.nParam01;
					command = new CGetAlarmThrShapedCmd();
					break;
				case 7:
					intResp = (CIntegerResp)Resp;
					m_CommSetup550.AlarmThrShaped = intResp.nParam01;
					command = new CGetAutoZeroIntervalCmd();
					break;
				case 8:
					strResp = (CStringResp)Resp;
					m_CommSetup550.AutoZeroInterval = strResp.StringParam01;
					command = new CGetAutoPowerOffCmd();
					break;
				case 9:
					strResp = (CStringResp)Resp;
					m_CommSetup550.AutoPowerOff = strResp.StringParam01;
					command = new CGetAutoLightCmd();
					break;
				case 10:
					strResp = (CStringResp)Resp;
					m_CommSetup550.AutoLightOff = strResp.StringParam01;
					command = new CGetAudioIndicatorCmd();
					break;
				case 11:
					strResp = (CStringResp)Resp;
					m_CommSetup550.AudioIndicator = strResp.StringParam01;
					command = new CGetSpatialAvgModeCmd();
					break;
				case 12:
					strResp = (CStringResp)Resp;
					m_CommSetup550.SpatialAvgMode = strResp.StringParam01;
					command = new CGetCombiProbeUseCmd();
					break;
				case 13:
					strResp = (CStringResp)Resp;
					m_CommSetup550.CombiProbeUse = strResp.StringParam01;
					command = new CGetCombiProbeUnitsCmd();
					break;
				case 14:
					strResp = (CStringResp)Resp;
					m_CommSetup550.CombiProbeUnits = strResp.StringParam01;
					command = new CGetResultsFormatCmd();
					break;
				case 15:
					strResp = (CStringResp)Resp;
					m_CommSetup550.ResultsFormat = strResp.StringParam01;
					command = new CGetCalDateCheckCmd();
					break;
				case 16:
					strResp = (CStringResp)Resp;
					m_CommSetup550.CalDateCheck = strResp.StringParam01;
					command = new CGetHistoryTimeScaleCmd();
					break;
				case 17:
					strResp = (CStringResp)Resp;
					m_CommSetup550.HistoryTimeScale = strResp.StringParam01;
					command = new CGetTimerStartCmd();
					break;
				case 18:
					strResp = (CStringResp)Resp;
					m_CommSetup550.TimerStart = strResp.StringParam01;
					command = new CGetTimerDurationCmd();
					break;
				case 19:
					strResp = (CStringResp)Resp;
					m_CommSetup550.TimerDuration = strResp.StringParam01;
					command = new CGetTimerIntervalCmd();
					break;
				case 20:
					strResp = (CStringResp)Resp;
					m_CommSetup550.TimerInterval = strResp.StringParam01;
					command = new CGetCSStoreConditionCmd();
					break;
				case 21:
					strResp = (CStringResp)Resp;
					m_CommSetup550.StoreCondition = strResp.StringParam01;
					command = new CGetCSStoreModeCmd();
					break;
				case 22:
					strResp = (CStringResp)Resp;
					m_CommSetup550.StoringRange = strResp.StringParam01;
					command = new CGetCSUpperThrNormalCmd();
					break;
				case 23:
					intResp = (CIntegerResp)Resp;
					m_CommSetup550.UpperThrNormal = intResp.nParam01;
					command = new CGetCSUpperThrShapedCmd();
					break;
				case 24:
					intResp = (CIntegerResp)Resp;
					m_CommSetup550.UpperThrShaped = intResp.nParam01;
					command = new CGetCSLowerThrNormalCmd();
					break;
				case 25:
					intResp = (CIntegerResp)Resp;
					m_CommSetup550.LowerThrNormal = intResp.nParam01;
					command = new CGetCSLowerThrShapedCmd();
					break;
				case 26:
					intResp = (CIntegerResp)Resp;
					m_CommSetup550.LowerThrShaped = intResp.nParam01;
					command = new CGetVoiceRecorderCmd();
					break;
				case 27:
					strResp = (CStringResp)Resp;
					m_CommSetup550.VoiceRecorder = strResp.StringParam01;
					command = new CGetExternalTriggerCmd();
					break;
				case 28:
					strResp = (CStringResp)Resp;
					m_CommSetup550.ExternalTrigger = strResp.StringParam01;
					command = new CGetGPSFormatCmd();
					break;
				case 29:
					strResp = (CStringResp)Resp;
					m_CommSetup550.GPSPositionUnit = strResp.StringParam01;
					command = new CGetAudioOutputLevelCmd();
					break;
				case 30:
					intResp = (CIntegerResp)Resp;
					m_CommSetup550.AudioOPLevel = intResp.nParam01;
					command = new CGetTimeFormatCmd();
					break;
				case 31:
					strResp = (CStringResp)Resp;
					m_CommSetup550.TimeFormat = strResp.StringParam01;
					command = new CGetDateFormatCmd();
					break;
				case 32:
					strResp = (CStringResp)Resp;
					m_CommSetup550.DateFormat = strResp.StringParam01;
					command = new CGetResultTypeCmd();
					break;
				case 33:
					strResp = (CStringResp)Resp;
					m_CommSetup550.ResultType = strResp.StringParam01;
					command = new CGetResultUnitCmd();
					break;
				case 34:
					strResp = (CStringResp)Resp;
					m_CommSetup550.Unit = strResp.StringParam01;
					command = new CGetMeasViewCmd();
					break;
				case 35:
					strResp = (CStringResp)Resp;
					m_CommSetup550.Display = strResp.StringParam01;
					// Without EHP support the read ends here after the display mode; otherwise
					// steps 36 to 47 read the EHP values.
					if (m_eReadEHPDataVersionfromDevice != CSetup550Version.teReadWritePos.NOT_AVAILABLE)
					{
						command = new CGetEHPFieldRangeCmd();
					}
					else
					{
						NextStep01();
						return;
					}
					break;
				case 36:
					strResp = (CStringResp)Resp;
					m_CommSetup550.EHPFieldRange = strResp.StringParam01;
					command = new CGetEHPSpanCmd();
					break;
				case 37:
					strResp = (CStringResp)Resp;
					m_CommSetup550.EHPSpan = strResp.StringParam01;
					command = new CGetEHPFreqModeCmd();
					break;
				case 38:
					strResp = (CStringResp)Resp;
					m_CommSetup550.EHPFreqMode = strResp.StringParam01;
					command = new CGetEHPResultTypeCmd();
					break;
				case 39:
					strResp = (CStringResp)Resp;
					m_CommSetup550.EHPResultType = strResp.StringParam01;
					command = new CGetEHPMagneticUnitCmd();
					break;
				case 40:
					strResp = (CStringResp)Resp;
					m_CommSetup550.EHPMagneticFieldUnit = strResp.StringParam01;
					command = new CGetEHPAvgSamplesCmd();
					break;
				case 41:
					intResp = (CIntegerResp)Resp;
					m_CommSetup550.EHPAvgSamples = intResp.nParam01;
					command = new CGetEHPAlarmThresholdStandardCmd();
					break;
				case 42:
					intResp = (CIntegerResp)Resp;
					m_CommSetup550.EHPAlarmThresholdStandard = intResp.nParam01;
					command = new CGetEHPAlarmThresholdEFieldCmd();
					break;
				case 43:
					intResp = (CIntegerResp)Resp;
					m_CommSetup550.EHPAlarmThresholdEField = intResp.nParam01;
					command = new CGetEHPAlarmThresholdHFieldCmd();
					break;
				case 44:
					intResp = (CIntegerResp)Resp;
					m_CommSetup550.EHPAlarmThresholdHField = intResp.nParam01;
					command = new CGetEHPMeasViewCmd();
					break;
				case 45:
					strResp = (CStringResp)Resp;
					m_CommSetup550.EHPMeasurementView = strResp.StringParam01;
					command = new CGetEHPStandardSelectedCmd();
					break;
				case 46:
					CStandardSelectedResp stndEHPRsp = (CStandardSelectedResp)Resp;
					m_CommSetup550.EHPStndSelected = stndEHPRsp.Index;
					command = new CGetSuLabelCmd();
					break;
				case 47:
					CSuLabelResp suLabelRsp = (CSuLabelResp)Resp;
					m_CommSetup550.SuLabel = suLabelRsp.SuLabel;
					// Only IN_SETUP_EHP continues to the two WPeak values in steps 48 and 49;
					// every other position ends after the label.
					if (m_eReadEHPDataVersionfromDevice == CSetup550Version.teReadWritePos.IN_SETUP_EHP)
					{
						command = new CGetEHPWPeakStandardSelectedCmd();
					}
					else
					{
						NextStep01();
						return;
					}
					break;
				case 48:
					CStandardSelectedResp stndEHPWPRsp = (CStandardSelectedResp)Resp;
					m_CommSetup550.EHPWPStndSelected = stndEHPWPRsp.Index;
					command = new CGetEHPWPHistoryTimeCmd();
					break;
				case 49:
					strResp = (CStringResp)Resp;
					m_CommSetup550.EHPWPHistoryTime = strResp.StringParam01;
					// Last step. It returns before the shared enqueue, so the counter stays at 49
					// until NextStep01 recalls another slot or a new read resets it.
					NextStep01();
					return;
			}
			if (command != null && CSharedObjects.CommManager.IsConnected)
			{
				m_nGetSetupParaState++;
				command.ResponseHandler = HandleGetSetupPara;
				CSharedObjects.CommManager.EnqueueCmd(0, command);
			}
		}
		/// <summary>
		/// Copies one slot's block into the setup that NextStep01 pointed m_CommSetup550 at, then
		/// asks NextStep01 for the next assigned slot. After an answer that failed to parse,
		/// nothing further is queued.
		/// </summary>
		private void HandleGetSetupBlockPara(CResponse Resp)
		{
			m_SetupBlockResp = (CSetupBlockResp)Resp;
			if (!m_SetupBlockResp.SuccessfullyParsed)
			{
				return;
			}
			CSetup550 setupFilled = m_CommSetup550;
			m_CommSetup550.CopySetup(m_SetupBlockResp.Setup550);
			NextStep01();
			// NextStep02 runs once no slot is left to fetch: the cursor equals the slot count and
			// NextStep01 pointed m_CommSetup550 at no further slot.
			if (m_nSetupIndex550 == m_aSetups550.Length && m_CommSetup550 == setupFilled)
			{
				NextStep02();
			}
		}
		/// <summary>
		/// One step of the parameter write. Case n sends the value after the one just acknowledged,
		/// since step 0 acknowledges the averaging time sent by SetFirstCmdForSetSetup. An error
		/// code is traced with the step number and the chain carries on; these errors are not added
		/// to the failure report.
		/// </summary>
		private void HandleSetSetupPara(CResponse Resp)
		{
			CErrorCodeResp errorResp = (CErrorCodeResp)Resp;
			CCommand command = null;
			if (errorResp.SuccessfullyParsed && errorResp.ErrorCode != 0)
			{
				Trace.WriteLine("0095\t" + errorResp.ErrorCode.ToString() + " " + m_nSetSetupParaState.ToString());
				Trace.Flush();
			}
			switch (m_nSetSetupParaState)
			{
				case 0:
					command = new CSetFrequencyCorrectionCmd();
					((CSetFrequencyCorrectionCmd)command).FrequencyCorrection = m_CommSetup550.FrequencyCorrection;
					break;
				case 1:
					command = new CSetFrequencyCmd();
					((CSetFrequencyCmd)command).Frequency = m_CommSetup550.Freq;
					break;
				case 2:
					command = new CSetApplyStandardCmd();
					((CSetApplyStandardCmd)command).ApplyStandard = m_CommSetup550.ApplyStandard;
					break;
				case 3:
					command = new CSetStandardSelectedCmd();
					((CSetStandardSelectedCmd)command).Index = m_CommSetup550.StndSelected;
					break;
				case 4:
					command = new CSetAlarmCmd();
					((CSetAlarmCmd)command).AlarmFunction = m_CommSetup550.AlarmFunction;
					break;
				case 5:
					command = new CSetAlarmThrNormalCmd();
					((CSetAlarmThrNormalCmd)command).AlarmThreshold = m_CommSetup550.AlarmThrNormal;
					break;
				case 6:
					command = new CSetAlarmThrShapedCmd();
					((CSetAlarmThrShapedCmd)command).AlarmThreshold = m_CommSetup550.AlarmThrShaped;
					break;
				case 7:
					command = new CSetAutoZeroIntervalCmd();
					((CSetAutoZeroIntervalCmd)command).AutoZeroInterval = m_CommSetup550.AutoZeroInterval;
					break;
				case 8:
					command = new CSetAutoPowerOffCmd();
					((CSetAutoPowerOffCmd)command).AutoPowerOff = m_CommSetup550.AutoPowerOff;
					break;
				case 9:
					command = new CSetAutoLightCmd();
					((CSetAutoLightCmd)command).AutoLight = m_CommSetup550.AutoLightOff;
					break;
				case 10:
					command = new CSetAudioIndicatorCmd();
					((CSetAudioIndicatorCmd)command).AudioIndicator = m_CommSetup550.AudioIndicator;
					break;
				case 11:
					command = new CSetSpatialAvgModeCmd();
					((CSetSpatialAvgModeCmd)command).SpatialAvgMode = m_CommSetup550.SpatialAvgMode;
					break;
				case 12:
					command = new CSetCombiProbeUseCmd();
					((CSetCombiProbeUseCmd)command).CombiProbeUse = m_CommSetup550.CombiProbeUse;
					break;
				case 13:
					command = new CSetCombiProbeUnitsCmd();
					((CSetCombiProbeUnitsCmd)command).CombiProbeUnits = m_CommSetup550.CombiProbeUnits;
					break;
				case 14:
					command = new CSetResultsFormatCmd();
					((CSetResultsFormatCmd)command).ResultsFormat = m_CommSetup550.ResultsFormat;
					break;
				case 15:
					command = new CSetCalDateCheckCmd();
					((CSetCalDateCheckCmd)command).CalDateCheck = m_CommSetup550.CalDateCheck;
					break;
				case 16:
					command = new CSetHistoryTimeScaleCmd();
					((CSetHistoryTimeScaleCmd)command).HistoryTimeScale = m_CommSetup550.HistoryTimeScale;
					break;
				case 17:
					command = new CSetTimerStartCmd();
					((CSetTimerStartCmd)command).TimerStart = m_CommSetup550.TimerStart;
					break;
				case 18:
					command = new CSetTimerDurationCmd();
					((CSetTimerDurationCmd)command).TimerDuration = m_CommSetup550.TimerDuration;
					break;
				case 19:
					command = new CSetTimerIntervalCmd();
					((CSetTimerIntervalCmd)command).TimerInterval = m_CommSetup550.TimerInterval;
					break;
				case 20:
					command = new CSetCSStoreConditionCmd();
					((CSetCSStoreConditionCmd)command).StoreCondition = m_CommSetup550.StoreCondition;
					break;
				case 21:
					command = new CSetCSStoreModeCmd();
					((CSetCSStoreModeCmd)command).StoreMode = m_CommSetup550.StoringRange;
					break;
				case 22:
					command = new CSetCSUpperThrNormalCmd();
					((CSetCSUpperThrNormalCmd)command).UpperThreshold = m_CommSetup550.UpperThrNormal;
					break;
				case 23:
					command = new CSetCSUpperThrShapedCmd();
					((CSetCSUpperThrShapedCmd)command).UpperThreshold = m_CommSetup550.UpperThrShaped;
					break;
				case 24:
					command = new CSetCSLowerThrNormalCmd();
					((CSetCSLowerThrNormalCmd)command).LowerThreshold = m_CommSetup550.LowerThrNormal;
					break;
				case 25:
					command = new CSetCSLowerThrShapedCmd();
					((CSetCSLowerThrShapedCmd)command).LowerThreshold = m_CommSetup550.LowerThrShaped;
					break;
				case 26:
					command = new CSetVoiceRecorderCmd();
					((CSetVoiceRecorderCmd)command).VoiceRecorder = m_CommSetup550.VoiceRecorder;
					break;
				case 27:
					command = new CSetExternalTriggerCmd();
					((CSetExternalTriggerCmd)command).ExternalTrigger = m_CommSetup550.ExternalTrigger;
					break;
				case 28:
					command = new CSetGPSFormatCmd();
					((CSetGPSFormatCmd)command).GPSFormat = m_CommSetup550.GPSPositionUnit;
					break;
				case 29:
					command = new CSetAudioOutputLevelCmd();
					((CSetAudioOutputLevelCmd)command).AudioOutputLevel = m_CommSetup550.AudioOPLevel;
					break;
				case 30:
					command = new CSetTimeFormatCmd();
					((CSetTimeFormatCmd)command).TimeFormat = m_CommSetup550.TimeFormat;
					break;
				case 31:
					command = new CSetDateFormatCmd();
					((CSetDateFormatCmd)command).DateFormat = m_CommSetup550.DateFormat;
					break;
				case 32:
					command = new CSetResultTypeCmd();
					((CSetResultTypeCmd)command).ResultType = m_CommSetup550.ResultType;
					break;
				case 33: 
					command = new CSetResultUnitCmd();
					((CSetResultUnitCmd)command).Unit = m_CommSetup550.Unit;
					break;
				case 34:
					command = new CSetMeasViewCmd();
					((CSetMeasViewCmd)command).MeasView = m_CommSetup550.Display;
					// Without EHP support the counter is set to 48 and then incremented to 49
					// below. The display mode's acknowledgement therefore lands in step 49, and
					// all EHP values are skipped.
					if (m_eWriteEHPDataVersiontoDevice == CSetup550Version.teReadWritePos.NOT_AVAILABLE)
					{
						m_nSetSetupParaState = 48;
					}
					break;
				case 35:
					command = new CSetEHPFieldRangeCmd();
					((CSetEHPFieldRangeCmd)command).EHPFieldRange = m_CommSetup550.EHPFieldRange;
					break;
				case 36:
					command = new CSetEHPSpanCmd();
					((CSetEHPSpanCmd)command).EHPSpan = m_CommSetup550.EHPSpan;
					break;
				case 37:
					command = new CSetEHPFreqModeCmd();
					((CSetEHPFreqModeCmd)command).EHPFreqMode = m_CommSetup550.EHPFreqMode;
					break;
				case 38:
					command = new CSetEHPResultTypeCmd();
					((CSetEHPResultTypeCmd)command).EHPResultType = m_CommSetup550.EHPResultType;
					break;
				case 39:
					command = new CSetEHPMagneticUnitCmd();
					((CSetEHPMagneticUnitCmd)command).EHPMagneticUnit = m_CommSetup550.EHPMagneticFieldUnit;
					break;
				case 40:
					command = new CSetEHPAvgSamplesCmd();
					((CSetEHPAvgSamplesCmd)command).EHPAvgSamples = m_CommSetup550.EHPAvgSamples;
					break;
				case 41:
					command = new CSetEHPAlarmThresholdStandardCmd();
					((CSetEHPAlarmThresholdStandardCmd)command).EHPAlarmThresholdStandard = m_CommSetup550.EHPAlarmThresholdStandard;
					break;
				case 42:
					command = new CSetEHPAlarmThresholdEFieldCmd();
					((CSetEHPAlarmThresholdEFieldCmd)command).EHPAlarmThresholdEField =
					m_CommSetup550.EHPAlarmThresholdEField;
					break;
				case 43:
					command = new CSetEHPAlarmThresholdHFieldCmd();
					((CSetEHPAlarmThresholdHFieldCmd)command).EHPAlarmThresholdHField =
					m_CommSetup550.EHPAlarmThresholdHField;
					break;
				case 44:
					command = new CSetEHPMeasViewCmd();
					((CSetEHPMeasViewCmd)command).EHPMeasView = m_CommSetup550.EHPMeasurementView;
					break;
				case 45:
					command = new CSetEHPStandardSelectedCmd();
					((CSetEHPStandardSelectedCmd)command).Index= m_CommSetup550.EHPStndSelected;
					break;
				case 46:
					command = new CSetSuLabelCmd();
					((CSetSuLabelCmd )command).SuLabel = m_CommSetup550.SuLabel;
					// IN_SETUP_TRMS skips the WPeak standard and history time the same way: 48
					// plus the increment gives 49.
					if (m_eWriteEHPDataVersiontoDevice == CSetup550Version.teReadWritePos.IN_SETUP_TRMS)
					{
						m_nSetSetupParaState = 48;
					}
					break;
				case 47:
					command = new CSetEHPWPeakStandardSelectedCmd();
					((CSetEHPWPeakStandardSelectedCmd)command).Index = m_CommSetup550.EHPWPStndSelected;
					break;
				case 48:
					command = new CSetEHPWPHistoryTimeCmd();
					((CSetEHPWPHistoryTimeCmd)command).EHPWPHistoryTime = m_CommSetup550.EHPWPHistoryTime;
					break;
				// Final step for one setup. In write mode the slot is saved under the cursor's
				// index, and the save answer drives NextStep02; no command is assigned, so the
				// counter stays here. In read mode this step ends the restore of the working
				// settings and, with it, the read sequence.
				case 49:
					if (m_fSendSetupsToDevice)
					{
						CSetupSaveCmd setupSaveCmd = new CSetupSaveCmd();
						setupSaveCmd.Index = m_nSetupIndex550;
						setupSaveCmd.ResponseHandler = HandleSetupSaveDelete;
						CSharedObjects.CommManager.EnqueueCmd(0, setupSaveCmd);
					}
					else
					{
						NextStep02();
						return;
					}
					break;
			}
			if (command != null && CSharedObjects.CommManager.IsConnected)
			{
				m_nSetSetupParaState++;
				command.ResponseHandler = this.HandleSetSetupPara;
				CSharedObjects.CommManager.EnqueueCmd(0, command);
			}
		}
		/// <summary>
		/// A parsed nonzero error code is traced, shown at once and recorded against the current
		/// slot for the final report; the sequence then moves to the next slot either way.
		/// </summary>
		private void HandleSetSetupBlockPara(CResponse Resp)
		{
			CErrorCodeResp errorResp = (CErrorCodeResp)Resp;
			if (errorResp.SuccessfullyParsed && errorResp.ErrorCode != 0)
			{
				Trace.WriteLine("0163\t" + errorResp.ErrorCode.ToString() + " " + m_nSetSetupParaState.ToString());
				Trace.Flush();
				System.Windows.Forms.MessageBox.Show("Setup block command failed");
				m_fSetupFailed = true;
				afSetupsFailedIndex[m_nSetupIndex550] = true;
			}
			NextStep02();
		}
		/// <summary>
		/// Shared by the delete of an unassigned slot and the save of a written slot; both finish
		/// that slot.
		/// </summary>
		private void HandleSetupSaveDelete(CResponse Resp)
		{
			NextStep02();
		}
		/// <summary>
		/// Delete answers for assigned slots need no action because the write chain is already
		/// queued behind the delete.
		/// </summary>
		private void HandleSetupOnlyDelete(CResponse Resp)
		{
		}
		/// <summary>
		/// Owner must be set before this runs. Slot 0 is treated as unassigned when its averaging
		/// time is "0". That change stays in the array, so a later write only deletes slot 0.
		/// </summary>
		private void DisplaySetups550()
		{
			bool bUserIsAllowComputeSuLabelandStndSelected = false;
			Owner.DisplayingSetup(this);
			if (m_aSetups550[0].SetupAssignment == teNBM.ON &&
				 m_aSetups550[0].AveragingTime.Equals("0"))
			{
				m_aSetups550[0].SetupAssignment = teNBM.OFF;
			}
			// Whether the listed setups' firmware allows renaming decides if assigned rows show
			// their label and rename button or a generic user text.
			bUserIsAllowComputeSuLabelandStndSelected = m_CSetup550Version.EditSetupName(m_DisplayedSetupsFWVersion);
			// All rows are cleared first, so rows beyond the slot count stay empty.
			for (int indx = 0; indx < labelNames.Length; indx++)
			{
				labelNames[indx].Text = string.Empty;
				labelValues[indx].Text = string.Empty;
			}
			for (int indx = 0; indx < m_aSetups550.Length; indx++)
			{
				labelNames[indx].Text = "Setup " + indx.ToString() ;
				if (m_aSetups550[indx].SetupAssignment == teNBM.ON)
				{
					if (bUserIsAllowComputeSuLabelandStndSelected)
					{
						labelValues[indx].Text = m_aSetups550[indx].SuLabel;
						buttonSetupName[indx].Visible = true;
					}
					else
					{
						labelValues[indx].Text = CDictionary.GetDictionaryEntry(teNBM.ParUser.ToString());
						buttonSetupName[indx].Visible = false;
					}
				}
				else
				{
					labelValues[indx].Text = CDictionary.GetDictionaryEntry(teNBM.ParFactory.ToString());
					buttonSetupName[indx].Visible = false;
				}
			}
			// Set after the loop so it replaces "Setup 0".
			labelNames[0].Text = "Default Setup";
		}
		/// <summary>
		/// Sizes the three panels to the bottom of the last row plus 5 px. With 15 rows of 23 px
		/// the last bottom is 345, so the panels become 350 high.
		/// </summary>
		private void Setups550Control_Load(object sender, System.EventArgs e)
		{
			int iMaxBottom = labelNames[labelNames.Length - 1].Bottom + 5;
			this.panelLeft.Height = iMaxBottom;
			this.panelRight.Height = iMaxBottom;
			this.panelName.Height = iMaxBottom;
		}

		/// <summary>
		/// Finds the row by matching the button's name against the names set in the constructor,
		/// falling back to row 0. The new label only changes the slot in memory and the list; it
		/// reaches the device on SendToDevice and the file on Save.
		/// </summary>
		private void buttonSetupName_Click(object sender, EventArgs e)
		{
			DevComponents.DotNetBar.ButtonX button = (DevComponents.DotNetBar.ButtonX)sender;
			int indx = 0;
			for (int indxAux = 0; indxAux < labelNames.Length; indxAux++)
			{
				if (button.Name.Equals("buttonSetupName" + indxAux))
				{
					indx = indxAux;
					break;
				}
			}
			string strSuLabel = m_aSetups550[indx].SuLabel;
			if (EditSetupNameBox.ShowDialog(labelNames[indx].Text, ref strSuLabel) == DialogResult.OK)
			{
				m_aSetups550[indx].SuLabel = strSuLabel;
				labelValues[indx].Text = strSuLabel;
			}
		}
		/// <summary>
		/// Starts fetching m_CommSetup550. Block mode sends one block query for the cursor's slot,
		/// answered by HandleGetSetupBlockPara; otherwise the averaging time query is sent, and its
		/// answer is step 0 of HandleGetSetupPara.
		/// </summary>
		private void SetFirstCmdForGetSetup()
		{
			if (m_eReadEHPDataVersionfromDevice == CSetup550Version.teReadWritePos.IN_SETUP_BLOCK_TRMS ||
				 m_eReadEHPDataVersionfromDevice == CSetup550Version.teReadWritePos.IN_SETUP_BLOCK_EHP)
			{
				CGetSetup50FBlockCmd getSetup55FBlockCmd = new CGetSetup50FBlockCmd();
				getSetup55FBlockCmd.Index = m_nSetupIndex550;
				getSetup55FBlockCmd.ResponseHandler = HandleGetSetupBlockPara;
				CSharedObjects.CommManager.EnqueueCmd(0, getSetup55FBlockCmd);
			}
			else
			{
				CGetAveragingTimeCmd getAvgCmd = new CGetAveragingTimeCmd();
				getAvgCmd.ResponseHandler = HandleGetSetupPara;
				CSharedObjects.CommManager.EnqueueCmd(0, getAvgCmd);
			}
		}
		/// <summary>
		/// Starts writing m_CommSetup550 to slot m_nSetupIndex550. The block-or-parameter choice
		/// uses the read position from the last ReadFromDevice, while the block command carries the
		/// write position. Parameter mode sends averaging time here and continues in
		/// HandleSetSetupPara.
		/// </summary>
		private void SetFirstCmdForSetSetup()
		{
			if (m_eReadEHPDataVersionfromDevice == CSetup550Version.teReadWritePos.IN_SETUP_BLOCK_TRMS ||
				 m_eReadEHPDataVersionfromDevice == CSetup550Version.teReadWritePos.IN_SETUP_BLOCK_EHP)
			{
				CSetSetup50FBlockCmd setSetup550BlockCmd = new CSetSetup50FBlockCmd();
				setSetup550BlockCmd.Setup550 = m_CommSetup550;
				setSetup550BlockCmd.Index = m_nSetupIndex550;
				setSetup550BlockCmd.SetupVersion = m_eWriteEHPDataVersiontoDevice;
				setSetup550BlockCmd.ResponseHandler = HandleSetSetupBlockPara;
				CSharedObjects.CommManager.EnqueueCmd(0, setSetup550BlockCmd);
			}
			else
			{
				CSetAveragingTimeCmd setAvgCmd = new CSetAveragingTimeCmd();
				setAvgCmd.AveragingTime = m_CommSetup550.AvgTime;
				setAvgCmd.ResponseHandler = HandleSetSetupPara;
				CSharedObjects.CommManager.EnqueueCmd(0, setAvgCmd);
			}
		}

		/// <summary>
		/// Only the designer container is disposed here; the panels and rows are child controls and
		/// are disposed by base.Dispose.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			if (disposing && components != null)
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}

		#region Component Designer generated code
		/// <summary>
		/// panelName sits inside panelRight at its right edge, anchored top and right, so the
		/// rename buttons stay beside the value column when panelRight is resized.
		/// </summary>
		private void InitializeComponent()
		{
			this.panelLeft = new System.Windows.Forms.Panel();
			this.panelRight = new System.Windows.Forms.Panel();
			this.panelName = new System.Windows.Forms.Panel();
			this.panelRight.SuspendLayout();
			this.SuspendLayout();
			// 
			// panelLeft
			// 
			this.panelLeft.Location = new System.Drawing.Point(0, 0);
			this.panelLeft.Name = "panelLeft";
			this.panelLeft.Size = new System.Drawing.Size(253, 100);
			this.panelLeft.TabIndex = 0;
			// 
			// panelRight
			// 
			this.panelRight.Controls.Add(this.panelName);
			this.panelRight.Location = new System.Drawing.Point(253, 0);
			this.panelRight.Name = "panelRight";
			this.panelRight.Size = new System.Drawing.Size(350, 100);
			this.panelRight.TabIndex = 1;
			// 
			// panelName
			// 
			this.panelName.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
			this.panelName.Location = new System.Drawing.Point(325, 0);
			this.panelName.Name = "panelName";
			this.panelName.Size = new System.Drawing.Size(25, 100);
			this.panelName.TabIndex = 2;
			// 
			// Setups550Control
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.BackColor = System.Drawing.Color.White;
			this.Controls.Add(this.panelRight);
			this.Controls.Add(this.panelLeft);
			this.ForeColor = System.Drawing.Color.Black;
			this.Name = "Setups550Control";
			this.Size = new System.Drawing.Size(770, 223);
			this.Load += new System.EventHandler(this.Setups550Control_Load);
			this.panelRight.ResumeLayout(false);
			this.ResumeLayout(false);
		}
		#endregion
	}
}
