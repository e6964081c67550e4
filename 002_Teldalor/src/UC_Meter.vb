' Provides a user control for choosing a meter, an optional user slot on it, and a wired or
' wireless connection with a COM port, and reports each choice to its host. Meter rows come from
' PublicFunction.getMeterInfo_ALL, and the current user profile sets the starting meter,
' connection and port. Meter and connection changes raise rtEvent_MeterID and rtEvent_CONNECT so
' the host can follow the selection. UC_Meter_Load_1 fills the lists while bIsSetDataSource_Conway
' is True, which keeps the connection handler silent, then clears the flag and replays the
' selection. Before saving, the host calls checkUIbySave to validate and getParameter to collect
' the chosen values.
Imports System.Text.RegularExpressions

Partial Public Class UC_Meter

    '目前儀器有設定了，就讀設定，若切到Meter#2，就讀Meter#2
    '當onLoad時 CONNECT To CB:ConWay
    '當Connect To CB:ConWay 所選的時候，列舉出comport，再選擇第一個comport, onLoad不fire
    '當Meter Num.改變時，重新設定UserNo. , onLoad不fire
    Private bIsSetDataSource_Conway As Boolean
    ''' <summary>
    ''' meterID carries MeterID, bMultiUser is True when the meter has more than one user slot, and
    ''' Meter_AutoNo carries AutoNo.
    ''' </summary>
    Friend Delegate Sub returnEvent(ByVal meterID As String, ByVal bMultiUser As Boolean, ByVal Meter_AutoNo As String)
    ''' <summary>
    ''' bIsCable is True for a wired link with iCOM 0; a wireless link sends the chosen port number,
    ''' 0 for the auto-link row, or -1 when no Bluetooth port was found.
    ''' </summary>
    Friend Delegate Sub returnEvent2(ByVal bIsCable As Boolean, ByVal iCOM As Integer)
    Friend Event rtEvent_MeterID As returnEvent
    Friend Event rtEvent_CONNECT As returnEvent2
    ''' <summary>
    ''' Set by CB_Meter_SelectedIndexChanged when the chosen meter has more than one user slot;
    ''' getParameter adds MeterUserNo only when this is True.
    ''' </summary>
    Private bMultiUser As Boolean
    Private ShowPicture As Boolean
    Private bShowUserNo As Boolean   '只有在Download選機器時才顯示UserNo
    ''' <summary>
    ''' Meter rows used both to fill CB_Meter and to look up the selected meter again by its
    ''' MeterName text.
    ''' </summary>
    Private DT_MeterInfo As DataTable

    Public Sub New(ByVal bShowPicture As Boolean, ByVal textColor As System.Drawing.Color, ByVal MODE As UC_Step12.setMode)
        InitializeComponent()
        ShowPicture = bShowPicture

        ' The user-slot row is shown only in download and softsetting modes; in other modes it
        ' stays hidden even for multi-user meters.
        If MODE = UC_Step12.setMode.download OrElse MODE = UC_Step12.setMode.softsetting Then
            bShowUserNo = True
        Else
            bShowUserNo = False
        End If

        Me.lb_NoComMsg.ForeColor = textColor
        Me.lb_comport.ForeColor = textColor
        Me.lbConway.ForeColor = textColor
        Me.l_UserNo.ForeColor = textColor
        Me.Label3.ForeColor = textColor
        Me.lb_NoComMsg.Text = MainForm.Default.rm.GetString("ComPort_Non")

    End Sub
    ''' <summary>
    ''' Runs on Load, after the control has its final size, because every position here is taken
    ''' from Me.Size.
    ''' </summary>
    Private Sub UI_setup(ByVal ShowPicture As Boolean)
        Me.GroupBox1.Location = New System.Drawing.Point(2, 2)
        Me.GroupBox1.Size = New System.Drawing.Size(Me.Size.Width - 4, Me.Size.Height - 4)
        Me.PB_MeterPicture.Location = New System.Drawing.Point(5, 12)
        ' The picture is square, using the group box width minus 10 for both sides.
        Me.PB_MeterPicture.Size = New System.Drawing.Size(Me.GroupBox1.Size.Width - 10, Me.GroupBox1.Size.Width - 10)
        Me.PB_MeterPicture.Visible = ShowPicture
        ' Without a picture Label3 sits near the top. With one it sits 10 pixels below the
        ' picture, and every later row in showUserNo is placed from it.
        If ShowPicture = False Then
            Me.Label3.Location = New System.Drawing.Point(PB_MeterPicture.Location.X, PB_MeterPicture.Location.Y + 10)
        Else
            Me.Label3.Location = New System.Drawing.Point(PB_MeterPicture.Location.X - 2, PB_MeterPicture.Location.Y + PB_MeterPicture.Size.Height + 10)
        End If
    End Sub
    ''' <summary>
    ''' Rows are 33 pixels apart and each combo sits 155 pixels right of its label and 4 higher. For
    ''' example, with no picture Label3 is at (5,22), so l_UserNo goes to (5,55), lbConway to (5,88)
    ''' when the slot row shows, and lb_comport to (5,121).
    ''' </summary>
    Private Sub showUserNo(ByVal bShow As Boolean)
        Me.l_UserNo.Visible = bShow
        Me.cb_UserNo.Visible = bShow
        Me.cb_UserNo.Enabled = bShow
        Me.CB_Meter.Location = New System.Drawing.Point(Me.Label3.Location.X + 155, Me.Label3.Location.Y - 4)
        Me.l_UserNo.Location = New System.Drawing.Point(Me.Label3.Location.X, Me.Label3.Location.Y + 33)
        Me.cb_UserNo.Location = New System.Drawing.Point(Me.l_UserNo.Location.X + 155, Me.l_UserNo.Location.Y - 4)
        Dim x As Integer = (Me.Label3.Location.X)
        Dim y As Integer = (Me.Label3.Location.Y)
        If bShow = True Then
            x = Me.l_UserNo.Location.X
            y = Me.l_UserNo.Location.Y
        End If
        Me.lbConway.Location = New System.Drawing.Point(x, y + 33)
        Me.lb_comport.Location = New System.Drawing.Point(lbConway.Location.X, lbConway.Location.Y + 33)
        Me.cb_Conway.Location = New System.Drawing.Point(lbConway.Location.X + 155, lbConway.Location.Y - 4)
        Me.cb_comport.Location = New System.Drawing.Point(lb_comport.Location.X + 155, lb_comport.Location.Y - 4)
        ' The group box is shrunk to end 32 pixels below the COM port label.
        Me.GroupBox1.Size = New Size(GroupBox1.Size.Width, lb_comport.Location.Y + lb_comport.Size.Height + 32)
        ' The no-port message takes the port label's place, since showNoCom hides one and shows
        ' the other.
        Me.lb_NoComMsg.Location = lb_comport.Location

    End Sub

    Private Sub UC_Meter_Load(sender As Object, e As EventArgs) Handles Me.Load
        UI_setup(ShowPicture)
        UC_Meter_Load_1()
    End Sub

    ''' <summary>
    ''' Also callable from outside to rebuild all lists, for example after the meter list or profile
    ''' changes.
    ''' </summary>
    Friend Sub UC_Meter_Load_1()
        ' While True, cb_Conway_SelectedIndexChanged returns at once, so binding the data source
        ' and setting SelectedValue below do not trigger port loading or connection events.
        bIsSetDataSource_Conway = True
        CB_Meter.Items.Clear()


        Me.Label3.Text = MainForm.Default.rm.GetString("DownLoad_Step2_Meter")
        Me.l_UserNo.Text = MainForm.Default.rm.GetString("UserNo")

        Dim nowMeter_UI_selIndex As Integer = 0
        Dim j As Integer = 0
        DT_MeterInfo = PublicFunction.getMeterInfo_ALL


        ' meterAutoNos is filled in the same order as CB_Meter items, so an item's index also
        ' indexes its AutoNo; getParameter relies on this through CB_Meter.Tag.
        Dim meterAutoNos(DT_MeterInfo.Rows.Count - 1) As String
        For Each dr As DataRow In DT_MeterInfo.Rows
            meterAutoNos(j) = dr("AutoNo").ToString
            Me.CB_Meter.Items.Add(dr("MeterName").ToString)
            ' Preselects the meter whose AutoNo equals the profile's MeterNo, or the first meter
            ' when none matches.
            If dr("AutoNo").ToString.Equals(PublicFunction.dr_Now_UserProfile("MeterNo").ToString) Then
                nowMeter_UI_selIndex = j
            End If
            j = j + 1
        Next
        CB_Meter.Tag = meterAutoNos
        ' Setting the index raises CB_Meter_SelectedIndexChanged, which raises rtEvent_MeterID for
        ' the preselected meter.
        Me.CB_Meter.SelectedIndex = nowMeter_UI_selIndex

        '設定conWAY的connection
        Dim cb_Conway_dt = New DataTable
        cb_Conway_dt.Columns.Add("Display", GetType(String))
        cb_Conway_dt.Columns.Add("Value", GetType(Integer))
        Me.cb_Conway.DataSource = Nothing
        Me.cb_Conway.Items.Clear()
        Me.lb_comport.Text = MainForm.Default.rm.GetString("DownLoad_Step2_Comport")
        Me.lbConway.Text = MainForm.Default.rm.GetString("Conway")
        Me.cb_Conway.Visible = True
        Me.lbConway.Visible = True
        ' The ConWayShow setting restricts the choices: Cable gives only the wired row and hides
        ' the combo, Wireless gives only the wireless row, and any other value gives both. Values
        ' 1 and 2 are later compared as text with DB_ConWayShow.Wireless and Cable.
        If Convert.ToInt32(PublicFunction.dt_SoftSetting.Rows(0).Item("ConWayShow").ToString) = PublicFunction.DB_ConWayShow.Cable Then
            Me.cb_Conway.Visible = False
            Me.lbConway.Visible = False
            Dim new_dr = cb_Conway_dt.NewRow
            new_dr("Display") = MainForm.Default.rm.GetString("Conway_Wired")
            new_dr("Value") = 1
            cb_Conway_dt.Rows.Add(new_dr)
        ElseIf Convert.ToInt32(PublicFunction.dt_SoftSetting.Rows(0).Item("ConWayShow").ToString) = PublicFunction.DB_ConWayShow.Wireless Then
            Dim new_dr = cb_Conway_dt.NewRow
            new_dr("Display") = MainForm.Default.rm.GetString("Conway_Wireless")
            new_dr("Value") = 2
            cb_Conway_dt.Rows.Add(new_dr)
        Else
            Dim new_dr = cb_Conway_dt.NewRow
            new_dr("Display") = MainForm.Default.rm.GetString("Conway_Wired")
            new_dr("Value") = 1
            cb_Conway_dt.Rows.Add(new_dr)

            new_dr = cb_Conway_dt.NewRow
            new_dr("Display") = MainForm.Default.rm.GetString("Conway_Wireless")
            new_dr("Value") = 2
            cb_Conway_dt.Rows.Add(new_dr)
        End If
        Me.cb_Conway.DisplayMember = "Display"
        Me.cb_Conway.ValueMember = "Value"
        Me.cb_Conway.DataSource = cb_Conway_dt

        ' The saved port is loaded here, while events are still suppressed, so the port list
        ' already matches the profile.
        If PublicFunction.dr_Now_UserProfile("ConWay").ToString = CInt(PublicFunction.DB_ConWayShow.Wireless).ToString Then
            Me.cb_Conway.SelectedValue = 2
            '出comport
            Me.LoadBlustoothComPoer(Convert.ToInt32(PublicFunction.dr_Now_UserProfile("MeterComPort")))
        Else
            Me.cb_Conway.SelectedValue = 1
        End If

        '情況1：first time start up and LoadDataBase is yes. 會load device.
        '情況2：user change meter num. and also change UserNo.
        cb_Conway_select_Event()

        ' The drop-down widths are measured with a temporary Graphics, which is disposed right
        ' after.
        Dim g = Me.CreateGraphics
        cb_Conway.DropDownWidth = PublicFunction.getComboboxDropDownWidth(cb_Conway_dt, Me.cb_Conway, g)
        CB_Meter.DropDownWidth = PublicFunction.getComboboxDropDownWidth_1(CB_Meter, g)
        g.Dispose()

        bIsSetDataSource_Conway = False

        ' With suppression off, this calls cb_Conway_select_Event a second time, so
        ' rtEvent_CONNECT reflects the final selection.
        cb_Conway_SelectedIndexChanged(Nothing, Nothing)
    End Sub
    ''' <summary>
    ''' Rebuilds cb_comport from the Bluetooth ports, preselecting savedComPort if present, and
    ''' returns False when no port exists so callers can report -1.
    ''' </summary>
    Private Function LoadBlustoothComPoer(ByVal savedComPort As Integer) As Boolean
        Dim ComPortList As List(Of String)
        Me.cb_comport.DataSource = Nothing
        Me.cb_comport.Items.Clear()
        Dim dt = New DataTable
        dt.Columns.Add("Display", GetType(String))
        dt.Columns.Add("Value", GetType(Integer))

        ComPortList = PublicFunction.getBluetooth_COM_Port_List()

        If ComPortList.Count > 0 Then
            showNoCom(False)
            Dim def_comport As Integer = 0
            For Each str As String In ComPortList
                ' All non-digits are removed, so a name like "COM12" gives "12", which is used
                ' both for display and as the integer value.
                Dim Number = Regex.Replace(str, "[^0-9]", "")
                If Number = savedComPort.ToString Then
                    def_comport = savedComPort
                End If
                Dim new_dr = dt.NewRow
                new_dr("Display") = "COM" & Number
                new_dr("Value") = Integer.Parse(Number)
                dt.Rows.Add(new_dr)
            Next

            ' The sorted DefaultView drives the binding, so ports appear in ascending order and
            ' the auto-link row, value 0, comes first.
            dt.DefaultView.Sort = "Value ASC"
            Dim dr = dt.NewRow
            dr("Display") = MainForm.Default.rm.GetString("DownLoad_Step2_AutoLink")
            dr("Value") = "0"
            dt.Rows.InsertAt(dr, 0)

            Me.cb_comport.DataSource = dt
            Me.cb_comport.DisplayMember = "Display"
            Me.cb_comport.ValueMember = "Value"
            ' With no saved port match, the selection falls to dt.Rows(0), which is the auto-link
            ' row inserted at index 0.
            If def_comport <> 0 Then
                Me.cb_comport.SelectedValue = def_comport
            ElseIf dt.Rows.Count >= 1 Then
                Me.cb_comport.SelectedValue = dt.Rows(0).Item("Value")
            End If

            Return True
        Else
            showNoCom(True)
            Return False
        End If
    End Function
    Private Sub showNoCom(ByVal bShow As Boolean)
        Me.lb_NoComMsg.Visible = bShow
        showComPort(Not bShow)
    End Sub

    Private Sub cb_comport_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cb_comport.SelectedIndexChanged
        Try
            ' Any failure to read or parse the value, such as a Nothing selection while the list
            ' rebinds, is swallowed and no event is raised.
            RaiseEvent rtEvent_CONNECT(False, Integer.Parse(cb_comport.SelectedValue.ToString))
        Catch

        End Try
    End Sub
    Private Sub cb_Conway_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cb_Conway.SelectedIndexChanged
        'as selected index changed
        If bIsSetDataSource_Conway = True Then Exit Sub

        cb_Conway_select_Event()

    End Sub

    Private Sub cb_Conway_select_Event()
        ' Wireless reloads the port list from the profile's saved port. Anything else is treated
        ' as cable: it sends (True, 0) and hides both the port list and the no-port message.
        If cb_Conway.SelectedValue.ToString = CInt(PublicFunction.DB_ConWayShow.Wireless).ToString Then
            Dim has_comport = LoadBlustoothComPoer(Convert.ToInt32(PublicFunction.dr_Now_UserProfile("MeterComPort")))
            If cb_comport.SelectedValue IsNot Nothing Then
                RaiseEvent rtEvent_CONNECT(False, Integer.Parse(cb_comport.SelectedValue.ToString))
            End If
            ' With no ports, the list is empty and SelectedValue is Nothing, so -1 is the only
            ' event raised.
            If has_comport = False Then
                RaiseEvent rtEvent_CONNECT(False, -1)
            End If
        Else

            RaiseEvent rtEvent_CONNECT(True, 0)
            showNoCom(False)
            showComPort(False)
        End If
    End Sub
    Private Sub cb_Conway_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles cb_Conway.SelectionChangeCommitted
    End Sub
    Private Sub showComPort(ByVal bShow As Boolean)
        Me.cb_comport.Visible = bShow
        Me.lb_comport.Visible = bShow
    End Sub

    ''' <summary>
    ''' The meter is found by its display text, taking the first row with that MeterName.
    ''' </summary>
    Private Sub CB_Meter_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CB_Meter.SelectedIndexChanged
        '變動meterID
        Dim dr_Select As DataRow = Nothing
        For Each dr As DataRow In DT_MeterInfo.Rows
            If dr("MeterName").ToString.Equals(Me.CB_Meter.Text) Then
                dr_Select = dr
                Exit For
            End If
        Next

        Dim UserNo As Integer = 0

        UserNo = Convert.ToInt16(dr_Select("UserNo").ToString)


        bMultiUser = False
        ' The slot list is rebuilt as 1..UserNo, so a meter with three slots lists User 1, User 2
        ' and User 3 with values 1 to 3.
        If UserNo > 1 Then
            bMultiUser = True

            If bShowUserNo Then
                showUserNo(True)
            Else
                showUserNo(False)
            End If

            cb_UserNo.DataSource = Nothing
            Dim UserNo_dt = New DataTable
            UserNo_dt.Columns.Add("Display", GetType(String))
            UserNo_dt.Columns.Add("Value", GetType(Integer))
            For i = 1 To UserNo
                Dim new_dr = UserNo_dt.NewRow
                new_dr("Display") = String.Format("{0} {1}", MainForm.Default.rm.GetString("User"), i)
                new_dr("Value") = i
                UserNo_dt.Rows.Add(new_dr)
            Next
            Me.cb_UserNo.DataSource = UserNo_dt
            Me.cb_UserNo.DisplayMember = "Display"
            Me.cb_UserNo.ValueMember = "Value"

            ' A stored SUserNo of 0 means no slot has been chosen yet, so slot 1 is used.
            If My.Settings.SUserNo = 0 Then
                Me.cb_UserNo.SelectedValue = 1
            Else
                Me.cb_UserNo.SelectedValue = My.Settings.SUserNo
            End If

        Else
            showUserNo(False)
        End If

        ' The old meter's image is disposed once the new one is shown, which releases its file.
        Dim imgOld As Image = Me.PB_MeterPicture.Image
        Try
            ' The picture is read from image\<MeterName>.jpg relative to the working directory; if
            ' it fails, the box is cleared and tinted LightSteelBlue.
            Me.PB_MeterPicture.Image = Image.FromFile("image\" & dr_Select("MeterName").ToString & ".jpg")
        Catch ex As Exception
            Me.PB_MeterPicture.Image = Nothing
            Me.PB_MeterPicture.BackColor = System.Drawing.Color.LightSteelBlue
        End Try
        If imgOld IsNot Nothing Then imgOld.Dispose()
        RaiseEvent rtEvent_MeterID(dr_Select("MeterID").ToString, bMultiUser, dr_Select("AutoNo").ToString)

        ' Every meter change resets the connection choice to the value 1 row.
        If Me.cb_Conway.Items.Count > 0 Then
            cb_Conway.SelectedValue = 1
        End If

    End Sub

    Friend Function checkUIbySave() As Integer
        '回傳可以等於 0:沒問題 1:conWay沒選 2:conway有選但沒comport可用
        If cb_Conway.SelectedIndex = -1 Then Return 1
        ' cb_comport is hidden for cable, so the missing-port check applies only to wireless.
        If cb_comport.Visible = True AndAlso cb_comport.SelectedValue Is Nothing Then Return 2
        Return 0
    End Function
    ''' <summary>
    ''' Returns Name/Value string rows for MeterNo, MeterUserNo for multi-user meters, ConWay and
    ''' MeterComPort, or Nothing after showing Msg_ComError when wireless has no ports.
    ''' </summary>
    Friend Function getParameter() As DataTable
        '回傳tmp sql資料表
        Dim tmp_sql_dt = New DataTable
        tmp_sql_dt.Columns.Add("Name", GetType(String))
        tmp_sql_dt.Columns.Add("Value", GetType(String))
        Dim meterNo_arr() As String
        meterNo_arr = CB_Meter.Tag
        ' Reads AutoNo from the array stored in CB_Meter.Tag by UC_Meter_Load_1, using the same
        ' index as the visible item.
        tmp_sql_dt.Rows.Add("MeterNo", meterNo_arr(CB_Meter.SelectedIndex))
        If bMultiUser Then
            ' SelectedIndex + 1 equals the slot value because slots are listed 1..N in order.
            tmp_sql_dt.Rows.Add("MeterUserNo", (cb_UserNo.SelectedIndex + 1).ToString)
        End If
        tmp_sql_dt.Rows.Add("ConWay", cb_Conway.SelectedValue.ToString)
        ' Cable always stores port "0". Wireless stores the selected port, where the auto-link row
        ' also gives "0".
        If cb_Conway.SelectedValue.ToString = CInt(PublicFunction.DB_ConWayShow.Cable).ToString Then
            tmp_sql_dt.Rows.Add("MeterComPort", "0")
        Else

            '要檢查comport
            ' With no port found the list stays empty and only lb_NoComMsg shows ComPort_Non.
            If cb_comport.Items.Count = 0 Then
                MessageBox.Show(MainForm.Default.rm.GetString("Msg_ComError"), MainForm.APP_Title)
                Return Nothing
            Else

                If cb_comport.SelectedValue Is Nothing Then
                    tmp_sql_dt.Rows.Add("MeterComPort", "0")
                Else
                    tmp_sql_dt.Rows.Add("MeterComPort", cb_comport.SelectedValue.ToString)
                End If

            End If

        End If

        Return tmp_sql_dt

    End Function

    ''' <summary>
    ''' Only a change the user commits is saved to My.Settings.SUserNo, so the programmatic
    ''' selections in CB_Meter_SelectedIndexChanged do not overwrite it.
    ''' </summary>
    Private Sub cb_UserNo_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles cb_UserNo.SelectionChangeCommitted
        My.Settings.SUserNo = Convert.ToInt32(cb_UserNo.SelectedValue.ToString)
    End Sub
End Class
