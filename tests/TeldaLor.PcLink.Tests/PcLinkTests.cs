using System;
using System.Collections.Generic;
using System.IO;
using System.Net.Sockets;
using System.Runtime.InteropServices;
using System.Threading;
using MeterStandIn;
using TeldaLor.PcLink.Connection;
using TeldaLor.PcLink.Exceptions;
using TeldaLor.PcLink.Meter;
using TeldaLor.PcLink.Meter.Record;
using Xunit;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace PcLinkLibraryTests
{
    /// <summary>Runs the library against the meter and dongle stand-ins, each on its own pty.</summary>
    public class PcLinkTests : IDisposable
    {
        /// <summary>
        /// Holds ptys and connection closers in the order they were opened; Dispose runs them in
        /// that same order, so for Serial the pty is closed before the connection's
        /// DisconnectMeter.
        /// </summary>
        readonly List<IDisposable> cleanup = new List<IDisposable>();
        static readonly DateTime T0 = new DateTime(2024, 5, 1, 8, 0, 0);

        public void Dispose()
        {
            foreach (IDisposable d in cleanup) d.Dispose();
        }

        Meter NewMeter(string model, char sub = '\0', int users = 1)
        {
            // The sub-model defaults to '\0' and the user count to 1; only the 3261 cases pass 'E'
            // and 2.
            return new Meter(model, sub, users, T0);
        }

        /// <summary>Serves the meter on a new pty; returns the pty's path.</summary>
        string Serve(Meter meter)
        {
            Pty pty = new Pty();
            cleanup.Add(pty);
            // A background thread cannot keep the test process alive while the meter sits blocked
            // in Read; the slave path is what the library opens as its port.
            new Thread(() => meter.Serve(pty.Stream)) { IsBackground = true }.Start();
            return pty.SlavePath;
        }

        RS232Connection Serial(Meter meter)
        {
            RS232Connection c = new RS232Connection(Serve(meter), BaudRateType.BaudRate_19200);
            cleanup.Add(new Closer(c));
            return c;
        }

        /// <summary>
        /// Adapts a connection to IDisposable so its DisconnectMeter runs with the other cleanups
        /// after the test.
        /// </summary>
        sealed class Closer : IDisposable
        {
            readonly AbstractConnection c;
            public Closer(AbstractConnection c) { this.c = c; }
            public void Dispose() { c.DisconnectMeter(); }
        }

        [Theory]
        [InlineData("4243", "Td4243")]
        [InlineData("4227", "Td4227")]
        [InlineData("4209", "Td4222")]
        [InlineData("3022", "Td3018_527")]
        [InlineData("3215", "Td3213")]
        [InlineData("3128", "GenBpmMeter")]
        [InlineData("4238", "GenBgmMeter")]
        public void ConnectsAndIdentifiesEachMeterClass(string model, string cls)
        {
            RS232Connection c = Serial(NewMeter(model));
            AbstractMeter m = cls switch
            {
                "Td4243" => new Td4243(c, 7, 0, 300, 3),
                "Td4227" => new Td4227(c, 7, 0, 300, 3),
                "Td4222" => new Td4222(c, 1, 0, 300, 1),
                "Td3018_527" => new Td3018_527(c, 10, 0, 300, 1),
                "Td3213" => new Td3213(c, 7, 0, 300, 3),
                "GenBpmMeter" => new GenBpmMeter(c),
                _ => new GenBgmMeter(c, 1, 0, 300, 3),
            };
            Assert.True(m.Connect());
            Assert.Equal(model, m.GetMeterInfo().ProjectNo);
        }

        [Fact]
        public void ConnectRefusesAnotherModelAndClosesThePort()
        {
            RS232Connection c = Serial(NewMeter("4227"));
            Assert.False(new Td4243(c, 1, 0, 300, 1).Connect());
            Assert.Throws<InvalidOperationException>(() => c.Send(new byte[] { 1 }));
        }

        [Fact]
        public void MeterManagerPicksTheClassByModelCode()
        {
            // 3261 is served with sub-model 'E' and two users; the 1261 case only checks
            // ProjectNo, so it holds for whichever class the manager returns.
            Assert.IsType<GenBgmMeter>(MeterManager.GetConnectedMeter(Serial(NewMeter("4231"))));
            Assert.IsType<GenBpmMeter>(MeterManager.GetConnectedMeter(Serial(NewMeter("3261", 'E', 2))));
            AbstractMeter thermo = MeterManager.GetConnectedMeter(Serial(NewMeter("1261")));
            Assert.Equal("1261", thermo.GetMeterInfo().ProjectNo);
        }

        [Fact]
        public void DownloadsEachRecordTypeWithSlotsAndSpecLimits()
        {
            // Five readings of four kinds: Kind 0 comes back as plain glucose, 3 as a two-in-one
            // record, 1 as blood pressure and 2 as temperature, while Slot 1, 2 and 3 come back as
            // AC, PC and QC.
            Meter meter = NewMeter("4238");
            meter.Add(new Reading { When = T0, Kind = 0, Value = 130, Slot = 1, Analyte = 0 });
            meter.Add(new Reading { When = T0, Kind = 0, Value = 95, Slot = 3, Analyte = 0 });
            meter.Add(new Reading { When = T0.AddHours(-1), Kind = 3, Value = 700, Slot = 2, Analyte = 7 });
            meter.Add(new Reading { When = T0.AddHours(-2), Kind = 1, Value = 128, Diastolic = 82, Pulse = 71 });
            meter.Add(new Reading { When = T0.AddHours(-3), Kind = 2, Value = 366, Ambient = 251, ObjectType = 1 });
            GenBgmMeter m = new GenBgmMeter(Serial(meter), 1, 0, 300, 3);
            Assert.True(m.Connect());
            m.SpecGlucoseHigh = 600;
            m.SpecKetoneHigh = 240;
            // GetRecordAmount(0) counts all five readings regardless of kind.
            Assert.Equal(5, m.GetRecordAmount(0));

            // Records come back in the order they were added: index 0 is the slot-1 reading and
            // index 1 the slot-3 one.
            BloodGlucose bg = Assert.IsType<BloodGlucose>(m.GetRecord(0, 0));
            Assert.Equal((T0, 130, BloodParameter1.AC, 0, 0), (bg.MeasureDateTime, bg.Value, bg.BloodPara1, bg.BloodPara2, bg.MeasuredStatus));
            BloodGlucose qc = Assert.IsType<BloodGlucose>(m.GetRecord(1, 0));
            Assert.Equal((T0, 95, BloodParameter1.QC), (qc.MeasureDateTime, qc.Value, qc.BloodPara1));
            BloodGlucose2in1 two = Assert.IsType<BloodGlucose2in1>(m.GetRecord(2, 0));
            // Analyte 7 comes back as BloodPara2 7, and this reading reports MeasuredStatus 2
            // where the first glucose reported 0.
            Assert.Equal((700, BloodParameter1.PC, 7, 2), (two.Glucose, two.BloodPara1, two.BloodPara2, two.MeasuredStatus));
            BloodPressure bp = Assert.IsType<BloodPressure>(m.GetRecord(3, 0));
            Assert.Equal((128, 82, 71), (bp.Systolic, bp.Diastolic, bp.Pulse));
            Temperature t = Assert.IsType<Temperature>(m.GetRecord(4, 0));
            // Temperatures travel in tenths: Value 366 becomes ObjectTemperature 36.6 and Ambient
            // 251 becomes 25.1.
            Assert.Equal((1, 36.6, 25.1, T0.AddHours(-3)), (t.ObjectType, t.ObjectTemperature, t.AmbientTemperature, t.MeasureDateTime));
            // Index 5 is one past the last of five records and gives null rather than throwing.
            Assert.Null(m.GetRecord(5, 0));
        }

        [Fact]
        public void TwoUserModelKeepsEachUsersRecordsAndClearsThem()
        {
            Meter meter = NewMeter("3261", 'E', 2);
            // User 1 has one reading and user 2 has two; clearing user 2 must leave user 1's count
            // at 1.
            meter.Add(new Reading { When = T0, Kind = 1, Value = 120, Diastolic = 80, Pulse = 60, User = 1 });
            meter.Add(new Reading { When = T0, Kind = 1, Value = 140, Diastolic = 90, Pulse = 70, User = 2 });
            meter.Add(new Reading { When = T0.AddDays(-1), Kind = 1, Value = 141, Diastolic = 91, Pulse = 71, User = 2 });
            AbstractMeter m = MeterManager.GetConnectedMeter(Serial(meter));
            Assert.Equal("E", m.GetMeterInfo().SubModel);
            Assert.Equal(1, m.GetRecordAmount(MeterUserNo.UserNo1));
            Assert.Equal(2, m.GetRecordAmount(MeterUserNo.UserNo2));
            // Index 0 for user 2 is the 140 reading, which was added first and is also the newer
            // of the two.
            Assert.Equal(140, ((BloodPressure)m.GetRecord(0, MeterUserNo.UserNo2)).Systolic);
            m.ClearAllRecords(MeterUserNo.UserNo2);
            Assert.Equal(0, m.GetRecordAmount(MeterUserNo.UserNo2));
            Assert.Equal(1, m.GetRecordAmount(MeterUserNo.UserNo1));
        }

        [Fact]
        public void SetsTheMeterClock()
        {
            Meter meter = NewMeter("4243");
            Td4243 m = new Td4243(Serial(meter), 7, 0, 300, 3);
            Assert.True(m.Connect());
            DateTime when = new DateTime(2025, 12, 31, 23, 59, 0);
            m.SetDateTime(when);
            Assert.InRange(meter.Clock, when, when.AddSeconds(5));
        }

        [Fact]
        public void NamedMeterOverBluetoothKeepsTheLinksLongerAnswerTime()
        {
            Meter meter = NewMeter("4243");
            // A hand-written server takes the place of meter.Serve here so each answer can be held
            // back.
            Pty pty = new Pty();
            cleanup.Add(pty);
            Stream s = pty.Stream;
            new Thread(() =>
            {
                // Bytes are collected across 8-byte reads because a command can arrive in pieces;
                // Feed takes the collected bytes and gives back answers, each sent after a
                // one-second pause.
                List<byte> buf = new List<byte>();
                byte[] chunk = new byte[8];
                int n;
                while ((n = s.Read(chunk, 0, chunk.Length)) > 0)  // the meter's answers come 1 s late, as over a slow radio link
                {
                    for (int i = 0; i < n; i++) buf.Add(chunk[i]);
                    foreach (byte[] a in meter.Feed(buf)) { Thread.Sleep(1000); s.Write(a, 0, a.Length); }
                }
            }) { IsBackground = true }.Start();
            // Connect succeeding here shows the Bluetooth variant of the serial connection waits
            // out answers that each arrive a second late.
            RS232Connection_forBT c = new RS232Connection_forBT(pty.SlavePath, BaudRateType.BaudRate_9600);
            cleanup.Add(new Closer(c));
            Assert.True(new Td4243(c, 1, 0, 500, 1).Connect());
        }

        [Fact]
        public void ReadsAndWritesTargetRanges()
        {
            Meter meter = NewMeter("4255");
            meter.Targets = new Dictionary<int, int[]> { { 1, new[] { 70, 130 } } };
            GenBgmMeter m = new GenBgmMeter(Serial(meter), 1, 0, 300, 3);
            Assert.True(m.Connect());
            int low = 0, high = 0;
            Assert.True(m.ReadBGTargetRange(BloodParameter1.AC, ref low, ref high));
            Assert.Equal((70, 130), (low, high));
            Assert.True(m.WriteBGTargetRange(BloodParameter1.PC, 90, 400));
            Assert.Equal(new[] { 90, 400 }, meter.Targets[2]);
        }

        [Fact]
        public void TargetRangesOnAModelWithoutThemThrowNotSupportCommand()
        {
            GenBgmMeter m = new GenBgmMeter(Serial(NewMeter("4222")), 1, 0, 300, 3);
            Assert.True(m.Connect());
            int low = 0, high = 0;
            // 4222 is served without target ranges, so the read throws rather than returning
            // false; the second assert also pins the exception's full type name.
            Exception e = Assert.Throws<NotSupportCommand>(() => m.ReadBGTargetRange(BloodParameter1.GeneralBG, ref low, ref high));
            Assert.Equal("TeldaLor.PcLink.Exceptions.NotSupportCommand", e.GetType().ToString());
        }

        /// <summary>
        /// Writes the C library environment; overwrite 1 replaces any value already set.
        /// </summary>
        [DllImport("libc")] static extern int setenv(string name, string value, int overwrite);

        [Fact]
        public void WiredHidBridgeReachesTheMeterAndIsNullWithoutIt()
        {
            // The process id in the name keeps separate test processes from sharing one socket
            // file.
            string sock = Path.Combine(Path.GetTempPath(), "pclink-test-" + Environment.ProcessId + ".sock");
            setenv("TELDALOR_HID_SOCKET", sock, 1);
            // With no socket file at the path, the factory gives null instead of a connection.
            File.Delete(sock);
            Assert.Null(ConnectionManager.CreateSiliconLabHIDConnection(0x10C4, 0xEA80, BaudRateType.BaudRate_19200));

            Meter meter = NewMeter("3128");
            meter.Add(new Reading { When = T0, Kind = 1, Value = 118, Diastolic = 76, Pulse = 64 });
            using Socket listener = new Socket(AddressFamily.Unix, SocketType.Stream, ProtocolType.Unspecified);
            listener.Bind(new UnixDomainSocketEndPoint(sock));
            listener.Listen(1);
            // Serves one client over the accepted socket; the catch lets the thread end quietly
            // when Accept fails with a socket error.
            new Thread(() => { try { meter.Serve(new NetworkStream(listener.Accept(), true)); } catch (SocketException) { } }) { IsBackground = true }.Start();
            try
            {
                SiliconLabHIDConnection c = ConnectionManager.CreateSiliconLabHIDConnection(0x10C4, 0xEA80, BaudRateType.BaudRate_19200);
                GenBpmMeter m = new GenBpmMeter(c);
                Assert.True(m.Connect());
                Assert.Equal(118, ((BloodPressure)m.GetRecord(0, 0)).Systolic);
                m.Disconnect();
            }
            finally
            {
                // A Unix socket file stays on disk after the listener closes, so it is deleted
                // even when an assert fails.
                File.Delete(sock);
            }
        }

        [Fact]
        public void PlainHidMeterIsNotConnectedWithoutTheDevice()
        {
            // With no device of these ids attached, Connect gives false instead of throwing.
            Assert.False(new GenBgmMeter(new ST_HIDConnection(0x255A, 0x4FFF), 1, 0, 300, 3).Connect());
        }

        [Fact]
        public void DongleDiscoversConnectsBypassesKeepsItsEepromDisconnectsAndReconnects()
        {
            Meter meter = NewMeter("4243");
            Dongle dongle = new Dongle("ISSC Dongle");
            Dongle.Device device = new Dongle.Device { Mac = "001BDC0F1234", Name = "TD4243", Meter = meter };
            dongle.Devices.Add(device);
            Pty pty = new Pty();
            cleanup.Add(pty);
            new Thread(() => dongle.Serve(pty.Stream)) { IsBackground = true }.Start();
            // The library is given the bare name COM91, so a symlink of that name in the current
            // folder points at the pty's slave; deleting first clears a link left by an earlier
            // test, since creating a link over an existing path throws.
            string link = Path.GetFullPath("COM91");
            File.Delete(link);
            File.CreateSymbolicLink(link, pty.SlavePath);

            ISSCDongleConnection c = new ISSCDongleConnection("COM91", "", 1);
            c.DiscoveryTimeOut = 1500;
            // Discovery runs as preDiscovery, discovery and stopDiscovery, each reporting success,
            // before the list of found devices is read.
            Assert.True(c.preDiscovery());
            Assert.True(c.discovery());
            Assert.True(c.stopDiscovery());
            MacInfo found = Assert.Single(c.getMacList);
            Assert.Equal(("001BDC0F1234", "TD4243"), (found.macAds, found.deviceName));

            c.connectMac = found.macAds;
            Assert.True(c.ConnectMeter());
            // A command passed through the linked device; the reply is checked at bytes 2 and 3
            // only.
            byte[] rx = c.SendAndReceive(new byte[] { 0x51, 0x24, 0, 0, 0, 0, 0xA3 }, 8, 1);
            Assert.Equal(new byte[] { 0x42, 0x43 }, new[] { rx[2], rx[3] });

            Assert.True(c.writeEEPROM(ModuleSettingEnum.BTDeviceName, "Teldalor"));
            Assert.True(c.readEEPROM(ModuleSettingEnum.BTDeviceName));
            // The name reads back padded with zero bytes, hence the TrimEnd.
            Assert.Equal("Teldalor", c.EEPResult.TrimEnd('\0'));
            Assert.True(c.readEEPROM(ModuleSettingEnum.BaudRate));
            Assert.Equal("BaudRate_115200", c.EEPResult);
            c.DisconnectBluetooth();
            Assert.Null(dongle.Linked);

            // A fresh connection on the same link must find and relink the very same device
            // object.
            c = new ISSCDongleConnection("COM91", "", 1);
            c.connectMac = found.macAds;
            Assert.True(c.ConnectMeter());
            Assert.Same(device, dongle.Linked);
            c.DisconnectBluetooth();
            File.Delete(link);
        }

        /// <summary>Serves a dongle on a new pty, linked as COM91 in the current folder; returns a connection to it.</summary>
        ISSCDongleConnection OnDongle(Action<Stream> serve)
        {
            Pty pty = new Pty();
            cleanup.Add(pty);
            new Thread(() => serve(pty.Stream)) { IsBackground = true }.Start();
            string link = Path.GetFullPath("COM91");
            File.Delete(link);
            File.CreateSymbolicLink(link, pty.SlavePath);
            return new ISSCDongleConnection("COM91", "", 1);
        }

        [Fact]
        public void DongleDiscoveryKeepsADeviceReportedInTheFirstEvent()
        {
            Dongle dongle = new Dongle("ISSC Dongle") { EmptyFirstReport = false };
            dongle.Devices.Add(new Dongle.Device { Mac = "001BDC0F1234", Name = "TD4243" });
            ISSCDongleConnection c = OnDongle(dongle.Serve);
            c.DiscoveryTimeOut = 1500;
            Assert.True(c.preDiscovery());
            Assert.True(c.discovery());
            Assert.Equal("001BDC0F1234", Assert.Single(c.getMacList).macAds);
        }

        [Fact]
        public void DongleBypassWithoutAnswerGivesNullNotTheLastReply()
        {
            Dongle dongle = new Dongle("ISSC Dongle");
            dongle.Devices.Add(new Dongle.Device { Mac = "001BDC0F1234", Name = "TD4243", Meter = NewMeter("4243") });
            ISSCDongleConnection c = OnDongle(dongle.Serve);
            // connectMac is set directly to the known address, skipping discovery.
            c.connectMac = "001BDC0F1234";
            Assert.True(c.ConnectMeter());
            Assert.NotNull(c.SendAndReceive(new byte[] { 0x51, 0x24, 0, 0, 0, 0, 0xA3 }, 8, 1));
            Assert.Null(c.ByPassSend(new byte[] { 0x51, 0x24, 0, 0, 0, 0, 0xA3, 0x00 }, 8));  // bad checksum: the meter stays silent
        }

        [Fact]
        public void DongleNameLongerThanItsFieldIsCutAtSixteenBytes()
        {
            Dongle dongle = new Dongle("ISSC Dongle");
            ISSCDongleConnection c = OnDongle(dongle.Serve);
            Assert.True(c.preDiscovery());
            // Twenty characters go in; only the first 16, "Teldalor meter 1", read back.
            Assert.True(c.writeEEPROM(ModuleSettingEnum.BTDeviceName, "Teldalor meter 12345"));
            Assert.True(c.readEEPROM(ModuleSettingEnum.BTDeviceName));
            Assert.Equal("Teldalor meter 1", c.EEPResult);
            Assert.Equal(0, dongle.Eeprom[0x0B + 16]);  // the byte after the name field is kept
        }

        [Fact]
        public void ShortDongleEventFailsTheCommand()
        {
            // The server answers each read, whatever its size, with the same 4-byte event, so
            // every command preDiscovery sends gets the short reply.
            ISSCDongleConnection c = OnDongle(s =>
            {
                byte[] f = new byte[8];
                while (s.Read(f, 0, 8) > 0)  // answers with a command-complete event one byte short
                    s.Write(new byte[] { 0x04, 0xC0, 0x01, 0x00 }, 0, 4);
            });
            Assert.False(c.preDiscovery());
        }

        [Fact]
        public void NoAnswerGivesFalseOrMinusOne()
        {
            Pty pty = new Pty(); // nobody serves it
            cleanup.Add(pty);
            RS232Connection c = new RS232Connection(pty.SlavePath, BaudRateType.BaudRate_9600);
            cleanup.Add(new Closer(c));
            // With nobody answering, Connect ends with false; a path with no device behind it
            // makes the factory return null.
            Assert.False(new Td4243(c, 2, 0, 100, 1).Connect());
            Assert.Null(ConnectionManager.CreateRS232Connection("/nonexistent/COM99", BaudRateType.BaudRate_9600));
        }

        [Fact]
        public void AnswerWithBadChecksumIsRejected()
        {
            Pty pty = new Pty();
            cleanup.Add(pty);
            Stream s = pty.Stream;
            new Thread(() =>
            {
                byte[] f = new byte[8];
                while (s.Read(f, 0, 8) > 0)  // answers every command with a damaged model-code frame
                    s.Write(new byte[] { 0x51, 0x24, 0x42, 0x43, 0, 0, 0xA5, 0x00 }, 0, 8);
            }) { IsBackground = true }.Start();
            RS232Connection c = new RS232Connection(pty.SlavePath, BaudRateType.BaudRate_9600);
            cleanup.Add(new Closer(c));
            // The same damaged answer gives a different outcome at each entry point: ConnectMeter
            // returns false, GetMeterInfo throws InvalidDataException and GetRecordAmount returns
            // -1.
            Assert.False(c.ConnectMeter());
            Assert.Throws<InvalidDataException>(() => new GenBgmMeter(c, 1, 0, 200, 2).GetMeterInfo());
            Assert.Equal(-1, new GenBgmMeter(c, 1, 0, 200, 2).GetRecordAmount(0));
        }
    }
}
