/*
 * Shows the connected probe's details as rows of bordered labels, with names in a left panel and
 * values in a right panel, and shows its correction factors on request. When the view is
 * activated, or a connection event arrives while it is active, it queues one probe-data command.
 * The command's response handler stores the parsed response and fills the value rows, hiding the
 * channel-B frequency rows unless the response reports a dual-channel connection. A disconnect
 * flag, cleared when the command is queued, keeps the request from being resent while the same
 * probe stays connected. Clicking the correction-factors button appends extra rows sized to the
 * calibration frequency count, and a disconnect removes them again.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;

using Jalvanor.Constants.NBM;

using Jalvanor.DeviceCommunication;
using Jalvanor.DeviceCommunication.NBM;


using DevComponents.DotNetBar;

namespace Jalvanor.NBM_TS
{
    public class TaskViewProbeInfo : TaskViewConfigBase
    {
        /// <summary>
        /// True between BecomeActive and BecomeInactive. While it is false, connection handlers
        /// leave the message label and main panel alone and OnConnected queues nothing;
        /// BecomeActive re-evaluates the connection state instead.
        /// </summary>
        bool m_fActive;
        
        /// <summary>
        /// Starts true so the first activation while connected queues a probe-data request.
        /// OnConnected clears it after queuing, and OnDisconnected sets it again.
        /// </summary>
        private bool m_fHaveBeenDisconnected = true;
        /// <summary>
        /// Eleven rows, matching the eleven entries AssignMultilingualTexts and FillProbeInfoValues
        /// write by running index; the three must stay in the same order.
        /// </summary>
        LabelWithBorders[] labelNames = new LabelWithBorders[11];
        LabelWithBorders[] labelValues = new LabelWithBorders[11];
        /// <summary>
        /// Serial number captured when the last request was queued; BecomeActive compares it to
        /// detect a different probe.
        /// </summary>
        string m_strLastProbeSN = string.Empty;

        /// <summary>
        /// Row index of the lower channel-B frequency limit, with the upper limit in the next row.
        /// AssignMultilingualTexts sets it to 7, after the seven rows before it.
        /// </summary>
        int m_nIdxFreqLimitsB;

        /// <summary>
        /// Null until correction factors are shown; both arrays have the same length and index i of
        /// each forms one row.
        /// </summary>
        LabelWithBorders[] labelCorrFactorsNames;
        LabelWithBorders[] labelCorrFactorsValues;
        
        CGetProbeDataCmd m_GetProbeDataCmd;
        /// <summary>
        /// Last probe-data response; it stays null until the first response arrives.
        /// </summary>
        CProbeDataResp m_ProbeDataResp;

        private System.ComponentModel.IContainer components = null;
        private System.Windows.Forms.Panel panelMain;
        private LabelWithBorders labelProbeInfoReadOut;
        private System.Windows.Forms.Panel panelRight;
        private System.Windows.Forms.Panel panelLeft;
        private DevComponents.DotNetBar.ButtonX buttonProbeInfoCorrFactors;

        public TaskViewProbeInfo()
        {
            InitializeComponent();

            // Create all commands that are sent regularly ...
                        
            m_GetProbeDataCmd = new CGetProbeDataCmd();
            // The handler is attached before any enqueue, so every response to this command object
            // lands in HandleGetProbeDataCmd.
            m_GetProbeDataCmd.ResponseHandler = HandleGetProbeDataCmd;

            AppendLabels(labelNames, labelValues);
        }

        /// <summary>
        /// Creates one name/value label pair per array slot and inserts the pairs into the panels.
        /// Docked controls are laid out from the end of the Controls collection, so adding in
        /// reverse puts index 0 at the top. Re-adding the old children afterwards keeps earlier
        /// docked rows above the new ones, so a second call appends rows below the first.
        /// </summary>
        private void AppendLabels(LabelWithBorders[] _labelNames, LabelWithBorders[] _labelValues)
        {
            Control[] tempLeftControls, tempRightControls;

            for (int i = 0; i < _labelNames.Length; i++)
            {
                _labelNames[i] = new LabelWithBorders();
                _labelValues[i] = new LabelWithBorders();

                _labelNames[i].AutoSize = false;
                _labelNames[i].BackColor = System.Drawing.Color.White;
                _labelNames[i].BorderBottom = true;
                _labelNames[i].BorderBottomLineColor = System.Drawing.Color.Gray;
                _labelNames[i].BorderRight = true;
                _labelNames[i].BorderRightLineColor = System.Drawing.Color.Gray;
                _labelNames[i].Margin = new System.Windows.Forms.Padding(0);
                _labelNames[i].Padding = new System.Windows.Forms.Padding(10, 4, 0, 0);
                _labelNames[i].Dock = System.Windows.Forms.DockStyle.Top;
                _labelNames[i].AutoSize = false;

                _labelValues[i].BackColor = System.Drawing.Color.LightGray;
                _labelValues[i].BorderBottom = true;
                _labelValues[i].BorderBottomLineColor = System.Drawing.Color.Gray;
                _labelValues[i].Margin = new System.Windows.Forms.Padding(0);
                _labelValues[i].Padding = new System.Windows.Forms.Padding(5, 4, 0, 0);
                _labelValues[i].Dock = System.Windows.Forms.DockStyle.Top;
            }

            // Existing children, including the button and any earlier rows, are saved before Clear
            // so that they can be re-added after the new labels.
            tempLeftControls = new Control[panelLeft.Controls.Count];
            panelLeft.Controls.CopyTo(tempLeftControls, 0);
            tempRightControls = new Control[panelRight.Controls.Count];
            panelRight.Controls.CopyTo(tempRightControls, 0);

            panelLeft.Controls.Clear();
            panelRight.Controls.Clear();

            for (int i = _labelNames.Length - 1; i >= 0; i--)
            {
                panelLeft.Controls.Add(_labelNames[i]);
                panelRight.Controls.Add(_labelValues[i]);
            }

            panelLeft.Controls.AddRange(tempLeftControls);
            panelRight.Controls.AddRange(tempRightControls);
        }

        #region ITabPage Members

        public override string Caption
        {
            get
            {
                return CDictionary.GetDictionaryEntry("TVProbeInfoCaption");
            }
        }

        public override eTabItemColor TabItemColor
        {

            get
            {
                return eTabItemColor.Purple;
            }
        }

        #endregion

        #region ITaskView Members

        public override void BecomeActive()
        {
            m_fActive = true;
            // The view only displays probe data, so the read, send, save and open controls are
            // disabled for it.
            ReadFromDeviceControlEnabled = false;
            SendToDeviceControlEnabled = false;
            SaveControlEnabled = false;
            OpenControlEnabled = false;

            // These methods handle all states of CommManager - that is, a new connection 
            // to a Probe or an active connection. OnMainFormInitialCmdsFinished doesn't get
            // raised when connected to a Probe receiving CMD and data from it, anymore.
            if (CSharedObjects.CommManager.IsConnecting)
            {
                OnConnecting();
            }
            else if (CSharedObjects.CommManager.IsConnected)
            {
                // If data was already requested and the connected serial now differs, forcing the
                // disconnected state sets the flag again and removes stale correction-factor rows,
                // so OnConnected requests data for the new probe. With the same serial,
                // OnConnected only refocuses the panel.
                if (m_fHaveBeenDisconnected == false)
                {
                    if (m_strLastProbeSN != CSharedObjects.ConnectedProbeSerialNumber)
                    {
                        OnDisconnected();
                    }
                }
                OnConnected();
            }
            else
            {
                OnDisconnected();
            }
        }

        public override bool BecomeInactive()
        {
            // Leaving the view is never refused.
            m_fActive = false;
            return true;
        }

        public override void ReadFromDevice()
        {
        }

#endregion

        #region Helper functions

        #region AssignMultilingualTexts

        /// <summary>
        /// The order of entries here defines the row order that FillProbeInfoValues fills by the
        /// same running index.
        /// </summary>
        private void AssignMultilingualTexts()
        {
            labelProbeInfoReadOut.Text = CDictionary.GetDictionaryEntry(labelProbeInfoReadOut.Name);

            int i = 0;
            labelNames[i++].Text = CDictionary.GetDictionaryEntry("labelProbeInfoModel");
            labelNames[i++].Text = CDictionary.GetDictionaryEntry("labelProbeInfoSN");
            labelNames[i++].Text = CDictionary.GetDictionaryEntry("labelProbeInfoCalDate");
            labelNames[i++].Text = CDictionary.GetDictionaryEntry("labelProbeInfoCalDueDate");
            labelNames[i++].Text = CDictionary.GetDictionaryEntry("labelProbeInfoFieldType");
            labelNames[i++].Text = CDictionary.GetDictionaryEntry("labelProbeInfoLowerFreqLimitA");
            labelNames[i++].Text = CDictionary.GetDictionaryEntry("labelProbeInfoUpperFreqLimitA");
            m_nIdxFreqLimitsB = i;
            labelNames[i++].Text = CDictionary.GetDictionaryEntry("labelProbeInfoLowerFreqLimitB");
            labelNames[i++].Text = CDictionary.GetDictionaryEntry("labelProbeInfoUpperFreqLimitB");
            labelNames[i++].Text = CDictionary.GetDictionaryEntry("labelProbeInfoShaping");
            // No increment on the last entry, so i stops at 10, the last of the eleven slots.
            labelNames[i].Text = CDictionary.GetDictionaryEntry("labelProbeInfoStandard");

            buttonProbeInfoCorrFactors.Text = CDictionary.GetDictionaryEntry(buttonProbeInfoCorrFactors.Name);
        }
		
		#endregion

        #region connecting, connected, ... processing functions
        
        /// <summary>
        /// Called from the Load handler, so events start arriving only after the labels have their
        /// texts and the channel-B index is set.
        /// </summary>
        private void RegisterToEvents()
        {
            CSharedObjects.MainFormInitialCmdsFinished += 
                MainForm_InitialCmdsFinished;
            CSharedObjects.CommManager.Disconnected +=
                CommManager_Disconnected;
            CSharedObjects.CommManager.Connecting +=
                CommManager_Connecting;
        }

        private void MainForm_InitialCmdsFinished(EventArgs e)
        {
            OnConnected();
        }

        private void CommManager_Disconnected(CCommunicationManager sender, EventArgs e)
        {
            OnDisconnected();
        }

        private void CommManager_Connecting(CCommunicationManager sender, EventArgs e)
        {
            OnConnecting();
        }

        /// <summary>
        /// While the view is inactive nothing changes; BecomeActive checks IsConnecting itself on
        /// the next activation.
        /// </summary>
        private void OnConnecting()
        {
            if (m_fActive)
            {
                LabelMsgsText = CDictionary.GetDictionaryEntry("labelMsgsConnecting");
                panelMain.Visible = false;
                LabelMsgsVisible = true;
            }
        }

        /// <summary>
        /// Runs from the response handler and fills the value rows from shared probe state. It
        /// sizes both panels so the button sits just below the last visible row, then swaps the
        /// message label for the main panel.
        /// </summary>
        private void FillProbeInfoValues()
        {
            bool fNoProbeConnected;
            bool fDualChannelProbe;
            
            LabelWithBorders lblName;
            LabelWithBorders lblValue;

            int nUsedHeight;
            
            // A product name of "---" is treated as no probe connected.
            fNoProbeConnected = (CSharedObjects.ConnectedProbeProductName == "---");

            // Only a successfully parsed response with connection type CONN_NBASE32 counts as
            // dual-channel here.
            fDualChannelProbe = (m_ProbeDataResp.SuccessfullyParsed && 
                    (m_ProbeDataResp.ConnectionType == teNBM.CONN_NBASE32));
            
            // Show/Hide lables for channel B's frequency limits
            lblName = labelNames[m_nIdxFreqLimitsB];
            lblValue = labelValues[m_nIdxFreqLimitsB];
            // The chained assignment gives the same visibility to both channel-B rows in both
            // panels.
            labelNames[m_nIdxFreqLimitsB + 1].Visible =
                labelValues[m_nIdxFreqLimitsB + 1].Visible = lblValue.Visible =
                lblName.Visible = fDualChannelProbe;

            // Without a probe every value is blanked and the correction-factors button is hidden,
            // though the name rows stay.
            if (fNoProbeConnected)
            {
                for (int i = 0; i < labelValues.Length; i++)
                {
                    labelValues[i].Text = String.Empty;
                }
                buttonProbeInfoCorrFactors.Visible = false;
            }
            else
            {
                int j = 0;
                labelValues[j++].Text = CSharedObjects.ConnectedProbeProductName;
                labelValues[j++].Text = CSharedObjects.ConnectedProbeSerialNumber;
                labelValues[j++].Text = CSharedObjects.ConnectedProbeCalibrationDate.ToString(
                    CApplicationSettings.DateFormat, CSharedObjects.DateTimeFormatInfo);
                labelValues[j++].Text = CSharedObjects.ConnectedProbeCalDueDate.ToString(
                    CApplicationSettings.DateFormat, CSharedObjects.DateTimeFormatInfo);
                labelValues[j++].Text = CDictionary.GetDictionaryEntry(
                    CSharedObjects.GetEHPResultTyp(CSharedObjects.ConnectedProbeFieldType).ToString());
                labelValues[j++].Text = CSharedObjects.FreqToVariableTriadString(
                    CSharedObjects.ConnectedProbeLowerFreqLimitA);
                labelValues[j++].Text = CSharedObjects.FreqToVariableTriadString(
                    CSharedObjects.ConnectedProbeUpperFreqLimitA);
                labelValues[j++].Text = CSharedObjects.FreqToVariableTriadString(
                    CSharedObjects.ConnectedProbeLowerFreqLimitB);
                labelValues[j++].Text = CSharedObjects.FreqToVariableTriadString(
                    CSharedObjects.ConnectedProbeUpperFreqLimitB);
                labelValues[j++].Text = CSharedObjects.ConnectedProbeShaped.ToString();
                labelValues[j].Text = CSharedObjects.ConnectedProbeStandardName;

                buttonProbeInfoCorrFactors.Visible = true;
            }

            if (fDualChannelProbe)
            {
                // Hidden docked labels take no space, so a single-channel probe uses two rows
                // fewer. With a row height of 20: dual gives 11 × 20 = 220, the button is placed
                // at y 225, and the panels get 220 + 23 + 5 = 248. Single gives 9 × 20 = 180 and
                // panels of 208.
                nUsedHeight = labelNames[0].Height * labelNames.Length;
            }
            else
            {
                nUsedHeight = labelNames[0].Height * (labelNames.Length - 2);
            }

            buttonProbeInfoCorrFactors.Location = new System.Drawing.Point(0, nUsedHeight + 5);
            nUsedHeight += buttonProbeInfoCorrFactors.Height + 5;

            panelLeft.Height = nUsedHeight;
            panelRight.Height = nUsedHeight;

            LabelMsgsVisible = false;
            panelMain.Visible = true;
        }

        /// <summary>
        /// A request is queued only when the view is active and none has been queued since the last
        /// disconnect; the serial is recorded at the same moment for BecomeActive's comparison.
        /// </summary>
        private void OnConnected()
        {
            if (m_fActive && m_fHaveBeenDisconnected)
            {
                m_fHaveBeenDisconnected = false;
                m_strLastProbeSN = CSharedObjects.ConnectedProbeSerialNumber;
                CSharedObjects.CommManager.EnqueueCmd(0, 
                    m_GetProbeDataCmd);
            }

            // Make MainPanel the focussed control, so that all mouse scroll wheel 
            // messages get handled by MainPanel
            panelMain.Focus();
        }

        private void OnDisconnected()
        {
            // Set even while inactive, so the next activation with a connection sends a fresh
            // request.
            m_fHaveBeenDisconnected = true;

            if (m_fActive)
            {
                LabelMsgsText = CDictionary.GetDictionaryEntry("labelMsgsDisconnected");
                panelMain.Visible = false;
                LabelMsgsVisible = true;
            }

            // The button is shown again and the correction-factor rows are removed, so the next
            // probe starts from the plain eleven-row layout.
            buttonProbeInfoCorrFactors.Visible = true;
            if (labelCorrFactorsNames != null)
            {
                for (int i = 0; i < labelCorrFactorsNames.Length; i++)
                {
                    panelLeft.Controls.Remove(labelCorrFactorsNames[i]);
                    panelRight.Controls.Remove(labelCorrFactorsValues[i]);
                }
                labelCorrFactorsNames = null;
                labelCorrFactorsValues = null;
            }
        }

        #endregion

        #endregion

        #region Event Handlers

        private void TaskViewProbeInfo_Load(object sender, EventArgs e)
        {
            // This must run before any response is handled, because it sets m_nIdxFreqLimitsB,
            // which FillProbeInfoValues reads.
            AssignMultilingualTexts();
            RegisterToEvents();

            // A minimum scroll width of twice the left panel lets the main panel scroll
            // horizontally once it is narrower than that.
            panelMain.AutoScrollMinSize = new System.Drawing.Size(2 * panelLeft.Width, 0);
        }

        /// <summary>
        /// Writes k0 and kAvg into rows j and j+1, then one row per calibration frequency. Because
        /// j is a copy, the increments stay local: with j = 0 and three frequencies, the rows used
        /// are 0, 1, 2, 3 and 4. CorrectionFactors is indexed alongside CalibrationFreqs.
        /// </summary>
        private void FillCorrFactorsHelper(CProbeDataResp.CProbePart probePart, string strPrefix, int j)
        {
            labelCorrFactorsNames[j].Text = String.Format("{0}k0", strPrefix);
            labelCorrFactorsValues[j++].Text = probePart.k0.ToString("0.000000", 
                CSharedObjects.NumberFormatInfo);

            labelCorrFactorsNames[j].Text = String.Format("{0}kAvg", strPrefix);
            labelCorrFactorsValues[j++].Text = probePart.kAvg.ToString("0.000000", 
                CSharedObjects.NumberFormatInfo);

            for (int i = 0; i < probePart.CalibrationFreqs.Length; i++)
            {
                labelCorrFactorsNames[i + j].Text =
                    String.Format("{0}k(@ {1})", strPrefix, 
                        CSharedObjects.FreqToVariableTriadString(probePart.CalibrationFreqs[i]));
                labelCorrFactorsValues[i + j].Text = 
                    probePart.CorrectionFactors[i].ToString("0.000000", 
                        CSharedObjects.NumberFormatInfo);
            }
        }

        private void FillCorrFactors()
        {
            // Don't do anything if the response somehow hasn't been parsed successfully
            if (!m_ProbeDataResp.SuccessfullyParsed)
            {
                return;
            }

            CProbeDataResp.CProbePart probePartA;
            CProbeDataResp.CProbePart probePartB;
            String strPrefix = string.Empty;

            // Both the extended single-channel type and CONN_NBASE32 give two blocks with "A: "
            // and "B: " prefixes here, unlike the CONN_NBASE32-only test in FillProbeInfoValues.
            bool fForDualChannelProbe = (
                (m_ProbeDataResp.ConnectionType == teNBM.teSingleChannelExtendedMeasProbe) ||
                (m_ProbeDataResp.ConnectionType == teNBM.CONN_NBASE32));

            // Hide the CorrFacors button in any case
            buttonProbeInfoCorrFactors.Visible = false;

            probePartA = m_ProbeDataResp.ProbePartA;
            probePartB = m_ProbeDataResp.ProbePartB;

            if (fForDualChannelProbe)
            {
                strPrefix = "A: ";
            }

            // Evaluate the needed height taking two for each probe part into 
            // account - containing 'kAvg' and 'k0'
            int cntLabels = probePartA.CalibrationFreqs.Length + 2;
            if (fForDualChannelProbe)
            {
                cntLabels += probePartB.CalibrationFreqs.Length + 2;
            }
            labelCorrFactorsNames = new LabelWithBorders[cntLabels];
            labelCorrFactorsValues = new LabelWithBorders[cntLabels];

            // The new rows stack below the eleven info rows because AppendLabels keeps the
            // existing children above them.
            AppendLabels(labelCorrFactorsNames, labelCorrFactorsValues);

            // The bottom of the last new name label, plus a 5-pixel margin, becomes the height of
            // both panels so every row is visible.
            int nUsedHeight = labelCorrFactorsNames[labelCorrFactorsNames.Length - 1].Bottom + 5;
            panelLeft.Height = nUsedHeight;
            panelRight.Height = nUsedHeight;

            FillCorrFactorsHelper(probePartA, strPrefix, 0);
            if (fForDualChannelProbe)
            {
                strPrefix = "B: ";
                // Part B starts right after part A's rows: with four frequencies on A, B begins at
                // row 2 + 4 = 6.
                FillCorrFactorsHelper(probePartB, strPrefix, (2 + probePartA.CalibrationFreqs.Length));
            }
        }

        #endregion

        #region CMD Response Handler

        void HandleGetProbeDataCmd(CResponse Resp)
        {
            // The cast throws if the response is not a CProbeDataResp. Values are filled even
            // while the view is inactive.
            m_ProbeDataResp = (CProbeDataResp)Resp;
            FillProbeInfoValues();
        }

        #endregion

        private void buttonProbeInfoCorFactors_Click(object sender, EventArgs e)
        {
            FillCorrFactors();
        }

        /// <summary>
        /// Standard designer disposal of the components container, then the base class.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Component Designer generated code

        /// <summary>
        /// Designer layout: panelMain fills the base class's panelWhiteBG, the two column panels
        /// sit below the heading label at y 30, and the button starts in panelLeft.
        /// </summary>
        private void InitializeComponent()
        {
            this.panelMain = new System.Windows.Forms.Panel();
            this.panelRight = new System.Windows.Forms.Panel();
            this.panelLeft = new System.Windows.Forms.Panel();
            this.buttonProbeInfoCorrFactors = new DevComponents.DotNetBar.ButtonX();
            this.labelProbeInfoReadOut = new LabelWithBorders();
            this.panelWhiteBG.SuspendLayout();
            this.panelMain.SuspendLayout();
            this.panelLeft.SuspendLayout();
            this.SuspendLayout();
            // 
            // panelWhiteBG
            // 
            this.panelWhiteBG.Controls.Add(this.panelMain);
            this.panelWhiteBG.Controls.SetChildIndex(this.panelMain, 0);
            // 
            // panelMain
            // 
            this.panelMain.AutoScroll = true;
            this.panelMain.BackColor = System.Drawing.Color.White;
            this.panelMain.Controls.Add(this.panelRight);
            this.panelMain.Controls.Add(this.panelLeft);
            this.panelMain.Controls.Add(this.labelProbeInfoReadOut);
            this.panelMain.Dock = System.Windows.Forms.DockStyle.Fill;
            this.panelMain.Location = new System.Drawing.Point(0, 23);
            this.panelMain.Name = "panelMain";
            this.panelMain.Size = new System.Drawing.Size(770, 457);
            this.panelMain.TabIndex = 1;
            // 
            // panelRight
            // 
            this.panelRight.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.panelRight.Location = new System.Drawing.Point(253, 30);
            this.panelRight.Margin = new System.Windows.Forms.Padding(0);
            this.panelRight.Name = "panelRight";
            this.panelRight.Size = new System.Drawing.Size(517, 170);
            this.panelRight.TabIndex = 2;
            // 
            // panelLeft
            // 
            this.panelLeft.Controls.Add(this.buttonProbeInfoCorrFactors);
            this.panelLeft.Location = new System.Drawing.Point(0, 30);
            this.panelLeft.Margin = new System.Windows.Forms.Padding(0);
            this.panelLeft.Name = "panelLeft";
            this.panelLeft.Size = new System.Drawing.Size(253, 170);
            this.panelLeft.TabIndex = 1;
            // 
            // buttonProbeInfoCorrFactors
            // 
            this.buttonProbeInfoCorrFactors.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton;
            this.buttonProbeInfoCorrFactors.ColorScheme.DockSiteBackColorGradientAngle = 0;
            this.buttonProbeInfoCorrFactors.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground;
            this.buttonProbeInfoCorrFactors.Location = new System.Drawing.Point(29, 131);
            this.buttonProbeInfoCorrFactors.Name = "buttonProbeInfoCorrFactors";
            this.buttonProbeInfoCorrFactors.Size = new System.Drawing.Size(130, 23);
            this.buttonProbeInfoCorrFactors.TabIndex = 3;
            this.buttonProbeInfoCorrFactors.Text = "buttonProbeInfoCorrFactors";
            this.buttonProbeInfoCorrFactors.Click += new System.EventHandler(this.buttonProbeInfoCorFactors_Click);
            // 
            // labelProbeInfoReadOut
            // 
            this.labelProbeInfoReadOut.BorderBottom = true;
            this.labelProbeInfoReadOut.BorderBottomLineColor = System.Drawing.Color.Gray;
            this.labelProbeInfoReadOut.BorderRight = false;
            this.labelProbeInfoReadOut.BorderRightLineColor = System.Drawing.Color.White;
            this.labelProbeInfoReadOut.Dock = System.Windows.Forms.DockStyle.Top;
            this.labelProbeInfoReadOut.Location = new System.Drawing.Point(0, 0);
            this.labelProbeInfoReadOut.Margin = new System.Windows.Forms.Padding(0);
            this.labelProbeInfoReadOut.Name = "labelProbeInfoReadOut";
            this.labelProbeInfoReadOut.Padding = new System.Windows.Forms.Padding(10, 10, 0, 0);
            this.labelProbeInfoReadOut.Size = new System.Drawing.Size(770, 30);
            this.labelProbeInfoReadOut.TabIndex = 0;
            this.labelProbeInfoReadOut.Text = "labelProbeInfoReadOut";
            // 
            // TaskViewProbeInfo
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.Name = "TaskViewProbeInfo";
            this.Load += new System.EventHandler(this.TaskViewProbeInfo_Load);
            this.panelWhiteBG.ResumeLayout(false);
            this.panelWhiteBG.PerformLayout();
            this.panelMain.ResumeLayout(false);
            this.panelLeft.ResumeLayout(false);
            this.ResumeLayout(false);
        }

        #endregion
    }
}
