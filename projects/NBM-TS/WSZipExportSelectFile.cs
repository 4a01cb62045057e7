/*
 * Lets the user pick the target file of a zip export and keeps that path in WizardOwner.TempValues
 * under FileNameKey, so it returns when this state becomes active again. The path comes from the
 * browse dialog or from typing, and every text change rechecks whether Next may be enabled. Both
 * Back and Next store the current text before changing state.
 */
using System;
using System.Windows.Forms;
using DevComponents.DotNetBar;
using System.Collections.Generic;


namespace Jalvanor.NBM_TS
{
	/// <summary>
	/// Summary description for WSZipExportSelectFile.
	/// </summary>
	public class WSZipExportSelectFile : WizardStateBase
	{
		#region Constants

		/// <summary>
		/// Key in WizardOwner.TempValues under which this state stores the chosen path and reads it
		/// back.
		/// </summary>
		public const int FileNameKey = 30;

		#endregion

		#region private variables

		private System.ComponentModel.IContainer components;
		private SaveFileDialog saveFileDialog;
		private DevComponents.DotNetBar.ButtonX buttonSelectFile;
		private TextBox textBoxFile;
		private Label labelWSZipExportFile;

		#endregion

		#region constructor

		public WSZipExportSelectFile()
		{
			// This call is required by the Windows Form Designer.
			InitializeComponent();
		}

		#endregion

		#region overrides

		protected override void AssignMultilingualTexts()
		{
			base.AssignMultilingualTexts();

			HeaderText1 = CDictionary.GetDictionaryEntry("WSZipExportSelectFileHeader1");
			HeaderText2 = CDictionary.GetDictionaryEntry("WSZipExportSelectFileHeader2");
			saveFileDialog.Filter = CDictionary.GetDictionaryEntry("WSZipExportFilter");

			buttonSelectFile.Text = CDictionary.GetDictionaryEntry("buttonBrowse");
			labelWSZipExportFile.Text = CDictionary.GetDictionaryEntry(labelWSZipExportFile.Name);
		}

		private void EnDisableButtonNext()
		{
			bool iEnableNext = false;

			try
			{
				// An empty or malformed path makes GetDirectoryName throw or return null, and both
				// cases leave the flag false. For example, C:\Export\data.zip enables Next only if
				// C:\Export exists; the file itself need not exist.
				iEnableNext = System.IO.Directory.Exists(System.IO.Path.GetDirectoryName(textBoxFile.Text));
			}
			catch
			{
			}

			ButtonNextEnabled = iEnableNext;
		}

		public override void BecomeActive()
		{
			if (WizardOwner.TempValues.ContainsKey(FileNameKey))
			{
				textBoxFile.Text = (string)WizardOwner.TempValues[FileNameKey];
			}

			// The box stays disabled while empty, so the first path has to come from the browse
			// dialog.
			textBoxFile.Enabled = (textBoxFile.Text != string.Empty);				

			// en- or disable button next
			EnDisableButtonNext();

			// focus
			buttonSelectFile.Focus();
		}

		protected override void OnBackClicked()
		{            
            // Remove first so that Add never meets an existing FileNameKey entry.
            WizardOwner.TempValues.Remove(FileNameKey);
			WizardOwner.TempValues.Add(FileNameKey, textBoxFile.Text);

			// Back to the choice between the marked datasets and the whole database, whichever
			// was chosen; WSZipExportComplSel shows it again from entry 10.
			WizardOwner.ChangeState(new WSZipExportComplSel());

		}

		protected override void OnNextClicked()
		{
            WizardOwner.TempValues.Remove(FileNameKey);
			WizardOwner.TempValues.Add(FileNameKey, textBoxFile.Text);

			WizardOwner.ChangeState(new WSZipExportProgress());
		}
		#endregion			

		#region event handlers

		private void buttonSelectFile_Click(System.Object sender,System.EventArgs e)
		{
			saveFileDialog.FileName = string.Empty;
			saveFileDialog.InitialDirectory = CApplicationSettings.DirectoryExport;

			if (saveFileDialog.ShowDialog() == DialogResult.OK)
			{
				// Setting Text raises TextChanged, which rechecks Next.
				textBoxFile.Text = saveFileDialog.FileName;
				textBoxFile.Enabled = true;
			}

		}

		private void textBoxFile_TextChanged(System.Object sender,System.EventArgs e)
		{
			EnDisableButtonNext();
		}

		#endregion

		#region vom Designer generierter Code
		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose(bool disposing)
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
			this.saveFileDialog = new SaveFileDialog();
			this.buttonSelectFile = new DevComponents.DotNetBar.ButtonX();
			this.textBoxFile = new System.Windows.Forms.TextBox();
			this.labelWSZipExportFile = new System.Windows.Forms.Label();
			this.panelMain.SuspendLayout();
			this.SuspendLayout();
			// 
			// panelMain
			// 
			this.panelMain.Controls.Add(this.buttonSelectFile);
			this.panelMain.Controls.Add(this.textBoxFile);
			this.panelMain.Controls.Add(this.labelWSZipExportFile);
			// 
			// buttonSelectFile
			// 
			this.buttonSelectFile.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton;
			this.buttonSelectFile.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
			this.buttonSelectFile.ColorScheme.DockSiteBackColorGradientAngle = 0;
			this.buttonSelectFile.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground;
			this.buttonSelectFile.Location = new System.Drawing.Point(439, 28);
			this.buttonSelectFile.Name = "buttonSelectFile";
			this.buttonSelectFile.Size = new System.Drawing.Size(90, 23);
			this.buttonSelectFile.TabIndex = 7;
			this.buttonSelectFile.Text = "...";
			this.buttonSelectFile.Click += new System.EventHandler(this.buttonSelectFile_Click);
			// 
			// textBoxFile
			// 
			this.textBoxFile.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
			this.textBoxFile.Location = new System.Drawing.Point(21, 31);
			this.textBoxFile.MaxLength = 1000;
			this.textBoxFile.Name = "textBoxFile";
			this.textBoxFile.Size = new System.Drawing.Size(412, 20);
			this.textBoxFile.TabIndex = 6;
			this.textBoxFile.TextChanged += new System.EventHandler(this.textBoxFile_TextChanged);
			// 
			// labelWSZipExportFile
			// 
			this.labelWSZipExportFile.AutoSize = true;
			this.labelWSZipExportFile.Location = new System.Drawing.Point(18, 15);
			this.labelWSZipExportFile.Name = "labelWSZipExportFile";
			this.labelWSZipExportFile.Size = new System.Drawing.Size(108, 13);
			this.labelWSZipExportFile.TabIndex = 5;
			this.labelWSZipExportFile.Text = "labelWSZipExportFile";
			// 
			// WSZipExportSelectFile
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.Name = "WSZipExportSelectFile";
			this.panelMain.ResumeLayout(false);
			this.panelMain.PerformLayout();
			this.ResumeLayout(false);

		}
		#endregion

		#endregion
	}
}
