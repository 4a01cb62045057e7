/*
 * Computes the chart state kept in the Temp* fields of NBM dataset headers: a corrected start
 * timestamp, default ("100 percent") X and Y zoom ranges, reset display settings, and
 * sliding-window averages and medians over the sub-dataset series. ResetTempValues fills each
 * header's list of valid post-averaging times through CalcValidPostAvgTimes and selects the first
 * entry as the default window. The CalcPostAvg* methods then read that window time and the
 * header's sample interval to size a window counted in samples. AssignDatasetZoom100Percent sets
 * the Y range through AssignDatasetZoomY100Percent before it sets the X range for each type. The
 * class holds no state of its own, so all results are written back onto the header that is passed
 * in.
 */
using System;
using System.Collections.Generic;
using Jalvanor;
using Jalvanor.Constants.NBM;
using Jalvanor.Datasets.NBM;

namespace Jalvanor.NBM_TS
{
	public static class CValuesChartHelpers
	{

		/// <summary>
		/// For a CON dataset with at least one sub-dataset, offsets the header timestamp by the
		/// first sub-dataset's StoringTime, measured in samples and converted to milliseconds
		/// through SampleRate. For example, StoringTime 500 at SampleRate 100 adds 500 * 1000 / 100
		/// = 5000 ms. Every other dataset returns StoringDateTime unchanged.
		/// </summary>
		public static DateTime CalcCorrectedDateTime(CDataset Dataset)
		{
			DateTime retDT;

			// The Count check keeps SubDatasets[0] in range. A fine type other than C1 or C2
			// leaves DayTime at 0, so no offset is added.
			if (Dataset.DatasetHeader.DatasetType == teNBM.CON &&
				Dataset.SubDatasets.Count > 0)
			{
				var dsCon = (CDatasetHeaderCON)Dataset.DatasetHeader;
				var DayTime = 0;
				if (Dataset.DatasetHeader.DatasetFineType == teNBM.C1)
					DayTime = ((CSubDatasetC1)Dataset.SubDatasets[0]).StoringTime;
				else if (Dataset.DatasetHeader.DatasetFineType == teNBM.C2)
					DayTime = ((CSubDatasetC2)Dataset.SubDatasets[0]).StoringTime;

				// Multiplying by 1000.0 makes the arithmetic double, so an integer StoringTime is
				// not truncated before the division.
				retDT = Dataset.DatasetHeader.StoringDateTime.AddMilliseconds(
					DayTime * 1000.0 / dsCon.SampleRate);
			}
			else
			{
				retDT = Dataset.DatasetHeader.StoringDateTime;
			}

			return retDT;
		}

		/// <summary>
		/// Returns the X-axis length in seconds for a CON chart, running from StoringDateTime to
		/// the next occurrence of the StopTime time of day, plus 3 seconds.
		/// </summary>
		public static float GetXConditional100Percent(CDatasetHeaderCON dshCON)
		{
			// Uses the calendar date of StoringDateTime with the clock time of StopTime. Any date
			// part of StopTime is ignored.
			var StartTime = new DateTime(
				dshCON.StoringDateTime.Year,
				dshCON.StoringDateTime.Month,
				dshCON.StoringDateTime.Day,
				dshCON.StopTime.Hour,
				dshCON.StopTime.Minute,
				dshCON.StopTime.Second);

			var delta = StartTime - dshCON.StoringDateTime;
			// A stop time earlier than the storing time belongs to the next day. For example,
			// storing at 23:50:00 and stopping at 00:10:00 gives -1430 minutes on the same date,
			// so one day is added, giving 20 minutes, 1200 s, and a result of 1203.
			if (delta.TotalMinutes < 0)
			{
				StartTime = StartTime.AddDays(1);
				delta = StartTime - dshCON.StoringDateTime;
			}

			return (float)delta.TotalSeconds + 3.0f;
		}

		/// <summary>
		/// Lists the candidate post-averaging times as whole, even multiples of Interval, starting
		/// from 2 * Interval. For example, Interval 3 yields 6, 12, 18 and so on. The increment
		/// happens before the values are tested, so the last entry can exceed 1800: with Interval 7
		/// the list ends at 1806. An Interval of 1800 or more yields an empty array.
		/// </summary>
		public static int[] CalcValidPostAvgTimes(double Interval)
		{
			var UseTimePostAvg = new List<int>(0xE1);
			var val = Interval;
			while (val < 1800.0)
			{
				val += Interval;
				// Rounding val/2 to two decimals absorbs the error that builds up from repeatedly
				// adding a fractional Interval such as 0.1. Without it, an even value like
				// 2.0000000001 would fail the whole-number test.
				var dVal = Math.Round(val/2.0, 2);
				var dFloorVal = Math.Floor(dVal);
				if (dFloorVal == dVal)
				{
					UseTimePostAvg.Add((int)(dFloorVal*2));
				}
			}
			return UseTimePostAvg.ToArray();
		}

