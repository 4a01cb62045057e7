/*
 * Adds a connect button and a COM port combo box to the task view's toolbar and keeps them in step
 * with the shared communication manager. OnLoad fills the localized texts and subscribes to the
 * manager's Connected and Disconnected events, BecomeActive refreshes the port list, and a button
 * click either starts a connect or disconnects. The controls move between three states: connecting
 * (both locked), connected and disconnected. Dispose removes the event subscriptions.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using DevComponents.AdvTree;
using DevComponents.DotNetBar;
using Jalvanor.DeviceCommunication.NBM;
using Jalvanor.Properties;

namespace Jalvanor.NBM_TS
{
    public partial class TaskViewContainerCommBase : TaskViewContainerBase
    {
        /// <summary>
        /// The click handler compares the button's image with these two objects by reference to
        /// tell connect from disconnect, so the button must only ever be given one of these two
        /// instances.
        /// </summary>
        private System.Drawing.Image m_ImgConnect;
        private System.Drawing.Image m_ImgDisconnect;

        private string m_strButtonItemConnect;
        private string m_strButtonItemDisconnect;

        /// <summary>
        /// Dispose checks this so it only unsubscribes when OnLoad really subscribed, which is not
        /// the case in design mode.
        /// </summary>
        private bool m_bCommEventsRegistered;

        public TaskViewContainerCommBase()
        {
            InitializeComponent();
            System.Drawing.Icon icon = Jalvanor.Properties.Resources.connect_32;
            m_ImgConnect = icon.ToBitmap();
            icon = Jalvanor.Properties.Resources.disconn_32;
            m_ImgDisconnect = icon.ToBitmap();
            // Only the icon is shown; the localized text is set as the tooltip instead.
            this.buttonItemConnect.Text = string.Empty;
            this.buttonItemConnect.Image = m_ImgConnect;
        }

        protected virtual void AssignMultilingualTexts()
        {
            this.labelItemCommunication.Text = CDictionary.GetDictionaryEntry(ribbonBarCommunication.Name);
            m_strButtonItemConnect = CDictionary.GetDictionaryEntry(buttonItemConnect.Name);
            // The disconnected and connected states share one button, so the disconnect text has a
            // fixed key rather than a control name.
            m_strButtonItemDisconnect = CDictionary.GetDictionaryEntry("buttonItemDisconnect");
            this.buttonItemConnect.Tooltip = m_strButtonItemConnect;
        }

        protected virtual void RegisterToEvents()
        {
            CSharedObjects.CommManager.Connected += CommManager_Connected;
            CSharedObjects.CommManager.Disconnected += CommManager_Disconnected;
            m_bCommEventsRegistered = true;
        }

        protected override void OnLoad(EventArgs e)
        {
            if (DesignMode)
            {
                // In the designer the static member objects are not defined
                return;
            }

            // These statements must not be placed in the constructor,
            // otherwise loading the control in the designer fails
            AssignMultilingualTexts();
            RegisterToEvents();

            base.OnLoad(e);
        }

        protected void AddButtonItemToComm(ButtonItem buttonItem)
        {
            this.itemContainerCommunication2.SubItems.Add(buttonItem);
        }

        #region Communication handling (Connect, Disconnected)

        public override void BecomeActive()
        {
            base.BecomeActive();
            // If a connect is still running, both controls are locked; otherwise their state is
            // left as the last event set it.
            if (CSharedObjects.CommManager.IsConnecting) { ItemsStateConnecting(); }
            var ports = CSharedObjects.CommManager.GetPortNames();
            // The auto-scan entry takes index 0 and the real ports shift up by one, so ports
            // {COM1, COM3} become {auto-scan, COM1, COM3}.
            var ports2 = new string[ports.Length + 1];
            ports2[0] = CSharedObjects.AutoScanString;
            for (int count = 0; count < ports.Length; count++)
            { ports2[count + 1] = ports[count]; }

            // Update GUI
            this.comboBoxItemCOMPorts.Items.Clear();
            this.comboBoxItemCOMPorts.Items.AddRange(ports2);
            this.comboBoxItemCOMPorts.SelectedItem = CApplicationSettings.SelectedCOMPort;
            // If the saved port did not end up selected, auto-scan is chosen instead.
            if (this.comboBoxItemCOMPorts.SelectedItem == null)
            { this.comboBoxItemCOMPorts.SelectedItem = CSharedObjects.AutoScanString; }
        }

        private void CommManager_Connected(CCommunicationManager sender, ConnectedEventArgs e)
        {
            // The image swap also flips the branch the next click takes; the button is enabled
            // again because ItemsStateConnecting disabled it.
            this.buttonItemConnect.Image = m_ImgDisconnect;
            this.buttonItemConnect.Tooltip = m_strButtonItemDisconnect;
            this.buttonItemConnect.Enabled = true;
            this.comboBoxItemCOMPorts.Enabled = false;
        }

        private void ItemsStateDisconnected()
        {
            this.buttonItemConnect.Image = m_ImgConnect;
            this.buttonItemConnect.Tooltip = m_strButtonItemConnect;
            this.buttonItemConnect.Enabled = true;
            this.comboBoxItemCOMPorts.Enabled = true;
        }

        private void CommManager_Disconnected(CCommunicationManager sender, EventArgs e)
        {
            ItemsStateDisconnected();
        }

        private void ItemsStateConnecting()
        {
            // Both stay disabled until a Connected or Disconnected event re-enables the button.
            this.buttonItemConnect.Enabled = false;
            this.comboBoxItemCOMPorts.Enabled = false;
        }

        private void OnButtonItemConnectClick()
        {
            if (this.buttonItemConnect.Image == m_ImgConnect)
            {
                // The choice is saved before connecting, so the next BecomeActive reselects it.
                CApplicationSettings.SelectedCOMPort = this.comboBoxItemCOMPorts.SelectedItem as string;
                ItemsStateConnecting();
                // Auto-scan passes the last successful port with true; an explicit port is passed
                // with false.
                if (CApplicationSettings.SelectedCOMPort == CSharedObjects.AutoScanString)
                { CSharedObjects.CommManager.Connect(CApplicationSettings.LastSuccessfulCOMPort, true); }
                else
                { CSharedObjects.CommManager.Connect(CApplicationSettings.SelectedCOMPort, false); }
            }
            else
            {
                CSharedObjects.CommManager.Disconnect();
            }
        }
        #endregion

        #region Control event handling

        private void buttonItemConnect_Click(object sender, EventArgs e)
        {
            OnButtonItemConnectClick();
        }
        #endregion

        protected void AutoConnect()
        {
        }

        protected override void Dispose(bool disposing)
        {
            // Unsubscribing matters because the communication manager is shared and would
            // otherwise keep calling into this disposed control.
            if (disposing && m_bCommEventsRegistered)
            {
                CSharedObjects.CommManager.Connected -= CommManager_Connected;
                CSharedObjects.CommManager.Disconnected -= CommManager_Disconnected;
                m_bCommEventsRegistered = false;
            }
            if (disposing && (components != null))
            { components.Dispose(); }
            base.Dispose(disposing);
        }
    }
}
