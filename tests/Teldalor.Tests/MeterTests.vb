Imports System.IO

''' <summary>
''' The program's own connection code reads the meter stand-in over the wired
''' (HID) path and the wireless (serial) one, folds its QC reading into the reading before it, sets
''' its clock (the library has no clock read, so the stand-in's report is checked) and clears it.
''' </summary>
Public Class MeterTests

    <Fact>
    Public Sub WiredMeterDownloadsSetsClockAndClears()
        Dim standIn As Process = StartStandIn("--model 4243 --bg 2024-05-01T08:00,130,1 --bg 2024-05-01T08:00,95,3 --bg 2024-05-02T12:30,250,0,2")
        TestDb.AddUser("dora")
        Try
            Dim pc As New PCLinkLib_Connect
            Dim sPort As String = ""
            Assert.True(pc.Connect2Meter("", "TD4243", True, sPort))
            Dim dt As DataTable = Nothing
            Assert.True(pc.DownLoad(0, 10, dt))
            Assert.Equal(2, dt.Rows.Count)
            Dim drHi As DataRow = dt.Select("MDate = '2024/05/02'")(0)
            Assert.Equal("250", drHi("PValue1").ToString)
            Assert.Equal("2", drHi("PMeasuredStatus").ToString)
            Dim drAC As DataRow = dt.Select("MDate = '2024/05/01'")(0)
            Assert.Equal({"08:00", "130", "1", "95"}, {drAC("MTime").ToString, drAC("PValue1").ToString, drAC("PMeterSlotType").ToString, drAC("SValue1").ToString})

            ' The wireless path opens COM97 in the current folder, as the program does from its own.
            Directory.SetCurrentDirectory(AppDomain.CurrentDomain.BaseDirectory)
            Dim pcSerial As New PCLinkLib_Connect
            Assert.True(pcSerial.Connect2Meter("97", "TD4243", False, sPort))
            Assert.True(pcSerial.DownLoad(0, 10, dt))
            Assert.Equal(2, dt.Rows.Count)

            Assert.True(pc.setTime(New DateTime(2025, 1, 2, 3, 4, 0), "TD4243"))
            Assert.True(pc.ClearRecord(False))

            ' A download of the cleared meter finds nothing: it closes its "no data" message and
            ' gives no table.
            Dim closer As System.Windows.Forms.Timer = TestDb.MessageBoxCloser()
            Assert.False(pc.DownLoad(0, 10, dt))
            closer.Dispose()
            Assert.Null(dt)
        Finally
            StopStandIn(standIn)
        End Try
        Assert.Contains("meter 4243 clock set to 2025-01-02 03:04", standIn.StandardOutput.ReadToEnd())
    End Sub

    <Fact>
    Public Sub WiredConnectWithNoMeterAttachedFails()
        ' No HID bridge answers (no stand-in on this socket), and Mono lists no cable port.
        Environment.SetEnvironmentVariable("TELDALOR_HID_SOCKET", Path.Combine(Path.GetTempPath(), "teldalor-no-meter-" & Guid.NewGuid.ToString("N") & ".sock"))
        Dim sPort As String = ""
        Assert.False(New PCLinkLib_Connect().Connect2Meter("", "TD4243", True, sPort))
    End Sub

    <Fact>
    Public Sub DownloadOfNWithAFoldedPairReadsOnToNRows()
        ' Six records, the newest two a reading and its QC reading: five requested give five rows.
        Dim standIn As Process = StartStandIn("--model 4243 --bg 2024-05-07T08:00,130,1 --bg 2024-05-07T08:00,95,3 --bg 2024-05-06T08:00,120,1" &
                                              " --bg 2024-05-05T08:00,121,1 --bg 2024-05-04T08:00,122,1 --bg 2024-05-03T08:00,123,1")
        Try
            Dim pc As New PCLinkLib_Connect
            Dim sPort As String = ""
            Assert.True(pc.Connect2Meter("", "TD4243", True, sPort))
            Dim dt As DataTable = Nothing
            Assert.True(pc.DownLoad(0, 5, dt))
            Assert.Equal(5, dt.Rows.Count)
            Assert.Equal("95", dt.Rows(0)("SValue1").ToString)
            Assert.Equal("2024/05/03", dt.Rows(4)("MDate").ToString)
        Finally
            StopStandIn(standIn)
        End Try
    End Sub

    <Fact>
    Public Sub TwoUserMeterWithAnEmptyUserDownloadsTheOtherWithNoError()
        ' User 2 has never measured, so the meter reports 65535 records for that user.
        Dim standIn As Process = StartStandIn("--model 3261 --sub E --users 2 --bp 2024-05-07T08:00,120,80,60,1 --bp 2024-05-06T08:00,121,81,61,1")
        Try
            Dim pc As New PCLinkLib_Connect
            Dim sPort As String = ""
            Assert.True(pc.Connect2Meter("", "TD3261", True, sPort))
            Dim dt As DataTable = Nothing
            Dim iClosed As Integer = TestDb.MessageBoxesClosed
            Dim closer As System.Windows.Forms.Timer = TestDb.MessageBoxCloser()
            Assert.True(pc.DownLoad(1, 10, dt))
            closer.Dispose()
            Assert.Equal(iClosed, TestDb.MessageBoxesClosed)
            Assert.Equal(2, dt.Rows.Count)
        Finally
            StopStandIn(standIn)
        End Try
    End Sub

    ''' <summary>
    ''' Starts the meter stand-in with the given arguments as COM97 beside the tests and on its own
    ''' HID socket, which the wired path then reaches; on a fresh database with English strings.
    ''' </summary>
    Private Shared Function StartStandIn(ByVal sArgs As String) As Process
        TestDb.Fresh()
        TestDb.Main.setLocalResource("1")
        Dim sSocket As String = Path.Combine(Path.GetTempPath(), "teldalor-meter-" & Guid.NewGuid.ToString("N") & ".sock")
        Environment.SetEnvironmentVariable("TELDALOR_HID_SOCKET", sSocket)
        Dim sStandIn As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "..", "stubs", "MeterStandIn", "bin", "Debug", "net10.0", "MeterStandIn.dll"))
        Dim psi As New ProcessStartInfo("dotnet", """" & sStandIn & """ --com 97 --dir """ & AppDomain.CurrentDomain.BaseDirectory & """ --hid-socket """ & sSocket & """ " & sArgs) With {.UseShellExecute = False, .RedirectStandardOutput = True}
        Dim standIn As Process = Process.Start(psi)
        Dim waited As Integer = 0
        While Not File.Exists(sSocket) AndAlso waited < 30000
            Threading.Thread.Sleep(100) : waited += 100
        End While
        Return standIn
    End Function

    ''' <summary>Stops the stand-in with SIGTERM, so it removes its port links.</summary>
    Private Shared Sub StopStandIn(ByVal standIn As Process)
        Process.Start("kill", standIn.Id.ToString).WaitForExit()
        standIn.WaitForExit()
    End Sub

    <Fact>
    Public Sub ChoosingWirelessSelectsTheSavedPortForTheConnect()
        TestDb.Fresh()
        Dim sUserNo As String = TestDb.AddUser("dora")("UserNo").ToString
        TestDb.Main.setLocalResource("1")
        ' A port this machine lists (Mono: /dev/ttyS*), saved as the user's wireless port.
        Dim ports As List(Of String) = PublicFunction.getBluetooth_COM_Port_List()
        Dim iPort As Integer = CInt(ports(ports.Count - 1))
        Dim dt As New DataTable
        dt.Columns.Add("Name") : dt.Columns.Add("Value")
        dt.Rows.Add("UserNo", sUserNo) : dt.Rows.Add("MeterComPort", iPort.ToString)
        Assert.True(PublicFunction.SaveUserProfile(dt))
        Dim step12 As New UC_Step12(UC_Step12.setMode.download)
        Dim host As Form = TestDb.Shown(step12)
        Dim uc As UC_Meter = CType(GetType(UC_Step12).GetField("uc_Meter", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(step12), UC_Meter)

        uc.cb_Conway.SelectedValue = 2      ' wireless

        Assert.Equal(CObj(iPort), uc.cb_comport.SelectedValue)
        Assert.False(step12.getConnectInfo().bisCable)
        Assert.Equal(iPort, step12.getConnectInfo().iCOM_Port)
        host.Dispose()
    End Sub
    <Fact>
    Public Sub ManualMeterTimeIsTheChosenDateInAnyCalendar()
        Dim page As New UC_SetMeterTime
        page.RB_SetTime.Checked = True
        page.DTP_Date.Value = New DateTime(2024, 5, 1)
        page.DTP_Time.Value = New DateTime(2024, 5, 1, 8, 30, 15)
        Dim culture As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("th-TH")      ' Buddhist calendar
        Try
            Assert.Equal(New DateTime(2024, 5, 1, 8, 30, 15), page.getTime())
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = culture
        End Try
        page.Dispose()
    End Sub
End Class
