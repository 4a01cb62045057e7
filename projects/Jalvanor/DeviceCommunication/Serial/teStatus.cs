/*
 * Eleven serial status codes covering port state, reads, XMODEM1K transfers and queue overflow.
 */
namespace Jalvanor.DeviceCommunication.Serial
{
    public enum teStatus
    {
        /// <summary>
        /// Later members count up from zero, so RESP_QUEUE_OVERFLOW is 10.
        /// </summary>
        PORT_OPEN_ERROR = 0,
        PORT_OPENED,
        PORT_IN_USE,
        READ_TIMEOUT,
        DATA_RECEIVED,
        PORT_IO_ERROR,
        XMODEM1K_BLOCK_SENT,
        XMODEM1K_USER_ABORT,
        XMODEM1K_RECEIVER_ABORT,
        XMODEM1K_FINISHED,
        RESP_QUEUE_OVERFLOW
    }
}
