/*
 * Renders one dataset's chart into a white 150 dpi bitmap measuring 162 by 117 mm. ExportDataset
 * creates new graph and y-axis panes, then dispatches on the dataset's fine type to a routine for
 * that type. Each routine attaches a MarkerMoving handler, sets up the axes, fills the data
 * through CChartHelpers, centres the marker, draws the readout and captions from the top down, and
 * records where the panes start. The handlers fill static marker strings that the readout then
 * draws. All working state is static and is cleared at the end, so exports must run one at a time.
 */
using System;
using System.Windows.Forms;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Drawing.Imaging;
using System.Drawing.Printing;

using Jalvanor.Constants.NBM;
using Jalvanor.Datasets.NBM;
using Jalvanor.Graph;

namespace Jalvanor.NBM_TS
{
    /// <summary>
    /// This class exports datasets as (print) bitmaps.
    /// </summary>
    public static class CChartToBitmap
    {
        /// <summary>
        /// Conversion from millimeters to pixels.
        /// At present, a resolution of 150 dpi is exported.
        /// </summary>
        /// <param name="mm">value in millimeters</param>
        /// <returns>value in pixels</returns>
        private static float mm_to_pixel(float mm)
        {
            // For example, 162 mm gives 162 / 10 / 2.54 * 150 = 956.7 pixels, which callers
            // truncate to 956; 10 mm gives about 59.06 pixels.
            return (mm / 10 / 2.54f * 150); // 10 = mm per cm, 2.54 = cm per inch, n = pixel per inch
        }

        /// <summary>
        /// With each call of ExportDataset() a new bitmap, graphics area and graphpane is created.
        /// As the graph drawing functions CChartHelpers.FillGraphPaneXXX() are performed afterwards and not
        /// seperated in drawing functions and eventual data manipulating functions, this style of memory
        /// management is required.
        /// </summary>
        private static Graphics m_Graphics;
        /// <summary>
        /// The plot pane that holds the data and the marker. It is recreated for every export, so
        /// handlers attached to it never pile up across calls.
        /// </summary>
        private static GraphPane m_gpGraph;
        /// <summary>
        /// A separate narrow pane that shows only the Y scale, printed to the left of m_gpGraph.
        /// </summary>
        private static GraphPane m_gpYAxis;
        /// <summary>
        /// Added to the plot only by the HST and T1 routines. The Y of its first point also feeds
        /// the Limit row of the readout.
        /// </summary>
        private static CGraphicalObjectYGridLine m_LimitLine;
        /// <summary>
        /// Set before dispatch, and read by the type routines and passed to every marker handler.
        /// </summary>
        private static CDataset m_DatasetToExport;
        /// <summary>
        /// About 59 px (10 mm): the width of the y-axis pane.
        /// </summary>
        private static float m_rYAxisWidth = mm_to_pixel(10.0f);
        /// <summary>
        /// About 35 px (6 mm): the margin left of the y-axis pane, where the rotated y-axis title
        /// is drawn.
        /// </summary>
        private static float m_rYAxisLabelWidth = mm_to_pixel(6.0f);
        /// <summary>
        /// How far the graph pane is printed below the top of the y-axis pane: one padded label
        /// height, so both scales line up.
        /// </summary>
        private static float m_rGraphYOffset = 0.0f;
        /// <summary>
        /// The top edge of both panes. Each type routine sets it to the y reached after drawing the
        /// readout and captions.
        /// </summary>
        private static float m_rGraphYPos = 0.0f;
        /// <summary>
        /// Filled through out parameters by the MarkerMoving handlers and read by the readout
        /// methods. Each is null until a handler has written it.
        /// </summary>
        private static string m_strMarkerTimeVal;
        private static string m_strMarker1Val;
        private static string m_strMarker2Val;
        private static string m_strMarker3Val;
        /// <summary>
        /// Written only by the HST, T1 and WPH handlers, together with the GPS strings below, and
        /// reset after each export.
        /// </summary>
        private static teNBM m_eGPSFlag;
        private static string m_strGPSAltitude;
        private static string m_strGPSLatitude;
        private static string m_strGPSLongitude;

