/*
 * Task view for a DL file whose message text follows the connection state of the shared
 * communication manager. On activation it reads the current state, while RegisterToEvents hooks
 * the manager's disconnected and connecting events and the main form's initial-commands-finished
 * event, so later changes go to OnConnecting, OnConnected or OnDisconnected. Each of those acts
 * only while m_fActive is set, then sets the message and calls DisplayDataset.
 */
namespace Jalvanor.NBM_TS
{
    /// <summary>
    /// Holds dynamic Task View information for a DL file.
    /// </summary>
    public class TaskViewInfoDL : TaskViewInfoBase
    {
        private System.ComponentModel.IContainer components;

        #region Constructor

        public TaskViewInfoDL()
        {
            InitializeComponent();
        }

        #endregion

        #region Event implementations

        public override void BecomeActive()
        {
            m_fActive = true;
            // Connecting is checked before connected, so a manager reporting both is handled as
            // connecting.
            if (CSharedObjects.CommManager.IsConnecting)
                OnConnecting();
            else if (CSharedObjects.CommManager.IsConnected)
                OnConnected();
            else
                OnDisconnected();
        }

        public override bool BecomeInactive()
        {
            ClearPictureBoxes();

            // With the flag cleared, connection events that fire while another view is shown leave
            // the label and display untouched; returning true always allows the switch.
            m_fActive = false;

            return true; // allow change
        }

        #endregion

        #region Helpers

        protected override void RegisterToEvents()
        {
            base.RegisterToEvents();

            // There is no connected subscription on the manager; the connected state is taken from
            // the main form finishing its initial commands.
            CSharedObjects.MainFormInitialCmdsFinished += new MainFormInitialCmdsFinishedDelegate(MainForm_InitialCmdsFinished);

            CSharedObjects.CommManager.Disconnected += new Jalvanor.DeviceCommunication.NBM.DisconnectedDelegate(CommManager_Disconnected);
            CSharedObjects.CommManager.Connecting += new Jalvanor.DeviceCommunication.NBM.ConnectingDelegate(CommManager_Connecting);
        }

        #region Event handlers

        private void MainForm_InitialCmdsFinished(System.EventArgs e)
        {
            // Finishing the initial commands is treated as the moment the device counts as
            // connected.
            OnConnected();
        }

        private void CommManager_Disconnected(Jalvanor.DeviceCommunication.NBM.CCommunicationManager sender, System.EventArgs e)
        {
            OnDisconnected();
        }

        private void CommManager_Connecting(Jalvanor.DeviceCommunication.NBM.CCommunicationManager sender, System.EventArgs e)
        {
            OnConnecting();
        }

        private void OnConnecting()
        {
            if (m_fActive)
            {
                LabelMsgsText = CDictionary.GetDictionaryEntry("labelMsgsConnecting");
                DisplayDataset();
            }
        }

        private void OnConnected()
        {
            if (m_fActive)
            {
                // Without a dataset the message depends on the device: ConnectedDeviceIs550 true
                // gives the no-dataset text, false the no-support text.
                if (m_DatasetToDisplay == null)
                {
                    if (CSharedObjects.ConnectedDeviceIs550)
                        LabelMsgsText = CDictionary.GetDictionaryEntry("labelMsgsNoDataset");
                    else
                        LabelMsgsText = CDictionary.GetDictionaryEntry("labelMsgsNoSupport");
                }

                // DisplayDataset runs even when a dataset exists, in which case the label keeps
                // its previous text.
                DisplayDataset();
            }
        }

        private void OnDisconnected()
        {
            if (m_fActive)
            {
                LabelMsgsText = CDictionary.GetDictionaryEntry("labelMsgsDisconnected");
                DisplayDataset();
            }
        }

        #endregion

        #endregion

        #region Component Designer generated code

        protected override void Dispose(bool disposing)
        {
            // The container is created in InitializeComponent and released here only on an
            // explicit dispose.
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            components = new System.ComponentModel.Container();
        }

        #endregion
    }
}
