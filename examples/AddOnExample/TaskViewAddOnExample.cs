/*
 * Shows the connected device's serial number in an example task view, and shows a disconnected
 * message instead when no device is connected. Both are refreshed when the main form's initial
 * commands finish or the communication manager reports a disconnect. The constructor builds the
 * label, subscribes to the two shared events and then draws the current state once, so the view is
 * correct even if a device was already connected when it was created.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using Jalvanor.DeviceCommunication.NBM;

namespace Jalvanor.NBM_TS.AddOnExample
{
    /// <summary>
    /// Example add-on view: shows the serial number of the connected device.
    /// </summary>
    public class TaskViewAddOnExample : TaskViewBase
    {
        #region Members

        private Label labelSerialNumber;

        #endregion

        #region Constructor

        public TaskViewAddOnExample()
        {
            // The label sits in the base class's white panel, and AutoSize lets it widen to fit
            // the serial number.
            this.labelSerialNumber = new Label();
            this.labelSerialNumber.Location = new Point(20, 40);
            this.labelSerialNumber.AutoSize = true;
            this.panelWhiteBG.Controls.Add(this.labelSerialNumber);

            CSharedObjects.MainFormInitialCmdsFinished += new MainFormInitialCmdsFinishedDelegate(MainForm_InitialCmdsFinished);
            CSharedObjects.CommManager.Disconnected += new DisconnectedDelegate(CommManager_Disconnected);
            ShowSerialNumber();
        }

        #endregion

        #region Properties

        public override string Caption
        {
            get { return "Example"; }
        }

        #endregion

        #region Event handlers

        private void MainForm_InitialCmdsFinished(EventArgs e)
        {
            ShowSerialNumber();
        }

        private void CommManager_Disconnected(CCommunicationManager sender, EventArgs e)
        {
            ShowSerialNumber();
        }

        private void ShowSerialNumber()
        {
            bool fConnected = CSharedObjects.CommManager.IsConnected;
            this.labelSerialNumber.Text = fConnected ? "Serial number: " + CSharedObjects.ConnectedDeviceSerialNumber : string.Empty;
            // The message text is set on every call but is visible only while disconnected, so a
            // later connected refresh hides it without clearing it.
            this.LabelMsgsText = CDictionary.GetDictionaryEntry("labelMsgsDisconnected");
            this.LabelMsgsVisible = !fConnected;
        }

        #endregion
    }
}
