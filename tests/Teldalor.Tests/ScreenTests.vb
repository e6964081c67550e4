Imports System.IO
Imports System.Reflection

''' <summary>
''' The first-run user dialog, the flyout menu items, the glucose filter and the
''' note editor, each driven through its controls. Fixture: TestDb.Fresh() (a new database in the
''' exe folder with the seed rows: MPShow 127, SlotTypeShow 7, DBVersion 111) and the English
''' strings; forms are shown under xvfb so their Load runs, and a click is the control's OnClick.
''' </summary>
Public Class ScreenTests

    ''' <summary>
    ''' Raises the control's Click event through the protected OnClick, so its handlers run on the
    ''' test thread and finish before the next line, with no need for the control to be visible or
    ''' for a message loop.
    ''' </summary>
    Private Shared Sub Click(ByVal c As Control)
        GetType(Control).GetMethod("OnClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(c, New Object() {EventArgs.Empty})
    End Sub

    ''' <summary>A new database with no user, and the main form's strings loaded.</summary>
    Private Shared Sub Start()
        TestDb.Fresh()
        ' Loads the strings in the language the seed SoftwareSetting row names as InitialLang, so
        ' the resource messages the tests compare against match what the screens show.
        MainForm.Default.setLocalResource(PublicFunction.dt_SoftSetting.Rows(0)("InitialLang").ToString)
    End Sub

    ''' <summary>Fills in the dialog as a user would and presses OK.</summary>
    Friend Shared Function AddUser(ByVal type As AddNewUser.FType, ByVal userId As String) As AddNewUser
        Dim f As New AddNewUser(type)
        ' The form is shown before its fields are filled, so its Load has already run. It is
        ' returned still open, so callers can check Visible and lb_MSG after a refused entry.
        f.Show()
        f.TB_UserID.Text = userId
        f.TB_UserName.Text = "Name of " & userId
        Click(f.PB_OK)
        Return f
    End Function

    ''' <summary>The glucose list for the current user, shown so its Load fills the filter and queries.</summary>
    Private Shared Function ShowGlucoseList() As BGDataList
        Dim list As New BGDataList
        ' TestDb.Shown hosts the list on a form, and its Load then runs; callers later dispose
        ' that form through list.ParentForm.
        TestDb.Shown(list)
        Return list
    End Function

    <Fact>
    Public Sub FirstRunDialogMakesAUserTheProgramThenSelects()
        Start()
        Dim f As New AddNewUser(AddNewUser.FType.InitialApp)
        f.Show()
        ' An InitialApp dialog with no user yet must refuse to close, so the first user cannot be
        ' skipped.
        f.Close()
        Assert.True(f.Visible)      ' no user yet: the dialog stays
        f.Dispose()

        ' The second dialog creates "ann". The asserts then check each place the new current user
        ' must reach: saved settings, current profile, main window combo, and the glucose unit
        ' copied from the seed Default_GlucoseUnit.
        f = AddUser(AddNewUser.FType.InitialApp, "ann")

        Assert.False(f.Visible)
        Assert.Equal(1, PublicFunction.getUserCount())
        Assert.Equal("ann", Global.Teldalor.My.MySettings.Default.SUserID)
        Assert.Equal("ann", PublicFunction.dr_Now_UserProfile("UserID").ToString)
        Assert.Equal("ann", MainForm.Default.CBox_UserName.Text)
        Assert.Equal(CInt(PublicFunction.dt_SoftSetting.Rows(0)("Default_GlucoseUnit")), Global.Teldalor.My.MySettings.Default.GlucoseUnit)
    End Sub

    <Fact>
    Public Sub SecondUserWithATakenOrEmptyIDIsRefused()
        Start()
        AddUser(AddNewUser.FType.InitialApp, "ann")

        ' Each case pairs an ID with the resource key of the message expected. The blank ID is two
        ' spaces, so whitespace alone must count as empty. Neither case may add a user or change
        ' the current one.
        For Each sCase As String() In {New String() {"ann", "Msg_UserIDExist"}, New String() {"  ", "Msg_NotEmpty"}}
            Dim f As AddNewUser = AddUser(AddNewUser.FType.AddNewUser, sCase(0))
            Assert.True(f.Visible)
            Assert.Equal(MainForm.Default.rm.GetString(sCase(1)), f.lb_MSG.Text)
            f.Dispose()
        Next
        Assert.Equal(1, PublicFunction.getUserCount())
        Assert.Equal("ann", Global.Teldalor.My.MySettings.Default.SUserID)
    End Sub

    <Fact>
    Public Sub MenuItemOpensItsScreenAndHidesItsFlyout()
        Start()
        AddUser(AddNewUser.FType.InitialApp, "ann")
        Dim m As MainForm = MainForm.Default
        ' The flyout is made visible first, so the assert below proves the menu click hid it.
        m.PB2.Visible = True

        Click(m.MI2_2)      ' blood-pressure list

        Assert.False(m.PB2.Visible)
        ' The S suffix makes the expected value a Short, so it is compared as the same type as
        ' P_Panel.
        Assert.Equal(5S, m.P_Panel)
        Assert.IsType(Of BPDataList)(m.Panel2.Controls(0))
    End Sub

    <Fact>
    Public Sub SwitchingScreenOrUserDisposesTheScreenLeft()
        Start()
        AddUser(AddNewUser.FType.InitialApp, "ann")
        Dim m As MainForm = MainForm.Default
        Click(m.MI2_2)      ' blood-pressure list
        ' A reference to the screen is kept so its disposal can be checked once another screen
        ' replaces it.
        Dim left As Control = m.Panel2.Controls(0)

        Click(m.MI2_3)      ' temperature list
        Assert.True(left.IsDisposed)
        left = m.Panel2.Controls(0)
        ' Adding a second user makes it current and reloads the main window, which must also
        ' dispose the screen open at that moment.
        AddUser(AddNewUser.FType.AddNewUser, "bob")      ' the main window reloads under bob
        Assert.True(left.IsDisposed)
    End Sub

    <Fact>
    Public Sub GlucoseFilterChoicesGiveTheQueryTheListRuns()
        Start()
        AddUser(AddNewUser.FType.InitialApp, "ann")
        Dim sUserNo As String = PublicFunction.dr_Now_UserProfile("UserNo").ToString
        ' Today's date in the stored format, so these readings fall inside the list's default
        ' recent range.
        Dim sToday As String = PublicFunction.DateTime2String_Date(Date.Today)
        ' Of the four readings, the default filter must show only the 12:30 one. The 07:00 reading
        ' is in slot 1, the 2001 reading is out of range, and the 12:40 reading is a ketone.
        TestDb.AddReading(sUserNo, sToday, "12:30", "100")                          ' glucose, general
        TestDb.AddReading(sUserNo, sToday, "07:00", "110", slotType:=1)             ' glucose, before a meal
        TestDb.AddReading(sUserNo, "2001/01/01", "12:30", "120")                    ' glucose, long ago
        TestDb.AddReading(sUserNo, sToday, "12:40", "30", subType:=7)               ' ketone
        Dim list As BGDataList = ShowGlucoseList()
        Dim c As BGDataCondition = list.BgDataCondition1

        ' As it opens: last month, general slot, glucose.
        Assert.Equal(CObj(0), c.SlotComboBox1.ComboBox1.SelectedValue)
        Assert.Equal(New String() {"12:30"}, Times(list))

        ' Choosing 99 in the slot filter admits every slot, so both of today's glucose readings
        ' appear, in the order 12:30 then 07:00.
        c.SlotComboBox1.ComboBox1.SelectedValue = 99
        Click(list.PB_OK)
        Assert.Equal(New String() {"12:30", "07:00"}, Times(list))

        ' With the date range and type also at 99, all four readings show, including the 2001
        ' glucose and the ketone.
        c.CB_Date_Range.SelectedValue = 99
        c.cb_MP_Type.SelectedValue = 99
        Click(list.PB_OK)
        Assert.Equal(4, list.BGDataGridView1.Rows.Count)

        ' The date range stays at 99, so the ketone choice alone narrows the list to the single
        ' ketone reading.
        c.cb_MP_Type.SelectedValue = 1      ' ketone
        Click(list.PB_OK)
        Assert.Equal(New String() {"12:40"}, Times(list))
        list.ParentForm.Dispose()
    End Sub

    Private Shared Function Times(ByVal list As BGDataList) As String()
        ' Reads the MR_Time cell of each grid row in display order, so the asserts check both the
        ' filtering and the order.
        Return list.BGDataGridView1.Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells("MR_Time").Value.ToString).ToArray()
    End Function

    <Fact>
    Public Sub BloodPressureFilterOpensWithTheFullDayItsTimeChoiceShows()
        Start()
        AddUser(AddNewUser.FType.InitialApp, "ann")
        Dim list As New BPDataList
        Dim host As Form = TestDb.Shown(list)
        Dim c As BPDataCondition = list.BpDataCondition1

        ' Index 0 of the time choice must come with pickers spanning the whole day, 00:00 to
        ' 23:59.
        Assert.Equal(0, c.CB_TimeRange.SelectedIndex)       ' all day
        Assert.Equal("00:00", c.DateTimePicker1.Value.ToString("HH:mm"))
        Assert.Equal("23:59", c.DateTimePicker2.Value.ToString("HH:mm"))
        host.Dispose()
    End Sub

    <Fact>
    Public Sub TemperatureTextExportKeepsANoteWithACommaInOneField()
        Start()
        AddUser(AddNewUser.FType.InitialApp, "ann")
        TestDb.AddReading(PublicFunction.dr_Now_UserProfile("UserNo").ToString, PublicFunction.DateTime2String_Date(Date.Today), "07:30", "365", parasType:=2)
        ' This is the only temperature reading in the fresh database, so row 0 is the one just
        ' added.
        Dim sAutoNo As String = PublicFunction.findData_MResult(" where PParasType = 2").Rows(0)("AutoNo").ToString
        ' The note holds a comma, so the export must quote it to keep it as one field.
        Assert.True(PublicFunction.UpdateMResult(sAutoNo, "after a run, then rest"))
        Dim list As New ThermoDataList
        Dim host As Form = TestDb.Shown(list)
        ' The path is held in a shared field because the shared timer handler has no other way to
        ' receive it.
        sExportFile = Path.Combine(Path.GetTempPath(), "teldalor-export-" & Guid.NewGuid.ToString("N") & ".txt")

        ' The export dialog is answered as a user does: the .txt name, then OK.
        Dim answer As New Windows.Forms.Timer With {.Interval = 100}
        ' The Export dialog is modal, so the click below blocks until it closes. The timer's ticks
        ' run inside the dialog's message loop and answer it.
        AddHandler answer.Tick, AddressOf AnswerExportDialog
        answer.Start()
        Click(list.PB_Export)
        answer.Dispose()

        ' The file is read as UTF-16 with quoted fields enabled. A quoted note containing a comma
        ' then parses as the sixth and last field.
        Using parser As New FileIO.TextFieldParser(sExportFile, Text.Encoding.Unicode)
            parser.SetDelimiters(",")
            parser.HasFieldsEnclosedInQuotes = True
            parser.ReadFields()                             ' title row
            Dim fields As String() = parser.ReadFields()
            Assert.Equal(6, fields.Length)
            Assert.Equal("after a run, then rest", fields(5))
        End Using
        File.Delete(sExportFile)
        host.Dispose()
    End Sub

    Private Shared sExportFile As String

    Private Shared Sub AnswerExportDialog(ByVal sender As Object, ByVal e As EventArgs)
        ' Setting DialogResult on the modal dialog closes it. If the dialog is not open yet, the
        ' tick does nothing and the next tick, 100 ms later, tries again.
        For Each f As Form In Application.OpenForms
            If TypeOf f Is Export Then
                CType(f, Export).tb_Path.Text = sExportFile
                f.DialogResult = DialogResult.OK
                Return
            End If
        Next
    End Sub

    <Fact>
    Public Sub EditingANoteChangesItInTheDatabase()
        Start()
        AddUser(AddNewUser.FType.InitialApp, "ann")
        TestDb.AddReading(PublicFunction.dr_Now_UserProfile("UserNo").ToString, PublicFunction.DateTime2String_Date(Date.Today), "12:30", "100")
        Dim list As BGDataList = ShowGlucoseList()
        Dim row As DataGridViewRow = list.BGDataGridView1.Rows(0)

        ' The edit form takes the grid row itself. The row's Tag holds the reading's AutoNo, which
        ' is later used to read the saved note back.
        Dim f As New BGResultEditForm(row)
        f.Show()
        Assert.Contains("12:30", f.lb_Reading.Text)
        f.TB_Note.Text = "after lunch"
        Click(f.PB_Save)

        Assert.Equal("after lunch", PublicFunction.findData_MResult(" where AutoNo = " & row.Tag.ToString).Rows(0)("Note").ToString)
        list.ParentForm.Dispose()
    End Sub

    <Fact>
    Public Sub DeleteDialogDeletesTwiceAndTheMainWindowFollows()
        Start()
        AddUser(AddNewUser.FType.InitialApp, "ann")
        AddUser(AddNewUser.FType.AddNewUser, "bob")
        ' The user added last becomes current, so the loop below deletes the current user first
        ' and then one that is not current.
        AddUser(AddNewUser.FType.AddNewUser, "cid")      ' the current user
        Dim sCid As String = PublicFunction.dr_Now_UserProfile("UserNo").ToString
        TestDb.AddReading(sCid, "2024/05/06", "07:30", "123")
        Dim f As New DeleteUser
        f.Show()

        For Each sUserID As String In {"cid", "ann"}
            Dim row As DataGridViewRow = f.gvUserID.Rows.Cast(Of DataGridViewRow).First(Function(r) r.Cells("UserID").Value.ToString = sUserID)
            ' Raises the grid's protected OnCellContentClick for column 0 of the matching row, as
            ' a click on that cell would, so Delete acts on that user.
            GetType(DataGridView).GetMethod("OnCellContentClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(f.gvUserID, New Object() {New DataGridViewCellEventArgs(0, row.Index)})
            Click(f.PB_Delete)
        Next

        ' After both deletions, only bob remains in the dialog and in the database. The deleted
        ' current user's readings are gone, and the main window has switched to bob.
        Assert.Equal({"bob"}, f.gvUserID.Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells("UserID").Value.ToString).ToArray())
        Assert.Equal(1, PublicFunction.getUserCount())
        Assert.Equal(0, PublicFunction.findData_MResult(" where UserNo = " & sCid).Rows.Count)
        Assert.Equal({"bob"}, MainForm.Default.CBox_UserName.Items.Cast(Of Object).Select(Function(o) MainForm.Default.CBox_UserName.GetItemText(o)).ToArray())
        Assert.Equal("bob", PublicFunction.dr_Now_UserProfile("UserID").ToString)
        f.Dispose()
    End Sub

    <Fact>
    Public Sub SettingsScreenSavesAChosenUnitAsItsCode()
        Start()
        AddUser(AddNewUser.FType.InitialApp, "ann")
        Dim s As New SoftwareSet
        Dim host As Form = TestDb.Shown(s)
        Dim grid As DataGridView = CType(s.Controls.Find("dataGridView1", True)(0), DataGridView)
        ' The formatted value keeps its leading space, so the expected text includes it.
        Assert.Equal(" mg/dL", grid.Rows(0).Cells(1).FormattedValue.ToString)      ' glucose, code 1

        ' Chosen as a user does, through the cell's drop-down.
        grid.CurrentCell = grid.Rows(0).Cells(1)
        ' BeginEdit opens the cell's ComboBox editor. Choosing an index and then calling EndEdit
        ' commits the value to the cell, as a drop-down pick would.
        grid.BeginEdit(False)
        CType(grid.EditingControl, ComboBox).SelectedIndex = 1                   ' mmol/L
        grid.EndEdit()
        ' Saving shows a message box. The closer dismisses it so the click returns.
        Dim closer As System.Windows.Forms.Timer = TestDb.MessageBoxCloser()
        Click(s.PB_Save)
        closer.Dispose()

        ' Index 1 in the drop-down is saved as unit code 2, both in the profile and in the
        ' settings, so the code is not the index.
        Assert.Equal("2", PublicFunction.dr_Now_UserProfile("GlucoseUnit").ToString)
        Assert.Equal(2, Global.Teldalor.My.MySettings.Default.GlucoseUnit)
        host.Dispose()
    End Sub

    <Fact>
    Public Sub SettingsScreenListsTheTypesAfterOneWithNoUnits()
        Start()
        AddUser(AddNewUser.FType.InitialApp, "ann")
        ' Ketone, the second type, offers no unit.
        Dim exec As MethodInfo = GetType(GetDBData).GetMethod("Execute2DB", BindingFlags.Instance Or BindingFlags.NonPublic)
        ' Execute2DB is not public and is reached by reflection with an empty parameter array.
        ' Setting KetoneUnit to 0 leaves ketone with no unit.
        Assert.True(CBool(exec.Invoke(New GetDBData, New Object() {"UPDATE SoftwareSetting SET KetoneUnit = 0", New System.Data.SQLite.SQLiteParameter() {}})))
        Dim s As New SoftwareSet
        Dim host As Form = TestDb.Shown(s)
        Dim grid As DataGridView = CType(s.Controls.Find("dataGridView1", True)(0), DataGridView)

        ' All eight rows must still be listed, with the thermometer type last, even though the
        ' type before it offers no unit.
        Assert.Equal(8, grid.Rows.Count)
        Assert.Equal(MainForm.Default.rm.GetString("Thermo"), grid.Rows(7).Cells(0).Value.ToString)
        host.Dispose()
    End Sub

End Class
