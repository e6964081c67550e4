-- Schema and seed rows of TeldalorData\Result.teldalor_sql.
-- GetDBData.OpenConn runs this script once, on the connection it has just opened with the
-- program's password, when the database file does not exist yet (a first start).
-- Codes and bit masks are INTEGER, measurements, heights, weights and targets REAL (on the
-- stored scale), dates TEXT 'yyyy/MM/dd' and times TEXT 'HH:mm'. Every column the code
-- converts is NOT NULL with a default. Unit codes: 1 mg/dL, 2 mmol/L, 4 umol/L, 8 g/dL,
-- 16 %, 32 mmHg, 64 kPa, 128 C, 256 F, 512 cm, 1024 ft/in, 2048 kg, 4096 lb.
BEGIN;

-- One row; only Rows(0) is read. *Unit columns are masks of the units offered,
-- Default_* one unit of that mask. MPShow bits: Glucose, Ketone, CHOL, UA, Lactate, Hb, HCT.
CREATE TABLE SoftwareSetting (
    DBVersion           INTEGER NOT NULL DEFAULT 111,
    InitialLang         INTEGER NOT NULL DEFAULT 1,
    Default_GlucoseUnit INTEGER NOT NULL DEFAULT 1,
    Default_KetoneUnit  INTEGER NOT NULL DEFAULT 2,
    Default_CHOLUnit    INTEGER NOT NULL DEFAULT 1,
    Default_UAUnit      INTEGER NOT NULL DEFAULT 1,
    Default_LactateUnit INTEGER NOT NULL DEFAULT 2,
    Default_HbUnit      INTEGER NOT NULL DEFAULT 8,
    Default_HCTUnit     INTEGER NOT NULL DEFAULT 16,
    Default_BPUnit      INTEGER NOT NULL DEFAULT 32,
    Default_IRTUnit     INTEGER NOT NULL DEFAULT 128,
    Default_HeightUnit  INTEGER NOT NULL DEFAULT 512,
    Default_WeightUnit  INTEGER NOT NULL DEFAULT 2048,
    Default_DateFormat  INTEGER NOT NULL DEFAULT 1,
    MPShow              INTEGER NOT NULL DEFAULT 127,
    BPShow              INTEGER NOT NULL DEFAULT 1,
    IRTShow             INTEGER NOT NULL DEFAULT 1,
    Glucose_TargetShow  INTEGER NOT NULL DEFAULT 7,
    Ketone_TargetShow   INTEGER NOT NULL DEFAULT 1,
    CHOL_TargetShow     INTEGER NOT NULL DEFAULT 1,
    UA_TargetShow       INTEGER NOT NULL DEFAULT 1,
    Lactate_TargetShow  INTEGER NOT NULL DEFAULT 1,
    Hb_TargetShow       INTEGER NOT NULL DEFAULT 1,
    HCT_TargetShow      INTEGER NOT NULL DEFAULT 1,
    GlucoseUnit         INTEGER NOT NULL DEFAULT 3,
    KetoneUnit          INTEGER NOT NULL DEFAULT 2,
    CHOLUnit            INTEGER NOT NULL DEFAULT 3,
    UAUnit              INTEGER NOT NULL DEFAULT 5,
    LactateUnit         INTEGER NOT NULL DEFAULT 2,
    HbUnit              INTEGER NOT NULL DEFAULT 8,
    HCTUnit             INTEGER NOT NULL DEFAULT 16,
    BPUnit              INTEGER NOT NULL DEFAULT 96,
    IRTUnit             INTEGER NOT NULL DEFAULT 384,
    HeightUnit          INTEGER NOT NULL DEFAULT 1536,
    WeightUnit          INTEGER NOT NULL DEFAULT 6144,
    ConWayShow          INTEGER NOT NULL DEFAULT 3,   -- 1 wired, 2 wireless, 3 both
    SlotTypeShow        INTEGER NOT NULL DEFAULT 7    -- bits Gen, AC, PC
);
INSERT INTO SoftwareSetting DEFAULT VALUES;