        /// <summary>
        /// This function exports the dataset 'Dataset' to the return value of class Bitmap.
        /// </summary>
        /// <param name="Dataset">Dataset to export the graph from</param>
        /// <returns>Bitmap resulting from dataset 'Dataset'</returns>
        public static Bitmap ExportDataset(CDataset Dataset)
        {
            // 10mm X-Achse, 6mm Y-Achse, Skalenwerte ca. 6mm
            // GraphHeight = 75mm
            // GraphWidth = 162mm
            // 150 dpi (d.h. 150 Pixel pro inch bzw. 2,54 cm)

            Bitmap cb = new Bitmap((int)(mm_to_pixel(162)), (int)(mm_to_pixel(117)));

            // This matches the 150 px per inch used by mm_to_pixel, so the 956 x 690 pixel bitmap
            // prints at 162 x 117 mm.
            cb.SetResolution(150.0f, 150.0f);

            // Kept in a static field so every helper below draws on this bitmap. It is disposed
            // before returning, while the bitmap itself passes to the caller.
            m_Graphics = Graphics.FromImage(cb);
            // A new Bitmap starts fully transparent, so the background is painted white first.
            m_Graphics.FillRectangle(Brushes.White, 0, 0, cb.Width, cb.Height);

            m_gpGraph = new GraphPane();
            m_gpGraph.Marker01Color = CApplicationSettings.LineColorMarker;
            // The plot width leaves room for two axis widths and two label widths: 956 - 2 * 59.06
            // - 2 * 35.43 is about 767 px.
            m_gpGraph.Width = (int)(cb.Width - 2 * m_rYAxisWidth - 2 * m_rYAxisLabelWidth);
            // 75 mm gives about 442 px of plot height.
            m_gpGraph.Height = (int)(mm_to_pixel(75));
            m_gpGraph.BorderBottom = true;
            m_gpGraph.BorderLeft = true;
            m_gpGraph.BorderRight = true;

            // The height of a two-digit scale label, plus one pixel, becomes the margin kept above
            // and below the y-axis scale.
            SizeF NumericSize = m_Graphics.MeasureString("88", CChartHelpers.FontAxis); // Breite und Hoehe
            float NumericHeight = NumericSize.Height;
            NumericHeight += 1.0f;

            m_gpYAxis = new GraphPane();
            m_gpYAxis.Width = (int)m_rYAxisWidth;
            // The y-axis pane is one label height taller at top and at bottom. Its padding shrinks
            // the inner area back to the plot height, leaving room for the end labels of the
            // scale.
            m_gpYAxis.Height = m_gpGraph.Height + (int)(2 * NumericHeight);
            m_gpYAxis.Padding = new Padding(0, (int)NumericHeight, 0, (int)NumericHeight);
            m_gpYAxis.Marker01Visible = false;
            // The graph pane is later printed this far below the top of the y-axis pane, so their
            // scales line up.
            m_rGraphYOffset = NumericHeight;

            // Der horizontale Limitstrich wird waehrend des Charting erzeugt - im Falle das Charts einer Historie mit Ober-Limitstrich.
            m_LimitLine = new CGraphicalObjectYGridLine();
            // The pen uses the settings colour and is 2 px wide. A dash pattern is scaled by pen
            // width, so 5 on and 3 off gives 10 px dashes and 6 px gaps.
            m_LimitLine.Pen = new Pen(CApplicationSettings.LineColorLimit, 2.0f);
            m_LimitLine.Pen.DashStyle = System.Drawing.Drawing2D.DashStyle.Dash;
            m_LimitLine.Pen.DashPattern = new float[] { 5.0f, 3.0f };

            // Must be set before dispatch, because the type routines and marker handlers read the
            // dataset from this field.
            m_DatasetToExport = Dataset;

            // Each routine leaves m_rGraphYPos at the bottom of the text it drew above the chart.
            // A fine type not listed here runs no routine, but both panes are still printed,
            // without data, at the m_rGraphYPos left by the previous export.
            switch (Dataset.DatasetHeader.DatasetFineType)
            {
                case teNBM.HST:
                    ExportDatasetHST();
                    break;
                case teNBM.T1:
                    ExportDatasetT1();
                    break;
                case teNBM.C1:
                    ExportDatasetC1();
                    break;
                case teNBM.LFT:
                    ExportDatasetLFT();
                    break;
                case teNBM.LFS:
                    ExportDatasetLFS();
                    break;
                case teNBM.LFP:
                    ExportDatasetLFP();
                    break;
                case teNBM.WPH:
                case teNBM.WPH2:
                    ExportDatasetWPH();
                    break;
                case teNBM.DCT_FIR:
                case teNBM.DCT_FFT:
                    ExportDatasetDCT();
                    break;
            }

            // The y-axis pane starts after the title margin, at x of about 35. The plot pane
            // follows right after it, at about 94, shifted down by m_rGraphYOffset.
            Rectangle r = new Rectangle((int)(m_rYAxisLabelWidth),
                                        (int)(m_rGraphYPos),
                                        m_gpYAxis.Width,
                                        m_gpYAxis.Height);
            m_gpYAxis.Print(m_Graphics, r);

            r = new Rectangle((int)(m_rYAxisLabelWidth + m_rYAxisWidth),
                              (int)(m_rGraphYPos + m_rGraphYOffset),
                              m_gpGraph.Width,
                              m_gpGraph.Height);
            m_gpGraph.Print(m_Graphics, r);


            // Clears the shared state so the next export starts from nulls and this class no
            // longer holds the dataset or the panes.
            m_strMarkerTimeVal = null;
            m_strMarker1Val = null;
            m_strMarker2Val = null;
            m_strMarker3Val = null;
            m_eGPSFlag = teNBM.HISTORY_GPS_INVALID;
            m_strGPSAltitude = null;
            m_strGPSLatitude = null;
            m_strGPSLongitude = null;
            m_DatasetToExport = null;
            m_gpGraph = null;
            m_gpYAxis = null;
            m_LimitLine = null;
            // Dispose releases only the drawing context; the bitmap stays valid and belongs to the
            // caller.
            m_Graphics.Dispose();

            return cb;
        }

        /// <summary>
        /// X of the plot pane's right edge, about 35.43 + 59.06 + 767 = 861 px. The readout block
        /// and the stop label align to it. It needs m_gpGraph, so it can only be called during an
        /// export.
        /// </summary>
        private static float GetGraphRight()
        {
            return m_rYAxisLabelWidth + m_rYAxisWidth + m_gpGraph.Width;
        }

