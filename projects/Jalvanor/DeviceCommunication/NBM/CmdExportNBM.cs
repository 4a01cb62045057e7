/*
 * Defines the command objects for the device's text protocol. Each subclass of CCommand supplies
 * the text to transmit through TxString, the response group, and a factory for the response object
 * that receives the reply and carries the command's ResponseHandler. Setter-only properties store
 * parameters, and each parameter is appended to a fixed keyword whenever TxString is read, so a
 * parameter must be set before the command text is taken. Queries end in "?" and take no
 * parameter. Set commands append a value and expect an error-code reply. The two setup block
 * commands raise ReadTimeout in their constructors, and the write command builds its payload from
 * a CSetup550 object.
 */
using System;
using System.Text;

using Jalvanor.DeviceCommunication.Serial;
using Jalvanor.Constants.NBM;
using Jalvanor.Setup.NBM;

namespace Jalvanor.DeviceCommunication.NBM
{
    //Set EHP-Frequency mode
    public class CSetEHPFreqModeCmd : CCommand
    {
        /// <summary>
        /// Appended unchanged after the keyword. If it is never set, the null string concatenates
        /// as empty text and only "EHP_FREQMODE " is produced.
        /// </summary>
        string m_strFreqMode;

        public override string TxString
        {
            get
            {
                // Rebuilt on every read, so it reflects whichever mode was assigned most recently.
                return "EHP_FREQMODE " + m_strFreqMode;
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
            // Set commands answer with an error code. The response is bound to this command and
            // its ResponseHandler.
            return new CErrorCodeResp(ResponseHandler, this);
        }

        /// <summary>
        /// Write-only and not validated or formatted here. The caller must pass exactly the text
        /// the device expects.
        /// </summary>
        public string EHPFreqMode
        {
            set
            {
                m_strFreqMode = value;
            }
        }
    }

    //Get EHP-Span
    public class CGetEHPSpanCmd : CCommand
    {
        public override string TxString
        {
            get
            {
                // The trailing "?" makes this the query form of the EHP_SPAN keyword. The reply is
                // kept as a plain string.
                return "EHP_SPAN?";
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
            return new CStringResp(ResponseHandler, this);
        }
    }

    //Set EHP-Span
    public class CSetEHPSpanCmd : CCommand
    {
        /// <summary>
        /// Same pattern as the frequency mode: raw text appended after "EHP_SPAN ".
        /// </summary>
        string m_strSpan;

