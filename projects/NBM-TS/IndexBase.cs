/*
 * Shows a DataTable of measurement datasets in a read-only grid through a DataView of its own,
 * with two columns of info labels above it and mark buttons below it. User actions become events
 * that carry the dataset's Index column value rather than a grid row number. AssignDataSource
 * binds the view, and OnLoad or the first AssignDataSource call fills the headers and labels from
 * CDictionary and sizes the columns to their text. Header clicks only rewrite the view's Sort
 * string, so grid row i stays view row i, and every handler relies on this when it reads the Index
 * value. Marking itself is left to subscribers: the control raises ColumnSelectedClicked and then
 * repaints.
 */
using System;
using System.Data;
using System.Drawing;
using System.Windows.Forms;
using System.Globalization;
using System.Collections.Generic;

namespace Jalvanor.NBM_TS {
    /// <summary>
    /// Summary description for CIndex.
    /// </summary>
    public partial class IndexBase : UserControl {
		#region Fields

		/// <summary>
		/// Set true when exactly one row is selected and false when none is selected; the
		/// multi-select branch reads it to decide whether subscribers must be told that no single
		/// dataset is marked any more.
		/// </summary>
		private bool m_fOneDatasetMarked;
		/// <summary>
		/// Direction of the next "All" click. False means the next click raises events for rows
		/// whose Selected value is true, and true means rows whose Selected value is false; each
		/// click flips it.
		/// </summary>
		public bool m_fDeSelectAll;
		/// <summary>
		/// Set only by AssignMultilingualTexts, which also registers the format-change handlers, so
		/// that registration happens once.
		/// </summary>
		private bool m_fMultilingualTextsAssigned;
		/// <summary>
		/// Null until AssignDataSource runs; the header click, All and Toggle handlers return early
		/// while it is null.
		/// </summary>
		protected DataView m_AssignedDataView;

		#endregion Fields

        #region Delegates and events

		/// <summary>
		/// The argument carries the Index value of the single selected dataset, or -1 when no
		/// single dataset is selected.
		/// </summary>
		public event MarkedDatasetChangedDelegate MarkedDatasetChanged;

		/// <summary>
		/// Raised once per dataset whose mark should change, with its Index value; the control
		/// never changes the Selected value itself.
		/// </summary>
		public event ColumnSelectedClickedDelegate ColumnSelectedClicked;

		/// <summary>
		/// Carries the Index value of the first selected row; it is not raised when no row is
		/// selected.
		/// </summary>
		public event PlayInfoButtonClickedDelegate PlayInfoClicked;

		/// <summary>
		/// Carries no dataset, only EventArgs.Empty.
		/// </summary>
		public event StopInfoButtonClickedDelegate StopInfoClicked;

		#endregion Delegates and events

		#region Construction and initialization

		/// <summary>
		/// Wires the grid's own cell mouse-down event, then shows the four buttons as images only.
		/// </summary>
		public IndexBase() {
			this.InitializeComponent();

			this.dataGridViewIndex.SelectionCellMouseDown += new SelectionCellMouseDownDelegate( dataGridViewIndex_SelectionCellMouseDown );

			// The designer texts are cleared so that only the images set below appear on the
			// buttons.
			this.buttonIndexStop.Text = String.Empty;
			this.buttonIndexPlay.Text = String.Empty;
			this.buttonSelectAll.Text = String.Empty;
			this.buttonToggle.Text = String.Empty;
			this.buttonIndexStop.Image = Jalvanor.Properties.Resources.Stop_16;
			this.buttonIndexPlay.Image = Jalvanor.Properties.Resources.Start_16;
			this.buttonSelectAll.Image = Jalvanor.Properties.Resources.Select_all_32;
			this.buttonToggle.Image = Jalvanor.Properties.Resources.Select_marked_32;

            // Necessary, otherwise false on click events
            dataGridViewIndex.Columns[ColumnIndexInfo.Name].DefaultCellStyle.NullValue = null;

			// Alignment
			dataGridViewIndex.Columns[ColumnIndexIndex.Name].DefaultCellStyle.Alignment =
				DataGridViewContentAlignment.MiddleRight;

			dataGridViewIndex.Columns[ColumnIndexSub.Name].DefaultCellStyle.Alignment =
				DataGridViewContentAlignment.MiddleRight;
		}

