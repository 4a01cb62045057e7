/*
 * Hosts the device configuration task views as tabs and supplies the toolbar groups the host shows
 * while this container is active. The five views are created on Load and handed to the base class
 * to build the tabs. The read, send, save and open buttons mirror the flags of whichever view is
 * selected, and each click is forwarded to that view. The clock button follows connection state
 * and the active flag, and sends the PC date and time to the device as two queued commands.
 */
using System;
using System.Windows.Forms;
using DevComponents.DotNetBar;
using Jalvanor.DeviceCommunication.NBM;

namespace Jalvanor.NBM_TS
{
	/// <summary>
	/// Task View Container for the device configuration: device info, probe info, setups,
	/// safety and user standards
	/// </summary>
	public class TaskViewContainerConfiguration : TaskViewContainerCommBase
	{
		//Private Attributes...............................
		//.................................................
		private System.ComponentModel.IContainer components = null;
		private DevComponents.DotNetBar.Bar toolbar1;
		private DevComponents.DotNetBar.ItemContainer ribbonBarTransfer;
		private DevComponents.DotNetBar.ItemContainer itemContainerTransfer1;
		private DevComponents.DotNetBar.LabelItem labelItemTransfer;
		private DevComponents.DotNetBar.ItemContainer itemContainerTransfer2;
		private DevComponents.DotNetBar.ButtonItem buttonItemReadFromDevice;
		private DevComponents.DotNetBar.ButtonItem buttonItemSendToDevice;
		private DevComponents.DotNetBar.ButtonItem buttonItemSave;
		private DevComponents.DotNetBar.ButtonItem buttonItemOpen;
		private DevComponents.DotNetBar.ItemContainer ribbonBarClock;
		private DevComponents.DotNetBar.ItemContainer itemContainerClock1;
		private DevComponents.DotNetBar.LabelItem labelItemClock;
		private DevComponents.DotNetBar.ItemContainer itemContainerClock2;
		private DevComponents.DotNetBar.ButtonItem buttonItemClock;

		/// <summary>
		/// Built in the constructor after InitializeComponent, because the item fields are still
		/// null before that call.
		/// </summary>
		private ItemContainer[] m_aToolBarGroups;
		/// <summary>
		/// Filled on Load; each view's ControlEnabledChanged is wired here so button state can
		/// follow the selected view.
		/// </summary>
		private TaskViewConfigBase[] m_aTaskViews;
		/// <summary>
		/// Set by BecomeActive and cleared only when the base class agrees to deactivate; it
		/// decides whether MainForm_InitialCmdsFinished may enable the clock button.
		/// </summary>
		private bool m_fActive;

		//Construction.....................................
		//.................................................
		public TaskViewContainerConfiguration()
		{
			InitializeComponent();

			//images are not assigned by the designer
			buttonItemReadFromDevice.Text = string.Empty;
			buttonItemSendToDevice.Text = string.Empty;
			buttonItemSave.Text = string.Empty;
			buttonItemOpen.Text = string.Empty;
			buttonItemClock.Text = string.Empty;
			buttonItemReadFromDevice.Image = global::Jalvanor.Properties.Resources.Setup_From_NBM;
			buttonItemSendToDevice.Image = global::Jalvanor.Properties.Resources.Setup2NBM;
			buttonItemSave.Image = global::Jalvanor.Properties.Resources.Save;
			buttonItemOpen.Image = global::Jalvanor.Properties.Resources.OpenDocument;
			buttonItemClock.Image = global::Jalvanor.Properties.Resources.Clock_Sync;

			//fill the array after the controls instanciacion
			m_aToolBarGroups = new ItemContainer[] { ribbonBarTransfer, ribbonBarClock, ribbonBarCommunication };
			// No view exists yet, so passing null disables all four transfer buttons; the clock
			// stays off until activation or the initial commands finish.
			EnableTransferButtons(null);
			buttonItemClock.Enabled = false;
		}

		//Public Overridden Properties.....................
		//.................................................
		public override string Caption
		{
			get { return CDictionary.GetDictionaryEntry("TVCConfigCaption"); }
		}

		public override int Identifier
		{
			get { return 10; }
		}

		public override ItemContainer[] ToolBarGroups
		{
			get { return m_aToolBarGroups; }
		}

		public override void BecomeActive()
		{
			m_fActive = true;
			base.BecomeActive();
			// The as cast gives null for a view that is not a TaskViewConfigBase, which disables
			// all four buttons.
			EnableTransferButtons(SelectedTaskView as TaskViewConfigBase);
			buttonItemClock.Enabled = CSharedObjects.CommManager.IsConnected;
		}

