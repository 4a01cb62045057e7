/*
 * Manages the connection to the device through a CSerialDeviceCommunication object and turns that
 * layer's queues into events. Connect opens a port at the USB baud rate. Swappable state-handler
 * delegates then decide what each reported failure does: retry at the second baud rate, move to
 * the next port when auto-scanning, or disconnect and raise an event. After a port opens, a chain
 * of probe commands runs: an empty command, a measurement stop, a bootloader query, then
 * remote-state handling. Each response handler queues the next step, and the chain ends in
 * OnConnected or in firmware-updater detection. None of this advances unless the owner calls
 * PollQueues repeatedly, which dispatches responses, statuses and sent strings on the calling
 * thread. The class also offers a group lock on the command queue and firmware-updater commands
 * that send streams by XModem-1k.
 */
using System;
using System.Collections.Generic;
using System.Text;

using Jalvanor.DeviceCommunication.Serial;
using NBMConstants = Jalvanor.Constants.NBM;
using System.IO;
using System.IO.Ports;
using System.Diagnostics;

namespace Jalvanor.DeviceCommunication.NBM
{
    //class CCommunicationManager
    public class CCommunicationManager
    {
        /// <summary>
        /// Baud rate of the first attempt on each port, both at Connect and when auto-scan moves to
        /// a new port.
        /// </summary>
        const int m_nBaudrateUSB = 460800;
        /// <summary>
        /// Fallback rate, tried on the same port after a read timeout or port error at the USB
        /// rate.
        /// </summary>
        const int m_nBaudrateOpt = 115200;
        /// <summary>
        /// Line terminator passed to Open. It matches the ";" ending the hand-written strings such
        /// as "UPDATE_FW;".
        /// </summary>
        const string m_strNewLine = ";";
        /// <summary>
        /// Read timeout given to each probe command of the connection sequence.
        /// </summary>
        const int m_nConnectReadTimeout = 1000;

        /// <summary>
        /// Group ID meaning "queue not locked". Locking with 0 succeeds but leaves the queue
        /// unlocked, so real groups need non-zero IDs.
        /// </summary>
        public const int NoCmdGroupID = 0;

        public event ConnectingDelegate Connecting;
        public event ConnectedDelegate Connected;
        public event DisconnectedDelegate Disconnected;
        public event NoDeviceFoundDelegate NoDeviceFound;
        public event PortInUseDelegate PortInUse;
        public event CommandSentDelegate CommandSent;
        public event ReadParseErrorDelegate ReadParseError;
        public event ReadTimeoutDelegate ReadTimeout;
        public event PortErrorDelegate PortError;
        public event StreamTransferBlockSentDelegate StreamTransferBlockSent;
        public event StreamTransferUserAbortedDelegate StreamTransferUserAborted;
        public event StreamTransferReceiverAbortedDelegate StreamTransferReceiverAborted;
        public event StreamTransferFinishedDelegate StreamTransferFinished;
        public event FirmwareUpdaterDetectedDelegate FirmwareUpdaterDetected;
        public event ResponseQueueOverflowDelegate ResponseQueueOverflow;

        CSerialDeviceCommunication m_Comm = new CSerialDeviceCommunication();
        /// <summary>
        /// Attached to every response in PollRespQueue. It stays 1.0.0 until the FirmwareVersion
        /// setter is called.
        /// </summary>
        Version m_FirmwareVersion = new Version(1, 0, 0);
        /// <summary>
        /// Group that currently owns the command queue. It is reset to NoCmdGroupID on every
        /// Connect.
        /// </summary>
        int m_nActualCmdGroupID = CCommunicationManager.NoCmdGroupID;

        /// <summary>
        /// Connecting is true from Connect until OnConnected or OnDisconnected. OnDisconnected
        /// clears both flags.
        /// </summary>
        bool m_fConnecting = false;
        bool m_fConnected = false;

        delegate void StateHandlerPortInUseDelegate();
        delegate void StateHandlerPortErrorDelegate();
        delegate void StateHandlerReadTimeoutDelegate();

        /// <summary>
        /// PollStatusQueue calls through these delegates, and they stay null until Connect assigns
        /// them. Connect therefore has to run before any status entry is polled.
        /// </summary>
        StateHandlerReadTimeoutDelegate StateHandlerReadTimeout;
        StateHandlerPortInUseDelegate StateHandlerPortInUse;
        StateHandlerPortErrorDelegate StateHandlerPortError;
        ParseErrorDelegate StateHandlerParseError;

