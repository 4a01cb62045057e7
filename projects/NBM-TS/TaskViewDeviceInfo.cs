/*
 * Shows the connected instrument's model, serial number, firmware and updater versions,
 * calibration dates and any installed options as a two-column grid of bordered labels, with
 * captions in panelLeft and values in panelRight. The constructor builds six fixed label pairs,
 * and on Load the captions are filled from CDictionary and handlers are attached to shared
 * communication events. Each handler goes through OnConnecting, OnConnected or OnDisconnected,
 * which act only while m_fActive is set, so BecomeActive sets the flag first and then replays the
 * current connection state. OnConnected rebuilds the option rows on every call and resizes both
 * panels to fit them, while the other two hide panelMain behind a status message.
 */
#region Using Directives

using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;

using System.Xml.Serialization;
using System.Xml.Schema;

using Jalvanor.NBM_TS;

#endregion

namespace Jalvanor.NBM_TS
{
    public partial class TaskViewDeviceInfo : TaskViewConfigBase
    {
        #region Member Variables

        //*** Control features ***
        private bool m_fActive;

        /// <summary>
        /// Six fixed rows, with indexes 0 to 5 in the same order in which AssignMultilingualTexts
        /// fills captions and OnConnected fills values.
        /// </summary>
        private LabelWithBorders[] labelNames = new LabelWithBorders[6];
        private LabelWithBorders[] labelValues = new LabelWithBorders[6];

        /// <summary>
        /// Localized caption repeated on every option row; it is filled in AssignMultilingualTexts.
        /// </summary>
        private string m_strOption = string.Empty;

        /// <summary>
        /// Option rows created per connection and sized to the device's option count; they stay
        /// null when the device reports no options and are removed at the start of each
        /// OnConnected.
        /// </summary>
        private LabelWithBorders[] labelOptions;
        private LabelWithBorders[] labelOptionNames;

        #endregion

        #region Construction

        public TaskViewDeviceInfo()
        {
            InitializeComponent();

            // Runs after InitializeComponent because the labels are added to panelLeft and
            // panelRight, which that call creates.
            InitLabelsHelper(labelNames, labelValues);    // Init label pairs: label name and label value    <02...>
        }


        /// <summary>
        /// Creates one caption/value label pair for each index of LabelNames, so LabelValues must
        /// be at least as long; captions go into panelLeft and values into panelRight.
        /// </summary>
        private void InitLabelsHelper(LabelWithBorders[] LabelNames,
                                                                                            LabelWithBorders[] LabelValues)
        {
            for (int i = 0; i < LabelNames.Length; i++)
            {
                LabelNames[i] = new LabelWithBorders();
                LabelValues[i] = new LabelWithBorders();

                // Label name control
                LabelNames[i].AutoSize = false;
                LabelNames[i].BackColor = System.Drawing.Color.White;
                LabelNames[i].BorderBottom = true;
                LabelNames[i].BorderBottomLineColor = System.Drawing.Color.Gray;
                LabelNames[i].BorderRight = true;
                LabelNames[i].BorderRightLineColor = System.Drawing.Color.Gray;
                LabelNames[i].Margin = new System.Windows.Forms.Padding(0);
                LabelNames[i].Padding = new System.Windows.Forms.Padding(10, 4, 0, 0);
                LabelNames[i].Dock = DockStyle.Top;
                LabelNames[i].AutoSize = false;

                // Label value control
                LabelValues[i].BackColor = System.Drawing.Color.LightGray;
                LabelValues[i].BorderBottom = true;
                LabelValues[i].BorderBottomLineColor = System.Drawing.Color.Gray;
                LabelValues[i].Margin = new System.Windows.Forms.Padding(0);
                LabelValues[i].Padding = new System.Windows.Forms.Padding(5, 4, 0, 0);
                LabelValues[i].Dock = DockStyle.Top;

                // Add controls to panel controls
                this.panelLeft.Controls.Add(LabelNames[i]);
                // Dock-Top controls are laid out from the highest child index down, so moving each
                // new label to index 0 places it below the ones added earlier and the rows appear
                // in array order; it also makes Controls[0] the lowest row, which OnConnected
                // relies on.
                this.panelLeft.Controls.SetChildIndex(LabelNames[i], 0);
                this.panelRight.Controls.Add(LabelValues[i]);
                this.panelRight.Controls.SetChildIndex(LabelValues[i], 0);
            }
        }

