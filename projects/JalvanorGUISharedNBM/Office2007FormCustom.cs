using System.ComponentModel;
using DevComponents.DotNetBar;

namespace Jalvanor.NBM_TS
{
  public class Office2007FormCustom : Office2007Form
  {
    #region Members

    private System.ComponentModel.IContainer components;

    #endregion


    #region Construction

    public Office2007FormCustom()
    {
      InitializeComponent();
    }

    #endregion


    #region Overloads

    protected override bool IsCustomFormStyleEnabled()
    {
      return true;
    }

    #endregion


    #region Dispose and Designer code

    /// <summary> 
    /// Clean up any resources being used.
    /// </summary>
    /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
    protected override void Dispose( bool disposing )
    {
      if ( disposing && ( components != null ) )
      {
        components.Dispose();
      }

      base.Dispose( disposing );
    }

    #region Component Designer generated code

    /// <summary> 
    /// Required method for Designer support - do not modify 
    /// the contents of this method with the code editor.
    /// </summary>
    private void InitializeComponent()
    {
      this.components = new System.ComponentModel.Container();
      this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
      this.Text = "Office2007FormCustom";
    }

    #endregion

    #endregion
  }
}
