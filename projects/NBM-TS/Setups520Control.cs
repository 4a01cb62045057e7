/*
 * Shows one meter setup as nine label and combobox rows, lets the user edit it, and moves it
 * between the device, files and the screen. Reading chains nine get commands through the
 * communication queue. Each response lands in HandleGetSetupPara, which stores one field of
 * m_CurrentSetup520 and queues the next command; the last response triggers the display. Writing
 * runs the same kind of chain through HandleSetSetupPara, after a firmware version check. Combobox
 * edits go straight into m_CurrentSetup520, which Save writes to a file and Open replaces, and
 * alarm thresholds are kept as indices into per-unit string tables.
 */
using System;
using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.Windows.Forms;


// Dependecies:
using Jalvanor;
using Jalvanor.Constants.NBM;
using Jalvanor.DeviceCommunication;
using Jalvanor.DeviceCommunication.NBM;
using Jalvanor.Setup.NBM;
using Jalvanor.VersionDeviceFWSupport.NBM;


namespace Jalvanor.NBM_TS
{
	/// <summary>
	/// Summary description for 520 Setups.
	/// </summary>
	public class Setups520Control : System.Windows.Forms.UserControl
	{
		/// <summary>
		/// Step counter for the read chain. ReadFromDevice resets it to 0, and HandleGetSetupPara
		/// advances it once per response to decide which field that response carries.
		/// </summary>
		private int m_nGetSetupParaState = 0;
		/// <summary>
		/// Step counter for the write chain. SendToDevice resets it to 0, and HandleSetSetupPara
		/// advances it to decide which field to send next.
		/// </summary>
		private int m_nSetSetupParaState = 0;
		/// <summary>
		/// Tells where the displayed setup came from. ClearReadOutSetups resets it only when it is
		/// READ_OUT_SETUP, so a setup opened from a file survives that call.
		/// </summary>
		public TaskViewSetups.teSetupsDisplayState SetupsDisplayState = TaskViewSetups.teSetupsDisplayState.NO_SETUP;
		private System.ComponentModel.IContainer components;
		private System.Windows.Forms.Panel panelRight;
		private System.Windows.Forms.Panel panelLeft;
		/// <summary>
		/// Firmware version the displayed setup belongs to: the connected device's version after a
		/// read, or the one passed to Open. It picks the unit list, is checked against the device
		/// before writing, and is saved with the file.
		/// </summary>
		private Version m_DisplayedSetupsFWVersion = null;
		/// <summary>
		/// The single setup that is shown and edited. The read chain, the combobox handler, Save
		/// and SendToDevice all work on this object, and Open may replace it with one from a file.
		/// </summary>
		private CSetup520 m_CurrentSetup520 = new CSetup520();
		private LabelWithBorders labelDeviceSetupAvgTime;
		private LabelWithBorders labelDeviceSetupUnit;
		private LabelWithBorders labelDeviceSetupAlarmFct;
		private LabelWithBorders labelDeviceSetupAlarmN;
		private LabelWithBorders labelDeviceSetupAlarmS;
		private LabelWithBorders labelDeviceSetupBacklight;
		private LabelWithBorders labelDeviceSetupAutoPower;
		private LabelWithBorders labelDeviceSetupAutoZero;
		private LabelWithBorders labelDeviceSetupSpatialMode;
		/// <summary>
		/// labelNames and comboboxes are parallel arrays: entry n of each forms one row, in the
		/// order the rows are stacked.
		/// </summary>
		private LabelWithBorders[] labelNames;
		private Combobox[] comboboxes;
		private Combobox comboboxUnit;
		private Combobox comboboxAlarmFunction;
		private Combobox comboboxAvgTime;
		private Combobox comboboxAlarmThrN;
		private Combobox comboboxAlarmThrS;
		private Combobox comboboxAutoLight;
		private Combobox comboboxAutoPower;
		private Combobox comboboxSpatialMode;
		private Combobox comboboxAutoZero;
		/// <summary>
		/// Display strings for the flat alarm threshold, one table per unit. A threshold is stored
		/// as an index into the table of the current unit, not as a number.
		/// </summary>
		private string[] m_astrV_mAlarmThrs;
		private string[] m_astrA_mAlarmThrs;
		private string[] m_astrW_m2AlarmThrs;
		private string[] m_astrmW_m2AlarmThrs;
		/// <summary>
		/// Display strings for the shaped threshold, a percentage, so this one table serves every
		/// unit.
		/// </summary>
		private string[] m_astrPercentAlarmThrs;
		private string[] m_astruTAlarmThrs;
		/// <summary>
		/// Set once FillComboboxes has built the fixed lists. Only ClearReadOutSetups clears it, so
		/// otherwise the lists, including the firmware-dependent unit list, are built just once.
		/// </summary>
		private bool m_fComboboxesFilled = false;
		/// <summary>
		/// Must be assigned before any setup is displayed, because DisplaySetup520 calls it.
		/// </summary>
		public TaskViewSetups Owner;


		/// <summary>
		/// Creates the designer controls, then groups them into the two arrays so one loop styles
		/// every row alike. The threshold tables are prepared here, before any setup can be
		/// displayed.
		/// </summary>
		public Setups520Control()
		{
			InitializeComponent();

			///////////////////////////////////////////////////////////////////////
			// Labels and comboboxes:
			labelNames = new LabelWithBorders[]{
				labelDeviceSetupAvgTime, labelDeviceSetupUnit, labelDeviceSetupAlarmFct, labelDeviceSetupAlarmN, labelDeviceSetupAlarmS, 
				labelDeviceSetupBacklight, labelDeviceSetupAutoPower, labelDeviceSetupAutoZero, labelDeviceSetupSpatialMode
			};
			comboboxes = new Combobox[]{
				comboboxAvgTime, comboboxUnit, comboboxAlarmFunction, comboboxAlarmThrN, comboboxAlarmThrS,
				comboboxAutoLight, comboboxAutoPower, comboboxAutoZero, comboboxSpatialMode
			};

			// Labels:
			for (int n = 0; n < labelNames.Length; n++)
			{
				// AutoSize is turned off so that the fixed height of 23 holds. Labels and
				// comboboxes both use 23, so each label lines up with its combobox in the other
				// panel.
				labelNames[n].AutoSize = false;
				labelNames[n].BackColor = System.Drawing.Color.White;
				labelNames[n].BorderBottom = true;
				labelNames[n].BorderBottomLineColor = System.Drawing.Color.Gray;
				labelNames[n].BorderRight = true;
				labelNames[n].BorderRightLineColor = System.Drawing.Color.Gray;
				labelNames[n].Margin = new Padding(0);
				labelNames[n].Padding = new Padding(10, 4, 0, 0);
				labelNames[n].Height = 23;
			}
	
			// Comboboxes:
			for (int n = 0; n < comboboxes.Length; n++)
			{
				comboboxes[n].BackColor = System.Drawing.Color.White;
				comboboxes[n].BorderBottom = true;
				comboboxes[n].BorderBottomLineColor = Color.Gray;
				comboboxes[n].Padding = new Padding(0, 0, 0, 1);
				comboboxes[n].Height = 23;
				// All comboboxes share one handler, which tells them apart by sender.
				comboboxes[n].SelectedComboboxItemChanged += new SelectedComboboxItemChangedDelegate(this.combobox_SelectedComboboxItemChanged);
			}
			///////////////////////////////////////////////////////////////////////

			InitAlarmThrsStringsN();
			InitAlarmThrsStringsS();
		}


