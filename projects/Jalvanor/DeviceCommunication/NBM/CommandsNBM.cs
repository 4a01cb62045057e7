/*
 * Defines the text commands sent to the NBM device, one class per command, each derived from
 * CCommand. Every class supplies the three members the base class works with: TxString, the exact
 * text to transmit; CmdRespGroup, which reply group the command belongs to; and GetNewResponse,
 * which builds a fresh response object from the inherited ResponseHandler and the command itself.
 * Query classes send a keyword ending in "?" and choose a typed response (integer, string, enum or
 * a dedicated class), while setting classes append one value after a space and expect a
 * CErrorCodeResp. Parameters are stored through write-only properties and read only when TxString
 * or GetNewResponse is evaluated, so they must be assigned before the command is sent. Most
 * commands are NORMAL_RESP; the screenshot query is the only LONG_RESP, and the two
 * measurement-start commands and ZERO_NA are CYCLIC_RESP.
 */
using System;
using Jalvanor.Constants.NBM;

namespace Jalvanor.DeviceCommunication.NBM
{
    /// <summary>
    /// Sets the upper shaped threshold: UpperThreshold = 120 produces "CS_THR_UP_S 120". If the
    /// property is never assigned, the field stays at its default of 0 and "CS_THR_UP_S 0" is sent.
    /// </summary>
    public class CSetCSUpperThrShapedCmd : CCommand
    {
        private int m_nThr;

        public override string TxString
        {
            // The text is rebuilt on every read, so it always reflects the value most recently
            // stored in m_nThr.
            get { return "CS_THR_UP_S "+ m_nThr.ToString(); }
        }

        public override teCmdRespGroup CmdRespGroup
        {
            get { return teCmdRespGroup.NORMAL_RESP; }
        }

        /// <summary>
        /// Each call returns a new CErrorCodeResp, so a reused command object never shares a
        /// response instance between sends.
        /// </summary>
        public override CResponse GetNewResponse()
        {
            return new CErrorCodeResp(ResponseHandler,this);
        }

        /// <summary>
        /// This property is write-only and is the only way to change m_nThr. The last assignment
        /// made before TxString is read is the one sent.
        /// </summary>
        public int UpperThreshold
        {
            set { m_nThr = value; }
        }
    }

    /// <summary>
    /// Reads the lower shaped threshold with the fixed text "CS_THR_LOW_S?". The reply is parsed as
    /// an integer.
    /// </summary>
    public class CGetCSLowerThrShapedCmd : CCommand
    {
        public override string TxString
        {
            get { return "CS_THR_LOW_S?"; }
        }

        public override teCmdRespGroup CmdRespGroup
        {
            get { return teCmdRespGroup.NORMAL_RESP; }
        }

        public override CResponse GetNewResponse()
        {
            return new CIntegerResp(ResponseHandler,this);
        }
    }

    /// <summary>
    /// Counterpart of the query above: LowerThreshold = 30 sends "CS_THR_LOW_S 30". It defaults to
    /// 0 when the property is never set.
    /// </summary>
    public class CSetCSLowerThrShapedCmd : CCommand
    {
        private int m_nThr;

        public override string TxString
        {
            get { return "CS_THR_LOW_S " + m_nThr.ToString(); }
        }

        public override teCmdRespGroup CmdRespGroup
        {
            get { return teCmdRespGroup.NORMAL_RESP; }
        }

        public override CResponse GetNewResponse()
        {
            return new CErrorCodeResp(ResponseHandler,this);
        }

        public int LowerThreshold
        {
            set { m_nThr = value; }
        }
    }

    /// <summary>
    /// Reads the voice recorder setting as a string; the reply is not interpreted here.
    /// </summary>
    public class CGetVoiceRecorderCmd : CCommand
    {
        public override string TxString
        {
            get { return "VOICE?"; }
        }

        public override teCmdRespGroup CmdRespGroup
        {
            get { return teCmdRespGroup.NORMAL_RESP; }
        }

        public override CResponse GetNewResponse()
        {
            return new CStringResp(ResponseHandler,this);
        }
    }

    /// <summary>
    /// The stored string is appended after "VOICE " with no quoting or checking. If VoiceRecorder
    /// is never set, the field is null, and C# string concatenation then yields "VOICE " with
    /// nothing after the space.
    /// </summary>
    public class CSetVoiceRecorderCmd : CCommand
    {
        private string m_strVoice;

        public override string TxString
        {
            get { return "VOICE " + m_strVoice; }
        }

        public override teCmdRespGroup CmdRespGroup
        {
            get { return teCmdRespGroup.NORMAL_RESP; }
        }

        public override CResponse GetNewResponse()
        {
            return new CErrorCodeResp(ResponseHandler,this);
        }

        public string VoiceRecorder
        {
            set { m_strVoice = value; }
        }
    }

    /// <summary>
    /// Reads the external trigger setting; the reply is handled as plain text by CStringResp.
    /// </summary>
    public class CGetExternalTriggerCmd : CCommand
    {
        public override string TxString
        {
            get { return "EXT_TRIG?"; }
        }

        public override teCmdRespGroup CmdRespGroup
        {
            get { return teCmdRespGroup.NORMAL_RESP; }
        }

