namespace Jalvanor.NBM_TS
{
	/// <summary>
	/// Signal status of a value cell, as CValuesHelpers reports it per value
	/// </summary>
	public enum teOverrange : byte
	{
		Above = CValuesHelpers.SignalOD
	}
}
