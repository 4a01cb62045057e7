namespace Jalvanor.NBM_TS
{
	/// <summary>
	/// Command queue groups for CCommunicationManager.EnqueueCmd
	/// </summary>
	public static class ECommPrio
	{
		/// <summary>the common group, that no task view locks</summary>
		public const int Low = 0;
	}
}
