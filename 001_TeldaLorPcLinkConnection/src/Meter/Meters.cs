/*
 * Defines the meter classes for each model family. Most of them differ only in which model-code
 * strings their Accepts override returns true for: exact codes for the numbered models, any
 * leading "3" or "4" for the two generic meters. GenBgmMeter does more. It passes each
 * glucose-type record that base.GetRecord returns through its Spec* limits, which can replace the
 * record's MeasuredStatus. It also reads and writes the meter's target ranges with single Exchange
 * calls, using the 4A, 4B and 4C frames described in MeterCmdUtil.
 */
using System;
using System.IO;
using TeldaLor.PcLink.Connection;
using TeldaLor.PcLink.Meter.Record;

namespace TeldaLor.PcLink.Meter
{
    /// <summary>Glucose meters 4243, 4231 and 4223.</summary>
    public class Td4243 : AbstractMeter
    {
        public Td4243(AbstractConnection connection, int wakeUpTimes, int cmdIntervalMs, int rxTimeoutMs, int retryTimes)
            : base(connection, wakeUpTimes, cmdIntervalMs, rxTimeoutMs, retryTimes)
        {
        }

        protected override bool Accepts(string projectNo)
        {
            // These are exact ordinal string comparisons, so a code must match one of these
            // four-character strings exactly, with no padding, sub-model letter or other
            // characters.
            return projectNo == "4243" || projectNo == "4231" || projectNo == "4223";
        }
    }

    /// <summary>Glucose meter 4227.</summary>
    public class Td4227 : AbstractMeter
    {
        public Td4227(AbstractConnection connection, int wakeUpTimes, int cmdIntervalMs, int rxTimeoutMs, int retryTimes)
            : base(connection, wakeUpTimes, cmdIntervalMs, rxTimeoutMs, retryTimes)
        {
        }

        protected override bool Accepts(string projectNo)
        {
            return projectNo == "4227";
        }
    }

    /// <summary>Glucose meters 4222, 4209, 4207 and 4225.</summary>
    public class Td4222 : AbstractMeter
    {
        public Td4222(AbstractConnection connection, int wakeUpTimes, int cmdIntervalMs, int rxTimeoutMs, int retryTimes)
            : base(connection, wakeUpTimes, cmdIntervalMs, rxTimeoutMs, retryTimes)
        {
        }

        protected override bool Accepts(string projectNo)
        {
            return projectNo == "4222" || projectNo == "4209" || projectNo == "4207" || projectNo == "4225";
        }
    }

    /// <summary>Blood-pressure meters 3018, 3022 and 3026.</summary>
    public class Td3018_527 : AbstractMeter
    {
        public Td3018_527(AbstractConnection connection, int wakeUpTimes, int cmdIntervalMs, int rxTimeoutMs, int retryTimes)
            : base(connection, wakeUpTimes, cmdIntervalMs, rxTimeoutMs, retryTimes)
        {
        }

        protected override bool Accepts(string projectNo)
        {
            return projectNo == "3018" || projectNo == "3022" || projectNo == "3026";
        }
    }

    /// <summary>Any blood-pressure meter (model code 3xxx).</summary>
    public class GenBpmMeter : AbstractMeter
    {
        /// <summary>
        /// Fixed settings, passed in the base constructor's order (wakeUpTimes, cmdIntervalMs,
        /// rxTimeoutMs, retryTimes): one wake-up, 50 ms between commands, a 500 ms receive timeout
        /// and 3 retries.
        /// </summary>
        public GenBpmMeter(AbstractConnection connection) : base(connection, 1, 50, 500, 3)
        {
        }

        protected override bool Accepts(string projectNo)
        {
            // Any code beginning with "3" is accepted, so codes such as "3018" and "3213", which
            // the specific blood-pressure classes also accept, pass here too. A null projectNo
            // throws NullReferenceException.
            return projectNo.StartsWith("3");
        }
    }

