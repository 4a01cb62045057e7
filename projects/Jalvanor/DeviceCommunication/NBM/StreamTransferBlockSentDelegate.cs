/*
 * Handler signature taking the sending CCommunicationManager and a BlockSentEventArgs per stream
 * block.
 */
using System.Net.Sockets;

namespace Jalvanor.DeviceCommunication.NBM
{
    public delegate void StreamTransferBlockSentDelegate( CCommunicationManager sender, BlockSentEventArgs e );
}
