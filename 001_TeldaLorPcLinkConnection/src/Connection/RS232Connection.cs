using System;
using System.IO.Ports;
using System.Threading;
using TeldaLor.PcLink.Exceptions;

namespace TeldaLor.PcLink.Connection
{
    /// <summary>
    /// A meter on a serial port (cable or USB-serial), 8N1. Reads are synchronous: Mono's
    /// SerialPort never raises DataReceived.
    /// </summary>
    public class RS232Connection : AbstractConnection
    {
        protected readonly SerialPort serialPort;

        /// <summary>Does not open the port; ConnectMeter does. BaudRate_Unknown throws ParameterException.</summary>
        public RS232Connection(string portName, BaudRateType baudRate)
        {
            if (baudRate == BaudRateType.BaudRate_Unknown) throw new ParameterException("baud rate unknown");
            serialPort = new SerialPort(portName, (int)baudRate, Parity.None, 8, StopBits.One);
        }

        /// <summary>Opens the port; CreateConnectionException when it cannot.</summary>
        internal virtual void Open()
        {
            if (serialPort.IsOpen) return;
            try
            {
                serialPort.Open();
            }
            catch (Exception e)
            {
                throw new CreateConnectionException(serialPort.PortName + ": " + e.Message);
            }
        }

        public override bool ConnectMeter()
        {
            return OpenAndProbe(Open);
        }

        public override void DisconnectMeter()
        {
            if (serialPort.IsOpen) serialPort.Close();
        }

        protected override void ClearIOBuffer()
        {
            serialPort.DiscardInBuffer();
            serialPort.DiscardOutBuffer();
        }

        public override void Send(byte[] txCmd)
        {
            serialPort.Write(txCmd, 0, txCmd.Length);
        }

        public override byte[] Receive(int rxCmdLength, int rxTimeoutInMS)
        {
            byte[] rx = new byte[rxCmdLength];
            int got = 0;
            DateTime end = DateTime.Now.AddMilliseconds(rxTimeoutInMS);
            while (got < rxCmdLength)
            {
                if (serialPort.BytesToRead > 0)
                    got += serialPort.Read(rx, got, Math.Min(serialPort.BytesToRead, rxCmdLength - got));
                else if (DateTime.Now > end)
                    throw new TimeoutException(serialPort.PortName + ": " + got + " of " + rxCmdLength + " bytes");
                else
                    Thread.Sleep(2);
            }
            return rx;
        }
    }

    /// <summary>
    /// A meter behind a Bluetooth serial port. The radio link is set up when the port opens, so
    /// the first command waits for it to settle, and answers may take longer than on a cable.
    /// </summary>
    public class RS232Connection_forBT : RS232Connection
    {
        private const int LinkSettleMs = 300;

        public RS232Connection_forBT(string portName, BaudRateType baudRate) : base(portName, baudRate)
        {
            RxTimeoutInMs = 3000;
        }

        internal override void Open()
        {
            if (serialPort.IsOpen) return;
            base.Open();
            Thread.Sleep(LinkSettleMs);
        }
    }
}
