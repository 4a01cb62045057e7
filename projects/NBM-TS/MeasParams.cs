/*
 * Holds the parameters of the live measurement in the LiveMeas... application settings. Every
 * combobox or value-label edit writes its setting first and then raises its own event, so handlers
 * can read the new value through the read-only properties. The constructor builds the combobox
 * item lists and then selects the stored values through the TakeAppSettings methods. Timer edits
 * all end in CheckDurationInterval, which keeps the duration a whole multiple of the interval. A
 * time-controlled start raises TimerMeasPrepare, then a one-second countdown raises TimerMeasStart
 * when the start is reached. Outside code calls the LabelButton_ methods to enable or disable
 * controls for the measurement state.
 */
using System;
using System.Drawing;
using System.Globalization;
using System.Windows.Forms;
using DevComponents.DotNetBar;

using Jalvanor.Constants.NBM;
using Jalvanor.DeviceCommunication.NBM;

namespace Jalvanor.NBM_TS
{
	/// <summary>
	/// Measurement parameters of the live measurement (dock window "measurement parameters"):
	/// timer recording (start date and time, duration, interval, start and stop), history time
	/// scale, result type and averaging time, frequency correction and auto zero. The values are
	/// the application settings LiveMeas...; a change raises the event TaskViewContainerMeas
	/// reacts to. The container shows the panels that fit the selected view.
	/// </summary>
	public class MeasParams : UserControl
	{
		#region Members

		/// <summary>history time scales [s]</summary>
		private static readonly int[] s_anTimeScales = new int[] { 120, 360, 600, 1800, 3600 };
		/// <summary>timer intervals [s]; the post-average of a timer recording needs two in 30 min</summary>
		private static readonly int[] s_anIntervals = new int[] { 1, 2, 5, 10, 15, 30, 60, 120, 300, 600, 900 };
		/// <summary>auto zero intervals [s], 0: off</summary>
		private static readonly int[] s_anAutoZeroIntervals = new int[] { 0, 300, 600, 900, 1800, 3600 };

		/// <summary>
		/// Set by SetProbeData; its calibration frequencies decide whether frequency correction can
		/// be chosen.
		/// </summary>
		private CProbeDataResp m_ProbeData;

		private FlowLayoutPanel panelMain;
		private FlowLayoutPanel panelTimeSettings;
		private FlowLayoutPanel panelHistory;
		private FlowLayoutPanel panelActMeasurement;
		private FlowLayoutPanel panelGeneralSettingsActMeasurement;
		private FlowLayoutPanel panelGeneralSettings;
		private Timer timerCountdown;
		private Label labelStartDate;
		private LabelWithBorders labelStartDateValue;
		private Label labelStartTimeOrFreq;
		private LabelWithBorders labelStartTimeValue;
		private Label labelDuration;
		private LabelWithBorders labelDurationValue;
		private Label labelInterval;
		private Combobox comboboxInterval;
		private ButtonX buttonStartTimeControlled;
		private ButtonX buttonStartImmediately;
		private ButtonX buttonStop;
		private Label labelTimerCountdown;
		private Label labelTimerCountdownValue;
		private Label labelTimerRemaining;
		private Label labelTimerRemainingValue;
		private Label labelTimerCountdownFixText;
		private Label labelTimeScale;
		private Combobox comboboxTimeScale;
		private Label labelDisplay;
		private Combobox comboboxDisplay;
		private Label labelResultType;
		private Combobox comboboxResultType;
		private Label labelAveragingTime;
		private Combobox comboboxAveragingTime;
		private Label labelGeneralSettings;
		private Label labelFrequencyCorrection;
		private Combobox comboboxFrequencyCorrection;
		private Label labelFrequency;
		private LabelWithBorders labelFrequencyValue;
		private Label labelAutoZeroInterval;
		private Combobox comboboxAutoZeroInterval;

		#endregion

		#region Events

		/// <summary>
		/// Each event is raised with EventArgs.Empty, and only after the matching setting has been
		/// written.
		/// </summary>
		public event MonXYZMeasParamsDisplayChangedDelegate MonXYZMeasParamsDisplayChanged;
		public event HistoryMeasParamsTimeScaleChangedDelegate HistoryMeasParamsTimeScaleChanged;
		public event MonXYZHistoryMeasParamsResultTypChangedDelegate MonXYZHistoryMeasParamsResultTypChanged;
		public event MonXYZHistoryMeasParamsAvgTimeChangedDelegate MonXYZHistoryMeasParamsAvgTimeChanged;
		public event GeneralMeasParamsFreqCorrChangedDelegate GeneralMeasParamsFreqCorrChanged;
		public event GeneralMeasParamsAutoZeroChangedDelegate GeneralMeasParamsAutoZeroChanged;
		public event TimerMeasParamsChangedDelegate TimerMeasParamsChanged;
		public event TimerMeasPrepareDelegate TimerMeasPrepare;
		public event TimerMeasStartDelegate TimerMeasStart;
		public event TimerMeasStopDelegate TimerMeasStop;

