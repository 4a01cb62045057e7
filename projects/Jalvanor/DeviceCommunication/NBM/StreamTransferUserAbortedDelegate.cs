/*
 * Handler signature for a user-aborted stream transfer: sender plus plain EventArgs.
 */
using System;
using System.Net.Sockets;

namespace Jalvanor.DeviceCommunication.NBM
{
    public delegate void StreamTransferUserAbortedDelegate( CCommunicationManager sender , EventArgs e );
}
