/*
 * Shows a modal message with text, caption, an optional system icon and one OK button. Static
 * ShowDialog overloads all end in the four-argument one. One hidden instance is created on first
 * use and reused. If it is already showing, as when a second message is raised while the first is
 * open, a new box is made and disposed after it closes. fStaticBoxShowing marks whether the shared
 * instance is in use.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using DevComponents.DotNetBar;

namespace Jalvanor.NBM_TS
{
  public class OKBox : Office2007FormCustom
  {
    #region Members

    /// <summary>
    /// Owner used when a call passes none.
    /// </summary>
    public static IWin32Window MainForm;

    static OKBox m_OKBox = null;
    static bool fStaticBoxShowing = false;
    Icon m_Icon = null;
    Size m_OriginalSize;
    System.ComponentModel.IContainer components;
    ButtonX buttonOK;
    Panel panelIcon;
    Label labelText;
    Panel panelButtons;
    Panel panelText;
    
    #endregion


    #region Enumerations

    /// <summary>
    /// The aliases share values with the four base members, so the switch in ShowDialog covers
    /// every name.
    /// </summary>
    public enum teIcon
    {
      ERROR,
      EXCLAMATION,
      INFORMATION,
      NONE,
      Error = ERROR,
      Blocked = ERROR,
      Warning = EXCLAMATION,
      WARNING = EXCLAMATION,
      ExMark = EXCLAMATION,
      iExclamation = EXCLAMATION,
      Information = INFORMATION,
      IcBlue = INFORMATION,
      SUCCESS = INFORMATION,
      Confirmation = INFORMATION
    }

    #endregion


    #region Construction
    private OKBox()
    {
      InitializeComponent();
      // Saved so each showing can shrink the auto-sized form back before the new text is set.
      m_OriginalSize = Size;
      BackColor = Color.White;

      // The button caption is looked up by the control's name.
      buttonOK.Text = CDictionary.GetDictionaryEntry( buttonOK.Name );

      
    }
    #endregion


    #region Public methods

    public static DialogResult ShowDialog( string text )
    {
      return ShowDialog( null, text, String.Empty, teIcon.NONE );
    }

    public static DialogResult ShowDialog( string text, string caption )
    {
      return ShowDialog( null, text, caption, teIcon.NONE );
    }

    public static DialogResult ShowDialog( string text, string caption, teIcon icon )
    {
      return ShowDialog( null, text, caption, icon );
    }

    public static DialogResult ShowDialog( IWin32Window owner, string text, string caption, teIcon icon )
    {
      OKBox Box;
      DialogResult Result = DialogResult.OK;

      if ( m_OKBox == null )
      {
        m_OKBox = new OKBox();
      }

      if ( fStaticBoxShowing == false )
      {
        fStaticBoxShowing = true;
        Box = m_OKBox;
      }
      else
      {
        Box = new OKBox();
      }
      
      Box.labelText.Text = String.Empty;
      // Without this reset, the AutoSize form would keep the size grown by an earlier, longer
      // message.
      Box.Size = Box.m_OriginalSize;

      switch ( icon )
      {
        case teIcon.ERROR:
          Box.m_Icon = SystemIcons.Error;
          break;

        case teIcon.EXCLAMATION:
          Box.m_Icon = SystemIcons.Exclamation;
          break;

        case teIcon.INFORMATION:
          Box.m_Icon = SystemIcons.Information;
          break;

        case teIcon.NONE:
          Box.m_Icon = null;
          break;
      }


      Box.Text = caption;

      // The text needs a trailing blank (" ") in some cases
      Box.SetText( text + "\n " );
      
      try
      {
        // Owner precedence is the owner argument, then MainForm, then no owner.
        if ( owner == null && MainForm != null )
        { Result = Box.ShowDialog( MainForm ); }

        else if ( owner == null )
        { Result = Box.ShowDialog(); }

        else
        { Result = Box.ShowDialog( owner ); }

        // Reached only when ShowDialog returns normally. The catch below swallows any exception,
        // and Result then stays OK.
        if ( Box == m_OKBox )
        {
          fStaticBoxShowing = false;
        }
      }

      catch
      {
      }

      finally
      {
        // The extra box is disposed whatever happened. The shared one is kept for reuse.
        if ( Box != m_OKBox )
        { Box.Dispose(); }
      }

      return Result;
    }

    #endregion


    #region Private methods

    void SetText( string text )
    {
      labelText.Text = text;

      // Centers the button in the buttons panel. With the panel 294 wide and the button 75, x =
      // 147 - 37 = 110.
      int x = panelButtons.Width / 2;
      x -= buttonOK.Width / 2;
      buttonOK.Location = new Point( x, buttonOK.Location.Y );
    }

    #endregion


    #region Event handling

    private void panelIcon_Paint( object sender, PaintEventArgs e )
    {
      if ( m_Icon != null )
      {
        // Drawn at a fixed offset inside the 46-pixel-wide icon panel each time that panel paints.
        e.Graphics.DrawIcon( m_Icon, 10, 15 );
      }
    }

    private void OKBox_Activated( object sender, EventArgs e )
    {
      // Focus is put on OK at every activation so keyboard input acts on that button.
      buttonOK.Focus();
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
      this.buttonOK = new DevComponents.DotNetBar.ButtonX();
      this.panelIcon = new System.Windows.Forms.Panel();
      this.labelText = new System.Windows.Forms.Label();
      this.panelButtons = new System.Windows.Forms.Panel();
      this.panelText = new System.Windows.Forms.Panel();
      this.panelButtons.SuspendLayout();
      this.panelText.SuspendLayout();
      this.SuspendLayout();
      // 
      // buttonOK
      // 
      this.buttonOK.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton;
      // 
      // 
      // 
      this.buttonOK.ColorScheme.DockSiteBackColorGradientAngle = 0;
      this.buttonOK.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground;
      this.buttonOK.DialogResult = System.Windows.Forms.DialogResult.OK;
      this.buttonOK.Location = new System.Drawing.Point(100, 8);
      this.buttonOK.Name = "buttonOK";
      this.buttonOK.Size = new System.Drawing.Size(75, 23);
      this.buttonOK.TabIndex = 0;
      this.buttonOK.Text = "buttonOK";
      // 
      // panelIcon
      // 
      this.panelIcon.Dock = System.Windows.Forms.DockStyle.Left;
      this.panelIcon.Location = new System.Drawing.Point(0, 0);
      this.panelIcon.Name = "panelIcon";
      this.panelIcon.Size = new System.Drawing.Size(46, 70);
      this.panelIcon.TabIndex = 2;
      this.panelIcon.Paint += new System.Windows.Forms.PaintEventHandler(this.panelIcon_Paint);
      // 
      // labelText
      // 
      this.labelText.AutoSize = true;
      this.labelText.Location = new System.Drawing.Point(10, 15);
      this.labelText.Name = "labelText";
      this.labelText.Size = new System.Drawing.Size(50, 13);
      this.labelText.TabIndex = 3;
      this.labelText.Text = "labelText";
      // 
      // panelButtons
      // 
      this.panelButtons.Controls.Add(this.buttonOK);
      this.panelButtons.Dock = System.Windows.Forms.DockStyle.Bottom;
      this.panelButtons.Location = new System.Drawing.Point(0, 70);
      this.panelButtons.Name = "panelButtons";
      this.panelButtons.Size = new System.Drawing.Size(294, 37);
      this.panelButtons.TabIndex = 4;
      // 
      // panelText
      // 
      this.panelText.AutoSize = true;
      this.panelText.Controls.Add(this.labelText);
      this.panelText.Dock = System.Windows.Forms.DockStyle.Fill;
      this.panelText.Location = new System.Drawing.Point(46, 0);
      this.panelText.Name = "panelText";
      this.panelText.Size = new System.Drawing.Size(248, 70);
      this.panelText.TabIndex = 5;
      // 
      // OKBox
      // 
      this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
      this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
      this.AutoSize = true;
      this.ClientSize = new System.Drawing.Size(294, 107);
      this.Controls.Add(this.panelText);
      this.Controls.Add(this.panelIcon);
      this.Controls.Add(this.panelButtons);
      this.ForeColor = System.Drawing.Color.Black;
      this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow;
      this.MaximizeBox = false;
      this.MinimizeBox = false;
      this.Name = "OKBox";
      this.ShowIcon = false;
      this.ShowInTaskbar = false;
      this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
      this.Text = "OKBox";
      this.Activated += new System.EventHandler(this.OKBox_Activated);
      this.panelButtons.ResumeLayout(false);
      this.panelText.ResumeLayout(false);
      this.panelText.PerformLayout();
      this.ResumeLayout(false);
      this.PerformLayout();

    }

    #endregion

    #endregion
  }
}
