/*
 * Handler signature taking the sending CCommunicationManager and a ConnectedEventArgs.
 */
namespace Jalvanor.DeviceCommunication.NBM
{
    public delegate void ConnectedDelegate( CCommunicationManager sender, ConnectedEventArgs e );
}
