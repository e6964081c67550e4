' Runs a step-by-step wizard that connects to a meter and downloads its stored readings. A single
' counter, iStep, selects the stage. Stage 1 shows the UC_Step12 picker. Stage 2 reads the
' picker's connection info, tests the link, then swaps in a UC_Download_Step3 page and moves the
' counter to 3. Stage 4 downloads the chosen number of readings through PCLinkLib_Connect and
' hands the resulting table to that page. Next and Back change iStep and call Step_function, and
' the mouse handlers pick button images from the same counter.
Partial Public Class UC_DownLoad
    Sub New(ByVal userID As String)

        ' 此為設計工具所需的呼叫。
        InitializeComponent()

        ' 在 InitializeComponent() 呼叫之後加入任何初始設定。
        Tab1_uc_Step12 = New UC_Step12(UC_Step12.setMode.download)
        Tab1_uc_Step12.Dock = DockStyle.Fill
        panel1.Controls.Add(Tab1_uc_Step12)
        iStep = 1
    End Sub
    ''' <summary>
    ''' Connection object shared by the connection test and the download; TestConnectMeter
    ''' disconnects it again before returning.
    ''' </summary>
    Private PCL_Connect As New PCLinkLib_Connect

    ''' <summary>
    ''' Download page, Nothing until the first successful connection test; each later successful
    ''' test disposes it and creates a new one.
    ''' </summary>
    Private download_step3 As UC_Download_Step3

    ''' <summary>
    ''' Current wizard stage. After a successful connection it rests at 3, so Next makes it 4 and
    ''' runs the download; a finished or refused download sets it back to 3.
    ''' </summary>
    Private iStep As Integer = 1

    ''' <summary>
    ''' Filled in stage 2 from the picker's connection info and read by TestConnectMeter; a port of
    ''' -1 means no usable port was found.
    ''' </summary>
    Private sMeterID As String = ""
    Private iCOM_Port As Integer 'UC1中對應下載線的Port
    ''' <summary>
    ''' Chooses which user number is sent to the meter in downloadfromMeter.
    ''' </summary>
    Private bMultiUser As Boolean 'Multi-User

    Private Tab1_uc_Step12 As UC_Step12
    ''' <summary>
    ''' Last connection info read from the picker; its port is replaced with the port reported by
    ''' the test before it is saved to the user profile.
    ''' </summary>
    Private Minfo As UC_Step12.SelectMeterConnectInfo

    ''' <summary>
    ''' Runs the handling for the current stage, 1 on first load, so the buttons and the shown page
    ''' match iStep.
    ''' </summary>
    Private Sub UC_DownLoad_Load(ByVal sender As System.Object, ByVal e As System.EventArgs)
        setToolTip()
        Step_function(iStep)

    End Sub
#Region "控制Tip內容"
    Private Sub setToolTip()
        toolTip1.SetToolTip(PB_Back, MainForm.Default.rm.GetString("Button_Back"))
        toolTip1.SetToolTip(PB_Next, MainForm.Default.rm.GetString("Button_Next"))
    End Sub
#End Region
    Private Sub PB_Next_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        iStep += 1
        Call Step_function(iStep)

    End Sub

    ''' <summary>
    ''' From the resting stage 3 the counter drops to 2 and is forced to 1, and from 5 it drops to 4
    ''' and is also forced to 1, so Back returns to the picker instead of rerunning the connection
    ''' test.
    ''' </summary>
    Private Sub PB_Back_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        iStep -= 1
        If iStep = 4 Then
            iStep = 1
        ElseIf iStep = 2 Then
            iStep -= 1
        End If
        Call Step_function(iStep)

    End Sub

