using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using Jalvanor.Constants.NBM;
using Jalvanor.Datasets.NBM;
using Jalvanor.Graph;

namespace Jalvanor.NBM_TS
{
	/// <summary>
	/// Has no instance state: every helper is static and reads or writes only its arguments and the
	/// shared pens and font below, so any change to a pen shows on every chart that uses it.
	/// </summary>
	public static class CChartHelpers
	{
		/// <summary>
		/// Never assigned here; SetGraphYRange gives whatever it holds to each Y tick label, so it
		/// must hold a usable font before the axes are built.
		/// </summary>
		public static Font FontAxis;
		/// <summary>
		/// Dotted black pen shared by every X and Y grid line. It also acts as the marker that
		/// InitPens has already run.
		/// </summary>
		public static Pen PenGrid;
		/// <summary>
		/// Pen for the first trace: the maximum step in HST and timer charts, the only trace in
		/// LFT, DCT, WPH and spectrum charts, the post-average trace, and the line and diamonds of
		/// conditional "all values" data.
		/// </summary>
		public static Pen PenTrace1;
		/// <summary>
		/// Pen for the average step trace of HST and timer charts.
		/// </summary>
		public static Pen PenTrace2;
		/// <summary>
		/// Pen for the minimum step trace of HST and timer charts.
		/// </summary>
		public static Pen PenTrace3;
		/// <summary>
		/// Pen for the rectangles FillGraphPaneThresholdsCondIn adds around the conditional
		/// thresholds.
		/// </summary>
		public static Pen PenCondIn;
		/// <summary>
		/// Pen for the rectangles FillGraphPaneThresholdsCondOut adds.
		/// </summary>
		public static Pen PenCondOut;
		/// <summary>
		/// Black pen for the diamonds drawn in conditional first/last mode.
		/// </summary>
		private static Pen PenCondPoints;

		/// <summary>
		/// Creates the shared pens once. The colours are read from CApplicationSettings only on the
		/// first call, because later calls stop at the PenGrid check, so a colour changed
		/// afterwards is not picked up by these pens.
		/// </summary>
		public static void InitPens()
		{
			if (PenGrid != null)
				return;

			PenGrid = new Pen(Color.Black);
			PenGrid.DashStyle = System.Drawing.Drawing2D.DashStyle.Dot;

			PenTrace1 = new Pen(CApplicationSettings.LineColorTrace1);
			PenTrace2 = new Pen(CApplicationSettings.LineColorTrace2);
			PenTrace3 = new Pen(CApplicationSettings.LineColorTrace3);
			
			PenCondIn = new Pen(CApplicationSettings.ColorCondIn);
			PenCondOut = new Pen(CApplicationSettings.ColorCondOut);
			
			PenCondPoints = new Pen(Color.Black);

		}
		
		/// <summary>
		/// Fills the "labelDSGraphScaling" template: $01$ gets seconds per division, and $02$, $03$
		/// and $04$ get the visible span as hours, minutes and seconds. Example: XMin 0, XMax
		/// 3725.4 and 10 s per division round to 3725 s, which gives "10", "01", "02" and "05".
		/// </summary>
		public static string GetXTimeScalingString(float XMin, float XMax, double SecondsPerDivision)
		{
			String s;
			// The span is rounded to whole seconds away from zero, so 59.5 s becomes 60 s and
			// shows as 00:01:00 rather than 00:00:59.
			TimeSpan ts = TimeSpan.FromSeconds(Math.Round(XMax - XMin, 0, MidpointRounding.AwayFromZero));
			// Whole days are folded into the hour count so long spans do not wrap: 90000 s is 1
			// day plus 1 hour, which shows as hour "25".
			int iHours = ts.Days * 24 + ts.Hours;

			String scaling = CDictionary.GetDictionaryEntry("labelDSGraphScaling");
			// The "0" format drops the fractional part of the division size, so a fractional
			// seconds-per-division value shows rounded to a whole number.
			s = SecondsPerDivision.ToString("0");
			String sResult = scaling.Replace("$01$", s);
			s = iHours.ToString("00");
			sResult = sResult.Replace("$02$", s);
			s = ts.Minutes.ToString("00");
			sResult = sResult.Replace("$03$", s);
			s = ts.Seconds.ToString("00");
			sResult = sResult.Replace("$04$", s);

			return sResult;
		}
		
		/// <summary>
		/// Fills the "labelDSFreqGraphScaling" template with the division size ($01$) and its unit
		/// ($02$). Sizes strictly above 1000 Hz are shown in kHz: 5000 gives "5" and "kHz", while
		/// exactly 1000 stays "1000" and "Hz".
		/// </summary>
		public static string GetXFreqScalingString(float XMin, float XMax, double HzPerDivision)
		{
			String s;
			String sUnit;

			String scaling = CDictionary.GetDictionaryEntry("labelDSFreqGraphScaling");
			String sResult;
			if (HzPerDivision > 1000)
			{
				HzPerDivision *= 0.001;
				sUnit = "kHz";
			}
			else
			{
				sUnit = "Hz";
			}
				
			s = HzPerDivision.ToString("0");
			sResult = scaling.Replace("$01$", s);
			sResult = sResult.Replace("$02$", sUnit);
			return sResult;
		}
		
		/// <summary>
		/// Formats only the time of day of the left edge, Offset plus XMin seconds, using the
		/// application time format and the shared culture info.
		/// </summary>
		public static string GetXStartTimeString(ref DateTime Offset, float XMin)
		{
			return CalcStartTime(ref Offset, XMin).ToString(CApplicationSettings.TimeFormat, CSharedObjects.DateTimeFormatInfo);
		}

		/// <summary>
		/// Like the start string, but the stop value gets the date on a second line, after a
		/// newline.
		/// </summary>
		public static string GetXStopTimeString(ref DateTime Offset, float XMax)
		{
			DateTime time = CalcStopTime(ref Offset,  XMax);
			return time.ToString(CApplicationSettings.TimeFormat, CSharedObjects.DateTimeFormatInfo) + "\n" + time.ToString(CApplicationSettings.DateFormat, CSharedObjects.DateTimeFormatInfo);
		}

		/// <summary>
		/// Builds the timer-chart caption. The interval goes into $01$. In post-average display a
		/// second dictionary line is appended and its own $01$ and $02$ get the averaging time as
		/// minutes and seconds: 125 s gives "02" and "05".
		/// </summary>
		public static string GetGraphCaptionTIM(CDatasetHeaderTIM dshTIM)
		{
			String sCaption = CDictionary.GetDictionaryEntry("labelDSGraphTimer1");
			sCaption = sCaption.Replace("$01$", dshTIM.TimerInterval.ToString());
			if (dshTIM.TempGraphResultsDisplay == teNBM.DISPLAY_POST_AVG)
			{
				int iMin = dshTIM.TempPostAvgTime / 60;
				int iSec = dshTIM.TempPostAvgTime - iMin * 60;
				
				// Trailing whitespace of the first line is trimmed so the appended post-average
				// line follows the newline directly. Because the first $01$ is already replaced,
				// the second round of replaces can only hit the placeholders of the appended line.
				sCaption = sCaption.Trim();
				sCaption += "\n" + CDictionary.GetDictionaryEntry("labelDSPostAvg");
				sCaption = sCaption.Replace("$01$", iMin.ToString("00"));
				sCaption = sCaption.Replace("$02$", iSec.ToString("00"));
			}
			return sCaption;
		}

		
		/// <summary>
		/// Same scheme as the timer caption, but the history interval is formatted with "0.#" and
		/// the shared number format, so 0.5 gives "0.5" and 2 gives "2".
		/// </summary>
		public static string GetGraphCaptionHST(CDatasetHeaderHST dshHST)
		{
			string sCaption = CDictionary.GetDictionaryEntry("labelDSGraphHistory1");
			sCaption = sCaption.Replace("$01$", dshHST.Interval.ToString("0.#", CSharedObjects.NumberFormatInfo));
			if (dshHST.TempGraphResultsDisplay == teNBM.DISPLAY_POST_AVG)
			{
				int iMin = dshHST.TempPostAvgTime / 60;
				int iSec = dshHST.TempPostAvgTime - iMin * 60;
				
				sCaption = sCaption.Trim();
				sCaption += "\n" + CDictionary.GetDictionaryEntry("labelDSPostAvg");
				sCaption = sCaption.Replace("$01$", iMin.ToString("00"));
				sCaption = sCaption.Replace("$02$", iSec.ToString("00"));
			}
			return sCaption;
		}

		/// <summary>
		/// Builds the conditional caption. A shaped probe shows thresholds as percentages;
		/// otherwise each threshold is converted from the dataset unit to the display unit and
		/// formatted by TriadValueToString. Gated conditions fill both placeholders of
		/// "labelDSGraphCond1_1" with upper ($01$) and lower ($02$); any other store condition
		/// appends the upper threshold to "labelDSGraphCond1".
		/// </summary>
		public static String GetGraphCaptionCON(CDatasetHeaderCON dshCON)
		{
			String sValue, sCaption;
			double dValue;
			if (dshCON.IsShapedProbe)
			{
				sValue = CSharedObjects.PercentValueToString(dshCON.UpperThreshold);
			}
			else
			{
				dValue = CSharedObjects.UnitConversion(dshCON.UpperThreshold, dshCON.Unit, dshCON.TempUnit);
				sValue = CSharedObjects.TriadValueToString(dValue, dshCON.TempUnit, dshCON.TempResultsFormat, teNBM.TRIAD_FORMAT_TERA);
			}
			// Only the gated case needs the lower threshold, so it is converted inside this branch
			// after the upper one has been placed.
			if (dshCON.StoreCondition == teNBM.GATED_CONDITIONAL_THRESHOLDS)
			{
				sCaption = CDictionary.GetDictionaryEntry("labelDSGraphCond1_1");
				sCaption = sCaption.Replace("$01$", sValue);
				if (dshCON.IsShapedProbe)
				{
					sValue = CSharedObjects.PercentValueToString(dshCON.LowerThreshold);
				}
				else
				{
					dValue = CSharedObjects.UnitConversion(dshCON.LowerThreshold, dshCON.Unit, dshCON.TempUnit);
					sValue = CSharedObjects.TriadValueToString(dValue, dshCON.TempUnit, dshCON.TempResultsFormat, teNBM.TRIAD_FORMAT_TERA);
				}
				sCaption = sCaption.Replace("$02$", sValue);
			}
			else
			{
				sCaption = CDictionary.GetDictionaryEntry("labelDSGraphCond1");
				sCaption += sValue;
			}
			return sCaption;
		}

		/// <summary>
		/// Builds the LFT caption from the timer interval ($01$) and the EHP span text ($02$), then
		/// appends the post-average line for either the RMS or the mean averaging time, each split
		/// into minutes and seconds.
		/// </summary>
		public static String GetGraphCaptionLFT(CDatasetHeaderLFT dshLFT)
		{
			String sCaption = CDictionary.GetDictionaryEntry("labelDSGraphLFT");
			sCaption = sCaption.Replace("$01$", dshLFT.TimerInterval.ToString());
			sCaption = sCaption.Replace("$02$", CSharedObjects.EHPSpanToString(dshLFT.Span));
			if (dshLFT.TempGraphResultsDisplay == teNBM.DSP_LFT_POSTAVG_RMS)
			{
				int iMin = dshLFT.TempPostAvgRmsTime / 60;
				int iSec = dshLFT.TempPostAvgRmsTime - iMin * 60;
				
				sCaption = sCaption.Trim();
				sCaption += "\n" + CDictionary.GetDictionaryEntry("labelDSPostAvg");
				sCaption = sCaption.Replace("$01$", iMin.ToString("00"));
				sCaption = sCaption.Replace("$02$", iSec.ToString("00"));
			}
			// A separate if rather than else-if, but a display value can equal only one of the two
			// modes, so at most one post-average line is appended.
			if (dshLFT.TempGraphResultsDisplay == teNBM.DSP_LFT_POSTAVG_MEAN)
			{
				int iMin = dshLFT.TempPostAvgMeanTime / 60;
				int iSec = dshLFT.TempPostAvgMeanTime - iMin * 60;
				
				sCaption = sCaption.Trim();
				sCaption += "\n" + CDictionary.GetDictionaryEntry("labelDSPostAvg");
				sCaption = sCaption.Replace("$01$", iMin.ToString("00"));
				sCaption = sCaption.Replace("$02$", iSec.ToString("00"));
			}
			return sCaption;
		}

		/// <summary>
		/// Builds a multi-line LFS caption that starts with a newline, then the span line. The
		/// averaged-sample count is appended only when the result type is the average.
		/// </summary>
		public static String GetGraphCaptionLFS(CDatasetHeaderLFS dshLFS)
		{
			int iAvgSamples = dshLFS.AvgSamples;
			String sCaption = "\n" + CDictionary.GetDictionaryEntry("label1DSValuesLFS");
			sCaption += "\n" + CDictionary.GetDictionaryEntry("ColumnDSValuesSpan") + " " + CSharedObjects.EHPSpanToString(dshLFS.Span);
			if (dshLFS.ResultType == teNBM.RSLT_TYPE_AVERAGE)
			{
				sCaption += ", " + CDictionary.GetDictionaryEntry("label2DSValuesAvg");
				sCaption += " " + iAvgSamples.ToString();
			}
			return sCaption;
		}

		/// <summary>
		/// Same layout as the LFS caption, with the measurement standard's name added in quotes
		/// after the first label.
		/// </summary>
		public static String GetGraphCaptionLFP(CDatasetHeaderLFST dshLFP)
		{
			int iAvgSamples = dshLFP.AvgSamples;
			String sCaption = "\n" + CDictionary.GetDictionaryEntry("label1DSValuesLFST");
			sCaption += " \"" + dshLFP.StandardName + "\"";
			sCaption += "\n" + CDictionary.GetDictionaryEntry("ColumnDSValuesSpan") + " " + CSharedObjects.EHPSpanToString(dshLFP.Span);
			if (dshLFP.ResultType == teNBM.RSLT_TYPE_AVERAGE)
			{
				sCaption += ", " + CDictionary.GetDictionaryEntry("label2DSValuesAvg");
				sCaption += " " + iAvgSamples.ToString();
			}
			return sCaption;
		}

		/// <summary>
		/// WPH caption: the standard name in quotes, then the weighted-peak label followed by a
		/// fixed frequency-band text.
		/// </summary>
		public static String GetGraphCaptionWPH(CDatasetHeaderWPH dshWPH)
		{
			String sCaption = "\n" + CDictionary.GetDictionaryEntry("label1DSValuesLFST");
			sCaption += " \"" + dshWPH.StandardName + "\"";
			sCaption += "\n" + CDictionary.GetDictionaryEntry("ColumnDSValuesWeightedPeak");
			sCaption += " 1 Hz - 400 kHz";
			return sCaption;
		}

		/// <summary>
		/// Reuses the LFT template and post-average handling for DCT data, but formats the span
		/// with SpanToString instead of EHPSpanToString.
		/// </summary>
		public static String GetGraphCaptionDCT(CDatasetHeaderDCT dshDCT)
		{
			String sCaption = CDictionary.GetDictionaryEntry("labelDSGraphLFT");
			sCaption = sCaption.Replace("$01$", dshDCT.TimerInterval.ToString());
			sCaption = sCaption.Replace("$02$", CSharedObjects.SpanToString(dshDCT.Span));
			if (dshDCT.TempGraphResultsDisplay == teNBM.DSP_LFT_POSTAVG_RMS)
			{
				int iMin = dshDCT.TempPostAvgRmsTime / 60;
				int iSec = dshDCT.TempPostAvgRmsTime - iMin * 60;
				
				sCaption = sCaption.Trim();
				sCaption += "\n" + CDictionary.GetDictionaryEntry("labelDSPostAvg");
				sCaption = sCaption.Replace("$01$", iMin.ToString("00"));
				sCaption = sCaption.Replace("$02$", iSec.ToString("00"));
			}
			if (dshDCT.TempGraphResultsDisplay == teNBM.DSP_LFT_POSTAVG_MEAN)
			{
				int iMin = dshDCT.TempPostAvgMeanTime / 60;
				int iSec = dshDCT.TempPostAvgMeanTime - iMin * 60;
				
				sCaption = sCaption.Trim();
				sCaption += "\n" + CDictionary.GetDictionaryEntry("labelDSPostAvg");
				sCaption = sCaption.Replace("$01$", iMin.ToString("00"));
				sCaption = sCaption.Replace("$02$", iSec.ToString("00"));
			}
			return sCaption;
		}

		/// <summary>
		/// X values are seconds relative to Offset; AddSeconds takes a double, so fractional
		/// seconds are kept.
		/// </summary>
		public static DateTime CalcStartTime(ref DateTime Offset, float XMin)
		{
			return Offset.AddSeconds(XMin);
		}

		/// <summary>
		/// Same computation as CalcStartTime, applied to the right edge.
		/// </summary>
		public static DateTime CalcStopTime(ref DateTime Offset, float XMax)
		{
			return Offset.AddSeconds(XMax);
		}

		
		/// <summary>
		/// Keeps the stored marker X if it still lies inside the visible X range, at a fixed Y of
		/// 88; otherwise the pane's own CenterMarker01 places the marker.
		/// </summary>
		public static void CenterMarker(CDatasetHeader dsh, GraphPane gpGraph)
		{
			
			if (dsh.TempMarker1X >= gpGraph.XMin && dsh.TempMarker1X <= gpGraph.XMax)
				gpGraph.Marker01Point = new PointF(dsh.TempMarker1X, 88f);
			else
				gpGraph.CenterMarker01();
		}

		/// <summary>
		/// Asks for the largest float as the marker X so that the marker lands to the right of any
		/// data; where it ends up is decided by GraphPane.
		/// </summary>
		public static void AlignMarkerRight(GraphPane gpGraph)
		{
			gpGraph.Marker01Point = new PointF(float.MaxValue, 88f);
		}
				
		// Set X and Y scale in the chart
		private static void SetGraphXTimeRange(float XMin, float XMax, GraphPane gpGraph, out double SecondsPerDivision)
		{
			// calc tick marks with help of the graphic routines
			double[] dblTickMarks = GraphPane.CalcTickMarksSeconds(XMin, XMax, out SecondsPerDivision);
			
			// set the axis of the graphpane
			gpGraph.XMin = XMin;
			// XMin and XMax are set on the pane before the grid lines are added, so the lines use
			// the new range.
			gpGraph.XMax = XMax;
			
			// draw the grid lines
			CGraphicalObjectXGridLine[] graphicalObjects = new CGraphicalObjectXGridLine[dblTickMarks.Length];
			// Each tick from CalcTickMarksSeconds becomes one vertical grid line. Only the X of
			// its first point is set, and all of them share the dotted grid pen.
			for (int i = 0; i < dblTickMarks.Length; i++)
			{
				graphicalObjects[i] = new CGraphicalObjectXGridLine();
				graphicalObjects[i].Pen = PenGrid;
				PointF pt = new PointF((float)dblTickMarks[i], 0);
				graphicalObjects[i].Points[0] = pt;
			}
			// Added without refresh; the caller triggers the repaint once all axis and data
			// objects are in place.
			gpGraph.AddGraphicalObjectsWithoutRefresh(graphicalObjects);
		}

		/// <summary>
		/// Frequency version of SetGraphXTimeRange. Its out value, despite the parameter name, is
		/// the tick spacing returned by CalcTickMarksHz, and InitAxesEHP_OneY passes it on as
		/// ValPerDivision.
		/// </summary>
		private static void SetGraphXFreqRange(float XMin, float XMax, GraphPane gpGraph, out double SecondsPerDivision)
		{
			// calc tick marks with help of the graphic routines
			double[] dblTickMarks = GraphPane.CalcTickMarksHz(XMin, XMax, out SecondsPerDivision);

			// set the axis of the graphpane
			gpGraph.XMin = XMin;
			// Same ordering as the time axis: set the range first, then add the grid lines.
			gpGraph.XMax = XMax;
			
			// draw the grid lines
			CGraphicalObjectXGridLine[] graphicalObjects = new CGraphicalObjectXGridLine[dblTickMarks.Length];
			// One vertical grid line per frequency tick, drawn with the shared grid pen.
			for (int i = 0; i < dblTickMarks.Length; i++)
			{
				graphicalObjects[i] = new CGraphicalObjectXGridLine();
				graphicalObjects[i].Pen = PenGrid;
				PointF pt = new PointF((float)dblTickMarks[i], 0);
				graphicalObjects[i].Points[0] = pt;
			}
			// No refresh here either; the caller finishes building the chart first.
			gpGraph.AddGraphicalObjectsWithoutRefresh(graphicalObjects);
		}

		/// <summary>
		/// Sets both the plot pane and the separate Y-axis pane to the same range, and chooses a
		/// logarithmic axis when the range spans more than one decade. Example: 0.1 to 100 gives
		/// log10 difference 3, so log; 1 to 5 gives about 0.7, so linear. A YMin of 0 gives Log10
		/// of negative infinity, so the difference is infinite and the log branch is taken.
		/// </summary>
		private static void SetGraphYRange(float YMin, float YMax, GraphPane gpGraph, GraphPane gpYAxis)
		{
			double[] dblTickMarksMajor;
			double[] dblTickMarks;
			// The major ticks (labelled) and all ticks (gridded) come from the same log or linear
			// helper pair, so labels and grid lines stay aligned.
			if (Math.Log10(YMax) - Math.Log10(YMin) > 1f)
			{
				dblTickMarksMajor = GraphPane.CalcMajorTickMarksLog(YMin, YMax);
				dblTickMarks = GraphPane.CalcTickMarksLog(YMin, YMax);
				gpGraph.SwitchToLogLin();
				gpYAxis.SwitchToLogLin();
			}
			else
			{
				dblTickMarksMajor = GraphPane.CalcMajorTickMarksLin(YMin, YMax);
				dblTickMarks = GraphPane.CalcTickMarksLin(YMin, YMax);
				gpGraph.SwitchToLinLin();
				gpYAxis.SwitchToLinLin();
			}
			
			// Both panes get identical Y limits; the labels sit on gpYAxis and the grid lines on
			// gpGraph, so the two panes must match for the labels to line up with the lines.
			gpGraph.YMin = gpYAxis.YMin = YMin;
			gpGraph.YMax = gpYAxis.YMax = YMax;
			
			// number the major tick marks
			CGraphicalObjectText[] Labels = new CGraphicalObjectText[dblTickMarksMajor.Length];
			// One right-aligned, vertically centred label per major tick, anchored 10 units left
			// of the axis pane's XMax at the tick's Y value.
			for (int i = 0; i < dblTickMarksMajor.Length; i++)
			{
				Labels[i] = new CGraphicalObjectText();
				Labels[i].Font = CChartHelpers.FontAxis;
				Labels[i].Brush = Brushes.Black;
				Labels[i].HorizontalAlignment = StringAlignment.Far;
				Labels[i].VerticalAlignment = StringAlignment.Center;
				Labels[i].Points[0] = new PointF(gpYAxis.XMax - 10.0f, (float)dblTickMarksMajor[i]);
				Labels[i].Text = CSharedObjects.TickMarkValueToString(dblTickMarksMajor[i]);
			}
			// The labels are added with refresh, unlike the grid lines on the plot pane.
			gpYAxis.AddGraphicalObjects(Labels);
			
			// draw the grid lines
			CGraphicalObjectYGridLine[] graphicalObjects = new CGraphicalObjectYGridLine[dblTickMarks.Length];
			// Grid lines are drawn for every tick, major and minor, on the plot pane only.
			for (int i = 0; i < dblTickMarks.Length; i++)
			{
				graphicalObjects[i] = new CGraphicalObjectYGridLine();
				graphicalObjects[i].Pen = PenGrid;
				PointF pt = new PointF(0, (float)dblTickMarks[i]);
				graphicalObjects[i].Points[0] = pt;
			}
			// These Y grid lines are the last axis objects added to gpGraph, and the
			// history-update path keeps everything up to and including them.
			gpGraph.AddGraphicalObjectsWithoutRefresh(graphicalObjects);
		}