        /// <summary>
        /// Draws the label at XLeft and the time right-aligned to XRight; with Far alignment the
        /// text ends at that x. It then draws a rule underneath and leaves half a line of gap, so y
        /// moves down by 1.5 label heights for the caller's next row.
        /// </summary>
        private static void ExportMarkerTime(ref float y, float XRight, float XLeft, StringFormat sf)
        {
            string s;
            Font f = CChartHelpers.FontAxis;
            s = CDictionary.GetDictionaryEntry("labelDSGraphMarker");
            SizeF MarkerSize = m_Graphics.MeasureString(s, f); // Breite und Hoehe

            m_Graphics.DrawString(s, f, Brushes.Black, XLeft, y);
            m_Graphics.DrawString(m_strMarkerTimeVal, f, Brushes.Black, XRight, y, sf);
            y += MarkerSize.Height;
            m_Graphics.DrawLine(Pens.Black, XLeft, y, XRight, y);
            y += 0.5f * MarkerSize.Height;
        }

        /// <summary>
        /// CommonThings for types HST, T1, LFT, LFS, LFP, WPH and DCT
        /// </summary>
        private static void ExportMarkerHST_T1_LFT_LFS_LFP_WPH_DCT(ref float y)
        {
            // Draws the marker readout at the top right, starting at y and leaving y below the
            // last row. TempGraphResultsDisplay decides which rows appear, and the fine type
            // decides which marker string each row shows.
            CDatasetHeader datasetHeader = m_DatasetToExport.DatasetHeader;

            string sLabel;
            // YRight and YLeft are horizontal positions. The block is 46 mm (about 272 px) wide
            // and ends at the plot's right edge, so it spans roughly x 590 to 861.
            float YRight = GetGraphRight();
            float YLeft = YRight - mm_to_pixel(46.0f);
            Font f = CChartHelpers.FontAxis;
            SizeF s;
            // The measured height of one text line, used to move y down after each row.
            s = m_Graphics.MeasureString("Dummy", f);
            StringFormat sf = new StringFormat();
            sf.Alignment = StringAlignment.Far;

            ExportMarkerTime(ref y, YRight, YLeft, sf);

            // The value comes from the limit line's first point, which the HST and T1 routines set
            // before calling this method.
            if (datasetHeader.TempLimitVisible)                 // Wenn es ein Limit gibt:
            {
                sLabel = CDictionary.GetDictionaryEntry("labelDSGraphLimit");
                m_Graphics.DrawString(sLabel, f, Brushes.Black, YLeft, y);
                sLabel = CSharedObjects.TriadValueGraphToString(m_LimitLine.Points[0].Y, datasetHeader.TempUnit, datasetHeader.TempResultsFormat);
                m_Graphics.DrawString(sLabel, f, Brushes.Black, YRight, y, sf);
                y += s.Height;
            }

            // ALL shows the Max, Avg and Min rows in that order; MAX, AVG and MIN each show just
            // one of them.
            if (datasetHeader.TempGraphResultsDisplay == teNBM.GRAPH_RESULT_DISPLAY_ALL ||
                datasetHeader.TempGraphResultsDisplay == teNBM.GRAPH_RESULT_DISPLAY_MAX)
            {
                // WPH => W-Peak
                if (datasetHeader.DatasetFineType == teNBM.WPH ||
                    datasetHeader.DatasetFineType == teNBM.WPH2)
                {
                    m_Graphics.DrawString(CDictionary.GetDictionaryEntry("labelW-Peak"), f, Brushes.Black, YLeft, y);
                }
                else
                {
                    m_Graphics.DrawString("Max:", f, Brushes.Black, YLeft, y);
                }

                m_Graphics.DrawString(m_strMarker1Val, f, Brushes.Black, YRight, y, sf);
                y += s.Height;
            }

            if (datasetHeader.TempGraphResultsDisplay == teNBM.GRAPH_RESULT_DISPLAY_ALL ||
                datasetHeader.TempGraphResultsDisplay == teNBM.GRAPH_RESULT_DISPLAY_AVG)
            {
                m_Graphics.DrawString("Avg:", f, Brushes.Black, YLeft, y);
                // LFS and LFP keep their average in the first marker string; all other types keep
                // it in the second.
                if (datasetHeader.DatasetFineType == teNBM.LFS ||
                    datasetHeader.DatasetFineType == teNBM.LFP)
                {
                    m_Graphics.DrawString(m_strMarker1Val, f, Brushes.Black, YRight, y, sf);
                }
                else
                {
                    m_Graphics.DrawString(m_strMarker2Val, f, Brushes.Black, YRight, y, sf);
                }
                y += s.Height;
            }

            if (datasetHeader.TempGraphResultsDisplay == teNBM.GRAPH_RESULT_DISPLAY_ALL ||
                datasetHeader.TempGraphResultsDisplay == teNBM.GRAPH_RESULT_DISPLAY_MIN)
            {
                m_Graphics.DrawString("Min:", f, Brushes.Black, YLeft, y);
                m_Graphics.DrawString(m_strMarker3Val, f, Brushes.Black, YRight, y, sf);
                y += s.Height;
            }

            // PEAK shows one row from marker 1. For LFT and DCT it is labelled highest peak in
            // scan mode and wideband otherwise; all other types label it Act.
            if (datasetHeader.TempGraphResultsDisplay == teNBM.GRAPH_RESULT_DISPLAY_PEAK)
            {
                string s1;
                if (datasetHeader.DatasetFineType == teNBM.LFT ||
                    datasetHeader.DatasetFineType == teNBM.DCT_FFT ||
                    datasetHeader.DatasetFineType == teNBM.DCT_FIR)
                {
                    if (datasetHeader.FreqMode == teNBM.TUNED_MODE_SCAN)
                    {
                        s1 = CDictionary.GetDictionaryEntry("ColumnDSValuesHighestPeak");
                    }
                    else
                    {
                        s1 = CDictionary.GetDictionaryEntry("ColumnDSValuesWideband");
                    }
                }
                else
                {
                    s1 = "Act";
                }

                s1 = s1 + ":";
                m_Graphics.DrawString(s1, f, Brushes.Black, YLeft, y);
                m_Graphics.DrawString(m_strMarker1Val, f, Brushes.Black, YRight, y, sf);
                y += s.Height;
            }

            // MED shows two rows: the highest-peak or wideband value from marker 1, then the
            // median from marker 2.
            if (datasetHeader.TempGraphResultsDisplay == teNBM.GRAPH_RESULT_DISPLAY_MED)
            {
                string s1;
                if (datasetHeader.FreqMode == teNBM.TUNED_MODE_SCAN)
                {
                    s1 = CDictionary.GetDictionaryEntry("ColumnDSValuesHighestPeak");
                }
                else
                {
                    s1 = CDictionary.GetDictionaryEntry("ColumnDSValuesWideband");
                }

                s1 = s1 + ":";
                m_Graphics.DrawString(s1, f, Brushes.Black, YLeft, y);
                m_Graphics.DrawString(m_strMarker1Val, f, Brushes.Black, YRight, y, sf);
                y += s.Height;

                m_Graphics.DrawString("Median:", f, Brushes.Black, YLeft, y);
                m_Graphics.DrawString(m_strMarker2Val, f, Brushes.Black, YRight, y, sf);
                y += s.Height;
            }

            // Each post-average mode shows a single row taken from marker 1.
            if (datasetHeader.TempGraphResultsDisplay == teNBM.GRAPH_RESULT_DISPLAY_POSTAVG)
            {
                m_Graphics.DrawString("Post-Avg:",   f, Brushes.Black, YLeft, y);
                m_Graphics.DrawString(m_strMarker1Val, f, Brushes.Black, YRight, y, sf);
                y += s.Height;
            }

            if (datasetHeader.TempGraphResultsDisplay == teNBM.GRAPH_RESULT_DISPLAY_POSTAVG_RMS)
            {
                m_Graphics.DrawString("Post-Avg RMS:", f, Brushes.Black, YLeft, y);
                m_Graphics.DrawString(m_strMarker1Val, f, Brushes.Black, YRight, y, sf);
                y += s.Height;
            }

            if (datasetHeader.TempGraphResultsDisplay == teNBM.GRAPH_RESULT_DISPLAY_POSTAVG_RMS_SQUARE)
            {
                m_Graphics.DrawString("Post-Avg Mean:", f, Brushes.Black, YLeft, y);
                m_Graphics.DrawString(m_strMarker1Val, f, Brushes.Black, YRight, y, sf);
                y += s.Height;
            }

            sf.Dispose();
        }

