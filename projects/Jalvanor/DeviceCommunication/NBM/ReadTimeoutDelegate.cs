/*
 * Handler signature for read timeouts, passing the sender and plain EventArgs.
 */
using System;

namespace Jalvanor.DeviceCommunication.NBM
{
    public delegate void ReadTimeoutDelegate( CCommunicationManager sender, EventArgs e );
}