        public override CResponse GetNewResponse()
        {
            return new CStringResp(ResponseHandler,this);
        }
    }

    /// <summary>
    /// ExternalTrigger = "X" sends "EXT_TRIG X". The text is passed through unchanged, so the
    /// caller must supply a value the device accepts.
    /// </summary>
    public class CSetExternalTriggerCmd : CCommand
    {
        private string m_strTrig;

        public override string TxString
        {
            get { return "EXT_TRIG " + m_strTrig; }
        }

        public override teCmdRespGroup CmdRespGroup
        {
            get { return teCmdRespGroup.NORMAL_RESP; }
        }

        public override CResponse GetNewResponse()
        {
            return new CErrorCodeResp(ResponseHandler,this);
        }

        public string ExternalTrigger
        {
            set { m_strTrig = value; }
        }
    }

    /// <summary>
    /// Queries the GPS display format; the answer comes back as a string.
    /// </summary>
    public class CGetGPSFormatCmd : CCommand
    {
        public override string TxString
        {
            get { return "GPS_FORMAT?"; }
        }

        public override teCmdRespGroup CmdRespGroup
        {
            get { return teCmdRespGroup.NORMAL_RESP; }
        }

        public override CResponse GetNewResponse()
        {
            return new CStringResp(ResponseHandler,this);
        }
    }

    /// <summary>
    /// Appends GPSFormat verbatim after "GPS_FORMAT ". No quotes are added, so a value containing
    /// spaces reaches the device as several tokens.
    /// </summary>
    public class CSetGPSFormatCmd : CCommand
    {
        private string m_strGPSFormat;

        public override string TxString
        {
            get { return "GPS_FORMAT " + m_strGPSFormat; }
        }

        public override teCmdRespGroup CmdRespGroup
        {
            get { return teCmdRespGroup.NORMAL_RESP; }
        }

        public override CResponse GetNewResponse()
        {
            return new CErrorCodeResp(ResponseHandler,this);
        }

        public string GPSFormat
        {
            set { m_strGPSFormat = value; }
        }
    }

    /// <summary>
    /// Despite the class name, the wire keyword is "VOICE_LEVEL?". The level comes back as an
    /// integer.
    /// </summary>
    public class CGetAudioOutputLevelCmd : CCommand
    {
        public override string TxString
        {
            get { return "VOICE_LEVEL?"; }
        }

        public override teCmdRespGroup CmdRespGroup
        {
            get { return teCmdRespGroup.NORMAL_RESP; }
        }

        public override CResponse GetNewResponse()
        {
            return new CIntegerResp(ResponseHandler,this);
        }
    }

    /// <summary>
    /// AudioOutputLevel = 7 sends "VOICE_LEVEL 7". With no assignment the field is 0.
    /// </summary>
    public class CSetAudioOutputLevelCmd : CCommand
    {
        private int m_nLevel;

        public override string TxString
        {
            get { return "VOICE_LEVEL " + m_nLevel.ToString(); }
        }

        public override teCmdRespGroup CmdRespGroup
        {
            get { return teCmdRespGroup.NORMAL_RESP; }
        }

        public override CResponse GetNewResponse()
        {
            return new CErrorCodeResp(ResponseHandler,this);
        }

        public int AudioOutputLevel
        {
            set { m_nLevel = value; }
        }
    }

    /// <summary>
    /// Queries the time format; the reply is kept as a string.
    /// </summary>
    public class CGetTimeFormatCmd : CCommand
    {
        public override string TxString
        {
            get { return "TIME_FORMAT?"; }
        }

        public override teCmdRespGroup CmdRespGroup
        {
            get { return teCmdRespGroup.NORMAL_RESP; }
        }

        public override CResponse GetNewResponse()
        {
            return new CStringResp(ResponseHandler,this);
        }
    }

    /// <summary>
    /// Sends "TIME_FORMAT " followed by the stored text exactly as given.
    /// </summary>
    public class CSetTimeFormatCmd : CCommand
    {
        private string m_strTimeFormat;

        public override string TxString
        {
            get { return "TIME_FORMAT " + m_strTimeFormat; }
        }

        public override teCmdRespGroup CmdRespGroup
        {
            get { return teCmdRespGroup.NORMAL_RESP; }
        }

        public override CResponse GetNewResponse()
        {
            return new CErrorCodeResp(ResponseHandler,this);
        }

        public string TimeFormat
        {
            set { m_strTimeFormat = value; }
        }
    }

    /// <summary>
    /// Queries the date format; the reply is kept as a string.
    /// </summary>
    public class CGetDateFormatCmd : CCommand
    {
        public override string TxString
        {
            get { return "DATE_FORMAT?"; }
        }

        public override teCmdRespGroup CmdRespGroup
        {
            get { return teCmdRespGroup.NORMAL_RESP; }
        }

        public override CResponse GetNewResponse()
        {
            return new CStringResp(ResponseHandler,this);
        }
    }

    /// <summary>
    /// Sends "DATE_FORMAT " followed by the stored text exactly as given.
    /// </summary>
    public class CSetDateFormatCmd : CCommand
    {
        private string m_strDateFormat;

        public override string TxString
        {
            get { return "DATE_FORMAT " + m_strDateFormat; }
        }