        /***********************************************************************************************************************/
        /***********************************************************************************************************************/
        /***********************************************************************************************************************/
		/// <summary>
		/// DataGrid must not be connected to the DataTable directly, because its columns may be shifted and resized
		/// by the user, which has an influence to the whole application (e.g. info strings)
		/// Therefore a separated view is created
		/// </summary>
		/// <param name="dataTable"></param>
		public void AssignDataSource( DataTable dataTable ) {
			// Headers are filled before binding, so the first display already has translated,
			// sized columns.
			if( !this.m_fMultilingualTextsAssigned ) {
				this.AssignMultilingualTextsHelper();
			}

			// A new view is made on every call, replacing the previous one; because AllowEdit is
			// false, grid edits cannot reach the table.
			DataView dataView = new DataView( dataTable );
			dataView.AllowEdit = false;
			m_AssignedDataView = dataView;

			dataGridViewIndex.DataSource = dataView;
		}

		#endregion Construction and initialization

		#region Public methods and properties

		/// <summary>
		/// Uppercase row of labels.
		/// </summary>
		protected string TextA1 { set { this.labelIndexInfoA1.Text = value; } }
		protected string TextA2 { set { this.labelIndexInfoA2.Text = value; } }
		protected string TextA3 { set { this.labelIndexInfoA3.Text = value; } }
		protected string TextA4 { set { this.labelIndexInfoA4.Text = value; } }
		protected string TextA5 { set { this.labelIndexInfoA5.Text = value; } }

		/// <summary>
		/// Lowercasse row of labels.
		/// </summary>
		protected string TextB1 { set { this.labelIndexInfoB1.Text = value; } }
		protected string TextB2 { set { this.labelIndexInfoB2.Text = value; } }
		protected string TextB3 { set { this.labelIndexInfoB3.Text = value; } }
		protected string TextB4 { set { this.labelIndexInfoB4.Text = value; } }
		protected string TextB5 { set { this.labelIndexInfoB5.Text = value; } }

		/// <summary>
		/// Control of button below lowercasse labels.
		/// </summary>
		protected bool ButtonB5Visible { set { this.buttonB5.Visible = value; } }
		protected bool ButtonB5Enabled { set { this.buttonB5.Enabled = value; } }
		
		/// <summary>
		/// Disable SN column in case just one device is in charge
		/// </summary>
		protected bool ColumnSNVisible { set { this.ColumnIndexSN.Visible = value; } }
        
        /**********************************************************************************************************************/
        /**********************************************************************************************************************/
        /**********************************************************************************************************************/
		/// <summary>
		/// Assign multilingual texts to a datagridview column and adapt its size
		/// </summary>
		/// <param name="Column"></param>
		private void AssignMultilingualColumnHeaderTexts( DataGridViewColumn Column ) {
			string sDictionaryText;
			Font GridFont = dataGridViewIndex.ColumnHeadersDefaultCellStyle.Font;

			// The column's Name serves as the dictionary key, so renaming a column changes which
			// text it gets.
			sDictionaryText = CDictionary.GetDictionaryEntry( Column.Name );
			Column.HeaderText = sDictionaryText;
			// Width is the rendered header text plus 27 pixels; for example, a text measuring 60
			// pixels gives a width of 87.
			Column.Width = TextRenderer.MeasureText( sDictionaryText, GridFont ).Width +3+24;
		}
        /**********************************************************************************************************************/
        /**********************************************************************************************************************/
        /**********************************************************************************************************************/
		/// <summary>
		/// Has to be called after Construction, because components may be added after the constructor in the form init
		/// </summary>
		private void AssignMultilingualTextsHelper() {
			this.AssignMultilingualColumnHeaderTexts( ColumnIndexSel );
			this.AssignMultilingualColumnHeaderTexts( ColumnIndexIndex );
			this.AssignMultilingualColumnHeaderTexts( ColumnIndexSub );
			this.AssignMultilingualColumnHeaderTexts( ColumnIndexInfo );
			this.AssignMultilingualColumnHeaderTexts( ColumnIndexMode );
			// Mode gets at least 70 pixels even when its header text is short.
			if( ColumnIndexMode.Width < 70 ) {
				ColumnIndexMode.Width = 70;
			}
			this.AssignMultilingualColumnHeaderTexts( ColumnIndexSN );
			this.AssignMultilingualColumnHeaderTexts( ColumnIndexDateTime );
			// DateTime gets at least 120 pixels, which leaves room for the formatted date and
			// time.
			if( ColumnIndexDateTime.Width < 120 ) {
				ColumnIndexDateTime.Width = 120;
			}
			// Only the header text is set here, because the comment column's width is computed in
			// dataGridViewIndex_SizeChanged.
			ColumnIndexComment.HeaderText = CDictionary.GetDictionaryEntry( ColumnIndexComment.Name );

			this.labelIndexSelectAll.Text = CDictionary.GetDictionaryEntry( labelIndexSelectAll.Name );
			this.labelIndexToggle.Text = CDictionary.GetDictionaryEntry( labelIndexToggle.Name );

			this.buttonIndexPlay.Tooltip = CDictionary.GetDictionaryEntry( buttonIndexPlay.Name );
			this.buttonIndexStop.Tooltip = CDictionary.GetDictionaryEntry( buttonIndexStop.Name );

			// Format provider and format string both come from shared settings; later format
			// changes update only the format string.
			ColumnIndexDateTime.DefaultCellStyle.FormatProvider = CSharedObjects.DateTimeFormatInfo;
			ColumnIndexDateTime.DefaultCellStyle.Format = CApplicationSettings.DateAndTimeFormat;
		}

