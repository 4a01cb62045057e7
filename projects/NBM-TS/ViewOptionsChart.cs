/*
 * Keeps the graph view's option panel in step with one dataset header. ShowOptions reads the
 * header's Temp values into the controls and sets which rows are visible for the dataset type. The
 * event handlers write the user's choices back into that header or pass them to the graph view for
 * zoom, peaks, redraw and pens. The limit line keeps its own state in three fields, which survive
 * repeated ShowOptions calls for the same header and are reset when another header comes in.
 * ApplyLimit turns that state into TempLimitVisible and TempLimitY, raises LimitValueChanged and
 * refreshes the panel, while colours go straight into the application settings.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using DevComponents.DotNetBar;

using Jalvanor.Constants.NBM;
using Jalvanor.Datasets.NBM;
using Jalvanor.Standard.NBM;

namespace Jalvanor.NBM_TS
{
	/// <summary>
	/// View options of the graph view (dock window "view options"): marker peaks, graphical zoom,
	/// evaluation (unit, results format, results display, post-average time), limit line and the
	/// line colors. Evaluation and limit line go into the Temp... values of the dataset header,
	/// zoom, peaks and colors are done by the graph view.
	/// </summary>
	public class ViewOptionsChart : UserControl
	{
		#region Members

		/// <summary>
		/// Values of the limit indication combobox and of m_nLimitIndication; ShowOptions and
		/// ApplyLimit branch on them.
		/// </summary>
		private const int LIMIT_OFF = 0;
		private const int LIMIT_STND = 1;
		private const int LIMIT_PRESET = 2;

		/// <summary>
		/// Graph view that receives the zoom, peak, redraw and pen requests; its dataset mode also
		/// decides whether the post-average display is offered.
		/// </summary>
		private TaskViewChartDL m_View;
		/// <summary>
		/// Header last shown, compared by reference in ShowOptions to spot a new dataset; every
		/// option handler writes into it, so ShowOptions must have run before any of them.
		/// </summary>
		private CDatasetHeader m_Header;
		private int m_nLimitIndication = LIMIT_OFF;
		/// <summary>
		/// Preset limit in the dataset's base unit; FromBaseUnit converts it for display and
		/// ToBaseUnit converts it back after editing.
		/// </summary>
		private float m_rLimitPreset;
		/// <summary>
		/// Frequency in Hz at which the selected standard's limit is evaluated; it starts as the
		/// dataset's frequency and is edited in MHz.
		/// </summary>
		private double m_dLimitFreq;

		private FlowLayoutPanel panelOptions;
		private ColorDialog colorDialog;
		private Label labelMarkerCaption;
		private ButtonX buttonHighestPeak;
		private ButtonX buttonNextHighestPeak;
		private ButtonX buttonNextLowestPeak;
		private Label labelGraphicalZoomCaption;
		private Label labelYMin;
		private LabelWithBorders labelYMinValue;
		private Label labelYMax;
		private LabelWithBorders labelYMaxValue;
		private Label labelXMin;
		private LabelWithBorders labelXMinValue;
		private Label labelXMax;
		private LabelWithBorders labelXMaxValue;
		private ButtonX button100Percent;
		private Label labelEvalCaption;
		private Label labelUnitCaption;
		private Combobox comboboxUnit;
		private Label labelNumberFormat;
		private Combobox comboboxNumberFormat;
		private Label labelResultsDisplay;
		private Combobox comboboxResultsDisplay;
		private Label labelPostAvgTime;
		private Combobox comboboxPostAvgTime;
		private Label labelLimitLineCaption;
		private Label labelLimitValueIndication;
		private Combobox comboboxLimitValueIndication;
		private Label labelLimitPreset;
		private LabelWithBorders labelLimitPresetValue;
		private Label labelLimitStnd;
		private Combobox comboboxLimitStnd;
		private Label labelLimitFreq;
		private LabelWithBorders labelLimitFreqValue;
		private Label labelStyleCaption;
		/// <summary>
		/// Colour rows 0 to 6; this index must match the key order in InitializeComponent, the
		/// colour order in ShowOptions and the cases in labelColor_Click.
		/// </summary>
		private Label[] m_aColorLabels;
		private LabelWithBorders[] m_aColorValues;

		#endregion

		#region Events

		/// <summary>the limit line was switched, or its value changed</summary>
		public event LimitValueChangedDelegate LimitValueChanged;

		#endregion

		#region Construction

		public ViewOptionsChart(TaskViewChartDL View)
		{
			m_View = View;
			InitializeComponent();
			// The values are the teNBM formats themselves, so SelectedValue maps one to one onto
			// TempResultsFormat.
			comboboxNumberFormat.DataSource = new CValueDisplayPair[] {
				new CValueDisplayPair(teNBM.FormatFixed, CDictionary.GetDictionaryEntry(teNBM.FormatFixed.ToString())),
				new CValueDisplayPair(teNBM.FormatEngineering, CDictionary.GetDictionaryEntry(teNBM.FormatEngineering.ToString())) };
			// The values are the LIMIT_ constants, so SelectedValue can be copied straight into
			// m_nLimitIndication.
			comboboxLimitValueIndication.DataSource = new CValueDisplayPair[] {
				new CValueDisplayPair(LIMIT_OFF, CDictionary.GetDictionaryEntry("LimitValueIndicationOff")),
				new CValueDisplayPair(LIMIT_STND, CDictionary.GetDictionaryEntry("LimitValueIndicationStnd")),
				new CValueDisplayPair(LIMIT_PRESET, CDictionary.GetDictionaryEntry("LimitValueIndicationPreset")) };
		}

		#endregion

		#region Rules

		/// <summary>
		/// the results displays the chart helpers draw for a dataset type, with their dictionary
		/// keys; the live graph has no post-average (its values grow while it is drawn)
		/// </summary>
		internal static CValueDisplayPair[] GetResultsDisplays(teNBM DatasetType, bool Live)
		{
			List<CValueDisplayPair> lPairs = new List<CValueDisplayPair>();
			// HST and TIM get four interval displays plus post-average outside the live mode, and
			// LFT and DCT get four displays; any other type gets an empty array, which ShowOptions
			// hides.
			if (DatasetType == teNBM.HST || DatasetType == teNBM.TIM)
			{
				AddPair(lPairs, teNBM.DSP_AVG_MIN_AND_MAX, teNBM.MeasMaxAvgMin);
				AddPair(lPairs, teNBM.DSP_ONLY_AVG_MAX, teNBM.MeasMax);
				AddPair(lPairs, teNBM.DSP_ONLY_AVG_AVG, teNBM.MeasIntervalAVG);
				AddPair(lPairs, teNBM.DSP_ONLY_AVG_MIN, teNBM.MeasMin);
				if (!Live)
					AddPair(lPairs, teNBM.DISPLAY_POST_AVG, teNBM.MeasPostAvg);
			}
			else if (DatasetType == teNBM.LFT || DatasetType == teNBM.DCT)
			{
				AddPair(lPairs, teNBM.DSP_LFT_TOTAL_FIELD_STRENGTH, teNBM.MeasActualRT);
				AddPair(lPairs, teNBM.DSP_LFT_MEDIAN, teNBM.MeasMedian);
				AddPair(lPairs, teNBM.DSP_LFT_POSTAVG_RMS, teNBM.MeasPostAvgRMS);
				AddPair(lPairs, teNBM.DSP_LFT_POSTAVG_MEAN, teNBM.MeasPostAvgMean);
			}
			return lPairs.ToArray();
		}

		private static void AddPair(List<CValueDisplayPair> Pairs, teNBM Value, teNBM Key)
		{
			// The display text is the dictionary entry under the key's enum name, e.g. the entry
			// "MeasMax" for DSP_ONLY_AVG_MAX.
			Pairs.Add(new CValueDisplayPair(Value, CDictionary.GetDictionaryEntry(Key.ToString())));
		}

		/// <summary>the post-average times a dataset offers (null: none)</summary>
		private static int[] GetValidPostAvgTimes(CDatasetHeader dsh)
		{
			// Each supported type keeps its list in its own header subclass, so the header is cast
			// by DatasetType; other types return null, which ShowOptions treats as no
			// post-average.
			switch (dsh.DatasetType)
			{
				case teNBM.HST: return ((CDatasetHeaderHST)dsh).TempValidPostAvgTimes;
				case teNBM.TIM: return ((CDatasetHeaderTIM)dsh).TempValidPostAvgTimes;
				case teNBM.LFT: return ((CDatasetHeaderLFT)dsh).TempValidPostAvgTimes;
				case teNBM.DCT: return ((CDatasetHeaderDCT)dsh).TempValidPostAvgTimes;
			}
			return null;
		}

		/// <summary>the post-average time of the results display shown</summary>
		private static int GetPostAvgTime(CDatasetHeader dsh)
		{
			// LFT and DCT keep separate times for the mean and the RMS post-average; every display
			// other than the mean one reads the RMS time.
			bool fMean = (dsh.TempGraphResultsDisplay == teNBM.DSP_LFT_POSTAVG_MEAN);
			switch (dsh.DatasetType)
			{
				case teNBM.HST: return ((CDatasetHeaderHST)dsh).TempPostAvgTime;
				case teNBM.TIM: return ((CDatasetHeaderTIM)dsh).TempPostAvgTime;
				case teNBM.LFT: return fMean ? ((CDatasetHeaderLFT)dsh).TempPostAvgMeanTime : ((CDatasetHeaderLFT)dsh).TempPostAvgRmsTime;
				case teNBM.DCT: return fMean ? ((CDatasetHeaderDCT)dsh).TempPostAvgMeanTime : ((CDatasetHeaderDCT)dsh).TempPostAvgRmsTime;
			}
			return 0;
		}

		private static void SetPostAvgTime(CDatasetHeader dsh, int Seconds)
		{
			// Uses the same selection as GetPostAvgTime, so a time set here is the one read back
			// there for the current display; other dataset types are left unchanged.
			bool fMean = (dsh.TempGraphResultsDisplay == teNBM.DSP_LFT_POSTAVG_MEAN);
			switch (dsh.DatasetType)
			{
				case teNBM.HST: ((CDatasetHeaderHST)dsh).TempPostAvgTime = Seconds; break;
				case teNBM.TIM: ((CDatasetHeaderTIM)dsh).TempPostAvgTime = Seconds; break;
				case teNBM.LFT:
					if (fMean) ((CDatasetHeaderLFT)dsh).TempPostAvgMeanTime = Seconds;
					else ((CDatasetHeaderLFT)dsh).TempPostAvgRmsTime = Seconds;
					break;
				case teNBM.DCT:
					if (fMean) ((CDatasetHeaderDCT)dsh).TempPostAvgMeanTime = Seconds;
					else ((CDatasetHeaderDCT)dsh).TempPostAvgRmsTime = Seconds;
					break;
			}
		}

		private static bool IsPostAvg(teNBM Display)
		{
			// These three displays are the only ones that show the post-average time row.
			return Display == teNBM.DISPLAY_POST_AVG || Display == teNBM.DSP_LFT_POSTAVG_RMS || Display == teNBM.DSP_LFT_POSTAVG_MEAN;
		}

		/// <summary>the safety and user standards, in this order</summary>
		private static List<CAbstractStnd> GetStandards()
		{
			List<CAbstractStnd> lStandards = new List<CAbstractStnd>();
			// Either shared list may be null and is then skipped; comboboxLimitStnd stores indexes
			// into this list, so the order must be the same when the combobox is filled and when
			// ApplyLimit reads it.
			if (CSharedObjects.SafetyStandards != null)
				lStandards.AddRange(CSharedObjects.SafetyStandards);
			if (CSharedObjects.UserStandards != null)
				lStandards.AddRange(CSharedObjects.UserStandards);
			return lStandards;
		}

		/// <summary>
		/// E-field limit [V/m] of a standard at a frequency: the segment the frequency lies in
		/// (the first one below its start) gives Value * f^Steepness
		/// </summary>
		internal static float GetStandardLimit(CAbstractStnd Standard, double Frequency)
		{
			// A standard with no E-field segments gives a limit of 0.
			if (Standard.EFieldSegmentsCount == 0)
				return 0.0f;
			CStandardSegment Segment = Standard.GetEFieldSegment(0);
			// Keeps the last segment whose start frequency is at or below Frequency, or segment 0
			// if there is none; e.g. starts of 0, 1e6 and 1e7 Hz with Frequency 5e6 end on the
			// segment starting at 1e6.
			for (int i = 1; i < Standard.EFieldSegmentsCount && Standard.GetEFieldSegment(i).Frequency <= Frequency; i++)
				Segment = Standard.GetEFieldSegment(i);
			// E.g. Value 2 and Steepness 0.5 at 1e6 Hz give 2 * 1000 = 2000.
			return (float)(Segment.Value * Math.Pow(Frequency, Segment.Steepness));
		}

		#endregion

		#region Implementation

		/// <summary>
		/// shows the options of the dataset the graph view draws
		/// </summary>
		internal void ShowOptions(CDatasetHeader dsh)
		{
			// Because the comparison is by reference, calling again with the same header keeps the
			// limit choices made here, such as the indication or an edited frequency.
			if (dsh != m_Header)
			{
				// a new dataset: its limit line as it comes, the frequency of the measurement
				m_Header = dsh;
				// A visible limit line arrives as a preset at the header's TempLimitY, and a
				// hidden one arrives as off.
				m_nLimitIndication = dsh.TempLimitVisible ? LIMIT_PRESET : LIMIT_OFF;
				m_rLimitPreset = dsh.TempLimitY;
				m_dLimitFreq = dsh.Frequency;
			}
			teNBM eType = dsh.DatasetType;
			bool fFreq = TaskViewChartDL.IsFreqAxis(eType);

			// The next-peak buttons show only for LFS, LFP and WPH; the highest-peak button always
			// shows.
			buttonNextHighestPeak.Visible = buttonNextLowestPeak.Visible = (eType == teNBM.LFS || eType == teNBM.LFP || eType == teNBM.WPH);

			labelXMin.Text = CDictionary.GetDictionaryEntry(fFreq ? "labelMinFreq" : "labelMinTime");
			labelXMax.Text = CDictionary.GetDictionaryEntry(fFreq ? "labelMaxFreq" : "labelMaxTime");
			// Y limits are stored in the base unit and shown in the selected unit.
			labelYMinValue.Text = YValueToString(TaskViewChartDL.FromBaseUnit(dsh, dsh.TempYMin));
			labelYMaxValue.Text = YValueToString(TaskViewChartDL.FromBaseUnit(dsh, dsh.TempYMax));
			labelXMinValue.Text = XValueToString(dsh.TempXMin);
			labelXMaxValue.Text = XValueToString(dsh.TempXMax);

			// Shaped probes hide the unit choice, and YValueToString then uses the shaped-probe
			// unit instead.
			labelUnitCaption.Visible = comboboxUnit.Visible = !dsh.IsShapedProbe;
			ViewOptionsValues.FillUnits(comboboxUnit, dsh.TempUnit);
			comboboxNumberFormat.SelectedValue = (dsh.TempResultsFormat == teNBM.FormatFixed) ? teNBM.FormatFixed : teNBM.FormatEngineering;

			// In live mode the post-average entry for HST and TIM is left out.
			CValueDisplayPair[] aDisplays = GetResultsDisplays(eType, m_View.DatasetMode == teDatasetMode.tDataSetLive);
			comboboxResultsDisplay.Clear();
			comboboxResultsDisplay.DataSource = aDisplays;
			comboboxResultsDisplay.SelectedValue = dsh.TempGraphResultsDisplay;
			// The row is hidden when there is only one choice or none.
			labelResultsDisplay.Visible = comboboxResultsDisplay.Visible = (aDisplays.Length > 1);

			int[] anPostAvgTimes = GetValidPostAvgTimes(dsh);
			// The time row needs both a post-average display and a list of valid times from the
			// header.
			bool fPostAvg = IsPostAvg(dsh.TempGraphResultsDisplay) && anPostAvgTimes != null;
			comboboxPostAvgTime.Clear();
			if (fPostAvg)
			{
				CValueDisplayPair[] aTimes = new CValueDisplayPair[anPostAvgTimes.Length];
				for (int i = 0; i < anPostAvgTimes.Length; i++)
					aTimes[i] = new CValueDisplayPair(anPostAvgTimes[i], (anPostAvgTimes[i] / 60).ToString("00") + ":" + (anPostAvgTimes[i] % 60).ToString("00"));
				comboboxPostAvgTime.DataSource = aTimes;
				comboboxPostAvgTime.SelectedValue = GetPostAvgTime(dsh);
			}
			labelPostAvgTime.Visible = comboboxPostAvgTime.Visible = fPostAvg;

			bool fLimit = TaskViewChartDL.HasLimitLine(dsh);
			labelLimitLineCaption.Visible = labelLimitValueIndication.Visible = comboboxLimitValueIndication.Visible = fLimit;
			comboboxLimitValueIndication.SelectedValue = m_nLimitIndication;
			// The preset row shows only with a limit line and the preset indication, and the
			// standard and frequency rows only with the standard indication; their texts are
			// filled even while hidden.
			labelLimitPreset.Visible = labelLimitPresetValue.Visible = fLimit && m_nLimitIndication == LIMIT_PRESET;
			labelLimitPresetValue.Text = YValueToString(TaskViewChartDL.FromBaseUnit(dsh, m_rLimitPreset));
			bool fStnd = fLimit && m_nLimitIndication == LIMIT_STND;
			labelLimitStnd.Visible = comboboxLimitStnd.Visible = labelLimitFreq.Visible = labelLimitFreqValue.Visible = fStnd;
			labelLimitFreqValue.Text = CSharedObjects.FreqToVariableTriadString(m_dLimitFreq);

			// The order of these colours must match m_aColorValues and the cases in
			// labelColor_Click.
			Color[] aColors = new Color[] { CApplicationSettings.LineColorTrace1, CApplicationSettings.LineColorTrace2, CApplicationSettings.LineColorTrace3,
				CApplicationSettings.LineColorMarker, CApplicationSettings.LineColorLimit, CApplicationSettings.ColorCondIn, CApplicationSettings.ColorCondOut };
			for (int i = 0; i < aColors.Length; i++)
				m_aColorValues[i].BackColor = aColors[i];
			// the limit colour for graphs with a limit line, the condition colours for conditional ones
			m_aColorLabels[4].Visible = m_aColorValues[4].Visible = fLimit;
			m_aColorLabels[5].Visible = m_aColorValues[5].Visible = m_aColorLabels[6].Visible = m_aColorValues[6].Visible = (eType == teNBM.CON);
		}

		private string YValueToString(float Value)
		{
			// Takes the unit and format from the header last set by ShowOptions.
			return CSharedObjects.TriadValueGraphToString(Value, m_Header.IsShapedProbe ? teNBM.SHAPED_PROBE_UNIT_VAL : m_Header.TempUnit, m_Header.TempResultsFormat);
		}

		private string XValueToString(float Value)
		{
			// Frequency axes are formatted as Hz using the span; on time axes Value is seconds
			// from StoringDateTime and is formatted by CChartHelpers.
			if (TaskViewChartDL.IsFreqAxis(m_Header.DatasetType))
				return CSharedObjects.FreqToVariableTriadStringEHP(m_Header.Span, Value);
			DateTime dt = m_Header.StoringDateTime;
			return CChartHelpers.GetXStartTimeString(ref dt, Value);
		}

		/// <summary>
		/// asks for a new value with the edit value box; false if cancelled or not a number
		/// </summary>
		private static bool EditNumber(string CaptionKey, string LabelText, ref double Value)
		{
			// G6 keeps six significant digits, e.g. 1234567 is shown as 1.23457E+06.
			string strValue = Value.ToString("G6", CSharedObjects.NumberFormatInfo);
			if (EditValueBox.ShowDialog(CDictionary.GetDictionaryEntry(CaptionKey), LabelText, ref strValue) != DialogResult.OK)
				return false;
			// TryParse overwrites Value even when it fails, but callers read it only after true.
			if (!double.TryParse(strValue, System.Globalization.NumberStyles.Float, CSharedObjects.NumberFormatInfo, out Value))
			{
				OKBox.ShowDialog(CDictionary.GetDictionaryEntry("EditValueWrongValueMsg"), CDictionary.GetDictionaryEntry("MainFormTitle"), OKBox.teIcon.Error);
				return false;
			}
			return true;
		}

		/// <summary>
		/// asks for a new X limit: a frequency in Hz, or a time of day (the nearest one to the
		/// current limit, as a graph may pass midnight)
		/// </summary>
		private bool EditXValue(ref float Value)
		{
			if (TaskViewChartDL.IsFreqAxis(m_Header.DatasetType))
			{
				double dValue = Value;
				if (!EditNumber("EditValueBoxCaption", CDictionary.GetDictionaryEntry("labelEditValueBox") + " [Hz]", ref dValue))
					return false;
				Value = (float)dValue;
				return true;
			}
			// Time axes edit a time of day, starting from the same text the label shows.
			string strTime = XValueToString(Value);
			if (EditValueBox.ShowDialog(CDictionary.GetDictionaryEntry("EditTimeBoxCaption"), CDictionary.GetDictionaryEntry("labelEditTimeBox"), ref strTime) != DialogResult.OK)
				return false;
			DateTime dtTime;
			// Accepts either the configured time format or HH:mm:ss, and only the time of day is
			// used.
			if (!DateTime.TryParseExact(strTime, new string[] { CApplicationSettings.TimeFormat, "HH:mm:ss" }, CSharedObjects.DateTimeFormatInfo, System.Globalization.DateTimeStyles.None, out dtTime))
			{
				OKBox.ShowDialog(CDictionary.GetDictionaryEntry("EditValueWrongValueMsg"), CDictionary.GetDictionaryEntry("MainFormTitle"), OKBox.teIcon.Error);
				return false;
			}
			// Places the entered time on the storing day, then shifts it by whole days until it is
			// within 12 h of the old value; e.g. stored at 23:00 with old value 7200 s (01:00),
			// input 01:30 gives -77400, and adding 86400 gives 9000.
			double dX = (m_Header.StoringDateTime.Date + dtTime.TimeOfDay - m_Header.StoringDateTime).TotalSeconds;
			while (dX - Value > 43200.0) dX -= 86400.0;
			while (Value - dX > 43200.0) dX += 86400.0;
			Value = (float)dX;
			return true;
		}

		private void OnLimitValueChanged()
		{
			// Raised with argument 1 for every limit change, switching it off included.
			if (LimitValueChanged != null)
				LimitValueChanged(this, new LimitValueChangedEventArgs(1));
		}

		/// <summary>
		/// switches the limit line of the dataset: off, the standard's limit at the frequency, or the preset
		/// </summary>
		private void ApplyLimit()
		{
			// The standard indication with no standard selected, e.g. with an empty standards
			// list, ends in the else branch and hides the line.
			m_Header.TempLimitVisible = (m_nLimitIndication != LIMIT_OFF);
			// The standard's limit is computed here from the selected standard and m_dLimitFreq
			// and stored in TempLimitY as a plain value, just like the preset.
			if (m_nLimitIndication == LIMIT_PRESET)
				m_Header.TempLimitY = m_rLimitPreset;
			else if (m_nLimitIndication == LIMIT_STND && comboboxLimitStnd.SelectedValue != null)
				m_Header.TempLimitY = GetStandardLimit(GetStandards()[(int)comboboxLimitStnd.SelectedValue], m_dLimitFreq);
			else
				m_Header.TempLimitVisible = false;
			// The event goes out before the panel refreshes; ShowOptions with the same header
			// keeps the limit fields and updates only the displayed rows.
			OnLimitValueChanged();
			ShowOptions(m_Header);
		}

		#endregion

		#region Event handlers

		private void buttonHighestPeak_Click(object sender, EventArgs e)
		{
			m_View.HighestPeak();
		}

		private void buttonNextHighestPeak_Click(object sender, EventArgs e)
		{
			m_View.NextPeak(true);
		}

		private void buttonNextLowestPeak_Click(object sender, EventArgs e)
		{
			m_View.NextPeak(false);
		}

		private void button100Percent_Click(object sender, EventArgs e)
		{
			m_View.Zoom100Percent();
		}

		private void labelYValue_Click(object sender, EventArgs e)
		{
			// Both limits are converted to the display unit, because Zoom takes Y in that unit and
			// the edited value replaces one of them.
			float rYMin = TaskViewChartDL.FromBaseUnit(m_Header, m_Header.TempYMin);
			float rYMax = TaskViewChartDL.FromBaseUnit(m_Header, m_Header.TempYMax);
			double dValue = (sender == labelYMinValue) ? rYMin : rYMax;
			if (!EditNumber("EditValueBoxCaption", CDictionary.GetDictionaryEntry("labelEditValueBox"), ref dValue))
				return;
			if (sender == labelYMinValue) rYMin = (float)dValue; else rYMax = (float)dValue;
			// When Zoom returns false, the labels are refilled from the header.
			if (!m_View.Zoom(m_Header.TempXMin, m_Header.TempXMax, rYMin, rYMax))
				ShowOptions(m_Header);
		}

		private void labelXValue_Click(object sender, EventArgs e)
		{
			float rXMin = m_Header.TempXMin;
			float rXMax = m_Header.TempXMax;
			// Only the clicked limit is edited; a cancel or a parse error leaves the zoom as it
			// is.
			if (sender == labelXMinValue ? !EditXValue(ref rXMin) : !EditXValue(ref rXMax))
				return;
			if (!m_View.Zoom(rXMin, rXMax, TaskViewChartDL.FromBaseUnit(m_Header, m_Header.TempYMin), TaskViewChartDL.FromBaseUnit(m_Header, m_Header.TempYMax)))
				ShowOptions(m_Header);
		}

		private void comboboxUnit_SelectedComboboxItemChanged(object sender, EventArgs e)
		{
			// The choice is written straight into the header.
			m_Header.TempUnit = (teNBM)comboboxUnit.SelectedValue;
		}

		private void comboboxNumberFormat_SelectedComboboxItemChanged(object sender, EventArgs e)
		{
			m_Header.TempResultsFormat = (teNBM)comboboxNumberFormat.SelectedValue;
		}

		private void comboboxResultsDisplay_SelectedComboboxItemChanged(object sender, EventArgs e)
		{
			// Refreshes the panel because the post-average row and its time depend on the display.
			m_Header.TempGraphResultsDisplay = (teNBM)comboboxResultsDisplay.SelectedValue;
			ShowOptions(m_Header);
		}

		private void comboboxPostAvgTime_SelectedComboboxItemChanged(object sender, EventArgs e)
		{
			// Writes into the time slot chosen by the current display, then redraws.
			SetPostAvgTime(m_Header, (int)comboboxPostAvgTime.SelectedValue);
			m_View.Redraw();
		}

		private void comboboxLimitValueIndication_SelectedComboboxItemChanged(object sender, EventArgs e)
		{
			m_nLimitIndication = (int)comboboxLimitValueIndication.SelectedValue;
			if (m_nLimitIndication == LIMIT_STND)
			{
				List<CAbstractStnd> lStandards = GetStandards();
				CValueDisplayPair[] aPairs = new CValueDisplayPair[lStandards.Count];
				for (int i = 0; i < lStandards.Count; i++)
					aPairs[i] = new CValueDisplayPair(i, lStandards[i].StandardName);
				ValueType oSelected = comboboxLimitStnd.SelectedValue;
				comboboxLimitStnd.Clear();
				comboboxLimitStnd.DataSource = aPairs;
				// Keeps the previous standard if its index still exists, otherwise the first one,
				// otherwise none.
				comboboxLimitStnd.SelectedValue = (oSelected != null && (int)oSelected < aPairs.Length) ? oSelected : (aPairs.Length > 0 ? (ValueType)0 : null);
			}
			// Runs for every indication, so the header follows the switch at once.
			ApplyLimit();
		}

		private void labelLimitPresetValue_Click(object sender, EventArgs e)
		{
			double dValue = TaskViewChartDL.FromBaseUnit(m_Header, m_rLimitPreset);
			if (!EditNumber("EditValueBoxCaption", CDictionary.GetDictionaryEntry("labelEditValueBox"), ref dValue))
				return;
			// The value is edited in the display unit and stored in the base unit.
			m_rLimitPreset = TaskViewChartDL.ToBaseUnit(m_Header, (float)dValue);
			ApplyLimit();
		}

		private void comboboxLimitStnd_SelectedComboboxItemChanged(object sender, EventArgs e)
		{
			ApplyLimit();
		}

		private void labelLimitFreqValue_Click(object sender, EventArgs e)
		{
			// Edited in MHz and kept in Hz: entering 900 stores 9e8.
			double dValue = m_dLimitFreq / 1.0e6;
			if (!EditNumber("EditFrequencyBoxCaption", CDictionary.GetDictionaryEntry("labelEditFrequencyBox") + " [MHz]", ref dValue))
				return;
			m_dLimitFreq = dValue * 1.0e6;
			ApplyLimit();
		}

		private void labelColor_Click(object sender, EventArgs e)
		{
			// The sender is one of the colour swatches, so nIndex is 0 to 6.
			int nIndex = Array.IndexOf(m_aColorValues, sender);
			colorDialog.Color = m_aColorValues[nIndex].BackColor;
			if (colorDialog.ShowDialog() != DialogResult.OK)
				return;
			switch (nIndex)
			{
				case 0: CApplicationSettings.LineColorTrace1 = colorDialog.Color; break;
				case 1: CApplicationSettings.LineColorTrace2 = colorDialog.Color; break;
				case 2: CApplicationSettings.LineColorTrace3 = colorDialog.Color; break;
				// The marker and condition colours are stored with alpha 115 and 164; the swatch
				// below shows the colour as picked.
				case 3: CApplicationSettings.LineColorMarker = Color.FromArgb(115, colorDialog.Color); break;
				case 4: CApplicationSettings.LineColorLimit = colorDialog.Color; break;
				case 5: CApplicationSettings.ColorCondIn = Color.FromArgb(164, colorDialog.Color); break;
				case 6: CApplicationSettings.ColorCondOut = Color.FromArgb(164, colorDialog.Color); break;
			}
			m_aColorValues[nIndex].BackColor = colorDialog.Color;
			// Lets the graph view take up the changed settings.
			m_View.PenSettingsChanged();
		}

		#endregion

		#region Component Designer generated code

		/// <summary>
		/// Factory for the orange 170x22 panel buttons, whose text is the dictionary entry under
		/// the button name.
		/// </summary>
		internal static ButtonX NewButton(string Name, EventHandler Handler)
		{
			ButtonX button = new ButtonX();
			button.Name = Name;
			button.Text = CDictionary.GetDictionaryEntry(Name);
			button.ColorTable = eButtonColor.OrangeWithBackground;
			button.Size = new Size(170, 22);
			button.Click += Handler;
			return button;
		}

		/// <summary>
		/// Clickable value field with a grey bottom border; the caller sets its text or back
		/// colour.
		/// </summary>
		internal static LabelWithBorders NewValue(string Name, EventHandler Handler)
		{
			LabelWithBorders label = new LabelWithBorders();
			label.Name = Name;
			label.Size = new Size(170, 18);
			label.BorderBottom = true;
			label.BorderBottomLineColor = Color.Gray;
			label.Cursor = Cursors.Hand;
			label.Click += Handler;
			return label;
		}

		/// <summary>
		/// Builds every control through the factories; the X captions start with the time texts,
		/// and ShowOptions renames them for frequency axes.
		/// </summary>
		private void InitializeComponent()
		{
			EventHandler yValueClick = new EventHandler(this.labelYValue_Click);
			EventHandler xValueClick = new EventHandler(this.labelXValue_Click);
			this.panelOptions = new System.Windows.Forms.FlowLayoutPanel();
			this.colorDialog = new System.Windows.Forms.ColorDialog();
			this.labelMarkerCaption = ViewOptionsValues.NewCaption("labelMarkerCaption", true);
			this.buttonHighestPeak = NewButton("buttonHighestPeak", new EventHandler(this.buttonHighestPeak_Click));
			this.buttonNextHighestPeak = NewButton("buttonNextHighestPeak", new EventHandler(this.buttonNextHighestPeak_Click));
			this.buttonNextLowestPeak = NewButton("buttonNextLowestPeak", new EventHandler(this.buttonNextLowestPeak_Click));
			this.labelGraphicalZoomCaption = ViewOptionsValues.NewCaption("labelGraphicalZoomCaption", true);
			this.labelYMin = ViewOptionsValues.NewCaption("labelYMin", false);
			this.labelYMinValue = NewValue("labelYMinValue", yValueClick);
			this.labelYMax = ViewOptionsValues.NewCaption("labelYMax", false);
			this.labelYMaxValue = NewValue("labelYMaxValue", yValueClick);
			this.labelXMin = ViewOptionsValues.NewCaption("labelMinTime", false);
			this.labelXMinValue = NewValue("labelXMinValue", xValueClick);
			this.labelXMax = ViewOptionsValues.NewCaption("labelMaxTime", false);
			this.labelXMaxValue = NewValue("labelXMaxValue", xValueClick);
			this.button100Percent = NewButton("button100Percent", new EventHandler(this.button100Percent_Click));
			this.labelEvalCaption = ViewOptionsValues.NewCaption("labelEvalCaption", true);
			this.labelUnitCaption = ViewOptionsValues.NewCaption("labelUnitCaption", false);
			this.comboboxUnit = ViewOptionsValues.NewCombobox("comboboxUnit", new SelectedComboboxItemChangedDelegate(this.comboboxUnit_SelectedComboboxItemChanged));
			this.labelNumberFormat = ViewOptionsValues.NewCaption("labelNumberFormat", false);
			this.comboboxNumberFormat = ViewOptionsValues.NewCombobox("comboboxNumberFormat", new SelectedComboboxItemChangedDelegate(this.comboboxNumberFormat_SelectedComboboxItemChanged));
			this.labelResultsDisplay = ViewOptionsValues.NewCaption("labelResultsDisplay", false);
			this.comboboxResultsDisplay = ViewOptionsValues.NewCombobox("comboboxResultsDisplay", new SelectedComboboxItemChangedDelegate(this.comboboxResultsDisplay_SelectedComboboxItemChanged));
			this.labelPostAvgTime = ViewOptionsValues.NewCaption("labelPostAvgTime", false);
			this.comboboxPostAvgTime = ViewOptionsValues.NewCombobox("comboboxPostAvgTime", new SelectedComboboxItemChangedDelegate(this.comboboxPostAvgTime_SelectedComboboxItemChanged));
			this.labelLimitLineCaption = ViewOptionsValues.NewCaption("labelLimitLineCaption", true);
			this.labelLimitValueIndication = ViewOptionsValues.NewCaption("labelLimitValueIndication", false);
			this.comboboxLimitValueIndication = ViewOptionsValues.NewCombobox("comboboxLimitValueIndication", new SelectedComboboxItemChangedDelegate(this.comboboxLimitValueIndication_SelectedComboboxItemChanged));
			this.labelLimitPreset = ViewOptionsValues.NewCaption("labelLimitPreset", false);
			this.labelLimitPresetValue = NewValue("labelLimitPresetValue", new EventHandler(this.labelLimitPresetValue_Click));
			this.labelLimitStnd = ViewOptionsValues.NewCaption("labelLimitStnd", false);
			this.comboboxLimitStnd = ViewOptionsValues.NewCombobox("comboboxLimitStnd", new SelectedComboboxItemChangedDelegate(this.comboboxLimitStnd_SelectedComboboxItemChanged));
			this.labelLimitFreq = ViewOptionsValues.NewCaption("labelLimitFreq", false);
			this.labelLimitFreqValue = NewValue("labelLimitFreqValue", new EventHandler(this.labelLimitFreqValue_Click));
			this.labelStyleCaption = ViewOptionsValues.NewCaption("labelStyleCaption", true);
			string[] astrColorKeys = new string[] { "labelLCTrace1", "labelLCTrace2", "labelLCTrace3", "labelLCMarker", "labelLCLimit", "labelColorCondIn", "labelColorCondOut" };
			this.m_aColorLabels = new Label[astrColorKeys.Length];
			this.m_aColorValues = new LabelWithBorders[astrColorKeys.Length];
			for (int i = 0; i < astrColorKeys.Length; i++)
			{
				this.m_aColorLabels[i] = ViewOptionsValues.NewCaption(astrColorKeys[i], false);
				this.m_aColorValues[i] = NewValue(astrColorKeys[i] + "Value", new EventHandler(this.labelColor_Click));
				this.m_aColorValues[i].Height = 14;
			}
			this.panelOptions.SuspendLayout();
			this.SuspendLayout();
			// 
			// panelOptions
			// 
			this.panelOptions.AutoScroll = true;
			this.panelOptions.Dock = System.Windows.Forms.DockStyle.Fill;
			this.panelOptions.FlowDirection = System.Windows.Forms.FlowDirection.TopDown;
			this.panelOptions.WrapContents = false;
			this.panelOptions.Name = "panelOptions";
			this.panelOptions.Controls.AddRange(new Control[] {
				this.labelMarkerCaption, this.buttonHighestPeak, this.buttonNextHighestPeak, this.buttonNextLowestPeak,
				this.labelGraphicalZoomCaption, this.labelYMin, this.labelYMinValue, this.labelYMax, this.labelYMaxValue,
				this.labelXMin, this.labelXMinValue, this.labelXMax, this.labelXMaxValue, this.button100Percent,
				this.labelEvalCaption, this.labelUnitCaption, this.comboboxUnit, this.labelNumberFormat, this.comboboxNumberFormat,
				this.labelResultsDisplay, this.comboboxResultsDisplay, this.labelPostAvgTime, this.comboboxPostAvgTime,
				this.labelLimitLineCaption, this.labelLimitValueIndication, this.comboboxLimitValueIndication,
				this.labelLimitPreset, this.labelLimitPresetValue, this.labelLimitStnd, this.comboboxLimitStnd,
				this.labelLimitFreq, this.labelLimitFreqValue,
				this.labelStyleCaption });
			for (int i = 0; i < this.m_aColorLabels.Length; i++)
				this.panelOptions.Controls.AddRange(new Control[] { this.m_aColorLabels[i], this.m_aColorValues[i] });
			// 
			// ViewOptionsChart
			// 
			this.BackColor = System.Drawing.Color.White;
			this.Controls.Add(this.panelOptions);
			this.Name = "ViewOptionsChart";
			this.Size = new System.Drawing.Size(200, 600);
			this.panelOptions.ResumeLayout(false);
			this.panelOptions.PerformLayout();
			this.ResumeLayout(false);
		}

		#endregion
	}
}