		/// <summary>
		/// Each table is written with the number and SI prefix only; the loops then append the unit
		/// text to every entry. For example, "100 m" becomes "100 m" followed by the V/m unit
		/// string.
		/// </summary>
		private void InitAlarmThrsStringsN()
		{
			// V/m:
			string strUnit = CSharedObjects.GetUnitString(teNBM.eV_m);
			m_astrV_mAlarmThrs = new string[]{
				"100 m", "110 m", "125 m", "140 m", "160 m", "180 m", "200 m", "225 m", "250 m", "280 m", "320 m", "360 m",
				"400 m", "450 m", "500 m", "560 m", "630 m", "710 m", "800 m", "900 m", "1.00 ", "1.10 ", "1.25 ", "1.40 ",
				"1.60 ", "1.80 ", "2.00 ", "2.25 ", "2.50 ", "2.80 ", "3.20 ", "3.60 ", "4.00 ", "4.50 ", "5.00 ", "5.60 ", "6.30 ",
				"7.10 ", "8.00 ", "9.00 ", "10.0 ", "11.0 ", "12.5 ", "14.0 ", "16.0 ", "18.0 ", "20.0 ", "22.5 ", "25.0 ",
				"28.0 ", "32.0 ", "36.0 ", "40.0 ", "45.0 ", "50.0 ", "56.0 ", "63.0 ", "71.0 ", "80.0 ", "90.0 ", "100 ",
				"110 ", "125 ", "140 ", "160 ", "180 ", "200 ", "225 ", "250 ", "280 ", "320 ", "360 ", "400 ", "450 ", "500 ",
				"560 ", "630 ", "710 ", "800 ", "900 ", "1.00 k", "1.10 k", "1.25 k", "1.40 k", "1.60 k", "1.80 k", "2.00 k",
				"2.25 k", "2.50 k", "2.80 k", "3.20 k", "3.60 k", "4.00 k", "4.50 k", "5.00 k", "5.60 k", "6.30 k", "7.10 k",
				"8.00 k", "9.00 k", "10.0 k", "11.0 k", "12.5 k", "14.0 k", "16.0 k", "18.0 k", "20.0 k", "22.5 k", "25.0 k",
				"28.0 k", "32.0 k", "36.0 k", "40.0 k", "45.0 k", "50.0 k", "56.0 k", "63.0 k", "71.0 k", "80.0 k", "90.0 k",
				"100 k"
			};
			for (int n = 0; n < m_astrV_mAlarmThrs.Length; n++)
				m_astrV_mAlarmThrs[n] += strUnit;

			// A/m:
			strUnit = CSharedObjects.GetUnitString(teNBM.eA_m);
			m_astrA_mAlarmThrs = new string[]{
				"250 µ", "280 µ", "320 µ", "360 µ", "400 µ", "450 µ", "500 µ", "560 µ", "630 µ", "710 µ", "800 µ", "900 µ",
				"1.00 m", "1.10 m", "1.25 m", "1.40 m", "1.60 m", "1.80 m", "2.00 m", "2.25 m", "2.50 m", "2.80 m", "3.20 m", "3.60 m",
				"4.00 m", "4.50 m", "5.00 m", "5.60 m", "6.30 m", "7.10 m", "8.00 m", "9.00 m", "10.0 m", "11.0 m", "12.5 m", "14.0 m",
				"16.0 m", "18.0 m", "20.0 m", "22.5 m", "25.0 m", "28.0 m", "32.0 m", "36.0 m", "40.0 m", "45.0 m", "50.0 m", "56.0 m",
				"63.0 m", "71.0 m", "80.0 m", "90.0 m", "100 m", "110 m", "125 m", "140 m", "160 m", "180 m", "200 m", "225 m",
				"250 m", "280 m", "320 m", "360 m", "400 m", "450 m", "500 m", "560 m", "630 m", "710 m", "800 m", "900 m", "1.00 ", "1.10 ",
				"1.25 ", "1.40 ", "1.60 ", "1.80 ", "2.00 ", "2.25 ", "2.50 ", "2.80 ", "3.20 ", "3.60 ", "4.00 ", "4.50 ", "5.00 ", "5.60 ",
				"6.30 ", "7.10 ", "8.00 ", "9.00 ", "10.0 ", "11.0 ", "12.5 ", "14.0 ", "16.0 ", "18.0 ", "20.0 ", "22.5 ", "25.0 ", "28.0 ", "32.0 ",
				"36.0 ", "40.0 ", "45.0 ", "50.0 ", "56.0 ", "63.0 ", "71.0 ", "80.0 ", "90.0 ", "100 ", "110 ", "125 ", "140 ", "160 ", "180 ",
				"200 ", "225 ", "250 "
			};
			for (int n = 0; n < m_astrA_mAlarmThrs.Length; n++)
				m_astrA_mAlarmThrs[n] += strUnit;

			// W/m²:
			strUnit = CSharedObjects.GetUnitString(teNBM.eW_m2);
			m_astrW_m2AlarmThrs = new string[]{
				"25.0 µ", "32.0 µ", "40.0 µ", "50.0 µ", "63.0 µ", "80.0 µ", "100 µ", "125 µ", "160 µ", "200 µ", "250 µ", "320 µ",
				"400 µ", "500 µ", "630 µ", "800 µ", "1.00 m", "1.25 m", "1.60 m", "2.00 m", "2.50 m", "3.20 m", "4.00 m", "5.00 m",
				"6.30 m", "8.00 m", "10.0 m", "12.5 m", "16.0 m", "20.0 m", "25.0 m", "32.0 m", "40.0 m", "50.0 m", "63.0 m", "80.0 m",
				"100 m", "125 m", "160 m", "200 m", "250 m", "320 m", "400 m", "500 m", "630 m", "800 m", "1.00 ", "1.25 ", "1.60 ",
				"2.00 ", "2.50 ", "3.20 ", "4.00 ", "5.00 ", "6.30 ", "8.00 ", "10.0 ", "12.5 ", "16.0 ", "20.0 ", "25.0 ", "32.0 ", "40.0 ",
				"50.0 ", "63.0 ", "80.0 ", "100 ", "125 ", "160 ", "200 ", "250 ", "320 ", "400 ", "500 ", "630 ", "800 ", "1.00 k", "1.25 k", "1.60 k",
				"2.00 k", "2.50 k", "3.20 k", "4.00 k", "5.00 k", "6.30 k", "8.00 k", "10.0 k", "12.5 k", "16.0 k", "20.0 k", "25.0 k", "32.0 k",
				"40.0 k", "50.0 k", "63.0 k", "80.0 k", "100 k", "125 k", "160 k", "200 k", "250 k", "320 k", "400 k", "500 k", "630 k", "800 k",
				"1.00 M", "1.25 M", "1.60 M", "2.00 M", "2.50 M", "3.20 M", "4.00 M", "5.00 M", "6.30 M", "8.00 M", "10.0 M", "12.5 M", "16.0 M", "20.0 M",
				"25.0 M"
			};
			for (int n = 0; n < m_astrW_m2AlarmThrs.Length; n++)
				m_astrW_m2AlarmThrs[n] += strUnit;

			// mW/m²:
			strUnit = CSharedObjects.GetUnitString(teNBM.meW_m2);
			// The mW/m² unit text already carries a milli prefix, but the table entries supply
			// their own prefix. The first 'm' is therefore removed before appending, so "2.50 n"
			// reads as nano of the base unit.
			int iIndex = strUnit.IndexOf('m');
			strUnit = strUnit.Remove(iIndex, 1);
			m_astrmW_m2AlarmThrs = new string[]{
				"2.50 n", "3.20 n", "4.00 n", "5.00 n", "6.30 n", "8.00 n", "10.0 n", "12.5 n", "16.0 n", "20.0 n", "25.0 n", "32.0 n",
				"40.0 n", "50.0 n", "63.0 n", "80.0 n", "100 n", "125 n", "160 n", "200 n", "250 n", "320 n", "400 n", "500 n", "630 n",
				"800 n", "1.00 µ", "1.25 µ", "1.60 µ", "2.00 µ", "2.50 µ", "3.20 µ", "4.00 µ", "5.00 µ", "6.30 µ", "8.00 µ", "10.0 µ",
				"12.5 µ", "16.0 µ", "20.0 µ", "25.0 µ", "32.0 µ", "40.0 µ", "50.0 µ", "63.0 µ", "80.0 µ", "100 µ", "125 µ", "160 µ", "200 µ",
				"250 µ", "320 µ", "400 µ", "500 µ", "630 µ", "800 µ", "1.00 m", "1.25 m", "1.60 m", "2.00 m", "2.50 m", "3.20 m", "4.00 m",
				"5.00 m", "6.30 m", "8.00 m", "10.0 m", "12.5 m", "16.0 m", "20.0 m", "25.0 m", "32.0 m", "40.0 m", "50.0 m", "63.0 m", "80.0 m",
				"100 m", "125 m", "160 m", "200 m", "250 m", "320 m", "400 m", "500 m", "630 m", "800 m", "1.00 ", "1.25 ", "1.60 ", "2.00 ",
				"2.50 ", "3.20 ", "4.00 ", "5.00 ", "6.30 ", "8.00 ", "10.0 ", "12.5 ", "16.0 ", "20.0 ", "25.0 ", "32.0 ", "40.0 ", "50.0 ",
				"63.0 ", "80.0", "100 ", "125 ", "160 ", "200 ", "250 ", "320 ", "400 ", "500 ", "630 ", "800 ", "1.00 k", "1.25 k", "1.60 k",
				"2.00 k", "2.50 k"
			};
			for (int n = 0; n < m_astrmW_m2AlarmThrs.Length; n++)
				m_astrmW_m2AlarmThrs[n] += strUnit;

			// µT:
			strUnit = CSharedObjects.GetUnitString(teNBM.euT);
			// Likewise, the µ is removed from the µT unit text because the entries carry prefixes
			// from p up to µ.
			iIndex = strUnit.IndexOf('µ');
			strUnit = strUnit.Remove(iIndex, 1);
			m_astruTAlarmThrs = new string[]{
				"320 p", "360 p", "400 p", "450 p", "500 p", "560 p", "630 p", "710 p", "800 p", "900 p", "1.00 n", "1.10 n",
				"1.25 n", "1.40 n", "1.60 n", "1.80 n", "2.00 n", "2.25 n", "2.50 n", "2.80 n", "3.20 n", "3.60 n", "4.00 n",
				"4.50 n", "5.00 n", "5.60 n", "6.30 n", "7.10 n", "8.00 n", "9.00 n", "10.00 n", "11.00 n", "12.50 n", "14.00 n",
				"16.00 n", "18.00 n", "20.00 n", "22.50 n", "25.00 n", "28.00 n", "32.00 n", "36.00 n", "40.00 n", "45.00 n", "50.00 n",
				"56.00 n", "63.00 n", "71.00 n", "80.00 n", "90.00 n", "100 n", "110 n", "125 n", "140 n", "160 n", "180 n", "200 n", "225 n",
				"250 n", "280 n", "320 n", "360 n", "400 n", "450 n", "500 n", "560 n", "630 n", "710 n", "800 n", "900 n", "1.00 µ", "1.10 µ",
				"1.25 µ", "1.40 µ", "1.60 µ", "1.80 µ", "2.00 µ", "2.25 µ", "2.50 µ", "2.80 µ", "3.20 µ", "3.60 µ", "4.00 µ", "4.50 µ",
				"5.00 µ", "5.60 µ", "6.30 µ", "7.10 µ", "8.00 µ", "9.00 µ", "10.0 µ", "11.0 µ", "12.50 µ", "14.0 µ", "16.0 µ", "18.0 µ",
				"20.0 µ", "22.5 µ", "25.0 µ", "28.0 µ", "32.0 µ", "36.0 µ", "40.0 µ", "45.0 µ", "50.0 µ", "56.0 µ", "63.0 µ", "71.0 µ",
				"80.0 µ", "90.0 µ", "100 µ", "110 µ", "125 µ", "140 µ", "160 µ", "180 µ", "200 µ", "225 µ", "250 µ", "280 µ", "320 µ"
			};
			for (int n = 0; n < m_astruTAlarmThrs.Length; n++)
				m_astruTAlarmThrs[n] += strUnit;
		}