        /***********************************************************************************************************************/
        /***********************************************************************************************************************/
        /***********************************************************************************************************************/
		private void RegisterToEvents() {
			// Both events use one handler, because either change alters the combined
			// DateAndTimeFormat.
			CSharedObjects.DateFormatChanged	+= HandleDateTimeFormatChanged;
			CSharedObjects.TimeFormatChanged	+= HandleDateTimeFormatChanged;
		}

        /**********************************************************************************************************************/
        /**********************************************************************************************************************/
        /**********************************************************************************************************************/
		/// <summary>
		/// Will be called when the ime format or date format is changed by the user
		/// </summary>
		/// <param name="e"></param>
		private void HandleDateTimeFormatChanged( EventArgs e ) {
			// Re-reads the combined format, and the grid applies it on its next repaint of the
			// column.
			dataGridViewIndex.Columns[ColumnIndexDateTime.Name].DefaultCellStyle.Format = CApplicationSettings.DateAndTimeFormat;
		}

		/// <summary>
		/// Can be overwritten if additional texts are to be set for derived controls
		/// </summary>
		protected virtual void AssignMultilingualTexts() {
			// The helper may already have run from AssignDataSource; the handlers are still
			// registered only here.
			if( !this.m_fMultilingualTextsAssigned ) {
				this.AssignMultilingualTextsHelper();
				this.RegisterToEvents();
			}
			this.m_fMultilingualTextsAssigned = true;
		}

		protected override void OnLoad( EventArgs e ) {
			// In the designer the dictionary is not queried and the designer texts stay visible.
			if( this.DesignMode ) {
				return;
			}

			// Texts are set before base.OnLoad raises Load, so Load subscribers see translated
			// headers.
			this.AssignMultilingualTexts();

			base.OnLoad( e );
		}

        /***********************************************************************************************************************/
        /***********************************************************************************************************************/
        /***********************************************************************************************************************/
		private void dataGridViewIndex_SizeChanged( object sender, EventArgs e ) {
			// The comment column takes the grid width left over by the other columns, but never
			// less than 100 pixels.
			int iTotalWidth = 0;
			int iAddWidth;

			for( int i = 0, iColumnCount = this.dataGridViewIndex.ColumnCount; i < iColumnCount; i++ ) {
				if( this.dataGridViewIndex.Columns[i].Visible ) {
					iTotalWidth += this.dataGridViewIndex.Columns[i].Width;
				}
			}

			iTotalWidth -= ColumnIndexComment.Width;
			// Example: a 450-pixel grid with 300 pixels of other columns gives 147; with 380
			// pixels of other columns the result is 67, so 100 is used.
			iAddWidth = this.dataGridViewIndex.Width - iTotalWidth -3;

			if( iAddWidth > 100 ) {
				this.dataGridViewIndex.Columns[ColumnIndexComment.Name].Width = iAddWidth;
			}
			else {
				this.dataGridViewIndex.Columns[ColumnIndexComment.Name].Width = 100;
			}
		}

