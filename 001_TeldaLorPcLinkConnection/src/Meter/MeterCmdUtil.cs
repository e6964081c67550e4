using System;

namespace TeldaLor.PcLink.Meter
{
    /// <summary>
    /// The meter frame. Every exchange is one 8-byte command and one 8-byte answer:
    /// <code>
    /// command: 51 CC D0 D1 D2 D3 A3 SS      answer: 51 CC E0 E1 E2 E3 A5 SS
    /// refusal: 51 15 CC 00 00 00 A5 SS      (the model lacks command CC: NotSupportCommand)
    /// </code>
    /// SS is the low byte of the sum of the 7 bytes before it. 16-bit numbers are little-endian.
    /// A date is 16 bits: (year - 2000) &lt;&lt; 9 | month &lt;&lt; 5 | day. Users: 0 (single-user meter), 1, 2.
    /// <list type="table">
    /// <item>24 model code: E0 E1 = the four digits in BCD (4243 gives 42 43)</item>
    /// <item>25 meter info: E0 = sub-model letter in ASCII (00 none), E1 = number of users</item>
    /// <item>2B record count: D0 = user; E0 E1 = count (0 or FFFF when empty)</item>
    /// <item>26 record time: D0 D1 = index (0 newest), D2 = user; E0 E1 = date,
    ///     E2 = kind &lt;&lt; 5 | hour (kind 0 glucose, 1 blood pressure, 2 temperature, 3 glucose 2-in-1),
    ///     E3 = minute; all four FF when there is no record at that index</item>
    /// <item>27 record value: D0 D1 = index, D2 = user; glucose and 2-in-1: E0 E1 = value,
    ///     E2 = status &lt;&lt; 4 | slot, E3 = analyte; blood pressure: E0 E1 = systolic, E2 = diastolic,
    ///     E3 = pulse; temperature: E0 E1 = object in 0.1 °C, E2 E3 = object type &lt;&lt; 12 | ambient in 0.1 °C</item>
    /// <item>33 set clock: D0 D1 = date, D2 = hour, D3 = minute; the answer echoes them</item>
    /// <item>52 clear records: D0 = user</item>
    /// <item>4A read target range: D0 = BloodParameter1 (0 Gen, 1 AC, 2 PC); E0 E1 = low, E2 E3 = high</item>
    /// <item>4B / 4C write target low / high: D0 = BloodParameter1, D1 D2 = value</item>
    /// <item>2A memory data: D0 D1 = address; E0..E3 = the 4 bytes there</item>
    /// </list>
    /// </summary>
    public static class MeterCmdUtil
    {
        internal const int FrameLength = 8;
        internal const byte Start = 0x51, CmdStop = 0xA3, AnswerStop = 0xA5, Nak = 0x15;
        internal const byte CmdModelCode = 0x24, CmdMeterInfo = 0x25, CmdRecordCount = 0x2B,
            CmdRecordTime = 0x26, CmdRecordValue = 0x27, CmdSetClock = 0x33, CmdClear = 0x52,
            CmdReadTarget = 0x4A, CmdWriteTargetLow = 0x4B, CmdWriteTargetHigh = 0x4C, CmdMemory = 0x2A;

        /// <summary>Returns a copy of cmd with the low byte of the sum of its bytes appended.</summary>
        public static byte[] AppendOneByteCheckSumToCmd(byte[] cmd)
        {
            byte[] result = new byte[cmd.Length + 1];
            Array.Copy(cmd, result, cmd.Length);
            result[cmd.Length] = CheckSum(cmd, cmd.Length);
            return result;
        }

        internal static byte CheckSum(byte[] data, int count)
        {
            int sum = 0;
            for (int i = 0; i < count; i++) sum += data[i];
            return (byte)sum;
        }

        internal static byte[] BuildCmd(byte cmd, byte d0, byte d1, byte d2, byte d3)
        {
            return new byte[] { Start, cmd, d0, d1, d2, d3, CmdStop };
        }

        /// <summary>True for a well-formed answer to cmd, a refusal included.</summary>
        internal static bool IsValidAnswer(byte cmd, byte[] rx)
        {
            return rx != null && rx.Length == FrameLength && rx[0] == Start && rx[6] == AnswerStop
                && rx[7] == CheckSum(rx, 7) && (rx[1] == cmd || (rx[1] == Nak && rx[2] == cmd));
        }

        internal static byte[] DateBytes(DateTime t)
        {
            int d = (t.Year - 2000) << 9 | t.Month << 5 | t.Day;
            return new byte[] { (byte)d, (byte)(d >> 8) };
        }

        internal static DateTime ToDateTime(int date, int hour, int minute)
        {
            return new DateTime(2000 + (date >> 9), (date >> 5) & 0x0F, date & 0x1F, hour, minute, 0);
        }
    }
}
