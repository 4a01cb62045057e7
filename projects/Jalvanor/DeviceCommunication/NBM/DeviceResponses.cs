/*
 * Turns the text of device replies into typed values, with one response class per reply layout,
 * each built on CResponse and its m_strResp text, m_fParsed flag and ParseErrorHandler. Parsing is
 * lazy: every data getter first calls the class's Parse routine, and that routine returns at once
 * when m_fParsed is set, so a successful parse runs only once. Multi-field replies pass through
 * CResponseHelper.ModifyStringsInResponse, are split on commas and are read by a running index in
 * a fixed order; each text field is restored with GetUnmodifyedString. In the classes with a Parse
 * method, any exception or failed field check goes to ParseErrorHandler and leaves m_fParsed
 * false, so the next getter parses again, and fields assigned before the failure keep their
 * values.
 */
using System;
using System.Globalization;
using Jalvanor.Constants;
using Jalvanor.Constants.NBM;

namespace Jalvanor.DeviceCommunication.NBM
{
  /// <summary>
  /// Reads the whole reply as a single integer.
  /// </summary>
  public class CErrorCodeResp : CResponse
  {
    /// <summary>
    /// Returned by ErrorCode for as long as no parse has succeeded.
    /// </summary>
    private int m_nErrorCode = 499;


    public CErrorCodeResp(ResponseHandlerDelegate ResponseHandler, CCommand Cmd)
      : base(ResponseHandler, Cmd) { }


    /// <summary>
    /// int.Parse accepts surrounding whitespace and a sign under the current culture. A null, empty
    /// or non-numeric reply throws, is reported to ParseErrorHandler and leaves m_fParsed false, so
    /// the next property read repeats the attempt.
    /// </summary>
    private void Parse()
    {
      if (m_fParsed) return;
      try
      {
        m_nErrorCode = int.Parse(m_strResp);
      }
      catch
      {
        ParseErrorHandler();
        return;
      }

      m_fParsed = true;
    } // Parse()


    public int ErrorCode
    {
      get
      {
        Parse();
        return m_nErrorCode;
      }
    }


    /// <summary>
    /// Triggers parsing too, so reading it first tells whether ErrorCode holds a value from the
    /// reply or the initial fallback.
    /// </summary>
    public bool SuccessfullyParsed
    {
      get
      {
        Parse();
        return m_fParsed;
      }
    }


  } // class CErrorCodeResp



  /// <summary>
  /// Exposes the reply as trimmed text and, when asked, as a teNBM value.
  /// </summary>
  public class CStringResp : CResponse
  {
    private string m_strTrimmedResp = string.Empty;


    public CStringResp(ResponseHandlerDelegate ResponseHandler, CCommand Cmd)
      : base(ResponseHandler, Cmd) { }


    public string StringParam01
    {
      get
      {
        if (!m_fParsed)
        {
          try
          {
            m_strTrimmedResp = m_strResp.Trim();
          }
          catch
          {
            ParseErrorHandler();
          }

          // Unlike the Parse methods elsewhere, this sets the flag even after trimming threw on a
          // null reply. That failure is then reported once, and the property keeps returning
          // string.Empty.
          m_fParsed = true;
        }
        return m_strTrimmedResp;
      } // get
    } // string StringParam01


    /// <summary>
    /// Not cached: each read runs Enum.Parse again on the trimmed text. The match is case sensitive
    /// and also accepts a numeric string. An unknown name is reported through ParseErrorHandler on
    /// every read and yields teNBM.NoData.
    /// </summary>
    public teNBM eParam01
    {
      get
      {
        try
        {
          return (teNBM)Enum.Parse(typeof(teNBM), StringParam01);
        }
        catch
        {
          ParseErrorHandler();
          return teNBM.NoData;
        }
      } // get
    } // teNBM eParam01
  } // class CStringResp



  /// <summary>
  /// Reads a reply of an integer index followed by a name.
  /// </summary>
  public class CStandardSelectedResp : CResponse
  {
    private int m_nIndex;
    private string m_strStndName = string.Empty;


    public CStandardSelectedResp(ResponseHandlerDelegate ResponseHandler, CCommand Cmd)
      : base(ResponseHandler, Cmd) { }