        /// <summary>
        /// Index of the port currently being tried. OnConnected also uses it to report the port
        /// that answered.
        /// </summary>
        int m_nPortNamesIndex = 0;
        string[] m_astrPortNames;
        /// <summary>
        /// Taken from the bootloader reply on the normal-firmware path and passed on in
        /// ConnectedEventArgs.
        /// </summary>
        Version m_FWUpdaterVersion;

        public string[] GetPortNames()
        {
            return m_Comm.GetPortNames();
        }

        public bool IsConnected
        {
            get
            {
                return m_fConnected;
            }
        }

        public bool IsConnecting
        {
            get
            {
                return m_fConnecting;
            }
        }

        public Version FirmwareVersion
        {
            set
            {
                m_FirmwareVersion = value;
            }
        }

        public void Connect(string PortName)
        {
            Connect(PortName, false);
        }

        public void Connect(string PortName, bool AutoScan)
        {
            // A second Connect while connecting or connected is ignored, so the port list and
            // handlers of the running attempt are not replaced.
            if (m_fConnecting || m_fConnected)
            {
                return;
            }

            System.Diagnostics.Trace.WriteLine("Connecting " + PortName + " " + AutoScan.ToString());
            System.Diagnostics.Trace.Flush();

            this.m_nActualCmdGroupID = NoCmdGroupID;
            m_fConnecting = true;

            if (Connecting != null)
            {
                Connecting(this, EventArgs.Empty);
            }

            //create a string array PortNames: the current port first,
            //followed by all available ports in reverse order
            string[] aPortNames = m_Comm.GetPortNames();
            // Example: PortName "COM3" with available {COM1, COM3, COM4} gives {COM3, COM4, COM3,
            // COM1}. The repeated COM3 is skipped later by ChangePort.
            m_astrPortNames = new string[aPortNames.Length + 1];
            m_astrPortNames[0] = PortName;

            for (int i = 0; i < aPortNames.Length; i++)
            {
                m_astrPortNames[i + 1] = aPortNames[aPortNames.Length - 1 - i];
            }

            m_nPortNamesIndex = 0;

            /* switch state handlers*/
            if (AutoScan == true)
            {
                StateHandlerPortInUse = new StateHandlerPortInUseDelegate(ChangePort);
                StateHandlerPortError = new StateHandlerPortErrorDelegate(ChangeBaudrateAutoScan);
                StateHandlerReadTimeout = new StateHandlerReadTimeoutDelegate(ChangeBaudrateAutoScan);
                StateHandlerParseError = new ParseErrorDelegate(ChangePort);
            }
            else
            {
                StateHandlerPortInUse = new StateHandlerPortInUseDelegate(HandlePortInUse);
                StateHandlerPortError = new StateHandlerPortErrorDelegate(ChangeBaudrate);
                StateHandlerReadTimeout = new StateHandlerReadTimeoutDelegate(ChangeBaudrate);
                StateHandlerParseError = new ParseErrorDelegate(this.HandleParseError);
            }

            //First potential port
            m_Comm.Open(PortName, m_nBaudrateUSB, m_strNewLine, Handshake.None);
        }

        /// <summary>
        /// When connected, sends remote OFF, and the disconnect completes only when that response
        /// is polled. Otherwise it disconnects immediately.
        /// </summary>
        private void Disconnect( bool RespQueueOverflow)
        {
            if (m_fConnected)
            {
                CSetRemoteCmd SetRemoteCmd = new CSetRemoteCmd();
                SetRemoteCmd.RemoteState = NBMConstants.teNBM.OFF;

                // The overflow variant uses a handler that also raises ResponseQueueOverflow after
                // disconnecting.
                if (RespQueueOverflow == true)
                {
                    SetRemoteCmd.ResponseHandler = new ResponseHandlerDelegate(this.HandleSetRemoteOFFRespQueueOverflow);
                }
                else
                {
                    SetRemoteCmd.ResponseHandler = new ResponseHandlerDelegate(this.HandleSetRemoteOFF);
                }

                // Enqueued directly on the layer, bypassing EnqueueCmd, so a group lock cannot
                // block it.
                m_Comm.CmdQueue.Enqueue(SetRemoteCmd);
                //give the logger some time to get all the data from the queue
                System.Threading.Thread.Sleep(30);
            }
            else
            {
                OnDisconnected();
            }
        }