		// Set X and Y scale in the chart
		public static void InitAxes_OneY(CDatasetHeader dsh, GraphPane gpGraph, GraphPane gpYAxis, out double SecondsPerDivision)
		{
			// Y limits in the header are in the base unit. A shaped probe keeps them as raw
			// values; otherwise they are converted to the display unit so they match the converted
			// traces.
			float YMin, YMax;
			if (dsh.IsShapedProbe)
			{
				YMin = dsh.TempYMin;
				YMax = dsh.TempYMax;
			}
			else
			{
				YMin = (float)CSharedObjects.UnitConversion(dsh.TempYMin, teNBM.UNIT_BASE, dsh.TempUnit);
				YMax = (float)CSharedObjects.UnitConversion(dsh.TempYMax, teNBM.UNIT_BASE, dsh.TempUnit);
			}
			
			// The X range is set first and the Y range second, so the Y grid lines follow the X
			// grid lines in the pane's object list.
			SetGraphXTimeRange(dsh.TempXMin, dsh.TempXMax, gpGraph, out SecondsPerDivision);
			
			SetGraphYRange(YMin, YMax, gpGraph, gpYAxis);
		}

		// Set X and Y scale in the chart
		public static void InitAxesEHP_OneY(CDatasetHeader dsh, GraphPane gpGraph, GraphPane gpYAxis, out double ValPerDivision)
		{
			// Starts at 0 so the out value is defined for dataset types that get no X axis here;
			// for those the pane's X range and X grid are left unchanged.
			ValPerDivision = 0;
			// EHP limits are stored in a base unit that depends on the field type, so that unit is
			// looked up before converting to the display unit.
			teNBM eEHPUnit = CSharedObjects.GetBaseUnitforEHPVal(dsh.FieldTyp);
			float YMin = (float)CSharedObjects.UnitConversionEHP(dsh.TempYMin, eEHPUnit, dsh.TempUnit);
			float YMax = (float)CSharedObjects.UnitConversionEHP(dsh.TempYMax, eEHPUnit, dsh.TempUnit);
			
			// LFT and WPH data run over time, so they get a seconds-based X axis.
			if ((dsh.DatasetType == teNBM.LFT) ||
			    (dsh.DatasetType == teNBM.WPH))
			{
				SetGraphXTimeRange(dsh.TempXMin, dsh.TempXMax, gpGraph, out ValPerDivision);
			}

			// LFS and LFP data are spectra, so they get a frequency X axis.
			if ((dsh.DatasetType == teNBM.LFS) ||
			    (dsh.DatasetType == teNBM.LFP))
			{
				SetGraphXFreqRange(dsh.TempXMin, dsh.TempXMax, gpGraph, out ValPerDivision);
			}

			// The Y axis is set for every dataset type, including those that got no X axis above.
			SetGraphYRange(YMin, YMax, gpGraph, gpYAxis);
		}
		
		// Set X and Y scale in the chart
		public static void InitAxes_HP01_OneY(CDatasetHeader dsh, GraphPane gpGraph, GraphPane gpYAxis, out double ValPerDivision)
		{
			// Same structure as InitAxesEHP_OneY, using the HP01 base-unit lookup and conversion;
			// only DCT datasets get an X axis.
			ValPerDivision = 0;
			teNBM eHP01Unit = CSharedObjects.GetBaseUnitforHP01Val(dsh.FieldTyp);
			float YMin = (float)CSharedObjects.UnitConversionHP01(dsh.TempYMin, eHP01Unit, dsh.TempUnit);
			float YMax = (float)CSharedObjects.UnitConversionHP01(dsh.TempYMax, eHP01Unit, dsh.TempUnit);
			
			if (dsh.DatasetType == teNBM.DCT)
			{
				SetGraphXTimeRange(dsh.TempXMin, dsh.TempXMax, gpGraph, out ValPerDivision);
			}

			SetGraphYRange(YMin, YMax, gpGraph, gpYAxis);
		}
		
		/// <summary>
		/// The non-update form: adds objects without refresh and removes nothing first.
		/// </summary>
		public static void FillGraphPaneHST(CDatasetHeaderHST dshHST, List<CSubDataset> SubDatasets, GraphPane gpGraph)
		{
			FillGraphPaneHST(dshHST, SubDatasets, false, gpGraph);
		}

		/// <summary>
		/// Draws the HST history as step objects that end at X 0. With Update set, every object
		/// after the last Y grid line is removed first, so a redraw replaces the previous traces
		/// and shaded area while keeping the axes and grid.
		/// </summary>
		public static void FillGraphPaneHST(CDatasetHeaderHST dshHST, List<CSubDataset> SubDatasets, bool Update, GraphPane gpGraph)
		{
			if (Update)
			{
				int iLastIndex = gpGraph.LastIndexOfGraphicalObject(typeof(CGraphicalObjectYGridLine));
				gpGraph.RemoveAllGraphicalObjectsFromStartIndex(iLastIndex + 1);
			}
			
			// Checked after the removal, so an update with no sub-datasets leaves only the axes
			// and grid.
			if (SubDatasets.Count < 1)
				return;
			
			teNBM eDisplay = dshHST.TempGraphResultsDisplay;
			bool bIsShapedProbe = dshHST.IsShapedProbe;
			
			int nNoSubscans = SubDatasets.Count;
			int nIndLast = nNoSubscans - 1;
			
			CGraphicalObject[] objects;

			// Sub-dataset i spans from -duration + i·interval to -duration + (i+1)·interval.
			// Example: interval 2 and a duration of 10 put sub-dataset 0 at -10 to -8 and the last
			// one at -2 to 0.
			float fTimeInterval = (float)(dshHST.Interval);
			float fHistoryDuration = (float)dshHST.GetDuration(nNoSubscans);
			
			// All three traces need three steps per sub-dataset; every other mode needs one, which
			// fills the array exactly.
			if (eDisplay == teNBM.DSP_AVG_MIN_AND_MAX)
				objects = new CGraphicalObject[3 *nNoSubscans];
			else
				objects = new CGraphicalObject[nNoSubscans];
			
			// The previous sub-dataset starts as the first one, so the first step of each trace
			// begins and ends at the same level.
			CSubDatasetHST oldSubDataset = (CSubDatasetHST)SubDatasets[0];
			CSubDatasetHST subDataset;
			
			// The starting value of 1 is used only outside post-average mode, where it is never
			// read; in post-average mode the first step starts at the first averaged value.
			double fPreviousValueEHP = 1;
			if (eDisplay == teNBM.DISPLAY_POST_AVG)
				fPreviousValueEHP = dshHST.TempPostAvgValues[0];
			
			int nIndex = 0;
			float fX, fY;
			// Each step goes from the previous sub-dataset's level at its left edge to the current
			// level at its right edge, giving a staircase.
			for (int i = 0; i < nNoSubscans; i++)
			{
				subDataset = (CSubDatasetHST)SubDatasets[i];
				// The maximum trace, drawn with the first pen.
				if ((eDisplay == teNBM.DSP_AVG_MIN_AND_MAX) || (eDisplay == teNBM.DSP_ONLY_AVG_MAX))
				{
					objects[nIndex] = new CGraphicalObjectStep();
					objects[nIndex].Pen = PenTrace1;
					if (bIsShapedProbe)
						fY = oldSubDataset.RssMax;
					else
						fY = (float)CSharedObjects.UnitConversion(oldSubDataset.RssMax, dshHST.Unit, dshHST.TempUnit);
					// The left edge of sub-dataset i on the history axis.
					fX = -fHistoryDuration + i * fTimeInterval;
					objects[nIndex].Points[0] = new PointF(fX, fY);
					
					if (bIsShapedProbe)
						fY = subDataset.RssMax;
					else
						fY = (float)CSharedObjects.UnitConversion(subDataset.RssMax, dshHST.Unit, dshHST.TempUnit);
					// The last step's right edge is set to exactly 0, the right end of the history
					// axis, rather than computed from the interval.
					if (i == nIndLast)
						fX = 0;
					else
						fX = -fHistoryDuration + (i + 1) * fTimeInterval;
					objects[nIndex].Points[1] = new PointF(fX, fY);
					nIndex++;
				}
				
				// The average trace, drawn with the second pen.
				if ((eDisplay == teNBM.DSP_AVG_MIN_AND_MAX) || (eDisplay == teNBM.DSP_ONLY_AVG_AVG))
				{
					objects[nIndex] = new CGraphicalObjectStep();
					objects[nIndex].Pen = PenTrace2;
					if (bIsShapedProbe)
						fY = oldSubDataset.RssAvg;
					else
						fY = (float)CSharedObjects.UnitConversion(oldSubDataset.RssAvg, dshHST.Unit, dshHST.TempUnit);
					fX = -fHistoryDuration + i * fTimeInterval;
					objects[nIndex].Points[0] = new PointF(fX, fY);
					
					if (bIsShapedProbe)
						fY = subDataset.RssAvg;
					else
						fY = (float)CSharedObjects.UnitConversion(subDataset.RssAvg, dshHST.Unit, dshHST.TempUnit);
					if (i == nIndLast)
						fX = 0;
					else
						fX = -fHistoryDuration + (i + 1) * fTimeInterval;
					objects[nIndex].Points[1] = new PointF(fX, fY);
					nIndex++;
				}
				
				// The minimum trace, drawn with the third pen.
				if ((eDisplay == teNBM.DSP_AVG_MIN_AND_MAX) || (eDisplay == teNBM.DSP_ONLY_AVG_MIN))
				{
					objects[nIndex] = new CGraphicalObjectStep();
					objects[nIndex].Pen = PenTrace3;
					if (bIsShapedProbe)
						fY = oldSubDataset.RssMin;
					else
						fY = (float)CSharedObjects.UnitConversion(oldSubDataset.RssMin, dshHST.Unit, dshHST.TempUnit);
					fX = -fHistoryDuration + i * fTimeInterval;
					objects[nIndex].Points[0] = new PointF(fX, fY);
					
					if (bIsShapedProbe)
						fY = subDataset.RssMin;
					else
						fY = (float)CSharedObjects.UnitConversion(subDataset.RssMin, dshHST.Unit, dshHST.TempUnit);
					if (i == nIndLast)
						fX = 0;
					else
						fX = -fHistoryDuration + (i + 1) * fTimeInterval;
					objects[nIndex].Points[1] = new PointF(fX, fY);
					nIndex++;
				}
				
				// The post-average trace reads the header's per-sub-dataset array and converts it
				// from V/m to the display unit, not from the dataset unit used by the other
				// traces.
				if (eDisplay == teNBM.DISPLAY_POST_AVG)
				{
					objects[nIndex] = new CGraphicalObjectStep();
					objects[nIndex].Pen = PenTrace1;
					if (bIsShapedProbe)
						fY = (float)fPreviousValueEHP;
					else
						fY = (float)CSharedObjects.UnitConversion(fPreviousValueEHP, teNBM.UNIT_V_PER_M, dshHST.TempUnit);
					fX = -fHistoryDuration + i * fTimeInterval;
					objects[nIndex].Points[0] = new PointF(fX, fY);
					
					if (bIsShapedProbe)
						fY = (float)dshHST.TempPostAvgValues[i];
					else
						fY = (float)CSharedObjects.UnitConversion(dshHST.TempPostAvgValues[i], teNBM.UNIT_V_PER_M, dshHST.TempUnit);
					if (i == nIndLast)
						fX = 0;
					else
						fX = -fHistoryDuration + (i + 1) * fTimeInterval;
					objects[nIndex].Points[1] = new PointF(fX, fY);
					
					nIndex++;
					// The previous value is carried along so the next step starts at this averaged
					// level.
					fPreviousValueEHP = dshHST.TempPostAvgValues[i];
				}
				// Advanced once per sub-dataset, after every enabled trace has used it as its left
				// level.
				oldSubDataset = subDataset;
			}
			
			// The post-average window is shaded: a half-transparent grey rectangle over the full Y
			// range, from the start of the history to TempPostAvgTime seconds later, added before
			// the traces.
			if (eDisplay == teNBM.DISPLAY_POST_AVG)
			{
				CGraphicalObjectFilledRectangle r = new CGraphicalObjectFilledRectangle();
				// The alpha of 128 makes the fill half transparent.
				r.Pen = new Pen(Color.FromArgb(128, 128, 128, 128));
				float y1, y2;
				if (bIsShapedProbe)
				{
					y1 = dshHST.TempYMin;
					y2 = dshHST.TempYMax;
				}
				else
				{
					y1 = (float)CSharedObjects.UnitConversion(dshHST.TempYMin, teNBM.UNIT_BASE, dshHST.TempUnit);
					y2 = (float)CSharedObjects.UnitConversion(dshHST.TempYMax, teNBM.UNIT_BASE, dshHST.TempUnit);
				}
				r.Points[0] = new PointF(-fHistoryDuration, y1);
				// The right edge is measured from the left end of the history, so a 30 s window on
				// a 100 s history ends at -70.
				r.Points[1] = new PointF((-fHistoryDuration + dshHST.TempPostAvgTime), y2);
				gpGraph.AddGraphicalObjectsWithoutRefresh(new CGraphicalObjectFilledRectangle[] { r });
			}
			
			// An update repaints at once; a first fill leaves the repaint to the caller.
			if (Update)
			{
				gpGraph.AddGraphicalObjects(objects);
			}
			else
			{
				gpGraph.AddGraphicalObjectsWithoutRefresh(objects);
			}
		}

		/// <summary>
		/// Draws timer-dataset steps from StartIndex to the end, so a caller can append only new
		/// sub-datasets. Sub-dataset i spans i·TimerInterval to (i+1)·TimerInterval; with interval
		/// 2, i = 3 covers 6 to 8. A StartIndex at or past the count adds nothing.
		/// </summary>
		public static void FillGraphPaneT1(CDatasetHeaderTIM dshTIM, List<CSubDataset> SubDatasets, GraphPane gpGraph, int StartIndex)
		{
			if (StartIndex >= SubDatasets.Count)
				return;

			teNBM eDisplay = dshTIM.TempGraphResultsDisplay;
			bool bIsShapedProbe = dshTIM.IsShapedProbe;
			
			int nNoSubscans = SubDatasets.Count;
			CGraphicalObject[] objects;

			// The array is sized for the new sub-datasets only: three steps each when all three
			// traces are shown, otherwise one.
			if (eDisplay == teNBM.DSP_AVG_MIN_AND_MAX)
				objects = new CGraphicalObject[3 * (SubDatasets.Count - StartIndex)];
			else
				objects = new CGraphicalObject[SubDatasets.Count - StartIndex];
			
			CSubDatasetT1 oldSubDataset;
			
			// When appending, the first new step starts from the level of the sub-dataset before
			// StartIndex, so the staircase continues without a gap; a full build starts flat at
			// element 0.
			if (StartIndex == 0)
				oldSubDataset = (CSubDatasetT1)SubDatasets[0];
			else
				oldSubDataset = (CSubDatasetT1)SubDatasets[StartIndex - 1];
			CSubDatasetT1 subDataset;

			double fPreviousValueEHP = 1;
			// Post-average steps also continue from the averaged value just before StartIndex.
			if (eDisplay == teNBM.DISPLAY_POST_AVG)
				fPreviousValueEHP = dshTIM.TempPostAvgValuesE[StartIndex == 0 ? 0 : StartIndex - 1];
			
			int nIndex = 0;
			float fY;
			// Same three traces plus post-average as the history chart, but on a positive time
			// axis with no special last edge.
			for (int i = StartIndex; i < nNoSubscans; i++)
			{
				subDataset = (CSubDatasetT1)SubDatasets[i];
				if ((eDisplay == teNBM.DSP_AVG_MIN_AND_MAX) || (eDisplay == teNBM.DSP_ONLY_AVG_MAX))
				{
					objects[nIndex] = new CGraphicalObjectStep();
					objects[nIndex].Pen = PenTrace1;
					if (bIsShapedProbe)
						fY = oldSubDataset.RssMax;
					else
						fY = (float)CSharedObjects.UnitConversion(oldSubDataset.RssMax, dshTIM.Unit, dshTIM.TempUnit);
					// Timer X values are plain multiples of the interval; TimerInterval is
					// multiplied directly, without the float history offset.
					objects[nIndex].Points[0] = new PointF(i * dshTIM.TimerInterval, fY);
					
					if (bIsShapedProbe)
						fY = subDataset.RssMax;
					else
						fY = (float)CSharedObjects.UnitConversion(subDataset.RssMax, dshTIM.Unit, dshTIM.TempUnit);
					objects[nIndex].Points[1] = new PointF((i + 1) * dshTIM.TimerInterval, fY);
					nIndex++;
				}
				
				if ((eDisplay == teNBM.DSP_AVG_MIN_AND_MAX) || (eDisplay == teNBM.DSP_ONLY_AVG_AVG))
				{
					objects[nIndex] = new CGraphicalObjectStep();
					objects[nIndex].Pen = PenTrace2;
					if (bIsShapedProbe)
						fY = oldSubDataset.RssAvg;
					else
						fY = (float)CSharedObjects.UnitConversion(oldSubDataset.RssAvg, dshTIM.Unit, dshTIM.TempUnit);
					objects[nIndex].Points[0] = new PointF(i * dshTIM.TimerInterval, fY);
					if (bIsShapedProbe)
						fY = subDataset.RssAvg;
					else
						fY = (float)CSharedObjects.UnitConversion(subDataset.RssAvg, dshTIM.Unit, dshTIM.TempUnit);
					objects[nIndex].Points[1] = new PointF((i + 1) * dshTIM.TimerInterval, fY);
					nIndex++;
				}
				
				if ((eDisplay == teNBM.DSP_AVG_MIN_AND_MAX) || (eDisplay == teNBM.DSP_ONLY_AVG_MIN))
				{
					objects[nIndex] = new CGraphicalObjectStep();
					objects[nIndex].Pen = PenTrace3;
					if (bIsShapedProbe)
						fY = oldSubDataset.RssMin;
					else
						fY = (float)CSharedObjects.UnitConversion(oldSubDataset.RssMin, dshTIM.Unit, dshTIM.TempUnit);
					objects[nIndex].Points[0] = new PointF(i * dshTIM.TimerInterval, fY);
					
					if (bIsShapedProbe)
						fY = subDataset.RssMin;
					else
						fY = (float)CSharedObjects.UnitConversion(subDataset.RssMin, dshTIM.Unit, dshTIM.TempUnit);
					objects[nIndex].Points[1] = new PointF((i + 1) * dshTIM.TimerInterval, fY);
					nIndex++;
				}
				
				// Post-average values come from TempPostAvgValuesE and are converted from V/m,
				// matching the history chart.
				if (eDisplay == teNBM.DISPLAY_POST_AVG)
				{
					objects[nIndex] = new CGraphicalObjectStep();
					objects[nIndex].Pen = PenTrace1;
					if (bIsShapedProbe)
						fY = (float)fPreviousValueEHP;
					else
						fY = (float)CSharedObjects.UnitConversion(fPreviousValueEHP, teNBM.UNIT_V_PER_M, dshTIM.TempUnit);
					objects[nIndex].Points[0] = new PointF(i * dshTIM.TimerInterval, fY);
					
					if (bIsShapedProbe)
						fY = (float)dshTIM.TempPostAvgValuesE[i];
					else
						fY = (float)CSharedObjects.UnitConversion(dshTIM.TempPostAvgValuesE[i], teNBM.UNIT_V_PER_M, dshTIM.TempUnit);
					objects[nIndex].Points[1] = new PointF((i + 1) * dshTIM.TimerInterval, fY);
					nIndex++;
					fPreviousValueEHP = dshTIM.TempPostAvgValuesE[i];
				}
				oldSubDataset = subDataset;
			}

			// Draw shaded post avg area if enabled
			if (StartIndex <= 0)
			{
				// Only a full build (StartIndex 0 or below) adds the shaded post-average rectangle
				// from X 0 to TempPostAvgTime, so appending does not stack another rectangle.
				if (eDisplay == teNBM.DISPLAY_POST_AVG)
				{
					CGraphicalObjectFilledRectangle r = new CGraphicalObjectFilledRectangle();
					r.Pen = new Pen(Color.FromArgb(128, 128, 128, 128));
					float y1, y2;
					if (bIsShapedProbe)
					{
						y1 = dshTIM.TempYMin;
						y2 = dshTIM.TempYMax;
					}
					else
					{
						y1 = (float)CSharedObjects.UnitConversion(dshTIM.TempYMin, teNBM.UNIT_BASE, dshTIM.TempUnit);
						y2 = (float)CSharedObjects.UnitConversion(dshTIM.TempYMax, teNBM.UNIT_BASE, dshTIM.TempUnit);
					}
					r.Points[0] = new PointF(0, y1);
					r.Points[1] = new PointF(dshTIM.TempPostAvgTime, y2);
					gpGraph.AddGraphicalObjectsWithoutRefresh(new CGraphicalObjectFilledRectangle[] { r } );
				}
				
				// A full build adds without refresh and leaves the repaint to the caller.
				gpGraph.AddGraphicalObjectsWithoutRefresh(objects);
			}
			else
			{
				// Appended steps go through AddGraphicalObjectsUpdate.
				gpGraph.AddGraphicalObjectsUpdate(objects);
			}
		}