    private void Parse()
    {
      if (m_fParsed) return;
      try
      {
        string   strArgs = CResponseHelper.ModifyStringsInResponse(m_strResp);
        string[] astrSingle = strArgs.Split(new char[] { ',' });
        // Fields after the second are ignored, and fewer than two are reported without throwing.
        if (astrSingle.Length < 2)
        {
          ParseErrorHandler();
          return;
        }

        int n = 0;
        // For the fields 3 and a name, Index becomes 3 and StandardName the restored name.
        m_nIndex     = int.Parse(astrSingle[n++]);
        m_strStndName = CResponseHelper.GetUnmodifyedString(astrSingle[n++]);
      }
      catch
      {
        ParseErrorHandler();
        return;
      }

      m_fParsed = true;
    } // Parse()


    public int Index
    {
      get
      {
        Parse();
        return m_nIndex;
      }
    }

    public string StandardName
    {
      get
      {
        Parse();
        return m_strStndName;
      }
    }
  } // class CStandardSelectedResp



  /// <summary>
  /// Holds a probe's identity, calibration dates, field type, two frequency ranges, shape and
  /// standard name.
  /// </summary>
  public class CProbeInfoResp : CResponse
  {
    private DateTime m_CalDate;
    private DateTime m_CalDueDate;
    private teNBM    m_eFieldType;
    private float    m_rLowerFreqLimitA;
    private float    m_rUpperFreqLimitA;
    private float    m_rLowerFreqLimitB;
    private float    m_rUpperFreqLimitB;
    private teNBM    m_eShaped;

    // strings only getting trimmed:
    private string m_strProductName = string.Empty;
    private string m_strSerialNumber = string.Empty;
    private string m_strProductionID = string.Empty;
    private string m_strStdName = string.Empty;


    public CProbeInfoResp(ResponseHandlerDelegate ResponseHandler, CCommand Cmd)
      : base(ResponseHandler, Cmd) { }


    private void Parse()
    {
      if (m_fParsed) return;
      try
      {
        string   strArgs = CResponseHelper.ModifyStringsInResponse(m_strResp);
        string[] astrSingle = strArgs.Split(new char[] { ',' });
        if (astrSingle.Length < 11)
        {
          ParseErrorHandler();
          return;
        }

        // Fields are read by position in this order: product name, production ID, serial number,
        // calibration date, due date, field type, lower and upper limit of range A, lower and
        // upper limit of range B, shape and standard name.
        int n = 0;
        m_strProductName   = CResponseHelper.GetUnmodifyedString(astrSingle[n++]);
        m_strProductionID  = CResponseHelper.GetUnmodifyedString(astrSingle[n++]);
        m_strSerialNumber  = CResponseHelper.GetUnmodifyedString(astrSingle[n++]);
        // ParseExact rejects surrounding whitespace unless a style flag allows it, hence the Trim.
        // The pattern needs a two-digit day, month and year separated by dots, and the invariant
        // calendar decides which century a two-digit year falls in.
        m_CalDate          = DateTime.ParseExact(astrSingle[n++].Trim(), "dd.MM.yy", DateTimeFormatInfo.InvariantInfo);
        m_CalDueDate       = DateTime.ParseExact(astrSingle[n++].Trim(), "dd.MM.yy", DateTimeFormatInfo.InvariantInfo);
        m_eFieldType       = (teNBM)Enum.Parse(typeof(teNBM), astrSingle[n++].Trim());
        // Invariant format makes the dot the decimal separator, which suits a comma-separated
        // reply: "0.5" becomes 0.5f whatever the machine culture.
        m_rLowerFreqLimitA = float.Parse(astrSingle[n++], NumberFormatInfo.InvariantInfo);
        m_rUpperFreqLimitA = float.Parse(astrSingle[n++], NumberFormatInfo.InvariantInfo);
        m_rLowerFreqLimitB = float.Parse(astrSingle[n++], NumberFormatInfo.InvariantInfo);
        m_rUpperFreqLimitB = float.Parse(astrSingle[n++], NumberFormatInfo.InvariantInfo);
        m_eShaped          = (teNBM)Enum.Parse(typeof(teNBM), astrSingle[n++].Trim());
        // Only Shaped or Isotropic pass. Any other teNBM name is reported as a parse error, and
        // StandardName stays empty even though the earlier fields are already set.
        if (m_eShaped != teNBM.Shaped && m_eShaped != teNBM.Isotropic)
        {
          ParseErrorHandler();
          return;
        }
        m_strStdName = CResponseHelper.GetUnmodifyedString(astrSingle[n++]);
      }
      catch
      {
        ParseErrorHandler();
        return;
      }

      m_fParsed = true;
    } // Parse()



