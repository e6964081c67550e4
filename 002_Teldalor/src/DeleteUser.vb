''' <summary>
''' Lists all user profiles in a grid with a check box column and deletes the checked users' results
''' and profiles. Check state lives in myCheck, keyed by UserNO, because rebuilding or sorting the
''' grid resets the check cells. CellContentClick writes it, Sorted copies it back to the cells, and
''' PB_Delete_Click reads it. After deleting, the list is rebuilt. If users remain, the main form
''' returns to panel 0 with its combo refreshed; otherwise the add-user dialog opens in initial-app
''' mode and this form closes.
''' </summary>
Public Class DeleteUser
    Dim i As Integer
    ''' <summary>
    ''' Lets only the first ShowUserID call, from Load, insert the check box column; later rebuilds
    ''' reuse it.
    ''' </summary>
    Dim FirstTime As Boolean = True

    Public Sub New()

        ' 此為設計工具所需的呼叫。
        InitializeComponent()
        ' Created here so ShowUserID can fill it during Load.
        myCheck = New Dictionary(Of String, Boolean)
        myCheck.Clear()
        ' 在 InitializeComponent() 呼叫之後加入任何初始設定。
    End Sub

    Private Sub DeleteUser_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Me.Text = MainForm.APP_Title
        label1.Text = MainForm.Default.rm.GetString("Delete_MSG")
        ShowUserID()
        FirstTime = False
        setToolTip()
        ' The shape is cut from the size at load time, so later resizing would not reshape it.
        adjustForm()
    End Sub
    Private Sub adjustForm()
        'Create rounded rectangle using Path
        Dim Path As New System.Drawing.Drawing2D.GraphicsPath()
        Dim leftOffset As Single = 0
        Dim topOffset As Single = 0
        Dim formWidth As Single = MyBase.Size.Width
        Dim formHeight As Single = MyBase.Size.Height
        Dim arcRectWidth As Single = 30
        Dim arcRectHeight As Single = 30
        ' Each corner uses a 30 by 30 arc box, a 15-pixel radius. The arcs run clockwise from
        ' top-left, and CloseAllFigures joins them with straight edges.
        Path.AddArc(leftOffset, topOffset, arcRectWidth, arcRectHeight, 180, 90)
        Path.AddArc(formWidth - arcRectWidth, topOffset, arcRectWidth, arcRectHeight, 270, 90)
        Path.AddArc(formWidth - arcRectWidth, formHeight - arcRectHeight, arcRectWidth, arcRectHeight, 0, 90)
        Path.AddArc(leftOffset, formHeight - arcRectHeight, arcRectWidth, arcRectHeight, 90, 90)
        Path.CloseAllFigures()

        'Create region from path and associate to form
        MyBase.Region = New Region(Path)
        Path.Dispose()
    End Sub

    Private myCheck As Dictionary(Of String, Boolean)

    ''' <summary>
    '''  秀加所有使用者的列表
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ShowUserID()

        ' Reloads the shared profile list so deletions show up.
        PublicFunction.dt_ALL_UserProfile = PublicFunction.getUserProfile_ALL()
        ' Copies only UserID, UserName and UserNO into a new table, so the grid generates just
        ' these columns.
        Dim dt As New DataTable
        dt.Columns.Add(New DataColumn("UserID", GetType(String)))
        dt.Columns.Add(New DataColumn("UserName", GetType(String)))
        dt.Columns.Add(New DataColumn("UserNO", GetType(String)))

        For Each row As DataRow In PublicFunction.dt_ALL_UserProfile.Rows
            Dim itm() As String = {row("UserID").ToString, row("UserName").ToString, row("UserNO").ToString}
            dt.Rows.Add(itm)

        Next

        gvUserID.AutoGenerateColumns = True
        gvUserID.DataSource = dt

        gvUserID.AutoGenerateColumns = False

        If FirstTime = True Then
            Dim col As New DataGridViewCheckBoxColumn
            col.HeaderText = MainForm.Default.rm.GetString("Delete_Choice")

            col.Name = "Choose"
            col.MinimumWidth = 50
            col.AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
            col.CellTemplate = New DataGridViewCheckBoxCell
            col.FlatStyle = FlatStyle.Standard
            col.Frozen = True
            col.DividerWidth = 1
            ' Index 0 matters because the click, sort and reset code address the check box as
            ' column 0.
            gvUserID.Columns.Insert(0, col)
        End If

        gvUserID.Columns("Choose").Width = 50

        gvUserID.Columns("UserID").Visible = True
        gvUserID.Columns("UserID").HeaderText = MainForm.Default.rm.GetString("UserProfile_UserID")
        gvUserID.Columns("UserName").Visible = True
        gvUserID.Columns("UserName").HeaderText = MainForm.Default.rm.GetString("UserName")
        ' Hidden, but its value keys myCheck and is passed to the deletion.
        gvUserID.Columns("UserNO").Visible = False

        For Each col As DataGridViewColumn In gvUserID.Columns
            If col.Index <> 0 Then col.ReadOnly = True
        Next
        Dim userno As String
        ' Deleted users leave the dictionary too, so a later delete does not repeat theirs.
        myCheck.Clear()
        For Each row As DataGridViewRow In gvUserID.Rows

            Try
                Dim check As DataGridViewCheckBoxCell = CType(row.Cells(0), DataGridViewCheckBoxCell)
                userno = row.Cells("UserNO").Value.ToString

                ' After the Clear, a key already exists only when two rows share a UserNO, and
                ' they then share one entry.
                If Not myCheck.ContainsKey(userno) Then
                    myCheck.Add(userno, False)
                Else
                    myCheck.Item(userno) = False
                End If
                ' Every row starts unchecked after a rebuild, matching the dictionary.
                check.Value = False

            Catch ex As Exception
                MessageBox.Show(ex.Message)
            End Try
        Next
        gvUserID.Invalidate()

    End Sub

    Private Function IsNoUser() As Boolean
        Try
            If PublicFunction.getUserCount <= 0 Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            MsgBox("Error Message:" & ex.Message, MsgBoxStyle.Critical, MainForm.APP_Title)
            ' An error counts as users remaining, so no add-user dialog opens.
            Return False
        End Try

    End Function

    Private Function DB_DeleteUser(ByVal UserNo As String) As Boolean
        Try
            ' Results are deleted before the profile. If the first call throws, the profile is
            ' kept and False is returned.
            PublicFunction.delMResultbyUserNo(UserNo)
            PublicFunction.delUserProfile(UserNo)
            Return True
        Catch ex As Exception
            MsgBox("Error Message:" & ex.Message, MsgBoxStyle.Critical, MainForm.APP_Title)
            Return False
        End Try
    End Function

    Private Sub PB_Cancel_Click(sender As System.Object, e As System.EventArgs) Handles PB_Cancel.Click
        ' Deletions are saved as soon as Delete is clicked, so the main form's list is refreshed
        ' on close.
        MainForm.Default.REflashCombo()
        Me.Close()
    End Sub

    ''' <summary>
    ''' Hovering shows the select image, pressing shows the enter image, releasing goes back to
    ''' select, and leaving restores the plain image.
    ''' </summary>
    Private Sub PB_Cancel_MouseEnter(sender As Object, e As System.EventArgs) Handles PB_Cancel.MouseEnter
        PB_Cancel.Image = My.Resources.Resources.Button_Cancel_Select


    End Sub

    Private Sub PB_Cancel_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles PB_Cancel.MouseDown
        PB_Cancel.Image = My.Resources.Resources.Button_Cancel_Enter

    End Sub

    Private Sub PB_Cancel_MouseUp(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles PB_Cancel.MouseUp
        PB_Cancel.Image = My.Resources.Resources.Button_Cancel_Select

    End Sub

    Private Sub PB_Cancel_MouseLeave(sender As Object, e As System.EventArgs) Handles PB_Cancel.MouseLeave
        PB_Cancel.Image = My.Resources.Resources.Button_Cancel

    End Sub

    Private Sub PB_Delete_Click(sender As System.Object, e As System.EventArgs) Handles PB_Delete.Click
        ' The dictionary is only read here, because changing it during enumeration would throw;
        ' ShowUserID clears it after the loop.
        For Each KeyValue As KeyValuePair(Of String, Boolean) In myCheck
            If KeyValue.Value Then
                DB_DeleteUser(KeyValue.Key)
            End If
        Next
        ShowUserID()
        ' The count comes from the table that ShowUserID just reloaded.
        If PublicFunction.dt_ALL_UserProfile.Rows.Count > 0 Then
            MainForm.Default.P_Panel = 0
            MainForm.Default.REflashCombo()
        Else
            ' Checks again with a count query before forcing the add-user dialog.
            If IsNoUser() Then
                Dim addUserForm As New AddNewUser(AddNewUser.FType.InitialApp)
                addUserForm.ShowDialog()
                ' ShowDialog blocks, so this form closes only after the add-user dialog returns.
                Me.Close()
            End If
        End If

      
    End Sub

    Private Sub PB_Delete_MouseEnter(sender As Object, e As System.EventArgs) Handles PB_Delete.MouseEnter
        PB_Delete.Image = My.Resources.Resources.Button_Del_Select
    End Sub

    Private Sub PB_Delete_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles PB_Delete.MouseDown
        PB_Delete.Image = My.Resources.Resources.Button_Del_Enter
    End Sub

    Private Sub PB_Delete_MouseUp(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles PB_Delete.MouseUp
        PB_Delete.Image = My.Resources.Resources.Button_Del_Select
    End Sub

    Private Sub PB_Delete_MouseLeave(sender As Object, e As System.EventArgs) Handles PB_Delete.MouseLeave
        PB_Delete.Image = My.Resources.Resources.Button_Del
    End Sub

    Private Sub setToolTip()

        TT_DeleteUser.SetToolTip(PB_Cancel, MainForm.Default.rm.GetString("Button_Cancel"))
        TT_DeleteUser.SetToolTip(PB_Delete, MainForm.Default.rm.GetString("Button_Delete"))

    End Sub

    Private Sub gvUserID_CellContentClick(sender As System.Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles gvUserID.CellContentClick
        Dim userno As String
        ' Column 0 is the check box, and RowIndex -1 is the header.
        If e.ColumnIndex = 0 AndAlso e.RowIndex >= 0 Then
            gvUserID.CommitEdit(DataGridViewDataErrorContexts.Commit)
            ' The cell gets the inverse of its edited value, and the same value is recorded under
            ' the row's UserNo. The indexer adds the key if it is missing.
            Dim newVal As Boolean = Not DirectCast(gvUserID.Rows(e.RowIndex).Cells(0) _
            .EditedFormattedValue, Boolean)
            gvUserID.Rows(e.RowIndex).Cells(0).Value = newVal  '如果有刪除一行的話，就必須更新dict的key
            userno = gvUserID.Rows(e.RowIndex).Cells("UserNo").Value.ToString
            gvUserID.Invalidate()
            If newVal Then
                myCheck(userno) = True
            Else
                myCheck(userno) = False
            End If
        End If
    End Sub

    Private Sub gvUserID_CurrentCellDirtyStateChanged(sender As Object, e As System.EventArgs) Handles gvUserID.CurrentCellDirtyStateChanged
        ' Commits a check box change at once instead of when the cell loses focus.
        If gvUserID.IsCurrentCellDirty Then
            gvUserID.CommitEdit(DataGridViewDataErrorContexts.Commit)
        End If
    End Sub

    ''' <summary>
    ''' Restores each row's check from myCheck by UserNo after sorting, so checks follow users
    ''' rather than grid positions. A missing key is swallowed and leaves that cell as it is.
    ''' </summary>
    Private Sub gvUserID_Sorted(sender As Object, e As System.EventArgs) Handles gvUserID.Sorted
        Dim userno As String
        For Each row As DataGridViewRow In gvUserID.Rows
            Try
                Dim check As DataGridViewCheckBoxCell = CType(row.Cells(0), DataGridViewCheckBoxCell)
                userno = row.Cells("UserNo").Value.ToString
                check.Value = myCheck(userno)
            Catch

            End Try
        Next
        gvUserID.Invalidate()
    End Sub



End Class
