namespace Jalvanor.NBM_TS
{
	/// <summary>
	/// Data of LimitValueChangedDelegate: the number of limit values that were changed
	/// </summary>
	public class LimitValueChangedEventArgs : System.EventArgs
	{
		private int m_nCount;

		public LimitValueChangedEventArgs(int Count)
		{
			m_nCount = Count;
		}

		/// <summary>number of changed limit values</summary>
		public int Count
		{
			get { return m_nCount; }
		}
	}
}
