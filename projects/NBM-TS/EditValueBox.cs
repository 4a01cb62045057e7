/*
 * A single, reused dialog shows the caption, label and start text the caller supplies, and returns
 * the trimmed entry through the ref parameter only when the user confirms. The text is not checked
 * here, so OK accepts anything, including an empty string.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using DevComponents.DotNetBar;

namespace Jalvanor.NBM_TS
{
	/// <summary>
	/// Box that edits one value as text (a number, a date, a time, a frequency or a duration).
	/// The caller passes caption and label (EditValueBoxCaption/labelEditValueBox,
	/// EditTimeBoxCaption/labelEditTimeBox, ...) and parses the returned text itself.
	/// </summary>
	public class EditValueBox : Office2007FormCustom
	{
		#region Members

		/// <summary>
		/// Created on the first ShowDialog call and reused after that.
		/// </summary>
		private static EditValueBox m_EditValueBox;

		private System.ComponentModel.IContainer components = null;
		private Label labelEditValueBox;
		private TextBox textBoxValue;
		private ButtonX buttonOK;
		private ButtonX buttonCancel;

		#endregion

		#region Construction

		private EditValueBox()
		{
			InitializeComponent();
			buttonOK.Text = CDictionary.GetDictionaryEntry(buttonOK.Name);
			buttonCancel.Text = CDictionary.GetDictionaryEntry(buttonCancel.Name);
		}

		#endregion

		#region Implementation

		/// <summary>
		/// shows the box with Value; on OK Value holds the entered text
		/// </summary>
		public static DialogResult ShowDialog(string Caption, string LabelText, ref string Value)
		{
			if (m_EditValueBox == null)
				m_EditValueBox = new EditValueBox();

			m_EditValueBox.Text = Caption;
			m_EditValueBox.labelEditValueBox.Text = LabelText;
			m_EditValueBox.textBoxValue.Text = Value;
			// Selecting all the text lets the first keystroke replace the old value.
			m_EditValueBox.textBoxValue.SelectAll();

			// When a main window is registered, it owns the box, so the box stays above it and is
			// centred on it.
			DialogResult dr = (YesNoBox.MainForm != null) ? m_EditValueBox.ShowDialog(YesNoBox.MainForm) : m_EditValueBox.ShowDialog();
			if (dr == DialogResult.OK)
				Value = m_EditValueBox.textBoxValue.Text.Trim();
			return dr;
		}

		#endregion

		#region Component Designer generated code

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
			this.labelEditValueBox = new System.Windows.Forms.Label();
			this.textBoxValue = new System.Windows.Forms.TextBox();
			this.buttonOK = new DevComponents.DotNetBar.ButtonX();
			this.buttonCancel = new DevComponents.DotNetBar.ButtonX();
			this.SuspendLayout();
			// 
			// labelEditValueBox
			// 
			this.labelEditValueBox.Location = new System.Drawing.Point(12, 15);
			this.labelEditValueBox.Name = "labelEditValueBox";
			this.labelEditValueBox.Size = new System.Drawing.Size(120, 20);
			// 
			// textBoxValue
			// 
			this.textBoxValue.Location = new System.Drawing.Point(135, 12);
			this.textBoxValue.Name = "textBoxValue";
			this.textBoxValue.Size = new System.Drawing.Size(130, 20);
			this.textBoxValue.TabIndex = 0;
			// 
			// buttonOK
			// 
			this.buttonOK.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground;
			this.buttonOK.DialogResult = System.Windows.Forms.DialogResult.OK;
			this.buttonOK.Location = new System.Drawing.Point(60, 48);
			this.buttonOK.Name = "buttonOK";
			this.buttonOK.Size = new System.Drawing.Size(75, 23);
			this.buttonOK.TabIndex = 1;
			// 
			// buttonCancel
			// 
			this.buttonCancel.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground;
			this.buttonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			this.buttonCancel.Location = new System.Drawing.Point(150, 48);
			this.buttonCancel.Name = "buttonCancel";
			this.buttonCancel.Size = new System.Drawing.Size(75, 23);
			this.buttonCancel.TabIndex = 2;
			// 
			// EditValueBox
			// 
			this.AcceptButton = this.buttonOK;
			this.CancelButton = this.buttonCancel;
			this.BackColor = System.Drawing.Color.White;
			this.ClientSize = new System.Drawing.Size(280, 82);
			this.Controls.Add(this.labelEditValueBox);
			this.Controls.Add(this.textBoxValue);
			this.Controls.Add(this.buttonOK);
			this.Controls.Add(this.buttonCancel);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow;
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "EditValueBox";
			this.ShowIcon = false;
			this.ShowInTaskbar = false;
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
			this.ResumeLayout(false);
			this.PerformLayout();
		}

		#endregion
	}
}
