/*
 * Lists the datasets of an already opened dataset archive in a grid so the user can mark which
 * ones to import, then hands the marked positions to the import progress step. The archive arrives
 * through the wizard's TempValues under key 11. BecomeActive builds m_DataTableIndex from the
 * archive's index entries and binds it to the grid through m_AssignedDataView. Mouse clicks and
 * the two buttons flip the table's "Selected" flags through ColumnSelectedClicked, which also
 * keeps the Next button in step. OnNextClicked turns the checked rows into an int array stored
 * under WSZipImportProgress.IndicesArrayKey before switching to that state.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Windows.Forms;

using Jalvanor.NBM_TS;
using Jalvanor.DatasetArchive.NBM;
using Jalvanor.Constants.NBM;


namespace Jalvanor.NBM_TS
    {

    // WS = WizardState
    public class WSZipImportDSSelection : WizardStateBase
    // ------------------------------------------------------
        {

        // Members
        private CDatasetArchive m_DSArchive = null;
        /// <summary>
        /// One row per listed dataset: row position N holds the archive's dataset N, and its
        /// "Index" column holds N + 1. It is rebuilt on every BecomeActive.
        /// </summary>
        private DataTable m_DataTableIndex = null;
        /// <summary>
        /// Sorting the grid reorders the rows of this view, not those of the table, so a grid row
        /// number must be mapped back to the table through the "Index" value.
        /// </summary>
        private DataView m_AssignedDataView = null;

        private IContainer components;
        private DataGridView01 dataGridViewIndex;
        /// <summary>
        /// Bound to the "Selected" column; both the grid and this column are read-only, so the flag
        /// changes only through the mouse-down handler and the two buttons.
        /// </summary>
        private DataGridViewCheckBoxColumn ColumnIndexSel;
        private DataGridViewTextBoxColumn ColumnIndexIndex;
        private DataGridViewTextBoxColumn ColumnIndexSub;
        private DataGridViewImageColumn ColumnIndexInfo;
        private DataGridViewTextBoxColumn ColumnIndexMode;
        private DataGridViewTextBoxColumn ColumnIndexDateTime;
        private DataGridViewTextBoxColumn ColumnIndexSN;
        private DataGridViewTextBoxColumn ColumnIndexComment;
        private Label labelWSZipImportAvailableDSs;
        private DevComponents.DotNetBar.ButtonX buttonSelectAll;
        private DevComponents.DotNetBar.ButtonX buttonToggle;

        // Construction / destruction
        // ---------------------------
        public WSZipImportDSSelection()
            {
            // Must run first, since the lines below use the buttons and the grid that it creates.
            InitializeComponent();

            // Get images
            buttonSelectAll.Text = String.Empty;
            buttonToggle.Text = String.Empty;
            buttonSelectAll.Image = Jalvanor.Properties.Resources.Select_all_32;
            buttonToggle.Image    = Jalvanor.Properties.Resources.Select_marked_32;

            // add event handler for the following DataGridView event: 
            // SelectionCellMouseDown is different from CellMouseDown
            dataGridViewIndex.SelectionCellMouseDown += new SelectionCellMouseDownDelegate(dataGridViewIndex_SelectionCellMouseDown);
            // next button is enabled when indices are checked only
            ButtonNextEnabled = false;
            }

        // ------------------------------------------
        private void AssignMultilingualColumnHeaderTexts(DataGridViewColumn Column)
        // ------------------------------------------
            {
            string strText;
            Font font = dataGridViewIndex.ColumnHeadersDefaultCellStyle.Font;
            // Get text with correct language
            strText = CDictionary.GetDictionaryEntry(Column.Name);
            Column.HeaderText = strText;

            // The width is the measured header text plus 25 pixels, so a header measuring 60
            // pixels gives a column 85 pixels wide.
            Column.Width = TextRenderer.MeasureText(strText, font).Width + 25;
            }

        // ------------------------------------------
        protected override void AssignMultilingualTexts()
        // ------------------------------------------
            {
            base.AssignMultilingualTexts();

            HeaderText1 = CDictionary.GetDictionaryEntry("WSZipImportDSSelectionHeader1");
            HeaderText2 = CDictionary.GetDictionaryEntry("WSZipImportDSSelectionHeader2");

            labelWSZipImportAvailableDSs.Text = CDictionary.GetDictionaryEntry(labelWSZipImportAvailableDSs.Name);

            buttonSelectAll.Tooltip = CDictionary.GetDictionaryEntry("labelIndexSelectAll");
            buttonToggle.Tooltip = CDictionary.GetDictionaryEntry("labelIndexToggle");

            AssignMultilingualColumnHeaderTexts(ColumnIndexSel);
            AssignMultilingualColumnHeaderTexts(ColumnIndexIndex);
            AssignMultilingualColumnHeaderTexts(ColumnIndexSub);
            AssignMultilingualColumnHeaderTexts(ColumnIndexInfo);
            AssignMultilingualColumnHeaderTexts(ColumnIndexMode);
            AssignMultilingualColumnHeaderTexts(ColumnIndexDateTime);
            AssignMultilingualColumnHeaderTexts(ColumnIndexSN);
            // The comment column gets its header text but keeps its designed width.
            ColumnIndexComment.HeaderText = CDictionary.GetDictionaryEntry(ColumnIndexComment.Name);

            // Dates in this column are shown with the application's date and time format and
            // format info.
            ColumnIndexDateTime.DefaultCellStyle.FormatProvider = CSharedObjects.DateTimeFormatInfo;
            ColumnIndexDateTime.DefaultCellStyle.Format = CApplicationSettings.DateAndTimeFormat;
            }

        //
        // Event handler overrides
        // =======================

        // --------------------
        public override void BecomeActive()
        // --------------------
            {
            // zip archive is stored under key 11 in "TempValues"
            m_DSArchive = WizardOwner.TempValues[11] as CDatasetArchive;
            // Without an archive the wizard is closed; the return keeps FillIndex from running on
            // a null archive.
            if (m_DSArchive == null)
                {
                WizardOwner.ChangeState(null);
                return;
                }

            // FillIndex replaces m_DataTableIndex, so a new view is built over the new table and
            // bound to the grid.
            FillIndex();

            m_AssignedDataView = new DataView(m_DataTableIndex);
            m_AssignedDataView.AllowEdit = true;
            dataGridViewIndex.DataSource = m_AssignedDataView;

            }

        //
        // private functions
        // =================

        private static Image Speaker = Jalvanor.Properties.Resources.Speaker;
        private static Image EmptyDGVImage = Jalvanor.Properties.Resources.EmptyDataGridImage;

        // -----------------------
        private void FillIndex()
        // -----------------------
            {
            // create new table with columns
            CTVCDataBaseLoggerHelper.InitDataTable(ref m_DataTableIndex);

            // fill content
            CIndexEntry IndEnt = null;
            DataRow SourceRow;
            // Row positions are kept equal to dataset indices, which OnNextClicked relies on.
            int Count = m_DSArchive.CountOfDatasets;        // number of indices
            for (int DSIndex = 0; DSIndex < Count; DSIndex++)
                {
                IndEnt = m_DSArchive.GetIndexEntry(DSIndex);
                // The loop stops at the first missing entry, so no dataset after it is listed, and
                // no gap is left between row positions.
                if (IndEnt == null)
                    break;

                // Column "Index" gets DSIndex + 1, so dataset 0 shows as 1.
                SourceRow = m_DataTableIndex.NewRow();
                // "Index"
                SourceRow["Index"] = DSIndex + 1;
                // "Sub" 
                if ((IndEnt.DatasetType == teNBM.LogFile03) ||
                    (IndEnt.DatasetType == teNBM.LogFile04) ||
                    (IndEnt.DatasetType == teNBM.LogFile08))
                    {
                    // These three log types always show 1 in "Sub", whatever CountOfSubDatasets
                    // says.
                    SourceRow["Sub"] = 1;
                    }
                else
                    {
                    SourceRow["Sub"] = IndEnt.CountOfSubDatasets;
                    }
                // "Info" voice
                SourceRow["Info"] = IndEnt.VoiceCommentAvailable;
                // "Mode"
                SourceRow["Mode"] = CDictionary.GetDictionaryEntry(IndEnt.DatasetType.ToString());
                // "DateTime"
                SourceRow["DateTime"] = IndEnt.StoringDateTime;
                // "Comment"
                SourceRow["Comment"] = IndEnt.ShortenedTextComment;
                // "SerialNumber"
                SourceRow["SerialNumber"] = IndEnt.DeviceSerialNumber;


                m_DataTableIndex.Rows.Add(SourceRow);
                }   // for
            }


        // ------------------------
        private void ColumnSelectedClicked(int DatasetIndex)
        // ------------------------
            {
            // "Index"
            int DataBaseIndex = DatasetIndex - 1;

            // Get value of "selected"
            int column = m_DataTableIndex.Columns.IndexOf("Selected");
            // DatasetIndex is the 1-based "Index" value, turned into a table row by subtracting 1;
            // "Index" 3 toggles table row 2. This only works while table rows stay in the order
            // FillIndex added them.
            bool selValue = (bool)m_DataTableIndex.Rows[DataBaseIndex][column];
            // Toggle value of "selected"
            m_DataTableIndex.Rows[DataBaseIndex][column] = !selValue;

            // next button is enabled if at least one index is checked
            bool enable = false;
            // Next is enabled only if at least one row remains checked after the toggle; the scan
            // stops at the first checked row.
            for (int rowCnt = 0; rowCnt < m_DataTableIndex.Rows.Count; rowCnt++)
                {
                if ((bool)m_DataTableIndex.Rows[rowCnt][column] == true)
                    {
                    enable = true;
                    break;
                    }
                }
            ButtonNextEnabled = enable;
            }


        //
        // Event handler overrides
        // =======================

        // ----------------------
        protected override void OnNextClicked()
        // ----------------------
            {
            // Collect all the selected entries via m_DataTableIndex
            int SelectedCol = m_DataTableIndex.Columns.IndexOf("Selected");
            List<int> indexList = new List<int>();
            // The row position i equals the 0-based dataset index, which WSZipImportProgress
            // passes to GetDataset.
            for (int i = 0; i < m_DataTableIndex.Rows.Count; i++)
                {
                if ((bool)m_DataTableIndex.Rows[i][SelectedCol])
                    {
                    indexList.Add(i);
                    }
                }

            // Any array from an earlier pass through this state is removed before the new one is
            // stored under the same key.
            WizardOwner.TempValues.Remove(WSZipImportProgress.IndicesArrayKey);
            WizardOwner.TempValues.Add(WSZipImportProgress.IndicesArrayKey, indexList.ToArray());

            // change to next state
            WizardOwner.ChangeState(new WSZipImportProgress());
            }


        // ----------------------
        protected override void OnBackClicked()
        // ----------------------
            {
            // Change to previous state
            WizardOwner.ChangeState(new WSZipImportComplSel());
            }


        // ------------------------
        protected override void OnCancelClicked()
        // ------------------------
            {
            // The opened archive is closed before the wizard itself is closed.
            m_DSArchive.CloseArchive();

            // Close wizard...
            WizardOwner.ChangeState(null);

            // hint: Do not start workflow state "export data base archive"
            // because this state can still be running while
            // another dataset archive is opened under the same name ...

            }

        // -----------------------------------------
        private void dataGridViewIndex_CellFormatting(object sender, DataGridViewCellFormattingEventArgs e)
        // -----------------------------------------
            {

            // any cell
            //  - Speaker ... voice info = "Selected"
            if (dataGridViewIndex.Columns[e.ColumnIndex].Name == ColumnIndexInfo.Name)
                {
                // e.Value here is the boolean "Info" flag (voice comment available); it is
                // replaced by an image, since the column is an image column.
                if ((bool)e.Value)
                    e.Value = Speaker;
                else
                    e.Value = EmptyDGVImage;

                // Tells the grid the value is final, so it does not try to convert the boolean
                // itself.
                e.FormattingApplied = true;
                }
            }

        // -----------------------------------------
        private void dataGridViewIndex_SelectionCellMouseDown(int rowIndex)
        // -----------------------------------------

            {
            // rowIndex is the row of the index

            // dataSource is m_AssignedDataView

            // get index in db
            string strPropName = ColumnIndexIndex.DataPropertyName;
            // rowIndex counts rows of the view, which may be sorted, so the dataset is found
            // through its "Index" value rather than by row number.
            int DataBaseIndex = (int)m_AssignedDataView[rowIndex][strPropName];

            // toggle index in db
            ColumnSelectedClicked(DataBaseIndex);

            // update cells
            dataGridViewIndex.InvalidateRow(rowIndex);

            } // end event handler

        // ----------------------
        private void buttonSelectAll_Click(object sender, EventArgs e)
        // ----------------------
            {
            // Every row is set to checked, and Next is enabled without scanning the table.
            int column = m_DataTableIndex.Columns.IndexOf("Selected");
            foreach (DataRow row in m_DataTableIndex.Rows)
                {
                row[column] = true;
                }
            // Next button is enabled if at least one index is checked
            ButtonNextEnabled = true;
            } // end event handler

        // ----------------------
        private void buttonToggle_Click(object sender, EventArgs e)
        // ----------------------
            {
            // index in db table
            string indexProp = "Index";
            // The column ordinal comes from the table; the int indexer of a DataRowView reads the
            // table column with that ordinal.
            int indexColumn = m_DataTableIndex.Columns.IndexOf(indexProp);

            // data grid view
            int row = dataGridViewIndex.Rows.GetFirstRow(DataGridViewElementStates.Selected);
            // GetFirstRow and GetNextRow return -1 when no further selected row exists, which ends
            // the loop; each highlighted grid row has its flag flipped once.
            while (row >= 0)
                {
                int fId = (int)m_AssignedDataView[row][indexColumn];    // index in db table
                ColumnSelectedClicked(fId);
                row = dataGridViewIndex.Rows.GetNextRow(row, DataGridViewElementStates.Selected);
                }
            } // end event handler


        //
        // Boiler plate generated by Visual Studio
        // =======================================
        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            // Designer components are released only on an explicit Dispose, not on finalization.
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }
        
        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            DataGridViewCellStyle dataGridViewCellStyle1 = new DataGridViewCellStyle();
            DataGridViewCellStyle dataGridViewCellStyle2 = new DataGridViewCellStyle();
            this.dataGridViewIndex = new Jalvanor.NBM_TS.DataGridView01();
            this.ColumnIndexSel = new System.Windows.Forms.DataGridViewCheckBoxColumn();
            this.ColumnIndexIndex = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.ColumnIndexSub = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.ColumnIndexInfo = new System.Windows.Forms.DataGridViewImageColumn();
            this.ColumnIndexMode = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.ColumnIndexDateTime = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.ColumnIndexSN = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.ColumnIndexComment = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.labelWSZipImportAvailableDSs = new System.Windows.Forms.Label();
            this.buttonSelectAll = new DevComponents.DotNetBar.ButtonX();
            this.buttonToggle = new DevComponents.DotNetBar.ButtonX();
            this.panelMain.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dataGridViewIndex)).BeginInit();
            this.SuspendLayout();
            // 
            // panelMain
            // 
            this.panelMain.Controls.Add(this.buttonToggle);
            this.panelMain.Controls.Add(this.buttonSelectAll);
            this.panelMain.Controls.Add(this.labelWSZipImportAvailableDSs);
            this.panelMain.Controls.Add(this.dataGridViewIndex);
            // 
            // dataGridViewIndex
            // 
            this.dataGridViewIndex.AllowUserToAddRows = false;
            this.dataGridViewIndex.AllowUserToDeleteRows = false;
            this.dataGridViewIndex.AllowUserToResizeRows = false;
            this.dataGridViewIndex.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.dataGridViewIndex.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCells;
            this.dataGridViewIndex.BackgroundColor = System.Drawing.Color.White;
            this.dataGridViewIndex.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.Disable;
            dataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
            dataGridViewCellStyle1.BackColor = System.Drawing.Color.LightGray;
            dataGridViewCellStyle1.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            dataGridViewCellStyle1.ForeColor = System.Drawing.Color.Black;
            dataGridViewCellStyle1.SelectionBackColor = System.Drawing.Color.LightGray;
            dataGridViewCellStyle1.SelectionForeColor = System.Drawing.Color.Black;
            dataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.True;
            this.dataGridViewIndex.ColumnHeadersDefaultCellStyle = dataGridViewCellStyle1;
            this.dataGridViewIndex.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.dataGridViewIndex.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.ColumnIndexSel,
            this.ColumnIndexIndex,
            this.ColumnIndexSub,
            this.ColumnIndexInfo,
            this.ColumnIndexMode,
            this.ColumnIndexDateTime,
            this.ColumnIndexSN,
            this.ColumnIndexComment});
            dataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
            dataGridViewCellStyle2.BackColor = System.Drawing.Color.White;
            dataGridViewCellStyle2.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            dataGridViewCellStyle2.ForeColor = System.Drawing.Color.Black;
            dataGridViewCellStyle2.SelectionBackColor = System.Drawing.Color.LightGray;
            dataGridViewCellStyle2.SelectionForeColor = System.Drawing.Color.Black;
            dataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.False;
            this.dataGridViewIndex.DefaultCellStyle = dataGridViewCellStyle2;
            this.dataGridViewIndex.EnableHeadersVisualStyles = false;
            this.dataGridViewIndex.GridColor = System.Drawing.Color.DarkGray;
            this.dataGridViewIndex.Location = new System.Drawing.Point(21, 31);
            this.dataGridViewIndex.Name = "dataGridViewIndex";
            this.dataGridViewIndex.ReadOnly = true;
            this.dataGridViewIndex.RowHeadersVisible = false;
            this.dataGridViewIndex.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
            this.dataGridViewIndex.ShowCellErrors = false;
            this.dataGridViewIndex.ShowEditingIcon = false;
            this.dataGridViewIndex.ShowRowErrors = false;
            this.dataGridViewIndex.Size = new System.Drawing.Size(417, 195);
            this.dataGridViewIndex.TabIndex = 0;
            this.dataGridViewIndex.CellFormatting += new System.Windows.Forms.DataGridViewCellFormattingEventHandler(this.dataGridViewIndex_CellFormatting);
            // 
            // ColumnIndexSel
            // 
            this.ColumnIndexSel.DataPropertyName = "Selected";
            this.ColumnIndexSel.HeaderText = "ColumnIndexSel";
            this.ColumnIndexSel.Name = "ColumnIndexSel";
            this.ColumnIndexSel.ReadOnly = true;
            this.ColumnIndexSel.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic;
            // 
            // ColumnIndexIndex
            // 
            this.ColumnIndexIndex.DataPropertyName = "Index";
            this.ColumnIndexIndex.HeaderText = "ColumnIndexIndex";
            this.ColumnIndexIndex.Name = "ColumnIndexIndex";
            this.ColumnIndexIndex.ReadOnly = true;
            // 
            // ColumnIndexSub
            // 
            this.ColumnIndexSub.DataPropertyName = "Sub";
            this.ColumnIndexSub.HeaderText = "ColumnIndexSub";
            this.ColumnIndexSub.Name = "ColumnIndexSub";
            this.ColumnIndexSub.ReadOnly = true;
            // 
            // ColumnIndexInfo
            // 
            this.ColumnIndexInfo.DataPropertyName = "Info";
            this.ColumnIndexInfo.HeaderText = "ColumnIndexInfo";
            this.ColumnIndexInfo.Name = "ColumnIndexInfo";
            this.ColumnIndexInfo.ReadOnly = true;
            this.ColumnIndexInfo.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic;
            // 
            // ColumnIndexMode
            // 
            this.ColumnIndexMode.DataPropertyName = "Mode";
            this.ColumnIndexMode.HeaderText = "ColumnIndexMode";
            this.ColumnIndexMode.Name = "ColumnIndexMode";
            this.ColumnIndexMode.ReadOnly = true;
            // 
            // ColumnIndexDateTime
            // 
            this.ColumnIndexDateTime.DataPropertyName = "DateTime";
            this.ColumnIndexDateTime.HeaderText = "ColumnIndexDateTime";
            this.ColumnIndexDateTime.Name = "ColumnIndexDateTime";
            this.ColumnIndexDateTime.ReadOnly = true;
            // 
            // ColumnIndexSN
            // 
            this.ColumnIndexSN.DataPropertyName = "SerialNumber";
            this.ColumnIndexSN.HeaderText = "ColumnIndexSN";
            this.ColumnIndexSN.Name = "ColumnIndexSN";
            this.ColumnIndexSN.ReadOnly = true;
            // 
            // ColumnIndexComment
            // 
            this.ColumnIndexComment.DataPropertyName = "Comment";
            this.ColumnIndexComment.HeaderText = "ColumnIndexComment";
            this.ColumnIndexComment.Name = "ColumnIndexComment";
            this.ColumnIndexComment.ReadOnly = true;
            // 
            // labelWSZipImportAvailableDSs
            // 
            this.labelWSZipImportAvailableDSs.AutoSize = true;
            this.labelWSZipImportAvailableDSs.Location = new System.Drawing.Point(18, 15);
            this.labelWSZipImportAvailableDSs.Name = "labelWSZipImportAvailableDSs";
            this.labelWSZipImportAvailableDSs.Size = new System.Drawing.Size(154, 13);
            this.labelWSZipImportAvailableDSs.TabIndex = 1;
            this.labelWSZipImportAvailableDSs.Text = "labelWSZipImportAvailableDSs";
            // 
            // buttonSelectAll
            // 
            this.buttonSelectAll.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton;
            this.buttonSelectAll.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.buttonSelectAll.ColorScheme.DockSiteBackColorGradientAngle = 0;
            this.buttonSelectAll.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground;
            this.buttonSelectAll.Location = new System.Drawing.Point(488, 31);
            this.buttonSelectAll.Name = "buttonSelectAll";
            this.buttonSelectAll.Size = new System.Drawing.Size(41, 41);
            this.buttonSelectAll.TabIndex = 2;
            this.buttonSelectAll.Text = "All";
            this.buttonSelectAll.Click += new System.EventHandler(this.buttonSelectAll_Click);
            // 
            // buttonToggle
            // 
            this.buttonToggle.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton;
            this.buttonToggle.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.buttonToggle.ColorScheme.DockSiteBackColorGradientAngle = 0;
            this.buttonToggle.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground;
            this.buttonToggle.Location = new System.Drawing.Point(488, 78);
            this.buttonToggle.Name = "buttonToggle";
            this.buttonToggle.Size = new System.Drawing.Size(41, 41);
            this.buttonToggle.TabIndex = 3;
            this.buttonToggle.Text = "Toggle";
            this.buttonToggle.Click += new System.EventHandler(this.buttonToggle_Click);
            // 
            // WSZipImportDSSelection
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Name = "WSZipImportDSSelection";
            this.panelMain.ResumeLayout(false);
            this.panelMain.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dataGridViewIndex)).EndInit();
            this.ResumeLayout(false);

        }
        }
    }
