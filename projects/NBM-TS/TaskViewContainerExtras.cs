/*
 * Provides the extras page: a toolbar with settings, update, communication and info groups whose
 * buttons open preferences, the about box, the options dialog, the firmware-update and
 * bitmap-download wizards, and a web page. The device-dependent buttons are enabled from the
 * connection state when the page becomes active, and later by communication-manager events, which
 * are acted on only while the page is active. While active, a timer checks the language combo box
 * and saves a changed choice. A firmware update first checks power: newer firmware is asked for
 * its power mode, and the answer is handled on the UI thread through BeginInvoke; older firmware
 * is checked against the stored battery capacity.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using DevComponents.DotNetBar;
using Jalvanor.DeviceCommunication;
using Jalvanor.DeviceCommunication.NBM;
using Jalvanor.Constants;
using System.Drawing;

namespace Jalvanor.NBM_TS
{
    public partial class TaskViewContainerExtras : TaskViewContainerCommBase
    {
        /// <summary>
        /// Set by BecomeActive and cleared by BecomeInactive; the connect and disconnect handlers
        /// change buttons only while this is true, and BecomeActive refreshes button states for
        /// events missed while inactive.
        /// </summary>
        private bool m_fActive;
        /// <summary>
        /// Built once in the constructor; ToolBarGroups returns this array, so the array order is
        /// the order the groups are handed out.
        /// </summary>
        private ItemContainer[] m_aToolBarGroups;
        /// <summary>
        /// Created in code rather than in InitializeComponent and placed through
        /// AddButtonItemToComm, which ties it to the communication group.
        /// </summary>
        private ButtonItem buttonItemBmpDownload;

        public TaskViewContainerExtras()
        {
            InitializeComponent();

            buttonItemBmpDownload = new ButtonItem();
            buttonItemBmpDownload.Name = "buttonItemBmpDownload";
            buttonItemBmpDownload.Text = string.Empty;
            buttonItemBmpDownload.BeginGroup = true;
            buttonItemBmpDownload.Click += new EventHandler(this.buttonItemBmpDownload_Click);
            AddButtonItemToComm(buttonItemBmpDownload);

            // Designer placeholder texts are cleared so the buttons show only their images; their
            // tooltips are set in AssignMultilingualTexts.
            buttonItemPreferences.Text = string.Empty;
            buttonItemInfo.Text = string.Empty;
            buttonItemNBMInternet.Text = string.Empty;
            buttonItemFWUpdate.Text = string.Empty;
            buttonItemUnlockOptions.Text = string.Empty;

            buttonItemPreferences.Image = Properties.Resources.Preferences;
            buttonItemInfo.Image = Properties.Resources.Info_32;
            buttonItemNBMInternet.Image = Properties.Resources.Check4Update;
            buttonItemFWUpdate.Image = Properties.Resources.FW_Update;
            buttonItemUnlockOptions.Image = Properties.Resources.Options_Key;
            buttonItemBmpDownload.Image = Properties.Resources.Bitmap_From_NBM;

            // Fill docking lets the background panel cover the whole container regardless of its
            // designer size.
            panelBG.Dock = DockStyle.Fill;

            m_aToolBarGroups = new ItemContainer[] { ribbonBarSet, ribbonBarUpdate, ribbonBarCommunication, ribbonBarInfo };
        }
        /// <summary>
        /// Looked up on every read, so the caption follows the dictionary's current language.
        /// </summary>
        public override string Caption
        {
            get { return CDictionary.GetDictionaryEntry("TVCExtrasCaption"); }
        }
        public override int Identifier
        {
            get { return 50; }
        }
        public override ItemContainer[] ToolBarGroups
        {
            get { return (m_aToolBarGroups); }
        }

        /// <summary>
        /// Button states are set from the live connection state because connect and disconnect
        /// events raised while inactive were ignored; the language timer starts only afterwards.
        /// </summary>
        public override void BecomeActive()
        {
            m_fActive = true;
            base.BecomeActive();
            if (CSharedObjects.CommManager.IsConnected)
            {
                OnConnected();
            }
            else
            {
                OnDisconnected();
            }
            timerCheckLangCB.Enabled = true;
        }

        /// <summary>
        /// Stops the language polling while the page is hidden and always returns true, so this
        /// page never refuses deactivation.
        /// </summary>
        public override bool BecomeInactive()
        {
            m_fActive = false;
            timerCheckLangCB.Enabled = false;
            return (true);
        }

        /// <summary>
        /// Group labels use their group container's Name as the dictionary key, and buttons use
        /// their own Name, so renaming an item changes which entry it shows.
        /// </summary>
        protected override void AssignMultilingualTexts()
        {
            base.AssignMultilingualTexts();
            labelItemSet.Text = CDictionary.GetDictionaryEntry(ribbonBarSet.Name);
            labelItemLang.Text = CDictionary.GetDictionaryEntry(labelItemLang.Name);
            buttonItemPreferences.Tooltip = CDictionary.GetDictionaryEntry(buttonItemPreferences.Name);
            labelItemUpdate.Text = CDictionary.GetDictionaryEntry(ribbonBarUpdate.Name);
            buttonItemNBMInternet.Tooltip = CDictionary.GetDictionaryEntry(buttonItemNBMInternet.Name);
            buttonItemFWUpdate.Tooltip = CDictionary.GetDictionaryEntry(buttonItemFWUpdate.Name);
            buttonItemUnlockOptions.Tooltip = CDictionary.GetDictionaryEntry(buttonItemUnlockOptions.Name);
            buttonItemBmpDownload.Tooltip = CDictionary.GetDictionaryEntry(buttonItemBmpDownload.Name);
            labelItemInfo.Text = CDictionary.GetDictionaryEntry(ribbonBarInfo.Name);
            buttonItemInfo.Tooltip = CDictionary.GetDictionaryEntry(buttonItemInfo.Name);
        }
        /// <summary>
        /// If the stored language is not among the entries, SelectedItem stays null and the
        /// fallback language is selected instead; with an empty list nothing is selected.
        /// </summary>
        private void FillComboboxLanguages()
        {
            comboBoxItemLang.Items.Clear();
            comboBoxItemLang.Items.AddRange(CSharedObjects.AvailableLanguages);
            comboBoxItemLang.SelectedItem = CApplicationSettings.Language;
            if ((comboBoxItemLang.SelectedItem == null) && (comboBoxItemLang.Items.Count > 0))
            {
                comboBoxItemLang.SelectedItem = CSharedObjects.FallBackLanguage;
            }
        }

        /// <summary>
        /// The device-dependent buttons are enabled when the main form's initial commands finish,
        /// not on the raw connection, and are disabled on disconnect.
        /// </summary>
        protected override void RegisterToEvents()
        {
            base.RegisterToEvents();
            CSharedObjects.MainFormInitialCmdsFinished += new MainFormInitialCmdsFinishedDelegate(MainForm_InitialCmdsFinished);
            CSharedObjects.CommManager.Disconnected += new DisconnectedDelegate(CommManager_Disconnected);
            CSharedObjects.CommManager.FirmwareUpdaterDetected += new FirmwareUpdaterDetectedDelegate(CommManager_FirmwareUpdaterDetected);
        }


        private void TaskViewContainerExtras_Load(object sender, EventArgs e)
        {
            FillComboboxLanguages();
        }

        private void OnConnected()
        {
            buttonItemFWUpdate.Enabled = true;
            buttonItemUnlockOptions.Enabled = true;
            buttonItemBmpDownload.Enabled = true;
        }

        private void OnDisconnected()
        {
            buttonItemFWUpdate.Enabled = false;
            buttonItemUnlockOptions.Enabled = false;
            buttonItemBmpDownload.Enabled = false;
        }


        #region CSharedObjects.CommManager Event Handlers

        private void MainForm_InitialCmdsFinished(EventArgs e)
        {
            if (m_fActive)
            {
                OnConnected();
            }
        }
        void CommManager_Disconnected(CCommunicationManager sender, EventArgs e)
        {
            if (m_fActive)
            {
                OnDisconnected();
            }
        }
        /// <summary>
        /// Delegate for the BeginInvoke call below; the event handler queues the work to the
        /// control's thread and returns without waiting.
        /// </summary>
        private delegate void FWUpdaterDetectedDelegate(FirmwareUpdaterDetectedEventArgs e);
        private void CommManager_FirmwareUpdaterDetected_Helper(FirmwareUpdaterDetectedEventArgs e)
        {
            // Passes false for FWRunning, while the toolbar-button path passes true.
            StartFirmwareUpdater(false, e.FirmwareUpdaterVersion, e.DeviceType);
        }
        void CommManager_FirmwareUpdaterDetected(CCommunicationManager sender, FirmwareUpdaterDetectedEventArgs e)
        {
            FWUpdaterDetectedDelegate Del = new FWUpdaterDetectedDelegate(CommManager_FirmwareUpdaterDetected_Helper);
            BeginInvoke(Del, new object[] { e });
        }

        #endregion

        #region "Set" Class Buttons

        private void buttonItemPreferences_Click(object sender, EventArgs e)
        {
            ApplicationSettingsForm.ShowDialogStatic();
        }
        #endregion // "Set" Button Handling


        #region "Info" Class Buttons - Event Handling

        private void buttonItemInfo_Click(object sender, EventArgs e)
        {
            AboutBox.ShowDialogStatic();
        }

        /// <summary>
        /// The timer is stopped during the check because the modal box keeps the message loop
        /// running, so further ticks could otherwise open more warning boxes; it is restarted at
        /// the end.
        /// </summary>
        private void timerCheckLangCB_Tick(object sender, EventArgs e)
        {
            timerCheckLangCB.Enabled = false;
            // ControlText is what the combo box shows; the new language is stored only after the
            // user closes the warning, and it takes effect after a restart.
            if (comboBoxItemLang.ControlText != null && (comboBoxItemLang.ControlText != CApplicationSettings.Language))
            {
                OKBox.ShowDialog(CDictionary.GetDictionaryEntry("ChangeLngAfterRestart"), CDictionary.GetDictionaryEntry("MainFormTitle"), OKBox.teIcon.Warning);
                CApplicationSettings.Language = comboBoxItemLang.ControlText;
            }
            timerCheckLangCB.Enabled = true;

        }
        #endregion "Info" Buttons - Event Handling

        #region "Update" Class Buttons - Event Handling

        /// <summary>
        /// Any device that is not reported as the 550 model is treated as the 520 model.
        /// </summary>
        private void StartFirmwareUpdater()
        {
            Constants.NBM.teNBM DevType;
            if (CSharedObjects.ConnectedDeviceIs550)
            {
                DevType = Constants.NBM.teNBM.JALVANOR550;
            }
            else
            {
                DevType = Constants.NBM.teNBM.JALVANOR520;
            }
            StartFirmwareUpdater(true, CSharedObjects.ConnectedDeviceFWUpdaterVersion, DevType);
        }

        private void StartFirmwareUpdater(bool FWRunning, Version FWUpdaterVersion, Constants.NBM.teNBM DevType)
        {
            Wizard.ShowWizard(CDictionary.GetDictionaryEntry("WizardFirmwareUpdateCaption"), new WSFWUpdateInitialWords(), new object[] { FWRunning, FWUpdaterVersion, DevType });
        }

        private void buttonItemFWUpdate_Click(object sender, EventArgs e)
        {
            // Firmware 1.0.7 is greater than 1.0.6 and takes the power-mode query; 1.0.6 or older
            // uses the battery check instead.
            Version FirmwareWithPowerControl = new Version(1, 0, 6);

            if (CSharedObjects.ConnectedDeviceFWVersion > FirmwareWithPowerControl)
            {
                CGetPowerModeCmd	PowerCmd;

                PowerCmd = new CGetPowerModeCmd();
                PowerCmd.ResponseHandler = new ResponseHandlerDelegate(HandlePowerMode);
                // The answer arrives in HandlePowerMode; the wizard starts only from there.
                CSharedObjects.CommManager.EnqueueCmd(0, PowerCmd);
            }
            else
            {
                // With a battery capacity of 24 the warning is shown and nothing starts; 25 or
                // more starts the updater.
                if (CSharedObjects.BatteryCap < 25)
                {
                    OKBox.ShowDialog(CDictionary.GetDictionaryEntry("FWUpdateBatteryLowText"), CDictionary.GetDictionaryEntry("MainFormTitle"), OKBox.teIcon.Warning);
                }
                else
                {
                    StartFirmwareUpdater();
                }
            }
        }

        private delegate void HandlePowerModeDelegate(CEnumResp Resp);
        /// <summary>
        /// Any power mode other than POWERINFO_EXT blocks the update with a warning.
        /// </summary>
        private void HandlePowerModeHelper(CEnumResp Resp)
        {
            if (Resp.eParam01 != Constants.NBM.teNBM.POWERINFO_EXT)
            {
                OKBox.ShowDialog(CDictionary.GetDictionaryEntry("FWUpdateNoPowerSupply"), CDictionary.GetDictionaryEntry("MainFormTitle"), OKBox.teIcon.Warning);
            }
            else
            {
                StartFirmwareUpdater();
            }
        }
        private void HandlePowerMode(CResponse Resp)
        {
            CEnumResp Response;

            // The response is cast to CEnumResp; a response of any other type makes the cast throw
            // before anything is queued.
            Response = (CEnumResp)Resp;
            HandlePowerModeDelegate Del = new HandlePowerModeDelegate(HandlePowerModeHelper);
            // The result is posted to the control's thread so the dialog or wizard opens there.
            BeginInvoke(Del, new object[] { Response });
        }

        private void buttonItemUnlockOptions_Click(object sender, EventArgs e)
        {
            ActivateOptionsBox.ShowDialogStatic();
        }

        private void buttonItemBmpDownload_Click(object sender, EventArgs e)
        {
            // Unlike the firmware wizard, no start parameters are passed.
            Wizard.ShowWizard(CDictionary.GetDictionaryEntry("WizardBmpDownloadCaption"), new WSBmpDownloadGetBmp(), null );
        }

        private void buttonItemNBMInternet_Click(object sender, EventArgs e)
        {
            // A failure to open the page is not shown to the user; only the exception type is
            // written to the trace output and flushed.
            try
            {
                System.Diagnostics.Process.Start("http://www.vendor-site.example");
            }
            catch (Exception exc)
            {
                System.Diagnostics.Trace.WriteLine("0094\t" + exc.GetType().ToString());
                System.Diagnostics.Trace.Flush();
            }

        }
        #endregion "Update" Buttons - Event Handling
    }
}
