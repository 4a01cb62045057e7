using System;
using System.Drawing;
using System.Drawing.Printing;
using System.Windows.Forms;
using DevComponents.DotNetBar;

namespace Jalvanor.NBM_TS
{
	/// <summary>
	/// Base of the task view containers that the main window switches between (Configuration,
	/// Device Memory, Database, Measurement, Extras, Add-Ons). A container shows its task views as
	/// tabs, gives the main window its tool bar groups and the contents of the dock windows, and
	/// passes activation on to the selected task view.
	/// </summary>
	public class TaskViewContainerBase : UserControl
	{
		#region Members

		private DevComponents.DotNetBar.TabControl tabControlTaskViews;
		private Bitmap m_ScreenShot;

		#endregion

		#region Construction

		public TaskViewContainerBase()
		{
			this.tabControlTaskViews = new DevComponents.DotNetBar.TabControl();
			this.SuspendLayout();
			this.tabControlTaskViews.Dock = DockStyle.Fill;
			this.tabControlTaskViews.Visible = false;
			this.tabControlTaskViews.SelectedTabChanging += new TabStripTabChangingEventHandler(this.tabControlTaskViews_SelectedTabChanging);
			this.tabControlTaskViews.SelectedTabChanged += new TabStripTabChangedEventHandler(this.tabControlTaskViews_SelectedTabChanged);
			this.Controls.Add(this.tabControlTaskViews);
			this.BackColor = Color.White;
			this.ResumeLayout(false);
		}

		#endregion

		#region Properties to override

		/// <summary>caption of the container, to be displayed on the application's main menu</summary>
		public virtual string Caption
		{
			get { return string.Empty; }
		}

		/// <summary>an unique number; the main window opens the container whose number the settings name</summary>
		public virtual int Identifier
		{
			get { return 0; }
		}

		/// <summary>item containers to be displayed in the application's toolbar (null: none)</summary>
		public virtual ItemContainer[] ToolBarGroups
		{
			get { return null; }
		}

		/// <summary>control to be displayed in the dock window "index" (null: none)</summary>
		public virtual UserControl DockWindowIndexContent
		{
			get { return null; }
		}

		/// <summary>control to be displayed in the dock window "view options" (null: none)</summary>
		public virtual UserControl DockWindowViewOptionsContent
		{
			get { return null; }
		}

		/// <summary>control to be displayed in the dock window "measurement parameters" (null: none)</summary>
		public virtual UserControl DockWindowMeasParamsContent
		{
			get { return null; }
		}

		#endregion

		#region Activation

		/// <summary>is invoked when the container is selected in the main window</summary>
		public virtual void BecomeActive()
		{
			if (SelectedTaskView != null)
				SelectedTaskView.BecomeActive();
		}

		/// <summary>is invoked before another container is selected; false keeps this one</summary>
		public virtual bool BecomeInactive()
		{
			if (SelectedTaskView != null)
				return SelectedTaskView.BecomeInactive();
			return true;
		}

		#endregion

		#region Task views

		/// <summary>the task view of the selected tab; setting it selects the view's tab</summary>
		public TaskViewBase SelectedTaskView
		{
			get { return this.tabControlTaskViews.SelectedTab == null ? null : this.tabControlTaskViews.SelectedTab.Tag as TaskViewBase; }
			set
			{
				foreach (TabItem tab in this.tabControlTaskViews.Tabs)
					if (tab.Tag == value)
						this.tabControlTaskViews.SelectedTab = tab;
			}
		}

		/// <summary>the task views of all tabs</summary>
		public TaskViewBase[] TaskViews
		{
			get
			{
				TaskViewBase[] aTaskViews = new TaskViewBase[this.tabControlTaskViews.Tabs.Count];
				for (int n = 0; n < aTaskViews.Length; n++)
					aTaskViews[n] = (TaskViewBase)this.tabControlTaskViews.Tabs[n].Tag;
				return aTaskViews;
			}
		}

