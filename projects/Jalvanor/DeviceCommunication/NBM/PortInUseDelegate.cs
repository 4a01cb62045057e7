/*
 * Handler signature for a port in use, passing the sender and plain EventArgs.
 */
using System;

namespace Jalvanor.DeviceCommunication.NBM
{
    public delegate void PortInUseDelegate( CCommunicationManager sender, EventArgs e );
}
