''' <summary>
''' Lets the user pick the time to set on a meter, either the clock at the moment of reading or a
''' date and a time taken from two separate pickers. The host page listens to rtEvent_Button, which
''' carries True for Next and False for Back, and then calls getTime to fetch the chosen value.
''' setMSG turns the page into a result view by showing a coloured message and hiding the inputs and
''' both buttons, and reLoadUI brings them back as step 3. bIsShowMessageBox links the Next click
''' handler to the MouseUp handler that follows it.
''' </summary>
Public Class UC_SetMeterTime
    Friend Delegate Sub returnEvent(ByVal bIsNext As Boolean)
    Friend Event rtEvent_Button As returnEvent
    ''' <summary>
    ''' Set by the Next click and cleared by the next Next MouseUp. Click is raised before MouseUp
    ''' in Windows Forms, so that MouseUp sees True and resets the button image.
    ''' </summary>
    Private bIsShowMessageBox As Boolean

    Private Sub UC_SetMeterTime_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        tb_MSG.Text = MainForm.rm.GetString("UpdateMeterTime_Setting")
        RB_SysTime.Text = MainForm.rm.GetString("Time")
        RB_SetTime.Text = MainForm.rm.GetString("UpdateMeterTime_MySetting")
        Label3.Text = MainForm.rm.GetString("Date")
        Label4.Text = MainForm.rm.GetString("Time")
        setToolTip()

        ' Both pickers use the application's own format strings rather than the culture defaults,
        ' so the date picker shows only the date and the time picker shows only the time.
        DTP_Date.Format = DateTimePickerFormat.Custom
        DTP_Date.CustomFormat = MainForm.sDateFormat
        DTP_Time.Format = DateTimePickerFormat.Custom
        DTP_Time.CustomFormat = MainForm.sTimeFormat
    End Sub

    '設定ToolTip訊息
    Private Sub setToolTip()
        TT_MeterSet.SetToolTip(Me.PB_Back, MainForm.rm.GetString("Button_Back"))
        TT_MeterSet.SetToolTip(Me.PB_Next, MainForm.rm.GetString("Button_Next"))
    End Sub

    Friend Function getTime() As DateTime
        ' With the system option, the clock is read when getTime is called, not when the radio
        ' button was checked, so a delay before Next is reflected in the result.
        If RB_SysTime.Checked = True Then
            getTime = DateTime.Now
        Else
            ' This rebuilds the value from the date part of DTP_Date and the time part of
            ' DTP_Time, to the second, whatever calendar the current culture uses.
            getTime = New DateTime(DTP_Date.Value.Year, DTP_Date.Value.Month, DTP_Date.Value.Day, _
                                   DTP_Time.Value.Hour, DTP_Time.Value.Minute, DTP_Time.Value.Second)
        End If
    End Function

    ''' <summary>
    ''' One handler serves both radio buttons, so a single switch runs it twice; both runs set the
    ''' same state, and the pickers are editable only while the custom option is checked.
    ''' </summary>
    Private Sub RB_SetTime_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RB_SetTime.CheckedChanged, RB_SysTime.CheckedChanged
        DTP_Date.Enabled = Me.RB_SetTime.Checked
        DTP_Time.Enabled = Me.RB_SetTime.Checked
    End Sub

    ''' <summary>
    ''' OK picks Navy for success and Red for failure. Hiding the group, the step label and both
    ''' buttons leaves the user no way to navigate until reLoadUI is called.
    ''' </summary>
    Friend Sub setMSG(ByVal message As String, ByVal OK As Boolean)
        tb_MSG.Text = message
        If OK = True Then
            tb_MSG.ForeColor = Drawing.Color.Navy
        Else
            tb_MSG.ForeColor = Drawing.Color.Red
        End If
        GroupBox3.Visible = False
        Label2.Visible = False
        PB_Back.Visible = False
        PB_Next.Visible = False
    End Sub

    Private Sub PB_Next_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PB_Next.Click
        ' Focus moves to the page itself before the host reacts to the event.
        Me.Focus()
        Me.bIsShowMessageBox = True
        RaiseEvent rtEvent_Button(True)
    End Sub

    Private Sub PB_Next_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PB_Next.MouseDown
        Me.PB_Next.Image = My.Resources.Button_Next_Enter
    End Sub

    Private Sub PB_Next_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles PB_Next.MouseEnter
        Me.PB_Next.Image = My.Resources.Button_Next_Select
    End Sub

    Private Sub PB_Next_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles PB_Next.MouseLeave
        Me.PB_Next.Image = My.Resources.Button_Next
    End Sub

    Private Sub PB_Next_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PB_Next.MouseUp
        ' For example, press, click and release run MouseDown (Enter image), Click (flag True),
        ' then MouseUp (flag cleared, plain image). A release with no click, such as after
        ' dragging off the button, shows the Select image instead.
        If Me.bIsShowMessageBox Then
            Me.bIsShowMessageBox = False
            Me.PB_Next.Image = My.Resources.Button_Next
        Else
            Me.PB_Next.Image = My.Resources.Button_Next_Select
        End If
    End Sub

    Private Sub PB_Back_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PB_Back.Click
        RaiseEvent rtEvent_Button(False)
    End Sub

    Private Sub PB_Back_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PB_Back.MouseDown
        Me.PB_Back.Image = My.Resources.Button_Back_Enter
    End Sub

    Private Sub PB_Back_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles PB_Back.MouseEnter
        Me.PB_Back.Image = My.Resources.Button_Back_Select
    End Sub

    Private Sub PB_Back_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles PB_Back.MouseLeave
        Me.PB_Back.Image = My.Resources.Button_Back
    End Sub

    Private Sub PB_Back_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PB_Back.MouseUp
        ' Back has no flag, so its MouseUp always shows the hover image.
        Me.PB_Back.Image = My.Resources.Button_Back_Select
    End Sub


    ''' <summary>
    ''' Undoes setMSG: it restores the prompt text, the Navy colour and every control that setMSG
    ''' hid, and labels the page as step 3.
    ''' </summary>
    Friend Sub reLoadUI()
        Label2.Text = MainForm.rm.GetString("Step") & " 3"
        tb_MSG.Text = MainForm.rm.GetString("UpdateMeterTime_Setting")
        tb_MSG.ForeColor = Drawing.Color.Navy
        GroupBox3.Visible = True
        Label2.Visible = True
        PB_Back.Visible = True
        PB_Next.Visible = True
    End Sub

    Friend Sub reload()
        ' Both pickers receive the full current DateTime, but getTime takes only the date from
        ' DTP_Date and only the time of day from DTP_Time.
        Me.DTP_Date.Value = DateTime.Now
        Me.DTP_Time.Value = DateTime.Now
    End Sub

End Class
