/*
 * Talks to a meter over hidapi's hidraw backend: ConnectMeter opens the device by vendor and
 * product ID once and then probes it with a model-code command. Send writes one report holding
 * report ID 0, the frame length and the frame, and answers arrive in reports whose first byte
 * counts the payload bytes that follow. Payload is gathered in a pending list, so Receive can
 * assemble an answer spread over several reports and keep surplus bytes. ClearIOBuffer empties
 * both that list and the reports the device has already queued.
 */
using System;
using System.Collections.Generic;
using System.Runtime.InteropServices;
using System.Threading;
using log4net;

namespace TeldaLor.PcLink.Connection
{
    /// <summary>
    /// A meter that is a plain USB HID device (model 4261), through hidapi (Debian's
    /// libhidapi-hidraw0). Each 64-byte report carries a length byte and that many frame bytes;
    /// output reports are preceded by report ID 0.
    /// </summary>
    public class ST_HIDConnection : AbstractConnection
    {
        private static readonly ILog log = LogManager.GetLogger(typeof(ST_HIDConnection));
        private const string Lib = "libhidapi-hidraw.so.0";
        private const int ReportSize = 64;

        [DllImport(Lib)] private static extern int hid_init();
        [DllImport(Lib)] private static extern IntPtr hid_open(ushort vendorId, ushort productId, IntPtr serialNumber);
        [DllImport(Lib)] private static extern void hid_close(IntPtr device);
        [DllImport(Lib)] private static extern int hid_write(IntPtr device, byte[] data, UIntPtr length);
        [DllImport(Lib)] private static extern int hid_read_timeout(IntPtr device, byte[] data, UIntPtr length, int milliseconds);

        private readonly ushort vid, pid;
        /// <summary>
        /// IntPtr.Zero means closed. ConnectMeter opens only while it is zero, so a second
        /// ConnectMeter reuses the handle and only probes again.
        /// </summary>
        private IntPtr device = IntPtr.Zero;
        private readonly List<byte> pending = new List<byte>();

        public ST_HIDConnection(ushort vid, ushort pid)
        {
            this.vid = vid;
            this.pid = pid;
        }

        /// <summary>False when no such device is plugged in (or hidapi is missing).</summary>
        public override bool ConnectMeter()
        {
            try
            {
                if (device == IntPtr.Zero)
                {
                    // hid_init's result is not checked; a zero handle from hid_open reports
                    // failure. A missing library makes these calls throw, which is caught below.
                    hid_init();
                    device = hid_open(vid, pid, IntPtr.Zero);
                    if (device == IntPtr.Zero)
                    {
                        log.Debug("no HID device " + vid.ToString("X4") + ":" + pid.ToString("X4"));
                        return false;
                    }
                }
            }
            catch (Exception e)
            {
                log.Debug("ConnectMeter: " + e.Message);
                return false;
            }
            return ProbeMeter();
        }

        public override void DisconnectMeter()
        {
            if (device == IntPtr.Zero) return;
            hid_close(device);
            device = IntPtr.Zero;
        }

        protected override void ClearIOBuffer()
        {
            pending.Clear();
            byte[] report = new byte[ReportSize];
            // A zero timeout returns at once, so this drains only the reports already queued and
            // stops at the first empty read or error.
            while (hid_read_timeout(device, report, (UIntPtr)ReportSize, 0) > 0)
            {
            }
        }

        public override void Send(byte[] txCmd)
        {
            // ReportSize + 1 because hidapi takes the report ID as the first byte, so report[0]
            // stays 0 and the frame starts at report[2]. Example: a 7-byte frame gives report[1] =
            // 7 and fills report[2..8], and the rest stays zero.
            byte[] report = new byte[ReportSize + 1];
            report[1] = (byte)txCmd.Length;
            Array.Copy(txCmd, 0, report, 2, txCmd.Length);
            // Thrown as TimeoutException so SendAndReceive treats a failed write like a missing
            // answer and may try again.
            if (hid_write(device, report, (UIntPtr)report.Length) < 0) throw new TimeoutException("hid_write failed");
        }

        public override byte[] Receive(int rxCmdLength, int rxTimeoutInMS)
        {
            DateTime end = DateTime.Now.AddMilliseconds(rxTimeoutInMS);
            byte[] report = new byte[ReportSize];
            while (pending.Count < rxCmdLength)
            {
                // The remaining wait shrinks with each read, so all reports together share
                // rxTimeoutInMS.
                int wait = (int)(end - DateTime.Now).TotalMilliseconds;
                if (wait <= 0) throw new TimeoutException("HID: " + pending.Count + " of " + rxCmdLength + " bytes");
                // hid_read_timeout returns 0 when nothing arrived in time and a negative value on
                // error; an error is also thrown as a retryable timeout.
                int n = hid_read_timeout(device, report, (UIntPtr)ReportSize, wait);
                if (n < 0) throw new TimeoutException("hid_read failed");
                // Keeps bytes 1 to report[0], never past the n bytes read. Example: n = 64 and
                // report[0] = 8 adds report[1..8].
                if (n > 0)
                    for (int i = 1; i <= report[0] && i < n; i++) pending.Add(report[i]);
                else
                    Thread.Sleep(1);
            }
            // Exactly rxCmdLength bytes are returned. Surplus stays pending for the next Receive
            // unless ClearIOBuffer runs first.
            byte[] rx = pending.GetRange(0, rxCmdLength).ToArray();
            pending.RemoveRange(0, rxCmdLength);
            return rx;
        }
    }
}
