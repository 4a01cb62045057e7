/*
 * Declares the void callback signatures that the program's parameter-change, form,
 * measurement-flow and timer-measurement events use. Each takes System.EventArgs except the one
 * for new actual data, which carries a float reading.
 */
namespace Jalvanor.NBM_TS
{
    public delegate void GeneralMeasParamsAutoZeroChangedDelegate(System.EventArgs e);
    public delegate void GeneralMeasParamsFreqCorrChangedDelegate(System.EventArgs e);
    public delegate void HistoryMeasParamsTimeScaleChangedDelegate(System.EventArgs e);
    public delegate void LiveValueFormHideChangedDelegate(System.EventArgs e);
    public delegate void LiveValueFormQuitChangedDelegate(System.EventArgs e);
    public delegate void MeasFlowCmdZeroingDelegate(System.EventArgs e);
    /// <summary>
    /// Handlers get the reading as a plain float argument, so there is no EventArgs object to
    /// unwrap or cast.
    /// </summary>
    public delegate void MeasFlowNewActDataDelegate(float fActVal);
    public delegate void MeasFlowNewHistoryDataDelegate(System.EventArgs e);
    public delegate void MeasFlowNewTimerDataDelegate(System.EventArgs e);
    public delegate void MonXYZHistoryMeasParamsAvgTimeChangedDelegate(System.EventArgs e);
    public delegate void MonXYZHistoryMeasParamsResultTypChangedDelegate(System.EventArgs e);
    public delegate void MonXYZMeasParamsDisplayChangedDelegate(System.EventArgs e);
    public delegate void TimerMeasParamsChangedDelegate(System.EventArgs e);
    /// <summary>
    /// Prepare, start and stop are separate signatures, so one handler can be attached to any
    /// single stage on its own.
    /// </summary>
    public delegate void TimerMeasPrepareDelegate(System.EventArgs e);
    public delegate void TimerMeasStartDelegate(System.EventArgs e);
    public delegate void TimerMeasStopDelegate(System.EventArgs e);
}