		// Fill the graph pane with the thresholds of the conditional mode
		private static void FillGraphPaneThresholdsCondIn(GraphPane gpGraph, List<CGraphicalObject> lObjects, float x1, float y1, float x2, float y2, bool InOfGap)
		{
			// Adds "in" rectangles with 1-unit horizontal padding between x1 and x2. In gap mode
			// the in area is outside the band: one rectangle from YMin up to y1 and one from y2 up
			// to YMax, each only if it has height on the pane. Example: pane 0..100, y1 20, y2 60
			// gives 0..20 and 60..100. Otherwise a single rectangle fills y1..y2.
			CGraphicalObjectFilledRectangle Rect;
			if (InOfGap)
			{
				// draw first "in"
				if (y1 > gpGraph.YMin)
				{
					// Skipped when the lower threshold is at or below the pane bottom, since the
					// rectangle would have no height.
					Rect = new CGraphicalObjectFilledRectangle();
					Rect.Pen = PenCondIn;
					Rect.Padding = new Padding(1, 0, 1, 0);
					Rect.Points[0] = new PointF(x1, gpGraph.YMin);
					Rect.Points[1] = new PointF(x2, y1);
					lObjects.Add(Rect);
				}
				// draw second "in"
				if (gpGraph.YMax > y2)
				{
						// Skipped when the upper threshold is at or above the pane top.
						Rect = new CGraphicalObjectFilledRectangle();
						Rect.Pen = PenCondIn;
						Rect.Padding = new Padding(1, 0, 1, 0);
						Rect.Points[0] = new PointF(x1, y2);
						Rect.Points[1] = new PointF(x2, gpGraph.YMax);
						lObjects.Add(Rect);
				}
			}
			// no gap ==> only one red rectangle
			else
			{
				// Not in gap mode: one rectangle between the two thresholds. In single-threshold
				// mode y1 is the pane's YMin, so it covers everything below the threshold.
				Rect = new CGraphicalObjectFilledRectangle();
				Rect.Pen = PenCondIn;
				Rect.Padding = new Padding(1, 0, 1, 0);
				Rect.Points[0] = new PointF(x1, y1);
				Rect.Points[1] = new PointF(x2, y2);
				lObjects.Add(Rect);
			}
		}

		// Fill the graph pane with the thresholds of the conditional mode
		private static void FillGraphPaneThresholdsCondOut(GraphPane gpGraph, List<CGraphicalObject> lObjects, float x1, float y1, float x2, float y2, bool InOfGap, float ValueToCompare)
		{
			// The opposite of FillGraphPaneThresholdsCondIn. In gap mode "out" is the band between
			// y1 and y2. Otherwise only the side outside the band where ValueToCompare lies is
			// filled. Example: y1 20, y2 60 and a value of 70 give only 60..YMax; a value of 40
			// gives no rectangle.
			CGraphicalObjectFilledRectangle Rect;

			if (InOfGap)
			{
				// Gap mode: one rectangle between the thresholds, with no padding, unlike the in
				// rectangles.
				Rect = new CGraphicalObjectFilledRectangle();
				Rect.Pen = PenCondOut;
				Rect.Points[0] = new PointF(x1, y1);
				Rect.Points[1] = new PointF(x2, y2);
				lObjects.Add(Rect);
			}
			else
			{
				// draw first "in"
				if (y1 > gpGraph.YMin && ValueToCompare <= y1)
				{
					// Lower out area, only when the band's bottom is above the pane bottom and the
					// compared value is at or below it.
					Rect = new CGraphicalObjectFilledRectangle();
					Rect.Pen = PenCondOut;
					Rect.Points[0] = new PointF(x1, gpGraph.YMin);
					Rect.Points[1] = new PointF(x2, y1);
					lObjects.Add(Rect);
				}
				// draw second "in"
				if (gpGraph.YMax > y2 && ValueToCompare >= y2)
				{
					// Upper out area, only when the band's top is below the pane top and the
					// compared value is at or above it.
					Rect = new CGraphicalObjectFilledRectangle();
					Rect.Pen = PenCondOut;
					Rect.Points[0] = new PointF(x1, y2);
					Rect.Points[1] = new PointF(x2, gpGraph.YMax);
					lObjects.Add(Rect);
				}
			}
		}

		/// <summary>
		/// Builds the conditional background: alternating in and out rectangles along the time axis
		/// (StoringTime / SampleRate seconds), then dashed horizontal threshold lines. It reads
		/// gpGraph.YMin and YMax, so the axes must already be set, and it expects at least one
		/// sub-dataset.
		/// </summary>
		private static void FillGraphPaneC1Thresholds(CDatasetHeaderCON dshCON, List<CSubDataset> SubDatasets, GraphPane gpGraph)
		{
			int nNoSubscans = SubDatasets.Count;
			bool bIsShapedProbe = dshCON.IsShapedProbe;
			// First/last mode stores pairs: COUNT-flagged entries open a stretch and
			// LENGTH-flagged entries close it, which is how the marker handler labels them [F] and
			// [L].
			bool flagRange = (dshCON.StoreRange == teNBM.RANGE_FIRST_LAST);
			// Becomes true in gated mode when the upper threshold is below the lower one. The two
			// values are then swapped so lowerThreshold ≤ upperThreshold, and both rectangle
			// helpers switch to gap mode. Example: lower 10 and upper 5 are swapped to 5 and 10.
			bool bInElsOut = false;
			float sampleRate = dshCON.SampleRate;
			
			CSubDatasetC1 subDatasetCurrent, subDatasetPrevious;
			List<CGraphicalObject> objects = new List<CGraphicalObject>();
			
			
			CGraphicalObjectYGridLine graphicalObjUpper = new CGraphicalObjectYGridLine();
			// A new dashed pen (dash 5, gap 2) is made per call; in gated mode both threshold
			// lines share it.
			graphicalObjUpper.Pen = new Pen(Color.Black);
			graphicalObjUpper.Pen.DashStyle = System.Drawing.Drawing2D.DashStyle.Dash;
			graphicalObjUpper.Pen.DashPattern = new float[] { 5, 2 };
			
			CGraphicalObjectYGridLine graphicalObjLower = null;
			float lowerThreshold, upperThreshold;
			// Gated mode has two thresholds; both are converted to the display unit unless the
			// probe is shaped.
			if (dshCON.StoreCondition == teNBM.GATED_CONDITIONAL_THRESHOLDS)
			{
				graphicalObjLower = new CGraphicalObjectYGridLine();
				graphicalObjLower.Pen = graphicalObjUpper.Pen;
				
				if (bIsShapedProbe)
				{
					lowerThreshold = dshCON.LowerThreshold;
					upperThreshold = dshCON.UpperThreshold;
				}
				else
				{
					lowerThreshold = (float)CSharedObjects.UnitConversion(dshCON.LowerThreshold, dshCON.Unit, dshCON.TempUnit);
					upperThreshold = (float)CSharedObjects.UnitConversion(dshCON.UpperThreshold, dshCON.Unit, dshCON.TempUnit);
				}
				// The comparison uses the stored thresholds, before unit conversion, so the swap
				// decision does not depend on the display unit.
				bInElsOut = ((dshCON.UpperThreshold < dshCON.LowerThreshold) ? true : false);
				// switch thresholds
				if (bInElsOut)
				{
					float fTemp = lowerThreshold;
					lowerThreshold = upperThreshold;
					upperThreshold = fTemp;
				}
				
				// After the swap, the two dashed lines sit at the lower and the upper threshold
				// levels.
				graphicalObjUpper.Points[0] = new PointF(0, lowerThreshold);
				graphicalObjLower.Points[0] = new PointF(0, upperThreshold);
			}
			else
			{
				// Single-threshold mode uses the pane bottom as the lower edge, so the in
				// rectangle fills everything under the threshold.
				lowerThreshold = gpGraph.YMin;
				
				if (bIsShapedProbe)
					upperThreshold = dshCON.UpperThreshold;
				else
					upperThreshold = (float)CSharedObjects.UnitConversion(dshCON.UpperThreshold, dshCON.Unit, dshCON.TempUnit);

				graphicalObjUpper.Points[0] = new PointF(0, upperThreshold);
			}
			
			// Requires at least one sub-dataset; FillGraphPaneC1 checks this before calling.
			subDatasetPrevious = (CSubDatasetC1)SubDatasets[0];
			subDatasetCurrent = subDatasetPrevious;
			
			// The time before the first stored entry, from X 0 to its storing time, is drawn as
			// in.
			FillGraphPaneThresholdsCondIn(gpGraph, objects, 0, lowerThreshold, subDatasetPrevious.StoringTime / sampleRate, upperThreshold, bInElsOut);
			
			// In first/last mode the walk first looks for a LENGTH entry to close an out stretch;
			// in normal mode flagRange is false and every kept step draws in.
			bool curRangeIsRMS = flagRange;
			
			for (int i = 1; i < nNoSubscans; i++)
			{
				subDatasetCurrent = (CSubDatasetC1)SubDatasets[i];
				if (flagRange)
				{
					// First/last mode skips entries whose flag does not close the current stretch.
					// Skipped entries do not move subDatasetPrevious, so the next rectangle starts
					// at the last entry that was kept.
					if ((curRangeIsRMS && subDatasetCurrent.ConditionFlag != teNBM.CONDITIONAL_LENGTH) || (!curRangeIsRMS && subDatasetCurrent.ConditionFlag != teNBM.CONDITIONAL_COUNT))
						continue;
				}
				else
				{
					 // normal mode --> skip one less than sec line
					 // otherwise there are graphical errors
					if (subDatasetCurrent.StoringTime - subDatasetPrevious.StoringTime <= 1)
					{	subDatasetPrevious = subDatasetCurrent;
						// Setting previous before continuing makes the next rectangle start at the
						// end of a dense run. Storing times 10, 11, 12, 20 add nothing for 11 and
						// 12, then one in rectangle from 12 to 20 (each divided by the sample
						// rate).
						continue;
					}
				}
				// The out rectangle spans from the COUNT entry to the LENGTH entry. The COUNT
				// entry's level, in display units, decides which side of the thresholds is filled.
				if (flagRange && curRangeIsRMS) // range count is display --> create out line
				{
					float markerCurrentEHP;
					if (bIsShapedProbe)
						markerCurrentEHP = subDatasetPrevious.Rss;
					else
						markerCurrentEHP = (float)CSharedObjects.UnitConversion(subDatasetPrevious.Rss, dshCON.Unit, dshCON.TempUnit);
					FillGraphPaneThresholdsCondOut(gpGraph, objects, subDatasetPrevious.StoringTime / sampleRate, lowerThreshold, subDatasetCurrent.StoringTime / sampleRate, upperThreshold, bInElsOut, markerCurrentEHP);
					curRangeIsRMS = false;
				}
				else if (!curRangeIsRMS) // last or RMS was displayed --> create in line
				{
					// The in rectangle spans from the closing entry to the current one; afterwards
					// first/last mode looks for the next LENGTH entry again.
					FillGraphPaneThresholdsCondIn(gpGraph, objects, subDatasetPrevious.StoringTime / sampleRate, lowerThreshold, subDatasetCurrent.StoringTime / sampleRate, upperThreshold, bInElsOut);
					curRangeIsRMS = flagRange;
				}
				subDatasetPrevious = subDatasetCurrent;
			}
			
			// create last
			float f1, f2;
			// The final stretch runs from the last sub-dataset to the X that CValuesChartHelpers
			// gives for 100 percent, and only if that X lies further right.
			f1 = subDatasetCurrent.StoringTime / sampleRate;
			f2 = CValuesChartHelpers.GetXConditional100Percent(dshCON);
			if (f1 < f2)
			{
				// An open first/last stretch is closed as out, using the level of the last kept
				// entry; otherwise the tail is in.
				if (curRangeIsRMS)
				{
					float markerCurrentEHP;
					if (dshCON.IsShapedProbe)
						markerCurrentEHP = subDatasetPrevious.Rss;
					else
						markerCurrentEHP = (float)CSharedObjects.UnitConversion(subDatasetPrevious.Rss, dshCON.Unit, dshCON.TempUnit);

					FillGraphPaneThresholdsCondOut(gpGraph, objects, subDatasetPrevious.StoringTime / sampleRate, lowerThreshold, f2, upperThreshold, bInElsOut, markerCurrentEHP);
				}
				else
					FillGraphPaneThresholdsCondIn(gpGraph, objects, f1, lowerThreshold, f2, upperThreshold, bInElsOut);
			}

			// add vertical lines
			objects.Add(graphicalObjUpper);
			// The lower line exists only in gated mode.
			if (graphicalObjLower != null)
				objects.Add(graphicalObjLower);
			
			// All rectangles and lines go in one batch without refresh, before any value points,
			// so the value points are added after them.
			gpGraph.AddGraphicalObjectsWithoutRefresh(objects.ToArray());
		}

		private static void FillGraphPaneC1ValuesAll(CDatasetHeaderCON dshCON, List<CSubDataset> SubDatasets, GraphPane gpGraph)
		{
			int nNoSubscans = SubDatasets.Count;
			CGraphicalObjectPoint goP;
			CGraphicalObjectLine goL;
			// The capacity is only a starting size; runs with both lines and diamonds can hold
			// more objects.
			List<CGraphicalObject> objects = new List<CGraphicalObject>(nNoSubscans);
			bool bIsShapedProbe = dshCON.IsShapedProbe;
			float sampleRate = dshCON.SampleRate;
			
			CSubDatasetC1 subDatasetPrevious;
			CSubDatasetC1 subDatasetCurrent;
			
			bool bSubscansLast = false;
			float time1, time2;
			float val, val2;
			bSubscansLast = false;
			// Starting at 0 lets the final check run even when the loop has no iterations;
			// bSubscansLast is still false then, so nothing is added.
			time2 = val2 = 0;
			
			subDatasetPrevious = (CSubDatasetC1)SubDatasets[0];
			
			// X is seconds: storing time divided by the sample rate.
			time1 = subDatasetPrevious.StoringTime / sampleRate;
			
			if (bIsShapedProbe)
				val = subDatasetPrevious.Rss;
			else
				val = (float)CSharedObjects.UnitConversion(subDatasetPrevious.Rss, dshCON.Unit, dshCON.TempUnit);
			goP = new CGraphicalObjectPoint(CGraphicalObjectPoint.teForm.DIAMOND);
			goP.Pen = PenTrace1;
			goP.Points[0] = new PointF(time1, val);
			objects.Add(goP);

			for (int i = 1; i < nNoSubscans; i++)
			{
				subDatasetCurrent = (CSubDatasetC1)SubDatasets[i];
				time2 = subDatasetCurrent.StoringTime / sampleRate;
				if (bIsShapedProbe)
					val2 = subDatasetCurrent.Rss;
				else
					val2 = (float)CSharedObjects.UnitConversion(subDatasetCurrent.Rss, dshCON.Unit, dshCON.TempUnit);
				
				// normal mode --> skip one less than sec line
				// otherwise there are graphical errors
				if (subDatasetCurrent.StoringTime - subDatasetPrevious.StoringTime > 1)
				{
					// The previous step was a line, so the end of that run gets a diamond before
					// the new isolated point.
					if (bSubscansLast)
					{
						goP = new CGraphicalObjectPoint(CGraphicalObjectPoint.teForm.DIAMOND);
						goP.Pen = PenTrace1;
						goP.Points[0] = new PointF(time1, val);
						objects.Add(goP);
					}
					bSubscansLast = false;
					goP = new CGraphicalObjectPoint(CGraphicalObjectPoint.teForm.DIAMOND);
					goP.Pen = PenTrace1;
					goP.Points[0] = new PointF(time2, val2);
					objects.Add(goP);
				}
				else
				{
					// Marks that a run is open, so the next gap or the end of the data closes it
					// with a diamond.
					bSubscansLast = true;
					goL = new CGraphicalObjectLine();
					goL.Pen = PenTrace1;
					goL.Points[0] = new PointF(time1, val);
					goL.Points[1] = new PointF(time2, val2);
					objects.Add(goL);
				}
								
				// The current point becomes the start of the next segment.
				subDatasetPrevious = subDatasetCurrent;
				val = val2;
				time1 = time2;
			}
			
			// create last
			if (bSubscansLast && time2 < dshCON.TempXMax)
			{
				// A run still open at the end gets a closing diamond, but only if it lies left of
				// the header's TempXMax.
				goP = new CGraphicalObjectPoint(CGraphicalObjectPoint.teForm.DIAMOND);
				goP.Pen = PenTrace1;
				goP.Points[0] = new PointF(time2, val2);
				objects.Add(goP);
			}
			gpGraph.AddGraphicalObjectsWithoutRefresh(objects.ToArray());
		}
		
		/// <summary>
		/// First/last mode draws one black diamond per stored entry, with no lines between them.
		/// </summary>
		private static void FillGraphPaneC1ValuesFirstAndLast(CDatasetHeaderCON dshCON, List<CSubDataset> SubDatasets, GraphPane gpGraph)
		{
			int nNoSubscans = SubDatasets.Count;
			bool bIsShapedProbe = dshCON.IsShapedProbe;
			CSubDatasetC1 subDataset;
			float val, time;
			float sampleRate = dshCON.SampleRate;
			CGraphicalObjectPoint[] lObjects = new CGraphicalObjectPoint[nNoSubscans];
	
			for (int i = 0; i < nNoSubscans; i++)
			{
				subDataset = (CSubDatasetC1)SubDatasets[i];
				time = subDataset.StoringTime / sampleRate;
				if (bIsShapedProbe)
					val = subDataset.Rss;
				else
					val = (float)CSharedObjects.UnitConversion(subDataset.Rss, dshCON.Unit, dshCON.TempUnit);
				lObjects[i] = new CGraphicalObjectPoint(CGraphicalObjectPoint.teForm.DIAMOND);
				lObjects[i].Pen = PenCondPoints;
				lObjects[i].Points[0] = new PointF(time, val);
			}
			gpGraph.AddGraphicalObjectsWithoutRefresh(lObjects);
		}
		
		/// <summary>
		/// Draws nothing for an empty list. Thresholds are drawn first, so their rectangles come
		/// before the value points in the pane. Store ranges other than all-values and first/last
		/// get only the threshold background.
		/// </summary>
		public static void FillGraphPaneC1(CDatasetHeaderCON dshCON, List<CSubDataset> SubDatasets, GraphPane gpGraph)
		{
			if (SubDatasets.Count < 1)
				return;
			
			// This also sets the dashed threshold lines, which are needed in every store range.
			FillGraphPaneC1Thresholds(dshCON, SubDatasets, gpGraph);
			
			if (dshCON.StoreRange == teNBM.RANGE_ALL_VALUES)// User has selected "Store all values" in conditional mode --> Connect the canters of the rect
			{
				FillGraphPaneC1ValuesAll(dshCON, SubDatasets, gpGraph);
			}
			else if (dshCON.StoreRange == teNBM.RANGE_FIRST_LAST)
			{
				FillGraphPaneC1ValuesFirstAndLast(dshCON, SubDatasets, gpGraph);
			}
		}
		
		/// <summary>
		/// Draws LFT values as steps on a positive time axis, one step per sub-dataset, converted
		/// with the EHP conversion from the dataset unit. The list must not be empty, since element
		/// 0 is read before any check.
		/// </summary>
		public static void FillGraphPaneLFT(CDatasetHeaderLFT dshLFT, List<CSubDataset> SubDatasets, GraphPane gpGraph)
		{
			teNBM eDisplay = dshLFT.TempGraphResultsDisplay;
			int nNoSubscans = SubDatasets.Count;
			CGraphicalObject[] objects = new CGraphicalObject[SubDatasets.Count];
			
			CSubDatasetLFT oldSubDataset = (CSubDatasetLFT)SubDatasets[0];
			CSubDatasetLFT subDataset;

			// The post-average modes start their first step at the first averaged value, so that
			// step is flat.
			double fPreviousValue = 1;
			if (eDisplay == teNBM.DSP_LFT_POSTAVG_RMS)
				fPreviousValue = dshLFT.TempPostAvgRmsValues[0];
			else if (eDisplay == teNBM.DSP_LFT_POSTAVG_MEAN)
				fPreviousValue = dshLFT.TempPostAvgMeanValues[0];

			int nIndex = 0;
			float fY;
			for (int i = 0; i < nNoSubscans; i++)
			{
				subDataset = (CSubDatasetLFT)SubDatasets[i];
				// Total field strength and median both plot the sub-dataset's Rss; the median
				// display differs only in the marker readout.
				if ((eDisplay == teNBM.DSP_LFT_TOTAL_FIELD_STRENGTH) || (eDisplay == teNBM.DSP_LFT_MEDIAN))
				{
					objects[nIndex] = new CGraphicalObjectStep();
					objects[nIndex].Pen = PenTrace1;
					fY = (float)CSharedObjects.UnitConversionEHP(oldSubDataset.Rss, dshLFT.Unit, dshLFT.TempUnit);
					objects[nIndex].Points[0] = new PointF(i * dshLFT.TimerInterval, fY);
					fY = (float)CSharedObjects.UnitConversionEHP(subDataset.Rss, dshLFT.Unit, dshLFT.TempUnit);
					objects[nIndex].Points[1] = new PointF((i + 1) * dshLFT.TimerInterval, fY);
					nIndex++;
				}
				
				if (eDisplay == teNBM.DSP_LFT_POSTAVG_RMS)
				{
					objects[nIndex] = new CGraphicalObjectStep();
					objects[nIndex].Pen = PenTrace1;
					fY = (float)CSharedObjects.UnitConversionEHP(fPreviousValue, dshLFT.Unit, dshLFT.TempUnit);
					objects[nIndex].Points[0] = new PointF(i * dshLFT.TimerInterval, fY);
					fY = (float)CSharedObjects.UnitConversionEHP(dshLFT.TempPostAvgRmsValues[i], dshLFT.Unit, dshLFT.TempUnit);
					objects[nIndex].Points[1] = new PointF((i + 1) * dshLFT.TimerInterval, fY);
					nIndex++;
					// Carried forward so each post-average step starts where the previous one
					// ended.
					fPreviousValue = dshLFT.TempPostAvgRmsValues[i];
				}

				if (eDisplay == teNBM.DSP_LFT_POSTAVG_MEAN)
				{
					objects[nIndex] = new CGraphicalObjectStep();
					objects[nIndex].Pen = PenTrace1;
					fY = (float)CSharedObjects.UnitConversionEHP(fPreviousValue, dshLFT.Unit, dshLFT.TempUnit);
					objects[nIndex].Points[0] = new PointF(i * dshLFT.TimerInterval, fY);
					fY = (float)CSharedObjects.UnitConversionEHP(dshLFT.TempPostAvgMeanValues[i], dshLFT.Unit, dshLFT.TempUnit);
					objects[nIndex].Points[1] = new PointF((i + 1) * dshLFT.TimerInterval, fY);
					nIndex++;
					fPreviousValue = dshLFT.TempPostAvgMeanValues[i];
				}
				oldSubDataset = subDataset;
			}

			// Shades the RMS averaging window from X 0 to TempPostAvgRmsTime. The Y limits are
			// converted from the field type's base unit, as in InitAxesEHP_OneY.
			if (eDisplay == teNBM.DSP_LFT_POSTAVG_RMS)
			{
				teNBM eEHPUnit = CSharedObjects.GetBaseUnitforEHPVal(dshLFT.FieldTyp);
				float y1, y2;
				CGraphicalObjectFilledRectangle r = new CGraphicalObjectFilledRectangle();
				r.Pen = new Pen(Color.FromArgb(128, 128, 128, 128));
				fY = (float)CSharedObjects.UnitConversionEHP(dshLFT.TempYMin, eEHPUnit, dshLFT.TempUnit);
				y1 = fY;
				fY = (float)CSharedObjects.UnitConversionEHP(dshLFT.TempYMax, eEHPUnit, dshLFT.TempUnit);
				y2 = fY;
				r.Points[0] = new PointF(0, y1);
				r.Points[1] = new PointF(dshLFT.TempPostAvgRmsTime, y2);
				gpGraph.AddGraphicalObjectsWithoutRefresh(new CGraphicalObjectFilledRectangle[] { r } );
			}
				
			// Same shading for the mean averaging window, ending at TempPostAvgMeanTime.
			if (eDisplay == teNBM.DSP_LFT_POSTAVG_MEAN)
			{
				teNBM eEHPUnit = CSharedObjects.GetBaseUnitforEHPVal(dshLFT.FieldTyp);
				float y1, y2;
				CGraphicalObjectFilledRectangle r = new CGraphicalObjectFilledRectangle();
				r.Pen = new Pen(Color.FromArgb(128, 128, 128, 128));
				fY = (float)CSharedObjects.UnitConversionEHP(dshLFT.TempYMin, eEHPUnit, dshLFT.TempUnit);
				y1 = fY;
				fY = (float)CSharedObjects.UnitConversionEHP(dshLFT.TempYMax, eEHPUnit, dshLFT.TempUnit);
				y2 = fY;
				r.Points[0] = new PointF(0, y1);
				r.Points[1] = new PointF(dshLFT.TempPostAvgMeanTime, y2);
				gpGraph.AddGraphicalObjectsWithoutRefresh(new CGraphicalObjectFilledRectangle[] { r });
			}
			
			// The steps are added after the shaded window.
			gpGraph.AddGraphicalObjectsWithoutRefresh(objects);
		}
		
