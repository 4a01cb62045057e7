/*
 * Provides the tab that lists, saves and sends safety standards, backed by the static list
 * m_lSafetyStandards, which CreateSafetyStndsList fills once from CSharedObjects.SafetyStandards.
 * SaveStandards writes the list back to that shared array and to the standards file. Sending is a
 * chain of asynchronous commands: a delete-all command goes first, and each successful response
 * enqueues the next add-standard command until the list runs out or a nonzero error code ends the
 * sequence. Activation and connection events decide whether the send control is enabled.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Drawing;
using System.Windows.Forms;
using Jalvanor.DeviceCommunication;
using Jalvanor.DeviceCommunication.NBM;
using Jalvanor.Standard;
using Jalvanor.Standard.NBM;

namespace Jalvanor.NBM_TS
{
    public class TaskViewStandardsSafety : TaskViewStandardsBase
    {
        #region Member variables

        /// <summary>
        /// Guards OnConnected and OnDisconnected so that connection events arriving while this view
        /// is inactive leave the send control untouched.
        /// </summary>
        private bool m_fActive;
        /// <summary>
        /// One command object is reused for every standard; SendNextStandard replaces its Standard
        /// before each enqueue, and its handler is bound once in the constructor.
        /// </summary>
        private CAddStandardDSCmd m_AddStndCmd;
        /// <summary>
        /// Position of the standard most recently sent; HandleDeleteAllStnds resets it to -1 so the
        /// first increment selects index 0.
        /// </summary>
        private int m_nSendStndIndex;
        private System.ComponentModel.IContainer components;

        #endregion


        #region Construction and initialization

        public TaskViewStandardsSafety() : base()
        {
            // This call is required by the Windows Form Designer.
            InitializeComponent();

            PanelLeftTopVisible = false;

            m_AddStndCmd = new CAddStandardDSCmd();
            m_AddStndCmd.ReadTimeout = 10500;
            m_AddStndCmd.ResponseHandler = HandleAddStnd;
        }
        #endregion
                
        
        #region Public functions and properties

        public override string Caption
        {
            get { return CDictionary.GetDictionaryEntry("TVSafetyStandardsCaption"); }
        }


        public override DevComponents.DotNetBar.eTabItemColor TabItemColor
        {
            get { return DevComponents.DotNetBar.eTabItemColor.Green; }
        }


        /// <summary>
        /// Runs only once, because an existing list causes an early return. The list is created
        /// before the shared array is checked, so Standards is non-null afterwards even when no
        /// standards are loaded. A shared array of 3 entries yields 3 CStandardSRM copies; the
        /// capacity of 20 is not a limit.
        /// </summary>
        public static void CreateSafetyStndsList()
        {
            if (m_lSafetyStandards != null)
            {
                return;
            }

            m_lSafetyStandards = new List<CStandardSRM>(20);

            if (CSharedObjects.SafetyStandards == null)
            {
                return;
            }

            int nCount = CSharedObjects.SafetyStandards.Length;
            for (int i = 0; i < nCount; i++)
            {
                m_lSafetyStandards.Add(new CStandardSRM(CSharedObjects.SafetyStandards[i]));
            }
        }


        #endregion
        #region Overridden properties

        protected override List<CStandardSRM> Standards
        {
            get
            {
                return m_lSafetyStandards;
            }
        }


        /// <summary>
        /// True only when the stored MD5 exists, has the same length as m_md5 and matches it byte
        /// for byte; any difference returns false at the first mismatch.
        /// </summary>
        protected override bool m_fPWEntered
        {
            get
            {
                if (CSharedObjects.SafetyStandardsMD5 == null)
                {
                    return false;
                }
                if (CSharedObjects.SafetyStandardsMD5.Length != m_md5.Length)
                {
                    return false;
                }
                for (int i = 0; i < m_md5.Length; i++)
                {
                    if (m_md5[i] != CSharedObjects.SafetyStandardsMD5[i])
                   {
                        return false;
                    }
                }
                return true;
            }
        }


        #endregion
        #region Enabling/disabling function access

        /// <summary>
        /// Brings the send control in line with the current connection state before base
        /// activation. While a connection attempt is in progress, the control is left as it is
        /// until the initial-commands or disconnect event arrives.
        /// </summary>
        public override void BecomeActive()
        {
            m_fActive = true;

            // Disabled for safety standards
            ReadFromDeviceControlEnabled = false;

            // If already connected ...
            if (CSharedObjects.CommManager.IsConnected)
            {
                OnConnected();
            }
            // If not already trying to connect ...
            else if (!CSharedObjects.CommManager.IsConnecting)
            {
                OnDisconnected();
            }

            base.BecomeActive();
        }


        /// <summary>
        /// The active flag is cleared only when the base view agrees to deactivate, so a refused
        /// deactivation keeps the event handlers effective.
        /// </summary>
        public override bool BecomeInactive()
        {
            if (base.BecomeInactive())
            {
                m_fActive = false;
                return true;
            }
            return false;
        }


        #endregion
        #region Connect/disconnect event handling

        protected override void RegisterToEvents()
        {
            base.RegisterToEvents();

            // The send control is re-enabled when the main form reports that its initial commands
            // have finished, not at the moment of connection.
            CSharedObjects.MainFormInitialCmdsFinished += MainForm_InitialCmdsFinished;
            CSharedObjects.CommManager.Disconnected += CommManager_Disconnected;
        }


        private void MainForm_InitialCmdsFinished(EventArgs e)
        {
            OnConnected();
        }


        private void CommManager_Disconnected(CCommunicationManager sender, EventArgs e)
        {
            OnDisconnected();
        }


        private void OnConnected()
        {
            // "Send to device" for safety standards is only enabled when in NBM-550 mode ...
            if (m_fActive)
            {
                // Enabled only for the 550 device; any other connected device disables sending.
                SendToDeviceControlEnabled = CSharedObjects.ConnectedDeviceIs550;
            }
        }


        private void OnDisconnected()
        {
            if (m_fActive)
            {
                SendToDeviceControlEnabled = false;
            }
        }


        #endregion


        protected override bool PrefixUser
        {
            get
            {
                return false;
            }
        }


        #region "Send to device" and responsible handlers

        /// <summary>
        /// Returns silently when sending is disabled. OnCommSequenceStarting is paired with exactly
        /// one OnCommSequenceEnded, which is called either by SendNextStandard when the list is
        /// done or by an error handler.
        /// </summary>
        public override void SendToDevice()
        {
            if (!SendToDeviceControlEnabled)
            {
                return;
            }
            CSharedObjects.OnCommSequenceStarting();
            CDeleteAllStandardsCmd Cmd = new CDeleteAllStandardsCmd();
            Cmd.ReadTimeout = 10500;
            Cmd.ResponseHandler = HandleDeleteAllStnds;
            CSharedObjects.CommManager.EnqueueCmd(0, Cmd);
        }


        private void SendNextStandard()
        {
            // Increment, then compare. With 2 standards, the index goes -1→0 (send), 0→1 (send),
            // then 1→2 and the sequence ends. With an empty list, the first step goes -1→0, which
            // fails the comparison at once, so the device is left with no standards after the
            // delete.
            m_nSendStndIndex++;
            if (m_nSendStndIndex < m_lSafetyStandards.Count)
            {
                // Each entry is wrapped in a new CStandard before it is assigned to the shared
                // command.
                m_AddStndCmd.Standard = new CStandard(m_lSafetyStandards[m_nSendStndIndex]);
                CSharedObjects.CommManager.EnqueueCmd(0, m_AddStndCmd);
            }
            else
            {
                // The completion message appears only after the last add response has reported
                // success.
                CSharedObjects.OnCommSequenceEnded();
                //**************************************************************
                // Display "Ready sending"
                OKBox.ShowDialog(CDictionary.GetDictionaryEntry("SafetyStndsSentText"), 
                    CDictionary.GetDictionaryEntry("MainFormTitle"), OKBox.teIcon.Warning);
                //**************************************************************
            }
        }


        private void HandleDeleteAllStnds(CResponse Resp)
        {
            // The cast assumes the response is a CErrorCodeResp. A nonzero code writes a trace
            // line tagged "0148", ends the sequence and shows an error, and no standards are
            // added.
            int nErrorCode = ((CErrorCodeResp)Resp).ErrorCode;
            if (nErrorCode != 0)
            {
                Trace.WriteLine("0148" + "\t" + nErrorCode);
                Trace.Flush();
                CSharedObjects.OnCommSequenceEnded();
                OKBox.ShowDialog(CDictionary.GetDictionaryEntry("SafetyStndsDeleteAllError"), 
                    CDictionary.GetDictionaryEntry("MainFormTitle"), OKBox.teIcon.Blocked);
                return;
            }
            // Must be -1 because SendNextStandard increments before it uses the index.
            m_nSendStndIndex = -1;
            SendNextStandard();
        }


        private void HandleAddStnd(CResponse Resp)
        {
            // A nonzero code traces with tag "0149" and stops the chain. Standards added before
            // the failure stay on the device, and the rest are not sent.
            int nErrorCode = ((CErrorCodeResp)Resp).ErrorCode;
            if (nErrorCode != 0)
            {
                Trace.WriteLine("0149" + "\t" + nErrorCode);
                Trace.Flush();
                CSharedObjects.OnCommSequenceEnded();
                OKBox.ShowDialog(CDictionary.GetDictionaryEntry("SafetyStndsAddError"), 
                    CDictionary.GetDictionaryEntry("MainFormTitle"), OKBox.teIcon.Blocked);
                return;
            }
            SendNextStandard();
        }


        #endregion


        /// <summary>
        /// A null or empty list stores null rather than an empty array. Otherwise each entry is
        /// copied into a new CStandard array, which is then saved to disk together with the
        /// existing MD5.
        /// </summary>
        protected override void SaveStandards()
        {
            int nCount;

            if (m_lSafetyStandards == null)
            {
                nCount = 0;
            }
            else
            {
                nCount = m_lSafetyStandards.Count;
            }

            if (nCount == 0)
            {
                CSharedObjects.SafetyStandards = null;
            }
            else
            {
                CStandard[] StndsSet = new CStandard[nCount];
                for (int i = 0; i < nCount; i++)
                {
                    StndsSet[i] = new CStandard(m_lSafetyStandards[i]);
                }
                CSharedObjects.SafetyStandards = StndsSet;
            }
            CStandardSet.SaveSafetyStandards(CSharedObjects.SafetyStandardsPath,
                CSharedObjects.SafetyStandards, CSharedObjects.SafetyStandardsMD5);
        }



        #region Component Designer generated code
        /// <summary> 
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose( bool disposing )
        {
            // Designer components are released only on explicit disposal, not when called from a
            // finalizer.
            if( disposing )
            {
                if(components != null)
                    components.Dispose();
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
            this.panelWhiteBG.SuspendLayout();
            this.SuspendLayout();
            // 
            // TaskViewStandardsSafety
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.Name = "TaskViewStandardsSafety";
            this.panelWhiteBG.ResumeLayout(false);
            this.panelWhiteBG.PerformLayout();
            this.ResumeLayout(false);

		}

        #endregion

        #endregion
    }
}
