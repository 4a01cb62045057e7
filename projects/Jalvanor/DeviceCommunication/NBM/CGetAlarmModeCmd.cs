/*
 * Queries ALARM_MODE? and lets the caller choose how the reply is parsed: the EnumIntMode flag,
 * set before GetNewResponse is called, picks an enum-int response over a string response.
 */
namespace Jalvanor.DeviceCommunication.NBM
{
    public class CGetAlarmModeCmd : CCommand
    {
        /// <summary>
        /// Starts false, so a string response is built unless EnumIntMode is set to true.
        /// </summary>
        private bool m_fEnumIntMode;

        public override string TxString
        {
            get
            {
                return "ALARM_MODE?";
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
            if (m_fEnumIntMode)
            {
                return new CEnumIntResp(ResponseHandler, this);
            }
            else
                return new CStringResp(ResponseHandler, this);
        }

        public bool EnumIntMode
        {
            set
            {
                m_fEnumIntMode = value;
            }
        }
    }
}
