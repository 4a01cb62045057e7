/*
 * Provides the shared page layout for report sections that derived classes print in order of
 * PrintOrder. Each section's PrintReportPage carries a vertical cursor y by reference, so every
 * drawing step starts where the previous one ended. PrintPageHeader draws the head of each new
 * page: the title only while the static page counter is still 0, then the logo, and then the date,
 * time and page block. That block increments the counter and moves y below itself. Section headers
 * draw a labelled rule and advance y by a fixed space. All coordinates are in the 1/100 inch units
 * produced by mmTo1_100inch.
 */
using System;
using System.Collections.Generic;
using System.Collections;
using System.Diagnostics;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Drawing.Printing;

using Jalvanor.Datasets.NBM;

namespace Jalvanor.NBM_TS
{
    public abstract class CPrintReportBase
    {
        /// <summary>
        /// Vertical advance after each section header; 39.37 equals mmTo1_100inch(10), that is 10
        /// mm.
        /// </summary>
        protected const float SectionHeaderSpace = 39.37f;

        /// <summary>
        /// Sorts sections in ascending PrintOrder; equal orders compare as 0, so they keep no
        /// defined relative order under List.Sort.
        /// </summary>
        public class Comparer : IComparer<CPrintReportBase>
        {
            public int Compare(CPrintReportBase x, CPrintReportBase y)
            {
                if (x.PrintOrder < y.PrintOrder)
                {
                    return -1;
                }
                if (x.PrintOrder == y.PrintOrder)
                {
                    return 0;
                }
                return 1;
            }
        }

        public abstract int PrintOrder
        {
            get;
        }

        public abstract bool IsPrintReportDesired
        {
            get;
        }

        /// <summary>
        /// y and IsNewPage are passed by reference, so the cursor position and the new-page flag
        /// carry over from one call to the next.
        /// </summary>
        public abstract bool PrintReportPage(CDataset Dataset, PrintPageEventArgs e, ref float y, ref bool IsNewPage);


        /// <summary>
        /// Static and shared by every section; only PrintReportDateTime increments it, and nothing
        /// in this class resets it.
        /// </summary>
        public static int PrintReportPageCounter;

        /// <summary>
        /// convert mm to hundret inch, which is the unit of graphics
        /// </summary>
        /// <param name="mm"></param>
        /// <returns></returns>
        protected float mmTo1_100inch(float mm)
        {
            // Example: 25.4 mm gives 100, and 35 mm gives about 137.8.
            return ((mm / 25.4f) * 100f);
        }

        /// <summary>
        /// This method can be overwritten in derived classes to decide independ on dataset if landscape print
        /// should be used instead of the default setting.
        /// If this method is not overwritten this method returns false.
        /// </summary>
        /// <param name="Dataset">dataset to be printed</param>
        /// <returns>true: landscape mode, false: use default setting</returns>
        public virtual bool IsPrintReportLandscape(CDataset Dataset)
        {
            return false;
        }

