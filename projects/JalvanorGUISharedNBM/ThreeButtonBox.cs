/*
 * Asks a yes/no/exit question in one shared modal form. Each static ShowDialog overload passes its
 * arguments to the four-argument one. That method creates the form on first use, clears and
 * resizes it, sets the caption and question, stores which button gets focus, and shows it modally
 * with the chosen owner. SetQuestion centres the three buttons in the bottom panel, and the
 * Activated handler focuses the stored default button. The designer gives the buttons the
 * DialogResult values Yes, No and Abort.
 */
using System;
using System.Windows.Forms;
using System.Drawing;
using DevComponents.DotNetBar;


namespace Jalvanor.NBM_TS
{
    public class ThreeButtonBox : Office2007FormCustom
    {
        /// <summary>
        /// Owner used when a caller passes none; if this is also null the dialog is shown without
        /// an owner.
        /// </summary>
        public static IWin32Window MainForm;

        private System.ComponentModel.IContainer components = null;
        private ButtonX buttonYes;
        private ButtonX buttonNo;
        private Panel panelIcon;
        private Label labelQuestion;
        private Panel panelButtons;
        private Panel panelQuestion;
        private ButtonX buttonExit;

        /// <summary>
        /// Created on the first ShowDialog call and reused afterwards, so every call shares its
        /// controls and fields.
        /// </summary>
        private static ThreeButtonBox m_ThreeButtonBox = null;
        private Icon m_QuestionIcon;
        
        public enum teDefaultButton { YES, NO, EXIT };
        private teDefaultButton m_eDefaultButton;
        /// <summary>
        /// Form size right after InitializeComponent. It is restored before each show because the
        /// AutoSize form would otherwise keep the size it grew to for an earlier, longer question.
        /// </summary>
        private Size m_OriginalSize;

        private ThreeButtonBox()
        {
            InitializeComponent();

            m_OriginalSize = this.Size;
            this.BackColor = Color.White;

            m_QuestionIcon = SystemIcons.Question;

            buttonYes.Text = CDictionary.GetDictionaryEntry(buttonYes.Name);
            buttonNo.Text = CDictionary.GetDictionaryEntry(buttonNo.Name);
            buttonExit.Text = CDictionary.GetDictionaryEntry("buttonItemFileExit");
        }

        public static DialogResult ShowDialog(string text)
        {
            return ShowDialog((IWin32Window)null, text, string.Empty, teDefaultButton.YES);
        }

        public static DialogResult ShowDialog(string text, string caption)
        {
            return ShowDialog((IWin32Window)null, text, caption, teDefaultButton.YES);
        }

        public static DialogResult ShowDialog(string text, string caption, teDefaultButton DefaultButton)
        {
            return ShowDialog((IWin32Window)null, text, caption, DefaultButton);
        }

        public static DialogResult ShowDialog(IWin32Window owner, string text, string caption, teDefaultButton DefaultButton)
        {
            if (m_ThreeButtonBox == null)
            {
                m_ThreeButtonBox = new ThreeButtonBox();
            }

            m_ThreeButtonBox.labelQuestion.Text = String.Empty;
            m_ThreeButtonBox.Size = m_ThreeButtonBox.m_OriginalSize;

            m_ThreeButtonBox.Text = caption;
            // The appended newline and space make the auto-sized label one line taller than the
            // question itself.
            m_ThreeButtonBox.SetQuestion(text + "\n ");
            m_ThreeButtonBox.m_eDefaultButton = DefaultButton;
            
            DialogResult ret;
            if ((owner == null) && MainForm != null)
            {
                ret = m_ThreeButtonBox.ShowDialog(MainForm);
            }
            else if (owner == null)
            {
                ret = m_ThreeButtonBox.ShowDialog();
            }
            else
            {
                ret = m_ThreeButtonBox.ShowDialog(owner);
            }

            return ret;
        }

        private void SetQuestion( string text)
        {
            labelQuestion.Text = text;

            int ButtonCenter = panelButtons.Width / 2;

            // shift buttons to the left so that they stay centered
            ButtonCenter -= (buttonNo.Width + buttonYes.Width + buttonExit.Width + 40) / 2;

            buttonYes.Location = new Point(ButtonCenter, buttonYes.Location.Y);
            buttonNo.Location = new Point(ButtonCenter + buttonYes.Width + 20, buttonNo.Location.Y);
            // Exit's X comes from twice the Yes width, so the gaps match only while Yes and No are
            // the same width.
            buttonExit.Location = new Point(ButtonCenter + buttonYes.Width * 2 + 40, buttonNo.Location.Y);

        }

        private void panelIcon_Paint(object sender, PaintEventArgs e)
        {
            if (m_QuestionIcon != null)
            {
                e.Graphics.DrawIcon(m_QuestionIcon, 10, 15);
            }
        }

        /// <summary>
        /// Runs each time the form is activated, so the default button from the last ShowDialog
        /// call regains focus.
        /// </summary>
        private void ThreeButtonBox_Activated(object sender, EventArgs e)
        {
            switch (m_eDefaultButton)
            {
                case teDefaultButton.YES:
                    buttonYes.Focus();
                    break;

                case teDefaultButton.NO:
                    buttonNo.Focus();
                    break;

                case teDefaultButton.EXIT:
                    buttonExit.Focus();
                    break;
            }
        }

