/*
 * Prints the result-value table section of a test report, one call per printed page.
 * PrintReportPage draws the page header, checks orientation and remaining height, prints the
 * section heading when a table starts, then dispatches on the dataset's fine type to one table
 * printer. Each printer sets column anchor positions from millimetre offsets and gets caption
 * strings, cell strings and per-cell overrange flags from CValuesHelpers; cells flagged Above are
 * drawn red. The sub-dataset printers can stop at the page bottom, store the next row in
 * m_nPrintReportTableRowIndex and return true. The fixed tables always print whole and return
 * false.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using System.Drawing.Printing;

using Jalvanor.Constants.NBM;
using Jalvanor.Datasets.NBM;

namespace Jalvanor.NBM_TS
{
  public class CPrintReportValues : CPrintReportBase
  {
    /// <summary>
    /// Row of the current sub-dataset table at which the next call resumes. Zero means the table
    /// has not started, so titles and the section heading are drawn. A paginated printer sets it to
    /// the row after the last one drawn when it stops early and resets it to zero when the table is
    /// finished. The field therefore carries state between successive PrintReportPage calls for the
    /// same dataset.
    /// </summary>
    int m_nPrintReportTableRowIndex;

    //------------------------------------------------------------------------------
    // Is printing of the current report desired?

    public override bool IsPrintReportDesired { get { return CApplicationSettings.PrintReportTableValues; } }

    //------------------------------------------------------------------------------
    // Get print order

    public override int PrintOrder { get { return CApplicationSettings.PrintReportTableValuesOrder; } }

    //------------------------------------------------------------------------------
    // Is printing of this report page in landscape format (desired and/or required)?

    public override bool IsPrintReportLandscape( CDataset Dataset )
    {
      // Printing of a test report depends not only on the report type (value
      // table, list or diagram) but also on the settings (e.g. IsPrintReportLandscapeDesired)
      // of the application and the content of the related dataset (e.g. HasGPS).

      if (CApplicationSettings.GPSDataSubDatasetsVisible == true)
      {
        // These three types need landscape only when GPS sub-datasets are visible and the header
        // reports GPS. Otherwise they fall through to the check below and end up portrait.
        if ( Dataset.DatasetHeader.DatasetType == teNBM.HST ||
             Dataset.DatasetHeader.DatasetType == teNBM.TIM ||
             Dataset.DatasetHeader.DatasetType == teNBM.SPA )
        {
          if (Dataset.DatasetHeader.HasGPS == true)
          {
            return true;
          }
        }
      }

      if ( Dataset.DatasetHeader.DatasetType == teNBM.LF3 ||
           Dataset.DatasetHeader.DatasetType == teNBM.LFM ||
           Dataset.DatasetHeader.DatasetType == teNBM.DC3 )
      {
        // Whatever dataset is involved, the related report is printed in landscape,
        // because thereis no GPS data available for these dataset types independently
        // from the user settings for printing reports.

        return true;
      }

      // Every other type, and HST, TIM or SPA without GPS, prints in portrait.
      return false;
    }

    //--------------------------------------------------------------------------------
    // Print report page containing result values
    // ----> extended properties dialog, page 2

    public override bool PrintReportPage( CDataset Dataset, PrintPageEventArgs e, ref float y, ref bool IsNewPage )
    {
      // The page header is drawn first, even when one of the checks below ends this call before
      // any table content. IsNewPage is passed to it as the caller supplied it.
      PrintPageHeader( Dataset, e, ref y, IsNewPage );
      bool fNextReportPage = false;

      // A table that needs landscape is not started on a portrait page. The method returns true,
      // the value the table printers use to ask for a further page, with nothing of the table
      // printed and the row index untouched.
      if (IsPrintReportLandscape(Dataset) == true)
      {
        if (e.PageSettings.Landscape == false)
        {
          return true;
        }
      }

      float yBottomLimit;

      // PrintableArea keeps portrait orientation when the page is landscape, so its Width is the
      // usable vertical extent there. Example: a printable area 827 wide and 1169 high, y at 500
      // and a bottom margin of 100 give 827 - 500 - 100 = 227 in landscape and 1169 - 500 - 100 =
      // 569 in portrait.
      if (e.PageSettings.Landscape == true)
      {
        yBottomLimit = e.PageSettings.PrintableArea.Width - y - e.PageSettings.Margins.Bottom;
      }
      else
      {
        yBottomLimit = e.PageSettings.PrintableArea.Height - y - e.PageSettings.Margins.Bottom;
      }

      // The early return leaves IsNewPage and m_nPrintReportTableRowIndex as they were, so a later
      // call starts this section the same way.
      if (yBottomLimit < mmTo1_100inch(35) + 39.37f)
      {
        // <----  39.37 == 1 inch; 14 line == 35 mm; (input file signature) + title + 14 lines
        //
        // There is not enough space for at least 14 lines to print on the current page. The printing
        // of work space data should be continued on the next page. Initialize the page start position,
        // because the printing will not commence with a new page.

        return true;
      }

      //------------------------------------------------------------------------
      // Print sectioning header

      if (m_nPrintReportTableRowIndex == 0)
      {
        // The heading appears only while no table rows have been printed, so continuation pages of
        // a paginated table start directly with its column captions.
        PrintReportSectionHeader(CDictionary.GetDictionaryEntry("TVValuesReportCaption"), e, ref y);
      }

      //------------------------------------------------------------------------
      // Print report content

      switch (Dataset.DatasetHeader.DatasetFineType)
      {
        // -------------------------- Analyzer dataset

        case teNBM.N1: fNextReportPage = PrintReportDatasetN1(Dataset, e, ref y);      break;

        // -------------------------- Broadband field meter EMF 3/8

        case teNBM.XYZ: fNextReportPage = PrintReportDatasetXYZ(Dataset, e, ref y);      break;
        case teNBM.MON: fNextReportPage = PrintReportDatasetMON(Dataset, e, ref y);      break;
        case teNBM.HST: fNextReportPage = PrintReportDatasetHST(Dataset, e, ref y);      break;
        case teNBM.S1: fNextReportPage = PrintReportDatasetS1(Dataset, e, ref y);        break;
        case teNBM.T1: fNextReportPage = PrintReportDatasetT1(Dataset, e, ref y);        break;
        case teNBM.C1: fNextReportPage = PrintReportDatasetC1(Dataset, e, ref y);        break;

        // --------------------------- Broadband field meter EHP 50
        
        case teNBM.LF3: fNextReportPage = PrintReportDatasetLF3(Dataset, e, ref y);       break;
        case teNBM.LFM: fNextReportPage = PrintReportDatasetLFM(Dataset, e, ref y);       break;
        case teNBM.LFS: fNextReportPage = PrintReportDatasetLFS(Dataset, e, ref y);       break;
        // LFP datasets are printed by the LFST printer.
        case teNBM.LFP: fNextReportPage = PrintReportDatasetLFST(Dataset, e, ref y);      break;
        case teNBM.LFT: fNextReportPage = PrintReportDatasetLFT(Dataset, e, ref y);       break;

        // -------------------------- Broadband field meter EHP 200A
        
        case teNBM.WPV: fNextReportPage = PrintReportDatasetWPV(Dataset, e, ref y);       break;
        // WPH and WPH2 share one printer. The boolean, false for WPH and true for WPH2, is passed
        // on only to the value-string helper.
        case teNBM.WPH:     fNextReportPage = PrintReportDatasetWPH_WPH2(Dataset, e, ref y, false); break;
        case teNBM.WPH2:    fNextReportPage = PrintReportDatasetWPH_WPH2(Dataset, e, ref y, true);  break;

        // -------------------------- Broadband field meter EHP 200C
        
        case teNBM.DC3_FIR: fNextReportPage = PrintReportDatasetDC3(Dataset, e, ref y);       break;
        // Both DC3 variants go to the same printer, which does not separate them.
        case teNBM.DC3_FFT: fNextReportPage = PrintReportDatasetDC3(Dataset, e, ref y);       break;

        // -------------------------- Broadband field meter EHP 200D

        case teNBM.DCT_FIR: fNextReportPage = PrintReportDatasetDCT(Dataset, e, ref y); break;
        // Both DCT variants share one printer as well.
        case teNBM.DCT_FFT: fNextReportPage = PrintReportDatasetDCT(Dataset, e, ref y); break;
      }

      // IsNewPage is cleared only after a table printer has run, so the next call does not treat
      // the page as new. A fine type with no case prints nothing here and returns false.
      IsNewPage = false;
      return fNextReportPage;
    }

    //--------------------------------------------------------------------------------
    // Print all values of the dataset DST_N1 to analyze a frequency spectrum 
    // ----> extended properties dialog, page 2

    bool PrintReportDatasetN1( CDataset Dataset, PrintPageEventArgs e, ref float y )
    {
      // The cast relies on the dispatcher, which calls this printer only for the N1 fine type.
      CDatasetHeaderNOR DatasetHeader = (CDatasetHeaderNOR)(Dataset.DatasetHeader);

      SizeF ColunmCaptionSize;
      Font fntCaption = new Font("Arial", 9, FontStyle.Bold);

      StringFormat p1c_Text = new StringFormat();
      p1c_Text.Alignment = StringAlignment.Far;

      // Two anchors: the label column starts at the left margin, and the value column is
      // right-aligned so it ends 70 mm further right.
      float p1_x0 = e.PageSettings.Margins.Left;
      float p1_x1 = p1_x0 + mmTo1_100inch(70);

      // ------------------------------- Print column captions

      string[] CaptionStr = CValuesHelpers.GetColumnCaptionStringsN1(DatasetHeader);

      // The height of the first caption is measured once and reused as the caption row height and
      // as the step for every value row.
      ColunmCaptionSize = e.Graphics.MeasureString(CaptionStr[0], fntCaption);
      e.Graphics.DrawString(CaptionStr[0], fntCaption, Brushes.Black, p1_x0, y);
      e.Graphics.DrawString(CaptionStr[1], fntCaption, Brushes.Black, p1_x1, y, p1c_Text);
      y += ColunmCaptionSize.Height;

      e.Graphics.DrawLine(Pens.Black, p1_x0, y, p1_x1, y);

      // ------------------------------- Print all file line strings

      byte[][] OverrangeSegments;
      // OverrangeSegments runs parallel to ValueStr. In this table only element [i][0] is read,
      // and it flags the single value column of row i.
      string[][] ValueStr = CValuesHelpers.GetColumnValueStringsN1(DatasetHeader, out OverrangeSegments);

      Brush brText;

      for (int i = 0; i < ValueStr.Length; i++)
      {
        if (OverrangeSegments[i][0] == (byte)teOverrange.Above) brText = Brushes.Red;
        else brText = Brushes.Black;

        // The label is drawn into a rectangle 70 - 25 = 45 mm wide and two caption lines tall, so
        // a long label wraps instead of running into the value column.
        e.Graphics.DrawString(ValueStr[i][0], fntCaption, Brushes.Black, new RectangleF(p1_x0, y, (p1_x1 - p1_x0 - mmTo1_100inch(25)), 2 * ColunmCaptionSize.Height));
        e.Graphics.DrawString(ValueStr[i][1], fntCaption, brText, p1_x1, y, p1c_Text);
        y += ColunmCaptionSize.Height;
      }

      fntCaption.Dispose();
      p1c_Text.Dispose();

      // A 30 mm gap follows the finished table. Every fixed-size printer ends with the same gap.
      y += mmTo1_100inch(30);
      // Always false: the whole table is drawn in this call, and the row index is neither read nor
      // changed.
      return false;
    }

    //--------------------------------------------------------------------------------
    // Print all values of the dataset DST_XYZ
    // ----> extended properties dialog, page 2

    bool PrintReportDatasetXYZ( CDataset Dataset, PrintPageEventArgs e, ref float y )
    {
      // Only reached for the XYZ fine type, so the cast matches the dispatcher.
      CDatasetHeaderXYZ DatasetHeader = (CDatasetHeaderXYZ)(Dataset.DatasetHeader);

      SizeF ColunmCaptionSize;
      Font fntCaption = new Font("Arial", 9, FontStyle.Bold);

      StringFormat p1_Right = new StringFormat();
      p1_Right.Alignment = StringAlignment.Far;

      // ---------------------------- Compute x positions

      float[] p1_x = new float[6];

      // Column 0 holds the row label, left-aligned at the margin. Value column j ends at the
      // margin plus 44 + 29·(j - 1) mm, so the fifth value column ends 160 mm from the margin.
      p1_x[0] = e.PageSettings.Margins.Left;
      p1_x[1] = p1_x[0] + mmTo1_100inch(44);
      p1_x[2] = p1_x[1] + mmTo1_100inch(29);
      p1_x[3] = p1_x[2] + mmTo1_100inch(29);
      p1_x[4] = p1_x[3] + mmTo1_100inch(29);
      p1_x[5] = p1_x[4] + mmTo1_100inch(29);

      // ------------------------------- Print column captions

      string[] CaptionStr = CValuesHelpers.GetColumnCaptionStringsXYZ(DatasetHeader);

      ColunmCaptionSize = e.Graphics.MeasureString(CaptionStr[0], fntCaption);

      // Caption 0 is drawn from its anchor. The other captions use the Far format, so each ends at
      // its anchor and lines up with the right-aligned values below it.
      for (int i = 0; i < p1_x.Length; i++)
      {
        if (i == 0)
        {
          e.Graphics.DrawString(CaptionStr[i], fntCaption, Brushes.Black, p1_x[i], y);
        }
        else
        {
          e.Graphics.DrawString(CaptionStr[i], fntCaption, Brushes.Black, p1_x[i], y, p1_Right);
        }
      }
      y += ColunmCaptionSize.Height;

      // The rule runs from the margin to the last anchor, which is the right edge of the rightmost
      // column.
      e.Graphics.DrawLine(Pens.Black, p1_x[0], y, p1_x[p1_x.Length - 1], y);

      // ------------------------------- Print all text lines

      byte[][] OverrangeSegments;
      string[][] ValueStr = CValuesHelpers.GetColumnValueStringsXYZ(DatasetHeader, out OverrangeSegments);

      Brush brText;

      for (int i = 0; i < ValueStr.Length; i++)
      {
        for (int j = 0; j < p1_x.Length; j++)
        {
          if (j == 0)
          {
            e.Graphics.DrawString(ValueStr[i][j], fntCaption, Brushes.Black, p1_x[j], y);
          }
          else
          {
            // Column 0 has no flag, so value column j reads flag j - 1. This table reads the flag
            // without checking the row's flag count.
            if (OverrangeSegments[i][j - 1] == (byte)teOverrange.Above) brText = Brushes.Red;
            else brText = Brushes.Black;

            e.Graphics.DrawString(ValueStr[i][j], fntCaption, brText, p1_x[j], y, p1_Right);
          }
        }
        y += ColunmCaptionSize.Height;
      }

      fntCaption.Dispose();
      p1_Right.Dispose();

      y += mmTo1_100inch(30);
      return false;
    }

    //--------------------------------------------------------------------------------
    // Print all values of the dataset DST_MON
    // ----> extended properties dialog, page 2

    bool PrintReportDatasetMON( CDataset Dataset, PrintPageEventArgs e, ref float y )
    {
      // MON captions come without a header argument; the header is used only for the values.
      CDatasetHeaderMON DatasetHeader = (CDatasetHeaderMON)(Dataset.DatasetHeader);

      SizeF ColunmCaptionSize;
      Font fntCaption = new Font("Arial", 9, FontStyle.Bold);

      StringFormat p1c_Text = new StringFormat();
      p1c_Text.Alignment = StringAlignment.Far;

      float[] p1_x = new float[5];

      // The label column is 70 mm wide, followed by three right-aligned value columns ending 30 mm
      // apart, the last at 160 mm from the margin.
      p1_x[0] = e.PageSettings.Margins.Left;
      p1_x[1] = p1_x[0] + mmTo1_100inch(70);
      p1_x[2] = p1_x[1] + mmTo1_100inch(30);
      p1_x[3] = p1_x[2] + mmTo1_100inch(30);
      p1_x[4] = p1_x[3] + mmTo1_100inch(30);

      // ------------------------------- Print column captions

      string[] CaptionStr = CValuesHelpers.GetColumnCaptionStringsMON();

      ColunmCaptionSize = e.Graphics.MeasureString(CaptionStr[0], fntCaption);

      for (int i = 0; i < p1_x.Length; i++)
      {
        if (i == 0)
        {
          e.Graphics.DrawString(CaptionStr[i], fntCaption, Brushes.Black, p1_x[i], y);
        }
        else
        {
          e.Graphics.DrawString(CaptionStr[i], fntCaption, Brushes.Black, p1_x[i], y, p1c_Text);
        }
      }
      y += ColunmCaptionSize.Height;

      e.Graphics.DrawLine(Pens.Black, p1_x[0], y, p1_x[p1_x.Length - 1], y);

      // ------------------------------- Print all file line strings

      byte[][] OverrangeSegments;
      string[][] ValueStr = CValuesHelpers.GetColumnValueStringsMON(DatasetHeader, out OverrangeSegments);

      Brush brText;

      for (int i = 0; i < ValueStr.Length; i++)
      {
        for (int j = 0; j < p1_x.Length; j++)
        {
          if (j == 0)
          {
            // The label wraps inside a rectangle 70 - 25 = 45 mm wide and two lines tall, as in
            // the N1 table.
            e.Graphics.DrawString(ValueStr[i][0], fntCaption, Brushes.Black, new RectangleF(p1_x[0], y, ((p1_x[1] - p1_x[0]) - mmTo1_100inch(25)), 2 * ColunmCaptionSize.Height));
          }
          else
          {
            // Flags are shifted by one because the label column has none.
            if (OverrangeSegments[i][j - 1] == (byte)teOverrange.Above) brText = Brushes.Red;
            else brText = Brushes.Black;

            e.Graphics.DrawString(ValueStr[i][j], fntCaption, brText, p1_x[j], y, p1c_Text);
          }
        }
        y += ColunmCaptionSize.Height;
      }

      fntCaption.Dispose();
      p1c_Text.Dispose();

      y += mmTo1_100inch(30);
      return false;
    }

    //--------------------------------------------------------------------------------
    // Print all values of the dataset DST_HST
    // ----> extended properties dialog, page 2

    bool PrintReportDatasetHST( CDataset Dataset, PrintPageEventArgs e, ref float y )
    {
      // GPS columns appear only when the application shows GPS sub-datasets and the header reports
      // GPS. The graph flag switches the result part of the table between one column and three.
      bool fSubGPSDataAvailable = (CApplicationSettings.GPSDataSubDatasetsVisible == true) && (Dataset.DatasetHeader.HasGPS == true);
      bool fSubGraphDataAvailable = (Dataset.DatasetHeader.TempGraphResultsDisplay == teNBM.TRT_SUB_GRAPH);

      // ------------------- Get available printable height

      float yMax;
      // yMax is the full printable height, landscape-aware as in PrintReportPage. The page-break
      // test below subtracts the bottom margin from it.
      if (e.PageSettings.Landscape == true)
      {
        yMax = e.PageSettings.PrintableArea.Width;
      }
      else
      {
        yMax = e.PageSettings.PrintableArea.Height;
      }

      CDatasetHeaderHST DatasetHeader = (CDatasetHeaderHST)(Dataset.DatasetHeader);

      SizeF ColunmCaptionSize;
      Font fntCaption = new Font("Arial", 9, FontStyle.Bold);

      StringFormat p1c_Text = new StringFormat();
      p1c_Text.Alignment = StringAlignment.Far;

      // ---------------------------- Compute x positions

      int nColumn = 3; // <--- SubDatasetID, Time, et_value or cwe or .. depending on result type 

      // Column count example: without the sub-graph result but with GPS and a valid altitude, 3 +
      // 3 + 2 + 1 = 9 anchors; with the sub-graph result and no GPS, 3 + 1 = 4.
      if (fSubGraphDataAvailable == true)
      {
        nColumn++;
      }
      else
      {
        nColumn += 3;  // <--- (v||e||h)_values or (v||e||h)_ttrms or (v||e||h)_cwe or .. depending on result type
      }

      if (fSubGPSDataAvailable)
      {
        nColumn += 2;  // <--- Latitude, Longitude

        if (DatasetHeader.HasValidGPSAltitude == true)
        {
          nColumn++;// <--- Altitude
        }
      }

      // nColumn is reset and reused as the write index. Each anchor is the previous one plus a
      // fixed width, so the array is filled strictly left to right.
      float[] p1_x = new float[nColumn];
      nColumn = 0;

      p1_x[nColumn] = e.PageSettings.Margins.Left;

      nColumn++;
      // Column 1 starts 12 mm after the identifier and is left-aligned. Column 2 is centred on its
      // anchor 42 mm further on.
      p1_x[nColumn] = p1_x[nColumn - 1] + mmTo1_100inch(12);

      nColumn++;
      p1_x[nColumn] = p1_x[nColumn - 1] + mmTo1_100inch(42);

      nColumn++;

      // With the sub-graph result, one right-aligned column ends 40 mm after the centred column.
      // Otherwise three columns end at +34, +31 and +31 mm.
      if (fSubGraphDataAvailable == true)
      {
        p1_x[nColumn] = p1_x[nColumn - 1] + mmTo1_100inch(40);
        nColumn++;
      }
      else
      {
        p1_x[nColumn] = p1_x[nColumn - 1] + mmTo1_100inch(34);
        nColumn++;

        p1_x[nColumn] = p1_x[nColumn - 1] + mmTo1_100inch(31);
        nColumn++;

        p1_x[nColumn] = p1_x[nColumn - 1] + mmTo1_100inch(31);
        nColumn++;
      }

      if (fSubGPSDataAvailable)
      {
        p1_x[nColumn] = p1_x[nColumn - 1] + mmTo1_100inch(25);
        nColumn++;

        p1_x[nColumn] = p1_x[nColumn - 1] + mmTo1_100inch(25);
        nColumn++;

        if (DatasetHeader.HasValidGPSAltitude == true)
        {
          // The altitude anchor is the last slot, so the index is not advanced after it.
          p1_x[nColumn] = p1_x[nColumn - 1] + mmTo1_100inch(25);
        }
      }

      // ------------------------------- Print caption for table (only on the first page of printout)

      string[] ColCaptionStr = CValuesHelpers.GetColumnCaptionStringsHST(DatasetHeader, fSubGPSDataAvailable);

      // Zoom note and table title are drawn only on the first page of the table. The title
      // includes the sub-dataset count and is followed by a 1.5 mm gap.
      if (m_nPrintReportTableRowIndex == 0)
      {
        if (DatasetHeader.TempZoomed)
        {
          string ZoomedText = CDictionary.GetDictionaryEntry("labelDSZoomed");
          // -----------------------

          ColunmCaptionSize = e.Graphics.MeasureString(ZoomedText, fntCaption);
          e.Graphics.DrawString(ZoomedText, fntCaption, Brushes.Red, e.PageSettings.Margins.Left, y);
          y += ColunmCaptionSize.Height;
        }

        string TableTitle = CValuesHelpers.GetTableCaptionHST(DatasetHeader, Dataset.SubDatasets.Count);

        ColunmCaptionSize = e.Graphics.MeasureString(TableTitle, fntCaption);
        e.Graphics.DrawString(TableTitle, fntCaption, Brushes.Gray, e.PageSettings.Margins.Left, y);
        y += ColunmCaptionSize.Height + mmTo1_100inch(1.5f);
      }

      // Measured again from the first column caption because the title measurement above overwrote
      // the variable. This height is the row step for the rest of the table.
      ColunmCaptionSize = e.Graphics.MeasureString(ColCaptionStr[0], fntCaption);

      // The column captions are drawn on every page, so continuation pages repeat the header above
      // the remaining rows.
      for (int j = 0; j < p1_x.Length; j++)
      {
        if ((j == 0) || (j == 1))
        {
          e.Graphics.DrawString(ColCaptionStr[j], fntCaption, Brushes.Black, p1_x[j], y);
        }
        else if (j == 2)
        {
          // The StringFormat is shared by all columns, so column 2 switches it to centred and sets
          // it back to Far at once. Without that restore, every later column would be centred too.
          p1c_Text.Alignment = StringAlignment.Center;
          e.Graphics.DrawString(ColCaptionStr[j], fntCaption, Brushes.Black, p1_x[j], y, p1c_Text);
          p1c_Text.Alignment = StringAlignment.Far;
        }
        else
        {
          e.Graphics.DrawString(ColCaptionStr[j], fntCaption, Brushes.Black, p1_x[j], y, p1c_Text);
        }
      }
      y += ColunmCaptionSize.Height;

      e.Graphics.DrawLine(Pens.Black, p1_x[0], y, p1_x[p1_x.Length - 1], y);

      // ------------------------------- Print value table rows

      byte[][] OverrangeSegments;
      // All rows are formatted on every call; the loop below begins at the stored row index and
      // skips the rows already printed.
      string[][] ValueStr = CValuesHelpers.GetColumnValueStringsHST(DatasetHeader, 
                                                                    Dataset.SubDatasets, 
                                                                    out OverrangeSegments, 
                                                                    fSubGPSDataAvailable);

      bool IsFullyPrinted = true;

      Brush brText;

      int i;
      // Example: 100 rows, with the page filling after row 40. The loop stops there, the index
      // becomes 41 and true is returned. The next call skips the titles, repeats the column
      // captions and resumes at row 41.
      for (i = m_nPrintReportTableRowIndex; i < ValueStr.Length; i++)
      {
        string[] RowValues = ValueStr[i];

        for (int j = 0; j < p1_x.Length; j++)
        {
          if ((j == 0) || (j == 1))
          {
            e.Graphics.DrawString(RowValues[j], fntCaption, Brushes.Black, p1_x[j], y);
          }
          else if (j == 2)
          {
            p1c_Text.Alignment = StringAlignment.Center;
            e.Graphics.DrawString(RowValues[j], fntCaption, Brushes.Black, p1_x[j], y, p1c_Text);
            p1c_Text.Alignment = StringAlignment.Far;
          }
          else
          {
            // Flags start at column 3, so column j reads flag j - 3. A column beyond the row's
            // flag count stays black instead of raising an index error.
            if (((j - 3) < OverrangeSegments[i].Length) &&
                 (OverrangeSegments[i][j - 3] == (byte)teOverrange.Above)) brText = Brushes.Red;
            else brText = Brushes.Black;

            e.Graphics.DrawString(RowValues[j], fntCaption, brText, p1_x[j], y, p1c_Text);
          }
        }
        y += ColunmCaptionSize.Height;

        // The test runs after the row is drawn, so the row that crosses the limit is already
        // printed. That is why the next page resumes one row later.
        if (i < ValueStr.Length - 1) // <--- do not check on last row
        {
          // ------------------------- Continue on next page

          if (y > yMax - e.PageSettings.Margins.Bottom)
          {
            IsFullyPrinted = false;
            break;
          }
        }
      }

      fntCaption.Dispose();
      p1c_Text.Dispose();

      // When the table finishes, the index goes back to zero so the next dataset starts with
      // titles. The usual 30 mm gap is added and false is returned.
      if (IsFullyPrinted == true)
      {
        m_nPrintReportTableRowIndex = 0;
        y += mmTo1_100inch(30);
        return false;
      }
      else
      {
        // The break happens only before the last row, so i + 1 is always below ValueStr.Length
        // here and this branch returns true.
        m_nPrintReportTableRowIndex = i + 1;
        return (m_nPrintReportTableRowIndex < ValueStr.Length);
      }
    }

    //--------------------------------------------------------------------------------
    // Print all values of the dataset DST_S1
    // ----> extended properties dialog, page 2

    bool PrintReportDatasetS1( CDataset Dataset, PrintPageEventArgs e, ref float y )
    {
      // For SPA datasets, GPS columns also require more than one sub-dataset. A single-row result
      // never gets them.
      bool fSubGPSDataAvailable = (CApplicationSettings.GPSDataSubDatasetsVisible == true) && (Dataset.DatasetHeader.HasGPS == true) && (Dataset.SubDatasets.Count > 1);

      // ------------------- Get available printable height

      float yMax;
      if (e.PageSettings.Landscape == true)
      {
        yMax = e.PageSettings.PrintableArea.Width;
      }
      else
      {
        yMax = e.PageSettings.PrintableArea.Height;
      }

      CDatasetHeaderSPA DatasetHeader = (CDatasetHeaderSPA)(Dataset.DatasetHeader);

      SizeF ColunmCaptionSize;
      Font fntCaption = new Font("Arial", 9, FontStyle.Bold);

      StringFormat p1c_Text = new StringFormat();
      p1c_Text.Alignment = StringAlignment.Far;

      // ---------------------------- Compute x positions

      float[] p1_x;

      // Six anchors with GPS and a valid altitude, five with GPS only, and three without GPS.
      if (fSubGPSDataAvailable == true)
      {
        if (DatasetHeader.HasValidGPSAltitude == true)
        {
          p1_x = new float[6];
        }
        else
        {
          p1_x = new float[5];
        }
      }
      else
      {
        p1_x = new float[3];
      }

      p1_x[0] = e.PageSettings.Margins.Left;
      p1_x[1] = p1_x[0] + mmTo1_100inch(12);
      // Column 2 is right-aligned and ends 66 mm after the left-aligned column 1. The GPS columns
      // then end 25 mm apart.
      p1_x[2] = p1_x[1] + mmTo1_100inch(66);

      if (fSubGPSDataAvailable)
      {
        p1_x[3] = p1_x[2] + mmTo1_100inch(25);
        p1_x[4] = p1_x[3] + mmTo1_100inch(25);

        if (DatasetHeader.HasValidGPSAltitude == true)
        {
          p1_x[5] = p1_x[4] + mmTo1_100inch(25);
        }
      }

      // ------------------------------- Print caption for table (only on the first page of printout)

      string[] ColCaptionStr = CValuesHelpers.GetColumnCaptionStringsS1(DatasetHeader, fSubGPSDataAvailable);
      byte[][] OverrangeSegments;
      // Values are fetched before the titles because the choice of title depends on how many rows
      // there are.
      string[][] ValueStr = CValuesHelpers.GetColumnValueStringsS1(DatasetHeader, 
                                                        Dataset.SubDatasets, 
                                                        out OverrangeSegments, 
                                                        fSubGPSDataAvailable);

      Brush brText;

      // This single measurement is used for the title height, the caption row and every value row.
      ColunmCaptionSize = e.Graphics.MeasureString(ColCaptionStr[0], fntCaption);
      if (m_nPrintReportTableRowIndex == 0)
      {
        // ------------------------------- Print table title (only on the first page of printout)

        string TableTitle;

        // One row selects the caption variant for a point analysis. More rows select the variant
        // for lines, bars or blocks.
        if (ValueStr.Length == 1)
        {
          // ----------------------------- FFT analysis (points)

          TableTitle = CValuesHelpers.GetTableCaptionS1_1(false);
        }
        else
        {
          // ----------------------------- FFT analysis (lines, bars, block, ...)

          TableTitle = CValuesHelpers.GetTableCaptionS1_1(true);
        }

        e.Graphics.DrawString(TableTitle, fntCaption, Brushes.Gray, e.PageSettings.Margins.Left, y);
        y += ColunmCaptionSize.Height + mmTo1_100inch(1.5f);

        // The first-page block prints only the first three captions and row 0 as a small table of
        // its own. Its rule ends at the third anchor, even when GPS columns exist.
        for (int j = 0; j < 3; j++)
        {
          if ((j == 0) || (j == 1))
          {
            e.Graphics.DrawString(ColCaptionStr[j], fntCaption, Brushes.Black, p1_x[j], y);
          }
          else
          {
            e.Graphics.DrawString(ColCaptionStr[j], fntCaption, Brushes.Black, p1_x[j], y, p1c_Text);
          }
        }
        y += ColunmCaptionSize.Height;

        e.Graphics.DrawLine(Pens.Black, p1_x[0], y, p1_x[2], y);

        //.................................

        for (int j = 0; j < 3; j++)
        {
          if ((j == 0) || (j == 1))
          {
            e.Graphics.DrawString(ValueStr[0][j], fntCaption, Brushes.Black, p1_x[j], y);
          }
          else
          {
            // In this table, flags start at column 2, so row 0's value column reads flag 0 after
            // the length guard.
            if (((j - 2) < OverrangeSegments[0].Length) &&
                 (OverrangeSegments[0][j - 2] == (byte)teOverrange.Above)) brText = Brushes.Red;
            else brText = Brushes.Black;

            e.Graphics.DrawString(ValueStr[0][j], fntCaption, brText, p1_x[j], y, p1c_Text);
          }
        }
        // Row 0 counts as printed. Setting the index to 1 makes the main loop start at the second
        // row, and later pages skip this whole first-page block.
        m_nPrintReportTableRowIndex = 1;

        //.................................

        if (ValueStr.Length > 1)
        {
          // With more rows, the main table starts three caption lines lower under its own gray
          // title.
          y += 3 * ColunmCaptionSize.Height;

          TableTitle = CValuesHelpers.GetTableCaptionS1_2();

          e.Graphics.DrawString(TableTitle, fntCaption, Brushes.Gray, e.PageSettings.Margins.Left, y);
          y += ColunmCaptionSize.Height + mmTo1_100inch(1.5f);
        }
      }

      // ------------------------------- Print caption after title (only if more than one line are printed)

      if (ValueStr.Length > 1)
      {
        // Full caption row and rule, including any GPS columns, on every page when there is more
        // than one row. A single-row result has no caption row here.
        for (int j = 0; j < p1_x.Length; j++)
        {
          if ((j == 0) || (j == 1))
          {
            e.Graphics.DrawString(ColCaptionStr[j], fntCaption, Brushes.Black, p1_x[j], y);
          }
          else
          {
            e.Graphics.DrawString(ColCaptionStr[j], fntCaption, Brushes.Black, p1_x[j], y, p1c_Text);
          }
        }
        y += ColunmCaptionSize.Height;

        e.Graphics.DrawLine(Pens.Black, p1_x[0], y, p1_x[p1_x.Length - 1], y);
      }

      // ------------------------------- Print value table rows

      bool IsFullyPrinted = true;

      int i;
      // With one row, the index is already 1, so the loop does not run. The table counts as fully
      // printed, and the index is reset to zero below.
      for (i = m_nPrintReportTableRowIndex; i < ValueStr.Length; i++)
      {
        string[] RowValues = ValueStr[i];

        for (int j = 0; j < p1_x.Length; j++)
        {
          if ((j == 0) || (j == 1))
          {
            e.Graphics.DrawString(RowValues[j], fntCaption, Brushes.Black, p1_x[j], y);
          }
          else
          {
            // Column j reads flag j - 2. Columns without a flag entry, such as trailing ones, are
            // drawn black.
            if (((j - 2) < OverrangeSegments[i].Length) &&
                 (OverrangeSegments[i][j - 2] == (byte)teOverrange.Above)) brText = Brushes.Red;
            else brText = Brushes.Black;

            e.Graphics.DrawString(RowValues[j], fntCaption, brText, p1_x[j], y, p1c_Text);
          }
        }
        y += ColunmCaptionSize.Height;

        if (i < ValueStr.Length - 1) // <--- do not check on last row
        {
          // ------------------------- Continue on next page

          if (y > yMax - e.PageSettings.Margins.Bottom)
          {
            IsFullyPrinted = false;
            break;
          }
        }
      }

      fntCaption.Dispose();
      p1c_Text.Dispose();

      if (IsFullyPrinted == true)
      {
        m_nPrintReportTableRowIndex = 0;
        y += mmTo1_100inch(30);
        return false; // <--- all data were printed
      }
      else
      {
        m_nPrintReportTableRowIndex = i + 1;
        return (m_nPrintReportTableRowIndex < ValueStr.Length); // <--- further rows remain to be printed
      }
    }

    //--------------------------------------------------------------------------------
    // Print all values of the dataset DST_T1
    // ----> extended properties dialog, page 2

    bool PrintReportDatasetT1( CDataset Dataset, PrintPageEventArgs e, ref float y )
    {
      // Same GPS and sub-graph conditions as the HST printer. The T1 table uses the same column
      // scheme, with TIM-specific captions, title and values.
      bool fSubGPSDataAvailable = (CApplicationSettings.GPSDataSubDatasetsVisible == true) && (Dataset.DatasetHeader.HasGPS == true);
      bool fSubGraphDataAvailable = (Dataset.DatasetHeader.TempGraphResultsDisplay == teNBM.TRT_SUB_GRAPH);

      // ------------------- Get available printable height

      float yMax;
      if (e.PageSettings.Landscape == true)
      {
        yMax = e.PageSettings.PrintableArea.Width;
      }
      else
      {
        yMax = e.PageSettings.PrintableArea.Height;
      }

      CDatasetHeaderTIM DatasetHeader = (CDatasetHeaderTIM)(Dataset.DatasetHeader);

      SizeF ColunmCaptionSize;
      Font fntCaption = new Font("Arial", 9, FontStyle.Bold);

      StringFormat p1c_Text = new StringFormat();
      p1c_Text.Alignment = StringAlignment.Far;

      // ---------------------------- Compute x positions

      int nColumn = 3; // <--- SubDatasetID, Time, et_value or cwe or .. depending on result type 

      // Column count: three fixed columns, plus one or three result columns, plus two or three GPS
      // columns. Example: sub-graph result with GPS and no altitude, 3 + 1 + 2 = 6.
      if (fSubGraphDataAvailable == true)
      {
        nColumn++;
      }
      else
      {
        nColumn += 3;  // <--- (v||e||h)_values or (v||e||h)_ttrms or (v||e||h)_cwe or .. depending on result type
      }

      if (fSubGPSDataAvailable)
      {
        nColumn += 2;  // <--- Latitude, Longitude

        if (DatasetHeader.HasValidGPSAltitude == true)
        {
          nColumn++;// <--- Altitude
        }
      }

      float[] p1_x = new float[nColumn];
      nColumn = 0;

      p1_x[nColumn] = e.PageSettings.Margins.Left;

      nColumn++;
      p1_x[nColumn] = p1_x[nColumn - 1] + mmTo1_100inch(12);

      nColumn++;
      // Column 1 is left-aligned from its anchor, 12 mm in. Column 2 is centred 42 mm after it.
      p1_x[nColumn] = p1_x[nColumn - 1] + mmTo1_100inch(42);

      nColumn++;

      if (fSubGraphDataAvailable == true)
      {
        // Sub-graph result: one column ending 40 mm after the centred column. Otherwise the three
        // result columns end at +34, +31 and +31 mm.
        p1_x[nColumn] = p1_x[nColumn - 1] + mmTo1_100inch(40);
        nColumn++;
      }
      else
      {
        p1_x[nColumn] = p1_x[nColumn - 1] + mmTo1_100inch(34);
        nColumn++;

        p1_x[nColumn] = p1_x[nColumn - 1] + mmTo1_100inch(31);
        nColumn++;

        p1_x[nColumn] = p1_x[nColumn - 1] + mmTo1_100inch(31);
        nColumn++;
      }

      if (fSubGPSDataAvailable)
      {
        p1_x[nColumn] = p1_x[nColumn - 1] + mmTo1_100inch(25);
        nColumn++;

        p1_x[nColumn] = p1_x[nColumn - 1] + mmTo1_100inch(25);
        nColumn++;

        if (DatasetHeader.HasValidGPSAltitude == true)
        {
          p1_x[nColumn] = p1_x[nColumn - 1] + mmTo1_100inch(25);
        }
      }

      // ------------------------------- Print caption for table (only on the first page of printout)

      string[] ColCaptionStr;
      ColCaptionStr = CValuesHelpers.GetColumnCaptionStringsT1(DatasetHeader, fSubGPSDataAvailable);

      // Only the first page of the table gets the optional red zoom note and the gray title with
      // the sub-dataset count.
      if (m_nPrintReportTableRowIndex == 0)
      {
        if (DatasetHeader.TempZoomed)
        {
          string ZoomedText = CDictionary.GetDictionaryEntry("labelDSZoomed");
          ColunmCaptionSize = e.Graphics.MeasureString(ZoomedText, fntCaption);
          e.Graphics.DrawString(ZoomedText, fntCaption, Brushes.Red, e.PageSettings.Margins.Left, y);

          y += ColunmCaptionSize.Height;
        }

        string TableTitle = CValuesHelpers.GetTableCaptionTIM(DatasetHeader, Dataset.SubDatasets.Count);

        ColunmCaptionSize = e.Graphics.MeasureString(TableTitle, fntCaption);
        e.Graphics.DrawString(TableTitle, fntCaption, Brushes.Gray, e.PageSettings.Margins.Left, y);
        y += ColunmCaptionSize.Height + mmTo1_100inch(1.5f);
      }

      // Re-measured from the first column caption, since the title measurement replaced the value.
      // It sets the step for the caption row and for every value row.
      ColunmCaptionSize = e.Graphics.MeasureString(ColCaptionStr[0], fntCaption);
      for (int j = 0; j < p1_x.Length; j++)
      {
        if ((j == 0) || (j == 1))
        {
          e.Graphics.DrawString(ColCaptionStr[j], fntCaption, Brushes.Black, p1_x[j], y);
        }
        else if (j == 2)
        {
          // Same centring of column 2 as in the caption row above. The shared format must go back
          // to Far before the columns that follow.
          p1c_Text.Alignment = StringAlignment.Center;
          e.Graphics.DrawString(ColCaptionStr[j], fntCaption, Brushes.Black, p1_x[j], y, p1c_Text);
          p1c_Text.Alignment = StringAlignment.Far;
        }
        else
        {
          e.Graphics.DrawString(ColCaptionStr[j], fntCaption, Brushes.Black, p1_x[j], y, p1c_Text);
        }
      }
      y += ColunmCaptionSize.Height;

      e.Graphics.DrawLine(Pens.Black, p1_x[0], y, p1_x[p1_x.Length - 1], y);

      // ------------------------------- Print all file line strings

      byte[][] OverrangeSegments;
      // Rows are formatted afresh on each call, and the stored index decides where drawing
      // resumes.
      string[][] ValueStr = CValuesHelpers.GetColumnValueStringsT1( DatasetHeader, 
                                                                    Dataset.SubDatasets, 
                                                                    out OverrangeSegments, 
                                                                    fSubGPSDataAvailable );

      bool IsFullyPrinted = true;

      Brush brText;

      int i;
      for (i = m_nPrintReportTableRowIndex; i < ValueStr.Length; i++)
      {
        string[] RowValues = ValueStr[i];

        for (int j = 0; j < p1_x.Length; j++)
        {
          if ((j == 0) || (j == 1))
          {
            e.Graphics.DrawString(RowValues[j], fntCaption, Brushes.Black, p1_x[j], y);
          }
          else if (j == 2)
          {
            p1c_Text.Alignment = StringAlignment.Center;
            e.Graphics.DrawString(RowValues[j], fntCaption, Brushes.Black, p1_x[j], y, p1c_Text);
            p1c_Text.Alignment = StringAlignment.Far;
          }
          else
          {
            // Result columns start at 3, so column j uses flag j - 3. The length check keeps
            // columns without flags black.
            if (((j - 3) < OverrangeSegments[i].Length) &&
                 (OverrangeSegments[i][j - 3] == (byte)teOverrange.Above)) brText = Brushes.Red;
            else brText = Brushes.Black;

            e.Graphics.DrawString(RowValues[j], fntCaption, brText, p1_x[j], y, p1c_Text);
          }
        }
        y += ColunmCaptionSize.Height;

        // The limit is tested only after a row is drawn and never after the last row. A finished
        // table therefore never asks for an empty extra page.
        if (i < ValueStr.Length - 1) // <--- do not check on last row
        {
          // ------------------------- Continue on next page

          if (y > yMax - e.PageSettings.Margins.Bottom)
          {
            IsFullyPrinted = false;
            break;
          }
        }
      }

      fntCaption.Dispose();
      p1c_Text.Dispose();

      if (IsFullyPrinted == true)
      {
        m_nPrintReportTableRowIndex = 0;
        y += mmTo1_100inch(30);
        return false;
      }
      else
      {
        // Resume at the row after the last one drawn. This branch always returns true, because the
        // break cannot happen on the last row.
        m_nPrintReportTableRowIndex = i + 1;
        return (m_nPrintReportTableRowIndex < ValueStr.Length);
      }
    }

    //--------------------------------------------------------------------------------
    // Print all values of the dataset DST_C1
    // ----> extended properties dialog, page 2

    bool PrintReportDatasetC1( CDataset Dataset, PrintPageEventArgs e, ref float y )
    {
      // C1 tables get GPS columns from the same setting-and-header test as HST and T1, without a
      // sub-dataset count condition.
      bool fSubGPSDataAvailable = (CApplicationSettings.GPSDataSubDatasetsVisible == true) && (Dataset.DatasetHeader.HasGPS == true);

      // ------------------- Get available printable height

      float yMax;
      if (e.PageSettings.Landscape == true)
      {
        yMax = e.PageSettings.PrintableArea.Width;
      }
      else
      {
        yMax = e.PageSettings.PrintableArea.Height;
      }

      bool fRangesExist;
      CDatasetHeaderCON DatasetHeader = (CDatasetHeaderCON)(Dataset.DatasetHeader);

      // A segment-range column is added only when the header's store range is
      // SEl_ZC_SEGMENTED_STORE_RANGE.
      fRangesExist = DatasetHeader.StoreRange == teNBM.SEl_ZC_SEGMENTED_STORE_RANGE;

      SizeF ColunmCaptionSize;
      Font fntCaption = new Font("Arial", 9, FontStyle.Bold);

      StringFormat p1c_Text = new StringFormat();
      p1c_Text.Alignment = StringAlignment.Far;

      // ---------------------------- Compute x positions

      int nColumn = 3;

      // Example: ranges plus GPS with altitude gives 3 + 1 + 2 + 1 = 7 anchors. Neither gives 3.
      if (fRangesExist == true)
      {
        nColumn++;
      }

      if (fSubGPSDataAvailable)
      {
        nColumn += 2;  // <--- Latitude, Longitude

        if (DatasetHeader.HasValidGPSAltitude == true)
        {
          nColumn++;// <--- Altitude
        }
      }

      float[] p1_x = new float[nColumn];
      nColumn = 0;

      p1_x[nColumn] = e.PageSettings.Margins.Left;

      nColumn++;
      p1_x[nColumn] = p1_x[nColumn - 1] + mmTo1_100inch(12);

      nColumn++;
      // Column 2 is right-aligned and ends 66 mm after column 1.
      p1_x[nColumn] = p1_x[nColumn - 1] + mmTo1_100inch(66);

      nColumn++;

      // The range column is centred on an anchor only 10 mm after column 2.
      if (fRangesExist == true)
      {
        p1_x[nColumn] = p1_x[nColumn - 1] + mmTo1_100inch(10);
        nColumn++;
      }

      if (fSubGPSDataAvailable)
      {
        // The first GPS column ends 34 mm after the preceding anchor, which is the range anchor or
        // column 2. The second GPS column and altitude follow at 25 mm steps.
        p1_x[nColumn] = p1_x[nColumn - 1] + mmTo1_100inch(34);
        nColumn++;

        p1_x[nColumn] = p1_x[nColumn - 1] + mmTo1_100inch(25);
        nColumn++;

        if (DatasetHeader.HasValidGPSAltitude == true)
        {
          p1_x[nColumn] = p1_x[nColumn - 1] + mmTo1_100inch(25);
        }
      }

      // ------------------------------- Print caption for table (only on the first page of printout)

      string[] ColCaptionStr = CValuesHelpers.GetColumnCaptionStringsC1(DatasetHeader, fRangesExist, fSubGPSDataAvailable);

      // Measured once from the first caption. Unlike the other sub-dataset printers, the zoom note
      // uses this height as well.
      ColunmCaptionSize = e.Graphics.MeasureString(ColCaptionStr[0], fntCaption);
      if (m_nPrintReportTableRowIndex == 0)
      {
        if (DatasetHeader.TempZoomed)
        {
          string ZoomedText = CDictionary.GetDictionaryEntry("labelDSZoomed");

          e.Graphics.DrawString(ZoomedText, fntCaption, Brushes.Red, e.PageSettings.Margins.Left, y);
          y += ColunmCaptionSize.Height;
        }

        string TableTitle = CValuesHelpers.GetTableCaptionC1(DatasetHeader);

        // The title gets its own size variable, so ColunmCaptionSize keeps the caption height used
        // for the rows.
        SizeF TitleSize = e.Graphics.MeasureString(TableTitle, fntCaption);
        e.Graphics.DrawString(TableTitle, fntCaption, Brushes.Gray, e.PageSettings.Margins.Left, y);

        if (fRangesExist == true)
        {
          // The range title is drawn on the same line as the table title, starting at the range
          // column's anchor.
          string RangeTitle = CValuesHelpers.GetTableCaptionC1a();

          e.Graphics.DrawString(RangeTitle, fntCaption, Brushes.Gray, p1_x[3], y);
        }
        y += TitleSize.Height + mmTo1_100inch(1.5f);
      }

      for (int j = 0; j < p1_x.Length; j++)
      {
        if ((j == 0) || (j == 1))
        {
          e.Graphics.DrawString(ColCaptionStr[j], fntCaption, Brushes.Black, p1_x[j], y);
        }
        else if (((fRangesExist == true) && (j == 3)))
        {
          // The range caption is centred on its anchor, and the shared format goes back to Far for
          // the columns after it.
          p1c_Text.Alignment = StringAlignment.Center;
          e.Graphics.DrawString(ColCaptionStr[j], fntCaption, Brushes.Black, p1_x[j], y, p1c_Text);
          p1c_Text.Alignment = StringAlignment.Far;
        }
        else
        {
          e.Graphics.DrawString(ColCaptionStr[j], fntCaption, Brushes.Black, p1_x[j], y, p1c_Text);
        }
      }
      y += ColunmCaptionSize.Height;

      e.Graphics.DrawLine(Pens.Black, p1_x[0], y, p1_x[p1_x.Length - 1], y);

      // ------------------------------- Print all file line strings

      byte[][] OverrangeSegements;
      // The range flag goes to the helper as well, so the row strings carry the range column in
      // the same position as the captions.
      string[][] ValueStr = CValuesHelpers.GetColumnValueStringsC1(DatasetHeader, 
                                                        Dataset.SubDatasets, 
                                                        fRangesExist, 
                                                        out OverrangeSegements, 
                                                        fSubGPSDataAvailable);

      bool IsFullyPrinted = true;

      Brush brText;

      int i;
      for (i = m_nPrintReportTableRowIndex; i < ValueStr.Length; i++)
      {
        string[] RowValues = ValueStr[i];

        for (int j = 0; j < p1_x.Length; j++)
        {
          if ((j == 0) || (j == 1))
          {
            e.Graphics.DrawString(RowValues[j], fntCaption, Brushes.Black, p1_x[j], y);
          }
          else if ((fRangesExist == true) && (j == 3))
          {
            p1c_Text.Alignment = StringAlignment.Center;
            // Range cells are centred and always black; they do not read a flag.
            e.Graphics.DrawString(RowValues[j], fntCaption, Brushes.Black, p1_x[j], y, p1c_Text);
            p1c_Text.Alignment = StringAlignment.Far;
          }
          else
          {
            // Flags are indexed from column 2. With ranges, column 3 is handled above, so column 2
            // reads flag 0, column 4 reads flag 2, and flag 1 is never read.
            if (((j - 2) < OverrangeSegements[i].Length) &&
                 (OverrangeSegements[i][j - 2] == (byte)teOverrange.Above)) brText = Brushes.Red;
            else brText = Brushes.Black;

            e.Graphics.DrawString(RowValues[j], fntCaption, brText, p1_x[j], y, p1c_Text);
          }
        }
        y += ColunmCaptionSize.Height;

        if (i < ValueStr.Length - 1) // <--- do not check on last row
        {
          // ------------------------- Continue on next page

          if (y > yMax - e.PageSettings.Margins.Bottom)
          {
            // Same page-break rule as the other sub-dataset tables: the break comes only before
            // the last row, after the row that crossed the limit has been drawn.
            IsFullyPrinted = false;
            break;
          }
        }
      }

      fntCaption.Dispose();
      p1c_Text.Dispose();

      if (IsFullyPrinted == true)
      {
        m_nPrintReportTableRowIndex = 0;
        y += mmTo1_100inch(30);
        return false;
      }
      else
      {
        // The next page starts at the row after the last one drawn. Titles are skipped, and the
        // column captions are repeated.
        m_nPrintReportTableRowIndex = i + 1;
        return (m_nPrintReportTableRowIndex < ValueStr.Length);
      }
    }

    //--------------------------------------------------------------------------------
    // Print all values of the dataset DST_LF3 
    // ----> extended properties dialog, page 2

    bool PrintReportDatasetLF3( CDataset Dataset, PrintPageEventArgs e, ref float y )
    {
      // LF3 tables are fixed-size and print completely in one call. PrintReportPage always puts
      // them on a landscape page.
      CDatasetHeaderLF3 DatasetHeader = (CDatasetHeaderLF3)(Dataset.DatasetHeader);

      SizeF ColunmCaptionSize;
      Font fntCaption = new Font("Arial", 9, FontStyle.Bold);

      StringFormat p1c_Text = new StringFormat();
      p1c_Text.Alignment = StringAlignment.Far;

      // Seven anchors: a 39 mm label column, then six right-aligned value columns ending 27 mm
      // apart, the last 39 + 27·6 = 201 mm from the margin.
      float[] p1_x = new float[7];

      p1_x[0] = e.PageSettings.Margins.Left;
      p1_x[1] = p1_x[0] + mmTo1_100inch(39);
      p1_x[2] = p1_x[1] + mmTo1_100inch(27);
      p1_x[3] = p1_x[2] + mmTo1_100inch(27);
      p1_x[4] = p1_x[3] + mmTo1_100inch(27);
      p1_x[5] = p1_x[4] + mmTo1_100inch(27);
      p1_x[6] = p1_x[5] + mmTo1_100inch(27);

      // ------------------------------- Print column captions

      string[] CaptionStr = CValuesHelpers.GetColumnCaptionStringsLF3(DatasetHeader);

      ColunmCaptionSize = e.Graphics.MeasureString(CaptionStr[0], fntCaption);

      for (int i = 0; i < p1_x.Length; i++)
      {
        if (i == 0)
        {
          e.Graphics.DrawString(CaptionStr[i], fntCaption, Brushes.Black, p1_x[i], y);
        }
        else
        {
          e.Graphics.DrawString(CaptionStr[i], fntCaption, Brushes.Black, p1_x[i], y, p1c_Text);
        }
      }
      // The caption row and every value row advance by the height of the first caption.
      y += ColunmCaptionSize.Height;

      e.Graphics.DrawLine(Pens.Black, p1_x[0], y, p1_x[p1_x.Length - 1], y);

      // ------------------------------- Print all file line strings

      byte[][] OverrangeSegments;
      string[][] ValueStr = CValuesHelpers.GetColumnValueStringsLF3(DatasetHeader, out OverrangeSegments);

      Brush brText;

      for (int i = 0; i < ValueStr.Length; i++)
      {
        for (int j = 0; j < p1_x.Length; j++)
        {
          if (j == 0)
          {
            e.Graphics.DrawString(ValueStr[i][j], fntCaption, Brushes.Black, p1_x[j], y);
          }
          else
          {
            // Value column j reads flag j - 1. A row with fewer flags than value columns leaves
            // the extra cells black.
            if (((j - 1) < OverrangeSegments[i].Length) && (OverrangeSegments[i][j - 1] == (byte)teOverrange.Above)) brText = Brushes.Red;
            else brText = Brushes.Black;

            e.Graphics.DrawString(ValueStr[i][j], fntCaption, brText, p1_x[j], y, p1c_Text);
          }
        }
        y += ColunmCaptionSize.Height;
      }

      fntCaption.Dispose();
      p1c_Text.Dispose();

      y += mmTo1_100inch(30);
      return false;
    }

    //--------------------------------------------------------------------------------
    // Print all values of the dataset DST_LFM
    // ----> extended properties dialog, page 2

    bool PrintReportDatasetLFM( CDataset Dataset, PrintPageEventArgs e, ref float y )
    {
      // LFM uses the same seven-column layout and flag handling as LF3, with LFM captions and
      // values. It is also printed landscape.
      CDatasetHeaderLFM DatasetHeader = (CDatasetHeaderLFM)(Dataset.DatasetHeader);

      SizeF ColunmCaptionSize;
      Font fntCaption = new Font("Arial", 9, FontStyle.Bold);

      StringFormat p1c_Text = new StringFormat();
      p1c_Text.Alignment = StringAlignment.Far;

      // Same widths as LF3: 39 mm, then 27 mm steps up to 201 mm from the margin.
      float[] p1_x = new float[7];

      p1_x[0] = e.PageSettings.Margins.Left;
      p1_x[1] = p1_x[0] + mmTo1_100inch(39);
      p1_x[2] = p1_x[1] + mmTo1_100inch(27);
      p1_x[3] = p1_x[2] + mmTo1_100inch(27);
      p1_x[4] = p1_x[3] + mmTo1_100inch(27);
      p1_x[5] = p1_x[4] + mmTo1_100inch(27);
      p1_x[6] = p1_x[5] + mmTo1_100inch(27);

      // ------------------------------- Print column captions

      string[] CaptionStr = CValuesHelpers.GetColumnCaptionStringsLFM(DatasetHeader);

      ColunmCaptionSize = e.Graphics.MeasureString(CaptionStr[0], fntCaption);

      for (int i = 0; i < p1_x.Length; i++)
      {
        if (i == 0)
        {
          e.Graphics.DrawString(CaptionStr[i], fntCaption, Brushes.Black, p1_x[i], y);
        }
        else
        {
          e.Graphics.DrawString(CaptionStr[i], fntCaption, Brushes.Black, p1_x[i], y, p1c_Text);
        }
      }
      y += ColunmCaptionSize.Height;

      e.Graphics.DrawLine(Pens.Black, p1_x[0], y, p1_x[p1_x.Length - 1], y);

      // ------------------------------- Print all file line strings

      byte[][] OverrangeSegments;
      string[][] ValueStr = CValuesHelpers.GetColumnValueStringsLFM(DatasetHeader, out OverrangeSegments);

      Brush brText;

      for (int i = 0; i < ValueStr.Length; i++)
      {
        for (int j = 0; j < p1_x.Length; j++)
        {
          if (j == 0)
          {
            e.Graphics.DrawString(ValueStr[i][j], fntCaption, Brushes.Black, p1_x[j], y);
          }
          else
          {
            // Column 0 has no flag; value column j reads flag j - 1 behind a length check.
            if (((j - 1) < OverrangeSegments[i].Length) && (OverrangeSegments[i][j - 1] == (byte)teOverrange.Above)) brText = Brushes.Red;
            else brText = Brushes.Black;

            e.Graphics.DrawString(ValueStr[i][j], fntCaption, brText, p1_x[j], y, p1c_Text);
          }
        }
        y += ColunmCaptionSize.Height;
      }

      fntCaption.Dispose();
      p1c_Text.Dispose();

      y += mmTo1_100inch(30);
      return false;
    }

    //--------------------------------------------------------------------------------
    // Print all values of the dataset DST_LFS
    // ----> extended properties dialog, page 2

    bool PrintReportDatasetLFS( CDataset Dataset, PrintPageEventArgs e, ref float y )
    {
      // With GPS fixed to false, the LFS table always has exactly three columns: identifier, time
      // and field strength.
      bool fSubGPSDataAvailable = false;

      // ------------------- Get available printable height

      float yMax;
      if (e.PageSettings.Landscape == true)
      {
        yMax = e.PageSettings.PrintableArea.Width;
      }
      else
      {
        yMax = e.PageSettings.PrintableArea.Height;
      }

      CDatasetHeaderLFS DatasetHeader = (CDatasetHeaderLFS)(Dataset.DatasetHeader);

      SizeF ColunmCaptionSize;
      Font fntCaption = new Font("Arial", 9, FontStyle.Bold);

      StringFormat p1c_Text = new StringFormat();
      p1c_Text.Alignment = StringAlignment.Far;

      // ---------------------------- Compute x positions

      int nColumn = 3; // <--- SubDatasetID, Time, Field strength

      if (fSubGPSDataAvailable == true)
      {
        nColumn += 2;  // <--- Latitude, Longitude

        if (DatasetHeader.HasValidGPSAltitude == true)
        {
          nColumn++;// <--- Altitude
        }
      }

      float[] p1_x = new float[nColumn];
      nColumn = 0;

      p1_x[nColumn] = e.PageSettings.Margins.Left;

      nColumn++;
      p1_x[nColumn] = p1_x[nColumn - 1] + mmTo1_100inch(12);

      nColumn++;
      // The field-strength column is right-aligned and ends 44 mm after the left-aligned time
      // column.
      p1_x[nColumn] = p1_x[nColumn - 1] + mmTo1_100inch(44);

      nColumn++;

      if (fSubGPSDataAvailable == true)
      {
        p1_x[nColumn] = p1_x[nColumn - 1] + mmTo1_100inch(25);
        nColumn++;

        p1_x[nColumn] = p1_x[nColumn - 1] + mmTo1_100inch(25);
        nColumn++;

        if (DatasetHeader.HasValidGPSAltitude == true)
        {
          p1_x[nColumn] = p1_x[nColumn - 1] + mmTo1_100inch(25);
        }
      }

      // ------------------------------- Print caption for table (only on the first page of printout)

      string[] ColCaptionStr = CValuesHelpers.GetColumnCaptionStringsLFS(DatasetHeader, fSubGPSDataAvailable);

      // Zoom note and title with the sub-dataset count are printed only before the first row, as
      // in the other paginated tables.
      if (m_nPrintReportTableRowIndex == 0)
      {
        if (DatasetHeader.TempZoomed)
        {
          string ZoomedText = CDictionary.GetDictionaryEntry("labelDSZoomed");
          // -----------------------

          ColunmCaptionSize = e.Graphics.MeasureString(ZoomedText, fntCaption);
          e.Graphics.DrawString(ZoomedText, fntCaption, Brushes.Red, e.PageSettings.Margins.Left, y);
          y += ColunmCaptionSize.Height;
        }

        string TableTitle = CValuesHelpers.GetTableCaptionLFS(DatasetHeader, Dataset.SubDatasets.Count);
        ColunmCaptionSize = e.Graphics.MeasureString(TableTitle, fntCaption);
        e.Graphics.DrawString(TableTitle, fntCaption, Brushes.Gray, e.PageSettings.Margins.Left, y);
        y += ColunmCaptionSize.Height + mmTo1_100inch(1.5f);
      }

      // Measured again from the first caption, because the title measurement above replaced the
      // value. This is the step for the caption row and all value rows.
      ColunmCaptionSize = e.Graphics.MeasureString(ColCaptionStr[0], fntCaption);

      for (int j = 0; j < p1_x.Length; j++)
      {
        if ((j == 0) || (j == 1))
        {
          e.Graphics.DrawString(ColCaptionStr[j], fntCaption, Brushes.Black, p1_x[j], y);
        }
        else if (j == 2)
        {
          e.Graphics.DrawString(ColCaptionStr[j], fntCaption, Brushes.Black, p1_x[j], y, p1c_Text);
        }
        else
        {
          e.Graphics.DrawString(ColCaptionStr[j], fntCaption, Brushes.Black, p1_x[j], y, p1c_Text);
        }
      }
      y += ColunmCaptionSize.Height;

      e.Graphics.DrawLine(Pens.Black, p1_x[0], y, p1_x[p1_x.Length - 1], y);

      // ------------------------------- Print value table rows

      byte[][] OverrangeSegments;
      // The false GPS flag is also passed to the helpers, so the captions and row strings stay
      // three columns wide.
      string[][] ValueStr = CValuesHelpers.GetColumnValueStringsLFS(DatasetHeader, 
                                                                    Dataset.SubDatasets, 
                                                                    out OverrangeSegments, 
                                                                    fSubGPSDataAvailable);

      bool IsFullyPrinted = true;

      Brush brText;

      int i;
      for (i = m_nPrintReportTableRowIndex; i < ValueStr.Length; i++)
      {
        string[] RowValues = ValueStr[i];

        for (int j = 0; j < p1_x.Length; j++)
        {
          if ((j == 0) || (j == 1))
          {
            e.Graphics.DrawString(RowValues[j], fntCaption, Brushes.Black, p1_x[j], y);
          }
          else
          {
            // The field-strength column is column 2, so it reads flag 0 of the row.
            if (((j - 2) < OverrangeSegments[i].Length) &&
                 (OverrangeSegments[i][j - 2] == (byte)teOverrange.Above)) brText = Brushes.Red;
            else brText = Brushes.Black;

            e.Graphics.DrawString(RowValues[j], fntCaption, brText, p1_x[j], y, p1c_Text);
          }
        }
        y += ColunmCaptionSize.Height;

        if (i < ValueStr.Length - 1) // <--- do not check on last row
        {
          // ------------------------- Continue on next page

          if (y > yMax - e.PageSettings.Margins.Bottom)
          {
            IsFullyPrinted = false;
            break;
          }
        }
      }

      fntCaption.Dispose();
      p1c_Text.Dispose();

      if (IsFullyPrinted == true)
      {
        m_nPrintReportTableRowIndex = 0;
        y += mmTo1_100inch(30);
        return false;
      }
      else
      {
        // Resume point for the next page. The returned value is always true here, since the loop
        // breaks only before the last row.
        m_nPrintReportTableRowIndex = i + 1;
        return (m_nPrintReportTableRowIndex < ValueStr.Length);
      }
    }

    //--------------------------------------------------------------------------------
    // Print all values of the dataset DST_LFST
    // ----> extended properties dialog, page 2

    bool PrintReportDatasetLFST( CDataset Dataset, PrintPageEventArgs e, ref float y )
    {
      // LFST, which also prints LFP datasets, has the same fixed three-column layout as LFS.
      bool fSubGPSDataAvailable = false;

      // ------------------- Get available printable height

      float yMax;
      if (e.PageSettings.Landscape == true)
      {
        yMax = e.PageSettings.PrintableArea.Width;
      }
      else
      {
        yMax = e.PageSettings.PrintableArea.Height;
      }

      CDatasetHeaderLFST DatasetHeader = (CDatasetHeaderLFST)(Dataset.DatasetHeader);

      SizeF ColunmCaptionSize;
      Font fntCaption = new Font("Arial", 9, FontStyle.Bold);

      StringFormat p1c_Text = new StringFormat();
      p1c_Text.Alignment = StringAlignment.Far;

      // ---------------------------- Compute x positions

      int nColumn = 3; // <--- SubDatasetID, Time, Field strength

      if (fSubGPSDataAvailable == true)
      {
        nColumn += 2;  // <--- Latitude, Longitude

        if (DatasetHeader.HasValidGPSAltitude == true)
        {
          nColumn++;// <--- Altitude
        }
      }

      float[] p1_x = new float[nColumn];
      nColumn = 0;

      p1_x[nColumn] = e.PageSettings.Margins.Left;

      nColumn++;
      p1_x[nColumn] = p1_x[nColumn - 1] + mmTo1_100inch(12);

      nColumn++;
      // The third column ends 44 mm after the start of the time column.
      p1_x[nColumn] = p1_x[nColumn - 1] + mmTo1_100inch(44);

      nColumn++;

      if (fSubGPSDataAvailable == true)
      {
        p1_x[nColumn] = p1_x[nColumn - 1] + mmTo1_100inch(25);
        nColumn++;

        p1_x[nColumn] = p1_x[nColumn - 1] + mmTo1_100inch(25);
        nColumn++;

        if (DatasetHeader.HasValidGPSAltitude == true)
        {
          p1_x[nColumn] = p1_x[nColumn - 1] + mmTo1_100inch(25);
        }
      }

      // ------------------------------- Print caption for table (only on the first page of printout)

      string[] ColCaptionStr = CValuesHelpers.GetColumnCaptionStringsLFST(DatasetHeader, fSubGPSDataAvailable);
      // Titles are printed only before the first row of the table.
      if (m_nPrintReportTableRowIndex == 0)
      {
        if (DatasetHeader.TempZoomed)
        {
          string ZoomedText = CDictionary.GetDictionaryEntry("labelDSZoomed");
          // -----------------

          ColunmCaptionSize = e.Graphics.MeasureString(ZoomedText, fntCaption);
          e.Graphics.DrawString(ZoomedText, fntCaption, Brushes.Red, e.PageSettings.Margins.Left, y);
          y += ColunmCaptionSize.Height;
        }

        string TableTitle = CValuesHelpers.GetTableCaptionLFST(DatasetHeader, Dataset.SubDatasets.Count);
        ColunmCaptionSize = e.Graphics.MeasureString(TableTitle, fntCaption);
        e.Graphics.DrawString(TableTitle, fntCaption, Brushes.Gray, e.PageSettings.Margins.Left, y);
        y += ColunmCaptionSize.Height + mmTo1_100inch(1.5f);
      }

      ColunmCaptionSize = e.Graphics.MeasureString(ColCaptionStr[0], fntCaption);

      for (int j = 0; j < p1_x.Length; j++)
      {
        if ((j == 0) || (j == 1))
        {
          e.Graphics.DrawString(ColCaptionStr[j], fntCaption, Brushes.Black, p1_x[j], y);
        }
        else if (j == 2)
        {
          e.Graphics.DrawString(ColCaptionStr[j], fntCaption, Brushes.Black, p1_x[j], y, p1c_Text);
        }
        else
        {
          e.Graphics.DrawString(ColCaptionStr[j], fntCaption, Brushes.Black, p1_x[j], y, p1c_Text);
        }
      }
      y += ColunmCaptionSize.Height;

      e.Graphics.DrawLine(Pens.Black, p1_x[0], y, p1_x[p1_x.Length - 1], y);

      // ------------------------------- Print value table rows

      byte[][] OverrangeSegments;
      // The row strings come with overrange flags, but in this three-column table no cell reads
      // them.
      string[][] ValueStr = CValuesHelpers.GetColumnValueStringsLFST(DatasetHeader, 
                                                                     Dataset.SubDatasets, 
                                                                     out OverrangeSegments, 
                                                                     fSubGPSDataAvailable);

      bool IsFullyPrinted = true;

      Brush brText;

      int i;
      for (i = m_nPrintReportTableRowIndex; i < ValueStr.Length; i++)
      {
        string[] RowValues = ValueStr[i];

        for (int j = 0; j < p1_x.Length; j++)
        {
          if ((j == 0) || (j == 1))
          {
            e.Graphics.DrawString(RowValues[j], fntCaption, Brushes.Black, p1_x[j], y);
          }
          else if (j == 2)
          {
            // The third column, the last one here, is always drawn black.
            e.Graphics.DrawString(RowValues[j], fntCaption, Brushes.Black, p1_x[j], y, p1c_Text);
          }
          else
          {
            brText = Brushes.Red;
            // --------------------

            e.Graphics.DrawString(RowValues[j], fntCaption, brText, p1_x[j], y, p1c_Text);
          }
        }
        y += ColunmCaptionSize.Height;

        if (i < ValueStr.Length - 1) // <--- do not check on last row
        {
          // ------------------------- Continue on next page

          if (y > yMax - e.PageSettings.Margins.Bottom)
          {
            IsFullyPrinted = false;
            break;
          }
        }
      }

      fntCaption.Dispose();
      p1c_Text.Dispose();

      if (IsFullyPrinted == true)
      {
        m_nPrintReportTableRowIndex = 0;
        y += mmTo1_100inch(30);
        return false;
      }
      else
      {
        // Continue with the following row on the next page. The index is reset to zero when the
        // table has been printed to its end.
        m_nPrintReportTableRowIndex = i + 1;
        return (m_nPrintReportTableRowIndex < ValueStr.Length);
      }
    }

    //--------------------------------------------------------------------------------
    // Print all values of the dataset DST_LFT
    // ----> extended properties dialog, page 2

    bool PrintReportDatasetLFT( CDataset Dataset, PrintPageEventArgs e, ref float y )
    {
      // LFT tables get GPS columns under the same setting-and-header test as the HST printer.
      bool fSubGPSDataAvailable = (CApplicationSettings.GPSDataSubDatasetsVisible == true) && (Dataset.DatasetHeader.HasGPS == true);

      // ------------------- Get available printable height

      float yMax;
      if (e.PageSettings.Landscape == true)
      {
        yMax = e.PageSettings.PrintableArea.Width;
      }
      else
      {
        yMax = e.PageSettings.PrintableArea.Height;
      }

      CDatasetHeaderLFT DatasetHeader = (CDatasetHeaderLFT)(Dataset.DatasetHeader);

      SizeF ColunmCaptionSize;
      Font fntCaption = new Font("Arial", 9, FontStyle.Bold);

      StringFormat p1c_Text = new StringFormat();
      p1c_Text.Alignment = StringAlignment.Far;

      // ---------------------------- Compute x positions

      int nColumn = 4; // <--- SubDatasetID, Time, et_value or cwe or .. depending on result type, selected max (StatPara1)
      // Example: GPS with a valid altitude gives 4 + 2 + 1 = 7 anchors. Without GPS there are 4.
      if (fSubGPSDataAvailable == true)
      {
        nColumn += 2;  // <--- Latitude, Longitude

        if (DatasetHeader.HasValidGPSAltitude == true)
        {
          nColumn++;// <--- Altitude
        }
      }

      float[] p1_x = new float[nColumn];
      // Unlike the other builders, this one advances nColumn before each assignment, so it ends on
      // the last filled index.
      nColumn = 0;

      p1_x[nColumn] = e.PageSettings.Margins.Left;

      nColumn++;
      p1_x[nColumn] = p1_x[nColumn - 1] + mmTo1_100inch(12);

      nColumn++;
      // Column 2 is right-aligned and ends 62 mm after the start of the time column. Column 3 ends
      // 34 mm after that.
      p1_x[nColumn] = p1_x[nColumn - 1] + mmTo1_100inch(62);

      nColumn++;
      p1_x[nColumn] = p1_x[nColumn - 1] + mmTo1_100inch(34);

      if (fSubGPSDataAvailable == true)
      {
        nColumn++;
        p1_x[nColumn] = p1_x[nColumn - 1] + mmTo1_100inch(25);

        nColumn++;
        p1_x[nColumn] = p1_x[nColumn - 1] + mmTo1_100inch(25);
        if (DatasetHeader.HasValidGPSAltitude == true)
        {
          nColumn++;
          p1_x[nColumn] = p1_x[nColumn - 1] + mmTo1_100inch(25);
        }
      }

      // ------------------------------- Print caption for table (only on the first page of printout)

      string[] ColCaptionStr = CValuesHelpers.GetColumnCaptionStringsLFT(DatasetHeader, fSubGPSDataAvailable);
      // Zoom note and title are printed only when the table starts.
      if (m_nPrintReportTableRowIndex == 0)
      {
        if (DatasetHeader.TempZoomed)
        {
          string ZoomedText = CDictionary.GetDictionaryEntry("labelDSZoomed");
          // -----------------

          ColunmCaptionSize = e.Graphics.MeasureString(ZoomedText, fntCaption);
          e.Graphics.DrawString(ZoomedText, fntCaption, Brushes.Black, e.PageSettings.Margins.Left, y);
          y += ColunmCaptionSize.Height;
        }

        string TableTitle = CValuesHelpers.GetTableCaptionLFT(DatasetHeader, Dataset.SubDatasets.Count);
        ColunmCaptionSize = e.Graphics.MeasureString(TableTitle, fntCaption);
        e.Graphics.DrawString(TableTitle, fntCaption, Brushes.Gray, e.PageSettings.Margins.Left, y);
        y += ColunmCaptionSize.Height + mmTo1_100inch(1.5f);
      }

      // Re-measured from the first column caption. This height is the step for the caption row and
      // for each value row.
      ColunmCaptionSize = e.Graphics.MeasureString(ColCaptionStr[0], fntCaption);

      for (int j = 0; j < p1_x.Length; j++)
      {
        if ((j == 0) || (j == 1))
        {
          e.Graphics.DrawString(ColCaptionStr[j], fntCaption, Brushes.Black, p1_x[j], y);
        }
        else if (j == 2)
        {
          e.Graphics.DrawString(ColCaptionStr[j], fntCaption, Brushes.Black, p1_x[j], y, p1c_Text);
        }
        else
        {
          e.Graphics.DrawString(ColCaptionStr[j], fntCaption, Brushes.Black, p1_x[j], y, p1c_Text);
        }
      }
      y += ColunmCaptionSize.Height;

      e.Graphics.DrawLine(Pens.Black, p1_x[0], y, p1_x[p1_x.Length - 1], y);

      // ------------------------------- Print value table rows

      byte[][] OverrangeSegments;
      string[][] ValueStr = CValuesHelpers.GetColumnValueStringsLFT(DatasetHeader, 
                                                                    Dataset.SubDatasets, 
                                                                    out OverrangeSegments, 
                                                                    fSubGPSDataAvailable);

      bool IsFullyPrinted = true;

      Brush brText;

      int i;
      for (i = m_nPrintReportTableRowIndex; i < ValueStr.Length; i++)
      {
        string[] RowValues = ValueStr[i];

        for (int j = 0; j < p1_x.Length; j++)
        {
          if ((j == 0) || (j == 1))
          {
            e.Graphics.DrawString(RowValues[j], fntCaption, Brushes.Black, p1_x[j], y);
          }
          else if (j == 2)
          {
            // Column 2 is right-aligned and always black.
            e.Graphics.DrawString(RowValues[j], fntCaption, Brushes.Black, p1_x[j], y, p1c_Text);
          }
          else
          {
            // Flags start at column 3, so column j reads flag j - 3, with a length check.
            if (((j - 3) < OverrangeSegments[i].Length) &&
                 (OverrangeSegments[i][j - 3] == (byte)teOverrange.Above)) brText = Brushes.Red;
            else brText = Brushes.Black;

            e.Graphics.DrawString(RowValues[j], fntCaption, brText, p1_x[j], y, p1c_Text);
          }
        }
        y += ColunmCaptionSize.Height;

        if (i < ValueStr.Length - 1) // <--- do not check on last row
        {
          // ------------------------- Continue on next page

          if (y > yMax - e.PageSettings.Margins.Bottom)
          {
            IsFullyPrinted = false;
            break;
          }
        }
      }

      fntCaption.Dispose();
      p1c_Text.Dispose();

      // Finishing resets the index and adds the 30 mm gap. Otherwise the table resumes at the next
      // row and true is returned.
      if (IsFullyPrinted == true)
      {
        m_nPrintReportTableRowIndex = 0;
        y += mmTo1_100inch(30);
        return false;
      }
      else
      {
        m_nPrintReportTableRowIndex = i + 1;
        return (m_nPrintReportTableRowIndex < ValueStr.Length);
      }
    }

    //--------------------------------------------------------------------------------
    // Print all values of the dataset DST_WPH_3P or DST_WPH2
    // ----> extended properties dialog, page 2

    bool PrintReportDatasetWPH_WPH2( CDataset Dataset, PrintPageEventArgs e, ref float y, bool fSubGPSDataAvailable_Cfg )
    {
      // The GPS-column flag here comes from the settings and the header. The separate parameter
      // only tells the value helper whether the dataset is WPH2.
      bool fSubGPSDataAvailable = (CApplicationSettings.GPSDataSubDatasetsVisible == true) && (Dataset.DatasetHeader.HasGPS == true);

      // ------------------- Get available printable height

      float yMax;
      if (e.PageSettings.Landscape == true)
      {
        yMax = e.PageSettings.PrintableArea.Width;
      }
      else
      {
        yMax = e.PageSettings.PrintableArea.Height;
      }

      CDatasetHeaderWPH DatasetHeader = (CDatasetHeaderWPH)(Dataset.DatasetHeader);

      SizeF ColunmCaptionSize;
      Font fntCaption = new Font("Arial", 9, FontStyle.Bold);

      StringFormat p1c_Text = new StringFormat();
      p1c_Text.Alignment = StringAlignment.Far;

      // ---------------------------- Compute x positions

      int nColumn = 4; // <--- SubDatasetID, Time, Average, percentage	do	tolerance reached

      if (fSubGPSDataAvailable == true)
      {
        nColumn += 2;  // <--- Latitude, Longitude

        if (DatasetHeader.HasValidGPSAltitude == true)
        {
          nColumn++;// <--- Altitude
        }
      }

      float[] p1_x = new float[nColumn];
      nColumn = 0;

      p1_x[nColumn] = e.PageSettings.Margins.Left; // <--- SubDatasetID

      nColumn++;
      p1_x[nColumn] = p1_x[nColumn - 1] + mmTo1_100inch(12); // <--- Time

      nColumn++;
      // The Average column ends 74 mm after the start of the time column. The percentage column
      // ends 30 mm later. GPS columns follow at 25 mm steps.
      p1_x[nColumn] = p1_x[nColumn - 1] + mmTo1_100inch(74); // <--- Average

      nColumn++;
      p1_x[nColumn] = p1_x[nColumn - 1] + mmTo1_100inch(30); // <--- percentage	do	tolerance reached

      if (fSubGPSDataAvailable == true)
      {
        nColumn++;
        p1_x[nColumn] = p1_x[nColumn - 1] + mmTo1_100inch(25); // <--- Latitude

        nColumn++;
        p1_x[nColumn] = p1_x[nColumn - 1] + mmTo1_100inch(25); // <--- Longitude

        if (DatasetHeader.HasValidGPSAltitude == true)
        {
          nColumn++;
          p1_x[nColumn] = p1_x[nColumn - 1] + mmTo1_100inch(25); // <--- Altitude
        }
      }

      // ------------------------------- Print caption for table (only on the first page of printout)

      string[] ColCaptionStr = CValuesHelpers.GetColumnCaptionStringsWPH(DatasetHeader, fSubGPSDataAvailable);
      // Zoom note and the title with the sub-dataset count appear only on the first page of the
      // table.
      if (m_nPrintReportTableRowIndex == 0)
      {
        if (DatasetHeader.TempZoomed)
        {
          string ZoomedText = CDictionary.GetDictionaryEntry("labelDSZoomed");
          // -----------------

          ColunmCaptionSize = e.Graphics.MeasureString(ZoomedText, fntCaption);
          e.Graphics.DrawString(ZoomedText, fntCaption, Brushes.Red, e.PageSettings.Margins.Left, y);
          y += ColunmCaptionSize.Height;
        }

        string TableTitle = CValuesHelpers.GetTableCaptionWPH(DatasetHeader, Dataset.SubDatasets.Count);
        ColunmCaptionSize = e.Graphics.MeasureString(TableTitle, fntCaption);
        e.Graphics.DrawString(TableTitle, fntCaption, Brushes.Gray, e.PageSettings.Margins.Left, y);
        y += ColunmCaptionSize.Height + mmTo1_100inch(1.5f);
      }

      ColunmCaptionSize = e.Graphics.MeasureString(ColCaptionStr[0], fntCaption);

      for (int j = 0; j < p1_x.Length; j++)
      {
        if ((j == 0) || (j == 1))
        {
          e.Graphics.DrawString(ColCaptionStr[j], fntCaption, Brushes.Black, p1_x[j], y);
        }
        else
        {
          // Every column from 2 on is right-aligned. The format stays Far after the loop, which
          // the value rows rely on.
          p1c_Text.Alignment = StringAlignment.Far;
          e.Graphics.DrawString(ColCaptionStr[j], fntCaption, Brushes.Black, p1_x[j], y, p1c_Text);
        }
      }
      p1c_Text.Alignment = StringAlignment.Far;
      y += ColunmCaptionSize.Height;

      // The rule runs 50 units past the last anchor.
      e.Graphics.DrawLine(Pens.Black, p1_x[0], y, (p1_x[p1_x.Length - 1] + 50), y);

      // ------------------------------- Print value table rows

      byte[][] OverrangeSegments;
      // Both flags go to the value helper: one for the GPS columns and one for WPH versus WPH2.
      string[][] ValueStr = CValuesHelpers.GetColumnValueStringsWPH(DatasetHeader,
                                                                    Dataset.SubDatasets, 
                                                                    out OverrangeSegments, 
                                                                    fSubGPSDataAvailable, 
                                                                    fSubGPSDataAvailable_Cfg);

      bool IsFullyPrinted = true;

      int i;
      for (i = m_nPrintReportTableRowIndex; i < ValueStr.Length; i++)
      {
        string[] RowValues = ValueStr[i];

        for (int j = 0; j < p1_x.Length; j++)
        {
          if ((j == 0) || (j == 1))
          {
            e.Graphics.DrawString(RowValues[j], fntCaption, Brushes.Black, p1_x[j], y);
          }
          else
          {
            // Every cell in this table is drawn in black; the overrange flags are not read.
            p1c_Text.Alignment = StringAlignment.Far;
            e.Graphics.DrawString(RowValues[j], fntCaption, Brushes.Black, p1_x[j], y, p1c_Text);
          }
        }
        y += ColunmCaptionSize.Height;

        if (i < ValueStr.Length - 1) // <--- do not check on last row
        {
          // ------------------------- Continue on next page

          if (y > yMax - e.PageSettings.Margins.Bottom)
          {
            // Same rule as the other paginated tables: the row that crosses the limit is already
            // drawn, and the page ends before the next one.
            IsFullyPrinted = false;
            break;
          }
        }
      }

      fntCaption.Dispose();
      p1c_Text.Dispose();

      if (IsFullyPrinted == true)
      {
        m_nPrintReportTableRowIndex = 0;
        y += mmTo1_100inch(30);
        return false;
      }
      else
      {
        // The next call resumes at the following row. This branch always yields true.
        m_nPrintReportTableRowIndex = i + 1;
        return (m_nPrintReportTableRowIndex < ValueStr.Length);
      }
    }

    //--------------------------------------------------------------------------------
    // Print all values of the dataset DST_WPV
    // ----> extended properties dialog, page 2

    bool PrintReportDatasetWPV( CDataset Dataset, PrintPageEventArgs e, ref float y )
    {
      // WPV tables are fixed-size: title, caption row and all rows are printed in one call.
      CDatasetHeaderWPV DatasetHeader = (CDatasetHeaderWPV)(Dataset.DatasetHeader);

      SizeF ColunmCaptionSize;
      Font fntCaption = new Font("Arial", 9, FontStyle.Bold);

      StringFormat p1c_Text = new StringFormat();
      p1c_Text.Alignment = StringAlignment.Far;

      float[] p1_x = new float[4];

      p1_x[0] = e.PageSettings.Margins.Left;
      // Column 1 starts 50 mm from the margin and is left-aligned. Columns 2 and 3 are
      // right-aligned and end 76 mm and a further 30 mm later.
      p1_x[1] = p1_x[0] + mmTo1_100inch(50);
      p1_x[2] = p1_x[1] + mmTo1_100inch(76);
      p1_x[3] = p1_x[2] + mmTo1_100inch(30);

      // ------------------------------- Print caption 

      string[] CaptionStr = CValuesHelpers.GetColumnCaptionStringsWPV(DatasetHeader);

      ColunmCaptionSize = e.Graphics.MeasureString(CaptionStr[0], fntCaption);
      
      // Unlike the paginated tables, the title is printed on every call, since the table is never
      // split.
      string TableTitle = CValuesHelpers.GetTableCaptionWPV(DatasetHeader);
      e.Graphics.DrawString(TableTitle, fntCaption, Brushes.Gray, e.PageSettings.Margins.Left, y);

      y += ColunmCaptionSize.Height + mmTo1_100inch(1.5f);

      e.Graphics.DrawString(CaptionStr[0], fntCaption, Brushes.Black, p1_x[0], y);
      // Caption 1 is left-aligned from its anchor. The format is set back to Far for captions 2
      // and 3.
      p1c_Text.Alignment = StringAlignment.Near;
      e.Graphics.DrawString(CaptionStr[1], fntCaption, Brushes.Black, p1_x[1], y, p1c_Text);
      p1c_Text.Alignment = StringAlignment.Far;
      e.Graphics.DrawString(CaptionStr[2], fntCaption, Brushes.Black, p1_x[2], y, p1c_Text);

      p1c_Text.Alignment = StringAlignment.Far;
      e.Graphics.DrawString(CaptionStr[3], fntCaption, Brushes.Black, p1_x[3], y, p1c_Text);

      y += ColunmCaptionSize.Height;

      // The rule ends 23 units past the last anchor.
      e.Graphics.DrawLine(Pens.Black, p1_x[0], y, (p1_x[3] + 23), y);

      // ------------------------------- Print all file line strings

      byte[][] OverrangeSegments;
      string[][] ValueStr = CValuesHelpers.GetColumnValueStringsWPV(DatasetHeader, out OverrangeSegments);

      Brush brText;

      for (int i = 0; i < ValueStr.Length; i++)
      {
        for (int j = 0; j < p1_x.Length; j++)
        {
          if (j == 0)
          {
            // The first column wraps in a rectangle (50 - 25) = 25 mm wide and two lines tall.
            e.Graphics.DrawString(ValueStr[i][0], fntCaption, Brushes.Black, new RectangleF(p1_x[0], y, ((p1_x[1] - p1_x[0]) - mmTo1_100inch(25)), 2 * ColunmCaptionSize.Height));
          }
          else
          {
            // The alignment is switched per column. Column 1 uses Near, column 2 uses Far, and
            // column 3 keeps Far from column 2.
            if (j == 1) p1c_Text.Alignment = StringAlignment.Near;
            if (j == 2) p1c_Text.Alignment = StringAlignment.Far;

            // All WPV cells are black; the overrange flags are not read.
            brText = Brushes.Black;
            e.Graphics.DrawString(ValueStr[i][j], fntCaption, brText, p1_x[j], y, p1c_Text);
          }
        }
        y += ColunmCaptionSize.Height;
      }

      fntCaption.Dispose();
      p1c_Text.Dispose();

      y += mmTo1_100inch(30);
      return false;
    }

    //--------------------------------------------------------------------------------
    // Print all values of the dataset DST_DC3
    // ----> extended properties dialog, page 2

    bool PrintReportDatasetDC3( CDataset Dataset, PrintPageEventArgs e, ref float y )
    {
      // DC3 tables, from either variant, are fixed-size and always printed on a landscape page.
      CDatasetHeaderDC3 DatasetHeader = (CDatasetHeaderDC3)(Dataset.DatasetHeader);

      SizeF ColunmCaptionSize;
      Font fntCaption = new Font("Arial", 9, FontStyle.Bold);

      StringFormat p1c_Text = new StringFormat();
      p1c_Text.Alignment = StringAlignment.Far;

      // Eight anchors: a 39 mm label column, then seven right-aligned value columns 27 mm apart,
      // the last ending 39 + 27·7 = 228 mm from the margin.
      float[] p1_x = new float[8];

      p1_x[0] = e.PageSettings.Margins.Left;
      p1_x[1] = p1_x[0] + mmTo1_100inch(39);
      p1_x[2] = p1_x[1] + mmTo1_100inch(27);
      p1_x[3] = p1_x[2] + mmTo1_100inch(27);
      p1_x[4] = p1_x[3] + mmTo1_100inch(27);
      p1_x[5] = p1_x[4] + mmTo1_100inch(27);
      p1_x[6] = p1_x[5] + mmTo1_100inch(27);
      p1_x[7] = p1_x[6] + mmTo1_100inch(27);

      // ------------------------------- Print column captions

      string[] CaptionStr = CValuesHelpers.GetColumnCaptionStringsDC3(DatasetHeader);

      ColunmCaptionSize = e.Graphics.MeasureString(CaptionStr[0], fntCaption);

      for (int i = 0; i < p1_x.Length; i++)
      {
        if (i == 0)
        {
          e.Graphics.DrawString(CaptionStr[i], fntCaption, Brushes.Black, p1_x[i], y);
        }
        else
        {
          e.Graphics.DrawString(CaptionStr[i], fntCaption, Brushes.Black, p1_x[i], y, p1c_Text);
        }
      }
      y += ColunmCaptionSize.Height;

      e.Graphics.DrawLine(Pens.Black, p1_x[0], y, p1_x[p1_x.Length - 1], y);

      // ------------------------------- Print all file line strings

      byte[][] OverrangeSegments;
      // Unlike LF3 and LFM, the DC3 value strings are built from the sub-datasets as well as the
      // header.
      string[][] ValueStr = CValuesHelpers.GetColumnValueStringsDC3(DatasetHeader, Dataset.SubDatasets, out OverrangeSegments);

      Brush brText;

      for (int i = 0; i < ValueStr.Length; i++)
      {
        for (int j = 0; j < p1_x.Length; j++)
        {
          if (j == 0)
          {
            e.Graphics.DrawString(ValueStr[i][j], fntCaption, Brushes.Black, p1_x[j], y);
          }
          else
          {
            // Value column j reads flag j - 1. A short flag row leaves the remaining cells black.
            if (((j - 1) < OverrangeSegments[i].Length) && (OverrangeSegments[i][j - 1] == (byte)teOverrange.Above)) brText = Brushes.Red;
            else brText = Brushes.Black;

            e.Graphics.DrawString(ValueStr[i][j], fntCaption, brText, p1_x[j], y, p1c_Text);
          }
        }
        y += ColunmCaptionSize.Height;
      }

      fntCaption.Dispose();
      p1c_Text.Dispose();

      y += mmTo1_100inch(30);
      return false;
    }

    //--------------------------------------------------------------------------------
    // Print all values of the dataset DST_DCT
    // ----> extended properties dialog, page 2

    bool PrintReportDatasetDCT( CDataset Dataset, PrintPageEventArgs e, ref float y )
    {
      // DCT tables get GPS columns under the same setting-and-header test as HST, T1 and LFT.
      bool fSubGPSDataAvailable = (CApplicationSettings.GPSDataSubDatasetsVisible == true) && (Dataset.DatasetHeader.HasGPS == true);

      // ------------------- Get available printable height

      float yMax;
      if (e.PageSettings.Landscape == true)
      {
        yMax = e.PageSettings.PrintableArea.Width;
      }
      else
      {
        yMax = e.PageSettings.PrintableArea.Height;
      }

      CDatasetHeaderDCT DatasetHeader = (CDatasetHeaderDCT)(Dataset.DatasetHeader);

      SizeF ColunmCaptionSize;
      Font fntCaption = new Font("Arial", 9, FontStyle.Bold);

      StringFormat p1c_Text = new StringFormat();
      p1c_Text.Alignment = StringAlignment.Far;

      // ---------------------------- Compute x positions

      int nColumn = 5; // <--- SubDatasetID, Time, e_pos +, e_neg, h_pos

      // Example: GPS with altitude gives 5 + 2 + 1 = 8 anchors. Without GPS there are 5.
      if (fSubGPSDataAvailable == true)
      {
        nColumn += 2;  // <--- Latitude, Longitude

        if (DatasetHeader.HasValidGPSAltitude == true)
        {
          nColumn++;// <--- Altitude
        }
      }

      float[] p1_x = new float[nColumn];
      nColumn = 0;

      p1_x[nColumn] = e.PageSettings.Margins.Left;

      nColumn++;
      p1_x[nColumn] = p1_x[nColumn - 1] + mmTo1_100inch(12);

      nColumn++;
      // Column 2 ends 62 mm after the start of the time column, column 3 ends 34 mm later, and
      // column 4 ends 25 mm after that.
      p1_x[nColumn] = p1_x[nColumn - 1] + mmTo1_100inch(62);

      nColumn++;
      p1_x[nColumn] = p1_x[nColumn - 1] + mmTo1_100inch(34);	

      nColumn++;
      p1_x[nColumn] = p1_x[nColumn - 1] + mmTo1_100inch(25);

      if (fSubGPSDataAvailable == true)
      {
        nColumn++;
        p1_x[nColumn] = p1_x[nColumn - 1] + mmTo1_100inch(25);

        nColumn++;
        p1_x[nColumn] = p1_x[nColumn - 1] + mmTo1_100inch(25);

        if (DatasetHeader.HasValidGPSAltitude == true)
        {
          nColumn++;
          p1_x[nColumn] = p1_x[nColumn - 1] + mmTo1_100inch(25);
        }
      }

      // ------------------------------- Print caption for table (only on the first page of printout)

      string[] ColCaptionStr = CValuesHelpers.GetColumnCaptionStringsDCT(DatasetHeader, fSubGPSDataAvailable);
      // The zoom note and the title with the sub-dataset count are drawn only when the table
      // starts.
      if (m_nPrintReportTableRowIndex == 0)
      {
        if (DatasetHeader.TempZoomed)
        {
          string ZoomedText = CDictionary.GetDictionaryEntry("labelDSZoomed");
          // -----------------

          ColunmCaptionSize = e.Graphics.MeasureString(ZoomedText, fntCaption);
          e.Graphics.DrawString(ZoomedText, fntCaption, Brushes.Black, e.PageSettings.Margins.Left, y);
          y += ColunmCaptionSize.Height;
        }

        string TableTitle = CValuesHelpers.GetTableCaptionDCT(DatasetHeader, Dataset.SubDatasets.Count);
        ColunmCaptionSize = e.Graphics.MeasureString(TableTitle, fntCaption);
        e.Graphics.DrawString(TableTitle, fntCaption, Brushes.Gray, e.PageSettings.Margins.Left, y);
        y += ColunmCaptionSize.Height + mmTo1_100inch(1.5f);
      }

      // Re-measured from the first caption, since the title measurement replaced the value. It
      // sets the row step for the rest of the call.
      ColunmCaptionSize = e.Graphics.MeasureString(ColCaptionStr[0], fntCaption);

      for (int j = 0; j < p1_x.Length; j++)
      {
        if ((j == 0) || (j == 1))
        {
          e.Graphics.DrawString(ColCaptionStr[j], fntCaption, Brushes.Black, p1_x[j], y);
        }
        else if (j == 2)
        {
          e.Graphics.DrawString(ColCaptionStr[j], fntCaption, Brushes.Black, p1_x[j], y, p1c_Text);
        }
        else
        {
          e.Graphics.DrawString(ColCaptionStr[j], fntCaption, Brushes.Black, p1_x[j], y, p1c_Text);
        }
      }
      y += ColunmCaptionSize.Height;

      e.Graphics.DrawLine(Pens.Black, p1_x[0], y, p1_x[p1_x.Length - 1], y);

      // ------------------------------- Print value table rows

      byte[][] OverrangeSegments;
      // All rows are rebuilt on each call, and the stored index selects where printing continues.
      string[][] ValueStr = CValuesHelpers.GetColumnValueStringsDCT(DatasetHeader,
                                                                    Dataset.SubDatasets, 
                                                                    out OverrangeSegments, 
                                                                    fSubGPSDataAvailable);

      bool IsFullyPrinted = true;

      Brush brText;

      int i;
      for (i = m_nPrintReportTableRowIndex; i < ValueStr.Length; i++)
      {
        string[] RowValues = ValueStr[i];

        for (int j = 0; j < p1_x.Length; j++)
        {
          if ((j == 0) || (j == 1))
          {
            e.Graphics.DrawString(RowValues[j], fntCaption, Brushes.Black, p1_x[j], y);
          }
          else if (j == 2)
          {
            // Column 2 is right-aligned and black, without a flag.
            e.Graphics.DrawString(RowValues[j], fntCaption, Brushes.Black, p1_x[j], y, p1c_Text);
          }
          else
          {
            // Flags are indexed from column 3. Columns past the row's flag count are drawn black.
            if (((j - 3) < OverrangeSegments[i].Length) &&
                 (OverrangeSegments[i][j - 3] == (byte)teOverrange.Above)) brText = Brushes.Red;
            else brText = Brushes.Black;

            e.Graphics.DrawString(RowValues[j], fntCaption, brText, p1_x[j], y, p1c_Text);
          }
        }
        y += ColunmCaptionSize.Height;

        if (i < ValueStr.Length - 1) // <--- do not check on last row
        {
          // ------------------------- Continue on next page

          if (y > yMax - e.PageSettings.Margins.Bottom)
          {
            IsFullyPrinted = false;
            break;
          }
        }
      }

      fntCaption.Dispose();
      p1c_Text.Dispose();

      if (IsFullyPrinted == true)
      {
        // A finished table resets the shared index to zero, so the next dataset's table starts
        // with its titles.
        m_nPrintReportTableRowIndex = 0;
        y += mmTo1_100inch(30);
        return false;
      }
      else
      {
        // Resume at the next row. The break never happens on the last row, so this always returns
        // true.
        m_nPrintReportTableRowIndex = i + 1;
        return (m_nPrintReportTableRowIndex < ValueStr.Length);
      }
    }
  }
}