		/// <summary>
		/// Draws an LFS spectrum as one polyline, point i at i·FrequResolution. Shading from X -1
		/// to (FirstValidBinOfSpectrum - 2)·FrequResolution greys out the lowest bins. Example:
		/// first valid bin 3 and resolution 0.5 shade up to 0.5.
		/// </summary>
		public static void FillGraphPaneLFS(CDatasetHeaderLFS dshLFS, List<CSubDataset> SubDatasets, GraphPane gpGraph)
		{
			teNBM eDisplay = dshLFS.TempGraphResultsDisplay;
			teNBM eEHPUnit;
			
			int nNoSubscans = SubDatasets.Count;

			CGraphicalObjectPolyLine colorData = new CGraphicalObjectPolyLine();
			colorData.Points = new PointF[nNoSubscans];
			colorData.Pen = PenTrace1;
			
			float y;
			
			for (int i = 0; i < nNoSubscans; i++)
			{
				y = (float)CSharedObjects.UnitConversionEHP(((CSubDatasetLFS)SubDatasets[i]).Spectrum, dshLFS.Unit, dshLFS.TempUnit);
				// X is frequency, bin index times resolution, so bin 0 sits at 0.
				colorData.Points[i].X = (float)(i * dshLFS.FrequResolution);
				colorData.Points[i].Y = y;
			}
			
			CGraphicalObjectFilledRectangle r = new CGraphicalObjectFilledRectangle();
			r.Pen = new Pen(Color.FromArgb(128, 128, 128, 128));
			eEHPUnit = CSharedObjects.GetBaseUnitforEHPVal(dshLFS.FieldTyp);
			float y1, y2;
			y = (float)CSharedObjects.UnitConversionEHP(dshLFS.TempYMin, eEHPUnit, dshLFS.TempUnit);
			y1 = y;
			y = (float)CSharedObjects.UnitConversionEHP(dshLFS.TempYMax, eEHPUnit, dshLFS.TempUnit);
			y2 = y;
			// The shaded area stops two bins below the first valid bin. The marker handler uses
			// the same offset: any index with index + 2 ≤ first valid bin is moved up to first
			// valid bin - 1.
			double freqX = (dshLFS.FirstValidBinOfSpectrum - 2) * dshLFS.FrequResolution;
			r.Points[0] = new PointF(-1, y1);
			r.Points[1] = new PointF((float)freqX, y2);
			gpGraph.AddGraphicalObjectsWithoutRefresh(new CGraphicalObjectFilledRectangle[] { r });
			// The rectangle is added before the polyline.
			gpGraph.AddGraphicalObjectWithoutRefresh(colorData);
		}

		/// <summary>
		/// Same drawing as FillGraphPaneLFS for standard-weighted spectra, reading CSubDatasetLFST
		/// entries.
		/// </summary>
		public static void FillGraphPaneLFP(CDatasetHeaderLFST dshLFP, List<CSubDataset> SubDatasets, GraphPane gpGraph)
		{
			teNBM eDisplay = dshLFP.TempGraphResultsDisplay;
			int nNoSubscans = SubDatasets.Count;
			CGraphicalObjectPolyLine colorData = new CGraphicalObjectPolyLine();
			colorData.Points = new PointF[nNoSubscans];
			colorData.Pen = PenTrace1;
			
			float y;
			
			for (int i = 0; i < nNoSubscans; i++)
			{
				y = (float)CSharedObjects.UnitConversionEHP(((CSubDatasetLFST)SubDatasets[i]).Spectrum, dshLFP.Unit, dshLFP.TempUnit);
				colorData.Points[i].X = (float)(i * dshLFP.FrequResolution);
				colorData.Points[i].Y = y;
			}
			
			CGraphicalObjectFilledRectangle r = new CGraphicalObjectFilledRectangle();
			r.Pen = new Pen(Color.FromArgb(128, 128, 128, 128));
			float y1, y2;
			teNBM eEHPUnit = CSharedObjects.GetBaseUnitforEHPVal(dshLFP.FieldTyp);
			y = (float)CSharedObjects.UnitConversionEHP(dshLFP.TempYMin, eEHPUnit, dshLFP.TempUnit);
			y1 = y;
			y = (float)CSharedObjects.UnitConversionEHP(dshLFP.TempYMax, eEHPUnit, dshLFP.TempUnit);
			y2 = y;
			// Same bin offset for the shaded area as in the LFS chart.
			double freqX = (dshLFP.FirstValidBinOfSpectrum - 2) * dshLFP.FrequResolution;
			r.Points[0] = new PointF(-1, y1);
			r.Points[1] = new PointF((float)freqX, y2);
			gpGraph.AddGraphicalObjectsWithoutRefresh(new CGraphicalObjectFilledRectangle[] { r });
			gpGraph.AddGraphicalObjectWithoutRefresh(colorData);
		}
		
		/// <summary>
		/// The non-update form: adds without refresh and removes nothing first.
		/// </summary>
		public static void FillGraphPaneWPH(CDatasetHeaderWPH dshWPH, List<CSubDataset> SubDatasets, GraphPane gpGraph)
		{
			FillGraphPaneWPH(dshWPH, SubDatasets, false, gpGraph);
		}

		/// <summary>
		/// Draws WPH history steps with the same X layout as HST. Only the maximum display mode
		/// produces steps; the update flag removes the old data objects after the last Y grid line,
		/// as for HST.
		/// </summary>
		public static void FillGraphPaneWPH(CDatasetHeaderWPH dshWPH, List<CSubDataset> SubDatasets, bool Update, GraphPane gpGraph)
		{
			teNBM eDisplay;
			int nNoSubscans, nIndLast;
			float fTimeInterval;
			float fHistoryDuration;
			
			if (Update)
			{
				int iLastIndex = gpGraph.LastIndexOfGraphicalObject(typeof(CGraphicalObjectYGridLine));
				gpGraph.RemoveAllGraphicalObjectsFromStartIndex(iLastIndex + 1);
			}
			
			// Checked after the removal, so an empty update leaves only the axes and grid.
			if (SubDatasets.Count < 1)
				return;
			
			eDisplay = dshWPH.TempGraphResultsDisplay;
			nNoSubscans = SubDatasets.Count;
			nIndLast = nNoSubscans - 1;
			fTimeInterval = (float)(dshWPH.Interval);
			// The duration comes from the header for the current count, so the history always ends
			// at X 0.
			fHistoryDuration = (float)dshWPH.GetDuration(nNoSubscans);
			
			CGraphicalObject[] objects = new CGraphicalObject[nNoSubscans];
			
			CSubDatasetWPH oldSubDataset = (CSubDatasetWPH)SubDatasets[0];
			CSubDatasetWPH subDataset;
			
			int nIndex = 0;
			float fX, fY;
			for (int i = 0; i < nNoSubscans; i++)
			{
				subDataset = (CSubDatasetWPH)SubDatasets[i];
				// The only trace for WPH data: RssMax, converted with the EHP conversion and drawn
				// with the first pen.
				if (eDisplay == teNBM.DSP_ONLY_AVG_MAX)
				{
					objects[nIndex] = new CGraphicalObjectStep();
					objects[nIndex].Pen = PenTrace1;
					fY = (float)CSharedObjects.UnitConversionEHP(oldSubDataset.RssMax, dshWPH.Unit, dshWPH.TempUnit);
					fX = -fHistoryDuration + i * fTimeInterval;
					objects[nIndex].Points[0] = new PointF(fX, fY);
					
					fY = (float)CSharedObjects.UnitConversionEHP(subDataset.RssMax, dshWPH.Unit, dshWPH.TempUnit);
					if (i == nIndLast)
						fX = 0;
					else
						fX = -fHistoryDuration + (i + 1) * fTimeInterval;
					objects[nIndex].Points[1] = new PointF(fX, fY);
					nIndex++;
				}
				
				oldSubDataset = subDataset;
			}
				
			if (Update)
				gpGraph.AddGraphicalObjects(objects);
			else
				gpGraph.AddGraphicalObjectsWithoutRefresh(objects);
		}

		/// <summary>
		/// Draws DCT steps like FillGraphPaneLFT but with HP01 conversion. The list must not be
		/// empty, since element 0 is read first.
		/// </summary>
		public static void FillGraphPaneDCT(CDatasetHeaderDCT dshDCT, List<CSubDataset> SubDatasets, GraphPane gpGraph)
		{
			teNBM eDisplay = dshDCT.TempGraphResultsDisplay;
			int nNoSubscans = SubDatasets.Count;
			CGraphicalObject[] objects = new CGraphicalObject[SubDatasets.Count];
			
			CSubDatasetDCT oldSubDataset = (CSubDatasetDCT)SubDatasets[0];
			CSubDatasetDCT subDataset;

			double fPreviousValue = 1;
			if (eDisplay == teNBM.DSP_LFT_POSTAVG_RMS)
				fPreviousValue = dshDCT.TempPostAvgRmsValues[0];
			else if (eDisplay == teNBM.DSP_LFT_POSTAVG_MEAN)
				fPreviousValue = dshDCT.TempPostAvgMeanValues[0];

			int nIndex = 0;
			float fY;
			for (int i = 0; i < nNoSubscans; i++)
			{
				subDataset = (CSubDatasetDCT)SubDatasets[i];
				if ((eDisplay == teNBM.DSP_LFT_TOTAL_FIELD_STRENGTH) || (eDisplay == teNBM.DSP_LFT_MEDIAN))
				{
					objects[nIndex] = new CGraphicalObjectStep();
					objects[nIndex].Pen = PenTrace1;
					// Raw totals are converted from each sub-dataset's own measurement range,
					// while the post-average values below are converted from the header unit.
					fY = (float)CSharedObjects.UnitConversionHP01(oldSubDataset.Total, oldSubDataset.MeasRangeTotal, dshDCT.TempUnit);
					objects[nIndex].Points[0] = new PointF(i * dshDCT.TimerInterval, fY);
					fY = (float)CSharedObjects.UnitConversionHP01(subDataset.Total, subDataset.MeasRangeTotal, dshDCT.TempUnit);
					objects[nIndex].Points[1] = new PointF((i + 1) * dshDCT.TimerInterval, fY);
					nIndex++;
				}
				
				if (eDisplay == teNBM.DSP_LFT_POSTAVG_RMS)
				{
					objects[nIndex] = new CGraphicalObjectStep();
					objects[nIndex].Pen = PenTrace1;
					// The post-average steps carry the previous averaged value forward, as in the
					// LFT chart.
					fY = (float)CSharedObjects.UnitConversionHP01(fPreviousValue, dshDCT.Unit, dshDCT.TempUnit);
					objects[nIndex].Points[0] = new PointF(i * dshDCT.TimerInterval, fY);
					fY = (float)CSharedObjects.UnitConversionHP01(dshDCT.TempPostAvgRmsValues[i], dshDCT.Unit, dshDCT.TempUnit);
					objects[nIndex].Points[1] = new PointF((i + 1) * dshDCT.TimerInterval, fY);
					nIndex++;
					fPreviousValue = dshDCT.TempPostAvgRmsValues[i];
				}

				if (eDisplay == teNBM.DSP_LFT_POSTAVG_MEAN)
				{
					objects[nIndex] = new CGraphicalObjectStep();
					objects[nIndex].Pen = PenTrace1;
					fY = (float)CSharedObjects.UnitConversionHP01(fPreviousValue, dshDCT.Unit, dshDCT.TempUnit);
					objects[nIndex].Points[0] = new PointF(i * dshDCT.TimerInterval, fY);
					fY = (float)CSharedObjects.UnitConversionHP01(dshDCT.TempPostAvgMeanValues[i], dshDCT.Unit, dshDCT.TempUnit);
					objects[nIndex].Points[1] = new PointF((i + 1) * dshDCT.TimerInterval, fY);
					nIndex++;
					fPreviousValue = dshDCT.TempPostAvgMeanValues[i];
				}
				oldSubDataset = subDataset;
			}

			if (eDisplay == teNBM.DSP_LFT_POSTAVG_RMS)
			{
				// The shaded window's Y limits use the field type's HP01 base unit, matching
				// InitAxes_HP01_OneY.
				teNBM eEHPUnit = CSharedObjects.GetBaseUnitforHP01Val(dshDCT.FieldTyp);
				float y1, y2;
				CGraphicalObjectFilledRectangle r = new CGraphicalObjectFilledRectangle();
				r.Pen = new Pen(Color.FromArgb(128, 128, 128, 128));
				fY = (float)CSharedObjects.UnitConversionHP01(dshDCT.TempYMin, eEHPUnit, dshDCT.TempUnit);
				y1 = fY;
				fY = (float)CSharedObjects.UnitConversionHP01(dshDCT.TempYMax, eEHPUnit, dshDCT.TempUnit);
				y2 = fY;
				r.Points[0] = new PointF(0, y1);
				r.Points[1] = new PointF(dshDCT.TempPostAvgRmsTime, y2);
				gpGraph.AddGraphicalObjectsWithoutRefresh(new CGraphicalObjectFilledRectangle[] { r } );
			}
				
			if (eDisplay == teNBM.DSP_LFT_POSTAVG_MEAN)
			{
				teNBM eEHPUnit = CSharedObjects.GetBaseUnitforHP01Val(dshDCT.FieldTyp);
				float y1, y2;
				CGraphicalObjectFilledRectangle r = new CGraphicalObjectFilledRectangle();
				r.Pen = new Pen(Color.FromArgb(128, 128, 128, 128));
				fY = (float)CSharedObjects.UnitConversionHP01(dshDCT.TempYMin, eEHPUnit, dshDCT.TempUnit);
				y1 = fY;
				fY = (float)CSharedObjects.UnitConversionHP01(dshDCT.TempYMax, eEHPUnit, dshDCT.TempUnit);
				y2 = fY;
				r.Points[0] = new PointF(0, y1);
				r.Points[1] = new PointF(dshDCT.TempPostAvgMeanTime, y2);
				gpGraph.AddGraphicalObjectsWithoutRefresh(new CGraphicalObjectFilledRectangle[] { r });
			}
			
			gpGraph.AddGraphicalObjectsWithoutRefresh(objects);
		}

