/*
 * Converts the raw reply text in m_strResp into typed values, with one response class for each
 * reply shape, all derived from CResponse and built from a response handler delegate and the
 * command that was sent. Each class parses lazily: the first property read runs the conversion,
 * stores the result in its own field and sets the shared m_fParsed flag, so later reads return the
 * cached value. Most failures go to ParseErrorHandler, while the date and time classes log a trace
 * code and substitute a fixed fallback value instead. Classes differ in whether m_fParsed is set
 * after a failure, and that decides whether the next read parses again.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Globalization;
using System.Diagnostics;

using Jalvanor.Constants.NBM;

namespace Jalvanor.DeviceCommunication.NBM
{
    /// <summary>
    /// Handles the responses from the device, if that responses are fitting into the fuction-category teNBM_RespFunc
    /// </summary>
    public class CEnumResp : CResponse
    {
        #region Members

        /// <summary>
        /// Cached result of the first read of eParam01; keeps the enum's default value when the
        /// reply matched none of the accepted texts.
        /// </summary>
        teNBM m_eVal;

        #endregion

        #region Properties

        /// <summary>
        /// Get first device response parameter
        /// </summary>
        /// <returns>Returns the device response as enumeration</returns>
        public teNBM eParam01
        {
            get
            {
                // m_fParsed is set after the try block whether or not parsing succeeded, so later
                // reads skip parsing and return whatever m_eVal holds.
                if (!m_fParsed)
                {
                    try
                    {
                        string strOut = m_strResp.Trim();

                        // The exact runtime type is compared, so a class derived from
                        // CGetResultUnitCmd takes the Enum.Parse path instead. Unit replies need
                        // this table because texts such as "V/m" or "mW/cm^2" contain characters
                        // that cannot appear in enum member names.
                        if (Command.GetType() == typeof(CGetResultUnitCmd))
                        {
                            // Matching is exact and case-sensitive after trimming; a unit text not
                            // in this list raises no error and leaves m_eVal unchanged.
                            if (strOut == "V/m")
                            { m_eVal = teNBM.VpM; }
                            else if (strOut == "A/m")
                            { m_eVal = teNBM.ApM; }
                            else if (strOut == "mW/cm^2")
                            { m_eVal = teNBM.mWpCCm; }
                            else if (strOut == "W/m^2")
                            { m_eVal = teNBM.WpCm; }
                            else if (strOut == "uT")
                            { m_eVal = teNBM.uT; }
                        }
                        else
                        {
                            // Enum.Parse is case-sensitive here and also accepts a numeric string,
                            // so a reply like "3" maps to whichever teNBM member has that value;
                            // an unknown name throws and reaches the catch.
                            m_eVal = (teNBM)Enum.Parse(typeof(teNBM), strOut);
                        }
                    }
                    catch
                    {
                        ParseErrorHandler();
                    }

                    m_fParsed = true;
                }

                return m_eVal;
            }
        }
        #endregion
        #region CConstructor / Destructor


        public CEnumResp(ResponseHandlerDelegate ResponseHandler, CCommand Cmd)
            : base(ResponseHandler, Cmd)
        {
        }
        #endregion
    }


    /// <summary>
    /// Parses a comma-separated reply with at least three fields: a bootloader flag, a device type
    /// name and an updater version. Every property calls Parse first, so any of them can trigger
    /// the conversion.
    /// </summary>
    public class CBootloaderResp : CResponse
    {
        #region Members

        teNBM m_eBootloader;
        teNBM m_eDeviceType;
        Version m_FWUpVersion;

        #endregion

        #region Methoden


        private void Parse()
        {
            if (m_fParsed)
                return;

            try
            {
                string strResp = m_strResp;
                string[] strParams;

                strParams = strResp.Split(',');
                // Fields beyond the third are ignored; fewer than three throw into the catch
                // below.
                if (strParams.Length < 3)
                {
                    throw new Exception();
                }

                // Bootloader
                strParams[0] = strParams[0].Trim();
                // All three accepted texts collapse to teNBM.yes, so the difference between them
                // is not kept.
                if ((strParams[0] == "YES") || (strParams[0] == "BL1") || (strParams[0] == "BL2"))
                {
                    m_eBootloader = teNBM.yes;
                }
                else if (strParams[0] == "NO")
                {
                    m_eBootloader = teNBM.no;
                }
                else
                {
                    throw new Exception();
                }

                // Must be an exact teNBM member name after trimming; otherwise Enum.Parse throws
                // and the whole reply is rejected.
                m_eDeviceType = (teNBM)Enum.Parse(typeof(teNBM), strParams[1].Trim());
                // The first character of the trimmed version field is dropped and ".0" is appended
                // before building a Version; for example "V1.05" becomes "1.05.0", giving Version
                // 1.5.0. An empty field makes Remove throw, and a field that already has four
                // parts cannot form a valid Version.
                strResp = strParams[2].Trim().Remove(0, 1);
                strResp += ".0";
                m_FWUpVersion = new Version(strResp);
            }
            catch
            {
                // This path returns before m_fParsed is set, so every later property read runs
                // Parse again, writes the trace again and calls ParseErrorHandler again.
                Trace.WriteLine("0133");
                Trace.Flush();
                ParseErrorHandler();
                return;
            }

            // Only a reply whose three fields all converted marks the object parsed; a failure
            // partway through can still leave the earlier fields assigned.
            m_fParsed = true;
        }
        #endregion

        #region Properties

        /// <summary>
        /// Indicates if the object could be created successfully
        /// </summary>
        public bool SuccessfullyParsed
        {
            // Reads as false both before parsing and after any failed attempt, because failures
            // leave the flag clear.
            get
            {
                Parse();
                return m_fParsed;
            }
        }

        /// <summary>
        /// Indicates if a bootloader is in the device
        /// </summary>
        public teNBM Bootloader
        {
            get
            {
                Parse();
                return m_eBootloader;
            }
        }

        /// <summary>
        /// Indicates the device type
        /// </summary>
        public teNBM DeviceType
        {
            get
            {
                Parse();
                return m_eDeviceType;
            }

        }

        /// <summary>
        /// Indicates the updater version
        /// </summary>
        public Version FirmwareUpdaterVersion
        {
            get
            {
                Parse();
                return m_FWUpVersion;
            }
        }
        #endregion
        #region CConstructor / Destructor

        public CBootloaderResp(ResponseHandlerDelegate ResponseHandler, CCommand Cmd)
            : base(ResponseHandler, Cmd)
        {
        }
        #endregion

    }

    /// <summary>
    /// Handles the responses from the device, if that responses are fitting into the fuction-category teNBM_RespFunc
    /// </summary>
    public class CIntegerResp : CResponse
    {
        #region Members

        /// <summary>
        /// Meaningful only when SuccessfullyParsed is true; it stays 0 otherwise.
        /// </summary>
        int m_nVal;

        #endregion


        #region Methoden

        private void Parse()
        {
            if (!m_fParsed)
            {

                try
                {
                    // int.Parse uses the current culture and tolerates surrounding whitespace. An
                    // empty, non-numeric or out-of-range reply throws and leaves m_fParsed false,
                    // so the next read parses and reports the error again.
                    m_nVal = int.Parse(m_strResp);
                    m_fParsed = true;
                }
                catch
                {
                    ParseErrorHandler();
                }
            }
        }

        #endregion

        #region Properties

        /// <summary>
        /// Indicates if the object could be created successfully
        /// </summary>
        public bool SuccessfullyParsed
        {
            get
            {
                Parse();
                return m_fParsed;
            }
        }

        /// <summary>
        /// Get first device response parameter
        /// </summary>
        /// <returns>Returns the device response as integer</returns>
        public int nParam01
        {
            get
            {
                Parse();
                return m_nVal;
            }
        }
        #endregion
        #region CConstructor / Destructor


        public CIntegerResp(ResponseHandlerDelegate ResponseHandler, CCommand Cmd)
            : base(ResponseHandler, Cmd)
        {
        }
        #endregion
    }


    /// <summary>
    /// Handles the responses from the device, if that responses are fitting into the fuction-category teNBM_RespFunc
    /// </summary>
    public class CDoubleResp : CResponse
    {
        #region Members

        double m_dVal;

        #endregion

        #region Properties

        /// <summary>
        /// Get first device response parameter
        /// </summary>
        /// <returns>Returns the device response as double</returns>
        public double dParam01
        {
            get
            {
                if (!m_fParsed)
                {
                    try
                    {
                        // The invariant culture makes '.' the decimal point regardless of the PC's
                        // regional settings, so "12.5" always gives 12.5.
                        m_dVal = double.Parse(m_strResp, NumberFormatInfo.InvariantInfo);
                    }
                    catch
                    {
                        ParseErrorHandler();
                    }

                    // The flag is set even after a failed parse, so ParseErrorHandler runs once
                    // and later reads return 0.
                    m_fParsed = true;
                }

                return m_dVal;
            }
        }
        #endregion
        #region CConstructor / Destructor


        public CDoubleResp(ResponseHandlerDelegate ResponseHandler, CCommand Cmd)
            : base(ResponseHandler, Cmd)
        {
        }
        #endregion
    }


    /// <summary>
    /// Handles the responses from the device, if that responses are fitting into the fuction-category teNBM_RespFunc
    /// </summary>
    public class CSingleResp : CResponse
    {
        #region Members

        float m_rVal;

        #endregion


        #region Properties

        /// <summary>
        /// Get first device response parameter
        /// </summary>
        /// <returns>Returns the device response as single</returns>
        public float rParam01
        {
            get
            {
                if (!m_fParsed)
                {
                    try
                    {
                        // Follows the same invariant-culture rule as the double reply, but at
                        // float precision; a failure is reported once and the value stays 0.
                        m_rVal = float.Parse(m_strResp, NumberFormatInfo.InvariantInfo);
                    }
                    catch
                    {
                        ParseErrorHandler();
                    }

                    m_fParsed = true;
                }

                return m_rVal;
            }
        }
        #endregion
        #region CConstructor / Destructor


        public CSingleResp(ResponseHandlerDelegate ResponseHandler, CCommand Cmd)
            : base(ResponseHandler, Cmd)
        {
        }
        #endregion
    }

    /// <summary>
    /// Handles the responses from the device, if that responses are fitting into the fuction-category teNBM_RespFunc
    /// </summary>
    public class CDateResp : CResponse
    {
        #region Members

        DateTime m_Date;

        #endregion


        #region Properties

        /// <summary>
        /// Get first device response parameter
        /// </summary>
        /// <returns>Returns the device response as datetime</returns>
        public DateTime DateParam01
        {
            get
            {
                if (!m_fParsed)
                {
                    try
                    {
                        string strResp = m_strResp.Trim();
                        // The reply must be exactly a two-digit day, month and year separated by
                        // dots; the two-digit year is expanded by the invariant culture's
                        // Gregorian calendar.
                        m_Date = DateTime.ParseExact(strResp, "dd.MM.yy", DateTimeFormatInfo.InvariantInfo);
                    }
                    catch
                    {
                        //In this case we don't call ParseErrorHandler, because this would change the devicestatus, while the device might be still allright
                        Trace.WriteLine("0087");
                        Trace.Flush();
                        // This fallback replaces any unreadable date, so callers cannot tell it
                        // apart from a real reply that carries the same value.
                        m_Date = new DateTime(2000, 1, 1, 1, 0, 0);
                    }

                    // Set on both paths, so a bad date is traced only once per response object.
                    m_fParsed = true;
                }

                return m_Date;
            }
        }
        #endregion
        #region CConstructor / Destructor


        public CDateResp(ResponseHandlerDelegate ResponseHandler, CCommand Cmd)
            : base(ResponseHandler, Cmd)
        {
        }
        #endregion

    }

    /// <summary>
    /// Handles the responses from the device, if that responses are fitting into the fuction-category teNBM_RespFunc
    /// </summary>
    public class CTimeResp : CResponse
    {
        #region Members

        DateTime m_Time;

        #endregion


        #region Properties

        /// <summary>
        /// Get first device response parameter
        /// </summary>
        /// <returns>Returns the device response as datetime</returns>
        public DateTime TimeParam01
        {
            get
            {
                if (!m_fParsed)
                {
                    try
                    {
                        string strResp = m_strResp.Trim();
                        // "HH" requires a two-digit 24-hour hour, e.g. "14:05:09". The format has
                        // no date part, so ParseExact fills in the current date, and only the time
                        // of day in the result comes from the device.
                        m_Time = DateTime.ParseExact(strResp, "HH:mm:ss", DateTimeFormatInfo.InvariantInfo);
                    }
                    catch
                    {
                        //In this case we don't call ParseErrorHandler, because this would change the devicestatus, while the device might be still allright
                        Trace.WriteLine("0086");
                        Trace.Flush();
                        // Uses the same fallback as the date reply; m_fParsed is still set below,
                        // so the trace is written only once.
                        m_Time = new DateTime(2000, 1, 1, 1, 0, 0);
                    }

                    m_fParsed = true;
                }

                return m_Time;
            }
        }
        #endregion
        #region CConstructor / Destructor


        public CTimeResp(ResponseHandlerDelegate ResponseHandler, CCommand Cmd)
            : base(ResponseHandler, Cmd)
        {
        }
        #endregion

    }


    /// <summary>
    /// Handles the responses from the device, if that responses are fitting into the fuction-category teNBM_RespFunc
    /// </summary>
    public class CEnumIntResp : CResponse
    {
        #region Members

        int m_nParam01;

        #endregion


        #region Properties

        /// <summary>
        /// Get first device response parameter
        /// </summary>
        /// <returns>Returns the device response as Integer</returns>
        public int Param01
        {
            get
            {
                if (!m_fParsed)
                {
                    try
                    {
                        // "OFF" is checked first, so a reply containing both words yields -1;
                        // Contains is case-sensitive and matches anywhere in the text.
                        if (m_strResp.Contains("OFF"))
                            m_nParam01 = -1;
                        else if (m_strResp.Contains("PERMANENT"))
                            m_nParam01 = int.MaxValue;
                        else
                            m_nParam01 = int.Parse(m_strResp);

                        m_fParsed = true;
                    }
                    catch
                    {
                        // Failure reuses the -1 of "OFF" and leaves m_fParsed false, so the next
                        // read parses and reports the error again.
                        m_nParam01 = -1;
                        ParseErrorHandler();
                    }
                }

                return m_nParam01;
            }
        }
        #endregion
        #region CConstructor / Destructor


        public CEnumIntResp(ResponseHandlerDelegate ResponseHandler, CCommand Cmd)
            : base(ResponseHandler, Cmd)
        {
        }
        #endregion
    }


    /// <summary>
    /// Builds a limit standard from a comma-separated reply. The reply holds a name, then for the E
    /// field a start frequency, a segment count and three values per segment, then the same layout
    /// for the H field.
    /// </summary>
    public class CStandardResp : CResponse
    {
        #region Members

        /// <summary>
        /// Stays null until a parse succeeds; no failure path assigns it.
        /// </summary>
        Jalvanor.Standard.NBM.CStandard m_Stnd;

        #endregion

        #region Methoden


        /// <summary>
        /// Parse the response for the limit data
        /// </summary>
        private void Parse()
        {
            if (m_fParsed)
                return;

            Jalvanor.Standard.NBM.CStandard Stnd = null;
            string[] ResponseParts;

            try
            {
                int i = 0;

                // The reply passes through CResponseHelper.ModifyStringsInResponse before the
                // split, and the name field goes back through GetUnmodifyedString, so the two
                // helpers are used as a pair.
                ResponseParts = CResponseHelper.ModifyStringsInResponse(m_strResp).Split(',');

                // Replies with fewer than 11 fields are rejected before anything is converted;
                // m_fParsed stays clear, so the check and the handler repeat on every read.
                if (ResponseParts.Length < 11)
                {
                    ParseErrorHandler();
                    return;
                }

                Stnd = new Jalvanor.Standard.NBM.CStandard();

                // Name der Norm auslesen
                Stnd.StandardName = CResponseHelper.GetUnmodifyedString(ResponseParts[i++]);

                // E-Feldbereich

                // Startfrequenz
                Stnd.EStartFrequency = double.Parse(ResponseParts[i++], NumberFormatInfo.InvariantInfo);

                // Anzahl Segmente
                int nUbound;
                // Segment count for the E field; zero or a negative count skips the loop, and the
                // next field is then read as the H start frequency.
                int nDummy = int.Parse(ResponseParts[i++]);

                // Übergebene Segmente auslesen und eintragen
                nUbound = i;
                // Each pass consumes three fields, two through the i++ inside the body and one
                // through the loop's own increment. With a count of 2 starting at index 3, passes
                // begin at 3 and 6, and i ends at 9, the index of the H start frequency.
                for (i = nUbound; i < nUbound + (3 * nDummy); i++)
                {
                    Jalvanor.Standard.NBM.CStandardSegment StdSeg = new Jalvanor.Standard.NBM.CStandardSegment();

                    // Frequency is read as double, while value and steepness are read as float,
                    // all with the invariant culture.
                    StdSeg.Frequency = double.Parse(ResponseParts[i++], NumberFormatInfo.InvariantInfo);
                    StdSeg.Value = float.Parse(ResponseParts[i++], NumberFormatInfo.InvariantInfo);
                    StdSeg.Steepness = float.Parse(ResponseParts[i], NumberFormatInfo.InvariantInfo);

                    Stnd.AddEFieldSegment(StdSeg);
                }


                // H-Feldbereich

                // Startfrequenz
                Stnd.HStartFrequency = double.Parse(ResponseParts[i++], NumberFormatInfo.InvariantInfo);

                // Anzahl Segmente
                nDummy = int.Parse(ResponseParts[i++]);

                // Übergebene Segmente auslesen und eintragen
                nUbound = i;
                // Uses the same three-field stepping as the E loop. A count that runs past the end
                // of the array throws IndexOutOfRangeException, which the catch turns into a parse
                // error; fields after the last H segment are ignored.
                for (i = nUbound; i < nUbound + (3 * nDummy); i++)
                {
                    Jalvanor.Standard.NBM.CStandardSegment StdSeg = new Jalvanor.Standard.NBM.CStandardSegment();

                    StdSeg.Frequency = double.Parse(ResponseParts[i++], NumberFormatInfo.InvariantInfo);
                    StdSeg.Value = float.Parse(ResponseParts[i++], NumberFormatInfo.InvariantInfo);
                    StdSeg.Steepness = float.Parse(ResponseParts[i], NumberFormatInfo.InvariantInfo);

                    Stnd.AddHFieldSegment(StdSeg);
                }
            }
            catch
            {
                ParseErrorHandler();
                return;
            }

            // The standard is published only after both field ranges converted, so Standard never
            // exposes a half-filled object.
            m_Stnd = Stnd;
            m_fParsed = true;
        }
        #endregion

        #region Properties

        /// <summary>
        /// Indicates if the object could be created successfully
        /// </summary>
        public bool SuccessfullyParsed
        {
            get
            {
                Parse();
                return m_fParsed;
            }
        }


        /// <summary>
        /// property for accessing the response
        /// </summary>
        public Jalvanor.Standard.NBM.CStandard Standard
        {
            get
            {
                Parse();
                return m_Stnd;
            }
        }

        #endregion
        #region CConstructor / Destructor


        public CStandardResp(ResponseHandlerDelegate ResponseHandler, CCommand Cmd)
            : base(ResponseHandler, Cmd)
        {
        }
        #endregion
    }


    /// <summary>
    /// Handles the responses from the device, if that responses are fitting into the fuction-category teNBM_RespFunc
    /// </summary>
    public class CScreenshotResp : CResponse
    {
        #region Members

        /// <summary>
        /// Holds the decoded bytes; stays null until a reply of an accepted length decodes
        /// completely.
        /// </summary>
        System.IO.MemoryStream m_BitmapStream;

        #endregion

        #region Methoden

        private void Parse()
        {

            if (m_fParsed)
            {
                return;
            }

            ArrayList lstVal = new ArrayList(11000);
            string strHexValue;
            string strHex;

            strHex = m_strResp;

            // Die Zeilenumbrüche entfernen
            strHex = strHex.Replace('\r', ' ');

            // Die Leerzeichen zwischen den Hex-Werten entfernen
            strHex = strHex.Replace(" ", string.Empty);

            int i;
            // Only carriage returns and spaces were stripped, so any other character, such as a
            // line feed, remains and either changes the length or fails the hex conversion.
            int nLoops = strHex.Length;

            // Only two exact lengths of hex text are accepted; they decode to 10302 or 1086 bytes,
            // both within the 11000 capacity used below.
            if ((nLoops != 20604) && (nLoops != 2172))
            {
                ParseErrorHandler();
                return;
            }


            // Hex-String in Byte-Array umwandeln
            for (i = 0; i < nLoops; i += 2)
            {
                try
                {
                    strHexValue = strHex.Substring(i, 2);
                    // Each pair of characters becomes one byte, e.g. "3F" gives 63. A non-hex pair
                    // aborts the whole decode and leaves m_BitmapStream null and m_fParsed clear,
                    // so the next read decodes again.
                    lstVal.Add(byte.Parse(strHexValue, NumberStyles.HexNumber));
                }
                catch
                {
                    ParseErrorHandler();
                    return;
                }
            }

            m_BitmapStream = new System.IO.MemoryStream(11000);
            // The boxed bytes in the ArrayList are unboxed into a byte array here. After Write the
            // stream position is at the end, so a reader must rewind it, for example by setting
            // Position to 0, before loading the bitmap.
            m_BitmapStream.Write((byte[])lstVal.ToArray(typeof(byte)), 0, lstVal.Count);
            m_fParsed = true;
        }
        #endregion

        #region Properties

        /// <summary>
        /// Returns null when the reply could not be decoded, and each read of a failed response
        /// repeats the decode and the handler call. After success every read returns the same
        /// stream instance, so a position change made by one caller is seen by the next.
        /// </summary>
        public System.IO.MemoryStream BitmapStream
        {
            get
            {
                Parse();
                return m_BitmapStream;
            }
        }
        #endregion
        #region CConstructor / Destructor


        public CScreenshotResp(ResponseHandlerDelegate ResponseHandler, CCommand Cmd)
            : base(ResponseHandler, Cmd)
        {
        }
        #endregion

    }


    /// <summary>
    /// Holds the device response to the query if the correspoding option is activated
    /// </summary>
    public class CDeviceOptionResp : CResponse
    {
        #region Enums

        /// <summary>
        /// Defines the possible option states
        /// </summary>
        public enum teState
        {
            /// <summary>
            /// The option is unlocked
            /// </summary>
            UNLOCKED,
            /// <summary>
            /// The option is locked
            /// </summary>
            LOCKED,
            /// <summary>
            /// The device response was not recognized
            /// </summary>
            UNKNOWN,
            OPTION_ON = UNLOCKED,
            NOT_DEFINED = UNKNOWN
        }

        #endregion

        #region Members

        /// <summary>
        /// Defaults to UNLOCKED, the first enum member, when no state was parsed.
        /// </summary>
        CDeviceOptionResp.teState m_eState;
        string m_strName;

        #endregion

        #region Methoden


        /// <summary>
        /// Parse the response for the option data
        /// </summary>
        private void Parse()
        {
            if (m_fParsed)
                return;


            try
            {
                // Befehl aufsplitten
                string[] ResponseParts;

                // Uses the same helper pair as the standard reply: ModifyStringsInResponse before
                // splitting and GetUnmodifyedString for the name field.
                ResponseParts = CResponseHelper.ModifyStringsInResponse(m_strResp).Split(',');

                // A reply with fewer than two fields returns before m_fParsed is set, so it is
                // retried on each read; extra fields are ignored.
                if (ResponseParts.Length < 2)
                {
                    ParseErrorHandler();
                    return;
                }

                // The state text must match a teState name exactly and case-sensitively, so
                // "LOCKED" works but "Locked" throws; Enum.Parse also accepts a numeric string
                // here.
                m_eState = (teState)Enum.Parse(typeof(teState), ResponseParts[0].Trim());
                m_strName = CResponseHelper.GetUnmodifyedString(ResponseParts[1]);
            }
            catch
            {
                // Unlike the short-reply path, the catch falls through and m_fParsed is still set.
                // SuccessfullyParsed then reports true after a conversion error, and State and
                // Name keep whatever was assigned before the error.
                ParseErrorHandler();
            }

            m_fParsed = true;
        }
        #endregion

        #region Properties

        /// <summary>
        /// Indicates if the object could be created successfully
        /// </summary>
        public bool SuccessfullyParsed
        {
            get
            {
                Parse();
                return m_fParsed;
            }
        }

        /// <summary>
        /// Get the device response
        /// </summary>
        public teState State
        {
            get
            {
                Parse();
                return m_eState;
            }
        }

        /// <summary>
        /// Get the name of the options
        /// </summary>
        public string Name
        {
            get
            {
                Parse();
                return m_strName;
            }

        }

        #endregion
        #region CConstructor / Destructor


        public CDeviceOptionResp(ResponseHandlerDelegate ResponseHandler, CCommand Cmd)
            : base(ResponseHandler, Cmd)
        {
        }
        #endregion

    }
}