		#endregion

		#region Construction

		public MeasParams()
		{
			InitializeComponent();

			// Example labels: 120 becomes "2 min", 3600 becomes "1 h" and 15 stays "15 s".
			comboboxInterval.DataSource = SecondsPairs(s_anIntervals);
			comboboxTimeScale.DataSource = SecondsPairs(s_anTimeScales);
			// The broadband entry stores LIVEMEASVIEW_BB as its value but takes its text from the
			// NOR dictionary key.
			comboboxDisplay.DataSource = new CValueDisplayPair[] {
				new CValueDisplayPair(teNBM.LIVEMEASVIEW_BB, CDictionary.GetDictionaryEntry(teNBM.NOR.ToString())),
				new CValueDisplayPair(teNBM.XYZ, CDictionary.GetDictionaryEntry(teNBM.XYZ.ToString())) };
			comboboxResultType.DataSource = new CValueDisplayPair[] {
				new CValueDisplayPair(teNBM.MEAS_TIME_RT, CDictionary.GetDictionaryEntry(teNBM.MeasActualRT.ToString())),
				new CValueDisplayPair(teNBM.MEAS_TIME_AVG, CDictionary.GetDictionaryEntry(teNBM.MeasAverageRT.ToString())),
				new CValueDisplayPair(teNBM.MEAS_TIME_MAX, CDictionary.GetDictionaryEntry(teNBM.MeasMaxHoldRT.ToString())),
				new CValueDisplayPair(teNBM.MEAS_TIME_MAXAVG, CDictionary.GetDictionaryEntry(teNBM.MeasMaxAvgRT.ToString())) };
			// the averaging times of the setups (steps of 2 s), here in seconds
			CValueDisplayPair[] aAvgTimes = CAverageTimes.GetValueDisplayPairs();
			// Only the value is doubled and the text stays: a setup value of 3 becomes 6 s.
			for (int i = 0; i < aAvgTimes.Length; i++)
				aAvgTimes[i] = new CValueDisplayPair(2 * (int)aAvgTimes[i].Value, aAvgTimes[i].DisplayString);
			comboboxAveragingTime.DataSource = aAvgTimes;
			comboboxFrequencyCorrection.DataSource = new CValueDisplayPair[] {
				new CValueDisplayPair(teNBM.ON, CDictionary.GetDictionaryEntry(teNBM.ModeOn.ToString())),
				new CValueDisplayPair(teNBM.OFF, CDictionary.GetDictionaryEntry(teNBM.ModeOff.ToString())) };
			CValueDisplayPair[] aAutoZero = SecondsPairs(s_anAutoZeroIntervals);
			// Value 0 would read "0 s", so its text is replaced by the Off entry; the value stays
			// 0, which the auto-zero setting and GetAutoZeroInterval treat as off.
			aAutoZero[0] = new CValueDisplayPair(0, CDictionary.GetDictionaryEntry(teNBM.ModeOff.ToString()));
			comboboxAutoZeroInterval.DataSource = aAutoZero;

			// The stored values are selected only after every item list is assigned, since a value
			// can only match an item that exists.
			TakeAppSettingsForTimer();
			TakeAppSettingsForHistory();
			TakeAppSettingsForGeneral();
		}

		/// <summary>value/text pairs of times in seconds, shown as "30 s", "5 min" or "1 h"</summary>
		private static CValueDisplayPair[] SecondsPairs(int[] Seconds)
		{
			CValueDisplayPair[] aPairs = new CValueDisplayPair[Seconds.Length];
			for (int i = 0; i < Seconds.Length; i++)
			{
				int n = Seconds[i];
				// Hours are chosen only for whole hours and minutes only for whole minutes,
				// otherwise seconds: 5400 is not a whole hour but is a whole minute, so it reads
				// "90 min", and 90 reads "90 s".
				string s = (n >= 3600 && n % 3600 == 0) ? (n / 3600) + " h" : (n >= 60 && n % 60 == 0) ? (n / 60) + " min" : n + " s";
				aPairs[i] = new CValueDisplayPair(n, s);
			}
			return aPairs;
		}

		#endregion

		#region Properties

		/// <summary>history time scale [s]</summary>
		public int TimeScale
		{
			get { return CApplicationSettings.LiveMeasHistoryTimeScale; }
		}