        public void Disconnect()
        {
            this.Disconnect(false);
        }

        public bool IsCmdQueueLocked
        {
            get
            {
                return (this.m_nActualCmdGroupID != NoCmdGroupID);
            }
        }

        /// <summary>
        /// Fails whenever any group holds the lock, including the same ID, so locking is not
        /// re-entrant.
        /// </summary>
        public bool LockCmdQueue(int CmdGroupID)
        {
            if (this.m_nActualCmdGroupID != NoCmdGroupID)
            {
                return false;
            }
            else
            {
                this.m_nActualCmdGroupID = CmdGroupID;
                return true;
            }
        }

        /// <summary>
        /// Unlocking an unlocked queue reports success. A different ID fails and leaves the lock in
        /// place.
        /// </summary>
        public bool UnlockCmdQueue(int CmdGroupID)
        {
            if (this.m_nActualCmdGroupID == NoCmdGroupID) //The Queue is not locked
            {
                return true;
            }
            else if (this.m_nActualCmdGroupID == CmdGroupID) //The Cmd is in the actual Group
            {
                this.m_nActualCmdGroupID = NoCmdGroupID;
                return true;
            }
            else //The queue will be locked over the actual group id
            {
                return false;
            }
        }

        /// <summary>
        /// When locked, only the owning group's commands pass. The command is also rejected when it
        /// is null or the manager is not fully connected, which includes the whole connection
        /// sequence.
        /// </summary>
        public bool EnqueueCmd(int CmdGroupID, CCommand Cmd)
        {
            if (this.m_nActualCmdGroupID != NoCmdGroupID) // The queue ist locked
            {
                if (CmdGroupID != this.m_nActualCmdGroupID) //The Cmd is not in the actual group
                {
                    return false;
                }
            }

            if (m_fConnected && Cmd != null)
            {
                this.m_Comm.CmdQueue.Enqueue(Cmd);
                return true;
            }

            return false;
        }

        /// <summary>
        /// Reads the updater banner and strips three fixed phrases to isolate the index. "NBM Big
        /// Unit - 2 Firmware updater initialized" leaves "2  ", which int.Parse accepts as 2
        /// because surrounding whitespace is allowed. An empty reply returns -1 immediately. Any
        /// leftover non-numeric text makes int.Parse throw, which is traced as 0114 and returns -1.
        /// </summary>
        public int ReadFirmwareUpdaterIndex()
        {
            string sResp = m_Comm.ReadStringWithTimeout(250);

            if (sResp == string.Empty)
            {
                return -1;
            }

            string sIndex;
            int nIndex;

            try
            {
                sIndex = sResp.Replace("NBM Big Unit - ", String.Empty);
                sIndex = sIndex.Replace("Firmware updater", String.Empty);
                sIndex = sIndex.Replace("initialized", String.Empty);
                nIndex = int.Parse(sIndex);
            }
            catch
            {
                Trace.WriteLine("0114");
                Trace.Flush();
                return -1;
            }

            Trace.WriteLine("Switched to FW Updater: " + nIndex);
            Trace.Flush();

            //Read device type: e.g. 50B
            //send anything, the firmware updater just returns a string like "NBM 50B"
            int i = 0;

            // At most two attempts. The reply only has to arrive and is not used afterwards.
            do
            {
                m_Comm.Write(@"@;");
                sResp = m_Comm.ReadStringWithTimeout(250);
                i++;
            }
            while (sResp == string.Empty && i < 2);

            return nIndex;
        }

        /// <summary>
        /// Marks the manager disconnected with the port kept open, then clears stale input before
        /// sending the switch command. Because the flags are cleared first, EnqueueCmd rejects
        /// further commands.
        /// </summary>
        public void SwitchToFirmwareUpdater()
        {
            if (m_fConnected)
            {
                OnDisconnected(true);
                m_Comm.DiscardInBuffer();
                m_Comm.Write(@"UPDATE_FW;");
            }
        }

