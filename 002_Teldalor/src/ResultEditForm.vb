''' <summary>
''' Shared note editor of the glucose, blood-pressure and thermometer lists. It shows the reading
''' of a list row (every visible cell but the last) and edits its note (the last cell). The row's
''' Tag holds MResult.AutoNo.
''' </summary>
Public Class ResultEditForm
    Private mRow As DataGridViewRow
    Private sTitleKey As String

    Public Sub New(ByVal row As DataGridViewRow, ByVal titleKey As String)
        InitializeComponent()
        mRow = row
        sTitleKey = titleKey
    End Sub

    Private Sub ResultEditForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = MainForm.APP_Title
        lb_Title.Text = MainForm.Default.rm.GetString(sTitleKey)
        lb_Note.Text = MainForm.Default.rm.GetString("Note")
        TT_Edit.SetToolTip(PB_Save, MainForm.Default.rm.GetString("Save"))
        TT_Edit.SetToolTip(PB_Cancel, MainForm.Default.rm.GetString("Button_Cancel"))

        ' Formatted values, so the date shows in the list's date format.
        Dim sReading As String = String.Empty
        For i As Integer = 0 To mRow.Cells.Count - 2
            If mRow.Cells(i).OwningColumn.Visible Then
                sReading &= mRow.Cells(i).OwningColumn.HeaderText & " : " & Convert.ToString(mRow.Cells(i).FormattedValue) & vbCrLf
            End If
        Next
        lb_Reading.Text = sReading
        TB_Note.Text = Convert.ToString(mRow.Cells(mRow.Cells.Count - 1).Value)
    End Sub

    Private Sub PB_Save_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PB_Save.Click
        ' Saved with Windows line breaks, the ones the lists' exports replace; Mono's TextBox gives bare line feeds.
        If PublicFunction.UpdateMResult(mRow.Tag.ToString, TB_Note.Text.Trim.Replace(vbCrLf, vbLf).Replace(vbLf, vbCrLf)) Then
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        Else
            MessageBox.Show(MainForm.Default.rm.GetString("Msg_SaveNoteFail"), MainForm.APP_Title)
        End If
    End Sub

    Private Sub PB_Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PB_Cancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub PB_Save_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles PB_Save.MouseEnter, PB_Save.MouseUp
        PB_Save.Image = My.Resources.Resources.Button_Save_Select
    End Sub
    Private Sub PB_Save_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PB_Save.MouseDown
        PB_Save.Image = My.Resources.Resources.Button_Save_Enter
    End Sub
    Private Sub PB_Save_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles PB_Save.MouseLeave
        PB_Save.Image = My.Resources.Resources.Button_Save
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