		/// <summary>
		/// Restores the header's temporary display settings to their defaults: unit, result format,
		/// graph display mode, marker, limit line and post-averaging windows. Each post-averaging
		/// window is set to the shortest valid time.
		/// </summary>
		public static void ResetTempValues(CDatasetHeader dsh)
		{
			dsh.TempUnit = dsh.FirstDisplayUnit;
			dsh.TempResultsFormat = dsh.ResultsFormat;

			switch (dsh.DatasetType)
			{
				case teNBM.LFS:
					// The LFS and LFP branches map ResultType to the graph display in the same
					// way. Only the header cast differs, and LFP headers are cast to
					// CDatasetHeaderLFST.
					switch (((CDatasetHeaderLFS)dsh).ResultType)
					{
						case teNBM.ZeroSpanMeanOfMeanRMS:
							dsh.TempGraphResultsDisplay = teNBM.GRD_MeanRMS;
							break;
						case teNBM.ZeroSpanMaxPeakMaxRMS:
							dsh.TempGraphResultsDisplay = teNBM.GRD_MaxPeakRMS;
							break;
						case teNBM.ZeroSpanMeanArithmetic:
							dsh.TempGraphResultsDisplay = teNBM.GRD_Arithmetic;
							break;
						default:
							dsh.TempGraphResultsDisplay = teNBM.GRD_MaxPeak;
							break;
					}
					break;

				case teNBM.LFP:
					switch (((CDatasetHeaderLFST)dsh).ResultType)
					{
						case teNBM.ZeroSpanMeanOfMeanRMS:
							dsh.TempGraphResultsDisplay = teNBM.GRD_MeanRMS;
							break;
						case teNBM.ZeroSpanMaxPeakMaxRMS:
							dsh.TempGraphResultsDisplay = teNBM.GRD_MaxPeakRMS;
							break;
						case teNBM.ZeroSpanMeanArithmetic:
							dsh.TempGraphResultsDisplay = teNBM.GRD_Arithmetic;
							break;
						default:
							dsh.TempGraphResultsDisplay = teNBM.GRD_MaxPeak;
							break;
					}
					break;

				case teNBM.WPH:
					dsh.TempGraphResultsDisplay = teNBM.DSP_ONLY_AVG_MAX;
					break;

				case teNBM.LFT:
				case teNBM.DCT:
					dsh.TempGraphResultsDisplay = teNBM.DSP_LFT_TOTAL_FIELD_STRENGTH;
					break;

				default:
					dsh.TempGraphResultsDisplay = teNBM.DSP_AVG_MIN_AND_MAX;
					break;
			}

			// Parks marker 1 one unit left of the current TempXMin. The result depends on whatever
			// X range is set when this runs, so calling this before or after
			// AssignDatasetZoom100Percent places the marker differently.
			dsh.TempMarker1X = dsh.TempXMin - 1.0f;
			dsh.TempLimitVisible = false;
			dsh.TempLimitY = 61.3996f;

			// Each of these four types recomputes its valid window list from its own interval
			// field and takes entry [0], which requires a non-empty list. LFT and DCT use the same
			// default for both the RMS window and the mean window.
			if (dsh.DatasetType == teNBM.TIM)
			{
				var dshTIM = (CDatasetHeaderTIM)dsh;
				dshTIM.TempValidPostAvgTimes = CValuesChartHelpers.CalcValidPostAvgTimes(dshTIM.TimerInterval);
				dshTIM.TempPostAvgTime = dshTIM.TempValidPostAvgTimes[0];

			}
			else if (dsh.DatasetType == teNBM.HST)
			{
				var dshHST = (CDatasetHeaderHST)dsh;
				dshHST.TempValidPostAvgTimes = CValuesChartHelpers.CalcValidPostAvgTimes(dshHST.Interval);
				dshHST.TempPostAvgTime = dshHST.TempValidPostAvgTimes[0];

			}
			else if (dsh.DatasetType == teNBM.LFT)
			{
				var dshLFT = (CDatasetHeaderLFT)dsh;
				dshLFT.TempValidPostAvgTimes = CValuesChartHelpers.CalcValidPostAvgTimes(dshLFT.TimerInterval);
				dshLFT.TempPostAvgRmsTime = dshLFT.TempValidPostAvgTimes[0];
				dshLFT.TempPostAvgMeanTime = dshLFT.TempValidPostAvgTimes[0];

			}
			else if (dsh.DatasetType == teNBM.DCT)
			{
				var dshDCT = (CDatasetHeaderDCT)dsh;
				dshDCT.TempValidPostAvgTimes = CValuesChartHelpers.CalcValidPostAvgTimes(dshDCT.TimerInterval);
				dshDCT.TempPostAvgRmsTime = dshDCT.TempValidPostAvgTimes[0];
				dshDCT.TempPostAvgMeanTime = dshDCT.TempValidPostAvgTimes[0];

			}
		}

