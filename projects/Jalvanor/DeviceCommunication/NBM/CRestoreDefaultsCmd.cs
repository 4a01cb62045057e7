/*
 * Sends the fixed text RESTORE_DEFAULTS, with no argument, in the normal response group and reads
 * the device's answer as an error code.
 */
namespace Jalvanor.DeviceCommunication.NBM
{
    public class CRestoreDefaultsCmd : CCommand
    {
        public override string TxString
        {
            get
            {
                return "RESTORE_DEFAULTS";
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