    public bool SuccessfullyParsed
    {
      get
      {
        Parse();
        return m_fParsed;
      }
    } // SuccessfullyParsed


    public string ProductName
    {
      get
      {
        Parse();
        return m_strProductName;
      }
    } // ProductName


    public string SerialNumber
    {
      get
      {
        Parse();
        return m_strSerialNumber;
      }
    } // SerialNumber


    public string ProductionID
    {
      get
      {
        Parse();
        return m_strProductionID;
      }
    } // ProductionID


    public DateTime CalibrationDate
    {
      get
      {
        Parse();
        return m_CalDate;
      }
    } // CalibrationDate


    public DateTime CalibrationDueDate
    {
      get
      {
        Parse();
        return m_CalDueDate;
      }
    } // CalibrationDueDate


    public teNBM FieldType
    {
      get
      {
        Parse();
        return m_eFieldType;
      }
    } // FieldType


    public float LowerFrequencyLimitA
    {
      get
      {
        Parse();
        return m_rLowerFreqLimitA;
      }
    } // LowerFrequencyLimitA


    public float UpperFrequencyLimitA
    {
      get
      {
        Parse();
        return m_rUpperFreqLimitA;
      }
    } // UpperFrequencyLimitA


    public float LowerFrequencyLimitB
    {
      get
      {
        Parse();
        return m_rLowerFreqLimitB;
      }
    } // LowerFrequencyLimitB


    public float UpperFrequencyLimitB
    {
      get
      {
        Parse();
        return m_rUpperFreqLimitB;
      }
    } // UpperFrequencyLimitB


    public teNBM Shaped
    {
      get
      {
        Parse();
        return m_eShaped;
      }
    } // Shaped


    public string StandardName
    {
      get
      {
        Parse();
        return m_strStdName;
      }
    } // StandardName

  } // class CProbeInfoResp



  /// <summary>
  /// Holds the measuring device's identity, field type, firmware version, calibration dates and a
  /// variable-length option list.
  /// </summary>
  public class CDeviceInfoResp : CResponse
  {
    private Version  m_FirmwareVersionDevice;
    private DateTime m_CalDate;
    private DateTime m_CalDueDate;
    private int      m_nNoOfOptions;
    /// <summary>
    /// Null until a parse gets as far as reading the options.
    /// </summary>
    private string[] m_astrOptions;

    // strings only getting trimmed:
    private string m_strProductName = string.Empty;
    private string m_strSerialNumber = string.Empty;
    private string m_strProductionID = string.Empty; // ProductionID
    private string m_strDeviceID = string.Empty;
    /// <summary>
    /// Returned by DeviceType until a parse reaches the type field.
    /// </summary>
    private teNBM  m_eDeviceType = teNBM.E_Field;

    public CDeviceInfoResp(ResponseHandlerDelegate ResponseHandler, CCommand Cmd)
      : base(ResponseHandler, Cmd) { }


