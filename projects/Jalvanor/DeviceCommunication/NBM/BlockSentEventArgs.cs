using System;

namespace Jalvanor.DeviceCommunication.NBM
{
    /// <summary>
    /// Passed with StreamTransferBlockSent each time one XModem-1k block has been acknowledged.
    /// Every block has the same length, so one shared instance serves all events.
    /// </summary>
    public class BlockSentEventArgs : EventArgs
    {
        public static readonly BlockSentEventArgs Instance = new BlockSentEventArgs();

        private BlockSentEventArgs()
        {
        }

        public uint BlockSize
        {
            get { return 1024; }
        }
    }
}
