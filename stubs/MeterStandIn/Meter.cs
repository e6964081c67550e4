// Stand-in for a TeldaLor meter (glucose / multi-analyte, blood pressure or thermometer): holds
// readings, a clock, target ranges and a small memory, and answers the 8-byte frames that
// TeldaLor.PcLink's MeterCmdUtil describes, on any byte stream (pty, unix socket, dongle bypass).
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;

namespace MeterStandIn
{
    public sealed class Reading
    {
        public DateTime When;
        public int Kind;          // 0 glucose, 1 blood pressure, 2 temperature, 3 glucose 2-in-1
        public int Value;         // glucose-type value; systolic; object temperature in 0.1 °C
        public int Slot, Status, Analyte;
        public int Diastolic, Pulse;
        public int Ambient, ObjectType; // ambient in 0.1 °C
        public int User = 1;
    }

    public sealed class Meter
    {
        public readonly string Model;
        public readonly char SubModel;
        public readonly int Users;
        /// <summary>Target ranges by slot (0 Gen, 1 AC, 2 PC); null when the model lacks them.</summary>
        public Dictionary<int, int[]> Targets;
        readonly List<Reading>[] memories = { null, new List<Reading>(), new List<Reading>() };
        /// <summary>Memories never written nor cleared: their record count reads 0xFFFF (65535), the "no records" value.</summary>
        readonly HashSet<List<Reading>> erased = new HashSet<List<Reading>>();
        readonly byte[] memory = new byte[256];
        DateTime clock, clockSetAt;
        readonly object gate = new object();

        public Meter(string model, char subModel, int users, DateTime clock)
        {
            if (model.Length != 4 || !model.All(char.IsDigit)) throw new ArgumentException("model code must be 4 digits: " + model);
            Model = model; SubModel = subModel; Users = Math.Max(1, users);
            erased.Add(memories[1]); erased.Add(memories[2]);
            SetClock(clock);
            byte[] id = System.Text.Encoding.ASCII.GetBytes("TD" + model + subModel);
            Array.Copy(id, memory, id.Length);
        }

        public DateTime Clock { get { lock (gate) return clock + (DateTime.Now - clockSetAt); } }
        void SetClock(DateTime t) { clock = t; clockSetAt = DateTime.Now; }

        /// <summary>Adds a reading; each memory is kept newest first (equal times keep their order).</summary>
        public void Add(Reading r)
        {
            lock (gate)
            {
                List<Reading> m = Memory(r.User);
                m.Add(r);
                erased.Remove(m);
                List<Reading> sorted = m.OrderByDescending(x => x.When).ToList();
                m.Clear();
                m.AddRange(sorted);
            }
        }

        public List<Reading> Memory(int user) { return memories[user == 2 && Users > 1 ? 2 : 1]; }

        /// <summary>Takes complete frames off the front of buf and returns the answers; skips noise.</summary>
        public List<byte[]> Feed(List<byte> buf)
        {
            List<byte[]> answers = new List<byte[]>();
            while (buf.Count >= 8)
            {
                byte[] f = buf.GetRange(0, 8).ToArray();
                if (f[0] != 0x51 || f[6] != 0xA3 || f[7] != Sum(f))
                {
                    buf.RemoveAt(0);
                    continue;
                }
                buf.RemoveRange(0, 8);
                answers.Add(Answer(f));
            }
            return answers;
        }

        /// <summary>Answers every frame read from s until it ends.</summary>
        public void Serve(Stream s)
        {
            List<byte> buf = new List<byte>();
            byte[] chunk = new byte[256];
            try
            {
                int n;
                while ((n = s.Read(chunk, 0, chunk.Length)) > 0)
                {
                    for (int i = 0; i < n; i++) buf.Add(chunk[i]);
                    foreach (byte[] a in Feed(buf)) { s.Write(a, 0, a.Length); s.Flush(); }
                }
            }
            catch (IOException) { }
            catch (ObjectDisposedException) { }
        }

        static byte Sum(byte[] f) { int s = 0; for (int i = 0; i < 7; i++) s += f[i]; return (byte)s; }

        static byte[] Frame(byte cmd, int e0, int e1, int e2, int e3)
        {
            byte[] a = { 0x51, cmd, (byte)e0, (byte)e1, (byte)e2, (byte)e3, 0xA5, 0 };
            a[7] = Sum(a);
            return a;
        }

        static byte[] Nak(byte cmd) { return Frame(0x15, cmd, 0, 0, 0); }

        static int Date(DateTime t) { return (t.Year - 2000) << 9 | t.Month << 5 | t.Day; }

        byte[] Answer(byte[] f)
        {
            byte cmd = f[1];
            int d01 = f[2] | f[3] << 8;
            lock (gate)
            {
                switch (cmd)
                {
                    case 0x24:
                        return Frame(cmd, Convert.ToByte(Model.Substring(0, 2), 16), Convert.ToByte(Model.Substring(2, 2), 16), 0, 0);
                    case 0x25:
                        return Frame(cmd, SubModel, Users, 0, 0);
                    case 0x2B:
                        int n = erased.Contains(Memory(f[2])) ? 0xFFFF : Memory(f[2]).Count;
                        return Frame(cmd, n, n >> 8, 0, 0);
                    case 0x26:
                    case 0x27:
                        List<Reading> m = Memory(f[4]);
                        if (d01 >= m.Count) return Frame(cmd, 0xFF, 0xFF, 0xFF, 0xFF);
                        Reading r = m[d01];
                        if (cmd == 0x26) return Frame(cmd, Date(r.When), Date(r.When) >> 8, r.Kind << 5 | r.When.Hour, r.When.Minute);
                        if (r.Kind == 1) return Frame(cmd, r.Value, r.Value >> 8, r.Diastolic, r.Pulse);
                        if (r.Kind == 2) return Frame(cmd, r.Value, r.Value >> 8, r.Ambient, r.ObjectType << 4 | r.Ambient >> 8);
                        return Frame(cmd, r.Value, r.Value >> 8, r.Status << 4 | r.Slot, r.Analyte);
                    case 0x33:
                        SetClock(new DateTime(2000 + (d01 >> 9), (d01 >> 5) & 0x0F, d01 & 0x1F, f[4], f[5], 0));
                        Console.WriteLine("meter " + Model + " clock set to " + clock.ToString("yyyy-MM-dd HH:mm"));
                        return Frame(cmd, f[2], f[3], f[4], f[5]);
                    case 0x52:
                        Memory(f[2]).Clear();
                        erased.Remove(Memory(f[2]));
                        return Frame(cmd, 0, 0, 0, 0);
                    case 0x4A:
                    case 0x4B:
                    case 0x4C:
                        if (Targets == null || f[2] > 2) return Nak(cmd);
                        if (!Targets.ContainsKey(f[2])) Targets[f[2]] = new int[2];
                        int[] t = Targets[f[2]];
                        if (cmd == 0x4B) t[0] = f[3] | f[4] << 8;
                        if (cmd == 0x4C) t[1] = f[3] | f[4] << 8;
                        return Frame(cmd, t[0], t[0] >> 8, t[1], t[1] >> 8);
                    case 0x2A:
                        return Frame(cmd, memory[d01 & 0xFF], memory[(d01 + 1) & 0xFF], memory[(d01 + 2) & 0xFF], memory[(d01 + 3) & 0xFF]);
                    default:
                        return Nak(cmd);
                }
            }
        }
    }
}