        private static void ExportMarkerC1(ref float y)
        {
            // The C1 readout draws the time row, then one row with the first marker string at the
            // left and the second right-aligned, in the same 46 mm block.
            float YRight = GetGraphRight();
            float YLeft = YRight - mm_to_pixel(46.0f);
            Font f = CChartHelpers.FontAxis;
            SizeF s;
            s = m_Graphics.MeasureString("Dummy", f);
            StringFormat sf = new StringFormat();
            sf.Alignment = StringAlignment.Far;

            ExportMarkerTime(ref y, YRight, YLeft, sf);

            m_Graphics.DrawString(m_strMarker1Val, f, Brushes.Black, YLeft, y);
            m_Graphics.DrawString(m_strMarker2Val, f, Brushes.Black, YRight, y, sf);
            y += s.Height;

            sf.Dispose();
        }

        private static void ExportDataset_CommonThings(string Caption, double SecondsPerDivision, ref float y)
        {
            // Draws the caption above the chart, the rotated y-axis title in the left margin, and
            // the start, scale and stop labels below the panes. On entry y is the bottom of the
            // readout; on return it is where the panes start.
            CDatasetHeader datasetHeader = m_DatasetToExport.DatasetHeader;

            string s;
            StringFormat sfCenter = new StringFormat();
            Font f = CChartHelpers.FontAxis;
            // For zoomed datasets the caption is measured with an extra line, which keeps room for
            // the zoom notice drawn above it.
            s = Caption;
            if (datasetHeader.TempZoomed)
            {
                s = "Zoomed\n" + s;
            }
            SizeF SizeCaption = m_Graphics.MeasureString(s, f); // Breite und Hoehe
            // y only ever grows here. For example, a readout ending at 60 px with a 30 px caption
            // block leaves y at 60; a 70 px block would raise it to 70.
            if (SizeCaption.Height > y)
            {
                y = SizeCaption.Height;
            }

            SizeCaption = m_Graphics.MeasureString(Caption, f); // Breite und Hoehe
            // The caption's bottom edge sits at y, aligned with the left edge of the plot.
            m_Graphics.DrawString(Caption, f, Brushes.Black,
                                  m_rYAxisLabelWidth + m_rYAxisWidth,
                                  y - (SizeCaption.Height));

            // "Zoomed" Info:
            if (datasetHeader.TempZoomed)
            {
                s = CDictionary.GetDictionaryEntry("labelDSZoomed");
                float height = m_Graphics.MeasureString(s, f).Height; // y-coordinate offset
                // The zoom notice is drawn one line above the caption, in red.
                m_Graphics.DrawString(s, f, Brushes.Red,
                                      m_rYAxisLabelWidth + m_rYAxisWidth,
                                      y - (SizeCaption.Height) - height);
            }

            // Beschriftung Y-Achse:
            if (datasetHeader.DatasetFineType == teNBM.LFS ||
                datasetHeader.DatasetFineType == teNBM.LFP ||
                datasetHeader.DatasetFineType == teNBM.LFT ||
                datasetHeader.DatasetFineType == teNBM.WPH2 ||
                datasetHeader.DatasetFineType == teNBM.WPH)
            {
                // LF and WPH types take the title from the EHP result type, DCT types from the
                // HP01 result type, and all others from the probe field type. Each is then looked
                // up in the dictionary.
                teNBM eRT = CSharedObjects.GetEHPResultTyp(datasetHeader.FieldTyp);
                s = CDictionary.GetDictionaryEntry(eRT.ToString());
            }
            else
            {
                if (datasetHeader.DatasetFineType == teNBM.DCT_FIR ||
                    datasetHeader.DatasetFineType == teNBM.DCT_FFT)
                {
                    teNBM eRT = CSharedObjects.GetHP01ResultTyp(datasetHeader.FieldTyp);
                    s = CDictionary.GetDictionaryEntry(eRT.ToString());
                }
                else // HISTORY_TYPE_SINGLE, HISTORY_TYPE_TIMERANGE, HISTORY_TYPE_CONSECUTIVE
                {
                    s = CDictionary.GetDictionaryEntry(datasetHeader.ProbeFieldType.ToString());
                }
            }
            s = s + " [";
            // Shaped probes always show their fixed unit instead of the dataset's unit.
            if (datasetHeader.IsShapedProbe)
            {
                s = s + CSharedObjects.GetUnitString(teNBM.SHAPED_PROBE_UNIT_VAL);
            }
            else
            {
                s = s + CSharedObjects.GetUnitString(datasetHeader.TempUnit);
            }
            s = s + "]";
            SizeCaption = m_Graphics.MeasureString(s, f); // Breite und Hoehe
            // Vertical text rotated by 180 degrees reads from bottom to top. The rotation maps
            // (px, py) to (-px, -py), so the coordinates are negated. The title lands in the left
            // margin, centred at y plus half the y-axis pane height, which is the middle of that
            // pane once m_rGraphYPos becomes y.
            sfCenter.FormatFlags = sfCenter.FormatFlags | StringFormatFlags.DirectionVertical;
            sfCenter.Alignment = StringAlignment.Center;
            Matrix matrix = m_Graphics.Transform;
            m_Graphics.RotateTransform(180.0f);
            m_Graphics.DrawString(s, f, Brushes.Black, -SizeCaption.Height,
                    -(y + m_gpYAxis.Height / 2.0f), sfCenter);
            // Restoring the saved transform keeps later drawing unrotated. XOR then clears the
            // vertical flag, which is set at this point.
            m_Graphics.Transform = matrix;
            sfCenter.FormatFlags = sfCenter.FormatFlags ^ StringFormatFlags.DirectionVertical;

            // Beschriftung X-Achse:
            DateTime dt = datasetHeader.StoringDateTime;
            // LFS and LFP have a frequency x-axis, so their start, scale and stop labels are
            // frequencies. All other types use times based on StoringDateTime.
            if (datasetHeader.DatasetFineType == teNBM.LFS ||
                datasetHeader.DatasetFineType == teNBM.LFP)
            {
                s = CSharedObjects.FreqToVariableTriadStringEHP(datasetHeader.Span, datasetHeader.TempXMin);
            }
            else
            {
                // dt is passed by ref both here and to GetXStopTimeString, so any change the start
                // helper makes to it carries into the stop label.
                s = CChartHelpers.GetXStartTimeString(ref dt, datasetHeader.TempXMin);
            }
            sfCenter.Alignment = StringAlignment.Center;
            // The three x labels sit just below the y-axis pane: the start is centred on the
            // plot's left edge, the scale text on its middle, and the stop text at its right edge.
            m_Graphics.DrawString(s, f, Brushes.Black, m_rYAxisLabelWidth + m_rYAxisWidth, y + m_gpYAxis.Height, sfCenter);

            if (datasetHeader.DatasetFineType == teNBM.LFS ||
                datasetHeader.DatasetFineType == teNBM.LFP)
            {
                s = CChartHelpers.GetXFreqScalingString(datasetHeader.TempXMin,
                                                       datasetHeader.TempXMax,
                                                       SecondsPerDivision);
            }
            else
            {
                s = CChartHelpers.GetXTimeScalingString(datasetHeader.TempXMin,
                                                       datasetHeader.TempXMax,
                                                       SecondsPerDivision);
            }
            sfCenter.Alignment = StringAlignment.Center;
            m_Graphics.DrawString(s, f, Brushes.Black, m_rYAxisLabelWidth + m_rYAxisWidth + m_gpGraph.Width / 2.0f, y + m_gpYAxis.Height, sfCenter);

            if (datasetHeader.DatasetFineType == teNBM.LFS ||
                datasetHeader.DatasetFineType == teNBM.LFP)
            {
                s = CSharedObjects.FreqToVariableTriadStringEHP(datasetHeader.Span,
                                                                datasetHeader.TempXMax);
            }
            else
            {
                s = CChartHelpers.GetXStopTimeString(ref dt, datasetHeader.TempXMax);
            }
            sfCenter.Alignment = StringAlignment.Far;
            SizeCaption = m_Graphics.MeasureString(s, f); // Breite und Hoehe
            // With Far alignment the text ends at x, so adding half its width centres the stop
            // label on the plot's right edge.
            m_Graphics.DrawString(s, f, Brushes.Black, GetGraphRight() + (SizeCaption.Width / 2), y + m_gpYAxis.Height, sfCenter);

            sfCenter.Dispose();
        }

