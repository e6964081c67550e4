/*
 * Drives a Silicon Labs HID-to-UART bridge through its vendor library. Open takes the first bridge
 * with the stored VID/PID and sets its UART to the given baud rate, 8N1, with no flow control.
 * Every open failure reaches the caller as CreateConnectionException after any half-opened handle
 * is closed, and OpenAndProbe turns that into a false ConnectMeter. Afterwards Send and Receive
 * pass frames straight to the bridge. Any failed or short transfer becomes TimeoutException, so
 * the base class's retry loop handles it like a missing answer.
 */
using System;
using System.Runtime.InteropServices;
using TeldaLor.PcLink.Exceptions;

namespace TeldaLor.PcLink.Connection
{
    /// <summary>
    /// A meter cable with Silicon Labs' HID-to-UART bridge, through the vendor's HID-to-UART
    /// library (SLABHIDtoUART.dll on Windows, libslabhidtouart.so on Linux), 8N1, no flow control.
    /// </summary>
    public class SiliconLabHIDConnection : AbstractConnection
    {
        private const string Lib = "slabhidtouart";
        /// <summary>
        /// 0 is success; 0x12 is the read-timeout status that Receive tells apart from other
        /// failures.
        /// </summary>
        private const int HID_UART_SUCCESS = 0x00, HID_UART_READ_TIMED_OUT = 0x12;
        private const byte HID_UART_EIGHT_DATA_BITS = 0x03, HID_UART_NO_PARITY = 0x00, HID_UART_SHORT_STOP_BIT = 0x00, HID_UART_NO_FLOW_CONTROL = 0x00;

        [DllImport(Lib)] private static extern int HidUart_GetNumDevices(ref uint numDevices, ushort vid, ushort pid);
        [DllImport(Lib)] private static extern int HidUart_Open(ref IntPtr device, uint deviceNum, ushort vid, ushort pid);
        [DllImport(Lib)] private static extern int HidUart_Close(IntPtr device);
        [DllImport(Lib)] private static extern int HidUart_SetUartConfig(IntPtr device, uint baudRate, byte dataBits, byte parity, byte stopBits, byte flowControl);
        [DllImport(Lib)] private static extern int HidUart_SetTimeouts(IntPtr device, uint readTimeout, uint writeTimeout);
        [DllImport(Lib)] private static extern int HidUart_FlushBuffers(IntPtr device, int flushTransmit, int flushReceive);
        [DllImport(Lib)] private static extern int HidUart_Write(IntPtr device, byte[] buffer, uint numBytesToWrite, ref uint numBytesWritten);
        [DllImport(Lib)] private static extern int HidUart_Read(IntPtr device, byte[] buffer, uint numBytesToRead, ref uint numBytesRead);

        private readonly ushort vid, pid;
        /// <summary>
        /// Passed as uint straight to SetUartConfig; the BaudRateType values are rates in bits per
        /// second, e.g. 9600.
        /// </summary>
        private readonly BaudRateType baudRate;
        private IntPtr device = IntPtr.Zero;

        /// <summary>Does not open the device; ConnectMeter does.</summary>
        public SiliconLabHIDConnection(ushort vid, ushort pid, BaudRateType baudRate)
        {
            this.vid = vid;
            this.pid = pid;
            this.baudRate = baudRate;
        }

        /// <summary>Opens the first bridge with this VID/PID; CreateConnectionException when there is none.</summary>
        internal void Open()
        {
            // An open device is kept, so ConnectMeter after ConnectionManager's Open only probes.
            if (device != IntPtr.Zero) return;
            try
            {
                uint n = 0;
                Check(HidUart_GetNumDevices(ref n, vid, pid), "GetNumDevices");
                // Thrown inside the try, so the first catch rethrows it unchanged; DisconnectMeter
                // there finds nothing to close.
                if (n == 0) throw new CreateConnectionException("no HID-to-UART device " + vid.ToString("X4") + ":" + pid.ToString("X4"));
                IntPtr d = IntPtr.Zero;
                Check(HidUart_Open(ref d, 0, vid, pid), "Open");
                // Stored before SetUartConfig so that, if configuring fails, the catch's
                // DisconnectMeter can close the opened handle.
                device = d;
                Check(HidUart_SetUartConfig(device, (uint)baudRate, HID_UART_EIGHT_DATA_BITS, HID_UART_NO_PARITY, HID_UART_SHORT_STOP_BIT, HID_UART_NO_FLOW_CONTROL), "SetUartConfig");
            }
            catch (CreateConnectionException)
            {
                // Closes a device opened before a later step failed and resets device to
                // IntPtr.Zero, so the next Open starts over.
                DisconnectMeter();
                throw;
            }
            catch (Exception e)
            {
                // DllNotFoundException when the driver library is missing.
                DisconnectMeter();
                throw new CreateConnectionException(e.Message);
            }
        }

        /// <summary>
        /// Any non-success status becomes CreateConnectionException naming the call and the status
        /// in hex; e.g. status 18 prints as "status 12".
        /// </summary>
        private static void Check(int status, string what)
        {
            if (status != HID_UART_SUCCESS) throw new CreateConnectionException("HidUart_" + what + " status " + status.ToString("X2"));
        }

        public override bool ConnectMeter()
        {
            return OpenAndProbe(Open);
        }

        public override void DisconnectMeter()
        {
            if (device == IntPtr.Zero) return;
            HidUart_Close(device);
            device = IntPtr.Zero;
        }

        protected override void ClearIOBuffer()
        {
            // Both flags set: pending bytes in both directions are dropped before each
            // SendAndReceive try. The returned status is ignored.
            HidUart_FlushBuffers(device, 1, 1);
        }

        public override void Send(byte[] txCmd)
        {
            uint written = 0;
            int status = HidUart_Write(device, txCmd, (uint)txCmd.Length, ref written);
            // A partial write also fails, as TimeoutException, so SendAndReceive may retry.
            if (status != HID_UART_SUCCESS || written != txCmd.Length)
                throw new TimeoutException("HidUart_Write status " + status.ToString("X2"));
        }

        public override byte[] Receive(int rxCmdLength, int rxTimeoutInMS)
        {
            byte[] rx = new byte[rxCmdLength];
            uint read = 0;
            // The read timeout is set on every call because each Receive may pass a different
            // wait; the write timeout stays at 1000 ms.
            HidUart_SetTimeouts(device, (uint)rxTimeoutInMS, 1000);
            int status = HidUart_Read(device, rx, (uint)rxCmdLength, ref read);
            // This check comes first, so a timeout or short answer reports its byte count, e.g.
            // "HID: 5 of 8 bytes". Only a full read with another error status reaches the next
            // check.
            if (status == HID_UART_READ_TIMED_OUT || read < rxCmdLength)
                throw new TimeoutException("HID: " + read + " of " + rxCmdLength + " bytes");
            if (status != HID_UART_SUCCESS)
                throw new TimeoutException("HidUart_Read status " + status.ToString("X2"));
            return rx;
        }
    }
}