        public override teCmdRespGroup CmdRespGroup
        {
            get { return teCmdRespGroup.NORMAL_RESP; }
        }

        public override CResponse GetNewResponse()
        {
            return new CErrorCodeResp(ResponseHandler,this);
        }

        public string DateFormat
        {
            set { m_strDateFormat = value; }
        }
    }

    /// <summary>
    /// Queries the result type as free text.
    /// </summary>
    public class CGetResultTypeCmd : CCommand
    {
        public override string TxString
        {
            get { return "RESULT_TYPE?"; }
        }

        public override teCmdRespGroup CmdRespGroup
        {
            get { return teCmdRespGroup.NORMAL_RESP; }
        }

        public override CResponse GetNewResponse()
        {
            return new CStringResp(ResponseHandler,this);
        }
    }

    /// <summary>
    /// Sends "RESULT_TYPE " plus the caller's string. The string is not mapped through any enum,
    /// unlike the unit command below.
    /// </summary>
    public class CSetResultTypeCmd : CCommand
    {
        private string m_strResultType;

        public override string TxString
        {
            get { return "RESULT_TYPE " + m_strResultType; }
        }

        public override teCmdRespGroup CmdRespGroup
        {
            get { return teCmdRespGroup.NORMAL_RESP; }
        }

        public override CResponse GetNewResponse()
        {
            return new CErrorCodeResp(ResponseHandler,this);
        }

        public string ResultType
        {
            set { m_strResultType = value; }
        }

    }

    /// <summary>
    /// The transmitted text is the same in both modes; EnumMode only decides how the reply is
    /// parsed.
    /// </summary>
    public class CGetResultUnitCmd : CCommand
    {
        /// <summary>
        /// Defaults to false, so a command created without setting EnumMode parses the reply as a
        /// string.
        /// </summary>
        private bool m_fEnumMode;

        public override string TxString
        {
            get { return "RESULT_UNIT?"; }
        }

        public override teCmdRespGroup CmdRespGroup
        {
            get { return teCmdRespGroup.NORMAL_RESP; }
        }

        /// <summary>
        /// The mode is checked when the response object is built, not when the command is created.
        /// EnumMode must therefore be set before GetNewResponse is called: true yields a CEnumResp
        /// and false a CStringResp.
        /// </summary>
        public override CResponse GetNewResponse()
        {
            if (m_fEnumMode)
            {
                return new CEnumResp(ResponseHandler, this);
            }
            else
            {
                return new CStringResp(ResponseHandler, this);
            }
        }

        public bool EnumMode
        {
            set { m_fEnumMode = value; }
        }
    }

    /// <summary>
    /// Sets the result unit in one of two ways. With EnumMode true, a teNBM value is translated to
    /// unit text; otherwise a caller-supplied string is sent as is.
    /// </summary>
    public class CSetResultUnitCmd : CCommand
    {
        /// <summary>
        /// Chooses which of the two fields below TxString reads. The other field is ignored.
        /// </summary>
        private bool m_fEnumMode;
        /// <summary>
        /// Used only in enum mode. Its default is whatever teNBM value has the underlying number 0.
        /// </summary>
        private teNBM m_eUnit;
        /// <summary>
        /// Used only in text mode. It stays null until Unit is assigned.
        /// </summary>
        private string m_strUnit;

        public override string TxString
        {
            get
            {
                // The trailing space separates the keyword from the unit text appended next.
                string strCmd = "RESULT_UNIT ";

                if (m_fEnumMode)
                {
                    // Maps the five listed teNBM values to unit text. For example, eUnit =
                    // teNBM.mWpCCm gives "RESULT_UNIT mW/cm^2". Any other teNBM value matches no
                    // case, so the command is sent as "RESULT_UNIT " with nothing after the space.
                    switch (m_eUnit)
                    {
                        case teNBM.VpM: 
                            strCmd += "V/m"; break;
                        case teNBM.ApM: 
                            strCmd += "A/m"; break;
                        case teNBM.mWpCCm: 
                            strCmd += "mW/cm^2"; break;
                        case teNBM.WpCm: 
                            strCmd += "W/m^2"; break;
                        case teNBM.uT: 
                            strCmd += "uT"; break;
                    }
                }
                else
                {
                    // In text mode, Unit = "V/m" gives "RESULT_UNIT V/m". The string is sent
                    // without any check that it names a known unit.
                    strCmd += m_strUnit;
                }
                return strCmd;
            }
        }

        public override teCmdRespGroup CmdRespGroup
        {
            get { return teCmdRespGroup.NORMAL_RESP; }
        }

        public override CResponse GetNewResponse()
        {
            return new CErrorCodeResp(ResponseHandler,this);
        }

        /// <summary>
        /// Must agree with whichever of eUnit or Unit the caller filled in; otherwise the unset
        /// field is the one sent.
        /// </summary>
        public bool EnumMode
        {
            set { m_fEnumMode = value; }
        }

        public teNBM eUnit
        {
            set { m_eUnit = value; }
        }

        public string Unit
        {
            set { m_strUnit = value; }
        }
    }