        /// <summary>
        /// Same index parsing as ReadFirmwareUpdaterIndex, but it first sends "S;" and waits up to
        /// 500 for the banner. It returns -1 when the port is closed or the reply does not parse
        /// (trace 0115); an empty reply also fails int.Parse.
        /// </summary>
        public int SwitchFirmwareUpdater()
        {
            if (m_Comm.IsOpen)
            {
                m_Comm.DiscardInBuffer();
                m_Comm.Write(@"S;");
                string sResp = m_Comm.ReadStringWithTimeout(500);

                string sIndex;
                int nIndex;

                try
                {
                    sIndex = sResp.Replace("NBM Big Unit - ", String.Empty);
                    sIndex = sIndex.Replace("Firmware updater", String.Empty);
                    sIndex = sIndex.Replace("initialized", String.Empty);
                    nIndex = int.Parse(sIndex);
                }
                catch
                {
                    Trace.WriteLine("0115");
                    Trace.Flush();
                    return -1;
                }

                Trace.WriteLine("FW Updater switched: " + nIndex);
                Trace.Flush();

                //Read device type: e.g. 50B
                //send anything, the firmware updater just returns a string like "NBM 50B"
                int i = 0;

                do
                {
                    m_Comm.Write(@"@;");
                    sResp = m_Comm.ReadStringWithTimeout(250);
                    i++;
                }
                while (sResp == string.Empty && i < 2);


                return nIndex;
            }

            return -1;
        }

        /// <summary>
        /// Disconnect runs even when the port is closed. If the manager is not connected at that
        /// point, it closes the port and raises Disconnected immediately.
        /// </summary>
        public void StartFirmware()
        {
            if (m_Comm.IsOpen)
            {
                m_Comm.Write(@"E;");
                Trace.WriteLine("FW started");
                Trace.Flush();
            }

            Disconnect();
        }

        /// <summary>
        /// The timeout handler is swapped to HandleReadTimeout before the transfer starts, so a
        /// timeout during the transfer disconnects and raises ReadTimeout. Progress and the outcome
        /// arrive as XMODEM1K status entries.
        /// </summary>
        public void UpdateFirmware(Stream SourceStream, int Timeout)
        {
            if (m_Comm.IsOpen)
            {
                this.StateHandlerReadTimeout = new StateHandlerReadTimeoutDelegate(HandleReadTimeout);

                m_Comm.Write(@"F;");
                Trace.WriteLine("FW update started");
                Trace.Flush();
                m_Comm.SendStreamXModem1k(SourceStream, Timeout);
            }
        }

        public void AbortUpdateFirmware()
        {
            m_Comm.AbortSendStreamXModem1k();
        }

        /// <summary>
        /// Same flow as UpdateFirmware, but with the "U;" command and a fixed timeout of 10000.
        /// </summary>
        public void UpdateFirmwareUpdater(Stream SourceStream)
        {
            if (m_Comm.IsOpen)
            {
                this.StateHandlerReadTimeout = new StateHandlerReadTimeoutDelegate(HandleReadTimeout);

                m_Comm.Write(@"U;");
                Trace.WriteLine("FW Updater update started");
                Trace.Flush();
                m_Comm.SendStreamXModem1k(SourceStream, 10000);
            }
        }

        public void AbortUpdateFirmwareUpdater()
        {
            m_Comm.AbortSendStreamXModem1k();
        }

        public void CloseUnderlyingCommLayer()
        {
            if (m_Comm.IsOpen)
            {
                m_Comm.Close();
            }
        }

        /// <summary>
        /// Just before each handler runs, the current firmware version and parse-error handler are
        /// attached to the response. Handlers may enqueue follow-up commands, which is how the
        /// connection chain advances. Responses without a handler are dropped.
        /// </summary>
        private void PollRespQueue()
        {
            while (m_Comm.RespQueue.Count > 0)
            {
                CResponse Response = m_Comm.RespQueue.Dequeue();

                if (Response.ResponseHandler != null)
                {
                    Response.FirmwareVersion = m_FirmwareVersion;
                    Response.ParseErrorHandler = this.StateHandlerParseError;
                    Response.ResponseHandler(Response);
                }
            }
        }