		/// <summary>
		/// The percent table has 51 entries: index 0 is "0.100 %" and index 50 is "10000 %".
		/// </summary>
		private void InitAlarmThrsStringsS()
		{
			// %:
			string strUnit = " %";
			m_astrPercentAlarmThrs = new string[]{
				"0.100", "0.125", "0.160", "0.200", "0.250", "0.320", "0.400", "0.500", "0.630", "0.800", "1.00", "1.25", "1.60", "2.00",
				"2.50", "3.20", "4.00", "5.00", "6.30", "8.00", "10.0", "12.5", "16.0", "20.0", "25.0", "32.0", "40.0", "50.0", "63.0",
				"80.0", "100", "125", "160", "200", "250", "320", "400", "500", "630", "800", "1000", "1250", "1600", "2000", "2500",
				"3200", "4000", "5000", "6300", "8000", "10000"
			};
			for (int n = 0; n < m_astrPercentAlarmThrs.Length; n++)
				m_astrPercentAlarmThrs[n] += strUnit;
		}


		/// <summary>
		/// Each label shows the dictionary text for its control name, followed by a fixed English
		/// tag that is the same in every language.
		/// </summary>
		private void AssignMultilingualTexts()
		{
			// Left panel:
			labelDeviceSetupAvgTime.Text = CDictionary.GetDictionaryEntry(labelDeviceSetupAvgTime.Name) + " (AVG TIME)";
			labelDeviceSetupUnit.Text = CDictionary.GetDictionaryEntry(labelDeviceSetupUnit.Name) + " (UNIT)";
			labelDeviceSetupAlarmFct.Text = CDictionary.GetDictionaryEntry(labelDeviceSetupAlarmFct.Name) + " (ALARM)";
			labelDeviceSetupAlarmN.Text = CDictionary.GetDictionaryEntry(labelDeviceSetupAlarmN.Name) + " (LIMIT FLAT)";
			labelDeviceSetupAlarmS.Text = CDictionary.GetDictionaryEntry(labelDeviceSetupAlarmS.Name) + " (LIMIT SHAP)";
			labelDeviceSetupBacklight.Text = CDictionary.GetDictionaryEntry(labelDeviceSetupBacklight.Name) + " (BACKLIGHT)";
			labelDeviceSetupAutoPower.Text = CDictionary.GetDictionaryEntry(labelDeviceSetupAutoPower.Name) + " (AUTO-OFF)";
			labelDeviceSetupAutoZero.Text = CDictionary.GetDictionaryEntry(labelDeviceSetupAutoZero.Name) + " (AUTO-ZERO)";
			labelDeviceSetupSpatialMode.Text = CDictionary.GetDictionaryEntry(labelDeviceSetupSpatialMode.Name) + " (SPATIAL)";
		}


