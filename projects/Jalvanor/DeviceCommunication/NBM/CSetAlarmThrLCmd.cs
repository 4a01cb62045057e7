/*
 * Sends ALARM_THR_L with the integer set through AlarmThrL, written in decimal, and reads back an
 * error-code reply.
 */
namespace Jalvanor.DeviceCommunication.NBM
{
    public class CSetAlarmThrLCmd : CCommand
    {
        private int m_nAlarmThrL;

        public override string TxString
        {
            get
            {
                // With AlarmThrL 40 this yields ALARM_THR_L 40; never set, the field is 0 and
                // ALARM_THR_L 0 is sent.
                return "ALARM_THR_L " + m_nAlarmThrL.ToString();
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

        public int AlarmThrL
        {
            set
            {
                m_nAlarmThrL = value;
            }
        }

    }
}
