/*
 * Drives a serial Bluetooth dongle so a PC can open a link to a meter, discover nearby devices,
 * read and write the module's EEPROM settings, and pass meter commands through to the meter. Each
 * command method builds a byte frame, clears the port buffers, resets isscStatus to Non, sets
 * _isBeParse, sends the frame, and then polls isscStatus every few milliseconds until it sees a
 * wanted status, a failure status or its own time limit. The serial DataReceived handler runs on a
 * separate thread. It reads one packet, branches on packet type and event code, and calls a parser
 * that sets isscStatus and fills EEPData, macInfoList or RXCmd. All commands share isscStatus,
 * _isBeParse and those result fields, so only one command may be in flight at a time. ConnectMeter
 * runs btInit, linkConfiguration and linkSetup in that order, and linkConfiguration needs
 * connectMac or the constructor to have supplied a 12-hex-digit address.
 */
using System;
using System.Collections.Generic;
using System.IO.Ports;
using System.Threading;
using log4net;
using TeldaLor.PcLink.Exceptions;
using TeldaLor.PcLink.Meter;

namespace TeldaLor.PcLink.Connection
{
    public class ISSCDongleConnection : AbstractConnection
    {

        /// <summary>
        /// Used only to record caught exception messages at debug level; failures are otherwise
        /// reported to callers as false or null.
        /// </summary>
        private static readonly ILog log = LogManager.GetLogger(typeof(ISSCDongleConnection));
        /// <summary>
        /// The single port; command methods write to it while the DataReceived handler reads from
        /// it on another thread.
        /// </summary>
        private SerialPort serialPort;
        /// <summary>
        /// Expected to be exactly 12 hex digits. linkConfiguration slices it into six two-character
        /// pairs, and a shorter string throws inside its try, so the connect returns false.
        /// </summary>
        private string _mac = string.Empty;
        /// <summary>
        /// Filled only by the byte-array overload of CmdDiscoveryParse_0xC2; the list overload
        /// fills macInfoList instead.
        /// </summary>
        List<string> macList = new List<string>();
        /// <summary>
        /// Written by the parsers on the event thread and polled by the command loops. Each command
        /// resets it to Non before sending, so a status left over from an earlier command cannot
        /// end the new wait.
        /// </summary>
        private ISSCStatusEnum isscStatus;
        /// <summary>
        /// Decoded text of the last EEPROM read, read through EEPResult; readEEPROM clears it
        /// before sending.
        /// </summary>
        string EEPData;
        ModuleSettingEnum EEPSetting;
        /// <summary>
        /// The dongle is always driven at this fixed rate, 8 data bits, no parity, one stop bit.
        /// </summary>
        const int baudRate = 115200;
        /// <summary>
        /// Selects how the handler reads a 0x02 reply: as a raw byte list for bypass replies when
        /// true, or as one ReadExisting string for EEPROM replies when false. Only the ByPassSend
        /// methods set it, and they clear it on every exit path.
        /// </summary>
        bool isByPassCmd = false;
        /// <summary>
        /// Payload of the last bypass reply, holding exactly _bytesToRead bytes, or null when no
        /// matching reply was parsed.
        /// </summary>
        byte[] RXCmd;
        /// <summary>
        /// Set by discovery() when it sends; the handler measures its collection window from this
        /// moment, not from when the first report arrives.
        /// </summary>
        DateTime _discovery_beginTime;
        /// <summary>
        /// Tells the string form of ATCmdParse how to decode the value the module returns for the
        /// current read.
        /// </summary>
        ModuleSettingEnum _readSetting;
        /// <summary>
        /// Exact payload length a bypass reply must have; a reply of any other length leaves RXCmd
        /// null and isscStatus unchanged, so the sender times out.
        /// </summary>
        int _bytesToRead;
        /// <summary>
        /// Milliseconds slept after each raw byte of a bypass reply, giving the rest of the reply
        /// time to arrive before BytesToRead is checked again. The constructor replaces the default
        /// of 5 with cmdWaitTime.
        /// </summary>
        int _TDBusWaitTime = 5;

        /// <summary>
        /// Cleared and refilled each time a discovery report is parsed. getMacList returns this
        /// same list object, so a caller holding it sees the next discovery's contents.
        /// </summary>
        List<MacInfo> macInfoList = new List<MacInfo>();
        public string EEPResult { get { return EEPData; } }
        public List<MacInfo> getMacList { get { return macInfoList; } }
        /// <summary>
        /// Write-only; sets the address that the next ConnectMeter passes to linkConfiguration.
        /// </summary>
        public string connectMac { set { this._mac = value; } }

        /// <summary>
        /// In milliseconds. It is the limit of discovery()'s own wait, and it also sets the
        /// handler's collection window, which ends 200 ms earlier.
        /// </summary>
        int _discoveryTimeOut = 45000;
        public int DiscoveryTimeOut { get { return _discoveryTimeOut; } set { _discoveryTimeOut = value; } }
       
        /// <summary>
        /// Configures the port for 8N1 at 115200 with DTR off and a 5000 ms ReadTimeout, then opens
        /// it to prove the port can be opened. Any failure, including a null portName in ToUpper,
        /// is rethrown as CreateConnectionException. The finally block runs on success too, so the
        /// object is always returned with the port closed, and preDiscovery and ConnectMeter open
        /// it again.
        /// </summary>
        public ISSCDongleConnection(string portName, string mac, int cmdWaitTime) {
            try
            {
                _mac = mac;
                _TDBusWaitTime = cmdWaitTime;
                isscStatus = ISSCStatusEnum.Non;
                serialPort = new SerialPort(portName.ToUpper());
                // The handler is attached once here; closing the port in finally does not remove
                // the subscription, so later opens reuse it.
                serialPort.DataReceived += new SerialDataReceivedEventHandler(serialPort_DataReceived);
                serialPort.Parity = Parity.None;
                serialPort.StopBits = StopBits.One;
                serialPort.DataBits = 8;
                serialPort.ReadTimeout = 5000;
                serialPort.DtrEnable = false;
                serialPort.BaudRate = baudRate;
                if (serialPort.IsOpen) serialPort.Close();
                serialPort.Open();
            }
            catch (Exception e)
            {
                log.Debug("ISSCDongleConnection catch ::" + e.Message);
                throw new CreateConnectionException(e.Message);
            }
            finally {
                // Runs whether or not Open succeeded, leaving the port closed in both cases.
                if (serialPort != null && serialPort.IsOpen) serialPort.Close();
            }
        }

        /// <summary>
        /// Opens the port if needed, resets the module, and opens a link in discovery form (zero
        /// parameters). It skips linkConfiguration, so no meter address is needed. The &amp;&amp;
        /// short-circuits, so linkSetup runs only when btInit returned true, and any exception
        /// yields false.
        /// </summary>
        public bool preDiscovery() {
            bool result = false;
            try
            {
                if(serialPort!=null){
                    if(!serialPort.IsOpen) serialPort.Open();
                    if (btInit() && linkSetup(true)) result = true;
                }
            }
            catch (Exception e)
            {
                log.Debug("ISSC ConnectMeter catch ::" + e.Message);
            }
            return result;
        }

