/*
 * Task view for a DB file that records whether it is the active view and, while active, shows the
 * no-dataset message when no dataset is set, leaving the display itself to the base class.
 */
namespace Jalvanor.NBM_TS
{
    /// <summary>
    /// Holds dynamic Task View information for a DB file.
    /// </summary>
    public class TaskViewInfoDB : TaskViewInfoBase
    {
        private System.ComponentModel.IContainer components;

        #region Constructor

        public TaskViewInfoDB()
        {
            InitializeComponent();
        }

        #endregion

        #region Event implementations

        public override void BecomeActive()
        {
            // The flag is set first so that dataset changes arriving while this view is shown can
            // update the message.
            m_fActive = true;
            if (m_DatasetToDisplay == null)
                LabelMsgsText = CDictionary.GetDictionaryEntry("labelMsgsNoDataset");

            DisplayDataset();
        }

        public override bool BecomeInactive()
        {
            ClearPictureBoxes();

            // Clearing the flag stops DatasetToDisplayChanged from touching the label while
            // another view is shown.
            m_fActive = false;

            return true; // allow change
        }

        public override void DatasetToDisplayChanged(Datasets.NBM.CDataset Dataset)
        {
            // Only an active view changes the message, and only for a null dataset; the base call
            // runs in every case.
            if (m_fActive)
            {
                if (Dataset == null)
                    LabelMsgsText = CDictionary.GetDictionaryEntry("labelMsgsNoDataset");
            }

            base.DatasetToDisplayChanged(Dataset);
        }

        #endregion

        #region Component Designer generated code

        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            components = new System.ComponentModel.Container();
        }

        #endregion
    }
}
