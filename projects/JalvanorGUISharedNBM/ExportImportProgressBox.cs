using System;
using System.Drawing;
using System.Windows.Forms;
using DevComponents.DotNetBar.Controls;

namespace Jalvanor.NBM_TS
{
	/// <summary>
	/// Modal progress box for exports (Word, Excel: counted in sub datasets) and imports (device
	/// memory into the database: counted in datasets). The work runs once the box is shown and
	/// counts its progress up in ExportedImportedItems; the box closes when the work returns.
	/// </summary>
	public class ExportImportProgressBox : Office2007FormCustom
	{
		#region Members

		public delegate void ExportImportDelegate();

		private ExportImportDelegate m_ExportImport;
		private int m_nItems;
		private int m_nExportedImportedItems;
		private string m_strProgressText;
		private Label labelProgress;
		private ProgressBarX progressBar;

		#endregion

		#region Construction

		public ExportImportProgressBox()
		{
			this.labelProgress = new Label();
			this.progressBar = new ProgressBarX();
			this.SuspendLayout();
			this.labelProgress.Bounds = new Rectangle(12, 12, 300, 20);
			this.progressBar.Bounds = new Rectangle(12, 38, 300, 20);
			this.ClientSize = new Size(324, 70);
			this.Controls.Add(this.labelProgress);
			this.Controls.Add(this.progressBar);
			this.FormBorderStyle = FormBorderStyle.FixedDialog;
			this.ControlBox = false;
			this.ShowInTaskbar = false;
			this.StartPosition = FormStartPosition.CenterParent;
			this.Text = CDictionary.GetDictionaryEntry("MainFormTitle");
			this.ResumeLayout(false);
		}

		#endregion

		#region Public methods

		/// <summary>runs an export of Items sub datasets</summary>
		public void ShowModalExportSubs(ExportImportDelegate Export, int Items)
		{
			ShowModal(Export, Items, "labelWordExcelSubsExported");
		}

		/// <summary>runs an import of Items datasets</summary>
		public void ShowModalImportDatasets(ExportImportDelegate Import, int Items)
		{
			ShowModal(Import, Items, "labelDeviceMemoryDSsImported");
		}

		/// <summary>the items done so far; the work counts it up</summary>
		public int ExportedImportedItems
		{
			get { return m_nExportedImportedItems; }
			set
			{
				m_nExportedImportedItems = value;
				UpdateProgress();
				Application.DoEvents();
			}
		}

		#endregion

		#region Private methods

		private void ShowModal(ExportImportDelegate ExportImport, int Items, string ProgressTextKey)
		{
			m_ExportImport = ExportImport;
			m_nItems = Items;
			m_nExportedImportedItems = 0;
			m_strProgressText = CDictionary.GetDictionaryEntry(ProgressTextKey);
			this.progressBar.Maximum = Math.Max(Items, 1);
			UpdateProgress();
			ShowDialog(OKBox.MainForm);
		}

		private void UpdateProgress()
		{
			this.progressBar.Value = Math.Min(m_nExportedImportedItems, this.progressBar.Maximum);
			this.labelProgress.Text = m_strProgressText.Replace("$01$", m_nExportedImportedItems.ToString()).Replace("$02$", m_nItems.ToString());
		}

		protected override void OnVisibleChanged(EventArgs e)
		{
			base.OnVisibleChanged(e);
			// as Shown, from the dialog's message loop; Shown comes only the first time and the box is shown again
			if (Visible && m_ExportImport != null)
				BeginInvoke((MethodInvoker)RunExportImport);
		}

		private void RunExportImport()
		{
			ExportImportDelegate ExportImport = m_ExportImport;
			m_ExportImport = null;
			Application.DoEvents();
			try
			{
				ExportImport();
			}
			finally
			{
				Close();
			}
		}

		#endregion
	}
}
