/*
 * Shows a dataset's general parameters as a read-only two-column grid, and shows a message label
 * instead when there is no dataset. Connecting, disconnecting and the end of the main form's
 * initial commands each set the message text and rebuild the grid, but only while the view is
 * active. A date or time format change rebuilds the grid whether the view is active or not.
 * BecomeActive reads the current connection state, so the view catches up on events it ignored
 * while inactive.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

using Jalvanor.Datasets.NBM;
using Jalvanor.DeviceCommunication.NBM;

namespace Jalvanor.NBM_TS
{
	/// <summary>
	/// Task view "General": the general parameters of a dataset (the names and values that
	/// CGeneralHelpers gives the report, CSV, Excel and Word exports too)
	/// </summary>
	public class TaskViewGeneralDL : TaskViewDatasetBase
	{
		#region Members

		/// <summary>
		/// Set by BecomeActive and cleared by BecomeInactive. While false, the connection handlers
		/// neither change the message text nor redraw. It is protected so a derived view can set it
		/// in its own BecomeActive.
		/// </summary>
		protected bool m_fActive;

		private System.ComponentModel.IContainer components = null;
		private Label labelDSGeneralPara;
		protected DataGridView dataGridViewParams;
		private DataGridViewTextBoxColumn ColumnParamName;
		private DataGridViewTextBoxColumn ColumnParamValue;

		#endregion

		#region Construction

		public TaskViewGeneralDL()
		{
			InitializeComponent();

			// Both stay hidden until DisplayDataset decides between the grid and the message.
			LabelMsgsVisible = false;
			DatasetHeaderVisible = false;
		}

		#endregion

		#region Overridden members

		public override string Caption
		{
			get { return CDictionary.GetDictionaryEntry("TVGeneralCaption"); }
		}

		protected override void AssignMultilingualTexts()
		{
			base.AssignMultilingualTexts();
			labelDSGeneralPara.Text = CDictionary.GetDictionaryEntry(labelDSGeneralPara.Name);
		}

		protected override void RegisterToEvents()
		{
			base.RegisterToEvents();

			// One handler serves both events because either change only needs the rows rebuilt.
			CSharedObjects.DateFormatChanged += new DateFormatChangedDelegate(HandleFormatChanged);
			CSharedObjects.TimeFormatChanged += new TimeFormatChangedDelegate(HandleFormatChanged);

			// Signals that initial command sequence from MainForm is finished
			CSharedObjects.MainFormInitialCmdsFinished += new MainFormInitialCmdsFinishedDelegate(MainForm_InitialCmdsFinished);
			CSharedObjects.CommManager.Disconnected += new DisconnectedDelegate(CommManager_Disconnected);
			CSharedObjects.CommManager.Connecting += new ConnectingDelegate(CommManager_Connecting);
		}

		public override void BecomeActive()
		{
			m_fActive = true;
			// The view may have missed connection events while it was inactive, so its state is
			// worked out again here from the communication manager.
			if (CSharedObjects.CommManager.IsConnecting)
				OnConnecting();
			else if (CSharedObjects.CommManager.IsConnected)
				OnConnected();
			else
				OnDisconnected();
		}

		public override bool BecomeInactive()
		{
			m_fActive = false;
			return true;
		}

		public override void DatasetToDisplayChanged(CDataset Dataset)
		{
			base.DatasetToDisplayChanged(Dataset);
			DisplayDataset();
		}

		#endregion

		#region Implementation

		/// <summary>
		/// lists the parameters of the dataset to display (or shows the message label if there is none)
		/// </summary>
		protected virtual void DisplayDataset()
		{
			// Rows are cleared first, so repeated calls do not add duplicate rows and the grid is
			// left empty when there is no dataset.
			dataGridViewParams.Rows.Clear();
			if (m_DatasetToDisplay == null)
			{
				DatasetHeaderVisible = false;
				labelDSGeneralPara.Visible = false;
				dataGridViewParams.Visible = false;
				LabelMsgsVisible = true;
				return;
			}

			// The names must be filled before astrParamNames is read. The names and values arrays
			// are paired by index, and the loop runs over the names' length.
			CGeneralHelpers.FillArrayParamNames(m_DatasetToDisplay);
			string[] astrValues = CGeneralHelpers.FillArrayParamValues(m_DatasetToDisplay);
			for (int i = 0; i < CGeneralHelpers.astrParamNames.Length; i++)
				dataGridViewParams.Rows.Add(CGeneralHelpers.astrParamNames[i], astrValues[i]);

			LabelMsgsVisible = false;
			DatasetHeaderVisible = true;
			labelDSGeneralPara.Visible = true;
			dataGridViewParams.Visible = true;
		}

		/// <summary>the parameter list fills the view below the dataset header</summary>
		protected override void OnLayout(LayoutEventArgs e)
		{
			base.OnLayout(e);
			// With a 600×480 client area the grid sits at (20,170) and is 560×290, below the
			// heading label at y=150. The width falls back to 200 once the client is narrower than
			// 240, and the height to 100 once it is shorter than 290.
			dataGridViewParams.Bounds = new Rectangle(20, 170, Math.Max(ClientSize.Width - 40, 200), Math.Max(ClientSize.Height - 190, 100));
		}

		#endregion

		#region Event handlers

		private void HandleFormatChanged(EventArgs e)
		{
			DisplayDataset();
		}

		private void MainForm_InitialCmdsFinished(EventArgs e)
		{
			OnConnected();
		}

		private void CommManager_Disconnected(CCommunicationManager sender, EventArgs e)
		{
			OnDisconnected();
		}

		private void CommManager_Connecting(CCommunicationManager sender, EventArgs e)
		{
			OnConnecting();
		}

		private void OnConnecting()
		{
			if (m_fActive)
			{
				LabelMsgsText = CDictionary.GetDictionaryEntry("labelMsgsConnecting");
				DisplayDataset();
			}
		}

		private void OnConnected()
		{
			if (m_fActive)
			{
				if (m_DatasetToDisplay == null)
				{
					// Chooses between two texts that are shown only when no dataset is set,
					// depending on the kind of device connected.
					if (CSharedObjects.ConnectedDeviceIs550)
						LabelMsgsText = CDictionary.GetDictionaryEntry("labelMsgsNoDataset");
					else
						LabelMsgsText = CDictionary.GetDictionaryEntry("labelMsgsNoSupport");
				}
				// Runs even when there is no dataset, so the label text set just above becomes
				// visible.
				DisplayDataset();
			}
		}

		private void OnDisconnected()
		{
			if (m_fActive)
			{
				LabelMsgsText = CDictionary.GetDictionaryEntry("labelMsgsDisconnected");
				DisplayDataset();
			}
		}

		#endregion

		#region Component Designer generated code

		protected override void Dispose(bool disposing)
		{
			if (disposing && (components != null))
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}

		private void InitializeComponent()
		{
			this.labelDSGeneralPara = new System.Windows.Forms.Label();
			this.dataGridViewParams = new System.Windows.Forms.DataGridView();
			this.ColumnParamName = new System.Windows.Forms.DataGridViewTextBoxColumn();
			this.ColumnParamValue = new System.Windows.Forms.DataGridViewTextBoxColumn();
			((System.ComponentModel.ISupportInitialize)(this.dataGridViewParams)).BeginInit();
			this.SuspendLayout();
			// 
			// labelDSGeneralPara
			// 
			this.labelDSGeneralPara.AutoSize = true;
			this.labelDSGeneralPara.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold);
			this.labelDSGeneralPara.Location = new System.Drawing.Point(20, 150);
			this.labelDSGeneralPara.Name = "labelDSGeneralPara";
			this.labelDSGeneralPara.Text = "labelDSGeneralPara";
			this.labelDSGeneralPara.Visible = false;
			// 
			// ColumnParamName / ColumnParamValue
			// 
			this.ColumnParamName.Name = "ColumnParamName";
			this.ColumnParamName.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells;
			this.ColumnParamValue.Name = "ColumnParamValue";
			this.ColumnParamValue.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill;
			// 
			// dataGridViewParams
			// 
			this.dataGridViewParams.AllowUserToAddRows = false;
			this.dataGridViewParams.AllowUserToDeleteRows = false;
			this.dataGridViewParams.AllowUserToResizeRows = false;
			this.dataGridViewParams.BackgroundColor = System.Drawing.Color.White;
			this.dataGridViewParams.BorderStyle = System.Windows.Forms.BorderStyle.None;
			this.dataGridViewParams.CellBorderStyle = System.Windows.Forms.DataGridViewCellBorderStyle.SingleHorizontal;
			this.dataGridViewParams.ColumnHeadersVisible = false;
			this.dataGridViewParams.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] { this.ColumnParamName, this.ColumnParamValue });
			this.dataGridViewParams.Name = "dataGridViewParams";
			this.dataGridViewParams.ReadOnly = true;
			this.dataGridViewParams.RowHeadersVisible = false;
			this.dataGridViewParams.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
			this.dataGridViewParams.Visible = false;
			// 
			// TaskViewGeneralDL
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
			this.Controls.Add(this.labelDSGeneralPara);
			this.Controls.Add(this.dataGridViewParams);
			this.Name = "TaskViewGeneralDL";
			this.Size = new System.Drawing.Size(600, 480);
			((System.ComponentModel.ISupportInitialize)(this.dataGridViewParams)).EndInit();
			this.ResumeLayout(false);
			this.PerformLayout();
		}

		#endregion
	}
}
