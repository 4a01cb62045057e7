/*
 * Sends the fixed text BAUD115K2 in the normal response group and reads the device's reply as an
 * error code.
 */
namespace Jalvanor.DeviceCommunication.NBM
{
    public class CBaud115k2Cmd : CCommand
    {
        public override string TxString
        {
            get
            {
                return "BAUD115K2";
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
        /// Each call creates a new response object bound to this command and its ResponseHandler.
        /// </summary>
        public override CResponse GetNewResponse()
        {
            return new CErrorCodeResp(ResponseHandler, this);
        }
    }
}