-- LangResName is a .NET culture name; AutoNo is what settings and UserProfile.LanguageNo hold.
CREATE TABLE LanguageName (
    AutoNo      INTEGER PRIMARY KEY,
    LangResName TEXT    NOT NULL,
    OrderNo     INTEGER NOT NULL DEFAULT 0,
    Visible     INTEGER NOT NULL DEFAULT 1
);
INSERT INTO LanguageName (AutoNo, LangResName, OrderNo, Visible) VALUES (1, 'en-US', 1, 1);

-- Format is a .NET custom date format.
CREATE TABLE DateFormat (
    No     INTEGER PRIMARY KEY,
    Format TEXT NOT NULL
);
INSERT INTO DateFormat (No, Format) VALUES (1, 'yyyy/MM/dd');
INSERT INTO DateFormat (No, Format) VALUES (2, 'MM/dd/yyyy');
INSERT INTO DateFormat (No, Format) VALUES (3, 'dd/MM/yyyy');

-- MeterID "TD" + the model code the download picks its driver by; UserNo = users the meter
-- holds; *Round 0 floor, 1 round half up, 2 carry; Spec* = limits (no decimals) pushed into a
-- GenBgmMeter, NULL = not set.
CREATE TABLE MeterInfo (
    AutoNo          INTEGER PRIMARY KEY,
    MeterID         TEXT    NOT NULL,
    MeterName       TEXT    NOT NULL UNIQUE,
    OrderNo         INTEGER NOT NULL DEFAULT 0,
    Visible         INTEGER NOT NULL DEFAULT 1,
    UserNo          INTEGER NOT NULL DEFAULT 1,
    MPShow          INTEGER NOT NULL DEFAULT 0,
    BPShow          INTEGER NOT NULL DEFAULT 0,
    IRTShow         INTEGER NOT NULL DEFAULT 0,
    MPRound         INTEGER NOT NULL DEFAULT 0,
    BPRound         INTEGER NOT NULL DEFAULT 0,
    IrtRound        INTEGER NOT NULL DEFAULT 0,
    SpecGlucoseLow  INTEGER, SpecGlucoseHigh INTEGER,
    SpecKetoneLow   INTEGER, SpecKetoneHigh  INTEGER,
    SpecCHOLLow     INTEGER, SpecCHOLHigh    INTEGER,
    SpecUALow       INTEGER, SpecUAHigh      INTEGER,
    SpecLACLow      INTEGER, SpecLACHigh     INTEGER,
    SpecHbLow       INTEGER, SpecHbHigh      INTEGER,
    SpecHCTLow      INTEGER, SpecHCTHigh     INTEGER
);
-- glucose, Td4243 driver
INSERT INTO MeterInfo (AutoNo, MeterID, MeterName, OrderNo, UserNo, MPShow, SpecGlucoseLow, SpecGlucoseHigh)
    VALUES (1, 'TD4243', 'TD4243', 1, 1, 1, 20, 600);
-- glucose and ketone, GenBgmMeter driver (Spec limits and target ranges are written to it)
INSERT INTO MeterInfo (AutoNo, MeterID, MeterName, OrderNo, UserNo, MPShow, SpecGlucoseLow, SpecGlucoseHigh, SpecKetoneLow, SpecKetoneHigh)
    VALUES (2, 'TD4238', 'TD4238', 2, 1, 3, 20, 600, 3, 240);
-- blood pressure, two users
INSERT INTO MeterInfo (AutoNo, MeterID, MeterName, OrderNo, UserNo, BPShow)
    VALUES (3, 'TD3261', 'TD3261', 3, 2, 1);
-- blood pressure, GenBpmMeter driver
INSERT INTO MeterInfo (AutoNo, MeterID, MeterName, OrderNo, UserNo, BPShow)
    VALUES (4, 'TD3128', 'TD3128', 4, 1, 1);
-- thermometer, found by auto-detect
INSERT INTO MeterInfo (AutoNo, MeterID, MeterName, OrderNo, UserNo, IRTShow)
    VALUES (5, 'TD1261', 'TD1261', 5, 1, 1);

