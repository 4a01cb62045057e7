/*
 * Defines the device's text commands. Each class supplies the line that is sent, the group that
 * decides how the serial layer reads the reply, and the response class that will hold the reply.
 * Commands that take a parameter store it through a write-only property and build TxString only
 * when it is read, which HandleCmd does at send time. Such a parameter must therefore be set
 * before the command is queued, because the poll timer may send it at any moment afterwards.
 * DL_VOICE? and DL_DATA? use LONG_RESP and all other commands use NORMAL_RESP; every set command,
 * like "@", answers with an error-code response.
 */
using System;

using Jalvanor.Constants.NBM;


namespace Jalvanor.DeviceCommunication.NBM
{
    /// <summary>
    /// Sends "@" on its own and reads the single reply line as an error code.
    /// </summary>
    public class CEmptyCommand : CCommand
    {
        public override string TxString
        {
            get { return "@"; }
        }

        public override teCmdRespGroup CmdRespGroup
        {
            get { return teCmdRespGroup.NORMAL_RESP; }
        }
        public override CResponse GetNewResponse()
        {
            // The serial layer calls this once per reply, and once per line for cyclic replies. It
            // passes the command's current ResponseHandler, so that field must be assigned before
            // the command is sent.
            return new CErrorCodeResp(ResponseHandler, this);
        }
    }
    public class CSetRemoteCmd : CCommand
    {
        /// <summary>
        /// Stays OFF until RemoteState receives an accepted value.
        /// </summary>
        private teNBM m_eRemoteState = teNBM.OFF;

        public teNBM RemoteState
        {
            set
            {
                // Any other enum value is ignored silently, so the previously stored state is
                // sent.
                if (value == teNBM.ON_FREEZE || value == teNBM.OFF)
                {
                    m_eRemoteState = value;
                }
            }
        }

        public override string TxString
        {
            // The enum member name is sent, giving "REMOTE OFF" or "REMOTE ON_FREEZE".
            get { return "REMOTE " + m_eRemoteState.ToString(); }
        }
        public override teCmdRespGroup CmdRespGroup
        {
            get { return teCmdRespGroup.NORMAL_RESP; }
        }
        public override CResponse GetNewResponse()
        {
            return new CErrorCodeResp(ResponseHandler, this);
        }
    }
    public class CGetRemoteCmd : CCommand
    {
        public override string TxString
        {
            get { return "REMOTE?"; }
        }
        public override teCmdRespGroup CmdRespGroup
        {
            get { return teCmdRespGroup.NORMAL_RESP; }
        }
        public override CResponse GetNewResponse()
        {
            // The reply carries the remote state and is read into an enum response.
            return new CEnumResp(ResponseHandler, this);
        }
    }
    public class CGetBootloaderCmd : CCommand
    {
        public override string TxString
        {
            get { return "BL?"; }
        }
        public override teCmdRespGroup CmdRespGroup
        {
            get { return teCmdRespGroup.NORMAL_RESP; }
        }
        public override CResponse GetNewResponse()
        {
            // The reply to "BL?" is handled by its own response class.
            return new CBootloaderResp(ResponseHandler, this);
        }
    }
    public class CGetBatteryCmd : CCommand
    {
        public override string TxString
        {
            get { return "BATTERY?"; }
        }
        public override teCmdRespGroup CmdRespGroup
        {
            get { return teCmdRespGroup.NORMAL_RESP; }
        }
        public override CResponse GetNewResponse()
        {
            // The reply is read into an integer response.
            return new CIntegerResp(ResponseHandler, this);
        }
    }
    public class CGetDateCmd : CCommand
    {
        public override string TxString
        {
            get { return "DATE?"; }
        }
        public override teCmdRespGroup CmdRespGroup
        {
            get { return teCmdRespGroup.NORMAL_RESP; }
        }
        public override CResponse GetNewResponse()
        {
            return new CDateResp(ResponseHandler, this);
        }
    }
    public class CSetDateCmd : CCommand
    {
        /// <summary>
        /// Only the date part is sent. If DateParam is never set, the default DateTime value is
        /// formatted.
        /// </summary>
        private DateTime m_Date;

        public override string TxString
        {
            // The format gives a zero-padded day and month and only the last two digits of the
            // year, all separated by dots. The invariant format info keeps the output independent
            // of the PC's regional settings.
            get { return "DATE " + m_Date.ToString("dd.MM.yy", System.Globalization.DateTimeFormatInfo.InvariantInfo); }
        }
        public override teCmdRespGroup CmdRespGroup
        {
            get { return teCmdRespGroup.NORMAL_RESP; }
        }
        public override CResponse GetNewResponse()
        {
            return new CErrorCodeResp(ResponseHandler, this);
        }

        public DateTime DateParam
        {
            set { m_Date = value; }
        }
    }
    public class CGetTimeCmd : CCommand
    {
        public override string TxString
        {
            get { return "TIME?"; }
        }
        public override teCmdRespGroup CmdRespGroup
        {
            get { return teCmdRespGroup.NORMAL_RESP; }
        }
        public override CResponse GetNewResponse()
        {
            return new CTimeResp(ResponseHandler, this);
        }
    }
    public class CSetTimeCmd : CCommand
    {
        /// <summary>
        /// Only the time of day is sent, and the date part is ignored.
        /// </summary>
        private DateTime m_Time;

