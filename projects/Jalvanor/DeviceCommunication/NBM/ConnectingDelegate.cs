/*
 * Handler signature for the connecting event: sending CCommunicationManager plus plain EventArgs.
 */
using System;
using System.Net.Sockets;
using System.Timers;

namespace Jalvanor.DeviceCommunication.NBM
{
    public delegate void ConnectingDelegate( CCommunicationManager sender, EventArgs e );
}
