/*
 * Prints the chart, the measurement parameters, the device, location and comment info, and the
 * attached pictures of a dataset as sections of a report, one class per section, each a
 * CPrintReportBase subclass. Each class says whether its section is wanted and its order through
 * CApplicationSettings. Its PrintReportPage draws at the running vertical position y and advances
 * it. It returns true when it has drawn nothing, or not everything, on the current page
 * (landscape, too little space, or pictures left over), and false when it is finished or has
 * nothing to print. The picture section keeps state across calls so it can continue on later
 * pages.
 */
using System;
using System.Windows.Forms;
using System.Drawing;

namespace Jalvanor.NBM_TS
{
	/// <summary>
	/// Draws a bitmap of the dataset's chart below a section header, for the dataset types listed
	/// in PrintReportPage only.
	/// </summary>
	public class CPrintReportChart : CPrintReportBase
	{
		#region CPrintReportBase Members

		public override bool IsPrintReportDesired
		{
			get
			{
				return CApplicationSettings.PrintReportGraphic;
			}
		}

		public override int PrintOrder
		{
			get
			{
				return CApplicationSettings.PrintReportGraphicOrder;
			}
		}

		/// <summary>
		/// Positions, margins and PrintableArea are in hundredths of an inch, as in
		/// System.Drawing.Printing, and mmTo1_100inch results are added to them directly.
		/// </summary>
		public override bool PrintReportPage(Jalvanor.Datasets.NBM.CDataset Dataset, System.Drawing.Printing.PrintPageEventArgs e, ref float y, ref bool IsNewPage)
		{
			// Any other dataset type returns false without drawing, so the chart section is
			// skipped rather than deferred.
			if ((Dataset.DatasetHeader.DatasetType != Jalvanor.Constants.NBM.teNBM.HST) &&
				(Dataset.DatasetHeader.DatasetType != Jalvanor.Constants.NBM.teNBM.TIM) && (Dataset.DatasetHeader.DatasetType != Jalvanor.Constants.NBM.teNBM.CON) &&
				(Dataset.DatasetHeader.DatasetType != Jalvanor.Constants.NBM.teNBM.LFT) &&
				(Dataset.DatasetHeader.DatasetType != Jalvanor.Constants.NBM.teNBM.LFS) &&
				(Dataset.DatasetHeader.DatasetType != Jalvanor.Constants.NBM.teNBM.LFP) &&
				(Dataset.DatasetHeader.DatasetType != Jalvanor.Constants.NBM.teNBM.WPH) &&
				(Dataset.DatasetHeader.DatasetType != Jalvanor.Constants.NBM.teNBM.DCT))
			{
				return false;
			}
			// The section is not drawn in landscape orientation and reports true instead.
			if (e.PageSettings.Landscape)
				return true;

			PrintPageHeader(Dataset, e, ref y, IsNewPage);

			// Needs mmTo1_100inch(110) plus 39.37 hundredths of an inch below y, above the bottom
			// margin; otherwise it returns true with only the page header drawn.
			if ((e.PageSettings.PrintableArea.Height - y - e.PageSettings.Margins.Bottom) < (mmTo1_100inch(110) + 39.37F))
			{
				return true;
			}

			PrintReportSectionHeader(CDictionary.GetDictionaryEntry("TVChartReportCaption"), e, ref y);

			// Grafik auf Basis des Datasets erzeugen
			using (Bitmap ChartBmp = CChartToBitmap.ExportDataset(Dataset))
			{
			// Grafik ausdrucken
			e.Graphics.DrawImage(ChartBmp, e.PageSettings.Margins.Left, y, ChartBmp.Width * 100f / ChartBmp.HorizontalResolution, ChartBmp.Height * 100f / ChartBmp.VerticalResolution);	// Mono ignores the bitmap's resolution
			}

			// The advance is a fixed mmTo1_100inch(120) and does not depend on the bitmap's actual
			// height.
			y += mmTo1_100inch(120);
			IsNewPage = false;
			return false;
		}

		#endregion
	}

	/// <summary>
	/// Lists each measurement parameter name with its value in two columns.
	/// </summary>
	public class CPrintReportGeneral : CPrintReportBase
	{
		#region CPrintReportBase Members

		public override bool IsPrintReportDesired
		{
			get
			{
				return CApplicationSettings.PrintReportMeasParams;
			}
		}