		/// <summary>
		/// Resolves the marker on an HST chart. In order: snap to the left or right border, step
		/// with the arrow keys, find the nearest sub-dataset for a mouse move, or keep the stored
		/// index. The result is then pulled back into the visible range by one step, and the
		/// strings, stored Y, time and GPS data are read from that sub-dataset. The outputs are
		/// preset to empty so the early returns leave blank readouts.
		/// </summary>
		public static void HandleMarkerMovingHST(GraphPane sender, MarkerMovingEventArgs e, CDataset Dataset, out String MarkerTimeVal, out String Marker1Val, out String Marker2Val, out String Marker3Val, out teNBM eGPSFlag, out String GPSLatitude, out String GPSLongitude, out String GPSAltitude)
		{
			MarkerTimeVal = Marker1Val = Marker2Val = Marker3Val = GPSLatitude = GPSLongitude = GPSAltitude = string.Empty;
			eGPSFlag = teNBM.GPS_TRUE;
			
			// Returns with empty outputs if the dataset is not an HST dataset.
			if (Dataset.DatasetHeader.DatasetFineType != teNBM.HST)
				return; // Exit sub
			
			double fValue = 0;
			int nNoSubScans = Dataset.SubDatasets.Count;
			
			// Returns with empty outputs if the dataset has no sub-datasets.
			if (nNoSubScans == 0)
				return;
			
			CSubDatasetHST sub = null;
			CDatasetHeaderHST dshHST = (CDatasetHeaderHST)Dataset.DatasetHeader;
			
			// calculate subscan number(k), marker position(K), time(t) at marker position(K)
			// k = ((K-0.5+XMAX)div I) & X < K1 ---> C:Roundup(X/I)  & X >=K1 ---> C:Rounddown(X/I)
			// t = S + K                        & X < K1 ---> C             & X >=K1 ---> C
			int nIndex = 0;
			float fTimeInterval = (float)dshHST.Interval;
			float fHistoryDuration = (float)dshHST.GetDuration(nNoSubScans);
			// Positions left of the end of the first bin go to sub-dataset 0, with the marker at
			// that bin's right edge. A history no longer than one interval puts the marker at 0
			// instead.
			if (e.Point.X < -fHistoryDuration + fTimeInterval) // left border target is on the first bin
			{
				nIndex = 0;
				dshHST.TempMarker1SubIndex = nIndex;
				sub = (CSubDatasetHST)Dataset.SubDatasets[nIndex];
				if (fHistoryDuration > fTimeInterval)
					dshHST.TempMarker1X = -fHistoryDuration + fTimeInterval;
				else
					dshHST.TempMarker1X = 0;
			}
			else if (e.Point.X >= 0) // right border
			{
				// Positions at or right of 0 go to the last sub-dataset at X 0.
				nIndex = nNoSubScans - 1;
				dshHST.TempMarker1SubIndex = nIndex;
				sub = (CSubDatasetHST)Dataset.SubDatasets[nIndex];
				dshHST.TempMarker1X = 0;
			}
			else if (e.MoveMode == MarkerMovingEventArgs.teMode.LeftArrow)
			{
				// Steps one sub-dataset left, stopping at 0; the marker sits at the right edge of
				// the chosen bin.
				nIndex = dshHST.TempMarker1SubIndex - 1;
				if (nIndex < 0)
					nIndex = 0;
				dshHST.TempMarker1SubIndex = nIndex;
				dshHST.TempMarker1X = -fHistoryDuration + (nIndex + 1) * fTimeInterval;
				sub = (CSubDatasetHST)Dataset.SubDatasets[nIndex];
			}
			else if (e.MoveMode == MarkerMovingEventArgs.teMode.RightArrow)
			{
				// Steps one right, stopping at the last sub-dataset, whose marker is placed at
				// exactly 0.
				nIndex = dshHST.TempMarker1SubIndex + 1;
				if (nIndex >= nNoSubScans)
					nIndex = nNoSubScans - 1;
				dshHST.TempMarker1SubIndex = nIndex;
				if (nIndex == (nNoSubScans - 1))
					dshHST.TempMarker1X = 0;
				else
					dshHST.TempMarker1X = -fHistoryDuration + (nIndex + 1)  * fTimeInterval;
				sub = (CSubDatasetHST)Dataset.SubDatasets[nIndex];
			}
			else if (e.MoveMode == MarkerMovingEventArgs.teMode.Mouse) // any other positions inside the graph
			{
				// The first i with X < -duration + (i + 0.5)·interval picks sub-dataset i-1, and
				// the marker goes to its right edge. Example: duration 10, interval 2, X -6.5: i =
				// 1 gives -7 (no), i = 2 gives -5 (yes), so sub-dataset 1 and marker -6.
				float fHalfInterval = fTimeInterval / 2f;
				// The search starts at the middle index (integer half of the count) when the point
				// is in the right half, and at 1 otherwise.
				for (int i = ((e.Point.X < -fHistoryDuration + nNoSubScans / 2 * fTimeInterval) ? 1 : nNoSubScans / 2); i <= nNoSubScans; i++)
				{
					if (-fHistoryDuration + (i + 1) * fTimeInterval - fHalfInterval > e.Point.X)
					{
						dshHST.TempMarker1SubIndex = i - 1;
						if (i == nNoSubScans)
							dshHST.TempMarker1X = 0;
						else
							dshHST.TempMarker1X = -fHistoryDuration + i * fTimeInterval;
						sub = (CSubDatasetHST)Dataset.SubDatasets[i - 1];
						break;
					}
				}
			}
			else
			{
				// Any other move mode keeps the stored index and its stored X.
				sub = (CSubDatasetHST)Dataset.SubDatasets[dshHST.TempMarker1SubIndex];
			}
			
			// A marker left of the visible XMin moves one sub-dataset right; a marker right of
			// XMax moves one left. Only one step is taken, so it can still be outside after
			// zooming.
			if (dshHST.TempMarker1X < sender.XMin && dshHST.TempMarker1SubIndex < nNoSubScans - 1)
			{
				nIndex = ++dshHST.TempMarker1SubIndex;
				dshHST.TempMarker1X = -fHistoryDuration + (nIndex + 1) * fTimeInterval;
				sub = (CSubDatasetHST)Dataset.SubDatasets[nIndex];
			}
			else if (dshHST.TempMarker1X > sender.XMax && dshHST.TempMarker1SubIndex > 0)
			{
				nIndex = --dshHST.TempMarker1SubIndex;
				dshHST.TempMarker1X = -fHistoryDuration + (nIndex + 1) * fTimeInterval;
				sub = (CSubDatasetHST)Dataset.SubDatasets[nIndex];
			}
			
			// Each enabled trace overwrites TempMarker1Y and fValue. With all three traces the
			// order is min, average, max, so the returned point ends up on the maximum.
			if (dshHST.TempGraphResultsDisplay == teNBM.DSP_AVG_MIN_AND_MAX || dshHST.TempGraphResultsDisplay == teNBM.DSP_ONLY_AVG_MIN)
			{
				dshHST.TempMarker1Y = sub.RssMin;
				if (dshHST.IsShapedProbe)
				{
					fValue = sub.RssMin;
					Marker3Val = CSharedObjects.PercentValueToString(fValue);
				}
				else
				{
					fValue = CSharedObjects.UnitConversion(sub.RssMin, dshHST.Unit, dshHST.TempUnit);
					Marker3Val = CSharedObjects.TriadValueGraphToString(fValue, dshHST.TempUnit, dshHST.TempResultsFormat);
				}
			}
			if (dshHST.TempGraphResultsDisplay == teNBM.DSP_AVG_MIN_AND_MAX || dshHST.TempGraphResultsDisplay == teNBM.DSP_ONLY_AVG_AVG)
			{
				dshHST.TempMarker1Y = sub.RssAvg;
				if (dshHST.IsShapedProbe)
				{
					fValue = sub.RssAvg;
					Marker2Val = CSharedObjects.PercentValueToString(fValue);
				}
				else
				{
					fValue = CSharedObjects.UnitConversion(sub.RssAvg, dshHST.Unit, dshHST.TempUnit);
					Marker2Val = CSharedObjects.TriadValueGraphToString(fValue, dshHST.TempUnit, dshHST.TempResultsFormat);
				}
			}
			if (dshHST.TempGraphResultsDisplay == teNBM.DSP_AVG_MIN_AND_MAX || dshHST.TempGraphResultsDisplay == teNBM.DSP_ONLY_AVG_MAX)
			{
				dshHST.TempMarker1Y = sub.RssMax;
				if (dshHST.IsShapedProbe)
				{
					fValue = sub.RssMax;
					Marker1Val = CSharedObjects.PercentValueToString(fValue);
				}
				else
				{
					fValue = CSharedObjects.UnitConversion(sub.RssMax, dshHST.Unit, dshHST.TempUnit);
					Marker1Val = CSharedObjects.TriadValueGraphToString(fValue, dshHST.TempUnit, dshHST.TempResultsFormat);
				}
			}
			// In post-average mode the stored Y is in the dataset unit, while fValue and the
			// readout are in the display unit.
			if (dshHST.TempGraphResultsDisplay == teNBM.DISPLAY_POST_AVG)
			{
				if (dshHST.IsShapedProbe)
				{
					fValue = dshHST.TempPostAvgValues[dshHST.TempMarker1SubIndex];
					dshHST.TempMarker1Y = (float)fValue;
					Marker1Val = CSharedObjects.PercentValueToString(fValue);
				}
				else
				{
					dshHST.TempMarker1Y = (float)CSharedObjects.UnitConversion(dshHST.TempPostAvgValues[dshHST.TempMarker1SubIndex], teNBM.UNIT_V_PER_M, dshHST.Unit);
					fValue = CSharedObjects.UnitConversion(dshHST.TempPostAvgValues[dshHST.TempMarker1SubIndex], teNBM.UNIT_V_PER_M, dshHST.TempUnit);
					Marker1Val = CSharedObjects.TriadValueGraphToString(fValue, dshHST.TempUnit, dshHST.TempResultsFormat);
				}
			}
			// The int cast drops the fractional seconds. History X is at or below 0, so the time
			// is at or before StoringDateTime: -6.5 becomes -6 s.
			DateTime tDateTime = dshHST.StoringDateTime.AddSeconds((int)dshHST.TempMarker1X);
			MarkerTimeVal = tDateTime.ToString(CApplicationSettings.TimeFormat, CSharedObjects.DateTimeFormatInfo);
			eGPSFlag = sub.GPSFlag;
			GPSLatitude = CSharedObjects.LatitudeValueToString(sub.GPSLatitude, CApplicationSettings.GPSFormat);
			GPSLongitude = CSharedObjects.LongitudeValueToString(sub.GPSLongitude, CApplicationSettings.GPSFormat);
			// The altitude text gets the dictionary label appended after the number.
			GPSAltitude = CSharedObjects.GPSAltitudeToString(sub.GPSAltitude, CApplicationSettings.GPSAltitudeUnit) + CDictionary.GetDictionaryEntry("labelDSHeaderAltitude");
				
			// The point is moved to the resolved X and the display-unit value, and marked handled.
			e.Point = new PointF(dshHST.TempMarker1X, (float)fValue);
			e.Handled = true;
		}

		
		// the method handles the moves of the marker in a T1 Dataset (average, minimum, maximum inside the dataset)
		public static void HandleMarkerMovingT1(GraphPane sender, MarkerMovingEventArgs e, CDataset Dataset, out String MarkerTimeVal, out String Marker1Val, out String Marker2Val, out String Marker3Val, out teNBM eGPSFlag, out String GPSLatitude, out String GPSLongitude, out String GPSAltitude)
		{
			// Same resolution steps as HandleMarkerMovingHST on a positive time axis: sub-dataset
			// i has its marker at (i+1)·TimerInterval. Returns with empty outputs for non-T1 or
			// empty datasets.
			MarkerTimeVal = Marker1Val = Marker2Val = Marker3Val = GPSLatitude = GPSLongitude = GPSAltitude = string.Empty;
			eGPSFlag = teNBM.GPS_TRUE;
			
			if (Dataset.DatasetHeader.DatasetFineType != teNBM.T1)
				return; // Exit sub
			
			double fValue = 0;
			int nNoSubScans = Dataset.SubDatasets.Count;
			
			if (nNoSubScans == 0)
				return;
			
			CSubDatasetT1 sub = null;
			CDatasetHeaderTIM dshTIM = (CDatasetHeaderTIM)Dataset.DatasetHeader;
			
			// calculate subscan number(k), marker position(K), time(t) at marker position(K)
			// k = ((K-0.5+XMAX)div I) & X < K1 ---> C:Roundup(X/I)  & X >=K1 ---> C:Rounddown(X/I)
			// t = S + K                        & X < K1 ---> C             & X >=K1 ---> C
			int nIndex = 0;
			// Positions before the first interval go to sub-dataset 0 with the marker at one
			// interval.
			if (e.Point.X < dshTIM.TimerInterval) // left border target is on the first bin
			{
				nIndex = 0;
				dshTIM.TempMarker1SubIndex = nIndex;
				sub = (CSubDatasetT1)Dataset.SubDatasets[nIndex];
				dshTIM.TempMarker1X = dshTIM.TimerInterval;
			}
			else if (e.Point.X > nNoSubScans * dshTIM.TimerInterval) // right border
			{
				// Positions beyond count·interval go to the last sub-dataset at count·interval.
				nIndex = nNoSubScans - 1;
				dshTIM.TempMarker1SubIndex = nIndex;
				sub = (CSubDatasetT1)Dataset.SubDatasets[nIndex];
				dshTIM.TempMarker1X = nNoSubScans * dshTIM.TimerInterval;
			}
			else if (e.MoveMode == MarkerMovingEventArgs.teMode.LeftArrow)
			{
				nIndex = dshTIM.TempMarker1SubIndex - 1;
				if (nIndex < 0)
					nIndex = 0;
				dshTIM.TempMarker1SubIndex = nIndex;
				dshTIM.TempMarker1X = (nIndex + 1) * dshTIM.TimerInterval;
				sub = (CSubDatasetT1)Dataset.SubDatasets[nIndex];
			}
			else if (e.MoveMode == MarkerMovingEventArgs.teMode.RightArrow)
			{
				nIndex = dshTIM.TempMarker1SubIndex + 1;
				if (nIndex >= nNoSubScans)
					nIndex = nNoSubScans - 1;
				dshTIM.TempMarker1SubIndex = nIndex;
				dshTIM.TempMarker1X = (nIndex + 1) * dshTIM.TimerInterval;
				sub = (CSubDatasetT1)Dataset.SubDatasets[nIndex];
			}
			else if (e.MoveMode == MarkerMovingEventArgs.teMode.Mouse) // any other positions inside the graph
			{
				float fHalfInterval = dshTIM.TimerInterval / 2f;
				// With interval 2 and X 5: i = 1 tests 3, i = 2 tests 5 (not greater), i = 3 tests
				// 7, so sub-dataset 2 with the marker at 6, the right edge of 4..6.
				for (int i = ((e.Point.X < nNoSubScans / 2 * dshTIM.TimerInterval) ? 1 : nNoSubScans / 2); i <= nNoSubScans; i++)
				{
					if ((i + 1) * dshTIM.TimerInterval - fHalfInterval > e.Point.X)
					{
						dshTIM.TempMarker1SubIndex = i - 1;
						dshTIM.TempMarker1X = i * dshTIM.TimerInterval;
						sub = (CSubDatasetT1)Dataset.SubDatasets[i - 1];
						break;
					}
				}
			}
			else
			{
				sub = (CSubDatasetT1)Dataset.SubDatasets[dshTIM.TempMarker1SubIndex];
			}
			
			// The same single-step pull-back into the visible range as the HST handler.
			if (dshTIM.TempMarker1X < sender.XMin && dshTIM.TempMarker1SubIndex < nNoSubScans - 1)
			{
				nIndex = ++dshTIM.TempMarker1SubIndex;
				dshTIM.TempMarker1X = (nIndex + 1) * dshTIM.TimerInterval;
				sub = (CSubDatasetT1)Dataset.SubDatasets[nIndex];
			}
			else if (dshTIM.TempMarker1X > sender.XMax && dshTIM.TempMarker1SubIndex > 0)
			{
				nIndex = --dshTIM.TempMarker1SubIndex;
				dshTIM.TempMarker1X = (nIndex + 1) * dshTIM.TimerInterval;
				sub = (CSubDatasetT1)Dataset.SubDatasets[nIndex];
			}
			
			if (dshTIM.TempGraphResultsDisplay == teNBM.DSP_AVG_MIN_AND_MAX || dshTIM.TempGraphResultsDisplay == teNBM.DSP_ONLY_AVG_MIN)
			{
				dshTIM.TempMarker1Y = sub.RssMin;
				if (dshTIM.IsShapedProbe)
				{
					fValue = sub.RssMin;
					Marker3Val = CSharedObjects.PercentValueToString(fValue);
				}
				else
				{
					fValue = CSharedObjects.UnitConversion(sub.RssMin, dshTIM.Unit, dshTIM.TempUnit);
					Marker3Val = CSharedObjects.TriadValueGraphToString(fValue, dshTIM.TempUnit, dshTIM.TempResultsFormat);
				}
			}
			if (dshTIM.TempGraphResultsDisplay == teNBM.DSP_AVG_MIN_AND_MAX || dshTIM.TempGraphResultsDisplay == teNBM.DSP_ONLY_AVG_AVG)
			{
				dshTIM.TempMarker1Y = sub.RssAvg;
				if (dshTIM.IsShapedProbe)
				{
					fValue = sub.RssAvg;
					Marker2Val = CSharedObjects.PercentValueToString(fValue);
				}
				else
				{
					fValue = CSharedObjects.UnitConversion(sub.RssAvg, dshTIM.Unit, dshTIM.TempUnit);
					Marker2Val = CSharedObjects.TriadValueGraphToString(fValue, dshTIM.TempUnit, dshTIM.TempResultsFormat);
				}
			}
			if (dshTIM.TempGraphResultsDisplay == teNBM.DSP_AVG_MIN_AND_MAX || dshTIM.TempGraphResultsDisplay == teNBM.DSP_ONLY_AVG_MAX)
			{
				dshTIM.TempMarker1Y = sub.RssMax;
				if (dshTIM.IsShapedProbe)
				{
					fValue = sub.RssMax;
					Marker1Val = CSharedObjects.PercentValueToString(fValue);
				}
				else
				{
					fValue = CSharedObjects.UnitConversion(sub.RssMax, dshTIM.Unit, dshTIM.TempUnit);
					Marker1Val = CSharedObjects.TriadValueGraphToString(fValue, dshTIM.TempUnit, dshTIM.TempResultsFormat);
				}
			}
			if (dshTIM.TempGraphResultsDisplay == teNBM.DISPLAY_POST_AVG)
			{
				if (dshTIM.IsShapedProbe)
				{
					fValue = dshTIM.TempPostAvgValuesE[dshTIM.TempMarker1SubIndex];
					dshTIM.TempMarker1Y = (float)fValue;
					Marker1Val = CSharedObjects.PercentValueToString(fValue);
				}
				else
				{
					dshTIM.TempMarker1Y = (float)CSharedObjects.UnitConversion(dshTIM.TempPostAvgValuesE[dshTIM.TempMarker1SubIndex], teNBM.UNIT_V_PER_M, dshTIM.Unit);
					fValue = CSharedObjects.UnitConversion(dshTIM.TempPostAvgValuesE[dshTIM.TempMarker1SubIndex], teNBM.UNIT_V_PER_M, dshTIM.TempUnit);
					Marker1Val = CSharedObjects.TriadValueGraphToString(fValue, dshTIM.TempUnit, dshTIM.TempResultsFormat);
				}
			}
			// No int cast here, so fractional marker seconds are kept in the time readout.
			DateTime tDateTime = dshTIM.StoringDateTime.AddSeconds(dshTIM.TempMarker1X);
			MarkerTimeVal = tDateTime.ToString(CApplicationSettings.TimeFormat, CSharedObjects.DateTimeFormatInfo);
			eGPSFlag = sub.GPSFlag;
			GPSLatitude = CSharedObjects.LatitudeValueToString(sub.GPSLatitude, CApplicationSettings.GPSFormat);
			GPSLongitude = CSharedObjects.LongitudeValueToString(sub.GPSLongitude, CApplicationSettings.GPSFormat);
			GPSAltitude = CSharedObjects.GPSAltitudeToString(sub.GPSAltitude, CApplicationSettings.GPSAltitudeUnit) + CDictionary.GetDictionaryEntry("labelDSHeaderAltitude");
				
			e.Point = new PointF(dshTIM.TempMarker1X, (float)fValue);
			e.Handled = true;
		}

		
		// the methis handles the movement of the markers in a continuous conditional dataset
		public static void HandleMarkerMovingC1(GraphPane sender, MarkerMovingEventArgs e, CDataset Dataset, out String MarkerTimeVal, out String Marker1, out String Marker1Val)
		{
			// Resolves the marker on a conditional chart, where entries are spaced by their own
			// storing times, so the positions come from StoringTime / SampleRate rather than a
			// fixed interval. Only the level, an F/L tag and the time are returned; there are no
			// GPS outputs.
			MarkerTimeVal = string.Empty;
			Marker1 = string.Empty;
			Marker1Val = string.Empty;
			
			if (Dataset.DatasetHeader.DatasetFineType != teNBM.C1)
				return; // Exit sub
			
			int nNoSubScans = Dataset.SubDatasets.Count;
			
			if (nNoSubScans == 0)
				return;
			
			CSubDatasetC1 sub = null;
			double fValue;
			CDatasetHeaderCON dshCON = (CDatasetHeaderCON)Dataset.DatasetHeader;
			
			// calculate subscan number(k), marker position(K), time(t) at marker position(K)
			// k = ((K-0.5+XMAX)div I) & X < K1 ---> C:Roundup(X/I)  & X >=K1 ---> C:Rounddown(X/I)
			// t = S + K                        & X < K1 ---> C             & X >=K1 ---> C
			float sampleRate = dshCON.SampleRate;
			int nIndex = 0;
			
			// Left of the first entry snaps to entry 0.
			if (e.Point.X < ((CSubDatasetC1)Dataset.SubDatasets[0]).StoringTime / sampleRate) // left bordmarker (first line)
			{
				nIndex = 0;
				sub = (CSubDatasetC1)Dataset.SubDatasets[nIndex];
				dshCON.TempMarker1SubIndex = nIndex;
				dshCON.TempMarker1X = sub.StoringTime / sampleRate;
			}
			else if (e.Point.X > ((CSubDatasetC1)Dataset.SubDatasets[nNoSubScans - 1]).StoringTime / sampleRate) // right bordmarker (last line)
			{
				// Right of the last entry snaps to the last entry.
				nIndex = nNoSubScans - 1;
				dshCON.TempMarker1SubIndex = nIndex;
				sub = (CSubDatasetC1)Dataset.SubDatasets[nIndex];
				dshCON.TempMarker1X = sub.StoringTime / sampleRate;
			}
			else if (e.MoveMode == MarkerMovingEventArgs.teMode.LeftArrow) // move marker left
			{
				nIndex = dshCON.TempMarker1SubIndex - 1;
				if (nIndex < 0)
					nIndex = 0;
				dshCON.TempMarker1SubIndex = nIndex;
				sub = (CSubDatasetC1)Dataset.SubDatasets[nIndex];
				dshCON.TempMarker1X = sub.StoringTime / sampleRate;
			}
			else if (e.MoveMode == MarkerMovingEventArgs.teMode.RightArrow) // move marker right
			{
				nIndex = dshCON.TempMarker1SubIndex + 1;
				if (nIndex >= nNoSubScans)
					nIndex = nNoSubScans - 1;
				dshCON.TempMarker1SubIndex = nIndex;
				sub = (CSubDatasetC1)Dataset.SubDatasets[nIndex];
				dshCON.TempMarker1X = sub.StoringTime / sampleRate;
			}
			else if (e.MoveMode == MarkerMovingEventArgs.teMode.Mouse) // any other positions inside the graph
			{
				// start with the middle
				sub = (CSubDatasetC1)Dataset.SubDatasets[nNoSubScans / 2];
				// The middle entry's time decides whether the search starts at 1 or at the middle
				// index.
				float time1 = sub.StoringTime / sampleRate;
				
				// Picks the entry nearest to X by midpoint. Example: times 1, 2, 4, 8 and X 3.2
				// start at 1; the midpoints 1.5 and 3 are not greater, 6 is, so entry 2 at time 4
				// is chosen.
				int nStartIndex = (e.Point.X < time1 ? 1 : nNoSubScans / 2);
				float time2;
				for (int i = nStartIndex; i < nNoSubScans; i++)
				{
					sub = (CSubDatasetC1)Dataset.SubDatasets[i];
					float time0 = sub.StoringTime / sampleRate;
					sub = (CSubDatasetC1)Dataset.SubDatasets[i - 1];
					time2 = sub.StoringTime / sampleRate;
					// X before the midpoint between entries i-1 and i means entry i-1 is closer;
					// sub already holds entry i-1 here.
					if ((time0 + time2) / 2f > e.Point.X) // the point of click is between two subscans --> find the closest subscan
					{
						dshCON.TempMarker1SubIndex = i - 1;
						dshCON.TempMarker1X = sub.StoringTime / sampleRate;
						break;
					}
					else if (i == nNoSubScans - 1) // we are the end and there is no subscans --> take this
					{
						// No midpoint was greater by the last index, so the last entry is taken.
						dshCON.TempMarker1SubIndex = i;
						sub = (CSubDatasetC1)Dataset.SubDatasets[i];
						dshCON.TempMarker1X = sub.StoringTime / sampleRate;
					}
				}
			}
			else
			{
				sub = (CSubDatasetC1)Dataset.SubDatasets[dshCON.TempMarker1SubIndex];
			}
			
			// catch if the marker is outside the visible part of the graph
			if (dshCON.TempMarker1X < sender.XMin && dshCON.TempMarker1SubIndex < nNoSubScans - 1)
			{
				// The same one-step pull-back into the visible range, using the entry's storing
				// time as X.
				nIndex = ++dshCON.TempMarker1SubIndex;
				sub = (CSubDatasetC1)Dataset.SubDatasets[nIndex];
				dshCON.TempMarker1X = sub.StoringTime / sampleRate;
			}
			else if (dshCON.TempMarker1X > sender.XMax && dshCON.TempMarker1SubIndex > 0)
			{
				nIndex = --dshCON.TempMarker1SubIndex;
				sub = (CSubDatasetC1)Dataset.SubDatasets[nIndex];
				dshCON.TempMarker1X = sub.StoringTime / sampleRate;
			}
			
			// display levels
			if (dshCON.IsShapedProbe)
			{
				// A shaped probe shows a percentage; otherwise the level is converted and
				// formatted by TriadValueGraphToString.
				fValue = sub.Rss;
				Marker1Val = CSharedObjects.PercentValueToString(fValue);
			}
			else
			{
				fValue = CSharedObjects.UnitConversion(sub.Rss, dshCON.Unit, dshCON.TempUnit);
				Marker1Val = CSharedObjects.TriadValueGraphToString(fValue, dshCON.TempUnit, dshCON.TempResultsFormat);
			}
			// The label always starts with "Act:"; in first/last mode COUNT entries get " [F]" and
			// LENGTH entries get " [L]".
			Marker1 = "Act:";
			if (dshCON.StoreRange == teNBM.RANGE_FIRST_LAST)
			{
				if (sub.ConditionFlag == teNBM.CONDITIONAL_COUNT)
					Marker1 += " [F]";
				else if (sub.ConditionFlag == teNBM.CONDITIONAL_LENGTH)
					Marker1 += " [L]";
			}
			
			// time at marker
			DateTime tDateTime = dshCON.StoringDateTime.AddSeconds(dshCON.TempMarker1X);
			MarkerTimeVal = tDateTime.ToString(CApplicationSettings.TimeFormat, CSharedObjects.DateTimeFormatInfo);
			
			e.Point = new PointF(dshCON.TempMarker1X, (float)fValue);
			e.Handled = true;
		}
		