		/// <summary>
		/// Builds the fixed choice lists. Each item pairs the value stored in the setup with its
		/// display text, and selection is done by value.
		/// </summary>
		private void FillComboboxes()
		{
			if (m_fComboboxesFilled)
				return;

			comboboxUnit.Clear();
			comboboxAlarmFunction.Clear();
			comboboxAlarmThrS.Clear();
			comboboxAutoLight.Clear();
			comboboxAutoPower.Clear();
			comboboxAutoZero.Clear();
			comboboxSpatialMode.Clear();

			Jalvanor.NBM_TS.CValueDisplayPair[] astruAvgTimePairs = CAverageTimes.GetValueDisplayPairs();
			comboboxAvgTime.DataSource = astruAvgTimePairs;

			// Setups from firmware at or above the HP01 support version also get µT in the unit
			// list; older ones get only the four field units.
			if (m_DisplayedSetupsFWVersion >= VersionFW_Support.Version_DeviceFW_SUPPORT_HP01)
			{
				comboboxUnit.DataSource = new CValueDisplayPair[]{
				   new CValueDisplayPair(teNBM.VpM, CSharedObjects.GetUnitString(teNBM.VpM)),
				   new CValueDisplayPair(teNBM.ApM, CSharedObjects.GetUnitString(teNBM.ApM)),
				   new CValueDisplayPair(teNBM.mWpCCm, CSharedObjects.GetUnitString(teNBM.mWpCCm)),
				   new CValueDisplayPair(teNBM.WpCm, CSharedObjects.GetUnitString(teNBM.WpCm)),
				   new CValueDisplayPair(teNBM.uT, CSharedObjects.GetUnitString(teNBM.uT))
				};
			}
			else
			{
				comboboxUnit.DataSource = new CValueDisplayPair[]{
				   new CValueDisplayPair(teNBM.VpM, CSharedObjects.GetUnitString(teNBM.VpM)),
				   new CValueDisplayPair(teNBM.ApM, CSharedObjects.GetUnitString(teNBM.ApM)),
				   new CValueDisplayPair(teNBM.mWpCCm, CSharedObjects.GetUnitString(teNBM.mWpCCm)),
				   new CValueDisplayPair(teNBM.WpCm, CSharedObjects.GetUnitString(teNBM.WpCm))
				};
			}

			comboboxAlarmFunction.DataSource = new CValueDisplayPair[]{
				new CValueDisplayPair(teNBM.AMOUNT, CDictionary.GetDictionaryEntry(teNBM.AMOUNT.ToString())),
				new CValueDisplayPair(teNBM.OFF, CDictionary.GetDictionaryEntry(teNBM.ModeOff.ToString()))
			};

			// The variable is reused here to build the shaped threshold pairs: value n shows entry
			// n of the percent table.
			astruAvgTimePairs = new CValueDisplayPair[m_astrPercentAlarmThrs.Length];
			for (int n = 0; n < m_astrPercentAlarmThrs.Length; n++)
				astruAvgTimePairs[n] = new CValueDisplayPair(n, m_astrPercentAlarmThrs[n]);
			comboboxAlarmThrS.DataSource = astruAvgTimePairs;

			// Backlight stores -1 for the Off entry and int.MaxValue for the On entry; the other
			// values are seconds.
			comboboxAutoLight.DataSource = new CValueDisplayPair[]{
				new CValueDisplayPair(-1, CDictionary.GetDictionaryEntry(teNBM.ModeOff.ToString())),
				new CValueDisplayPair(5, "5 s"), new CValueDisplayPair(10, "10 s"), new CValueDisplayPair(30, "30 s"), new CValueDisplayPair(60, "60 s"),
				new CValueDisplayPair(int.MaxValue, CDictionary.GetDictionaryEntry(teNBM.ModeOn.ToString()))
			};

			// -1 is the Off entry; the other values are minutes. The auto-zero list below uses the
			// same values.
			comboboxAutoPower.DataSource = new CValueDisplayPair[]{
				new CValueDisplayPair(6, "6 min"), new CValueDisplayPair(15, "15 min"), new CValueDisplayPair(30, "30 min"), new CValueDisplayPair(60, "60 min"),
				new CValueDisplayPair(-1, CDictionary.GetDictionaryEntry(teNBM.ModeOff.ToString()))
			};

			comboboxAutoZero.DataSource = new CValueDisplayPair[]{
				new CValueDisplayPair(6, "6 min"), new CValueDisplayPair(15, "15 min"), new CValueDisplayPair(30, "30 min"), new CValueDisplayPair(60, "60 min"),
				new CValueDisplayPair(-1, CDictionary.GetDictionaryEntry(teNBM.ModeOff.ToString()))
			};

			comboboxSpatialMode.DataSource = new CValueDisplayPair[]{
				new CValueDisplayPair(teNBM.NORMAL, CDictionary.GetDictionaryEntry(teNBM.NORMAL.ToString())),
				new CValueDisplayPair(teNBM.SHAPED, CDictionary.GetDictionaryEntry(teNBM.SHAPED.ToString()))
			};

			m_fComboboxesFilled = true;
		}


		/// <summary>
		/// Rebuilds the flat threshold list for one unit. The values are table indices, so the same
		/// index names a different threshold after a unit change.
		/// </summary>
		private void FillComboboxAlarmThrN(teNBM Unit)
		{
			string[] astrN_AlarmThrs;

			// Any unit not matched here falls through to the mW/m² table.
			if (Unit == teNBM.VpM)
				astrN_AlarmThrs = m_astrV_mAlarmThrs;
			else if (Unit == teNBM.ApM)
                astrN_AlarmThrs = m_astrA_mAlarmThrs;
			else if (Unit == teNBM.WpCm)
                astrN_AlarmThrs = m_astrW_m2AlarmThrs;
			else if (Unit == teNBM.uT)
                astrN_AlarmThrs = m_astruTAlarmThrs;
			else  // Unit == teNBM.mWpCCm
                astrN_AlarmThrs = m_astrmW_m2AlarmThrs;

			comboboxAlarmThrN.Clear();
			CValueDisplayPair[] astruAlarmThrPairs = new CValueDisplayPair[astrN_AlarmThrs.Length];
			for (int n = 0; n < astrN_AlarmThrs.Length; n++)
				astruAlarmThrPairs[n] = new CValueDisplayPair(n, astrN_AlarmThrs[n]);
			comboboxAlarmThrN.DataSource = astruAlarmThrPairs;
		}


		/// <summary>
		/// Starts the read chain by queuing only the first command. The rest follow from
		/// HandleGetSetupPara as responses arrive, so this method returns before any value has been
		/// read.
		/// </summary>
		public void ReadFromDevice()
		{
			m_nGetSetupParaState = 0;

			CGetAveragingTimeCmd cmd = new CGetAveragingTimeCmd();
			cmd.ResponseHandler = new ResponseHandlerDelegate(HandleGetSetupPara);
			CSharedObjects.CommManager.EnqueueCmd(0, cmd);
		}


		public void SendToDevice()
		{
			bool fSendMsgWindow = true;

			// Writing is refused when the device firmware is older than the firmware of the
			// displayed setup, such as a setup read from newer firmware and sent to an older
			// device. The user gets a message and nothing is queued.
			Check_WriteVersionToDevice(m_DisplayedSetupsFWVersion, CSharedObjects.ConnectedDeviceFWVersion, out fSendMsgWindow);

			if (fSendMsgWindow == true)
			{
				OKBox.ShowDialog(CDictionary.GetDictionaryEntry("WrongNBMVersionText"), 
				CDictionary.GetDictionaryEntry("MainFormTitle"), OKBox.teIcon.INFORMATION);
				return;
			}


			// The averaging time is sent here first. Its response starts HandleSetSetupPara, which
			// sends the remaining fields one at a time.
			m_nSetSetupParaState = 0;

			CSetAveragingTimeCmd cmd = new CSetAveragingTimeCmd();
			cmd.AveragingTime = m_CurrentSetup520.AveragingTime;
			cmd.ResponseHandler = new ResponseHandlerDelegate(HandleSetSetupPara);
			CSharedObjects.CommManager.EnqueueCmd(0, cmd);
		}


		/// <summary>
		/// Only a strictly older device version sets the flag; an equal or newer version allows
		/// writing.
		/// </summary>
		public void Check_WriteVersionToDevice(Version VersDisplay, Version VersDevice, out bool fSendMsgWindow)
		{			
			fSendMsgWindow = false;

			if (VersDevice < VersDisplay)
				fSendMsgWindow = true;
			else
				fSendMsgWindow = false;
		}


		/// <summary>
		/// The product tag inserted into the file name follows the device connected now, not the
		/// device the setup came from. The 510 flag is passed along with the setup's firmware
		/// version.
		/// </summary>
		public void Save(string FileName)
		{
			string strNBMFileName;
			bool fSetupNBM510 = false;

			if (CSharedObjects.ConnectedDeviceIs520)
				strNBMFileName = CSetupSet.InsertProductNameInPath(FileName, "520_");
			else
			{
				fSetupNBM510 = true;
				strNBMFileName = CSetupSet.InsertProductNameInPath(FileName, "510_");
			}

			CSetupSet.SaveSetups(strNBMFileName, new CSetup520[]{m_CurrentSetup520}, fSetupNBM510, m_DisplayedSetupsFWVersion);
		}


		/// <summary>
		/// Shows a setup from a file, using only the first entry. With an empty array the current
		/// setup stays, but it is still marked as loaded and redisplayed with the new version.
		/// </summary>
		public void Open(CSetup520[] Setups, Version FWVersion)
		{
			m_DisplayedSetupsFWVersion = FWVersion;
			SetupsDisplayState = TaskViewSetups.teSetupsDisplayState.LOADED_SETUP;

			if (Setups.Length > 0)
				m_CurrentSetup520 = Setups[0];

			DisplaySetup520();
		}


