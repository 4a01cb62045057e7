/*
 * Abstract base for device commands: each supplies its wire text, its reply-reading group and a
 * fresh response object.
 */
namespace Jalvanor.DeviceCommunication
{
    public abstract class CCommand
    {
        public ResponseHandlerDelegate ResponseHandler = null;
        public int ReadTimeout = 2000;

        public abstract string TxString { get; }
        public abstract teCmdRespGroup CmdRespGroup { get; }

        public abstract CResponse GetNewResponse();
    }
}