        /// <summary>
        /// Several statuses go through the state-handler delegates, so the same status means
        /// different things depending on the connection phase. Statuses without a case are ignored.
        /// </summary>
        private void PollStatusQueue()
        {
            while (m_Comm.StatusQueue.Count > 0)
            {
                teStatus Status = m_Comm.StatusQueue.Dequeue();

                switch (Status)
                {
                    case teStatus.RESP_QUEUE_OVERFLOW:
                        // Pending responses are discarded before the remote-OFF is queued, so
                        // stale replies are not dispatched after the overflow.
                        this.m_Comm.RespQueue.Clear();
                        Disconnect(true);
                        break;

                    case teStatus.READ_TIMEOUT:
                        StateHandlerReadTimeout();
                        break;

                    case teStatus.PORT_OPENED:
                        {
                            // First step of the connection chain. The empty command's reply,
                            // whatever its content, leads to HandleEmtpyCommand.
                            CEmptyCommand EmptyCommand = new CEmptyCommand();
                            EmptyCommand.ReadTimeout = m_nConnectReadTimeout;
                            EmptyCommand.ResponseHandler = new ResponseHandlerDelegate(HandleEmtpyCommand);
                            m_Comm.CmdQueue.Enqueue(EmptyCommand);
                        }
                        break;

                    case teStatus.PORT_IN_USE:
                        StateHandlerPortInUse();
                        break;

                    case teStatus.PORT_OPEN_ERROR:
                        StateHandlerPortError();
                        break;

                    case teStatus.PORT_IO_ERROR:
                        StateHandlerPortError();
                        break;

                    case teStatus.XMODEM1K_BLOCK_SENT:
                        if (StreamTransferBlockSent != null)
                        {
                            StreamTransferBlockSent(this, BlockSentEventArgs.Instance);
                        }
                        break;

                    case teStatus.XMODEM1K_USER_ABORT:
                        Trace.WriteLine("XModem User Abort");
                        Trace.Flush();

                        if (StreamTransferUserAborted != null)
                        {
                            StreamTransferUserAborted(this, EventArgs.Empty);
                        }
                        break;

                    case teStatus.XMODEM1K_FINISHED:
                        Trace.WriteLine("XModem finished");
                        Trace.Flush();

                        if (StreamTransferFinished != null)
                        {
                            StreamTransferFinished(this, EventArgs.Empty);
                        }
                        break;

                    case teStatus.XMODEM1K_RECEIVER_ABORT:
                        Trace.WriteLine("XModem Rx Abort");
                        Trace.Flush();

                        if (StreamTransferReceiverAborted != null)
                        {
                            StreamTransferReceiverAborted(this, EventArgs.Empty);
                        }
                        break;
                }
            }
        }

        private void PollTxStringQueue()
        {
            while (this.m_Comm.TxStringQueue.Count > 0)
            {
                String TxString = this.m_Comm.TxStringQueue.Dequeue();

                if (this.CommandSent != null)
                {
                    CommandSentEventArgs e = new CommandSentEventArgs(TxString);
                    this.CommandSent(this, e);
                }
            }
        }

        public void PollQueues()
        {
            // Responses are handled first, then statuses, then the sent-string notifications.
            PollRespQueue();
            PollStatusQueue();
            PollTxStringQueue();
        }

        /// <summary>
        /// After connection or updater detection, a port error, timeout or parse error no longer
        /// triggers a retry. Each one disconnects and raises its event.
        /// </summary>
        private void SwitchStateHandlersConnected()
        {
            /* switch state handlers*/
            StateHandlerPortError = new StateHandlerPortErrorDelegate(HandlePortError);
            StateHandlerReadTimeout = new StateHandlerReadTimeoutDelegate(HandleReadTimeout);
            StateHandlerParseError = new ParseErrorDelegate(this.HandleParseError);
        }

        private void OnConnected()
        {
            m_fConnecting = false;
            m_fConnected = true;
            SwitchStateHandlersConnected();

            if (Connected != null)
            {
                // Reports the port at the current scan index, which is the one that answered the
                // probe chain.
                ConnectedEventArgs e = new ConnectedEventArgs(m_astrPortNames[m_nPortNamesIndex], m_FWUpdaterVersion);
                Connected(this, e);
            }
        }

        private void OnDisconnected()
        {
            this.OnDisconnected(false);
        }

