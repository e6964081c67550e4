''' <summary>
''' Step 3 of the "clear meter data" tab: tells what Next does, then shows the result.
''' </summary>
Public Class UC_ClearMeterRecord
    ''' <summary>
    ''' Both buttons raise this event: True means next and False means back.
    ''' </summary>
    Friend Delegate Sub returnEvent(ByVal bIsNext As Boolean)
    ''' <summary>
    ''' Handlers of the owner get True from PB_Next_Click and False from PB_Back_Click, and decide
    ''' alone what each step does.
    ''' </summary>
    Friend Event rtEvent_Button As returnEvent
    ''' <summary>
    ''' One-shot flag: PB_Next_Click sets it and the next PB_Next_MouseUp clears it. WinForms raises
    ''' Click before MouseUp for the same release, so that MouseUp sees the flag only after the
    ''' owner's handler has returned.
    ''' </summary>
    Private bIsShowMessageBox As Boolean

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' The tooltip texts are read once here, from the resource manager MainForm.Default.rm holds
    ''' when the control loads.
    ''' </summary>
    Private Sub UC_ClearMeterRecord_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        TT_MeterSet.SetToolTip(Me.PB_Back, MainForm.Default.rm.GetString("Button_Back"))
        TT_MeterSet.SetToolTip(Me.PB_Next, MainForm.Default.rm.GetString("Button_Next"))
    End Sub

    ''' <summary>
    ''' Shows the result, navy when OK and red otherwise, and hides the step title and buttons.
    ''' reLoadUI brings them back.
    ''' </summary>
    Friend Sub setMessage(ByVal message As String, ByVal OK As Boolean)
        tb_MSG.Text = message
        ' OK only picks the colour. The text is shown exactly as the caller passed it.
        If OK = True Then
            tb_MSG.ForeColor = Drawing.Color.Navy
        Else
            tb_MSG.ForeColor = Drawing.Color.Red
        End If
        ' With Back and Next hidden, nothing can raise rtEvent_Button until reLoadUI shows the
        ' buttons again.
        Label2.Visible = False
        PB_Back.Visible = False
        PB_Next.Visible = False
    End Sub

    ''' <summary>
    ''' Puts the step back into its starting state. The title and instructions are read again from
    ''' the resource manager at each call.
    ''' </summary>
    Friend Sub reLoadUI()
        Label2.Text = MainForm.Default.rm.GetString("Step") & " 3"
        tb_MSG.Text = MainForm.Default.rm.GetString("ClearData_Setting")
        ' Navy undoes the red that setMessage may have set for a failed result.
        tb_MSG.ForeColor = Drawing.Color.Navy
        Label2.Visible = True
        PB_Back.Visible = True
        PB_Next.Visible = True
    End Sub

    Private Sub PB_Next_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PB_Next.Click
        ' The owner asks for confirmation in a message box, so MouseUp shows the plain image.
        Me.bIsShowMessageBox = True
        ' The event is raised synchronously, so the owner's handler and any box it shows finish
        ' before this method returns.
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
        ' Only the one MouseUp right after a Next click shows the plain image. A later press and
        ' release gets the hover image again.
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
        ' Back sets no flag, so its MouseUp always shows the hover image.
        Me.PB_Back.Image = My.Resources.Button_Back_Select
    End Sub

End Class
