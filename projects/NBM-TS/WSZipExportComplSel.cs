/*
 * Chooses which datasets the zip export covers: those passed in as StartParameters[0], an int
 * array of archive indices, or every dataset of the archive. The choice is stored in TempValues
 * under CheckedKey and restored when the state becomes active again. The resulting index array
 * goes into TempValues under WSZipExportProgress.IndicesArrayKey, where the progress state reads
 * it. The wizard then moves on to WSZipExportSelectFile.
 */
namespace Jalvanor.NBM_TS
{
    using System.Collections.Generic;
    using System.Windows.Forms;


    public class WSZipExportComplSel : WizardStateBase
    {
        /// <summary>
        /// These are the values stored under CheckedKey. The code here writes only
        /// RadioButtonSelDatasetsChecked (2) and RadioButtonArchiveChecked (4).
        /// </summary>
        public const int RadioButtonSelDatasetsDisabled = 0; // Selected datasets button disabled
        public const int RadioButtonSelDatasetsEnabled = 1;  // Selected datasets button enabled
        public const int RadioButtonSelDatasetsChecked = 2;  // Selected datasets button checked
        public const int RadioButtonArchiveChecked = 4;      // Archive button checked

        public const int CheckedKey = 10; // Dictionary key for checked button

        /// <summary>
        /// Holds the indices from the start parameter. When a later activation brings no start
        /// parameter, the value from an earlier activation is kept.
        /// </summary>
        private int[] m_anIndices;

        private System.ComponentModel.IContainer components;
        private System.Windows.Forms.RadioButton radioButtonWSZipExportArchive;
        private System.Windows.Forms.RadioButton radioButtonWSZipExportDatasets;

        public WSZipExportComplSel()
        {
            this.InitializeComponent();

            this.ButtonBackEnabled = false;
        } // WSZipExportComplSel

        protected override void AssignMultilingualTexts()
        {
            base.AssignMultilingualTexts();

            this.HeaderText1 = CDictionary.GetDictionaryEntry("WSZipExportComplSelHeader1");
            this.HeaderText2 = CDictionary.GetDictionaryEntry("WSZipExportComplSelHeader2");

            this.radioButtonWSZipExportDatasets.Text = CDictionary.GetDictionaryEntry(this.radioButtonWSZipExportDatasets.Name);
            this.radioButtonWSZipExportArchive.Text = CDictionary.GetDictionaryEntry(this.radioButtonWSZipExportArchive.Name);
        } // AssignMultilingualTexts


        public override void BecomeActive()
        {
            if (null != this.WizardOwner.StartParameters && 0 != ((object[])this.WizardOwner.StartParameters).Length)
                this.m_anIndices = ((object[])this.WizardOwner.StartParameters)[0] as int[];

            // With no selection handed in, the datasets option is unavailable and the whole
            // archive is the only choice.
            if (null == this.m_anIndices || 0 == this.m_anIndices.Length)
            {
                this.radioButtonWSZipExportDatasets.Enabled = false;
                this.radioButtonWSZipExportArchive.Checked = true;
            }
            else if (this.WizardOwner.TempValues.ContainsKey(WSZipExportComplSel.CheckedKey) &&
                     4 == (int)this.WizardOwner.TempValues[WSZipExportComplSel.CheckedKey])
            {
                // The stored 4 is RadioButtonArchiveChecked, so an earlier choice of the whole
                // archive wins over the default.
                this.radioButtonWSZipExportArchive.Checked = true;
            }
            else
            {
                this.radioButtonWSZipExportDatasets.Checked = true;
            }

            base.ButtonNextFocus();
        } // BecomeActive

        protected override void OnNextClicked()
        {
            int[] anIndices = null;

            // The old choice is removed first so that the following Add does not meet an existing
            // key.
            this.WizardOwner.TempValues.Remove(WSZipExportComplSel.CheckedKey);
            if (this.radioButtonWSZipExportDatasets.Checked)
            {
                this.WizardOwner.TempValues.Add(WSZipExportComplSel.CheckedKey, WSZipExportComplSel.RadioButtonSelDatasetsChecked);
                anIndices = this.m_anIndices;
            } // if
            else if (this.radioButtonWSZipExportArchive.Checked)
            {
                this.WizardOwner.TempValues.Add(WSZipExportComplSel.CheckedKey, WSZipExportComplSel.RadioButtonArchiveChecked);

                // For the whole archive the indices run from 0 to count-1; a count of 3 gives {0,
                // 1, 2}.
                int nCount = CSharedObjects.DatasetArchive.CountOfDatasets;
                anIndices = new int[nCount];
                for (int nIndex = 0; nIndex < nCount; nIndex++)
                {
                    anIndices[nIndex] = nIndex;
                } // for
            } // else


            // Removing before adding keeps the key unique here too.
            this.WizardOwner.TempValues.Remove(WSZipExportProgress.IndicesArrayKey);
            this.WizardOwner.TempValues.Add(WSZipExportProgress.IndicesArrayKey, anIndices);

            this.WizardOwner.ChangeState(new WSZipExportSelectFile());
        } // OnNextClicked

        protected override void Dispose(bool disposing)
        {
            if (disposing && null != this.components)
                this.components.Dispose();

            base.Dispose(disposing);
        } // Dispose

        private void InitializeComponent()
        {
            this.radioButtonWSZipExportArchive = new System.Windows.Forms.RadioButton();
            this.radioButtonWSZipExportDatasets = new System.Windows.Forms.RadioButton();
            this.panelMain.SuspendLayout();
            this.SuspendLayout();
            // 
            // panelMain
            // 
            this.panelMain.Controls.Add(this.radioButtonWSZipExportArchive);
            this.panelMain.Controls.Add(this.radioButtonWSZipExportDatasets);
            // 
            // radioButtonWSZipExportArchive
            // 
            this.radioButtonWSZipExportArchive.AutoSize = true;
            this.radioButtonWSZipExportArchive.Location = new System.Drawing.Point(18, 38);
            this.radioButtonWSZipExportArchive.Name = "radioButtonWSZipExportArchive";
            this.radioButtonWSZipExportArchive.Size = new System.Drawing.Size(178, 17);
            this.radioButtonWSZipExportArchive.TabIndex = 3;
            this.radioButtonWSZipExportArchive.TabStop = true;
            this.radioButtonWSZipExportArchive.Text = "radioButtonWSZipExportArchive";
            this.radioButtonWSZipExportArchive.UseVisualStyleBackColor = true;
            // 
            // radioButtonWSZipExportDatasets
            // 
            this.radioButtonWSZipExportDatasets.AutoSize = true;
            this.radioButtonWSZipExportDatasets.Location = new System.Drawing.Point(18, 15);
            this.radioButtonWSZipExportDatasets.Name = "radioButtonWSZipExportDatasets";
            this.radioButtonWSZipExportDatasets.Size = new System.Drawing.Size(184, 17);
            this.radioButtonWSZipExportDatasets.TabIndex = 2;
            this.radioButtonWSZipExportDatasets.TabStop = true;
            this.radioButtonWSZipExportDatasets.Text = "radioButtonWSZipExportDatasets";
            this.radioButtonWSZipExportDatasets.UseVisualStyleBackColor = true;
            // 
            // WSZipExportComplSel
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Name = "WSZipExportComplSel";
            this.panelMain.ResumeLayout(false);
            this.panelMain.PerformLayout();
            this.ResumeLayout(false);
        } // InitializeComponent
    } // WSZipExportComplSel
} // Jalvanor.NBM_TS