		/// <summary>averaging time [s]</summary>
		public int AveragingTime
		{
			get { return CApplicationSettings.LiveMeasAvgTime; }
		}

		public teNBM ResultTyp
		{
			get { return CApplicationSettings.LiveMeasResultType; }
		}

		public teNBM FrequencyCorrection
		{
			get { return CApplicationSettings.LiveMeasFrequencyCorrection; }
		}

		/// <summary>correction frequency [Hz]</summary>
		public double Frequency
		{
			get { return CApplicationSettings.LiveMeasFrequency; }
		}

		/// <summary>auto zero interval as the dataset header keeps it: minutes or OFF</summary>
		public string GetAutoZeroInterval
		{
			// Seconds are turned into whole minutes by integer division, so 900 gives "15"; 0
			// gives the text of teNBM.OFF.
			get { return (CApplicationSettings.LiveMeasAutoZeroInterval > 0) ? (CApplicationSettings.LiveMeasAutoZeroInterval / 60).ToString() : teNBM.OFF.ToString(); }
		}

		/// <summary>start of the time controlled timer recording</summary>
		public DateTime DateTime
		{
			// The start is stored as the long from DateTime.ToBinary, so FromBinary brings back
			// both the ticks and the DateTimeKind.
			get { return DateTime.FromBinary(CApplicationSettings.LiveMeasTimerStartDateTime); }
		}

		/// <summary>timer interval [s]</summary>
		public int Interval
		{
			get { return CApplicationSettings.LiveMeasTimerInterval; }
		}

		/// <summary>timer duration [s]</summary>
		public int DurationInSec
		{
			get { return CApplicationSettings.LiveMeasTimerDuration; }
		}

		public TimeSpan GetDurationInTimeSpan
		{
			get { return TimeSpan.FromSeconds(CApplicationSettings.LiveMeasTimerDuration); }
		}

		/// <summary>false ends the countdown of a time controlled start</summary>
		public bool SetStartDateTimeControl
		{
			// Write-only. False stops the countdown timer and clears its label, true only starts
			// the timer.
			set
			{
				timerCountdown.Enabled = value;
				if (!value)
					labelTimerCountdownValue.Text = string.Empty;
			}
		}

		public bool TimeSettingsPanelVisible
		{
			get { return panelTimeSettings.Visible; }
			set { panelTimeSettings.Visible = value; }
		}

		public bool TimeSettingsPanelEnabled
		{
			get { return panelTimeSettings.Enabled; }
			set { panelTimeSettings.Enabled = value; }
		}

		public bool HistoryPanelVisible
		{
			get { return panelHistory.Visible; }
			set { panelHistory.Visible = value; }
		}

		public bool ActMeasurementPanelVisible
		{
			get { return panelActMeasurement.Visible; }
			set { panelActMeasurement.Visible = value; }
		}

		public bool GeneralSettingsActMeasurementPanelVisible
		{
			get { return panelGeneralSettingsActMeasurement.Visible; }
			set { panelGeneralSettingsActMeasurement.Visible = value; }
		}

		#endregion

		#region Implementation

		/// <summary>the probe in use: frequency correction needs its calibration factors</summary>
		public void SetProbeData(CProbeDataResp ProbeData)
		{
			m_ProbeData = ProbeData;
			// Correction is possible only with at least one calibration frequency on part A of the
			// probe; a null probe or an empty list counts as none.
			bool fCal = (ProbeData != null && ProbeData.ProbePartA != null && ProbeData.ProbePartA.CalibrationFreqs != null && ProbeData.ProbePartA.CalibrationFreqs.Length > 0);
			comboboxFrequencyCorrection.Enabled = fCal;
			// An ON setting is forced to OFF in both the setting and the combobox, so the settings
			// never keep a correction the probe cannot support; no event is raised here.
			if (!fCal && CApplicationSettings.LiveMeasFrequencyCorrection == teNBM.ON)
			{
				CApplicationSettings.LiveMeasFrequencyCorrection = teNBM.OFF;
				comboboxFrequencyCorrection.SelectedValue = teNBM.OFF;
			}
		}

		/// <summary>time still to record [ms]</summary>
		public void SetActRemainingTime(int Milliseconds)
		{
			// Negative remaining times are clamped to zero, so the label never shows a minus sign.
			labelTimerRemainingValue.Text = TimeSpanToString(TimeSpan.FromMilliseconds(Math.Max(0, Milliseconds)));
		}

		private static string TimeSpanToString(TimeSpan ts)
		{
			// Total hours are not wrapped into days: 90000 s gives "25:00:00", and 100 hours or
			// more print with three digits.
			return ((int)ts.TotalHours).ToString("00") + ":" + ts.Minutes.ToString("00") + ":" + ts.Seconds.ToString("00");
		}

