/*
 * Runs the zip export as soon as the state becomes active. The datasets whose indices are stored
 * under IndicesArrayKey are copied into a new dataset archive file in a temporary folder. FastZip
 * then packs that folder into the zip file whose path is the string stored under key 30. Both
 * phases drive one progress bar through m_nExportCounter, first once per dataset, then once per
 * zipped file. Application.DoEvents keeps the page repainting, and m_fClosingNotAllowed is true
 * only while the export runs.
 */
namespace Jalvanor.NBM_TS
{
    using Jalvanor.Datasets.NBM;
    using Jalvanor.DatasetArchive.NBM;
    using ICSharpCode.SharpZipLib.Core;
    using ICSharpCode.SharpZipLib.Zip;
    using System;
    using System.Collections.Generic;
    using System.Diagnostics;
    using System.IO;
    using System.Windows.Forms;

    using DevComponents.DotNetBar.Controls;
    
    public class WSZipExportProgress : WizardStateBase
    {
        public const int IndicesArrayKey      = 40; // Dictionary key for the indices array

        private bool m_fClosingNotAllowed;
        private int m_nExportCounter;

        private System.ComponentModel.IContainer components;
        private System.Windows.Forms.Label labelWSZipExportFinished;
        private DevComponents.DotNetBar.Controls.ProgressBarX progressBar;
        private System.Windows.Forms.Label labelStatus;

        public WSZipExportProgress()
        {
            this.InitializeComponent();

            this.ButtonBackEnabled   = false;
            this.ButtonCancelEnabled = false;
            this.ButtonNextEnabled   = false;

        } // WSZipExportProgress

        protected override void AssignMultilingualTexts()
        {
            base.AssignMultilingualTexts();

            this.HeaderText1 = CDictionary.GetDictionaryEntry("WSZipExportProgessHeader1");
            this.HeaderText2 = String.Empty;

            this.labelWSZipExportFinished.Text = CDictionary.GetDictionaryEntry(this.labelWSZipExportFinished.Name);

            this.ButtonNextText = CDictionary.GetDictionaryEntry("buttonWSZipExportFinish");
        } // AssignMultilingualTexts

        /// <summary>
        /// The bar's Value is the raw count. The percent text is computed against the current
        /// Maximum: 3 of 8 gives 300 / 8 = 37.5, shown as 37 %.
        /// </summary>
        private int ProgressBarValue
        {
            set
            {
                int nPercent = (int)((float)value * 100f / this.progressBar.Maximum);
                this.progressBar.Value = value;
                this.progressBar.Text = nPercent.ToString() + " %";
            } // set
        } // ProgressBarValue