		/// <summary>
		/// Forgets only a setup read from the device; a loaded one stays. Clearing the filled flag
		/// makes the next display rebuild the lists, so the unit list follows the next setup's
		/// firmware.
		/// </summary>
		public void ClearReadOutSetups()
		{
			if (SetupsDisplayState == TaskViewSetups.teSetupsDisplayState.READ_OUT_SETUP)
			{
				SetupsDisplayState = TaskViewSetups.teSetupsDisplayState.NO_SETUP;
				m_fComboboxesFilled = false;
			}
		}
		

		/// <summary>
		/// The lists must exist before values are selected, and the flat threshold list must match
		/// the unit first. Otherwise the stored index would be looked up in the wrong table.
		/// </summary>
		private void DisplaySetup520()
		{
			// -----------------------------------
			FillComboboxes();

			FillComboboxAlarmThrN(m_CurrentSetup520.Unit);

			comboboxAvgTime.SelectedValue = m_CurrentSetup520.AveragingTime;
			comboboxUnit.SelectedValue = m_CurrentSetup520.Unit;
			comboboxAlarmFunction.SelectedValue = m_CurrentSetup520.AlarmFunction;
			comboboxAlarmThrN.SelectedValue = m_CurrentSetup520.AlarmThresholdNormal;
			comboboxAlarmThrS.SelectedValue = m_CurrentSetup520.AlarmThresholdShaped;
			comboboxAutoLight.SelectedValue = m_CurrentSetup520.AutoLightOff;
			comboboxAutoPower.SelectedValue = m_CurrentSetup520.AutoPowerOff;
			comboboxAutoZero.SelectedValue = m_CurrentSetup520.AutoZeroInterval;
			comboboxSpatialMode.SelectedValue = m_CurrentSetup520.SpatialAvgMode;
			// -----------------------------------

			Owner.DisplayingSetup(this);
		}


		#region 520 Tasks
		#region Read Setups
		/// <summary>
		/// Each call handles the response to the command queued just before it: it casts to that
		/// command's response type, stores the field and builds the next get command. Case 0
		/// advances the state itself and the shared block below advances it again, so the state
		/// goes from 0 to 2 and there is no case 1. Every later case is advanced only by the shared
		/// block.
		/// </summary>
		private void HandleGetSetupPara(CResponse Resp)
		{
			CIntegerResp NumValResp;
			CStringResp StringResp;
			CEnumIntResp EnumIntResp;
			CEnumResp EnumResp;
			CCommand cmd = null;


			switch (m_nGetSetupParaState)
			{
				case 0:
					// Each cast throws InvalidCastException if the response has another type.
					NumValResp = (CIntegerResp)Resp;
					m_CurrentSetup520.AveragingTime = NumValResp.nParam01;
					cmd = new CGetResultUnitCmd();
					((CGetResultUnitCmd)cmd).EnumMode = true;
					m_nGetSetupParaState++;
					break;

				case 2:
					EnumResp = (CEnumResp)Resp;
					m_CurrentSetup520.Unit = EnumResp.eParam01;
					cmd = new CGetAlarmCmd();
					break;

				case 3:
					StringResp = (CStringResp)Resp;
					m_CurrentSetup520.AlarmFunction = StringResp.eParam01;
					cmd = new CGetAlarmThrNormalCmd();
					break;

				case 4:
					NumValResp = (CIntegerResp)Resp;
					m_CurrentSetup520.AlarmThresholdNormal = NumValResp.nParam01;
					cmd = new CGetAlarmThrShapedCmd();
					break;

				case 5:
					NumValResp = (CIntegerResp)Resp;
					m_CurrentSetup520.AlarmThresholdShaped = NumValResp.nParam01;
					cmd = new CGetAutoLightCmd();
					((CGetAutoLightCmd)cmd).EnumIntMode = true;
					break;

				case 6:
					EnumIntResp = (CEnumIntResp)Resp;
					m_CurrentSetup520.AutoLightOff = EnumIntResp.Param01;
					cmd = new CGetAutoPowerOffCmd();
					((CGetAutoPowerOffCmd)cmd).EnumIntMode = true;
					break;

				case 7:
					EnumIntResp = (CEnumIntResp)Resp;
					m_CurrentSetup520.AutoPowerOff = EnumIntResp.Param01;
					cmd = new CGetAutoZeroIntervalCmd();
					((CGetAutoZeroIntervalCmd)cmd).EnumIntMode = true;
					break;

				case 8:
					EnumIntResp = (CEnumIntResp)Resp;
					m_CurrentSetup520.AutoZeroInterval = EnumIntResp.Param01;
					cmd = new CGetSpatialAvgModeCmd();
					break;

				case 9:
					StringResp = (CStringResp)Resp;
					m_CurrentSetup520.SpatialAvgMode = StringResp.eParam01;
					// On the last field, the setup is tagged with the connected device's firmware
					// and marked as read out before display. FillComboboxes and a later write
					// check then use that version.
					m_DisplayedSetupsFWVersion = CSharedObjects.ConnectedDeviceFWVersion;
					SetupsDisplayState = TaskViewSetups.teSetupsDisplayState.READ_OUT_SETUP;
					DisplaySetup520();
					return;  // Done
			}
			// If the link is down the chain simply stops: the state stays where it is, the setup
			// is only partly updated and nothing is displayed.
			if (cmd != null  &&  CSharedObjects.CommManager.IsConnected)
			{
				m_nGetSetupParaState++;
				cmd.ResponseHandler = new ResponseHandlerDelegate(HandleGetSetupPara);
				CSharedObjects.CommManager.EnqueueCmd(0, cmd);
			}
		}
		#endregion


		#region Send Setups
		/// <summary>
		/// Every response here is treated as an error-code reply. A parsed non-zero code writes a
		/// trace line with the code and the current step and ends the chain with an error message
		/// instead of the success message.
		/// </summary>
		private void HandleSetSetupPara(CResponse Resp)
		{
			CErrorCodeResp ErrorCodeResp = (CErrorCodeResp)Resp;
			if (ErrorCodeResp.SuccessfullyParsed  &&  ErrorCodeResp.ErrorCode != 0)
			{
				Trace.WriteLine("0150\t" + ErrorCodeResp.ErrorCode.ToString() + " " + m_nSetSetupParaState.ToString());
				Trace.Flush();
				OKBox.ShowDialog("Setup failed", CDictionary.GetDictionaryEntry("MainFormTitle"), OKBox.teIcon.ERROR);
				return;
			}

			CCommand cmd = null;

			// As in the read chain, case 0 plus the shared increment moves the state from 0 to 2,
			// and there is no case 1.
			switch (m_nSetSetupParaState)
			{
				case 0:
					cmd = new CSetResultUnitCmd();
					((CSetResultUnitCmd)cmd).EnumMode = true;
					((CSetResultUnitCmd)cmd).eUnit = m_CurrentSetup520.Unit;
					m_nSetSetupParaState++;
					break;

				case 2:
					cmd = new CSetAlarmCmd();
					((CSetAlarmCmd)cmd).AlarmFunction = m_CurrentSetup520.AlarmFunction.ToString();
					break;

				case 3:
					cmd = new CSetAlarmThrNormalCmd();
					((CSetAlarmThrNormalCmd)cmd).AlarmThreshold = m_CurrentSetup520.AlarmThresholdNormal;
					break;

				case 4:
					cmd = new CSetAlarmThrShapedCmd();
					((CSetAlarmThrShapedCmd)cmd).AlarmThreshold = m_CurrentSetup520.AlarmThresholdShaped;
					break;
				case 5:
					cmd = new CSetAutoLightCmd();
					((CSetAutoLightCmd)cmd).EnumIntMode = true;
					((CSetAutoLightCmd)cmd).nAutoLight = m_CurrentSetup520.AutoLightOff;
					break;

				case 6:
					cmd = new CSetAutoPowerOffCmd();
					((CSetAutoPowerOffCmd)cmd).EnumIntMode = true;
					((CSetAutoPowerOffCmd)cmd).nAutoPowerOff = m_CurrentSetup520.AutoPowerOff;
					break;

				case 7:
					cmd = new CSetAutoZeroIntervalCmd();
					((CSetAutoZeroIntervalCmd)cmd).EnumIntMode = true;
					((CSetAutoZeroIntervalCmd)cmd).nAutoZeroInterval = m_CurrentSetup520.AutoZeroInterval;
					break;

				case 8:
					cmd = new CSetSpatialAvgModeCmd();
					((CSetSpatialAvgModeCmd)cmd).SpatialAvgMode = m_CurrentSetup520.SpatialAvgMode.ToString();
					break;

				// The response to the spatial mode command ends the chain with a success message
				// once its error code, like all the others, has been found to be zero.
				case 9:
					OKBox.ShowDialog(CDictionary.GetDictionaryEntry("SetupsSentText"), 
						CDictionary.GetDictionaryEntry("MainFormTitle"), OKBox.teIcon.SUCCESS);
					return;  // done.
			}
			// If the link is down the chain stops here without any message to the user.
			if (cmd != null  &&  CSharedObjects.CommManager.IsConnected)
			{
				m_nSetSetupParaState ++;
				cmd.ResponseHandler = new ResponseHandlerDelegate(HandleSetSetupPara);
				CSharedObjects.CommManager.EnqueueCmd(0, cmd);
			}
		}
		#endregion
		#endregion


