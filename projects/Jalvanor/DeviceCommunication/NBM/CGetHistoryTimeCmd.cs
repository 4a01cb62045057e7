/*
 * Queries HISTORY_TIME? in the normal response group and reads the answer as an integer, the value
 * the HISTORY_TIME setter writes.
 */
namespace Jalvanor.DeviceCommunication.NBM
{
    public class CGetHistoryTimeCmd : CCommand
    {
        public override string TxString
        {
            get
            {
                return "HISTORY_TIME?";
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
        /// A new integer response is made per call.
        /// </summary>
        public override CResponse GetNewResponse()
        {
            return new CIntegerResp(ResponseHandler, this);
        }
    }

}
