/*
 * Sends the fixed text BAUD57K6, with no argument, in the normal response group; the reply is read
 * as an error code.
 */
namespace Jalvanor.DeviceCommunication.NBM
{
    public class CBaud57k6Cmd:CCommand
    {
        public override string TxString
        {
            get
            {
                return "BAUD57K6";
            }
        }

        public override teCmdRespGroup CmdRespGroup
        {
            get
            {
                return teCmdRespGroup.NORMAL_RESP;
            }
        }

        /// <summary>
        /// Returns a fresh response object on every call.
        /// </summary>
        public override CResponse GetNewResponse()
        {
            return new CErrorCodeResp(ResponseHandler, this);
        }
    }
}
