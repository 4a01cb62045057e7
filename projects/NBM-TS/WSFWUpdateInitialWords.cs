/*
 * First page of the firmware update wizard: the warning to download results and setups before the
 * update. Next goes on to the file selection, Cancel leaves the wizard; there is no way back. The
 * wizard's StartParameters (firmware running, bootloader version, device type) stay untouched
 * for the later states.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace Jalvanor.NBM_TS
{
	public class WSFWUpdateInitialWords : WizardStateBase
	{
		#region ctor
		/// <summary>
		/// The designer layout is built first, then Back is disabled.
		/// </summary>
		public WSFWUpdateInitialWords()
		{
			InitializeComponent();
			this.ButtonBackEnabled = false;
		}
		#endregion

		#region Overrides
		/// <summary>
		/// The base texts are set first, then this page's headers. The label's dictionary key is
		/// its control Name, so renaming the control changes the text it gets.
		/// </summary>
		protected override void AssignMultilingualTexts()
		{
			base.AssignMultilingualTexts();

			this.HeaderText1 = CDictionary.GetDictionaryEntry("WSFWUpdateInitialWordsHeader1");
			this.HeaderText2 = CDictionary.GetDictionaryEntry("WSFWUpdateInitialWordsHeader2");

			this.labelWSFWUpdateInitialWords01.Text = CDictionary.GetDictionaryEntry(this.labelWSFWUpdateInitialWords01.Name);
		}

		public override void BecomeActive()
		{
			// Only the focus is set; the page has no inputs to reset.
			this.ButtonNextFocus();
		}
		#endregion

		// ---------------------------------------------------------------------------------------------
		#region State stuff
		protected override void OnNextClicked()
		{
			// Each click builds a new selection state; this page keeps no reference to it.
			this.WizardOwner.ChangeState(new WSFWUpdateSelectFile());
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
			this.labelWSFWUpdateInitialWords01 = new System.Windows.Forms.Label();
			this.panelMain.SuspendLayout();
			this.SuspendLayout();
			// 
			// panelMain
			// 
			this.panelMain.Controls.Add(this.labelWSFWUpdateInitialWords01);
			// 
			// labelWSFWUpdateInitialWords01
			// 
			this.labelWSFWUpdateInitialWords01.AutoSize = true;
			this.labelWSFWUpdateInitialWords01.Location = new System.Drawing.Point(18, 15);
			this.labelWSFWUpdateInitialWords01.Name = "labelWSFWUpdateInitialWords01";
			this.labelWSFWUpdateInitialWords01.Size = new System.Drawing.Size(150, 13);
			this.labelWSFWUpdateInitialWords01.TabIndex = 0;
			this.labelWSFWUpdateInitialWords01.Text = "labelWSFWUpdateInitialWords01";
			// 
			// WSFWUpdateInitialWords
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.Name = "WSFWUpdateInitialWords";
			this.panelMain.ResumeLayout(false);
			this.panelMain.PerformLayout();
			this.ResumeLayout(false);
		}

		/// <summary>
		/// The single text label. Its designer text is replaced at run time by the dictionary
		/// entry.
		/// </summary>
		private System.Windows.Forms.Label labelWSFWUpdateInitialWords01;

		#endregion
	}
}
