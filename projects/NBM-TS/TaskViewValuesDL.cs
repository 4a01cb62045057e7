/*
 * Shows device values on a view that follows the connection state of the shared communication
 * manager. Each state (connecting, connected, disconnected) is handled by one private method that
 * sets the message label and redraws the dataset. BecomeActive sets the active flag first and then
 * calls the method for the current state at once. Event handlers registered in RegisterToEvents
 * call the same methods later. Those methods do nothing while the view is inactive, so events that
 * arrive while the view is hidden leave it unchanged.
 */
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

using Jalvanor.DeviceCommunication.NBM;
using Jalvanor.Datasets.NBM;


namespace Jalvanor.NBM_TS
{
    //-------------------------------------------------------------------------
    //-------------------------------------------------------------------------
    public class TaskViewValuesDL : TaskViewValuesBase
    //-------------------------------------------------------------------------
    //-------------------------------------------------------------------------
    {
#region Variables
        // Required designer variable.
        private System.ComponentModel.IContainer components = null;
#endregion



#region Constructor, Initialize, DeInitialize, Dispose

        public TaskViewValuesDL()
        {   // This call is required by the Windows Form Designer.
            InitializeComponent();
        }

        //---------------------------------------------------------------------
        //---------------------------------------------------------------------
        protected override void Dispose(bool disposing)
        {
            // When disposing is true, the call came from Dispose(), so the designer container is
            // released here. When it is false, only the base class cleanup runs.
            if (disposing)
            {
                if (components != null)
                {
                    components.Dispose();
                }
            }

            base.Dispose(disposing);
        }

        //---------------------------------------------------------------------
        //---------------------------------------------------------------------
        public override void BecomeActive()
        {   // Base class does registration to events and update on own view
            // This flag must be set before the On... calls below, because each of them returns
            // without doing anything while m_fActive is false.
            m_fActive = true;

            // Connecting,Connected,Disconnected       
            if ( CSharedObjects.CommManager.IsConnecting )
            {
                // IsConnecting is checked before IsConnected, so a manager that reports both shows
                // the connecting message.
                OnConnecting();
            }
            else if ( CSharedObjects.CommManager.IsConnected )
            {
                OnConnected();
            }
            else
            {
                // Reaching this branch needs neither flag to be set, which also covers a manager
                // that has never connected.
                OnDisconnected();
            }
        }

        //-------------------------------------------------------------------------
        //-------------------------------------------------------------------------
        public override bool BecomeInactive()
        {   // Base class does unregistering from events and other things

            m_fActive = false;
            // Always returns true, so nothing in this class blocks deactivation.
            return true;
        }

        //---------------------------------------------------------------------
        //---------------------------------------------------------------------
        protected override void RegisterToEvents()
        {
            // The base registrations run first, and this method only adds to them.
            base.RegisterToEvents();

            // Signals that initial command sequence from MainForm is finished
            CSharedObjects.MainFormInitialCmdsFinished += new MainFormInitialCmdsFinishedDelegate(MainForm_InitialCmdsFinished);

            // Connecting,Connected,Disconnected
            CSharedObjects.CommManager.Disconnected += new DisconnectedDelegate ( CommManager_Disconnected );
            // The manager's Connecting and Disconnected events are subscribed here. In this class,
            // OnConnected is reached from an event only through MainForm_InitialCmdsFinished.
            CSharedObjects.CommManager.Connecting += new ConnectingDelegate(CommManager_Connecting);
        }

        //---------------------------------------------------------------------
        //---------------------------------------------------------------------
        private void MainForm_InitialCmdsFinished(System.EventArgs e)
        {
            // The connected message is shown only after MainForm's initial command sequence has
            // finished, not at the moment the link comes up.
            OnConnected();
        }

        //---------------------------------------------------------------------
        //---------------------------------------------------------------------
        private void CommManager_Disconnected(CCommunicationManager sender, System.EventArgs e)
        {
            OnDisconnected();
        }

        //---------------------------------------------------------------------
        //---------------------------------------------------------------------
        private void CommManager_Connecting(CCommunicationManager sender, System.EventArgs e)
        {
            OnConnecting();
        }

        //---------------------------------------------------------------------
        //---------------------------------------------------------------------
        private void OnConnecting()
        {
            // Calls that arrive while the view is inactive are dropped. The next BecomeActive
            // rebuilds the label from the manager's current state instead.
            if (m_fActive)
            {
                LabelMsgsText = CDictionary.GetDictionaryEntry("labelMsgsConnecting");
                // The view is redrawn after the label is set, so it reflects the connecting state.
                DisplayDataset();
            }
        }

        //---------------------------------------------------------------------
        //---------------------------------------------------------------------
        private void OnConnected()
        {
            if (m_fActive)
            {
                // When a dataset is present, the label is not set here and only DisplayDataset
                // runs.
                if ( m_DatasetToDisplay == null )
                {   // Show that can't do any update at all

                    // The device type decides the message. A 550 device with no dataset gets "no
                    // dataset", and any other device gets "no support".
                    if (CSharedObjects.ConnectedDeviceIs550)
                    {
                        LabelMsgsText = CDictionary.GetDictionaryEntry("labelMsgsNoDataset");
                    }
                    else
                    {
                        LabelMsgsText = CDictionary.GetDictionaryEntry("labelMsgsNoSupport");
                    }
                }

                DisplayDataset();
            }
        }

        //---------------------------------------------------------------------
        //---------------------------------------------------------------------
        private void OnDisconnected()
        {
            if (m_fActive)
            {   // Show that can't do any update at all
                // Unlike OnConnected, this message is set whether or not a dataset is loaded.
                LabelMsgsText = CDictionary.GetDictionaryEntry("labelMsgsDisconnected");

                DisplayDataset();
            }
        }



#endregion	// Constructor, Initialize, DeInitialize, Dispose


        #region Component Designer generated code
        //-------------------------------------------------------------------------
        // Required method for Designer support - do not modify
        // the contents of this method with the code editor.
        //-------------------------------------------------------------------------
        private void InitializeComponent()
        {
            this.SuspendLayout();
            // 
            // TaskViewValuesDL
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.Name = "TaskViewValuesDL";
            this.ResumeLayout(false);
            this.PerformLayout();

        }
        #endregion

    }
}
