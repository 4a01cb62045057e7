/*
 * Declares delegate signatures for notifications and queries. Most take only EventArgs with no
 * sender, so handlers cannot tell which object raised them. A few instead carry a single bool or
 * string value.
 */
using System;

namespace Jalvanor.NBM_TS
{
	public delegate void DatasetArchiveInUseDelegate( bool InUse );
	/// <summary>
	/// This is the only delegate here that returns a value, so it is shaped for asking a question
	/// rather than for reporting an event.
	/// </summary>
	public delegate bool IsControlEnabledDelegate();
	public delegate void EnableControlDelegate( bool Value );
	/// <summary>
	/// This is the only delegate here with the object-sender-plus-EventArgs shape, so any method
	/// with that signature can be bound to it.
	/// </summary>
	public delegate void SelectedComboboxItemChangedDelegate( object sender, EventArgs e );
	public delegate void TimeFormatChangedDelegate( EventArgs e );
	public delegate void DateFormatChangedDelegate( EventArgs e );
	public delegate void GPSFormatChangedDelegate( EventArgs e );
	public delegate void GPSHeightChangedDelegate( EventArgs e );
	public delegate void PenSettingsChangedDelegate( EventArgs e );
	public delegate void UserStandardsChangedDelegate( EventArgs e );
	public delegate void StatusLineMessageDelegate( string Message );
	public delegate void StatusLineProgressMarqueeModeDelegate( bool Marquee );
	public delegate void ZipExportClickedDelegate( EventArgs e );
	public delegate void CommSequenceStartingDelegate( EventArgs e );
	public delegate void CommSequenceEndedDelegate( EventArgs e );
	public delegate void MainFormInitialCmdsFinishedDelegate( EventArgs e );
}