		public void TakeAppSettingsForTimer()
		{
			DateTime dtStart = DateTime;
			// The same date and time formats are used by the click handlers to parse the edited
			// text back.
			labelStartDateValue.Text = dtStart.ToString(CApplicationSettings.DateFormat, CSharedObjects.DateTimeFormatInfo);
			labelStartTimeValue.Text = dtStart.ToString(CApplicationSettings.TimeFormat, CSharedObjects.DateTimeFormatInfo);
			labelDurationValue.Text = TimeSpanToString(GetDurationInTimeSpan);
			comboboxInterval.SelectedValue = CApplicationSettings.LiveMeasTimerInterval;
			// The general settings are shown in every panel setup, so each TakeAppSettings method
			// finishes with them.
			TakeAppSettingsForGeneral();
		}

		public void TakeAppSettingsForHistory()
		{
			comboboxTimeScale.SelectedValue = CApplicationSettings.LiveMeasHistoryTimeScale;
			comboboxResultType.SelectedValue = CApplicationSettings.LiveMeasResultType;
			comboboxAveragingTime.SelectedValue = CApplicationSettings.LiveMeasAvgTime;
			TakeAppSettingsForGeneral();
		}

		public void TakeAppSettingsForMonXYZ()
		{
			comboboxDisplay.SelectedValue = CApplicationSettings.LiveMeasMeasView;
			comboboxResultType.SelectedValue = CApplicationSettings.LiveMeasResultType;
			comboboxAveragingTime.SelectedValue = CApplicationSettings.LiveMeasAvgTime;
			TakeAppSettingsForGeneral();
		}

		private void TakeAppSettingsForGeneral()
		{
			comboboxFrequencyCorrection.SelectedValue = CApplicationSettings.LiveMeasFrequencyCorrection;
			labelFrequencyValue.Text = CSharedObjects.FreqToVariableTriadString(CApplicationSettings.LiveMeasFrequency);
			comboboxAutoZeroInterval.SelectedValue = CApplicationSettings.LiveMeasAutoZeroInterval;
		}

		/// <summary>
		/// a duration that isn't a multiple of the interval (or shorter) is corrected to the
		/// nearest multiple, at least one interval; true if it had to be corrected
		/// </summary>
		internal static bool CorrectDuration(ref int Duration, int Interval)
		{
			// A duration that is already a positive multiple of the interval stays unchanged and
			// no warning is shown.
			if (Duration >= Interval && Duration % Interval == 0)
				return false;
			// The quotient is rounded half away from zero and kept at 1 or more. With interval 30:
			// 100 gives 3.33, rounded to 3, so 90; 45 gives 1.5, rounded to 2, so 60; 10 or 0
			// gives 0, raised to 1, so 30.
			Duration = Math.Max(1, (int)Math.Round((double)Duration / Interval, MidpointRounding.AwayFromZero)) * Interval;
			return true;
		}

		private void CheckDurationInterval()
		{
			int nDuration = CApplicationSettings.LiveMeasTimerDuration;
			// Works on a copy of the setting and writes it back only when it changed, then warns
			// the user.
			if (CorrectDuration(ref nDuration, CApplicationSettings.LiveMeasTimerInterval))
			{
				CApplicationSettings.LiveMeasTimerDuration = nDuration;
				OKBox.ShowDialog(CDictionary.GetDictionaryEntry("DurationIntervalValueConflictText"), CDictionary.GetDictionaryEntry("MainFormTitle"), OKBox.teIcon.Warning);
			}
			// The labels are refreshed even when nothing was corrected, because the callers have
			// just changed the start, the duration or the interval.
			TakeAppSettingsForTimer();
			if (TimerMeasParamsChanged != null)
				TimerMeasParamsChanged(EventArgs.Empty);
		}

		/// <summary>edits a value as text; false if cancelled</summary>
		private static bool EditText(string CaptionKey, string LabelKey, ref string Text)
		{
			// The text is passed in as the current value, so the dialog opens with it and writes
			// the edited text back.
			return EditValueBox.ShowDialog(CDictionary.GetDictionaryEntry(CaptionKey), CDictionary.GetDictionaryEntry(LabelKey), ref Text) == DialogResult.OK;
		}

		private static void ShowWrongValue()
		{
			OKBox.ShowDialog(CDictionary.GetDictionaryEntry("EditValueWrongValueMsg"), CDictionary.GetDictionaryEntry("MainFormTitle"), OKBox.teIcon.Error);
		}

		#region Buttons as the state of the measurement allows

