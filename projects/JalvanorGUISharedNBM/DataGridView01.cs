/*
 * A data grid that lets rows become selected only while a flag marks the change as user-driven: a
 * press on a normal cell, Up or Down, or SetCurrentRow. Deselection always passes. A press in the
 * column named ColumnIndexSel raises SelectionCellMouseDown with the row index instead, leaving
 * the selection unchanged.
 */
using System.Windows.Forms;

namespace Jalvanor.NBM_TS
{
    public delegate void SelectionCellMouseDownDelegate(int nRowIndex);
    public class DataGridView01 : DataGridView
    {
        bool m_fUserSelection;
        public event SelectionCellMouseDownDelegate SelectionCellMouseDown;
        /// <summary>
        /// Requests to select a row are dropped unless the flag is set, so other selection changes
        /// leave rows unselected.
        /// </summary>
        protected override void SetSelectedRowCore(int rowIndex, bool selected)
        {
            if (selected == false)
            {
                base.SetSelectedRowCore(rowIndex, false);
                return;
            }
            if (m_fUserSelection == true)
                base.SetSelectedRowCore(rowIndex, selected);
            return;
        }

        protected override void OnCellMouseDown(DataGridViewCellMouseEventArgs e)
        {
            // Header presses (row index below zero) reach base without setting the flag, so they
            // cannot select rows.
            if (e.RowIndex >= 0)
            {
                if (e.ColumnIndex >= 0 && Columns[e.ColumnIndex].Name == "ColumnIndexSel")
                {
                    // Нажата кнопка выбор
                    if (SelectionCellMouseDown != null)
                        SelectionCellMouseDown(e.RowIndex);
                }
                else
                {
                    m_fUserSelection = true;
                    base.OnCellMouseDown(e);
                }
            }
            else
            {
                base.OnCellMouseDown(e);
            }
        }
        protected override void OnMouseDown(MouseEventArgs e)
        {
            // Mono selects the row after OnCellMouseDown, still within OnMouseDown; a click on the selection cell keeps the marked row
            HitTestInfo hti = HitTest(e.X, e.Y);
            if (hti.RowIndex >= 0 && hti.ColumnIndex >= 0 && Columns[hti.ColumnIndex].Name == "ColumnIndexSel")
            {
                OnCellMouseDown(new DataGridViewCellMouseEventArgs(hti.ColumnIndex, hti.RowIndex, e.X, e.Y, e));
                return;
            }
            base.OnMouseDown(e);
            // Base handling calls OnCellMouseDown, which sets the flag, so it is cleared only
            // after base returns.
            m_fUserSelection = false;
        }
        /// <summary>
        /// Left empty, so base cell mouse-up handling and its event do not run.
        /// </summary>
        protected override void OnCellMouseUp(DataGridViewCellMouseEventArgs e)
        {
        }
        protected override void OnKeyDown(KeyEventArgs e)
        {
            if (e.KeyCode == Keys.Down || e.KeyCode == Keys.Up)
                m_fUserSelection = true;
            base.OnKeyDown(e);
            m_fUserSelection = false;
        }
        public void SetCurrentRow(int nRowIndex)
        {
            if (nRowIndex < RowCount)
            {
                m_fUserSelection = true;
                // Changing CurrentCell triggers the selection; when the row is already current, it
                // is selected directly.
                if (CurrentCell == null || CurrentCell.RowIndex != nRowIndex)
                {
                    CurrentCell = Rows[nRowIndex].Cells[0];
                }
                else
                {
                    Rows[nRowIndex].Selected = true;
                }
                m_fUserSelection = false;
            }
        }
    }
}
