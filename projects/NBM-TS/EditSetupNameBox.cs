/*
 * One dialog instance is made on first use and then reused. ShowDialog fills in the caption, setup
 * name and current label. The OK handler checks the trimmed text and only then stores it and
 * closes the dialog. ShowDialog hands the stored label back through its ref parameter only on OK,
 * so Cancel, Escape or closing the window leave the caller's label unchanged.
 */
using System;
using System.Windows.Forms;

namespace Jalvanor.NBM_TS
{
    /// <summary>
    /// Edits the label of a 550 setup. The label goes to the device in quotes (SU_LABEL "label"
    /// and the setup block of PARSET_SAVE), and ';' ends every command and reply, so a label with
    /// '"' or ';' is refused, as is an empty one. The device returns the label trimmed, so it is
    /// kept trimmed.
    /// </summary>
    public class EditSetupNameBox : Office2007FormCustom
    {
        /// <summary>
        /// Kept for the whole run of the program; every ShowDialog call overwrites each text it
        /// shows, so nothing from an earlier call stays visible.
        /// </summary>
        static EditSetupNameBox m_EditBox;

        private static readonly char[] m_achWrongChars = new char[] { '"', ';' };

        /// <summary>
        /// Accepted label: set to the caller's value on each open and replaced only by an entry
        /// that passed the checks, so it is what ShowDialog returns on OK.
        /// </summary>
        private string m_strSuLabel;

        private System.ComponentModel.IContainer components;
        private DevComponents.DotNetBar.ButtonX buttonOK;
        private DevComponents.DotNetBar.ButtonX buttonCancel;
        private System.Windows.Forms.TextBox textBoxName;
        private System.Windows.Forms.Label labelSetupName;
        private System.Windows.Forms.Panel panel1;

        private EditSetupNameBox()
        {
            InitializeComponent();

            // The dictionary keys are the control names, so renaming a button in the designer also
            // needs a matching dictionary entry.
            buttonOK.Text = CDictionary.GetDictionaryEntry(buttonOK.Name);
            buttonCancel.Text = CDictionary.GetDictionaryEntry(buttonCancel.Name);
        }

        /// <summary>
        /// Shows SetupName beside the label and, on OK, returns the new label in SuLabel.
        /// </summary>
        public static DialogResult ShowDialog(string SetupName, ref string SuLabel)
        {
            if (m_EditBox == null)
            {
                m_EditBox = new EditSetupNameBox();
            }

            m_EditBox.Text = CDictionary.GetDictionaryEntry("EditSetupNameBoxCaption");
            m_EditBox.labelSetupName.Text = SetupName;
            m_EditBox.textBoxName.Text = SuLabel;
            m_EditBox.m_strSuLabel = SuLabel;

            DialogResult Result = m_EditBox.ShowDialog();
            if (Result == DialogResult.OK)
            {
                SuLabel = m_EditBox.m_strSuLabel;
            }
            return Result;
        }

        /// <summary>
        /// The OK button has no DialogResult of its own, so the dialog stays open until this
        /// handler sets one; Enter also lands here because OK is the AcceptButton. Example: "  Site
        /// 1  " is stored as "Site 1", "   " trims to empty and is refused, and "a;b" is refused.
        /// </summary>
        private void buttonOK_Click(object sender, System.EventArgs e)
        {
            string strName = textBoxName.Text.Trim();
            string errMsg = null;

            if (strName.Length == 0)
            {
                errMsg = CDictionary.GetDictionaryEntry("EditValueNoCharMsg");
            }
            else if (strName.IndexOfAny(m_achWrongChars) >= 0)
            {
                errMsg = CDictionary.GetDictionaryEntry("EditValueWrongCharMsg");
            }

            if (errMsg != null)
            {
                OKBox.ShowDialog(this, errMsg, CDictionary.GetDictionaryEntry("MainFormTitle"), OKBox.teIcon.Error);
                // Focus goes back to the text box so the entry can be corrected while the dialog
                // stays open.
                textBoxName.Focus();
                return;
            }

            m_strSuLabel = strName;
            DialogResult = DialogResult.OK;
        }

        #region Windows Form Designer generated code

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.buttonOK = new DevComponents.DotNetBar.ButtonX();
            this.buttonCancel = new DevComponents.DotNetBar.ButtonX();
            this.textBoxName = new System.Windows.Forms.TextBox();
            this.labelSetupName = new System.Windows.Forms.Label();
            this.panel1 = new System.Windows.Forms.Panel();
            this.panel1.SuspendLayout();
            this.SuspendLayout();
            // 
            // buttonOK
            // 
            this.buttonOK.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton;
            this.buttonOK.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.buttonOK.ColorScheme.DockSiteBackColorGradientAngle = 0;
            this.buttonOK.ColorTable = DevComponents.DotNetBar.eButtonColor.Office2007WithBackground;
            this.buttonOK.Location = new System.Drawing.Point(196, 50);
            this.buttonOK.Name = "buttonOK";
            this.buttonOK.Size = new System.Drawing.Size(75, 23);
            this.buttonOK.TabIndex = 2;
            this.buttonOK.Text = "buttonOK";
            this.buttonOK.Click += new System.EventHandler(this.buttonOK_Click);
            // 
            // buttonCancel
            // 
            this.buttonCancel.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton;
            this.buttonCancel.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.buttonCancel.ColorScheme.DockSiteBackColorGradientAngle = 0;
            this.buttonCancel.ColorTable = DevComponents.DotNetBar.eButtonColor.Office2007WithBackground;
            this.buttonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.buttonCancel.Location = new System.Drawing.Point(277, 50);
            this.buttonCancel.Name = "buttonCancel";
            this.buttonCancel.Size = new System.Drawing.Size(75, 23);
            this.buttonCancel.TabIndex = 3;
            this.buttonCancel.Text = "buttonCancel";
            // 
            // textBoxName
            // 
            this.textBoxName.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.textBoxName.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.textBoxName.Location = new System.Drawing.Point(103, 13);
            this.textBoxName.Name = "textBoxName";
            this.textBoxName.Size = new System.Drawing.Size(249, 20);
            this.textBoxName.TabIndex = 1;
            // 
            // labelSetupName
            // 
            this.labelSetupName.AutoSize = true;
            this.labelSetupName.Location = new System.Drawing.Point(5, 17);
            this.labelSetupName.Name = "labelSetupName";
            this.labelSetupName.Size = new System.Drawing.Size(80, 13);
            this.labelSetupName.TabIndex = 0;
            this.labelSetupName.Text = "labelSetupName";
            // 
            // panel1
            // 
            this.panel1.Controls.Add(this.textBoxName);
            this.panel1.Controls.Add(this.labelSetupName);
            this.panel1.Controls.Add(this.buttonCancel);
            this.panel1.Controls.Add(this.buttonOK);
            this.panel1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.panel1.Location = new System.Drawing.Point(0, 0);
            this.panel1.Name = "panel1";
            this.panel1.Size = new System.Drawing.Size(364, 82);
            this.panel1.TabIndex = 1;
            // 
            // EditSetupNameBox
            // 
            this.AcceptButton = this.buttonOK;
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.Color.White;
            this.CancelButton = this.buttonCancel;
            this.ClientSize = new System.Drawing.Size(364, 82);
            this.Controls.Add(this.panel1);
            this.ForeColor = System.Drawing.Color.Black;
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "EditSetupNameBox";
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "EditSetupNameBox";
            this.panel1.ResumeLayout(false);
            this.panel1.PerformLayout();
            this.ResumeLayout(false);

        }
        #endregion
    }
}
