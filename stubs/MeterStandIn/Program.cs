// Stand-in for a meter plugged into this machine (and, on request, for the ISSC Bluetooth dongle
// that finds it): serves one Meter on a pty symlinked as <dir>/COM<n> (and /dev/ttyUSB<n>, so
// Mono's SerialPort.GetPortNames lists it) and on the unix socket the HID-to-UART driver
// stand-in (stubs/native/libslabhidtouart.so) connects to. Runs until killed.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Net.Sockets;
using System.Runtime.InteropServices;
using System.Threading;

namespace MeterStandIn
{
    static class Program
    {
        const string Usage = @"usage: MeterStandIn --model CODE [--sub LETTER] [--users N]
  [--com N] [--dir DIR] [--hid-socket PATH] [--target gen|ac|pc=LOW-HIGH]...
  [--bg TIME,VALUE[,SLOT[,STATUS[,ANALYTE]]]]... [--bg2in1 (same)]...
  [--bp TIME,SYS,DIA,PULSE[,USER]]... [--temp TIME,OBJECT_C,AMBIENT_C[,TYPE]]...
  [--dongle-com N --mac HEX12]";

        static int Main(string[] args)
        {
            Dictionary<string, List<string>> o = new Dictionary<string, List<string>>();
            for (int i = 0; i + 1 < args.Length; i += 2)
            {
                if (!o.ContainsKey(args[i])) o[args[i]] = new List<string>();
                o[args[i]].Add(args[i + 1]);
            }
            if (!o.ContainsKey("--model") || args.Length % 2 != 0) { Console.Error.WriteLine(Usage); return 2; }
            Func<string, string, string> one = (k, d) => o.ContainsKey(k) ? o[k][0] : d;
            Func<string, List<string>> all = k => o.ContainsKey(k) ? o[k] : new List<string>();

            string sub = one("--sub", "");
            Meter meter = new Meter(one("--model", ""), sub.Length > 0 ? char.ToUpper(sub[0]) : '\0',
                int.Parse(one("--users", "1")), DateTime.Now);
            foreach (string t in all("--target"))
            {
                if (meter.Targets == null) meter.Targets = new Dictionary<int, int[]>();
                string[] kv = t.Split('='), lh = kv[1].Split('-');
                meter.Targets[Array.IndexOf(new[] { "gen", "ac", "pc" }, kv[0].ToLower())] = new[] { int.Parse(lh[0]), int.Parse(lh[1]) };
            }
            foreach (string r in all("--bg")) meter.Add(Glucose(r, 0));
            foreach (string r in all("--bg2in1")) meter.Add(Glucose(r, 3));
            foreach (string r in all("--bp"))
            {
                string[] f = r.Split(',');
                meter.Add(new Reading { When = Time(f[0]), Kind = 1, Value = int.Parse(f[1]), Diastolic = int.Parse(f[2]), Pulse = int.Parse(f[3]), User = f.Length > 4 ? int.Parse(f[4]) : 1 });
            }
            foreach (string r in all("--temp"))
            {
                string[] f = r.Split(',');
                meter.Add(new Reading { When = Time(f[0]), Kind = 2, Value = Tenths(f[1]), Ambient = Tenths(f[2]), ObjectType = f.Length > 3 ? int.Parse(f[3]) : 0 });
            }

            string dir = Path.GetFullPath(one("--dir", "."));
            List<string> links = new List<string>();
            Action<PosixSignalContext> cleanUp = c => { foreach (string l in links) File.Delete(l); };
            using PosixSignalRegistration term = PosixSignalRegistration.Create(PosixSignal.SIGTERM, cleanUp);
            using PosixSignalRegistration intr = PosixSignalRegistration.Create(PosixSignal.SIGINT, cleanUp);

            Pty pty = new Pty();
            Link(pty.SlavePath, int.Parse(one("--com", "7")), dir, links);
            new Thread(() => { while (true) meter.Serve(pty.Stream); }) { IsBackground = true }.Start();

            if (o.ContainsKey("--dongle-com"))
            {
                Dongle dongle = new Dongle("ISSC Dongle");
                dongle.Devices.Add(new Dongle.Device { Mac = one("--mac", "001BDC000001").ToUpper(), Name = "TD" + meter.Model, Meter = meter });
                Pty dpty = new Pty();
                Link(dpty.SlavePath, int.Parse(one("--dongle-com", "8")), dir, links);
                new Thread(() => { while (true) dongle.Serve(dpty.Stream); }) { IsBackground = true }.Start();
            }

            string sock = one("--hid-socket", Environment.GetEnvironmentVariable("TELDALOR_HID_SOCKET") ?? "/tmp/teldalor-hid-meter.sock");
            File.Delete(sock);
            links.Add(sock);
            Socket listener = new Socket(AddressFamily.Unix, SocketType.Stream, ProtocolType.Unspecified);
            listener.Bind(new UnixDomainSocketEndPoint(sock));
            listener.Listen(4);
            Console.WriteLine("meter " + meter.Model + " on HID socket " + sock);
            while (true)
            {
                Socket c = listener.Accept();
                new Thread(() => { using (NetworkStream ns = new NetworkStream(c, true)) meter.Serve(ns); }) { IsBackground = true }.Start();
            }
        }

        static void Link(string slave, int com, string dir, List<string> links)
        {
            string l = Path.Combine(dir, "COM" + com);
            File.Delete(l);
            File.CreateSymbolicLink(l, slave);
            links.Add(l);
            Console.WriteLine("COM" + com + ": " + l + " -> " + slave);
            try
            {
                string dev = "/dev/ttyUSB" + com;
                File.Delete(dev);
                File.CreateSymbolicLink(dev, slave);
                links.Add(dev);
            }
            catch (Exception e)
            {
                Console.WriteLine("(no /dev/ttyUSB" + com + ", so Mono's GetPortNames will not list it: " + e.Message + ")");
            }
        }

        static DateTime Time(string s) { return DateTime.ParseExact(s, "yyyy-MM-ddTHH:mm", CultureInfo.InvariantCulture); }
        static int Tenths(string s) { return (int)Math.Round(double.Parse(s, CultureInfo.InvariantCulture) * 10); }

        static Reading Glucose(string s, int kind)
        {
            string[] f = s.Split(',');
            Func<int, int> at = i => f.Length > i ? int.Parse(f[i]) : 0;
            return new Reading { When = Time(f[0]), Kind = kind, Value = at(1), Slot = at(2), Status = at(3), Analyte = at(4) };
        }
    }
}
