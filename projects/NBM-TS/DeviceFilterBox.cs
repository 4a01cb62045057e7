/*
 * Shows the devices of a filter as a checked list inside a wizard and returns a new filter array
 * with the user's check states. ShowDialog passes the incoming array as the wizard's first start
 * parameter. BecomeActive reads it back and fills the list in array order. OnNextClicked then
 * rebuilds the array by position, so list index i must always match array index i. The apply
 * button stays disabled while no device is checked.
 */
using System;
using System.Windows.Forms;

namespace Jalvanor.NBM_TS
{
	/// <summary>
	/// Lets the user choose the devices whose datasets the database index shows.
	/// It is shown as the only state of a wizard; "Apply" hands the changed filter back.
	/// </summary>
	public class DeviceFilterBox : WizardStateBase
	{
		#region Private Attributes

		private System.ComponentModel.IContainer components;
		private Label labelWSDFAvailableDevices;
		private CheckedListBox checkedListBoxDevices;

		/// <summary>
		/// Filter shown in the list, in the same order as its items; BecomeActive replaces null
		/// with an empty array.
		/// </summary>
		private IndexDatabase.CDeviceFilter[] m_aDeviceFilter;

		#endregion

		#region Construction

		public DeviceFilterBox()
		{
			InitializeComponent();

			ButtonBackVisible = false;
		}

		/// <summary>
		/// Shows the devices of the given filter with their check state
		/// </summary>
		/// <returns>the filter as checked by the user, null if cancelled</returns>
		public static IndexDatabase.CDeviceFilter[] ShowDialog(IndexDatabase.CDeviceFilter[] DeviceFilter)
		{
			object[] aobjResult = Wizard.ShowWizard(CDictionary.GetDictionaryEntry("WizardDeviceFilterCaption"),
				new DeviceFilterBox(), new object[] { DeviceFilter });
			// Null is returned when the wizard hands back no values.
			if (aobjResult == null || aobjResult.Length == 0)
				return null;
			// The as cast yields null if the first value is not a filter array.
			return aobjResult[0] as IndexDatabase.CDeviceFilter[];
		}

		#endregion

		#region Overrides

		protected override void AssignMultilingualTexts()
		{
			base.AssignMultilingualTexts();

			HeaderText1 = CDictionary.GetDictionaryEntry("WSDeviceFilterHeader1");
			HeaderText2 = CDictionary.GetDictionaryEntry("WSDeviceFilterHeader2");
			labelWSDFAvailableDevices.Text = CDictionary.GetDictionaryEntry(labelWSDFAvailableDevices.Name);
			ButtonNextText = CDictionary.GetDictionaryEntry("buttonWSDFApply");
		}

		public override void BecomeActive()
		{
			if (WizardOwner.StartParameters != null && WizardOwner.StartParameters.Length > 0)
				m_aDeviceFilter = WizardOwner.StartParameters[0] as IndexDatabase.CDeviceFilter[];
			// An empty array keeps OnNextClicked from dereferencing null; the list is then empty
			// and apply stays disabled.
			if (m_aDeviceFilter == null)
				m_aDeviceFilter = new IndexDatabase.CDeviceFilter[0];

			checkedListBoxDevices.Items.Clear();
			foreach (IndexDatabase.CDeviceFilter DeviceFilter in m_aDeviceFilter)
				checkedListBoxDevices.Items.Add(DeviceFilter.Device, DeviceFilter.Checked);
			ButtonNextEnabled = checkedListBoxDevices.CheckedItems.Count > 0;

			checkedListBoxDevices.Focus();
		}

		protected override void OnNextClicked()
		{
			// New filter objects are built, so the caller's array is left unchanged.
			IndexDatabase.CDeviceFilter[] aDeviceFilter = new IndexDatabase.CDeviceFilter[m_aDeviceFilter.Length];
			for (int i = 0; i < aDeviceFilter.Length; i++)
				aDeviceFilter[i] = new IndexDatabase.CDeviceFilter(m_aDeviceFilter[i].Device, checkedListBoxDevices.GetItemChecked(i));

			WizardOwner.ReturnValues = new object[] { aDeviceFilter };
			WizardOwner.ChangeState(null);
		}

		#endregion

		#region Event Handlers

		/// <summary>
		/// at least one device must stay checked
		/// </summary>
		private void checkedListBoxDevices_ItemCheck(object sender, ItemCheckEventArgs e)
		{
			// ItemCheck fires before CheckedItems updates, so the pending change is added by hand:
			// with 1 checked, unchecking gives 1 - 1 = 0, which disables apply.
			int nChecked = checkedListBoxDevices.CheckedItems.Count + (e.NewValue == CheckState.Checked ? 1 : -1);
			ButtonNextEnabled = nChecked > 0;
		}

		#endregion

		#region Component Designer generated code

		protected override void Dispose(bool disposing)
		{
			if (disposing && components != null)
				components.Dispose();
			base.Dispose(disposing);
		}

		private void InitializeComponent()
		{
			this.labelWSDFAvailableDevices = new System.Windows.Forms.Label();
			this.checkedListBoxDevices = new System.Windows.Forms.CheckedListBox();
			this.panelMain.SuspendLayout();
			this.SuspendLayout();
			// 
			// panelMain
			// 
			this.panelMain.Controls.Add(this.checkedListBoxDevices);
			this.panelMain.Controls.Add(this.labelWSDFAvailableDevices);
			// 
			// labelWSDFAvailableDevices
			// 
			this.labelWSDFAvailableDevices.AutoSize = true;
			this.labelWSDFAvailableDevices.Location = new System.Drawing.Point(18, 15);
			this.labelWSDFAvailableDevices.Name = "labelWSDFAvailableDevices";
			this.labelWSDFAvailableDevices.Size = new System.Drawing.Size(120, 13);
			this.labelWSDFAvailableDevices.TabIndex = 0;
			this.labelWSDFAvailableDevices.Text = "labelWSDFAvailableDevices";
			// 
			// checkedListBoxDevices
			// 
			this.checkedListBoxDevices.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
			| System.Windows.Forms.AnchorStyles.Left)
			| System.Windows.Forms.AnchorStyles.Right)));
			this.checkedListBoxDevices.CheckOnClick = true;
			this.checkedListBoxDevices.Location = new System.Drawing.Point(21, 31);
			this.checkedListBoxDevices.Name = "checkedListBoxDevices";
			this.checkedListBoxDevices.Size = new System.Drawing.Size(417, 199);
			this.checkedListBoxDevices.TabIndex = 1;
			this.checkedListBoxDevices.ItemCheck += new System.Windows.Forms.ItemCheckEventHandler(this.checkedListBoxDevices_ItemCheck);
			// 
			// DeviceFilterBox
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.Name = "DeviceFilterBox";
			this.panelMain.ResumeLayout(false);
			this.panelMain.PerformLayout();
			this.ResumeLayout(false);
		}

		#endregion
	}
}
