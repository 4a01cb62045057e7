/*
 * Holds one reply received for a command. The serial layer stores the raw text through RespString
 * and then queues the object. The firmware version, the two handler delegates and the originating
 * command travel with it to whoever processes it.
 */
using System;

namespace Jalvanor.DeviceCommunication
{
    public abstract class CResponse
    {
        protected bool m_fParsed;
        protected string m_strResp;
        protected Version m_FirmwareVersion = new Version(1,0,0);
        CCommand m_Command;

        public CResponse(ResponseHandlerDelegate ResponseHandler, CCommand Cmd)
        {
            this.ResponseHandler = ResponseHandler;
            m_Command = Cmd;
        }

        public string RespString
        {
            set { m_strResp = value; }
        }

        public Version FirmwareVersion
        {
            set { m_FirmwareVersion = value; }
        }

        public CCommand Command
        {
            get { return m_Command; }
        }

        public ResponseHandlerDelegate ResponseHandler = null;
        public ParseErrorDelegate ParseErrorHandler = null;
    }
}