    /// <summary>
    /// Queries the measurement view as text.
    /// </summary>
    public class CGetMeasViewCmd : CCommand
    {
        public override string TxString
        {
            get { return "MEAS_VIEW?"; }
        }

        public override teCmdRespGroup CmdRespGroup
        {
            get { return teCmdRespGroup.NORMAL_RESP; }
        }

        public override CResponse GetNewResponse()
        {
            return new CStringResp(ResponseHandler,this);
        }
    }

    /// <summary>
    /// Sends "MEAS_VIEW " followed by MeasView exactly as given.
    /// </summary>
    public class CSetMeasViewCmd : CCommand
    {
        private string m_strView;

        public override string TxString
        {
            get { return "MEAS_VIEW " + m_strView; }
        }

        public override teCmdRespGroup CmdRespGroup
        {
            get { return teCmdRespGroup.NORMAL_RESP; }
        }

        public override CResponse GetNewResponse()
        {
            return new CErrorCodeResp(ResponseHandler,this);
        }

        public string MeasView
        {
            set { m_strView = value; }
        }
    }

    /// <summary>
    /// Queries the sample rate; the reply is parsed as an integer.
    /// </summary>
    public class CGetSampleRateCmd : CCommand
    {
        public override string TxString
        {
            get { return "SAMPLE_RATE?"; }
        }

        public override teCmdRespGroup CmdRespGroup
        {
            get { return teCmdRespGroup.NORMAL_RESP; }
        }

        public override CResponse GetNewResponse()
        {
            return new CIntegerResp(ResponseHandler,this);
        }
    }

    /// <summary>
    /// This is the only command in this set whose constructor changes the inherited ReadTimeout.
    /// The wait value is raised to 8000 for this command alone.
    /// </summary>
    public class CSetSampleRateCmd : CCommand
    {
        /// <summary>
        /// If SampleRate is never set, "SAMPLE_RATE 5" is sent rather than 0.
        /// </summary>
        private int m_nSampleRate = 5;

        public CSetSampleRateCmd()
        {
            // This runs on every construction, so each new instance starts with the same timeout
            // regardless of the base class default.
            ReadTimeout = 8000;
        }

        public override string TxString
        {
            get { return "SAMPLE_RATE " + m_nSampleRate.ToString(); }
        }

        public override teCmdRespGroup CmdRespGroup
        {
            get { return teCmdRespGroup.NORMAL_RESP; }
        }

        public override CResponse GetNewResponse()
        {
            return new CErrorCodeResp(ResponseHandler,this);
        }

        public int SampleRate
        {
            set { m_nSampleRate = value; }
        }
    }

    /// <summary>
    /// Queries the display contrast as an integer.
    /// </summary>
    public class CGetContrastCmd : CCommand
    {
        public override string TxString
        {
            get { return "CONTRAST?"; }
        }

        public override teCmdRespGroup CmdRespGroup
        {
            get { return teCmdRespGroup.NORMAL_RESP; }
        }

        public override CResponse GetNewResponse()
        {
            return new CIntegerResp(ResponseHandler,this);
        }
    }

    public class CSetContrastCmd : CCommand
    {
        /// <summary>
        /// Defaults to 25, so an unconfigured command sends "CONTRAST 25".
        /// </summary>
        private int m_nContrast = 25;

        public override string TxString
        {
            get { return "CONTRAST " + m_nContrast.ToString(); }
        }

        public override teCmdRespGroup CmdRespGroup
        {
            get { return teCmdRespGroup.NORMAL_RESP; }
        }

        public override CResponse GetNewResponse()
        {
            return new CErrorCodeResp(ResponseHandler,this);
        }

        public int Contrast
        {
            set { m_nContrast = value; }
        }
    }

    /// <summary>
    /// Unlike the other queries, the argument follows the question mark: Index = 3 sends
    /// "SU_ASSIGNMENT? 3". The reply is parsed as an enum.
    /// </summary>
    public class CGetSetupAssignmentCmd : CCommand
    {
        private int m_nIndex;

        public override string TxString
        {
            get { return "SU_ASSIGNMENT? " + m_nIndex.ToString(); }
        }

        public override teCmdRespGroup CmdRespGroup
        {
            get { return teCmdRespGroup.NORMAL_RESP; }
        }

        public override CResponse GetNewResponse()
        {
            return new CEnumResp(ResponseHandler,this);
        }

        public int Index
        {
            set { m_nIndex = value; }
        }
    }

    /// <summary>
    /// Recalls the setup at Index, e.g. "SU_RECALL 2". It targets index 0 if Index is never set.
    /// </summary>
    public class CSetupRecallCmd : CCommand
    {
        private int m_nIndex;

        public override string TxString
        {
            get { return "SU_RECALL " + m_nIndex.ToString(); }
        }

        public override teCmdRespGroup CmdRespGroup
        {
            get { return teCmdRespGroup.NORMAL_RESP; }
        }

        public override CResponse GetNewResponse()
        {
            return new CErrorCodeResp(ResponseHandler,this);
        }

        public int Index
        {
            set { m_nIndex = value; }
        }
    }

    /// <summary>
    /// Deletes the setup at Index, e.g. "SU_DELETE 2". An unset Index means 0, the same default
    /// used by recall and save.
    /// </summary>
    public class CSetupDeleteCmd : CCommand
    {
        private int m_nIndex;