		/// <summary>
		/// Sets the default Y range. It starts from the probe's range and then overrides it for
		/// spectral, WPH and DCT types according to FieldTyp. LFP is always forced to 0.001..2000
		/// at the end.
		/// </summary>
		public static void AssignDatasetZoomY100Percent(CDatasetHeader dsh)
		{
			// A shaped probe uses a fixed 0.1..1000 base range instead of ProbeEminA and
			// ProbeEmaxA.
			if (dsh.IsShapedProbe)
			{
				dsh.TempYMin = 0.1f;
				dsh.TempYMax = 1000.0f;
			}
			else
			{
				dsh.TempYMin = dsh.ProbeEminA;
				dsh.TempYMax = dsh.ProbeEmaxA;

				// An empty or inverted probe range is widened to two decades. For example,
				// ProbeEminA 0.5 with ProbeEmaxA 0 gives 0.5..50.
				if (dsh.TempYMax <= dsh.TempYMin)
				{
					dsh.TempYMax = dsh.TempYMin*100.0f;
				}
			}

			// For LFS, LFP and LFT, a FieldTyp not listed here has no default case, so the
			// probe-based range set above is kept.
			if (dsh.DatasetType == teNBM.LFS ||
				dsh.DatasetType == teNBM.LFP ||
				dsh.DatasetType == teNBM.LFT)
			{
				switch (dsh.FieldTyp)
				{
					case teNBM.FieldStrengthHf:
						dsh.TempYMin = 0.001f;
						dsh.TempYMax = 2000.0f;
						break;

					case teNBM.FieldStrengthLf:
						dsh.TempYMin = 0.1f;
						dsh.TempYMax = 200000.0f;
						break;

					case teNBM.MagneticFieldH:
						dsh.TempYMin = 0.00007957747f;
						dsh.TempYMax = 159.15494f;
						break;

					case teNBM.MagneticFieldHnotScaled:
						dsh.TempYMin = 0.00007957747f;
						dsh.TempYMax = 159.15494f;
						break;

					case teNBM.MagneticFieldLF:
						dsh.TempYMin = 0.007957747f;
						dsh.TempYMax = 15915.494f;
						break;

					case teNBM.MagneticFieldLFnotScaled:
						dsh.TempYMin = 0.007957747f;
						dsh.TempYMax = 15915.494f;
						break;
				}
			}
			else if (dsh.DatasetType == teNBM.WPH)
			{
				switch (dsh.FieldTyp)
				{
					case teNBM.FieldStrengthHf:
						dsh.TempYMin = 0.1f;
						dsh.TempYMax = 1000.0f;
						break;

					case teNBM.FieldStrengthLf:
						dsh.TempYMin = 5.0f;
						dsh.TempYMax = 10000.0f;
						break;

					case teNBM.MagneticFieldH:
						dsh.TempYMin = 0.01f;
						dsh.TempYMax = 1000.0f;
						break;

					case teNBM.MagneticFieldLF:
						dsh.TempYMin = 1.0f;
						dsh.TempYMax = 10000.0f;
						break;

					// For WPH and DCT, by contrast, an unlisted FieldTyp collapses the range to
					// 0..0.
					default:
						dsh.TempYMin = 0.0f;
						dsh.TempYMax = 0.0f;
						break;
				}
			}
			else if (dsh.DatasetType == teNBM.DCT)
			{
				switch (dsh.FieldTyp)
				{
					case teNBM.FieldStrengthHfDct:
					case teNBM.FieldStrengthHcombDct:
						dsh.TempYMin = 0.001f;
						dsh.TempYMax = 10000.0f;
						break;

					case teNBM.FieldStrengthHFisotrop:
					case teNBM.FieldStrengthHcombIsotrop:
						dsh.TempYMin = 0.000001f;
						dsh.TempYMax = 10.0f;
						break;

					case teNBM.MagneticFieldHDct:
					case teNBM.MagneticFieldHnotScaledDct:
						dsh.TempYMin = 0.00001f;
						dsh.TempYMax = 100.0f;
						break;

					case teNBM.MagneticFieldLFDct:
					case teNBM.MagneticFieldLFnotScaledDct:
						dsh.TempYMin = 0.01f;
						dsh.TempYMax = 100000.0f;
						break;

					default:
						dsh.TempYMin = 0.0f;
						dsh.TempYMax = 0.0f;
						break;
				}
			}

			// This runs after the FieldTyp switch, so every LFP range chosen above is replaced.
			if (dsh.DatasetType == teNBM.LFP)
			{
				dsh.TempYMin = 0.001f;
				dsh.TempYMax = 2000.0f;
			}
		}

		public static void AssignDatasetZoom100Percent(CDataset Dataset)
		{
			AssignDatasetZoom100Percent(Dataset, false);
		}

