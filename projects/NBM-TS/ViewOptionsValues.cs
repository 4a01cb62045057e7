/*
 * Option panel for the values views, with comboboxes for the unit, the number format and GPS data
 * on or off, plus a fixed combi-probe unit label. The owner sets the current choices through the
 * properties and listens to UnitChanged, NumberFormatChanged and GPSDataChanged. These events only
 * pass a combobox change on, and the new value is then read back through the same property. The
 * static factories and FillUnits are shared with ViewOptionsChart.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using Jalvanor.Constants.NBM;

namespace Jalvanor.NBM_TS
{
	/// <summary>
	/// View options of the values views (dock window "view options"): unit, results format and
	/// GPS data columns. The values view sets the current values and takes the user's choice
	/// from the ...Changed events.
	/// </summary>
	public class ViewOptionsValues : UserControl
	{
		#region Members

		/// <summary>the units a field strength can be shown in</summary>
		private static readonly teNBM[] s_aeFieldUnits = new teNBM[] { teNBM.V_m, teNBM.A_m, teNBM.mW_cm2, teNBM.W_m2 };

		private FlowLayoutPanel panelOptions;
		private Label labelUnitCaption;
		private Combobox comboboxUnit;
		private Label labelNumberFormat;
		private Combobox comboboxNumberFormat;
		private Label labelGPSData;
		private Combobox comboboxGPSData;
		private Label labelCombiProbeUnit;
		private Label labelCombiProbeUnitValue;

		#endregion

		#region Events

		public event EventHandler UnitChanged;
		public event EventHandler NumberFormatChanged;
		public event EventHandler GPSDataChanged;

		#endregion

		#region Construction

		public ViewOptionsValues()
		{
			InitializeComponent();
			// The format values are teNBM formats, and the GPS values are teNBM.yes and no, shown
			// with the ModeOn and ModeOff texts.
			comboboxNumberFormat.DataSource = new CValueDisplayPair[] {
				new CValueDisplayPair(teNBM.FormatFixed, CDictionary.GetDictionaryEntry(teNBM.FormatFixed.ToString())),
				new CValueDisplayPair(teNBM.FormatEngineering, CDictionary.GetDictionaryEntry(teNBM.FormatEngineering.ToString())) };
			comboboxGPSData.DataSource = new CValueDisplayPair[] {
				new CValueDisplayPair(teNBM.yes, CDictionary.GetDictionaryEntry(teNBM.ModeOn.ToString())),
				new CValueDisplayPair(teNBM.no, CDictionary.GetDictionaryEntry(teNBM.ModeOff.ToString())) };
			// The combi-probe row always shows the UnitVM entry.
			labelCombiProbeUnitValue.Text = CDictionary.GetDictionaryEntry(teNBM.UnitVM.ToString());
		}

		/// <summary>
		/// fills a unit combobox: all field units, or only Unit if it is none of them; a unit of
		/// another name with the same text (e.g. the live measurement's V/m) counts as the field unit
		/// </summary>
		internal static void FillUnits(Combobox Box, teNBM Unit)
		{
			// Matches on unit text rather than enum value, so any unit whose text equals a field
			// unit's text selects that field unit; the index is -1 if none matches.
			int nIndex = Array.FindIndex(s_aeFieldUnits, e => CSharedObjects.GetUnitString(e) == CSharedObjects.GetUnitString(Unit));
			if (nIndex >= 0)
				Unit = s_aeFieldUnits[nIndex];
			// A match offers all four field units with the matched one selected; without a match
			// only Unit itself is offered.
			teNBM[] aeUnits = (nIndex < 0) ? new teNBM[] { Unit } : s_aeFieldUnits;
			CValueDisplayPair[] aPairs = new CValueDisplayPair[aeUnits.Length];
			for (int i = 0; i < aeUnits.Length; i++)
				aPairs[i] = new CValueDisplayPair(aeUnits[i], CSharedObjects.GetUnitString(aeUnits[i]));
			Box.Clear();
			Box.DataSource = aPairs;
			Box.SelectedValue = Unit;
		}

		#endregion

		#region Properties

		public teNBM Unit
		{
			// Expects FillUnits to have run so that a unit is selected.
			get { return (teNBM)comboboxUnit.SelectedValue; }
			set { FillUnits(comboboxUnit, value); }
		}

		public teNBM NumberFormat
		{
			get { return (teNBM)comboboxNumberFormat.SelectedValue; }
			// every format but the fixed one is shown in engineering notation
			set { comboboxNumberFormat.SelectedValue = (value == teNBM.FormatFixed) ? teNBM.FormatFixed : teNBM.FormatEngineering; }
		}

		public bool NumberFormatVisible
		{
			get { return comboboxNumberFormat.Visible; }
			set { labelNumberFormat.Visible = comboboxNumberFormat.Visible = value; }
		}

		public teNBM GPSData
		{
			// No selection reads as no.
			get { return (comboboxGPSData.SelectedValue == null) ? teNBM.no : (teNBM)comboboxGPSData.SelectedValue; }
			set { comboboxGPSData.SelectedValue = value; }
		}

		public bool GPSDataVisible
		{
			get { return comboboxGPSData.Visible; }
			set { labelGPSData.Visible = comboboxGPSData.Visible = value; }
		}

		public bool CombiProbeUnitVisible
		{
			get { return labelCombiProbeUnitValue.Visible; }
			set { labelCombiProbeUnit.Visible = labelCombiProbeUnitValue.Visible = value; }
		}

		#endregion

		#region Event handlers

		private void comboboxUnit_SelectedComboboxItemChanged(object sender, EventArgs e)
		{
			if (UnitChanged != null)
				UnitChanged(this, EventArgs.Empty);
		}

		private void comboboxNumberFormat_SelectedComboboxItemChanged(object sender, EventArgs e)
		{
			if (NumberFormatChanged != null)
				NumberFormatChanged(this, EventArgs.Empty);
		}

		private void comboboxGPSData_SelectedComboboxItemChanged(object sender, EventArgs e)
		{
			if (GPSDataChanged != null)
				GPSDataChanged(this, EventArgs.Empty);
		}

		#endregion

		#region Component Designer generated code

		/// <summary>caption label of an option, as in the other dock windows</summary>
		internal static Label NewCaption(string Key, bool Group)
		{
			Label label = new Label();
			label.Name = Key;
			label.Text = CDictionary.GetDictionaryEntry(Key);
			label.AutoSize = true;
			// Group captions get a 12-pixel top gap, bold text and dark blue colour; option
			// captions get 6 pixels and grey.
			label.Margin = new Padding(3, Group ? 12 : 6, 3, 0);
			label.ForeColor = Group ? Color.FromArgb(21, 66, 139) : Color.DimGray;
			if (Group)
				label.Font = new Font(SystemFonts.DefaultFont, FontStyle.Bold);
			return label;
		}

		/// <summary>
		/// Combobox at the 170-pixel panel width, with Handler attached to
		/// SelectedComboboxItemChanged.
		/// </summary>
		internal static Combobox NewCombobox(string Name, SelectedComboboxItemChangedDelegate Handler)
		{
			Combobox box = new Combobox();
			box.Name = Name;
			box.Size = new Size(170, 21);
			box.BorderStyle = BorderStyle.FixedSingle;
			box.SelectedComboboxItemChanged += Handler;
			return box;
		}

		/// <summary>
		/// Adds the rows top-down as caption and control pairs; the combi-probe value label is a
		/// plain AutoSize label.
		/// </summary>
		private void InitializeComponent()
		{
			this.panelOptions = new System.Windows.Forms.FlowLayoutPanel();
			this.labelUnitCaption = NewCaption("labelUnitCaption", false);
			this.comboboxUnit = NewCombobox("comboboxUnit", new SelectedComboboxItemChangedDelegate(this.comboboxUnit_SelectedComboboxItemChanged));
			this.labelNumberFormat = NewCaption("labelNumberFormat", false);
			this.comboboxNumberFormat = NewCombobox("comboboxNumberFormat", new SelectedComboboxItemChangedDelegate(this.comboboxNumberFormat_SelectedComboboxItemChanged));
			this.labelGPSData = NewCaption("labelGPSData", false);
			this.comboboxGPSData = NewCombobox("comboboxGPSData", new SelectedComboboxItemChangedDelegate(this.comboboxGPSData_SelectedComboboxItemChanged));
			this.labelCombiProbeUnit = NewCaption("labelCombiProbeUnit", false);
			this.labelCombiProbeUnitValue = new System.Windows.Forms.Label();
			this.panelOptions.SuspendLayout();
			this.SuspendLayout();
			// 
			// labelCombiProbeUnitValue
			// 
			this.labelCombiProbeUnitValue.AutoSize = true;
			this.labelCombiProbeUnitValue.Name = "labelCombiProbeUnitValue";
			// 
			// panelOptions
			// 
			this.panelOptions.AutoScroll = true;
			this.panelOptions.Dock = System.Windows.Forms.DockStyle.Fill;
			this.panelOptions.FlowDirection = System.Windows.Forms.FlowDirection.TopDown;
			this.panelOptions.WrapContents = false;
			this.panelOptions.Name = "panelOptions";
			this.panelOptions.Controls.AddRange(new Control[] {
				this.labelUnitCaption, this.comboboxUnit,
				this.labelNumberFormat, this.comboboxNumberFormat,
				this.labelGPSData, this.comboboxGPSData,
				this.labelCombiProbeUnit, this.labelCombiProbeUnitValue });
			// 
			// ViewOptionsValues
			// 
			this.BackColor = System.Drawing.Color.White;
			this.Controls.Add(this.panelOptions);
			this.Name = "ViewOptionsValues";
			this.Size = new System.Drawing.Size(200, 300);
			this.panelOptions.ResumeLayout(false);
			this.panelOptions.PerformLayout();
			this.ResumeLayout(false);
		}

		#endregion
	}
}
