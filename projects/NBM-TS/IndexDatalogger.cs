namespace Jalvanor.NBM_TS
{
    using System.Windows.Forms;

    /// <summary>
    /// IndexDatalogger control class.
    /// </summary>
    public class IndexDatalogger : IndexBase
    {
        private System.ComponentModel.IContainer components;

        /// <summary>
        /// Constructor.
        /// </summary>
        public IndexDatalogger()
        {
            InitializeComponent();
            ButtonB5Visible = false;
            ColumnSNVisible = false;
        }

        /// <summary>
        /// Device SN.
        /// </summary>
        public string DeviceSN { set { TextB2 = value; } }

        /// <summary>
        /// Device PN.
        /// </summary>
        public string DevicePN { set { TextB1 = value; } }

        /// <summary>
        /// Calibration date.
        /// </summary>
        public string CalibrationDate { set { TextB3 = value; } }

        /// <summary>
        /// Free memory.
        /// </summary>
        public string FreeMemory { set { TextB4 = value; } }

        /// <summary>
        /// Number of databases.
        /// </summary>
        public string NoOfIndices { set { TextB5 = value; } }

        /// <summary>
        /// Assigns the multilingual texts on initializing the operator interface.
        /// </summary>
        protected override void AssignMultilingualTexts()
        {
            base.AssignMultilingualTexts();
            TextA1 = CDictionary.GetDictionaryEntry("labelIndexInfoA1DL");
            TextA2 = CDictionary.GetDictionaryEntry("labelIndexInfoA2DL");
            TextA3 = CDictionary.GetDictionaryEntry("labelIndexInfoA3DL");
            TextA4 = CDictionary.GetDictionaryEntry("labelIndexInfoA4DL");
            TextA5 = CDictionary.GetDictionaryEntry("labelIndexInfoA5DL");
        }

        /// <summary>
        /// Releases the used resources.
        /// </summary>
        /// <param name="disposing">True to release managed resources.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
                components.Dispose();
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            this.SuspendLayout();
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.Name = "IndexDatalogger";
            this.ResumeLayout(false);
            this.PerformLayout();
        }
    }
}