#Region "按鍵按下方法"
    Private Sub PB_Next_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        ' Stages 1 and 2 use the Next images; stages 3 and 4 use the Download images, since stage
        ' 3 is where Next starts a download.
        Select Case iStep
            Case 1
                PB_Next.Image = My.Resources.Button_Next_Enter
            Case 2
                PB_Next.Image = My.Resources.Button_Next_Enter
            Case 3, 4
                PB_Next.Image = My.Resources.Button_Down_Enter
        End Select
    End Sub
    '鼠標移到Pb_Next立刻出現
    Private Sub PB_Next_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Stage 1 and 2 show the Next highlight; any later stage shows the Download highlight.
        Select Case iStep
            Case 1
                PB_Next.Image = My.Resources.Button_Next_Select
            Case 2
                PB_Next.Image = My.Resources.Button_Next_Select
            Case 3
                PB_Next.Image = My.Resources.Button_Down_Select
            Case 4
            Case Else
                PB_Next.Image = My.Resources.Button_Down_Select
        End Select
    End Sub
    '鼠（滑）標離開Pb_Next立刻退回
    Private Sub PB_Next_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs)
        Select Case iStep
            Case 1
                PB_Next.Image = My.Resources.Button_Next
            Case 2
                PB_Next.Image = My.Resources.Button_Next
            Case 3
                PB_Next.Image = My.Resources.Button_Down
            Case 4
                PB_Next.Image = My.Resources.Button_Down
            Case 5
                PB_Next.Image = My.Resources.Button_Down
        End Select
    End Sub
    '滑鼠點下Pb_Next後回到滑鼠移動到Pb_Next的狀況
    Private Sub PB_Next_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Select Case iStep
            Case 1, 2
                PB_Next.Image = My.Resources.Button_Next_Select
            Case 3, 5
                PB_Next.Image = My.Resources.Button_Down_Select
        End Select

    End Sub

    Private Sub PB_Back_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        PB_Back.Image = My.Resources.Button_Back_Enter
    End Sub

    '鼠標移到Pb_Back立刻出現
    Private Sub PB_Back_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs)
        PB_Back.Image = My.Resources.Button_Back_Select
    End Sub

    '鼠（滑）標離開Pb_Back立刻退回
    Private Sub PB_Back_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs)
        PB_Back.Image = My.Resources.Button_Back
    End Sub

    '滑鼠點下Pb_Back後回到滑鼠移動到Pb_Back的狀況
    Private Sub PB_Back_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        PB_Back.Image = My.Resources.Button_Back_Select
    End Sub