        public override string TxString
        {
            // "HH" is the 24-hour clock, so 2:05:09 pm is sent as "TIME 14:05:09". With
            // InvariantInfo the ':' separator is always a colon.
            get { return "TIME " + m_Time.ToString("HH:mm:ss", System.Globalization.DateTimeFormatInfo.InvariantInfo); }
        }
        public override teCmdRespGroup CmdRespGroup
        {
            get { return teCmdRespGroup.NORMAL_RESP; }
        }
        public override CResponse GetNewResponse()
        {
            return new CErrorCodeResp(ResponseHandler, this);
        }

        public DateTime TimeParam
        {
            set { m_Time = value; }
        }
    }
    public class CGetDeviceInfoCmd : CCommand
    {
        public override string TxString
        {
            get { return "DEVICE_INFO?"; }
        }
        public override teCmdRespGroup CmdRespGroup
        {
            get { return teCmdRespGroup.NORMAL_RESP; }
        }
        public override CResponse GetNewResponse()
        {
            return new CDeviceInfoResp(ResponseHandler, this);
        }
    }
    public class CGetProbeInfoCmd : CCommand
    {
        public override string TxString
        {
            get { return "PROBE_INFO?"; }
        }
        public override teCmdRespGroup CmdRespGroup
        {
            get { return teCmdRespGroup.NORMAL_RESP; }
        }
        public override CResponse GetNewResponse()
        {
            // Query commands with no parameter differ only in their text and response class.
            return new CProbeInfoResp(ResponseHandler, this);
        }
    }
    public class CGetProbeDataCmd : CCommand
    {
        public override string TxString
        {
            get { return "PROBE_DS?"; }
        }
        public override teCmdRespGroup CmdRespGroup
        {
            get { return teCmdRespGroup.NORMAL_RESP; }
        }
        public override CResponse GetNewResponse()
        {
            return new CProbeDataResp(ResponseHandler, this);
        }
    }
    public class CGetDLFreeMemCmd : CCommand
    {
        public override string TxString
        {
            get { return "DL_FREE_MEM?"; }
        }
        public override teCmdRespGroup CmdRespGroup
        {
            get { return teCmdRespGroup.NORMAL_RESP; }
        }
        public override CResponse GetNewResponse()
        {
            return new CSingleResp(ResponseHandler, this);
        }
    }
    public class CGetDLNumberCmd : CCommand
    {
        public override string TxString
        {
            get { return "DL_NUMBER?"; }
        }
        public override teCmdRespGroup CmdRespGroup
        {
            get { return teCmdRespGroup.NORMAL_RESP; }
        }
        public override CResponse GetNewResponse()
        {
            // The reply is read into an integer response, the same class that BATTERY? uses.
            return new CIntegerResp(ResponseHandler, this);
        }
    }
    public class CGetDLInfoCmd : CCommand
    {
        /// <summary>
        /// Index is appended in decimal and defaults to 0, so Index 3 gives "DL_INFO? 3".
        /// </summary>
        private int m_nIndex;

        public override string TxString
        {
            get { return "DL_INFO? " + m_nIndex.ToString(); }
        }
        public override teCmdRespGroup CmdRespGroup
        {
            get { return teCmdRespGroup.NORMAL_RESP; }
        }
        public override CResponse GetNewResponse()
        {
            return new CDLInfoResp(ResponseHandler, this);
        }

        public int Index
        {
            set { m_nIndex = value; }
        }
    }
    public class CGetDLVoiceCmd : CCommand
    {
        private int m_nIndex;

        public override string TxString
        {
            get { return "DL_VOICE? " + m_nIndex.ToString(); }
        }
        public override teCmdRespGroup CmdRespGroup
        {
            // LONG_RESP sends the reply through DoLongResp. That reader keeps collecting while
            // bytes still arrive after a read timeout and finishes only at a line terminator.
            get { return teCmdRespGroup.LONG_RESP; }
        }
        public override CResponse GetNewResponse()
        {
            return new CDLVoiceResp(ResponseHandler, this);
        }

        public int Index
        {
            set { m_nIndex = value; }
        }
    }
    public class CGetDLDataCmd : CCommand
    {
        /// <summary>
        /// Index is appended as for DL_INFO?; the reply is read through DoLongResp as well.
        /// </summary>
        private int m_nIndex;

        public override string TxString
        {
            get { return "DL_DATA? " + m_nIndex.ToString(); }
        }
        public override teCmdRespGroup CmdRespGroup
        {
            get { return teCmdRespGroup.LONG_RESP; }
        }
        public override CResponse GetNewResponse()
        {
            return new CDLDatasetResp(ResponseHandler, this);
        }

        public int Index
        {
            set { m_nIndex = value; }
        }
    }
    public class CGetGUILanguageCmd : CCommand
    {
        public override string TxString
        {
            get { return "LANGUAGE?"; }
        }
        public override teCmdRespGroup CmdRespGroup
        {
            get { return teCmdRespGroup.NORMAL_RESP; }
        }
        public override CResponse GetNewResponse()
        {
            return new CStringResp(ResponseHandler, this);
        }
    }
    public class CSetGuiLanguageCmd : CCommand
    {
        /// <summary>
        /// Sent verbatim after "LANGUAGE ". If the value is null, the command text is just
        /// "LANGUAGE ".
        /// </summary>
        string m_strLanguage;

        public override string TxString
        {
            get { return "LANGUAGE " + m_strLanguage; }
        }
        public override teCmdRespGroup CmdRespGroup
        {
            get { return teCmdRespGroup.NORMAL_RESP; }
        }
        public override CResponse GetNewResponse()
        {
            return new CErrorCodeResp(ResponseHandler, this);
        }

        public string Language
        {
            set { m_strLanguage = value; }
        }
    }
}
