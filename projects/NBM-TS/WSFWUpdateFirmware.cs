/*
 * Transfers the firmware image to the device and shows the progress. BecomeActive reads the
 * firmware stream stored by the select-file page; if there is none, it only starts the firmware
 * already on the device and reports success. Otherwise it picks the timing for the model,
 * subscribes to the CommManager's transfer and disconnect events and calls UpdateFirmware.
 * Block-sent events move the progress bar and the finished event starts the new firmware. Aborts
 * and unexpected disconnects append an error and enable Next, whose handler unsubscribes
 * everything through _Close.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.IO;
using System.Windows.Forms;

using Jalvanor.Constants;
using Jalvanor.Constants.NBM;
using Jalvanor.DeviceCommunication.NBM;

namespace Jalvanor.NBM_TS
{
	public class WSFWUpdateFirmware : WSFWUpdateProgressBase
	{
		int m_nSentBlocks;
		int m_nStreamLength;
		/// <summary>
		/// A value of -1 means no block has been reported yet; the first BlockSent event replaces
		/// it with the block count.
		/// </summary>
		int m_nNoOfBlocks = -1;

		/// <summary>
		/// The delegates are kept in fields so that _Close can remove the same instances.
		/// </summary>
		StreamTransferBlockSentDelegate stbsd;
		StreamTransferFinishedDelegate stfd;
		StreamTransferUserAbortedDelegate stuad;
		DisconnectedDelegate disconn;

		#region ctor
		public WSFWUpdateFirmware()
		{
			InitializeComponent();
			// Both buttons stay off until the transfer finishes, fails or is aborted, and only
			// Next is turned on again.
			this.ButtonNextEnabled = false;
			this.ButtonBackEnabled = false;

			this.stbsd = new StreamTransferBlockSentDelegate(this.HandleStreamTransferBlockSent);
			this.stfd = new StreamTransferFinishedDelegate(this.HandleStreamTransferFinished);
			this.stuad = new StreamTransferUserAbortedDelegate(this.HandleStreamTransferUserAborted);
			this.disconn = new DisconnectedDelegate(this.OnDisconnected);
		}
		#endregion

		// ---------------------------------------------------------------------------------------------
		#region Public Methods

		public override void BecomeActive()
		{
			this.LabelStatusText = string.Empty;
			// The counters are reset on every activation, so a repeated visit starts the progress
			// from zero.
			this.m_nNoOfBlocks = -1;
			this.m_nSentBlocks = 0;
			Application.DoEvents();

			teNBM nbmType = (teNBM)((object[])this.WizardOwner.StartParameters)[2];

			Stream fwStream = ((Stream)this.WizardOwner.TempValues[WSFWUpdateSelectFile.FWStreamKey]);
			// Null means the package had no firmware. The device is started on its present
			// firmware, and no events are subscribed.
			if (fwStream == null)
			{
				ProgressBar1Value = 100;
				CSharedObjects.CommManager.StartFirmware();
				this.LabelSuccessVisible = true;
				this.ButtonNextEnabled = true;
				return;
			}

			// The 550 gets 27 instead of 9 for the base class's m_rProgressMaxSeconds, and a
			// timeout of 30000 instead of 12000 milliseconds for UpdateFirmware.
			m_rProgressMaxSeconds = 9;
			int nTimeout = 12*1000;
			if (nbmType == teNBM.JALVANOR550)
			{
				m_rProgressMaxSeconds = 9 + 18;
				nTimeout = 30*1000;
			}

			this.m_nStreamLength = (int)(fwStream.Length);
			this.m_nSentBlocks = 0;

			// Registrieren beim CommunicationManager
			CSharedObjects.CommManager.StreamTransferBlockSent += stbsd;
			CSharedObjects.CommManager.StreamTransferFinished += stfd;
			CSharedObjects.CommManager.StreamTransferUserAborted += stuad;
            CSharedObjects.CommManager.Disconnected += disconn;

			// The status starts as erasing; the first BlockSent event switches it to programming.
			this.LabelStatusText = CDictionary.GetDictionaryEntry("WSFWUpdateErasing");

			CSharedObjects.CommManager.UpdateFirmware(fwStream, nTimeout);
			this.TimerStatusEnabled = true;
		}

		private void HandleStreamTransferBlockSent(CCommunicationManager sender, BlockSentEventArgs e)
		{
			// The first block ends the timer-driven phase and fixes the total. For example, 10000
			// bytes in 256-byte blocks gives 10000 / 256 = 39, plus 1, so 40.
			if (this.m_nNoOfBlocks < 0)
			{
				TimerStatusEnabled = false;
				this.LabelStatusText = CDictionary.GetDictionaryEntry("WSFWUpdateProgramming");
	 			this.m_nNoOfBlocks = this.m_nStreamLength / (int)e.BlockSize;
				if (this.m_nStreamLength % (int)e.BlockSize != 0)
					this.m_nNoOfBlocks++;
			}
			this.m_nSentBlocks ++;
			// Computed in float before truncation: 10 of 40 blocks gives 25.
			float nProgress = this.m_nSentBlocks * 100.0f;
			nProgress /= this.m_nNoOfBlocks;
			this.ProgressBar1Value = (int)nProgress;
		}

		private void _Close(WizardStateBase NextState)
		{
			// Removes every handler added in BecomeActive before the state changes.
			CSharedObjects.CommManager.StreamTransferBlockSent -= stbsd;
			CSharedObjects.CommManager.StreamTransferFinished -= stfd;
			CSharedObjects.CommManager.StreamTransferUserAborted -= stuad;
            CSharedObjects.CommManager.Disconnected -= this.disconn;
			this.WizardOwner.ChangeState(NextState);
		}

		private void HandleStreamTransferFinished(CCommunicationManager sender, EventArgs e)
		{
            // With OnDisconnected removed first, a disconnect after StartFirmware no longer
            // appends the communication error. The other handlers stay until _Close.
            CSharedObjects.CommManager.Disconnected -= this.disconn;
			CSharedObjects.CommManager.StartFirmware();
			this.LabelSuccessVisible = true;
			this.ButtonNextEnabled = true;
		}
		private void HandleStreamTransferUserAborted(CCommunicationManager sender, EventArgs e)
		{
			// The comm layer is closed before the abort is reported; after that, Next is the only
			// way on.
			CSharedObjects.CommManager.CloseUnderlyingCommLayer();
			this.LabelUpdateErrorAppendDetails("User abort. Firmware not updated.");
			this.ButtonNextEnabled = true;
		}
		private void OnDisconnected(CCommunicationManager sender, DisconnectedEventArgs e)
		{
			// Disconnects flagged SwitchedToFirmwareUpdater are ignored; any other disconnect is
			// reported as a failed update.
			if (!e.SwitchedToFirmwareUpdater)
			{
				this.LabelUpdateErrorAppendDetails("Communication problem. Firmware not updated.");
				this.ButtonNextEnabled = true;
			}
		}

		#endregion

		// ---------------------------------------------------------------------------------------------
		#region State stuff

		protected override void OnNextClicked()
		{
			// Unsubscribes and gives the wizard no next state.
			this._Close(null);
		}

		#endregion

		// ---------------------------------------------------------------------------------------------
		#region Component Designer generated code

		private System.ComponentModel.IContainer components = null;

		protected override void Dispose(bool disposing)
		{
			if (disposing && (components != null))
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}

		private void InitializeComponent()
		{
			components = new System.ComponentModel.Container();
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
		}

		#endregion

	}
}