        public override string TxString
        {
            get { return "SU_DELETE " + m_nIndex.ToString(); }
        }

        public override teCmdRespGroup CmdRespGroup
        {
            get { return teCmdRespGroup.NORMAL_RESP; }
        }

        public override CResponse GetNewResponse()
        {
            return new CErrorCodeResp(ResponseHandler, this);
        }

        public int Index
        {
            set { m_nIndex = value; }
        }
    }

    /// <summary>
    /// Stores the current setup at Index, e.g. "SU_SAVE 2". An unset Index means 0.
    /// </summary>
    public class CSetupSaveCmd : CCommand
    {
        private int m_nIndex;

        public override string TxString
        {
            get { return "SU_SAVE " + m_nIndex.ToString(); }
        }

        public override teCmdRespGroup CmdRespGroup
        {
            get { return teCmdRespGroup.NORMAL_RESP; }
        }

        public override CResponse GetNewResponse()
        {
            return new CErrorCodeResp(ResponseHandler, this);
        }

        public int Index
        {
            set { m_nIndex = value; }
        }
    }

    /// <summary>
    /// Takes no parameters; the reply is only an error code.
    /// </summary>
    public class CDeleteAllStandardsCmd : CCommand
    {
        public override string TxString
        {
            get { return "STND_DELETE_ALL"; }
        }

        public override teCmdRespGroup CmdRespGroup
        {
            get { return teCmdRespGroup.NORMAL_RESP; }
        }

        public override CResponse GetNewResponse()
        {
            return new CErrorCodeResp(ResponseHandler,this);
        }
    }

    /// <summary>
    /// Takes no parameters, like the delete-all command above; the reply is only an error code.
    /// </summary>
    public class CDeleteLastStandardCmd : CCommand
    {
        public override string TxString
        {
            get { return "STND_DELETE_LAST"; }
        }

        public override teCmdRespGroup CmdRespGroup
        {
            get { return teCmdRespGroup.NORMAL_RESP; }
        }

        public override CResponse GetNewResponse()
        {
            return new CErrorCodeResp(ResponseHandler,this);
        }
    }

    /// <summary>
    /// Index = 4 sends "DEV_OPTION? 4". The reply is handled by the dedicated CDeviceOptionResp
    /// rather than a generic parser.
    /// </summary>
    public class CGetDeviceOptionCmd : CCommand
    {
        private int m_nIndex;

        public override string TxString
        {
            get { return "DEV_OPTION? " + m_nIndex.ToString(); }
        }

        public override teCmdRespGroup CmdRespGroup
        {
            get { return teCmdRespGroup.NORMAL_RESP; }
        }

        public override CResponse GetNewResponse()
        {
            return new CDeviceOptionResp(ResponseHandler,this);
        }

        public int Index
        {
            set { m_nIndex = value; }
        }
    }

    /// <summary>
    /// Writes an option code for one option slot. Both the index and the code are needed to form
    /// the text.
    /// </summary>
    public class CSetDeviceOptionCmd : CCommand
    {
        private int m_nIndex;
        /// <summary>
        /// This is the code sent when OptionCode is never assigned.
        /// </summary>
        private string m_strCode = "YYYYYYYYYYYYYYYY";

        public override string TxString
        {
            // The code is wrapped in double quotes after a comma: Index = 2 and OptionCode = "ABC"
            // give DEV_OPTION 2,"ABC". The code itself is inserted unchanged, with no escaping.
            get { return "DEV_OPTION " + m_nIndex.ToString() + ",\"" + m_strCode + "\""; }
        }

        public override teCmdRespGroup CmdRespGroup
        {
            get { return teCmdRespGroup.NORMAL_RESP; }
        }

        public override CResponse GetNewResponse()
        {
            return new CErrorCodeResp(ResponseHandler,this);
        }

        public int Index
        {
            set { m_nIndex = value; }
        }

        public string OptionCode
        {
            set { m_strCode = value; }
        }
    }

    /// <summary>
    /// Requests a screen image; the reply is parsed by CScreenshotResp.
    /// </summary>
    public class CGetScreenshotCmd : CCommand
    {
        public override string TxString
        {
            get { return "SCREENSHOT?"; }
        }

        public override teCmdRespGroup CmdRespGroup
        {
            // This is the only LONG_RESP command in this set; every other query here uses
            // NORMAL_RESP.
            get { return teCmdRespGroup.LONG_RESP; }
        }

        public override CResponse GetNewResponse()
        {
            return new CScreenshotResp(ResponseHandler,this);
        }
    }

    /// <summary>
    /// Queries version information; the reply is parsed by CCheckVersionsResp.
    /// </summary>
    public class CCheckVersionsCmd : CCommand
    {
        public override string TxString
        {
            get { return "CHECK_VERSIONS?"; }
        }

        public override teCmdRespGroup CmdRespGroup
        {
            get { return teCmdRespGroup.NORMAL_RESP; }
        }

        public override CResponse GetNewResponse()
        {
            return new CCheckVersionsResp(ResponseHandler,this);
        }
    }

