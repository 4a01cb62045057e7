/*
 * Handler signature for received data, passing only the sender and plain EventArgs.
 */
using System;

namespace Jalvanor.DeviceCommunication.NBM
{
    public delegate void DataReceivedDelegate( CCommunicationManager sender, EventArgs e );
}
