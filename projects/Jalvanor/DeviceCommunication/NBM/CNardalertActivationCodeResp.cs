/*
 * Reads the reply to a feature activation code command and reports whether the code was accepted,
 * judged by the first semicolon-separated field. Parsing runs once, on first access through either
 * property. Both properties share the parsed flag and the result.
 */
using System;

namespace Jalvanor.DeviceCommunication.NBM
{
    /// <summary>
    /// Represents a response to a Nardalert Activation Code
    /// </summary>
    public class CNardalertActivationCodeResp : CResponse
    {
        /// <summary>
        /// Defaults to false, so it reads false until a parse finds a first field of "0".
        /// </summary>
        private bool m_ActivationSuccessful;

        /// <summary>
        /// Create response for a specified command
        /// </summary>
        /// <param name="ResponseHandler">method to call to complete response processing</param>
        /// <param name="Cmd">the command that this is a response to</param>
        public CNardalertActivationCodeResp(ResponseHandlerDelegate ResponseHandler, CCommand Cmd)
            : base(ResponseHandler, Cmd)
        {
        }

        /// <summary>
        /// Parse the response to extract its parts
        /// </summary>
        void Parse()
        {
            if (m_fParsed)
            {
                return;
            }
            try
            {
                string str = CResponseHelper.ModifyStringsInResponse(m_strResp);
                string resp = str;
                // The helper's output is split on ';' and only the first field is examined; for
                // example "0;12" yields "0".
                string[] strRespArray = resp.Split(';');

                if (strRespArray.Length < 1)
                {
                    ParseErrorHandler();
                    return;
                }

                // Only an exact "0" counts as accepted; "1", " 0" or an empty field all give
                // false.
                if (strRespArray[0].Equals("0"))
                {
                    m_ActivationSuccessful = true;
                    
                }
                else
                {
                    m_ActivationSuccessful = false;
                }
                
            }
            catch
            {
                ParseErrorHandler();
            }
            // Reached after the catch as well, so a parse that threw is marked parsed and is not
            // retried.
            m_fParsed = true;
        }

        /// <summary>
        /// Determine whether this response was successfully parsed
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
        /// Get the ActivationSuccessful 
        /// </summary>
        public bool ActivationSuccessful
        {
            get
            {
                // Parsing first makes the value reflect the reply rather than the field's default.
                Parse();
                return m_ActivationSuccessful;
            }
        }
       
    }
}
