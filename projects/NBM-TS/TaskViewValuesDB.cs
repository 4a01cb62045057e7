using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

using Jalvanor.Datasets.NBM;


namespace Jalvanor.NBM_TS
{
	public class TaskViewValuesDB : TaskViewValuesBase
	{
        //-------------------------------------------------------------------------
		#region Constructor, Dispose etc.

        //-------------------------------------------------------------------------
        public TaskViewValuesDB()
        //-------------------------------------------------------------------------
        {   // This call is required by the Windows Form Designer.
            InitializeComponent();
        }

        //-------------------------------------------------------------------------
        //-------------------------------------------------------------------------
        public override void BecomeActive()
        {   // Base class does registration to events and update on own view
            m_fActive = true;

            if ( m_DatasetToDisplay == null )
            {   // Show that can't do any update at all
                LabelMsgsText = CDictionary.GetDictionaryEntry ("labelMsgsNoDataset");
            }

            DisplayDataset ();
        }

        //-------------------------------------------------------------------------
        //-------------------------------------------------------------------------
        public override bool BecomeInactive()
        {   // Base class does unregistering from events and other things

            m_fActive = false;
            return true;
        }

        //-------------------------------------------------------------------------
        //-------------------------------------------------------------------------
        public override void DatasetToDisplayChanged( CDataset Dataset )
        {
            if ( m_fActive && Dataset == null )
            {   // Show that can't do any update at all
                LabelMsgsText = CDictionary.GetDictionaryEntry ("labelMsgsNoDataset");
            }

            base.DatasetToDisplayChanged (Dataset);
        }

        //-------------------------------------------------------------------------
        //-------------------------------------------------------------------------
        protected override void Dispose( bool disposing )
        {
            if( disposing )
            {
                if(components != null)
                {
                    components.Dispose();
                }
            }

            base.Dispose( disposing );
        }

        #endregion	// Constructor, Dispose etc.

        //-------------------------------------------------------------------------
        #region Component Designer generated code

        //-------------------------------------------------------------------------
        // Required method for Designer support - do not modify
        // the contents of this method with the code editor.
        //-------------------------------------------------------------------------
        private void InitializeComponent()
        {
            this.SuspendLayout();
            // 
            // TaskViewValuesDB
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.Name = "TaskViewValuesDB";
            this.ResumeLayout(false);
            this.PerformLayout();
        }
        #endregion	// Component Designer generated code

        #region Variables

        /// <summary> 
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        #endregion // Variables

	}
}
