// Stand-in for the ISSC Bluetooth dongle that TeldaLor.PcLink's ISSCDongleConnection drives: it
// answers the HCI commands (reset, link configuration, open/close link, discovery) with 04 C0 /
// C1 / C2 events, the "+ISSC_R_EEP" / "+ISSC_W_EEP" AT frames from its EEPROM, and passes
// "+ISSC_BYPASS:" bytes to the linked meter stand-in, returning the meter's answer.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text;
using System.Threading;

namespace MeterStandIn
{
    /// <summary>
    /// Answers a byte stream in a loop until it ends: a 0x01 frame is read as a little-endian
    /// opcode, a length and parameters, and Hci replies with 04 C0 completion, C1 link or C2
    /// discovery events, while a 0x02 frame has its text unwrapped from CR LF and handed to At. At
    /// reads or writes the Eeprom array as hex text, or adds "+ISSC_BYPASS:" bytes to a buffer kept
    /// across frames and sends back every answer the linked device's Meter gives for it. An open
    /// link finds its device only by the address an earlier FD10 configuration stored; reset and
    /// close clear the link. A type byte that is neither 0x01 nor 0x02 is skipped.
    /// </summary>
    public sealed class Dongle
    {
        public sealed class Device
        {
            public string Mac;   // 12 hex digits, most significant first
            public string Name;
            public Meter Meter;
        }

        public readonly List<Device> Devices = new List<Device>();
        public readonly byte[] Eeprom = new byte[0x200];
        public bool EmptyFirstReport = true;   // discovery opens with an empty 04 C2 event before the device reports
        string configuredMac = string.Empty;
        Device linked;
        /// <summary>The device the open link reaches; null while no link is open.</summary>
        public Device Linked { get { return linked; } }
        readonly List<byte> bypass = new List<byte>();

        public Dongle(string name)
        {
            byte[] n = Encoding.ASCII.GetBytes(name);
            Array.Copy(n, 0, Eeprom, 0x000B, Math.Min(16, n.Length));
            Eeprom[0x0021] = 5;    // UART 115200
            Eeprom[0x00B2] = 0x40; // link-back visible
        }

        /// <summary>Answers every dongle frame read from s until it ends.</summary>
        public void Serve(Stream s)
        {
            try
            {
                while (true)
                {
                    int type = s.ReadByte();
                    if (type < 0) return;
                    if (type == 0x01)
                    {
                        byte[] h = ReadExactly(s, 3);
                        Hci(s, h[1] << 8 | h[0], ReadExactly(s, h[2]));
                    }
                    else if (type == 0x02)
                    {
                        byte[] h = ReadExactly(s, 4);
                        byte[] body = ReadExactly(s, h[2]);    // CR LF text CR LF
                        At(s, body.Skip(2).Take(body.Length - 4).ToArray());
                    }
                }
            }
            catch (IOException) { }
            catch (ObjectDisposedException) { }
        }

        static byte[] ReadExactly(Stream s, int n)
        {
            byte[] b = new byte[n];
            for (int got = 0; got < n;)
            {
                int r = s.Read(b, got, n - got);
                if (r <= 0) throw new EndOfStreamException();
                got += r;
            }
            return b;
        }

        static void Send(Stream s, params byte[] b) { s.Write(b, 0, b.Length); s.Flush(); }
        static void Event(Stream s, byte code, params byte[] data)
        {
            Send(s, new byte[] { 0x04, code, (byte)data.Length }.Concat(data).ToArray());
        }
        static void Complete(Stream s, int opcode, byte status) { Event(s, 0xC0, 0x01, status, (byte)opcode, (byte)(opcode >> 8)); }
        static void Link(Stream s, byte notice) { Event(s, 0xC1, 0x00, notice); }

        void Hci(Stream s, int opcode, byte[] p)
        {
            switch (opcode)
            {
                case 0xFD24: // reset
                    linked = null;
                    Complete(s, opcode, 0x00);
                    break;
                case 0xFD10: // set device configuration: 14 = target address (reversed), 12 = filter
                    if (p.Length >= 7 && p[0] == 0x14)
                        configuredMac = string.Concat(p.Skip(1).Take(6).Reverse().Select(b => b.ToString("X2")));
                    Complete(s, opcode, 0x00);
                    break;
                case 0xFD11: // open link: 00 00 for discovery, otherwise to the configured address
                    if (p.Length >= 2 && p[0] == 0 && p[1] == 0) { Link(s, 0x80); break; }
                    linked = Devices.FirstOrDefault(d => d.Mac.Equals(configuredMac, StringComparison.OrdinalIgnoreCase));
                    Link(s, linked != null ? (byte)0x80 : (byte)0x81);
                    break;
                case 0xFD13: // close link
                    linked = null;
                    Link(s, 0x00);
                    break;
                case 0xFD12: // discovery: mode 02 reports, 00 stops
                    if (p.Length > 0 && p[0] == 0x02)
                    {
                        if (EmptyFirstReport) Event(s, 0xC2, 0x00);
                        Thread.Sleep(100);
                        foreach (Device d in Devices)
                        {
                            byte[] rec = new byte[42];
                            for (int i = 0; i < 6; i++) rec[i] = Convert.ToByte(d.Mac.Substring(10 - 2 * i, 2), 16);
                            byte[] name = Encoding.ASCII.GetBytes(d.Name);
                            Array.Copy(name, 0, rec, 10, Math.Min(16, name.Length));
                            Event(s, 0xC2, rec);
                        }
                    }
                    else Complete(s, opcode, 0x00);
                    break;
                default:
                    Complete(s, opcode, 0x01);
                    break;
            }
        }

        void At(Stream s, byte[] text)
        {
            string t = Encoding.ASCII.GetString(text);
            if (t.StartsWith("+ISSC_R_EEP:"))
            {
                int addr = Convert.ToInt32(t.Substring(12, 4), 16), len = Convert.ToInt32(t.Substring(16, 2), 16);
                string hex = string.Concat(Eeprom.Skip(addr).Take(len).Select(b => b.ToString("X2")));
                Send(s, Encoding.ASCII.GetBytes("\x02OK\r\n+ISSC_R_EEP:" + len.ToString("X2") + hex + "\r"));
            }
            else if (t.StartsWith("+ISSC_W_EEP:"))
            {
                int addr = Convert.ToInt32(t.Substring(12, 4), 16), len = Convert.ToInt32(t.Substring(16, 2), 16);
                for (int i = 0; i < len; i++) Eeprom[addr + i] = Convert.ToByte(t.Substring(18 + 2 * i, 2), 16);
                Send(s, Encoding.ASCII.GetBytes("\x02OK\r\n"));
            }
            else if (t.StartsWith("+ISSC_BYPASS:") && linked != null)
            {
                bypass.AddRange(text.Skip(13));
                foreach (byte[] answer in linked.Meter.Feed(bypass))
                    Send(s, Encoding.ASCII.GetBytes("\x02OK\r\nRX:" + answer.Length.ToString("D4") + "\r\n").Concat(answer).ToArray());
            }
        }
    }
}
