/*
 * Common page of the two transfer states of the firmware update (WSFWUpdateUpdater and
 * WSFWUpdateFirmware): a status line, a progress bar, and the success and error labels below. While
 * the device works without reporting progress (erasing, writing the bootloader), the status timer
 * moves the bar from 0 to 100 % over m_rProgressMaxSeconds; the derived states set the bar
 * themselves once blocks are reported. All buttons start disabled; the derived states enable Next
 * (captioned Finish) when the step ends or fails, and the wizard can't be closed before that.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

using DevComponents.DotNetBar.Controls;

namespace Jalvanor.NBM_TS
{
	public class WSFWUpdateProgressBase : WizardStateBase
	{
		#region Member vars

		/// <summary>
		/// Seconds the timer-driven phase is expected to last; the derived states set it.
		/// </summary>
		protected double m_rProgressMaxSeconds = 10;

		/// <summary>
		/// Time the status timer was last enabled.
		/// </summary>
		private DateTime m_dtTimerStart;

		#endregion

		#region ctor
		public WSFWUpdateProgressBase()
		{
			InitializeComponent();

			this.ButtonBackEnabled = false;
			this.ButtonCancelEnabled = false;
			this.ButtonNextEnabled = false;
		}
		#endregion

		#region Overrides

		protected override void AssignMultilingualTexts()
		{
			base.AssignMultilingualTexts();

			this.HeaderText1 = CDictionary.GetDictionaryEntry("WSFWUpdateFirmwareHeader1");
			this.HeaderText2 = CDictionary.GetDictionaryEntry("WSFWUpdateFirmwareHeader2");

			this.labelWSFWUpdateSuccess.Text = CDictionary.GetDictionaryEntry(this.labelWSFWUpdateSuccess.Name);
			this.labelWSFWUpdateError.Text = CDictionary.GetDictionaryEntry(this.labelWSFWUpdateError.Name);

			this.ButtonNextText = CDictionary.GetDictionaryEntry("buttonWSFWUpdateFinish");
		}

		/// <summary>
		/// The wizard stays open while a transfer runs, that is until Next is enabled.
		/// </summary>
		public override bool OnWizardClosing()
		{
			return !this.ButtonNextEnabled;
		}

		#endregion

		// ---------------------------------------------------------------------------------------------
		#region Protected properties and methods

		protected string LabelStatusText
		{
			set { this.labelStatus.Text = value; }
		}

		protected bool LabelSuccessVisible
		{
			set { this.labelWSFWUpdateSuccess.Visible = value; }
		}

		/// <summary>
		/// Progress in percent (0 ... 100).
		/// </summary>
		protected int ProgressBar1Value
		{
			set
			{
				int nPercent = Math.Max(0, Math.Min(100, value));
				this.progressBar1.Value = nPercent;
				this.progressBar1.Text = nPercent.ToString() + " %";
			}
		}

		/// <summary>
		/// Enabling starts the timer-driven phase at 0 %.
		/// </summary>
		protected bool TimerStatusEnabled
		{
			set
			{
				if (value)
				{
					this.m_dtTimerStart = DateTime.Now;
					this.ProgressBar1Value = 0;
				}
				this.timerStatus.Enabled = value;
			}
		}

		/// <summary>
		/// Shows the error label with the details on a new line and stops the status timer.
		/// </summary>
		protected void LabelUpdateErrorAppendDetails(string Details)
		{
			this.timerStatus.Enabled = false;
			this.labelWSFWUpdateError.Text += "\n" + Details;
			this.labelWSFWUpdateError.Visible = true;
		}

		#endregion

		// ---------------------------------------------------------------------------------------------
		#region Event handler

		private void timerStatus_Tick(object sender, EventArgs e)
		{
			double rSeconds = (DateTime.Now - this.m_dtTimerStart).TotalSeconds;
			this.ProgressBar1Value = (int)(rSeconds * 100.0 / this.m_rProgressMaxSeconds);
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
			this.components = new System.ComponentModel.Container();
			this.labelStatus = new System.Windows.Forms.Label();
			this.progressBar1 = new DevComponents.DotNetBar.Controls.ProgressBarX();
			this.labelWSFWUpdateSuccess = new System.Windows.Forms.Label();
			this.labelWSFWUpdateError = new System.Windows.Forms.Label();
			this.timerStatus = new System.Windows.Forms.Timer(this.components);
			this.panelMain.SuspendLayout();
			this.SuspendLayout();
			// 
			// panelMain
			// 
			this.panelMain.Controls.Add(this.labelWSFWUpdateError);
			this.panelMain.Controls.Add(this.labelWSFWUpdateSuccess);
			this.panelMain.Controls.Add(this.progressBar1);
			this.panelMain.Controls.Add(this.labelStatus);
			// 
			// labelStatus
			// 
			this.labelStatus.AutoSize = true;
			this.labelStatus.Location = new System.Drawing.Point(18, 15);
			this.labelStatus.Name = "labelStatus";
			this.labelStatus.Size = new System.Drawing.Size(59, 13);
			this.labelStatus.TabIndex = 0;
			this.labelStatus.Text = "labelStatus";
			// 
			// progressBar1
			// 
			this.progressBar1.Location = new System.Drawing.Point(21, 31);
			this.progressBar1.Name = "progressBar1";
			this.progressBar1.Size = new System.Drawing.Size(417, 23);
			this.progressBar1.TabIndex = 1;
			this.progressBar1.Text = "0 %";
			this.progressBar1.TextVisible = true;
			// 
			// labelWSFWUpdateSuccess
			// 
			this.labelWSFWUpdateSuccess.AutoSize = true;
			this.labelWSFWUpdateSuccess.Location = new System.Drawing.Point(18, 70);
			this.labelWSFWUpdateSuccess.Name = "labelWSFWUpdateSuccess";
			this.labelWSFWUpdateSuccess.Size = new System.Drawing.Size(131, 13);
			this.labelWSFWUpdateSuccess.TabIndex = 2;
			this.labelWSFWUpdateSuccess.Text = "labelWSFWUpdateSuccess";
			this.labelWSFWUpdateSuccess.Visible = false;
			// 
			// labelWSFWUpdateError
			// 
			this.labelWSFWUpdateError.AutoSize = true;
			this.labelWSFWUpdateError.ForeColor = System.Drawing.Color.Red;
			this.labelWSFWUpdateError.Location = new System.Drawing.Point(18, 70);
			this.labelWSFWUpdateError.Name = "labelWSFWUpdateError";
			this.labelWSFWUpdateError.Size = new System.Drawing.Size(115, 13);
			this.labelWSFWUpdateError.TabIndex = 3;
			this.labelWSFWUpdateError.Text = "labelWSFWUpdateError";
			this.labelWSFWUpdateError.Visible = false;
			// 
			// timerStatus
			// 
			this.timerStatus.Interval = 500;
			this.timerStatus.Tick += new System.EventHandler(this.timerStatus_Tick);
			// 
			// WSFWUpdateProgressBase
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.Name = "WSFWUpdateProgressBase";
			this.panelMain.ResumeLayout(false);
			this.panelMain.PerformLayout();
			this.ResumeLayout(false);
		}

		private System.Windows.Forms.Label labelStatus;
		private DevComponents.DotNetBar.Controls.ProgressBarX progressBar1;
		private System.Windows.Forms.Label labelWSFWUpdateSuccess;
		private System.Windows.Forms.Label labelWSFWUpdateError;
		private System.Windows.Forms.Timer timerStatus;

		#endregion
	}
}
