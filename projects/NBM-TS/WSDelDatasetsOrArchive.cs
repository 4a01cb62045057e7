/*
 * Lets the user choose between deleting datasets and deleting the archive. The first start
 * parameter decides whether the datasets option is available at all. The choice goes back to the
 * caller as a one-element ReturnValues array holding one of the Checked constants.
 */
#region Using

using System.ComponentModel;
using System.Windows.Forms;

#endregion

namespace Jalvanor.NBM_TS
{
	public class WSDelDatasetsOrArchive : WizardStateBase
	{
      #region ParameterKonstanten
      /// <summary>
      /// The Disabled and Enabled values are start parameters. The Checked values are return
      /// values.
      /// </summary>
      public const int RadioButtonSelDatasetsDisabled = 0x00;
      public const int RadioButtonSelDatasetsEnabled  = 0x01;
      public const int RadioButtonSelDatasetsChecked  = 0x02;
      public const int RadioButtonArchiveChecked      = 0x04;
      #endregion ParameterKonstanten

      private System.ComponentModel.IContainer components;
      private RadioButton radioButtonWSDelDatasets;
      private RadioButton radioButtonWSDelArchive;

      #region Constructor
      public WSDelDatasetsOrArchive()
      {
         InitializeComponent();

         // Button handling
         ButtonBackEnabled = false;
      }
      #endregion Constructor

      #region Overrides

      /// <summary>
      /// Things to do when this state gets the active one.
      /// </summary>
      public override void BecomeActive()
      {
         // Defaults to Disabled when there are no start parameters or the array is empty. A
         // non-int first element makes the cast throw.
         int nParameter = RadioButtonSelDatasetsDisabled;
         // Set parameter
         if ((base.WizardOwner.StartParameters != null) 
			    && (((object[])base.WizardOwner.StartParameters).Length > 0))
         {
            nParameter = (int)((object[])base.WizardOwner.StartParameters)[0];
         }
         // Any value other than Enabled, for example 0x02, disables the datasets option and
         // preselects the archive option.
         if (nParameter == RadioButtonSelDatasetsEnabled)
         {
            radioButtonWSDelDatasets.Enabled = true;
            radioButtonWSDelDatasets.Checked = true;
         }
         else
         {
            radioButtonWSDelDatasets.Enabled = false;
            radioButtonWSDelArchive.Checked = true;
         }

         // Cancel gets the focus, so pressing Enter does not start a deletion.
         ButtonCancelFocus();
      }

      /// <summary>	
      /// Assign all multilingual texts.
      /// </summary>
      protected override void AssignMultilingualTexts()
      {
         base.AssignMultilingualTexts();
         HeaderText1 = CDictionary.GetDictionaryEntry("WSDelDatasetsOrArchiveHeader1");
         HeaderText2 = CDictionary.GetDictionaryEntry("WSDelDatasetsOrArchiveHeader2");

         radioButtonWSDelDatasets.Text = CDictionary.GetDictionaryEntry(radioButtonWSDelDatasets.Name);
         radioButtonWSDelArchive.Text  = CDictionary.GetDictionaryEntry(radioButtonWSDelArchive.Name);

         ButtonNextText = CDictionary.GetDictionaryEntry("buttonWSDelDatasets");
      }

      protected override void OnNextClicked()
      {
         // If neither option is checked, ReturnValues is left unchanged and the page still leaves.
         if (radioButtonWSDelDatasets.Checked)
         {
            WizardOwner.ReturnValues = new object[] { RadioButtonSelDatasetsChecked };
         }
         else if (radioButtonWSDelArchive.Checked)
         {
            WizardOwner.ReturnValues = new object[] { RadioButtonArchiveChecked };
         }
         
			WizardOwner.ChangeState(null);
      }

      #endregion Overrides

      #region Component
      /// <summary>
      /// Clean up any resources being used.
      /// </summary>
      protected override void Dispose( bool disposing )
      {
         if( disposing )
         {
            if(components != null)
               components.Dispose();
         }
         base.Dispose( disposing );
      }

      private void InitializeComponent()
      {
         this.radioButtonWSDelDatasets = new System.Windows.Forms.RadioButton();
         this.radioButtonWSDelArchive = new System.Windows.Forms.RadioButton();
         this.panelMain.SuspendLayout();
         this.SuspendLayout();
         // 
         // panelMain
         // 
         this.panelMain.Controls.Add(this.radioButtonWSDelArchive);
         this.panelMain.Controls.Add(this.radioButtonWSDelDatasets);
         // 
         // radioButtonWSDelDatasets
         // 
         this.radioButtonWSDelDatasets.AutoSize = true;
         this.radioButtonWSDelDatasets.Location = new System.Drawing.Point(18, 15);
         this.radioButtonWSDelDatasets.Name = "radioButtonWSDelDatasets";
         this.radioButtonWSDelDatasets.Size = new System.Drawing.Size(155, 17);
         this.radioButtonWSDelDatasets.TabIndex = 0;
         this.radioButtonWSDelDatasets.TabStop = true;
         this.radioButtonWSDelDatasets.Text = "radioButtonWSDelDatasets";
         this.radioButtonWSDelDatasets.UseVisualStyleBackColor = true;
         // 
         // radioButtonWSDelArchive
         // 
         this.radioButtonWSDelArchive.AutoSize = true;
         this.radioButtonWSDelArchive.Location = new System.Drawing.Point(18, 38);
         this.radioButtonWSDelArchive.Name = "radioButtonWSDelArchive";
         this.radioButtonWSDelArchive.Size = new System.Drawing.Size(149, 17);
         this.radioButtonWSDelArchive.TabIndex = 1;
         this.radioButtonWSDelArchive.TabStop = true;
         this.radioButtonWSDelArchive.Text = "radioButtonWSDelArchive";
         this.radioButtonWSDelArchive.UseVisualStyleBackColor = true;
         // 
         // WSDelDatasetsOrArchive
         // 
         this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
         this.Name = "WSDelDatasetsOrArchive";
         this.panelMain.ResumeLayout(false);
         this.panelMain.PerformLayout();
         this.ResumeLayout(false);

      }
      #endregion Component

      
   }
}