    /// <summary>
    /// Starts a measurement whose results arrive as repeated replies, parsed by
    /// CMeasurementCIBResp.
    /// </summary>
    public class CMeasurementStartCIBCmd : CCommand
    {
        public override string TxString
        {
            get { return "MEAS_START_CIB"; }
        }

        public override teCmdRespGroup CmdRespGroup
        {
            // CYCLIC_RESP marks that more than one reply is expected for this single command.
            get { return teCmdRespGroup.CYCLIC_RESP; }
        }

        public override CResponse GetNewResponse()
        {
            return new CMeasurementCIBResp(ResponseHandler, this);
        }
    }

    /// <summary>
    /// Same cyclic pattern as MEAS_START_CIB but with its own keyword and response class,
    /// CMeasurementCIBEXT0Resp.
    /// </summary>
    public class CMeasurementStartCIBExt0Cmd : CCommand
    {
        public override string TxString
        {
            get { return "MEAS_START_CIB_EXT0"; }
        }

        public override teCmdRespGroup CmdRespGroup
        {
            get { return teCmdRespGroup.CYCLIC_RESP; }
        }

        public override CResponse GetNewResponse()
        {
            return new CMeasurementCIBEXT0Resp(ResponseHandler, this);
        }
    }

    /// <summary>
    /// Sends the stop keyword with no parameters. It is a NORMAL_RESP command with an error-code
    /// reply, not a cyclic one.
    /// </summary>
    public class CMeasurementStopCIBCmd : CCommand
    {
        public override string TxString
        {
            get { return "MEAS_STOP_CIB"; }
        }

        public override teCmdRespGroup CmdRespGroup
        {
            get { return teCmdRespGroup.NORMAL_RESP; }
        }

        public override CResponse GetNewResponse()
        {
            return new CErrorCodeResp(ResponseHandler,this);
        }
    }

    /// <summary>
    /// Sends "ZERO_NA" followed by a mode taken from the teNBM enum.
    /// </summary>
    public class CZeroNACmd : CCommand
    {
        /// <summary>
        /// With the default mode, the text sent is "ZERO_NA ZERO_INTEGRATION".
        /// </summary>
        private teNBM m_eMode = teNBM.ZERO_INTEGRATION;

        public override string TxString
        {
            // Enum.ToString() yields the member name, so the teNBM identifier itself becomes the
            // wire text. Renaming that enum member would change what the device receives.
            get { return "ZERO_NA " + m_eMode.ToString(); }
        }

        public override teCmdRespGroup CmdRespGroup
        {
            // Grouped as cyclic, like the measurement-start commands.
            get { return teCmdRespGroup.CYCLIC_RESP; }
        }

        public override CResponse GetNewResponse()
        {
            // Returns null instead of a response object, so this class creates no reply parser of
            // its own.
            return null;
        }

        public teNBM ZeroMode
        {
            set { m_eMode = value; }
        }
    }

    /// <summary>
    /// Queries the power mode; the reply is parsed as an enum.
    /// </summary>
    public class CGetPowerModeCmd : CCommand
    {
        public override string TxString
        {
            get { return "POWER_MODE?"; }
        }

        public override teCmdRespGroup CmdRespGroup
        {
            get { return teCmdRespGroup.NORMAL_RESP; }
        }

        public override CResponse GetNewResponse()
        {
            return new CEnumResp(ResponseHandler,this);
        }
    }

    /// <summary>
    /// Queries the EHP mode; like the power mode query, the reply is parsed as an enum.
    /// </summary>
    public class CGetEHPModeCmd : CCommand
    {
        public override string TxString
        {
            get { return "EHP_MODE?"; }
        }

        public override teCmdRespGroup CmdRespGroup
        {
            get { return teCmdRespGroup.NORMAL_RESP; }
        }

        public override CResponse GetNewResponse()
        {
            return new CEnumResp(ResponseHandler,this);
        }
    }

    /// <summary>
    /// Reads the setup label through the dedicated CSuLabelResp instead of a plain string response.
    /// </summary>
    public class CGetSuLabelCmd : CCommand
    {
        public override string TxString
        {
            get { return "SU_LABEL?"; }
        }

        public override teCmdRespGroup CmdRespGroup
        {
            get { return teCmdRespGroup.NORMAL_RESP; }
        }

        public override CResponse GetNewResponse()
        {
            return new CSuLabelResp(ResponseHandler,this);
        }
    }

    /// <summary>
    /// Writes the setup label in quotes: SuLabel = "Site A" sends SU_LABEL "Site A". The quotes let
    /// a label with spaces travel as one value.
    /// </summary>
    public class CSetSuLabelCmd : CCommand
    {
        private string m_strSuLabel;

        public override string TxString
        {
            // The label is inserted unchanged, so any double quote inside it is not escaped.
            get { return "SU_LABEL \"" + m_strSuLabel + "\""; }
        }

        public override teCmdRespGroup CmdRespGroup
        {
            get { return teCmdRespGroup.NORMAL_RESP; }
        }

        public override CResponse GetNewResponse()
        {
            return new CErrorCodeResp(ResponseHandler,this);
        }

        public string SuLabel
        {
            set { m_strSuLabel = value; }
        }
    }