    /// <summary>
    /// Any glucose / multi-analyte meter (model code 4xxx), with target ranges and the program's
    /// Spec* limits: a reading below its analyte's low limit gets status 1 (Lo), above the high
    /// limit 2 (Hi). Limits are on the stored scale; unset limits leave the meter's own status.
    /// </summary>
    public class GenBgmMeter : AbstractMeter
    {
        /// <summary>
        /// Each low limit defaults to int.MinValue and each high limit to int.MaxValue. No int
        /// value can be below or above these, so a limit left unset never changes a status.
        /// </summary>
        private int _specGlucoseLow = int.MinValue;
        public int SpecGlucoseLow { get { return _specGlucoseLow; } set { _specGlucoseLow = value; } }
        private int _specGlucoseHigh = int.MaxValue;
        public int SpecGlucoseHigh { get { return _specGlucoseHigh; } set { _specGlucoseHigh = value; } }
        private int _specKetoneLow = int.MinValue;
        public int SpecKetoneLow { get { return _specKetoneLow; } set { _specKetoneLow = value; } }
        private int _specKetoneHigh = int.MaxValue;
        public int SpecKetoneHigh { get { return _specKetoneHigh; } set { _specKetoneHigh = value; } }
        private int _specCHOLLow = int.MinValue;
        public int SpecCHOLLow { get { return _specCHOLLow; } set { _specCHOLLow = value; } }
        private int _specCHOLHigh = int.MaxValue;
        public int SpecCHOLHigh { get { return _specCHOLHigh; } set { _specCHOLHigh = value; } }
        private int _specUALow = int.MinValue;
        public int SpecUALow { get { return _specUALow; } set { _specUALow = value; } }
        private int _specUAHigh = int.MaxValue;
        public int SpecUAHigh { get { return _specUAHigh; } set { _specUAHigh = value; } }
        private int _specLACLow = int.MinValue;
        public int SpecLACLow { get { return _specLACLow; } set { _specLACLow = value; } }
        private int _specLACHigh = int.MaxValue;
        public int SpecLACHigh { get { return _specLACHigh; } set { _specLACHigh = value; } }
        private int _specHbLow = int.MinValue;
        public int SpecHbLow { get { return _specHbLow; } set { _specHbLow = value; } }
        private int _specHbHigh = int.MaxValue;
        public int SpecHbHigh { get { return _specHbHigh; } set { _specHbHigh = value; } }
        private int _specHCTLow = int.MinValue;
        public int SpecHCTLow { get { return _specHCTLow; } set { _specHCTLow = value; } }
        private int _specHCTHigh = int.MaxValue;
        public int SpecHCTHigh { get { return _specHCTHigh; } set { _specHCTHigh = value; } }

        /// <summary>
        /// Uses the same fixed settings as GenBpmMeter: 1 wake-up, 50 ms interval, 500 ms timeout
        /// and 3 retries.
        /// </summary>
        public GenBgmMeter(AbstractConnection connection) : this(connection, 1, 50, 500, 3)
        {
        }

        public GenBgmMeter(AbstractConnection connection, int wakeUpTimes, int cmdIntervalMs, int rxTimeoutMs, int retryTimes)
            : base(connection, wakeUpTimes, cmdIntervalMs, rxTimeoutMs, retryTimes)
        {
        }

        protected override bool Accepts(string projectNo)
        {
            return projectNo.StartsWith("4");
        }

        public override AbstractRecord GetRecord(int index, MeterUserNo userNo)
        {
            // The status override applies only to BloodGlucose and BloodGlucose2in1. Any other
            // record type is returned as it came from the base, and a null result stays null
            // because the "as" casts yield null.
            AbstractRecord rec = base.GetRecord(index, userNo);
            BloodGlucose bg = rec as BloodGlucose;
            if (bg != null) bg.MeasuredStatus = SpecStatus(bg.BloodPara2, bg.Value, bg.MeasuredStatus);
            BloodGlucose2in1 bg2 = rec as BloodGlucose2in1;
            if (bg2 != null) bg2.MeasuredStatus = SpecStatus(bg2.BloodPara2, bg2.Glucose, bg2.MeasuredStatus);
            return rec;
        }

