/*
 * Queries LOG_RATE? and picks the reply parser from the EnumIntMode flag: an enum-int response
 * when it is true, a string response otherwise, so the flag must be set before GetNewResponse.
 */
namespace Jalvanor.DeviceCommunication.NBM
{
    public class CGetLogRateCmd : CCommand
    {
        /// <summary>
        /// Defaults to false, giving a string response.
        /// </summary>
        private bool m_fEnumIntMode;

        public override string TxString
        {
            get
            {
                return "LOG_RATE?";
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
