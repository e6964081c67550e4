Imports System.IO

' Tests that use the database share one file in the exe folder, so they must not run at once.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Shared test helper over the program's database file: a first start, a user, a downloaded
''' reading, each made through the program's own code (PublicFunction/GetDBData).
''' </summary>
Friend Module TestDb

    ''' <summary>The file GetDBData opens, exe folder\TeldalorData\Result.teldalor_sql.</summary>
    Friend ReadOnly Property DbFile As String
        Get
            Return Path.Combine(Path.GetDirectoryName(Application.ExecutablePath), "TeldalorData", "Result.teldalor_sql")
        End Get
    End Property

    ''' <summary>
    ''' The main window as the program makes it, through My.Forms, so that MainForm.Default,
    ''' MainForm.rm and My.Forms.MainForm are one object as in the program. Reach it here first.
    ''' </summary>
    Friend ReadOnly Property Main As MainForm
        Get
            Return Global.Teldalor.My.MyProject.Forms.MainForm
        End Get
    End Property

    ''' <summary>
    ''' Deletes the database file, then loads the shared tables as MainForm_Load does; that first
    ''' read makes GetDBData create the file again from TeldalorData\Result.sql. No user is current.
    ''' </summary>
    Friend Sub Fresh()
        Dim unused As MainForm = Main
        If File.Exists(DbFile) Then File.Delete(DbFile)
        PublicFunction.dt_AllMeter = PublicFunction.getMeterInfo_ALL()
        PublicFunction.dt_Lang = PublicFunction.getLanguageName_ALL()
        PublicFunction.dt_SoftSetting = PublicFunction.getSoftwareSetting_ALL()
        PublicFunction.dt_ALL_UserProfile = PublicFunction.getUserProfile_ALL()
        PublicFunction.dr_Now_UserProfile = Nothing
    End Sub

    ''' <summary>
    ''' Adds a user (UserID and UserName = userId, every other column its default) through
    ''' PublicFunction.addUserProfile, makes it the current user (dr_Now_UserProfile,
    ''' dt_ALL_UserProfile) and returns its UserProfile row; row("UserNo") is its key.
    ''' </summary>
    Friend Function AddUser(ByVal userId As String) As DataRow
        Dim dt As New DataTable
        dt.Columns.Add("Name", GetType(String))
        dt.Columns.Add("Value", GetType(String))
        dt.Rows.Add("UserID", userId)
        dt.Rows.Add("UserName", userId)
        Assert.True(PublicFunction.addUserProfile(dt))

        Dim sUserNo As String = PublicFunction.getUserProfile_ALL().Select("UserID = '" & userId & "'")(0)("UserNo").ToString
        Assert.True(PublicFunction.update_Now_UserProfile(sUserNo))
        Return PublicFunction.dr_Now_UserProfile
    End Function

    ''' <summary>
    ''' Saves one reading as the download does: a row with the columns of getLastNRecord (values
    ''' on the stored scale, see notes/data.md §3), PAPSlot from findTimeSlot for glucose, then
    ''' PublicFunction.AddRecoed2DB (GetDBData.Insert2DB). Returns the saved row.
    ''' parasType 0 glucose, 1 blood pressure (value2 dia, value3 pulse), 2 temperature (x10).
    ''' </summary>
    Friend Function AddReading(ByVal userNo As String, ByVal mDate As String, ByVal mTime As String, ByVal value1 As String,
                               Optional ByVal parasType As Integer = 0, Optional ByVal value2 As String = "0",
                               Optional ByVal value3 As String = "0", Optional ByVal subType As Integer = 0,
                               Optional ByVal slotType As Integer = 0, Optional ByVal status As Integer = 0,
                               Optional ByVal meterNo As String = "1") As DataRow
        Dim dt As New DataTable
        For Each sName As String In {"UserNo", "MDate", "MTime", "PParasType", "PParasSubType", "PValue1", "PValue2", "PValue3",
                                     "PMeterSlotType", "PAPSlot", "SMPType", "SValue1", "Note", "MeterNo", "SaveDTime",
                                     "PMeasuredStatus", "SMeasuredStatus"}
            dt.Columns.Add(sName)
        Next
        Dim dr As DataRow = dt.Rows.Add(0, mDate, mTime, parasType, subType, value1, value2, value3, slotType, 0, 0, 0,
                                        String.Empty, 0, " ", status, 3)
        If parasType = 0 Then dr("PAPSlot") = PublicFunction.findTimeSlot(mTime).ToString

        Assert.True(PublicFunction.AddRecoed2DB(dr, userNo, meterNo, DateTime.Now.ToString("yyyy/MM/dd HH:mm:ss")))
        Return dr
    End Function

    ''' <summary>Shows a screen in an 800 x 600 window of its own; dispose the window after.</summary>
    Friend Function Shown(ByVal screen As Control) As Form
        Dim host As New Form With {.Width = 800, .Height = 600}
        host.Controls.Add(screen)
        host.Show()
        Return host
    End Function

    ''' <summary>How many modal boxes the closers have closed.</summary>
    Friend MessageBoxesClosed As Integer

    ''' <summary>A started timer that closes the message box the next call opens (Mono's modal box pumps it); dispose it after the call.</summary>
    Friend Function MessageBoxCloser() As Windows.Forms.Timer
        Dim closer As New Windows.Forms.Timer With {.Interval = 100}
        AddHandler closer.Tick, AddressOf CloseMessageBox
        closer.Start()
        Return closer
    End Function

    Private Sub CloseMessageBox(ByVal sender As Object, ByVal e As EventArgs)
        For i As Integer = Application.OpenForms.Count - 1 To 0 Step -1
            If Application.OpenForms(i).Modal Then
                Application.OpenForms(i).Close()
                MessageBoxesClosed += 1
            End If
        Next
    End Sub

End Module