		public void LabelButton_ForHistory_SetParam()
		{
			// The three panels are always switched together; the timer panel and the display panel
			// are not touched.
			panelHistory.Enabled = panelGeneralSettingsActMeasurement.Enabled = panelGeneralSettings.Enabled = true;
		}

		public void LabelButton_ForHistory_Hold_Modus()
		{
			panelHistory.Enabled = panelGeneralSettingsActMeasurement.Enabled = panelGeneralSettings.Enabled = false;
		}

		public void LabelButton_ForTimer_Running()
		{
			SetTimerButtons(false, true);
		}

		public void LabelButton_ForTimer_NoRunning()
		{
			SetTimerButtons(true, false);
		}

		public void LabelButton_ForTimer_NoRunningNoData()
		{
			SetTimerButtons(false, false);
			// Starting and stopping stay off, but the start date, time, duration and interval
			// become editable again.
			labelStartDateValue.Enabled = labelStartTimeValue.Enabled = labelDurationValue.Enabled = comboboxInterval.Enabled = true;
		}

		public void LabelButton_ForTimer_Hold_Modus()
		{
			// Start and stop are off, but because stop is off, SetTimerButtons leaves both general
			// panels enabled.
			SetTimerButtons(false, false);
		}

		/// <summary>start buttons (a recording needs an open database) and the parameters they use, stop button</summary>
		private void SetTimerButtons(bool StartEnabled, bool StopEnabled)
		{
			// Both start buttons also need DatasetArchive.IsOpened, while the timer parameters
			// follow StartEnabled alone.
			buttonStartTimeControlled.Enabled = buttonStartImmediately.Enabled = StartEnabled && CSharedObjects.DatasetArchive.IsOpened;
			labelStartDateValue.Enabled = labelStartTimeValue.Enabled = labelDurationValue.Enabled = comboboxInterval.Enabled = StartEnabled;
			// The general panels can be edited only while stop is disabled, so no recording is
			// running.
			panelGeneralSettings.Enabled = panelGeneralSettingsActMeasurement.Enabled = !StopEnabled;
			buttonStop.Enabled = StopEnabled;
		}

		#endregion

		#endregion

		#region Event handlers

		private void labelStartDateValue_Click(object sender, EventArgs e)
		{
			DateTime dtStart = DateTime;
			string strDate = labelStartDateValue.Text;
			// Cancelling leaves the setting and the labels unchanged.
			if (!EditText("EditDateBoxCaption", "labelStartDate", ref strDate))
				return;
			DateTime dtDate;
			if (!DateTime.TryParseExact(strDate, CApplicationSettings.DateFormat, CSharedObjects.DateTimeFormatInfo, DateTimeStyles.None, out dtDate))
			{
				ShowWrongValue();
				return;
			}
			// The old time of day is kept and only the date is replaced: a start at 14:30:00 stays
			// at 14:30:00 on the new date.
			CApplicationSettings.LiveMeasTimerStartDateTime = (dtDate.Date + dtStart.TimeOfDay).ToBinary();
			CheckDurationInterval();
		}

		private void labelStartTimeValue_Click(object sender, EventArgs e)
		{
			DateTime dtStart = DateTime;
			string strTime = labelStartTimeValue.Text;
			if (!EditText("EditTimeBoxCaption", "labelEditTimeBox", ref strTime))
				return;
			DateTime dtTime;
			// Besides the configured time format, 24-hour "HH:mm:ss" text is always accepted. Only
			// the time of day is used and the date part stays as before.
			if (!DateTime.TryParseExact(strTime, new string[] { CApplicationSettings.TimeFormat, "HH:mm:ss" }, CSharedObjects.DateTimeFormatInfo, DateTimeStyles.None, out dtTime))
			{
				ShowWrongValue();
				return;
			}
			CApplicationSettings.LiveMeasTimerStartDateTime = (dtStart.Date + dtTime.TimeOfDay).ToBinary();
			CheckDurationInterval();
		}

		private void labelDurationValue_Click(object sender, EventArgs e)
		{
			string strDuration = labelDurationValue.Text;
			if (!EditText("EditDurationBoxCaption", "labelEditDurationBox", ref strDuration))
				return;
			// Exactly three colon-separated integers are required. Minutes and seconds are not
			// range-checked, so "0:90:0" and "1:30:0" both give 5400 s.
			string[] astrParts = strDuration.Split(':');
			int nHours, nMinutes, nSeconds;
			if (astrParts.Length != 3 || !int.TryParse(astrParts[0], out nHours) || !int.TryParse(astrParts[1], out nMinutes) || !int.TryParse(astrParts[2], out nSeconds))
			{
				ShowWrongValue();
				return;
			}
			CApplicationSettings.LiveMeasTimerDuration = nHours * 3600 + nMinutes * 60 + nSeconds;
			CheckDurationInterval();
		}

