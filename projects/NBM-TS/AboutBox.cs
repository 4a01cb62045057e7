/*
 * Builds the program's About dialog and two CSV exporters for measurement datasets. The dialog is
 * created once, on the first call to ShowDialogStatic. It keeps that one instance and shows it
 * modally again on later calls. CCSVExportGeneral writes the dataset's parameter name/value rows,
 * then its location and comment, and for LFT or DCT datasets in grid view a median row.
 * CCSVExportValues first swaps the number format and three value formatters on CSharedObjects for
 * export variants. It then picks a per-type method from the dataset's fine type; that method gets
 * caption and value strings from CValuesHelpers, adds unit suffixes and passes them to one of
 * three writer helpers. The swapped state is restored in a finally block.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using System.Globalization;

namespace Jalvanor.NBM_TS
{
	public class AboutBox : Office2007FormCustom
	{
		/// <summary>
		/// Created on the first ShowDialogStatic call and reused after that, so the texts set in
		/// the constructor are computed only once per run. A modal dialog is hidden, not disposed,
		/// when it closes, which lets the same instance be shown again.
		/// </summary>
		private static AboutBox m_AboutBox;

		private DevComponents.DotNetBar.ButtonX buttonOK;
		private System.Windows.Forms.PictureBox pictureBoxLogo;
		private System.Windows.Forms.Label labelVersion;
		private System.Windows.Forms.Label labelCopyright;
		private System.Windows.Forms.Label labelProductName;
		
		// *** AboutBox - *** //
		public static DialogResult ShowDialogStatic()
		{
			if (m_AboutBox == null)
				m_AboutBox = new AboutBox();
			return m_AboutBox.ShowDialog();
		}		
		// *** AboutBox + *** //

		private AboutBox()
		{
			// Must run before anything else here, because it creates the controls that
			// AssignMultilingualTexts writes to.
			InitializeComponent();

			// Replaces the grey background that InitializeComponent sets. This works only because
			// it runs after InitializeComponent.
			this.BackColor = Color.White;
			AssignMultilingualTexts();
		}

		// *** AboutBox - *** //
		private void AssignMultilingualTexts()
		{
			this.Text = CDictionary.GetDictionaryEntry("AboutBoxTitle");
			// The dictionary key is the control's Name, "buttonOK", so renaming the control
			// changes which entry is looked up.
			this.buttonOK.Text = CDictionary.GetDictionaryEntry(buttonOK.Name);
			// Labels
			labelProductName.Text = "Jalvanor Broadband Field Meter - Transfer Software";
			labelVersion.Text = "NBM-TS Version " + CSharedObjects.AppVersion.ToString(3) + CSharedObjects.AppVersionExt;
			labelCopyright.Text = "Copyright © 2021 Jalvanor Instruments GmbH";
		}
		// *** AboutBox + *** //
		
		
		#region Windows Form Designer generated code
		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.IContainer components = null;

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			// Owned components are released only on an explicit Dispose, not on the finalizer
			// path. The base class is released in both cases.
			if( disposing )
			{
				if (components != null) 
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}

		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this.buttonOK = new DevComponents.DotNetBar.ButtonX();
			this.pictureBoxLogo = new System.Windows.Forms.PictureBox();
			this.labelVersion = new System.Windows.Forms.Label();
			this.labelCopyright = new System.Windows.Forms.Label();
			this.labelProductName = new System.Windows.Forms.Label();
			((System.ComponentModel.ISupportInitialize)(this.pictureBoxLogo)).BeginInit();
			this.SuspendLayout();
			// 
			// buttonOK
			// 
			this.buttonOK.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton;
			this.buttonOK.ColorScheme.DockSiteBackColorGradientAngle = 0;
			this.buttonOK.ColorTable = DevComponents.DotNetBar.eButtonColor.Orange;
			this.buttonOK.DialogResult = System.Windows.Forms.DialogResult.OK;
			this.buttonOK.Location = new System.Drawing.Point(147, 210);
			this.buttonOK.Name = "buttonOK";
			this.buttonOK.Size = new System.Drawing.Size(75, 23);
			this.buttonOK.TabIndex = 0;
			this.buttonOK.Text = "buttonOK";
			// 
			// pictureBoxLogo
			// 
			this.pictureBoxLogo.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
				| System.Windows.Forms.AnchorStyles.Left) 
				| System.Windows.Forms.AnchorStyles.Right)));
			this.pictureBoxLogo.Image = global::Jalvanor.Properties.Resources.JalvanorLogoBlack;
			this.pictureBoxLogo.Location = new System.Drawing.Point(12, 12);
			this.pictureBoxLogo.Name = "pictureBoxLogo";
			this.pictureBoxLogo.Size = new System.Drawing.Size(342, 108);
			this.pictureBoxLogo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage;
			this.pictureBoxLogo.TabIndex = 1;
			this.pictureBoxLogo.TabStop = false;
			// 
			// labelVersion
			// 
			this.labelVersion.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
			this.labelVersion.Location = new System.Drawing.Point(12, 157);
			this.labelVersion.Name = "labelVersion";
			this.labelVersion.Size = new System.Drawing.Size(344, 23);
			this.labelVersion.TabIndex = 2;
			this.labelVersion.Text = "labelVersion";
			this.labelVersion.TextAlign = System.Drawing.ContentAlignment.TopCenter;
			// 
			// labelCopyright
			// 
			this.labelCopyright.Location = new System.Drawing.Point(12, 182);
			this.labelCopyright.Name = "labelCopyright";
			this.labelCopyright.Size = new System.Drawing.Size(344, 23);
			this.labelCopyright.TabIndex = 2;
			this.labelCopyright.Text = "labelCopyright";
			this.labelCopyright.TextAlign = System.Drawing.ContentAlignment.TopCenter;
			// 
			// labelProductName
			// 
			this.labelProductName.Location = new System.Drawing.Point(12, 132);
			this.labelProductName.Name = "labelProductName";
			this.labelProductName.Size = new System.Drawing.Size(344, 23);
			this.labelProductName.TabIndex = 3;
			this.labelProductName.Text = "labelProductName";
			this.labelProductName.TextAlign = System.Drawing.ContentAlignment.TopCenter;
			// 
			// AboutBox
			// 
			this.AcceptButton = this.buttonOK;
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.BackColor = System.Drawing.Color.FromArgb(((System.Byte)(125)), ((System.Byte)(125)), ((System.Byte)(125)));
			this.CancelButton = this.buttonOK;
			this.ClientSize = new System.Drawing.Size(369, 244);
			this.Controls.Add(this.labelProductName);
			this.Controls.Add(this.labelCopyright);
			this.Controls.Add(this.labelVersion);
			this.Controls.Add(this.buttonOK);
			this.Controls.Add(this.pictureBoxLogo);
			this.ForeColor = System.Drawing.Color.Black;
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "AboutBox";
			this.ShowInTaskbar = false;
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
			this.Text = "AboutBox";
			((System.ComponentModel.ISupportInitialize)(this.pictureBoxLogo)).EndInit();
			this.ResumeLayout(false);

		}
		#endregion
		
	}

	/// <summary>
	/// Writes the dataset's general information as two-column rows, each a label, then the column
	/// separator, then the value.
	/// </summary>
	public class CCSVExportGeneral : CCSVExportBase
	{
		public override void ExportToCSV(Datasets.NBM.CDataset Dataset, System.IO.StreamWriter swCSV)
		{
			string strColumnSeparator = CApplicationSettings.ExportColumnSeparator;
			// This call returns nothing and fills the static CGeneralHelpers.astrParamNames
			// instead. It must come before that array is read below.
			CGeneralHelpers.FillArrayParamNames(Dataset);
			string[] astrParamValues = CGeneralHelpers.FillArrayParamValues(Dataset);
			// The loop is bounded by the number of names, so any values past the last name are
			// never written.
			int Length = CGeneralHelpers.astrParamNames.Length;
			for (int i = 0; i < Length; i++)
			{
				swCSV.Write(CGeneralHelpers.astrParamNames[i]);
				swCSV.Write(strColumnSeparator);
				if (i < astrParamValues.Length)
					swCSV.WriteLine(astrParamValues[i]);
			}		
			// CR and LF are turned into strings for String.Replace, which is used below to flatten
			// multi-line text.
			char chCR = '\r';
			char chLF = '\n';
			string strCR = chCR.ToString();
			string strLF = chLF.ToString();
			swCSV.Write(CDictionary.GetDictionaryEntry("labelDSInfoLocation"));
			swCSV.Write(strColumnSeparator);
			// Flattens a multi-line address into one CSV row. Each CR becomes a space and each LF
			// becomes a separator, so every address line gets its own column. With ";" as
			// separator, "Street 1\r\nTown" becomes "Street 1 ;Town".
			string strInternal = Dataset.Address.Replace(strCR, " ");
			strInternal = strInternal.Replace(strLF, strColumnSeparator);
			swCSV.WriteLine(strInternal);
			swCSV.Write(CDictionary.GetDictionaryEntry("labelDSInfoComment"));
			swCSV.Write(strColumnSeparator);
			strInternal = Dataset.TextComment.Replace(strCR, " ");
			strInternal = strInternal.Replace(strLF, strColumnSeparator);
			swCSV.WriteLine(strInternal);
			// evtl. Median
			if (Dataset.DatasetHeader.DatasetType == Jalvanor.Constants.NBM.teNBM.LFT
				&& Dataset.DatasetHeader.TempGraphResultsDisplay == Jalvanor.Constants.NBM.teNBM.gridLFTValues)
			{
				// This cast is valid because the condition just checked DatasetType == LFT. The
				// median row is added only when the dataset is shown with the gridLFTValues
				// display.
				Datasets.NBM.CDatasetHeaderLFT dsh = (Datasets.NBM.CDatasetHeaderLFT) Dataset.DatasetHeader;
				swCSV.Write(CDictionary.GetDictionaryEntry("label2DSValuesLFT"));
				swCSV.Write(strColumnSeparator);
				strInternal = CValuesHelpers.GetTableCaptionLFT_StringMedianVal(dsh);
				swCSV.WriteLine(strInternal);
			}
			// The DCT case uses the same label key, label2DSValuesLFT, and the same gridLFTValues
			// check as LFT. Only the header type and the median helper differ.
			if (Dataset.DatasetHeader.DatasetType == Jalvanor.Constants.NBM.teNBM.DCT
				&& Dataset.DatasetHeader.TempGraphResultsDisplay == Jalvanor.Constants.NBM.teNBM.gridLFTValues)
			{
				Datasets.NBM.CDatasetHeaderDCT dsh = (Datasets.NBM.CDatasetHeaderDCT) Dataset.DatasetHeader;
				swCSV.Write(CDictionary.GetDictionaryEntry("label2DSValuesLFT"));
				swCSV.Write(strColumnSeparator);
				strInternal = CValuesHelpers.GetTableCaptionDCT_StringMedianVal(dsh);
				swCSV.WriteLine(strInternal);
			}
			// Flushes so the whole block is in the stream before the caller writes anything more.
			swCSV.Flush();		
		}
	}

	/// <summary>
	/// Writes the measured values of one dataset as a caption row followed by one CSV row per value
	/// row. The column layout depends on the dataset's fine type.
	/// </summary>
	public class CCSVExportValues : CCSVExportBase
	{
		public override void ExportToCSV(Datasets.NBM.CDataset Dataset, System.IO.StreamWriter swCSV)
		{
			// *** set common formatting styles for export *** //
			NumberFormatInfo nfiSave;
			// The number format and the three formatters are static members shared with the rest
			// of the program. They are saved here so the finally block can put them back after
			// export.
			nfiSave = CSharedObjects.NumberFormatInfo;
			// A new NumberFormatInfo has culture-independent defaults. Only the decimal separator
			// is taken from the export settings, so the exported numbers do not depend on the
			// user's locale.
			CSharedObjects.NumberFormatInfo = new NumberFormatInfo();
			CSharedObjects.NumberFormatInfo.NumberDecimalSeparator = CApplicationSettings.ExportDecimalSeparator;
			CSharedObjects.TriadValueToStringDelegate delSaveTriadValueToString = CSharedObjects.TriadValueToString;
			CSharedObjects.PercentValueToStringDelegate delSavePercentValueToString = CSharedObjects.PercentValueToString;
			CSharedObjects.FreqToVariableTriadStringEHPDelegate delSaveFreqToVariableTriadStringEHP = CSharedObjects.FreqToVariableTriadStringEHP;
			// From here until the finally block, any code that formats through these shared
			// delegates uses the export variants.
			CSharedObjects.TriadValueToString = CSharedObjects.TriadValueExportToString;
			CSharedObjects.PercentValueToString = CSharedObjects.PercentValueExportToString;
			CSharedObjects.FreqToVariableTriadStringEHP = CSharedObjects.FreqToVariableTriadStringExportEHP;
			// *** export values *** //
			try
			{
			// Fine types not listed fall through with nothing written. Each shaped variant shares
			// the writer of its plain type.
			switch (Dataset.DatasetHeader.DatasetFineType)
			{
				case Jalvanor.Constants.NBM.teNBM.N1:		ExportToCSVDatasetN1(Dataset, swCSV);	break;
				case Jalvanor.Constants.NBM.teNBM.XYZ:		ExportToCSVDatasetXYZ(Dataset, swCSV);	break;
				case Jalvanor.Constants.NBM.teNBM.MON:		ExportToCSVDatasetMON(Dataset, swCSV);	break;
				case Jalvanor.Constants.NBM.teNBM.HST:		ExportToCSVDatasetHST(Dataset, swCSV);	break;
				case Jalvanor.Constants.NBM.teNBM.S1:		ExportToCSVDatasetS1(Dataset, swCSV);	break;
				case Jalvanor.Constants.NBM.teNBM.T1:		ExportToCSVDatasetT1(Dataset, swCSV);	break;
				case Jalvanor.Constants.NBM.teNBM.C1:		ExportToCSVDatasetC1(Dataset, swCSV);	break;
				case Jalvanor.Constants.NBM.teNBM.LF3:		ExportToCSVDatasetLF3(Dataset, swCSV);	break;
				case Jalvanor.Constants.NBM.teNBM.LFM:		ExportToCSVDatasetLFM(Dataset, swCSV);	break;
				case Jalvanor.Constants.NBM.teNBM.LFS:		ExportToCSVDatasetLFS(Dataset, swCSV);	break;
				case Jalvanor.Constants.NBM.teNBM.LFST:	ExportToCSVDatasetLFST(Dataset, swCSV);	break;
				case Jalvanor.Constants.NBM.teNBM.LFT:		ExportToCSVDatasetLFT(Dataset, swCSV);	break;
				case Jalvanor.Constants.NBM.teNBM.WPV:		ExportToCSVDatasetWPV(Dataset, swCSV);	break;
				// The last argument, fSubGPSDataAvailable, is true for WPH and false for WPH2. It
				// is passed only to the value-string builder.
				case Jalvanor.Constants.NBM.teNBM.WPH:		ExportToCSVDatasetWPH_WPH2(Dataset, swCSV, true);	break;
				case Jalvanor.Constants.NBM.teNBM.WPH2:	ExportToCSVDatasetWPH_WPH2(Dataset, swCSV, false);	break;
				case Jalvanor.Constants.NBM.teNBM.DC3:
				case Jalvanor.Constants.NBM.teNBM.DC3_SHAPED:
					ExportToCSVDatasetDC3(Dataset, swCSV);	break;
				case Jalvanor.Constants.NBM.teNBM.DCTD:
				case Jalvanor.Constants.NBM.teNBM.DCT_SHAPED:		
					ExportToCSVDatasetDCT(Dataset, swCSV);	break;
			}
			}
			finally
			{
			// *** restore the common styles *** //
			CSharedObjects.NumberFormatInfo = nfiSave;
			// Restored in finally, so a failed export does not leave the program formatting with
			// the export settings.
			CSharedObjects.TriadValueToString = delSaveTriadValueToString;
			CSharedObjects.PercentValueToString = delSavePercentValueToString;
			CSharedObjects.FreqToVariableTriadStringEHP = delSaveFreqToVariableTriadStringEHP;
			}
		}

		/// <summary>
		/// Returns a unit suffix with a leading space, such as " [unit]", for appending to a
		/// caption. A shaped probe always uses the PER unit; otherwise the header's TempUnit is
		/// used.
		/// </summary>
		private string GetUnitString(Datasets.NBM.CDatasetHeader dsh)
		{
			string strRetVal = " [";
			if (dsh.IsShapedProbe)
				strRetVal += CSharedObjects.GetUnitString(Jalvanor.Constants.NBM.teNBM.PER);
			else
				strRetVal += CSharedObjects.GetUnitString(dsh.TempUnit);
			strRetVal += "]";
			return strRetVal;
		}
		/// <summary>
		/// The frequency unit string is chosen from the header's Span, so captions match how
		/// frequencies are scaled for that span.
		/// </summary>
		private string GetUnitStringForFreqEHP(Datasets.NBM.CDatasetHeader dsh)
		{
			string strRetVal = " [" + CSharedObjects.GetUnitStringForFreqEHP(dsh.Span) + "]";
			return strRetVal;
		}

		#region Helper methods

		/// <summary>
		/// Merges table entries into the front of the caption row. With 2 table entries and 5
		/// captions it writes "t0;t1;c2;c3;c4", so captions 0 and 1 are replaced by table entries.
		/// When both arrays have the same length, the table entries alone form the row.
		/// </summary>
		private void ExportToCSVDatasetHelper03(string[] astrTable, string[] astrCaptions, string[][] astrValues, System.IO.StreamWriter swCSV)
		{
			// Trennzeichen aus den Einstellungen holen
			string strColumnSeparator = CApplicationSettings.ExportColumnSeparator;
			// Declared outside the loop because the caption loop starts at the index where the
			// table loop stopped.
			int Index=0;
			int jjj=0;
			for (Index = 0; Index < astrTable.Length; Index++) 
				if(Index == astrTable.Length-1 && astrTable.Length == astrCaptions.Length)
					swCSV.WriteLine(astrTable[Index]); 
				else
				{
					swCSV.Write(astrTable[Index]); 
					swCSV.Write(strColumnSeparator);
				}
			for(jjj = Index; jjj < astrCaptions.Length; jjj++)
				if(jjj == astrCaptions.Length-1)
					swCSV.WriteLine(astrCaptions[jjj]); 
				else
				{
					swCSV.Write(astrCaptions[jjj]); 
					swCSV.Write(strColumnSeparator);
				}
					
			// Each inner array becomes one line, with separators between cells and a line end
			// after the last. An empty row writes nothing.
			foreach (string[] strVal in astrValues)
				for (int i = 0; i < strVal.Length; i++)
					if(i == strVal.Length-1)
						swCSV.WriteLine(strVal[i]); 
					else
					{
						swCSV.Write(strVal[i]); 
						swCSV.Write(strColumnSeparator);
					}
			swCSV.Flush();
		}
		
		/// <summary>
		/// Writes the first six table entries as three label/value lines, then the normal caption
		/// and value block. The table array must hold at least six entries.
		/// </summary>
		private void ExportToCSVDatasetHelper02(string[] astrTable, string[] astrCaptions, string[][] astrValues, System.IO.StreamWriter swCSV)
		{
			// Trennzeichen aus den Einstellungen holen
			string strColumnSeparator = CApplicationSettings.ExportColumnSeparator;

			swCSV.Write(astrTable[0]); 
			swCSV.Write(strColumnSeparator);
			swCSV.WriteLine(astrTable[1]);
			swCSV.Write(astrTable[2]); 
			swCSV.Write(strColumnSeparator);
			swCSV.WriteLine(astrTable[3]);
			swCSV.Write(astrTable[4]); 
			swCSV.Write(strColumnSeparator);
			swCSV.WriteLine(astrTable[5]);
			ExportToCSVDatasetHelper01(astrCaptions, astrValues, swCSV);
		}

		/// <summary>
		/// Writes one caption line, then one line per value row. If captions is empty, no caption
		/// line or line end is written.
		/// </summary>
		private void ExportToCSVDatasetHelper01(string[] astrCaptions, string[][] astrValues, System.IO.StreamWriter swCSV)
		{
			// Trennzeichen aus den Einstellungen holen
			string strColumnSeparator = CApplicationSettings.ExportColumnSeparator;

			for(int i=0; i<astrCaptions.Length; i++) 
				if(i==astrCaptions.Length-1)
					swCSV.WriteLine(astrCaptions[i]); 
				else
				{
					swCSV.Write(astrCaptions[i]); 
					swCSV.Write(strColumnSeparator);
				}
			foreach (string[] strVal in astrValues)
				for (int i = 0; i < strVal.Length; i++)
					if(i== strVal.Length-1)
						swCSV.WriteLine(strVal[i]); 
					else
					{
						swCSV.Write(strVal[i]); 
						swCSV.Write(strColumnSeparator);
					}
			swCSV.Flush();
		}

		#endregion Helper methods

		#region Data export
		// export normal
		private void ExportToCSVDatasetN1(Datasets.NBM.CDataset Dataset, System.IO.StreamWriter swCSV)
		{
			// Caption 1 is the measured-value column, so it gets the unit suffix.
			Datasets.NBM.CDatasetHeaderNOR dsh = (Datasets.NBM.CDatasetHeaderNOR) Dataset.DatasetHeader;
			bool fGPS = dsh.HasGPS;
			string[] strTC = CValuesHelpers.GetColumnCaptionStringsN1(dsh, fGPS);
			string[][] strTV = CValuesHelpers.GetColumnValueStringsN1(dsh, fGPS);
			strTC[1] += GetUnitString(dsh);
			ExportToCSVDatasetHelper01(strTC, strTV, swCSV);
		}

		// export xyz
		private void ExportToCSVDatasetXYZ(Datasets.NBM.CDataset Dataset, System.IO.StreamWriter swCSV)
		{
			Datasets.NBM.CDatasetHeaderXYZ dsh = (Datasets.NBM.CDatasetHeaderXYZ) Dataset.DatasetHeader;
			bool fGPS = dsh.HasGPS;
			string[] strTC = CValuesHelpers.GetColumnCaptionStringsXYZ(dsh, fGPS);
			string[][] strTV = CValuesHelpers.GetColumnValueStringsXYZ(dsh, fGPS);
			string strUnit = GetUnitString(dsh);
			// Captions 1 to 5 are the five level columns and each gets the same unit.
			for (int i = 1; i < 6; i++)
				strTC[i] += strUnit;
			ExportToCSVDatasetHelper01(strTC, strTV, swCSV);
		}

		// export mon
		private void ExportToCSVDatasetMON(Datasets.NBM.CDataset Dataset, System.IO.StreamWriter swCSV)
		{
			Datasets.NBM.CDatasetHeaderMON dsh = (Datasets.NBM.CDatasetHeaderMON) Dataset.DatasetHeader;
			bool fGPS = dsh.HasGPS;
			string[] strTC = CValuesHelpers.GetColumnCaptionStringsMON(fGPS);
			string[][] strTV = CValuesHelpers.GetColumnValueStringsMON(dsh, fGPS);
			string strUnit = GetUnitString(dsh);
			// Captions 1 to 4 get the unit.
			for (int i = 1; i < 5; i++)
				strTC[i] += strUnit;
			ExportToCSVDatasetHelper01(strTC, strTV, swCSV);
		}

		// export hst
		private void ExportToCSVDatasetHST(Datasets.NBM.CDataset Dataset, System.IO.StreamWriter swCSV)
		{
			Datasets.NBM.CDatasetHeaderHST dsh = (Datasets.NBM.CDatasetHeaderHST) Dataset.DatasetHeader;
			bool fGPS = dsh.HasGPS;
			string[] strTC = CValuesHelpers.GetColumnCaptionStringsHST(dsh, fGPS);
			string[][] strTV = CValuesHelpers.GetColumnValueStringsHST(dsh, Dataset.SubDatasets, fGPS);
			string strUnit = GetUnitString(dsh);
			int nUnitPos;
			// With the level-values display only caption 3 gets the unit (i runs from 3 to 3).
			// Otherwise captions 3, 4 and 5 get it.
			if (dsh.TempGraphResultsDisplay == Jalvanor.Constants.NBM.teNBM.PaintGrid_LevelValues)
				nUnitPos = 4;
			else
				nUnitPos = 6;
			for (int i = 3; i < nUnitPos; i++)
				strTC[i] += strUnit;
			ExportToCSVDatasetHelper01(strTC, strTV, swCSV);
		}

		// export spa
		private void ExportToCSVDatasetS1(Datasets.NBM.CDataset Dataset, System.IO.StreamWriter swCSV)
		{
			Datasets.NBM.CDatasetHeaderSPA dsh = (Datasets.NBM.CDatasetHeaderSPA) Dataset.DatasetHeader;
			bool fGPS = dsh.HasGPS;
			string[] strTC = CValuesHelpers.GetColumnCaptionStringsS1(dsh, fGPS);
			string[][] strTV = CValuesHelpers.GetColumnValueStringsS1(dsh, Dataset.SubDatasets, fGPS);
			// Caption 2 holds the level values. The first cell of the first row has each "-"
			// doubled, but only when there are at least two rows.
			strTC[2] += GetUnitString(dsh);
			// Patch Flag or minus sign
			if (strTV.Length > 1)
				strTV[0][0] = strTV[0][0].Replace("-", "--");
			ExportToCSVDatasetHelper01(strTC, strTV, swCSV);
		}

		// export tim
		private void ExportToCSVDatasetT1(Datasets.NBM.CDataset Dataset, System.IO.StreamWriter swCSV)
		{
			Datasets.NBM.CDatasetHeaderTIM dsh = (Datasets.NBM.CDatasetHeaderTIM) Dataset.DatasetHeader;
			bool fGPS = dsh.HasGPS;
			string[] strTC = CValuesHelpers.GetColumnCaptionStringsT1(dsh, fGPS);
			string[][] strTV = CValuesHelpers.GetColumnValueStringsT1(dsh, Dataset.SubDatasets, fGPS);
			string strUnit = GetUnitString(dsh);
			int nUnitPos;
			if (dsh.TempGraphResultsDisplay == Jalvanor.Constants.NBM.teNBM.PaintGrid_LevelValues)
				nUnitPos = 4;
			else
				nUnitPos = 6;
			for (int i = 3; i < nUnitPos; i++)
				strTC[i] += strUnit;
			ExportToCSVDatasetHelper01(strTC, strTV, swCSV);
		}

		// export con
		private void ExportToCSVDatasetC1(Datasets.NBM.CDataset Dataset, System.IO.StreamWriter swCSV)
		{
			Datasets.NBM.CDatasetHeaderCON dsh = (Datasets.NBM.CDatasetHeaderCON) Dataset.DatasetHeader;
			bool fGPS = dsh.HasGPS;
			// fRange is passed to both the caption and the value builder, so the caption row and
			// the value rows have the same columns.
			bool fRange = dsh.StoreRange == Jalvanor.Constants.NBM.teNBM.RANGE;
			string[] strTC = CValuesHelpers.GetColumnCaptionStringsC1(dsh, fRange, fGPS);
			string[][] strTV = CValuesHelpers.GetColumnValueStringsC1(dsh, Dataset.SubDatasets, fRange, fGPS);
			strTC[2] += GetUnitString(dsh);
			ExportToCSVDatasetHelper01(strTC, strTV, swCSV);
		}

		// export lf3
		private void ExportToCSVDatasetLF3(Datasets.NBM.CDataset Dataset, System.IO.StreamWriter swCSV)
		{
			Datasets.NBM.CDatasetHeaderLF3 dsh = (Datasets.NBM.CDatasetHeaderLF3) Dataset.DatasetHeader;
			bool fGPS = dsh.HasGPS;
			string[] strTC = CValuesHelpers.GetColumnCaptionStringsLF3(dsh, fGPS);
			string[][] strTV = CValuesHelpers.GetColumnValueStringsLF3(dsh, fGPS);
			string strUnit = GetUnitString(dsh);
			for (int i = 1; i < 5; i++)
				strTC[i] += strUnit;
			// Captions 1 to 4 take the field unit and caption 5 takes the frequency unit, which
			// depends on the span.
			strTC[5] += GetUnitStringForFreqEHP(dsh);
			ExportToCSVDatasetHelper01(strTC, strTV, swCSV);
		}

		// export lfm
		private void ExportToCSVDatasetLFM(Datasets.NBM.CDataset Dataset, System.IO.StreamWriter swCSV)
		{
			Datasets.NBM.CDatasetHeaderLFM dsh = (Datasets.NBM.CDatasetHeaderLFM) Dataset.DatasetHeader;
			bool fGPS = dsh.HasGPS;
			string[] strTC = CValuesHelpers.GetColumnCaptionStringsLFM(dsh, fGPS);
			string[][] strTV = CValuesHelpers.GetColumnValueStringsLFM(dsh, fGPS);
			string strUnit = GetUnitString(dsh);
			for (int i = 1; i < 5; i++)
				strTC[i] += strUnit;
			strTC[5] += GetUnitStringForFreqEHP(dsh);
			ExportToCSVDatasetHelper01(strTC, strTV, swCSV);
		}

		// export lfs
		private void ExportToCSVDatasetLFS(Datasets.NBM.CDataset Dataset, System.IO.StreamWriter swCSV)
		{
			Datasets.NBM.CDatasetHeaderLFS dsh = (Datasets.NBM.CDatasetHeaderLFS) Dataset.DatasetHeader;
			bool fGPS = dsh.HasGPS;						// gps info in HeaderBlock or Sub-Datasets
			// The table captions use the number of sub-datasets and go through Helper02, which
			// reads six of them as three label/value lines.
			string[] strTable = CValuesHelpers.GetTableCaptionStringsLFS(dsh, Dataset.SubDatasets.Count);
			string[] strTC = CValuesHelpers.GetColumnCaptionStringsLFS(dsh, fGPS);
			string[][] strTV = CValuesHelpers.GetColumnValueStringsLFS(dsh, Dataset.SubDatasets, fGPS);
			string strUnit = GetUnitString(dsh);
			strTC[2] += strUnit;
			string strUnitF = GetUnitStringForFreqEHP(dsh);
			// Caption 1 is the frequency column and caption 2 the level column, so each gets its
			// own kind of unit.
			strTC[1] += strUnitF;
			ExportToCSVDatasetHelper02(strTable, strTC, strTV, swCSV);
		}

		// export lfst
		private void ExportToCSVDatasetLFST(Datasets.NBM.CDataset Dataset, System.IO.StreamWriter swCSV)
		{
			Datasets.NBM.CDatasetHeaderLFST dsh = (Datasets.NBM.CDatasetHeaderLFST) Dataset.DatasetHeader;
			bool fGPS = dsh.HasGPS;
			// Same layout as LFS: six table entries, then a frequency unit on caption 1 and a
			// level unit on caption 2.
			string[] strTable = CValuesHelpers.GetTableCaptionStringsLFST(dsh, Dataset.SubDatasets.Count);
			string[] strTC = CValuesHelpers.GetColumnCaptionStringsLFST(dsh, fGPS);
			string[][] strTV = CValuesHelpers.GetColumnValueStringsLFST(dsh, Dataset.SubDatasets, fGPS);
			string strUnit = GetUnitString(dsh);
			strTC[2] += strUnit;
			string strUnitF = GetUnitStringForFreqEHP(dsh);
			strTC[1] += strUnitF;
			ExportToCSVDatasetHelper02(strTable, strTC, strTV, swCSV);
		}

		// export lft
		private void ExportToCSVDatasetLFT(Datasets.NBM.CDataset Dataset, System.IO.StreamWriter swCSV)
		{
			Datasets.NBM.CDatasetHeaderLFT dsh = (Datasets.NBM.CDatasetHeaderLFT) Dataset.DatasetHeader;
			bool fGPS = dsh.HasGPS;
			string[] strTC = CValuesHelpers.GetColumnCaptionStringsLFT(dsh, fGPS);
			string[][] strTV = CValuesHelpers.GetColumnValueStringsLFT(dsh, Dataset.SubDatasets, fGPS);
			string strUnit = GetUnitString(dsh);
			strTC[2] += strUnit;
			// Here the level column is caption 2 and the frequency column is caption 3.
			strTC[3] += GetUnitStringForFreqEHP(dsh);
			ExportToCSVDatasetHelper01(strTC, strTV, swCSV);
		}

		// export wp
		private void ExportToCSVDatasetWPV(Datasets.NBM.CDataset Dataset, System.IO.StreamWriter swCSV)
		{
			Datasets.NBM.CDatasetHeaderWPV dsh = (Datasets.NBM.CDatasetHeaderWPV) Dataset.DatasetHeader;
			bool fGPS = dsh.HasGPS;
			string[] strTC = CValuesHelpers.GetColumnCaptionStringsWPV(dsh, fGPS);
			string[][] strTV = CValuesHelpers.GetColumnValueStringsWPV(dsh, fGPS);
			string strUnit = GetUnitString(dsh);
			// Only caption 2 carries the unit suffix.
			strTC[2] += strUnit;
			ExportToCSVDatasetHelper01(strTC, strTV, swCSV);
		}

		// export wph, wph2
		private void ExportToCSVDatasetWPH_WPH2(Datasets.NBM.CDataset Dataset, System.IO.StreamWriter swCSV, bool fSubGPSDataAvailable)
		{
			Datasets.NBM.CDatasetHeaderWPH dsh = (Datasets.NBM.CDatasetHeaderWPH) Dataset.DatasetHeader;
			bool fGPS = dsh.HasGPS;
			string[] strTC = CValuesHelpers.GetColumnCaptionStringsWPH(dsh, fGPS);
			// fGPS comes from the header, while fSubGPSDataAvailable comes from the fine-type
			// switch.
			string[][] strTV = CValuesHelpers.GetColumnValueStringsWPH(dsh, Dataset.SubDatasets, fGPS, fSubGPSDataAvailable);
			string strUnit = GetUnitString(dsh);
			strTC[2] += strUnit;
			ExportToCSVDatasetHelper01(strTC, strTV, swCSV);
		}

		// export dc3
		private void ExportToCSVDatasetDC3(Datasets.NBM.CDataset Dataset, System.IO.StreamWriter swCSV)
		{
			Datasets.NBM.CDatasetHeaderDC3 dsh = (Datasets.NBM.CDatasetHeaderDC3) Dataset.DatasetHeader;
			bool fGPS = dsh.HasGPS;
			// DC3 adds no unit suffix. Its table captions are merged into the caption row by
			// Helper03 rather than written as separate lines.
			string[] strTable = CValuesHelpers.GetTableCaptionStringsDC3(dsh, Dataset.SubDatasets);
			string[] strTC = CValuesHelpers.GetColumnCaptionStringsDC3(dsh, fGPS);
			string[][] strTV = CValuesHelpers.GetColumnValueStringsDC3(dsh, Dataset.SubDatasets, fGPS);
			ExportToCSVDatasetHelper03(strTable, strTC, strTV, swCSV);
		}
		// export dct
		private void ExportToCSVDatasetDCT(Datasets.NBM.CDataset Dataset, System.IO.StreamWriter swCSV)
		{
			Datasets.NBM.CDatasetHeaderDCT dsh = (Datasets.NBM.CDatasetHeaderDCT) Dataset.DatasetHeader;
			bool fGPS = dsh.HasGPS;
			string[] strTC = CValuesHelpers.GetColumnCaptionStringsDCT(dsh, fGPS);
			string[][] strTV = CValuesHelpers.GetColumnValueStringsDCT(dsh, Dataset.SubDatasets, fGPS);
			string strUnit = GetUnitString(dsh);
			// Caption 2 gets the unit. The value rows are built from the header and its
			// sub-datasets.
			strTC[2] += strUnit;
			ExportToCSVDatasetHelper01(strTC, strTV, swCSV);
		}

		#endregion Data export
	}
}