		/// <summary>
		/// Resets zoom to the full extent. It clears TempZoomed, sets the Y range, and then sets X
		/// from the data length, from live-measurement settings, or from a 60-second fallback when
		/// there are no sub-datasets.
		/// </summary>
		public static void AssignDatasetZoom100Percent(CDataset Dataset, bool LiveMeasMode)
		{
			var dsh = Dataset.DatasetHeader;
			dsh.TempZoomed = false;

			// Any other dataset type only has TempZoomed cleared; its ranges are left unchanged.
			if (dsh.DatasetType != teNBM.TIM &&
				dsh.DatasetType != teNBM.HST &&
				dsh.DatasetType != teNBM.CON &&
				dsh.DatasetType != teNBM.LFS &&
				dsh.DatasetType != teNBM.LFP &&
				dsh.DatasetType != teNBM.LFT &&
				dsh.DatasetType != teNBM.WPH &&
				dsh.DatasetType != teNBM.DCT)
			{
				return;
			}

			AssignDatasetZoomY100Percent(dsh);

			if (dsh.DatasetType == teNBM.TIM)
			{
				dsh.TempXMin = 0.0f;

				// In live mode the X axis covers the whole planned TimerDuration rather than the
				// samples already stored, so the chart does not rescale as new data arrives.
				if (LiveMeasMode)
				{
					dsh.TempXMax = (int)((CDatasetHeaderTIM)dsh).TimerDuration.TotalSeconds;
				}
				else if (Dataset.SubDatasets.Count > 0)
				{
					dsh.TempXMax = Dataset.SubDatasets.Count * ((CDatasetHeaderTIM)dsh).TimerInterval;
				}
				else
				{
					dsh.TempXMax = 60.0f;
				}
			}
			else if (dsh.DatasetType == teNBM.HST)
			{
				// HST and WPH plot history ending at "now": X runs from a negative start to 0. In
				// live mode, a HistoryTimeScale of 5 gives TempXMin = -300.
				if (LiveMeasMode)
				{
					dsh.TempXMin = ((CDatasetHeaderHST)dsh).HistoryTimeScale * -60.0f;
				}
				else if (Dataset.SubDatasets.Count > 0)
				{
					float fDuration = (float)((CDatasetHeaderHST)dsh).GetDuration(Dataset.SubDatasets.Count);
					dsh.TempXMin = -fDuration;
				}
				else
				{
					dsh.TempXMin = -60.0f;
				}
				dsh.TempXMax = 0.0f;
			}
			else if (dsh.DatasetType == teNBM.CON)
			{
				var dshCON = (CDatasetHeaderCON)dsh;
				dsh.TempXMin = 0.0f;
				dsh.TempXMax = GetXConditional100Percent(dshCON);
			}
			else if (dsh.DatasetType == teNBM.LFS ||
					 dsh.DatasetType == teNBM.LFP)
			{
				dsh.TempXMin = 0.0f;
				double dFrequResolutionFreqDomain;
				if (dsh.DatasetType == teNBM.LFS)
				{
					dFrequResolutionFreqDomain = ((CDatasetHeaderLFS)dsh).FrequResolution;
				}
				else
				{
					dFrequResolutionFreqDomain = ((CDatasetHeaderLFST)dsh).FrequResolution;
				}
				// The spectral X maximum is 412 frequency bins. For example, FrequResolution 0.5
				// gives 206.
				dsh.TempXMax = (float)(412.0 * dFrequResolutionFreqDomain);
			}
			else if (dsh.DatasetType == teNBM.LFT)
			{

				dsh.TempXMin = 0.0f;

				if (Dataset.SubDatasets.Count > 0)
				{
					dsh.TempXMax = Dataset.SubDatasets.Count * ((CDatasetHeaderLFT)dsh).TimerInterval;
				}
				else
				{
					dsh.TempXMax = 60.0f;
				}
			}
			else if (dsh.DatasetType == teNBM.WPH)
			{
				if (Dataset.SubDatasets.Count > 0)
				{
					float fDuration = (float)((CDatasetHeaderWPH)dsh).GetDuration(Dataset.SubDatasets.Count);

					dsh.TempXMin = -fDuration;
				}
				else
				{
					dsh.TempXMin = -60.0f;
				}
				dsh.TempXMax = 0.0f;

			}
			else if (dsh.DatasetType == teNBM.DCT)
			{
				dsh.TempXMin = 0.0f;
				if (Dataset.SubDatasets.Count > 0)
				{
					dsh.TempXMax = Dataset.SubDatasets.Count * ((CDatasetHeaderDCT)dsh).TimerInterval;
				}
				else
				{
					dsh.TempXMax = 60.0f;
				}
			}
		}
		/// <summary>
		/// Computes a running mean of RssAvg over a window of TempPostAvgTime / Interval samples
		/// and stores it, one value per sub-dataset, in TempPostAvgValues. A non-shaped probe's
		/// values are converted to FieldStrengthHcomb before they are summed.
		/// </summary>
		public static void CalcPostAvgValuesHST(CDatasetHeaderHST dshHST, List<CSubDataset> SubDatasets)
		{
			var NumMaxValue = SubDatasets.Count;
			var PostAvgValues = new double[NumMaxValue];

			var isShapedProbe = dshHST.IsShapedProbe;
			// Rounds to one decimal place; the int cast then drops any remaining fraction.
			var iNumAvgValues = (int)Math.Round(dshHST.TempPostAvgTime / dshHST.Interval, 1);
			// The index of the sample that leaves the window starts negative, so nothing is
			// subtracted until the window is full. With a window of 3 over values a, b, c, d, the
			// outputs are a/1, (a+b)/2, (a+b+c)/3, then (b+c+d)/3.
			var iAvgValuesDelIndex = -iNumAvgValues;
			var iAvgCount = 0;
			var AvgValues = 0.0;

			for (var i = 0; i < NumMaxValue; i++)
			{
				var csHST = (CSubDatasetHST)SubDatasets[i];
				// iAvgCount grows by one per sample until it reaches the window size and then
				// stays there. It is therefore the divisor for both the partial leading windows
				// and the full ones.
				if (iAvgCount < iNumAvgValues)
				{
					iAvgCount++;
				}

				if (isShapedProbe)
				{
					AvgValues += csHST.RssAvg;

					if (iAvgValuesDelIndex >= 0)
					{
						AvgValues -= ((CSubDatasetHST)SubDatasets[iAvgValuesDelIndex]).RssAvg;
					}
				}
				else
				{
					AvgValues += CSharedObjects.UnitConversion(
						csHST.RssAvg,
						dshHST.Unit, teNBM.FieldStrengthHcomb);

					if (iAvgValuesDelIndex >= 0)
					{
						AvgValues -= CSharedObjects.UnitConversion(
							((CSubDatasetHST)SubDatasets[iAvgValuesDelIndex]).RssAvg,
							dshHST.Unit,
							teNBM.FieldStrengthHcomb);
					}
				}

				iAvgValuesDelIndex++;
				// With a window size of 0, iAvgCount stays 0 and this divides by zero.
				PostAvgValues[i] = AvgValues/iAvgCount;
			}

			dshHST.TempPostAvgValues = PostAvgValues;
		}