        /// <summary>
        /// Picks the low/high pair for the analyte code and checks low before high. For example,
        /// with SpecGlucoseLow 70 and SpecGlucoseHigh 200, analyte 0 with value 65 gives 1 and
        /// value 250 gives 2. Value 120 keeps the meter's own status, so a Hi or Lo reported by the
        /// meter survives a value that is in range.
        /// </summary>
        private int SpecStatus(int analyte, int value, int status)
        {
            int low, high;
            switch (analyte)
            {
                case 0: low = SpecGlucoseLow; high = SpecGlucoseHigh; break;
                case 6: low = SpecHCTLow; high = SpecHCTHigh; break;
                case 7: low = SpecKetoneLow; high = SpecKetoneHigh; break;
                case 8: low = SpecUALow; high = SpecUAHigh; break;
                case 9: low = SpecCHOLLow; high = SpecCHOLHigh; break;
                case 11: low = SpecHbLow; high = SpecHbHigh; break;
                case 12: low = SpecLACLow; high = SpecLACHigh; break;
                // Analyte codes without a case here (1 to 5, 10 and above 12) always keep the
                // status the meter reported.
                default: return status;
            }
            // The limits are inclusive: a value equal to the low or the high limit is not flagged.
            if (value < low) return 1;
            if (value > high) return 2;
            return status;
        }

        /// <summary>False when the meter does not answer; NotSupportCommand when it lacks target ranges.</summary>
        public bool ReadBGTargetRange(BloodParameter1 para, ref int low, ref int high)
        {
            try
            {
                // The answer bytes at indices 2 to 5 are E0 to E3. Each 16-bit number is
                // little-endian, so E0 E1 = 46 00 gives low 70 and E2 E3 = B4 00 gives high 180.
                byte[] rx = Exchange(MeterCmdUtil.CmdReadTarget, (byte)para, 0, 0, 0);
                low = rx[2] | rx[3] << 8;
                high = rx[4] | rx[5] << 8;
                return true;
            }
            catch (Exception e)
            {
                // Only these two exception types turn into false. Every other exception is
                // rethrown by "throw;", which keeps its stack trace. Because low and high are
                // assigned only after Exchange returns, a false result leaves the caller's
                // variables unchanged.
                if (!(e is TimeoutException || e is InvalidDataException)) throw;
                return false;
            }
        }

        public bool WriteBGTargetRange(BloodParameter1 para, int low, int high)
        {
            try
            {
                // Each value is sent as D1 D2, low byte first: 70 becomes 46 00. The byte casts
                // keep only the low 16 bits, so a negative value or one above 65535 is written
                // truncated.
                Exchange(MeterCmdUtil.CmdWriteTargetLow, (byte)para, (byte)low, (byte)(low >> 8), 0);
                // The low value is written before the high one. If this second exchange fails, the
                // method returns false even though the meter already holds the new low value.
                Exchange(MeterCmdUtil.CmdWriteTargetHigh, (byte)para, (byte)high, (byte)(high >> 8), 0);
                return true;
            }
            catch (Exception e)
            {
                if (!(e is TimeoutException || e is InvalidDataException)) throw;
                return false;
            }
        }
    }
}

namespace TeldaLor.PcLink.Meter.Record
{
    /// <summary>Blood-pressure meters 3213 and 3215.</summary>
    public class Td3213 : AbstractMeter
    {
        public Td3213(AbstractConnection connection, int wakeUpTimes, int cmdIntervalMs, int rxTimeoutMs, int retryTimes)
            : base(connection, wakeUpTimes, cmdIntervalMs, rxTimeoutMs, retryTimes)
        {
        }

        protected override bool Accepts(string projectNo)
        {
            return projectNo == "3213" || projectNo == "3215";
        }
    }
}
