/*
 * Asks whether an opened dataset archive is imported by picked data sets or completely, reading
 * the archive from entry 11 of WizardOwner.TempValues on activation. The picking choice moves on
 * to WSZipImportDSSelection. The complete choice writes the indices of all data sets into entry 40
 * and goes straight to WSZipImportProgress. Cancel closes the archive before ending the wizard,
 * while Back leaves it open.
 */
using System.Windows.Forms;
using Jalvanor.DatasetArchive.NBM;
using System.Collections.Generic;


namespace Jalvanor.NBM_TS
{
	/// <summary>
	/// Summary description for WSZipImportComplSel.
	/// </summary>
	public class WSZipImportComplSel : WizardStateBase
	{
		#region private variables

		/// <summary>
		/// Set in BecomeActive; the Next and Cancel handlers rely on it being set there.
		/// </summary>
		private CDatasetArchive m_DSArchive;
		private System.ComponentModel.IContainer components;
		private System.Windows.Forms.RadioButton radioButtonWSZipImportSelected;
		private System.Windows.Forms.RadioButton radioButtonWSZipImportComplete;

		#endregion

		#region constructor

		public WSZipImportComplSel()
		{
			// This call is required by the Windows Form Designer.
			InitializeComponent();
		}

		#endregion

		#region overrides

		protected override void AssignMultilingualTexts()
		{
			base.AssignMultilingualTexts();

			HeaderText1 = CDictionary.GetDictionaryEntry("WSZipImportComplSelHeader1");
			HeaderText2 = CDictionary.GetDictionaryEntry("WSZipImportComplSelHeader2");

			radioButtonWSZipImportSelected.Text = CDictionary.GetDictionaryEntry(radioButtonWSZipImportSelected.Name);
			radioButtonWSZipImportComplete.Text = CDictionary.GetDictionaryEntry(radioButtonWSZipImportComplete.Name);
		}

		public override void BecomeActive()
		{
			// The as cast yields null when entry 11 is not a CDatasetArchive, and the wizard is
			// then ended.
			m_DSArchive = WizardOwner.TempValues[11] as CDatasetArchive;			

			if (m_DSArchive == null)
			{
				// shoud already be disposed
				WizardOwner.ChangeState(null);
				return;
			}

			// Picking is preselected on every activation, so an earlier choice is not kept.
			radioButtonWSZipImportSelected.Checked = true;

			// focus
			ButtonNextFocus();
		}

		protected override void OnNextClicked()
		{
			if (radioButtonWSZipImportSelected.Checked)
			{
				// continue with old style
				WizardOwner.ChangeState(new WSZipImportDSSelection());
			}
			else
			{
				// select all data sets
				int iCountOfData = m_DSArchive.CountOfDatasets;
				// Indices run from 0 to count minus one: 3 data sets give {0, 1, 2}, and an empty
				// archive gives an empty array.
				int[] iSelectedEntries = new int[iCountOfData];

				// select all
				for (int i = 0; i < iCountOfData; i++)
					iSelectedEntries[i] = i;

                // Remove first so that Add never meets an entry 40 left from an earlier pass.
                WizardOwner.TempValues.Remove(40);
				WizardOwner.TempValues.Add(40, iSelectedEntries);
				WizardOwner.ChangeState(new WSZipImportProgress());
			}
		}

		protected override void OnBackClicked()
		{
			// continue with  file selection
			WizardOwner.ChangeState(new WSZipImportSelectFile());
		}

		protected override void OnCancelClicked()
		{
			// Only Cancel closes the archive here; Back and Next leave it open.
			m_DSArchive.CloseArchive();
			WizardOwner.ChangeState(null);
		}
		#endregion

		#region vom Designer generierter Code

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if (disposing)
			{
				if (components != null)
				{
					components.Dispose();
				}
			}
			
			base.Dispose(disposing);
		}

		#region Designer Helper Method

		private void InitializeComponent()
		{
			this.radioButtonWSZipImportSelected = new System.Windows.Forms.RadioButton();
			this.radioButtonWSZipImportComplete = new System.Windows.Forms.RadioButton();
			this.panelMain.SuspendLayout();
			this.SuspendLayout();
			// 
			// panelMain
			// 
			this.panelMain.Controls.Add(this.radioButtonWSZipImportComplete);
			this.panelMain.Controls.Add(this.radioButtonWSZipImportSelected);
			// 
			// radioButtonWSZipImportSelected
			// 
			this.radioButtonWSZipImportSelected.AutoSize = true;
			this.radioButtonWSZipImportSelected.Location = new System.Drawing.Point(18, 15);
			this.radioButtonWSZipImportSelected.Name = "radioButtonWSZipImportSelected";
			this.radioButtonWSZipImportSelected.Size = new System.Drawing.Size(183, 17);
			this.radioButtonWSZipImportSelected.TabIndex = 0;
			this.radioButtonWSZipImportSelected.TabStop = true;
			this.radioButtonWSZipImportSelected.Text = "radioButtonWSZipImportSelected";
			this.radioButtonWSZipImportSelected.UseVisualStyleBackColor = true;
			// 
			// radioButtonWSZipImportComplete
			// 
			this.radioButtonWSZipImportComplete.AutoSize = true;
			this.radioButtonWSZipImportComplete.Location = new System.Drawing.Point(18, 38);
			this.radioButtonWSZipImportComplete.Name = "radioButtonWSZipImportComplete";
			this.radioButtonWSZipImportComplete.Size = new System.Drawing.Size(185, 17);
			this.radioButtonWSZipImportComplete.TabIndex = 0;
			this.radioButtonWSZipImportComplete.TabStop = true;
			this.radioButtonWSZipImportComplete.Text = "radioButtonWSZipImportComplete";
			this.radioButtonWSZipImportComplete.UseVisualStyleBackColor = true;
			// 
			// WSZipImportComplSel
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.Name = "WSZipImportComplSel";
			this.panelMain.ResumeLayout(false);
			this.panelMain.PerformLayout();
			this.ResumeLayout(false);

		}
		#endregion

		#endregion
	}
}