		/// <summary>
		/// Sizes both panels to fit the stacked rows. With nine rows of height 23 docked from the
		/// top and no gaps, the last label's Bottom is 207, so both panels get 212.
		/// </summary>
		private void Setups520Control_Load(object sender, System.EventArgs e)
		{
			int iMaxHeight = labelNames[labelNames.Length - 1].Bottom + 5;
			panelLeft.Height = iMaxHeight;
			panelRight.Height = iMaxHeight;

			AssignMultilingualTexts();
		}


		/// <summary>
		/// Copies a new selection into the setup. The casts require the pair value to be a boxed
		/// int, or a teNBM for unit, alarm function and spatial mode, as built in FillComboboxes.
		/// </summary>
		private void combobox_SelectedComboboxItemChanged(object sender, EventArgs e)
		{
			if (sender == comboboxAvgTime)
			{
				m_CurrentSetup520.AveragingTime = (int)comboboxAvgTime.SelectedValue;
				return;
			} 
			if (sender == comboboxUnit)
			{
				// A unit change rebuilds the threshold list and reselects the same index, so the
				// displayed threshold changes. For example, index 20 is "1.00 " in the V/m table
				// but "2.50 m" in the A/m table, each followed by its unit.
				m_CurrentSetup520.Unit = (teNBM)comboboxUnit.SelectedValue;
				FillComboboxAlarmThrN(m_CurrentSetup520.Unit);
				comboboxAlarmThrN.SelectedValue = m_CurrentSetup520.AlarmThresholdNormal;
				return;
			} 
			if (sender == comboboxAlarmFunction)
			{
                m_CurrentSetup520.AlarmFunction = (teNBM)comboboxAlarmFunction.SelectedValue;
				return;
			} 
			if (sender == comboboxAlarmThrN)
			{
				m_CurrentSetup520.AlarmThresholdNormal = (int)comboboxAlarmThrN.SelectedValue;
				return;
			} 
			if (sender == comboboxAlarmThrS)
			{
				m_CurrentSetup520.AlarmThresholdShaped = (int)comboboxAlarmThrS.SelectedValue;
				return;
			} 
			if (sender == comboboxAutoLight)
			{
				m_CurrentSetup520.AutoLightOff = (int)comboboxAutoLight.SelectedValue;
				return;
			} 
			if (sender == comboboxAutoPower)
			{
				m_CurrentSetup520.AutoPowerOff = (int)comboboxAutoPower.SelectedValue;
				return;
			} 
			if (sender == comboboxAutoZero)
			{
				m_CurrentSetup520.AutoZeroInterval = (int)comboboxAutoZero.SelectedValue;
				return;
			} 
			if (sender == comboboxSpatialMode)
			{
                m_CurrentSetup520.SpatialAvgMode = (teNBM)comboboxSpatialMode.SelectedValue;
				return;
			}
		}


