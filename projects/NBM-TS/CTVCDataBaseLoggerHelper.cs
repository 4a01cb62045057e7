/*
 * Static helpers for the dataset list. They build the grid's table schema and play a wave stream
 * through a temporary file. They also walk the selected datasets through a caller-supplied
 * callback to print a report, write CSV files or hand the datasets to Word or Excel. Each export
 * path first calls the callback with true to restart at the first dataset, then calls it with
 * false until it returns null, keeping the current dataset in the shared field m_DatasetToExport.
 * Printing is event-driven: PrintReport sets up shared static items, flags and margins, and the
 * PrintDocument's BeginPrint, QueryPageSettings and PrintPage handlers then consume that state
 * page by page.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Windows.Forms;
using System.Drawing.Printing;
using System.Media;
using System.Data;
using Jalvanor.Datasets.NBM;

namespace Jalvanor.NBM_TS
{
    #region CTVCDataBaseLoggerHelper

    /// <summary>
    /// Helper for all Jalvanor DraneLin;
    /// </summary>
    static public class CTVCDataBaseLoggerHelper
    {
        #region Initialize DataTable

        /// <summary>
        /// Initialize dataTable to display all datasets in dataGrid
        /// </summary>
        static public void InitDataTable(ref DataTable dataTable)
        {
            // The table is created anew and handed back through the ref parameter, so a table the
            // caller passed in is replaced, not cleared.
            dataTable = new DataTable("Table");

            // Selected starts false in each new row.
            DataColumn dataColumn = new DataColumn("Selected");
            dataColumn.DataType = typeof(bool);
            dataColumn.DefaultValue = false;
            dataTable.Columns.Add(dataColumn);

            dataColumn = new DataColumn("Index");
            dataColumn.DataType = typeof(int);
            dataColumn.DefaultValue = 0;
            dataTable.Columns.Add(dataColumn);
            // Index is the primary key, so adding two rows with the same Index fails with a
            // constraint error, and Rows.Find can look rows up by it.
            dataTable.PrimaryKey = new DataColumn[] { dataColumn };

            dataColumn = new DataColumn("Sub");
            dataColumn.DataType = typeof(int);
            dataColumn.DefaultValue = 0;
            dataTable.Columns.Add(dataColumn);

            dataColumn = new DataColumn("Info");
            dataColumn.DataType = typeof(bool);
            dataColumn.DefaultValue = false;
            dataTable.Columns.Add(dataColumn);

            dataColumn = new DataColumn("Mode");
            dataColumn.DataType = typeof(string);
            dataColumn.DefaultValue = string.Empty;
            dataTable.Columns.Add(dataColumn);

            // DateTime gets no default value, so a row added without one holds DBNull in this
            // column.
            dataColumn = new DataColumn("DateTime");
            dataColumn.DataType = typeof(DateTime);
            dataTable.Columns.Add(dataColumn);

            dataColumn = new DataColumn("SerialNumber");
            dataColumn.DataType = typeof(string);
            dataColumn.DefaultValue = string.Empty;
            dataTable.Columns.Add(dataColumn);

            dataColumn = new DataColumn("Comment");
            dataColumn.DataType = typeof(string);
            dataColumn.DefaultValue = string.Empty;
            dataTable.Columns.Add(dataColumn);
        }

        #endregion

        #region Sound

        /// <summary>
        /// One player is shared by PlayWaveStream and StopWaveStream, so StopWaveStream reaches
        /// whatever sound was last started.
        /// </summary>
        static SoundPlayer m_SoundPlayer = new SoundPlayer();

        /// <summary>
        /// Play sound from given wave stream and return durration in milliseconds
        /// </summary>
        /// <param name="WaveStream">The given wave stream. It must be a valid wave stream which will be played afterwards. In case of a faulty wave stream the behaviour is not defined.</param>
        /// <returns>The durration of the wave file in milliseconds.</returns>
        static public int PlayWaveStream(Stream WaveStream)
        {
            ulong nDurration;
            BinaryReader HeaderReader = new BinaryReader(WaveStream);

            // The offsets follow the canonical 44-byte RIFF/WAVE header, with the byte rate (bytes
            // per second) at 28 and the data chunk size at 40; the reads assume that layout.
            HeaderReader.BaseStream.Seek(28, SeekOrigin.Begin); // read byte rate
            ulong nByteRate = HeaderReader.ReadUInt32();

            HeaderReader.BaseStream.Seek(40, SeekOrigin.Begin); // read chunk size (number of data bytes)
            nDurration = HeaderReader.ReadUInt32();

            // Data bytes times 1000 divided by bytes per second gives milliseconds. For example,
            // 88200 data bytes at a byte rate of 44100 give 88200000 / 44100 = 2000 ms; integer
            // division truncates any remainder.
            nDurration = nDurration * 1000 / nByteRate;   // calculate file time in milliseconds

            // Any sound still playing is stopped before the temporary file it was loaded from is
            // recreated below.
            m_SoundPlayer.Stop();

            FileStream WaveFile = null;

            try
            {
                // The header reads left the position past offset 40, so the stream is rewound to
                // copy the whole file, header included.
                WaveStream.Seek(0, SeekOrigin.Begin);

                WaveFile = new FileStream(CSharedObjects.TempSoundPath, FileMode.Create, FileAccess.ReadWrite);

                // The copy runs byte by byte for Length bytes from position 0, so the stream must
                // be seekable and must report its length.
                for (long i = 0; i < WaveStream.Length; i++)
                {
                    WaveFile.WriteByte((byte)WaveStream.ReadByte());
                }
            }
            catch
            {
                System.Diagnostics.Trace.WriteLine("0113");
                System.Diagnostics.Trace.Flush();

                // If the copy fails, the method returns 1 instead of the duration and plays
                // nothing.
                return 1;
            }
            finally
            {
                // The finally block closes the file on both paths, so the file is flushed before
                // SoundLocation points the player at it.
                if (WaveFile != null)
                {
                    WaveFile.Close();
                }
            }

            // SoundPlayer.Play loads and plays the file asynchronously, so the method returns the
            // computed duration at once while the sound continues.
            m_SoundPlayer.SoundLocation = CSharedObjects.TempSoundPath;
            m_SoundPlayer.Play();

            return (int)nDurration;
        }

        /// <summary>
        /// Stop playing sound
        /// </summary>
        static public void StopWaveStream()
        {
            m_SoundPlayer.Stop();
        }

        #endregion

        #region Print Report

        /// <summary>
        /// Report items are kept in their sorted print order. The flag array uses the same indexes,
        /// and a flag stays true while that item still has pages to print for the current dataset.
        /// </summary>
        static CPrintReportBase[] m_aPrintReportItems = null;
        static bool[] m_afHasReportItemMoreToPrint = null;
        static PrintPreviewDialog m_PPDReport = null;
        static PrintDocument m_PDReport = null;
        static bool m_fPrintReportPrintPreview;
        /// <summary>
        /// m_nPrintReportPageCounter counts pages across all datasets of one run, whereas
        /// CPrintReportBase.PrintReportPageCounter is reset for each dataset.
        /// </summary>
        static int m_nPrintReportPageCounter;
        /// <summary>
        /// Margins are in hundredths of an inch. They are computed once in PrintReport and applied
        /// to each page in PrintReport_QueryPageSettings according to that page's orientation.
        /// </summary>
        static System.Drawing.Printing.Margins m_PrintReportMarginsPortrait;
        static System.Drawing.Printing.Margins m_PrintReportMarginsLandscape;

        /// <summary>
        /// Call-back handler to get next dataset for export
        /// </summary>
        public delegate CDataset GetNextDatasetForExportDelegate(bool Reset);
        /// <summary>
        /// The callback is kept from PrintReport so the print event handlers can restart and
        /// advance the dataset sequence.
        /// </summary>
        static GetNextDatasetForExportDelegate m_GetNextDatasetForExport;

        /// <summary>
        /// Holds the dataset currently being printed or exported; every export path shares this
        /// field.
        /// </summary>
        static CDataset m_DatasetToExport;

        /// <summary>
        /// Print report as defined by selected print objects
        /// </summary>
        /// <param name="GetNextDataset">Call-back handler to get next dataset to export</param>
        /// <param name="PrintPreview">If set, print preview will be used</param>
        static public void PrintReport(GetNextDatasetForExportDelegate GetNextDataset, bool PrintPreview)
        {
            List<CPrintReportBase> lPrintReportItems = new List<CPrintReportBase>(5);

            // Each run builds new instances of the five item kinds.
            lPrintReportItems.AddRange(new CPrintReportBase[]
            {
                 new CPrintReportInfo()
                ,new CPrintReportValues()
                ,new CPrintReportChart()
                ,new CPrintReportPictures()
                ,new CPrintReportGeneral()
            });

            // Sorting fixes the print order; each item's IsPrintReportDesired later decides
            // whether it prints at all.
            lPrintReportItems.Sort(new CPrintReportBase.Comparer());

            m_aPrintReportItems = lPrintReportItems.ToArray();

            m_fPrintReportPrintPreview = PrintPreview;

            // Calling with true restarts the sequence and returns its first dataset. With no
            // callback or no dataset, nothing is printed and only a trace line is written.
            if (GetNextDataset == null || (m_DatasetToExport = GetNextDataset(true)) == null)
            {
                System.Diagnostics.Trace.WriteLine("0088");
                System.Diagnostics.Trace.Flush();

                return;
            }

            m_GetNextDatasetForExport = GetNextDataset;

            // The document and its three handlers are created only once and reused by later calls,
            // so the handlers are never attached twice.
            if (m_PDReport == null)
            {
                m_PDReport = new PrintDocument();
                // The standard controller prints without showing a progress dialog.
                m_PDReport.PrintController = new System.Drawing.Printing.StandardPrintController();
                m_PDReport.BeginPrint += new System.Drawing.Printing.PrintEventHandler(PrintReport_BeginPrint);
                m_PDReport.QueryPageSettings += new System.Drawing.Printing.QueryPageSettingsEventHandler(PrintReport_QueryPageSettings);
                m_PDReport.PrintPage += new System.Drawing.Printing.PrintPageEventHandler(PrintReport_PrintPage);
                m_PDReport.DocumentName = "NBM_TS_Report";
            }

            if (PrintPreview)
            {
                // Each preview run gets a new dialog, and the previous one is disposed first.
                if (m_PPDReport != null)
                {
                    m_PPDReport.Dispose();
                }

                m_PPDReport = new PrintPreviewDialog();
                m_PPDReport.Document = m_PDReport;
                m_PPDReport.WindowState = FormWindowState.Maximized;
            }

            m_PDReport.PrinterSettings = CSharedObjects.PrinterSettings;

            // Every report starts from portrait defaults; each page's orientation is then chosen
            // in PrintReport_QueryPageSettings.
            m_PDReport.PrinterSettings.DefaultPageSettings.Landscape = false;
            CompletePageSettingsOnMono(m_PDReport.PrinterSettings.DefaultPageSettings);
            m_PDReport.DefaultPageSettings = m_PDReport.PrinterSettings.DefaultPageSettings;   // Mono's pages don't follow the given printer settings

            // Only A4 and Letter are accepted; for any other paper a message is shown and nothing
            // prints.
            if (m_PDReport.PrinterSettings.DefaultPageSettings.PaperSize.Kind != System.Drawing.Printing.PaperKind.A4 && m_PDReport.PrinterSettings.DefaultPageSettings.PaperSize.Kind != System.Drawing.Printing.PaperKind.Letter)
            {
                OKBox.ShowDialog(CDictionary.GetDictionaryEntry("PrintReportPaperSize"), CDictionary.GetDictionaryEntry("MainFormTitle"), OKBox.teIcon.Information);
                return;
            }

            System.Drawing.Printing.PageSettings _PageSettings = m_PDReport.PrinterSettings.DefaultPageSettings;

            // Each margin is a fixed distance in hundredths of an inch, reduced by the unprintable
            // strip on that side. For example, a PrintableArea.X of 25 gives a left margin of 94 -
            // 25 = 69.
            int nMarginLeftPortrait = 94 - (int)_PageSettings.PrintableArea.X;
            int nMarginRightPortrait;

            if (m_PDReport.PrinterSettings.DefaultPageSettings.PaperSize.Kind == System.Drawing.Printing.PaperKind.A4)
            {
                // The right unprintable strip is the paper width minus PrintableArea.Right. On
                // Letter paper the base is 3000 / 25.4 = 118 hundredths (30 mm) instead of 94.
                nMarginRightPortrait = 94 - (int)(_PageSettings.PaperSize.Width - _PageSettings.PrintableArea.Right);
            }
            else
            {
                nMarginRightPortrait = (int)(3000 / 25.4) - (int)(_PageSettings.PaperSize.Width - _PageSettings.PrintableArea.Right);
            }

            int nMarginTopPortrait = 79 - (int)_PageSettings.PrintableArea.Y;
            int nMarginBottomPortrait = 79 - (int)(_PageSettings.PaperSize.Height - _PageSettings.PrintableArea.Bottom);

            m_PrintReportMarginsPortrait = new System.Drawing.Printing.Margins(
                nMarginLeftPortrait,
                nMarginRightPortrait,
                nMarginTopPortrait,
                nMarginBottomPortrait);


            int nMarginLeftLandscape, nMarginRightLandscape;

            // In landscape the portrait edges turn round. With LandscapeAngle 90, landscape left
            // comes from the portrait bottom strip, right from the top, top from the left and
            // bottom from the right; otherwise the mapping is mirrored. The landscape top and
            // bottom go into the portrait-named variables, whose portrait values were already
            // stored above.
            if (m_PDReport.PrinterSettings.LandscapeAngle == 90)
            {
                nMarginLeftLandscape = 79 - (int)(_PageSettings.PaperSize.Height - _PageSettings.PrintableArea.Bottom);
                nMarginRightLandscape = 79 - (int)_PageSettings.PrintableArea.Y;
                nMarginTopPortrait = 94 - (int)_PageSettings.PrintableArea.X;
                if (m_PDReport.PrinterSettings.DefaultPageSettings.PaperSize.Kind == System.Drawing.Printing.PaperKind.A4)
                {
                    nMarginBottomPortrait = 94 - (int)(_PageSettings.PaperSize.Width - _PageSettings.PrintableArea.Right);
                }
                else
                {
                    nMarginBottomPortrait = (int)(3000 / 25.4) - (int)(_PageSettings.PaperSize.Width - _PageSettings.PrintableArea.Right);
                }
            }
            else
            {
                nMarginLeftLandscape = 79 - (int)_PageSettings.PrintableArea.Y;
                nMarginRightLandscape = 79 - (int)(_PageSettings.PaperSize.Height - _PageSettings.PrintableArea.Bottom);
                nMarginTopPortrait = 94 - (int)(_PageSettings.PaperSize.Width - _PageSettings.PrintableArea.Right);
                if (m_PDReport.PrinterSettings.DefaultPageSettings.PaperSize.Kind == System.Drawing.Printing.PaperKind.A4)
                {
                    nMarginBottomPortrait = 94 - (int)_PageSettings.PrintableArea.X;
                }
                else
                {
                    nMarginBottomPortrait = (int)(3000 / 25.4) - (int)_PageSettings.PrintableArea.X;
                }
            }

            m_PrintReportMarginsLandscape = new System.Drawing.Printing.Margins(
                nMarginLeftLandscape,
                nMarginRightLandscape,
                nMarginTopPortrait,
                nMarginBottomPortrait);

            // Errors from the preview or from printing are traced with the exception type and
            // reported in a message box; they are not rethrown to the caller.
            try
            {
                if (PrintPreview)
                {
                    // ShowDialog blocks until the preview closes; the preview renders its pages
                    // through the same event handlers as printing.
                    m_PPDReport.ShowDialog();
                    m_PDReport.PrintController = new System.Drawing.Printing.StandardPrintController();   // Mono's preview leaves its own controller in the document
                }
                else
                {
                    m_PDReport.Print();
                }
            }
            catch (Exception e)
            {
                System.Diagnostics.Trace.WriteLine("0139\t" + e.GetType().ToString());
                System.Diagnostics.Trace.Flush();

                OKBox.ShowDialog(CDictionary.GetDictionaryEntry("PrintReportError"), CDictionary.GetDictionaryEntry("MainFormTitle"), OKBox.teIcon.Information);
            }
        }

        /// <summary>
        /// Mono names A4 but gives it no paper kind, and leaves PrintableArea empty (or as set for the paper before) drawing each page
        /// from the paper's corner: there the printable area is the whole paper (not rotated, as on Windows)
        /// </summary>
        static private void CompletePageSettingsOnMono(System.Drawing.Printing.PageSettings PageSettings)
        {
            // A custom size named "A4" is given the A4 kind, so the paper checks in PrintReport
            // recognise it.
            if (PageSettings.PaperSize.Kind == System.Drawing.Printing.PaperKind.Custom && PageSettings.PaperSize.PaperName == "A4")
                PageSettings.PaperSize.RawKind = (int)System.Drawing.Printing.PaperKind.A4;
            // PrintableArea has no public setter, so its private field is written by reflection.
            // Whenever the area's size differs from the paper's, it becomes the whole paper at the
            // origin.
            if (PageSettings.PrintableArea.Size != new System.Drawing.SizeF(PageSettings.PaperSize.Width, PageSettings.PaperSize.Height))
                typeof(System.Drawing.Printing.PageSettings).GetField("printableArea", System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.NonPublic)
                    .SetValue(PageSettings, new System.Drawing.RectangleF(0, 0, PageSettings.PaperSize.Width, PageSettings.PaperSize.Height));
        }

        /// <summary>
        /// Begin-Print Print-Report-Event-Handler
        /// </summary>
        static private void PrintReport_BeginPrint(object sender, System.Drawing.Printing.PrintEventArgs e)
        {
            // Restarting the sequence here makes every rendering begin at the first dataset, even
            // though PrintReport already fetched it for its empty check.
            m_DatasetToExport = m_GetNextDatasetForExport(true);

            m_nPrintReportPageCounter = 1;

            // Each item's flag starts from whether that item is wanted, so unwanted items are
            // skipped from the first page on.
            m_afHasReportItemMoreToPrint = new bool[m_aPrintReportItems.Length];

            for (int i = 0; i < m_afHasReportItemMoreToPrint.Length; i++)
            {
                m_afHasReportItemMoreToPrint[i] = m_aPrintReportItems[i].IsPrintReportDesired;
            }

            CPrintReportBase.PrintReportPageCounter = 0;
        }

        /// <summary>
        /// Begin-Page Print Report-Event-Handler
        /// </summary>
        static private void PrintReport_QueryPageSettings(object sender, System.Drawing.Printing.QueryPageSettingsEventArgs e)
        {
            // Each page's settings are completed the same way as the defaults in PrintReport,
            // before the orientation is read from them.
            CompletePageSettingsOnMono(e.PageSettings);

            // The orientation comes from the first item still pending, since that item starts the
            // coming page; any later items drawn on the same page share it.
            for (int i = 0; i < m_afHasReportItemMoreToPrint.Length; i++)
            {
                if (m_afHasReportItemMoreToPrint[i] == true)
                {
                    e.PageSettings.Landscape = m_aPrintReportItems[i].IsPrintReportLandscape(m_DatasetToExport);

                    if (e.PageSettings.Landscape)
                    {
                        e.PageSettings.Margins = m_PrintReportMarginsLandscape;
                    }
                    else
                    {
                        e.PageSettings.Margins = m_PrintReportMarginsPortrait;
                    }

                    break;
                }
            }
        }

        /// <summary>
        /// Page Print Report-Event-Handler
        /// </summary>
        static private void PrintReport_PrintPage(object sender, System.Drawing.Printing.PrintPageEventArgs e)
        {
            bool fPageEmpty = true;

            System.Drawing.Printing.PrintPageEventArgs ePrinter = e;
            System.Drawing.Bitmap bmpPage = null;

            if (!m_PDReport.PrintController.IsPreview && Type.GetType("Mono.Runtime") != null)   // Mono's printer places text in points, lines and images in 1/100 inch: the page is drawn as in the preview into an image at the printer's resolution
            {
                // A printer resolution of 600 dpi gives fScale = min(600, 300) / 100 = 3, so a
                // page of 827 x 1169 hundredths becomes a 2481 x 3507 bitmap. The scale transform
                // keeps the items drawing in hundredths of an inch.
                float fScale = Math.Min(e.PageSettings.PrinterResolution.X, 300) / 100F;
                bmpPage = new System.Drawing.Bitmap((int)(e.PageBounds.Width * fScale), (int)(e.PageBounds.Height * fScale));
                // The items draw on the bitmap through a substitute event argument, while ePrinter
                // keeps the printer's own for the final copy.
                e = new System.Drawing.Printing.PrintPageEventArgs(System.Drawing.Graphics.FromImage(bmpPage), e.MarginBounds, e.PageBounds, e.PageSettings);
                e.Graphics.Clear(System.Drawing.Color.White);
                e.Graphics.ScaleTransform(fScale, fScale);
            }

            // fTop starts at the top margin and is advanced by each item through ref, so a
            // finished item leaves the next pending item its place lower on the same page.
            float fTop = e.PageSettings.Margins.Top;

            for (int i = 0; i < m_aPrintReportItems.Length; i++)
            {
                if (m_afHasReportItemMoreToPrint[i] == true)
                {
                    // A true result means the item still has more to print, so the page ends here.
                    // A false result marks the item finished and lets the next pending item
                    // continue below it.
                    if (m_aPrintReportItems[i].PrintReportPage(m_DatasetToExport, e, ref fTop, ref fPageEmpty) == true)
                    {
                        break;
                    }
                    else
                    {
                        m_afHasReportItemMoreToPrint[i] = false;
                    }
                }
            }

            // The bitmap is stretched over the printer's page bounds, then its graphics and the
            // bitmap itself are disposed.
            if (bmpPage != null)
            {
                e.Graphics.Dispose();
                e = ePrinter;
                e.Graphics.DrawImage(bmpPage, e.PageBounds);
                bmpPage.Dispose();
            }

            // Another page follows while any item of the current dataset is still pending.
            e.HasMorePages = false;

            for (int i = 0; i < m_afHasReportItemMoreToPrint.Length; i++)
            {
                if (m_afHasReportItemMoreToPrint[i] == true)
                {
                    e.HasMorePages = true;
                    break;
                }
            }

            // Once the dataset is finished, the next one is fetched. If there is one, the flags
            // and the items' page counter are reset and a new page follows, so each dataset starts
            // on its own page.
            if (!e.HasMorePages)
            {
                m_DatasetToExport = m_GetNextDatasetForExport(false);

                if (m_DatasetToExport != null)
                {
                    for (int i = 0; i < m_afHasReportItemMoreToPrint.Length; i++)
                    {
                        m_afHasReportItemMoreToPrint[i] = m_aPrintReportItems[i].IsPrintReportDesired;
                    }

                    CPrintReportBase.PrintReportPageCounter = 0;

                    e.HasMorePages = true;
                }
            }

            // For example, two datasets of three pages each take the counter from 1 to 6, and the
            // preview title then ends with " (6 pages)".
            if (e.HasMorePages)
            {
                m_nPrintReportPageCounter++;
            }
            else
            {
                if (m_fPrintReportPrintPreview)
                {
                    m_PPDReport.Text += " (" + m_nPrintReportPageCounter.ToString() + " pages)";
                }
            }
        }

        #endregion

        #region Export CSV

        /// <summary>
        /// Export list of selected datasets to CSV as defined by selected export objects
        /// </summary>
        /// <param name="GetNextDatasetForExport">Call-back handler to get next dataset to export</param>
        static public void ExportDatasetsToCSV(GetNextDatasetForExportDelegate GetNextDatasetForExport)
        {
            // Each dataset is written by the general part and then by the values part, in this
            // order.
            CCSVExportBase[] oCSVExportItems = new CCSVExportBase[]{
                new CCSVExportGeneral(),
                new CCSVExportValues()
            };

            string sPath;
            string sFileName = string.Empty;
            bool fFirstFileExported = false;

            System.IO.StreamWriter sw = null;

            // As for printing, true restarts the sequence; with no callback or no first dataset,
            // only a trace line is written.
            if (GetNextDatasetForExport == null || (m_DatasetToExport = GetNextDatasetForExport(true)) == null)
            {
                System.Diagnostics.Trace.WriteLine("0102");
                System.Diagnostics.Trace.Flush();

                return;
            }

            // Each export gets a new folder named from the current local time in the invariant
            // yyyy_MM_dd_HH_mm_ss format, so runs in different seconds write to different folders.
            sPath = CApplicationSettings.DirectoryExport + "\\";
            sPath += DateTime.Now.ToString("yyyy_MM_dd_HH_mm_ss", System.Globalization.DateTimeFormatInfo.InvariantInfo);

            try
            {
                Directory.CreateDirectory(sPath);
            }
            catch (Exception e)
            {
                System.Diagnostics.Trace.WriteLine("0106");
                System.Diagnostics.Trace.Flush();

                OKBox.ShowDialog(e.Message, CDictionary.GetDictionaryEntry("MainFormTitle"), OKBox.teIcon.ERROR);

                return;
            }

            sPath += "\\";

            while (m_DatasetToExport != null)
            {
                // In one-file mode only the first dataset opens Index_all.csv, and later datasets
                // write to the same writer. Otherwise each dataset gets its own file named from
                // Index plus 1 in six digits, e.g. Index 41 becomes Index_000042.csv.
                if (CApplicationSettings.ExportToOneFile && !fFirstFileExported)
                {
                    sFileName = "Index_all.csv";
                }
                else if (!CApplicationSettings.ExportToOneFile)
                {
                    sFileName = "Index_" + (m_DatasetToExport.Index + 1).ToString("000000") + ".csv";
                }

                try
                {
                    if (CApplicationSettings.ExportToOneFile && !fFirstFileExported || !CApplicationSettings.ExportToOneFile)
                    {
                        // Each file is created anew, overwriting any existing one, and is written
                        // as UTF-16 through Encoding.Unicode.
                        sw = new StreamWriter(sPath + sFileName, false, System.Text.Encoding.Unicode);

                        fFirstFileExported = true;
                    }
                }
                catch (Exception e)
                {
                    System.Diagnostics.Trace.WriteLine("0107");
                    System.Diagnostics.Trace.Flush();

                    OKBox.ShowDialog(e.Message, CDictionary.GetDictionaryEntry("MainFormTitle"), OKBox.teIcon.ERROR);

                    return;
                }

                foreach (CCSVExportBase i in oCSVExportItems)
                {
                    i.ExportToCSV(m_DatasetToExport, sw);
                }

                // Per-dataset files are closed right after their dataset is written; the single
                // shared file stays open until the loop ends.
                if (!CApplicationSettings.ExportToOneFile)
                {
                    sw.Close();
                }

                m_DatasetToExport = GetNextDatasetForExport(false);
            }

            if (CApplicationSettings.ExportToOneFile && sw != null)
            {
                sw.Close();
            }

            // The confirmation appears once, after every dataset has been written.
            OKBox.ShowDialog(CDictionary.GetDictionaryEntry("DatasetsExportedText"), CDictionary.GetDictionaryEntry("MainFormTitle"), OKBox.teIcon.Confirmation);
        }

        #endregion

        #region Open in Word

        /// <summary>
        /// Export list of selected datasets to Word as defined by selected export objects
        /// </summary>
        /// <param name="GetNextDatasetForExport">Call-back handler to get next dataset to export</param>
        static public void OpenDatasetsInWord(GetNextDatasetForExportDelegate GetNextDatasetForExport)
        {
            if (GetNextDatasetForExport == null || (m_DatasetToExport = GetNextDatasetForExport(true)) == null)
            {
                System.Diagnostics.Trace.WriteLine("0015");
                System.Diagnostics.Trace.Flush();

                return;
            }

            // At most 10 datasets go to Word; once 10 are collected, the loop stops without
            // requesting further ones.
            List<CDataset> lWorddatasets = new List<CDataset>(10);

            int nCounter = 0;
            while (m_DatasetToExport != null && nCounter < 10)
            {
                // export datasets

                lWorddatasets.Add(m_DatasetToExport);

                nCounter++;

                m_DatasetToExport = GetNextDatasetForExport(false);
            }

            if (lWorddatasets.Count > 0)
            {
                CDataset[] aWorddatasets = lWorddatasets.ToArray();

                // The collected datasets are passed to Word as an array, together with the logo
                // image resource.
                CWord.OpenWord(ref aWorddatasets, Jalvanor.Properties.Resources.JalvanorLogoWhiteBG);
            }

            // The shared field is cleared so that it holds no dataset once the datasets have been
            // handed over.
            m_DatasetToExport = null;
        }

        /// <summary>
        /// Export list of selected datasets to Excel as defined by selected export objects
        /// </summary>
        /// <param name="GetNextDatasetForExport">Call-back handler to get next dataset to export</param>
        static public void OpenDatasetsInExcel(GetNextDatasetForExportDelegate GetNextDatasetForExport)
        {
            if (GetNextDatasetForExport == null || (m_DatasetToExport = GetNextDatasetForExport(true)) == null)
            {
                System.Diagnostics.Trace.WriteLine("0104");
                System.Diagnostics.Trace.Flush();

                return;
            }

            List<CDataset> lExceldatasets = new List<CDataset>(10);

            int nCounter = 0;
            // Excel takes up to 255 datasets, compared with Word's 10; the collection otherwise
            // works the same way.
            while (m_DatasetToExport != null && nCounter < 255)
            {
                // export datasets

                lExceldatasets.Add(m_DatasetToExport);

                nCounter++;

                m_DatasetToExport = GetNextDatasetForExport(false);
            }

            if (lExceldatasets.Count > 0)
            {
                CDataset[] aExceldatasets = lExceldatasets.ToArray();

                // The collected datasets are passed to Excel as an array, by ref.
                CExcel.OpenExcel(ref aExceldatasets);
            }

            m_DatasetToExport = null;
        }

        #endregion
    }

    #endregion
}