        /// <summary>
        /// The order matters: btInit resets the module, linkConfiguration gives it the meter's
        /// address, and linkSetup(false) opens the link and waits for ConnectSuccess. The first
        /// step that returns false skips the rest, and exceptions are logged and turned into false.
        /// </summary>
        public override bool ConnectMeter()
        {
            bool result = false;
            try
            {
                if (serialPort != null)
                {
                    if (!serialPort.IsOpen) serialPort.Open();
                    if (btInit() && linkConfiguration() && linkSetup(false)) result = true;
                }
            }
            catch (Exception e)
            {
                log.Debug("ISSC ConnectMeter catch ::" + e.Message);
            }
            return result;
        }

        public override void DisconnectMeter()
        {
            throw new NotImplementedException();
        }

        /// <summary>
        /// linkTerminate is sent while the port is still open; its failures are swallowed, so the
        /// close and dispose always run. After Dispose the same object cannot reopen the port.
        /// </summary>
        public override void DisconnectBluetooth()
        {
            linkTerminate();
            serialPort.Close();
            serialPort.Dispose();
        }

        /// <summary>
        /// Every command calls this just before sending, so leftover bytes from an earlier reply,
        /// or bytes ignored while _isBeParse was false, are not parsed as the new command's answer.
        /// </summary>
        protected override void ClearIOBuffer()
        {
            serialPort.DiscardInBuffer();
            serialPort.DiscardOutBuffer();
        }

        [Obsolete("not support this method", true)]
        public override void Send(string txCmd)
        {
            throw new NotImplementedException();
        }

        /// <summary>
        /// Write errors are logged and swallowed. The calling command sees such a failure only as a
        /// timeout in its wait loop.
        /// </summary>
        public override void Send(byte[] txCmd)
        {
            try
            {
                serialPort.Write(txCmd, 0, txCmd.Length);
            }
            catch (Exception e)
            {
                log.Debug("Send::" + e.Message);
            }
        }

        [Obsolete("not support this method", true)]
        public override String Receive()
        {
            throw new NotImplementedException();
        }

        public override byte[] Receive(int rxCmdLength)
        {
            // RxTimeoutInMs is not declared in this class and must come from the base class.
            return Receive(rxCmdLength, RxTimeoutInMs);
        }

        /// <summary>
        /// Reads nothing from the port. It only waits for the event thread to report ATCmdSuccess,
        /// then returns a new array of rxCmdLength bytes that this method never fills. It does not
        /// reset isscStatus first, so a success status left by an earlier command returns at once.
        /// TimeoutException is not caught here.
        /// </summary>
        public override byte[] Receive(int rxCmdLength, int rxTimeoutInMS)
        {
            byte[] bytes = new byte[rxCmdLength];

            DateTime beginTime = DateTime.Now;
            while (true)
            {
                if (isscStatus == ISSCStatusEnum.ATCmdSuccess)
                {

                    break;
                }
                if ((DateTime.Now - beginTime).TotalMilliseconds > (rxTimeoutInMS))
                {
                    throw new TimeoutException("timeout happen / process time(millisec) : " + (DateTime.Now - beginTime).TotalMilliseconds);
                }
                Thread.Sleep(1);
            }
            return bytes;
        }

        /// <summary>
        /// Sends a Set Device Configuration command carrying the meter address. CommandSuccess
        /// gives true and either disconnect notification gives false. The 10000 ms timeout throws,
        /// is caught below, and also gives false, as does a malformed _mac.
        /// </summary>
        bool linkConfiguration()
        {
            byte[] retByte=new byte[11];
            DateTime beginTime;
            bool result=false;
            Console.WriteLine("linkConfiguration Start");
            try
            {
                retByte[0]=0x01;//HCI_CMD_packet
                retByte[1]=0x10;//Command Name - ISSC Set Device Configuration
                retByte[2]=0xfd;//Vendor specific Opcode Group Field
                // 0x07 counts the parameter bytes that follow: one value byte and six address
                // bytes, filling indices 4 to 10.
                retByte[3]=0x07;//parameter byte -> 0 to 255 375                
                retByte[4]=0x14;//Value - Connection Parameter
                //*****ReverseString*****
                retByte[5]=Convert.ToByte(_mac.Substring(10,2),16);
                retByte[6]=Convert.ToByte(_mac.Substring(8,2),16);
                retByte[7]=Convert.ToByte(_mac.Substring(6,2),16);
                retByte[8]=Convert.ToByte(_mac.Substring(4,2),16);
                retByte[9]=Convert.ToByte(_mac.Substring(2,2),16);
                retByte[10]=Convert.ToByte(_mac.Substring(0,2),16);

                ClearIOBuffer();
                isscStatus=ISSCStatusEnum.Non;
                beginTime = DateTime.Now;                
                // Parsing is switched on just before Send, so the handler ignores bytes that
                // arrive when no command is waiting; every exit from the loop switches it off
                // again.
                _isBeParse = true;
                Send(retByte);
                while (true)
                {
                    if (isscStatus == ISSCStatusEnum.CommandSuccess)
                    {
                        _isBeParse = false;
                        result = true;
                        break;
                    }
                    if (isscStatus == ISSCStatusEnum.DisconnectByUser || isscStatus == ISSCStatusEnum.DisconnectByTimeout)
                    {
                        _isBeParse = false;
                        result = false;
                        break;
                    }
                    if ((DateTime.Now - beginTime).TotalMilliseconds > (10000))
                    {
                        _isBeParse = false;
                        Console.WriteLine("linkConfiguration TimeoutException");
                        throw new TimeoutException("linkConfiguration timeout happen / process time(millisec) : " + (DateTime.Now - beginTime).TotalMilliseconds);
                    }
                    Thread.Sleep(1);
                }
            }
            catch (Exception e)
            {
                Console.WriteLine("linkConfiguration::" + e.Message);
                log.Debug("linkConfiguration::" + e.Message);
            }
            return result;
        }