		/// <summary>makes one tab for each task view and shows the tab control</summary>
		protected void CreateTabsAndShowTabControl(TaskViewBase[] TaskViews)
		{
			this.tabControlTaskViews.Visible = true;
			foreach (TaskViewBase TaskView in TaskViews)
			{
				TabItem tab = this.tabControlTaskViews.CreateTab(TaskView.Caption);
				tab.PredefinedColor = TaskView.TabItemColor;
				tab.Tag = TaskView;
				// the page gets its size before the view is docked into it
				tab.AttachedControl.Bounds = this.tabControlTaskViews.DisplayRectangle;
				TaskView.Dock = DockStyle.Fill;
				tab.AttachedControl.Controls.Add(TaskView);
			}
			// the first tab is selected without an event: the container learns of it the same way
			if (this.tabControlTaskViews.SelectedTab != null)
				SelectedTabChanged(new TabStripTabChangedEventArgs(null, this.tabControlTaskViews.SelectedTab));
		}

		/// <summary>is invoked before the active tab will be changed, because another tab is clicked</summary>
		protected virtual void SelectedTabChanging(TabStripTabChangingEventArgs e)
		{
		}

		/// <summary>is invoked after another tab was selected</summary>
		protected virtual void SelectedTabChanged(TabStripTabChangedEventArgs e)
		{
		}

		private void tabControlTaskViews_SelectedTabChanging(object sender, TabStripTabChangingEventArgs e)
		{
			TaskViewBase OldTaskView = e.OldTab == null ? null : e.OldTab.Tag as TaskViewBase;
			if (OldTaskView != null && !OldTaskView.BecomeInactive())
			{
				e.Cancel = true;
				return;
			}
			SelectedTabChanging(e);
		}

		private void tabControlTaskViews_SelectedTabChanged(object sender, TabStripTabChangedEventArgs e)
		{
			TaskViewBase NewTaskView = e.NewTab == null ? null : e.NewTab.Tag as TaskViewBase;
			if (NewTaskView != null)
				NewTaskView.BecomeActive();
			SelectedTabChanged(e);
		}

		#endregion

		#region Screen copy

		/// <summary>copies the image of the main window to the clipboard</summary>
		protected void CopyScreenToClipboard()
		{
			Bitmap bmp = GetScreenShot();
			if (bmp != null)
				Clipboard.SetImage(bmp);
		}

		/// <summary>prints the image of the main window, fitted into the page margins</summary>
		protected void CopyScreenToPrinter()
		{
			m_ScreenShot = GetScreenShot();
			if (m_ScreenShot == null)
				return;
			PrintDocument doc = new PrintDocument();
			if (CSharedObjects.PrinterSettings != null)
				doc.PrinterSettings = CSharedObjects.PrinterSettings;
			doc.DefaultPageSettings = doc.PrinterSettings.DefaultPageSettings;	// Mono's pages don't follow the given printer settings
			doc.DocumentName = CDictionary.GetDictionaryEntry("MainFormTitle");
			doc.PrintPage += new PrintPageEventHandler(this.ScreenShot_PrintPage);
			try
			{
				doc.Print();
			}
			catch (Exception ex)
			{
				OKBox.ShowDialog(ex.Message, CDictionary.GetDictionaryEntry("MainFormTitle"), OKBox.teIcon.ERROR);
			}
			finally
			{
				doc.Dispose();
				m_ScreenShot.Dispose();
				m_ScreenShot = null;
			}
		}

		private void ScreenShot_PrintPage(object sender, PrintPageEventArgs e)
		{
			Rectangle bounds = e.MarginBounds;
			float rScale = Math.Min((float)bounds.Width / m_ScreenShot.Width, (float)bounds.Height / m_ScreenShot.Height);
			e.Graphics.DrawImage(m_ScreenShot, bounds.Left, bounds.Top, m_ScreenShot.Width * rScale, m_ScreenShot.Height * rScale);
			e.HasMorePages = false;
		}

		private Bitmap GetScreenShot()
		{
			Form form = FindForm();
			if (form == null)
				return null;
			Bitmap bmp = new Bitmap(form.Width, form.Height);
			Rectangle r = Rectangle.Intersect(form.Bounds, Screen.FromControl(form).Bounds);	// X takes only what is on the screen
			using (Graphics g = Graphics.FromImage(bmp))
				g.CopyFromScreen(r.Location, new Point(r.X - form.Left, r.Y - form.Top), r.Size);	// Mono's DrawToBitmap draws the form without its controls
			return bmp;
		}

		#endregion
	}
}
