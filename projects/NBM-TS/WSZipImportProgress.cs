using System;
using System.ComponentModel;
using System.Windows.Forms;

using Jalvanor.DatasetArchive.NBM;
using Jalvanor.Datasets.NBM;
using Jalvanor.NBM_TS;


namespace Jalvanor.NBM_TS
    {
    /// <summary>
    /// <see cref="WSZipImportProgress"/> imports zip selected datasets into the loaded archive
    /// </summary>

    public class WSZipImportProgress : WizardStateBase
        {
        #region consts

        /// <summary>
        /// key of the array of selected indices in "TempValues"
        /// </summary>
        public const int IndicesArrayKey = 40;
        #endregion   // consts

        #region Fields and Properties

        /// <summary>
        /// reference to the "other" archive, "TempValues"[11]
        /// </summary>
        private  CDatasetArchive m_DSArchive = null;
        
        /// <summary>
        /// Set to true while closing the wizard is forbidden!
        /// </summary>
        private bool m_fClosingNotAllowed = false;

        #endregion    // Fields and Properties

        #region Construction / destruction

        /// <summary>
        /// Constructor.
        /// </summary>
        public WSZipImportProgress()
            {
            InitializeComponent();

            // Do not leave this state by "back" or "cancel"!
            // Wait for finish ...
            ButtonBackEnabled = false;
            ButtonCancelEnabled = false;
            ButtonNextEnabled = false;
            
            }

        #endregion  // Construction / destruction


        #region Event Handler Overrides

        // ------------------
        // Protected methods
        // ------------------
        // --------------------
        protected override void AssignMultilingualTexts()
        // --------------------
            {
            base.AssignMultilingualTexts();

            HeaderText1 = CDictionary.GetDictionaryEntry("WSZipImportProgressHeader1");
            HeaderText2 = String.Empty;
            
            ButtonNextText = CDictionary.GetDictionaryEntry("buttonWSZipImportFinish");
            }

        // ---------------
        // public methods
        // ---------------

        // --------------------
        public override void BecomeActive()
        // --------------------
            {
            // Leaving this state is allowed until the transfer starts
            m_fClosingNotAllowed = false;

            m_DSArchive = WizardOwner.TempValues[11] as CDatasetArchive;
            if (m_DSArchive == null)
                {
                WizardOwner.ChangeState(null);
                return;
                }


            // get an array of indices
            int[] indicesArray = WizardOwner.TempValues[IndicesArrayKey] as int[];
            if (indicesArray == null) 
                {
                WizardOwner.ChangeState(null);   // should never happen
                return;
                }
            if (indicesArray.Length == 0)
                {
                WizardOwner.ChangeState(null);   // should never happen
                return;
                }

            // closing is not allowed while the transfer is running
            m_fClosingNotAllowed = true;

            int maximum = indicesArray.Length;

            // progress bar
            progressBar.Value = 0;
            progressBar.Minimum = 0;
            progressBar.Maximum = maximum;
            
            progressBar.Text = "0 / " + maximum;


            // this is written to the progress bar
            Application.DoEvents();

            // ****************
            // do the transfer!
            // ****************
            CDataset DS;
            int transfered = 0;
            int alreadyExisted = 0;
            for (int i = 0; i < maximum; i++)
                {
                DS = m_DSArchive.GetDataset(indicesArray[i]);

                if (DS != null)
                    {
                    if (!CSharedObjects.DatasetArchive.DatasetExists(DS.MD5Hash128Bit))
                        {
                        CSharedObjects.DatasetArchive.StoreDataset(DS);
                        transfered++;
                        }
                    else
                        alreadyExisted++;

                    progressBar.Text = (i + 1) + " / " + maximum;
                    progressBar.Value = (i + 1);
                    Application.DoEvents();
                    }
                }

            // Done
            string strText = CDictionary.GetDictionaryEntry("XDatasetsImported");
            strText = strText.Replace("$01$", transfered.ToString());
            if (alreadyExisted > 0)
                {
                strText += "\n" + CDictionary.GetDictionaryEntry("XDatasetsAlreadyExist");
                strText = strText.Replace("$01$", alreadyExisted.ToString());
                }
            labelWSZipImportFinished.Text = strText;
            labelWSZipImportFinished.Visible = true;

            // closing allowed
            m_fClosingNotAllowed = false;

            ButtonNextEnabled = true;

            // notify that the archive was modified
            CSharedObjects.DatasetArchive.OnDatasetArchiveModified();

            }

        //
        // Event handler overrides
        // =======================

        // ----------------------------
        public override bool OnWizardClosing()
        // ----------------------------
            {
            // while this state can not be left
            // do not close the archive ...
            if (!m_fClosingNotAllowed)
                {
                if (m_DSArchive != null)
                    {
                    m_DSArchive.CloseArchive();
                    //
                    // (Do not start export archive here, because in the state to be left
                    //  another archive can be open)
                    }
                }

            return m_fClosingNotAllowed;
            }

        // ------------------------
        protected override void OnNextClicked()
        // ------------------------
            {
            // Close wizard...
            WizardOwner.ChangeState(null);
            }
        #endregion   // Event Handlers Overrides

        #region Dispose

        // --------------------------------------
        protected override void Dispose(bool disposing)
        // --------------------------------------
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #endregion   // Dispose

        #region Boilerplate generated by Visual Studio

        /// <summary>
        /// Required designer variable.
        /// </summary>
        private IContainer components = null;
        private DevComponents.DotNetBar.Controls.ProgressBarX progressBar;
        private Label labelWSZipImportFinished;
        
        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.progressBar = new DevComponents.DotNetBar.Controls.ProgressBarX();
            this.labelWSZipImportFinished = new System.Windows.Forms.Label();
            this.panelMain.SuspendLayout();
            this.SuspendLayout();
            // 
            // panelMain
            // 
            this.panelMain.Controls.Add(this.labelWSZipImportFinished);
            this.panelMain.Controls.Add(this.progressBar);
            // 
            // progressBar
            // 
            this.progressBar.Location = new System.Drawing.Point(21, 31);
            this.progressBar.Name = "progressBar";
            this.progressBar.Size = new System.Drawing.Size(417, 23);
            this.progressBar.TabIndex = 1;
            this.progressBar.Text = "0 / 0";
            this.progressBar.TextVisible = true;
            // 
            // labelWSZipImportFinished
            // 
            this.labelWSZipImportFinished.AutoSize = true;
            this.labelWSZipImportFinished.Location = new System.Drawing.Point(18, 185);
            this.labelWSZipImportFinished.Name = "labelWSZipImportFinished";
            this.labelWSZipImportFinished.Size = new System.Drawing.Size(130, 13);
            this.labelWSZipImportFinished.TabIndex = 2;
            this.labelWSZipImportFinished.Text = "labelWSZipImportFinished";
            this.labelWSZipImportFinished.Visible = false;
            // 
            // WSZipImportProgress
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.Name = "WSZipImportProgress";
            this.panelMain.ResumeLayout(false);
            this.panelMain.PerformLayout();
            this.ResumeLayout(false);

        }


        #endregion
        #endregion Boilerplate generated by Visual Studio
        }
    }
