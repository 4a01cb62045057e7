using System;
using System.Drawing;
using System.Windows.Forms;
using DevComponents.DotNetBar;

namespace Jalvanor.NBM_TS
{
	/// <summary>
	/// Base of every task view shown as a tab of a task view container (add-ons derive from it too).
	/// A view puts its content into panelWhiteBG; the message label above it tells the user why
	/// there is nothing to see (not connected, no dataset, ...).
	/// </summary>
	public class TaskViewBase : UserControl
	{
		#region Members

		protected Panel panelWhiteBG;
		private Label labelMsgs;

		#endregion

		#region Construction

		public TaskViewBase()
		{
			this.panelWhiteBG = new Panel();
			this.labelMsgs = new Label();
			this.panelWhiteBG.SuspendLayout();
			this.SuspendLayout();

			this.labelMsgs.Dock = DockStyle.Top;
			this.labelMsgs.Height = 23;
			this.labelMsgs.Padding = new Padding(10, 5, 0, 0);
			this.labelMsgs.ForeColor = Color.DimGray;
			this.labelMsgs.Visible = false;

			this.panelWhiteBG.BackColor = Color.White;
			this.panelWhiteBG.Dock = DockStyle.Fill;
			this.panelWhiteBG.Controls.Add(this.labelMsgs);

			// the views' designer layouts are made for this size
			this.Size = new Size(770, 480);
			this.panelWhiteBG.Size = this.Size;
			this.BackColor = Color.White;
			this.Controls.Add(this.panelWhiteBG);
			this.panelWhiteBG.ResumeLayout(false);
			this.ResumeLayout(false);
		}

		#endregion

		#region Properties to override

		/// <summary>text of the view's tab</summary>
		public virtual string Caption
		{
			get { return string.Empty; }
		}

		/// <summary>color of the view's tab</summary>
		public virtual eTabItemColor TabItemColor
		{
			get { return eTabItemColor.Default; }
		}

		#endregion

		#region Methods to override

		/// <summary>is invoked when the view's tab is selected in the active container</summary>
		public virtual void BecomeActive()
		{
		}

		/// <summary>is invoked before the view's tab is left; false keeps the view active</summary>
		public virtual bool BecomeInactive()
		{
			return true;
		}

		/// <summary>
		/// gets each argument the program was started with; true if the view took it
		/// </summary>
		public virtual bool ProcessStartArg(string StartArg)
		{
			return false;
		}

		#endregion

		#region Properties

		public string LabelMsgsText
		{
			get { return this.labelMsgs.Text; }
			set { this.labelMsgs.Text = value; }
		}

		public bool LabelMsgsVisible
		{
			get { return this.labelMsgs.Visible; }
			set { this.labelMsgs.Visible = value; }
		}

		#endregion
	}
}
