/*
 * Sends HISTORY_TIME with the integer set through HistoryTime and reads the device's answer as an
 * error code.
 */
namespace Jalvanor.DeviceCommunication.NBM
{
    public class CSetHistoryTimeCmd : CCommand
    {
        private int m_nHistoryTime;
        public override string TxString
        {
            get
            {
                // HistoryTime 60 gives HISTORY_TIME 60; if the property was never set, the field
                // is 0 and HISTORY_TIME 0 is sent.
                return "HISTORY_TIME " + m_nHistoryTime.ToString();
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
            return new CErrorCodeResp(ResponseHandler, this);
        }

        public int HistoryTime
        {
            set
            {
                m_nHistoryTime = value;
            }
        }

    }
}