		private void dataGridViewIndex_ColumnHeaderMouseClick( object sender, DataGridViewCellMouseEventArgs e ) {
			// Sorting acts on the view, so without a bound view there is nothing to sort.
			if( m_AssignedDataView == null ) {
				return;
			}

			var column = this.dataGridViewIndex.Columns[e.ColumnIndex];

			// The comparison is exact, so only Ctrl alone ignores the click, and Ctrl+Shift falls
			// through to a plain sort.
			if( ModifierKeys == Keys.Control ) {
				return;
			}

			// Procedure in case sorting is desired as 'stable sorting', where 'older' sorting is preserved
			else if( ModifierKeys == Keys.Shift ) {

				// The current Sort string is edited in place, which keeps earlier sort keys and
				// their priority.
				string sFilter = m_AssignedDataView.Sort;
				if( sFilter == null ) {
					sFilter = String.Empty;
				}

				// The glyph here is set explicitly, because it is what the next Shift-click reads
				// to know this column's direction.
				switch( column.HeaderCell.SortGlyphDirection ) {
					case SortOrder.Ascending: {
						m_AssignedDataView.Sort = sFilter.Replace( column.DataPropertyName + " ASC", column.DataPropertyName + " DESC" );
						this.dataGridViewIndex.Columns[e.ColumnIndex].HeaderCell.SortGlyphDirection = SortOrder.Descending;
						break;
					}
					case SortOrder.Descending: {
						m_AssignedDataView.Sort = sFilter.Replace( column.DataPropertyName + " DESC", column.DataPropertyName + " ASC" );
						this.dataGridViewIndex.Columns[e.ColumnIndex].HeaderCell.SortGlyphDirection = SortOrder.Ascending;
						break;
					}
					case SortOrder.None: {
						// An unsorted column is appended as the lowest-priority key; for example,
						// "Index ASC" becomes "Index ASC,Mode ASC".
						m_AssignedDataView.Sort = ( sFilter.Length > 0 ? sFilter + "," : String.Empty ) + column.DataPropertyName + " ASC";
						this.dataGridViewIndex.Columns[e.ColumnIndex].HeaderCell.SortGlyphDirection = SortOrder.Ascending;
						break;
					}
				}
				return;
			}

			// A plain click replaces all sort keys with this column alone; ascending turns to
			// descending, and any other state turns to ascending.
			switch( column.HeaderCell.SortGlyphDirection ) {
				case SortOrder.Ascending: {
					m_AssignedDataView.Sort = column.DataPropertyName + " DESC";
					break;
				}
				case SortOrder.None:
				case SortOrder.Descending: {
					m_AssignedDataView.Sort = column.DataPropertyName + " ASC";
					break;
				}
			}
		}
        /***********************************************************************************************************************/
        /***********************************************************************************************************************/
        /***********************************************************************************************************************/
		#region User Interaction

