/*
 * Sends WPC followed by a space and the activation code, and reads the reply with a
 * CNardalertActivationCodeResp.
 */
namespace Jalvanor.DeviceCommunication.NBM
{
    public class CSendNardalertActivationCodeCmd : CCommand
    {
        /// <summary>
        /// TxString reads this each time, so ActivationCode must be set before the text is built;
        /// the value goes out as given, for example "ABC" gives "WPC ABC".
        /// </summary>
        private string m_strCode = "YYYYYYYYYYYYYYYY";

        public override string TxString
        {
            get
            {
                return("WPC "+m_strCode);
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
            return new CNardalertActivationCodeResp(ResponseHandler, this);
        }

        public string ActivationCode
        {
            set
            {
                m_strCode = value;
            }
        }
    }
}
