namespace Jalvanor.NBM_TS
{
    using Jalvanor.DeviceCommunication.NBM;
    using System;
    using System.Collections.Generic;

    //Check every newly connected device if it has to be recalibrated
    public static class CDeviceCalWarning
    {
        //Show warning if Calibration Due Date is reached
        //Remarks: spam prevention if e.g. the same device is connected to a PC again and again
        public static bool DeviceCalWarning(CDeviceInfoResp devInfoResp)
        {
            // set SharedObjects for connected device
            CSharedObjects.CommManager.FirmwareVersion = devInfoResp.FirmwareVersionDevice;
            CSharedObjects.ConnectedDeviceFWVersion = devInfoResp.FirmwareVersionDevice;
            CSharedObjects.ConnectedDeviceSerialNumber = devInfoResp.SerialNumber;
            CSharedObjects.ConnectedDeviceCalibrationDate = devInfoResp.CalibrationDate;
            CSharedObjects.ConnectedDeviceCalDueDate = devInfoResp.CalibrationDueDate;
            CSharedObjects.ConnectedDeviceProductName = devInfoResp.ProductName;
            CSharedObjects.ConnectedDeviceOptions = devInfoResp.Options;

            //Show dialog only once for each device
            if (!m_AlreadyConnectedDevices.Contains(devInfoResp.SerialNumber))
            {
                m_AlreadyConnectedDevices.Add(devInfoResp.SerialNumber);
                if (CApplicationSettings.WarnCalibration)
                {
                    TimeSpan timeSpan = new TimeSpan(CApplicationSettings.WarnDaysBeforeCal, 0, 0, 0);
                    DateTime DeviceCalDueDate = devInfoResp.CalibrationDueDate.Subtract(timeSpan);
                    if (DeviceCalDueDate.CompareTo(DateTime.Now) < 0)
                    {
                        OKBox.ShowDialog(CDictionary.GetDictionaryEntry("CalWarningTextDevice"), CDictionary.GetDictionaryEntry("MainFormTitle"), OKBox.teIcon.INFORMATION);
                    }
                }
                return false;
            }
            else
            {
                return true;
            }
        }

        private static List<string> m_AlreadyConnectedDevices = new List<string>();
    } // class CDeviceCalWarning

} // namespace Jalvanor.NBM_TS