        /// <summary>
        /// Draws the logo at the left margin at height y without advancing y, so the date block
        /// drawn beside it decides the vertical spacing.
        /// </summary>
        private void PrintReportLogo(PrintPageEventArgs e, float y)
        {
            InterpolationMode InterpolationModeBefore;
            Image BitmapLogo;
            float BitmapW;
            float BitmapH;
            float factorW;
            float factorH;
            float factor;

            InterpolationModeBefore = e.Graphics.InterpolationMode;

            // The setting is compared with two fixed texts; any other value is treated as a file
            // path, and a load failure falls back to the built-in logo.
            if (CApplicationSettings.PathReportLogo == "Default Logo (Jalvanor Logo)")
            {
                BitmapLogo = global::Jalvanor.Properties.Resources.JalvanorLogo;
            }
            else if (CApplicationSettings.PathReportLogo == "No Logo")
            {
                return;
            }
            else
            {
                try
                {
                    BitmapLogo = Image.FromFile(CApplicationSettings.PathReportLogo);
                }
                catch (Exception ex)
                {
                    Trace.WriteLine("0137\t" + ex.GetType().ToString());
                    Trace.Flush();

                    BitmapLogo = global::Jalvanor.Properties.Resources.JalvanorLogo;
                }
            }

            // calculate size in 1/100 inch
            BitmapW = ((float)BitmapLogo.Width) * 100F;
            // Pixels divided by dots per inch, times 100, give 1/100 inch; for example, 300 px at
            // 96 dpi gives 312.5.
            BitmapW /= (float)BitmapLogo.HorizontalResolution;
            BitmapH = ((float)BitmapLogo.Height) * 100F;
            BitmapH /= (float)BitmapLogo.VerticalResolution;

            // Both factors are at most 1, so the logo is only ever shrunk, never enlarged, to fit
            // a 35 x 15 mm box.
            factor = 1.0f;
            // check width
            if (BitmapW > mmTo1_100inch(35))
            {
                factorW = mmTo1_100inch(35) / BitmapW;
            }
            else
            {
                factorW = 1.0f;
            }
            // check height
            if (BitmapH > mmTo1_100inch(15))
            {
                factorH = mmTo1_100inch(15) / BitmapH;
            }
            else
            {
                factorH = 1.0f;
            }

            // check which factor is less
            if (factorW < factorH)
            {
                factor = factorW;
            }
            else
            {
                factor = factorH;
            }
            // print logo

            e.Graphics.InterpolationMode = InterpolationMode.Bicubic;
            e.Graphics.DrawImage(BitmapLogo,
                    e.PageSettings.Margins.Left,
                    y,
                    BitmapW * factor,
                    BitmapH * factor);
            // Restores the caller's interpolation mode so that later drawing on the same Graphics
            // is unaffected.
            e.Graphics.InterpolationMode = InterpolationModeBefore;
            BitmapLogo.Dispose();
        }

        /// <summary>
        /// Prints three rows (date, time, page). Each label starts 38 mm left of the right border,
        /// and each value is right-aligned on that border.
        /// </summary>
        private void PrintReportDateTime(CDataset Dataset, PrintPageEventArgs e, ref float y)
        {
            string Text;
            SizeF SizeText;
            DateTime DateAndTime;
            StringFormat FormatForValue = new StringFormat();
            Font FontText, FontValue;

            DateAndTime = CValuesChartHelpers.CalcCorrectedDateTime(Dataset);

            FormatForValue.Alignment = StringAlignment.Far;

            FontText = new Font("Arial", 9.0f, FontStyle.Bold);
            // Both names refer to the same Font object, so the single Dispose at the end frees it.
            FontValue = FontText;

            float RightBorder;
            // In landscape the code takes PrintableArea.Height as the horizontal extent, treating
            // the printable area as given in portrait orientation.
            if (e.PageSettings.Landscape)
            {
                RightBorder = e.PageSettings.PrintableArea.Height - e.PageSettings.Margins.Right;
            }
            else
            {
                RightBorder = e.PageSettings.PrintableArea.Width - e.PageSettings.Margins.Right;
            }

            // get width and height of text for line offset
            Text = CDictionary.GetDictionaryEntry("labelDSHeaderDate");
            // The height of the date label serves as the row height for all three rows.
            SizeText = e.Graphics.MeasureString(Text, FontValue);

            // date
            e.Graphics.DrawString(Text, FontText, Brushes.Black, RightBorder - mmTo1_100inch(38.0f), y);
            Text = DateAndTime.ToString(CApplicationSettings.DateFormat, CSharedObjects.DateTimeFormatInfo);
            e.Graphics.DrawString(Text, FontValue, Brushes.Black, RightBorder, y, FormatForValue);
            // time
            Text = CDictionary.GetDictionaryEntry("labelDSHeaderTime");
            e.Graphics.DrawString(Text, FontText, Brushes.Black, RightBorder - mmTo1_100inch(38.0f), y + SizeText.Height);
            Text = DateAndTime.ToString(CApplicationSettings.TimeFormat, CSharedObjects.DateTimeFormatInfo);
            e.Graphics.DrawString(Text, FontValue, Brushes.Black, RightBorder, y + SizeText.Height, FormatForValue);
            // page 
            Text = CDictionary.GetDictionaryEntry("PrintReportPage");
            e.Graphics.DrawString(Text, FontText, Brushes.Black, RightBorder - mmTo1_100inch(38.0f), y + 2 * SizeText.Height);
            // The counter is incremented before it is printed, so the first page shows 1.
            PrintReportPageCounter++;
            Text = PrintReportPageCounter.ToString();
            e.Graphics.DrawString(Text, FontValue, Brushes.Black, RightBorder, y + 2 * SizeText.Height, FormatForValue);

            // Skips six row heights: three for the printed rows and three more as spacing.
            y = y + SizeText.Height * 6.0f;

            FontText.Dispose();
            FormatForValue.Dispose();
        }