-- Empty: users are added by AddNewUser and edited screen by screen. Units default to
-- SoftwareSetting's Default_*; targets are on the stored scale of MResult.
CREATE TABLE UserProfile (
    UserNo       INTEGER PRIMARY KEY AUTOINCREMENT,
    UserID       TEXT    NOT NULL DEFAULT '',
    UserName     TEXT    NOT NULL DEFAULT '',
    Birthday     TEXT    NOT NULL DEFAULT '1970/01/01',
    Gender       TEXT    NOT NULL DEFAULT '0',          -- '0' male, '1' female
    Height       REAL    NOT NULL DEFAULT 170,          -- cm
    Weight       REAL    NOT NULL DEFAULT 70,           -- kg
    LanguageNo   INTEGER NOT NULL DEFAULT 1,
    HeightUnit   INTEGER NOT NULL DEFAULT 512,
    WeightUnit   INTEGER NOT NULL DEFAULT 2048,
    GlucoseUnit  INTEGER NOT NULL DEFAULT 1,
    KetoneUnit   INTEGER NOT NULL DEFAULT 2,
    CHOLUnit     INTEGER NOT NULL DEFAULT 1,
    UAUnit       INTEGER NOT NULL DEFAULT 1,
    LactateUnit  INTEGER NOT NULL DEFAULT 2,
    HbUnit       INTEGER NOT NULL DEFAULT 8,
    HCTUnit      INTEGER NOT NULL DEFAULT 16,
    BPUnit       INTEGER NOT NULL DEFAULT 32,
    IRTUnit      INTEGER NOT NULL DEFAULT 128,
    Date_Format  INTEGER NOT NULL DEFAULT 1,
    MeterNo      INTEGER NOT NULL DEFAULT 1,
    MeterUserNo  INTEGER NOT NULL DEFAULT 1,
    ConWay       INTEGER NOT NULL DEFAULT 1,            -- 1 wired, 2 wireless
    MeterComPort INTEGER NOT NULL DEFAULT 0,            -- 0 wired or auto
    SlotTime1    TEXT    NOT NULL DEFAULT '06:00',
    SlotTime2    TEXT    NOT NULL DEFAULT '08:00',
    SlotTime3    TEXT    NOT NULL DEFAULT '10:00',
    SlotTime4    TEXT    NOT NULL DEFAULT '12:00',
    SlotTime5    TEXT    NOT NULL DEFAULT '14:00',
    SlotTime6    TEXT    NOT NULL DEFAULT '18:00',
    SlotTime7    TEXT    NOT NULL DEFAULT '20:00',
    TargetBG_L        REAL NOT NULL DEFAULT 70,  TargetBG_U        REAL NOT NULL DEFAULT 180,  -- mg/dL
    TargetBG_AC_L     REAL NOT NULL DEFAULT 70,  TargetBG_AC_U     REAL NOT NULL DEFAULT 130,
    TargetBG_PC_L     REAL NOT NULL DEFAULT 70,  TargetBG_PC_U     REAL NOT NULL DEFAULT 180,
    TargetKetone_L    REAL NOT NULL DEFAULT 0,   TargetKetone_U    REAL NOT NULL DEFAULT 18,   -- raw, /30 = mmol/L
    TargetKetone_AC_L REAL NOT NULL DEFAULT 0,   TargetKetone_AC_U REAL NOT NULL DEFAULT 18,
    TargetKetone_PC_L REAL NOT NULL DEFAULT 0,   TargetKetone_PC_U REAL NOT NULL DEFAULT 18,
    TargetCHOL_L      REAL NOT NULL DEFAULT 0,   TargetCHOL_U      REAL NOT NULL DEFAULT 200,  -- mg/dL
    TargetCHOL_AC_L   REAL NOT NULL DEFAULT 0,   TargetCHOL_AC_U   REAL NOT NULL DEFAULT 200,
    TargetCHOL_PC_L   REAL NOT NULL DEFAULT 0,   TargetCHOL_PC_U   REAL NOT NULL DEFAULT 200,
    TargetUA_L        REAL NOT NULL DEFAULT 25,  TargetUA_U        REAL NOT NULL DEFAULT 70,   -- mg/dL x 10
    TargetUA_AC_L     REAL NOT NULL DEFAULT 25,  TargetUA_AC_U     REAL NOT NULL DEFAULT 70,
    TargetUA_PC_L     REAL NOT NULL DEFAULT 25,  TargetUA_PC_U     REAL NOT NULL DEFAULT 70,
    TargetLAC_L       REAL NOT NULL DEFAULT 4.5, TargetLAC_U       REAL NOT NULL DEFAULT 19.8, -- /9.008 = mmol/L
    TargetLAC_AC_L    REAL NOT NULL DEFAULT 4.5, TargetLAC_AC_U    REAL NOT NULL DEFAULT 19.8,
    TargetLAC_PC_L    REAL NOT NULL DEFAULT 4.5, TargetLAC_PC_U    REAL NOT NULL DEFAULT 19.8,
    TargetHb_L        REAL NOT NULL DEFAULT 120, TargetHb_U        REAL NOT NULL DEFAULT 175,  -- g/dL x 10
    TargetHb_AC_L     REAL NOT NULL DEFAULT 120, TargetHb_AC_U     REAL NOT NULL DEFAULT 175,
    TargetHb_PC_L     REAL NOT NULL DEFAULT 120, TargetHb_PC_U     REAL NOT NULL DEFAULT 175,
    TargetHCT_L       REAL NOT NULL DEFAULT 36,  TargetHCT_U       REAL NOT NULL DEFAULT 54,   -- %
    TargetHCT_AC_L    REAL NOT NULL DEFAULT 36,  TargetHCT_AC_U    REAL NOT NULL DEFAULT 54,
    TargetHCT_PC_L    REAL NOT NULL DEFAULT 36,  TargetHCT_PC_U    REAL NOT NULL DEFAULT 54,
    TargetIRT_L       REAL NOT NULL DEFAULT 360, TargetIRT_U       REAL NOT NULL DEFAULT 375,  -- C x 10
    TargetSys_L       REAL NOT NULL DEFAULT 90,  TargetSys_U       REAL NOT NULL DEFAULT 140,  -- mmHg
    TargetDia_L       REAL NOT NULL DEFAULT 60,  TargetDia_U       REAL NOT NULL DEFAULT 90,
    TargetHR_L        REAL NOT NULL DEFAULT 60,  TargetHR_U        REAL NOT NULL DEFAULT 100   -- beats/min
);