		public override int PrintOrder
		{
			get
			{
				return CApplicationSettings.PrintReportMeasParamsOrder;
			}
		}

		public override bool PrintReportPage(Jalvanor.Datasets.NBM.CDataset Dataset, System.Drawing.Printing.PrintPageEventArgs e, ref float y, ref bool IsNewPage)
		{
			PrintPageHeader(Dataset, e, ref y, IsNewPage);

			// The page header is drawn first; if this is not a fresh page, the method returns
			// true, so the parameter list only ever starts at the top of a new page.
			if (!IsNewPage)
				return true;

			PrintReportSectionHeader(CDictionary.GetDictionaryEntry("TVGeneralReportCaption"), e, ref y);

			// Must run before astrParamNames is read below, because the names array is shared
			// static state on CGeneralHelpers.
			CGeneralHelpers.FillArrayParamNames(Dataset);

			Font boldFont = new Font("Arial", 9, FontStyle.Underline);
			Font font = new Font("Arial", 9, FontStyle.Regular);

			// Every row uses the height of the first parameter name, so astrParamNames needs at
			// least one entry.
			SizeF LineHeight = e.Graphics.MeasureString(CGeneralHelpers.astrParamNames[0], font);

			string[] astrParamValues = CGeneralHelpers.FillArrayParamValues(Dataset);

			// Names start 15 mm and values 75 mm to the right of the left margin.
			float x1 = mmTo1_100inch(15) + e.PageSettings.Margins.Left;
			float x2 = mmTo1_100inch(75) + e.PageSettings.Margins.Left;

			for(int i=0;i<CGeneralHelpers.astrParamNames.Length;i++)
			{
				e.Graphics.DrawString(CGeneralHelpers.astrParamNames[i], font, Brushes.Black, x1, y);
				// If the values array is shorter than the names array, the remaining names are
				// printed without a value.
				if(i<astrParamValues.Length)
					e.Graphics.DrawString(astrParamValues[i], font, Brushes.Black, x2, y);
				y += LineHeight.Height;
			}

			boldFont.Dispose();
			font.Dispose();

			IsNewPage = false;

			return false;
		}

		#endregion
	}

	/// <summary>
	/// Prints up to three boxed blocks: device and probe data with calibration due dates, the
	/// location with GPS data, and the text comment, each controlled by its own setting.
	/// </summary>
	public class CPrintReportInfo : Jalvanor.NBM_TS.CPrintReportBase
	{
		#region CPrintReportBase Members

		public override bool IsPrintReportDesired
		{
			get
			{
				// The section counts as wanted when any one of the four info settings is on.
				return CApplicationSettings.PrintReportDeviceInfo ||
						CApplicationSettings.PrintReportCalDueDate ||
						CApplicationSettings.PrintReportLocation ||
						CApplicationSettings.PrintReportComment;
			}
		}

		public override int PrintOrder
		{
			get
			{
				return CApplicationSettings.PrintReportInfoOrder;
			}
		}

		/// <summary>
		/// fRetVal is never changed, so after the space check passes the method always returns
		/// false.
		/// </summary>
		public override bool PrintReportPage(Jalvanor.Datasets.NBM.CDataset Dataset, System.Drawing.Printing.PrintPageEventArgs e, ref float y, ref bool IsNewPage)
		{
			bool fRetVal = false;

			if (e.PageSettings.Landscape)
				return true;

			PrintPageHeader(Dataset, e, ref y, IsNewPage);

			// Requires mmTo1_100inch(65) plus 39.37 hundredths of an inch of free space, otherwise
			// it defers with true.
			if ((e.PageSettings.PrintableArea.Height - y - e.PageSettings.Margins.Bottom) < (mmTo1_100inch(65) + 39.37F))
			{
				return true;
			}

			PrintReportSectionHeader(CDictionary.GetDictionaryEntry("TVInfoReportCaption"), e, ref y);

			// Each printed block clears IsNewPage, and the extra 10 mm gap below is added only
			// when at least one block was printed.
			if (CApplicationSettings.PrintReportDeviceInfo ||
				CApplicationSettings.PrintReportCalDueDate )
			{
				PrintReportDeviceInfos(Dataset, e, ref y);
				IsNewPage = false;
			}

			if (CApplicationSettings.PrintReportLocation)
			{
				PrintReportLocation(Dataset, e, ref y);
				IsNewPage = false;
			}

			if (CApplicationSettings.PrintReportComment)
			{
				PrintReportTextComment(Dataset, e, ref y);
				IsNewPage = false;
			}

			if (!IsNewPage)
				y += mmTo1_100inch(10);

			return fRetVal;
		}