        /// <summary>
        /// Sends a command with no parameters (0x00 parameter count) and waits up to 1000 ms for
        /// CommandSuccess or DisconnectByUser. The catch also clears _isBeParse because the timeout
        /// exception skips the loop's exits. The 1000 ms sleep at the end runs on success and
        /// failure alike, so every call takes at least about a second.
        /// </summary>
        public bool btInit()
        {
            byte[] retByte = new byte[4];
            DateTime beginTime;
            bool result = false;
            Console.WriteLine("btInit Start");
            try
            {
                retByte[0] = 0x01;//HCI_CMD_packet
                retByte[1] = 0x24;//Command Name - HCI_Reset
                retByte[2] = 0xfd;//Vendor specific Opcode Group Field
                retByte[3] = 0x00;//parameter byte -> 0

                ClearIOBuffer();
                isscStatus = ISSCStatusEnum.Non;
                beginTime = DateTime.Now;
                _isBeParse = true;
                Send(retByte);
                while (true)
                {
                    // A DisconnectByUser notification also counts as success, so a reset that
                    // closes an open link still ends the wait with true.
                    if (isscStatus == ISSCStatusEnum.CommandSuccess || isscStatus == ISSCStatusEnum.DisconnectByUser)
                    {
                        _isBeParse = false;
                        result = true;
                        break;
                    }
                    if ((DateTime.Now - beginTime).TotalMilliseconds > (1000))
                    {
                        _isBeParse = false;
                        Console.WriteLine("btInit timeout");
                        throw new TimeoutException("btInit timeout happen / process time(millisec) : " + (DateTime.Now - beginTime).TotalMilliseconds);
                    }
                    Thread.Sleep(3);
                }
            }
            catch (Exception e)
            {
                _isBeParse = false;
                log.Debug("btInit::" + e.Message);
            }
            Thread.Sleep(1000);
            return result;
        }

        /// <summary>
        /// Opens a link, with two zero parameters for discovery or 0x1f 0x10 for a meter
        /// connection. It waits up to 20000 ms, the longest of the connect steps.
        /// </summary>
        public bool linkSetup(bool isDiscovery)
        {
            byte[] retByte = new byte[6];
            DateTime beginTime;
            bool result = false;
            Console.WriteLine("linkSetup Start");
            try
            {
                retByte[0] = 0x01;//HCI_CMD_packet
                retByte[1] = 0x11;//Command Name - ISSC Open PS Link
                retByte[2] = 0xfd;//Vendor specific Opcode Group Field
                retByte[3] = 0x02;//parameter byte -> 0 to 255 375
                if (isDiscovery)
                {
                    retByte[4] = 0x00;
                    retByte[5] = 0x00;
                }
                else
                {
                    retByte[4] = 0x1f;
                    retByte[5] = 0x10;
                }
                ClearIOBuffer();
                isscStatus = ISSCStatusEnum.Non;
                beginTime = DateTime.Now;
                _isBeParse = true;
                Send(retByte);
                while (true)
                {
                    if (isscStatus == ISSCStatusEnum.ConnectSuccess)
                    {
                        _isBeParse = false;
                        result = true;
                        break;
                    }
                    // ConnectTimeout is not in this list, so after that notification the loop
                    // keeps waiting for another status or the 20 s limit.
                    if (isscStatus == ISSCStatusEnum.ConnectFail || isscStatus==ISSCStatusEnum.DisconnectByTimeout || isscStatus == ISSCStatusEnum.DisconnectByUser)
                    {
                        _isBeParse = false;
                        result = false;
                        break;
                    }
                    if ((DateTime.Now - beginTime).TotalMilliseconds > (20000))
                    {
                        _isBeParse = false;
                        throw new TimeoutException("linkSetup timeout happen / process time(millisec) : " + (DateTime.Now - beginTime).TotalMilliseconds);
                    }
                    Thread.Sleep(1);
                }
            }
            catch (Exception e)
            {
                Console.WriteLine(e.Message);
                log.Debug("linkSetup::" + e.Message);
            }
            return result;
        }

        /// <summary>
        /// Sends Close PS Link with one zero parameter. Either disconnect notification counts as
        /// success, and the 10000 ms timeout is caught and returns false.
        /// </summary>
        public bool linkTerminate()
        {
            byte[] retByte = new byte[5]; ;
            DateTime beginTime;
            bool result = false;
            Console.WriteLine("linkTerminate Start");
            try
            {
                retByte[0] = 0x01;//HCI_CMD_packet
                retByte[1] = 0x13;//Command Name - ISSC Close PS Link
                retByte[2] = 0xfd;//Vendor specific Opcode Group Field
                retByte[3] = 0x01;//parameter byte -> 0 to 255 375
                retByte[4] = 0x00;
                ClearIOBuffer();
                isscStatus = ISSCStatusEnum.Non;
                beginTime = DateTime.Now;
                _isBeParse = true;
                Send(retByte);
                while (true)
                {
                    if (isscStatus == ISSCStatusEnum.DisconnectByUser|| isscStatus == ISSCStatusEnum.DisconnectByTimeout)
                    {
                        _isBeParse = false;
                        result = true;
                        break;
                    }
                    if ((DateTime.Now - beginTime).TotalMilliseconds > (10000))
                    {
                        _isBeParse = false;
                        throw new TimeoutException("timeout happen / process time(millisec) : " + (DateTime.Now - beginTime).TotalMilliseconds);
                    }
                    Thread.Sleep(1);
                }
            }
            catch (Exception e)
            {
                log.Debug("linkTerminate::" + e.Message);
            }
            return result;
        }

        /// <summary>
        /// Sends a Set Device Configuration command with value 0x12 and twelve fixed configuration
        /// bytes, then waits up to 10000 ms for CommandSuccess. A CommandFail reply is not checked,
        /// so it ends only by timeout.
        /// </summary>
        bool Filter()
        {
            byte[] retByte = new byte[18]; ;
            DateTime beginTime;
            bool result = false;
            Console.WriteLine("Filter Start");
            try
            {
                retByte[0] = 0x01;//HCI_CMD_packet
                retByte[1] = 0x10;//Command Name - ISSC Set Device Configuration
                retByte[2] = 0xfd;//Vendor specific Opcode Group Field
                // 0x0d is 13 parameter bytes: the value byte at index 4 plus indices 5 to 17.
                retByte[3] = 0x0d;//parameter byte -> 0 to 255 375 13
                retByte[4] = 0x12;//Value - Discovery Filter Configuration 12
                retByte[5] = 0x00;
                retByte[6] = 0x00;
                retByte[7] = 0x00;
                retByte[8] = 0x67;
                retByte[9] = 0x11;//00010001
                retByte[10] = 0x00;//Internal Error 00000000
                retByte[11] = 0x00;//Hardware Failure 00000000
                retByte[12] = 0x00;
                retByte[13] = 0x00;
                retByte[14] = 0x00;
                retByte[15] = 0xff;
                retByte[16] = 0xff;
                retByte[17] = 0xff;
                ClearIOBuffer();
                isscStatus = ISSCStatusEnum.Non;
                beginTime = DateTime.Now;
                _isBeParse = true;
                Send(retByte);
                while (true)
                {
                    if (isscStatus == ISSCStatusEnum.CommandSuccess)
                    {
                        _isBeParse = false;
                        result = true;
                        break;
                    }
                    if ((DateTime.Now - beginTime).TotalMilliseconds > (10000))
                    {
                        _isBeParse = false;
                        throw new TimeoutException("timeout happen / process time(millisec) : " + (DateTime.Now - beginTime).TotalMilliseconds);
                    }
                    Thread.Sleep(1);
                }
            }
            catch (Exception e)
            {
                log.Debug("Filter::" + e.Message);
            }
            return result;
        }

