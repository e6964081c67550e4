using System;
using System.Text;
using System.Threading;
using log4net;
using TeldaLor.PcLink.Exceptions;
using TeldaLor.PcLink.Meter;

namespace TeldaLor.PcLink.Connection
{
    /// <summary>
    /// A byte pipe to one meter. Subclasses supply the transport (serial port, HID-to-UART bridge,
    /// plain HID, Bluetooth dongle); the meter classes build the frames (see MeterCmdUtil).
    /// </summary>
    public abstract class AbstractConnection
    {
        private static readonly ILog log = LogManager.GetLogger(typeof(AbstractConnection));
        private int _rxTimeoutInMs = 1000;
        /// <summary>How long Receive(int) waits for the whole answer.</summary>
        public int RxTimeoutInMs { get { return _rxTimeoutInMs; } set { _rxTimeoutInMs = value; } }

        /// <summary>Opens the transport if needed and returns true when a meter answers on it.</summary>
        public abstract bool ConnectMeter();

        public abstract void DisconnectMeter();

        /// <summary>Only the dongle has a radio link to drop; elsewhere this closes the transport.</summary>
        public virtual void DisconnectBluetooth()
        {
            DisconnectMeter();
        }

        protected abstract void ClearIOBuffer();

        public virtual void Send(string txCmd)
        {
            Send(Encoding.ASCII.GetBytes(txCmd));
        }

        public abstract void Send(byte[] txCmd);

        /// <summary>The meter protocol is binary; no transport here reads text.</summary>
        public virtual string Receive()
        {
            throw new NotSupportedException("text receive is not used by the meter protocol");
        }

        public virtual byte[] Receive(int rxCmdLength)
        {
            return Receive(rxCmdLength, RxTimeoutInMs);
        }

        /// <summary>Returns exactly rxCmdLength bytes or throws TimeoutException.</summary>
        public abstract byte[] Receive(int rxCmdLength, int rxTimeoutInMS);

        public byte[] SendAndReceive(byte[] txCmdWithoutLastByteCheckSum, int rxCmdLength)
        {
            return SendAndReceive(txCmdWithoutLastByteCheckSum, rxCmdLength, 1);
        }

        /// <summary>
        /// Appends the checksum, sends, and waits for rxCmdLength bytes. A try that gets no (or
        /// not enough) answer is repeated up to retryTimes tries in all; the last TimeoutException
        /// is rethrown. The answer is returned unchecked; AbstractMeter checks it.
        /// </summary>
        public virtual byte[] SendAndReceive(byte[] txCmdWithoutLastByteCheckSum, int rxCmdLength, int retryTimes)
        {
            byte[] tx = MeterCmdUtil.AppendOneByteCheckSumToCmd(txCmdWithoutLastByteCheckSum);
            for (int i = 1; ; i++)
            {
                try
                {
                    ClearIOBuffer();
                    Send(tx);
                    return Receive(rxCmdLength);
                }
                catch (TimeoutException)
                {
                    if (i >= retryTimes) throw;
                    Thread.Sleep(20);
                }
            }
        }

        /// <summary>
        /// ConnectMeter of a transport that opens on demand: open (false when it throws
        /// CreateConnectionException), then probe.
        /// </summary>
        protected bool OpenAndProbe(Action open)
        {
            try
            {
                open();
            }
            catch (CreateConnectionException e)
            {
                log.Debug(GetType().Name + ".ConnectMeter: " + e.Message);
                return false;
            }
            return ProbeMeter();
        }

        /// <summary>The probe ConnectMeter uses: one model-code command, answered in a valid frame.</summary>
        protected bool ProbeMeter()
        {
            try
            {
                byte[] rx = SendAndReceive(MeterCmdUtil.BuildCmd(MeterCmdUtil.CmdModelCode, 0, 0, 0, 0), MeterCmdUtil.FrameLength, 1);
                return MeterCmdUtil.IsValidAnswer(MeterCmdUtil.CmdModelCode, rx);
            }
            catch (Exception)
            {
                return false;
            }
        }
    }

    /// <summary>Serial and HID-to-UART line speeds. Unknown (0) is the program's "not found yet".</summary>
    public enum BaudRateType
    {
        BaudRate_Unknown = 0,
        BaudRate_9600 = 9600,
        BaudRate_19200 = 19200,
        BaudRate_38400 = 38400,
        BaudRate_57600 = 57600,
        BaudRate_115200 = 115200
    }

    /// <summary>What the ISSC dongle's event parser last saw; command methods poll it.</summary>
    public enum ISSCStatusEnum
    {
        Non,
        CommandSuccess,
        CommandFail,
        ATCmdSuccess,
        ATCmdFail,
        DisconnectByUser,
        DisconnectByTimeout,
        CreatingNewLink,
        DiscoveryNewDevice,
        ConnectSuccess,
        ConnectFail,
        ConnectTimeout,
        DiscoverySuccess
    }

    /// <summary>ISSC dongle EEPROM fields (addresses in ISSCDongleConnection).</summary>
    public enum ModuleSettingEnum
    {
        BTDeviceName,
        APPBundleSeedID,
        APPBundleID,
        APPProtocol,
        LinkBackVisibility,
        BaudRate,
        Linkback_Times,
        Link_Back_Loop_Setting,
        Lose_Link_Linkback_Times
    }

    /// <summary>The dongle's UART speed code as stored in its EEPROM byte 0x0021.</summary>
    public enum BaudRateEnum : byte
    {
        BaudRate_9600 = 1,
        BaudRate_19200 = 2,
        BaudRate_38400 = 3,
        BaudRate_57600 = 4,
        BaudRate_115200 = 5
    }

    /// <summary>EEPROM byte 0x00BE: how often the dongle retries the last link at power-on.</summary>
    public enum Linkback_Times_Enum : byte
    {
        Never = 0x00,
        Once = 0x01,
        Always = 0xFF
    }

    /// <summary>EEPROM byte 0x00C5: whether link-back repeats in a loop.</summary>
    public enum Link_Back_Loop_Setting_Enum : byte
    {
        Disable = 0x00,
        Enable = 0x01
    }

    /// <summary>EEPROM byte 0x00C8: how often the dongle relinks after losing the link.</summary>
    public enum Lose_Link_Linkback_Times_Enum : byte
    {
        Never = 0x00,
        Once = 0x01,
        Always = 0xFF
    }

    /// <summary>One discovered Bluetooth device: 12 hex digits and its name.</summary>
    public class MacInfo
    {
        public string macAds;
        public string deviceName;
    }
}