        /// <summary>
        /// True keeps the port open for the firmware updater, and false closes it. Either way the
        /// flags are reset and Disconnected is raised.
        /// </summary>
        private void OnDisconnected(bool SwitchedToFWUpdater)
        {
            if (SwitchedToFWUpdater == false)
            {
                m_Comm.Close();
            }

            m_fConnecting = false;
            m_fConnected = false;

            if (Disconnected != null)
            {
                Disconnected(this, new DisconnectedEventArgs(SwitchedToFWUpdater));
            }
        }

        private void HandleEmtpyCommand(CResponse Resp)
        {
            // The empty command's reply is not inspected, and any reply moves the chain on to
            // stopping the measurement.
            CCommand MeasStopCommand = new CMeasurementStopCIBCmd();
            MeasStopCommand.ReadTimeout = m_nConnectReadTimeout;
            MeasStopCommand.ResponseHandler = new ResponseHandlerDelegate(HandleMeasStopCIB);
            m_Comm.CmdQueue.Enqueue(MeasStopCommand);
        }

        private void HandleMeasStopCIB(CResponse Resp)
        {
            CCommand BootCommand = new CGetBootloaderCmd();
            BootCommand.ReadTimeout = m_nConnectReadTimeout;
            BootCommand.ResponseHandler = new ResponseHandlerDelegate(HandleBootloaderCommand);
            m_Comm.CmdQueue.Enqueue(BootCommand);
        }

        private void HandleBootloaderCommand(CResponse Resp)
        {
            CBootloaderResp BootResponse = (CBootloaderResp) Resp;

            // An unparsed reply stops here without queuing anything, so the connection sequence
            // does not advance from this handler.
            if (!BootResponse.SuccessfullyParsed)
            {
                return;
            }

            // With the bootloader active, the port stays open but the manager is marked
            // disconnected. The post-connection handlers are installed only when
            // FirmwareUpdaterDetected has subscribers, just before it is raised.
            if (BootResponse.Bootloader == NBMConstants.teNBM.yes)
            {
                Trace.WriteLine("BL detected");
                Trace.Flush();
                OnDisconnected(true);

                if (FirmwareUpdaterDetected != null)
                {
                    SwitchStateHandlersConnected();
                    FirmwareUpdaterDetected(this, new FirmwareUpdaterDetectedEventArgs(BootResponse.FirmwareUpdaterVersion, BootResponse.DeviceType));
                }
            }
            else
            {
                Trace.WriteLine("FW detected");
                Trace.Flush();
                m_FWUpdaterVersion = BootResponse.FirmwareUpdaterVersion;

                CCommand GetRemoteCommand = new CGetRemoteCmd();
                GetRemoteCommand.ReadTimeout = m_nConnectReadTimeout;
                GetRemoteCommand.ResponseHandler = new ResponseHandlerDelegate(HandleGetRemoteState);
                m_Comm.CmdQueue.Enqueue(GetRemoteCommand);
            }
        }

        private void HandleGetRemoteState(CResponse Resp)
        {
            CSetRemoteCmd SetRemoteCommand;

            // Both branches end in OnConnected. The GUI_FREEZE path is taken when remote mode is
            // already ON_FREEZE, and the SET_REMOTE path otherwise.
            if (((CEnumResp)Resp).eParam01 == NBMConstants.teNBM.ON_FREEZE)
            {
                CSetGUIFreezeCmd SetGUIFreezeParaIfRemoteOnCommand = new CSetGUIFreezeCmd();
                SetGUIFreezeParaIfRemoteOnCommand.GUIFreezeFunction = NBMConstants.teNBM.OFF.ToString();
                SetGUIFreezeParaIfRemoteOnCommand.ResponseHandler = new ResponseHandlerDelegate(HandleSetGUIFreezeParaIfRemoteOn);
                m_Comm.CmdQueue.Enqueue(SetGUIFreezeParaIfRemoteOnCommand);
            }
            else
            {
                SetRemoteCommand = new CSetRemoteCmd();
                SetRemoteCommand.RemoteState = NBMConstants.teNBM.ON_FREEZE;
                SetRemoteCommand.ResponseHandler = new ResponseHandlerDelegate(this.HandleSetRemoteON);
                m_Comm.CmdQueue.Enqueue(SetRemoteCommand);
            }
        }