        /// <summary>
        /// Starts discovery in operation mode 0x02 and records _discovery_beginTime for the
        /// handler. The handler then collects report bytes until 200 ms before DiscoveryTimeOut and
        /// parses them, and this loop's own limit is the full DiscoveryTimeOut, which leaves those
        /// last 200 ms for parsing. DiscoverySuccess is set only when at least one device was
        /// parsed, so a discovery that finds nothing returns false after the timeout.
        /// </summary>
        public bool discovery()
        {
            byte[] retByte = new byte[9];
            DateTime beginTime;
            bool result = false;
            Console.WriteLine("discovery Start");
            try
            {
                retByte[0] = 0x01;//HCI_CMD_packet
                retByte[1] = 0x12;//Command Name - ISSC Read Discovery Result Flash
                retByte[2] = 0xfd;//Vendor specific Opcode Group Field
                retByte[3] = 0x05;//parameter byte -> 0 to 255 375
                retByte[4] = 0x02;//Operation Mode
                retByte[5] = 0x00;//Delta Period delta = 10 ms(LSB)
                retByte[6] = 0x00;//Delta Period delta = 10 ms(MSB)
                retByte[7] = 0x01;//Max Device to report(LSB)
                retByte[8] = 0x00;//Max Device to report(MSB)					
                ClearIOBuffer();
                isscStatus = ISSCStatusEnum.Non;
                beginTime = DateTime.Now;
                // This must be set before Send, because a report can arrive and the handler can
                // start its window before this line would otherwise run.
                _discovery_beginTime = DateTime.Now;
                _isBeParse = true;
                Send(retByte);
                while (true)
                {
                    if (isscStatus == ISSCStatusEnum.DiscoverySuccess)
                    {
                        _isBeParse = false;
                        result = true;
                        break;
                    }
                    if ((DateTime.Now - beginTime).TotalMilliseconds > _discoveryTimeOut)
                    {
                        _isBeParse = false;
                        throw new TimeoutException("timeout happen / process time(millisec) : " + (DateTime.Now - beginTime).TotalMilliseconds);
                    }
                    Thread.Sleep(1);
                }
            }
            catch (Exception e)
            {
                log.Debug("discovery::" + e.Message);
            }
            return result;
        }

        /// <summary>
        /// Sends the same command with operation mode 0x00 and waits for DisconnectByUser or
        /// CommandSuccess. Its 45000 ms limit is fixed and does not follow DiscoveryTimeOut.
        /// </summary>
        public bool stopDiscovery()
        {
            byte[] retByte = new byte[9];
            DateTime beginTime;
            bool result = false;
            Console.WriteLine("stopDiscovery Start");
            try
            {
                retByte[0] = 0x01;//HCI_CMD_packet
                retByte[1] = 0x12;//Command Name - ISSC Read Discovery Result Flash
                retByte[2] = 0xfd;//Vendor specific Opcode Group Field
                retByte[3] = 0x05;//parameter byte -> 0 to 255 375
                retByte[4] = 0x00;//Operation Mode
                retByte[5] = 0x00;//Delta Period delta = 10 ms(LSB)
                retByte[6] = 0x00;//Delta Period delta = 10 ms(MSB)
                retByte[7] = 0x01;//Max Device to report(LSB)
                retByte[8] = 0x00;//Max Device to report(MSB)					
                ClearIOBuffer();
                beginTime = DateTime.Now;
                isscStatus = ISSCStatusEnum.Non;
                _isBeParse = true;
                Send(retByte);
                while (true)
                {
                    if (isscStatus == ISSCStatusEnum.DisconnectByUser || isscStatus == ISSCStatusEnum.CommandSuccess)
                    {
                        _isBeParse = false;
                        result = true;
                        break;
                    }
                    if ((DateTime.Now - beginTime).TotalMilliseconds > (45000))
                    {
                        _isBeParse = false;
                        throw new TimeoutException("timeout happen / process time(millisec) : " + (DateTime.Now - beginTime).TotalMilliseconds);
                    }
                    Thread.Sleep(1);
                }
            }
            catch (Exception e)
            {
                log.Debug("stopDiscovery::" + e.Message);
            }
            return result;
        }

        /// <summary>
        /// Gate for the handler. While it is false, incoming bytes stay in the input buffer until
        /// the next command's ClearIOBuffer discards them.
        /// </summary>
        bool _isBeParse = false;
        /// <summary>
        /// Handles one packet per call. An event packet (0x04) is read as event code, one length
        /// byte and that many data bytes. A reply packet (0x02) goes to ATCmdParse. For any other
        /// type only the type byte is consumed. Each ReadByte can block up to the 5000 ms
        /// ReadTimeout, and its TimeoutException is caught below.
        /// </summary>
        void serialPort_DataReceived(object obj, SerialDataReceivedEventArgs e)
        {
            try
            {
                if (_isBeParse)
                {
                    byte packetType = (byte)serialPort.ReadByte();
                    Console.WriteLine("packetType::" + packetType);
                    switch (packetType)
                    {
                        case 0x04:
                            byte eventCode = (byte)serialPort.ReadByte();
                            Thread.Sleep(1);
                            Console.WriteLine("eventCode::" + eventCode.ToString("X2"));
                            // A length of 0 gives an empty array. The 0xC0 and 0xC1 parsers then
                            // index byte 1 and throw, and the outer catch absorbs this without
                            // changing isscStatus.
                            int dataLength = (byte)serialPort.ReadByte();
                            Thread.Sleep(1);
                            byte[] data = new byte[dataLength];
                            for (int i = 0; i < dataLength; i++)
                            {
                                data[i] = (byte)serialPort.ReadByte();
                                Thread.Sleep(1);
                            }
                            switch (eventCode)
                            {
                                case 0xc0:                                
                                    CmdCompleteParse_0xC0(data);
                                    break;
                                case 0xc1:
                                    CmdLinkNotificationParse_0xC1(data);
                                    break;
                                case 0xc2:
                                    // The header bytes are put back in front because the list
                                    // parser finds each device record by its 04 C2 2A header.
                                    List<byte> discoveryData = new List<byte>(new byte[] { 0x04, eventCode, (byte)dataLength });
                                    discoveryData.AddRange(data);
                                    // For a discovery report the handler keeps reading raw bytes until
                                    // 200 ms before the discovery deadline. With the default 45000 ms,
                                    // it collects until 44800 ms after discovery() started. The event
                                    // thread is held that whole time. The first event's header and
                                    // data, already read above, lead the list, so a device in the first
                                    // event reaches the list parser too.
                                    while ((DateTime.Now - _discovery_beginTime).TotalMilliseconds <= (_discoveryTimeOut - 200))
                                    {
                                        if (serialPort.BytesToRead > 0)
                                            discoveryData.Add((byte)serialPort.ReadByte());
                                        Thread.Sleep(1);
                                    }
                                    if (discoveryData != null && discoveryData.Count > 0)
                                        CmdDiscoveryParse_0xC2(discoveryData);
                                    break;
                            }
                            break;
                        case 0x02:
                            if (!isByPassCmd)
                            {
                                // ReadExisting returns whatever text is buffered at that moment,
                                // so the parser sees only the part of the reply that has already
                                // arrived.
                                ATCmdParse(serialPort.ReadExisting());
                            }
                            else
                            {
                                // Bytes are read while any are buffered, sleeping _TDBusWaitTime
                                // after each one, so a reply arriving in pieces is joined as long
                                // as each gap is shorter than that wait.
                                List<byte> rxData = new List<byte>();
                                while (serialPort.BytesToRead > 0)
                                {
                                    rxData.Add((byte)serialPort.ReadByte());
                                    Thread.Sleep(_TDBusWaitTime);
                                }
                                ATCmdParse(rxData);
                            }
                            break;
                    }
                }
            }
            catch (Exception)
            {
                // A short or broken frame leaves isscStatus as it was, so the waiting command
                // times out and fails.
            }
        }

