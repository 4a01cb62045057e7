/*
 * Adapts the new-standard editing page to edit an existing standard: on activation it reads the
 * standard and a prefix flag from the wizard's start parameters and fills the inherited edit
 * controls, with Back disabled and Next relabelled.
 */
using System.ComponentModel;
using System.Windows.Forms;
using System.Resources;

using Jalvanor.Standard.NBM;

namespace Jalvanor.NBM_TS
{
   public class WSNewStndEditExisting : WSNewStndEditNew
   {
      #region Construction and destruction
      private System.ComponentModel.IContainer components;

      public WSNewStndEditExisting()
      {
         InitializeComponent();
         // Set some controls before the page is normally displayed
          ButtonBackEnabled = false;
      }

      protected override void AssignMultilingualTexts()
      {
         base.AssignMultilingualTexts();
         // Runs after the base call so this caption replaces the one the base assigned.
         ButtonNextText = CDictionary.GetDictionaryEntry("buttonWSEditStnd");
      }

      #endregion

      #region Activation and deactivation
      public override void BecomeActive()
      {
      try
         {
            // StartParameters must be an object array holding the standard at index 3 and a bool
            // at index 2; a null, short or mistyped array throws.
            m_Stnd = (CStandardSRM)((object[])WizardOwner.StartParameters)[3];
            m_fPrefixUser = (bool)((object[])WizardOwner.StartParameters)[2];
         }
         catch
         {
            System.Diagnostics.Trace.WriteLine("0084");
            System.Diagnostics.Trace.Flush();
            // On failure, null goes to ChangeState and the return skips filling the controls.
            WizardOwner.ChangeState(null);
            return;
         }

         SetTextBoxStndNameMaxLength();
         AssignValuesToEditControls();
         ButtonNextFocus();
      }

      /// <summary>
      /// Left empty so the base page's Back handling never runs.
      /// </summary>
      protected override void OnBackClicked()
      {
      }

      #endregion

      #region Dispose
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
      #endregion

      #region Component Designer generated code
      /// <summary>
      /// Required method for Designer support - do not modify
      /// the contents of this method with the code editor.
      /// </summary>
      private void InitializeComponent()
      {
         this.components = new System.ComponentModel.Container();
      }
      #endregion
   }
}