		/// <summary>
		/// Draws two rows in three equal columns: device model and serial, probe model and serial,
		/// and optionally the frequency, with values placed dynWidth right of their column's left
		/// edge.
		/// </summary>
		private void PrintReportDeviceInfos( Jalvanor.Datasets.NBM.CDatasetHeader dsh, System.Drawing.Printing.PrintPageEventArgs e, ref float y, Font font, float r1_3Width)
		{
			string measDevice = CDictionary.GetDictionaryEntry("labelDSHeaderModel");
			string measSerialNo = CDictionary.GetDictionaryEntry("labelDSHeaderSN");

			SizeF MesDeviceSize;
			SizeF SerialNoSize;

			MesDeviceSize = e.Graphics.MeasureString(measDevice, font);
			SerialNoSize = e.Graphics.MeasureString(measSerialNo, font);

			float dynWidth;

			// dynWidth is the wider of the two labels plus 4 mm, so both values in a column line
			// up after the longer label.
			if (MesDeviceSize.Width > SerialNoSize.Width)
				dynWidth = MesDeviceSize.Width + mmTo1_100inch(4);
			else
				dynWidth = SerialNoSize.Width + mmTo1_100inch(4);

			// Each box is two text lines high, one for the model row and one for the serial row.
			for (int i = 0; i < 3; i++)
				e.Graphics.DrawRectangle(Pens.Black,
				e.PageSettings.Margins.Left + r1_3Width * (i),
				y,
				r1_3Width,
				MesDeviceSize.Height * 2);

			e.Graphics.DrawString(measDevice,
				font,
				Brushes.Black,
				e.PageSettings.Margins.Left,
				y);

			e.Graphics.DrawString(dsh.DeviceProductName,
				font,
				Brushes.Black,
				e.PageSettings.Margins.Left + dynWidth,
				y);

			e.Graphics.DrawString(measSerialNo,
				font,
				Brushes.Black,
				e.PageSettings.Margins.Left,
				y + MesDeviceSize.Height);

			e.Graphics.DrawString(dsh.DeviceSerialNumber,
				font,
				Brushes.Black,
				e.PageSettings.Margins.Left + dynWidth,
				y + MesDeviceSize.Height);

			e.Graphics.DrawString(measDevice,
				font,
				Brushes.Black,
				e.PageSettings.Margins.Left + r1_3Width,
				y);

			e.Graphics.DrawString(dsh.ProbeProductName,
				font,
				Brushes.Black,
				e.PageSettings.Margins.Left + r1_3Width + dynWidth,
				y);

			e.Graphics.DrawString(measSerialNo,
				font,
				Brushes.Black,
				e.PageSettings.Margins.Left + r1_3Width,
				y + MesDeviceSize.Height);

			e.Graphics.DrawString(dsh.ProbeSerialNumber,
				font,
				Brushes.Black,
				e.PageSettings.Margins.Left + r1_3Width + dynWidth,
				y + MesDeviceSize.Height);

			// The third column is measured with its own label, so its value offset is independent
			// of the first two columns.
			measDevice = CDictionary.GetDictionaryEntry("labelDSHeaderFreq");
			MesDeviceSize = e.Graphics.MeasureString( measDevice, font);

			dynWidth = MesDeviceSize.Width + mmTo1_100inch(4);

			// The frequency is shown for frequency correction, or for an applied standard only
			// with the SimpleMeasurement or ExtensibleMeasurement types; this matches the heading
			// logic in the caller below.
			if ( dsh.IsFrequencyCorrection)
			{
				e.Graphics.DrawString(measDevice,
					font,
					Brushes.Black,
					e.PageSettings.Margins.Left + r1_3Width * 2,
					y);

				measDevice = CSharedObjects.FreqToVariableTriadString( dsh.Frequency );

				e.Graphics.DrawString(measDevice,
					font,
					Brushes.Black,
					e.PageSettings.Margins.Left + r1_3Width * 2 + dynWidth,
					y);
			}
			else if ( dsh.IsApplyStandard )
			{
				if (dsh.DatasetType == Jalvanor.Constants.NBM.teNBM.SimpleMeasurement ||
					dsh.DatasetType == Jalvanor.Constants.NBM.teNBM.ExtensibleMeasurement)
				{
				e.Graphics.DrawString(measDevice,
					font,
					Brushes.Black,
					e.PageSettings.Margins.Left + r1_3Width * 2,
					y);
				measDevice = CSharedObjects.FreqToVariableTriadString( dsh.Frequency );

				e.Graphics.DrawString(measDevice,
					font,
					Brushes.Black,
					e.PageSettings.Margins.Left + r1_3Width * 2 + dynWidth,
					y);
				}
			}

			// MesDeviceSize now holds the frequency label size, but it is measured with the same
			// font, so the advance is still two lines.
			y += 2 * MesDeviceSize.Height;
		}

