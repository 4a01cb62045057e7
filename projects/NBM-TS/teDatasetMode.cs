namespace Jalvanor.NBM_TS
{
	/// <summary>
	/// Where the dataset shown by a chart view comes from: a datalogger download or the live
	/// measurement (running, or held by the pause button)
	/// </summary>
	public enum teDatasetMode
	{
		tDataSetDL,
		tDataSetLive,
		tDataSetHold
	}
}
