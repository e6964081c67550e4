Imports System.Reflection
Imports Microsoft.Reporting.WinForms

''' <summary>
''' Each print screen, run for a user with a few readings, hands its viewer the
''' statistics it computed and the readings in the chosen range. The viewer is the ReportViewer
''' stand-in, so the test reads what it shows: a "Name: value" line per report parameter, then per
''' data source its name in brackets, a header and one " | "-separated line per row.
''' Fixture: NewUser() creates the database next to Application.ExecutablePath, adds a user
''' and makes it the current one (PublicFunction.dr_Now_UserProfile, MainForm.Default.rm, units
''' mg/dL, mmHg and degrees C, PublicFunction.dt_AllMeter with MeterInfo AutoNo 1), and returns its
''' UserNo.
''' </summary>
Public Class ReportTests

    ' The range the tests choose; each adds one reading before it that must stay out.
    Private Shared ReadOnly RangeFrom As New Date(2024, 3, 1)
    Private Shared ReadOnly RangeTo As New Date(2024, 3, 31)
    Private Shared ReadOnly InRange As String() = {"2024/03/12", "2024/03/11", "2024/03/10"}
    Private Const OutOfRange As String = "2024/02/01"

    <Fact>
    Public Sub GlucoseReportShowsStatisticsAndReadingsInRange()
        Dim userNo As String = NewUser()
        SetTargets(userNo, "TargetBG_L", 70, "TargetBG_U", 180, "TargetBG_AC_L", 70, "TargetBG_AC_U", 180, "TargetBG_PC_L", 70, "TargetBG_PC_U", 180)
        AddReading(userNo, 0, InRange(2), 100)
        AddReading(userNo, 0, InRange(1), 150)
        AddReading(userNo, 0, InRange(0), 200)
        AddReading(userNo, 0, OutOfRange, 300)

        Dim screen As New BGPrintReport
        Dim shown As List(Of String) = RunReport(screen, Sub()
                                                             Dim condition As BGDataCondition = CType(GetType(BGPrintReport).GetField("BgDataCondition1", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(screen), BGDataCondition)
                                                             ' Row 0 is a dated range (not "all", 99), so the pickers filter.
                                                             condition.CB_Date_Range.SelectedIndex = 0
                                                             condition.DTP_BGFrom.Value = RangeFrom
                                                             condition.DTP_BGTo.Value = RangeTo
                                                         End Sub)

        Dim p As Dictionary(Of String, String) = Parameters(shown)
        Assert.Equal(PublicFunction.dr_Now_UserProfile.Item("UserName").ToString, p("UserName"))
        Assert.Equal("3", p("N1"))
        Assert.Equal((150.0F).ToString("f2"), p("AVG1"))
        Assert.Equal((200.0F).ToString("f2"), p("Max1"))
        Assert.Equal((100.0F).ToString("f2"), p("Min1"))
        Assert.Equal("2", p("N3"))
        Assert.Equal(String.Format("{0:F2}", 200.0 / 3), p("P3"))
        Assert.Equal(Dates(InRange), RowDates(shown, "DataSet_MP_Result"))
    End Sub

    <Fact>
    Public Sub BloodPressureReportShowsStatisticsAndReadingsInRange()
        Dim userNo As String = NewUser()
        SetTargets(userNo, "TargetSys_L", 90, "TargetSys_U", 140, "TargetDia_L", 60, "TargetDia_U", 90, "TargetHR_L", 60, "TargetHR_U", 100)
        AddReading(userNo, 1, InRange(2), 120, 80, 70)
        AddReading(userNo, 1, InRange(1), 130, 85, 72)
        AddReading(userNo, 1, InRange(0), 150, 95, 74)
        AddReading(userNo, 1, OutOfRange, 200, 120, 90)

        Dim screen As New BPPrintReport
        Dim shown As List(Of String) = RunReport(screen, Sub()
                                                             screen.BpDataCondition1.DTP_BGFrom.Value = RangeFrom
                                                             screen.BpDataCondition1.DTP_BGTo.Value = RangeTo
                                                         End Sub)

        Dim p As Dictionary(Of String, String) = Parameters(shown)
        Assert.Equal("3", p("S_N1"))
        Assert.Equal((133.33).ToString("f2"), p("S_AVG1"))
        Assert.Equal((150.0F).ToString("f2"), p("S_Max1"))
        Assert.Equal((120.0F).ToString("f2"), p("S_Min1"))
        Assert.Equal("2", p("S_N3"))
        Assert.Equal(String.Format("{0:F2}", 200.0 / 3), p("S_P3"))
        Assert.Equal((72.0F).ToString("f2"), p("H_AVG1"))
        Assert.Equal(Dates(InRange), RowDates(shown, "DataSet_BP_Result"))
    End Sub

    <Fact>
    Public Sub ThermometerReportShowsStatisticsAndReadingsInRange()
        Dim userNo As String = NewUser()
        ' Stored as tenths of a degree: 36.0 to 37.5 C.
        SetTargets(userNo, "TargetIRT_L", 360, "TargetIRT_U", 375)
        AddReading(userNo, 2, InRange(2), 360)
        AddReading(userNo, 2, InRange(1), 368)
        AddReading(userNo, 2, InRange(0), 380)
        AddReading(userNo, 2, OutOfRange, 400)

        Dim screen As New ThermoPrintReport
        Dim shown As List(Of String) = RunReport(screen, Sub()
                                                             screen.ThermoDataCondition1.DTP_BGFrom.Value = RangeFrom
                                                             screen.ThermoDataCondition1.DTP_BGTo.Value = RangeTo
                                                         End Sub)

        Dim p As Dictionary(Of String, String) = Parameters(shown)
        Assert.Equal("3", p("N1"))
        Assert.Equal((36.93).ToString("f2"), p("AVG1"))
        Assert.Equal((38.0F).ToString("f2"), p("Max1"))
        Assert.Equal((36.0F).ToString("f2"), p("Min1"))
        Assert.Equal("2", p("N3"))
        Assert.Equal(String.Format("{0:F2}", 200.0 / 3), p("P3"))
        Assert.Equal(Dates(InRange), RowDates(shown, "DataSet_IRT_Result"))
    End Sub

    ''' <summary>
    ''' Saves the user's targets (stored scale) through the program's own profile update.
    ''' </summary>
    Private Shared Sub SetTargets(ByVal userNo As String, ByVal ParamArray nameValues() As Object)
        Dim table As New DataTable
        table.Columns.Add("Name")
        table.Columns.Add("Value")
        ' UserNo goes first: EditUserProfile puts a comma after every row but the last.
        table.Rows.Add("UserNo", userNo)
        For i As Integer = 0 To nameValues.Length - 1 Step 2
            table.Rows.Add(nameValues(i), nameValues(i + 1))
        Next
        Assert.True(PublicFunction.SaveUserProfile(table))
    End Sub

    ''' <summary>
    ''' A new database with one current user, English strings and the units mg/dL, mmHg and C.
    ''' </summary>
    Private Shared Function NewUser() As String
        TestDb.Fresh()
        MainForm.Default.setLocalResource("1")
        Global.Teldalor.My.MySettings.Default.GlucoseUnit = 1
        Global.Teldalor.My.MySettings.Default.SBPUnit = 32
        Global.Teldalor.My.MySettings.Default.SThermoUnit = 128
        Return TestDb.AddUser("rita")("UserNo").ToString
    End Function

    ''' <summary>
    ''' Stores one normal reading at 08:00 in the general slot, as a download does.
    ''' </summary>
    Private Shared Sub AddReading(ByVal userNo As String, ByVal parasType As Integer, ByVal mDate As String, ByVal value1 As Integer, Optional ByVal value2 As Integer = 0, Optional ByVal value3 As Integer = 0)
        TestDb.AddReading(userNo, mDate, "08:00", value1.ToString, parasType, value2.ToString, value3.ToString)
    End Sub

    ''' <summary>
    ''' Shows the screen on a form, lets pickRange set the conditions, clicks OK and returns the text
    ''' of each label the viewer shows, then closes the viewer. Any other modal dialog (a message
    ''' box) is closed so the run cannot hang.
    ''' </summary>
    Private Shared Function RunReport(ByVal screen As UserControl, ByVal pickRange As Action) As List(Of String)
        Dim shown As List(Of String) = Nothing
        Dim host As New Form
        host.Controls.Add(screen)
        host.Show()
        Application.DoEvents()
        pickRange()

        Dim timer As New System.Windows.Forms.Timer
        timer.Interval = 100
        AddHandler timer.Tick, Sub()
                                   For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                       Dim viewer As ReportViewer = f.Controls.OfType(Of ReportViewer)().FirstOrDefault()
                                       If viewer IsNot Nothing Then
                                           shown = viewer.Controls.OfType(Of Label)().Select(Function(l) l.Text).ToList()
                                           f.Close()
                                       ElseIf f.Modal Then
                                           f.Close()
                                       End If
                                   Next
                               End Sub
        timer.Start()
        screen.GetType().GetMethod("PB_OK_Click", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(screen, New Object() {screen, EventArgs.Empty})
        timer.Dispose()
        host.Close()
        Assert.NotNull(shown)
        Return shown
    End Function

    Private Shared Function Parameters(ByVal shown As List(Of String)) As Dictionary(Of String, String)
        Return shown(0).Split({Environment.NewLine}, StringSplitOptions.None).ToDictionary(Function(l) l.Substring(0, l.IndexOf(": ")), Function(l) l.Substring(l.IndexOf(": ") + 2))
    End Function

    ''' <summary>
    ''' The first cell (the date) of each row the viewer shows for the data source.
    ''' </summary>
    Private Shared Function RowDates(ByVal shown As List(Of String), ByVal source As String) As List(Of String)
        Dim lines As String() = shown.First(Function(s) s.StartsWith("[" & source & "]")).Split({Environment.NewLine}, StringSplitOptions.None)
        Return lines.Skip(2).Select(Function(l) l.Split({" | "}, StringSplitOptions.None)(0)).ToList()
    End Function

    ''' <summary>
    ''' Stored dates as the report prints them.
    ''' </summary>
    Private Shared Function Dates(ByVal stored As String()) As List(Of String)
        Return stored.Select(Function(d) PublicFunction.DateFormat(d, MainForm.sDateFormat)).ToList()
    End Function
End Class