-- Empty: readings saved by the download (GetDBData.Insert2DB). PParasType 0 glucose,
-- 1 blood pressure, 2 temperature, 3 glucose 2-in-1; PMeterSlotType 0 Gen, 1 AC, 2 PC,
-- 3 QC, 4 Exercise, 5 BedTime; *MeasuredStatus 0 normal, 1 Lo, 2 Hi, 3 none.
CREATE TABLE MResult (
    AutoNo          INTEGER PRIMARY KEY AUTOINCREMENT,
    UserNo          INTEGER NOT NULL DEFAULT 0,
    MDate           TEXT    NOT NULL DEFAULT '',
    MTime           TEXT    NOT NULL DEFAULT '',
    PParasType      INTEGER NOT NULL DEFAULT 0,
    PParasSubType   INTEGER NOT NULL DEFAULT 0,
    PValue1         REAL    NOT NULL DEFAULT 0,
    PValue2         REAL    NOT NULL DEFAULT 0,
    PValue3         REAL    NOT NULL DEFAULT 0,
    PMeterSlotType  INTEGER NOT NULL DEFAULT 0,
    PAPSlot         INTEGER NOT NULL DEFAULT 0,
    SMPType         INTEGER NOT NULL DEFAULT 0,
    SValue1         REAL    NOT NULL DEFAULT 0,
    Note            TEXT    NOT NULL DEFAULT '',
    MeterNo         INTEGER NOT NULL DEFAULT 0,
    SaveDTime       TEXT    NOT NULL DEFAULT '',
    PMeasuredStatus INTEGER NOT NULL DEFAULT 3,
    SMeasuredStatus INTEGER NOT NULL DEFAULT 3
);

COMMIT;
