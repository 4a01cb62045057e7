/*
 * Rewrites the device's two bootloader slots, one at a time, from the images picked on the
 * select-file page, before the firmware step. BecomeActive reads the images and versions and goes
 * straight to WSFWUpdateFirmware if there is no image or the device's bootloader is newer.
 * Otherwise it subscribes to CommManager events and writes the image for the slot that is not
 * active. Each StreamTransferFinished is moved onto the UI thread. The first one switches slots
 * and, if the device now runs the freshly written slot, writes the other; the second unsubscribes
 * and moves on. m_fOneFWUpdaterUpdated and m_nUpdatedFWUpdater carry this progress between the
 * calls.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.IO;
using System.Windows.Forms;

using Jalvanor.DeviceCommunication.NBM;

namespace Jalvanor.NBM_TS
{
	public class WSFWUpdateUpdater : WSFWUpdateProgressBase
	{
		/// <summary>
		/// Set once the first slot is written; it decides whether a finished transfer starts the
		/// second write or ends this state.
		/// </summary>
		bool m_fOneFWUpdaterUpdated;
		/// <summary>
		/// The slot (1 or 2) most recently written, compared with the index returned after
		/// switching.
		/// </summary>
		int m_nUpdatedFWUpdater;
		Stream m_FWUpdaterStream1;
		Stream m_FWUpdaterStream2;

		/// <summary>
		/// The delegates are kept in fields so that _Close can remove the same instances.
		/// </summary>
		StreamTransferFinishedDelegate stfd;
		DisconnectedDelegate disconn;

		#region ctor
		public WSFWUpdateUpdater()
		{
			InitializeComponent();
			m_rProgressMaxSeconds = 8;

			this.stfd = new StreamTransferFinishedDelegate(this.HandleStreamTransferFinished);
			this.disconn = new DisconnectedDelegate(this.OnDisconnected);
		}
		#endregion

		// ---------------------------------------------------------------------------------------------
		#region Public Methods

		public override void BecomeActive()
		{
			this.LabelStatusText = CDictionary.GetDictionaryEntry("WSFWUpdateBootloader");
			Application.DoEvents();

			this.m_FWUpdaterStream1 = ((Stream)this.WizardOwner.TempValues[WSFWUpdateSelectFile.FWUpdaterStream1Key]);
			this.m_FWUpdaterStream2 = ((Stream)this.WizardOwner.TempValues[WSFWUpdateSelectFile.FWUpdaterStream2Key]);
			Version vUpdater = ((Version)this.WizardOwner.TempValues[WSFWUpdateSelectFile.FWUpdaterVersionKey]);
			Version currentFWUpdaterVersion = ((Version)((object[])this.WizardOwner.StartParameters)[1]);
			// no file or version not OK then directly go to next state.
			if ((this.m_FWUpdaterStream1 == null) || (currentFWUpdaterVersion > vUpdater))
			{
				this.WizardOwner.ChangeState(new WSFWUpdateFirmware());
				return;
			}

	 		this.TimerStatusEnabled = true;

			// Registrieren beim CommunicationManager
			CSharedObjects.CommManager.StreamTransferFinished += stfd;
			CSharedObjects.CommManager.Disconnected += disconn;

			m_fOneFWUpdaterUpdated = false;

			// TempValues key 30 holds an int; a value of -1 makes this state ask
			// SwitchFirmwareUpdater for the active slot.
			int nIndex = (Int32)this.WizardOwner.TempValues[30];
			if (nIndex == -1)
			{
				nIndex = CSharedObjects.CommManager.SwitchFirmwareUpdater();
			}

			// Only slots 1 and 2 exist. Any other index stops with an error, and Next becomes the
			// way out.
			if ((nIndex < 1) || (nIndex > 2))
			{
				this.LabelUpdateErrorAppendDetails("Index of Bootloader is out of range [" + nIndex.ToString() + "]");
				this.ButtonNextEnabled = true;
				return;
			}

			// The slot that is not running gets written: with slot 1 active, image 2 is written
			// and m_nUpdatedFWUpdater becomes 2, and the reverse for slot 2.
			if (nIndex == 1)
			{
				this.m_nUpdatedFWUpdater = 2;
				CSharedObjects.CommManager.UpdateFirmwareUpdater(this.m_FWUpdaterStream2);
			}
			else
			{
				this.m_nUpdatedFWUpdater = 1;
				CSharedObjects.CommManager.UpdateFirmwareUpdater(this.m_FWUpdaterStream1);
			}
		}

		private void _Close(WizardStateBase NextState)
		{
			// The handlers are removed before the state changes, so this page no longer reacts to
			// transfer or disconnect events.
			CSharedObjects.CommManager.StreamTransferFinished -= stfd;
			CSharedObjects.CommManager.Disconnected -= this.disconn;
			this.WizardOwner.ChangeState(NextState);
		}

		private void OnDisconnected(CCommunicationManager sender, DisconnectedEventArgs e)
		{
			// Disconnects flagged SwitchedToFirmwareUpdater come from switching slots and are
			// ignored; any other disconnect is reported.
			if (!e.SwitchedToFirmwareUpdater)
			{
				this.LabelUpdateErrorAppendDetails("Communication problem: Bootloader not updated.");
				this.ButtonNextEnabled = true;
			}
		}

		private delegate void _StreamTransferFinishedDelegate();
		private void HandleStreamTransferFinishedHelper()
		{
			// Trace: slot 1 was active, so slot 2 was written. Here SwitchFirmwareUpdater returns
			// 2, which equals m_nUpdatedFWUpdater, so slot 1 is written with image 1. The next
			// finished event finds the flag set and moves on to the firmware.
			if (!m_fOneFWUpdaterUpdated)
			{
				m_fOneFWUpdaterUpdated = true;

				int nIndex = -1;
				nIndex = CSharedObjects.CommManager.SwitchFirmwareUpdater();

				if ((nIndex < 1) || (nIndex > 2))
				{
					this.LabelUpdateErrorAppendDetails("Index of Bootloader is out of range [" + nIndex.ToString() + "]");
					this.ButtonNextEnabled = true;
					return;
				}

				if (nIndex == this.m_nUpdatedFWUpdater)
				{
					if (nIndex == 1)
					{
						this.m_nUpdatedFWUpdater = 2;
						CSharedObjects.CommManager.UpdateFirmwareUpdater(this.m_FWUpdaterStream2);
					}
					else
					{
						this.m_nUpdatedFWUpdater = 1;
						CSharedObjects.CommManager.UpdateFirmwareUpdater(this.m_FWUpdaterStream1);
					}
				}
				else
				{
					this.LabelUpdateErrorAppendDetails("Unable to switch to updated bootloader.");
					this.ButtonNextEnabled = true;
				}
				return;
			}

			// This is the second finished transfer, so both slots are written.
			this.TimerStatusEnabled = false;
			_Close(new WSFWUpdateFirmware());
		}

		private void HandleStreamTransferFinished(CCommunicationManager sender, EventArgs e)
		{
			// BeginInvoke runs the handling on the thread that owns this control, so the label,
			// button and state change happen there whatever thread raises the event.
			_StreamTransferFinishedDelegate delHandleStreamTransferFinished = new _StreamTransferFinishedDelegate(this.HandleStreamTransferFinishedHelper);
			this.BeginInvoke(delHandleStreamTransferFinished);
		}

		#endregion

		// ---------------------------------------------------------------------------------------------
		#region State stuff

		protected override void OnNextClicked()
		{
			// After an error Next is the only way out: it unsubscribes and gives the wizard no
			// next state.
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