        /// <summary>
        /// A click raised by the form itself, not by its child panels, ends the whole application.
        /// </summary>
        private void ThreeButtonBox_Click(object sender, EventArgs e)
        {
            Application.Exit();
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            this.buttonYes = new DevComponents.DotNetBar.ButtonX();
            this.buttonNo = new DevComponents.DotNetBar.ButtonX();
            this.panelIcon = new System.Windows.Forms.Panel();
            this.labelQuestion = new System.Windows.Forms.Label();
            this.panelButtons = new System.Windows.Forms.Panel();
            this.buttonExit = new DevComponents.DotNetBar.ButtonX();
            this.panelQuestion = new System.Windows.Forms.Panel();
            this.panelButtons.SuspendLayout();
            this.panelQuestion.SuspendLayout();
            this.SuspendLayout();
            // 
            // buttonYes
            // 
            this.buttonYes.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton;
            this.buttonYes.ColorScheme.DockSiteBackColorGradientAngle = 0;
            this.buttonYes.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground;
            this.buttonYes.DialogResult = System.Windows.Forms.DialogResult.Yes;
            this.buttonYes.Location = new System.Drawing.Point(61, 8);
            this.buttonYes.Name = "buttonYes";
            this.buttonYes.Size = new System.Drawing.Size(75, 23);
            this.buttonYes.TabIndex = 0;
            this.buttonYes.Text = "buttonYes";
            // 
            // buttonNo
            // 
            this.buttonNo.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton;
            this.buttonNo.ColorScheme.DockSiteBackColorGradientAngle = 0;
            this.buttonNo.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground;
            this.buttonNo.DialogResult = System.Windows.Forms.DialogResult.No;
            this.buttonNo.Location = new System.Drawing.Point(155, 8);
            this.buttonNo.Name = "buttonNo";
            this.buttonNo.Size = new System.Drawing.Size(75, 23);
            this.buttonNo.TabIndex = 1;
            this.buttonNo.Text = "buttonNo";
            // 
            // panelIcon
            // 
            this.panelIcon.Dock = System.Windows.Forms.DockStyle.Left;
            this.panelIcon.Location = new System.Drawing.Point(0, 0);
            this.panelIcon.Name = "panelIcon";
            this.panelIcon.Size = new System.Drawing.Size(46, 74);
            this.panelIcon.TabIndex = 2;
            this.panelIcon.Paint += new System.Windows.Forms.PaintEventHandler(this.panelIcon_Paint);
            // 
            // labelQuestion
            // 
            this.labelQuestion.AutoSize = true;
            this.labelQuestion.Location = new System.Drawing.Point(10, 15);
            this.labelQuestion.Name = "labelQuestion";
            this.labelQuestion.Size = new System.Drawing.Size(71, 13);
            this.labelQuestion.TabIndex = 3;
            this.labelQuestion.Text = "labelQuestion";
            // 
            // panelButtons
            // 
            this.panelButtons.Controls.Add(this.buttonExit);
            this.panelButtons.Controls.Add(this.buttonNo);
            this.panelButtons.Controls.Add(this.buttonYes);
            this.panelButtons.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.panelButtons.Location = new System.Drawing.Point(0, 74);
            this.panelButtons.Name = "panelButtons";
            this.panelButtons.Size = new System.Drawing.Size(507, 37);
            this.panelButtons.TabIndex = 4;
            // 
            // buttonExit
            // 
            this.buttonExit.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton;
            this.buttonExit.ColorScheme.DockSiteBackColorGradientAngle = 0;
            this.buttonExit.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground;
            this.buttonExit.DialogResult = System.Windows.Forms.DialogResult.Abort;
            this.buttonExit.Location = new System.Drawing.Point(246, 8);
            this.buttonExit.Name = "buttonExit";
            this.buttonExit.Size = new System.Drawing.Size(75, 23);
            this.buttonExit.TabIndex = 2;
            this.buttonExit.Text = "buttonExit";
            // 
            // panelQuestion
            // 
            this.panelQuestion.AutoSize = true;
            this.panelQuestion.Controls.Add(this.labelQuestion);
            this.panelQuestion.Dock = System.Windows.Forms.DockStyle.Fill;
            this.panelQuestion.Location = new System.Drawing.Point(46, 0);
            this.panelQuestion.Name = "panelQuestion";
            this.panelQuestion.Size = new System.Drawing.Size(461, 74);
            this.panelQuestion.TabIndex = 5;
            // 
            // ThreeButtonBox
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.AutoSize = true;
            this.ClientSize = new System.Drawing.Size(507, 111);
            this.Controls.Add(this.panelQuestion);
            this.Controls.Add(this.panelIcon);
            this.Controls.Add(this.panelButtons);
            this.ForeColor = System.Drawing.Color.Black;
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "ThreeButtonBox";
            this.ShowIcon = false;
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "ThreeButtonBox";
            this.Activated += new System.EventHandler(this.ThreeButtonBox_Activated);
            this.Click += new System.EventHandler(this.ThreeButtonBox_Click);
            this.panelButtons.ResumeLayout(false);
            this.panelQuestion.ResumeLayout(false);
            this.panelQuestion.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();
        }
    }
}
