' Drives steps 1 and 2 of a wizard. It hosts a UC_Meter child, records the meter and connection
' the user picks through the child's two events, and decides from the mode whether Next may be
' shown. The mode is fixed in the constructor and sets colours, layout and the rules for showing
' Next. After rtEvent_Button(True) the host reads the choices through getConnectInfo, which
' returns whatever the event handlers last stored.
Imports TeldaLor.PcLink

Public Class UC_Step12
    Friend Delegate Sub returnEvent(ByVal bIsNext As Boolean)
    Friend Event rtEvent_Button As returnEvent
    ''' <summary>
    ''' Snapshot handed to the host. Every field except iMeterUserNo copies a private field set by
    ''' the UC_Meter event handlers.
    ''' </summary>
    Public Structure SelectMeterConnectInfo
        Dim sMeter_AutoNo As String
        Dim sMeterID As String
        Dim bisCable As Boolean
        Dim iCOM_Port As Integer
        Dim bMultiUser As Boolean
        Dim iMeterUserNo As Integer
    End Structure
    ''' <summary>
    ''' Set in the Next click, then consumed by the MouseUp that Windows Forms raises after it, so
    ''' the image returns to plain after a click.
    ''' </summary>
    Private bIsShowMessageBox As Boolean
    Private Meter_AutoNo As String
    Private MeterID As String
    Private MultiUser As Boolean
    Private iCOM_Port As Integer
    Private uc_Meter As UC_Meter
    ''' <summary>
    ''' Assigned only in the constructor. SelectMeter branches on it, and download and softsetting
    ''' fall through every branch.
    ''' </summary>
    Private currentMode As setMode
    Private bisCable As Boolean

    Sub New(ByVal MODE As setMode)
        ' 此為設計工具所需的呼叫。
        InitializeComponent()
        currentMode = MODE
        ' setMeterTime, clearMeterRecord and setTarget give the child Navy; download and
        ' softsetting give it White, which matches the light colours set for download below.
        If MODE = setMode.setMeterTime OrElse MODE = setMode.clearMeterRecord OrElse MODE = setMode.setTarget Then
            uc_Meter = New UC_Meter(False, Drawing.Color.Navy, MODE)
        Else
            uc_Meter = New UC_Meter(False, Drawing.Color.White, MODE)
        End If

        ' Both handlers are attached before the child is added to the panel, so no selection or
        ' connection event can be missed.
        AddHandler uc_Meter.rtEvent_MeterID, AddressOf SelectMeter
        AddHandler uc_Meter.rtEvent_CONNECT, AddressOf SelectMeterConnect
        ' The child sits 15 px left of Lab_Step2 and 2 px below it. For example, a label at
        ' (30,40) with height 20 puts the child at (15,62).
        uc_Meter.Location = New Point(Lab_Step2.Location.X - 15, Lab_Step2.Location.Y + Lab_Step2.Size.Height + 2)
        uc_Meter.Size = New Size(360, 200)
        panel1.Controls.Add(uc_Meter)

        ' label_err sits 5 px under the child and is 340 px wide. Its height is whatever the panel
        ' has left under it, minus 10 px, worked out from label_err's height before this resize.
        label_err.Location = New Point(uc_Meter.Location.X, uc_Meter.Location.Y + uc_Meter.Size.Height + 5)
        label_err.Size = New Size(uc_Meter.Size.Width - 20, panel1.Size.Height - (label_err.Location.Y + label_err.Size.Height) - 10)

        Me.Label_Step1.Text = MainForm.rm.GetString("Step") & " 1"
        Me.Label_Step2.Text = MainForm.rm.GetString("Step") & " 2"
        ' In download mode Next starts hidden and disabled, and SelectMeter never shows it in that
        ' mode, so this page never raises rtEvent_Button there.
        If currentMode = setMode.download Then
            PictureBox1.BackColor = Color.FromArgb(255, 255, 192)
            Label_Step2.ForeColor = Color.FromArgb(255, 255, 192)
            Label_Step1.ForeColor = Color.FromArgb(255, 255, 192)
            Lab_Step2.ForeColor = Color.White
            Lab_Step1.ForeColor = Color.White
            Me.PB_Next.Visible = False
            Me.PB_Next.Enabled = False
        Else
            Me.PB_Next.Enabled = True
            Me.PB_Next.Visible = True
        End If
    End Sub

    Private Sub UC_Step12_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Lab_Step1.Text = MainForm.rm.GetString("DownLoad_Step1_Text")
        Lab_Step2.Text = MainForm.rm.GetString("DownLoad_Step2_Text")
        setToolTip()
    End Sub

    '設定ToolTip訊息
    Private Sub setToolTip()
        toolTip1.SetToolTip(Me.PB_Next, MainForm.rm.GetString("Button_Next"))
    End Sub

    Private Sub SelectMeterConnect(ByVal isCable As Boolean, ByVal iComPort As Integer)
        bisCable = isCable
        iCOM_Port = iComPort
    End Sub

    ''' <summary>
    ''' Called by the child's MeterID event. The checks in PublicFunction decide whether Next is
    ''' offered for the chosen meter, and both refusal cases show the same UpdateMeterTime message.
    ''' </summary>
    Private Sub SelectMeter(ByVal Meter_ID As String, ByVal Multi_User As Boolean, ByVal Meter_Auto_No As String)
        Meter_AutoNo = Meter_Auto_No
        MeterID = Meter_ID
        MultiUser = Multi_User

        If currentMode = setMode.setMeterTime Then
            If PublicFunction.IfOfferUpdateTime(MeterID) Then
                label_err.Text = ""
                label_err.Visible = False
                PB_Next.Visible = True
            Else
                label_err.Text = MainForm.rm.GetString("UpdateMeterTime")
                label_err.Visible = True
                PB_Next.Visible = False
            End If
        ElseIf currentMode = setMode.clearMeterRecord Then
            If PublicFunction.IfOfferClearData(MeterID) Then
                label_err.Text = ""
                label_err.Visible = False
                PB_Next.Visible = True
            Else
                label_err.Text = MainForm.rm.GetString("UpdateMeterTime")
                label_err.Visible = True
                PB_Next.Visible = False
            End If
        ElseIf currentMode = setMode.setTarget Then
            label_err.Text = ""
            label_err.Visible = False
            PB_Next.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Before the child raises any event, the strings are Nothing and the port is 0.
    ''' </summary>
    Friend Function getConnectInfo() As SelectMeterConnectInfo
        getConnectInfo.sMeter_AutoNo = Meter_AutoNo
        getConnectInfo.sMeterID = MeterID
        getConnectInfo.bisCable = bisCable
        getConnectInfo.iCOM_Port = iCOM_Port
        getConnectInfo.bMultiUser = MultiUser
        ' The user number comes from application settings, not from the selection. A setting that
        ' is not an integer string makes Convert.ToInt32 throw.
        getConnectInfo.iMeterUserNo = Convert.ToInt32(My.Settings.Default.SUserNo.ToString)
    End Function

    Private Sub PB_Next_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PB_Next.Click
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
        If Me.bIsShowMessageBox Then
            Me.bIsShowMessageBox = False
            Me.PB_Next.Image = My.Resources.Button_Next
        Else
            Me.PB_Next.Image = My.Resources.Button_Next_Select
        End If
    End Sub

    ''' <summary>
    ''' Only the child is reloaded; the meter and connection values stored here keep their last
    ''' values until new events arrive.
    ''' </summary>
    Friend Sub reload()
        uc_Meter.UC_Meter_Load_1()
    End Sub

    ''' <summary>
    ''' Chosen by the host when it builds the page. The numeric values are explicit, so reordering
    ''' the members does not change them.
    ''' </summary>
    Public Enum setMode
        setMeterTime = 0
        clearMeterRecord = 1
        download = 2
        softsetting = 3
        setTarget = 4
    End Enum

End Class
