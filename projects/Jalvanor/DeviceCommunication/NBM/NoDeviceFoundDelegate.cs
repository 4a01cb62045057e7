/*
 * Handler signature for no device found: sending CCommunicationManager plus plain EventArgs.
 */
using System;
using System.Net.Sockets;
using System.Timers;

namespace Jalvanor.DeviceCommunication.NBM
{
    public delegate void NoDeviceFoundDelegate( CCommunicationManager sender, EventArgs e );
}
