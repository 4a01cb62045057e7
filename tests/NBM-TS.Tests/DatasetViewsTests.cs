/*
 * These tests run the Python datalogger script under stubs/nbm-device to get datasets 1 to 4. Each
 * reply is parsed through a CGetDLDataCmd response, and its zoom and temporary values are reset
 * before it is handed to the dataset views. The views are docked into one form per test instance
 * and pumped once so their layout is real. The assertions then read what the views produced:
 * graphical object indices on the GraphPane, label texts, grid cells, and the Temp* values on the
 * dataset header. Option comboboxes and mouse drags are driven through small helpers, one of which
 * uses reflection to reach GraphPane's non-public mouse handlers.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Drawing;
using System.IO;
using System.Reflection;
using System.Windows.Forms;
using Xunit;
using Jalvanor.Constants.NBM;
using Jalvanor.Datasets.NBM;
using Jalvanor.DeviceCommunication.NBM;
using Jalvanor.Graph;
using Jalvanor.NBM_TS;
using Jalvanor.Standard.NBM;

namespace NBM_TS.Tests
{
	/// <summary>
	/// The dataset views (graph, general, view options, measurement parameters) fed with the
	/// datasets the meter stand-in's datalogger gives (1 XYZ, 2 HST, 3 TIM, 4 SPA), parsed by the
	/// program's DL_DATA? reply and prepared as the datalogger container prepares them.
	/// </summary>
	public class DatasetViewsTests : IDisposable
	{
		/// <summary>
		/// xUnit builds a new instance for each test and calls Dispose afterwards, so each test
		/// gets a fresh form and the views of one test do not stay for the next.
		/// </summary>
		private Form m_Form = new Form();

		public DatasetViewsTests()
		{
			// CDictionary is static and shared by every test in the process, so it is built only
			// the first time; the views read their texts from it, and so do the GetDictionaryEntry
			// assertions.
			if (CDictionary.DefaultDictionary == null)
			{
				CDictionary.CreateDefaultDictionary();
				CDictionary.VariableDictionary = new Dictionary<string, string>();
			}
			// A fixed size gives the docked views room to lay out; the mouse zoom test places its
			// drag points as fractions of the graph's size.
			m_Form.Size = new Size(1000, 700);
		}

		public void Dispose()
		{
			m_Form.Dispose();
		}

		/// <summary>dataset n of the stand-in's datalogger</summary>
		private static CDataset StandInDataset(int n)
		{
			string strRoot = AppDomain.CurrentDomain.BaseDirectory;
			while (!File.Exists(Path.Combine(strRoot, "stubs/nbm-device/datalogger.py")))
				strRoot = Path.GetDirectoryName(strRoot.TrimEnd('/'));
			// The inline script puts the stub folder (argv[1]) on sys.path, builds an object whose
			// state is the default state for '550', and prints datalogger.dl_data for dataset n
			// (argv[2]).
			ProcessStartInfo psi = new ProcessStartInfo("python3", "-c \"import sys; sys.path.insert(0, sys.argv[1]); import devstate, datalogger\n" +
				"class D: pass\nd = D(); d.state = devstate.default_state('550'); print(datalogger.dl_data(d, sys.argv[2]))\" \"" +
				Path.Combine(strRoot, "stubs/nbm-device") + "\" " + n);
			// Redirecting standard output requires UseShellExecute to be false.
			psi.UseShellExecute = false;
			psi.RedirectStandardOutput = true;
			Process p = Process.Start(psi);
			// The whole output is read before WaitForExit, so a full pipe cannot block the child;
			// Trim drops the newline that print adds.
			string strReply = p.StandardOutput.ReadToEnd().Trim();
			p.WaitForExit();

			// The reply is parsed the way the program parses a DL_DATA? reply: the command with
			// Index n creates the matching response, and setting RespString parses it.
			CGetDLDataCmd Cmd = new CGetDLDataCmd();
			Cmd.Index = n;
			CDLDatasetResp Resp = (CDLDatasetResp)Cmd.GetNewResponse();
			Resp.RespString = strReply;
			// A reply that fails to parse stops the test here rather than at a later null dataset.
			Assert.True(Resp.SuccessfullyParsed);
			// Without these two calls the header's axis ranges and Temp* values are unset; the
			// zoom test compares against the 100 % ranges set here.
			CValuesChartHelpers.AssignDatasetZoom100Percent(Resp.Dataset);
			CValuesChartHelpers.ResetTempValues(Resp.Dataset.DatasetHeader);
			return Resp.Dataset;
		}

		/// <summary>
		/// DoEvents handles the pending layout and paint messages, so control sizes and drawn
		/// objects exist before a test reads them.
		/// </summary>
		private T Show<T>(T View) where T : Control
		{
			View.Dock = DockStyle.Fill;
			m_Form.Controls.Add(View);
			m_Form.Show();
			Application.DoEvents();
			return View;
		}

		/// <summary>
		/// The search is recursive and takes the first match; when no control has the name, the
		/// index throws and the test fails.
		/// </summary>
		private static T Find<T>(Control Parent, string Name) where T : Control
		{
			return (T)Parent.Controls.Find(Name, true)[0];
		}

		/// <summary>picks an entry of a Combobox as the user does in its drop-down list</summary>
		private static void Pick(Control Parent, string Name, int Index)
		{
			foreach (Control c in Find<Combobox>(Parent, Name).Controls)
				if (c is ComboBox)
					((ComboBox)c).SelectedIndex = Index;
		}

		private static void Mouse(GraphPane Pane, string Method, int x, int y)
		{
			// GetMethod returns null if no non-public instance method has this name, and Invoke
			// then throws; the event is a single left click at (x, y).
			typeof(GraphPane).GetMethod(Method, BindingFlags.Instance | BindingFlags.NonPublic)
				.Invoke(Pane, new object[] { new MouseEventArgs(MouseButtons.Left, 1, x, y, 0) });
		}

		[Fact]
		public void GraphDrawsHistoryAndTimerAndTellsWhyNotXYZOrSpatial()
		{
			TaskViewChartDL View = Show(new TaskViewChartDL());
			View.BecomeActive();
			GraphPane Graph = Find<GraphPane>(View, "graphPaneGraph");
			for (int n = 1; n <= 4; n++)
			{
				CDataset ds = StandInDataset(n);
				View.DatasetToDisplayChanged(ds);
				// Only datasets 2 (HST) and 3 (TIM) are drawn; for 1 and 4 the message label must
				// be visible instead.
				bool fGraph = (n == 2 || n == 3);
				Assert.Equal(!fGraph, View.LabelMsgsVisible);
				if (fGraph)
				{
					// The dataset type is the assertion message, so a failure names the dataset.
					Assert.True(Graph.LastIndexOfGraphicalObject(typeof(CGraphicalObjectStep)) > 0, ds.DatasetHeader.DatasetType.ToString());
					// the marker shows the values of the sub dataset under it
					Assert.Contains("Max: ", Find<Label>(View, "labelMarker").Text);
				}
				else
					Assert.Equal(CDictionary.GetDictionaryEntry("labelMsgsNoGraphic"), View.LabelMsgsText);
			}
		}

		[Fact]
		public void LiveHistoryGrowsWithEachSubDataset()
		{
			TaskViewChartMeas View = Show(new TaskViewChartMeas("History"));
			View.BecomeActive();
			GraphPane Graph = Find<GraphPane>(View, "graphPaneGraph");
			CDataset Source = StandInDataset(2);
			// The copied header gives the live dataset the history settings of dataset 2 while it
			// starts with no sub datasets.
			CDatasetHeaderHST Header = new CDatasetHeaderHST();
			CDatasetHeaderHST.CopyDatasetHeader((CDatasetHeaderHST)Source.DatasetHeader, Header);
			CDataset Live = new CDataset(Header);
			View.DatasetToDisplayChangedLive(Live);
			Live.AddSubDataset(Source.SubDatasets[0]);
			View.UpdateGraphHST(Header, Live.SubDatasets);
			// The index after one sub dataset is the baseline; the assertion below expects one
			// more sub dataset to move the last step object's index by three.
			int nObjects = Graph.LastIndexOfGraphicalObject(typeof(CGraphicalObjectStep));
			Live.AddSubDataset(Source.SubDatasets[1]);
			View.UpdateGraphHST(Header, Live.SubDatasets);
			Assert.Equal(nObjects + 3, Graph.LastIndexOfGraphicalObject(typeof(CGraphicalObjectStep)));
		}

		[Fact]
		public void GeneralViewListsTheDatasetsParameters()
		{
			TaskViewGeneralDL View = Show(new TaskViewGeneralDL());
			DataGridView Grid = Find<DataGridView>(View, "dataGridViewParams");
			// Looks up a parameter name in column 0 and returns column 1; it returns null when no
			// row has the name, so the assertion shows null.
			Func<string, string> Value = delegate (string Name)
			{
				foreach (DataGridViewRow Row in Grid.Rows)
					if ((string)Row.Cells[0].Value == Name)
						return (string)Row.Cells[1].Value;
				return null;
			};

			View.DatasetToDisplayChanged(StandInDataset(2));
			Assert.Equal("120", Value("Number of Sub Indices"));
			Assert.Equal("6 min", Value("History Time Scale"));
			Assert.Equal("ACT", Value("Result Type"));

			View.DatasetToDisplayChanged(StandInDataset(3));
			Assert.Equal("60 sec", Value("Timer Interval"));
			Assert.Equal("00:30:00", Value("Timer Duration"));
		}

		[Fact]
		public void LiveGeneralViewHidesTheDatasetRows()
		{
			TaskViewGeneralMeas View = Show(new TaskViewGeneralMeas());
			CDatasetHeaderNOR Header = new CDatasetHeaderNOR();
			Header.DeviceProductName = "Jalvanor 550";
			Header.AutoZeroInterval = string.Empty;
			View.DatasetToDisplayChanged(new CDataset(Header));
			// The rows hidden are those listed in the view's own public m_anRowIndices.
			View.HideRows(View.m_anRowIndices);
			DataGridView Grid = Find<DataGridView>(View, "dataGridViewParams");
			Assert.False(Grid.Rows[2].Visible);		// storing date
			// Row 8 stays visible and shows the product name set on the header above.
			Assert.True(Grid.Rows[8].Visible);
			Assert.Equal("Jalvanor 550", Grid.Rows[8].Cells[1].Value);
		}

		[Fact]
		public void GraphViewOptionsSetTheHeadersTempValues()
		{
			TaskViewChartDL View = Show(new TaskViewChartDL());
			UserControl Options = View.DockWindowViewOptionsContent;
			// The options content is a separate control from the view, so it is added to the shown
			// form for its comboboxes to work in a window.
			m_Form.Controls.Add(Options);
			View.BecomeActive();
			CDataset ds = StandInDataset(2);
			View.DatasetToDisplayChanged(ds);
			// The start value differs from every unit picked, so the assertion proves that
			// UnitChanged fired.
			teNBM eUnit = teNBM.NO_ENUM_VALUE;
			View.UnitChanged += delegate (object sender, teNBM Value) { eUnit = Value; };

			// For this HST dataset, entry 3 of the unit list is W/m²; both the header and
			// UnitChanged subscribers must get it.
			Pick(Options, "comboboxUnit", 3);
			Assert.Equal(teNBM.W_m2, ds.DatasetHeader.TempUnit);
			Assert.Equal(teNBM.W_m2, eUnit);
			Pick(Options, "comboboxResultsDisplay", 1);
			Assert.Equal(teNBM.DSP_ONLY_AVG_MAX, ds.DatasetHeader.TempGraphResultsDisplay);
			Pick(Options, "comboboxNumberFormat", 0);
			Assert.Equal(teNBM.FormatFixed, ds.DatasetHeader.TempResultsFormat);
		}

		[Fact]
		public void MouseZoomAndHundredPercent()
		{
			TaskViewChartDL View = Show(new TaskViewChartDL());
			View.BecomeActive();
			CDataset ds = StandInDataset(2);
			View.DatasetToDisplayChanged(ds);
			CDatasetHeader dsh = ds.DatasetHeader;
			// The full range is kept so it can be compared after the 100 % button.
			float rFullXMin = dsh.TempXMin;
			Assert.True(rFullXMin < -200.0f);		// the whole history: 120 intervals of 1.8 s

			GraphPane Graph = Find<GraphPane>(View, "graphPaneGraph");
			// The drag covers the upper-left part of the plot, so the zoomed X range must lie
			// inside the older part of the history (XMax below -100).
			Mouse(Graph, "OnMouseDown", Graph.Width / 10, Graph.Height / 10);
			Mouse(Graph, "OnMouseMove", Graph.Width / 3, Graph.Height / 2);
			Mouse(Graph, "OnMouseUp", Graph.Width / 3, Graph.Height / 2);
			Assert.True(dsh.TempZoomed);
			Assert.True(dsh.TempXMin > rFullXMin && dsh.TempXMax < -100.0f);
			Assert.True(dsh.TempYMin > 0.2f && dsh.TempYMax < 320.0f);

			// The 100 % button restores the ranges that AssignDatasetZoom100Percent set: XMax 0
			// and YMin 0.2.
			Find<DevComponents.DotNetBar.ButtonX>(View.DockWindowViewOptionsContent, "button100Percent").PerformClick();
			Assert.False(dsh.TempZoomed);
			Assert.Equal(rFullXMin, dsh.TempXMin);
			Assert.Equal(0.0f, dsh.TempXMax);
			Assert.Equal(0.2f, dsh.TempYMin);
		}

		[Fact]
		public void LimitLineFromPresetOrStandard()
		{
			CStandard Standard = new CStandard();
			Standard.StandardName = "Test";
			Standard.AddEFieldSegment(new CStandardSegment { Frequency = 1e6, Value = 87.0f, Steepness = 0.0f });
			Standard.AddEFieldSegment(new CStandardSegment { Frequency = 400e6, Value = 28.0f, Steepness = 0.0f });
			Standard.AddEFieldSegment(new CStandardSegment { Frequency = 2e9, Value = 0.000626f, Steepness = 0.5f });
			// The view looks standards up in this shared static array when the limit comes from a
			// standard.
			CSharedObjects.SafetyStandards = new CStandard[] { Standard };

			TaskViewChartDL View = Show(new TaskViewChartDL());
			UserControl Options = View.DockWindowViewOptionsContent;
			View.BecomeActive();
			CDataset ds = StandInDataset(3);
			View.DatasetToDisplayChanged(ds);
			GraphPane Graph = Find<GraphPane>(View, "graphPaneGraph");
			// The limit line is drawn as one more Y grid line object, so this count is the
			// baseline for the assertions below.
			int nGridLines = Graph.LastIndexOfGraphicalObject(typeof(CGraphicalObjectYGridLine));

			Pick(Options, "comboboxLimitValueIndication", 2);		// preset
			Assert.True(ds.DatasetHeader.TempLimitVisible);
			Assert.Equal(nGridLines + 1, Graph.LastIndexOfGraphicalObject(typeof(CGraphicalObjectYGridLine)));

			Pick(Options, "comboboxLimitValueIndication", 1);		// standard at the dataset's 900 MHz
			// 900 MHz lies between the 400 MHz and 2 GHz segments; with steepness 0, the 28 of the
			// 400 MHz segment is the expected limit.
			Assert.Equal(28.0f, ds.DatasetHeader.TempLimitY);

			Pick(Options, "comboboxLimitValueIndication", 0);
			Assert.False(ds.DatasetHeader.TempLimitVisible);
			Assert.Equal(nGridLines, Graph.LastIndexOfGraphicalObject(typeof(CGraphicalObjectYGridLine)));
		}

		[Fact]
		public void ValuesViewOptionsSetTheUnit()
		{
			TaskViewValuesDL View = Show(new TaskViewValuesDL());
			View.BecomeActive();
			CDataset ds = StandInDataset(2);
			View.DatasetToDisplayChanged(ds);
			// For this dataset, entry 1 of the unit list is A/m.
			Pick(View.DockWindowViewOptionsContent, "comboboxUnit", 1);
			Assert.Equal(teNBM.A_m, ds.DatasetHeader.TempUnit);
		}

		[Fact]
		public void ValuesViewShowsAValueAboveTheLimitRedInTheValueColumn()
		{
			TaskViewValuesDL View = Show(new TaskViewValuesDL());
			View.BecomeActive();
			DataGridView Grid = Find<DataGridView>(View, "dataGridView1");

			// spatial dataset of one position, its value above the probe's maximum
			CDataset Spatial = StandInDataset(4);
			// Only the first sub dataset is kept, so the grid has a single row 0; its Rss is twice
			// ProbeEmaxA so that it lies above the limit.
			Spatial.SubDatasets.RemoveRange(1, Spatial.SubDatasets.Count - 1);
			((CSubDatasetS1)Spatial.SubDatasets[0]).Rss = Spatial.DatasetHeader.ProbeEmaxA * 2;
			View.DatasetToDisplayChanged(Spatial);
			// Column 2 is the value column; only that column turns red, and column 0 keeps its
			// colour.
			Assert.Equal(Color.Red, Grid[2, 0].Style.ForeColor);
			Assert.NotEqual(Color.Red, Grid[0, 0].Style.ForeColor);

			// spectrum: 150 kV/m is above the 100 kV/m the values are checked against
			CDatasetHeaderLFS Header = new CDatasetHeaderLFS { DatasetFineType = teNBM.LFS, Unit = teNBM.kVolt_Pr_Meter, FirstDisplayUnit = teNBM.kVolt_Pr_Meter,
				ResultType = teNBM.Measured_rms, FrequResolution = 1.0, FirstValidBinOfSpectrum = 1 };
			CDataset Spectrum = new CDataset(Header);
			Spectrum.AddSubDataset(new CSubDatasetLFS { Spectrum = 50f });
			Spectrum.AddSubDataset(new CSubDatasetLFS { Spectrum = 150f });
			// The same preparation as StandInDataset, so the built spectrum is shown as a parsed
			// one would be.
			CValuesChartHelpers.AssignDatasetZoom100Percent(Spectrum);
			CValuesChartHelpers.ResetTempValues(Header);
			View.DatasetToDisplayChanged(Spectrum);
			// One row per sub dataset: 50 in row 0 stays uncoloured, 150 in row 1 is red.
			Assert.Equal(2, Grid.Rows.Count);
			Assert.NotEqual(Color.Red, Grid[2, 0].Style.ForeColor);
			Assert.Equal(Color.Red, Grid[2, 1].Style.ForeColor);
		}

		[Fact]
		public void TimerDurationIsCorrectedToAMultipleOfTheInterval()
		{
			MeasParams Params = Show(new MeasParams());
			int nChanges = 0;
			Params.TimerMeasParamsChanged += delegate { nChanges++; };
			// The duration is set before the picks; each interval pick checks it against the new
			// interval.
			CApplicationSettings.LiveMeasTimerDuration = 600;

			// 600 s is 20 × 30 s, so the duration stays as it is.
			Pick(Params, "comboboxInterval", 5);		// 30 s: 600 s fit
			Assert.Equal(30, Params.Interval);
			Assert.Equal(600, Params.DurationInSec);

			// 900 s: the duration becomes one interval; the warning box is closed as a user would
			Timer CloseBox = new Timer();
			CloseBox.Interval = 200;
			CloseBox.Tick += delegate
			{
				foreach (Form f in Application.OpenForms)
					if (f is OKBox)
						f.Close();
			};
			CloseBox.Start();
			// With a 900 s interval, 600 s is less than one interval, so the duration becomes 900
			// s. The warning OKBox is modal and blocks Pick; the WinForms timer ticks inside its
			// message loop and closes it.
			Pick(Params, "comboboxInterval", 10);
			CloseBox.Stop();
			Assert.Equal(900, Params.DurationInSec);
			Assert.Equal(TimeSpan.FromMinutes(15), Params.GetDurationInTimeSpan);
			// Each of the two picks raised TimerMeasParamsChanged once.
			Assert.Equal(2, nChanges);
		}
	}
}