        /// <summary>
        /// Only data byte 1 is examined, and 0x00 means success. No wait loop checks CommandFail,
        /// so a failed command ends only when its timeout expires.
        /// </summary>
        void CmdCompleteParse_0xC0(byte[] rxData)
        {
            //00c0 01 00 10fd0714 09 90 73ded600 90 73deda00 9073ded7009073 dedc00
            //00c0 01 00 13fd0100
            //00c0 01 24fd 0027 0000 0027 0000 0027 0000 0002000289 7f 48a7 25006d10
            if (rxData[1] == 0x00)
                isscStatus = ISSCStatusEnum.CommandSuccess;
            else
                isscStatus = ISSCStatusEnum.CommandFail;
        }

        /// <summary>
        /// Maps the notification code in data byte 1 to a status. For example, 0x80 becomes
        /// ConnectSuccess, which ends linkSetup with true. Codes not listed leave isscStatus
        /// unchanged.
        /// </summary>
        void CmdLinkNotificationParse_0xC1(byte[] rxData)
        {
            Console.WriteLine("CmdLinkNotificationParse_0xC1::" + rxData[1].ToString("X"));
            switch (rxData[1]) {
                case 0x00:isscStatus = ISSCStatusEnum.DisconnectByUser;
                    break;
                case 0x01:isscStatus = ISSCStatusEnum.DisconnectByTimeout;
                    break;
                case 0x02:isscStatus = ISSCStatusEnum.CreatingNewLink;
                    break;
                case 0x03:isscStatus = ISSCStatusEnum.DiscoveryNewDevice;
                    break;
                case 0x80:isscStatus = ISSCStatusEnum.ConnectSuccess;
                    break;
                case 0x81:isscStatus = ISSCStatusEnum.ConnectFail;
                    break;
                case 0x82:isscStatus = ISSCStatusEnum.ConnectTimeout;
                    break;
            }
        }

        /// <summary>
        /// Reads the array as consecutive 6-byte addresses. Each byte is prepended, so bytes 01 02
        /// 03 04 05 06 become "060504030201". A trailing group shorter than six bytes is dropped,
        /// and DiscoverySuccess is set even when no address was kept.
        /// </summary>
        void CmdDiscoveryParse_0xC2(byte[] rxData)
        {
            macList.Clear();
            string macString = string.Empty;
            for (int i = 0; i < rxData.Length; i++)
            {
                macString = rxData[i].ToString("X2") + macString;
                if (macString.Length == 12)
                {
                    if (macString != "000000000000") macList.Add(macString);
                    macString = string.Empty;
                }
            }
            isscStatus = ISSCStatusEnum.DiscoverySuccess;
        }

        /// <summary>
        /// Scans the collected bytes for 04 C2 2A record headers. For a header at i, the address is
        /// in bytes i+3 to i+8, lowest byte first, and the name is in bytes i+13 to i+28 with zero
        /// bytes dropped. Scanning then resumes at i+30, after the for loop's increment. The i+42
        /// bound guarantees every index read, up to i+28, exists. For example, a single record at 0
        /// in a 45-byte list yields one MacInfo and then the scan finds no further header.
        /// </summary>
        void CmdDiscoveryParse_0xC2(List<byte> rxData)
        {
            string macString = string.Empty;
            string Data=string.Empty;
            // Earlier results are cleared even when this call finds no device.
            macInfoList.Clear();                                    
            for (int i = 0; i < rxData.Count; i++)
                Data += rxData[i].ToString("X2");
            Console.WriteLine("Data::" + Data);

            for (int i = 0; i < rxData.Count; i++)
            {
                if (i + 42 <= rxData.Count && rxData[i + 0]==0x04 && rxData[i + 1]==0xc2 && rxData[i + 2] == 0x2a)
                {
                    MacInfo macInfo =new MacInfo();
                    macInfo.macAds = string.Empty;
                    macInfo.deviceName = string.Empty;
                    int index = i+3;
                    for (int j = 0; j < 6; j++)
                    {
                        macInfo.macAds = rxData[index + j].ToString("X2") + macInfo.macAds;
                    }
                    index += 10;
                    for (int k = 0; k < 16; k++)
                    {
                        if (rxData[index + k] != 0x00)
                            macInfo.deviceName = macInfo.deviceName + ((char)rxData[index + k]).ToString();
                    }
                    i = index + 16;
                    Console.WriteLine(macInfo.deviceName + "," + macInfo.macAds);
                    macInfoList.Add(macInfo);
                }
            }

            if(macInfoList != null && macInfoList.Count>0)
                isscStatus = ISSCStatusEnum.DiscoverySuccess;
        }

        /// <summary>
        /// Converts the bytes to characters only to test for "OK". The payload starts seven bytes
        /// after the first ':' (0x3a), or at byte 7 if there is no ':'. For example, with ':' at
        /// index 12 and 30 bytes received, bytes 19 to 29 give 11 payload bytes, which are accepted
        /// only if _bytesToRead is 11. On a mismatch RXCmd stays null and isscStatus is left alone,
        /// so ByPassSend waits until its timeout.
        /// </summary>
        void ATCmdParse(List<byte> rxData)
        {
            string rxString = string.Empty;
            int index = 0;
            int byteCounter = 0;
            try
            {
                RXCmd = null;
                if (rxData != null)
                {
                    for (int i = 0; i < rxData.Count; i++)
                        rxString = rxString + ((char)rxData[i]).ToString();
                    Console.WriteLine("BytesToRead::" + this.serialPort.BytesToRead);
                    if (rxString.Contains("OK"))
                    {
                        for (int i = 0; i < rxData.Count; i++)
                            if (rxData[i] == 0x3a)
                            {
                                index = i;
                                break;
                            }
                        List<byte> retCmd = new List<byte>();
                        retCmd.Clear();
                        for (int i = index + 7; i < rxData.Count; i++)
                        {
                            Console.WriteLine("ATCmdParse::" + (rxData[i]).ToString("X2"));
                            retCmd.Add(rxData[i]);
                            byteCounter++;
                        }
                        if (byteCounter == _bytesToRead)
                        {
                            RXCmd = new byte[_bytesToRead];
                            for (int i = 0; i < retCmd.Count; i++)
                                RXCmd[i] = retCmd[i];
                            isscStatus = ISSCStatusEnum.ATCmdSuccess;
                        }
                        else {
                            RXCmd = null;
                        }
                    }
                }
            }
            catch (Exception e)
            {
                Console.WriteLine(e.Message);
            }
        }