		/// <summary>
		/// Draws the device and probe calibration due dates in the first two of three boxed
		/// columns, label above value, formatted with CApplicationSettings.DateFormat.
		/// </summary>
		private void PrintReportCalDueDate( Jalvanor.Datasets.NBM.CDatasetHeader dsh, System.Drawing.Printing.PrintPageEventArgs e, ref float y, Font font, float r1_3Width)
		{
			string calDueDate = CDictionary.GetDictionaryEntry("labelDSHeaderCalDueDate");
			string strDT;

			SizeF MesDeviceSize;

			MesDeviceSize = e.Graphics.MeasureString(calDueDate, font);

			for (int i = 0; i < 3; i++)
				e.Graphics.DrawRectangle(Pens.Black,
				e.PageSettings.Margins.Left + r1_3Width * (i),
				y,
				r1_3Width,
				MesDeviceSize.Height * 2);

			strDT = dsh.DeviceCalDueDate.ToString( CApplicationSettings.DateFormat, CSharedObjects.DateTimeFormatInfo );

			e.Graphics.DrawString(calDueDate,
				font,
				Brushes.Black,
				e.PageSettings.Margins.Left,
				y);

			e.Graphics.DrawString(strDT,
				font,
				Brushes.Black,
				e.PageSettings.Margins.Left,
				y + MesDeviceSize.Height);

			strDT = dsh.ProbeCalDueDate.ToString( CApplicationSettings.DateFormat, CSharedObjects.DateTimeFormatInfo );

			e.Graphics.DrawString(calDueDate,
				font,
				Brushes.Black,
				e.PageSettings.Margins.Left + r1_3Width,
				y);

			e.Graphics.DrawString(strDT,
				font,
				Brushes.Black,
				e.PageSettings.Margins.Left + r1_3Width,
				y + MesDeviceSize.Height);

			y += 2 * MesDeviceSize.Height;
		}

