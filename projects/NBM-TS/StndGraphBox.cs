/*
 * Shows a resizable modal window that plots a standard's limit curve for either the E or the H
 * field on log-log axes, with a marker the user drags or types in. A single lazily created form is
 * reused: the static ShowDialog loads the segment source, count and stop frequency into it and
 * shows it modally. On the first VisibleChanged after that, InitValues, InitGraph, InitXAxis,
 * InitYAxis and FillGraph run in that order; each step relies on fields set by the one before.
 * Changing the unit clears the three panes and reruns the same chain, and closing the form clears
 * the panes so the next showing starts empty.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using System.Drawing.Drawing2D;
using Jalvanor.Standard;
using Jalvanor.Standard.NBM;
using Jalvanor.Constants.NBM;
using Jalvanor.Graph;

namespace Jalvanor.NBM_TS
{
	public class StndGraphBox : Office2007FormCustom
	{
		#region Attributes

		/// <summary>
		/// The one shared instance, created on the first ShowDialog and reused afterwards;
		/// m_OriginalSize is restored on each showing so a resize from an earlier use does not
		/// carry over.
		/// </summary>
		private static StndGraphBox m_GraphBox;
		private static Size m_OriginalSize;
		/// <summary>
		/// Bound by ShowDialog to either the E or the H segment getter, so the rest of the form
		/// works without knowing which field it shows; it is reset to null once the dialog closes.
		/// </summary>
		private delegate CStandardSegment GetFieldSegmentDelegate(int Index);
		private GetFieldSegmentDelegate GetFieldSegment;
		private int m_nFieldSegmentsCount;
		/// <summary>
		/// X of the final curve point; the last segment is evaluated up to this frequency.
		/// </summary>
		private double m_dStopFreq;
		
		/// <summary>
		/// Corner points of the curve in Hz and in the selected unit. Entry i is where segment i
		/// starts, and the extra last entry is the stop frequency, so each array holds
		/// m_nFieldSegmentsCount + 1 entries.
		/// </summary>
		private float[] m_arFixedPointsX;
		private float[] m_arFixedPointsY;
		
		/// <summary>
		/// InitValues first holds the raw data extremes here, then InitGraph widens them to whole
		/// powers of ten, which the axis tick code then reads.
		/// </summary>
		private double m_dXMin;
		private double m_dXMax;
		private double m_dYMin;
		private double m_dYMax;

		/// <summary>
		/// Makes VisibleChanged build the graph only once per ShowDialog call, even if visibility
		/// toggles again.
		/// </summary>
		private bool m_fFirstVisible;

		private Pen m_PenGrid;
		private Pen m_PenTrace1;
		private Font m_FontAxis;

		#endregion

        #region Properties

        #endregion

        #region Constructors

        static StndGraphBox()
		{
						
		}

		/// <summary>
		/// Private so that instances come only from the static ShowDialog.
		/// </summary>
		private StndGraphBox()
		{
			InitializeComponent();

			labelStndGraphUnit.Text = CDictionary.GetDictionaryEntry(labelStndGraphUnit.Name);
			labelStndGraphFreq.Text = CDictionary.GetDictionaryEntry(labelStndGraphFreq.Name);
			labelStndGraphLimit.Text = CDictionary.GetDictionaryEntry(labelStndGraphLimit.Name);

			// The axis is in Hz, while the marker text box works in MHz.
			labelXAxis.Text = "[" + "Hz" + "]";

			// Offers five units; limits are always computed in V_PER_M and then converted to the
			// selected one.
			CValueDisplayPair[] instDataSource = new CValueDisplayPair[5];
			instDataSource[0] = new CValueDisplayPair(teNBM.V_PER_M, CSharedObjects.GetUnitString(teNBM.V_PER_M));
			instDataSource[1] = new CValueDisplayPair(teNBM.A_PER_M, CSharedObjects.GetUnitString(teNBM.A_PER_M));
			instDataSource[2] = new CValueDisplayPair(teNBM.W_PER_M_SQUARED, CSharedObjects.GetUnitString(teNBM.W_PER_M_SQUARED));
			instDataSource[3] = new CValueDisplayPair(teNBM.mW_PER_CM_SQUARED, CSharedObjects.GetUnitString(teNBM.mW_PER_CM_SQUARED));
            instDataSource[4] = new CValueDisplayPair(teNBM.A_PER_mM, CSharedObjects.GetUnitString(teNBM.A_PER_mM));
			comboboxUnit.DataSource = instDataSource;

			this.graphPaneYAxis.BackColor = Color.Transparent;
			this.graphPaneXAxis.BackColor = Color.Transparent;

			m_OriginalSize = this.Size;

			m_FontAxis = this.Font;
			m_PenGrid			= new Pen(Color.Black);
			m_PenGrid.DashStyle	= DashStyle.Dot;
			m_PenTrace1 = new Pen(Color.Red, 2f);
			
            ModifySizes();
		}

		/// <summary>
		/// Extends both axis panes past the graph area by one label height or width at each end,
		/// and pads them by the same amount, so labels at the outermost ticks have room while the
		/// plotted range stays aligned with the graph. If CreateGraphics throws, the layout is left
		/// unchanged.
		/// </summary>
		private void ModifySizes()
		{
			Graphics grf;
			try
			{
				grf = this.CreateGraphics();
			}
			catch
			{
				return;
			}
			
			// The sample strings size the label margins; the extra pixel keeps the height margin
			// from being truncated.
			int nHeightFont		= (int)grf.MeasureString("88", m_FontAxis).Height;
			nHeightFont++;
			int nWidthFont		= (int)grf.MeasureString("1000", m_FontAxis).Width;

			//GraphPaneYAxis
			graphPaneYAxis.Location = new Point(graphPaneYAxis.Location.X, graphPaneYAxis.Location.Y - nHeightFont);
			// For example, a measured height of 13 becomes 14, so the pane moves up 14 and grows
			// by 28.
			graphPaneYAxis.Height += 2 * nHeightFont;

			graphPaneYAxis.Padding = new Padding(0, nHeightFont, 0, nHeightFont);

			graphPaneYAxis.Anchor = ((AnchorStyles)(((AnchorStyles.Top | AnchorStyles.Bottom)
						| AnchorStyles.Left)));

			//GraphPaneXAxis
			graphPaneXAxis.Location = new Point(graphPaneXAxis.Location.X, graphPaneYAxis.Location.Y + graphPaneYAxis.Height - nHeightFont / 2);
			// The X pane's top was placed half a label height above the Y pane's bottom, and here
			// it is shifted left by one label width and widened by two.
			graphPaneXAxis.Location = new Point(graphPaneXAxis.Location.X - nWidthFont, graphPaneXAxis.Location.Y);
			graphPaneXAxis.Width += 2 * nWidthFont;

			graphPaneXAxis.Padding = new Padding(nWidthFont, 0, nWidthFont, 0);

			graphPaneXAxis.Anchor = ((AnchorStyles)(((AnchorStyles.Bottom | AnchorStyles.Left)
						| AnchorStyles.Right)));

			grf.Dispose();
		}

		#endregion

		#region Methods

		#region Implementation

		/// <summary>
		/// Shows nothing if Standard or Caption is null or E_Or_H_Field is neither 1 (E) nor 2 (H).
		/// Marker fields are cleared and the unit is reset to V_PER_M before showing.
		/// </summary>
		public static void ShowDialog(CStandardSRM Standard, string Caption, int E_Or_H_Field)
		{
			if (Standard == null || Caption == null) return;

			if (m_GraphBox == null) m_GraphBox = new StndGraphBox();
			m_GraphBox.Text = Caption;

			m_GraphBox.labelStandard.Text = Standard.StandardName + "\n";
			m_GraphBox.textBoxMarkerFreq.Text = string.Empty;
			m_GraphBox.labelMarkerValue.Text = string.Empty;
			m_GraphBox.comboboxUnit.SelectedValue = teNBM.V_PER_M;

			m_GraphBox.WindowState = FormWindowState.Normal;
			m_GraphBox.Size = m_OriginalSize;
			m_GraphBox.m_fFirstVisible = true;

			if (E_Or_H_Field == 1)
			{
				m_GraphBox.m_nFieldSegmentsCount = Standard.EFieldSegmentsCount;
				m_GraphBox.GetFieldSegment = Standard.GetEFieldSegment;
				m_GraphBox.m_dStopFreq = Standard.EStopFrequency;
			}
			else if (E_Or_H_Field == 2)
			{
				m_GraphBox.m_nFieldSegmentsCount = Standard.HFieldSegmentsCount;
				m_GraphBox.GetFieldSegment = Standard.GetHFieldSegment;
				m_GraphBox.m_dStopFreq = Standard.HStopFrequency;
			}
			else
			{
				return;
			}

			// Blocks until the user closes the form; the data references are then cleared so the
			// reused instance keeps no segments between calls.
			m_GraphBox.ShowDialog();

			m_GraphBox.GetFieldSegment = null;
			m_GraphBox.m_arFixedPointsX = null;
			m_GraphBox.m_arFixedPointsY = null;
		}

		/// <summary>
		/// Returns false when there are no segments, which leaves the graph unbuilt. Each point's y
		/// is Value * Frequency^Steepness converted from V_PER_M. For example, Value 2, Steepness
		/// 0.5 and Frequency 100 give 2 * 10 = 20 V/m. The running minimum and maximum start at the
		/// opposite double extremes, so the first point sets both.
		/// </summary>
		private bool InitValues()
		{
			if (m_nFieldSegmentsCount == 0) return false;

			teNBM unit = (teNBM)comboboxUnit.SelectedValue;
			m_dYMin = double.MaxValue;
			m_dYMax = double.MinValue;
			double value;

			int nLengthPointsArray	= m_nFieldSegmentsCount + 1;
			m_arFixedPointsX		= new float[nLengthPointsArray];
			m_arFixedPointsY		= new float[nLengthPointsArray];
			
			CStandardSegment iStndSegment = null;				
			for (int i = 0; i < m_nFieldSegmentsCount; i++)
			{
				iStndSegment = GetFieldSegment(i);
				if (i == 0)
				{
					m_dXMin			= iStndSegment.Frequency;
				}
				m_arFixedPointsX[i] = (float)iStndSegment.Frequency;
				value				= iStndSegment.Value * Math.Pow(iStndSegment.Frequency, iStndSegment.Steepness);
				//Unit Conversion
				value				= CSharedObjects.UnitConversion(value, teNBM.V_PER_M, unit);
				m_arFixedPointsY[i] = (float)value;
				if (value < m_dYMin) m_dYMin = value;
				if (value > m_dYMax) m_dYMax = value;
			}

			// The last point reuses the final segment's formula at the stop frequency, so the last
			// segment is drawn to its end.
			m_dXMax							= m_dStopFreq;
			if (iStndSegment != null)
			{
				m_arFixedPointsX[nLengthPointsArray - 1] = (float)m_dStopFreq;
				value						= iStndSegment.Value * Math.Pow(m_dStopFreq, iStndSegment.Steepness);
				//Unit Conversion
				value							= CSharedObjects.UnitConversion(value, teNBM.V_PER_M, unit);
				m_arFixedPointsY[nLengthPointsArray - 1] = (float)value;
				if (value < m_dYMin) m_dYMin = value;
				if (value > m_dYMax) m_dYMax = value;
			}

			return true;
		}

		/// <summary>
		/// Rounds each axis limit outward to a power of ten. When the limit's log, rounded to one
		/// decimal, already equals that whole number, it steps one decade further so the curve does
		/// not touch the border. Example: a first X of 9 Hz gives log 0.954, floor 0 and rounded
		/// 1.0, so XMin is 10^0 = 1. A first X of 10 Hz gives log 1.0, which equals the floor, so
		/// XMin is also 1. A last X of 100 Hz gives ceiling 2, which equals the rounded 2.0, so
		/// XMax is 1000.
		/// </summary>
		private void InitGraph()
		{
			graphPaneGraph.SwitchToLogLog();
			graphPaneYAxis.SwitchToLogLog();
			graphPaneXAxis.SwitchToLogLog();

			double log	= Math.Log10((double)m_arFixedPointsX[0]);
			double floor= Math.Floor(log);
			if (floor != Math.Round(log, 1))
			{
				log		= floor;
			}
			else
			{
				log		= floor - 1;
			}
			m_dXMin		= Math.Pow(10.0, log);
			graphPaneGraph.XMin = (float)m_dXMin;
			
			log			= Math.Log10((double)m_arFixedPointsX[m_arFixedPointsX.Length - 1]);
			floor		= Math.Ceiling(log);
			if (floor != Math.Round(log, 1))
			{
				log		= floor;
			}
			else
			{
				log		= floor + 1;
			}
			m_dXMax		= Math.Pow(10.0, log);
			graphPaneGraph.XMax = (float)m_dXMax;

			graphPaneXAxis.XMin = (float)m_dXMin;
			graphPaneXAxis.XMax = (float)m_dXMax;
			
			log			= Math.Log10(m_dYMin);
			floor		= Math.Floor(log);
			if (floor != Math.Round(log, 1))
			{
				log		= floor;
			}
			else
			{
				log		= floor - 1;
			}
			m_dYMin		= Math.Pow(10.0, log);
			graphPaneGraph.YMin = (float)m_dYMin;
			
			log			= Math.Log10(m_dYMax);
			floor		= Math.Ceiling(log);
			if (floor != Math.Round(log, 1))
			{
				log		= floor;
			}
			else
			{
				log		= floor + 1;
			}
			m_dYMax		= Math.Pow(10.0, log);
			graphPaneGraph.YMax = (float)m_dYMax;
			
			graphPaneYAxis.YMin = (float)m_dYMin;
			graphPaneYAxis.YMax = (float)m_dYMax;
		}

		/// <summary>
		/// Places a centred text label at each major tick along the top edge of the X pane, and a
		/// dotted vertical grid line at every tick, major or minor, in the graph pane.
		/// </summary>
		private void InitXAxis()
		{
			double[] arMajorTickMarks	= GraphPane.CalcMajorTickMarksLog(m_dXMin, m_dXMax);
			double[] arTickMarks		= GraphPane.CalcTickMarksLog(m_dXMin, m_dXMax);
			
			CGraphicalObjectText[] arText = new CGraphicalObjectText[arMajorTickMarks.Length];
			for (int i = 0; i < arMajorTickMarks.Length; i++)
			{
				arText[i]					= new CGraphicalObjectText();
				arText[i].Font				= m_FontAxis;
				arText[i].Brush				= Brushes.Black;
				arText[i].HorizontalAlignment=StringAlignment.Center;
				arText[i].VerticalAlignment	= StringAlignment.Near;
				arText[i].Points[0]			= new PointF((float)arMajorTickMarks[i], graphPaneXAxis.YMax);
				arText[i].Text				= CSharedObjects.TickMarkValueToString(arMajorTickMarks[i]);
			}
			graphPaneXAxis.AddGraphicalObjects(arText);

			CGraphicalObjectXGridLine[] arGridLines	= new CGraphicalObjectXGridLine[arTickMarks.Length];
			for (int i = 0; i < arTickMarks.Length; i++)
			{
				arGridLines[i]		= new CGraphicalObjectXGridLine();
				arGridLines[i].Pen	= m_PenGrid;
				arGridLines[i].Points[0] = new PointF((float)arTickMarks[i], 0);
			}
			graphPaneGraph.AddGraphicalObjects(arGridLines);
		}

		/// <summary>
		/// Also refreshes the Y axis caption with the current unit. Labels are right-aligned 10
		/// units left of the Y pane's right edge, and horizontal grid lines go into the graph pane.
		/// </summary>
		private void InitYAxis()
		{
			verticalLabelYAxis.Text		= "[" + CSharedObjects.GetUnitString((teNBM)comboboxUnit.SelectedValue) + "]";
			double[] arMajorTickMarks	= GraphPane.CalcMajorTickMarksLog(m_dYMin, m_dYMax);
			double[] arTickMarks		= GraphPane.CalcTickMarksLog(m_dYMin, m_dYMax);
			
			CGraphicalObjectText[] arText = new CGraphicalObjectText[arMajorTickMarks.Length];
			for (int i = 0; i < arMajorTickMarks.Length; i++)
			{
				arText[i]					= new CGraphicalObjectText();
				arText[i].Font				= m_FontAxis;
				arText[i].Brush				= Brushes.Black;
				arText[i].HorizontalAlignment= StringAlignment.Far;
				arText[i].VerticalAlignment	= StringAlignment.Center;
				arText[i].Points[0]			= new PointF(graphPaneYAxis.XMax - 10, (float)arMajorTickMarks[i]);
				arText[i].Text				= CSharedObjects.TickMarkValueToString(arMajorTickMarks[i]);
			}
			graphPaneYAxis.AddGraphicalObjects(arText);
			
			CGraphicalObjectYGridLine[] arGridLines	= new CGraphicalObjectYGridLine[arTickMarks.Length];
			for (int i = 0; i < arTickMarks.Length; i++)
			{
				arGridLines[i]		= new CGraphicalObjectYGridLine();
				arGridLines[i].Pen	= m_PenGrid;
				arGridLines[i].Points[0] = new PointF(0, (float)arTickMarks[i]);
			}
			graphPaneGraph.AddGraphicalObjects(arGridLines);
		}

		/// <summary>
		/// Draws one red line per segment, from point i to point i+1, which is why the point arrays
		/// have one more entry than the segment count.
		/// </summary>
		private void FillGraph()
		{
			CGraphicalObject[] arLines	= new CGraphicalObject[m_nFieldSegmentsCount];
			CGraphicalObjectLine iLine;
			for (int i = 0; i < m_nFieldSegmentsCount; i++)
			{
				iLine			= new CGraphicalObjectLine();
				iLine.Pen		= m_PenTrace1;
				iLine.Points[0] = new PointF(m_arFixedPointsX[i], m_arFixedPointsY[i]);
				iLine.Points[1]	= new PointF(m_arFixedPointsX[i + 1], m_arFixedPointsY[i + 1]);
				arLines[i]		= iLine;
			}
			graphPaneGraph.AddGraphicalObjects(arLines);

			//Set marker
			graphPaneGraph.CenterMarker01();
		}

		#endregion Implementation

		#region Event Handling

		/// <summary>
		/// If InitValues fails the graph stays empty, but the flag is still cleared so no later
		/// visibility change retries.
		/// </summary>
		private void StndGraphBox_VisibleChanged(object sender, EventArgs e)
		{
			if (m_fFirstVisible && this.Visible)
			{
				if (InitValues())
				{
					InitGraph();
					InitXAxis();
					InitYAxis();
					FillGraph();
				}
				m_fFirstVisible = false;
			}
		}

		private void panelBG_Paint(object sender, PaintEventArgs e)
		{
			Brush brush = new LinearGradientBrush(panelBG.ClientRectangle, Color.White, Color.LightGray, 90);
			e.Graphics.FillRectangle(brush, panelBG.ClientRectangle);
			brush.Dispose();
		}

		private void panelBG_SizeChanged(object sender, EventArgs e)
		{
			panelBG.Refresh();
		}

		/// <summary>
		/// Needed because the form instance is reused, so objects from this showing would otherwise
		/// stack onto the next one.
		/// </summary>
		private void StndGraphBox_FormClosing(object sender, FormClosingEventArgs e)
		{
			graphPaneGraph.RemoveAllGraphicalObjects();
			graphPaneXAxis.RemoveAllGraphicalObjects();
			graphPaneYAxis.RemoveAllGraphicalObjects();
		}

		/// <summary>
		/// Keeps the marker on the curve. X is clamped to the first or last point; otherwise the
		/// segment whose range [X[i], X[i+1]) contains x is evaluated there. Setting Handled
		/// together with e.Point hands the adjusted position back to the pane. The frequency is
		/// shown in MHz, so 3000000 Hz appears as 3.
		/// </summary>
		private void graphPaneGraph_MarkerMoving(GraphPane sender, MarkerMovingEventArgs e)
		{
			teNBM unit	= (teNBM)comboboxUnit.SelectedValue;
			float x		= e.Point.X;

			float y = 1f;
			int iLength	= m_arFixedPointsX.Length;
			if (x < m_arFixedPointsX[0])
			{
				x = m_arFixedPointsX[0];
				y = m_arFixedPointsY[0];
			}
			else if (x > m_arFixedPointsX[iLength-1])
			{
				x = m_arFixedPointsX[iLength - 1];
				y = m_arFixedPointsY[iLength - 1];
			}
			else
			{
				CStandardSegment iStandardSegment;
				for (int i=0; i<iLength-1; i++)
				{
					if (x >= m_arFixedPointsX[i] && x < m_arFixedPointsX[i+1])
					{
						iStandardSegment	= GetFieldSegment(i);
						y					= (float)CSharedObjects.UnitConversion(iStandardSegment.Value * Math.Pow(x, iStandardSegment.Steepness), teNBM.V_PER_M, unit);
						break;
					}
				}
			}
			
			
			e.Handled	= true;
			e.Point		= new PointF(x, y);
			x			/= 1000000f;

            textBoxMarkerFreq.Text = x.ToString(CSharedObjects.NumberFormatInfo);
  			labelMarkerValue.Text = CSharedObjects.TriadValueNormalToString(y, unit, teNBM.UNDEFINED, teNBM.NORMAL);
		}

		/// <summary>
		/// Reads the text as MHz and multiplies it by one million to get Hz, so 2.5 becomes
		/// 2500000. Text that does not parse leaves the marker where it is. The y of 1 only fills
		/// the point.
		/// </summary>
		private void textBoxMarkerFreq_EnterKeyPress(object sender, EventArgs e)
		{
			float x = 1f;
			
			try
			{
				x = float.Parse(textBoxMarkerFreq.Text, CSharedObjects.NumberFormatInfo);
				//Conversion MHz
				x *= 1000000.0f;
			}
			catch
			{
				return;
			}

			graphPaneGraph.Marker01Point = new PointF(x, 1);
		}

		/// <summary>
		/// Every pane is cleared before rebuilding, since the Y range and all converted values
		/// depend on the unit.
		/// </summary>
		private void comboboxUnit_SelectedComboboxItemChanged(object sender, EventArgs e)
		{
			graphPaneGraph.RemoveAllGraphicalObjects();
			graphPaneYAxis.RemoveAllGraphicalObjects();
			graphPaneXAxis.RemoveAllGraphicalObjects();
			
			if (InitValues())
			{
				InitGraph();
				InitXAxis();
				InitYAxis();
				FillGraph();
			}
		}

		#endregion Event Handling

		#endregion

		#region Disposing

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }
		#endregion Disposing

		#region Component Designer generated code

		private System.ComponentModel.IContainer components;

		#region Windows Form Designer generated code

		/// <summary>
		/// Designer layout: only the graph pane shows its marker, while the two axis panes have no
		/// gradient, no borders and no marker.
		/// </summary>
		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(StndGraphBox));
			this.graphPaneGraph = new Jalvanor.Graph.GraphPane();
			this.panelBG = new System.Windows.Forms.Panel();
			this.labelStndGraphUnit = new System.Windows.Forms.Label();
			this.comboboxUnit = new Jalvanor.NBM_TS.Combobox();
			this.labelStndGraphFreq = new System.Windows.Forms.Label();
			this.labelStndGraphLimit = new System.Windows.Forms.Label();
			this.textBoxMarkerFreq = new Jalvanor.NBM_TS.NumericTextBox();
			this.labelStandard = new System.Windows.Forms.Label();
			this.labelXAxis = new System.Windows.Forms.Label();
			this.verticalLabelYAxis = new Jalvanor.NBM_TS.VerticalLabel();
			this.graphPaneXAxis = new Jalvanor.Graph.GraphPane();
			this.graphPaneYAxis = new Jalvanor.Graph.GraphPane();
			this.labelMarkerValue = new System.Windows.Forms.Label();
			this.labelMHz = new System.Windows.Forms.Label();
			this.panelBG.SuspendLayout();
			this.SuspendLayout();
			// 
			// graphPaneGraph
			// 
			this.graphPaneGraph.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
						| System.Windows.Forms.AnchorStyles.Left) 
						| System.Windows.Forms.AnchorStyles.Right)));
			this.graphPaneGraph.BGAngle = 0F;
			this.graphPaneGraph.BGColor1 = System.Drawing.Color.FromArgb(((int)(((byte)(208)))), ((int)(((byte)(215)))), ((int)(((byte)(234)))));
			this.graphPaneGraph.BGColor2 = System.Drawing.Color.FromArgb(((int)(((byte)(228)))), ((int)(((byte)(235)))), ((int)(((byte)(246)))));
			this.graphPaneGraph.BorderBottom = true;
			this.graphPaneGraph.BorderLeft = true;
			this.graphPaneGraph.BorderRight = true;
			this.graphPaneGraph.LinearGradientBackground = true;
			this.graphPaneGraph.Location = new System.Drawing.Point(88, 81);
			this.graphPaneGraph.Marker01Color = System.Drawing.Color.FromArgb(((int)(((byte)(115)))), ((int)(((byte)(0)))), ((int)(((byte)(0)))), ((int)(((byte)(255)))));
            this.graphPaneGraph.Marker01Point = ((System.Drawing.PointF)(resources.GetObject("graphPaneGraph.Marker01Point")));
			this.graphPaneGraph.Marker01UserMovable = true;
			this.graphPaneGraph.Marker01Visible = true;
			this.graphPaneGraph.MouseZoomEnabled = false;
			this.graphPaneGraph.Name = "graphPaneGraph";
			this.graphPaneGraph.Size = new System.Drawing.Size(653, 418);
			this.graphPaneGraph.TabIndex = 0;
			this.graphPaneGraph.XMax = 100F;
			this.graphPaneGraph.XMin = 1F;
			this.graphPaneGraph.YMax = 100F;
			this.graphPaneGraph.YMin = 1F;
			this.graphPaneGraph.MarkerMoving += new Jalvanor.Graph.MarkerMovingDelegate(this.graphPaneGraph_MarkerMoving);
			// 
			// panelBG
			// 
			this.panelBG.Controls.Add(this.labelStndGraphUnit);
			this.panelBG.Controls.Add(this.comboboxUnit);
			this.panelBG.Controls.Add(this.labelStndGraphFreq);
			this.panelBG.Controls.Add(this.labelStndGraphLimit);
			this.panelBG.Controls.Add(this.textBoxMarkerFreq);
			this.panelBG.Controls.Add(this.labelStandard);
			this.panelBG.Controls.Add(this.labelXAxis);
			this.panelBG.Controls.Add(this.verticalLabelYAxis);
			this.panelBG.Controls.Add(this.graphPaneXAxis);
			this.panelBG.Controls.Add(this.graphPaneYAxis);
			this.panelBG.Controls.Add(this.graphPaneGraph);
			this.panelBG.Controls.Add(this.labelMarkerValue);
			this.panelBG.Controls.Add(this.labelMHz);
			this.panelBG.Dock = System.Windows.Forms.DockStyle.Fill;
			this.panelBG.Location = new System.Drawing.Point(0, 0);
			this.panelBG.Name = "panelBG";
			this.panelBG.Size = new System.Drawing.Size(790, 571);
			this.panelBG.TabIndex = 1;
			this.panelBG.Paint += new System.Windows.Forms.PaintEventHandler(this.panelBG_Paint);
			this.panelBG.SizeChanged += new System.EventHandler(this.panelBG_SizeChanged);
			// 
			// labelStndGraphUnit
			// 
			this.labelStndGraphUnit.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
			this.labelStndGraphUnit.AutoSize = true;
			this.labelStndGraphUnit.BackColor = System.Drawing.Color.Transparent;
			this.labelStndGraphUnit.Location = new System.Drawing.Point(512, 16);
			this.labelStndGraphUnit.Name = "labelStndGraphUnit";
			this.labelStndGraphUnit.Size = new System.Drawing.Size(99, 13);
			this.labelStndGraphUnit.TabIndex = 12;
			this.labelStndGraphUnit.Text = "labelStndGraphUnit";
			// 
			// comboboxUnit
			// 
			this.comboboxUnit.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
			this.comboboxUnit.BorderBottom = false;
			this.comboboxUnit.BorderBottomLineColor = System.Drawing.Color.White;
			this.comboboxUnit.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
			this.comboboxUnit.Location = new System.Drawing.Point(620, 11);
			this.comboboxUnit.Name = "comboboxUnit";
			this.comboboxUnit.SelectedValue = null;
			this.comboboxUnit.Size = new System.Drawing.Size(121, 20);
			this.comboboxUnit.TabIndex = 7;
			this.comboboxUnit.SelectedComboboxItemChanged += new Jalvanor.NBM_TS.SelectedComboboxItemChangedDelegate(this.comboboxUnit_SelectedComboboxItemChanged);
			// 
			// labelStndGraphFreq
			// 
			this.labelStndGraphFreq.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
			this.labelStndGraphFreq.AutoSize = true;
			this.labelStndGraphFreq.Location = new System.Drawing.Point(512, 42);
			this.labelStndGraphFreq.Name = "labelStndGraphFreq";
			this.labelStndGraphFreq.Size = new System.Drawing.Size(101, 13);
			this.labelStndGraphFreq.TabIndex = 10;
			this.labelStndGraphFreq.Text = "labelStndGraphFreq";
			// 
			// labelStndGraphLimit
			// 
			this.labelStndGraphLimit.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
			this.labelStndGraphLimit.AutoSize = true;
			this.labelStndGraphLimit.Location = new System.Drawing.Point(512, 62);
			this.labelStndGraphLimit.Name = "labelStndGraphLimit";
			this.labelStndGraphLimit.Size = new System.Drawing.Size(101, 13);
			this.labelStndGraphLimit.TabIndex = 9;
			this.labelStndGraphLimit.Text = "labelStndGraphLimit";
			// 
			// textBoxMarkerFreq
			// 
			this.textBoxMarkerFreq.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
			this.textBoxMarkerFreq.AutoSelectNextControl = false;
			this.textBoxMarkerFreq.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
			this.textBoxMarkerFreq.Location = new System.Drawing.Point(620, 38);
			this.textBoxMarkerFreq.MaxLength = 30;
			this.textBoxMarkerFreq.Name = "textBoxMarkerFreq";
			this.textBoxMarkerFreq.OnlyInteger = false;
			this.textBoxMarkerFreq.OnlyPositiveInteger = false;
			this.textBoxMarkerFreq.Size = new System.Drawing.Size(84, 20);
			this.textBoxMarkerFreq.TabIndex = 11;
			this.textBoxMarkerFreq.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
			this.textBoxMarkerFreq.EnterKeyPress += new System.EventHandler(this.textBoxMarkerFreq_EnterKeyPress);
			// 
			// labelStandard
			// 
			this.labelStandard.AutoSize = true;
			this.labelStandard.BackColor = System.Drawing.Color.Transparent;
			this.labelStandard.Location = new System.Drawing.Point(85, 62);
			this.labelStandard.Name = "labelStandard";
			this.labelStandard.Size = new System.Drawing.Size(72, 13);
			this.labelStandard.TabIndex = 6;
			this.labelStandard.Text = "labelStandard";
			// 
			// labelXAxis
			// 
			this.labelXAxis.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left) 
						| System.Windows.Forms.AnchorStyles.Right)));
			this.labelXAxis.BackColor = System.Drawing.Color.Transparent;
			this.labelXAxis.Location = new System.Drawing.Point(88, 529);
			this.labelXAxis.Name = "labelXAxis";
			this.labelXAxis.Size = new System.Drawing.Size(653, 23);
			this.labelXAxis.TabIndex = 4;
			this.labelXAxis.Text = "labelXAxis";
			this.labelXAxis.TextAlign = System.Drawing.ContentAlignment.TopCenter;
			// 
			// verticalLabelYAxis
			// 
			this.verticalLabelYAxis.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
						| System.Windows.Forms.AnchorStyles.Left)));
			this.verticalLabelYAxis.BackColor = System.Drawing.Color.Transparent;
			this.verticalLabelYAxis.Location = new System.Drawing.Point(20, 81);
			this.verticalLabelYAxis.Name = "verticalLabelYAxis";
			this.verticalLabelYAxis.Size = new System.Drawing.Size(23, 418);
			this.verticalLabelYAxis.TabIndex = 3;
			this.verticalLabelYAxis.Text = "verticalLabelYAxis";
			this.verticalLabelYAxis.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// graphPaneXAxis
			// 
			this.graphPaneXAxis.BackColor = System.Drawing.Color.Cornsilk;
			this.graphPaneXAxis.BGAngle = 0F;
			this.graphPaneXAxis.BGColor1 = System.Drawing.Color.FromArgb(((int)(((byte)(208)))), ((int)(((byte)(215)))), ((int)(((byte)(234)))));
			this.graphPaneXAxis.BGColor2 = System.Drawing.Color.FromArgb(((int)(((byte)(228)))), ((int)(((byte)(235)))), ((int)(((byte)(246)))));
			this.graphPaneXAxis.BorderBottom = false;
			this.graphPaneXAxis.BorderLeft = false;
			this.graphPaneXAxis.BorderRight = false;
			this.graphPaneXAxis.LinearGradientBackground = false;
			this.graphPaneXAxis.Location = new System.Drawing.Point(88, 507);
			this.graphPaneXAxis.Marker01Color = System.Drawing.Color.FromArgb(((int)(((byte)(115)))), ((int)(((byte)(0)))), ((int)(((byte)(0)))), ((int)(((byte)(255)))));
            this.graphPaneXAxis.Marker01Point = ((System.Drawing.PointF)(resources.GetObject("graphPaneXAxis.Marker01Point")));
			this.graphPaneXAxis.Marker01UserMovable = true;
			this.graphPaneXAxis.Marker01Visible = false;
			this.graphPaneXAxis.MouseZoomEnabled = false;
			this.graphPaneXAxis.Name = "graphPaneXAxis";
			this.graphPaneXAxis.Size = new System.Drawing.Size(655, 39);
			this.graphPaneXAxis.TabIndex = 2;
			this.graphPaneXAxis.XMax = 100F;
			this.graphPaneXAxis.XMin = 1F;
			this.graphPaneXAxis.YMax = 100F;
			this.graphPaneXAxis.YMin = 1F;
			// 
			// graphPaneYAxis
			// 
			this.graphPaneYAxis.BackColor = System.Drawing.Color.Cornsilk;
			this.graphPaneYAxis.BGAngle = 0F;
			this.graphPaneYAxis.BGColor1 = System.Drawing.Color.FromArgb(((int)(((byte)(208)))), ((int)(((byte)(215)))), ((int)(((byte)(234)))));
			this.graphPaneYAxis.BGColor2 = System.Drawing.Color.FromArgb(((int)(((byte)(228)))), ((int)(((byte)(235)))), ((int)(((byte)(246)))));
			this.graphPaneYAxis.BorderBottom = false;
			this.graphPaneYAxis.BorderLeft = false;
			this.graphPaneYAxis.BorderRight = false;
			this.graphPaneYAxis.LinearGradientBackground = false;
			this.graphPaneYAxis.Location = new System.Drawing.Point(49, 81);
			this.graphPaneYAxis.Marker01Color = System.Drawing.Color.FromArgb(((int)(((byte)(115)))), ((int)(((byte)(0)))), ((int)(((byte)(0)))), ((int)(((byte)(255)))));
            this.graphPaneYAxis.Marker01Point = ((System.Drawing.PointF)(resources.GetObject("graphPaneYAxis.Marker01Point")));
			this.graphPaneYAxis.Marker01UserMovable = true;
			this.graphPaneYAxis.Marker01Visible = false;
			this.graphPaneYAxis.MouseZoomEnabled = false;
			this.graphPaneYAxis.Name = "graphPaneYAxis";
			this.graphPaneYAxis.Size = new System.Drawing.Size(39, 420);
			this.graphPaneYAxis.TabIndex = 1;
			this.graphPaneYAxis.XMax = 100F;
			this.graphPaneYAxis.XMin = 1F;
			this.graphPaneYAxis.YMax = 100F;
			this.graphPaneYAxis.YMin = 1F;
			// 
			// labelMarkerValue
			// 
			this.labelMarkerValue.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
			this.labelMarkerValue.BackColor = System.Drawing.Color.Transparent;
			this.labelMarkerValue.Location = new System.Drawing.Point(620, 62);
			this.labelMarkerValue.Name = "labelMarkerValue";
			this.labelMarkerValue.Size = new System.Drawing.Size(121, 23);
			this.labelMarkerValue.TabIndex = 5;
			this.labelMarkerValue.Text = "labelMarkerValue";
			this.labelMarkerValue.TextAlign = System.Drawing.ContentAlignment.TopRight;
			// 
			// labelMHz
			// 
			this.labelMHz.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
			this.labelMHz.BackColor = System.Drawing.Color.Transparent;
			this.labelMHz.Location = new System.Drawing.Point(693, 42);
			this.labelMHz.Name = "labelMHz";
			this.labelMHz.Size = new System.Drawing.Size(48, 23);
			this.labelMHz.TabIndex = 8;
			this.labelMHz.Text = "MHz";
			this.labelMHz.TextAlign = System.Drawing.ContentAlignment.TopRight;
			// 
			// StndGraphBox
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.BackColor = System.Drawing.Color.White;
			this.ClientSize = new System.Drawing.Size(790, 571);
			this.Controls.Add(this.panelBG);
			this.ForeColor = System.Drawing.Color.Black;
			this.MinimizeBox = false;
			this.Name = "StndGraphBox";
			this.ShowIcon = false;
			this.ShowInTaskbar = false;
			this.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide;
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
			this.Text = "StndGraphBox";
			this.VisibleChanged += new System.EventHandler(this.StndGraphBox_VisibleChanged);
			this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.StndGraphBox_FormClosing);
			this.panelBG.ResumeLayout(false);
			this.panelBG.PerformLayout();
			this.ResumeLayout(false);

		}
		#endregion

		#endregion

		#region Windows Form Designer generated code

		private Jalvanor.Graph.GraphPane graphPaneGraph;
		private System.Windows.Forms.Panel panelBG;
		private Jalvanor.Graph.GraphPane graphPaneYAxis;
		private Jalvanor.Graph.GraphPane graphPaneXAxis;
		private Jalvanor.NBM_TS.VerticalLabel verticalLabelYAxis;
		private System.Windows.Forms.Label labelXAxis;
		private System.Windows.Forms.Label labelMarkerValue;
		private System.Windows.Forms.Label labelStandard;
		private Jalvanor.NBM_TS.NumericTextBox textBoxMarkerFreq;
		private System.Windows.Forms.Label labelMHz;
		private System.Windows.Forms.Label labelStndGraphLimit;
		private System.Windows.Forms.Label labelStndGraphFreq;
		private System.Windows.Forms.Label labelStndGraphUnit;
		private Jalvanor.NBM_TS.Combobox comboboxUnit;

		#endregion
	}
}
