/*
 * Both classes parse their raw response text lazily, on the first property access. One keeps the
 * whole response as a label string; the other reads a count and then name/value pairs into a
 * CSetup550. A successful parse sets m_fParsed. A failure calls ParseErrorHandler and leaves the
 * flag false, so the next access parses again.
 */
using System;

using Jalvanor.DeviceCommunication;
using Jalvanor.Setup.NBM;

#pragma warning disable 1591

namespace Jalvanor.DeviceCommunication.NBM
  {
  /// <summary>
  /// Klasse mit Informationen zur Geraetebezeichnung (SU-Label)
  /// </summary>
  public class CSuLabelResp : CResponse
    {
    private string m_strSuLabel = string.Empty;

    public CSuLabelResp(ResponseHandlerDelegate ResponseHandler , CCommand Cmd)
      : base(ResponseHandler , Cmd) { }


    ///<summary>Parsen des Blockes</summary>
    private void Parse()
      {
      // After a successful parse this returns at once. After a failure, each later access
      // re-parses and calls the error handler again.
      if (m_fParsed) return;
      try // to catch parse errors
        {
        string strMod = CResponseHelper.ModifyStringsInResponse(m_strResp);
        // The whole modified response becomes the label, with no splitting.
        m_strSuLabel = CResponseHelper.GetUnmodifyedString(strMod);
        }
      catch
        {
        ParseErrorHandler.Invoke();
        return ;
        }
      m_fParsed = true;
      }
    ///<summary>Device information (SU-Label)</summary>
    public string SuLabel 
      {
      get
        {
        Parse();
        return m_strSuLabel;
        }
      }   
    } // end of class CSuLabelResp
 

  /// <summary>Setup 550 Response</summary>
  public class CSetupBlockResp : CResponse
    {

    private CSetup550 m_CSetup550 = new CSetup550();

    /// <summary>Constructor</summary>
    public CSetupBlockResp(ResponseHandlerDelegate ResponseHandler , CCommand Cmd)
      : base(ResponseHandler , Cmd) { }

    ///<summary>Parsen des Blockes</summary>
    private void Parse()
      {
      if (m_fParsed) return;
      try // to catch parse errors
        {
        string[] astr;

        string strPara;
        string strValue;
        int n = 0;
        astr = CResponseHelper.ModifyStringsInResponse(m_strResp).Split(new char[] { ',' });
        // The first field only has to parse as an integer; its value is discarded.
        int.Parse(astr[n++]);
        int nResp = int.Parse(astr[n++]);
        // The minimum field count is two header fields plus a name and a value per entry; for
        // example, nResp = 3 needs at least 8 fields.
        int nSize = (nResp * 2) + 2;
        if (astr.Length < nSize)
          {
          ParseErrorHandler.Invoke();
          return;
          }
        for (int i = 0; i < nResp; i++)
          {
          strPara = CResponseHelper.GetUnmodifyedString(astr[n++]);
          strValue = CResponseHelper.GetUnmodifyedString(astr[n++]);
          // Values are applied in order, so an exception partway through leaves m_CSetup550 partly
          // filled.
          m_CSetup550.SetValue(strPara, strValue);
          }
        }
      catch
        {
        ParseErrorHandler.Invoke();
        return;
        }
      m_fParsed = true;
      }

    /// <summary>Setuperfolg</summary>
    public Boolean SuccessfullyParsed
      {
      get
        {
        Parse();
        // A false result means the data failed to parse; Setup550 may still hold pairs applied
        // before the failure.
        return m_fParsed;
        }
      }
    /// <summary>Setup550</summary>
    public CSetup550 Setup550
      {
      get
        { 
        Parse();
        return m_CSetup550; }
      }

    } // end class CSetupBlockResp

  } // end of namespace