		/// <summary>
		/// Draws the boxed heading row (device, probe, and the frequency heading when applicable),
		/// then the detail rows selected by the two settings, then a 7 mm gap.
		/// </summary>
		private void PrintReportDeviceInfos(Jalvanor.Datasets.NBM.CDataset Dataset, System.Drawing.Printing.PrintPageEventArgs e, ref float y)
		{
			string labelCaption;

			SizeF LineHeight;

			Font boldFont = new Font("Arial", 9, FontStyle.Bold);

			Jalvanor.Datasets.NBM.CDatasetHeader dsh = Dataset.DatasetHeader;

			// Example: a width of 827 with 100 left and right margins gives (827 - 200) / 3 = 209
			// per column.
			float r1_3Width = e.PageSettings.PrintableArea.Width - e.PageSettings.Margins.Left - e.PageSettings.Margins.Right;
			r1_3Width /= 3;

			labelCaption = CDictionary.GetDictionaryEntry("labelDSHeaderDevice");
			LineHeight = e.Graphics.MeasureString(labelCaption, boldFont);

			for (int i = 0; i < 3; i++)
				e.Graphics.DrawRectangle(Pens.Black,
				e.PageSettings.Margins.Left + r1_3Width * (i),
				y,
				r1_3Width,
				LineHeight.Height);

			e.Graphics.DrawString(labelCaption,
				boldFont,
				Brushes.Black,
				e.PageSettings.Margins.Left,
				y);

			labelCaption = CDictionary.GetDictionaryEntry("labelDSHeaderProbe");

			e.Graphics.DrawString(labelCaption,
				boldFont,
				Brushes.Black,
				e.PageSettings.Margins.Left + r1_3Width,
				y);

			// The frequency heading follows the same conditions as the frequency value, so heading
			// and value appear together.
			if (CApplicationSettings.PrintReportDeviceInfo)
			{
				if ( dsh.IsFrequencyCorrection )
				{
					labelCaption = CDictionary.GetDictionaryEntry("labelDSHeaderFreqCorr");

					e.Graphics.DrawString(labelCaption,
						boldFont,
						Brushes.Black,
						e.PageSettings.Margins.Left + r1_3Width * 2,
						y);
				}
				else if (dsh.IsApplyStandard)
				{
					if (dsh.DatasetType == Jalvanor.Constants.NBM.teNBM.SimpleMeasurement ||
						dsh.DatasetType == Jalvanor.Constants.NBM.teNBM.ExtensibleMeasurement)
					{
						labelCaption = CDictionary.GetDictionaryEntry("labelDSHeaderFreqStnd");

						e.Graphics.DrawString(labelCaption,
							boldFont,
							Brushes.Black,
							e.PageSettings.Margins.Left + r1_3Width * 2,
							y);
					}
				}
			}

			y += LineHeight.Height;

			if (CApplicationSettings.PrintReportDeviceInfo)
			{
				// The bold font and column width are shared with both detail methods so all rows
				// align.
				PrintReportDeviceInfos(dsh, e, ref y, boldFont, r1_3Width);
			}
			if (CApplicationSettings.PrintReportCalDueDate)
			{
				PrintReportCalDueDate(dsh, e, ref y, boldFont, r1_3Width);
			}

			y += mmTo1_100inch(7);

			boldFont.Dispose();
		}

		/// <summary>
		/// Draws two half-width boxed columns: the address on the left, and the altitude, latitude
		/// and longitude on the right when the header has GPS data.
		/// </summary>
		private void PrintReportLocation(Jalvanor.Datasets.NBM.CDataset Dataset, System.Drawing.Printing.PrintPageEventArgs e, ref float y)
		{
			string labelCaption;
			String str;

			SizeF LineHeight;
			SizeF AddressSize;

			Font boldFont = new Font("Arial", 9, FontStyle.Bold);
			StringFormat strFormat = new StringFormat();

			// With Far alignment and a point origin, text ends at the given x, so the GPS values
			// are right-aligned 50 mm into the right column.
			strFormat.Alignment = StringAlignment.Far;
			float posRightAlignment = 50;

			Jalvanor.Datasets.NBM.CDatasetHeader dsh = Dataset.DatasetHeader;

			bool fIsLocationInHeader = dsh.HasGPS;

			float r1_2Width = e.PageSettings.PrintableArea.Width - e.PageSettings.Margins.Left - e.PageSettings.Margins.Right;
			r1_2Width /= 2;

			labelCaption = CDictionary.GetDictionaryEntry("labelDSInfoLocation");
			LineHeight = e.Graphics.MeasureString(labelCaption, boldFont);

			AddressSize = e.Graphics.MeasureString(Dataset.Address, boldFont);

			// The address box is at least two lines high because latitude and longitude take two
			// lines beside it.
			if (AddressSize.Height < LineHeight.Height * 2)
				AddressSize.Height = LineHeight.Height * 2;

			for (int i = 0; i < 2; i++)
			{
				e.Graphics.DrawRectangle(Pens.Black,
				e.PageSettings.Margins.Left + r1_2Width * (i),
				y,
				r1_2Width,
				LineHeight.Height);

				e.Graphics.DrawRectangle(Pens.Black,
				e.PageSettings.Margins.Left + r1_2Width * (i),
				y + LineHeight.Height,
				r1_2Width,
				AddressSize.Height);
			}

			e.Graphics.DrawString(labelCaption,
				boldFont,
				Brushes.Black,
				e.PageSettings.Margins.Left,
				y);

			labelCaption = CDictionary.GetDictionaryEntry("labelDSHeaderLocation");

			// The altitude string is built in every case but drawn only when there is GPS data and
			// a valid altitude.
			str = CSharedObjects.GPSAltitudeToString(Dataset.DatasetHeader.GPSAltitude,
				CApplicationSettings.GPSAltitudeUnit) + CDictionary.GetDictionaryEntry("labelDSHeaderAltitude");

			e.Graphics.DrawString(labelCaption,
				boldFont,
				Brushes.Black,
				e.PageSettings.Margins.Left + r1_2Width,
				y);

			if (fIsLocationInHeader)
			{
				if (dsh.HasValidGPSAltitude)
				{
					e.Graphics.DrawString(str,
						boldFont,
						Brushes.Black,
						e.PageSettings.Margins.Left + r1_2Width + mmTo1_100inch(posRightAlignment),
						y,
						strFormat);
				}
			}

			y += LineHeight.Height;

			// Example: with an empty address the left box stays blank but keeps its two-line
			// minimum height.
			if (Dataset.Address != string.Empty)
			{
				e.Graphics.DrawString(Dataset.Address,
					boldFont,
					Brushes.Black,
					e.PageSettings.Margins.Left,
					y);
			}

			if (fIsLocationInHeader)
			{
				labelCaption = CDictionary.GetDictionaryEntry("labelDSHeaderLatitude");
				str = CDictionary.GetDictionaryEntry("labelDSHeaderLongitude");

				e.Graphics.DrawString(labelCaption,
					boldFont,
					Brushes.Black,
					e.PageSettings.Margins.Left + r1_2Width,
					y);

				e.Graphics.DrawString(str,
					boldFont,
					Brushes.Black,
					e.PageSettings.Margins.Left + r1_2Width,
					y + LineHeight.Height);

				float x = e.PageSettings.Margins.Left + r1_2Width;
				x += mmTo1_100inch(posRightAlignment);

				labelCaption = CSharedObjects.LatitudeValueToString(dsh.GPSLatitude,
					CApplicationSettings.GPSFormat);
				str = CSharedObjects.LongitudeValueToString(dsh.GPSLongitude,
					CApplicationSettings.GPSFormat);

				e.Graphics.DrawString(labelCaption,
					boldFont,
					Brushes.Black,
					x,
					y,
					strFormat);

				e.Graphics.DrawString(str,
					boldFont,
					Brushes.Black,
					x,
					y + LineHeight.Height,
					strFormat);
			}
			// y advances by the address box height, which already covers the latitude and
			// longitude lines.
			y += (AddressSize.Height + mmTo1_100inch(7));

			strFormat.Dispose();
			boldFont.Dispose();
		}