        /// <summary>
        /// This function fills the export graph with a single history.
        /// </summary>
        private static void ExportDatasetHST()
        {
            // Attached before the axes are set up and the marker is centred. Any MarkerMoving
            // event raised while the pane is prepared therefore fills the marker strings before
            // the readout draws them.
            m_gpGraph.MarkerMoving += new MarkerMovingDelegate(HandleMarkerMovingHST);

            // The cast throws InvalidCastException unless the header is a CDatasetHeaderHST, so
            // the fine type and the header class must agree.
            CDatasetHeaderHST datasetHeader = (CDatasetHeaderHST)m_DatasetToExport.DatasetHeader;

            double SecondsPerDivision; // needed in ExportDataset_CommonThings()
            // SecondsPerDivision comes back from the axis setup and is used only for the x scale
            // label.
            CChartHelpers.InitAxes_OneY(datasetHeader, m_gpGraph, m_gpYAxis, out SecondsPerDivision);

            // Fills data form within the dataset into a previously created GraphPane
            CChartHelpers.FillGraphPaneHST(datasetHeader, m_DatasetToExport.SubDatasets, m_gpGraph);

            CChartHelpers.CenterMarker(datasetHeader, m_gpGraph);

            // load data into m_LimitLine with new limit value:
            if (!datasetHeader.IsShapedProbe && datasetHeader.TempLimitVisible)
            {
                // The limit is stored in percent and is converted to the dataset's display unit
                // before it becomes the line's Y.
                m_LimitLine.Points[0] = new PointF(0.0f, (float)CSharedObjects.UnitConversion(datasetHeader.TempLimitY, teNBM.UNIT_PERCENT, datasetHeader.TempUnit));
                // The line is inserted at the position of the last Y grid line object in the
                // pane's list. If there is none, no limit line is drawn, although the readout can
                // still show a Limit row.
                int idx = m_gpGraph.LastIndexOfGraphicalObject(typeof(CGraphicalObjectYGridLine));
                if (idx != -1)
                {
                    m_gpGraph.InsertGraphicalObjectWithoutRefresh(idx, m_LimitLine);
                }
            }

            float y = 0.0f;
            // The readout is drawn first, from y = 0, then the captions. The final y becomes the
            // top of both panes.
            ExportMarkerHST_T1_LFT_LFS_LFP_WPH_DCT(ref y);
            ExportDataset_CommonThings(CChartHelpers.GetGraphCaptionHST(datasetHeader).Trim(), SecondsPerDivision, ref y);
            m_rGraphYPos = y;
            return;
        }