		public static void HandleMarkerMovingLFT(GraphPane sender, MarkerMovingEventArgs e, CDataset Dataset, out String MarkerTimeVal, out String Marker1Val, out String Marker2Val, out String Marker3Val)
		{
			MarkerTimeVal = Marker1Val = Marker2Val = Marker3Val = string.Empty;
			
			if (Dataset.DatasetHeader.DatasetFineType != teNBM.LFT)
				return; // Exit sub
			
			double fValue = 0;
			int nNoSubScans = Dataset.SubDatasets.Count;
			
			if (nNoSubScans == 0)
				return;
			
			CSubDatasetLFT sub = null;
			CDatasetHeaderLFT dshLFT = (CDatasetHeaderLFT)Dataset.DatasetHeader;
			
			// calculate subscan number(k), marker position(K), time(t) at marker position(K)
			// k = ((K-0.5+XMAX)div I) & X < K1 ---> C:Roundup(X/I)  & X >=K1 ---> C:Rounddown(X/I)
			// t = S + K                        & X < K1 ---> C             & X >=K1 ---> C
			int nIndex = 0;
			// LFT version of the timer handler: same border, arrow, mouse and pull-back rules with
			// markers at (i+1)·TimerInterval.
			if (e.Point.X < dshLFT.TimerInterval) // left border target is on the first bin
			{
				nIndex = 0;
				dshLFT.TempMarker1SubIndex = nIndex;
				sub = (CSubDatasetLFT)Dataset.SubDatasets[nIndex];
				dshLFT.TempMarker1X = dshLFT.TimerInterval;
			}
			else if (e.Point.X > nNoSubScans * dshLFT.TimerInterval) // right border
			{
				nIndex = nNoSubScans - 1;
				dshLFT.TempMarker1SubIndex = nIndex;
				sub = (CSubDatasetLFT)Dataset.SubDatasets[nIndex];
				dshLFT.TempMarker1X = nNoSubScans * dshLFT.TimerInterval;
			}
			else if (e.MoveMode == MarkerMovingEventArgs.teMode.LeftArrow)
			{
				nIndex = dshLFT.TempMarker1SubIndex - 1;
				if (nIndex < 0)
					nIndex = 0;
				dshLFT.TempMarker1SubIndex = nIndex;
				dshLFT.TempMarker1X = (nIndex + 1) * dshLFT.TimerInterval;
				sub = (CSubDatasetLFT)Dataset.SubDatasets[nIndex];
			}
			else if (e.MoveMode == MarkerMovingEventArgs.teMode.RightArrow)
			{
				nIndex = dshLFT.TempMarker1SubIndex + 1;
				if (nIndex >= nNoSubScans)
					nIndex = nNoSubScans - 1;
				dshLFT.TempMarker1SubIndex = nIndex;
				dshLFT.TempMarker1X = (nIndex + 1) *  dshLFT.TimerInterval;
				sub = (CSubDatasetLFT)Dataset.SubDatasets[nIndex];
			}
			else if (e.MoveMode == MarkerMovingEventArgs.teMode.Mouse) // any other positions inside the graph
			{
				float fHalfInterval = dshLFT.TimerInterval / 2f;
				for (int i = ((e.Point.X < nNoSubScans / 2 * dshLFT.TimerInterval) ? 1 : nNoSubScans / 2); i <= nNoSubScans; i++)
				{
					if ((i + 1) * dshLFT.TimerInterval - fHalfInterval > e.Point.X)
					{
						dshLFT.TempMarker1SubIndex = i - 1;
						dshLFT.TempMarker1X = i *  dshLFT.TimerInterval;
						sub = (CSubDatasetLFT)Dataset.SubDatasets[i - 1];
						break;
					}
				}
			}
			else
			{
				sub = (CSubDatasetLFT)Dataset.SubDatasets[dshLFT.TempMarker1SubIndex];
			}
			
			if (dshLFT.TempMarker1X < sender.XMin && dshLFT.TempMarker1SubIndex < nNoSubScans - 1)
			{
				nIndex = ++dshLFT.TempMarker1SubIndex;
				dshLFT.TempMarker1X = (nIndex + 1) * dshLFT.TimerInterval;
				sub = (CSubDatasetLFT)Dataset.SubDatasets[nIndex];
			}
			else if (dshLFT.TempMarker1X > sender.XMax && dshLFT.TempMarker1SubIndex > 0)
			{
				nIndex = --dshLFT.TempMarker1SubIndex;
				dshLFT.TempMarker1X = (nIndex + 1) * dshLFT.TimerInterval;
				sub = (CSubDatasetLFT)Dataset.SubDatasets[nIndex];
			}
			
			// Total field strength shows only the sub-dataset's Rss.
			if (dshLFT.TempGraphResultsDisplay == teNBM.DSP_LFT_TOTAL_FIELD_STRENGTH)
			{
				dshLFT.TempMarker1Y = sub.Rss;
				fValue = CSharedObjects.UnitConversionEHP(sub.Rss, dshLFT.Unit, dshLFT.TempUnit);
				Marker1Val = CSharedObjects.TriadValueGraphToString(fValue, dshLFT.TempUnit, dshLFT.TempResultsFormat);
			}
			// The median display shows the sub-dataset value in Marker1 and the header's current
			// median in Marker2; fValue ends on the median, so the returned point uses it.
			if (dshLFT.TempGraphResultsDisplay == teNBM.DSP_LFT_MEDIAN)
			{
				dshLFT.TempMarker1Y = sub.Rss;
				fValue = CSharedObjects.UnitConversionEHP(sub.Rss, dshLFT.Unit, dshLFT.TempUnit);
				Marker1Val = CSharedObjects.TriadValueGraphToString(fValue, dshLFT.TempUnit, dshLFT.TempResultsFormat);
				fValue = CSharedObjects.UnitConversionEHP(dshLFT.TempActMedianValue, dshLFT.Unit, dshLFT.TempUnit);
				Marker2Val = CSharedObjects.TriadValueGraphToString(fValue, dshLFT.TempUnit, dshLFT.TempResultsFormat);
			}
			// Post-average modes read the header arrays at the resolved index and convert them
			// with the EHP conversion from the dataset unit.
			if (dshLFT.TempGraphResultsDisplay == teNBM.DSP_LFT_POSTAVG_RMS)
			{
				dshLFT.TempMarker1Y = (float)dshLFT.TempPostAvgRmsValues[dshLFT.TempMarker1SubIndex];
				fValue = CSharedObjects.UnitConversionEHP(dshLFT.TempPostAvgRmsValues[dshLFT.TempMarker1SubIndex], dshLFT.Unit, dshLFT.TempUnit);
				Marker1Val = CSharedObjects.TriadValueGraphToString(fValue, dshLFT.TempUnit, dshLFT.TempResultsFormat);
			}
			if (dshLFT.TempGraphResultsDisplay == teNBM.DSP_LFT_POSTAVG_MEAN)
			{
				dshLFT.TempMarker1Y = (float)dshLFT.TempPostAvgMeanValues[dshLFT.TempMarker1SubIndex];
				fValue = CSharedObjects.UnitConversionEHP(dshLFT.TempPostAvgMeanValues[dshLFT.TempMarker1SubIndex], dshLFT.Unit, dshLFT.TempUnit);
				Marker1Val = CSharedObjects.TriadValueGraphToString(fValue, dshLFT.TempUnit, dshLFT.TempResultsFormat);
			}
			DateTime tDateTime = dshLFT.StoringDateTime.AddSeconds(dshLFT.TempMarker1X);
			MarkerTimeVal = tDateTime.ToString(CApplicationSettings.TimeFormat, CSharedObjects.DateTimeFormatInfo);
				
			e.Point = new PointF(dshLFT.TempMarker1X, (float)fValue);
			e.Handled = true;
		}
		
		public static void HandleMarkerMovingLFS(GraphPane sender, MarkerMovingEventArgs e, CDataset Dataset, out String MarkerFreqVal, out String Marker1Val, out String Marker2Val, out String Marker3Val)
		{
			MarkerFreqVal = Marker1Val = Marker2Val = Marker3Val = string.Empty;
			
			if (Dataset.DatasetHeader.DatasetFineType != teNBM.LFS)
				return; // Exit sub
			
			double fValue = 0;
			int nNoSubScans = Dataset.SubDatasets.Count;
			
			if (nNoSubScans == 0)
				return;
			
			CSubDatasetLFS sub = null;
			CDatasetHeaderLFS dshLFS = (CDatasetHeaderLFS)Dataset.DatasetHeader;
			
			// nIndex starts at the stored index so the first-valid-bin snap below works even when
			// no other step set it.
			int nIndex = dshLFS.TempMarker1SubIndex;
			
			// calculate subscan number(k), marker position(K), marker value v(K)
			// k = (K + 0.5) div I
			// v = S + (I * k)
			int nMarkerTempIndex = -1;
			// Spectrum markers sit on bin k at k·FrequResolution, not at a right edge as on time
			// charts.
			int k;
			// Anything left of the first resolution step goes to bin 0 at X 0.
			if (e.Point.X < dshLFS.FrequResolution) // left border target is on the first bin
			{
				k = 0;
				dshLFS.TempMarker1SubIndex = k;
				sub = (CSubDatasetLFS)Dataset.SubDatasets[k];
				nMarkerTempIndex = k;
				dshLFS.TempMarker1X = 0;
			}
			else if (e.Point.X >= (nNoSubScans - 1) * dshLFS.FrequResolution) // right border
			{
				// At or beyond the last bin's X, the last bin is taken.
				k = nNoSubScans - 1;
				dshLFS.TempMarker1SubIndex = k;
				sub = (CSubDatasetLFS)Dataset.SubDatasets[k];
				nMarkerTempIndex = k;
				dshLFS.TempMarker1X = k * (float)dshLFS.FrequResolution;
			}
			else if (e.MoveMode == MarkerMovingEventArgs.teMode.LeftArrow)
			{
				k = dshLFS.TempMarker1SubIndex - 1;
				if (k < 0)
					k = 0;
				dshLFS.TempMarker1SubIndex = k;
				dshLFS.TempMarker1X = k * (float)dshLFS.FrequResolution;
				sub = (CSubDatasetLFS)Dataset.SubDatasets[k];
				nMarkerTempIndex = k;
			}
			else if (e.MoveMode == MarkerMovingEventArgs.teMode.RightArrow)
			{
				k = dshLFS.TempMarker1SubIndex + 1;
				if (k >= nNoSubScans)
					k = nNoSubScans - 1;
				dshLFS.TempMarker1SubIndex = k;
				dshLFS.TempMarker1X = k * (float)dshLFS.FrequResolution;
				sub = (CSubDatasetLFS)Dataset.SubDatasets[k];
				nMarkerTempIndex = k;
			}
			else if (e.MoveMode == MarkerMovingEventArgs.teMode.Mouse) // any other positions inside the graph
			{
				// The first i with X < (i + 0.5)·resolution picks bin i-1 at (i-1)·resolution.
				// Example: resolution 0.5 and X 1.3 fail at i = 1 (0.75) and i = 2 (1.25), pass at
				// i = 3, giving bin 2 at 1.0.
				float fHalfInterval = (float)dshLFS.FrequResolution / 2f;
				// Starts at the middle bin (integer half of the count) when X is in the right
				// half.
				for (int i = ((e.Point.X < (nNoSubScans / 2 * dshLFS.FrequResolution)) ? 1 : (nNoSubScans / 2)); i <= nNoSubScans; i++)
				{
					if ((i +1) * dshLFS.FrequResolution - fHalfInterval > e.Point.X)
					{
						dshLFS.TempMarker1SubIndex = i - 1;
						dshLFS.TempMarker1X = (i - 1) * (float)dshLFS.FrequResolution;
						sub = (CSubDatasetLFS)Dataset.SubDatasets[i - 1];
						nMarkerTempIndex = i - 1;
						break;
					}
				}
			}
			else
			{
				sub = (CSubDatasetLFS)Dataset.SubDatasets[dshLFS.TempMarker1SubIndex];
				nMarkerTempIndex = dshLFS.TempMarker1SubIndex;
			}
			
			// The same single-step pull-back into the visible range, using bin index times
			// resolution.
			if (dshLFS.TempMarker1X < sender.XMin && dshLFS.TempMarker1SubIndex < nNoSubScans - 1)
			{
				nIndex = ++dshLFS.TempMarker1SubIndex;
				dshLFS.TempMarker1X = nIndex * (float)dshLFS.FrequResolution;
				sub = (CSubDatasetLFS)Dataset.SubDatasets[nIndex];
				nMarkerTempIndex = nIndex;
			}
			else if (dshLFS.TempMarker1X > sender.XMax && dshLFS.TempMarker1SubIndex > 0)
			{
				nIndex = --dshLFS.TempMarker1SubIndex;
				dshLFS.TempMarker1X = nIndex * (float)dshLFS.FrequResolution;
				sub = (CSubDatasetLFS)Dataset.SubDatasets[nIndex];
				nMarkerTempIndex = nIndex;
			}
			
			// Bins whose index + 2 is at most FirstValidBinOfSpectrum lie in the shaded region and
			// are moved to FirstValidBinOfSpectrum - 1. Example: first valid 3 moves bins 0 and 1
			// to bin 2. A temp index still at -1, when no branch set it, also triggers this
			// whenever the first valid bin is at least 1.
			if (nMarkerTempIndex + 2 <= dshLFS.FirstValidBinOfSpectrum)
			{
				dshLFS.TempMarker1SubIndex = nIndex = dshLFS.FirstValidBinOfSpectrum - 1;
				dshLFS.TempMarker1X = nIndex * (float)dshLFS.FrequResolution;
				sub = (CSubDatasetLFS)Dataset.SubDatasets[nIndex];
			}
			
			dshLFS.TempMarker1Y = sub.Spectrum;
			fValue = CSharedObjects.UnitConversionEHP(sub.Spectrum, dshLFS.Unit, dshLFS.TempUnit);
			Marker1Val = CSharedObjects.TriadValueGraphToString(fValue, dshLFS.TempUnit, dshLFS.TempResultsFormat);
				
			// The frequency readout is formatted against the span, from the resolved X.
			MarkerFreqVal = CSharedObjects.FreqToVariableTriadStringEHP(dshLFS.Span, dshLFS.TempMarker1X);
			
			e.Point = new PointF(dshLFS.TempMarker1X, (float)fValue);
			e.Handled = true;
		}

		public static void HandleMarkerMovingLFP(GraphPane sender, MarkerMovingEventArgs e, CDataset Dataset, out String MarkerFreqVal, out String Marker1Val, out String Marker2Val, out String Marker3Val)
		{
			MarkerFreqVal = Marker1Val = Marker2Val = Marker3Val = string.Empty;
			
			if (Dataset.DatasetHeader.DatasetFineType != teNBM.LFP)
				return; // Exit sub
			
			double fValue = 0;
			int nNoSubScans = Dataset.SubDatasets.Count;
			
			if (nNoSubScans == 0)
				return;
			
			CSubDatasetLFST sub = null;
			CDatasetHeaderLFST dshLFP = (CDatasetHeaderLFST)Dataset.DatasetHeader;
			
			// Same resolution and first-valid-bin snap as HandleMarkerMovingLFS, for
			// standard-weighted spectra.
			int nIndex = dshLFP.TempMarker1SubIndex;
			
			// calculate subscan number(k), marker position(K), marker value v(K)
			// k = (K + 0.5) div I
			// v = S + (I * k)
			int nMarkerTempIndex = -1;
			int k;
			if (e.Point.X < dshLFP.FrequResolution) // left border target is on the first bin
			{
				k = 0;
				dshLFP.TempMarker1SubIndex = k;
				sub = (CSubDatasetLFST)Dataset.SubDatasets[k];
				nMarkerTempIndex = k;
				dshLFP.TempMarker1X = 0;
			}
			else if (e.Point.X >= (nNoSubScans - 1) * dshLFP.FrequResolution) // right border
			{
				k = nNoSubScans - 1;
				dshLFP.TempMarker1SubIndex = k;
				sub = (CSubDatasetLFST)Dataset.SubDatasets[k];
				nMarkerTempIndex = k;
				dshLFP.TempMarker1X = k * (float)dshLFP.FrequResolution;
			}
			else if (e.MoveMode == MarkerMovingEventArgs.teMode.LeftArrow)
			{
				k = dshLFP.TempMarker1SubIndex - 1;
				if (k < 0)
					k = 0;
				dshLFP.TempMarker1SubIndex = k;
				dshLFP.TempMarker1X = k * (float)dshLFP.FrequResolution;
				sub = (CSubDatasetLFST)Dataset.SubDatasets[k];
				nMarkerTempIndex = k;
			}
			else if (e.MoveMode == MarkerMovingEventArgs.teMode.RightArrow)
			{
				k = dshLFP.TempMarker1SubIndex + 1;
				if (k >= nNoSubScans)
					k = nNoSubScans - 1;
				dshLFP.TempMarker1SubIndex = k;
				dshLFP.TempMarker1X = k * (float)dshLFP.FrequResolution;
				sub = (CSubDatasetLFST)Dataset.SubDatasets[k];
				nMarkerTempIndex = k;
			}
			else if (e.MoveMode == MarkerMovingEventArgs.teMode.Mouse) // any other positions inside the graph
			{
				float fHalfInterval = (float)dshLFP.FrequResolution / 2f;
				for (int i = ((e.Point.X < (nNoSubScans / 2 * dshLFP.FrequResolution)) ? 1 : (nNoSubScans / 2)); i <= nNoSubScans; i++)
				{
					if ((i +1) * dshLFP.FrequResolution - fHalfInterval > e.Point.X)
					{
						dshLFP.TempMarker1SubIndex = i - 1;
						dshLFP.TempMarker1X =  (i - 1) * (float)dshLFP.FrequResolution;
						sub = (CSubDatasetLFST)Dataset.SubDatasets[i - 1];
						nMarkerTempIndex = i - 1;
						break;
					}
				}
			}
			else
			{
				sub = (CSubDatasetLFST)Dataset.SubDatasets[dshLFP.TempMarker1SubIndex];
				nMarkerTempIndex = dshLFP.TempMarker1SubIndex;
			}
			
			if (dshLFP.TempMarker1X < sender.XMin && dshLFP.TempMarker1SubIndex < nNoSubScans - 1)
			{
				nIndex = ++dshLFP.TempMarker1SubIndex;
				dshLFP.TempMarker1X = nIndex * (float)dshLFP.FrequResolution;
				sub = (CSubDatasetLFST)Dataset.SubDatasets[nIndex];
				nMarkerTempIndex = nIndex;
			}
			else if (dshLFP.TempMarker1X > sender.XMax && dshLFP.TempMarker1SubIndex > 0)
			{
				nIndex = --dshLFP.TempMarker1SubIndex;
				dshLFP.TempMarker1X = nIndex * (float)dshLFP.FrequResolution;
				sub = (CSubDatasetLFST)Dataset.SubDatasets[nIndex];
				nMarkerTempIndex = nIndex;
			}
			
			// Bins hidden under the shaded low-frequency area are moved to the first shown bin, as
			// in the LFS handler.
			if (nMarkerTempIndex + 2 <= dshLFP.FirstValidBinOfSpectrum)
			{
				dshLFP.TempMarker1SubIndex = nIndex = dshLFP.FirstValidBinOfSpectrum - 1;
				dshLFP.TempMarker1X = nIndex * (float)dshLFP.FrequResolution;
				sub = (CSubDatasetLFST)Dataset.SubDatasets[nIndex];
			}
			
			dshLFP.TempMarker1Y = sub.Spectrum;
			fValue = CSharedObjects.UnitConversionEHP(sub.Spectrum, dshLFP.Unit, dshLFP.TempUnit);
			Marker1Val = CSharedObjects.TriadValueGraphToString(fValue, dshLFP.TempUnit, dshLFP.TempResultsFormat);
				
			MarkerFreqVal = CSharedObjects.FreqToVariableTriadStringEHP(dshLFP.Span, dshLFP.TempMarker1X);

			e.Point = new PointF(dshLFP.TempMarker1X, (float)fValue);
			e.Handled = true;
		}