		public override bool BecomeInactive()
		{
			// If the base class refuses, the container stays active and m_fActive keeps its true
			// value.
			if (base.BecomeInactive() == false)
				return false;
			m_fActive = false;
			return true;
		}

		protected override void AssignMultilingualTexts()
		{
			base.AssignMultilingualTexts();
			// Dictionary keys are the designer item names, so renaming an item in the designer
			// changes which entry is looked up.
			labelItemTransfer.Text = CDictionary.GetDictionaryEntry(ribbonBarTransfer.Name);
			buttonItemReadFromDevice.Tooltip = CDictionary.GetDictionaryEntry(buttonItemReadFromDevice.Name);
			buttonItemSendToDevice.Tooltip = CDictionary.GetDictionaryEntry(buttonItemSendToDevice.Name);
			buttonItemSave.Tooltip = CDictionary.GetDictionaryEntry(buttonItemSave.Name);
			buttonItemOpen.Tooltip = CDictionary.GetDictionaryEntry(buttonItemOpen.Name);
			labelItemClock.Text = CDictionary.GetDictionaryEntry(ribbonBarClock.Name);
			buttonItemClock.Tooltip = CDictionary.GetDictionaryEntry(buttonItemClock.Name);
		}

		protected override void RegisterToEvents()
		{
			base.RegisterToEvents();
			// These two events drive the clock button; nothing in this class unsubscribes them.
			CSharedObjects.MainFormInitialCmdsFinished += new MainFormInitialCmdsFinishedDelegate(MainForm_InitialCmdsFinished);
			CSharedObjects.CommManager.Disconnected += new DisconnectedDelegate(CommManager_Disconnected);
		}

		/// <summary>
		/// is invoked after another tab was selected: the buttons follow the new view
		/// </summary>
		protected override void SelectedTabChanged(TabStripTabChangedEventArgs e)
		{
			// The tab's Tag is expected to hold its task view; any other Tag yields null and
			// disables every transfer button.
			EnableTransferButtons(e.NewTab.Tag as TaskViewConfigBase);
		}

		//Private Methods..................................
		//.................................................
		private void LoadTaskViews()
		{
			// The views are handed to CreateTabsAndShowTabControl in this order.
			m_aTaskViews = new TaskViewConfigBase[]
				{
					new TaskViewDeviceInfo(),
					new TaskViewProbeInfo(),
					new TaskViewSetups(),
					new TaskViewStandardsSafety(),
					new TaskViewStandardsUser()
				};
			foreach (TaskViewConfigBase TaskView in m_aTaskViews)
				TaskView.ControlEnabledChanged += new EventHandler(TaskView_ControlEnabledChanged);
		}

		private void EnableTransferButtons(TaskViewConfigBase TaskView)
		{
			// Each button needs both a view and that view's own flag, so a null view turns all
			// four off.
			buttonItemReadFromDevice.Enabled = TaskView != null && TaskView.ReadFromDeviceControlEnabled;
			buttonItemSendToDevice.Enabled = TaskView != null && TaskView.SendToDeviceControlEnabled;
			buttonItemSave.Enabled = TaskView != null && TaskView.SaveControlEnabled;
			buttonItemOpen.Enabled = TaskView != null && TaskView.OpenControlEnabled;
		}

		//Event Handlers...................................
		//.................................................
		private void TaskView_ControlEnabledChanged(object sender, EventArgs e)
		{
			// Changes from background views are ignored here and picked up by SelectedTabChanged
			// once their tab is chosen.
			if (sender == SelectedTaskView)
				EnableTransferButtons((TaskViewConfigBase)sender);
		}

		private void MainForm_InitialCmdsFinished(EventArgs e)
		{
			// While inactive the button is left alone; BecomeActive later sets it from
			// IsConnected.
			if (m_fActive)
				buttonItemClock.Enabled = true;
		}

		private void CommManager_Disconnected(CCommunicationManager sender, EventArgs e)
		{
			// Applied whether or not the container is active, so the button never stays enabled
			// after a disconnect.
			buttonItemClock.Enabled = false;
		}

		/// <summary>
		/// The cast relies on EnableTransferButtons, which enables this button only for a
		/// TaskViewConfigBase view.
		/// </summary>
		private void buttonItemReadFromDevice_Click(object sender, EventArgs e)
		{
			((TaskViewConfigBase)SelectedTaskView).ReadFromDevice();
		}