        /// <summary>
        /// This function fills the export graph with a timerange history.
        /// </summary>
        private static void ExportDatasetT1()
        {
            // Follows the same steps as ExportDatasetHST, with the timerange header, the T1 fill
            // and its own handler.
            m_gpGraph.MarkerMoving += new MarkerMovingDelegate(HandleMarkerMovingT1);

            CDatasetHeaderTIM datasetHeader = (CDatasetHeaderTIM)m_DatasetToExport.DatasetHeader;

            double SecondsPerDivision; // needed in ExportDataset_CommonThings()
            CChartHelpers.InitAxes_OneY(datasetHeader, m_gpGraph, m_gpYAxis, out SecondsPerDivision);

            // Fills data form within the dataset into a previously created GraphPane
            CChartHelpers.FillGraphPaneT1(datasetHeader, m_DatasetToExport.SubDatasets, m_gpGraph, 0);

            CChartHelpers.CenterMarker(datasetHeader, m_gpGraph);

            // load data into m_LimitLine with new limit value:
            if (!datasetHeader.IsShapedProbe && datasetHeader.TempLimitVisible)
            {
                m_LimitLine.Points[0] = new PointF(0.0f, (float)CSharedObjects.UnitConversion(datasetHeader.TempLimitY, teNBM.UNIT_PERCENT, datasetHeader.TempUnit));
                int idx = m_gpGraph.LastIndexOfGraphicalObject(typeof(CGraphicalObjectYGridLine));
                if (idx != -1)
                {
                    m_gpGraph.InsertGraphicalObjectWithoutRefresh(idx, m_LimitLine);
                }
            }

            float y = 0.0f;
            ExportMarkerHST_T1_LFT_LFS_LFP_WPH_DCT(ref y);
            ExportDataset_CommonThings(CChartHelpers.GetGraphCaptionTIM(datasetHeader).Trim(), SecondsPerDivision, ref y);
            m_rGraphYPos = y;
            return;
        }

        /// <summary>
        /// This function fills the export graph with a consecutive history.
        /// </summary>
        private static void ExportDatasetC1()
        {
            // Uses the C1 readout and no limit line. Unlike the other types, its caption is not
            // trimmed.
            m_gpGraph.MarkerMoving += new MarkerMovingDelegate(HandleMarkerMovingC1);

            CDatasetHeaderCON datasetHeader = (CDatasetHeaderCON)m_DatasetToExport.DatasetHeader;

            double SecondsPerDivision; // needed in ExportDataset_CommonThings()
            CChartHelpers.InitAxes_OneY(datasetHeader, m_gpGraph, m_gpYAxis, out SecondsPerDivision);

            // Fills data form within the dataset into a previously created GraphPane
            CChartHelpers.FillGraphPaneC1(datasetHeader, m_DatasetToExport.SubDatasets, m_gpGraph);

            CChartHelpers.CenterMarker(datasetHeader, m_gpGraph);

            // C1 does not support a limit line.

            float y = 0.0f;
            ExportMarkerC1(ref y);
            ExportDataset_CommonThings(CChartHelpers.GetGraphCaptionCON(datasetHeader), SecondsPerDivision, ref y);
            m_rGraphYPos = y;
            return;
        }

