/*
 * Builds FIBER_MODE followed by a space and the mode string from FiberMode, and reads the device's
 * answer as an error code.
 */
using System;

namespace Jalvanor.DeviceCommunication.NBM
{
    public class CSetFiberModeCmd : CCommand
    {
        private bool m_fEnumIntMode;
        /// <summary>
        /// Null until FiberMode is set; string concatenation treats null as empty, so the text is
        /// then FIBER_MODE with only the trailing space.
        /// </summary>
        private string m_strFiberMode;

        public override string TxString
        {
            get
            {
                // The trailing space separates keyword from argument: FiberMode "ABC" gives
                // "FIBER_MODE ABC".
                String strTemp = "FIBER_MODE ";
                strTemp += m_strFiberMode;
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

        public string FiberMode
        {
            set
            {
                m_strFiberMode = value;
            }
        }
    }
}