        /// <summary>
        /// For an "OK" reply with at least five characters after the first ':', the two hex digits
        /// after ':' are skipped as the length, and the rest, with CR removed, is the value. A
        /// BaudRate value is parsed as a decimal byte and shown as its BaudRateEnum name. Other
        /// settings except LinkBackVisibility are decoded as hex pairs into characters, so "414243"
        /// becomes "ABC". If decoding throws, isscStatus stays unchanged and the read times out.
        /// </summary>
        void ATCmdParse(string rxData) {
            try
            {
                if (rxData.Contains("OK"))
                {
                    int index = rxData.IndexOf(":", 0);
                    if ((index + 1 + 5) <= rxData.Length)
                    {
                        int strLength = Convert.ToInt16(rxData.Substring(index + 1, 2), 16);
                        index += 1 + 2;
                        string strValue = rxData.Substring(index, rxData.Length - index).Replace("\r", "");
                        EEPData = string.Empty;
                        if (_readSetting == ModuleSettingEnum.LinkBackVisibility) {
                            EEPData = strValue;
                        } else if (_readSetting == ModuleSettingEnum.BaudRate) {
                            EEPData = ((BaudRateEnum)(Convert.ToByte(strValue))).ToString();
                        }
                        else
                        {
                            for (int i = 0; i < strValue.Length; i += 2)
                            {
                                EEPData = EEPData + Convert.ToChar(Convert.ToInt16(strValue.Substring(i, 2), 16)).ToString();
                            }
                        }                    
                    }
                    // Set even when the reply was too short to decode, and in that case EEPData
                    // keeps its previous value.
                    isscStatus = ISSCStatusEnum.ATCmdSuccess;
                }
                else
                {
                    // Neither EEPROM wait loop checks ATCmdFail, so a refused command ends only
                    // when its timeout expires.
                    isscStatus = ISSCStatusEnum.ATCmdFail;
                }
            }
            catch (Exception e)
            {
                Console.WriteLine("ATCmdParse::" + e.Message);
            }
        }

        /// <summary>
        /// Maps each setting to its EEPROM address and byte count, both given in hex; "10" means a
        /// 16-byte name field. _readSetting tells the string parser how to decode the reply. A
        /// setting not in the switch passes empty strings to the overload below.
        /// </summary>
        public bool readEEPROM(ModuleSettingEnum settingType)
        {
            _readSetting = settingType;
            Console.WriteLine("readEEPROM Start::" + settingType.ToString());
            // Cleared before the read, so a read that times out leaves EEPResult empty instead of
            // showing the previous setting.
            EEPData = string.Empty;
            string startAdress = string.Empty;
            string length = string.Empty;
            EEPSetting = settingType;
            switch (settingType)
            {
                case ModuleSettingEnum.BTDeviceName: //BluetoothDeviceName
                    startAdress = "000b"; length = "10"; break;
                case ModuleSettingEnum.APPBundleSeedID: //APPBundleSeedID
                    startAdress = "0128"; length = "0a"; break;
                case ModuleSettingEnum.APPBundleID: //APPBundleID
                    startAdress = "0152"; length = "20"; break;
                case ModuleSettingEnum.APPProtocol: //APPProtocol
                    startAdress = "0132"; length = "20"; break;
                case ModuleSettingEnum.LinkBackVisibility: //LinkBackVisibility
                    startAdress = "00B2"; length = "01"; break;
                case ModuleSettingEnum.BaudRate: //BaudRate
                    startAdress = "0021"; length = "01"; break;
            }

            return readEEPROM(startAdress, length);
        }

        /// <summary>
        /// Uses the same address table as readEEPROM. BaudRate is refused here because it has its
        /// own overload that takes a BaudRateEnum. A null content throws out of this method because
        /// there is no try here. For LinkBackVisibility, "true" in any letter case writes 40 and
        /// any other text writes 00.
        /// </summary>
        public bool writeEEPROM(ModuleSettingEnum settingType, string content)
        {
            string startAdress = string.Empty;
            string length = string.Empty;
            EEPSetting = settingType;
            switch (settingType)
            {
                case ModuleSettingEnum.BTDeviceName: //BluetoothDeviceName
                    startAdress = "000b"; length = "10"; break;
                case ModuleSettingEnum.APPBundleSeedID: //APPBundleSeedID
                    startAdress = "0128"; length = "0a"; break;
                case ModuleSettingEnum.APPBundleID: //APPBundleID
                    startAdress = "0152"; length = "20"; break;
                case ModuleSettingEnum.APPProtocol: //APPProtocol
                    startAdress = "0132"; length = "20"; break;
                case ModuleSettingEnum.LinkBackVisibility: //LinkBackVisibility
                    startAdress = "00B2"; length = "01"; break;
                case ModuleSettingEnum.BaudRate:
                    return false;
            }

            string value=string.Empty;
            if (settingType == ModuleSettingEnum.LinkBackVisibility)
            {
                if (content.ToLower() == "true")
                    value += "40";
                else 
                    value += "00";
            }
            else { 
                // Text is written as ASCII hex, cut at the field size and padded with "00" up to
                // it. For example, "AB" in the 16-byte name field becomes "4142" followed by 14
                // "00" pairs.
                int strLength;
                // Characters outside ASCII are encoded as '?' (0x3F).
                byte[] schars = System.Text.Encoding.ASCII.GetBytes(content);
                // The table's length is hex, so "10" gives 16 and "0a" gives 10.
                strLength = Convert.ToInt16(length, 16);

                for (int i = 0; i < schars.Length && i < strLength; i++)
                    value += schars[i].ToString("X2");

                for (int i = schars.Length; i < strLength; i++)
                    value += "00";
            }

            return writeEEPROM(startAdress, length, value);
        }

        /// <summary>
        /// Writes the enum's byte value as two hex digits; for example, a member with value 5 is
        /// sent as "05". Any setting other than BaudRate returns false without sending.
        /// </summary>
        public bool writeEEPROM(ModuleSettingEnum settingType, BaudRateEnum baudrate)
        {
            string startAdress = string.Empty;
            string length = string.Empty;
            EEPSetting = settingType;
            switch (settingType)
            {
                case ModuleSettingEnum.BaudRate: //BaudRate
                    startAdress = "0021"; length = "01"; break;
                default:
                    return false;
            }
            string value = ((byte)baudrate).ToString("X2");
            return writeEEPROM(startAdress, length, value);
        }

