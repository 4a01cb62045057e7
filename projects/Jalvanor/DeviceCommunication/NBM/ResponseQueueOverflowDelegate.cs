/*
 * Handler signature for response queue overflow; unlike the others, it takes no event arguments.
 */
namespace Jalvanor.DeviceCommunication.NBM
{
    public delegate void ResponseQueueOverflowDelegate( CCommunicationManager sender);
}