		private void comboboxInterval_SelectedComboboxItemChanged(object sender, EventArgs e)
		{
			// The value is cast with (int) because the interval items are built from int seconds
			// by SecondsPairs.
			CApplicationSettings.LiveMeasTimerInterval = (int)comboboxInterval.SelectedValue;
			CheckDurationInterval();
		}

		private void buttonStartTimeControlled_Click(object sender, EventArgs e)
		{
			// A start that is now or in the past is refused before anything is raised, because the
			// countdown would end at once.
			if (DateTime <= DateTime.Now)
			{
				OKBox.ShowDialog(CDictionary.GetDictionaryEntry("DateTimeInPastText"), CDictionary.GetDictionaryEntry("MainFormTitle"), OKBox.teIcon.Warning);
				return;
			}
			if (TimerMeasPrepare != null)
				TimerMeasPrepare(EventArgs.Empty);
			// The first tick is run by hand so the countdown label is filled at once, without
			// waiting one second for the timer.
			timerCountdown_Tick(this, EventArgs.Empty);
			timerCountdown.Enabled = true;
		}

		private void buttonStartImmediately_Click(object sender, EventArgs e)
		{
			// Stops any countdown of a time-controlled start before the start is raised, so the
			// recording cannot be started a second time by the timer.
			SetStartDateTimeControl = false;
			if (TimerMeasStart != null)
				TimerMeasStart(EventArgs.Empty);
		}

		private void buttonStop_Click(object sender, EventArgs e)
		{
			SetStartDateTimeControl = false;
			if (TimerMeasStop != null)
				TimerMeasStop(EventArgs.Empty);
		}

		private void timerCountdown_Tick(object sender, EventArgs e)
		{
			// The start is compared with the local DateTime.Now on every one-second tick.
			TimeSpan tsCountdown = DateTime - DateTime.Now;
			if (tsCountdown > TimeSpan.Zero)
			{
				labelTimerCountdownValue.Text = TimeSpanToString(tsCountdown);
				return;
			}
			// Once the start is reached, the timer is stopped and its label cleared before
			// TimerMeasStart is raised, so the start is raised once per countdown.
			SetStartDateTimeControl = false;
			if (TimerMeasStart != null)
				TimerMeasStart(EventArgs.Empty);
		}

		private void comboboxTimeScale_SelectedComboboxItemChanged(object sender, EventArgs e)
		{
			CApplicationSettings.LiveMeasHistoryTimeScale = (int)comboboxTimeScale.SelectedValue;
			if (HistoryMeasParamsTimeScaleChanged != null)
				HistoryMeasParamsTimeScaleChanged(EventArgs.Empty);
		}

		private void comboboxDisplay_SelectedComboboxItemChanged(object sender, EventArgs e)
		{
			CApplicationSettings.LiveMeasMeasView = (teNBM)comboboxDisplay.SelectedValue;
			if (MonXYZMeasParamsDisplayChanged != null)
				MonXYZMeasParamsDisplayChanged(EventArgs.Empty);
		}

		private void comboboxResultType_SelectedComboboxItemChanged(object sender, EventArgs e)
		{
			CApplicationSettings.LiveMeasResultType = (teNBM)comboboxResultType.SelectedValue;
			if (MonXYZHistoryMeasParamsResultTypChanged != null)
				MonXYZHistoryMeasParamsResultTypChanged(EventArgs.Empty);
		}

		private void comboboxAveragingTime_SelectedComboboxItemChanged(object sender, EventArgs e)
		{
			CApplicationSettings.LiveMeasAvgTime = (int)comboboxAveragingTime.SelectedValue;
			if (MonXYZHistoryMeasParamsAvgTimeChanged != null)
				MonXYZHistoryMeasParamsAvgTimeChanged(EventArgs.Empty);
		}

		private void comboboxFrequencyCorrection_SelectedComboboxItemChanged(object sender, EventArgs e)
		{
			CApplicationSettings.LiveMeasFrequencyCorrection = (teNBM)comboboxFrequencyCorrection.SelectedValue;
			if (GeneralMeasParamsFreqCorrChanged != null)
				GeneralMeasParamsFreqCorrChanged(EventArgs.Empty);
		}

