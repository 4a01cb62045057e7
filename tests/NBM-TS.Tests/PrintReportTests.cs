using System;
using System.Collections.Generic;
using System.Drawing.Printing;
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
	/// in its document: nothing is printed). Mono's page settings need an installed printer queue
	/// (tools/setup-pdf-printer.sh); no job reaches it.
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

		/// <summary>prints the report of the dataset with the paper; returns the page count or the message the program showed</summary>
		private static object Report(CDataset Dataset, string Paper)
		{
			PageSettings Page = CSharedObjects.PrinterSettings.DefaultPageSettings;
			PaperSize Saved = Page.PaperSize;
			Page.PaperSize = CSharedObjects.PrinterSettings.PaperSizes.Cast<PaperSize>().First(p => p.PaperName == Paper);
			FieldInfo Doc = typeof(CTVCDataBaseLoggerHelper).GetField("m_PDReport", BindingFlags.NonPublic | BindingFlags.Static);
			PreviewPrintController Pages = new PreviewPrintController();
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
			return Pages.GetPreviewPageInfo().Length;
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
				Assert.Equal(2, Report(ds, "US Letter"));
			}
			finally
			{
				CApplicationSettings.PrintReportDeviceInfo = fInfo; CApplicationSettings.PrintReportTableValues = fValues;
				CApplicationSettings.PrintReportGraphic = fChart; CApplicationSettings.PrintReportMeasParams = fGeneral;
				CApplicationSettings.PrintReportCalDueDate = fCal; CApplicationSettings.PrintReportLocation = fLoc;
				CApplicationSettings.PrintReportComment = fComment; CApplicationSettings.PrintReportPictures = fPictures;
			}
		}
	}
}