		#region Component Designer generated code
		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			// The designer components are released only on an explicit dispose; the base call runs
			// in both cases.
			if (disposing)
			{
				if(components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose(disposing);
		}


		/// <summary>
		/// Designer layout: labels go in the left panel and comboboxes in the right, all docked to
		/// the top. The constructor later overrides their heights, borders and autosize.
		/// </summary>
		private void InitializeComponent()
		{
			this.panelRight = new System.Windows.Forms.Panel();
			this.comboboxSpatialMode = new Jalvanor.NBM_TS.Combobox();
			this.comboboxAutoZero = new Jalvanor.NBM_TS.Combobox();
			this.comboboxAutoPower = new Jalvanor.NBM_TS.Combobox();
			this.comboboxAutoLight = new Jalvanor.NBM_TS.Combobox();
			this.comboboxAlarmThrS = new Jalvanor.NBM_TS.Combobox();
			this.comboboxAlarmThrN = new Jalvanor.NBM_TS.Combobox();
			this.comboboxAlarmFunction = new Jalvanor.NBM_TS.Combobox();
			this.comboboxUnit = new Jalvanor.NBM_TS.Combobox();
			this.comboboxAvgTime = new Jalvanor.NBM_TS.Combobox();
			this.panelLeft = new System.Windows.Forms.Panel();
			this.labelDeviceSetupSpatialMode = new Jalvanor.NBM_TS.LabelWithBorders();
			this.labelDeviceSetupAutoZero = new Jalvanor.NBM_TS.LabelWithBorders();
			this.labelDeviceSetupAutoPower = new Jalvanor.NBM_TS.LabelWithBorders();
			this.labelDeviceSetupBacklight = new Jalvanor.NBM_TS.LabelWithBorders();
			this.labelDeviceSetupAlarmS = new Jalvanor.NBM_TS.LabelWithBorders();
			this.labelDeviceSetupAlarmN = new Jalvanor.NBM_TS.LabelWithBorders();
			this.labelDeviceSetupAlarmFct = new Jalvanor.NBM_TS.LabelWithBorders();
			this.labelDeviceSetupUnit = new Jalvanor.NBM_TS.LabelWithBorders();
			this.labelDeviceSetupAvgTime = new Jalvanor.NBM_TS.LabelWithBorders();
			this.panelRight.SuspendLayout();
			this.panelLeft.SuspendLayout();
			this.SuspendLayout();
			// 
			// panelRight
			// 
			this.panelRight.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
			this.panelRight.Controls.Add(this.comboboxSpatialMode);
			this.panelRight.Controls.Add(this.comboboxAutoZero);
			this.panelRight.Controls.Add(this.comboboxAutoPower);
			this.panelRight.Controls.Add(this.comboboxAutoLight);
			this.panelRight.Controls.Add(this.comboboxAlarmThrS);
			this.panelRight.Controls.Add(this.comboboxAlarmThrN);
			this.panelRight.Controls.Add(this.comboboxAlarmFunction);
			this.panelRight.Controls.Add(this.comboboxUnit);
			this.panelRight.Controls.Add(this.comboboxAvgTime);
			this.panelRight.Location = new System.Drawing.Point(253, 0);
			this.panelRight.Name = "panelRight";
			this.panelRight.Size = new System.Drawing.Size(517, 178);
			this.panelRight.TabIndex = 3;
			// 
			// comboboxSpatialMode
			// 
			this.comboboxSpatialMode.BorderBottom = false;
			this.comboboxSpatialMode.BorderBottomLineColor = System.Drawing.Color.White;
			this.comboboxSpatialMode.Dock = System.Windows.Forms.DockStyle.Top;
			this.comboboxSpatialMode.Location = new System.Drawing.Point(0, 128);
			this.comboboxSpatialMode.Name = "comboboxSpatialMode";
			this.comboboxSpatialMode.SelectedValue = null;
			this.comboboxSpatialMode.Size = new System.Drawing.Size(517, 16);
			this.comboboxSpatialMode.TabIndex = 9;
			// 
			// comboboxAutoZero
			// 
			this.comboboxAutoZero.BorderBottom = false;
			this.comboboxAutoZero.BorderBottomLineColor = System.Drawing.Color.White;
			this.comboboxAutoZero.Dock = System.Windows.Forms.DockStyle.Top;
			this.comboboxAutoZero.Location = new System.Drawing.Point(0, 112);
			this.comboboxAutoZero.Name = "comboboxAutoZero";
			this.comboboxAutoZero.SelectedValue = null;
			this.comboboxAutoZero.Size = new System.Drawing.Size(517, 16);
			this.comboboxAutoZero.TabIndex = 8;
			// 
			// comboboxAutoPower
			// 
			this.comboboxAutoPower.BorderBottom = false;
			this.comboboxAutoPower.BorderBottomLineColor = System.Drawing.Color.White;
			this.comboboxAutoPower.Dock = System.Windows.Forms.DockStyle.Top;
			this.comboboxAutoPower.Location = new System.Drawing.Point(0, 96);
			this.comboboxAutoPower.Name = "comboboxAutoPower";
			this.comboboxAutoPower.SelectedValue = null;
			this.comboboxAutoPower.Size = new System.Drawing.Size(517, 16);
			this.comboboxAutoPower.TabIndex = 7;
			// 
			// comboboxAutoLight
			// 
			this.comboboxAutoLight.BorderBottom = false;
			this.comboboxAutoLight.BorderBottomLineColor = System.Drawing.Color.White;
			this.comboboxAutoLight.Dock = System.Windows.Forms.DockStyle.Top;
			this.comboboxAutoLight.Location = new System.Drawing.Point(0, 80);
			this.comboboxAutoLight.Name = "comboboxAutoLight";
			this.comboboxAutoLight.SelectedValue = null;
			this.comboboxAutoLight.Size = new System.Drawing.Size(517, 16);
			this.comboboxAutoLight.TabIndex = 6;
			// 
			// comboboxAlarmThrS
			// 
			this.comboboxAlarmThrS.BorderBottom = false;
			this.comboboxAlarmThrS.BorderBottomLineColor = System.Drawing.Color.White;
			this.comboboxAlarmThrS.Dock = System.Windows.Forms.DockStyle.Top;
			this.comboboxAlarmThrS.Location = new System.Drawing.Point(0, 64);
			this.comboboxAlarmThrS.Name = "comboboxAlarmThrS";
			this.comboboxAlarmThrS.SelectedValue = null;
			this.comboboxAlarmThrS.Size = new System.Drawing.Size(517, 16);
			this.comboboxAlarmThrS.TabIndex = 5;
			// 
			// comboboxAlarmThrN
			// 
			this.comboboxAlarmThrN.BorderBottom = false;
			this.comboboxAlarmThrN.BorderBottomLineColor = System.Drawing.Color.White;
			this.comboboxAlarmThrN.Dock = System.Windows.Forms.DockStyle.Top;
			this.comboboxAlarmThrN.Location = new System.Drawing.Point(0, 48);
			this.comboboxAlarmThrN.Name = "comboboxAlarmThrN";
			this.comboboxAlarmThrN.SelectedValue = null;
			this.comboboxAlarmThrN.Size = new System.Drawing.Size(517, 16);
			this.comboboxAlarmThrN.TabIndex = 4;
			// 
			// comboboxAlarmFunction
			// 
			this.comboboxAlarmFunction.BorderBottom = false;
			this.comboboxAlarmFunction.BorderBottomLineColor = System.Drawing.Color.White;
			this.comboboxAlarmFunction.Dock = System.Windows.Forms.DockStyle.Top;
			this.comboboxAlarmFunction.Location = new System.Drawing.Point(0, 32);
			this.comboboxAlarmFunction.Name = "comboboxAlarmFunction";
			this.comboboxAlarmFunction.SelectedValue = null;
			this.comboboxAlarmFunction.Size = new System.Drawing.Size(517, 16);
			this.comboboxAlarmFunction.TabIndex = 3;
			// 
			// comboboxUnit
			// 
			this.comboboxUnit.BorderBottom = false;
			this.comboboxUnit.BorderBottomLineColor = System.Drawing.Color.White;
			this.comboboxUnit.Dock = System.Windows.Forms.DockStyle.Top;
			this.comboboxUnit.Location = new System.Drawing.Point(0, 16);
			this.comboboxUnit.Name = "comboboxUnit";
			this.comboboxUnit.SelectedValue = null;
			this.comboboxUnit.Size = new System.Drawing.Size(517, 16);
			this.comboboxUnit.TabIndex = 2;
			// 
			// comboboxAvgTime
			// 
			this.comboboxAvgTime.BorderBottom = false;
			this.comboboxAvgTime.BorderBottomLineColor = System.Drawing.Color.White;
			this.comboboxAvgTime.Dock = System.Windows.Forms.DockStyle.Top;
			this.comboboxAvgTime.Location = new System.Drawing.Point(0, 0);
			this.comboboxAvgTime.Name = "comboboxAvgTime";
			this.comboboxAvgTime.SelectedValue = null;
			this.comboboxAvgTime.Size = new System.Drawing.Size(517, 16);
			this.comboboxAvgTime.TabIndex = 0;
			// 
			// panelLeft
			// 
			this.panelLeft.Controls.Add(this.labelDeviceSetupSpatialMode);
			this.panelLeft.Controls.Add(this.labelDeviceSetupAutoZero);
			this.panelLeft.Controls.Add(this.labelDeviceSetupAutoPower);
			this.panelLeft.Controls.Add(this.labelDeviceSetupBacklight);
			this.panelLeft.Controls.Add(this.labelDeviceSetupAlarmS);
			this.panelLeft.Controls.Add(this.labelDeviceSetupAlarmN);
			this.panelLeft.Controls.Add(this.labelDeviceSetupAlarmFct);
			this.panelLeft.Controls.Add(this.labelDeviceSetupUnit);
			this.panelLeft.Controls.Add(this.labelDeviceSetupAvgTime);
			this.panelLeft.Location = new System.Drawing.Point(0, 0);
			this.panelLeft.Name = "panelLeft";
			this.panelLeft.Size = new System.Drawing.Size(253, 178);
			this.panelLeft.TabIndex = 2;
			// 
			// labelDeviceSetupSpatialMode
			// 
			this.labelDeviceSetupSpatialMode.AutoSize = true;
			this.labelDeviceSetupSpatialMode.BorderBottom = false;
			this.labelDeviceSetupSpatialMode.BorderBottomLineColor = System.Drawing.Color.White;
			this.labelDeviceSetupSpatialMode.BorderRight = false;
			this.labelDeviceSetupSpatialMode.BorderRightLineColor = System.Drawing.Color.White;
			this.labelDeviceSetupSpatialMode.Dock = System.Windows.Forms.DockStyle.Top;
			this.labelDeviceSetupSpatialMode.Location = new System.Drawing.Point(0, 104);
			this.labelDeviceSetupSpatialMode.Name = "labelDeviceSetupSpatialMode";
			this.labelDeviceSetupSpatialMode.Size = new System.Drawing.Size(150, 13);
			this.labelDeviceSetupSpatialMode.TabIndex = 9;
			this.labelDeviceSetupSpatialMode.Text = "labelDeviceSetupSpatialMode";
			// 
			// labelDeviceSetupAutoZero
			// 
			this.labelDeviceSetupAutoZero.AutoSize = true;
			this.labelDeviceSetupAutoZero.BorderBottom = false;
			this.labelDeviceSetupAutoZero.BorderBottomLineColor = System.Drawing.Color.White;
			this.labelDeviceSetupAutoZero.BorderRight = false;
			this.labelDeviceSetupAutoZero.BorderRightLineColor = System.Drawing.Color.White;
			this.labelDeviceSetupAutoZero.Dock = System.Windows.Forms.DockStyle.Top;
			this.labelDeviceSetupAutoZero.Location = new System.Drawing.Point(0, 91);
			this.labelDeviceSetupAutoZero.Name = "labelDeviceSetupAutoZero";
			this.labelDeviceSetupAutoZero.Size = new System.Drawing.Size(135, 13);
			this.labelDeviceSetupAutoZero.TabIndex = 8;
			this.labelDeviceSetupAutoZero.Text = "labelDeviceSetupAutoZero";
			// 
			// labelDeviceSetupAutoPower
			// 
			this.labelDeviceSetupAutoPower.AutoSize = true;
			this.labelDeviceSetupAutoPower.BorderBottom = false;
			this.labelDeviceSetupAutoPower.BorderBottomLineColor = System.Drawing.Color.White;
			this.labelDeviceSetupAutoPower.BorderRight = false;
			this.labelDeviceSetupAutoPower.BorderRightLineColor = System.Drawing.Color.White;
			this.labelDeviceSetupAutoPower.Dock = System.Windows.Forms.DockStyle.Top;
			this.labelDeviceSetupAutoPower.Location = new System.Drawing.Point(0, 78);
			this.labelDeviceSetupAutoPower.Name = "labelDeviceSetupAutoPower";
			this.labelDeviceSetupAutoPower.Size = new System.Drawing.Size(143, 13);
			this.labelDeviceSetupAutoPower.TabIndex = 7;
			this.labelDeviceSetupAutoPower.Text = "labelDeviceSetupAutoPower";
			// 
			// labelDeviceSetupBacklight
			// 
			this.labelDeviceSetupBacklight.AutoSize = true;
			this.labelDeviceSetupBacklight.BorderBottom = false;
			this.labelDeviceSetupBacklight.BorderBottomLineColor = System.Drawing.Color.White;
			this.labelDeviceSetupBacklight.BorderRight = false;
			this.labelDeviceSetupBacklight.BorderRightLineColor = System.Drawing.Color.White;
			this.labelDeviceSetupBacklight.Dock = System.Windows.Forms.DockStyle.Top;
			this.labelDeviceSetupBacklight.Location = new System.Drawing.Point(0, 65);
			this.labelDeviceSetupBacklight.Name = "labelDeviceSetupBacklight";
			this.labelDeviceSetupBacklight.Size = new System.Drawing.Size(135, 13);
			this.labelDeviceSetupBacklight.TabIndex = 6;
			this.labelDeviceSetupBacklight.Text = "labelDeviceSetupBacklight";
			// 
			// labelDeviceSetupAlarmS
			// 
			this.labelDeviceSetupAlarmS.AutoSize = true;
			this.labelDeviceSetupAlarmS.BorderBottom = false;
			this.labelDeviceSetupAlarmS.BorderBottomLineColor = System.Drawing.Color.White;
			this.labelDeviceSetupAlarmS.BorderRight = false;
			this.labelDeviceSetupAlarmS.BorderRightLineColor = System.Drawing.Color.White;
			this.labelDeviceSetupAlarmS.Dock = System.Windows.Forms.DockStyle.Top;
			this.labelDeviceSetupAlarmS.Location = new System.Drawing.Point(0, 52);
			this.labelDeviceSetupAlarmS.Name = "labelDeviceSetupAlarmS";
			this.labelDeviceSetupAlarmS.Size = new System.Drawing.Size(124, 13);
			this.labelDeviceSetupAlarmS.TabIndex = 5;
			this.labelDeviceSetupAlarmS.Text = "labelDeviceSetupAlarmS";
			// 
			// labelDeviceSetupAlarmN
			// 
			this.labelDeviceSetupAlarmN.AutoSize = true;
			this.labelDeviceSetupAlarmN.BorderBottom = false;
			this.labelDeviceSetupAlarmN.BorderBottomLineColor = System.Drawing.Color.White;
			this.labelDeviceSetupAlarmN.BorderRight = false;
			this.labelDeviceSetupAlarmN.BorderRightLineColor = System.Drawing.Color.White;
			this.labelDeviceSetupAlarmN.Dock = System.Windows.Forms.DockStyle.Top;
			this.labelDeviceSetupAlarmN.Location = new System.Drawing.Point(0, 39);
			this.labelDeviceSetupAlarmN.Name = "labelDeviceSetupAlarmN";
			this.labelDeviceSetupAlarmN.Size = new System.Drawing.Size(125, 13);
			this.labelDeviceSetupAlarmN.TabIndex = 4;
			this.labelDeviceSetupAlarmN.Text = "labelDeviceSetupAlarmN";
			// 
			// labelDeviceSetupAlarmFct
			// 
			this.labelDeviceSetupAlarmFct.AutoSize = true;
			this.labelDeviceSetupAlarmFct.BorderBottom = false;
			this.labelDeviceSetupAlarmFct.BorderBottomLineColor = System.Drawing.Color.White;
			this.labelDeviceSetupAlarmFct.BorderRight = false;
			this.labelDeviceSetupAlarmFct.BorderRightLineColor = System.Drawing.Color.White;
			this.labelDeviceSetupAlarmFct.Dock = System.Windows.Forms.DockStyle.Top;
			this.labelDeviceSetupAlarmFct.Location = new System.Drawing.Point(0, 26);
			this.labelDeviceSetupAlarmFct.Name = "labelDeviceSetupAlarmFct";
			this.labelDeviceSetupAlarmFct.Size = new System.Drawing.Size(132, 13);
			this.labelDeviceSetupAlarmFct.TabIndex = 3;
			this.labelDeviceSetupAlarmFct.Text = "labelDeviceSetupAlarmFct";
			// 
			// labelDeviceSetupUnit
			// 
			this.labelDeviceSetupUnit.AutoSize = true;
			this.labelDeviceSetupUnit.BorderBottom = false;
			this.labelDeviceSetupUnit.BorderBottomLineColor = System.Drawing.Color.White;
			this.labelDeviceSetupUnit.BorderRight = false;
			this.labelDeviceSetupUnit.BorderRightLineColor = System.Drawing.Color.White;
			this.labelDeviceSetupUnit.Dock = System.Windows.Forms.DockStyle.Top;
			this.labelDeviceSetupUnit.Location = new System.Drawing.Point(0, 13);
			this.labelDeviceSetupUnit.Name = "labelDeviceSetupUnit";
			this.labelDeviceSetupUnit.Size = new System.Drawing.Size(110, 13);
			this.labelDeviceSetupUnit.TabIndex = 2;
			this.labelDeviceSetupUnit.Text = "labelDeviceSetupUnit";
			// 
			// labelDeviceSetupAvgTime
			// 
			this.labelDeviceSetupAvgTime.AutoSize = true;
			this.labelDeviceSetupAvgTime.BorderBottom = false;
			this.labelDeviceSetupAvgTime.BorderBottomLineColor = System.Drawing.Color.White;
			this.labelDeviceSetupAvgTime.BorderRight = false;
			this.labelDeviceSetupAvgTime.BorderRightLineColor = System.Drawing.Color.White;
			this.labelDeviceSetupAvgTime.Dock = System.Windows.Forms.DockStyle.Top;
			this.labelDeviceSetupAvgTime.Location = new System.Drawing.Point(0, 0);
			this.labelDeviceSetupAvgTime.Name = "labelDeviceSetupAvgTime";
			this.labelDeviceSetupAvgTime.Size = new System.Drawing.Size(133, 13);
			this.labelDeviceSetupAvgTime.TabIndex = 0;
			this.labelDeviceSetupAvgTime.Text = "labelDeviceSetupAvgTime";
			// 
			// Setups520Control
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.BackColor = System.Drawing.Color.White;
			this.Controls.Add(this.panelRight);
			this.Controls.Add(this.panelLeft);
			this.ForeColor = System.Drawing.Color.Black;
			this.Name = "Setups520Control";
			this.Size = new System.Drawing.Size(770, 223);
			this.Load += new System.EventHandler(this.Setups520Control_Load);
			this.panelRight.ResumeLayout(false);
			this.panelLeft.ResumeLayout(false);
			this.panelLeft.PerformLayout();
			this.ResumeLayout(false);
		}
		#endregion
	}

}
