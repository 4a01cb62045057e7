/*
 * Shows the readme of the checked update package (TempValues[WSFWUpdateSelectFile.ReadmeStreamKey],
 * null for a package without one). Next is enabled once the user confirms having read it. While the
 * firmware runs (StartParameters[0]), Next switches the device to its firmware updater and waits,
 * with the header asking to switch the device on, until the updater reports the index of the running
 * bootloader; the index (-1 when the device already was in the updater) goes into TempValues[30] for
 * WSFWUpdateUpdater, the next state.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.IO;
using System.Windows.Forms;

namespace Jalvanor.NBM_TS
{
	public class WSFWUpdateReadme : WizardStateBase
	{
		#region Constants

		/// <summary>
		/// Key into WizardOwner.TempValues for the index of the running bootloader, read by
		/// WSFWUpdateUpdater.
		/// </summary>
		private const int m_FWUpdaterIndexKey = 30;

		#endregion

		#region ctor
		public WSFWUpdateReadme()
		{
			InitializeComponent();
		}
		#endregion

		#region Overrides
		protected override void AssignMultilingualTexts()
		{
			base.AssignMultilingualTexts();

			this.HeaderText1 = CDictionary.GetDictionaryEntry("WSFWUpdateReadmeHeader1");
			this.HeaderText2 = CDictionary.GetDictionaryEntry("WSFWUpdateReadmeHeader2");

			this.checkBoxFWUpdateReadme.Text = CDictionary.GetDictionaryEntry(this.checkBoxFWUpdateReadme.Name);
		}
		#endregion

		// ---------------------------------------------------------------------------------------------
		#region Public Methods

		public override void BecomeActive()
		{
			Stream msReadme = (Stream)this.WizardOwner.TempValues[WSFWUpdateSelectFile.ReadmeStreamKey];
			if (msReadme != null)
			{
				msReadme.Seek(0, SeekOrigin.Begin);
				this.textBoxReadme.Text = new StreamReader(msReadme).ReadToEnd();
			}

			this.checkBoxFWUpdateReadme.Checked = false;
			this.ButtonNextEnabled = false;
		}
		#endregion

		// ---------------------------------------------------------------------------------------------
		#region State stuff
		protected override void OnBackClicked()
		{
			this.WizardOwner.ChangeState(new WSFWUpdateSelectFile());
		}

		protected override void OnNextClicked()
		{
			int nIndex = -1;

			if ((bool)((object[])this.WizardOwner.StartParameters)[0])
			{
				this.HeaderText1 = CDictionary.GetDictionaryEntry("WSFWSwitchToUpdaterHeader1");
				this.HeaderText2 = CDictionary.GetDictionaryEntry("WSFWSwitchToUpdaterHeader2");
				this.ButtonBackEnabled = false;
				this.ButtonNextEnabled = false;
				this.checkBoxFWUpdateReadme.Enabled = false;

				CSharedObjects.CommManager.SwitchToFirmwareUpdater();

				// Each read waits 250 ms for the updater's banner; Cancel (or closing the wizard)
				// hides this state and ends the wait.
				while ((nIndex == -1) && this.Visible)
				{
					Application.DoEvents();
					nIndex = CSharedObjects.CommManager.ReadFirmwareUpdaterIndex();
				}
				if (nIndex == -1)
				{
					CSharedObjects.CommManager.CloseUnderlyingCommLayer();
					return;
				}
			}

			if (this.WizardOwner.TempValues.ContainsKey(m_FWUpdaterIndexKey))
				this.WizardOwner.TempValues.Remove(m_FWUpdaterIndexKey);
			this.WizardOwner.TempValues.Add(m_FWUpdaterIndexKey, nIndex);

			this.WizardOwner.ChangeState(new WSFWUpdateUpdater());
		}
		#endregion

		// ---------------------------------------------------------------------------------------------
		#region Event handler

		private void checkBoxFWUpdateReadme_CheckedChanged(object sender, EventArgs e)
		{
			this.ButtonNextEnabled = this.checkBoxFWUpdateReadme.Checked;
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
			this.textBoxReadme = new System.Windows.Forms.TextBox();
			this.checkBoxFWUpdateReadme = new System.Windows.Forms.CheckBox();
			this.panelMain.SuspendLayout();
			this.SuspendLayout();
			// 
			// panelMain
			// 
			this.panelMain.Controls.Add(this.checkBoxFWUpdateReadme);
			this.panelMain.Controls.Add(this.textBoxReadme);
			// 
			// textBoxReadme
			// 
			this.textBoxReadme.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
						| System.Windows.Forms.AnchorStyles.Left)
						| System.Windows.Forms.AnchorStyles.Right)));
			this.textBoxReadme.BackColor = System.Drawing.Color.White;
			this.textBoxReadme.Location = new System.Drawing.Point(21, 12);
			this.textBoxReadme.Multiline = true;
			this.textBoxReadme.Name = "textBoxReadme";
			this.textBoxReadme.ReadOnly = true;
			this.textBoxReadme.ScrollBars = System.Windows.Forms.ScrollBars.Both;
			this.textBoxReadme.Size = new System.Drawing.Size(500, 195);
			this.textBoxReadme.TabIndex = 0;
			this.textBoxReadme.WordWrap = false;
			// 
			// checkBoxFWUpdateReadme
			// 
			this.checkBoxFWUpdateReadme.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
			this.checkBoxFWUpdateReadme.AutoSize = true;
			this.checkBoxFWUpdateReadme.Location = new System.Drawing.Point(21, 220);
			this.checkBoxFWUpdateReadme.Name = "checkBoxFWUpdateReadme";
			this.checkBoxFWUpdateReadme.Size = new System.Drawing.Size(180, 17);
			this.checkBoxFWUpdateReadme.TabIndex = 1;
			this.checkBoxFWUpdateReadme.Text = "checkBoxFWUpdateReadme";
			this.checkBoxFWUpdateReadme.CheckedChanged += new System.EventHandler(this.checkBoxFWUpdateReadme_CheckedChanged);
			// 
			// WSFWUpdateReadme
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.Name = "WSFWUpdateReadme";
			this.panelMain.ResumeLayout(false);
			this.panelMain.PerformLayout();
			this.ResumeLayout(false);
		}

		private System.Windows.Forms.TextBox textBoxReadme;
		private System.Windows.Forms.CheckBox checkBoxFWUpdateReadme;

		#endregion
	}
}