        private void HandleSetGUIFreezeParaIfRemoteOn(CResponse Resp)
        {
            CErrorCodeResp RespObj = (CErrorCodeResp)Resp;

            // A nonzero error code is only traced (0161), and the connection completes regardless.
            if (RespObj.SuccessfullyParsed && RespObj.ErrorCode!= 0)
            {
                Trace.WriteLine("0161\t" + RespObj.ErrorCode.ToString());
                Trace.Flush();
            }

            OnConnected(); //GUI switch troubles-> doesn't matter because function is GUI_FREEZE (Saving in change saves)
        }

        private void HandleSetRemoteON(CResponse Resp)
        {
            // Completes the connection without checking the reply's content.
            OnConnected();
        }

        private void HandleSetRemoteOFF(CResponse Resp)
        {
            OnDisconnected();
        }

        private void HandleSetRemoteOFFRespQueueOverflow(CResponse Resp)
        {
            // Disconnects first, then notifies. ResponseQueueOverflow receives only the sender.
            OnDisconnected();

            if (ResponseQueueOverflow != null)
            {
                ResponseQueueOverflow(this);
            }
        }

        /// <summary>
        /// Last attempt in single-port mode: any further timeout or port error ends in
        /// OnNoDeviceFound.
        /// </summary>
        private void ChangeBaudrate()
        {
            //Next baudrate to last potential port
            StateHandlerReadTimeout = new StateHandlerReadTimeoutDelegate(OnNoDeviceFound);
            StateHandlerPortError = new StateHandlerPortErrorDelegate(OnNoDeviceFound);
            m_Comm.Open(m_astrPortNames[m_nPortNamesIndex], m_nBaudrateOpt, m_strNewLine, Handshake.None);
        }

        /// <summary>
        /// Auto-scan retry at the second baud rate. If it fails, ChangePort moves on to the next
        /// port.
        /// </summary>
        private void ChangeBaudrateAutoScan()
        {
            //Next baudrate to last potential port
            StateHandlerReadTimeout = new StateHandlerReadTimeoutDelegate(ChangePort);
            StateHandlerPortError = new StateHandlerPortErrorDelegate(ChangePort);
            m_Comm.Open(m_astrPortNames[m_nPortNamesIndex], m_nBaudrateOpt, m_strNewLine, Handshake.None);
        }        

        /// <summary>
        /// Worked trace for {COM3, COM4, COM3, COM1}: from index 0 it moves to 1 (COM4). The next
        /// call passes 2, which repeats element 0, and stops at 3 (COM1). The call after that
        /// reaches 4, the array length, and raises NoDeviceFound.
        /// </summary>
        private void ChangePort()
        {
            /* increment until value of element is different */
            do
            {
                m_nPortNamesIndex++;
            } while ((m_nPortNamesIndex < m_astrPortNames.Length) && (m_astrPortNames[m_nPortNamesIndex] == m_astrPortNames[0]));

            if (m_nPortNamesIndex < m_astrPortNames.Length)
            {
                // Each new port starts again at the USB rate, with the second rate as its retry.
                StateHandlerReadTimeout = new StateHandlerReadTimeoutDelegate(ChangeBaudrateAutoScan);
                StateHandlerPortError = new StateHandlerPortErrorDelegate(ChangeBaudrateAutoScan);
                m_Comm.Open(m_astrPortNames[m_nPortNamesIndex], m_nBaudrateUSB, m_strNewLine, Handshake.None);
            }
            else
            {
                OnNoDeviceFound();
            }
        }

        private void OnNoDeviceFound()
        {
            // Closes the port and resets the flags, raising Disconnected before NoDeviceFound.
            OnDisconnected(false);

            if (NoDeviceFound != null)
            {
                NoDeviceFound(this, EventArgs.Empty);
            }
        }

        private void HandleReadTimeout()
        {
            // Disconnected is raised before ReadTimeout, so subscribers see the state already
            // cleared.
            OnDisconnected();

            if (ReadTimeout != null)
            {
                ReadTimeout(this, EventArgs.Empty);
            }
        }

        private void HandlePortInUse()
        {
            // Used only in single-port mode. Auto-scan routes a busy port to ChangePort instead.
            OnDisconnected(false);

            if (PortInUse != null)
            {
                PortInUse(this, EventArgs.Empty);
            }
        }

        private void HandlePortError()
        {
            OnDisconnected();

            if (PortError != null)
            {
                PortError(this, EventArgs.Empty);
            }
        }