        /// <summary>
        /// Like the other single-byte overloads, it accepts only its matching setting and writes
        /// the enum's byte value as two hex digits to one address.
        /// </summary>
        public bool writeEEPROM(ModuleSettingEnum settingType, Linkback_Times_Enum mType)
        {
            string startAdress = string.Empty;
            string length = string.Empty;
            EEPSetting = settingType;
            switch (settingType)
            {
                case ModuleSettingEnum.Linkback_Times: //Linkback_Times
                    startAdress = "00BE"; length = "01"; break;
                default:
                    return false;
            }
            string value = ((byte)mType).ToString("X2");
            return writeEEPROM(startAdress, length, value);
        }

        /// <summary>
        /// Same pattern as above; only Link_Back_Loop_Setting is accepted.
        /// </summary>
        public bool writeEEPROM(ModuleSettingEnum settingType, Link_Back_Loop_Setting_Enum mType)
        {
            string startAdress = string.Empty;
            string length = string.Empty;
            EEPSetting = settingType;
            switch (settingType)
            {
                case ModuleSettingEnum.Link_Back_Loop_Setting: //Link_Back_Loop_Setting
                    startAdress = "00C5"; length = "01"; break;
                default:
                    return false;
            }
            string value = ((byte)mType).ToString("X2");
            return writeEEPROM(startAdress, length, value);
        }

        /// <summary>
        /// Same pattern as above; only Lose_Link_Linkback_Times is accepted.
        /// </summary>
        public bool writeEEPROM(ModuleSettingEnum settingType, Lose_Link_Linkback_Times_Enum mType)
        {
            string startAdress = string.Empty;
            string length = string.Empty;
            EEPSetting = settingType;
            switch (settingType)
            {
                case ModuleSettingEnum.Lose_Link_Linkback_Times: //Lose_Link_Linkback_Times
                    startAdress = "00C8"; length = "01"; break;
                default:
                    return false;
            }
            string value = ((byte)mType).ToString("X2");
            return writeEEPROM(startAdress, length, value);
        }
        /// <summary>
        /// Builds a fixed 27-byte frame: 7 header bytes, 18 text bytes at indices 7 to 24, and CR
        /// LF at 25 and 26. The table's 4-character addresses and 2-character lengths give text
        /// such as "+ISSC_R_EEP:000b10", which is 12 + 4 + 2 = 18 characters. A longer text
        /// overruns the array, which is caught and gives false.
        /// </summary>
        bool readEEPROM(string startAddress, string length)
        {
            byte[] retByte=new byte[27];
            byte[] chars;
            string makeString;
            DateTime beginTime;
            bool result = false;
            try
            {
                makeString = "+ISSC_R_EEP:" + startAddress.PadLeft(4 - startAddress.Length, '0') + length.PadLeft(2 - length.Length, '0');
            }
            catch (Exception e) {
                throw new ParameterException(e.Message); 
            }
            

            try
            {
                isscStatus = ISSCStatusEnum.Non;          
                retByte[0] = 0x02;
                retByte[1] = 0x01;
                retByte[2] = 0x20;
                // 0x16 = 22 counts the bytes from index 5 to the end: CR LF, 18 text bytes and CR
                // LF. writeEEPROM and ByPassSend set byte 3 by the same rule.
                retByte[3] = 0x16;
                retByte[4] = 0x00;
                retByte[5] = 0x0D;
                retByte[6] = 0x0A;

                chars = System.Text.Encoding.ASCII.GetBytes(makeString);
                for (int i = 0; i < makeString.Length; i++)
                    retByte[i + 7] = chars[i];
                retByte[25] = 0x0d;
                retByte[26] = 0x0a;

                beginTime = DateTime.Now;
                ClearIOBuffer();
                _isBeParse = true;
                Send(retByte);
                while (true)
                {
                    if (isscStatus == ISSCStatusEnum.ATCmdSuccess)
                    {
                        _isBeParse = false;
                        result = true;
                        break;
                    }
                    // The 1000 ms limit is the shortest of the EEPROM waits. A timeout is caught
                    // below and the method returns false.
                    if ((DateTime.Now - beginTime).TotalMilliseconds > (1000))
                    {
                        _isBeParse = false;
                        throw new TimeoutException("readEEPROM timeout happen / process time(millisec) : " + (DateTime.Now - beginTime).TotalMilliseconds);
                    }
                    Thread.Sleep(1 );
                }
                Console.WriteLine("readEEPROM::" + (DateTime.Now - beginTime).TotalMilliseconds.ToString());
            }
            catch (Exception e)
            {
                log.Debug("readEEPROM::" + e.Message);
            }
            return result;
        }

        /// <summary>
        /// The length argument is replaced by the content's byte count, two hex digits per byte.
        /// For example, 32 hex characters for a name give "10". The frame is 7 header bytes, the
        /// text, then CR LF, for text length + 9 bytes in total. For example, "00B2", "01" and "40"
        /// give the 20-character text "+ISSC_W_EEP:00B20140" and a 29-byte frame.
        /// </summary>
        bool writeEEPROM(string startAddress, string length, string content)
        {
            byte[] retByte;
            string makeString;
            byte[] chars;
            int index;
            DateTime beginTime;
            bool result = false;
            try
            {
                length = (content.Length/2).ToString("X2");
                // ToUpper turns "000b" into "000B"; the content is already uppercase hex.
                makeString = "+ISSC_W_EEP:" + startAddress.ToUpper().PadLeft(4 - startAddress.Length, '0') + length + content;               
            }
            catch (Exception e)
            {
                throw new ParameterException(e.Message); 
            }

            try
            {
                isscStatus = ISSCStatusEnum.Non;
                chars = System.Text.Encoding.ASCII.GetBytes(makeString);
                retByte = new byte[chars.Length + 9];
                retByte[0] = 0x02;
                retByte[1] = 0x01;
                retByte[2] = 0x00;
                retByte[3] = (byte)(0x10 + content.Length + 6); //0x16 : 22(length is 10 or 11) , 0x18 : 24(length is 12 or 13) => AT command length

                retByte[4] = 0x00;
                retByte[5] = 0x0D;
                retByte[6] = 0x0A;

                index=7;
                for (int i = 0; i < makeString.Length; i++)
                {
                    index = i+7;
                    retByte[index] = chars[i];
                }
                // After the copy, index points at the last text byte, so the pre-increments put CR
                // LF right after it and end exactly at the frame's last slot.
                retByte[++index] = 0x0d;
                retByte[++index] = 0x0a;

                beginTime = DateTime.Now;
                ClearIOBuffer();
                _isBeParse = true;
                Send(retByte);
                while (true)
                {
                    if (isscStatus == ISSCStatusEnum.ATCmdSuccess)
                    {
                        _isBeParse = false;
                        result = true;
                        break;
                    }
                    if ((DateTime.Now - beginTime).TotalMilliseconds > (10000))
                    {
                        _isBeParse = false;
                        throw new TimeoutException("timeout happen / process time(millisec) : " + (DateTime.Now - beginTime).TotalMilliseconds);
                    }
                    Thread.Sleep(1 );
                }
                Console.WriteLine("writeEEPROM::" + (DateTime.Now - beginTime).TotalMilliseconds.ToString());
            }
            catch (Exception e)
            {
                log.Debug("writeEEPROM::" + e.Message);
            }
            return result;
        }