        public override string TxString
        {
            get
            {
                return "EHP_SPAN " + m_strSpan;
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

        public string EHPSpan
        {
            set
            {
                m_strSpan = value;
            }
        }
    }


    //Set EHP-Standard selected
    public class CSetEHPStandardSelectedCmd : CCommand
    {
        /// <summary>
        /// Defaults to 0 when Index is never set, which sends "EHP_STND_SEL 0".
        /// </summary>
        int m_nIndex;

        public override string TxString
        {
            get
            {
                // Decimal text of the index, e.g. Index 3 gives "EHP_STND_SEL 3".
                return "EHP_STND_SEL " + m_nIndex.ToString();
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
            return new CErrorCodeResp(ResponseHandler, this );
        }

        public int Index
        {
            set
            {
                m_nIndex = value;
            }
        }
    }
    
    //Get EHP-Standard selected
    public class CGetEHPStandardSelectedCmd : CCommand
    {
        public override string TxString
        {
            get
            {
                return "EHP_STND_SEL?";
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
            // The reply goes to a dedicated selected-standard response type rather than a plain
            // string.
            return new CStandardSelectedResp(ResponseHandler, this);
        }
    }

    //Set GUI Freeze function
    public class CSetGUIFreezeCmd : CCommand
    {
        /// <summary>
        /// The communication manager sets this to NBMConstants.teNBM.OFF.ToString(), which sends
        /// the enum member name as "GUI_FREEZE OFF".
        /// </summary>
        string m_strGuiFreeze;

        public override string TxString
        {
            get
            {
                return "GUI_FREEZE " + m_strGuiFreeze;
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

        public string GUIFreezeFunction
        {
            set
            {                
                m_strGuiFreeze = value;
            }
        }
    }

    //Get EHP-WPeak-History time
    public class CGetEHPWPHistoryTimeCmd : CCommand
    {
        public override string TxString
        {
            get
            {
                return "EHP_WP_HISTORY_TIME?";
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
            // The history time comes back as an unparsed string response.
            return new CStringResp(ResponseHandler, this);
        }
    }

    //Set EHP-WPeak-History time
    public class CSetEHPWPHistoryTimeCmd : CCommand
    {
        /// <summary>
        /// Appended raw after "EHP_WP_HISTORY_TIME ", with no formatting applied.
        /// </summary>
        string m_strWPHistoryTime;

        public override string TxString
        {
            get
            {
                return "EHP_WP_HISTORY_TIME " + m_strWPHistoryTime;                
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

        public string EHPWPHistoryTime
        {
            set
            {
                m_strWPHistoryTime = value;
            }
        }
    }

    //Set EHP-WP-Standard selected
    public class CSetEHPWPeakStandardSelectedCmd : CCommand
    {
        int m_nIndex;

        public override string TxString
        {
            get
            {
                // Same index format as EHP_STND_SEL, but for the W-peak standard list.
                return "EHP_WP_STND_SEL " + m_nIndex.ToString();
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

        public int Index
        {
            set
            {
                m_nIndex = value;
            }
        }
    }

    //Get EHP-WP-Standard selected
    public class CGetEHPWPeakStandardSelectedCmd : CCommand
    {
        public override string TxString
        {
            get
            {
                return "EHP_WP_STND_SEL?";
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
            // Reuses the selected-standard response type of the EHP_STND_SEL query.
            return new CStandardSelectedResp(ResponseHandler, this);
        }
    }

    //Get Setup50F Block
    public class CGetSetup50FBlockCmd : CCommand
    {
        /// <summary>
        /// Block address sent as the argument of "PARSET?".
        /// </summary>
        int m_nIndex;

        /// <summary>
        /// The timeout is 8000, eight times the 1000 the communication manager gives its connection
        /// probe commands.
        /// </summary>
        public CGetSetup50FBlockCmd()
        {
            //Set a long read timeout
            ReadTimeout = 8000;
        }

        public override string TxString
        {
            get
            {
                return "PARSET? " + m_nIndex.ToString();
            }
        }

        public override teCmdRespGroup CmdRespGroup
        {
            get
            {
                // This is the only command in this file in the long response group, because the
                // reply carries a whole setup block.
                return teCmdRespGroup.LONG_RESP;
            }
        }

        public override CResponse GetNewResponse()
        {
            // The block reply is handed to a setup-block response type for interpretation.
            return new CSetupBlockResp(ResponseHandler, this);
        }

        public int Index
        {
            set
            {
                m_nIndex = value;
            }
        }
    }

    //Set Setup50F Block
    public class CSetSetup50FBlockCmd : CCommand
    {
        int m_nIndex;
        /// <summary>
        /// Selects which layout GetSetupLength uses, and so how many name/value pairs are sent.
        /// </summary>
        CSetup550Version.teReadWritePos m_eReadWriteVersion;

        /// <summary>
        /// Starts as a fresh CSetup550 so SetupToString works even if Setup550 is never assigned.
        /// The setter replaces it.
        /// </summary>
        CSetup550 m_CSetup550 = new CSetup550();

        public CSetSetup50FBlockCmd()
        {
            //Set a long read timeout
            ReadTimeout = 8000;
        }

        public override string TxString
        {
            get
            {
                // The whole payload is rebuilt from the current index, setup and version each time
                // the text is read.
                return "PARSET_SAVE " + SetupToString();
            }
        }

        public override teCmdRespGroup CmdRespGroup
        {
            get
            {
                // Despite the long payload, the device answers with a normal error-code reply.
                return teCmdRespGroup.NORMAL_RESP;
            }
        }

        public override CResponse GetNewResponse()
        {
            return new CErrorCodeResp(ResponseHandler, this);
        }

        /// <summary>
        /// Builds "address,length,name,value,..." from the current setup. Names are wrapped in
        /// double quotes and values are written as returned by GetValue.
        /// </summary>
        protected string SetupToString()
        {
            //Setup:
            //    {address,length,name1,value1,... nameN,valueN
            StringBuilder sb = new StringBuilder();
            string sItemName, sItemValue;
            // The one length drives both the header count and the loop, so the header always
            // matches the number of pairs written.
            int nLength = m_CSetup550.GetSetupLength(m_eReadWriteVersion);

            sb.Append(m_nIndex.ToString());//Address
            sb.Append(",");
            sb.Append(nLength.ToString());//Length
            sb.Append(",");

            // Example: index 5, length 2, items (a,1) and (b,2) produce 5,2,"a",1,"b",2.
            for (int i = 0; i < nLength; i++)
            {
                m_CSetup550.GetValue(i, out sItemName, out sItemValue);
                sb.Append("\"" + sItemName + "\"");
                sb.Append(",");
                sb.Append(sItemValue);

                // Separators go only between pairs, so there is no trailing comma after the last
                // value. With length 0 the result is "5,0," because the comma after the length is
                // always written.
                if (i < nLength - 1)
                {
                    sb.Append(",");
                }
            }

            return sb.ToString();
        }

        public int Index
        {
            set
            {
                m_nIndex = value;
            }
        }

        /// <summary>
        /// Replaces the default setup object. The reference is stored, not copied, so later changes
        /// to the object show up in TxString.
        /// </summary>
        public CSetup550 Setup550
        {
            set
            {
                m_CSetup550 = value;
            }
        }

        /// <summary>
        /// Must match the layout of the assigned setup, since it decides how many items GetValue is
        /// asked for.
        /// </summary>
        public CSetup550Version.teReadWritePos SetupVersion
        {
            set
            {
                m_eReadWriteVersion = value;
            }
        }
    }
}
