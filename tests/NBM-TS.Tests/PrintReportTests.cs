using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Drawing;
using System.Drawing.Printing;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using Xunit;
using Jalvanor.Constants.NBM;
using Jalvanor.Datasets.NBM;
using Jalvanor.NBM_TS;

namespace NBM_TS.Tests
{
	/// <summary>
	/// The report of CTVCDataBaseLoggerHelper.PrintReport rendered into pages in memory (a PreviewPrintController
	/// in its document: nothing is printed) or printed by Mono into a PostScript file. Mono's page settings need an installed
	/// printer queue (tools/setup-pdf-printer.sh); only the printed report reaches it (Mono sends the file as a job too).
	/// </summary>
	public class PrintReportTests
	{
		private static CDataset NewHST()
		{
			CDatasetHeaderHST h = new CDatasetHeaderHST();
			h.DatasetFineType = teNBM.HST;
			h.DeviceProductName = "Jalvanor 550";
			h.DeviceSerialNumber = "S-00142";
			h.StoringDateTime = new DateTime(2025, 3, 12, 10, 2, 30);
			h.ProbeProductName = "JP-30 E-field probe";
			h.ProbeSerialNumber = "P-0815";
			h.StandardName = "---";
			h.AutoZeroInterval = "OFF";
			h.Unit = teNBM.V_m;
			h.SampleRate = 8;
			h.HistoryTimeScale = 6;
			List<CSubDataset> Subs = new List<CSubDataset>();
			for (int i = 0; i < 3; i++)
				Subs.Add(new CSubDatasetHST { RssMin = 0.5f + i, RssAvg = 1.5f + i, RssMax = 2.5f + i, ZeroingFlag = teNBM.OFF });
			CDataset ds = new CDataset(h, Subs);
			CValuesChartHelpers.AssignDatasetZoom100Percent(ds);
			CValuesChartHelpers.ResetTempValues(ds.DatasetHeader);
			return ds;
		}

		/// <summary>prints the report of the dataset with the paper (into the pages in memory unless another controller is given); returns the page count or the message the program showed</summary>
		private static object Report(CDataset Dataset, string Paper, PrintController Pages = null)
		{
			PageSettings Page = CSharedObjects.PrinterSettings.DefaultPageSettings;
			PaperSize Saved = Page.PaperSize;
			Page.PaperSize = CSharedObjects.PrinterSettings.PaperSizes.Cast<PaperSize>().First(p => p.PaperName == Paper);
			FieldInfo Doc = typeof(CTVCDataBaseLoggerHelper).GetField("m_PDReport", BindingFlags.NonPublic | BindingFlags.Static);
			Pages = Pages ?? new PreviewPrintController();
			if (Doc.GetValue(null) != null)
				((PrintDocument)Doc.GetValue(null)).PrintController = Pages;
			string strMessage = null;
			Timer t = new Timer { Interval = 100 };
			DateTime Deadline = DateTime.Now.AddSeconds(30);
			t.Tick += delegate
			{
				Form f = Application.OpenForms.Cast<Form>().FirstOrDefault(x => x is OKBox && !x.InvokeRequired);
				if (f != null)
				{
					strMessage = f.Controls.Find("labelText", true)[0].Text.Trim();
					f.Close();
				}
				else if (DateTime.Now > Deadline)
					foreach (Form Open in Application.OpenForms.Cast<Form>().Where(x => !x.InvokeRequired).ToArray())
						Open.Close();
			};
			t.Start();
			try
			{
				CTVCDataBaseLoggerHelper.PrintReport(delegate(bool Reset) { return Reset ? Dataset : null; }, false);
			}
			finally
			{
				t.Dispose();
				Page.PaperSize = Saved;
			}
			if (strMessage != null)
				return strMessage;
			Assert.NotNull(Doc.GetValue(null));
			return Pages.IsPreview ? ((PreviewPrintController)Pages).GetPreviewPageInfo().Length : 0;
		}