        /// <summary>
        /// This function fills the export graph with a LFT.
        /// </summary>
        private static void ExportDatasetLFT()
        {
            // LFT, LFS, LFP and WPH share the EHP axis setup and draw no limit line.
            m_gpGraph.MarkerMoving += new MarkerMovingDelegate(HandleMarkerMovingLFT);

            CDatasetHeaderLFT datasetHeader = (CDatasetHeaderLFT)m_DatasetToExport.DatasetHeader;

            double SecondsPerDivision; // needed in ExportDataset_CommonThings()
            CChartHelpers.InitAxesEHP_OneY(datasetHeader, m_gpGraph, m_gpYAxis, out SecondsPerDivision);

            // Fills data form within the dataset into a previously created GraphPane
            CChartHelpers.FillGraphPaneLFT(datasetHeader, m_DatasetToExport.SubDatasets, m_gpGraph);

            CChartHelpers.CenterMarker(datasetHeader, m_gpGraph);

            // LFT does not support a limit line.

            float y = 0.0f;
            ExportMarkerHST_T1_LFT_LFS_LFP_WPH_DCT(ref y);
            ExportDataset_CommonThings(CChartHelpers.GetGraphCaptionLFT(datasetHeader).Trim(), SecondsPerDivision, ref y);
            m_rGraphYPos = y;
            return;
        }

        /// <summary>
        /// This function fills the export graph with a LFS.
        /// </summary>
        private static void ExportDatasetLFS()
        {
            // LFS gets frequency x labels in ExportDataset_CommonThings and shows its average from
            // marker 1.
            m_gpGraph.MarkerMoving += new MarkerMovingDelegate(HandleMarkerMovingLFS);

            CDatasetHeaderLFS datasetHeader = (CDatasetHeaderLFS)m_DatasetToExport.DatasetHeader;

            double SecondsPerDivision; // needed in ExportDataset_CommonThings()
            CChartHelpers.InitAxesEHP_OneY(datasetHeader, m_gpGraph, m_gpYAxis, out SecondsPerDivision);

            // Fills data form within the dataset into a previously created GraphPane
            CChartHelpers.FillGraphPaneLFS(datasetHeader, m_DatasetToExport.SubDatasets, m_gpGraph);

            CChartHelpers.CenterMarker(datasetHeader, m_gpGraph);

            // LFS does not support a limit line.

            float y = 0.0f;
            ExportMarkerHST_T1_LFT_LFS_LFP_WPH_DCT(ref y);
            ExportDataset_CommonThings(CChartHelpers.GetGraphCaptionLFS(datasetHeader).Trim(), SecondsPerDivision, ref y);
            m_rGraphYPos = y;
            return;
        }

        /// <summary>
        /// This function fills the export graph with a LFP.
        /// </summary>
        private static void ExportDatasetLFP()
        {
            m_gpGraph.MarkerMoving += new MarkerMovingDelegate(HandleMarkerMovingLFP);

            // LFP expects a CDatasetHeaderLFST header; any other header class makes the cast
            // throw.
            CDatasetHeaderLFST datasetHeader = (CDatasetHeaderLFST)m_DatasetToExport.DatasetHeader;

            double SecondsPerDivision; // needed in ExportDataset_CommonThings()
            CChartHelpers.InitAxesEHP_OneY(datasetHeader, m_gpGraph, m_gpYAxis, out SecondsPerDivision);

            // Fills data form within the dataset into a previously created GraphPane
            CChartHelpers.FillGraphPaneLFP(datasetHeader, m_DatasetToExport.SubDatasets, m_gpGraph);

            CChartHelpers.CenterMarker(datasetHeader, m_gpGraph);

            // LFP does not support a limit line.

            float y = 0.0f;
            ExportMarkerHST_T1_LFT_LFS_LFP_WPH_DCT(ref y);
            ExportDataset_CommonThings(CChartHelpers.GetGraphCaptionLFP(datasetHeader).Trim(), SecondsPerDivision, ref y);
            m_rGraphYPos = y;
            return;
        }

        /// <summary>
        /// This function fills the export graph with a WPH.
        /// </summary>
        private static void ExportDatasetWPH()
        {
            m_gpGraph.MarkerMoving += new MarkerMovingDelegate(HandleMarkerMovingWPH);

            // Both WPH and WPH2 arrive here, and the readout labels their maximum row W-Peak.
            CDatasetHeaderWPH datasetHeader = (CDatasetHeaderWPH)m_DatasetToExport.DatasetHeader;

            double SecondsPerDivision; // needed in ExportDataset_CommonThings()
            CChartHelpers.InitAxesEHP_OneY(datasetHeader, m_gpGraph, m_gpYAxis, out SecondsPerDivision);

            // Fills data form within the dataset into a previously created GraphPane
            CChartHelpers.FillGraphPaneWPH(datasetHeader, m_DatasetToExport.SubDatasets, m_gpGraph);

            CChartHelpers.CenterMarker(datasetHeader, m_gpGraph);

            // WPH does not support a limit line.

            float y = 0.0f;
            ExportMarkerHST_T1_LFT_LFS_LFP_WPH_DCT(ref y);
            ExportDataset_CommonThings(CChartHelpers.GetGraphCaptionWPH(datasetHeader).Trim(), SecondsPerDivision, ref y);
            m_rGraphYPos = y;
            return;
        }

