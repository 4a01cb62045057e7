/*
 * Handler signature taking the sending CCommunicationManager and a DisconnectedEventArgs.
 */
namespace Jalvanor.DeviceCommunication.NBM
{
    public delegate void DisconnectedDelegate( CCommunicationManager sender, DisconnectedEventArgs e );
}