		private void labelFrequencyValue_Click(object sender, EventArgs e)
		{
			// The stored frequency is in Hz but is edited in MHz. G9 keeps up to nine significant
			// digits, enough for Hz resolution below 1 GHz.
			string strFreq = (CApplicationSettings.LiveMeasFrequency / 1.0e6).ToString("G9", CSharedObjects.NumberFormatInfo);
			if (!EditValueBox.ShowDialog(CDictionary.GetDictionaryEntry("EditFrequencyBoxCaption"), CDictionary.GetDictionaryEntry("labelEditFrequencyBox") + " [MHz]", ref strFreq).Equals(DialogResult.OK))
				return;
			double dMHz;
			// Zero, negative and unparsable values are refused; the number format is the shared
			// one, the same one used to fill the dialog.
			if (!double.TryParse(strFreq, NumberStyles.Float, CSharedObjects.NumberFormatInfo, out dMHz) || dMHz <= 0.0)
			{
				ShowWrongValue();
				return;
			}
			// Converted back to Hz and rounded to a whole number: 27.12 MHz is stored as 27120000.
			CApplicationSettings.LiveMeasFrequency = (long)Math.Round(dMHz * 1.0e6);
			labelFrequencyValue.Text = CSharedObjects.FreqToVariableTriadString(CApplicationSettings.LiveMeasFrequency);
			// A new frequency raises the same event as switching the correction, so listeners
			// handle both in one place.
			if (GeneralMeasParamsFreqCorrChanged != null)
				GeneralMeasParamsFreqCorrChanged(EventArgs.Empty);
		}

		private void comboboxAutoZeroInterval_SelectedComboboxItemChanged(object sender, EventArgs e)
		{
			CApplicationSettings.LiveMeasAutoZeroInterval = (int)comboboxAutoZeroInterval.SelectedValue;
			if (GeneralMeasParamsAutoZeroChanged != null)
				GeneralMeasParamsAutoZeroChanged(EventArgs.Empty);
		}

		#endregion

		#region Component Designer generated code

		private static FlowLayoutPanel NewPanel(string Name, params Control[] Controls)
		{
			// Builds a vertical stack that sizes itself to its content and never wraps into a
			// second column; the controls are added in the order given.
			FlowLayoutPanel panel = new FlowLayoutPanel();
			panel.Name = Name;
			panel.AutoSize = true;
			panel.AutoSizeMode = AutoSizeMode.GrowAndShrink;
			panel.FlowDirection = FlowDirection.TopDown;
			panel.WrapContents = false;
			panel.Margin = new Padding(0);
			panel.Controls.AddRange(Controls);
			return panel;
		}

		private static Label NewText(string Name)
		{
			Label label = new Label();
			label.Name = Name;
			label.AutoSize = true;
			// Width 180 with height 0 wraps long text at 180 pixels while the height grows freely.
			label.MaximumSize = new Size(180, 0);
			return label;
		}