        #endregion

        #region Overrides

        public override string Caption
        {
            get
            {
                return CDictionary.GetDictionaryEntry("TVDeviceInfoCaption");
            }
        }

        public override DevComponents.DotNetBar.eTabItemColor TabItemColor
        {
            get
            {
                return DevComponents.DotNetBar.eTabItemColor.Red;
            }
        }

        /// <summary>
        /// Sets m_fActive before the state check below, since the three handlers do nothing while
        /// it is false.
        /// </summary>
        public override void BecomeActive()
        {
            m_fActive = true;

            // Disables the read, send, save and open controls while this view is active.
            ReadFromDeviceControlEnabled = false;
            SendToDeviceControlEnabled = false;
            SaveControlEnabled = false;
            OpenControlEnabled = false;

            #region < 04... > ************** Task activation management enhancements ************** < 04... >

            // Initial force call when our task view becomes active      // Note: Because of asynchronous processes, it's possible that,
            // at this point, a Dashboard command has also become active.   // for example, the connection process has been terminated,
                                                                                                     // while this task is active (another tab/task becomes active last).

            // Note: Because of the Task activation management enhancements, we do not have to simulate the connection
            //              process anymore.

            if (CSharedObjects.CommManager.IsConnecting)
                OnConnecting();
            else if (CSharedObjects.CommManager.IsConnected)
                OnConnected();
            else
                OnDisconnected();
            #endregion
        }

        /// <summary>
        /// Clearing the flag makes later communication events leave this view untouched; it returns
        /// true unconditionally.
        /// </summary>
        public override bool BecomeInactive()
        {
            m_fActive = false;
            return true;
        }

        /// <summary>
        /// Empty body; BecomeActive also disables the read-from-device control for this view.
        /// </summary>
        public override void ReadFromDevice()
        {
        }

        #endregion

        #region Private Methods

        private void AssignMultilingualTexts()
        {
            labelDevInfoReadOut.Text = CDictionary.GetDictionaryEntry(labelDevInfoReadOut.Name);

            // Index i walks the six labelNames in the order OnConnected fills labelValues; the
            // last assignment does not increment, so i stops at 5.
            int i=0;
            labelNames[i++].Text = CDictionary.GetDictionaryEntry("labelDevInfoModel");                // Model Name
            labelNames[i++].Text = CDictionary.GetDictionaryEntry("labelDevInfoSN");                      // SN
            labelNames[i++].Text = CDictionary.GetDictionaryEntry("labelDevInfoFWVersion");          // FW version

            #region < 02... >

            labelNames[i++].Text = CDictionary.GetDictionaryEntry("labelDevInfoFWUpdaterVersion");  // FW Updater version

            labelNames[i++].Text = CDictionary.GetDictionaryEntry("labelDevInfoCalDate");        // Last calibration date
            labelNames[i].Text = CDictionary.GetDictionaryEntry("labelDevInfoCalDueDate");        // Next suggested calibration date   

            // Stored rather than assigned to a label because option rows exist only after a device
            // with options connects.
            m_strOption = CDictionary.GetDictionaryEntry("labelDevInfoOption");   // Option

            #endregion
        }

        /// <summary>
        /// No handler is attached for a connected event; values are shown when
        /// MainFormInitialCmdsFinished fires, or when BecomeActive finds the manager already
        /// connected.
        /// </summary>
        private void RegisterToEvents()
        {
            CSharedObjects.MainFormInitialCmdsFinished += new MainFormInitialCmdsFinishedDelegate(MainForm_InitialCmdsFinished);
            CSharedObjects.CommManager.Disconnected += new DeviceCommunication.NBM.DisconnectedDelegate(CommManager_Disconnected);
            CSharedObjects.CommManager.Connecting += new DeviceCommunication.NBM.ConnectingDelegate(CommManager_Connecting);
        }

        private void MainForm_InitialCmdsFinished(EventArgs e)
        {
            OnConnected();
        }

        private void CommManager_Disconnected(DeviceCommunication.NBM.CCommunicationManager sender, EventArgs e)
        {
            OnDisconnected();
        }

        private void CommManager_Connecting(DeviceCommunication.NBM.CCommunicationManager sender, EventArgs e)
        {
            OnConnecting();
        }