        public override void BecomeActive()
        {
            this.labelStatus.Text = String.Empty;

            // Cleared first so the early exits below leave the wizard closable.
            this.m_fClosingNotAllowed = false;

            string sZipFilePath = this.WizardOwner.TempValues[30] as string;
            // Without a target path or without indices nothing is exported and the wizard ends at
            // once.
            if (null == sZipFilePath)
            {
                this.WizardOwner.ChangeState(null);
                return;
            } // if

            int[] anIndices = this.WizardOwner.TempValues[WSZipExportProgress.IndicesArrayKey] as int[];
            if (null == anIndices || 0 == anIndices.Length)
            {
                this.WizardOwner.ChangeState(null);
                return;
            } // if

            // Lets the page paint before the export occupies the UI thread.
            Application.DoEvents();

            this.m_fClosingNotAllowed = true;

            string TempDir = Path.GetTempPath();
            TempDir += @"\NBM_TS_ZipExportDB";
            if (TempDir.EndsWith(@"\"))
                TempDir = TempDir.Remove(TempDir.Length - 1, 1);

            try
            {
                // A folder left over from an earlier run is wiped so the zip holds only the files
                // written now.
                if (Directory.Exists(TempDir))
                    Directory.Delete(TempDir, true);
                Directory.CreateDirectory(TempDir);

                this.ExportDSs(TempDir, sZipFilePath, anIndices);

                if (Directory.Exists(TempDir))
                    Directory.Delete(TempDir, true);

                this.labelWSZipExportFinished.Visible = true;
            } // try
            catch (Exception Exc)
            {
                // Any failure in creating, filling or zipping ends here. Only the exception type
                // is traced and the user sees a message. The finished label stays hidden, and the
                // temporary folder is left for the next run to wipe.
                Trace.WriteLine("0138\t" + Exc.GetType().ToString());
                Trace.Flush();

                OKBox.ShowDialog(this, CDictionary.GetDictionaryEntry("WSZipExportCreateZipError"),
                                 CDictionary.GetDictionaryEntry("MainFormTitle"), OKBox.teIcon.Information);
            } // catch

            this.m_fClosingNotAllowed = false;

            // Next is enabled whether the export succeeded or failed, and clicking it ends the
            // wizard.
            this.ButtonNextEnabled = true;
        } // BecomeActive

        public override bool OnWizardClosing()
        {
            return this.m_fClosingNotAllowed;
        } // OnWizardClosing

        protected override void OnNextClicked()
        {
            this.WizardOwner.ChangeState(null);
        } // OnNextClicked

        private void ExportDSs(string TempDir, string ZipFilePath, int[] Indices)
        {
            this.labelStatus.Text = CDictionary.GetDictionaryEntry("WSZipExportCreateTempDB");

            this.progressBar.Maximum = Indices.Length;
            this.m_nExportCounter = 0;

            Application.DoEvents();

            string TempDBPath = TempDir;
            // The archive file is named after the zip file: results.zip gives results.nbd in the
            // temporary folder.
            TempDBPath += @"\" + Path.GetFileNameWithoutExtension(ZipFilePath) + ".nbd";

            CFileDatasetArchive TempDBArchive = new CFileDatasetArchive();
            TempDBArchive.CreateArchive(TempDBPath);
            {
                CDataset Dataset;
                for (int nIndex = 0; nIndex < Indices.Length; nIndex++)
                {
                    Dataset = CSharedObjects.DatasetArchive.GetDataset(Indices[nIndex]);
                    // A dataset that cannot be read is skipped but still counted, so the bar still
                    // reaches its maximum.
                    if (null != Dataset)
                        TempDBArchive.StoreDataset(Dataset);

                    this.ProgressBarValue = ++this.m_nExportCounter;

                    Application.DoEvents();
                } // for
            }

            this.labelStatus.Text = CDictionary.GetDictionaryEntry("WSZipExportCreateZip");

            // The value goes back to 0 before Maximum switches to the archive's file count, so the
            // bar never holds a value above the new maximum.
            this.m_nExportCounter = 0;
            this.ProgressBarValue = 0;
            this.progressBar.Maximum = TempDBArchive.NumberOfFiles;
            
            Application.DoEvents();

            TempDBArchive.CloseArchive();

            TempDBArchive = null;

            FastZipEvents ze = new FastZipEvents();
            ze.ProcessFile += this.HandleFZEProcessFile;

            FastZip Zipper = new FastZip(ze);
            // Packs the whole temporary folder into the zip path, subfolders included and with no
            // file filter. Each file processed raises ProcessFile, handled by
            // HandleFZEProcessFile.
            Zipper.CreateZip(ZipFilePath, TempDir, true, null);
        } // ExportDSs

        private void HandleFZEProcessFile(object sender, ScanEventArgs e)
        {
            // Advances the bar by one per file FastZip processes and lets the page repaint.
            this.ProgressBarValue = ++this.m_nExportCounter;

            Application.DoEvents();
        } // HandleFZEProcessFile

        protected override void Dispose(bool disposing)
        {
            if (disposing && null != this.components)
                this.components.Dispose();

            base.Dispose(disposing);
        } // Dispose

        private void InitializeComponent()
        {
            this.labelWSZipExportFinished = new System.Windows.Forms.Label();
            this.progressBar = new DevComponents.DotNetBar.Controls.ProgressBarX();
            this.labelStatus = new System.Windows.Forms.Label();
            this.panelMain.SuspendLayout();
            this.SuspendLayout();
            // 
            // panelMain
            // 
            this.panelMain.Controls.Add(this.labelStatus);
            this.panelMain.Controls.Add(this.progressBar);
            this.panelMain.Controls.Add(this.labelWSZipExportFinished);
            // 
            // labelWSZipExportFinished
            // 
            this.labelWSZipExportFinished.AutoSize = true;
            this.labelWSZipExportFinished.Location = new System.Drawing.Point(18, 185);
            this.labelWSZipExportFinished.Name = "labelWSZipExportFinished";
            this.labelWSZipExportFinished.Size = new System.Drawing.Size(131, 13);
            this.labelWSZipExportFinished.TabIndex = 3;
            this.labelWSZipExportFinished.Text = "labelWSZipExportFinished";
            this.labelWSZipExportFinished.Visible = false;
            // 
            // progressBar
            // 
            this.progressBar.Location = new System.Drawing.Point(21, 31);
            this.progressBar.Name = "progressBar";
            this.progressBar.Size = new System.Drawing.Size(417, 23);
            this.progressBar.TabIndex = 4;
            this.progressBar.Text = "0 %";
            this.progressBar.TextVisible = true;
            // 
            // labelStatus
            // 
            this.labelStatus.AutoSize = true;
            this.labelStatus.Location = new System.Drawing.Point(18, 15);
            this.labelStatus.Name = "labelStatus";
            this.labelStatus.Size = new System.Drawing.Size(59, 13);
            this.labelStatus.TabIndex = 5;
            this.labelStatus.Text = "labelStatus";
            // 
            // WSZipExportProgress
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Name = "WSZipExportProgress";
            this.panelMain.ResumeLayout(false);
            this.panelMain.PerformLayout();
            this.ResumeLayout(false);
        } // InitializeComponent
    } // WSZipExportProgress
} // Jalvanor.NBM_TS