        /// <summary>
        /// Centres the title between the margins without advancing y. Example: width 827 with
        /// margins of 100 gives RightBorder 727 and x = 413.5.
        /// </summary>
        private void PrintReportTitle(PrintPageEventArgs e, ref float y)
        {
            float x;
            float RightBorder;
            StringFormat StrFormat = new StringFormat();
            StrFormat.Alignment = StringAlignment.Center;
            Font TitleFont = new Font("Arial", 16.0f, FontStyle.Bold);

            if (e.PageSettings.Landscape)
            {
                RightBorder = e.PageSettings.PrintableArea.Height - e.PageSettings.Margins.Right;
            }
            else
            {
                RightBorder = e.PageSettings.PrintableArea.Width - e.PageSettings.Margins.Right;
            }

            x = (RightBorder - e.PageSettings.Margins.Left) / 2.0f;
            x += e.PageSettings.Margins.Left;

            e.Graphics.DrawString(CDictionary.GetDictionaryEntry("PrintReportTitle"),
                TitleFont, Brushes.Black, x, y, StrFormat);

            StrFormat.Dispose();
            TitleFont.Dispose();
        }

        /// <summary>
        /// Does nothing unless IsNewPage is set. The title check must come before
        /// PrintReportDateTime, because that call increments the counter.
        /// </summary>
        protected virtual void PrintPageHeader(CDataset Dataset, PrintPageEventArgs e, ref float y, bool IsNewPage)
        {
            if (!IsNewPage)
            {
                return;
            }

            // the following code has to be executed once
            if (CPrintReportBase.PrintReportPageCounter == 0)
            {
                // Because the title does not move y, the logo and the date block are drawn at the
                // same height as the title.
                PrintReportTitle(e, ref y);
            }

            PrintReportLogo(e, y);
            PrintReportDateTime(Dataset, e, ref y);
        }

        /// <summary>
        /// Draws a 7 mm rule, then the header text, then a rule up to the right border, both rules
        /// at half the text height.
        /// </summary>
        protected void PrintReportSectionHeader(string Header, PrintPageEventArgs e, ref float y)
        {
            string hString;
            float x;
            SizeF sizeH;
            float RightBorder;
            float yLine;

            hString = Header;
            Font StancdardFont = new Font("Arial", 11.0f, FontStyle.Bold);

            x = e.PageSettings.Margins.Left;

            // get width and height of text for line offset
            sizeH = e.Graphics.MeasureString(hString, StancdardFont);
            yLine = y + sizeH.Height / 2.0f;

            // start of left line
            e.Graphics.DrawLine(Pens.Black, x,
                                yLine,
                                x + mmTo1_100inch(7.0f),
                                yLine);
            x += mmTo1_100inch(7.0f);

            // draw header
            e.Graphics.DrawString(hString, StancdardFont,
                                Brushes.Black,
                                x, y);
            x += sizeH.Width;

            if (e.PageSettings.Landscape)
            {
                RightBorder = e.PageSettings.PrintableArea.Height - e.PageSettings.Margins.Right;
            }
            else
            {
                RightBorder = e.PageSettings.PrintableArea.Width - e.PageSettings.Margins.Right;
            }
            e.Graphics.DrawLine(Pens.Black, x,
                                yLine,
                                RightBorder,
                                yLine);

            // The fixed advance ignores the measured text height, so a font taller than about 10
            // mm would overlap the content that follows.
            y = y + SectionHeaderSpace;

            StancdardFont.Dispose();
        }
    }
}