		/// <summary>
		/// Draws a full-width heading box, then the comment wrapped inside a box whose height
		/// follows the measured text.
		/// </summary>
		private void PrintReportTextComment(Jalvanor.Datasets.NBM.CDataset Dataset, System.Drawing.Printing.PrintPageEventArgs e, ref float y)
		{
			StringFormat strFormat = new StringFormat();
			Font boldFont = new Font("Arial", 9, FontStyle.Bold);

			float fw = e.PageSettings.PrintableArea.Width - e.PageSettings.Margins.Left - e.PageSettings.Margins.Right;
			// Wrapping is measured against the full printable width and at most mmTo1_100inch(100)
			// of height; text beyond that is neither measured nor drawn.
			SizeF layoutSize = new SizeF(fw,mmTo1_100inch(100));

			string labelCaption = CDictionary.GetDictionaryEntry("labelDSInfoComment");

			int charsFitted, linesFilled;
			SizeF LineHeight = e.Graphics.MeasureString(labelCaption, boldFont);
			SizeF commentSize = e.Graphics.MeasureString(Dataset.TextComment, boldFont, layoutSize, strFormat, out charsFitted, out linesFilled);

			// With fewer than two wrapped lines the box is two label heights tall, so an empty or
			// one-line comment still gets the same box.
			if(linesFilled<2)
				commentSize.Height = 2 * LineHeight.Height;

			e.Graphics.DrawRectangle(Pens.Black,
				e.PageSettings.Margins.Left,
				y,
				fw,
				LineHeight.Height);

			e.Graphics.DrawString(labelCaption,
				boldFont,
				Brushes.Black,
				e.PageSettings.Margins.Left,
				y);

			y += LineHeight.Height;

			// The text is drawn into the full layout rectangle while the frame uses the measured
			// height, so both come from the same wrapping.
			RectangleF layoutRect = new RectangleF(new PointF(e.PageSettings.Margins.Left,y),layoutSize);
			e.Graphics.DrawRectangle(Pens.Black,
				e.PageSettings.Margins.Left,
				y,
				fw,
				commentSize.Height);

			e.Graphics.DrawString(Dataset.TextComment,
				boldFont,
				Brushes.Black,
				layoutRect,
				strFormat);

			y += (commentSize.Height + mmTo1_100inch(7));

			boldFont.Dispose();
			strFormat.Dispose();
		}

