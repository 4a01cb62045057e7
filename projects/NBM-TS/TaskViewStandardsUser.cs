/*
 * Shows the user standards as a task view, keeps its read and send controls in step with the
 * connection state, and exchanges the user standard with a connected device. A static list built
 * from CSharedObjects.UserStandards backs the view; it is dropped when the shared standards change
 * while the view is inactive, so that CreateUserStndsList rebuilds it. BecomeActive and the
 * connection events route into OnConnected, OnConnecting and OnDisconnected, which change the UI
 * only while the view is active. Reading enqueues a get command whose handler stores the device's
 * standard. Sending enqueues a set command whose handler ends the comm sequence and reads the
 * standard back.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using System.Diagnostics;
using System.ComponentModel;

using DevComponents.DotNetBar;

using Jalvanor.DeviceCommunication;
using Jalvanor.DeviceCommunication.NBM;
using Jalvanor.Standard.NBM;


namespace Jalvanor.NBM_TS
{
    public class TaskViewStandardsUser : TaskViewStandardsBase
    {
        /// <summary>
        /// True from BecomeActive until BecomeInactive succeeds; it gates every UI change in the
        /// connection handlers and decides whether UserStandardsChanged may discard the list.
        /// </summary>
        private bool m_fActive;

        private System.ComponentModel.IContainer components;

        public TaskViewStandardsUser()
        {
            InitializeComponent();
        }

        public override string Caption
        {
            get
            {
                return CDictionary.GetDictionaryEntry("TVUserStandardsCaption");
            }
        }

        public override eTabItemColor TabItemColor
        {
            get
            {
                return eTabItemColor.Green;
            }
        }

        /// <summary>
        /// Builds the list only once and returns at once while it exists, so a rebuild happens only
        /// after UserStandardsChanged has set it to null. If there are no shared standards, the
        /// list stays empty rather than null, and each shared standard that exists is wrapped in a
        /// new CStandardSRM.
        /// </summary>
        public static void CreateUserStndsList()
        {
            if (m_lUserStandards != null)
                return;

            m_lUserStandards = new List<CStandardSRM>(20);

            if (CSharedObjects.UserStandards == null)
                return;

            for (int i = 0, n = CSharedObjects.UserStandards.Length; i < n; i++ )
            {
                m_lUserStandards.Add(new CStandardSRM(CSharedObjects.UserStandards[i]));
            }
        }

        // the standards list
        protected override List<CStandardSRM> Standards
        {
            get
            {
                return m_lUserStandards;
            }
        }

        // User standards don't need a password
        protected override bool m_fPWEntered
        {
            get
            {
                return true;
            }
        }

        // determines whether the SendtoDevice must be disabled
        protected override void EnDisableSendToDeviceControl()
        {
            // Starts disabled and is enabled only when the device is connected, is a 550 and
            // exactly one standard is selected; with two standards selected, it stays off.
            SendToDeviceControlEnabled = false;
            if (CSharedObjects.CommManager.IsConnected
                && CSharedObjects.ConnectedDeviceIs550
                && (m_nCountSelectedStandards == 1))
            {
                SendToDeviceControlEnabled = true;
            }
        }

        #region Taskview becomes active / inactive

        public override void BecomeActive()
        {
            // Must be set before the dispatch, because the On* handlers leave the UI untouched
            // while the view is inactive; IsConnected is tested first so that a connected manager
            // is never handled as still connecting.
            m_fActive = true;
            if (CSharedObjects.CommManager.IsConnected)
                OnConnected();
            else if (CSharedObjects.CommManager.IsConnecting)
                OnConnecting();
            else
                OnDisconnected();

            base.BecomeActive();
        }

        public override bool BecomeInactive()
        {
            // The flag is cleared only when the base agrees to deactivate; if the base refuses,
            // the view stays active and keeps reacting to connection events.
            if (base.BecomeInactive() == true)
            {
                m_fActive = false;
                return true;
            }
            return false;
        }

        #endregion


        #region Register, UnRegister to events / Handle event methods

        protected override void RegisterToEvents()
        {
            base.RegisterToEvents();

            // The connected state comes from the end of the main form's initial commands, so
            // OnConnected runs only after those commands have finished.
            CSharedObjects.MainFormInitialCmdsFinished += MainForm_InitialCmdsFinished;
            CSharedObjects.CommManager.Connecting += CommManager_Connecting;
            CSharedObjects.CommManager.Disconnected += CommManager_Disconnected;
            CSharedObjects.UserStandardsChanged += UserStandardsChanged;
        }

        private void MainForm_InitialCmdsFinished(EventArgs e)
        {
            OnConnected();
        }

        private void CommManager_Connecting(CCommunicationManager sender, EventArgs e)
        {
            OnConnecting();
        }

        private void CommManager_Disconnected(CCommunicationManager sender, EventArgs e)
        {
            OnDisconnected();
        }

        private void OnConnected()
        {
            // This branch enables ReadFromDeviceControlEnabled before it may call ReadFromDevice,
            // which returns early while that flag is false. With no known device standard, the
            // label shows a placeholder and a read is queued to fill it.
            if (m_fActive && CSharedObjects.ConnectedDeviceIs550)
            {
                EnDisableSendToDeviceControl();
                ReadFromDeviceControlEnabled = true;
                LabelMsgsVisible = false;

                PanelLeftTopVisible = true;
                if (m_UserStndDevice != null)
                {
                    LabelUserStndDeviceText = m_UserStndDevice.StandardName;
                }
                else
                {
                    LabelUserStndDeviceText = "No Standard";
                    ReadFromDevice();
                }
            }
            else if (m_fActive && CSharedObjects.ConnectedDeviceIs520)
            {
                ReadFromDeviceControlEnabled = false;
                SendToDeviceControlEnabled = false;

                PanelLeftTopVisible = false;
                LabelMsgsText = CDictionary.GetDictionaryEntry("labelMsgsNoSupport");
                LabelMsgsVisible = true;
            }
        }

        private void OnConnecting()
        {
            if (m_fActive)
            {
                LabelMsgsText = CDictionary.GetDictionaryEntry("labelMsgsConnecting");
                ReadFromDeviceControlEnabled = false;
                SendToDeviceControlEnabled = false;

                PanelLeftTopVisible = false;
                LabelMsgsVisible = true;
            }
        }

        private void OnDisconnected()
        {
            // Cleared even while inactive, so that the next OnConnected reads the device again
            // instead of showing a stale standard name.
            m_UserStndDevice = null;

            if (m_fActive)
            {
                LabelMsgsText = CDictionary.GetDictionaryEntry("labelMsgsDisconnected");
                ReadFromDeviceControlEnabled = false;
                SendToDeviceControlEnabled = false;
                LabelUserStndDeviceSelected = false;

                PanelLeftTopVisible = false;
                LabelMsgsVisible = true;
            }
        }

        private void UserStandardsChanged(EventArgs e)
        {
            // While the view is active, the displayed list is kept; a null list is rebuilt by the
            // next CreateUserStndsList call.
            if (m_fActive == false)
                m_lUserStandards = null;
        }

        protected override bool PrefixUser
        {
            get
            {
                return true;
            }
        }

        #endregion

        #region Handle Responses to commands

        private void HandleGetUserStnd(CResponse Resp)
        {
            // The cast expects this handler to be attached only to CGetStandardDSCmd; on a parse
            // failure, the stored standard and the label stay unchanged.
            CStandardResp sStndDevice = (CStandardResp)Resp;

            if (sStndDevice.SuccessfullyParsed == false)
                return;

            m_UserStndDevice = new CStandardSRM(sStndDevice.Standard);
            LabelUserStndDeviceText = m_UserStndDevice.StandardName;
            LabelUserStndDeviceSelected = true;
        }

        // responses of commands SetUserStd
        private void HandleSetUserStnd(CResponse Resp)
        {
            // A nonzero error code is only traced. The comm sequence is ended either way, and the
            // device is read again so that the label shows what the device now holds.
            int nErrorCode = ((CErrorCodeResp)Resp).ErrorCode;
            if (nErrorCode != 0)
            {
                Trace.WriteLine("0147" + "\t" + nErrorCode.ToString());
                Trace.Flush();
            }
            CSharedObjects.OnCommSequenceEnded();
            ReadFromDevice();
        }

        #endregion

        #region send/read standards

        public override void ReadFromDevice()
        {
            if (ReadFromDeviceControlEnabled == false)
                return;

            CGetStandardDSCmd sGetStndDSCmd = new CGetStandardDSCmd();

            // Requests the standard at index 0 from the device.
            sGetStndDSCmd.Index = 0;
            sGetStndDSCmd.ResponseHandler = HandleGetUserStnd;
            CSharedObjects.CommManager.EnqueueCmd(ECommPrio.Low, sGetStndDSCmd);
        }

        public override void SendToDevice()
        {
            if (SendToDeviceControlEnabled == false)
                return;

            // only send commands, if the currently displayed standards is different from the standard in the device
            if ((m_CurrentStnd != null) && (m_CurrentStnd != m_UserStndDevice))
            {
                CSetUserStandardDSCmd sSetUserStndDSCmd = new CSetUserStandardDSCmd();

                sSetUserStndDSCmd.ReadTimeout = 10500;
                sSetUserStndDSCmd.Standard = new CStandard(m_CurrentStnd);
                sSetUserStndDSCmd.ResponseHandler = HandleSetUserStnd;
                // Opens a comm sequence, which HandleSetUserStnd closes with OnCommSequenceEnded
                // when the response arrives.
                CSharedObjects.OnCommSequenceStarting();
                CSharedObjects.CommManager.EnqueueCmd(ECommPrio.Low, sSetUserStndDSCmd);
            }
        }

        #endregion

        // save the standards list
        protected override void SaveStandards()
        {
            int count;
            // A null list and an empty list both count as zero and set the shared standards to
            // null; otherwise each entry is copied into a new CStandard array.
            if (m_lUserStandards == null)
                count = 0;
            else
                count = m_lUserStandards.Count;
            if (count == 0)
            {
                CSharedObjects.UserStandards = null;
            }
            else
            {
                CStandard[] stnds = new CStandard[count];
                for (int i = 0; i < count; i++)
                {
                    stnds[i] = new CStandard(m_lUserStandards[i]);
                }
                CSharedObjects.UserStandards = stnds;
            }

            // Saves whatever the shared value now holds, including null when the list is empty.
            CStandardSet.SaveUserStandards(CApplicationSettings.DirectoryStandards, CSharedObjects.UserStandards);
        }

        #region Windows Form Designer generated code

        /// <summary>
        /// Disposes the designer container only on an explicit dispose, then lets the base release
        /// its own resources.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Designer setup; layout is suspended on both the panel and the view while the properties
        /// are set, and then resumed.
        /// </summary>
        private void InitializeComponent()
        {
            this.panelWhiteBG.SuspendLayout();
            this.SuspendLayout();
            // 
            // TaskViewStandardsUser
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.Name = "TaskViewStandardsUser";
            this.panelWhiteBG.ResumeLayout(false);
            this.panelWhiteBG.PerformLayout();
            this.ResumeLayout(false);

        }

        #endregion
    }
}