    private void Parse()
    {
      if (m_fParsed) return;
      try
      {
        string   strArgs = CResponseHelper.ModifyStringsInResponse(m_strResp);
        string[] astrSingle = strArgs.Split(new char[] { ',' });
        if (astrSingle.Length < 7)
        {
          ParseErrorHandler();
          return;
        }

        int n = 0;
        m_strProductName  = CResponseHelper.GetUnmodifyedString(astrSingle[n++]);
        m_strProductionID = CResponseHelper.GetUnmodifyedString(astrSingle[n++]);
        m_strSerialNumber = CResponseHelper.GetUnmodifyedString(astrSingle[n++]);
        m_strDeviceID     = CResponseHelper.GetUnmodifyedString(astrSingle[n++]);
        // This field only selects the field type. Any text containing BIG, matched case
        // sensitively, gives B_Field, and anything else gives E_Field.
        if (astrSingle[n++].Contains("BIG"))
          m_eDeviceType = teNBM.B_Field;
        else
          m_eDeviceType = teNBM.E_Field;

        // The first character is dropped and ".0" appended, so a value like V1.2 becomes Version
        // 1.2.0 and V1 becomes 1.0. An empty field makes Remove throw, and non-numeric remaining
        // text makes the Version constructor throw; both end in the catch.
        m_FirmwareVersionDevice = new Version(astrSingle[n++].Trim().Remove(0, 1) + ".0");
        m_CalDate               = DateTime.ParseExact(astrSingle[n++].Trim(), "dd.MM.yy", DateTimeFormatInfo.InvariantInfo);
        m_CalDueDate            = DateTime.ParseExact(astrSingle[n++].Trim(), "dd.MM.yy", DateTimeFormatInfo.InvariantInfo);
        // Indices 0 to 7 are fixed fields, index 8 holds the option count, and the options follow
        // from index 9.
        m_nNoOfOptions          = int.Parse(astrSingle[n++]);
        if (astrSingle.Length < 7 + m_nNoOfOptions) // Plausibility check
        {
          ParseErrorHandler();
          return;
        }
        // Read options
        m_astrOptions = new string[m_nNoOfOptions];
        // n already points past the count, so a count of 2 takes the options from indices 9 and
        // 10. A negative count makes the array allocation throw, which ends in the catch.
        for (int i = 0; i < m_nNoOfOptions; i++)
          m_astrOptions[i] = CResponseHelper.GetUnmodifyedString(astrSingle[n + i]);
      }
      catch
      {
        ParseErrorHandler();
        return;
      }

      m_fParsed = true;
    } // Parse()


    public bool SuccessfullyParsed
    {
      get
      {
        Parse();
        return m_fParsed;
      }
    }


    public string ProductName
    {
      get
      {
        Parse();
        return m_strProductName;
      }
    }


    public string SerialNumber
    {
      get
      {
        Parse();
        return m_strSerialNumber;
      }
    }


    public string ProductionID
    {
      get
      {
        Parse();
        return m_strProductionID;
      }
    }


    public string DeviceID
    {
      get
      {
        Parse();
        return m_strDeviceID;
      }
    }


    public teNBM DeviceType
    {
      get
      {
        Parse();
        return m_eDeviceType;
      }
    }


    public Version FirmwareVersionDevice
    {
      get
      {
        Parse();
        return m_FirmwareVersionDevice;
      }
    }


    public DateTime CalibrationDate
    {
      get
      {
        Parse();
        return m_CalDate;
      }
    }


    public DateTime CalibrationDueDate
    {
      get
      {
        Parse();
        return m_CalDueDate;
      }
    }


    public int NoOfOptions
    {
      get
      {
        Parse();
        return m_nNoOfOptions;
      }
    }


    public string[] Options
    {
      get
      {
        Parse();
        return m_astrOptions;
      }
    }


  } // class CDeviceInfoResp



  /// <summary>
  /// Holds a full probe data record: thirteen header fields followed by two probe parts with the
  /// same layout.
  /// </summary>
  public class CProbeDataResp : CResponse
  {
    /// <summary>
    /// One probe part. CalibrationFreqs and CorrectionFactors are allocated together with one
    /// length and pair up by index.
    /// </summary>
    public class CProbePart
    {
      public teNBM    FieldType;
      public float    Fmin;
      public float    Fmax;
      public float    Emax;
      public float    Emin;
      public float    P1;
      public float    P2;
      public float    P3;
      public float    P4;
      public float    P5;
      public float    k0;
      public float    kAvg;
      public double[] CalibrationFreqs;
      public float[]  CorrectionFactors;
    }

    private int m_nValidProbe;
    private int m_nVersionDataFormat;

