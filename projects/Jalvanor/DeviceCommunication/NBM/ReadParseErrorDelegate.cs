/*
 * Handler signature for read parse errors, passing the sender and plain EventArgs.
 */
using System;

namespace Jalvanor.DeviceCommunication.NBM
{
    public delegate void ReadParseErrorDelegate( CCommunicationManager sender, EventArgs e );
}
