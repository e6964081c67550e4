' Runs a three-tab, step-by-step wizard for a meter: clearing its records, setting its clock, and
' writing target ranges, with the target tab removed from the tab control at construction. Each
' tab opens on a UC_Step12 selection panel. Forward and back button events from every child panel
' go to ButtonEvent, which moves iStep and calls Step_function. Step 2 reads the chosen
' connection, tests it, saves the working port to the user profile and swaps in the tab's action
' panel. Step 3 runs the action through the one shared PCLinkLib_Connect, and changing tabs
' restarts at step 1.
Imports System.Drawing
Imports System.Drawing.Drawing2D

Public Class UC_MeterSet

    ''' <summary>
    ''' One connection object serves all tabs: TestConnectMeter connects and then disconnects it,
    ''' and SetTarget, MeterClear and setMeterTime call it afterwards.
    ''' </summary>
    Private PCL_Connect As New PCLinkLib_Connect

    ''' <summary>
    ''' The port and sMeterID are copied from the selection panel in step 2 and read by
    ''' TestConnectMeter and setMeterTime, so step 2 must run before those helpers.
    ''' </summary>
    Dim iCOM_Port As Integer

    ''' <summary>
    ''' Captured in step 2 and read only by MeterClear in step 3.
    ''' </summary>
    Dim bMultiUser As Boolean

    Private Tab1_uc_Step12, Tab2_uc_Step12, Tab3_uc_Step12 As UC_Step12

    Private Tab2_setMeterTime As UC_SetMeterTime

    Private Tab1_clearMeter As UC_ClearMeterRecord

    Private Tab3_setTarget As UC_TargetSetting

    ''' <summary>
    ''' The current wizard step of the selected tab, normally 1 to 3; ButtonEvent moves it by one
    ''' and Step_function overwrites it with the step it runs.
    ''' </summary>
    Private iStep As Integer = 1

    Private sMeterID As String = ""

    Public Sub New(ByVal userID As String)
        InitializeComponent()

        ' Each selection panel is built in the mode of its tab and shown at once, while its action
        ' panel waits until step 2.
        Tab1_uc_Step12 = New UC_Step12(UC_Step12.setMode.clearMeterRecord)
        Tab1_uc_Step12.Dock = DockStyle.Fill
        AddHandler Tab1_uc_Step12.rtEvent_Button, AddressOf ButtonEvent
        TabPage1.Controls.Add(Tab1_uc_Step12)

        Tab2_uc_Step12 = New UC_Step12(UC_Step12.setMode.setMeterTime)
        Tab2_uc_Step12.Dock = DockStyle.Fill
        AddHandler Tab2_uc_Step12.rtEvent_Button, AddressOf ButtonEvent
        TabPage2.Controls.Add(Tab2_uc_Step12)

        ' The action panels are created here but not placed on a page; step 2 adds them only after
        ' a successful connection test.
        Tab2_setMeterTime = New UC_SetMeterTime
        AddHandler Tab2_setMeterTime.rtEvent_Button, AddressOf ButtonEvent

        Tab1_clearMeter = New UC_ClearMeterRecord
        AddHandler Tab1_clearMeter.rtEvent_Button, AddressOf ButtonEvent

        Tab3_uc_Step12 = New UC_Step12(UC_Step12.setMode.setTarget)
        Tab3_uc_Step12.Dock = DockStyle.Fill
        AddHandler Tab3_uc_Step12.rtEvent_Button, AddressOf ButtonEvent
        TabPage3.Controls.Add(Tab3_uc_Step12)

        Tab3_setTarget = New UC_TargetSetting
        AddHandler Tab3_setTarget.rtEvent_Button, AddressOf ButtonEvent

        ' The target tab is not shown, but its panels are still built, and the final Else in
        ' Step_function handles any selected index other than 0 and 1.
        tabControl1.Controls.Remove(TabPage3)

        iStep = 1

    End Sub

    Private Sub UC_MeterSet_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        TabPage1.Text = MainForm.rm.GetString("MeterSet_ClearData")
        TabPage2.Text = MainForm.rm.GetString("MeterSet_SetTime")
        TabPage3.Text = MainForm.rm.GetString("TargetRangeTitle")
    End Sub

    ''' <summary>
    ''' Moves one step forward or back, for example from step 2 with bAdd True to step 3; there is
    ''' no bounds check here, and a step outside 1 to 3 matches no Case and does nothing.
    ''' </summary>
    Private Sub ButtonEvent(ByVal bAdd As Boolean)
        If bAdd Then
            iStep += 1
        Else
            iStep -= 1
        End If
        Step_function(iStep)
    End Sub


    Private Sub TabPage1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles TabPage1.Paint, TabPage2.Paint, TabPage3.Paint

        ' LinearGradientBrush throws for a rectangle with zero width or height, so empty repaint
        ' regions are skipped.
        If e.ClipRectangle.Height = 0 Then Exit Sub
        If e.ClipRectangle.Width = 0 Then Exit Sub
        ' The gradient is built from the clip rectangle, so it spans only the region being
        ' repainted rather than the whole page.
        Dim brush As New LinearGradientBrush(e.ClipRectangle, Color.White, Color.SteelBlue, LinearGradientMode.Vertical)
        e.Graphics.FillRectangle(brush, e.ClipRectangle)
        brush.Dispose()

    End Sub

    Private Sub tabControl1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tabControl1.SelectedIndexChanged

        ' Switching tabs always returns to the selection panel of the newly selected tab.
        iStep = 1
        Step_function(iStep)

    End Sub

    Private Sub Step_function(ByVal [Step] As Integer)
        ' Recursive calls with 1 on failure reset iStep here as well, so the next forward button
        ' lands on step 2 again.
        iStep = [Step]
        If tabControl1.SelectedIndex = 0 Then
            Select Case [Step]
                Case 1  '步驟一 清除資料

                    ' Clearing removes whichever panel was showing, including the action panel,
                    ' before the selection panel is put back.
                    TabPage1.Controls.Clear()
                    TabPage1.Controls.Add(Tab1_uc_Step12)
                    Tab1_uc_Step12.reload()

                Case 2  '步驟二 按確定是清除資料

                    Dim meterConInfo As UC_Step12.SelectMeterConnectInfo

                    meterConInfo = Tab1_uc_Step12.getConnectInfo
                    sMeterID = meterConInfo.sMeterID

                    iCOM_Port = meterConInfo.iCOM_Port

                    ' A port of -1 from the selection panel counts as a connection error, and the
                    ' wizard returns to step 1 without trying to connect.
                    If iCOM_Port = -1 Then
                        MessageBox.Show(MainForm.rm.GetString("Msg_ComError"), MainForm.APP_Title)
                        Step_function(1)
                        Exit Sub
                    End If

                    bMultiUser = meterConInfo.bMultiUser

                    ' Assigning Nothing to an Integer gives 0; TestConnectMeter overwrites it with
                    ' the port it reports.
                    Dim iSelect_COM As Integer = Nothing
                    If TestConnectMeter(meterConInfo.bisCable, iSelect_COM) Then
                        ' The tested port replaces the selected one and is stored in the current
                        ' user's profile before the panel switch.
                        meterConInfo.iCOM_Port = iSelect_COM
                        PublicFunction.update_Now_UserProfile_MeterConnectInfo(meterConInfo)
                        MessageBox.Show(MainForm.rm.GetString("Msg_ComOK"), MainForm.APP_Title)

                        TabPage1.Controls.Remove(Tab1_uc_Step12)
                        Tab1_clearMeter.reLoadUI()

                        TabPage1.Controls.Add(Tab1_clearMeter)
                        Tab1_clearMeter.Dock = DockStyle.Fill

                    Else
                        MessageBox.Show(MainForm.rm.GetString("Msg_ComError"), MainForm.APP_Title)
                        Step_function(1)
                    End If

                Case 3  '步驟三 確認是否清除資料

                    ' The meter records are cleared only after an explicit Yes.
                    Dim iRet As DialogResult = MessageBox.Show(MainForm.rm.GetString("ClearData_Comfirm"), MainForm.APP_Title, MessageBoxButtons.YesNo)

                    If iRet = Windows.Forms.DialogResult.Yes Then

                        ' Uses the multi-user flag captured in step 2.
                        Dim isSUCC As Boolean = MeterClear()

                        If isSUCC = True Then
                            Tab1_clearMeter.setMessage(MainForm.rm.GetString("ClearData_Finish_Title"), True)
                        Else
                            Tab1_clearMeter.setMessage(MainForm.rm.GetString("Msg_ClearMeterData"), False)
                        End If
                    Else
                        ' Answering No keeps the action panel showing and sets iStep back to 2, so
                        ' the next forward press asks for confirmation again.
                        iStep = 2

                    End If

            End Select
        ElseIf tabControl1.SelectedIndex = 1 Then
            Select Case [Step]
                Case 1   '步驟一 選取血糖機型與介面種類
                    TabPage2.Controls.Clear()
                    TabPage2.Controls.Add(Tab2_uc_Step12)
                    Tab2_uc_Step12.reload()
                    ' The time panel is reloaded here as well, though it is not shown until step 2
                    ' succeeds.
                    Tab2_setMeterTime.reload()
                Case 2  '步驟二 按確定是設定時間

                    Dim meterConInfo As UC_Step12.SelectMeterConnectInfo = Tab2_uc_Step12.getConnectInfo
                    sMeterID = meterConInfo.sMeterID

                    iCOM_Port = meterConInfo.iCOM_Port

                    If iCOM_Port = -1 Then
                        MessageBox.Show(MainForm.rm.GetString("Msg_ComError"), MainForm.APP_Title)
                        Step_function(1)
                        Exit Sub
                    End If

                    bMultiUser = meterConInfo.bMultiUser

                    Dim iSelect_COM As Integer = Nothing
                    If TestConnectMeter(meterConInfo.bisCable, iSelect_COM) Then
                        meterConInfo.iCOM_Port = iSelect_COM
                        PublicFunction.update_Now_UserProfile_MeterConnectInfo(meterConInfo)
                        MessageBox.Show(MainForm.rm.GetString("Msg_ComOK"), MainForm.APP_Title)

                        TabPage2.Controls.Remove(Tab2_uc_Step12)
                        Tab2_setMeterTime.reLoadUI()

                        TabPage2.Controls.Add(Tab2_setMeterTime)
                        Tab2_setMeterTime.Dock = DockStyle.Fill

                    Else
                        MessageBox.Show(MainForm.rm.GetString("Msg_ComError"), MainForm.APP_Title)
                        Step_function(1)
                    End If
                Case 3  '步驟三 是否要輸入時間

                    ' Sends the time chosen on the panel with the meter ID captured in step 2.
                    Dim isSUCC As Boolean = setMeterTime(Tab2_setMeterTime.getTime, sMeterID)

                    If isSUCC = True Then
                        Tab2_setMeterTime.setMSG(MainForm.rm.GetString("UpdateMeterTime_Finish"), True)
                    Else
                        Tab2_setMeterTime.setMSG(MainForm.rm.GetString("Msg_SetMeterDate"), False)
                    End If

            End Select
        Else
            Select Case [Step]

                Case 1  '步驟一 選取血糖機型與介面種類

                    TabPage3.Controls.Clear()
                    TabPage3.Controls.Add(Tab3_uc_Step12)
                    Tab3_uc_Step12.reload()
                Case 2  '步驟二 按確定是設定目標血糖範圍

                    Dim meterConInfo As UC_Step12.SelectMeterConnectInfo = Tab3_uc_Step12.getConnectInfo
                    sMeterID = meterConInfo.sMeterID


                    iCOM_Port = meterConInfo.iCOM_Port

                    If iCOM_Port = -1 Then
                        MessageBox.Show(MainForm.rm.GetString("Msg_ComError"), MainForm.APP_Title)
                        Step_function(1)
                        Exit Sub
                    End If

                    bMultiUser = meterConInfo.bMultiUser


                    Dim iSelect_COM As Integer = Nothing
                    If TestConnectMeter(meterConInfo.bisCable, iSelect_COM) Then
                        meterConInfo.iCOM_Port = iSelect_COM
                        PublicFunction.update_Now_UserProfile_MeterConnectInfo(meterConInfo)
                        MessageBox.Show(MainForm.rm.GetString("Msg_ComOK"), MainForm.APP_Title)

                        TabPage3.Controls.Remove(Tab3_uc_Step12)
                        Tab3_setTarget.reLoadUI()

                        TabPage3.Controls.Add(Tab3_setTarget)
                        Tab3_setTarget.Dock = DockStyle.Fill

                    Else
                        MessageBox.Show(MainForm.rm.GetString("Msg_ComError"), MainForm.APP_Title)
                        Step_function(1)
                    End If
                Case 3  '步驟三 寫入目標值

                    '儲存使用者血糖、執行續計目標值設定
                    Dim profileDT As New DataTable
                    Dim meterDT As New DataTable
                    ' Both tables are filled by the target panel: profileDT for the database and
                    ' meterDT for the meter.
                    Tab3_setTarget.getBGTarget(profileDT, meterDT)    '取得目標值表單DataTable

                    ' The meter is written first; the database is updated only when the meter
                    ' reports pass.
                    Dim iRet As Integer = SetTarget(meterDT)    '將目標值寫入血糖機

                    ' The result is compared with three ReadWriteTargetRange values; any other
                    ' value shows no message.
                    If iRet = PublicFunction.ReadWriteTargetRange.pass Then
                        If PublicFunction.SaveUserProfile(profileDT) Then    '將目標值寫入資料庫
                            Tab3_setTarget.setMSG(MainForm.rm.GetString("TarRngToM_SaveOK"), True)
                        Else
                            Tab3_setTarget.setMSG(MainForm.rm.GetString("TarRngToM_SaveFail"), False)
                        End If
                    ElseIf iRet = PublicFunction.ReadWriteTargetRange.fail Then
                        Tab3_setTarget.setMSG(MainForm.rm.GetString("TarRngToM_SaveFail"), False)
                    ElseIf iRet = PublicFunction.ReadWriteTargetRange.NoSupport Then
                        Tab3_setTarget.setMSG(MainForm.rm.GetString("WriteTargRngNoSupport"), False)
                    End If
                    ' The grid is reinitialised whatever the result was.
                    Tab3_setTarget.DataGridViewInit(True)
            End Select
        End If

    End Sub


    Private Function SetTarget(ByVal DT As DataTable) As Integer

        ' The wait cursor covers the blocking meter call and is restored when it returns.
        Cursor = Cursors.WaitCursor

        Dim rtnValue As Integer = PCL_Connect.setTaregt(DT)

        Cursor = Cursors.Default

        Return rtnValue

    End Function

    Private Function TestConnectMeter(ByVal bIsCable As Boolean, ByRef Successful_Port As Integer) As Boolean
        Cursor = Cursors.WaitCursor
        ' sPort starts as "0"; after the call its value is converted to Integer and handed back
        ' through Successful_Port.
        Dim sPort As String = "0"

        ' Relies on iCOM_Port and sMeterID having been set by step 2 before this call.
        Dim rtnvalue As Boolean = PCL_Connect.Connect2Meter(iCOM_Port.ToString(), sMeterID, bIsCable, sPort)

        Successful_Port = Convert.ToInt32(sPort)
        ' The connection is closed after every test, whether it succeeded or not.
        PCL_Connect.DisConnect2Meter()
        Cursor = Cursors.Default
        Return rtnvalue
    End Function

    Private Function MeterClear() As Boolean
        Cursor = Cursors.WaitCursor
        ' The bMultiUser flag from step 2 is passed to ClearRecord.
        Dim rtnvalue As Boolean = PCL_Connect.ClearRecord(bMultiUser)
        Cursor = Cursors.Default
        Return rtnvalue
    End Function

    Private Function setMeterTime(ByVal dateTime As Date, ByVal sMeterID As String) As Boolean
        Cursor = Cursors.WaitCursor
        ' The meter ID passed in is the one captured in step 2, not the field it shadows.
        Dim rtnvalue As Boolean = PCL_Connect.setTime(dateTime, sMeterID)
        Cursor = Cursors.Default
        Return rtnvalue
    End Function

End Class
