/*
 * Manages one serial port and all exchanges with the device through four bounded queues. Callers
 * put commands into CmdQueue, and a 2 ms poll timer drains it on a thread-pool thread. For each
 * command, HandleCmd discards stale input, writes the command line, logs the text to
 * TxStringQueue, and then reads the reply as one line, as a stream of cyclic lines or as a long
 * reply, depending on the command's group. Replies go to RespQueue and port and protocol events go
 * to StatusQueue, which are the only channels through which results reach callers. m_objLock1
 * keeps command handling, Close and DiscardInBuffer from overlapping. An XModem-1K upload runs on
 * its own thread and reports progress through StatusQueue as well.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.IO.Ports;
using System.Diagnostics;
using System.Threading;


using System.Timers;
using System.IO;

using Jalvanor;

namespace Jalvanor.DeviceCommunication.Serial
{
    public class CSerialDeviceCommunication
    {
        /// <summary>
        /// Commands wait here until the poll timer sends them. Once 25 are pending, a further
        /// Enqueue throws RingQueueOverflowException.
        /// </summary>
        CRingQueue<CCommand> m_CmdQueue = new CRingQueue<CCommand>(25);     // Commands to send
        /// <summary>
        /// Consumers must drain this queue, because once 256 responses are pending the readers'
        /// Enqueue calls throw.
        /// </summary>
        CRingQueue<CResponse> m_RespQueue = new CRingQueue<CResponse>(256); // Response from the device
        CRingQueue<string> m_TxStringQueue = new CRingQueue<string>(256);   // send strings
        /// <summary>
        /// Carries events such as PORT_OPENED, READ_TIMEOUT, PORT_IO_ERROR and XModem progress,
        /// because failures are reported here rather than thrown.
        /// </summary>
        CRingQueue<teStatus> m_StatusQueue = new CRingQueue<teStatus>(256); // Status from serial communication

        /// <summary>
        /// Open applies this as the read timeout. HandleCmd overwrites it with a command's
        /// ReadTimeout whenever that differs, so a reopened port starts with the last command's
        /// timeout instead of 5000 ms.
        /// </summary>
        int m_nOldReadTimeout = 5000;

        /// <summary>
        /// Created by the first Open and reused across Close and Open. HandleFatalPortError sets it
        /// to null, and the next Open then builds a new instance.
        /// </summary>
        System.IO.Ports.SerialPort m_serialPort = null;
        System.Timers.Timer m_timerPollCmdQueue = new System.Timers.Timer();
        /// <summary>
        /// One-shot watchdog for DoCyclicResp: when it fires, its handler disables it and sets
        /// m_fCyclicTimeout.
        /// </summary>
        System.Timers.Timer m_timerCyclicTimeout = new System.Timers.Timer();
        bool m_fCyclicTimeout = false;
        /// <summary>
        /// AbortSendStreamXModem1k sets this on the caller's thread, and the XModem thread polls it
        /// between reads and blocks.
        /// </summary>
        bool m_fAbortXModem1k = false;

        /// <summary>
        /// Taken by the poll handler around each command, and by Close and DiscardInBuffer, so
        /// neither of them touches the port in the middle of an exchange.
        /// </summary>
        object m_objLock1 = new object();
        #region Construction
        public CSerialDeviceCommunication()
        {
            m_timerPollCmdQueue.Enabled = false;
            // The handler disables the timer while it drains the queue, so ticks do not overlap.
            m_timerPollCmdQueue.Interval = 2;   // msec
            m_timerPollCmdQueue.Elapsed += new System.Timers.ElapsedEventHandler(timerPollCmdQueue_Elapsed);

            m_timerCyclicTimeout.Enabled = false;
            // DoCyclicResp sets the interval for each cyclic command.
            m_timerCyclicTimeout.Elapsed += new System.Timers.ElapsedEventHandler(timerCyclicTimeout_Elapsed);
        }
        #endregion
        #region Properties

        public CRingQueue<CCommand> CmdQueue
        {
            get { return m_CmdQueue; }
        }
        public CRingQueue<CResponse> RespQueue
        {
            get { return m_RespQueue; }
        }
        public CRingQueue<String> TxStringQueue
        {
            get { return m_TxStringQueue; }
        } 
        public CRingQueue<teStatus> StatusQueue
        {
            get { return m_StatusQueue; }
        }
        /// <summary>
        /// Also false after a fatal port error, because the port reference is null at that point.
        /// </summary>
        public bool IsOpen
        {
            get 
            {
                if (m_serialPort == null)
                    return false;
                else
                    return m_serialPort.IsOpen;
            }
        }
        #endregion
        #region Public methods
        public string[] GetPortNames()
        {
            return SerialPort.GetPortNames();

        }
        /// <summary>
        /// Opens or reopens the port and starts polling for commands. The outcome is reported only
        /// on StatusQueue, as PORT_OPENED, PORT_IN_USE or PORT_OPEN_ERROR.
        /// </summary>
        public void Open(string PortName, int Baudrate, string NewLine, Handshake Handshake)
        {
            // Closing first matters because SerialPort refuses changes to PortName while the port
            // is open.
            Close(); // if port was open before

            if (m_serialPort == null)
            {
                m_serialPort = new System.IO.Ports.SerialPort();
                // The handler is attached only when a new SerialPort is created, so each instance
                // is subscribed once.
                m_serialPort.DataReceived += new SerialDataReceivedEventHandler(serialPort_DataReceived);
                // Code page 1252 is a single-byte encoding, so ReadChar and ReadLine see one
                // character for each received byte.
                m_serialPort.Encoding = Encoding.GetEncoding(1252);
                m_serialPort.WriteTimeout = 1000; //default
            }

            // Invalid settings, such as an unknown baud rate, throw here. PORT_OPEN_ERROR is then
            // queued and the queues are left untouched.
            try
            {
                m_serialPort.PortName = PortName;
                m_serialPort.Handshake = Handshake;
                m_serialPort.BaudRate = Baudrate;
                m_serialPort.ReadTimeout = m_nOldReadTimeout;  // default
                m_serialPort.NewLine = NewLine;
            }
            catch
            {
                m_StatusQueue.Enqueue(teStatus.PORT_OPEN_ERROR);
                return;
            }

            // Drops pending commands, responses and log strings from the previous session.
            // StatusQueue is not cleared, so earlier events remain in it.
            m_CmdQueue.Clear();
            m_RespQueue.Clear();
            m_TxStringQueue.Clear();


            try
            {
                m_serialPort.Open();
                m_StatusQueue.Enqueue(teStatus.PORT_OPENED);
                // Polling starts only after a successful open; in the failure cases below the
                // timer stays off.
                m_timerPollCmdQueue.Enabled = true;
            }
            catch (UnauthorizedAccessException)
            {
                m_StatusQueue.Enqueue(teStatus.PORT_IN_USE);
            }
            catch (System.IO.IOException)
            {
                m_StatusQueue.Enqueue(teStatus.PORT_OPEN_ERROR);
            }
            catch (System.ArgumentOutOfRangeException)
            {
                m_StatusQueue.Enqueue(teStatus.PORT_OPEN_ERROR);
            }

        }
        /// <summary>
        /// Stops polling and closes the port while holding the lock, so a command that is being
        /// handled finishes first. Close errors are ignored, and the SerialPort object is kept so
        /// Open can reuse it.
        /// </summary>
        public void Close()
        {
            lock (m_objLock1)
            {
                m_timerPollCmdQueue.Enabled = false;
                if (m_serialPort != null && m_serialPort.IsOpen)
                {
                    try
                    {
                        m_serialPort.Close();
                    }
                    catch
                    {
                    }
                }
            }
        }
        /// <summary>
        /// Needs an existing port object; after HandleFatalPortError, m_serialPort is null.
        /// </summary>
        public void DiscardInBuffer()
        {
            lock (m_objLock1)
            {
                m_serialPort.DiscardInBuffer();
            }
        }
        /// <summary>
        /// Sends raw text without appending NewLine. Any exception, including one caused by a
        /// missing port, makes it return false instead of throwing.
        /// </summary>
        public bool Write(string s)
        {
            try
            {
                m_serialPort.Write(s);
                return true;
            }
            catch
            {
                return false;
            }
        }

        /// <summary>
        /// Collects characters until one ReadChar waits ReadTimeout ms without receiving anything.
        /// The call therefore lasts at least ReadTimeout ms, returns "" if nothing came and returns
        /// null after a port error. For example, with ReadTimeout 500 and a reply of "OK", it
        /// returns "OK" about 500 ms after the 'K' arrives.
        /// </summary>
        public string ReadStringWithTimeout(int ReadTimeout)
        {
            System.Text.StringBuilder sb = new System.Text.StringBuilder(255);
            char c;
            bool finish = false;

            try
            {
                // This timeout stays set afterwards; HandleCmd changes it again only for a command
                // whose ReadTimeout differs.
                m_serialPort.ReadTimeout = ReadTimeout;
            }
            catch
            {
                HandleFatalPortError();
                return null;
            }

            while (!finish)
            {
                try
                {
                    c = (char)m_serialPort.ReadChar();
                    // NUL characters are dropped from the result.
                    if (c != (char)0)
                        sb.Append(c);
                }
                catch (TimeoutException)
                {
                    finish = true;
                }
                catch (Exception)
                {
                    HandleFatalPortError();
                    return null;
                }
            }
            return sb.ToString();
        }
        #endregion

        /// <summary>
        /// Carries the stream and the wait for 'C' in ms into the thread, because
        /// ParameterizedThreadStart passes a single object.
        /// </summary>
        private class CXModemThreadStartObject
        {
            public int WaitingCTimeout;
            public System.IO.Stream SourceStream;
        }
        /// <summary>
        /// Clears the buffer and reads up to its length from the stream; returns the number of bytes read
        /// </summary>
        private int MyXModem1kStreamRead(ref byte[] Buffer, Stream SourceStream)
        {
            int i;
            int nRetLen;
            int nTargetLen = Buffer.Length;

            // Zero-filling first means a short last block goes out padded with 0x00 up to 1024
            // bytes, and its CRC covers the padding.
            for (i = 0; i < nTargetLen; i++)
            {
                Buffer[i] = 0;
            }

            int nChunk;
            nRetLen = 0;
            // Stream.Read may return fewer bytes than requested, so it is repeated until the
            // buffer is full or Read returns 0 at the end of the stream. For example, a 2500-byte
            // stream yields 1024, 1024, 452 (the rest is zeros) and then 0, which ends the
            // transfer loop.
            while (nRetLen < nTargetLen && (nChunk = SourceStream.Read(Buffer, nRetLen, nTargetLen - nRetLen)) > 0)
            {
                nRetLen += nChunk;
            }
            return nRetLen;
        }
        /// <summary>
        /// XModem-1K sender running on its own thread. It waits for the receiver's 'C', sends
        /// 1024-byte blocks with CRC until the stream is exhausted, then repeats EOT until it is
        /// acknowledged. The outcome appears on StatusQueue as XMODEM1K_FINISHED,
        /// XMODEM1K_USER_ABORT, XMODEM1K_RECEIVER_ABORT, READ_TIMEOUT or, through
        /// HandleFatalPortError, PORT_IO_ERROR.
        /// </summary>
        private void SendStreamXModem1kThreadFunc(object o)
        {
            #region Step 0: prepare environment
            Stream SourceStream = ((CXModemThreadStartObject)o).SourceStream;

            // Clears an abort request left over from a previous transfer.
            m_fAbortXModem1k = false;
            int nSerialPortByte;
            const int nXModem1kBlockLen = 1024;

            // Buffer for next packet
            byte[] acPktBuffer = new byte[nXModem1kBlockLen];
            // Incremented before each new block, so the first block is number 1. Being a byte, the
            // number wraps from 255 to 0 in the default unchecked context.
            byte bPktNo = 0;

            try
            {
                // A 1 s read timeout makes each timeout in Step 1 count as one second of waiting
                // for 'C'.
                m_serialPort.ReadTimeout = 1000;
                // Discards stale input so an old byte is not taken as the start signal.
                m_serialPort.DiscardInBuffer();
            }
            catch (Exception)
            {
                HandleFatalPortError();
                return;
            }
            #endregion

            #region Step 1: Wait for the receiver to initiate the transmission of telegrams by sending 'C' characters. 
            byte bWork;
            ushort uwCRC;
            // Converted to whole seconds to match the 1000 ms read timeout. For example, 10000
            // gives 10, and the 11th timeout ends the wait. Timeouts are counted in total, and
            // other characters do not reset the counter. A value under 1000 gives 0, so the first
            // timeout ends the wait.
            int nWaitingCTimeout = ((CXModemThreadStartObject)o).WaitingCTimeout / 1000;   // max. time to wait for C 
            int nWaitingCCounter = 0;

            do
            {
                if (m_fAbortXModem1k)
                {
                    m_StatusQueue.Enqueue(teStatus.XMODEM1K_USER_ABORT);
                    return;
                }
                try
                {
                    nSerialPortByte = m_serialPort.ReadByte();
                }
                catch (System.TimeoutException)
                {
                    nWaitingCCounter++;
                    if (nWaitingCCounter > nWaitingCTimeout)
                    {
                        Trace.WriteLine("0116");
                        Trace.Flush();
                        m_StatusQueue.Enqueue(teStatus.READ_TIMEOUT);
                        return;
                    }
                    else
                    {
                        // Do next nWaitingCTimeout s before canceling the transmission
                        nSerialPortByte = 0;    // no matching char in Queue
                    }
                }
                catch (Exception)
                {
                    HandleFatalPortError();
                    return;
                }
                switch (nSerialPortByte)
                {
                    case (int)'C': break;
                    // 0 also stands for a timed-out read, so a received NUL byte is treated the
                    // same way.
                    case 0: break;     // nothing in queue
                    default: //Unexpected Character
                        Trace.WriteLine("0117");
                        Trace.Flush();
                        break;
                }
            } while (nSerialPortByte != (int)'C');
            #endregion

            #region Step 2: the transmission of telegrams
            try
            {
                // Each block then waits up to 3 s for the receiver's answer.
                m_serialPort.ReadTimeout = 3000;
            }
            catch (Exception)
            {
                HandleFatalPortError();
                return;
            }

            int nReadCount = MyXModem1kStreamRead(ref acPktBuffer, SourceStream);
            while (nReadCount > 0)
            {
                if (m_fAbortXModem1k)
                {
                    try
                    {
                        // Write errors are ignored because the transfer is being abandoned anyway.
                        m_serialPort.Write(new byte[] { 0x18, 0x18, 0x18 }, 0, 3);// Transmit three cancels
                    }
                    catch (Exception)
                    {
                    }
                    m_StatusQueue.Enqueue(teStatus.XMODEM1K_USER_ABORT);
                    return;
                }

                // fSend stays true until ACK arrives. Any other answer except CAN, such as a NAK,
                // therefore resends the same block with the same number and CRC.
                bool fSend = true;
                bPktNo += 1;
                // The CRC is computed over the whole 1024-byte buffer including any zero padding,
                // and it is sent high byte first below.
                uwCRC = CRC_CCITT.CalcCRCBlock(acPktBuffer);

                do
                {
                    try
                    {
                        // Header of Packet
                        m_serialPort.Write(new byte[] { 0x02 }, 0, 1); // STX: 'STX' character, Signalisation of an 1024-byte telegram
                        bWork = bPktNo;
                        m_serialPort.Write(new byte[] { bWork }, 0, 1);// PKT: Packet number, binary, start with 1, ++ after each completed / valid telegram.
                        // For packet 1 (0x01) this sends 0xFE.
                        bWork = (byte)~bPktNo;
                        m_serialPort.Write(new byte[] { bWork }, 0, 1);// PKT': ones complement of the packet number PKT

                        // Payload of Packet
                        m_serialPort.Write(acPktBuffer, 0, nXModem1kBlockLen);         // BLOCK: packet of user data

                        // Footer
                        bWork = (byte)(uwCRC >> 8);
                        m_serialPort.Write(new byte[] { bWork }, 0, 1);// CRC-High: crc 16 bit value, high 8 bit of crc
                        bWork = (byte)(uwCRC & 0xFF);
                        m_serialPort.Write(new byte[] { bWork }, 0, 1);// CRC-Low: crc 16 bit value, low 8 bit of crc

                        // If no answer comes within 3 s, ReadByte throws TimeoutException. The
                        // general catch below handles that as a fatal port error.
                        nSerialPortByte = m_serialPort.ReadByte();

                        if (nSerialPortByte == 0x06)//ACK
                        {
                            fSend = false;
                            m_StatusQueue.Enqueue(teStatus.XMODEM1K_BLOCK_SENT);
                            Thread.Sleep(1);

                        }
                        else if (nSerialPortByte == 0x18)// CAN
                        {
                            m_StatusQueue.Enqueue(teStatus.XMODEM1K_RECEIVER_ABORT);
                            return;
                        }
                    }
                    catch (Exception)
                    {
                        HandleFatalPortError();
                        return;
                    }
                }
                while (fSend);
                nReadCount = MyXModem1kStreamRead(ref acPktBuffer, SourceStream);
            }
            #endregion

            #region Step 3: EOT
            // All bytes processed, send EOT until it is acknowledged
            try
            {
                nSerialPortByte = 0;
                // Each EOT attempt waits 100 ms for the ACK.
                m_serialPort.ReadTimeout = 100;
                int nEOTCounter = 0;

                do
                {
                    if (m_fAbortXModem1k)
                    {
                        m_StatusQueue.Enqueue(teStatus.XMODEM1K_USER_ABORT);
                        return;
                    }
                    // With a 10 s wait for 'C' this allows up to 100 EOTs. When nWaitingCTimeout
                    // is 0, the limit is reached before the first EOT is written.
                    if (++nEOTCounter > nWaitingCTimeout * 10)     // 100 ms a try: as long as 'C' is waited for
                    {
                        Trace.WriteLine("0116");
                        Trace.Flush();
                        m_StatusQueue.Enqueue(teStatus.READ_TIMEOUT);
                        return;
                    }
                    m_serialPort.Write(new byte[] { 0x04 }, 0, 1);

                    try
                    {
                        nSerialPortByte = m_serialPort.ReadByte();
                    }
                    catch (System.TimeoutException)
                    {
                        // A timeout only means no answer has arrived yet, and another EOT follows.
                        // Other read errors go to the outer catch.
                        nSerialPortByte = 0x00;
                    }
                }
                while (nSerialPortByte != 0x06);//ACK
            }
            catch (Exception)
            {
                HandleFatalPortError();
                return;
            }
            #endregion

            m_StatusQueue.Enqueue(teStatus.XMODEM1K_FINISHED);
            return;
        }
        /// <summary>
        /// Returns as soon as the thread has started, and completion is reported only on
        /// StatusQueue. The thread reads the stream, so the caller must keep it open until a final
        /// status appears.
        /// </summary>
        public void SendStreamXModem1k(System.IO.Stream SourceStream, int WaitingCTimeout)
        {
            CXModemThreadStartObject o = new CXModemThreadStartObject();
            o.SourceStream = SourceStream;
            o.WaitingCTimeout = WaitingCTimeout;

            Thread SendStreamXModem1kThread = new Thread(new ParameterizedThreadStart(SendStreamXModem1kThreadFunc));
            SendStreamXModem1kThread.Start((object)o);
        }
        /// <summary>
        /// Only sets a flag. The thread notices it at its next check (while waiting for 'C', before
        /// a block or on each EOT try) and queues XMODEM1K_USER_ABORT.
        /// </summary>
        public void AbortSendStreamXModem1k()
        {
            m_fAbortXModem1k = true;
        }
        #region Communication handling
        /// <summary>
        /// Closes and drops the port. IsOpen then turns false, the poll timer is not re-armed, and
        /// the next Open creates a new SerialPort. Callers see PORT_IO_ERROR, and commands still
        /// queued are dequeued and discarded by the poll loop.
        /// </summary>
        private void HandleFatalPortError()
        {
            Trace.WriteLine("0079");
            Trace.Flush();

            try
            {
                m_serialPort.Close();
            }
            catch
            {
            }
            m_serialPort = null;

            m_StatusQueue.Enqueue(teStatus.PORT_IO_ERROR);
        }
        /// <summary>
        /// One command, one reply line. ReadLine waits up to the read timeout that HandleCmd set
        /// from the command, and the line without its terminator is stored in a new response, which
        /// is then queued. On a timeout only READ_TIMEOUT is queued and no response is produced.
        /// </summary>
        private void DoNormalResp(CCommand Cmd)
        {
            CResponse Resp = Cmd.GetNewResponse();
            if (Resp == null)
                return;  // error is handled in GetNew...

            try
            {
                // simple sync command -> wait for reply
                string strResp = m_serialPort.ReadLine();
                Resp.RespString = strResp;
                m_RespQueue.Enqueue(Resp);

            }
            catch (System.TimeoutException)
            {
                Trace.WriteLine("0112\t" + Resp.Command.GetType().ToString());
                Trace.Flush();
                m_StatusQueue.Enqueue(teStatus.READ_TIMEOUT);
            }
            catch (System.IO.IOException)
            {
                HandleFatalPortError();
            }
            catch (UnauthorizedAccessException)
            {
                HandleFatalPortError();
            }
        }
        /// <summary>
        /// One command can give back more than 1 response, additionaly every particular command can create an
        /// error and give back an error string (instead)
        /// </summary>
        /// <param name="Cmd"></param>
        private void DoCyclicResp(CCommand Cmd)
        {
            // Reads any number of reply lines for a cyclic command until the device stays silent
            // for Cmd.ReadTimeout ms. Meanwhile it sends further queued CYCLIC_RESP commands, and
            // each line becomes its own response object.
            CResponse Resp = Cmd.GetNewResponse();
            if (Resp == null)
                return;	// error is handled in GetNew...

            string strResp;
            char cNextByte;

            bool fWait = true;
            try
            {
                m_fCyclicTimeout = false;
                m_timerCyclicTimeout.Interval = Cmd.ReadTimeout;
                while (fWait)
                {
                    // Re-enabling the timer after it was disabled restarts its count. The timeout
                    // therefore measures silence since the last character read, not the total
                    // duration.
                    m_timerCyclicTimeout.Enabled = true;
                    // Polls about once per millisecond until a byte arrives or the watchdog fires.
                    while (!m_fCyclicTimeout && (m_serialPort.BytesToRead < 1))
                    {
                        // Fetch further commands in the cmd queue, stop if the queue is empty or a command with another CmdRespGroup shows up (head of list first)
                        if (m_CmdQueue.Count != 0)
                        {
                            // Peek leaves a command of another group in the queue, so the poll
                            // loop sends it normally afterwards.
                            if (m_CmdQueue.Peek().CmdRespGroup == teCmdRespGroup.CYCLIC_RESP)
                            {
                                // Fetch Command
                                string strWork = m_CmdQueue.Dequeue().TxString;
                                // Send command
                                m_serialPort.WriteLine(strWork);
                                // Enqueue the sent string for (file) logging
                                m_TxStringQueue.Enqueue(strWork);
                            }
                            else
                            {
                                // Next command is not a cyclic command - < leave the data retrieving while loop and respond to the following command >
                                fWait = false;
                                // Leaves only the inner loop. Bytes already waiting are still read
                                // below as one more response before the outer loop ends.
                                break;
                            }
                        }
                        Thread.Sleep(1);
                    }

                    m_timerCyclicTimeout.Enabled = false;
                    // Unless a command of another group turns up, this is the only way out of the
                    // loop. A cyclic exchange that goes quiet therefore always ends with
                    // READ_TIMEOUT.
                    if (m_fCyclicTimeout)
                    {
                        Trace.WriteLine("0112\t" + Resp.Command.GetType().ToString());
                        Trace.Flush();
                        m_StatusQueue.Enqueue(teStatus.READ_TIMEOUT);
                        fWait = false;
                        continue; // leave while loop and respond to the next command
                    }

                    if (m_serialPort.BytesToRead > 0)
                    {
                        // 1) Check and ignore '\n', '\r'
                        cNextByte = (char)m_serialPort.ReadChar();
                        // CR and LF left between lines are skipped one character at a time, and
                        // each pass re-arms the watchdog.
                        if (Char.IsWhiteSpace(cNextByte))
                            continue; // Restart While cycle with next character

                        // 2) Fetch LF-terminated string
                        strResp = m_serialPort.ReadLine();

                        // 3) Prepend first character from the terminal
                        strResp = cNextByte + strResp;
                        // The character consumed by ReadChar is put back in front of the line. For
                        // example, with NewLine "\r" and input "\nV 12\r", the '\n' is skipped,
                        // 'V' is read, ReadLine returns " 12", and the stored text is "V 12".
                        Resp.RespString = strResp;
                        try
                        {
                            m_RespQueue.Enqueue(Resp);
                        }
                        catch (RingQueueOverflowException)
                        {
                            m_StatusQueue.Enqueue(teStatus.RESP_QUEUE_OVERFLOW);
                            // An overflow ends the exchange and the current line is lost. Later
                            // bytes stay in the input buffer until the next HandleCmd discards
                            // them.
                            return;
                        }
                        // A fresh object is created for each line so that every queued response
                        // keeps its own text.
                        Resp = Cmd.GetNewResponse();
                    }
                }
            }
            catch (System.TimeoutException)
            {
                // Reached when ReadLine times out after the first character, so the partial line
                // is dropped.
                Trace.WriteLine("0112\t" + Resp.Command.GetType().ToString());
                Trace.Flush();
                m_StatusQueue.Enqueue(teStatus.READ_TIMEOUT);
            }
            catch (System.IO.IOException)
            {
                HandleFatalPortError();
            }
            catch (UnauthorizedAccessException)
            {
                HandleFatalPortError();
            }

        }

        /// <summary>
        /// Reads one reply that may keep arriving past a single read timeout. Each ReadLine waits
        /// up to ReadTimeout ms. When it times out with bytes pending, those bytes are appended and
        /// reading continues. If a wait ends with no bytes at all, the text gathered so far is
        /// discarded and READ_TIMEOUT is queued.
        /// </summary>
        private void DoLongResp(CCommand Cmd)
        {
            bool fWait = true;
            CResponse Resp = Cmd.GetNewResponse();
            if (Resp == null)
                return;	// error is handled in GetNew...

            string strResp;
            System.Text.StringBuilder sb = new StringBuilder(8192);
            try
            {
                // This NewLine string is used to recognise and remove the terminator in chunks
                // taken by ReadExisting.
                string s = m_serialPort.NewLine;

                while (fWait)
                {
                    try
                    {
                        strResp = m_serialPort.ReadLine();
                        sb.Append(strResp);
                        Resp.RespString = sb.ToString();
                        m_RespQueue.Enqueue(Resp);
                        fWait = false;
                    }
                    catch (System.TimeoutException)
                    {
                        if (m_serialPort.BytesToRead > 0) // but no newline
                        {
                            string s2;
                            s2 = m_serialPort.ReadExisting();
                            // The test is made on the trimmed chunk. Every NewLine occurrence is
                            // removed from the chunk before it is appended and the response is
                            // queued.
                            if (s2.Trim().EndsWith(s))
                            {
                                s2 = s2.Replace(s, String.Empty);
                                sb.Append(s2);
                                Resp.RespString = sb.ToString();
                                m_RespQueue.Enqueue(Resp);
                                fWait = false;
                            }
                            else
                            {
                                sb.Append(s2);
                                fWait = true;
                            }
                        }
                        else
                        {
                            Trace.WriteLine("0112\t" + Resp.Command.GetType().ToString());
                            Trace.Flush();
                            fWait = false;
                            m_StatusQueue.Enqueue(teStatus.READ_TIMEOUT);
                        }
                    }
                }
            }
            catch (System.IO.IOException)
            {
                HandleFatalPortError();
            }
            catch (UnauthorizedAccessException)
            {
                HandleFatalPortError();
            }
        }
        /// <summary>
        /// Sends one command and then reads its reply according to its group. It is only called by
        /// the poll handler, under m_objLock1. A failed write closes the port through
        /// HandleFatalPortError and no reply is read.
        /// </summary>
        private void HandleCmd(CCommand Cmd)
        {
            if (Cmd == null)
                return;

            try
            {
                // Discards unread bytes so a late reply to an earlier command is not taken as this
                // one's answer.
                m_serialPort.DiscardInBuffer();
                // The timeout is changed only when it differs, and it is remembered so the next
                // Open uses it.
                if (m_serialPort.ReadTimeout != Cmd.ReadTimeout)
                {
                    m_nOldReadTimeout = Cmd.ReadTimeout;
                    m_serialPort.ReadTimeout = Cmd.ReadTimeout;
                }

                string StrWork = Cmd.TxString;
                // WriteLine appends the port's NewLine to the command text.
                m_serialPort.WriteLine(StrWork);
                // Enqueue the sent string for (file) logging
                m_TxStringQueue.Enqueue(StrWork);
            }
            catch (System.IO.IOException)
            {
                HandleFatalPortError();
                return;
            }
            catch (System.TimeoutException)
            {
                // A write that exceeds the 1000 ms WriteTimeout is treated as a fatal port error
                // as well.
                HandleFatalPortError();
                return;
            }
            catch (UnauthorizedAccessException)
            {
                HandleFatalPortError();
                return;
            }

            // handle response
            if (Cmd.CmdRespGroup == teCmdRespGroup.NORMAL_RESP)
            {
                DoNormalResp(Cmd);
            }
            else if (Cmd.CmdRespGroup == teCmdRespGroup.CYCLIC_RESP)
            {
                DoCyclicResp(Cmd);
            }
            else if (Cmd.CmdRespGroup == teCmdRespGroup.LONG_RESP)
            {
                DoLongResp(Cmd);
            }
        }
        #endregion
        #region Timer/Event handling
        /// <summary>
        /// Runs on a thread-pool thread and disables the timer first, so ticks cannot overlap. It
        /// drains the whole queue, including commands added during handling. Commands dequeued
        /// while the port is closed or gone are dropped without any status.
        /// </summary>
        private void timerPollCmdQueue_Elapsed(object sender, ElapsedEventArgs e)
        {
            m_timerPollCmdQueue.Enabled = false;

            while (m_CmdQueue.Count > 0)
            {
                CCommand Cmd = m_CmdQueue.Dequeue();

                if (m_serialPort != null && m_serialPort.IsOpen)
                {
                    lock (m_objLock1)
                    {
                        // Taking the lock for each command lets Close wait between commands rather
                        // than until the whole queue has been drained.
                        HandleCmd(Cmd);
                    }
                }
            }
            if (m_serialPort != null && m_serialPort.IsOpen)
            {
                // Re-armed only while the port is open, so Close or a fatal error stops polling
                // until the next Open.
                m_timerPollCmdQueue.Enabled = true;
            }
        }
        private void timerCyclicTimeout_Elapsed(object sender, ElapsedEventArgs e)
        {
            m_timerCyclicTimeout.Enabled = false;
            // Read by DoCyclicResp's polling loop on the command thread.
            m_fCyclicTimeout = true;
        }

        private void serialPort_DataReceived(object sender, SerialDataReceivedEventArgs e)
        {
        }
        #endregion Timer/Event handling
    }
}