		public static void HandleMarkerMovingWPH(GraphPane sender, MarkerMovingEventArgs e, CDataset Dataset, out String MarkerTimeVal, out String Marker1Val, out String Marker2Val, out String Marker3Val, out teNBM eGPSFlag, out  String GPSLatitude, out  String GPSLongitude, out  String GPSAltitude)
		{
			MarkerTimeVal = Marker1Val = Marker2Val = Marker3Val = GPSLatitude = GPSLongitude = GPSAltitude = string.Empty;
			eGPSFlag = teNBM.GPS_TRUE;
			
			if (Dataset.DatasetHeader.DatasetFineType != teNBM.WPH &&
			    Dataset.DatasetHeader.DatasetFineType != teNBM.WPH2)
				return; // Exit sub
			
			double fValue = 0;
			int nNoSubScans = Dataset.SubDatasets.Count;
			
			if (nNoSubScans == 0)
				return;
			
			CSubDatasetWPH sub = null;
			CDatasetHeaderWPH dshWPH = (CDatasetHeaderWPH)Dataset.DatasetHeader;
			
			// calculate subscan number(k), marker position(K), time(t) at marker position(K)
			// k = ((K-0.5+XMAX)div I) & X < K1 ---> C:Roundup(X/I)  & X >=K1 ---> C:Rounddown(X/I)
			// t = S + K                        & X < K1 ---> C             & X >=K1 ---> C
			int nIndex = 0;
			// WPH and WPH2 datasets use the HST history layout ending at X 0, and so the same
			// border, arrow, mouse and pull-back rules.
			float fTimeInterval = (float)dshWPH.Interval;
			float fHistoryDuration = (float)dshWPH.GetDuration(nNoSubScans);
			if (e.Point.X < -fHistoryDuration + fTimeInterval) // left border target is on the first bin
			{
				nIndex = 0;
				dshWPH.TempMarker1SubIndex = nIndex;
				sub = (CSubDatasetWPH)Dataset.SubDatasets[nIndex];
				if (fHistoryDuration > fTimeInterval)
					dshWPH.TempMarker1X = -fHistoryDuration + fTimeInterval;
				else
					dshWPH.TempMarker1X = 0;
			}
			else if (e.Point.X >= 0) // right border
			{
				nIndex = nNoSubScans - 1;
				dshWPH.TempMarker1SubIndex = nIndex;
				sub = (CSubDatasetWPH)Dataset.SubDatasets[nIndex];
				dshWPH.TempMarker1X = 0;
			}
			else if (e.MoveMode == MarkerMovingEventArgs.teMode.LeftArrow)
			{
				nIndex = dshWPH.TempMarker1SubIndex - 1;
				if (nIndex < 0)
					nIndex = 0;
				dshWPH.TempMarker1SubIndex = nIndex;
				dshWPH.TempMarker1X = -fHistoryDuration + (nIndex + 1) * fTimeInterval;
				sub = (CSubDatasetWPH)Dataset.SubDatasets[nIndex];
			}
			else if (e.MoveMode == MarkerMovingEventArgs.teMode.RightArrow)
			{
				nIndex = dshWPH.TempMarker1SubIndex + 1;
				if (nIndex >= nNoSubScans)
					nIndex = nNoSubScans - 1;
				dshWPH.TempMarker1SubIndex = nIndex;
				if (nIndex == (nNoSubScans - 1))
					dshWPH.TempMarker1X = 0;
				else
					dshWPH.TempMarker1X = -fHistoryDuration + (nIndex + 1)  * fTimeInterval;
				sub = (CSubDatasetWPH)Dataset.SubDatasets[nIndex];
			}
			else if (e.MoveMode == MarkerMovingEventArgs.teMode.Mouse) // any other positions inside the graph
			{
				float fHalfInterval = fTimeInterval / 2f;
				int start;
				// The same half-way start choice as the HST handler, written with an explicit
				// variable.
				if (e.Point.X < -fHistoryDuration + nNoSubScans / 2 * fTimeInterval)
					start = 1;
				else
					start = nNoSubScans / 2;

				for (int i = start; i <= nNoSubScans; i++)
				{
					if (-fHistoryDuration + (i + 1) * fTimeInterval - fHalfInterval > e.Point.X)
					{
						dshWPH.TempMarker1SubIndex = i - 1;
						if (i == nNoSubScans)
							dshWPH.TempMarker1X = 0;
						else
							dshWPH.TempMarker1X = -fHistoryDuration + i * fTimeInterval;
						sub = (CSubDatasetWPH)Dataset.SubDatasets[i - 1];
						break;
					}
				}
			}
			else
			{
				sub = (CSubDatasetWPH)Dataset.SubDatasets[dshWPH.TempMarker1SubIndex];
			}
			
			if (dshWPH.TempMarker1X < sender.XMin && dshWPH.TempMarker1SubIndex < nNoSubScans - 1)
			{
				nIndex = ++dshWPH.TempMarker1SubIndex;
				dshWPH.TempMarker1X = -fHistoryDuration + (nIndex + 1) * fTimeInterval;
				sub = (CSubDatasetWPH)Dataset.SubDatasets[nIndex];
			}
			else if (dshWPH.TempMarker1X > sender.XMax && dshWPH.TempMarker1SubIndex > 0)
			{
				nIndex = --dshWPH.TempMarker1SubIndex;
				dshWPH.TempMarker1X = -fHistoryDuration + (nIndex + 1) * fTimeInterval;
				sub = (CSubDatasetWPH)Dataset.SubDatasets[nIndex];
			}
			
			// Only the maximum display mode sets a value; in any other mode fValue stays 0 and the
			// returned point sits at Y 0.
			if (dshWPH.TempGraphResultsDisplay == teNBM.DSP_ONLY_AVG_MAX)
			{
				dshWPH.TempMarker1Y = sub.RssMax;
				if (dshWPH.IsShapedProbe)
				{
					fValue = sub.RssMax;
					Marker1Val = CSharedObjects.PercentValueToString(fValue);
				}
				else
				{
					fValue = CSharedObjects.UnitConversionEHP(sub.RssMax, dshWPH.Unit, dshWPH.TempUnit);
					Marker1Val = CSharedObjects.TriadValueGraphToString(fValue, dshWPH.TempUnit, dshWPH.TempResultsFormat);
				}
			}

			// Truncated to whole seconds before adding, as in the HST handler.
			DateTime tDateTime = dshWPH.StoringDateTime.AddSeconds((int)dshWPH.TempMarker1X);
			MarkerTimeVal = tDateTime.ToString(CApplicationSettings.TimeFormat, CSharedObjects.DateTimeFormatInfo);
			eGPSFlag = sub.GPSFlag;
			GPSLatitude = CSharedObjects.LatitudeValueToString(sub.GPSLatitude, CApplicationSettings.GPSFormat);
			GPSLongitude = CSharedObjects.LongitudeValueToString(sub.GPSLongitude, CApplicationSettings.GPSFormat);
			GPSAltitude = CSharedObjects.GPSAltitudeToString(sub.GPSAltitude, CApplicationSettings.GPSAltitudeUnit) + CDictionary.GetDictionaryEntry("labelDSHeaderAltitude");
				
			e.Point = new PointF(dshWPH.TempMarker1X, (float)fValue);
			e.Handled = true;
		}

		public static void HandleMarkerMovingDCT(GraphPane sender, MarkerMovingEventArgs e, CDataset Dataset, out String MarkerTimeVal, out String Marker1Val, out String Marker2Val, out String Marker3Val)
		{
			MarkerTimeVal = Marker1Val = Marker2Val = Marker3Val = string.Empty;
			
			// Accepts both DCT variants; every other dataset type returns empty outputs.
			if ((Dataset.DatasetHeader.DatasetFineType != teNBM.DCT_FIR) &&
			    (Dataset.DatasetHeader.DatasetFineType != teNBM.DCT_FFT))
				return; // Exit sub
			
			double fValue = 0;
			int nNoSubScans = Dataset.SubDatasets.Count;
			
			if (nNoSubScans == 0)
				return;
			
			CSubDatasetDCT sub = null;
			CDatasetHeaderDCT dshDCT = (CDatasetHeaderDCT)Dataset.DatasetHeader;
			
			// calculate subscan number(k), marker position(K), time(t) at marker position(K)
			// k = ((K-0.5+XMAX)div I) & X < K1 ---> C:Roundup(X/I)  & X >=K1 ---> C:Rounddown(X/I)
			// t = S + K                        & X < K1 ---> C             & X >=K1 ---> C
			int nIndex = 0;
			if (e.Point.X < dshDCT.TimerInterval) // left border target is on the first bin
			{
				nIndex = 0;
				dshDCT.TempMarker1SubIndex = nIndex;
				sub = (CSubDatasetDCT)Dataset.SubDatasets[nIndex];
				dshDCT.TempMarker1X = dshDCT.TimerInterval;
			}
			else if (e.Point.X > nNoSubScans * dshDCT.TimerInterval) // right border
			{
				nIndex = nNoSubScans - 1;
				dshDCT.TempMarker1SubIndex = nIndex;
				sub = (CSubDatasetDCT)Dataset.SubDatasets[nIndex];
				dshDCT.TempMarker1X = nNoSubScans * dshDCT.TimerInterval;
			}
			else if (e.MoveMode == MarkerMovingEventArgs.teMode.LeftArrow)
			{
				nIndex = dshDCT.TempMarker1SubIndex - 1;
				if (nIndex < 0)
					nIndex = 0;
				dshDCT.TempMarker1SubIndex = nIndex;
				dshDCT.TempMarker1X = (nIndex + 1) * dshDCT.TimerInterval;
				sub = (CSubDatasetDCT)Dataset.SubDatasets[nIndex];
			}
			else if (e.MoveMode == MarkerMovingEventArgs.teMode.RightArrow)
			{
				nIndex = dshDCT.TempMarker1SubIndex + 1;
				if (nIndex >= nNoSubScans)
					nIndex = nNoSubScans - 1;
				dshDCT.TempMarker1SubIndex = nIndex;
				dshDCT.TempMarker1X = (nIndex + 1) * dshDCT.TimerInterval;
				sub = (CSubDatasetDCT)Dataset.SubDatasets[nIndex];
			}
			else if (e.MoveMode == MarkerMovingEventArgs.teMode.Mouse) // any other positions inside the graph
			{
				float fHalfInterval = dshDCT.TimerInterval / 2f;
				for (int i = ((e.Point.X < nNoSubScans / 2 * dshDCT.TimerInterval) ? 1 : nNoSubScans / 2); i <= nNoSubScans; i++)
				{
					if ((i + 1) * dshDCT.TimerInterval - fHalfInterval > e.Point.X)
					{
						dshDCT.TempMarker1SubIndex = i - 1;
						dshDCT.TempMarker1X = i * dshDCT.TimerInterval;
						sub = (CSubDatasetDCT)Dataset.SubDatasets[i - 1];
						break;
					}
				}
			}
			else
			{
				sub = (CSubDatasetDCT)Dataset.SubDatasets[dshDCT.TempMarker1SubIndex];
			}
			
			if (dshDCT.TempMarker1X < sender.XMin && dshDCT.TempMarker1SubIndex < nNoSubScans - 1)
			{
				nIndex = ++dshDCT.TempMarker1SubIndex;
				dshDCT.TempMarker1X = (nIndex + 1) * dshDCT.TimerInterval;
				sub = (CSubDatasetDCT)Dataset.SubDatasets[nIndex];
			}
			else if (dshDCT.TempMarker1X > sender.XMax && dshDCT.TempMarker1SubIndex > 0)
			{
				nIndex = --dshDCT.TempMarker1SubIndex;
				dshDCT.TempMarker1X = (nIndex + 1) * dshDCT.TimerInterval;
				sub = (CSubDatasetDCT)Dataset.SubDatasets[nIndex];
			}
			
			// Raw totals are converted from the sub-dataset's own measurement range, while
			// TempMarker1Y keeps the unconverted total.
			if (dshDCT.TempGraphResultsDisplay == teNBM.DSP_LFT_TOTAL_FIELD_STRENGTH)
			{
				dshDCT.TempMarker1Y = sub.Total;
				fValue = CSharedObjects.UnitConversionHP01(sub.Total, sub.MeasRangeTotal, dshDCT.TempUnit);
				Marker1Val = CSharedObjects.TriadValueGraphToString(fValue, dshDCT.TempUnit, dshDCT.TempResultsFormat);
			}
			if (dshDCT.TempGraphResultsDisplay == teNBM.DSP_LFT_MEDIAN)
			{
				dshDCT.TempMarker1Y = sub.Total;
				fValue = CSharedObjects.UnitConversionHP01(sub.Total, sub.MeasRangeTotal, dshDCT.TempUnit);
				Marker1Val = CSharedObjects.TriadValueGraphToString(fValue, dshDCT.TempUnit, dshDCT.TempResultsFormat);
				// Marker2 shows the header's current median, converted from the header unit rather
				// than the sub-dataset range.
				fValue = CSharedObjects.UnitConversionHP01(dshDCT.TempActMedianValue, dshDCT.Unit, dshDCT.TempUnit);
				Marker2Val = CSharedObjects.TriadValueGraphToString(fValue, dshDCT.TempUnit, dshDCT.TempResultsFormat);
			}
			if (dshDCT.TempGraphResultsDisplay == teNBM.DSP_LFT_POSTAVG_RMS)
			{
				dshDCT.TempMarker1Y = (float)dshDCT.TempPostAvgRmsValues[dshDCT.TempMarker1SubIndex];
				fValue = CSharedObjects.UnitConversionHP01(dshDCT.TempPostAvgRmsValues[dshDCT.TempMarker1SubIndex], dshDCT.Unit, dshDCT.TempUnit);
				Marker1Val = CSharedObjects.TriadValueGraphToString(fValue, dshDCT.TempUnit, dshDCT.TempResultsFormat);
			}
			if (dshDCT.TempGraphResultsDisplay == teNBM.DSP_LFT_POSTAVG_MEAN)
			{
				dshDCT.TempMarker1Y = (float)dshDCT.TempPostAvgMeanValues[dshDCT.TempMarker1SubIndex];
				fValue = CSharedObjects.UnitConversionHP01(dshDCT.TempPostAvgMeanValues[dshDCT.TempMarker1SubIndex], dshDCT.Unit, dshDCT.TempUnit);
				Marker1Val = CSharedObjects.TriadValueGraphToString(fValue, dshDCT.TempUnit, dshDCT.TempResultsFormat);
			}
			DateTime tDateTime = dshDCT.StoringDateTime.AddSeconds(dshDCT.TempMarker1X);
			MarkerTimeVal = tDateTime.ToString(CApplicationSettings.TimeFormat, CSharedObjects.DateTimeFormatInfo);
			
			e.Point = new PointF(dshDCT.TempMarker1X, (float)fValue);
			e.Handled = true;
		}
		
		/// <summary>
		/// Moves the marker to the visible HST sub-dataset with the largest shown value. Per
		/// sub-dataset it takes the maximum over the enabled traces; the strict comparison keeps
		/// the earliest of equal peaks. Starting from Single.Epsilon means values of 0 or below
		/// never count, and the header and marker stay unchanged if nothing qualifies.
		/// </summary>
		public static void HandleHighestPeakHST(GraphPane gpGraph, CDatasetHeaderHST dshHST, List<CSubDataset> SubDatasets)
		{
			CSubDatasetHST sub;
			float value;
			float temp;
			bool flagPeak = false;
			float fDefaultMinimum = Single.Epsilon;
			float timePeak = 0;
			int nNoSubScans = SubDatasets.Count;
			float fTimeInterval = (float)dshHST.Interval;
			float fHistoryDuration = (float)dshHST.GetDuration(nNoSubScans);
			
			for (int i = 0; i < nNoSubScans; i++)
			{
				// Visibility is judged at the bin's right edge, where the marker handlers also
				// place it.
				temp = -fHistoryDuration + (i + 1) * fTimeInterval; // current marker time
				// if current subscan is visible
				if (temp < gpGraph.XMin || temp > gpGraph.XMax)
					continue;
				
				sub = (CSubDatasetHST)SubDatasets[i]; // currarnt subscan
				value = fDefaultMinimum; // set default minimum value
				
				// check if max, min, or average display mode is checked
				// and set highest mak value for current subscan
				if (dshHST.TempGraphResultsDisplay == teNBM.DSP_AVG_MIN_AND_MAX || dshHST.TempGraphResultsDisplay == teNBM.DSP_ONLY_AVG_MAX)
				{
					// Compared in stored units, not display units, so the choice does not depend
					// on the display unit.
					if (sub.RssMax > value)
						value = sub.RssMax;
				}
				if (dshHST.TempGraphResultsDisplay == teNBM.DSP_AVG_MIN_AND_MAX || dshHST.TempGraphResultsDisplay == teNBM.DSP_ONLY_AVG_AVG)
				{
					if (sub.RssAvg > value)
						value = sub.RssAvg;
				}
				if (dshHST.TempGraphResultsDisplay == teNBM.DSP_AVG_MIN_AND_MAX || dshHST.TempGraphResultsDisplay == teNBM.DSP_ONLY_AVG_MIN)
				{
					if (sub.RssMin > value)
						value = sub.RssMin;
				}
				if (dshHST.TempGraphResultsDisplay == teNBM.DISPLAY_POST_AVG)
				{
					if (dshHST.TempPostAvgValues[i] > value)
						value = (float)dshHST.TempPostAvgValues[i];
				}
				
				// check if this a global peak and save it
				if (value > fDefaultMinimum)
				{
					// Raising the running minimum to this value means only a strictly larger later
					// value replaces it.
					flagPeak = true;
					dshHST.TempMarker1SubIndex = i;
					fDefaultMinimum = value;
					timePeak = temp;
				}
			}
			// if no peak is found nothing to do
			if (flagPeak)
			{
				dshHST.TempMarker1X = timePeak;
				// The marker Y is the stored value, not converted to the display unit.
				gpGraph.Marker01Point = new PointF(timePeak, fDefaultMinimum);
			}
		}

		public static void HandleHighestPeakT1(GraphPane gpGraph, CDatasetHeaderTIM dshTIM, List<CSubDataset> SubDatasets)
		{
			CSubDatasetT1 sub;
			float value;
			float temp;
			bool flagPeak = false;
			float fDefaultMinimum = Single.Epsilon;
			float timePeak = 0;
			int nNoSubScans = SubDatasets.Count;
			for (int i = 0; i < nNoSubScans; i++)
			{
				// Timer bins are tested for visibility at their right edge, (i+1)·TimerInterval.
				temp = (i + 1) * dshTIM.TimerInterval; // current marker time
				// if current subscan is visible
				if (temp < gpGraph.XMin || temp > gpGraph.XMax)
					continue;
				
				sub = (CSubDatasetT1)SubDatasets[i]; // currarnt subscan
				value = fDefaultMinimum; // set default minimum value
				
				// check if max, min, or average display mode is checked
				// and set highest mak value for current subscan
				if (dshTIM.TempGraphResultsDisplay == teNBM.DSP_AVG_MIN_AND_MAX || dshTIM.TempGraphResultsDisplay == teNBM.DSP_ONLY_AVG_MAX)
				{
					if (sub.RssMax > value)
						value = sub.RssMax;
				}
				if (dshTIM.TempGraphResultsDisplay == teNBM.DSP_AVG_MIN_AND_MAX || dshTIM.TempGraphResultsDisplay == teNBM.DSP_ONLY_AVG_AVG)
				{
					if (sub.RssAvg > value)
						value = sub.RssAvg;
				}
				if (dshTIM.TempGraphResultsDisplay == teNBM.DSP_AVG_MIN_AND_MAX || dshTIM.TempGraphResultsDisplay == teNBM.DSP_ONLY_AVG_MIN)
				{
					if (sub.RssMin > value)
						value = sub.RssMin;
				}
				if (dshTIM.TempGraphResultsDisplay == teNBM.DISPLAY_POST_AVG)
				{
					if (dshTIM.TempPostAvgValuesE[i] > value)
						value = (float)dshTIM.TempPostAvgValuesE[i];
				}
				
				// check if this a global peak and save it
				if (value > fDefaultMinimum)
				{
					flagPeak = true;
					dshTIM.TempMarker1SubIndex = i;
					fDefaultMinimum = value;
					timePeak = temp;
				}
			}
			// if no peak is found nothing to do
			if (flagPeak)
			{
				dshTIM.TempMarker1X = timePeak;
				gpGraph.Marker01Point = new PointF(timePeak, fDefaultMinimum);
			}
		}

		public static void HandleHighestPeakC1(GraphPane gpGraph, CDatasetHeaderCON dshCON, List<CSubDataset> SubDatasets)
		{
			CSubDatasetC1 sub;
			float temp;
			float fDefaultMinimum = Single.Epsilon;
			float timePeak = 0;
			bool flagPeak = false;
			int nNoSubScans = SubDatasets.Count;
			
			float sampleRate = dshCON.SampleRate;
			for (int i = 0; i < nNoSubScans; i++)
			{
				sub = (CSubDatasetC1)SubDatasets[i]; // current subscan
				
				// Conditional entries use their own storing time as marker X, both for visibility
				// and for the result.
				temp = sub.StoringTime / sampleRate; // current marker time
				// if current subscan is visible
				if (temp < gpGraph.XMin || temp > gpGraph.XMax)
					continue;
				
				// check if this a global peak and save it
				if (sub.Rss > fDefaultMinimum)
				{
					// Rss is compared directly, with no trace selection, because conditional data
					// has one value per entry.
					dshCON.TempMarker1SubIndex = i;
					fDefaultMinimum = sub.Rss;
					timePeak = temp;
					flagPeak = true;
				}
			}
			// if no peak is found nothing to do
			if (flagPeak)
			{
				dshCON.TempMarker1X = timePeak;
				gpGraph.Marker01Point = new PointF(timePeak, fDefaultMinimum);
			}
		}

		public static void HandleHighestPeakLFT(GraphPane gpGraph, CDatasetHeaderLFT dshLFT, List<CSubDataset> SubDatasets)
		{
			CSubDatasetLFT sub;
			float value;
			float temp;
			bool flagPeak = false;
			float fDefaultMinimum = Single.Epsilon;
			float timePeak = 0;
			int nNoSubScans = SubDatasets.Count;
			for (int i = 0; i < nNoSubScans; i++)
			{
				// LFT peaks compare Rss in total and median modes, or the post-average arrays, at
				// the bin's right edge.
				temp = (i + 1) * dshLFT.TimerInterval; // current marker time
				// if current subscan is visible
				if (temp < gpGraph.XMin || temp > gpGraph.XMax)
					continue;
				
				sub = (CSubDatasetLFT)SubDatasets[i]; // currarnt subscan
				value = fDefaultMinimum; // set default minimum value
				
				// check if max, min, or average display mode is checked
				// and set highest mak value for current subscan
				if (dshLFT.TempGraphResultsDisplay == teNBM.DSP_LFT_TOTAL_FIELD_STRENGTH || dshLFT.TempGraphResultsDisplay == teNBM.DSP_LFT_MEDIAN)
				{
					if (sub.Rss > value)
						value = sub.Rss;
				}
				if (dshLFT.TempGraphResultsDisplay == teNBM.DSP_LFT_POSTAVG_RMS)
				{
					if (dshLFT.TempPostAvgRmsValues[i] > value)
						value = (float)dshLFT.TempPostAvgRmsValues[i];
				}
				if (dshLFT.TempGraphResultsDisplay == teNBM.DSP_LFT_POSTAVG_MEAN)
				{
					if (dshLFT.TempPostAvgMeanValues[i] > value)
						value = (float)dshLFT.TempPostAvgMeanValues[i];
				}
				
				// check if this a global peak and save it
				if (value > fDefaultMinimum)
				{
					flagPeak = true;
					dshLFT.TempMarker1SubIndex = i;
					fDefaultMinimum = value;
					timePeak = temp;
				}
			}
			// if no peak is found nothing to do
			if (flagPeak)
			{
				dshLFT.TempMarker1X = timePeak;
				gpGraph.Marker01Point = new PointF(timePeak, fDefaultMinimum);
			}
		}

		public static void HandleHighestPeakLFS(GraphPane gpGraph, CDatasetHeaderLFS dshLFS, List<CSubDataset> SubDatasets)
		{
			float value;
			float temp;
			bool flagPeak = false;
			float fDefaultMinimum = Single.Epsilon;
			float timePeak = 0;
			
			int nNoSubScans = SubDatasets.Count;
			int nIndexMax = 0;
			
			// The search starts at the first valid bin, so the shaded low bins are never chosen.
			nIndexMax = dshLFS.FirstValidBinOfSpectrum;
			value = fDefaultMinimum;
			for (int i = nIndexMax; i < nNoSubScans; i++)
			{
				// Spectrum bins are tested for visibility at k·resolution.
				temp = i * (float)dshLFS.FrequResolution; // current marker time
				// if current subscan is visible
				if (temp < gpGraph.XMin || temp > gpGraph.XMax)
					continue;
				
				float tmp1 = 0f;
				
				// Only local maxima count. Bins without a valid neighbour on both sides fail
				// CheckMaximumForLFS, so the first valid bin and the last bin are never chosen.
				if (CheckMaximumForLFS(SubDatasets, i, nIndexMax, nNoSubScans, out tmp1) == false)
					continue;
				
				// tmp1 is the bin's spectrum value returned by the local-maximum check.
				value = tmp1;
				
				// check if this a global peak and save it
				if (value > fDefaultMinimum)
				{
					flagPeak = true;
					dshLFS.TempMarker1SubIndex = i;
					fDefaultMinimum = value;
					timePeak = temp;
				}
			}
			// if no peak is found nothing to do
			if (flagPeak)
			{
				dshLFS.TempMarker1X = timePeak;
				gpGraph.Marker01Point = new PointF(timePeak, fDefaultMinimum);
			}
		}

