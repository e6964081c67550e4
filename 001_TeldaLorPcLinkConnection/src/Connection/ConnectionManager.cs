/*
 * Turns a port name or USB IDs into an opened connection, and finds a Stollmann Bluetooth module's
 * serial port by trial. The Create methods build a connection and call its Open, returning null
 * instead of throwing when opening fails in the expected ways. The result is open but unprobed, so
 * ConnectMeter must still check that a meter answers; it skips the open step because the transport
 * is already open.
 */
using System;
using System.IO.Ports;
using System.Threading;
using log4net;
using TeldaLor.PcLink.Exceptions;

namespace TeldaLor.PcLink.Connection
{
    /// <summary>Opens connections; each returns null when the port or device cannot be opened.</summary>
    public static class ConnectionManager
    {
        private static readonly ILog log = LogManager.GetLogger(typeof(ConnectionManager));

        public static SiliconLabHIDConnection CreateSiliconLabHIDConnection(ushort vid, ushort pid, BaudRateType baudRate)
        {
            // The constructor only stores its arguments. Open closes any half-opened device itself
            // before throwing, so nothing is left to release here.
            SiliconLabHIDConnection c = new SiliconLabHIDConnection(vid, pid, baudRate);
            try
            {
                c.Open();
                return c;
            }
            catch (CreateConnectionException e)
            {
                log.Debug("CreateSiliconLabHIDConnection: " + e.Message);
                return null;
            }
        }

        public static RS232Connection CreateRS232Connection(string portName, BaudRateType baudRate)
        {
            return Open(portName, baudRate, false);
        }

        public static RS232Connection_forBT CreateBTRS232Connection(string portName, BaudRateType baudRate)
        {
            // The cast holds because forBT = true makes Open build an RS232Connection_forBT, and a
            // null result casts to null.
            return (RS232Connection_forBT)Open(portName, baudRate, true);
        }

        private static RS232Connection Open(string portName, BaudRateType baudRate, bool forBT)
        {
            try
            {
                RS232Connection c;
                if (forBT) c = new RS232Connection_forBT(portName, baudRate);
                else c = new RS232Connection(portName, baudRate);
                c.Open();
                return c;
            }
            catch (Exception e)
            {
                // Only a port that will not open or a BaudRate_Unknown rejected by the constructor
                // become null; any other exception is rethrown.
                if (!(e is CreateConnectionException || e is ParameterException)) throw;
                log.Debug("CreateRS232Connection: " + e.Message);
                return null;
            }
        }
    }

    public static class ConnectionParamUtil
    {
        /// <summary>
        /// 115200 is tried before 9600 on each port, so a module answering at both rates is
        /// reported at 115200.
        /// </summary>
        private static readonly BaudRateType[] StollmannRates = { BaudRateType.BaudRate_115200, BaudRateType.BaudRate_9600 };

        /// <summary>
        /// Finds the serial port of a Stollmann Bluetooth module: the first port that answers "AT"
        /// with "OK", tried at 115200 and then 9600 baud. Throws CreateConnectionException when no
        /// port answers.
        /// </summary>
        public static void DetectStollmannBTParam(ref string port, ref BaudRateType baudRate)
        {
            foreach (string name in SerialPort.GetPortNames())
            {
                foreach (BaudRateType rate in StollmannRates)
                {
                    try
                    {
                        // The using block closes the port again even when the module is found, so
                        // the caller gets only a name and a rate.
                        using (SerialPort sp = new SerialPort(name, (int)rate, Parity.None, 8, StopBits.One))
                        {
                            sp.Open();
                            sp.DiscardInBuffer();
                            sp.Write("AT\r");
                            string answer = string.Empty;
                            // Each port and rate gets 200 ms, and text is collected across reads
                            // so an "OK" split over two reads still matches.
                            DateTime end = DateTime.Now.AddMilliseconds(200);
                            while (DateTime.Now < end && !answer.Contains("OK"))
                            {
                                if (sp.BytesToRead > 0) answer += sp.ReadExisting();
                                else Thread.Sleep(5);
                            }
                            if (answer.Contains("OK"))
                            {
                                port = name;
                                baudRate = rate;
                                return;
                            }
                        }
                    }
                    catch (Exception)
                    {
                        // Leaving the rate loop means an exception at 115200 skips 9600 on this
                        // port.
                        break; // the port does not open: no need to try another rate
                    }
                }
            }
            // port and baudRate keep the caller's values here.
            throw new CreateConnectionException("no Stollmann Bluetooth module answers");
        }
    }
}
