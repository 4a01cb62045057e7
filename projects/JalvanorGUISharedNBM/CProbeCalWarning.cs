/*
 * Copies a probe's reported details into shared application state on every call. The first time
 * each serial number is seen, it shows an informational dialog if calibration warnings are enabled
 * and the due date, less the configured warning days, has passed.
 */
namespace Jalvanor.NBM_TS
{
    using Jalvanor.DeviceCommunication.NBM;
    using System;
    using System.Collections.Generic;

    //Check every newly connected probe if it has to be recalibrated
    public static class CProbeCalWarning
    {
        public static void ProbeCalWarning(CProbeInfoResp probeInfoResp)
        {
            // Save new Probe Info
            CSharedObjects.ConnectedProbeProductName = probeInfoResp.ProductName;
            CSharedObjects.ConnectedProbeSerialNumber = probeInfoResp.SerialNumber;
            CSharedObjects.ConnectedProbeCalibrationDate = probeInfoResp.CalibrationDate;
            CSharedObjects.ConnectedProbeCalDueDate = probeInfoResp.CalibrationDueDate;
            CSharedObjects.ConnectedProbeFieldType = probeInfoResp.FieldType;
            CSharedObjects.ConnectedProbeLowerFreqLimitA = probeInfoResp.LowerFrequencyLimitA;
            CSharedObjects.ConnectedProbeUpperFreqLimitA = probeInfoResp.UpperFrequencyLimitA;
            CSharedObjects.ConnectedProbeLowerFreqLimitB = probeInfoResp.LowerFrequencyLimitB;
            CSharedObjects.ConnectedProbeUpperFreqLimitB = probeInfoResp.UpperFrequencyLimitB;
            CSharedObjects.ConnectedProbeShaped = probeInfoResp.Shaped;
            CSharedObjects.ConnectedProbeStandardName = probeInfoResp.StandardName;

            //Show dialog only once for each probe
            if (!m_AlreadyConnectedProbes.Contains(probeInfoResp.SerialNumber))
            {
                // The serial is recorded before the settings check, so a probe first seen while
                // warnings are off is never warned about later.
                m_AlreadyConnectedProbes.Add(probeInfoResp.SerialNumber);
                // Probes whose product name is "---" never trigger the warning.
                if (CApplicationSettings.WarnCalibration && (probeInfoResp.ProductName != "---"))
                {
                    TimeSpan timeSpan = new TimeSpan(CApplicationSettings.WarnDaysBeforeCal, 0, 0, 0);
                    // For example, a due date of 1 March with 30 warning days gives 30 January,
                    // and the dialog appears on any first connection after that.
                    DateTime ProbeCalDueDate = probeInfoResp.CalibrationDueDate.Subtract(timeSpan);
                    if (ProbeCalDueDate.CompareTo(DateTime.Now) < 0)
                    {
                        OKBox.ShowDialog(CDictionary.GetDictionaryEntry("CalWarningTextProbe"), CDictionary.GetDictionaryEntry("MainFormTitle"), OKBox.teIcon.INFORMATION);
                    }
                }
            }
        }

        /// <summary>
        /// Serial numbers already checked; static and never cleared here, so it lasts for the whole
        /// process.
        /// </summary>
        private static List<string> m_AlreadyConnectedProbes = new List<string>();
    } // class CProbeCalWarning

} // namespace Jalvanor.NBM_TS
