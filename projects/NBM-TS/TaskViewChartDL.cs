/*
 * Draws one dataset as a graph, choosing for each dataset type the CChartHelpers calls that set up
 * the axes, fill the panes and build the caption, and, for some display modes, a
 * CValuesChartHelpers recalculation before drawing. DisplayDataset is the common drawing path:
 * becoming active, a new dataset, the zoom actions and most event handlers reach it, the handlers
 * through Redraw, which draws only while the view is active and no zoom is being written. Zoom
 * limits, unit, limit and display mode are kept in the dataset header's Temp... values; the Y
 * values there are in a base unit and are converted with FromBaseUnit and ToBaseUnit. Handlers on
 * the shared objects are added in RegisterToEvents and removed again in Dispose.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;

using Jalvanor.Constants.NBM;
using Jalvanor.Datasets.NBM;
using Jalvanor.DeviceCommunication.NBM;
using Jalvanor.Graph;

namespace Jalvanor.NBM_TS
{
	/// <summary>
	/// Task view "Graph": draws a dataset through CChartHelpers (history, timer, conditional,
	/// EHP and HP01 types; the others can't be drawn). Axes, zoom, results display, limit line
	/// and marker follow the Temp... values of the dataset header, which the view options
	/// (ViewOptionsChart) change. TaskViewChartMeas shows the live measurement with it.
	/// </summary>
	public class TaskViewChartDL : TaskViewDatasetBase
	{
		#region Members

		/// <summary>
		/// Datalogger or live mode; it decides the no-dataset message, where the marker is placed,
		/// how the 100 % zoom is computed and whether connection changes cause a redraw.
		/// </summary>
		protected teDatasetMode m_eDSMode = teDatasetMode.tDataSetDL;
		/// <summary>
		/// Set by BecomeActive and cleared by BecomeInactive; while it is false,
		/// DatasetToDisplayChanged and Redraw skip drawing.
		/// </summary>
		protected bool m_fActive;

		private ViewOptionsChart m_ViewOptions;
		/// <summary>
		/// A single object reused on every draw; its pen and point are replaced each time before it
		/// is inserted into the cleared pane.
		/// </summary>
		private CGraphicalObjectYGridLine m_LimitLine;
		/// <summary>
		/// Passed by ref to the start and stop time label helpers, so they can change it.
		/// </summary>
		private DateTime m_OffsetTime;
		/// <summary>
		/// Written by the InitAxes call in DisplayDataset and read by UpdateXAxisLabels for the
		/// scaling text, so the X labels match only the axes most recently set up.
		/// </summary>
		private double m_dPerDivision;
		private bool m_fZooming;		// set while the zoom limits are written one by one: no redraw in between

		/// <summary>
		/// The delegates are kept so that the same instances are handed to
		/// AddEventHandlerIfNotInList for every header shown.
		/// </summary>
		private TempValueChangedDelegate m_TempUnitChangedDel;
		private TempValueChangedDelegate m_TempResultsFormatChangedDel;
		private TempValueChangedDelegate m_TempXMinMaxChangedDel;
		private TempValueChangedDelegate m_TempYMinMaxChangedDel;
		private TempValueChangedDelegate m_TempGraphResultsDisplayChangedDel;

		private System.ComponentModel.IContainer components = null;
		private GraphPane graphPaneGraph;
		private GraphPane graphPaneYAxis;
		private VerticalLabel verticalLabelYAxis;
		private Label labelCaption;
		private Label labelDSZoomed;
		private Label labelMarker;
		private Label labelXStart;
		private Label labelXScaling;
		private Label labelXStop;

		#endregion

		#region Events

		/// <summary>the user changed the unit, results format or results display of the graph</summary>
		public event EnumValueChangedDelegate UnitChanged;
		/// <summary>
		/// Raised with the header's new TempResultsFormat.
		/// </summary>
		public event EnumValueChangedDelegate NumberFormatChanged;
		/// <summary>
		/// Raised with the header's new TempGraphResultsDisplay.
		/// </summary>
		public event EnumValueChangedDelegate ResultsDisplayChanged;

		#endregion

		#region Construction

		/// <summary>
		/// The axis font and pens in CChartHelpers are static and shared by all views: the font is
		/// taken from the first view constructed, while the pens are initialised again by each
		/// construction.
		/// </summary>
		public TaskViewChartDL()
		{
			InitializeComponent();

			if (CChartHelpers.FontAxis == null)
				CChartHelpers.FontAxis = this.Font;
			CChartHelpers.InitPens();

			// The view options get this view as owner, so their actions can call Zoom,
			// HighestPeak, Redraw and the other internal methods.
			m_ViewOptions = new ViewOptionsChart(this);
			m_ViewOptions.Dock = DockStyle.Fill;
			m_ViewOptions.LimitValueChanged += new LimitValueChangedDelegate(ViewOptions_LimitValueChanged);

			m_LimitLine = new CGraphicalObjectYGridLine();

			// Everything stays hidden until DisplayDataset finds a dataset it can draw.
			LabelMsgsVisible = false;
			DatasetHeaderVisible = false;
			SetGraphVisible(false);

			m_TempUnitChangedDel = new TempValueChangedDelegate(HandleTempUnitChanged);
			m_TempResultsFormatChangedDel = new TempValueChangedDelegate(HandleTempResultsFormatChanged);
			// The X and the Y limit events share one handler, because both only need a redraw.
			m_TempXMinMaxChangedDel = new TempValueChangedDelegate(HandleTempMinMaxChanged);
			m_TempYMinMaxChangedDel = new TempValueChangedDelegate(HandleTempMinMaxChanged);
			m_TempGraphResultsDisplayChangedDel = new TempValueChangedDelegate(HandleTempGraphResultsDisplayChanged);
		}

		#endregion

		#region Properties

		public override string Caption
		{
			get { return CDictionary.GetDictionaryEntry("TVChartCaption"); }
		}

		public override UserControl DockWindowViewOptionsContent
		{
			get { return m_ViewOptions; }
		}

		protected GraphPane GraphPaneGraph
		{
			get { return graphPaneGraph; }
		}

		/// <summary>the time the X values (seconds) of the graph count from</summary>
		protected DateTime OffsetTime
		{
			// Updates the X axis labels only; the graph itself is not drawn again.
			get { return m_OffsetTime; }
			set
			{
				m_OffsetTime = value;
				UpdateXAxisLabels();
			}
		}

		internal teDatasetMode DatasetMode
		{
			get { return m_eDSMode; }
		}

		#endregion

		#region Overridden members

		protected override void AssignMultilingualTexts()
		{
			base.AssignMultilingualTexts();
			labelDSZoomed.Text = CDictionary.GetDictionaryEntry(labelDSZoomed.Name);
		}

		protected override void RegisterToEvents()
		{
			base.RegisterToEvents();

			CSharedObjects.DateFormatChanged += new DateFormatChangedDelegate(HandleFormatChanged);
			CSharedObjects.TimeFormatChanged += new TimeFormatChangedDelegate(HandleFormatChanged);
			CSharedObjects.GPSFormatChanged += new GPSFormatChangedDelegate(HandleFormatChanged);

			// the datalogger's views tell why there is nothing to show
			CSharedObjects.MainFormInitialCmdsFinished += new MainFormInitialCmdsFinishedDelegate(HandleFormatChanged);
			// Connecting and disconnecting change the message shown when no dataset is loaded.
			CSharedObjects.CommManager.Disconnected += new DisconnectedDelegate(CommManager_ConnectionChanged);
			CSharedObjects.CommManager.Connecting += new ConnectingDelegate(CommManager_ConnectionChanged);
		}

		/// <summary>
		/// Draws at once, since changes made while the view was inactive were not drawn.
		/// </summary>
		public override void BecomeActive()
		{
			m_fActive = true;
			DisplayDataset();
		}

		/// <summary>
		/// Never refuses to be deactivated.
		/// </summary>
		public override bool BecomeInactive()
		{
			m_fActive = false;
			return true;
		}

		public override void DatasetToDisplayChanged(CDataset Dataset)
		{
			// The base class keeps the dataset, which DisplayDataset reads from
			// m_DatasetToDisplay.
			base.DatasetToDisplayChanged(Dataset);

			// The handlers are added to each header shown, so changes made through the view
			// options reach Redraw; a null dataset adds none and, if active, shows the no-dataset
			// message.
			if (Dataset != null)
			{
				CDatasetHeader dsh = Dataset.DatasetHeader;
				dsh.AddEventHandlerIfNotInList("TempUnitChanged", m_TempUnitChangedDel);
				dsh.AddEventHandlerIfNotInList("TempResultsFormatChanged", m_TempResultsFormatChangedDel);
				dsh.AddEventHandlerIfNotInList("TempXMinMaxChanged", m_TempXMinMaxChangedDel);
				dsh.AddEventHandlerIfNotInList("TempYMinMaxChanged", m_TempYMinMaxChangedDel);
				dsh.AddEventHandlerIfNotInList("TempGraphResultsDisplayChanged", m_TempGraphResultsDisplayChangedDel);
			}
			if (m_fActive)
				DisplayDataset();
		}

		#endregion

		#region Drawing

		/// <summary>dataset types CChartHelpers can draw</summary>
		internal static bool IsGraphType(teNBM DatasetType)
		{
			// Eight types; any other type gets the "no graphic" message in DisplayDataset.
			return DatasetType == teNBM.HST || DatasetType == teNBM.TIM || DatasetType == teNBM.CON ||
				DatasetType == teNBM.LFT || DatasetType == teNBM.LFS || DatasetType == teNBM.LFP ||
				DatasetType == teNBM.WPH || DatasetType == teNBM.DCT;
		}

		/// <summary>spectra have a frequency axis, all other graphs a time axis</summary>
		internal static bool IsFreqAxis(teNBM DatasetType)
		{
			return DatasetType == teNBM.LFS || DatasetType == teNBM.LFP;
		}

		/// <summary>a limit line is drawn into histories and timer graphs of a flat probe</summary>
		internal static bool HasLimitLine(CDatasetHeader dsh)
		{
			// Probes flagged as shaped get no limit line, whatever TempLimitVisible says.
			return (dsh.DatasetType == teNBM.HST || dsh.DatasetType == teNBM.TIM) && !dsh.IsShapedProbe;
		}

		/// <summary>converts a Y value kept in the header (zoom, limit) into the unit displayed</summary>
		internal static float FromBaseUnit(CDatasetHeader dsh, float Value)
		{
			// LFT, LFS, LFP and WPH convert from the EHP base unit of their field type, DCT from
			// the HP01 base unit, and all others from UNIT_BASE; values of a shaped probe pass
			// through unchanged.
			switch (dsh.DatasetType)
			{
				case teNBM.LFT: case teNBM.LFS: case teNBM.LFP: case teNBM.WPH:
					return (float)CSharedObjects.UnitConversionEHP(Value, CSharedObjects.GetBaseUnitforEHPVal(dsh.FieldTyp), dsh.TempUnit);
				case teNBM.DCT:
					return (float)CSharedObjects.UnitConversionHP01(Value, CSharedObjects.GetBaseUnitforHP01Val(dsh.FieldTyp), dsh.TempUnit);
				default:
					return dsh.IsShapedProbe ? Value : (float)CSharedObjects.UnitConversion(Value, teNBM.UNIT_BASE, dsh.TempUnit);
			}
		}

		/// <summary>
		/// The inverse of FromBaseUnit for the same header, so a value converted one way and back
		/// returns to itself up to float rounding; Zoom uses it to store the displayed Y range.
		/// </summary>
		internal static float ToBaseUnit(CDatasetHeader dsh, float Value)
		{
			switch (dsh.DatasetType)
			{
				case teNBM.LFT: case teNBM.LFS: case teNBM.LFP: case teNBM.WPH:
					return (float)CSharedObjects.UnitConversionEHP(Value, dsh.TempUnit, CSharedObjects.GetBaseUnitforEHPVal(dsh.FieldTyp));
				case teNBM.DCT:
					return (float)CSharedObjects.UnitConversionHP01(Value, dsh.TempUnit, CSharedObjects.GetBaseUnitforHP01Val(dsh.FieldTyp));
				default:
					return dsh.IsShapedProbe ? Value : (float)CSharedObjects.UnitConversion(Value, dsh.TempUnit, teNBM.UNIT_BASE);
			}
		}

		/// <summary>
		/// places the graph below the dataset header: Y axis left, marker values right, X axis
		/// labels below (laid out here, as anchors don't follow while the controls are hidden)
		/// </summary>
		protected override void OnLayout(LayoutEventArgs e)
		{
			// Example for the designer size 790 x 510: nRight = 580 and nBottom = 460, so the
			// graph is 505 x 255 at (75, 205) and the marker label runs from 590 to 780; the
			// minimums keep the graph at least 205 wide and 95 high in small windows.
			base.OnLayout(e);
			int nRight = Math.Max(ClientSize.Width - 210, 280);
			int nBottom = Math.Max(ClientSize.Height - 50, 300);
			labelCaption.Bounds = new Rectangle(75, 150, nRight - 205, 52);
			labelDSZoomed.Bounds = new Rectangle(nRight - 125, 150, 125, 52);
			graphPaneGraph.Bounds = new Rectangle(75, 205, nRight - 75, nBottom - 205);
			// The Y axis pane starts 14 pixels higher and is 28 pixels taller than the graph,
			// matching its top and bottom padding of 14, so its end labels line up with the top
			// and bottom of the graph.
			graphPaneYAxis.Bounds = new Rectangle(30, 191, 45, nBottom - 177);
			verticalLabelYAxis.Bounds = new Rectangle(5, 205, 22, nBottom - 205);
			labelMarker.Bounds = new Rectangle(nRight + 10, 205, 190, nBottom - 205);
			labelXStart.Bounds = new Rectangle(40, nBottom + 16, 150, 30);
			labelXScaling.Bounds = new Rectangle(190, nBottom + 16, nRight - 300, 30);
			labelXStop.Bounds = new Rectangle(nRight - 110, nBottom + 16, 150, 30);
		}

		private void SetGraphVisible(bool Visible)
		{
			// The message label and the dataset header are switched separately, by DisplayDataset.
			foreach (Control ctrl in new Control[] { graphPaneGraph, graphPaneYAxis, verticalLabelYAxis, labelCaption, labelDSZoomed, labelMarker, labelXStart, labelXScaling, labelXStop })
				ctrl.Visible = Visible;
		}

		/// <summary>
		/// draws the dataset to display (or tells why there is nothing to draw)
		/// </summary>
		protected void DisplayDataset()
		{
			CDataset ds = m_DatasetToDisplay;
			// A dataset of a type that cannot be drawn shows the "no graphic" message, and the
			// header and graph are hidden.
			bool fGraph = (ds != null && IsGraphType(ds.DatasetHeader.DatasetType));
			if (ds == null)
				LabelMsgsText = GetNoDatasetText();
			else if (!fGraph)
				LabelMsgsText = CDictionary.GetDictionaryEntry("labelMsgsNoGraphic");
			LabelMsgsVisible = !fGraph;
			DatasetHeaderVisible = fGraph;
			SetGraphVisible(fGraph);
			m_ViewOptions.Visible = fGraph;
			if (!fGraph)
				return;

			CDatasetHeader dsh = ds.DatasetHeader;
			List<CSubDataset> subs = ds.SubDatasets;
			// Both panes are cleared, so every draw rebuilds the graph from scratch.
			graphPaneGraph.RemoveAllGraphicalObjects();
			graphPaneYAxis.RemoveAllGraphicalObjects();
			graphPaneGraph.Marker01Color = CApplicationSettings.LineColorMarker;
			teNBM eDisplay = dsh.TempGraphResultsDisplay;
			string strCaption = string.Empty;
			switch (dsh.DatasetType)
			{
				case teNBM.HST:
					CDatasetHeaderHST dshHST = (CDatasetHeaderHST)dsh;
					// The post-average values are recalculated before drawing when that display is
					// chosen; CON, LFS, LFP and WPH are drawn without any recalculation.
					if (eDisplay == teNBM.DISPLAY_POST_AVG)
						CValuesChartHelpers.CalcPostAvgValuesHST(dshHST, subs);
					// The InitAxes call also writes m_dPerDivision, which UpdateXAxisLabels reads
					// further down.
					CChartHelpers.InitAxes_OneY(dsh, graphPaneGraph, graphPaneYAxis, out m_dPerDivision);
					CChartHelpers.FillGraphPaneHST(dshHST, subs, graphPaneGraph);
					strCaption = CChartHelpers.GetGraphCaptionHST(dshHST);
					break;
				case teNBM.TIM:
					CDatasetHeaderTIM dshTIM = (CDatasetHeaderTIM)dsh;
					if (eDisplay == teNBM.DISPLAY_POST_AVG)
						CValuesChartHelpers.CalcPostAvgValuesT1(dshTIM, subs);
					CChartHelpers.InitAxes_OneY(dsh, graphPaneGraph, graphPaneYAxis, out m_dPerDivision);
					CChartHelpers.FillGraphPaneT1(dshTIM, subs, graphPaneGraph, 0);
					strCaption = CChartHelpers.GetGraphCaptionTIM(dshTIM);
					break;
				case teNBM.CON:
					CChartHelpers.InitAxes_OneY(dsh, graphPaneGraph, graphPaneYAxis, out m_dPerDivision);
					CChartHelpers.FillGraphPaneC1((CDatasetHeaderCON)dsh, subs, graphPaneGraph);
					strCaption = CChartHelpers.GetGraphCaptionCON((CDatasetHeaderCON)dsh);
					break;
				case teNBM.LFT:
					CDatasetHeaderLFT dshLFT = (CDatasetHeaderLFT)dsh;
					// LFT and DCT share the DSP_LFT_... display values; any other display mode
					// draws the values unchanged.
					if (eDisplay == teNBM.DSP_LFT_POSTAVG_RMS)
						CValuesChartHelpers.CalcPostAvgRmsValuesLFT(dshLFT, subs);
					else if (eDisplay == teNBM.DSP_LFT_POSTAVG_MEAN)
						CValuesChartHelpers.CalcPostAvgMeanValuesLFT(dshLFT, subs);
					else if (eDisplay == teNBM.DSP_LFT_MEDIAN)
						CValuesChartHelpers.CalcActMedianValuesLFT(dshLFT, subs);
					CChartHelpers.InitAxesEHP_OneY(dsh, graphPaneGraph, graphPaneYAxis, out m_dPerDivision);
					CChartHelpers.FillGraphPaneLFT(dshLFT, subs, graphPaneGraph);
					strCaption = CChartHelpers.GetGraphCaptionLFT(dshLFT);
					break;
				case teNBM.LFS:
					CChartHelpers.InitAxesEHP_OneY(dsh, graphPaneGraph, graphPaneYAxis, out m_dPerDivision);
					CChartHelpers.FillGraphPaneLFS((CDatasetHeaderLFS)dsh, subs, graphPaneGraph);
					strCaption = CChartHelpers.GetGraphCaptionLFS((CDatasetHeaderLFS)dsh);
					break;
				case teNBM.LFP:
					CChartHelpers.InitAxesEHP_OneY(dsh, graphPaneGraph, graphPaneYAxis, out m_dPerDivision);
					CChartHelpers.FillGraphPaneLFP((CDatasetHeaderLFST)dsh, subs, graphPaneGraph);
					strCaption = CChartHelpers.GetGraphCaptionLFP((CDatasetHeaderLFST)dsh);
					break;
				case teNBM.WPH:
					CChartHelpers.InitAxesEHP_OneY(dsh, graphPaneGraph, graphPaneYAxis, out m_dPerDivision);
					CChartHelpers.FillGraphPaneWPH((CDatasetHeaderWPH)dsh, subs, graphPaneGraph);
					strCaption = CChartHelpers.GetGraphCaptionWPH((CDatasetHeaderWPH)dsh);
					break;
				case teNBM.DCT:
					CDatasetHeaderDCT dshDCT = (CDatasetHeaderDCT)dsh;
					if (eDisplay == teNBM.DSP_LFT_POSTAVG_RMS)
						CValuesChartHelpers.CalcPostAvgRmsValuesDCT(dshDCT, subs);
					else if (eDisplay == teNBM.DSP_LFT_POSTAVG_MEAN)
						CValuesChartHelpers.CalcPostAvgMeanValuesDCT(dshDCT, subs);
					else if (eDisplay == teNBM.DSP_LFT_MEDIAN)
						CValuesChartHelpers.CalcActMedianValuesDCT(dshDCT, subs);
					CChartHelpers.InitAxes_HP01_OneY(dsh, graphPaneGraph, graphPaneYAxis, out m_dPerDivision);
					CChartHelpers.FillGraphPaneDCT(dshDCT, subs, graphPaneGraph);
					strCaption = CChartHelpers.GetGraphCaptionDCT(dshDCT);
					break;
			}

			// the limit line lies under the last grid line, so that updates of live graphs keep it
			if (HasLimitLine(dsh) && dsh.TempLimitVisible)
			{
				// A new pen is built on every draw, so a changed limit colour takes effect at the
				// next redraw.
				m_LimitLine.Pen = new Pen(CApplicationSettings.LineColorLimit, 2.0f);
				m_LimitLine.Pen.DashStyle = System.Drawing.Drawing2D.DashStyle.Dash;
				// The line is placed by its Y value: the header's limit is converted to the unit
				// displayed.
				m_LimitLine.Points[0] = new PointF(0.0f, FromBaseUnit(dsh, dsh.TempLimitY));
				int idx = graphPaneGraph.LastIndexOfGraphicalObject(typeof(CGraphicalObjectYGridLine));
				// If the pane holds no Y grid line, the limit line is not drawn.
				if (idx != -1)
					graphPaneGraph.InsertGraphicalObjectWithoutRefresh(idx, m_LimitLine);
			}

			labelCaption.Text = strCaption.Trim();
			labelDSZoomed.Visible = dsh.TempZoomed;
			verticalLabelYAxis.Text = GetYAxisText(dsh);
			// The field is set directly, not through OffsetTime, so the labels are updated only
			// once, by the next call.
			m_OffsetTime = dsh.StoringDateTime;
			UpdateXAxisLabels();

			// Refreshing after all objects are in also draws the limit line, which was inserted
			// without a refresh.
			graphPaneGraph.Refresh();
			graphPaneYAxis.Refresh();

			// Cleared so that the values of the previous dataset do not stay on screen.
			labelMarker.Text = string.Empty;
			// Live graphs put the marker at the right end, at the newest values; stored datasets
			// put it in the middle.
			if (m_eDSMode == teDatasetMode.tDataSetLive)
				CChartHelpers.AlignMarkerRight(graphPaneGraph);
			else
				CChartHelpers.CenterMarker(dsh, graphPaneGraph);

			m_ViewOptions.ShowOptions(dsh);
		}

		/// <summary>caption of the Y axis: field and unit, as in the printed graph</summary>
		private static string GetYAxisText(CDatasetHeader dsh)
		{
			// HST, TIM and CON name the probe's field type; all other types name the dataset's
			// field type.
			bool fProbe = (dsh.DatasetType == teNBM.HST || dsh.DatasetType == teNBM.TIM || dsh.DatasetType == teNBM.CON);
			string s = CDictionary.GetDictionaryEntry(CSharedObjects.GetEHPResultTyp(fProbe ? dsh.ProbeFieldType : dsh.FieldTyp).ToString());
			// A shaped probe always shows its fixed unit, whatever TempUnit holds; the result
			// looks like "<field> [<unit>]".
			return s + " [" + CSharedObjects.GetUnitString(dsh.IsShapedProbe ? teNBM.SHAPED_PROBE_UNIT_VAL : dsh.TempUnit) + "]";
		}

		private void UpdateXAxisLabels()
		{
			if (m_DatasetToDisplay == null)
				return;
			CDatasetHeader dsh = m_DatasetToDisplay.DatasetHeader;
			// LFS and LFP get frequency labels built with the header's Span; all other types get
			// times counted from m_OffsetTime.
			if (IsFreqAxis(dsh.DatasetType))
			{
				labelXStart.Text = CSharedObjects.FreqToVariableTriadStringEHP(dsh.Span, dsh.TempXMin);
				labelXScaling.Text = CChartHelpers.GetXFreqScalingString(dsh.TempXMin, dsh.TempXMax, m_dPerDivision);
				labelXStop.Text = CSharedObjects.FreqToVariableTriadStringEHP(dsh.Span, dsh.TempXMax);
			}
			else
			{
				labelXStart.Text = CChartHelpers.GetXStartTimeString(ref m_OffsetTime, dsh.TempXMin);
				labelXScaling.Text = CChartHelpers.GetXTimeScalingString(dsh.TempXMin, dsh.TempXMax, m_dPerDivision);
				labelXStop.Text = CChartHelpers.GetXStopTimeString(ref m_OffsetTime, dsh.TempXMax);
			}
		}

		private string GetNoDatasetText()
		{
			// the live measurement's container tells why itself
			if (m_eDSMode != teDatasetMode.tDataSetDL)
				return LabelMsgsText;
			// Connecting is checked before connected, so a connection in progress shows its own
			// message; a connected 550 has no dataset yet, and any other device is not supported.
			if (CSharedObjects.CommManager.IsConnecting)
				return CDictionary.GetDictionaryEntry("labelMsgsConnecting");
			if (!CSharedObjects.CommManager.IsConnected)
				return CDictionary.GetDictionaryEntry("labelMsgsDisconnected");
			return CDictionary.GetDictionaryEntry(CSharedObjects.ConnectedDeviceIs550 ? "labelMsgsNoDataset" : "labelMsgsNoSupport");
		}

		#endregion

		#region Actions of the view options

		/// <summary>
		/// zooms to the given X range and Y range (Y in the unit displayed); refused (false) for
		/// an empty range or a Y minimum not above 0, as the Y axis may be logarithmic
		/// </summary>
		internal bool Zoom(float XMin, float XMax, float YMin, float YMax)
		{
			// Example: Zoom(0, 60, 0, 10) is refused because YMin is not above 0, and Zoom(10, 10,
			// 1, 5) because the X range is empty; in both cases the header is left unchanged.
			if (m_DatasetToDisplay == null || XMax <= XMin || YMax <= YMin || YMin <= 0.0f)
				return false;
			CDatasetHeader dsh = m_DatasetToDisplay.DatasetHeader;
			// While this is set, Redraw skips drawing, so any header event raised by these writes
			// cannot draw a half-written zoom; one DisplayDataset follows.
			m_fZooming = true;
			// X values are stored as given, while Y values are converted to the base unit.
			dsh.TempXMin = XMin;
			dsh.TempXMax = XMax;
			dsh.TempYMin = ToBaseUnit(dsh, YMin);
			dsh.TempYMax = ToBaseUnit(dsh, YMax);
			// Makes the "zoomed" label visible on the next draw.
			dsh.TempZoomed = true;
			m_fZooming = false;
			DisplayDataset();
			return true;
		}

		/// <summary>shows the whole dataset again (the live graph: the whole time scale)</summary>
		internal void Zoom100Percent()
		{
			if (m_DatasetToDisplay == null)
				return;
			m_fZooming = true;
			// The mode flag tells the helper whether to use the live graph's whole time scale or
			// the whole stored dataset.
			CValuesChartHelpers.AssignDatasetZoom100Percent(m_DatasetToDisplay, m_eDSMode == teDatasetMode.tDataSetLive);
			m_fZooming = false;
			DisplayDataset();
		}

		/// <summary>moves the marker to the highest peak shown</summary>
		internal void HighestPeak()
		{
			// A dataset must be displayed; for a type that cannot be drawn nothing happens.
			CDatasetHeader dsh = m_DatasetToDisplay.DatasetHeader;
			List<CSubDataset> subs = m_DatasetToDisplay.SubDatasets;
			switch (dsh.DatasetType)
			{
				case teNBM.HST: CChartHelpers.HandleHighestPeakHST(graphPaneGraph, (CDatasetHeaderHST)dsh, subs); break;
				case teNBM.TIM: CChartHelpers.HandleHighestPeakT1(graphPaneGraph, (CDatasetHeaderTIM)dsh, subs); break;
				case teNBM.CON: CChartHelpers.HandleHighestPeakC1(graphPaneGraph, (CDatasetHeaderCON)dsh, subs); break;
				case teNBM.LFT: CChartHelpers.HandleHighestPeakLFT(graphPaneGraph, (CDatasetHeaderLFT)dsh, subs); break;
				case teNBM.LFS: CChartHelpers.HandleHighestPeakLFS(graphPaneGraph, (CDatasetHeaderLFS)dsh, subs); break;
				case teNBM.LFP: CChartHelpers.HandleHighestPeakLFP(graphPaneGraph, (CDatasetHeaderLFST)dsh, subs); break;
				case teNBM.WPH: CChartHelpers.HandleHighestPeakWPH(graphPaneGraph, (CDatasetHeaderWPH)dsh, subs); break;
				case teNBM.DCT: CChartHelpers.HandleHighestPeakDCT(graphPaneGraph, (CDatasetHeaderDCT)dsh, subs); break;
			}
		}

		/// <summary>moves the marker to the next higher or lower peak of a spectrum or WPH</summary>
		internal void NextPeak(bool Higher)
		{
			CDatasetHeader dsh = m_DatasetToDisplay.DatasetHeader;
			List<CSubDataset> subs = m_DatasetToDisplay.SubDatasets;
			// Only LFS, LFP and WPH have next peaks; for any other type the call does nothing.
			switch (dsh.DatasetType)
			{
				case teNBM.LFS:
					if (Higher) CChartHelpers.HandleNextHighestPeakLFS(graphPaneGraph, (CDatasetHeaderLFS)dsh, subs);
					else CChartHelpers.HandleNextLowestPeakLFS(graphPaneGraph, (CDatasetHeaderLFS)dsh, subs);
					break;
				case teNBM.LFP:
					if (Higher) CChartHelpers.HandleNextHighestPeakLFP(graphPaneGraph, (CDatasetHeaderLFST)dsh, subs);
					else CChartHelpers.HandleNextLowestPeakLFP(graphPaneGraph, (CDatasetHeaderLFST)dsh, subs);
					break;
				case teNBM.WPH:
					if (Higher) CChartHelpers.HandleNextHighestPeakWPH(graphPaneGraph, (CDatasetHeaderWPH)dsh, subs);
					else CChartHelpers.HandleNextLowestPeakWPH(graphPaneGraph, (CDatasetHeaderWPH)dsh, subs);
					break;
			}
		}

		/// <summary>the line colors were changed: new pens, new graph</summary>
		internal void PenSettingsChanged()
		{
			CChartHelpers.PenGrid = null;
			CChartHelpers.InitPens();
			Redraw();
		}

		/// <summary>post-average time and other values without an event of their own</summary>
		internal void Redraw()
		{
			// The common redraw for handlers and view options: nothing is drawn while the view is
			// inactive or a zoom is being written.
			if (m_fActive && !m_fZooming)
				DisplayDataset();
		}

		#endregion

		#region Event handlers

		private void HandleTempUnitChanged(EventArgs e)
		{
			// The event carries the header's new value and is raised even while the view is
			// inactive; only the redraw depends on m_fActive.
			if (m_DatasetToDisplay != null && UnitChanged != null)
				UnitChanged(this, m_DatasetToDisplay.DatasetHeader.TempUnit);
			Redraw();
		}

		private void HandleTempResultsFormatChanged(EventArgs e)
		{
			if (m_DatasetToDisplay != null && NumberFormatChanged != null)
				NumberFormatChanged(this, m_DatasetToDisplay.DatasetHeader.TempResultsFormat);
			Redraw();
		}

		private void HandleTempGraphResultsDisplayChanged(EventArgs e)
		{
			if (m_DatasetToDisplay != null && ResultsDisplayChanged != null)
				ResultsDisplayChanged(this, m_DatasetToDisplay.DatasetHeader.TempGraphResultsDisplay);
			Redraw();
		}

		private void HandleTempMinMaxChanged(EventArgs e)
		{
			Redraw();
		}

		private void ViewOptions_LimitValueChanged(object sender, LimitValueChangedEventArgs e)
		{
			Redraw();
		}

		private void HandleFormatChanged(EventArgs e)
		{
			Redraw();
		}

		private void CommManager_ConnectionChanged(CCommunicationManager sender, EventArgs e)
		{
			// Only the datalogger view shows connection messages; live mode leaves them to its
			// container.
			if (m_eDSMode == teDatasetMode.tDataSetDL)
				Redraw();
		}

		private void graphPaneGraph_UserZoomed(GraphPane sender, UserZoomedEventArgs e)
		{
			// The return value is not used, so a rejected range leaves the graph as it was.
			Zoom(e.XMin, e.XMax, e.YMin, e.YMax);
		}

		private void graphPaneGraph_MarkerMoving(GraphPane sender, MarkerMovingEventArgs e)
		{
			// The helper for each type fills the time and up to three value strings; CON fills
			// only two, and only HST, TIM and WPH report GPS data, so for the others eGPSFlag
			// stays GPS_PARAM_INVALID and no GPS lines are added.
			if (m_DatasetToDisplay == null)
				return;
			CDatasetHeader dsh = m_DatasetToDisplay.DatasetHeader;
			string strTime = string.Empty, str1 = string.Empty, str2 = string.Empty, str3 = string.Empty;
			string strLat = string.Empty, strLong = string.Empty, strAlt = string.Empty;
			teNBM eGPSFlag = teNBM.GPS_PARAM_INVALID;
			switch (dsh.DatasetType)
			{
				case teNBM.HST:
					CChartHelpers.HandleMarkerMovingHST(sender, e, m_DatasetToDisplay, out strTime, out str1, out str2, out str3, out eGPSFlag, out strLat, out strLong, out strAlt);
					break;
				case teNBM.TIM:
					CChartHelpers.HandleMarkerMovingT1(sender, e, m_DatasetToDisplay, out strTime, out str1, out str2, out str3, out eGPSFlag, out strLat, out strLong, out strAlt);
					break;
				case teNBM.CON:
					CChartHelpers.HandleMarkerMovingC1(sender, e, m_DatasetToDisplay, out strTime, out str1, out str2);
					break;
				case teNBM.LFT:
					CChartHelpers.HandleMarkerMovingLFT(sender, e, m_DatasetToDisplay, out strTime, out str1, out str2, out str3);
					break;
				case teNBM.LFS:
					CChartHelpers.HandleMarkerMovingLFS(sender, e, m_DatasetToDisplay, out strTime, out str1, out str2, out str3);
					break;
				case teNBM.LFP:
					CChartHelpers.HandleMarkerMovingLFP(sender, e, m_DatasetToDisplay, out strTime, out str1, out str2, out str3);
					break;
				case teNBM.WPH:
					CChartHelpers.HandleMarkerMovingWPH(sender, e, m_DatasetToDisplay, out strTime, out str1, out str2, out str3, out eGPSFlag, out strLat, out strLong, out strAlt);
					break;
				case teNBM.DCT:
					CChartHelpers.HandleMarkerMovingDCT(sender, e, m_DatasetToDisplay, out strTime, out str1, out str2, out str3);
					break;
			}

			// as in the printed graph: histories and timer graphs name their traces
			bool fTraces = (dsh.DatasetType == teNBM.HST || dsh.DatasetType == teNBM.TIM);
			// Example for a history with post-average display: the marker caption and time, an
			// empty line, then "Post-Avg: ", "Avg: " and "Min: " lines for the strings that are
			// not empty.
			string strText = CDictionary.GetDictionaryEntry("labelDSGraphMarker") + " " + strTime + "\n";
			if (str1.Length > 0)
				strText += "\n" + (fTraces ? (dsh.TempGraphResultsDisplay == teNBM.DISPLAY_POST_AVG ? "Post-Avg: " : "Max: ") : string.Empty) + str1;
			if (str2.Length > 0)
				strText += "\n" + (fTraces ? "Avg: " : (dsh.DatasetType == teNBM.CON ? " " : string.Empty)) + str2;
			if (str3.Length > 0)
				strText += "\n" + (fTraces ? "Min: " : string.Empty) + str3;
			// The limit is shown in the unit displayed and the header's results format.
			if (HasLimitLine(dsh) && dsh.TempLimitVisible)
				strText += "\n\n" + CDictionary.GetDictionaryEntry("labelDSGraphLimit") + " " +
					CSharedObjects.TriadValueGraphToString(FromBaseUnit(dsh, dsh.TempLimitY), dsh.TempUnit, dsh.TempResultsFormat);
			// GPS lines are added only for the NORMAL, FROZEN and DIFF flags.
			if (eGPSFlag == teNBM.NORMAL || eGPSFlag == teNBM.FROZEN || eGPSFlag == teNBM.DIFF)
				strText += "\n\n" + strLat + "\n" + strLong + "\n" + strAlt;
			labelMarker.Text = strText;
		}

		#endregion

		#region Component Designer generated code

		protected override void Dispose(bool disposing)
		{
			if (disposing)
			{
				// the shared objects live on: a disposed view's graph must not be drawn again
				CSharedObjects.DateFormatChanged -= HandleFormatChanged;
				CSharedObjects.TimeFormatChanged -= HandleFormatChanged;
				CSharedObjects.GPSFormatChanged -= HandleFormatChanged;
				CSharedObjects.MainFormInitialCmdsFinished -= HandleFormatChanged;
				CSharedObjects.CommManager.Disconnected -= CommManager_ConnectionChanged;
				CSharedObjects.CommManager.Connecting -= CommManager_ConnectionChanged;
			}
			if (disposing && (components != null))
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}

		/// <summary>
		/// A transparent label with the given name and alignment; its bounds are left to OnLayout.
		/// </summary>
		private static Label NewAxisLabel(string Name, ContentAlignment Align)
		{
			Label label = new Label();
			label.Name = Name;
			label.TextAlign = Align;
			label.BackColor = Color.Transparent;
			return label;
		}

		/// <summary>
		/// No bounds are set here; OnLayout places every control each time the view is laid out.
		/// </summary>
		private void InitializeComponent()
		{
			this.graphPaneGraph = new Jalvanor.Graph.GraphPane();
			this.graphPaneYAxis = new Jalvanor.Graph.GraphPane();
			this.verticalLabelYAxis = new Jalvanor.NBM_TS.VerticalLabel();
			this.labelCaption = NewAxisLabel("labelCaption", ContentAlignment.BottomLeft);
			this.labelDSZoomed = NewAxisLabel("labelDSZoomed", ContentAlignment.BottomRight);
			this.labelMarker = NewAxisLabel("labelMarker", ContentAlignment.TopLeft);
			this.labelXStart = NewAxisLabel("labelXStart", ContentAlignment.TopLeft);
			this.labelXScaling = NewAxisLabel("labelXScaling", ContentAlignment.TopCenter);
			this.labelXStop = NewAxisLabel("labelXStop", ContentAlignment.TopRight);
			this.SuspendLayout();
			// 
			// graphPaneGraph
			// 
			this.graphPaneGraph.BorderBottom = true;
			this.graphPaneGraph.BorderLeft = true;
			this.graphPaneGraph.BorderRight = true;
			this.graphPaneGraph.LinearGradientBackground = true;
			this.graphPaneGraph.Marker01UserMovable = true;
			this.graphPaneGraph.Marker01Visible = true;
			this.graphPaneGraph.MouseZoomEnabled = true;
			this.graphPaneGraph.Name = "graphPaneGraph";
			this.graphPaneGraph.MarkerMoving += new Jalvanor.Graph.MarkerMovingDelegate(this.graphPaneGraph_MarkerMoving);
			this.graphPaneGraph.UserZoomed += new Jalvanor.Graph.UserZoomedDelegate(this.graphPaneGraph_UserZoomed);
			// 
			// graphPaneYAxis: a text line above and below the graph for the end labels
			// 
			this.graphPaneYAxis.BackColor = System.Drawing.Color.White;
			this.graphPaneYAxis.Marker01Visible = false;
			this.graphPaneYAxis.MouseZoomEnabled = false;
			this.graphPaneYAxis.Name = "graphPaneYAxis";
			this.graphPaneYAxis.Padding = new System.Windows.Forms.Padding(0, 14, 0, 14);
			// 
			// verticalLabelYAxis
			// 
			this.verticalLabelYAxis.Name = "verticalLabelYAxis";
			this.verticalLabelYAxis.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
			// 
			// labelDSZoomed
			// 
			this.labelDSZoomed.ForeColor = System.Drawing.Color.Red;
			// 
			// TaskViewChartDL
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
			this.Controls.Add(this.graphPaneGraph);
			this.Controls.Add(this.graphPaneYAxis);
			this.Controls.Add(this.verticalLabelYAxis);
			this.Controls.Add(this.labelCaption);
			this.Controls.Add(this.labelDSZoomed);
			this.Controls.Add(this.labelMarker);
			this.Controls.Add(this.labelXStart);
			this.Controls.Add(this.labelXScaling);
			this.Controls.Add(this.labelXStop);
			this.Name = "TaskViewChartDL";
			this.Size = new System.Drawing.Size(790, 510);
			this.ResumeLayout(false);
		}

		#endregion
	}
}