        /// <summary>
        /// Like OnDisconnected, hides the device grid and shows the message label instead; ignored
        /// while the view is inactive.
        /// </summary>
        private void OnConnecting()
        {
            if (m_fActive)
            {
                LabelMsgsText = CDictionary.GetDictionaryEntry("labelMsgsConnecting");     // "Connecting..."
                panelMain.Visible = false;
                LabelMsgsVisible = true;
            }
        }

        /// <summary>
        /// Fills the grid from the CSharedObjects device properties, which must already hold the
        /// connected instrument's data when this runs.
        /// </summary>
        private void OnConnected()
        {
            if (m_fActive)
            {
                #region < 02... > ********** Device Options **********  < 02... >

                // Remove option labels, if an instrument is becoming connected after an already connected instrument:
                if (labelOptions != null && labelOptionNames != null)
                {
                    // Removes and disposes the previous device's option rows so that a reconnect
                    // does not stack duplicate rows below the fixed six.
                    for (int i = 0; i < labelOptions.Length; i++)
                    {
                        this.panelLeft.Controls.Remove(labelOptions[i]);
                        this.panelRight.Controls.Remove(labelOptionNames[i]);
                        labelOptions[i].Dispose();
                        labelOptionNames[i].Dispose();
                    }

                    labelOptions = null;
                    labelOptionNames = null;
                }

                int iNames=0;
                labelValues[iNames++].Text = CSharedObjects.ConnectedDeviceProductName;
                labelValues[iNames++].Text = CSharedObjects.ConnectedDeviceSerialNumber;
                labelValues[iNames++].Text = CSharedObjects.ConnectedDeviceFWVersion.ToString(3);

                labelValues[iNames++].Text = CSharedObjects.ConnectedDeviceFWUpdaterVersion.ToString(3);

                labelValues[iNames++].Text = CSharedObjects.ConnectedDeviceCalibrationDate.ToString(CApplicationSettings.DateFormat, CSharedObjects.DateTimeFormatInfo);
                labelValues[iNames].Text = CSharedObjects.ConnectedDeviceCalDueDate.ToString(CApplicationSettings.DateFormat, CSharedObjects.DateTimeFormatInfo);

                // Example: three options create three extra pairs, each with the option caption on
                // the left and one option string on the right; zero options leaves both arrays
                // null.
                if (CSharedObjects.ConnectedDeviceOptions.Length > 0)
                {
                    labelOptions = new LabelWithBorders[CSharedObjects.ConnectedDeviceOptions.Length];
                    labelOptionNames = new LabelWithBorders[CSharedObjects.ConnectedDeviceOptions.Length];

                    InitLabelsHelper(labelOptions, labelOptionNames);
                    for (int i = 0; i < labelOptions.Length; i++)
                    {
                        labelOptions[i].Text = m_strOption;                                                // Option
                        labelOptionNames[i].Text = CSharedObjects.ConnectedDeviceOptions[i];
                    }
                }

                // Controls[0] is the lowest row, so both panels end 5 pixels below it; if that
                // row's Bottom is 150, both panels become 155 high. The constructor's six rows
                // keep Controls from being empty.
                int v = panelLeft.Controls[0].Bottom + 5;
                panelLeft.Height = v;
                panelRight.Height = v;

                #endregion

                LabelMsgsVisible = false;
                panelMain.Visible = true;
            }
        }


        private void OnDisconnected()
        {
            if (m_fActive)
            {
                LabelMsgsText = CDictionary.GetDictionaryEntry("labelMsgsDisconnected");
                panelMain.Visible = false;
                LabelMsgsVisible = true;
            }
        }

        #endregion

        #region Events

        /// <summary>
        /// Assigns texts before registering handlers, so m_strOption is set before OnConnected
        /// copies it into option rows.
        /// </summary>
        private void TaskViewDeviceInfo_Load(object sender, EventArgs e)
        {
            AssignMultilingualTexts();      // Assign texts in dictionary to controls
            RegisterToEvents();                       // Register to all events that are releveant for this task

            // The minimum width is twice panelLeft's 253 pixels, which is 506, so panelMain shows
            // a horizontal scroll bar when it is narrower; a height of 0 sets no vertical minimum.
            panelMain.AutoScrollMinSize = new System.Drawing.Size((2 * panelLeft.Width), 0);    // Set scroll area
        }


        #endregion
    }
}
