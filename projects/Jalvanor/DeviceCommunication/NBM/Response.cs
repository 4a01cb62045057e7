/*
 * Turns the meter's comma-separated text replies into typed values. Each response class keeps the
 * raw reply in the inherited m_strResp field and parses it lazily: every public getter except the
 * raw-text ones first calls Parse. Parse returns at once once m_fParsed is set. On any malformed
 * field it calls ParseErrorHandler and leaves m_fParsed false, so the next getter parses again and
 * reports the error again. The voice reply is converted a step further, from hex text into a
 * complete in-memory WAV file.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Globalization;

using Jalvanor.Constants.NBM;
using Jalvanor.Datasets.NBM;

namespace Jalvanor.DeviceCommunication.NBM
    //------------------------------------------------------------------------------------------------------------
    {
    //############################################################################################################
    #region CCheckVersionsResp
    //************************************************************************************************************

    public class CCheckVersionsResp : CResponse
        {

        //#########################################################################

        private string m_strFWUpdater1State;
        /// <summary>
        /// State strings are compared with the exact text "OK" by the IsXxxOK getters, so any other
        /// text, including lower case, counts as not OK.
        /// </summary>
        private string m_strFWUpdater2State;
        private string m_strFirmwareState;
        /// <summary>
        /// Version fields stay null until a successful Parse, so callers should check
        /// SuccessfullyParsed before using them.
        /// </summary>
        private Version m_FWUpdater1Version;
        private Version m_FWUpdater2Version;
        private Version m_FWVersion;

        public CCheckVersionsResp(ResponseHandlerDelegate ResponseHandler, CCommand cmd) : base(ResponseHandler, cmd) { }

        /// <summary>
        /// Expects exactly the order state, version, state, version, state, version for updater 1,
        /// updater 2 and firmware; fields past the sixth are ignored.
        /// </summary>
        private void Parse()
            {
            if (m_fParsed) return;
            try
                {
                string[] Values = m_strResp.Split(new char[] { ',' });
                // This check is needed because the code below indexes Values[0] to Values[5]
                // without further bounds checks.
                if (Values.Length < 6)
                    {
                    ParseErrorHandler();
                    return;
                    }
                string strVersion;
                int i = 0;
                m_strFWUpdater1State = Values[i++].Trim();
                // Drops the first character of the trimmed version text and appends ".0"; for
                // example "x1.2" becomes "1.2.0". A version that already has four parts would get
                // a fifth and make new Version throw, and an empty field makes Remove throw; both
                // cases land in the catch below.
                strVersion = Values[i++].Trim().Remove(0, 1);
                strVersion += ".0";
                m_FWUpdater1Version = new Version(strVersion);
                m_strFWUpdater2State = Values[i++].Trim();
                strVersion = Values[i++].Trim().Remove(0, 1);
                strVersion += ".0";
                m_FWUpdater2Version = new Version(strVersion);
                m_strFirmwareState = Values[i++].Trim();
                strVersion = Values[i].Trim().Remove(0, 1);
                strVersion += ".0";
                m_FWVersion = new Version(strVersion);
                }
            catch
                {
                ParseErrorHandler();
                return;
                }
            // Reached only when all six fields were read; any exception above leaves this flag
            // false.
            m_fParsed = true;
            }

        public bool IsFWUpdater1OK
            {
            get { Parse(); return m_strFWUpdater1State == "OK"; }
            }
        public bool WasCommandUnknown
            {
            // Reads the raw reply directly without calling Parse, so it works on replies that fail
            // to parse; it is true when the trimmed text begins with the character '4'.
            get { return m_strResp.Trim().StartsWith("4"); }
            }
        public bool SuccessfullyParsed
            {
            // Calling this first triggers parsing; the other getters return default values (null
            // or false) when this is false.
            get { Parse(); return m_fParsed; }
            }
        public bool IsFWUpdater2OK
            {
            get { Parse(); return m_strFWUpdater2State == "OK"; }
            }
        public bool IsFirmwareOK
            {
            get { Parse(); return m_strFirmwareState == "OK"; }
            }
        public Version FWUpdater1Version
            {
            get { Parse(); return m_FWUpdater1Version; }
            }
        public Version FWUpdater2Version
            {
            get { Parse(); return m_FWUpdater2Version; }
            }
        public Version FirmwareVersionRead
            {
            get { Parse(); return m_FWVersion; }
            }
        }
    #endregion CCheckVersionsResp
    //############################################################################################################
    #region CMeasurementCIBResp
    //************************************************************************************************************

    public class CMeasurementCIBResp : CResponse
        {

        //#########################################################################
        #region Constructors
        //*************************************************************************

        public CMeasurementCIBResp(ResponseHandlerDelegate ResponseHandler, CCommand Cmd) : base(ResponseHandler, Cmd) { }
        #endregion Constructors
        //#########################################################################
        #region private members
        //*************************************************************************

        private double m_dResult1;
        private double m_dResult2;
        private double m_dResult3;
        /// <summary>
        /// The flags are read with Enum.Parse, which also accepts a numeric string that matches no
        /// named member, so these fields can hold undefined teNBM values.
        /// </summary>
        private teNBM m_eStopFlag;
        private teNBM m_eZeroFlag;
        private int m_nBatCap;

        /// <summary>
        /// The comment table inside the try block gives the field order this method relies on:
        /// three float results, stop flag, zero flag and battery capacity.
        /// </summary>
        private void Parse()
            {
            if (m_fParsed) return;
            try
                {
                //                      Result 1	    Result 2	    Result 3	StopFlag ZeroFlag BatteryCap
                //Sample values			     0,	            0,            0.147,         0,       0,     100
                //Min value			          0,	            0,            0.136,         0,       0,     100
                //Max value			          0,	            0,            0.156,         0,       0,     100
                //Data type			   Float Data,    Float Data,        Float Data, INT Data, INT Data,     Flag

                string[] Values = m_strResp.Split(new char[] { ',' });
                // Replies with six or more fields are accepted; anything after the sixth is
                // ignored here.
                if (Values.Length < 6)
                    {
                    ParseErrorHandler();
                    return;
                    }
                // The invariant format keeps '.' as the decimal separator whatever the PC's
                // culture; the default number style also allows the spaces that follow each comma.
                m_dResult1 = double.Parse(Values[0], NumberFormatInfo.InvariantInfo);
                m_dResult2 = double.Parse(Values[1], NumberFormatInfo.InvariantInfo);
                m_dResult3 = double.Parse(Values[2], NumberFormatInfo.InvariantInfo);
                // Trimming is required because Enum.Parse does not accept surrounding whitespace.
                m_eStopFlag = (teNBM)Enum.Parse(typeof(teNBM), Values[3].Trim());
                m_eZeroFlag = (teNBM)Enum.Parse(typeof(teNBM), Values[4].Trim());
                // The battery value is parsed with the current culture and is not trimmed;
                // int.Parse still accepts leading and trailing whitespace by default.
                m_nBatCap = int.Parse(Values[5]);
                }
            catch
                {
                ParseErrorHandler();
                return;
                }
            m_fParsed = true;
            }

        #endregion private members
        //#########################################################################
        #region public members
        //*************************************************************************

        public bool SuccessfullyParsed
            {
            get { Parse(); return m_fParsed; }
            }
        public double Result1
            {
            get { Parse(); return m_dResult1; }
            }
        public double Result2
            {
            get { Parse(); return m_dResult2; }
            }
        public double Result3
            {
            get { Parse(); return m_dResult3; }
            }
        public teNBM StopFlag
            {
            get { Parse(); return m_eStopFlag; }
            }
        public teNBM ZeroFlag
            {
            get { Parse(); return m_eZeroFlag; }
            }
        public int BatteryCap
            {
            get { Parse(); return m_nBatCap; }
            }
        /// <summary>
        /// Returns the unparsed reply and does not trigger Parse, so it is available even when
        /// parsing fails.
        /// </summary>
        public string ValuesString
            {
            get { return m_strResp; }
            }

        #endregion public members
        }
    #endregion CMeasurementCIBResp
    //############################################################################################################
    #region CMeasurementCIBEXT0Resp
    //************************************************************************************************************

    public class CMeasurementCIBEXT0Resp : CResponse
        {

        //#########################################################################
        #region Constructors
        //*************************************************************************

        public CMeasurementCIBEXT0Resp(ResponseHandlerDelegate ResponseHandler, CCommand Cmd) : base(ResponseHandler, Cmd) { }
        #endregion Constructors
        //#########################################################################
        #region private members
        //*************************************************************************

        private double m_dResult1;
        private double m_dResult2;
        private double m_dResult3;
        private teNBM m_eStopFlag;
        private teNBM m_eZeroFlag;
        private teNBM m_eGPSFlag;
        private teNBM m_eGPSConnected;
        private double m_dGPSLatitude;
        private double m_dGPSLongitude;
        private float m_rGPSAltitude;
        private int m_nBatCap;

        /// <summary>
        /// Uses the same first six fields as the plain measurement reply, then GPS connected flag,
        /// GPS flag, latitude, longitude and altitude at indices 6 to 10.
        /// </summary>
        private void Parse()
            {
            if (m_fParsed) return;
            try
                {
                string[] Values = m_strResp.Split(new char[] { ',' });
                // Only six fields are checked here. A reply with 6 to 10 fields makes the index
                // access below throw IndexOutOfRangeException, which the catch turns into a parse
                // error, so in effect eleven fields are required.
                if (Values.Length < 6)
                    {
                    ParseErrorHandler();
                    return;
                    }
                m_dResult1 = double.Parse(Values[0], NumberFormatInfo.InvariantInfo);
                m_dResult2 = double.Parse(Values[1], NumberFormatInfo.InvariantInfo);
                m_dResult3 = double.Parse(Values[2], NumberFormatInfo.InvariantInfo);
                m_eStopFlag = (teNBM)Enum.Parse(typeof(teNBM), Values[3].Trim());
                m_eZeroFlag = (teNBM)Enum.Parse(typeof(teNBM), Values[4].Trim());
                m_nBatCap = int.Parse(Values[5]);
                m_eGPSConnected = (teNBM)Enum.Parse(typeof(teNBM), Values[6].Trim());
                m_eGPSFlag = (teNBM)Enum.Parse(typeof(teNBM), Values[7].Trim());
                m_dGPSLatitude = double.Parse(Values[8], NumberFormatInfo.InvariantInfo);
                m_dGPSLongitude = double.Parse(Values[9], NumberFormatInfo.InvariantInfo);
                // Altitude is kept as a float while latitude and longitude are parsed as doubles.
                m_rGPSAltitude = float.Parse(Values[10], NumberFormatInfo.InvariantInfo);
                }
            catch
                {
                ParseErrorHandler();
                return;
                }
            m_fParsed = true;
            }

        #endregion private members
        //#########################################################################
        #region public members
        //*************************************************************************

        public bool SuccessfullyParsed
            {
            get { Parse(); return m_fParsed; }
            }
        public double Result1
            {
            get { Parse(); return m_dResult1; }
            }
        public double Result2
            {
            get { Parse(); return m_dResult2; }
            }
        public double Result3
            {
            get { Parse(); return m_dResult3; }
            }
        public teNBM StopFlag
            {
            get { Parse(); return m_eStopFlag; }
            }
        public teNBM ZeroFlag
            {
            get { Parse(); return m_eZeroFlag; }
            }
        public int BatteryCap
            {
            get { Parse(); return m_nBatCap; }
            }
        public teNBM GPSConnected
            {
            get { Parse(); return m_eGPSConnected; }
            }
        public teNBM GPSFlag
            {
            get { Parse(); return m_eGPSFlag; }
            }
        public bool HasGPS
            {
            get
                {
                Parse();
                // True for any of the three GPS flag states, including invalid and not connected,
                // so it tells whether GPS status was reported at all and not whether the position
                // is usable.
                return m_eGPSFlag == teNBM._GPSVALID || m_eGPSFlag ==teNBM._GPSINVALID || m_eGPSFlag == teNBM._GPSNOTCONNECTED;
                }
            }
        public bool HasValidGPSAltitude
            {
            get
                {
                Parse();
                // Parse is still called so that a bad reply is reported, but the result is always
                // false whatever the altitude field contains.
                return false;
                }
            }
        public double GPSLatitude
            {
            get { Parse(); return m_dGPSLatitude; }
            }
        public double GPSLongitude
            {
            get { Parse(); return m_dGPSLongitude; }
            }
        public float GPSAltitude
            {
            get { Parse(); return m_rGPSAltitude; }
            }
        /// <summary>
        /// Raw reply text; Parse is not called.
        /// </summary>
        public string ValuesString
            {
            get { return m_strResp; }
            }

        #endregion public members
        }
    #endregion CMeasurementCIBEXT0Resp
    //############################################################################################################
    #region CDLInfoResp
    //************************************************************************************************************

    public class CDLInfoResp : CResponse
        {

        //#########################################################################
        #region Constructors
        //*************************************************************************

        public CDLInfoResp(ResponseHandlerDelegate ResponseHandler, CCommand Cmd) : base(ResponseHandler, Cmd) { }
        #endregion Constructors
        //#########################################################################
        #region private members
        //*************************************************************************

        private int m_nNoOfSubDatasets;
        private DateTime m_StoringDateTime;
        private teNBM m_eDatasetType;
        private teNBM m_eVoiceCommentAvailable;
        public float ftest;

        /// <summary>
        /// Expects subdataset count, date, time, dataset type and voice-comment flag in that order.
        /// The dataset type and the voice-comment flag are then checked against allowed values, and
        /// a value outside them is treated like a malformed reply.
        /// </summary>
        private void Parse()
            {
            if (m_fParsed) return;
            char[] charSeparators = new char[] { ',' };
            try
                {
                string[] Values = m_strResp.Split(charSeparators);

                // check comma separated parts of response
                if (Values.Length < 5)
                    {
                    ParseErrorHandler();
                    return;
                    }

                m_nNoOfSubDatasets = int.Parse(Values[0]);
                // The date and time arrive as two comma-separated fields and are joined with one
                // space so that they match the exact pattern below.
                string strDate = Values[1].Trim() + ' ' + Values[2].Trim();
                // ParseExact with the invariant culture accepts only this layout, with two-digit
                // day, month and year; the year is expanded through the invariant calendar's
                // two-digit-year rule. Any other layout throws and ends in the catch block.
                m_StoringDateTime = DateTime.ParseExact(strDate, "dd.MM.yy HH:mm:ss", DateTimeFormatInfo.InvariantInfo);

                // BMWE-155 bug fix 0228238 Cursor Error on AMC4 only during Acceptance tests
                if (Values[3].Trim().Contains("LF%"))
                    m_eDatasetType = teNBM._SPECTRUM;
                else
                    m_eDatasetType = (teNBM)Enum.Parse(typeof(teNBM), Values[3].Trim());

                // A type text containing "LF%" is mapped to _SPECTRUM above because Enum.Parse
                // would throw on it. Every other parsed type must be one of these sixteen values,
                // or the reply is rejected.
                if ((m_eDatasetType != teNBM._STD_EMF_FAST_MEASUREMENT)
                 && (m_eDatasetType != teNBM._STD_FAST_MEASUREMENT)
                 && (m_eDatasetType != teNBM._NBM_50HZ_MEASUREMENT)
                 && (m_eDatasetType != teNBM._NBM_FAST_MEASUREMENT)
                 && (m_eDatasetType != teNBM._SCAN)
                 && (m_eDatasetType != teNBM._AUDIO)
                 && (m_eDatasetType != teNBM._EMIOEMF)
                 && (m_eDatasetType != teNBM._STD_MEASUREMENT)
                 && (m_eDatasetType != teNBM._SPECTRUM)
                 && (m_eDatasetType != teNBM._STD_MEASUREMENT_550)
                 && (m_eDatasetType != teNBM._NBM_50HZ_MEASUREMENT_550)
                 && (m_eDatasetType != teNBM._AMCAUDIO)
                 && (m_eDatasetType != teNBM._HFAUDIO)
                 && (m_eDatasetType != teNBM._STD_MEASUREMENT_300)
                 && (m_eDatasetType != teNBM._NBM_50HZ_MEASUREMENT_300)
                 && (m_eDatasetType != teNBM._SWEEP))
                    {
                    ParseErrorHandler();
                    return;
                    }
                // Unlike the type, this value is parsed first and checked afterwards, because
                // Enum.Parse can return values that are not defined in teNBM.
                m_eVoiceCommentAvailable = (teNBM)Enum.Parse(typeof(teNBM), Values[4].Trim());
                // check if VoiceCommentAvailable is valid
                if ((m_eVoiceCommentAvailable != teNBM._ID_YES)
                 && (m_eVoiceCommentAvailable != teNBM._ID_NO))
                    {
                    ParseErrorHandler();
                    return;
                    }
                }
            catch
                {
                ParseErrorHandler();
                return;
                }
            m_fParsed = true;
            }

        #endregion private members
        //#########################################################################
        #region public members
        //*************************************************************************

        public bool IsDatasetCorrupt
            {
            // Checks the raw trimmed reply without parsing, so a reply that ends with this code
            // can be detected even though its fields would fail to parse.
            get	// damaged dataset on AMC
                { return m_strResp.Trim().EndsWith("408"); }
            }

        public bool SuccessfullyParsed
            {
            get { Parse(); return m_fParsed; }
            }

        /// <summary> 
        /// Returns number of subdatasets (Jalvanor.Datasets.NBM.CDataset.DataModulus)
        /// </summary>
        public int NoOfSubDatasets
            {
            get
                {
                Parse();
                // Passes the raw count and the dataset type to CDataset.GetCountSubDatasets
                // instead of returning the count as sent, so the number returned depends on the
                // dataset type.
                return CDataset.GetCountSubDatasets(m_nNoOfSubDatasets, m_eDatasetType);
                }
            }

        public DateTime StoringDateTime
            {
            get { Parse(); return m_StoringDateTime; }
            }

        public teNBM DatasetType
            {
            get { Parse(); return m_eDatasetType; }
            }

        public teNBM VoiceCommentAvailable
            {
            get { Parse(); return m_eVoiceCommentAvailable; }
            }

        #endregion public members
        }
    #endregion CDLInfoResp
    //############################################################################################################
    #region CDLVoiceResp
    //************************************************************************************************************

    public class CDLVoiceResp : CResponse
        {

        //#########################################################################
        #region Constructors
        //*************************************************************************

        public CDLVoiceResp(ResponseHandlerDelegate ResponseHandler, CCommand Cmd) : base(ResponseHandler, Cmd) { }
        #endregion Constructors
        //#########################################################################
        #region private members
        //*************************************************************************

        private System.IO.MemoryStream m_VoiceStream;

        /// <summary>
        /// The reply text is "length,hexdata". Length is the sample count and each sample is two
        /// hex digits. The samples are decoded into bytes and then wrapped in a 44-byte PCM WAV
        /// header, giving a stream that an audio player can read directly.
        /// </summary>
        private void Parse()
            {
            if (m_fParsed) return;
            byte[] bVoiceData;
            System.IO.BinaryWriter binWriter;
            try
                {
                string strLen;
                int nLen;
                // Carriage returns become spaces, and then all spaces are removed, so line breaks
                // inside the hex data do not shift the two-character sample boundaries.
                string resp = m_strResp.Replace('\r', ' ');
                resp = resp.Replace(" ", string.Empty);

                //hier teste Länge

                int nKomma = resp.IndexOf(',');
                // Without a comma there is no length prefix, so the reply cannot be split and is
                // rejected.
                if (nKomma == -1)
                    {
                    ParseErrorHandler();
                    return;
                    }
                strLen = resp.Substring(0, nKomma);
                resp = resp.Remove(0, nKomma + 1);
                // For example, "3,0A80FF" gives nLen 3 and the remaining text "0A80FF".
                nLen = int.Parse(strLen);

                // Each sample needs two hex characters, so a reply that is shorter than twice the
                // declared length is rejected. Extra trailing characters are ignored.
                if (resp.Length < nLen * 2)
                    {
                    //fehler das eigentliche voice ist noch nicht da
                    ParseErrorHandler();
                    return;
                    }

                bVoiceData = new byte[nLen];
                int nStr = 0;
                uint nnn;
                for (int i = 0; i < nLen; i++)
                    {
                    strLen = resp.Substring(nStr, 2);
                    nStr += 2;
                    nnn = uint.Parse(strLen, NumberStyles.HexNumber);
                    // Flipping the top bit turns the device's signed 8-bit samples into the
                    // unsigned form that 8-bit PCM WAV expects; for example "00" becomes 0x80, the
                    // midpoint, and "FF" (-1) becomes 0x7F.
                    nnn ^= 0x80u;
                    bVoiceData[i] = (byte)(nnn & 0xFFu);
                    }
                }
            catch
                {
                ParseErrorHandler();
                return;
                }

            // The extra 100 bytes of initial capacity cover the 44-byte header written below, so
            // the stream does not need to grow.
            m_VoiceStream = new System.IO.MemoryStream(bVoiceData.Length + 100);
            binWriter = new System.IO.BinaryWriter(m_VoiceStream);

            // generate WAV Header
            binWriter.Write(Encoding.ASCII.GetBytes("RIFF"));
            // The RIFF chunk size counts everything after this field: the remaining 36 header
            // bytes plus the sample data. For 1000 samples it is 1036.
            binWriter.Write((uint)(36 + bVoiceData.Length));
            binWriter.Write(Encoding.ASCII.GetBytes("WAVE"));
            binWriter.Write(Encoding.ASCII.GetBytes("fmt "));

            // Format chunk size 16, PCM format 1, one channel, 8000 samples per second, byte rate
            // 8000 (8000 × 1 channel × 1 byte), block align 1 and 8 bits per sample; these must
            // stay consistent with one another.
            binWriter.Write((uint)16);
            binWriter.Write((ushort)1);
            binWriter.Write((ushort)1);
            binWriter.Write((uint)8000);
            binWriter.Write((uint)8000);
            binWriter.Write((ushort)1);
            binWriter.Write((ushort)8);
            binWriter.Write(Encoding.ASCII.GetBytes("data"));
            binWriter.Write((uint)(bVoiceData.Length));
            binWriter.Write(bVoiceData);
            // Rewinds the stream so that a reader starts at the RIFF header. The BinaryWriter is
            // not disposed, because disposing it would close the stream that is handed out.
            m_VoiceStream.Seek(0, System.IO.SeekOrigin.Begin);
            m_fParsed = true;
            }

        #endregion private members
        //#########################################################################
        #region public members
        //*************************************************************************

        public bool SuccessfullyParsed
            {
            get { Parse(); return m_fParsed; }
            }
        public bool IsVoiceCorrupt
            {
            get	// damaged voice on AMC
                {
                // The integer is concatenated into the text "\r408". Trim removes only whitespace
                // at the ends, so this matches a reply whose last line is exactly that code.
                return m_strResp.Trim().EndsWith("\r" + 408);
                }
            }
        public System.IO.MemoryStream VoiceStream
            {
            get { Parse(); return m_VoiceStream; }
            }
        #endregion public members
        }
    #endregion CDLVoiceResp
    //############################################################################################################
    }