		private void buttonItemSendToDevice_Click(object sender, EventArgs e)
		{
			((TaskViewConfigBase)SelectedTaskView).SendToDevice();
		}

		private void buttonItemSave_Click(object sender, EventArgs e)
		{
			((TaskViewConfigBase)SelectedTaskView).Save();
		}

		private void buttonItemOpen_Click(object sender, EventArgs e)
		{
			((TaskViewConfigBase)SelectedTaskView).Open();
		}

		/// <summary>
		/// sets the device's date and time to the PC clock
		/// </summary>
		private void buttonItemClock_Click(object sender, EventArgs e)
		{
			// A single reading feeds both commands; two separate reads at 23:59:59.999 and
			// 00:00:00.000 would pair the old date with the new time.
			DateTime Now = DateTime.Now;
			CSetDateCmd SetDateCmd = new CSetDateCmd();
			SetDateCmd.DateParam = Now;
			CSetTimeCmd SetTimeCmd = new CSetTimeCmd();
			SetTimeCmd.TimeParam = Now;
			// The date command is queued before the time command, and both use the same first
			// argument.
			CSharedObjects.CommManager.EnqueueCmd(0, SetDateCmd);
			CSharedObjects.CommManager.EnqueueCmd(0, SetTimeCmd);
		}

		//Events from designer.........................
		//.............................................
		private void TaskViewContainerConfiguration_Load(object sender, EventArgs e)
		{
			// The views must exist before the tabs are built from them, so the order of these two
			// calls matters.
			LoadTaskViews();
			CreateTabsAndShowTabControl(m_aTaskViews);
		}

		protected override void Dispose(bool disposing)
		{
			if (disposing && (components != null))
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}