		/// <summary>
		/// Performs the same running mean as CalcPostAvgValuesHST for TIM data. The window size
		/// comes from TempPostAvgTime / TimerInterval without rounding.
		/// </summary>
		public static void CalcPostAvgValuesT1(CDatasetHeaderTIM dshTIM, List<CSubDataset> SubDatasets)
		{
			var NumMaxValue = SubDatasets.Count;
			var PostAvgValues = new double[NumMaxValue];

			var isShapedProbe = dshTIM.IsShapedProbe;
			var iNumAvgValues = dshTIM.TempPostAvgTime / dshTIM.TimerInterval;
			var iAvgValuesDelIndex = -iNumAvgValues;
			var iAvgCount = 0;
			var AvgValues = 0.0;

			for (var i = 0; i < NumMaxValue; i++)
			{
				var cs = (CSubDatasetT1)SubDatasets[i];
				if (iAvgCount < iNumAvgValues)
				{
					iAvgCount++;
				}

				if (isShapedProbe)
				{
					AvgValues += cs.RssAvg;

					if (iAvgValuesDelIndex >= 0)
					{
						AvgValues -= ((CSubDatasetT1)SubDatasets[iAvgValuesDelIndex]).RssAvg;
					}
				}
				else
				{
					AvgValues += CSharedObjects.UnitConversion(
						cs.RssAvg,
						dshTIM.Unit, teNBM.FieldStrengthHcomb);

					if (iAvgValuesDelIndex >= 0)
					{
						AvgValues -= CSharedObjects.UnitConversion(
							((CSubDatasetT1)SubDatasets[iAvgValuesDelIndex]).RssAvg,
							dshTIM.Unit,
							teNBM.FieldStrengthHcomb);
					}
				}

				iAvgValuesDelIndex++;
				PostAvgValues[i] = AvgValues/iAvgCount;
			}

			// Both fields receive the same array instance, so writing into one array's elements is
			// visible through the other field.
			dshTIM.TempPostAvgValuesE = PostAvgValues;
			dshTIM.TempPostAvgValuesH = PostAvgValues;

		}
		/// <summary>
		/// Computes a running RMS of Rss over a window of TempPostAvgRmsTime / TimerInterval
		/// samples. An Rss of -1 marks an invalid sample, which is left out of both the sum and the
		/// divisor. An output of -1 means the window held no valid sample.
		/// </summary>
		public static void CalcPostAvgRmsValuesLFT(
			CDatasetHeaderLFT dshLFT,
			List<CSubDataset> SubDatasets)
		{
			int NumMaxValue = SubDatasets.Count;
			var PostAvgValues = new double[NumMaxValue];

			var iNumAvgValues = dshLFT.TempPostAvgRmsTime / dshLFT.TimerInterval;
			var iAvgValuesDelIndex = -iNumAvgValues;
			var iAvgCount = 0;
			var iValidCount = 0;
			var AvgValues = 0.0;
			var iInvalidAtSub = 0;

			for (var i = 0; i < NumMaxValue; i++)
			{
				var cs = (CSubDatasetLFT)SubDatasets[i];
				// iInvalidAtSub is set to the window size at each invalid sample and then counts
				// down. While it is above 0, the window still contains an invalid sample and the
				// valid-only divisor must be used.
				if (cs.Rss == -1)
				{
					iInvalidAtSub = iNumAvgValues;
				}
				else
				{
					iInvalidAtSub--;
					if (iInvalidAtSub < 0)
					{
						iInvalidAtSub = 0;
					}
				}

				// iValidCount is kept equal to the number of valid samples in the current window:
				// it is raised as the window grows, lowered for each invalid sample entering, and
				// raised again when an invalid sample leaves.
				if (iAvgCount < iNumAvgValues)
				{
					iAvgCount++;
					iValidCount++;
				}

				if (cs.Rss == -1)
				{
					iValidCount--;
				}
				else
				{
					AvgValues += cs.Rss * cs.Rss;
				}

				// Removing the sample that leaves the window keeps the sum to exactly the last
				// iNumAvgValues samples. For example, with a window of 2 over 3, -1, 4, 5, the
				// outputs are 3, 3 (valid-only), 4 (valid-only), then sqrt((16+25)/2).
				if (iAvgValuesDelIndex >= 0)
				{
					if (((CSubDatasetLFT)SubDatasets[iAvgValuesDelIndex]).Rss == -1)
					{
						iValidCount++;
					}
					else
					{
						AvgValues -= ((CSubDatasetLFT)SubDatasets[iAvgValuesDelIndex]).Rss *
							 ((CSubDatasetLFT)SubDatasets[iAvgValuesDelIndex]).Rss;
					}
				}

				iAvgValuesDelIndex++;

				// Once no invalid sample is left in the window, iValidCount equals iAvgCount, so
				// both branches agree.
				if (iInvalidAtSub > 0)
				{
					if (iValidCount == 0)
					{
						PostAvgValues[i] = -1.0;
					}
					else
					{
						PostAvgValues[i] = AvgValues / iValidCount;
						PostAvgValues[i] = Math.Sqrt(PostAvgValues[i]);
					}
				}
				else
				{
					PostAvgValues[i] = AvgValues / iAvgCount;
					PostAvgValues[i] = Math.Sqrt(PostAvgValues[i]);
				}
			}

			dshLFT.TempPostAvgRmsValues = PostAvgValues;

		}
		/// <summary>
		/// Computes the same invalid-aware running window as CalcPostAvgRmsValuesLFT, but sums Rss
		/// directly, so the result is an arithmetic mean rather than an RMS.
		/// </summary>
		public static void CalcPostAvgMeanValuesLFT(
			CDatasetHeaderLFT dshLFT,
			List<CSubDataset> SubDatasets)
		{
			int NumMaxValue = SubDatasets.Count;
			var PostAvgValues = new double[NumMaxValue];

			var iNumAvgValues = dshLFT.TempPostAvgMeanTime / dshLFT.TimerInterval;
			var iAvgValuesDelIndex = -iNumAvgValues;
			var iAvgCount = 0;
			var iValidCount = 0;
			var AvgValues = 0.0;
			var iInvalidAtSub = 0;

			for (var i = 0; i < NumMaxValue; i++)
			{
				var cs = (CSubDatasetLFT)SubDatasets[i];
				if (cs.Rss == -1)
				{
					iInvalidAtSub = iNumAvgValues;
				}
				else
				{
					iInvalidAtSub--;
					if (iInvalidAtSub < 0)
					{
						iInvalidAtSub = 0;
					}
				}

				if (iAvgCount < iNumAvgValues)
				{
					iAvgCount++;
					iValidCount++;
				}

				if (cs.Rss == -1)
				{
					iValidCount--;
				}
				else
				{
					AvgValues += cs.Rss;
				}

				if (iAvgValuesDelIndex >= 0)
				{
					if (((CSubDatasetLFT)SubDatasets[iAvgValuesDelIndex]).Rss == -1)
					{
						iValidCount++;
					}
					else
					{
						AvgValues -= ((CSubDatasetLFT)SubDatasets[iAvgValuesDelIndex]).Rss;
					}
				}

				iAvgValuesDelIndex++;

				if (iInvalidAtSub > 0)
				{
					if (iValidCount == 0)
					{
						PostAvgValues[i] = -1.0;
					}
					else
					{
						PostAvgValues[i] = AvgValues / iValidCount;
					}
				}
				else
				{
					PostAvgValues[i] = AvgValues / iAvgCount;
				}
			}

			dshLFT.TempPostAvgMeanValues = PostAvgValues;

		}
		/// <summary>
		/// Stores in TempActMedianValue the median of all valid Rss values across the whole series,
		/// not per window. It stores -1 when no value is valid.
		/// </summary>
		public static void CalcActMedianValuesLFT(
			CDatasetHeaderLFT dshLFT,
			List<CSubDataset> SubDatasets)
		{
			var NumMaxValue = SubDatasets.Count;
			var tempAct = new double[NumMaxValue];

			var bSortedDone = true;
			var iCountSub = 0;

			// Valid values are packed into the front of tempAct. Only the first iCountSub entries
			// are sorted and read; the rest stay 0.
			for (var i = 0; i < NumMaxValue; i++)
			{
				if (((CSubDatasetLFT)SubDatasets[i]).Rss != -1)
				{
					tempAct[iCountSub] = ((CSubDatasetLFT)SubDatasets[i]).Rss;
					iCountSub++;
				}
			}

			// A bubble sort that repeats passes until a pass makes no swap.
			do
			{
				bSortedDone = true;
				for (var i = 0; i < iCountSub - 1; i++)
				{
					if (tempAct[i] > tempAct[i + 1])
					{
						var dSwap = tempAct[i];
						tempAct[i] = tempAct[i + 1];
						tempAct[i + 1] = dSwap;

						bSortedDone = false;
					}
				}
			} while (!bSortedDone);

			// An even count averages the two middle values: sorted 1, 2, 5, 9 gives pos 1 and
			// (2+5)/2 = 3.5. An odd count of 3 reads index 1.
			var rest = iCountSub % 2;
			var pos = 0;
			if (iCountSub == 0)
			{
				dshLFT.TempActMedianValue = -1.0;
			}
			else if (rest == 0)
			{
				pos = Math.Max(iCountSub / 2 - 1, 0);
				dshLFT.TempActMedianValue = 0.5 * (tempAct[pos] + tempAct[pos + 1]);
			}
			else
			{
				pos = (iCountSub - 1) / 2;
				dshLFT.TempActMedianValue = tempAct[pos];
			}

		}
		/// <summary>
		/// Computes an invalid-aware running RMS, like the LFT version, over DCT Total values. Each
		/// Total is first converted from its own MeasRangeTotal into a common unit, so samples
		/// taken in different ranges can be summed together.
		/// </summary>
		public static void CalcPostAvgRmsValuesDCT(
			CDatasetHeaderDCT dshDCT,
			List<CSubDataset> SubDatasets)
		{
			var NumMaxValue = SubDatasets.Count;
			var PostAvgValues = new double[NumMaxValue];

			var RangeDest = teNBM.FieldV;
			var iNumAvgValues = dshDCT.TempPostAvgRmsTime / dshDCT.TimerInterval;
			var iAvgValuesDelIndex = -iNumAvgValues;
			var iAvgCount = 0;
			var iValidCount = 0;
			var AvgValues = 0.0;
			var iInvalidAtSub = 0;

			for (var i = 0; i < NumMaxValue; i++)
			{
				var cs = (CSubDatasetDCT)SubDatasets[i];
				// The common unit is the first sample's MeasRangeTotal. The FieldV initial value
				// is used only when the list is empty, in which case the loop never runs.
				if (i == 0)
				{
					RangeDest = cs.MeasRangeTotal;
					if (RangeDest != dshDCT.Unit)
					{
						RangeDest = cs.MeasRangeTotal;
					}
				}

				// The converted value is cast to float before the -1 invalid-marker test. The
				// value leaving the window is converted the same way, so the amount subtracted
				// matches the amount that was added.
				var dVal = (float)CSharedObjects.UnitConversionHP01(
					cs.Total,
					cs.MeasRangeTotal,
					RangeDest);

				if (dVal == -1)
				{
					iInvalidAtSub = iNumAvgValues;
				}
				else
				{
					iInvalidAtSub--;
					if (iInvalidAtSub < 0)
					{
						iInvalidAtSub = 0;
					}
				}

				if (iAvgCount < iNumAvgValues)
				{
					iAvgCount++;
					iValidCount++;
				}

				if (dVal == -1)
				{
					iValidCount--;
				}
				else
				{
					AvgValues += dVal * dVal;
				}

				if (iAvgValuesDelIndex >= 0)
				{
					var dVal2 = (float)CSharedObjects.UnitConversionHP01(
						((CSubDatasetDCT)SubDatasets[iAvgValuesDelIndex]).Total,
						((CSubDatasetDCT)SubDatasets[iAvgValuesDelIndex]).MeasRangeTotal,
						RangeDest);
					if (dVal2 == -1)
					{
						iValidCount++;
					}
					else
					{
						AvgValues -= dVal2 * dVal2;
					}
				}

				iAvgValuesDelIndex++;

				if (iInvalidAtSub > 0)
				{
					if (iValidCount == 0)
					{
						PostAvgValues[i] = -1.0;
					}
					else
					{
						PostAvgValues[i] = AvgValues / iValidCount;
						PostAvgValues[i] = Math.Sqrt(PostAvgValues[i]);
					}
				}
				else
				{
					PostAvgValues[i] = AvgValues / iAvgCount;
					PostAvgValues[i] = Math.Sqrt(PostAvgValues[i]);
				}
			}

			dshDCT.TempPostAvgRmsValues = PostAvgValues;

		}
		/// <summary>
		/// Computes a running arithmetic mean of DCT Total values, converted into the first
		/// sample's measurement range, with the same handling of invalid (-1) samples as the RMS
		/// version.
		/// </summary>
		public static void CalcPostAvgMeanValuesDCT(
			CDatasetHeaderDCT dshDCT,
			List<CSubDataset> SubDatasets)
		{
			var NumMaxValue = SubDatasets.Count;
			var PostAvgValues = new double[NumMaxValue];

			var RangeDest = teNBM.FieldV;
			var iNumAvgValues = dshDCT.TempPostAvgMeanTime / dshDCT.TimerInterval;
			var iAvgValuesDelIndex = -iNumAvgValues;
			var iAvgCount = 0;
			var iValidCount = 0;
			var AvgValues = 0.0;
			var iInvalidAtSub = 0;

			for (var i = 0; i < NumMaxValue; i++)
			{
				var cs = (CSubDatasetDCT)SubDatasets[i];
				if (i == 0)
				{
					RangeDest = cs.MeasRangeTotal;
				}

				var dVal = (float)CSharedObjects.UnitConversionHP01(
					cs.Total,
					cs.MeasRangeTotal,
					RangeDest);

				if (dVal == -1)
				{
					iInvalidAtSub = iNumAvgValues;
				}
				else
				{
					iInvalidAtSub--;
					if (iInvalidAtSub < 0)
					{
						iInvalidAtSub = 0;
					}
				}

				if (iAvgCount < iNumAvgValues)
				{
					iAvgCount++;
					iValidCount++;
				}

				if (dVal == -1)
				{
					iValidCount--;
				}
				else
				{
					AvgValues += dVal;
				}

				if (iAvgValuesDelIndex >= 0)
				{
					var dVal2 = (float)CSharedObjects.UnitConversionHP01(
						((CSubDatasetDCT)SubDatasets[iAvgValuesDelIndex]).Total,
						((CSubDatasetDCT)SubDatasets[iAvgValuesDelIndex]).MeasRangeTotal,
						RangeDest);
					if (dVal2 == -1)
					{
						iValidCount++;
					}
					else
					{
						AvgValues -= dVal2;
					}
				}

				iAvgValuesDelIndex++;

				if (iInvalidAtSub > 0)
				{
					if (iValidCount == 0)
					{
						PostAvgValues[i] = -1.0;
					}
					else
					{
						PostAvgValues[i] = AvgValues / iValidCount;
					}
				}
				else
				{
					PostAvgValues[i] = AvgValues / iAvgCount;
				}
			}

			dshDCT.TempPostAvgMeanValues = PostAvgValues;

		}
		/// <summary>
		/// Computes the median over the whole series of DCT Total values, converted into the first
		/// sample's measurement range. Converted values equal to -1 are skipped. If none remain,
		/// TempActMedianValue is set to -1.
		/// </summary>
		public static void CalcActMedianValuesDCT(
			CDatasetHeaderDCT dshDCT,
			List<CSubDataset> SubDatasets)
		{
			var NumMaxValue = SubDatasets.Count;
			var tempAct = new double[NumMaxValue];

			var bSortedDone = true;
			var iCountSub = 0;
			var RangeDest = teNBM.FieldV;

			for (var i = 0; i < NumMaxValue; i++)
			{
				if (i == 0)
				{
					RangeDest = ((CSubDatasetDCT)SubDatasets[i]).MeasRangeTotal;
				}

				var dVal = (float)CSharedObjects.UnitConversionHP01(
					((CSubDatasetDCT)SubDatasets[i]).Total,
					((CSubDatasetDCT)SubDatasets[i]).MeasRangeTotal,
					RangeDest);

				if (dVal != -1)
				{
					tempAct[iCountSub] = dVal;
					iCountSub++;
				}
			}

			do
			{
				bSortedDone = true;
				for (var i = 0; i < iCountSub - 1; i++)
				{
					if (tempAct[i] > tempAct[i + 1])
					{
						var dSwap = tempAct[i];
						tempAct[i] = tempAct[i + 1];
						tempAct[i + 1] = dSwap;

						bSortedDone = false;
					}
				}
			} while (!bSortedDone);

			var rest = iCountSub % 2;
			var pos = 0;
			if (iCountSub == 0)
			{
				dshDCT.TempActMedianValue = -1.0;
			}
			else if (rest == 0)
			{
				pos = Math.Max(iCountSub / 2 - 1, 0);
				dshDCT.TempActMedianValue = 0.5 * (tempAct[pos] + tempAct[pos + 1]);
			}
			else
			{
				pos = (iCountSub - 1) / 2;
				dshDCT.TempActMedianValue = tempAct[pos];
			}
		}
	}
}
