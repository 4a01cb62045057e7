/*
 * Sends ALARM_THR_H with the integer set through AlarmThrH, written in decimal, and reads back an
 * error-code reply.
 */
namespace Jalvanor.DeviceCommunication.NBM
{
    public class CSetAlarmThrHCmd : CCommand
    {
        private int m_nAlarmThrH;

        public override string TxString
        {
            get
            {
                // With AlarmThrH 250 this yields ALARM_THR_H 250; never set, the field is 0 and
                // ALARM_THR_H 0 is sent.
                return "ALARM_THR_H " + m_nAlarmThrH.ToString();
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

        public int AlarmThrH
        {
            set
            {
                m_nAlarmThrH = value;
            }
        }
    }
}
