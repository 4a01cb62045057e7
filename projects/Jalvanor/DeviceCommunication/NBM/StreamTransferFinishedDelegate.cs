/*
 * Handler signature for a finished stream transfer: sender plus plain EventArgs.
 */
using System;
using System.Net.Sockets;

namespace Jalvanor.DeviceCommunication.NBM
{
    public delegate void StreamTransferFinishedDelegate( CCommunicationManager sender, EventArgs e );
}