    private string m_strProbeName;
    private string m_strProdID;
    private string m_strOrderingNo;  // eindeutige Produkterkennung
    private string m_strSerialNo;    // Seriennummer
    private DateTime m_CalDate;      // Kalibrierdatum
    private int      m_nCalInterval; // Zeitintervall bis Neukalibrierung
    private float m_rRefEFieldStrength; // Referenzfeldstaerke, fuer die kalibriert wurde.
    private teNBM m_eConnectionType;
    private teNBM m_eShapedProbe;
    private int m_nStndID;
    private string m_strStndName; // Bei nicht normgerechter also unformtierten Sonden (Shaped = false) hat diese keine Bedeutung.

    /// <summary>
    /// Both parts are allocated up front and filled in place, so ProbePartA and ProbePartB are not
    /// null. After a failed parse they may be only partly filled.
    /// </summary>
    private CProbePart m_ProbePartA = new CProbePart();
    private CProbePart m_ProbePartB = new CProbePart();

    public CProbeDataResp(ResponseHandlerDelegate ResponseHandler, CCommand Cmd)
      : base(ResponseHandler, Cmd) { }


    /// <summary>
    /// Reads twelve scalar fields, then a frequency count n, then n pairs, so one part uses 13 + 2n
    /// fields. j is passed by reference, so the caller's index ends just past this part. Example: n
    /// = 3 with j starting at 13 reads indices 13 to 31 and leaves j at 32.
    /// </summary>
    private void ParseProbePart(ref CProbePart ProbePart, string[] astrSeparated, ref int j)
    {
      ProbePart.FieldType = (teNBM)Enum.Parse(typeof(teNBM), astrSeparated[j++]);
      ProbePart.Fmin = float.Parse(astrSeparated[j++], NumberFormatInfo.InvariantInfo);
      ProbePart.Fmax = float.Parse(astrSeparated[j++], NumberFormatInfo.InvariantInfo);
      ProbePart.Emax = float.Parse(astrSeparated[j++], NumberFormatInfo.InvariantInfo);
      ProbePart.Emin = float.Parse(astrSeparated[j++], NumberFormatInfo.InvariantInfo);
      ProbePart.P1   = float.Parse(astrSeparated[j++], NumberFormatInfo.InvariantInfo);
      ProbePart.P2   = float.Parse(astrSeparated[j++], NumberFormatInfo.InvariantInfo);
      ProbePart.P3   = float.Parse(astrSeparated[j++], NumberFormatInfo.InvariantInfo);
      ProbePart.P4   = float.Parse(astrSeparated[j++], NumberFormatInfo.InvariantInfo);
      ProbePart.P5   = float.Parse(astrSeparated[j++], NumberFormatInfo.InvariantInfo);
      ProbePart.k0   = float.Parse(astrSeparated[j++], NumberFormatInfo.InvariantInfo);
      ProbePart.kAvg = float.Parse(astrSeparated[j++], NumberFormatInfo.InvariantInfo);
      // A negative count makes the array allocation below throw, which the catch in Parse reports.
      int n = int.Parse(astrSeparated[j++]); // Number of calibration frequencies
      ProbePart.CalibrationFreqs  = new double[n];
      ProbePart.CorrectionFactors = new float[n];
      // In the reply, each calibration point gives its frequency first and its correction factor
      // second.
      for (int i = 0; i < n; i++)
      {
        ProbePart.CalibrationFreqs[i]  = double.Parse(astrSeparated[j++], NumberFormatInfo.InvariantInfo);
        ProbePart.CorrectionFactors[i] = float.Parse(astrSeparated[j++], NumberFormatInfo.InvariantInfo);
      } // for
    } // ParseProbePart


