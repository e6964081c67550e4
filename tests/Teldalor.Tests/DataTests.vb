Imports System.IO
Imports System.Data.SQLite

''' <summary>The database: its creation on a first start, users, readings, and its encryption.</summary>
Public Class DataTests

    <Fact>
    Public Sub FirstStartCreatesADatabaseTheProgramReads()
        TestDb.Fresh()

        Assert.True(File.Exists(TestDb.DbFile))
        Assert.Equal(0, PublicFunction.getUserCount())
        Assert.Equal(1, PublicFunction.dt_SoftSetting.Rows.Count)
        Dim sInitialLang As String = PublicFunction.dt_SoftSetting.Rows(0)("InitialLang").ToString
        Assert.Equal("en-US", PublicFunction.dt_Lang.Select("AutoNo = " & sInitialLang)(0)("LangResName"))
        Assert.Equal({"TD4243", "TD4238", "TD3261", "TD3128", "TD1261"},
                     PublicFunction.dt_AllMeter.Rows.Cast(Of DataRow).Select(Function(r) r("MeterID").ToString).ToArray())
        Assert.Equal(2, CInt(PublicFunction.dt_AllMeter.Select("MeterID = 'TD3261'")(0)("UserNo")))
    End Sub

    <Fact>
    Public Sub AddedUserGetsTheDefaultUnitsAndIsStillThereOnTheNextStart()
        TestDb.Fresh()
        Dim drUser As DataRow = TestDb.AddUser("ann")

        ' Read as MainForm.LoadUserSetting reads them; each unit must be the software default.
        For Each sUnit As String In {"GlucoseUnit", "KetoneUnit", "CHOLUnit", "UAUnit", "LactateUnit", "HbUnit", "HCTUnit",
                                     "BPUnit", "IRTUnit", "HeightUnit", "WeightUnit"}
            Assert.Equal(CInt(PublicFunction.dt_SoftSetting.Rows(0)("Default_" & sUnit)), CInt(drUser(sUnit).ToString))
        Next
        Assert.Equal(180.0F, Single.Parse(drUser("TargetBG_U").ToString))
        Assert.Equal(1, New GetDBData().getUserCount())
    End Sub

    <Fact>
    Public Sub DownloadedReadingIsFoundAgainQueriedAndItsNoteChanged()
        TestDb.Fresh()
        Dim sUserNo As String = TestDb.AddUser("ann")("UserNo").ToString
        Dim drRead As DataRow = TestDb.AddReading(sUserNo, "2024/05/06", "07:30", "123", slotType:=1)

        Assert.True(PublicFunction.ifDataExist(drRead, sUserNo, "1"))
        drRead("PValue1") = "124"
        Assert.False(PublicFunction.ifDataExist(drRead, sUserNo, "1"))

        Dim dt As DataTable = PublicFunction.findData_MResult(" where UserNo = " & sUserNo & " and PParasType = 0 and MDate >= '2024/05/01'")
        Assert.Equal(1, dt.Rows.Count)
        Assert.Equal(123.0F, Single.Parse(dt.Rows(0)("PValue1").ToString))
        Assert.Equal(1, Convert.ToInt16(dt.Rows(0)("PMeterSlotType")))

        Assert.True(PublicFunction.UpdateMResult(dt.Rows(0)("AutoNo").ToString, "after a run"))
        Assert.Equal("after a run", PublicFunction.findData_MResult(" where UserNo = " & sUserNo).Rows(0)("Note"))
    End Sub

    <Fact>
    Public Sub DeletingAUserRemovesItsReadingsOnly()
        TestDb.Fresh()
        Dim sAnn As String = TestDb.AddUser("ann")("UserNo").ToString
        Dim sBob As String = TestDb.AddUser("bob")("UserNo").ToString
        TestDb.AddReading(sAnn, "2024/05/06", "07:30", "123")
        TestDb.AddReading(sBob, "2024/05/06", "07:30", "140", parasType:=1, value2:="90", value3:="70", status:=3)

        PublicFunction.delMResultbyUserNo(sAnn)
        PublicFunction.delUserProfile(sAnn)

        Assert.Equal(1, PublicFunction.getUserCount())
        Assert.Equal(0, PublicFunction.findData_MResult(" where UserNo = " & sAnn).Rows.Count)
        Assert.Equal(1, PublicFunction.findData_MResult(" where UserNo = " & sBob).Rows.Count)
    End Sub

    <Fact>
    Public Sub TheFileCannotBeReadWithoutThePassword()
        TestDb.Fresh()

        For Each sPassword As String In {Nothing, "another password"}
            Using conn As New SQLiteConnection("Data Source=" & TestDb.DbFile & ";")
                If sPassword IsNot Nothing Then conn.SetPassword(sPassword)
                Dim ex As SQLiteException = Assert.Throws(Of SQLiteException)(
                    Sub()
                        conn.Open()
                        Call New SQLiteCommand("select count(*) from MeterInfo", conn).ExecuteScalar()
                    End Sub)
                Assert.Contains("file is not a database", ex.Message)
            End Using
        Next
    End Sub

End Class
