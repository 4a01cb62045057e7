/*
 * Lets the user pick a zip archive of datasets as one wizard step, then opens it before moving on.
 * The chosen path is kept in the owner's TempValues under FileNameKey, so BecomeActive restores it
 * when the step is shown again. Next stays enabled only while the text box names an existing file,
 * rechecked on every text change. On Next, any failure to open shows an error box and keeps the
 * user here; success stores the open archive under DSArchiveKey and switches to
 * WSZipImportComplSel.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Windows.Forms;
using Jalvanor.DatasetArchive.NBM;

namespace Jalvanor.NBM_TS {
    /// <summary>
    /// Wizard state forcing selection of zip file to import
    /// </summary>
    public class WSZipImportSelectFile : WizardStateBase {
        #region Common constants
        /// <summary>
        /// Key for selected file name (to save selection done by user)
        /// </summary>
        public const int FileNameKey = 10;

        /// <summary>
        /// Key for opened dataset archive
        /// </summary>
        public const int DSArchiveKey = 11;
        #endregion

        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// Initializes a new instance of the <see cref="WSZipImportSelectFile"/> class.
        /// </summary>
        public WSZipImportSelectFile() {
            InitializeComponent();
            // Nothing in this class enables Back again, so it stays off for this step.
            ButtonBackEnabled = false;
        }

        #region Overridings
        /// <summary>
        /// Assigns texts for current culture to all UI elements in this state
        /// </summary>
        protected override void AssignMultilingualTexts() {
            base.AssignMultilingualTexts();

            HeaderText1 = CDictionary.GetDictionaryEntry("WSZipImportSelectFileHeader1");
            HeaderText2 = CDictionary.GetDictionaryEntry("WSZipImportSelectFileHeader2");
            labelWSZipImportFile.Text = CDictionary.GetDictionaryEntry(labelWSZipImportFile.Name);
            openFileDialog.Filter = CDictionary.GetDictionaryEntry("WSZipImportFilter");
            buttonSelectFile.Text = CDictionary.GetDictionaryEntry("buttonBrowse");
        }

        /// <summary>
        /// (Dis-)enables next button depending uf file exsits
        /// </summary>
        private void EnDisableButtonNext() {
            if( System.IO.File.Exists(textBoxFile.Text) )
                ButtonNextEnabled = true;
            else
                ButtonNextEnabled = false;
            }

        /// <summary>
        /// Is called upon becoming active (again)
        /// </summary>
        public override void BecomeActive() {
            // Restores the path saved by an earlier Next click, so coming back shows the previous
            // choice.
            if( WizardOwner.TempValues.ContainsKey(FileNameKey) )
                textBoxFile.Text = (string)WizardOwner.TempValues[FileNameKey];
            // With an empty path the box stays disabled until the browse button fills and enables
            // it.
            textBoxFile.Enabled = (textBoxFile.Text != string.Empty);
            // Setting Text to the value it already holds raises no TextChanged, so the Next state
            // is set explicitly here.
            EnDisableButtonNext();
            buttonSelectFile.Focus();
        }

        /// <summary>
        /// Called when next button is clicked
        /// </summary>
        protected override void OnNextClicked() {
            // Removing first replaces any path saved on an earlier visit.
            WizardOwner.TempValues.Remove(FileNameKey);
            // The path is saved before opening, so it is kept even when the archive turns out
            // invalid.
            WizardOwner.TempValues.Add(FileNameKey, textBoxFile.Text);

            CZipDatasetArchive DSA = new CZipDatasetArchive();
            try {
                // Both catch branches return without changing state, leaving the user on this step
                // to pick another file.
                DSA.OpenArchive(textBoxFile.Text);
                }
            catch( FileNotValidException ) {
                // An archive rejected as invalid gets its own message; every other exception goes
                // to the generic branch below.
                OKBox.ShowDialog(WizardOwner, CDictionary.GetDictionaryEntry("FileNotValidText"), CDictionary.GetDictionaryEntry("MainFormTitle"), OKBox.teIcon.Error);
                return; // Retry
                }
            catch( Exception ex ) {
                // Traces only a fixed code and the exception type name, then flushes so the line
                // is written at once.
                Trace.WriteLine(@"0127" + "\t" + ex.GetType().ToString());
                Trace.Flush();
                OKBox.ShowDialog(WizardOwner, CDictionary.GetDictionaryEntry("ZipArchiveUnexpectedError"), CDictionary.GetDictionaryEntry("MainFormTitle"), OKBox.teIcon.Error);
                return; // Retry
                }

            // Stored only after a successful open, replacing any archive kept from an earlier
            // attempt.
            WizardOwner.TempValues.Remove(DSArchiveKey);
            WizardOwner.TempValues.Add(DSArchiveKey, DSA);
            // Switching state comes last, once both keys hold the current values.
            WizardOwner.ChangeState(new WSZipImportComplSel());
        }
        #endregion Overridings

        #region Event handling
        /// <summary>
        /// Handles browse button
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void buttonSelectFile_Click(object sender, System.EventArgs e) {
            // Browsing always starts in the export directory from the application settings.
            openFileDialog.InitialDirectory = CApplicationSettings.DirectoryExport;
            if( openFileDialog.ShowDialog() == DialogResult.OK ) {
                // Setting Text raises TextChanged, which rechecks whether Next may be enabled.
                textBoxFile.Text = openFileDialog.FileName;
                textBoxFile.Enabled = true;
                }
            }
        /// <summary>
        /// Handles changes of text by user
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void textBoxFile_TextChanged(object sender, System.EventArgs e) {
            // Runs on typing and on programmatic changes alike, so Next always tracks whether the
            // current path exists.
            EnDisableButtonNext();
            }
        #endregion Event handling

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing) {
            if( disposing && (components != null) ) {
                components.Dispose();
                }
            base.Dispose(disposing);
            }

        #region Designer variables
        private System.Windows.Forms.Label labelWSZipImportFile;
        private System.Windows.Forms.TextBox textBoxFile;
        private DevComponents.DotNetBar.ButtonX buttonSelectFile;
        private System.Windows.Forms.OpenFileDialog openFileDialog;
        #endregion Designer variables

        #region Designer generated code
        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent() {
            this.labelWSZipImportFile = new System.Windows.Forms.Label();
            this.textBoxFile = new System.Windows.Forms.TextBox();
            this.buttonSelectFile = new DevComponents.DotNetBar.ButtonX();
            this.openFileDialog = new System.Windows.Forms.OpenFileDialog();
            this.panelMain.SuspendLayout();
            this.SuspendLayout();
            // 
            // panelMain
            // 
            this.panelMain.Controls.Add(this.buttonSelectFile);
            this.panelMain.Controls.Add(this.textBoxFile);
            this.panelMain.Controls.Add(this.labelWSZipImportFile);
            // 
            // labelWSZipImportFile
            // 
            this.labelWSZipImportFile.AutoSize = true;
            this.labelWSZipImportFile.Location = new System.Drawing.Point(18, 15);
            this.labelWSZipImportFile.Name = "labelWSZipImportFile";
            this.labelWSZipImportFile.Size = new System.Drawing.Size(107, 13);
            this.labelWSZipImportFile.TabIndex = 0;
            this.labelWSZipImportFile.Text = "labelWSZipImportFile";
            // 
            // textBoxFile
            // 
            this.textBoxFile.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.textBoxFile.Location = new System.Drawing.Point(21, 31);
            this.textBoxFile.MaxLength = 1000;
            this.textBoxFile.Name = "textBoxFile";
            this.textBoxFile.Size = new System.Drawing.Size(412, 20);
            this.textBoxFile.TabIndex = 2;
            this.textBoxFile.TextChanged += new System.EventHandler(this.textBoxFile_TextChanged);
            // 
            // buttonSelectFile
            // 
            this.buttonSelectFile.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton;
            this.buttonSelectFile.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.buttonSelectFile.ColorScheme.DockSiteBackColorGradientAngle = 0;
            this.buttonSelectFile.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground;
            this.buttonSelectFile.Location = new System.Drawing.Point(439, 28);
            this.buttonSelectFile.Name = "buttonSelectFile";
            this.buttonSelectFile.Size = new System.Drawing.Size(90, 23);
            this.buttonSelectFile.TabIndex = 4;
            this.buttonSelectFile.Text = "...";
            this.buttonSelectFile.Click += new System.EventHandler(this.buttonSelectFile_Click);
            // 
            // WSZipImportSelectFile
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.Name = "WSZipImportSelectFile";
            this.panelMain.ResumeLayout(false);
            this.panelMain.PerformLayout();
            this.ResumeLayout(false);

        }
        #endregion Designer generated code
        }
    }
