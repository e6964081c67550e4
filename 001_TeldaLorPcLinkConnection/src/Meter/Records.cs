using System;

namespace TeldaLor.PcLink.Meter.Record
{
    public class MeterInfo
    {
        /// <summary>The four-digit model code, e.g. "4243".</summary>
        public string ProjectNo { get; private set; }
        /// <summary>A letter, e.g. "E", or empty.</summary>
        public string SubModel { get; private set; }
        internal MeterInfo(string projectNo, string subModel)
        {
            ProjectNo = projectNo;
            SubModel = subModel;
        }
    }

    /// <summary>User memories of a two-user meter; single-user meters are passed 0.</summary>
    public enum MeterUserNo
    {
        UserNo1 = 1,
        UserNo2 = 2
    }

    /// <summary>The meal slot of a reading; target ranges exist for GeneralBG, AC and PC.</summary>
    public enum BloodParameter1
    {
        GeneralBG = 0,
        AC = 1,
        PC = 2,
        QC = 3,
        Exercise = 4,
        BedTime = 5
    }

    public abstract class AbstractRecord
    {
        public DateTime MeasureDateTime { get; private set; }
        protected AbstractRecord(DateTime measureDateTime)
        {
            MeasureDateTime = measureDateTime;
        }
    }

    /// <summary>
    /// Value on the stored scale of its analyte BloodPara2 (0 glucose, 6 HCT, 7 ketone, 8 UA,
    /// 9 CHOL, 11 Hb, 12 lactate); MeasuredStatus 0 normal, 1 Lo, 2 Hi.
    /// </summary>
    public class BloodGlucose : AbstractRecord
    {
        public int Value { get; private set; }
        public BloodParameter1 BloodPara1 { get; private set; }
        public int BloodPara2 { get; private set; }
        public int MeasuredStatus { get; internal set; }
        internal BloodGlucose(DateTime when, int value, BloodParameter1 para1, int para2, int status) : base(when)
        {
            Value = value; BloodPara1 = para1; BloodPara2 = para2; MeasuredStatus = status;
        }
    }

    /// <summary>A reading of a two-in-one strip; fields as in BloodGlucose.</summary>
    public class BloodGlucose2in1 : AbstractRecord
    {
        public int Glucose { get; private set; }
        public BloodParameter1 BloodPara1 { get; private set; }
        public int BloodPara2 { get; private set; }
        public int MeasuredStatus { get; internal set; }
        internal BloodGlucose2in1(DateTime when, int glucose, BloodParameter1 para1, int para2, int status) : base(when)
        {
            Glucose = glucose; BloodPara1 = para1; BloodPara2 = para2; MeasuredStatus = status;
        }
    }

    /// <summary>mmHg and beats per minute.</summary>
    public class BloodPressure : AbstractRecord
    {
        public int Systolic { get; private set; }
        public int Diastolic { get; private set; }
        public int Pulse { get; private set; }
        internal BloodPressure(DateTime when, int systolic, int diastolic, int pulse) : base(when)
        {
            Systolic = systolic; Diastolic = diastolic; Pulse = pulse;
        }
    }

    /// <summary>Degrees Celsius; ObjectType tells what was measured (0 body).</summary>
    public class Temperature : AbstractRecord
    {
        public int ObjectType { get; private set; }
        public double ObjectTemperature { get; private set; }
        public double AmbientTemperature { get; private set; }
        internal Temperature(DateTime when, int objectType, double objectTemperature, double ambientTemperature) : base(when)
        {
            ObjectType = objectType; ObjectTemperature = objectTemperature; AmbientTemperature = ambientTemperature;
        }
    }
}