#End Region
#Region "每一步要做的事,以及按鈕的圖"
    ''' <summary>
    ''' Stores the stage first, because the Select below and the mouse handlers read iStep, and
    ''' stage 2 advances it further with iStep += 1.
    ''' </summary>
    Private Sub Step_function(ByVal [Step] As Integer)
        iStep = [Step]

        If [Step] = 1 Then
            PB_Next.Image = My.Resources.Button_Next
            PB_Next.Visible = True
            PB_Next.Enabled = True
            PB_Back.Visible = False
            toolTip1.SetToolTip(PB_Next, MainForm.Default.rm.GetString("Button_Next"))
        ElseIf [Step] = 2 Then

        ElseIf [Step] = 3 Then
            '連接血壓計
        ElseIf [Step] = 4 Then
            PB_Back.Visible = True

        End If


        Select Case [Step]
            Case 1
                ' Swaps the download page out and the picker back in, then reloads the picker so
                ' the user can choose again.
                panel1.Controls.Remove(download_step3)
                panel1.Controls.Add(Tab1_uc_Step12)
                Tab1_uc_Step12.reload()
            Case 2 'Step1
                ' Stage 2 has no work in the first block; it only reads the picker's choice here
                ' and proceeds only if the meter answers.
                Minfo = Tab1_uc_Step12.getConnectInfo()
                sMeterID = Minfo.sMeterID
                iCOM_Port = Minfo.iCOM_Port
                ' Retreats to stage 1 without contacting the meter when no port is available.
                If iCOM_Port = -1 Then 'COM error Or 機型設定錯誤
                    MessageBox.Show(MainForm.Default.rm.GetString("Msg_ComError"), MainForm.APP_Title)
                    Step_function(1)
                    Exit Sub
                End If

                bMultiUser = Minfo.bMultiUser
                Dim iTempPort As Integer = 0
                ' On success, the port the test reports overrides the picker's port and is written
                ' into the current user's profile before the page changes.
                If TestConnectMeter(Minfo.bisCable, iTempPort) = True Then
                    Minfo.iCOM_Port = iTempPort
                    update_Now_UserProfile_MeterConnectInfo(Minfo)
                    MessageBox.Show(MainForm.Default.rm.GetString("Msg_ComOK"), MainForm.APP_Title)

                    ' Disposes the previous page so that repeated tests do not keep old controls
                    ' alive. It then builds a fresh page whose count choices depend on this meter
                    ' ID.
                    If download_step3 IsNot Nothing Then download_step3.Dispose()
                    download_step3 = New UC_Download_Step3

                    panel1.Controls.Remove(Tab1_uc_Step12)
                    panel1.Controls.Add(download_step3)
                    download_step3.Dock = DockStyle.Fill
                    download_step3.UpdateCombox(sMeterID)
                    PB_Next.Image = My.Resources.Button_Down
                    PB_Back.Visible = True
                    PB_Next.Enabled = True
                    PB_Next.Text = MainForm.Default.rm.GetString("Download")
                    toolTip1.SetToolTip(PB_Next, MainForm.Default.rm.GetString("Download"))
                    ' Leaves the counter at 3, so the next Next click makes it 4, which is the
                    ' download stage.
                    iStep += 1
                Else
                    MessageBox.Show(MainForm.Default.rm.GetString("Msg_ComError"), MainForm.APP_Title)
                    Step_function(1)
                    Exit Sub
                End If
            Case 4 'Step3
                '从血压计下载
                Dim iDowbCount As Integer = download_step3.DownloadCount
                download_step3.noShow_DGView()
                ' A count of 0 means nothing usable was chosen. The meter is not contacted, and
                ' the stage goes back to 3 so that Next retries.
                If iDowbCount = 0 Then
                    MessageBox.Show(MainForm.Default.rm.GetString("Msg_NotEmpty"), MainForm.APP_Title)
                    iStep -= 1
                    Exit Sub
                End If

                ' Success goes to stage 5, which only resets the counter to 3, so Next downloads
                ' again on the same page. Failure refills the count list, which also hides the
                ' grid, and returns to 3.
                If downloadfromMeter(iDowbCount) Then
                    Call Step_function(5)
                Else
                    download_step3.UpdateCombox(sMeterID)
                    iStep -= 1
                End If

            ' Stage 5 is a transient stage that leaves the wizard ready for another download.
            Case 5
                iStep = 3
        End Select
    End Sub
#End Region
    ''' <summary>
    ''' Multi-user meters are asked for the user number saved in settings; others always use user 1.
    ''' The table is shown only when the download reports success.
    ''' </summary>
    Private Function downloadfromMeter(ByVal DataNum As Integer) As Boolean
        Dim bResult As Boolean = False
        Dim DT As DataTable = Nothing
        If bMultiUser Then
            bResult = PCL_Connect.DownLoad_And_ReadTarget(Global.Teldalor.My.Settings.SUserNo, DataNum, DT)
        Else
            bResult = PCL_Connect.DownLoad_And_ReadTarget(1, DataNum, DT)
        End If

        If bResult Then
            download_step3.ShowData(DT)

        End If

        Return bResult
    End Function

    ''' <summary>
    ''' Opens a connection on iCOM_Port for sMeterID, reads back the port the library reports in
    ''' sPort, and closes the connection again. A wait cursor is shown while this runs.
    ''' </summary>
    Private Function TestConnectMeter(ByVal bIsCable As Boolean, ByRef Successful_Port As Integer) As Boolean
        Cursor = Cursors.WaitCursor
        Dim Result As Boolean
        Dim sPort As String = "0"
        Result = PCL_Connect.Connect2Meter(iCOM_Port.ToString, sMeterID, bIsCable, sPort)

        ' sPort starts as "0", so an untouched value gives port 0. Non-numeric text makes
        ' Convert.ToInt32 throw.
        Successful_Port = Convert.ToInt32(sPort)
        PCL_Connect.DisConnect2Meter()
        Cursor = Cursors.Default
        Return Result

    End Function
    
End Class