    /// <summary>
    /// The class name says field range, but the wire keyword is "EHP_FIELDTYPE?". The reply is a
    /// string.
    /// </summary>
    public class CGetEHPFieldRangeCmd : CCommand
    {
        public override string TxString
        {
            get { return "EHP_FIELDTYPE?"; }
        }

        public override teCmdRespGroup CmdRespGroup
        {
            get { return teCmdRespGroup.NORMAL_RESP; }
        }

        public override CResponse GetNewResponse()
        {
            return new CStringResp(ResponseHandler,this);
        }
    }

    /// <summary>
    /// Sends "EHP_FIELDTYPE " plus EHPFieldRange verbatim, using the same keyword as the query
    /// above.
    /// </summary>
    public class CSetEHPFieldRangeCmd : CCommand
    {
        private string m_strFieldRange;

        public override string TxString
        {
            get { return "EHP_FIELDTYPE " + m_strFieldRange; }
        }

        public override teCmdRespGroup CmdRespGroup
        {
            get { return teCmdRespGroup.NORMAL_RESP; }
        }

        public override CResponse GetNewResponse()
        {
            return new CErrorCodeResp(ResponseHandler,this);
        }

        public string EHPFieldRange
        {
            set { m_strFieldRange = value; }
        }
    }

    /// <summary>
    /// Queries the EHP measurement view as text.
    /// </summary>
    public class CGetEHPMeasViewCmd : CCommand
    {
        public override string TxString
        {
            get { return "EHP_MEAS_VIEW?"; }
        }

        public override teCmdRespGroup CmdRespGroup
        {
            get { return teCmdRespGroup.NORMAL_RESP; }
        }

        public override CResponse GetNewResponse()
        {
            return new CStringResp(ResponseHandler,this);
        }
    }

    /// <summary>
    /// Sends "EHP_MEAS_VIEW " followed by the stored string unchanged.
    /// </summary>
    public class CSetEHPMeasViewCmd : CCommand
    {
        private string m_strMeasView;

        public override string TxString
        {
            get { return "EHP_MEAS_VIEW " + m_strMeasView; }
        }

        public override teCmdRespGroup CmdRespGroup
        {
            get { return teCmdRespGroup.NORMAL_RESP; }
        }

        public override CResponse GetNewResponse()
        {
            return new CErrorCodeResp(ResponseHandler,this);
        }

        public string EHPMeasView
        {
            set { m_strMeasView = value; }
        }
    }

    /// <summary>
    /// Queries the EHP result type as text.
    /// </summary>
    public class CGetEHPResultTypeCmd : CCommand
    {
        public override string TxString
        {
            get { return "EHP_RESULT_TYPE?"; }
        }

        public override teCmdRespGroup CmdRespGroup
        {
            get { return teCmdRespGroup.NORMAL_RESP; }
        }

        public override CResponse GetNewResponse()
        {
            return new CStringResp(ResponseHandler,this);
        }
    }

    /// <summary>
    /// Sends "EHP_RESULT_TYPE " followed by EHPResultType unchanged.
    /// </summary>
    public class CSetEHPResultTypeCmd : CCommand
    {
        private string m_strResultTypeView;

        public override string TxString
        {
            get { return "EHP_RESULT_TYPE " + m_strResultTypeView; }
        }

        public override teCmdRespGroup CmdRespGroup
        {
            get { return teCmdRespGroup.NORMAL_RESP; }
        }

        public override CResponse GetNewResponse()
        {
            return new CErrorCodeResp(ResponseHandler,this);
        }

        public string EHPResultType
        {
            set { m_strResultTypeView = value; }
        }
    }

    /// <summary>
    /// Reads the standard-based EHP alarm threshold as an integer.
    /// </summary>
    public class CGetEHPAlarmThresholdStandardCmd : CCommand
    {
        public override string TxString
        {
            get { return "EHP_ALARM_THR_S?"; }
        }

        public override teCmdRespGroup CmdRespGroup
        {
            get { return teCmdRespGroup.NORMAL_RESP; }
        }

        public override CResponse GetNewResponse()
        {
            return new CIntegerResp(ResponseHandler,this);
        }
    }

    public class CSetEHPAlarmThresholdStandardCmd : CCommand
    {
        /// <summary>
        /// An unset command sends "EHP_ALARM_THR_S 80".
        /// </summary>
        private int m_nAlarmLimit = 80;

        public override string TxString
        {
            get { return "EHP_ALARM_THR_S " + m_nAlarmLimit.ToString(); }
        }

        public override teCmdRespGroup CmdRespGroup
        {
            get { return teCmdRespGroup.NORMAL_RESP; }
        }

        public override CResponse GetNewResponse()
        {
            return new CErrorCodeResp(ResponseHandler,this);
        }

        public int EHPAlarmThresholdStandard
        {
            set { m_nAlarmLimit = value; }
        }
    }

    /// <summary>
    /// Reads the E-field alarm threshold as an integer.
    /// </summary>
    public class CGetEHPAlarmThresholdEFieldCmd : CCommand
    {
        public override string TxString
        {
            get { return "EHP_ALARM_THR_E?"; }
        }

        public override teCmdRespGroup CmdRespGroup
        {
            get { return teCmdRespGroup.NORMAL_RESP; }
        }