    private void Parse()
    {
      if (m_fParsed) return;
      try
      {
        string strArgs = CResponseHelper.ModifyStringsInResponse(m_strResp);
        string[] astrSingle = strArgs.Split(new char[] { ',' });
        // The header takes 13 fields and each part 13 + 2n. A record whose parts have 3 and 2
        // calibration points therefore needs 13 + 19 + 17 = 49 fields. An index running past the
        // array during reading ends in the catch like any other failure.
        if (astrSingle.Length < 48) // Minimum = ValProbe,ProbFmw,4xName,3xDate,3xNum,2xNum+,3xNum/Freq+,2xNum+,NumFreq+,
        {
          ParseErrorHandler();
          return;
        }

        int n = 0;
        m_nValidProbe = int.Parse(astrSingle[n++]);
        m_nVersionDataFormat = int.Parse(astrSingle[n++]);
        m_strProbeName       = CResponseHelper.GetUnmodifyedString(astrSingle[n++]);
        m_strProdID          = CResponseHelper.GetUnmodifyedString(astrSingle[n++]);
        m_strOrderingNo      = CResponseHelper.GetUnmodifyedString(astrSingle[n++]);
        m_strSerialNo        = CResponseHelper.GetUnmodifyedString(astrSingle[n++]);
        // Trimmed because ParseExact rejects surrounding whitespace, and the dd.MM.yy pattern is
        // read with the invariant calendar.
        m_CalDate            = DateTime.ParseExact(astrSingle[n++].Trim(), "dd.MM.yy", DateTimeFormatInfo.InvariantInfo);
        m_nCalInterval       = int.Parse(astrSingle[n++]);
        m_rRefEFieldStrength = float.Parse(astrSingle[n++], NumberFormatInfo.InvariantInfo);
        m_eConnectionType    = (teNBM)Enum.Parse(typeof(teNBM), astrSingle[n++]);
        m_eShapedProbe       = (teNBM)Enum.Parse(typeof(teNBM), astrSingle[n++]);
        m_nStndID            = int.Parse(astrSingle[n++]);
        m_strStndName        = CResponseHelper.GetUnmodifyedString(astrSingle[n++]);
        // Part B starts where part A ended, so the count read in part A decides where every field
        // of part B is taken from.
        ParseProbePart(ref m_ProbePartA, astrSingle, ref n);
        ParseProbePart(ref m_ProbePartB, astrSingle, ref n);
      }
      catch
      {
        ParseErrorHandler();
        return;
      }

      m_fParsed = true;
    } // Parse()


    #region Properties

    public bool SuccessfullyParsed
    {
      get
      {
        Parse();
        return m_fParsed;
      }
    }


    /// <summary>
    /// True only when the first field parsed to 90. It stays false if parsing never got as far as
    /// that field.
    /// </summary>
    public bool ValidProbe
    {
      get
      {
        Parse();
        return (m_nValidProbe == 90);
      }
    }


    // Parsed data from string m_strResp
    public string ProbeName
    {
      get
      {
        Parse();
        return m_strProbeName;
      }
    }

    public string OrderingNumber
    {
      get
      {
        Parse();
        return m_strOrderingNo;
      }
    }


    public string SerialNumber
    {
      get
      {
        Parse();
        return m_strSerialNo;
      }
    }


    public DateTime CalibrationDate
    {
      get
      {
        Parse();
        return m_CalDate;
      }
    }


    public int CalibrationInterval
    {
      get
      {
        Parse();
        return m_nCalInterval;
      }
    }


    public float RefEFieldStrength
    {
      get
      {
        Parse();
        return m_rRefEFieldStrength;
      }
    }


    public teNBM ConnectionType
    {
      get
      {
        Parse();
        return m_eConnectionType;
      }
    }


    public teNBM ShapedProbe
    {
      get
      {
        Parse();
        return m_eShapedProbe;
      }
    }


    /// <summary>
    /// Reads through ShapedProbe, so it triggers parsing as well.
    /// </summary>
    public bool IsShapedProbe
    {
      get { return ShapedProbe ==  teNBM.Shaped; }
    }


    public int StandardID
    {
      get
      {
        Parse();
        return m_nStndID;
      }
    }


    public string StandardName
    {
      get
      {
        Parse();
        return m_strStndName;
      }
    }


    public CProbePart ProbePartA
    {
      get
      {
        Parse();
        return m_ProbePartA;
      }
    }


    public CProbePart ProbePartB
    {
      get
      {
        Parse();
        return m_ProbePartB;
      }
    }

    #endregion Properties
  } // class CProbeDataResp
} // namespace Jalvanor.DeviceCommunication.NBM
