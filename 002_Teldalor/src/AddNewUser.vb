''' <summary>
''' Creates a user profile with the software's default settings and makes it the current user.
''' InitialApp is the first start (or the last user was deleted): the program cannot go on without
''' a user, so the dialog has no cancel and does not close before a user is made.
''' </summary>
Public Class AddNewUser
    Public Enum FType
        InitialApp
        AddNewUser
    End Enum

    Private mType As FType
    Private bCreated As Boolean = False

    Public Sub New(ByVal type As FType)
        InitializeComponent()
        mType = type
    End Sub

    Private Sub AddNewUser_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = MainForm.APP_Title
        lb_Title.Text = MainForm.Default.rm.GetString("AddNewUser")
        Label1.Text = MainForm.Default.rm.GetString("UserProfile_UserID")
        Label2.Text = MainForm.Default.rm.GetString("UserName")
        lb_MSG.Text = String.Empty
        PB_Cancel.Visible = (mType = FType.AddNewUser)
        TT_AddNewUser.SetToolTip(PB_OK, MainForm.Default.rm.GetString("Button_OK"))
        TT_AddNewUser.SetToolTip(PB_Cancel, MainForm.Default.rm.GetString("Button_Cancel"))
    End Sub

    Private Sub AddNewUser_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If mType = FType.InitialApp AndAlso Not bCreated AndAlso e.CloseReason = CloseReason.UserClosing Then
            e.Cancel = True
        End If
    End Sub

    ''' <summary>
    ''' Name/Value rows for InsertUserProfile, each value as it is (it goes in as a parameter).
    ''' Units, language and date format are SoftwareSetting's defaults, slot times the
    ''' settings' built-in defaults; every other column keeps its database default.
    ''' </summary>
    Private Function getUserProfileParameters(ByVal sUserID As String) As DataTable
        Dim drSoft As DataRow = dt_SoftSetting.Rows(0)
        Dim dt As New DataTable
        dt.Columns.Add("Name", GetType(System.String))
        dt.Columns.Add("Value", GetType(System.String))

        dt.Rows.Add(New Object() {"UserID", sUserID})
        dt.Rows.Add(New Object() {"UserName", TB_UserName.Text.Trim})
        dt.Rows.Add(New Object() {"LanguageNo", CInt(drSoft.Item("InitialLang")).ToString})
        For Each sUnit As String In New String() {"Height", "Weight", "Glucose", "Ketone", "CHOL", "UA", "Lactate", "Hb", "HCT", "BP", "IRT"}
            dt.Rows.Add(New Object() {sUnit & "Unit", CInt(drSoft.Item("Default_" & sUnit & "Unit")).ToString})
        Next
        If CInt(drSoft.Item("DBVersion")) >= 108 Then
            dt.Rows.Add(New Object() {"Date_Format", CInt(drSoft.Item("Default_DateFormat")).ToString})
        End If
        For i As Integer = 1 To 7
            dt.Rows.Add(New Object() {"SlotTime" & i, My.Settings.Default.Properties("SlotTime" & i).DefaultValue.ToString})
        Next
        Return dt
    End Function

    Private Sub PB_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PB_OK.Click
        Dim sUserID As String = TB_UserID.Text.Trim
        If sUserID = String.Empty Then
            lb_MSG.Text = MainForm.Default.rm.GetString("Msg_NotEmpty")
            TB_UserID.Focus()
            Exit Sub
        End If
        If PublicFunction.checkUserIDExist(sUserID, True) Then
            lb_MSG.Text = MainForm.Default.rm.GetString("Msg_UserIDExist")
            TB_UserID.Focus()
            Exit Sub
        End If
        If Not PublicFunction.addUserProfile(getUserProfileParameters(sUserID)) Then
            lb_MSG.Text = MainForm.Default.rm.GetString("Msg_AddUserFail")
            Exit Sub
        End If

        bCreated = True
        ' REflashCombo selects the user whose ID is in SUserID and loads its settings.
        My.Settings.Default.SUserID = sUserID
        MainForm.Default.REflashCombo()
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub PB_Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PB_Cancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub PB_OK_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles PB_OK.MouseEnter, PB_OK.MouseUp
        PB_OK.Image = My.Resources.Resources.Button_OK_Select
    End Sub
    Private Sub PB_OK_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PB_OK.MouseDown
        PB_OK.Image = My.Resources.Resources.Button_OK_Enter
    End Sub
    Private Sub PB_OK_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles PB_OK.MouseLeave
        PB_OK.Image = My.Resources.Resources.Button_OK
    End Sub

    Private Sub PB_Cancel_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles PB_Cancel.MouseEnter, PB_Cancel.MouseUp
        PB_Cancel.Image = My.Resources.Resources.Button_Cancel_Select
    End Sub
    Private Sub PB_Cancel_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PB_Cancel.MouseDown
        PB_Cancel.Image = My.Resources.Resources.Button_Cancel_Enter
    End Sub
    Private Sub PB_Cancel_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles PB_Cancel.MouseLeave
        PB_Cancel.Image = My.Resources.Resources.Button_Cancel
    End Sub
End Class
