using System;
using System.IO;
using System.Threading;
using log4net;
using TeldaLor.PcLink.Connection;
using TeldaLor.PcLink.Exceptions;
using TeldaLor.PcLink.Meter.Record;

namespace TeldaLor.PcLink.Meter
{
    /// <summary>
    /// One meter on an open connection, spoken to in the frames MeterCmdUtil describes. The
    /// subclasses differ in which model codes they accept at Connect.
    /// </summary>
    public abstract class AbstractMeter
    {
        private static readonly ILog log = LogManager.GetLogger(typeof(AbstractMeter));
        protected readonly AbstractConnection connection;
        private readonly int wakeUpTimes, cmdIntervalMs, rxTimeoutMs, retryTimes;
        private MeterInfo meterInfo;

        /// <param name="wakeUpTimes">model-code tries at Connect, for a meter that is still waking up</param>
        /// <param name="cmdIntervalMs">pause after each exchange</param>
        /// <param name="rxTimeoutMs">wait for each answer</param>
        /// <param name="retryTimes">tries per command after Connect</param>
        protected AbstractMeter(AbstractConnection connection, int wakeUpTimes, int cmdIntervalMs, int rxTimeoutMs, int retryTimes)
        {
            this.connection = connection;
            this.wakeUpTimes = Math.Max(1, wakeUpTimes);
            this.cmdIntervalMs = cmdIntervalMs;
            this.rxTimeoutMs = rxTimeoutMs;
            this.retryTimes = Math.Max(1, retryTimes);
        }

        /// <summary>Model codes this class drives.</summary>
        protected abstract bool Accepts(string projectNo);

        /// <summary>
        /// Opens the connection and reads the model code. False, with the connection closed, when
        /// no meter answers or the model is not one this class drives.
        /// </summary>
        public bool Connect()
        {
            meterInfo = null;
            // A Bluetooth serial link keeps its own, longer answer time.
            if (!(connection is RS232Connection_forBT)) connection.RxTimeoutInMs = rxTimeoutMs;
            if (connection.ConnectMeter())
            {
                for (int i = 0; i < wakeUpTimes; i++)
                {
                    try
                    {
                        if (Accepts(ReadModelCode())) return true;
                        break;
                    }
                    catch (Exception e)
                    {
                        if (!(e is TimeoutException || e is InvalidDataException)) throw;
                        log.Debug("Connect: " + e.Message);
                    }
                }
            }
            connection.DisconnectMeter();
            return false;
        }

        public void Disconnect()
        {
            connection.DisconnectMeter();
        }

        public MeterInfo GetMeterInfo()
        {
            if (meterInfo == null)
            {
                string projectNo = ReadModelCode();
                byte[] rx = Exchange(MeterCmdUtil.CmdMeterInfo, 0, 0, 0, 0);
                meterInfo = new MeterInfo(projectNo, rx[2] == 0 ? string.Empty : ((char)rx[2]).ToString());
            }
            return meterInfo;
        }

        /// <summary>Number of records of a user; 0 or 65535 when empty, -1 when the meter does not answer.</summary>
        public int GetRecordAmount(MeterUserNo userNo)
        {
            try
            {
                byte[] rx = Exchange(MeterCmdUtil.CmdRecordCount, (byte)userNo, 0, 0, 0);
                return rx[2] | rx[3] << 8;
            }
            catch (Exception e)
            {
                log.Debug("GetRecordAmount: " + e.Message);
                return -1;
            }
        }

        /// <summary>The record at index (0 is the newest), or null when there is none or it cannot be read.</summary>
        public virtual AbstractRecord GetRecord(int index, MeterUserNo userNo)
        {
            try
            {
                byte[] t = Exchange(MeterCmdUtil.CmdRecordTime, (byte)index, (byte)(index >> 8), (byte)userNo, 0);
                if (t[2] == 0xFF && t[3] == 0xFF && t[4] == 0xFF && t[5] == 0xFF) return null;
                DateTime when = MeterCmdUtil.ToDateTime(t[2] | t[3] << 8, t[4] & 0x1F, t[5]);
                byte[] v = Exchange(MeterCmdUtil.CmdRecordValue, (byte)index, (byte)(index >> 8), (byte)userNo, 0);
                int value = v[2] | v[3] << 8;
                switch (t[4] >> 5)
                {
                    case 0:
                        return new BloodGlucose(when, value, (BloodParameter1)(v[4] & 0x0F), v[5], v[4] >> 4);
                    case 1:
                        return new BloodPressure(when, value, v[4], v[5]);
                    case 2:
                        int ambient = v[4] | v[5] << 8;
                        return new Temperature(when, ambient >> 12, value / 10.0, (ambient & 0x0FFF) / 10.0);
                    case 3:
                        return new BloodGlucose2in1(when, value, (BloodParameter1)(v[4] & 0x0F), v[5], v[4] >> 4);
                }
            }
            catch (Exception e)
            {
                log.Debug("GetRecord: " + e.Message);
            }
            return null;
        }