		/// <summary>mean difference of the pages' brightness in blocks of 10 x 10 pixels (0: same ink in each block, 1: black against white)</summary>
		private static double Difference(Bitmap a, Bitmap b)
		{
			double[,] adBlocks = new double[a.Width / 10 + 1, a.Height / 10 + 1];
			for (int x = 0; x < Math.Min(a.Width, b.Width); x++)
				for (int y = 0; y < Math.Min(a.Height, b.Height); y++)
					adBlocks[x / 10, y / 10] += a.GetPixel(x, y).GetBrightness() - b.GetPixel(x, y).GetBrightness();
			return adBlocks.Cast<double>().Sum(d => Math.Abs(d)) / adBlocks.Length / 100;
		}

		[Fact]
		public void ReportHasAPagePerSelectedPartAndRefusesOtherPaper()
		{
			CDictionary.CreateDefaultDictionary();
			CDictionary.VariableDictionary = new Dictionary<string, string>();
			bool fInfo = CApplicationSettings.PrintReportDeviceInfo, fValues = CApplicationSettings.PrintReportTableValues,
				fChart = CApplicationSettings.PrintReportGraphic, fGeneral = CApplicationSettings.PrintReportMeasParams,
				fCal = CApplicationSettings.PrintReportCalDueDate, fLoc = CApplicationSettings.PrintReportLocation,
				fComment = CApplicationSettings.PrintReportComment, fPictures = CApplicationSettings.PrintReportPictures;
			try
			{
				CDataset ds = NewHST();
				Assert.Equal(CDictionary.GetDictionaryEntry("PrintReportPaperSize"), Report(ds, "A3"));
				// the document exists now: the next reports are rendered in memory
				CApplicationSettings.PrintReportCalDueDate = CApplicationSettings.PrintReportLocation = CApplicationSettings.PrintReportComment = false;
				CApplicationSettings.PrintReportPictures = CApplicationSettings.PrintReportDeviceInfo = CApplicationSettings.PrintReportTableValues = false;
				CApplicationSettings.PrintReportGraphic = false;
				CApplicationSettings.PrintReportMeasParams = true;
				Assert.Equal(1, Report(ds, "A4"));
				CApplicationSettings.PrintReportDeviceInfo = true;
				PreviewPrintController Preview = new PreviewPrintController();
				Assert.Equal(2, Report(ds, "US Letter", Preview));
				// printed by Mono, the first page holds its text where the preview has it (on the paper, by the table's lines)
				string strFile = Path.Combine(Path.GetTempPath(), "nbm-report-" + Guid.NewGuid().ToString("N"));
				CSharedObjects.PrinterSettings.PrintToFile = true;
				CSharedObjects.PrinterSettings.PrintFileName = strFile + ".ps";
				Assert.Equal(0, Report(ds, "US Letter", new StandardPrintController()));
				Process.Start("gs", "-q -sDEVICE=pnggray -r100 -dLastPage=1 -o " + strFile + ".png " + strFile + ".ps").WaitForExit();
				using (Bitmap Printed = new Bitmap(strFile + ".png"))
					Assert.InRange(Difference((Bitmap)Preview.GetPreviewPageInfo()[0].Image, Printed), 0, 0.005);
				File.Delete(strFile + ".ps");
				File.Delete(strFile + ".png");
			}
			finally
			{
				CSharedObjects.PrinterSettings.PrintToFile = false;
				CApplicationSettings.PrintReportDeviceInfo = fInfo; CApplicationSettings.PrintReportTableValues = fValues;
				CApplicationSettings.PrintReportGraphic = fChart; CApplicationSettings.PrintReportMeasParams = fGeneral;
				CApplicationSettings.PrintReportCalDueDate = fCal; CApplicationSettings.PrintReportLocation = fLoc;
				CApplicationSettings.PrintReportComment = fComment; CApplicationSettings.PrintReportPictures = fPictures;
			}
		}
	}
}
