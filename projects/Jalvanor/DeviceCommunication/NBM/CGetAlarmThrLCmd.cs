/*
 * Queries ALARM_THR_L? in the normal response group and parses the reply as an integer; the
 * matching setter sends the same keyword with a value.
 */
namespace Jalvanor.DeviceCommunication.NBM
{
    public class CGetAlarmThrLCmd : CCommand
    {
        public override string TxString
        {
            get
            {
                return "ALARM_THR_L?";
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