		#region Component Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this.toolbar1 = new DevComponents.DotNetBar.Bar();
			this.ribbonBarTransfer = new DevComponents.DotNetBar.ItemContainer();
			this.itemContainerTransfer1 = new DevComponents.DotNetBar.ItemContainer();
			this.labelItemTransfer = new DevComponents.DotNetBar.LabelItem();
			this.itemContainerTransfer2 = new DevComponents.DotNetBar.ItemContainer();
			this.buttonItemReadFromDevice = new DevComponents.DotNetBar.ButtonItem();
			this.buttonItemSendToDevice = new DevComponents.DotNetBar.ButtonItem();
			this.buttonItemSave = new DevComponents.DotNetBar.ButtonItem();
			this.buttonItemOpen = new DevComponents.DotNetBar.ButtonItem();
			this.ribbonBarClock = new DevComponents.DotNetBar.ItemContainer();
			this.itemContainerClock1 = new DevComponents.DotNetBar.ItemContainer();
			this.labelItemClock = new DevComponents.DotNetBar.LabelItem();
			this.itemContainerClock2 = new DevComponents.DotNetBar.ItemContainer();
			this.buttonItemClock = new DevComponents.DotNetBar.ButtonItem();
			((System.ComponentModel.ISupportInitialize)(this.toolbar1)).BeginInit();
			this.SuspendLayout();
			// 
			// toolbar1
			// 
			this.toolbar1.Items.AddRange(new DevComponents.DotNetBar.BaseItem[] {
				this.ribbonBarTransfer,
				this.ribbonBarClock});
			this.toolbar1.Location = new System.Drawing.Point(25, 449);
			this.toolbar1.Name = "toolbar1";
			this.toolbar1.Size = new System.Drawing.Size(492, 40);
			this.toolbar1.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2003;
			this.toolbar1.TabIndex = 5;
			this.toolbar1.TabStop = false;
			this.toolbar1.Visible = false;
			// 
			// ribbonBarTransfer
			// 
			this.ribbonBarTransfer.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical;
			this.ribbonBarTransfer.MinimumSize = new System.Drawing.Size(0, 0);
			this.ribbonBarTransfer.Name = "ribbonBarTransfer";
			this.ribbonBarTransfer.SubItems.AddRange(new DevComponents.DotNetBar.BaseItem[] {
				this.itemContainerTransfer1,
				this.itemContainerTransfer2});
			// 
			// itemContainerTransfer1
			// 
			this.itemContainerTransfer1.BeginGroup = true;
			this.itemContainerTransfer1.HorizontalItemAlignment = DevComponents.DotNetBar.eHorizontalItemsAlignment.Center;
			this.itemContainerTransfer1.MinimumSize = new System.Drawing.Size(0, 0);
			this.itemContainerTransfer1.Name = "itemContainerTransfer1";
			this.itemContainerTransfer1.SubItems.AddRange(new DevComponents.DotNetBar.BaseItem[] {
				this.labelItemTransfer});
			// 
			// labelItemTransfer
			// 
			this.labelItemTransfer.BorderType = DevComponents.DotNetBar.eBorderType.None;
			this.labelItemTransfer.ForeColor = System.Drawing.Color.Gray;
			this.labelItemTransfer.Name = "labelItemTransfer";
			this.labelItemTransfer.Text = "ribbonBarTransfer";
			// 
			// itemContainerTransfer2
			// 
			this.itemContainerTransfer2.MinimumSize = new System.Drawing.Size(0, 0);
			this.itemContainerTransfer2.Name = "itemContainerTransfer2";
			this.itemContainerTransfer2.SubItems.AddRange(new DevComponents.DotNetBar.BaseItem[] {
				this.buttonItemReadFromDevice,
				this.buttonItemSendToDevice,
				this.buttonItemSave,
				this.buttonItemOpen});
			// 
			// buttonItemReadFromDevice
			// 
			this.buttonItemReadFromDevice.Name = "buttonItemReadFromDevice";
			this.buttonItemReadFromDevice.Text = "Read";
			this.buttonItemReadFromDevice.Click += new System.EventHandler(this.buttonItemReadFromDevice_Click);
			// 
			// buttonItemSendToDevice
			// 
			this.buttonItemSendToDevice.Name = "buttonItemSendToDevice";
			this.buttonItemSendToDevice.Text = "Send";
			this.buttonItemSendToDevice.Click += new System.EventHandler(this.buttonItemSendToDevice_Click);
			// 
			// buttonItemSave
			// 
			this.buttonItemSave.Name = "buttonItemSave";
			this.buttonItemSave.Text = "Save";
			this.buttonItemSave.Click += new System.EventHandler(this.buttonItemSave_Click);
			// 
			// buttonItemOpen
			// 
			this.buttonItemOpen.Name = "buttonItemOpen";
			this.buttonItemOpen.Text = "Open";
			this.buttonItemOpen.Click += new System.EventHandler(this.buttonItemOpen_Click);
			// 
			// ribbonBarClock
			// 
			this.ribbonBarClock.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical;
			this.ribbonBarClock.MinimumSize = new System.Drawing.Size(0, 0);
			this.ribbonBarClock.Name = "ribbonBarClock";
			this.ribbonBarClock.SubItems.AddRange(new DevComponents.DotNetBar.BaseItem[] {
				this.itemContainerClock1,
				this.itemContainerClock2});
			// 
			// itemContainerClock1
			// 
			this.itemContainerClock1.BeginGroup = true;
			this.itemContainerClock1.HorizontalItemAlignment = DevComponents.DotNetBar.eHorizontalItemsAlignment.Center;
			this.itemContainerClock1.MinimumSize = new System.Drawing.Size(0, 0);
			this.itemContainerClock1.Name = "itemContainerClock1";
			this.itemContainerClock1.SubItems.AddRange(new DevComponents.DotNetBar.BaseItem[] {
				this.labelItemClock});
			// 
			// labelItemClock
			// 
			this.labelItemClock.BorderType = DevComponents.DotNetBar.eBorderType.None;
			this.labelItemClock.ForeColor = System.Drawing.Color.Gray;
			this.labelItemClock.Name = "labelItemClock";
			this.labelItemClock.Text = "ribbonBarClock";
			// 
			// itemContainerClock2
			// 
			this.itemContainerClock2.MinimumSize = new System.Drawing.Size(0, 0);
			this.itemContainerClock2.Name = "itemContainerClock2";
			this.itemContainerClock2.SubItems.AddRange(new DevComponents.DotNetBar.BaseItem[] {
				this.buttonItemClock});
			// 
			// buttonItemClock
			// 
			this.buttonItemClock.Name = "buttonItemClock";
			this.buttonItemClock.Text = "Clock";
			this.buttonItemClock.Click += new System.EventHandler(this.buttonItemClock_Click);
			// 
			// TaskViewContainerConfiguration
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
			this.Controls.Add(this.toolbar1);
			this.Name = "TaskViewContainerConfiguration";
			this.Load += new System.EventHandler(this.TaskViewContainerConfiguration_Load);
			this.Controls.SetChildIndex(this.toolbar1, 0);
			((System.ComponentModel.ISupportInitialize)(this.toolbar1)).EndInit();
			this.ResumeLayout(false);
		}
		#endregion
	}
}