        /// <summary>
        /// This function fills the export graph with a DCT.
        /// </summary>
        private static void ExportDatasetDCT()
        {
            m_gpGraph.MarkerMoving += new MarkerMovingDelegate(HandleMarkerMovingDCT);

            CDatasetHeaderDCT datasetHeader = (CDatasetHeaderDCT)m_DatasetToExport.DatasetHeader;

            double SecondsPerDivision; // needed in ExportDataset_CommonThings()
            // DCT uses the HP01 axis setup, and its y title comes from the HP01 result type.
            CChartHelpers.InitAxes_HP01_OneY(datasetHeader, m_gpGraph, m_gpYAxis, out SecondsPerDivision);

            // Fills data form within the dataset into a previously created GraphPane
            CChartHelpers.FillGraphPaneDCT(datasetHeader, m_DatasetToExport.SubDatasets, m_gpGraph);

            CChartHelpers.CenterMarker(datasetHeader, m_gpGraph);

            // DCT does not show a limit line.

            float y = 0.0f;
            ExportMarkerHST_T1_LFT_LFS_LFP_WPH_DCT(ref y);
            ExportDataset_CommonThings(CChartHelpers.GetGraphCaptionDCT(datasetHeader).Trim(), SecondsPerDivision, ref y);
            m_rGraphYPos = y;

            return;
        }

        /// <summary>
        /// Forwards the event to the shared helper. The helper writes the time, the three marker
        /// strings and the GPS values straight into the static fields through out parameters.
        /// </summary>
        private static void HandleMarkerMovingHST(GraphPane sender, MarkerMovingEventArgs e)
        {
            CChartHelpers.HandleMarkerMovingHST(sender, e,
                                                m_DatasetToExport,
                                                out m_strMarkerTimeVal, out m_strMarker1Val,
                                                out m_strMarker2Val, out m_strMarker3Val,
                                                out m_eGPSFlag, out m_strGPSLatitude,
                                                out m_strGPSLongitude, out m_strGPSAltitude);
        }

        /// <summary>
        /// Same as the HST handler, but uses the T1 helper.
        /// </summary>
        private static void HandleMarkerMovingT1(GraphPane sender, MarkerMovingEventArgs e)
        {
            CChartHelpers.HandleMarkerMovingT1(sender, e,
                                               m_DatasetToExport,
                                               out m_strMarkerTimeVal, out m_strMarker1Val,
                                               out m_strMarker2Val, out m_strMarker3Val,
                                               out m_eGPSFlag, out m_strGPSLatitude,
                                               out m_strGPSLongitude, out m_strGPSAltitude);
        }

        /// <summary>
        /// C1 fills only the time and two marker strings, so m_strMarker3Val keeps whatever it held
        /// before, which is null after the previous reset.
        /// </summary>
        private static void HandleMarkerMovingC1(GraphPane sender, MarkerMovingEventArgs e)
        {
            CChartHelpers.HandleMarkerMovingC1(sender, e,
                                               m_DatasetToExport,
                                               out m_strMarkerTimeVal, out m_strMarker1Val,
                                               out m_strMarker2Val);
        }

        /// <summary>
        /// The LF handlers fill the time and three marker strings but no GPS values.
        /// </summary>
        private static void HandleMarkerMovingLFT(GraphPane sender, MarkerMovingEventArgs e)
        {
            CChartHelpers.HandleMarkerMovingLFT(sender, e,
                                                m_DatasetToExport,
                                                out m_strMarkerTimeVal, out m_strMarker1Val,
                                                out m_strMarker2Val, out m_strMarker3Val);
        }

        private static void HandleMarkerMovingLFS(GraphPane sender, MarkerMovingEventArgs e)
        {
            CChartHelpers.HandleMarkerMovingLFS(sender, e,
                                                m_DatasetToExport,
                                                out m_strMarkerTimeVal, out m_strMarker1Val,
                                                out m_strMarker2Val, out m_strMarker3Val);
        }

        private static void HandleMarkerMovingLFP(GraphPane sender, MarkerMovingEventArgs e)
        {
            CChartHelpers.HandleMarkerMovingLFP(sender, e,
                                                m_DatasetToExport,
                                                out m_strMarkerTimeVal, out m_strMarker1Val,
                                                out m_strMarker2Val, out m_strMarker3Val);
        }

        /// <summary>
        /// Like HST and T1, the WPH handler also writes the GPS fields.
        /// </summary>
        private static void HandleMarkerMovingWPH(GraphPane sender, MarkerMovingEventArgs e)
        {
            CChartHelpers.HandleMarkerMovingWPH(sender, e,
                                                m_DatasetToExport,
                                                out m_strMarkerTimeVal, out m_strMarker1Val, out m_strMarker2Val, out m_strMarker3Val,
                                                out m_eGPSFlag, out m_strGPSLatitude, out m_strGPSLongitude, out m_strGPSAltitude);
        }
        
        /// <summary>
        /// DCT fills the time and three marker strings, which are the values its readout rows can
        /// show.
        /// </summary>
        private static void HandleMarkerMovingDCT(GraphPane sender, MarkerMovingEventArgs e)
        {
            CChartHelpers.HandleMarkerMovingDCT(sender, e,
                                                m_DatasetToExport,
                                                out m_strMarkerTimeVal, out m_strMarker1Val, out m_strMarker2Val, out m_strMarker3Val);
        }
    }
}