		private void dataGridViewIndex_SelectionChanged( object sender, EventArgs e ) {
			// 0 selected datasets
			int iRowCount = dataGridViewIndex.Rows.GetRowCount( DataGridViewElementStates.Selected );
			// No selection tells subscribers that no dataset is marked.
			if( iRowCount == 0 ) {
				m_fOneDatasetMarked = false;
				if( this.MarkedDatasetChanged != null ) {
					IndexEventArgs args = new IndexEventArgs( -1 );
					this.MarkedDatasetChanged( this, args );
				}
			}
			// 'other than 1' selected datasets
			// Although the implementation allows selection of more than one dataset, this is prevented intentionally here, because deletition of more than
			// datasets would be confusing and inconvenient for the user
			// Nevertheless, more than one dataset can be selected using the 'All' button
			else if( ModifierKeys == Keys.Control || ModifierKeys == Keys.Shift || iRowCount > 1 ) {
				// Subscribers get -1 only when a single dataset was marked before; otherwise this
				// branch raises nothing.
				if( m_fOneDatasetMarked ) {
					if( this.MarkedDatasetChanged != null ) {
						IndexEventArgs args = new IndexEventArgs( -1 );
						this.MarkedDatasetChanged( this, args );
					}
				}
			}
			// exactly 1 selected dataset
			else if( iRowCount == 1 ) {
				// Repaints before the event so that the new selection is visible while subscribers
				// run.
				m_fOneDatasetMarked = true;

                dataGridViewIndex.Refresh();
                if (this.MarkedDatasetChanged != null)
                {
                    int iSelectedRow;
                    // Grid row position equals view position, so the same number indexes
                    // m_AssignedDataView; the Index column must hold int values for the unboxing
                    // cast.
                    iSelectedRow = dataGridViewIndex.Rows.GetFirstRow(DataGridViewElementStates.Selected);
                    iSelectedRow = (int)(this.m_AssignedDataView[iSelectedRow][ColumnIndexIndex.DataPropertyName]);
                    IndexEventArgs args = new IndexEventArgs( iSelectedRow );
                    this.MarkedDatasetChanged( this, args );

                    // case selection from shortcuts panel
                    if (!args.Handled)
                    {
                        // Clearing the selection raises SelectionChanged again, which runs the
                        // zero-row branch and sends -1.
                        dataGridViewIndex.ClearSelection();
                    }
                }				
			}
		}

		/// <summary>
		/// Without a subscriber no marks can change, so nothing is done.
		/// </summary>
		private void ButtonSelectAll_Click( object sender, EventArgs e ) {
			if( ColumnSelectedClicked == null ) {
				return;
			}

			if( m_AssignedDataView == null ) {
				return;
			}

			IndexEventArgs args;
			string sIndexName = ColumnIndexIndex.DataPropertyName;
			string sSelName = ColumnIndexSel.DataPropertyName;

			// Walks all view rows, including any not selected in the grid. Example: Selected
			// values [true, false, true] with m_fDeSelectAll false raise events for rows 0 and 2.
			List<int> lIndices = new List<int>();
			for( int i = 0, iViewRowCount = m_AssignedDataView.Count; i < iViewRowCount; i++ ) {
				if( (bool) m_AssignedDataView[i][sSelName] == !m_fDeSelectAll ) {
					lIndices.Add( (int) m_AssignedDataView[i][sIndexName] );
				}
            }
			foreach( int iIndex in lIndices ) {
				args = new IndexEventArgs( iIndex );
				ColumnSelectedClicked( this, args );
			}

			// Flipped even when no row matched, so the next click handles the opposite Selected
			// value.
			m_fDeSelectAll = !m_fDeSelectAll;

			// Repaints so the check boxes show the marks the subscribers changed.
			this.dataGridViewIndex.Refresh();
		}


		private void ButtonToggle_Click( object sender, EventArgs e ) {
			if( ColumnSelectedClicked == null ) {
				return;
			}

			if( m_AssignedDataView == null ) {
				return;
			}

			IndexEventArgs args;
			string sIndexName = ColumnIndexIndex.DataPropertyName;
			int iSelectedRow;

			// GetFirstRow and GetNextRow return -1 when no further selected row exists, which ends
			// the loop; an empty selection raises nothing.
			List<int> lIndices = new List<int>();
			iSelectedRow = this.dataGridViewIndex.Rows.GetFirstRow( DataGridViewElementStates.Selected );
			while( iSelectedRow >= 0 ) {
				// Each selected grid row position is read from the view at the same position to
				// get its Index value.
				lIndices.Add( (int) m_AssignedDataView[iSelectedRow][sIndexName] );
				iSelectedRow = this.dataGridViewIndex.Rows.GetNextRow( iSelectedRow, DataGridViewElementStates.Selected );
			}
			foreach( int iIndex in lIndices ) {
				args = new IndexEventArgs( iIndex );
				ColumnSelectedClicked( this, args );
			}

			this.dataGridViewIndex.Refresh();
		}

		#region Control Button B5

		/// <summary>
		/// Can be overwritten in derived classes to connect additional events
		/// </summary>
		protected virtual void OnButtonB5Clicked() {

		}