        public override CResponse GetNewResponse()
        {
            return new CIntegerResp(ResponseHandler,this);
        }
    }

    public class CSetEHPAlarmThresholdEFieldCmd : CCommand
    {
        /// <summary>
        /// An unset command sends "EHP_ALARM_THR_E 40".
        /// </summary>
        private int m_nAlarmLimit = 40;

        public override string TxString
        {
            get { return "EHP_ALARM_THR_E " + m_nAlarmLimit.ToString(); }
        }

        public override teCmdRespGroup CmdRespGroup
        {
            get { return teCmdRespGroup.NORMAL_RESP; }
        }

        public override CResponse GetNewResponse()
        {
            return new CErrorCodeResp(ResponseHandler,this);
        }

        public int EHPAlarmThresholdEField
        {
            set { m_nAlarmLimit = value; }
        }
    }

    /// <summary>
    /// Reads the H-field alarm threshold as an integer.
    /// </summary>
    public class CGetEHPAlarmThresholdHFieldCmd : CCommand
    {
        public override string TxString
        {
            get { return "EHP_ALARM_THR_H?"; }
        }

        public override teCmdRespGroup CmdRespGroup
        {
            get { return teCmdRespGroup.NORMAL_RESP; }
        }

        public override CResponse GetNewResponse()
        {
            return new CIntegerResp(ResponseHandler,this);
        }
    }

    public class CSetEHPAlarmThresholdHFieldCmd : CCommand
    {
        /// <summary>
        /// An unset command sends "EHP_ALARM_THR_H 40", the same default as the E-field threshold.
        /// </summary>
        private int m_nAlarmLimit = 40;

        public override string TxString
        {
            get { return "EHP_ALARM_THR_H " + m_nAlarmLimit.ToString(); }
        }

        public override teCmdRespGroup CmdRespGroup
        {
            get { return teCmdRespGroup.NORMAL_RESP; }
        }

        public override CResponse GetNewResponse()
        {
            return new CErrorCodeResp(ResponseHandler,this);
        }

        public int EHPAlarmThresholdHField
        {
            set { m_nAlarmLimit = value; }
        }
    }

    /// <summary>
    /// Reads the number of EHP averaging samples as an integer.
    /// </summary>
    public class CGetEHPAvgSamplesCmd : CCommand
    {
        public override string TxString
        {
            get { return "EHP_AVGSAMPLES?"; }
        }

        public override teCmdRespGroup CmdRespGroup
        {
            get { return teCmdRespGroup.NORMAL_RESP; }
        }

        public override CResponse GetNewResponse()
        {
            return new CIntegerResp(ResponseHandler,this);
        }
    }

    public class CSetEHPAvgSamplesCmd : CCommand
    {
        /// <summary>
        /// An unset command sends "EHP_AVGSAMPLES 16".
        /// </summary>
        private int m_nAvgSamples = 16;

        public override string TxString
        {
            get { return "EHP_AVGSAMPLES " + m_nAvgSamples.ToString(); }
        }

        public override teCmdRespGroup CmdRespGroup
        {
            get { return teCmdRespGroup.NORMAL_RESP; }
        }

        public override CResponse GetNewResponse()
        {
            return new CErrorCodeResp(ResponseHandler,this);
        }

        public int EHPAvgSamples
        {
            set { m_nAvgSamples = value; }
        }
    }

    /// <summary>
    /// Keyword "EHP_MAGNUNIT?". The unit comes back as a string, not through the teNBM mapping used
    /// by RESULT_UNIT.
    /// </summary>
    public class CGetEHPMagneticUnitCmd : CCommand
    {
        public override string TxString
        {
            get { return "EHP_MAGNUNIT?"; }
        }

        public override teCmdRespGroup CmdRespGroup
        {
            get { return teCmdRespGroup.NORMAL_RESP; }
        }

        public override CResponse GetNewResponse()
        {
            return new CStringResp(ResponseHandler,this);
        }
    }

    /// <summary>
    /// Sends "EHP_MAGNUNIT " plus the caller's text. The text is not translated from teNBM, unlike
    /// CSetResultUnitCmd in enum mode.
    /// </summary>
    public class CSetEHPMagneticUnitCmd : CCommand
    {
        private string m_strMagneticUnit;

        public override string TxString
        {
            get { return "EHP_MAGNUNIT " + m_strMagneticUnit; }
        }

        public override teCmdRespGroup CmdRespGroup
        {
            get { return teCmdRespGroup.NORMAL_RESP; }
        }

        public override CResponse GetNewResponse()
        {
            return new CErrorCodeResp(ResponseHandler,this);
        }

        public string EHPMagneticUnit
        {
            set { m_strMagneticUnit = value; }
        }
    }

    /// <summary>
    /// Queries the EHP frequency mode; the reply is kept as a string.
    /// </summary>
    public class CGetEHPFreqModeCmd : CCommand
    {
        public override string TxString
        {
            get { return "EHP_FREQMODE?"; }
        }

        public override teCmdRespGroup CmdRespGroup
        {
            get { return teCmdRespGroup.NORMAL_RESP; }
        }

        public override CResponse GetNewResponse()
        {
            return new CStringResp(ResponseHandler,this);
        }
    }
}
