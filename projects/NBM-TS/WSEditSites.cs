/*
 * Lets the user edit or delete entries of the shared site list in a grid and writes the changes
 * back. BecomeActive fills one row per site table row. Latitude and longitude appear as read-only
 * text in the chosen GPS format, and the row's Tag keeps the site's index. OnNextClicked matches
 * rows to sites by that Tag alone. An edited site text replaces the stored one, and a deleted grid
 * row removes its site. A flag telling whether anything changed becomes the wizard's return value.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Windows.Forms;
using Jalvanor.Site;

namespace Jalvanor.NBM_TS
{
	/// <summary>
	/// Wizard state to edit or delete the sites of the site list (CSiteAutoFill).
	/// Start parameter [0] (optional): GPS format of the coordinates, else the one of the settings.
	/// Return value [0]: true if the site list was changed (the caller stores it).
	/// </summary>
	public class WSEditSites : WizardStateBase
	{
		#region Private Attributes

		private System.ComponentModel.IContainer components;
		private DataGridView dataGridViewSites;
		private DataGridViewTextBoxColumn ColumnDSValuesLatitude;
		private DataGridViewTextBoxColumn ColumnDSValuesLongitude;
		private DataGridViewTextBoxColumn ColumnSite;

		#endregion

		#region Construction

		public WSEditSites()
		{
			InitializeComponent();

			// Single-page wizard: there is no earlier state to go back to.
			ButtonBackVisible = false;
		}

		#endregion

		#region Overrides

		protected override void AssignMultilingualTexts()
		{
			base.AssignMultilingualTexts();

			HeaderText1 = CDictionary.GetDictionaryEntry("WSEditSitesHeader1");
			HeaderText2 = CDictionary.GetDictionaryEntry("WSEditSitesHeader2");
			// The coordinate headers use the column names as dictionary keys, while the site
			// column uses a different existing key.
			ColumnDSValuesLatitude.HeaderText = CDictionary.GetDictionaryEntry(ColumnDSValuesLatitude.Name);
			ColumnDSValuesLongitude.HeaderText = CDictionary.GetDictionaryEntry(ColumnDSValuesLongitude.Name);
			ColumnSite.HeaderText = CDictionary.GetDictionaryEntry("labelDSInfoLocation");
			ButtonNextText = CDictionary.GetDictionaryEntry(Jalvanor.Constants.NBM.teNBM.OK.ToString());
		}

		/// <summary>
		/// shows the sites in the grid (row tag: the site's index), coordinates as text in the chosen format
		/// </summary>
		public override void BecomeActive()
		{
			string strGPSFormat = CApplicationSettings.GPSFormat;
			if (WizardOwner.StartParameters != null && WizardOwner.StartParameters.Length > 0)
				strGPSFormat = (string)WizardOwner.StartParameters[0];

			dataGridViewSites.Rows.Clear();
			if (CSiteAutoFill.DataTableSites != null)
			{
				foreach (DataRow row in CSiteAutoFill.DataTableSites.Rows)
				{
					int nRow = dataGridViewSites.Rows.Add(
						CSharedObjects.LatitudeValueToString((double)row[CSiteAutoFill.ColumnLatitude], strGPSFormat),
						CSharedObjects.LongitudeValueToString((double)row[CSiteAutoFill.ColumnLongitude], strGPSFormat),
						row[CSiteAutoFill.ColumnSite]);
					// The Tag is the only link back to the table row; the row's position in the
					// grid is never used.
					dataGridViewSites.Rows[nRow].Tag = row[CSiteAutoFill.ColumnIndex];
				}
			}
			dataGridViewSites.Focus();
		}

		/// <summary>
		/// takes the edited and deleted sites over into the site list
		/// </summary>
		protected override void OnNextClicked()
		{
			// Commits a cell still in edit mode, so text typed but not yet confirmed is compared
			// too.
			dataGridViewSites.EndEdit();
			bool fModified = false;
			if (CSiteAutoFill.DataTableSites != null)
			{
				List<int> lRemaining = new List<int>();
				foreach (DataGridViewRow row in dataGridViewSites.Rows)
				{
					int nIndex = (int)row.Tag;
					// An emptied cell yields null and is stored as an empty string.
					string strSite = row.Cells[ColumnSite.Index].Value as string ?? string.Empty;
					lRemaining.Add(nIndex);
					if (strSite != CSiteAutoFill.GetSiteDataWithIndex(nIndex))
					{
						CSiteAutoFill.ReplaceSiteData(nIndex, strSite);
						fModified = true;
					}
				}
				// Select() returns an array, so removing sites inside the loop does not change the
				// collection being walked. Any table row whose index no grid row carries was
				// deleted by the user.
				foreach (DataRow row in CSiteAutoFill.DataTableSites.Select())
				{
					if (!lRemaining.Contains((int)row[CSiteAutoFill.ColumnIndex]))
					{
						CSiteAutoFill.RemoveSiteWithIndex((int)row[CSiteAutoFill.ColumnIndex]);
						fModified = true;
					}
				}
			}

			WizardOwner.ReturnValues = new object[] { fModified };
			WizardOwner.ChangeState(null);
		}

		#endregion

		#region Component Designer generated code

		protected override void Dispose(bool disposing)
		{
			if (disposing && components != null)
				components.Dispose();
			base.Dispose(disposing);
		}

		private void InitializeComponent()
		{
			this.dataGridViewSites = new System.Windows.Forms.DataGridView();
			this.ColumnDSValuesLatitude = new System.Windows.Forms.DataGridViewTextBoxColumn();
			this.ColumnDSValuesLongitude = new System.Windows.Forms.DataGridViewTextBoxColumn();
			this.ColumnSite = new System.Windows.Forms.DataGridViewTextBoxColumn();
			this.panelMain.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.dataGridViewSites)).BeginInit();
			this.SuspendLayout();
			// 
			// panelMain
			// 
			this.panelMain.Controls.Add(this.dataGridViewSites);
			// 
			// dataGridViewSites
			// 
			this.dataGridViewSites.AllowUserToAddRows = false;
			this.dataGridViewSites.AllowUserToDeleteRows = true;
			this.dataGridViewSites.AllowUserToResizeRows = false;
			this.dataGridViewSites.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCells;
			this.dataGridViewSites.BackgroundColor = System.Drawing.Color.White;
			this.dataGridViewSites.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
			this.ColumnDSValuesLatitude,
			this.ColumnDSValuesLongitude,
			this.ColumnSite});
			this.dataGridViewSites.Dock = System.Windows.Forms.DockStyle.Fill;
			this.dataGridViewSites.Name = "dataGridViewSites";
			this.dataGridViewSites.RowHeadersWidth = 24;
			this.dataGridViewSites.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
			this.dataGridViewSites.TabIndex = 0;
			// 
			// ColumnDSValuesLatitude
			// 
			this.ColumnDSValuesLatitude.Name = "ColumnDSValuesLatitude";
			this.ColumnDSValuesLatitude.ReadOnly = true;
			this.ColumnDSValuesLatitude.Width = 110;
			// 
			// ColumnDSValuesLongitude
			// 
			this.ColumnDSValuesLongitude.Name = "ColumnDSValuesLongitude";
			this.ColumnDSValuesLongitude.ReadOnly = true;
			this.ColumnDSValuesLongitude.Width = 110;
			// 
			// ColumnSite
			// 
			this.ColumnSite.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill;
			this.ColumnSite.DefaultCellStyle.WrapMode = System.Windows.Forms.DataGridViewTriState.True;
			this.ColumnSite.Name = "ColumnSite";
			// 
			// WSEditSites
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.Name = "WSEditSites";
			this.panelMain.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this.dataGridViewSites)).EndInit();
			this.ResumeLayout(false);
		}

		#endregion
	}
}
