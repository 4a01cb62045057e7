/*
 * Handler signature for port errors, passing only the sender and plain EventArgs.
 */
using System;

namespace Jalvanor.DeviceCommunication.NBM
{
    public delegate void PortErrorDelegate( CCommunicationManager sender, EventArgs e );
}
