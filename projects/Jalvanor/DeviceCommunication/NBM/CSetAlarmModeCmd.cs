/*
 * Builds ALARM_MODE followed by a space and the mode string from AlarmMode, and reads the device's
 * answer as an error code.
 */
using System;

namespace Jalvanor.DeviceCommunication.NBM
{
    public class CSetAlarmModeCmd : CCommand
    {
        private bool m_fEnumIntMode;
        /// <summary>
        /// Null until AlarmMode is set; string concatenation then treats null as empty, so the text
        /// becomes ALARM_MODE with only the trailing space.
        /// </summary>
        private string m_strAlarmMode;

        public override string TxString
        {
            get
            {
                // The trailing space separates keyword from argument: AlarmMode "ABC" gives
                // "ALARM_MODE ABC".
                String strTemp = "ALARM_MODE ";
                strTemp += m_strAlarmMode;
                return strTemp;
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

        public bool EnumIntMode
        {
            set
            {
                m_fEnumIntMode = value;
            }
        }

        public string AlarmMode
        {
            set
            {
                m_strAlarmMode = value;
            }
        }
    }
}
