/*
 * Handler signature for a receiver-aborted stream transfer: sender plus plain EventArgs.
 */
using System;
using System.Net.Sockets;

namespace Jalvanor.DeviceCommunication.NBM
{
    public delegate void StreamTransferReceiverAbortedDelegate( CCommunicationManager sender, EventArgs e );
}
