/*
 * Sends LOG_RATE with an integer argument from LogRate and reads an error-code reply, unlike the
 * ALARM_MODE and FIBER_MODE setters, which take strings.
 */
using System;

namespace Jalvanor.DeviceCommunication.NBM
{
    public class CSetLogRateCmd : CCommand
    {
        private bool m_fEnumIntMode;
        /// <summary>
        /// Only an int can be set here, while the matching query returns a string response unless
        /// its EnumIntMode is set.
        /// </summary>
        private int m_nLogRate;

        public override string TxString
        {
            get
            {
                // LogRate 3 gives LOG_RATE 3; left unset, LOG_RATE 0 is sent.
                String strTemp = "LOG_RATE " + m_nLogRate.ToString();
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

        public int LogRate
        {
            set
            {
                m_nLogRate = value;
            }
        }
    }
}
