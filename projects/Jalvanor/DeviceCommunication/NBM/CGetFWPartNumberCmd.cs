/*
 * Sends the short query V? in the normal response group and hands the reply to a dedicated
 * CGetFWPartNumberResp rather than a generic integer or string response.
 */
namespace Jalvanor.DeviceCommunication.NBM
{
    public class CGetFWPartNumberCmd:CCommand
    {
        public override string TxString
        {
            get
            {
                return "V?";
            }
        }

        public override teCmdRespGroup CmdRespGroup
        {
            get
            {
                return teCmdRespGroup.NORMAL_RESP;
            }
        }

        public override CResponse GetNewResponse()
        {
            return new CGetFWPartNumberResp(ResponseHandler, this);
        }

    }
}