		/// <summary>
		/// Same local-maximum search as HandleHighestPeakLFS, over CSubDatasetLFST spectra.
		/// </summary>
		public static void HandleHighestPeakLFP(GraphPane gpGraph, CDatasetHeaderLFST dshLFP, List<CSubDataset> SubDatasets)
		{
			float value;
			float temp;
			bool flagPeak = false;
			float fDefaultMinimum = Single.Epsilon;
			float timePeak = 0;
			
			int nNoSubScans = SubDatasets.Count;
			int nIndexMax = 0;
			nIndexMax = dshLFP.FirstValidBinOfSpectrum;
			value = fDefaultMinimum;
			for (int i = nIndexMax; i < nNoSubScans; i++)
			{
				temp = i * (float)dshLFP.FrequResolution; // current marker time
				// if current subscan is visible
				if (temp < gpGraph.XMin || temp > gpGraph.XMax)
					continue;
				
				float tmp1 = 0f;
				if (CheckMaximumForLFP(SubDatasets, i, nIndexMax, nNoSubScans, out tmp1) == false)
					continue;
				
				value = tmp1;
				// check if this a global peak and save it
				if (value > fDefaultMinimum)
				{
					flagPeak = true;
					dshLFP.TempMarker1SubIndex = i;
					fDefaultMinimum = value;
					timePeak = temp;
				}
			}
			// if no peak is found nothing to do
			if (flagPeak)
			{
				dshLFP.TempMarker1X = timePeak;
				gpGraph.Marker01Point = new PointF(timePeak, fDefaultMinimum);
			}
		}
		
		/// <summary>
		/// DCT peaks in total and median modes are compared after HP01 conversion to the display
		/// unit, while the post-average arrays are compared as stored. The marker Y is set to
		/// whichever value won.
		/// </summary>
		public static void HandleHighestPeakDCT(GraphPane gpGraph, CDatasetHeaderDCT dshDCT, List<CSubDataset> SubDatasets)
		{
			CSubDatasetDCT sub;
			float value;
			float value1;
			float temp;
			bool flagPeak = false;
			float fDefaultMinimum = Single.Epsilon;
			float timePeak = 0;
			int nNoSubScans = SubDatasets.Count;
			for (int i = 0; i < nNoSubScans; i++)
			{
				temp = (i + 1) * dshDCT.TimerInterval; // current marker time
				// if current subscan is visible
				if (temp < gpGraph.XMin || temp > gpGraph.XMax)
					continue;
				
				sub = (CSubDatasetDCT)SubDatasets[i]; // currarnt subscan
				value = fDefaultMinimum; // set default minimum value
				
				// check if max, min, or average display mode is checked
				// and set highest mak value for current subscan
				if (dshDCT.TempGraphResultsDisplay == teNBM.DSP_LFT_TOTAL_FIELD_STRENGTH || dshDCT.TempGraphResultsDisplay == teNBM.DSP_LFT_MEDIAN)
				{
					// Converted per sub-dataset from its own measurement range, since ranges can
					// differ between sub-datasets.
					value1 = (float)CSharedObjects.UnitConversionHP01(sub.Total, sub.MeasRangeTotal, dshDCT.TempUnit);
					if (value1 > value)
						value = value1;
				}
				if (dshDCT.TempGraphResultsDisplay == teNBM.DSP_LFT_POSTAVG_RMS)
				{
					if (dshDCT.TempPostAvgRmsValues[i] > value)
						value = (float)dshDCT.TempPostAvgRmsValues[i];
				}
				if (dshDCT.TempGraphResultsDisplay == teNBM.DSP_LFT_POSTAVG_MEAN)
				{
					if (dshDCT.TempPostAvgMeanValues[i] > value)
						value = (float)dshDCT.TempPostAvgMeanValues[i];
				}
				
				// check if this a global peak and save it
				if (value > fDefaultMinimum)
				{
					flagPeak = true;
					dshDCT.TempMarker1SubIndex = i;
					fDefaultMinimum = value;
					timePeak = temp;
				}
			}
			// if no peak is found nothing to do
			if (flagPeak)
			{
				dshDCT.TempMarker1X = timePeak;
				gpGraph.Marker01Point = new PointF(timePeak, fDefaultMinimum);
			}
		}
		
		/// <summary>
		/// Moves the marker to the smallest visible local maximum that is strictly above the value
		/// at the current marker index. Example: peaks 3, 5, 7 and 8 with the marker on 5 select 7.
		/// If no peak is higher, nothing changes.
		/// </summary>
		public static void HandleNextHighestPeakLFS(GraphPane gpGraph, CDatasetHeaderLFS dshLFS, List<CSubDataset> SubDatasets)
		{
			float value;
			float temp;
			float tempLast;
			bool flagPeak = false;
			float fDefaultMaximum = Single.MaxValue;
			float timePeak = 0;
			
			int nNoSubScans = SubDatasets.Count;
			int nIndexMax = 0;
			
			// The stored marker index must be a valid index into the list; it sets the reference
			// level.
			tempLast = ((CSubDatasetLFS)SubDatasets[dshLFS.TempMarker1SubIndex]).Spectrum;
			nIndexMax = dshLFS.FirstValidBinOfSpectrum;
			
			for (int i = nIndexMax; i < nNoSubScans; i++)
			{
				temp = i * (float)dshLFS.FrequResolution; // current marker time
				// if current subscan is visible
				if (temp < gpGraph.XMin || temp > gpGraph.XMax)
					continue;

				float tmp1 = 0f;
				if (CheckMaximumForLFS(SubDatasets, i, nIndexMax, nNoSubScans, out tmp1) == false)
					continue;
				
				// Each candidate restarts from float.MaxValue, so a bin counts only if it is above
				// the reference.
				value = fDefaultMaximum;
				// Strictly above the reference, so peaks equal to the current one are skipped
				// rather than chosen again.
				if (tmp1 > tempLast && tmp1 < value)
					value = tmp1;
				// check if this a global peak and save it
				if (value < fDefaultMaximum)
				{
					flagPeak = true;
					dshLFS.TempMarker1SubIndex = i;
					fDefaultMaximum = value;
					timePeak = temp;
				}
			}
			// if no peak is found nothing to do
			if (flagPeak)
			{
				dshLFS.TempMarker1X = timePeak;
				gpGraph.Marker01Point = new PointF(timePeak, fDefaultMaximum);
			}
		}
		
		/// <summary>
		/// Same next-higher search as HandleNextHighestPeakLFS, over CSubDatasetLFST spectra.
		/// </summary>
		public static void HandleNextHighestPeakLFP(GraphPane gpGraph, CDatasetHeaderLFST dshLFP, List<CSubDataset> SubDatasets)
		{
			float value;
			float temp;
			float tempLast;
			bool flagPeak = false;
			float fDefaultMaximum = Single.MaxValue;
			float timePeak = 0;
			
			int nNoSubScans = SubDatasets.Count;
			int nIndexMax = 0;
			tempLast = ((CSubDatasetLFST)SubDatasets[dshLFP.TempMarker1SubIndex]).Spectrum;
			nIndexMax = dshLFP.FirstValidBinOfSpectrum;
			
			for (int i = nIndexMax; i < nNoSubScans; i++)
			{
				temp = i * (float)dshLFP.FrequResolution; // current marker time
				// if current subscan is visible
				if (temp < gpGraph.XMin || temp > gpGraph.XMax)
					continue;
				
				float tmp1 = 0f;
				if (CheckMaximumForLFP(SubDatasets, i, nIndexMax, nNoSubScans, out tmp1) == false)
					continue;
				
				value = fDefaultMaximum;
				if (tmp1 > tempLast && tmp1 < value)
					value = tmp1;
				// check if this a global peak and save it
				if (value < fDefaultMaximum)
				{
					flagPeak = true;
					dshLFP.TempMarker1SubIndex = i;
					fDefaultMaximum = value;
					timePeak = temp;
				}
			}
			// if no peak is found nothing to do
			if (flagPeak)
			{
				dshLFP.TempMarker1X = timePeak;
				gpGraph.Marker01Point = new PointF(timePeak, fDefaultMaximum);
			}
		}

		/// <summary>
		/// Next-higher search over WPH RssMax across all visible sub-datasets. Here the edge
		/// sub-datasets can be chosen too, because CheckMaximumForWPH treats a missing neighbour as
		/// float.MinValue. The display mode is not checked.
		/// </summary>
		public static void HandleNextHighestPeakWPH(GraphPane gpGraph, CDatasetHeaderWPH dshWPH, List<CSubDataset> SubDatasets)
		{
			float value;
			float temp;
			float tempLast;
			bool flagPeak = false;
			float fDefaultMaximum = Single.MaxValue;
			float timePeak = 0;
			
			int nNoSubScans = SubDatasets.Count;
			
			// The reference is the RssMax at the stored marker index, which must be a valid index.
			tempLast = ((CSubDatasetWPH)SubDatasets[dshWPH.TempMarker1SubIndex]).RssMax;
			float fTimeInterval = (float)dshWPH.Interval;
			float fHistoryDuration = (float)dshWPH.GetDuration(nNoSubScans);
			
			for (int i = 0; i < nNoSubScans; i++)
			{
				temp = -fHistoryDuration + (i + 1) * fTimeInterval;
				// if current subscan is visible
				if (temp < gpGraph.XMin || temp > gpGraph.XMax)
					continue;

				float tmp1 = 0f;
				// Only local maxima of RssMax are candidates.
				if (CheckMaximumForWPH(SubDatasets, i, nNoSubScans, out tmp1) == false)
					continue;
				
				value = fDefaultMaximum;
				if (tmp1 > tempLast && tmp1 < value)
					value = tmp1;
				// check if this a global peak and save it
				if (value < fDefaultMaximum)
				{
					flagPeak = true;
					dshWPH.TempMarker1SubIndex = i;
					fDefaultMaximum = value;
					timePeak = temp;
				}
			}
			// if no peak is found nothing to do
			if (flagPeak)
			{
				dshWPH.TempMarker1X = timePeak;
				gpGraph.Marker01Point = new PointF(timePeak, fDefaultMaximum);
			}
		}
	
		/// <summary>
		/// Moves the marker to the largest visible local maximum strictly below the current one and
		/// above Single.Epsilon. Example: peaks 3, 5, 7 with the marker on 7 select 5. If none is
		/// lower, nothing changes.
		/// </summary>
		public static void HandleNextLowestPeakLFS(GraphPane gpGraph, CDatasetHeaderLFS dshLFS, List<CSubDataset> SubDatasets)
		{
			float value;
			float temp;
			float tempLast;
			bool flagPeak = false;
			float fDefaultMinimum = Single.Epsilon;
			float timePeak = 0;
			
			int nNoSubScans = SubDatasets.Count;
			int nIndexMax = 0;
			
			tempLast = ((CSubDatasetLFS)SubDatasets[dshLFS.TempMarker1SubIndex]).Spectrum;
			nIndexMax = dshLFS.FirstValidBinOfSpectrum;
			
			for (int i = nIndexMax; i < nNoSubScans; i++)
			{
				temp = i * (float)dshLFS.FrequResolution; // current marker time
				// if current subscan is visible
				if (temp < gpGraph.XMin || temp > gpGraph.XMax)
					continue;
				
				float tmp1 = 0f;
				if (CheckMaximumForLFS(SubDatasets, i, nIndexMax, nNoSubScans, out tmp1) == false)
					continue;
				
				// Each candidate starts from Single.Epsilon, so a bin must be above it and below
				// the reference to count.
				value = fDefaultMinimum;
				// Strictly below the reference; among candidates the largest wins, and the
				// earliest on ties.
				if (tmp1 < tempLast && tmp1 > value)
					value = tmp1;
				// check if this a global peak and save it
				if (value > fDefaultMinimum)
				{
					flagPeak = true;
					dshLFS.TempMarker1SubIndex = i;
					fDefaultMinimum = value;
					timePeak = temp;
				}
			}
			// if no peak is found nothing to do
			if (flagPeak)
			{
				dshLFS.TempMarker1X = timePeak;
				gpGraph.Marker01Point = new PointF(timePeak, fDefaultMinimum);
			}
		}
		
		/// <summary>
		/// Same next-lower search as HandleNextLowestPeakLFS, over CSubDatasetLFST spectra.
		/// </summary>
		public static void HandleNextLowestPeakLFP(GraphPane gpGraph, CDatasetHeaderLFST dshLFP, List<CSubDataset> SubDatasets)
		{
			float value;
			float temp;
			float tempLast;
			bool flagPeak = false;
			float fDefaultMinimum = Single.Epsilon;
			float timePeak = 0;
			
			int nNoSubScans = SubDatasets.Count;
			int nIndexMax = 0;
			
			tempLast = ((CSubDatasetLFST)SubDatasets[dshLFP.TempMarker1SubIndex]).Spectrum;
			nIndexMax = dshLFP.FirstValidBinOfSpectrum;
			
			for (int i = nIndexMax; i < nNoSubScans; i++)
			{
				temp = i * (float)dshLFP.FrequResolution; // current marker time
				// if current subscan is visible
				if (temp < gpGraph.XMin || temp > gpGraph.XMax)
					continue;
				
				float tmp1 = 0f;
				if (CheckMaximumForLFP(SubDatasets, i, nIndexMax, nNoSubScans, out tmp1) == false)
					continue;
				
				value = fDefaultMinimum;
				if (tmp1 < tempLast && tmp1 > value)
					value = tmp1;
				// check if this a global peak and save it
				if (value > fDefaultMinimum)
				{
					flagPeak = true;
					dshLFP.TempMarker1SubIndex = i;
					fDefaultMinimum = value;
					timePeak = temp;
				}
			}
			// if no peak is found nothing to do
			if (flagPeak)
			{
				dshLFP.TempMarker1X = timePeak;
				gpGraph.Marker01Point = new PointF(timePeak, fDefaultMinimum);
			}
		}

		/// <summary>
		/// Next-lower search over WPH RssMax local maxima, with the edge sub-datasets included.
		/// </summary>
		public static void HandleNextLowestPeakWPH(GraphPane gpGraph, CDatasetHeaderWPH dshWPH, List<CSubDataset> SubDatasets)
		{
			float value;
			float temp;
			float tempLast;
			bool flagPeak = false;
			float fDefaultMinimum = Single.Epsilon;
			float timePeak = 0;
			
			int nNoSubScans = SubDatasets.Count;
			
			// The reference is the RssMax at the stored marker index.
			tempLast = ((CSubDatasetWPH)SubDatasets[dshWPH.TempMarker1SubIndex]).RssMax;
			
			float fTimeInterval = (float)dshWPH.Interval;
			float fHistoryDuration = (float)dshWPH.GetDuration(nNoSubScans);
			
			for (int i = 0; i < nNoSubScans; i++)
			{
				temp = -fHistoryDuration + (i + 1) * fTimeInterval;
				// if current subscan is visible
				if (temp < gpGraph.XMin || temp > gpGraph.XMax)
					continue;

				float tmp1 = 0f;
				if (CheckMaximumForWPH(SubDatasets, i, nNoSubScans, out tmp1) == false)
					continue;
				
				// Values must lie strictly between Single.Epsilon and the reference to be
				// candidates.
				value = fDefaultMinimum;
				if (tmp1 < tempLast && tmp1 > value)
					value = tmp1;

				// check if this a global peak and save it
				if (value > fDefaultMinimum)
				{
					flagPeak = true;
					dshWPH.TempMarker1SubIndex = i;
					fDefaultMinimum = value;
					timePeak = temp;
				}
			}
			// if no peak is found nothing to do
			if (flagPeak)
			{
				dshWPH.TempMarker1X = timePeak;
				gpGraph.Marker01Point = new PointF(timePeak, fDefaultMinimum);
			}
		}
	
		/// <summary>
		/// Highest visible WPH RssMax. Only the maximum display mode gives values; in any other
		/// mode every value stays at Single.Epsilon, so nothing is found and the marker is left
		/// alone.
		/// </summary>
		public static void HandleHighestPeakWPH(GraphPane gpGraph, CDatasetHeaderWPH dshWPH, List<CSubDataset> SubDatasets)
		{
			CSubDatasetWPH sub;
			float value;
			float temp;
			bool flagPeak = false;
			float fDefaultMinimum = Single.Epsilon;
			float timePeak = 0;
			int nNoSubScans = SubDatasets.Count;
			
			float fTimeInterval = (float)dshWPH.Interval;
			float fHistoryDuration = (float)dshWPH.GetDuration(nNoSubScans);
			
			for (int i = 0; i < nNoSubScans; i++)
			{
				temp = -fHistoryDuration + (i + 1) * fTimeInterval; // current marker time
				// if current subscan is visible
				if (temp < gpGraph.XMin || temp > gpGraph.XMax)
					continue;
				
				sub = (CSubDatasetWPH)SubDatasets[i]; // current subscan
				value = fDefaultMinimum; // set default minimum value
				
				// check if max display mode is checked
				// and set highest mak value for current subscan
				if (dshWPH.TempGraphResultsDisplay == teNBM.DSP_ONLY_AVG_MAX)
				{
					// Compared in stored units; the marker Y is set to this stored value.
					if (sub.RssMax > value)
						value = sub.RssMax;
				}

				// check if this a global peak and save it
				if (value > fDefaultMinimum)
				{
					flagPeak = true;
					dshWPH.TempMarker1SubIndex = i;
					fDefaultMinimum = value;
					timePeak = temp;
				}
			}
			// if no peak is found nothing to do
			if (flagPeak)
			{
				dshWPH.TempMarker1X = timePeak;
				gpGraph.Marker01Point = new PointF(timePeak, fDefaultMinimum);
			}
		}
		
		/// <summary>
		/// A point is a local maximum when it is at least its left neighbour and strictly above its
		/// right one. On a plateau only the rightmost equal point qualifies: for 3, 5, 5, 2 only
		/// the second 5 passes.
		/// </summary>
		public static bool CheckMaximum(float rValLeft, float rValMiddle, float rValRight)
		{
			bool result = false;
			
			if ((rValLeft <= rValMiddle) && (rValMiddle > rValRight))
				result = true;
			
			return result;
		}

		/// <summary>
		/// Treats a missing neighbour as float.MinValue, so the first and last sub-datasets can be
		/// maxima. A single sub-dataset passes for any value above float.MinValue. The middle value
		/// is returned even when the check fails.
		/// </summary>
		public static bool CheckMaximumForWPH(List<CSubDataset> SubDatasets, int i, int nNoSubs, out float rfValMiddle)
		{
			float fValueL;
			float fValueR;
			CSubDatasetWPH rsMarker;

			rsMarker = (CSubDatasetWPH)SubDatasets[i];
			rfValMiddle = rsMarker.RssMax;
			// Both neighbours start at the lowest float, and only the neighbours that exist are
			// overwritten.
			fValueL = fValueR = float.MinValue;

			if (i == 0)
			{
				if (nNoSubs > 1)
					fValueR = ((CSubDatasetWPH)SubDatasets[i + 1]).RssMax;
			}
			else if (i == (nNoSubs - 1))
			{
				fValueL = ((CSubDatasetWPH)SubDatasets[i - 1]).RssMax;
			}
			else
			{
				fValueL = ((CSubDatasetWPH)SubDatasets[i - 1]).RssMax;
				fValueR = ((CSubDatasetWPH)SubDatasets[i + 1]).RssMax;
			}
			return CheckMaximum(fValueL, rfValMiddle, fValueR);
		}

		/// <summary>
		/// A bin is tested only when its left neighbour is at or after the first valid bin and its
		/// right neighbour exists; otherwise the result is false. The spectrum value is returned
		/// through the out parameter either way.
		/// </summary>
		public static bool CheckMaximumForLFP(List<CSubDataset> SubDatasets, int i, int nFirstValidBin, int nNoSubs,out float rfValMiddle)
		{
			float fValueL;
			float fValueR;
			CSubDatasetLFST rsMarker;
			bool result = false;
			rsMarker = (CSubDatasetLFST)SubDatasets[i];
			rfValMiddle = rsMarker.Spectrum;
			fValueL = float.MinValue;
			int nIndL, nIndR;
			nIndL = i - 1;
			nIndR = i + 1;
			// This bound keeps the first valid bin and the last bin from ever being reported as
			// maxima.
			if ((nIndL >= nFirstValidBin) && (nIndR < nNoSubs))
			{
				fValueL = ((CSubDatasetLFST)SubDatasets[nIndL]).Spectrum;
				fValueR = ((CSubDatasetLFST)SubDatasets[nIndR]).Spectrum;
				result = CheckMaximum (fValueL, rfValMiddle, fValueR);
			}
			return result;
		}

		/// <summary>
		/// LFS version of CheckMaximumForLFP with the same neighbour rules, reading CSubDatasetLFS
		/// spectra.
		/// </summary>
		public static bool CheckMaximumForLFS(List<CSubDataset> SubDatasets, int i, int nFirstValidBin, int nNoSubs, out float rfValMiddle)
		{
			float fValueL;
			float fValueR;
			CSubDatasetLFS rsMarker;
			bool result = false;

			rsMarker = (CSubDatasetLFS)SubDatasets[i];
			rfValMiddle = rsMarker.Spectrum;
			fValueL = float.MinValue;
			int nIndL, nIndR;
			
			nIndL = i - 1;
			nIndR = i + 1;
			
			// Both neighbours must be inside the valid range; edge bins and bins next to the
			// shaded region return false.
			if ((nIndL >= nFirstValidBin) && (nIndR < nNoSubs))
			{
				fValueL = ((CSubDatasetLFS)SubDatasets[nIndL]).Spectrum;
				fValueR = ((CSubDatasetLFS)SubDatasets[nIndR]).Spectrum;
				result = CheckMaximum (fValueL, rfValMiddle, fValueR);
			}
			return result;
		}
	}
}
