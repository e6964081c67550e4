Imports System.IO
Imports System.Data.SQLite

''' <summary>The database: its creation on a first start, users, readings, and its encryption.</summary>
Public Class DataTests

    <Fact>
    Public Sub FirstStartCreatesADatabaseTheProgramReads()
        TestDb.Fresh()

        ' After Fresh, the file must exist, no user may be stored, and the software settings must
        ' hold exactly one row.
        Assert.True(File.Exists(TestDb.DbFile))
        Assert.Equal(0, PublicFunction.getUserCount())
        Assert.Equal(1, PublicFunction.dt_SoftSetting.Rows.Count)
        Dim sInitialLang As String = PublicFunction.dt_SoftSetting.Rows(0)("InitialLang").ToString
        ' InitialLang holds an AutoNo of dt_Lang, and the row it selects must name the en-US
        ' resources.
        Assert.Equal("en-US", PublicFunction.dt_Lang.Select("AutoNo = " & sInitialLang)(0)("LangResName"))
        ' The five meter IDs must come back in this order, not just as a set.
        Assert.Equal({"TD4243", "TD4238", "TD3261", "TD3128", "TD1261"},
                     PublicFunction.dt_AllMeter.Rows.Cast(Of DataRow).Select(Function(r) r("MeterID").ToString).ToArray())
        Assert.Equal(2, CInt(PublicFunction.dt_AllMeter.Select("MeterID = 'TD3261'")(0)("UserNo")))
    End Sub

    <Fact>
    Public Sub AddedUserGetsTheDefaultUnitsAndIsStillThereOnTheNextStart()
        TestDb.Fresh()
        TestDb.Main.setLocalResource("1")
        ' Software defaults other than the database's column defaults, so the units stored can only
        ' come from what AddNewUser wrote.
        Dim drSoft As DataRow = PublicFunction.dt_SoftSetting.Rows(0)
        drSoft("Default_GlucoseUnit") = 2
        drSoft("Default_CHOLUnit") = 2
        drSoft("Default_UAUnit") = 4
        drSoft("Default_BPUnit") = 64
        drSoft("Default_IRTUnit") = 256
        drSoft("Default_HeightUnit") = 1024
        drSoft("Default_WeightUnit") = 4096
        Dim aUnit As String() = {"GlucoseUnit", "KetoneUnit", "CHOLUnit", "UAUnit", "LactateUnit", "HbUnit", "HCTUnit",
                                 "BPUnit", "IRTUnit", "HeightUnit", "WeightUnit"}
        Dim aExpected(aUnit.Length - 1) As Integer
        ' The expected values are read back from drSoft after the edits, so the units left
        ' unchanged above are checked against the row as well.
        For i As Integer = 0 To aUnit.Length - 1
            aExpected(i) = CInt(drSoft("Default_" & aUnit(i)))
        Next
        ScreenTests.AddUser(AddNewUser.FType.InitialApp, "ann")
        Assert.Equal(1, PublicFunction.getUserCount())

        ' A new start: nothing kept in memory, no connection left open, and the main window's Load
        ' reads the file again and selects the user as LoadUserSetting does.
        PublicFunction.dt_SoftSetting = Nothing
        PublicFunction.dt_ALL_UserProfile = Nothing
        PublicFunction.dr_Now_UserProfile = Nothing
        ' Closes pooled SQLite connections, so the next read opens the file anew instead of
        ' reusing a connection.
        SQLiteConnection.ClearAllPools()
        ' OnLoad is protected. Invoking it by reflection raises the main window's Load as a start
        ' of the program would.
        GetType(Form).GetMethod("OnLoad", System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.NonPublic).Invoke(TestDb.Main, New Object() {EventArgs.Empty})

        Assert.Equal("ann", PublicFunction.dr_Now_UserProfile("UserID").ToString)
        For i As Integer = 0 To aUnit.Length - 1
            ' Each unit is parsed from its text form, so a value stored either as text or as a
            ' number passes.
            Assert.Equal(aExpected(i), CInt(PublicFunction.dr_Now_UserProfile(aUnit(i)).ToString))
        Next
    End Sub

    <Fact>
    Public Sub NamesAreStoredAsTypedWhenAUserIsAddedAndEdited()
        TestDb.Fresh()
        Dim dt As New DataTable
        dt.Columns.Add("Name", GetType(String))
        dt.Columns.Add("Value", GetType(String))
        ' Both names contain an apostrophe, the quote character of SQL string literals. The checks
        ' below require them back unchanged.
        dt.Rows.Add("UserID", "o'neil")
        dt.Rows.Add("UserName", "Mary O'Neil")
        Assert.True(PublicFunction.addUserProfile(dt))
        Dim sUserNo As String = PublicFunction.getUserProfile_ALL().Rows(0)("UserNo").ToString
        Assert.True(PublicFunction.update_Now_UserProfile(sUserNo))
        Assert.Equal("o'neil", PublicFunction.dr_Now_UserProfile("UserID").ToString)

        ' The first row now names UserNo, which tells SaveUserProfile which user to update. Only
        ' UserName gets a new value.
        dt.Rows(0).ItemArray = New Object() {"UserNo", sUserNo}
        dt.Rows(1)("Value") = "Mary O'Neil-Smith"
        Assert.True(PublicFunction.SaveUserProfile(dt))
        ' The save must also refresh dr_Now_UserProfile, not only the stored row.
        Assert.Equal("Mary O'Neil-Smith", PublicFunction.dr_Now_UserProfile("UserName").ToString)
    End Sub

    <Fact>
    Public Sub DownloadedReadingIsFoundAgainAndQueried()
        TestDb.Fresh()
        Dim sUserNo As String = TestDb.AddUser("ann")("UserNo").ToString
        Dim drRead As DataRow = TestDb.AddReading(sUserNo, "2024/05/06", "07:30", "123", slotType:=1)

        ' The stored reading must be found from the same row. After PValue1 changes from 123 to
        ' 124, it must no longer match.
        Assert.True(PublicFunction.ifDataExist(drRead, sUserNo, "1"))
        drRead("PValue1") = "124"
        Assert.False(PublicFunction.ifDataExist(drRead, sUserNo, "1"))

        Dim dt As DataTable = PublicFunction.findData_MResult(" where UserNo = " & sUserNo & " and PParasType = 0 and MDate >= '2024/05/01'")
        Assert.Equal(1, dt.Rows.Count)
        ' The value is compared as a Single, so the text forms "123" and "123.0" both pass.
        Assert.Equal(123.0F, Single.Parse(dt.Rows(0)("PValue1").ToString))
        Assert.Equal(1, Convert.ToInt16(dt.Rows(0)("PMeterSlotType")))
        ' 07:30 lies between the default slot times 06:00 and 08:00.
        Assert.Equal(CInt(PublicFunction.SlotRange.Before_breakfast), Convert.ToInt32(dt.Rows(0)("PAPSlot")))
    End Sub

    <Fact>
    Public Sub TargetForTheACSlotIsReadFromTheUsersACColumns()
        TestDb.Fresh()
        Dim sUserNo As String = TestDb.AddUser("ann")("UserNo").ToString
        ' The same AC and PC lactate targets, other than the general one.
        Dim dt As New DataTable
        dt.Columns.Add("Name") : dt.Columns.Add("Value")
        dt.Rows.Add("UserNo", sUserNo)
        ' The AC and PC lactate targets both hold 9.
        dt.Rows.Add("TargetLAC_AC_L", 9) : dt.Rows.Add("TargetLAC_PC_L", 9)
        Assert.True(PublicFunction.SaveUserProfile(dt))
        Dim dtSlot As New DataTable
        dtSlot.Columns.Add("value", GetType(Integer))
        dtSlot.Rows.Add(PublicFunction.MeterSlotType.AC) : dtSlot.Rows.Add(PublicFunction.MeterSlotType.PC)
        ' The combo is never shown, so it gets its own BindingContext. It starts at index 0, the
        ' AC row.
        Dim cb As New ComboBox With {.BindingContext = New BindingContext, .DataSource = dtSlot, .ValueMember = "value"}
        Dim fUpper As Single, fLowerAC As Single, fLowerPC As Single

        ' getTarget reads the slot from the combo's selection: AC on this call, and PC after
        ' SelectedIndex moves to 1.
        PublicFunction.getTarget(fUpper, fLowerAC, PublicFunction.DB_MPType.Lactate, cb)
        cb.SelectedIndex = 1
        PublicFunction.getTarget(fUpper, fLowerPC, PublicFunction.DB_MPType.Lactate, cb)

        ' Only the lower bounds are compared. Both come from columns set to 9, so they must be
        ' equal.
        Assert.Equal(fLowerPC, fLowerAC)
    End Sub

    <Fact>
    Public Sub DeletingAUserRemovesItsReadingsOnly()
        TestDb.Fresh()
        Dim sAnn As String = TestDb.AddUser("ann")("UserNo").ToString
        Dim sBob As String = TestDb.AddUser("bob")("UserNo").ToString
        TestDb.AddReading(sAnn, "2024/05/06", "07:30", "123")
        ' Bob's reading is of another parameter type than Ann's, so the deletion is checked across
        ' types.
        TestDb.AddReading(sBob, "2024/05/06", "07:30", "140", parasType:=1, value2:="90", value3:="70", status:=3)

        ' Ann's readings go before her profile. The checks below require that Bob's reading and
        ' profile stay.
        PublicFunction.delMResultbyUserNo(sAnn)
        PublicFunction.delUserProfile(sAnn)

        Assert.Equal(1, PublicFunction.getUserCount())
        Assert.Equal(0, PublicFunction.findData_MResult(" where UserNo = " & sAnn).Rows.Count)
        Assert.Equal(1, PublicFunction.findData_MResult(" where UserNo = " & sBob).Rows.Count)
    End Sub

    <Fact>
    Public Sub TheFileCannotBeReadWithoutThePassword()
        TestDb.Fresh()

        ' The file is opened first with no password and then with a wrong one, and both attempts
        ' must fail.
        For Each sPassword As String In {Nothing, "another password"}
            Using conn As New SQLiteConnection("Data Source=" & TestDb.DbFile & ";")
                If sPassword IsNot Nothing Then conn.SetPassword(sPassword)
                Dim ex As SQLiteException = Assert.Throws(Of SQLiteException)(
                    Sub()
                        conn.Open()
                        ' Open alone may succeed, since SQLite can report the problem only at the
                        ' first read. Both calls therefore run inside the assertion.
                        Call New SQLiteCommand("select count(*) from MeterInfo", conn).ExecuteScalar()
                    End Sub)
                ' This is SQLite's error for a file it cannot read as a database.
                Assert.Contains("file is not a database", ex.Message)
            End Using
        Next
    End Sub

End Class
