/*
 * Handler signature taking the sending CCommunicationManager and a
 * FirmwareUpdaterDetectedEventArgs.
 */
namespace Jalvanor.DeviceCommunication.NBM
{
    public delegate void FirmwareUpdaterDetectedDelegate( CCommunicationManager sender, FirmwareUpdaterDetectedEventArgs e );
}
