using System;
using System.Windows.Forms;

namespace Jalvanor.NBM_TS
{
	/// <summary>
	/// Task view "General" of the live measurement: the device and probe parameters of the
	/// connected meter. The rows that belong to a stored dataset (count, storing time, voice
	/// comment, ...) and those the measurement parameters panel sets are hidden.
	/// </summary>
	public class TaskViewGeneralMeas : TaskViewGeneralDL
	{
		#region Members

		/// <summary>rows of CGeneralHelpers.astrParamNames not shown for the live measurement</summary>
		public int[] m_anRowIndices = new int[] { 1, 2, 3, 4, 5, 6, 7, 33, 34, 35, 36, 37, 38, 39, 40, 41, 42, 43, 44, 45, 46, 47, 48 };

		#endregion

		#region Overridden members

		public override void BecomeActive()
		{
			m_fActive = true;
			if (m_DatasetToDisplay == null)
				LabelMsgsText = CDictionary.GetDictionaryEntry(CSharedObjects.CommManager.IsConnected ? "labelMsgsNoDataset" : "labelMsgsDisconnected");
			DisplayDataset();
		}

		protected override void DisplayDataset()
		{
			base.DisplayDataset();
			HideRows(m_anRowIndices);
		}

		#endregion

		#region Implementation

		/// <summary>
		/// hides the parameter rows with the given indices
		/// </summary>
		public void HideRows(int[] RowIndices)
		{
			foreach (int nIndex in RowIndices)
			{
				if (nIndex < dataGridViewParams.Rows.Count)
					dataGridViewParams.Rows[nIndex].Visible = false;
			}
		}

		#endregion
	}
}