        /// <summary>
        /// Wraps a meter command in a "+ISSC_BYPASS:" frame. The 13 text bytes sit at 7–19, the
        /// data starts at 20, and CR LF follows it. Byte 3 is 0x11 + data length, so an 8-byte
        /// command gives 0x19. A command longer than 238 bytes overflows Convert.ToByte; that is
        /// caught, and the call then returns null, as it does when no reply comes in time.
        /// </summary>
        public byte[] ByPassSend(byte[] txData, int bytesToRead)
        {            
            Console.WriteLine("ByPassSend start");
            try
            {
                // Set before sending so the handler reads the reply as raw bytes. It is cleared on
                // the timeout path, in the catch, and again before returning.
                isByPassCmd = true;
                // Must be set before Send, because the handler compares the reply length against
                // it on its own thread.
                _bytesToRead = bytesToRead;
                RXCmd = null;
                isscStatus = ISSCStatusEnum.Non;
                byte[] retByte;
                string makeString = "+ISSC_BYPASS:";
                byte[] chars = System.Text.Encoding.ASCII.GetBytes(makeString);
                retByte = new byte[chars.Length + 9 + txData.Length];
                retByte[0] = 0x02;
                retByte[1] = 0x01;
                retByte[2] = 0x20;
                retByte[3] = Convert.ToByte(0x11 + Convert.ToByte(txData.Length)); //AT command length
                retByte[4] = 0x00;
                retByte[5] = 0x0D;
                retByte[6] = 0x0a;
                for (int i = 0; i < makeString.Length; i++)
                    retByte[i + 7] = chars[i];
                for (int i = 0; i < txData.Length; i++) {
                    retByte[i + 20] = txData[i];
                }

                retByte[20 + txData.Length] = 0x0d;
                retByte[20 + txData.Length + 1] = 0x0a;
                ClearIOBuffer();
                isscStatus = ISSCStatusEnum.Non;
                DateTime beginTime = DateTime.Now;
                _isBeParse = true;
                Send(retByte);
                while (true)
                {
                    if (isscStatus == ISSCStatusEnum.ATCmdSuccess)
                    {
                        _isBeParse = false;
                        break;
                    }
                    if ((DateTime.Now - beginTime).TotalMilliseconds > (3000))
                    {
                        _isBeParse = false;
                        isByPassCmd = false;
                        throw new TimeoutException("ByPassSend timeout happen / process time(millisec) : " + (DateTime.Now - beginTime).TotalMilliseconds);
                    }
                    Thread.Sleep(1);
                }
                Console.WriteLine("ByPassSend::" + (DateTime.Now - beginTime).TotalMilliseconds.ToString());
            }
            catch (Exception)
            {
                isByPassCmd = false;
            }
            isByPassCmd = false;
            // RXCmd is non-null only when a reply of exactly bytesToRead payload bytes was parsed;
            // it is null after a timeout or any caught exception.
            return RXCmd;
        }

        /// <summary>
        /// Sends each command byte in its own bypass frame (length byte 0x12 = 0x11 + 1), pausing
        /// byteDelay ms between frames. Parsing is switched on before the first frame is sent, so a
        /// reply that arrives within byteDelay of the last frame is parsed too.
        /// </summary>
        public byte[] ByPassSendOneByte(byte[] txData, int bytesToRead, int byteDelay)
        {
            Console.WriteLine("ByPassSend start");
            try
            {
                isByPassCmd = true;
                _bytesToRead = bytesToRead;
                RXCmd = null;
                isscStatus = ISSCStatusEnum.Non;
                byte[] retByte;
                string makeString = "+ISSC_BYPASS:";
                byte[] chars = System.Text.Encoding.ASCII.GetBytes(makeString);
                _isBeParse = true;
                // ClearIOBuffer runs before every frame, so bytes still unread in the input buffer
                // from an earlier frame are discarded.
                for (int k = 0; k < txData.Length; k++)
                {
                    retByte = new byte[chars.Length + 9 + 1];
                    retByte[0] = 0x02;
                    retByte[1] = 0x01;
                    retByte[2] = 0x20;
                    retByte[3] = Convert.ToByte(0x12); //AT command length
                    retByte[4] = 0x00;
                    retByte[5] = 0x0D;
                    retByte[6] = 0x0a;
                    for (int i = 0; i < makeString.Length; i++)
                        retByte[i + 7] = chars[i];
                    retByte[20] = txData[k];
                    retByte[21] = 0x0d;
                    retByte[22] = 0x0a;
                    ClearIOBuffer();
                    Send(retByte);
                    Thread.Sleep(byteDelay);
                }
                // The 3000 ms limit starts only after all frames and delays. With 8 bytes and
                // byteDelay 20, sending takes about 160 ms, and the total can reach about 3160 ms.
                DateTime beginTime = DateTime.Now;
                while (true)
                {
                    if (isscStatus == ISSCStatusEnum.ATCmdSuccess)
                    {
                        _isBeParse = false;
                        break;
                    }
                    if ((DateTime.Now - beginTime).TotalMilliseconds > (3000))
                    {
                        _isBeParse = false;
                        isByPassCmd = false;
                        throw new TimeoutException("ByPassSend timeout happen / process time(millisec) : " + (DateTime.Now - beginTime).TotalMilliseconds);
                    }
                    Thread.Sleep(1);
                }
                Console.WriteLine("ByPassSend::" + (DateTime.Now - beginTime).TotalMilliseconds.ToString());
            }
            catch (Exception)
            {
                isByPassCmd = false;
            }
            isByPassCmd = false;
            return RXCmd;
        }

        /// <summary>
        /// Passes the command through MeterCmdUtil.AppendOneByteCheckSumToCmd and sends the result
        /// through ByPassSend. The expected reply length comes from MeterCmdUtil.FrameLength and
        /// not from rxCmdLength. No retry is made here: a timeout returns null.
        /// </summary>
        public override byte[] SendAndReceive(byte[] txCmdWithoutLastByteCheckSum, int rxCmdLength, int retryTimes)
        {
            txCmdWithoutLastByteCheckSum = MeterCmdUtil
                    .AppendOneByteCheckSumToCmd(txCmdWithoutLastByteCheckSum);            
            return ByPassSend(txCmdWithoutLastByteCheckSum, MeterCmdUtil.FrameLength);
        }
    }
}
