/*
 * Turns the reply to the firmware part number query into a string. Parsing happens only on first
 * access through either property, and the result is cached. A failed parse leaves the flag unset,
 * so each later access tries again.
 */
using System;

namespace Jalvanor.DeviceCommunication.NBM
{
    /// <summary>
    /// Represents a response to a GetFWPartNumber 
    /// </summary>
    public class CGetFWPartNumberResp : CResponse
    {
        /// <summary>
        /// Stays null until a parse succeeds, so readers see null for an unparsed or failed reply.
        /// </summary>
        private string m_strFWPartNumber = null;
        
        /// <summary>
        /// Create response for a specified command
        /// </summary>
        /// <param name="ResponseHandler">method to call to complete response processing</param>
        /// <param name="Cmd">the command that this is a response to</param>
        public CGetFWPartNumberResp(ResponseHandlerDelegate ResponseHandler, CCommand Cmd)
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
                
                // The whole reply, minus surrounding white space, is the part number; for example
                // " 1234 \r\n" becomes "1234". A null reply throws here and goes to the catch.
                string response = m_strResp.Trim();

                m_strFWPartNumber = response;                   
            }
            catch
            {
                ParseErrorHandler();
                return;
            }
            // Set only on success, so later calls return at once without reparsing.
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

        public string FWPartNumber
        {
            get
            {
                Parse();
                return m_strFWPartNumber;
            }
        }
    }
}