		private void InitializeComponent()
		{
			this.timerCountdown = new System.Windows.Forms.Timer();
			this.labelStartDate = ViewOptionsValues.NewCaption("labelStartDate", false);
			this.labelStartDateValue = ViewOptionsChart.NewValue("labelStartDateValue", new EventHandler(this.labelStartDateValue_Click));
			this.labelStartTimeOrFreq = ViewOptionsValues.NewCaption("labelStartTimeOrFreq", false);
			this.labelStartTimeValue = ViewOptionsChart.NewValue("labelStartTimeValue", new EventHandler(this.labelStartTimeValue_Click));
			this.labelDuration = ViewOptionsValues.NewCaption("labelDuration", false);
			this.labelDurationValue = ViewOptionsChart.NewValue("labelDurationValue", new EventHandler(this.labelDurationValue_Click));
			this.labelInterval = ViewOptionsValues.NewCaption("labelInterval", false);
			this.comboboxInterval = ViewOptionsValues.NewCombobox("comboboxInterval", new SelectedComboboxItemChangedDelegate(this.comboboxInterval_SelectedComboboxItemChanged));
			this.buttonStartTimeControlled = ViewOptionsChart.NewButton("buttonStartTimeControlled", new EventHandler(this.buttonStartTimeControlled_Click));
			this.buttonStartImmediately = ViewOptionsChart.NewButton("buttonStartImmediately", new EventHandler(this.buttonStartImmediately_Click));
			this.buttonStop = ViewOptionsChart.NewButton("buttonStop", new EventHandler(this.buttonStop_Click));
			this.labelTimerCountdown = ViewOptionsValues.NewCaption("labelTimerCountdown", false);
			this.labelTimerCountdownValue = NewText("labelTimerCountdownValue");
			this.labelTimerRemaining = ViewOptionsValues.NewCaption("labelTimerRemaining", false);
			this.labelTimerRemainingValue = NewText("labelTimerRemainingValue");
			this.labelTimerCountdownFixText = NewText("labelTimerCountdownFixText");
			this.labelTimeScale = ViewOptionsValues.NewCaption("labelTimeScale", false);
			this.comboboxTimeScale = ViewOptionsValues.NewCombobox("comboboxTimeScale", new SelectedComboboxItemChangedDelegate(this.comboboxTimeScale_SelectedComboboxItemChanged));
			this.labelDisplay = ViewOptionsValues.NewCaption("labelDisplay", false);
			this.comboboxDisplay = ViewOptionsValues.NewCombobox("comboboxDisplay", new SelectedComboboxItemChangedDelegate(this.comboboxDisplay_SelectedComboboxItemChanged));
			this.labelResultType = ViewOptionsValues.NewCaption("labelResultType", false);
			this.comboboxResultType = ViewOptionsValues.NewCombobox("comboboxResultType", new SelectedComboboxItemChangedDelegate(this.comboboxResultType_SelectedComboboxItemChanged));
			this.labelAveragingTime = ViewOptionsValues.NewCaption("labelAveragingTime", false);
			this.comboboxAveragingTime = ViewOptionsValues.NewCombobox("comboboxAveragingTime", new SelectedComboboxItemChangedDelegate(this.comboboxAveragingTime_SelectedComboboxItemChanged));
			this.labelGeneralSettings = ViewOptionsValues.NewCaption("labelGeneralSettings", true);
			this.labelFrequencyCorrection = ViewOptionsValues.NewCaption("labelFrequencyCorrection", false);
			this.comboboxFrequencyCorrection = ViewOptionsValues.NewCombobox("comboboxFrequencyCorrection", new SelectedComboboxItemChangedDelegate(this.comboboxFrequencyCorrection_SelectedComboboxItemChanged));
			this.labelFrequency = ViewOptionsValues.NewCaption("labelFrequency", false);
			this.labelFrequencyValue = ViewOptionsChart.NewValue("labelFrequencyValue", new EventHandler(this.labelFrequencyValue_Click));
			this.labelAutoZeroInterval = ViewOptionsValues.NewCaption("labelAutoZeroInterval", false);
			this.comboboxAutoZeroInterval = ViewOptionsValues.NewCombobox("comboboxAutoZeroInterval", new SelectedComboboxItemChangedDelegate(this.comboboxAutoZeroInterval_SelectedComboboxItemChanged));
			this.panelTimeSettings = NewPanel("panelTimeSettings",
				this.labelStartDate, this.labelStartDateValue, this.labelStartTimeOrFreq, this.labelStartTimeValue,
				this.labelDuration, this.labelDurationValue, this.labelInterval, this.comboboxInterval,
				this.buttonStartTimeControlled, this.buttonStartImmediately, this.buttonStop,
				this.labelTimerCountdown, this.labelTimerCountdownValue, this.labelTimerRemaining, this.labelTimerRemainingValue,
				this.labelTimerCountdownFixText);
			this.panelHistory = NewPanel("panelHistory", this.labelTimeScale, this.comboboxTimeScale);
			this.panelActMeasurement = NewPanel("panelActMeasurement", this.labelDisplay, this.comboboxDisplay);
			this.panelGeneralSettingsActMeasurement = NewPanel("panelGeneralSettingsActMeasurement",
				this.labelResultType, this.comboboxResultType, this.labelAveragingTime, this.comboboxAveragingTime);
			this.panelGeneralSettings = NewPanel("panelGeneralSettings",
				this.labelGeneralSettings, this.labelFrequencyCorrection, this.comboboxFrequencyCorrection,
				this.labelFrequency, this.labelFrequencyValue, this.labelAutoZeroInterval, this.comboboxAutoZeroInterval);
			this.panelMain = NewPanel("panelMain", this.panelTimeSettings, this.panelHistory, this.panelActMeasurement,
				this.panelGeneralSettingsActMeasurement, this.panelGeneralSettings);
			this.SuspendLayout();
			// 
			// timerCountdown
			// 
			this.timerCountdown.Interval = 1000;
			this.timerCountdown.Tick += new System.EventHandler(this.timerCountdown_Tick);
			// 
			// panelMain
			// 
			this.panelMain.AutoSize = false;
			this.panelMain.AutoScroll = true;
			this.panelMain.Dock = System.Windows.Forms.DockStyle.Fill;
			this.labelTimerCountdownFixText.Text = CDictionary.GetDictionaryEntry(this.labelTimerCountdownFixText.Name);
			this.labelTimerCountdownFixText.Margin = new System.Windows.Forms.Padding(3, 6, 3, 0);
			// 
			// MeasParams
			// 
			this.BackColor = System.Drawing.Color.White;
			this.Controls.Add(this.panelMain);
			this.Name = "MeasParams";
			this.Size = new System.Drawing.Size(200, 600);
			this.ResumeLayout(false);
		}

		#endregion
	}
}