        private void HandleParseError()
        {
            OnDisconnected();
            string s;
            // Records the declaring type of the calling frame in the trace, tagged 0080.
            s = new System.Diagnostics.StackTrace().GetFrame(1).GetMethod().DeclaringType.ToString();
            Trace.WriteLine("0080\t" + s);
            Trace.Flush();

            if (ReadParseError != null)
            {
                ReadParseError(this, EventArgs.Empty);
            }
        }

    }//class CCommunicationManager


    //===  Eventhandler from CCommunicationManager

    public class ConnectedEventArgs : EventArgs
    {
        string m_strPortName;
        Version m_FWUpVersion;

        /// <summary>
        /// PortName is the port that answered, and FWUpVersion is the updater version read from the
        /// bootloader reply.
        /// </summary>
        public ConnectedEventArgs(string PortName, Version FWUpVersion)
        {
            m_strPortName = PortName;
            m_FWUpVersion = FWUpVersion;
        }

        public string PortName
        {
            get
            {
                return m_strPortName;
            }
        }

        public Version FirmwareUpdaterVersion
        {
            get
            {
                return m_FWUpVersion;
            }
        }
    }

    public class FirmwareUpdaterDetectedEventArgs : EventArgs
    {
        Version m_FWUpVersion;
        NBMConstants.teNBM m_eDeviceType;

        /// <summary>
        /// Built from the bootloader reply when the device answers in updater mode instead of
        /// normal firmware.
        /// </summary>
        public FirmwareUpdaterDetectedEventArgs(Version FWUpVersion, NBMConstants.teNBM DevType)
        {
            m_FWUpVersion = FWUpVersion;
            m_eDeviceType = DevType;
        }

        public Version FirmwareUpdaterVersion
        {
            get
            {
                return m_FWUpVersion;
            }
        }

        public NBMConstants.teNBM DeviceType
        {
            get
            {
                return m_eDeviceType;
            }
        }
    }

    public class CommandSentEventArgs : EventArgs
    {
        string m_strCommand;

        /// <summary>
        /// Holds one dequeued transmit string from the layer's TxStringQueue.
        /// </summary>
        public CommandSentEventArgs(string Command)
        {
            m_strCommand = Command;
        }

        public string CommandString
        {
            get
            {
                return m_strCommand;
            }
        }
    }

    public class DisconnectedEventArgs : EventArgs
    {
        bool m_fSwitchedToFWUpdater;

        /// <summary>
        /// True when the port was deliberately left open for the firmware updater, and false when
        /// it was closed.
        /// </summary>
        public DisconnectedEventArgs(bool SwitchedToFWUpdater)
        {
            m_fSwitchedToFWUpdater = SwitchedToFWUpdater;
        }

        public bool SwitchedToFirmwareUpdater
        {
            get
            {
                return m_fSwitchedToFWUpdater;
            }
        }
    }
    
    /// <summary>
    /// Lets a reply be split at commas even when quoted fields themselves contain commas.
    /// </summary>
    internal static class CResponseHelper
    {
        //Remove the quotes and replace each "," inside quotes by #'
        //Example: "52.259,0.145",-52.604 -> 52.259#'0.145,-52.604
        public static string ModifyStringsInResponse(string Response)
        {
            // Toggled by each double quote. An unmatched quote leaves the rest of the string
            // treated as quoted.
            bool fModify = false;
            StringBuilder sbResponse = new StringBuilder();

            for (int i = 0; i < Response.Length; i++)
            {
                // Quote characters themselves are never copied to the result.
                if (Response[i] == '"')
                {
                    if (fModify)
                    {
                        fModify = false;
                    }
                    else
                    {
                        fModify = true;
                    }
                }
                else if (Response[i] == ',')
                {
                    if (fModify)
                    {
                        sbResponse.Append("#'");
                    }
                    else
                    {
                        sbResponse.Append(',');
                    }
                }
                else
                {
                    sbResponse.Append(Response[i]);
                }
            }

            return sbResponse.ToString();
        }

        /// <summary>
        /// Turns the marker back into commas and trims. The quotes removed earlier are not
        /// restored.
        /// </summary>
        public static string GetUnmodifyedString(string s)
        {
            //"#'" -> ","
            return s.Replace("#'", ",").Trim();
        }

    }
}