		private void buttonB5_Click( object sender, EventArgs e ) {
			// Forwards to the virtual hook so derived controls need not subscribe to the button
			// themselves.
			this.OnButtonB5Clicked();
		}

		#endregion Control Button B5

        #region Play/Stop audio info button

        private void PlayInfoButton_Click( object sender, EventArgs e )
        {
            if( this.PlayInfoClicked != null ) {
				int iSelectedRow;
				// Only the first selected row is played, even when several rows are selected.
				iSelectedRow = this.dataGridViewIndex.Rows.GetFirstRow( DataGridViewElementStates.Selected );
				if( iSelectedRow < 0 ) {
					return;
				}
				// Reuses the variable to hold the Index value instead of the row position.
				iSelectedRow = (int) (this.m_AssignedDataView[iSelectedRow][ ColumnIndexIndex.DataPropertyName]);

				IndexEventArgs args = new IndexEventArgs( iSelectedRow );
				this.PlayInfoClicked( this, args );
			}
		}


		private void StopInfoButton_Click( object sender, EventArgs e ) {
			if( this.StopInfoClicked != null ) {
				this.StopInfoClicked( this, EventArgs.Empty );
			}
		}

        // required for additionally display of the speaker icon
        private void dataGridViewIndex_CellFormatting( object sender, DataGridViewCellFormattingEventArgs e )
        {
            // The Info column's values must be bool; true shows the speaker image and false shows
            // a blank image.
            if( dataGridViewIndex.Columns[e.ColumnIndex].Name == ColumnIndexInfo.Name)
            {
                if( (bool)e.Value )
                    e.Value = Speaker;
                else
                    e.Value = EmptyDGVImage;

                // Marks the value as final, so the grid does not try to convert the image again.
                e.FormattingApplied = true;
            }
        }

        #endregion Audio info

		#endregion User Interaction

		/// <summary>
		/// Used to set focus to grid by keys
		/// </summary>
		public void SetFocusToIndex() {
			// Only moves keyboard focus; it does not change the selection.
			this.dataGridViewIndex.Focus();
		}

		/// <summary>
		/// Set current cell/row to the top, including the generation and propagation of an selection event
		/// </summary>
		public void MarkFirstRowInTable() {
			int iRow = 0;
			// Row 0 is passed to the grid's own SetCurrentRow.
			this.dataGridViewIndex.SetCurrentRow( iRow );
		}
		/// <summary>
		/// Set current cell/row to the last one, including the generation and propagation of a selection event
		/// </summary>
		public void MarkLastRowInTable() {
			// With no rows the value passed is -1.
			int iRow = this.dataGridViewIndex.RowCount - 1;
			this.dataGridViewIndex.SetCurrentRow( iRow );
		}

		/// <summary>
		/// Control of status of the "Play" button
		/// </summary>
		public bool ButtonPlayEnabled { set { this.buttonIndexPlay.Enabled = value; } }

		/// <summary>
		/// Control of status of the "Stop" button
		/// </summary>
		public bool ButtonStopEnabled { set { this.buttonIndexStop.Enabled = value; } }


		#endregion Public methods and properties

		#region Private methods and properties

		#region Column configuration

		/// <summary>
		/// Static, so one image is shared by every instance of the control.
		/// </summary>
		static Image Speaker = Jalvanor.Properties.Resources.Speaker;

		static Image EmptyDGVImage = Jalvanor.Properties.Resources.EmptyDataGridImage;
        /**********************************************************************************************************************/
        /**********************************************************************************************************************/
        /**********************************************************************************************************************/
		private void dataGridViewIndex_SelectionCellMouseDown( int rowIndex ) {
			if( ColumnSelectedClicked == null ) {
				return;
			}

			int iIndex;
			string sIndexName = ColumnIndexIndex.DataPropertyName;
			// rowIndex is used directly as a position in m_AssignedDataView, which matches the
			// grid because the grid is bound to that view.
			iIndex = (int) (this.m_AssignedDataView[rowIndex][sIndexName]);

			ColumnSelectedClicked( this, new IndexEventArgs( iIndex ) );

			// Repaints only this row so that its check box shows the new mark.
			this.dataGridViewIndex.InvalidateRow( rowIndex );
		}

		#endregion Button in column

		#endregion Private methods and properties


	}

}