		#endregion
	}

	/// <summary>
	/// Prints up to four dataset images, one below another, scaled to the page width and continuing
	/// on later pages when they do not fit.
	/// </summary>
	public class CPrintReportPictures : Jalvanor.NBM_TS.CPrintReportBase
	{
		/// <summary>
		/// Index of the next image slot to print; it survives between calls so a later page resumes
		/// where the previous one stopped.
		/// </summary>
		private int m_nPrintReportImageIndex;

		#region CPrintReportBase Members

		public override bool IsPrintReportDesired
		{
			get
			{
				return CApplicationSettings.PrintReportPictures;
			}
		}

		public override int PrintOrder
		{
			get
			{
				return CApplicationSettings.PrintReportPicturesOrder;
			}
		}

		public override bool PrintReportPage(Jalvanor.Datasets.NBM.CDataset Dataset, System.Drawing.Printing.PrintPageEventArgs e, ref float y, ref bool IsNewPage)
		{
			if (!Dataset.HasImages)
				return false;

			if (e.PageSettings.Landscape)
				return true;

			PrintPageHeader(Dataset, e, ref y, IsNewPage);

			float fw = e.PageSettings.PrintableArea.Width - e.PageSettings.Margins.Left - e.PageSettings.Margins.Right;

			// Slots run from 0 to 3; GetImage returning null skips a slot.
			int i = m_nPrintReportImageIndex;
			for (; i < 4; i++)
			{
				Image image = Dataset.GetImage(i);
				if (image != null)
				{
					// Size in hundredths of an inch from pixels and DPI; example: 2400 px at 200
					// DPI gives 1200, and with fw = 750 the scale is 0.625, giving 750.
					float iw = image.Width * 100;
					iw /= image.HorizontalResolution;
					float ih = image.Height * 100;
					ih /= image.VerticalResolution;

					float scale;
					if (iw > fw)
						scale = fw / iw;
					else
						scale = 1;

					iw *= scale;
					ih *= scale;

					float fh;
					// Before the first image, 39.37 hundredths of an inch are reserved for the
					// section header that is still to be drawn.
					if (m_fFirstImage)
						fh = e.PageSettings.PrintableArea.Height - e.PageSettings.Margins.Bottom - 39.37F - y;
					else
						fh = e.PageSettings.PrintableArea.Height - e.PageSettings.Margins.Bottom - y;
					if (ih > fh)
					{
						// An image that is too tall is moved to the next page unless the page is
						// fresh; on a fresh page it is shrunk to fit instead, so the loop cannot
						// stall.
						if (!IsNewPage)
							break;
						scale = fh / ih;
						iw *= scale;
						ih *= scale;
					}

					// The section header is drawn only once, just before the first image that is
					// actually printed.
					if (m_fFirstImage)
					{
						PrintReportSectionHeader(CDictionary.GetDictionaryEntry("TVPicturesReportCaption"), e, ref y);
						m_fFirstImage = false;
					}
					e.Graphics.DrawImage(image, e.PageSettings.Margins.Left, y, iw, ih);
					IsNewPage = false;
					y += (ih + mmTo1_100inch(7));
				}
			}

			// All slots done: reset the index and the first-image flag so the next dataset starts
			// cleanly, and add a 23 mm gap if anything was printed.
			if (i == 4)
			{
				if (!m_fFirstImage)
					y += mmTo1_100inch(23);

				m_nPrintReportImageIndex = 0;
				m_fFirstImage = true;
				return false;
			}
			else
			{
				// Remember the slot that did not fit and return true so it is retried on the next
				// page.
				m_nPrintReportImageIndex = i;
				return true;
			}
		}
		/// <summary>
		/// True until the first image of this section is drawn; it also selects the reduced height
		/// limit used before the header exists.
		/// </summary>
		private bool m_fFirstImage = true;
		#endregion
	}
}
