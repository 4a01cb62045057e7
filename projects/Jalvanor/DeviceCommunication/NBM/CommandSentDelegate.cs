/*
 * Handler signature taking the sending CCommunicationManager and a CommandSentEventArgs.
 */
namespace Jalvanor.DeviceCommunication.NBM
{
    public delegate void CommandSentDelegate( CCommunicationManager sender, CommandSentEventArgs e );
}
