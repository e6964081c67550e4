' A modal dialog that picks the path of an export file and hands it back through tb_Path.Text and
' DialogResult. On load it builds a default name from the digits of the current date and time,
' puts it in the user's Personal folder with a .csv extension, and clips the window to rounded
' corners. Clicking the path box opens a save dialog seeded with the same base name. OK only
' closes the dialog. Cancel first empties the path, so anything reading tb_Path.Text afterwards
' sees an empty string. The image buttons swap bitmaps on hover and press.
Imports System.Drawing.Drawing2D
Imports System
Imports System.IO
Imports System.Text
Imports System.Windows.Forms
Imports System.Text.RegularExpressions
Imports System.Drawing.Printing
Imports System.Data.SQLite

Public Class Export
    ''' <summary>
    ''' Base file name without extension, built once in Export_Load and reused as the save dialog's
    ''' starting name.
    ''' </summary>
    Private sFileName As String

    Public Sub New()
        ' 此為設計工具所需的呼叫。
        InitializeComponent()
        ' 在 InitializeComponent() 呼叫之後加入任何初始設定。
        l_Path.Text = MainForm.Default.rm.GetString("Export_FileName")
    End Sub

    Private Sub Export_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        Call setToolTip()
        ' Every non-digit is stripped from the formatted date and time, so separators vanish
        ' whatever the format. For example, a time shown as 08:15:30 contributes 081530, and the
        ' name becomes "ExportFile_" followed by the date digits and then the time digits.
        sFileName = "ExportFile_" & Regex.Replace(DateTime.Now.ToString(MainForm.sDateFormat), "[^0-9]", "") & Regex.Replace(DateTime.Now.ToString(MainForm.sTimeFormat), "[^0-9]", "")
        tb_Path.Text = Environment.GetFolderPath(Environment.SpecialFolder.Personal) & "\" & sFileName & ".csv"

        adjustForm()
    End Sub

    ''' <summary>
    ''' Builds a rounded-rectangle outline from four 20x20 quarter arcs, one per corner, and makes
    ''' it the window region, so the corners outside it are neither drawn nor clickable.
    ''' </summary>
    Private Sub adjustForm()
        Dim GP As New GraphicsPath()
        Dim x As Single = 0
        Dim y As Single = 0
        ' The outline uses the form size at the moment this runs.
        Dim w As Single = Size.Width
        Dim h As Single = Size.Height
        Dim d As Single = 20
        Dim e As Single = 20

        ' The arcs go clockwise: top-left 180 to 270, top-right 270 to 360, bottom-right 0 to 90,
        ' bottom-left 90 to 180. CloseAllFigures then joins each end to the next start with
        ' straight edges.
        GP.AddArc(x, y, d, e, 180, 90)
        GP.AddArc(w - d, y, d, e, 270, 90)
        GP.AddArc(w - d, h - e, d, e, 0, 90)
        GP.AddArc(x, h - e, d, e, 90, 90)
        GP.CloseAllFigures()

        Me.Region = New Region(GP)
        GP.Dispose()
    End Sub

    ''' <summary>
    ''' 設定所有toolTip
    ''' </summary>
    Private Sub setToolTip()
        tt_Export.SetToolTip(PB_Next, MainForm.Default.rm.GetString("Button_OK"))
        tt_Export.SetToolTip(PB_Cancel, MainForm.Default.rm.GetString("Button_Cancel"))
    End Sub

    ''' <summary>
    ''' 取消
    ''' </summary>
    Private Sub PB_Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Clearing the path lets the result read as empty even when DialogResult is not checked.
        tb_Path.Text = String.Empty
        ' Assigning DialogResult on a form shown modally closes it.
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    ''' <summary>
    ''' OK  按下 Enter 的圖示
    ''' </summary>
    Private Sub PB_Next_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        ' The button shows the "Enter" image while pressed, the "Select" image while hovered or
        ' just released, and the plain image when the cursor leaves.
        PB_Next.Image = My.Resources.Button_Next_Enter
    End Sub

    ''' <summary>
    ''' 游標移動到PB_Next上
    ''' </summary>
    Private Sub PB_Next_MouseEnter(ByVal sender As System.Object, ByVal e As System.EventArgs)
        PB_Next.Image = My.Resources.Button_Next_Select
    End Sub

    ''' <summary>
    ''' 滑鼠離開PB_Next
    ''' </summary>
    Private Sub PB_Next_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs)
        PB_Next.Image = My.Resources.Button_Next
    End Sub

    Private Sub PB_Next_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        ' After release the cursor is still over the button, so the button returns to the hover
        ' image rather than the plain one.
        PB_Next.Image = My.Resources.Button_Next_Select
    End Sub

    ''' <summary>
    ''' 按下取消  按下時的圖示
    ''' </summary>
    Private Sub PB_Cancel_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        PB_Cancel.Image = My.Resources.Button_Cancel_Enter
    End Sub

    ''' <summary>
    ''' 游標移動到PB_Cancel上
    ''' </summary>
    Private Sub PB_Cancel_MouseEnter(ByVal sender As System.Object, ByVal e As System.EventArgs)
        PB_Cancel.Image = My.Resources.Button_Cancel_Select
    End Sub

    ''' <summary>
    ''' 離開PB_Cancel
    ''' </summary>
    Private Sub PB_Cancel_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs)
        PB_Cancel.Image = My.Resources.Button_Cancel
    End Sub

    Private Sub PB_Cancel_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        PB_Cancel.Image = My.Resources.Button_Cancel_Select
    End Sub

    ''' <summary>
    ''' Opens the save dialog only when the text box is clicked. If the dialog is cancelled, tb_Path
    ''' keeps its previous text.
    ''' </summary>
    Private Sub tb_Path_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        sfd_FileName.Filter = "text file (*.txt)|*.txt|csv file (*.csv)|*.csv"
        ' FilterIndex is 1-based, so 2 preselects the csv entry of the two-entry filter.
        sfd_FileName.FilterIndex = 2
        sfd_FileName.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
        sfd_FileName.DefaultExt = "csv"
        sfd_FileName.AddExtension = True
        sfd_FileName.RestoreDirectory = True
        ' The name has no extension. With AddExtension and DefaultExt set, csv is appended unless
        ' the user types or selects another extension.
        sfd_FileName.FileName = sFileName
        sfd_FileName.SupportMultiDottedExtensions = False
        If sfd_FileName.ShowDialog() = Windows.Forms.DialogResult.OK Then
            tb_Path.Text = sfd_FileName.FileName
        End If
    End Sub

    Private Sub PB_Next_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' No check is made on the path here. Whatever tb_Path holds is the result.
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub
End Class