        public void ClearAllRecords(MeterUserNo userNo)
        {
            Exchange(MeterCmdUtil.CmdClear, (byte)userNo, 0, 0, 0);
        }

        /// <summary>Sets the meter clock to the minute.</summary>
        public void SetDateTime(DateTime dateTime)
        {
            byte[] d = MeterCmdUtil.DateBytes(dateTime);
            Exchange(MeterCmdUtil.CmdSetClock, d[0], d[1], (byte)dateTime.Hour, (byte)dateTime.Minute);
        }

        /// <summary>Reads length bytes of the meter's memory from address, 4 bytes per exchange (at least one).</summary>
        public byte[] GetMemoryData(int address, int length)
        {
            byte[] data = new byte[length];
            int done = 0;
            do
            {
                int a = address + done;
                byte[] rx = Exchange(MeterCmdUtil.CmdMemory, (byte)a, (byte)(a >> 8), 0, 0);
                for (int i = 0; i < 4 && done < length; i++) data[done++] = rx[2 + i];
            } while (done < length);
            return data;
        }

        protected string ReadModelCode()
        {
            byte[] rx = Exchange(MeterCmdUtil.CmdModelCode, 0, 0, 0, 0);
            return rx[2].ToString("X2") + rx[3].ToString("X2");
        }

        /// <summary>
        /// One command with its answer checked; a missing or damaged answer is tried again up to
        /// retryTimes. A refusal throws NotSupportCommand at once.
        /// </summary>
        protected byte[] Exchange(byte cmd, byte d0, byte d1, byte d2, byte d3)
        {
            Exception last = null;
            for (int i = 0; i < retryTimes; i++)
            {
                byte[] rx;
                try
                {
                    rx = connection.SendAndReceive(MeterCmdUtil.BuildCmd(cmd, d0, d1, d2, d3), MeterCmdUtil.FrameLength, 1);
                }
                catch (TimeoutException e)
                {
                    last = e;
                    continue;
                }
                finally
                {
                    if (cmdIntervalMs > 0) Thread.Sleep(cmdIntervalMs);
                }
                if (rx == null)
                    last = new TimeoutException("no answer to command " + cmd.ToString("X2"));
                else if (!MeterCmdUtil.IsValidAnswer(cmd, rx))
                    last = new InvalidDataException("bad answer to command " + cmd.ToString("X2") + ": " + BitConverter.ToString(rx));
                else if (rx[1] == MeterCmdUtil.Nak)
                    throw new NotSupportCommand("the meter does not support command " + cmd.ToString("X2"));
                else
                    return rx;
            }
            throw last;
        }
    }

    /// <summary>Finds out which meter answers on a connection.</summary>
    public static class MeterManager
    {
        /// <summary>
        /// Opens the connection, reads the model code and returns a meter for it: a glucose meter
        /// (GenBgmMeter) for codes starting with 4, a blood-pressure meter (GenBpmMeter) for 3, and a
        /// plain meter for others. Throws CreateConnectionException when no meter answers.
        /// </summary>
        public static AbstractMeter GetConnectedMeter(AbstractConnection connection)
        {
            if (connection == null) throw new CreateConnectionException("no connection");
            AbstractMeter meter = new GenericMeter(connection);
            if (!meter.Connect()) throw new CreateConnectionException("no meter answers");
            string code = meter.GetMeterInfo().ProjectNo;
            if (code.StartsWith("4")) return new GenBgmMeter(connection);
            if (code.StartsWith("3")) return new GenBpmMeter(connection);
            return meter;
        }

        /// <summary>Any model, e.g. a thermometer found by GetConnectedMeter.</summary>
        private sealed class GenericMeter : AbstractMeter
        {
            internal GenericMeter(AbstractConnection connection) : base(connection, 1, 20, connection.RxTimeoutInMs, 3)
            {
            }

            protected override bool Accepts(string projectNo)
            {
                return true;
            }
        }
    }
}
