' Shows a grid of target ranges with one row per type in the MPShow software setting: an editable
' lower value, an editable upper value and a read-only unit. DataGridViewInit builds the columns
' and AddItems fills the rows. Each value cell's Tag holds the type id, which validation and
' getBGTarget read back. Keystrokes are filtered as they are typed, and CellValidating checks each
' edited value. The Next button runs CheckUI before raising rtEvent_Button, and getBGTarget turns
' the grid into two DataTables for the caller.
Imports System.ComponentModel
Imports System.Windows.Forms

Public Class UC_TargetSetting

    ''' <summary>
    ''' PB_Next_Click sets this flag and CheckUI sets it on failure. PB_Next_MouseUp reads it once
    ''' and clears it, so the button shows its plain image instead of the hover image.
    ''' </summary>
    Private bIsShowMessageBox As Boolean

    Private Sub UC_TargetSetting_Load(ByVal sender As System.Object, ByVal e As System.EventArgs)
        lb_MSG.Text = MainForm.Default.rm.GetString("TargetRangeMSG")
        setToolTip()
        DataGridViewInit(False)

    End Sub

    Private Sub setToolTip()
        TT_MeterSet.SetToolTip(Me.PB_Back, MainForm.Default.rm.GetString("Button_Back"))
        TT_MeterSet.SetToolTip(Me.PB_Next, MainForm.Default.rm.GetString("Button_Next"))
    End Sub
    
    ''' <summary>
    ''' Columns and rows are cleared first, so a repeated call from reLoadUI rebuilds the grid
    ''' rather than adding more columns. bOnlyRead affects only the lower and upper columns; the
    ''' name and unit columns are set read-only here.
    ''' </summary>
    Friend Sub DataGridViewInit(ByVal bOnlyRead As Boolean)

        dataGridView1.Columns.Clear()
        dataGridView1.Rows.Clear()
        ' EditOnEnter opens the editor as soon as a cell gets focus, so the EditingControlShowing
        ' key filter applies from the first keystroke.
        dataGridView1.EditMode = DataGridViewEditMode.EditOnEnter
        Dim dgc_Name As DataGridViewColumn = New DataGridViewTextBoxColumn()
        dgc_Name.HeaderText = MainForm.Default.rm.GetString("UserProfile_TargetSetting")
        dgc_Name.ReadOnly = True
        dgc_Name.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        dataGridView1.Columns.Add(dgc_Name)

        Dim dgc_Lo As DataGridViewColumn = New DataGridViewTextBoxColumn()
        dgc_Lo.HeaderText = MainForm.Default.rm.GetString("UserProfile_Lower")
        dgc_Lo.ReadOnly = bOnlyRead
        dgc_Lo.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        dataGridView1.Columns.Add(dgc_Lo)

        Dim dgc_Up As DataGridViewColumn = New DataGridViewTextBoxColumn()
        dgc_Up.HeaderText = MainForm.Default.rm.GetString("UserProfile_Upper")
        dgc_Up.ReadOnly = bOnlyRead
        dgc_Up.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        dataGridView1.Columns.Add(dgc_Up)

        Dim dgc_Unit As DataGridViewColumn = New DataGridViewTextBoxColumn()
        dgc_Unit.HeaderText = MainForm.Default.rm.GetString("UserProfile_Unit")
        dgc_Unit.ReadOnly = True
        dgc_Unit.AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
        dataGridView1.Columns.Add(dgc_Unit)

        dataGridView1.AutoResizeColumns()

        dataGridView1.RowHeadersVisible = False
        dataGridView1.AllowUserToAddRows = False
        dataGridView1.BackgroundColor = Color.White
        
        ' Rows are added only after all four columns exist, because AddItems writes into Cells(1)
        ' to Cells(3).
        Add_Support_TargetSetting()

        Dim dataGridViewCellStyleData As DataGridViewCellStyle = New DataGridViewCellStyle
        dataGridViewCellStyleData.Padding = New Padding(5, 0, 0, 0)
        dataGridView1.RowsDefaultCellStyle = dataGridViewCellStyleData
        AddHandler dataGridView1.EditingControlShowing, AddressOf dataGridView1_EditingControlShowing
    End Sub

    ''' <summary>
    ''' Drops any key that is not a control key, a digit, '.' or ','. Either decimal separator can
    ''' be typed because getBGTarget later turns commas into dots. A minus sign cannot be typed.
    ''' </summary>
    Private Sub TB_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        If Not Char.IsControl(e.KeyChar) AndAlso Not Char.IsDigit(e.KeyChar) _
            AndAlso e.KeyChar <> "."c AndAlso e.KeyChar <> ","c AndAlso e.KeyChar <> Microsoft.VisualBasic.ChrW(Keys.Back) Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' The grid reuses one editing TextBox across cells, so the handler is removed before it is
    ''' added to keep a single KeyPress subscription.
    ''' </summary>
    Private Sub dataGridView1_EditingControlShowing(ByVal sender As Object, ByVal e As DataGridViewEditingControlShowingEventArgs)
        If TypeOf e.Control Is TextBox Then
            Dim tb As TextBox = DirectCast(e.Control, TextBox)
            RemoveHandler tb.KeyPress, AddressOf Me.TB_KeyPress
            AddHandler tb.KeyPress, AddressOf Me.TB_KeyPress
        End If
    End Sub

    Private Sub Add_Support_TargetSetting()
        AddItems(getSoftwareSetting("MPShow", False))
    End Sub

    ''' <summary>
    ''' Each DataRow gives Display as the row label and Value as an integer type id; a Value that is
    ''' not an integer string makes Convert.ToInt32 throw. The id is stored as a String in the name
    ''' cell's Tag and as an Integer in the value cells' Tags. Readers call ToString before
    ''' converting, so both forms work.
    ''' </summary>
    Private Sub AddItems(ByVal mpShowDT As DataTable)

        ' DataSource is cleared because Rows.Add cannot be used on a data-bound grid.
        dataGridView1.DataSource = Nothing
        dataGridView1.Rows.Clear()
        Dim rowHeight As Integer = 0

        For Each dr As DataRow In mpShowDT.Rows
            Dim iName_Value As Integer = Convert.ToInt32(dr("Value").ToString())
            Dim sUnitName As String = getUserSetting_Unit_Name(iName_Value)
            dataGridView1.Rows.Add(New String() {dr("Display").ToString()})
            dataGridView1.Rows(dataGridView1.Rows.Count - 1).Cells(0).Tag = iName_Value.ToString()

            Dim dgvLower As New DataGridViewTextBoxCell
            dgvLower.ReadOnly = False
            dgvLower.Value = getUserProfil_TargerRange(iName_Value, False)
            dataGridView1.Rows(dataGridView1.Rows.Count - 1).Cells(1) = dgvLower
            dataGridView1.Rows(dataGridView1.Rows.Count - 1).Cells(1).Tag = iName_Value
            ' For types 1 and 2 the lower bound stays fixed, and only the upper cell can be
            ' edited.
            If iName_Value = 1 OrElse iName_Value = 2 Then
                dataGridView1.Rows(dataGridView1.Rows.Count - 1).Cells(1).ReadOnly = True
            End If

            Dim dgvUpper As New DataGridViewTextBoxCell
            dgvUpper.Value = getUserProfil_TargerRange(iName_Value, True)
            dataGridView1.Rows(dataGridView1.Rows.Count - 1).Cells(2) = dgvUpper
            dataGridView1.Rows(dataGridView1.Rows.Count - 1).Cells(2).Tag = iName_Value


            Dim dgvUnit_Name As New DataGridViewTextBoxCell
            dgvUnit_Name.Value = sUnitName
            dataGridView1.Rows(dataGridView1.Rows.Count - 1).Cells(3) = dgvUnit_Name
            rowHeight = rowHeight + dataGridView1.Rows(dataGridView1.Rows.Count - 1).Height
        Next

        ' The grid only shrinks to fit. For example, a header of 23 and three rows of 22 give 23 +
        ' 66 + 3 = 92, so a grid 200 high becomes 92, while a grid 80 high stays 80 and scrolls.
        If dataGridView1.Height >= dataGridView1.ColumnHeadersHeight + rowHeight + 3 Then
            dataGridView1.Height = dataGridView1.ColumnHeadersHeight + rowHeight + 3
        End If
        dataGridView1.AutoResizeColumns()
        dataGridView1.Refresh()
        
    End Sub

    ''' <summary>
    ''' Setting the current cell ends any edit in progress. If that throws, for example when there
    ''' are no rows or the edited cell fails validation, the check returns False with no message.
    ''' Next, every row's lower and upper order is checked. Then each bound is checked against its
    ''' type's whole-number rule, and focus moves to the first cell that fails.
    ''' </summary>
    Private Function CheckUI() As Boolean
        Me.dataGridView1.Focus()
        Try
            dataGridView1.CurrentCell = dataGridView1.Rows(0).Cells(0)
        Catch
            bIsShowMessageBox = True
            Return False
        End Try

        If Check_TargetSetting() = False Then
            bIsShowMessageBox = True
            Return False
        End If
        For row As Integer = 0 To dataGridView1.Rows.Count - 1

            For Column As Integer = 1 To 2
                If check_intFloat(dataGridView1(Column, row).Value.ToString(), Convert.ToInt32(dataGridView1(Column, row).Tag.ToString())) = False Then
                    Me.dataGridView1.Focus()
                    dataGridView1.CurrentCell = dataGridView1(Column, row)
                    bIsShowMessageBox = True
                    Return False
                End If
            Next
        Next
        Return True
    End Function

    ''' <summary>
    ''' Compares both bounds as Single in the current culture, and equal bounds pass. For example, a
    ''' lower of 8 with an upper of 6 shows MSG_Upper_Lower and selects the lower cell.
    ''' </summary>
    Private Function Check_TargetSetting() As Boolean
        For i As Integer = 0 To dataGridView1.Rows.Count - 1
            If Convert.ToSingle(dataGridView1.Rows(i).Cells(1).Value.ToString()) > Convert.ToSingle(dataGridView1.Rows(i).Cells(2).Value.ToString()) Then
                MsgBox(MainForm.Default.rm.GetString("MSG_Upper_Lower"), MsgBoxStyle.OkOnly, MainForm.APP_Title)
                Me.dataGridView1.Focus()
                dataGridView1.CurrentCell = dataGridView1.Rows(i).Cells(1)
                Return False
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' Undoes setMSG by restoring the step title, the navy prompt and both buttons. It then
    ''' rebuilds the grid, which drops unsaved edits and loads the values again through AddItems.
    ''' </summary>
    Friend Sub reLoadUI()
        lb_Title.Text = MainForm.Default.rm.GetString("Step") & " 3"
        lb_MSG.Text = MainForm.Default.rm.GetString("TargetRangeMSG")
        lb_MSG.ForeColor = Color.Navy
        PB_Back.Visible = True
        PB_Next.Visible = True
        lb_Title.Visible = True
        DataGridViewInit(False)
    End Sub

    ''' <summary>
    ''' sValue is the value text and iType is the type id. Decimals pass only when checkUnit_Decimal allows
    ''' them for that type. Otherwise only whole numbers pass, with MSG_Integer shown. If IsInteger
    ''' fails, the result is False with no message.
    ''' </summary>
    Private Function check_intFloat(ByVal sValue As String, ByVal iType As Integer) As Boolean
        Dim bIsInput_Max_Decimal As Boolean = PublicFunction.checkUnit_Decimal(sValue, iType)
        Dim bIs_Integer As Boolean = False
        If PublicFunction.IsInteger(sValue, bIs_Integer) = True Then
            If bIsInput_Max_Decimal = True Then
                Return True
            Else
                If bIs_Integer = False Then
                    MessageBox.Show(MainForm.Default.rm.GetString("MSG_Integer"), MainForm.APP_Title)
                    Return False
                Else
                    Return True
                End If
            End If
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Callers must pass tables without these columns, because adding a column name twice throws.
    ''' retDT_UI gets a UserNo row, then a lower row and an upper row per grid row.
    ''' retDT_TeldalorBus gets one row per type. This always returns True.
    ''' </summary>
    Friend Function getBGTarget(ByRef retDT_UI As DataTable, ByRef retDT_TeldalorBus As DataTable) As Boolean
        retDT_UI.Columns.Add("Name", GetType(String))
        retDT_UI.Columns.Add("Value", GetType(String))
        retDT_TeldalorBus.Columns.Add("BG_Type", GetType(String))
        retDT_TeldalorBus.Columns.Add("Lower_Value", GetType(String))
        retDT_TeldalorBus.Columns.Add("Upper_Value", GetType(String))
        ' The UserNo row comes first, ahead of the two rows added for each grid row.
        retDT_UI.Rows.Add("UserNo", dr_Now_UserProfile("UserNo").ToString())

        For i As Integer = 0 To dataGridView1.Rows.Count - 1
            Dim setType As Integer = Convert.ToInt32(dataGridView1.Rows(i).Cells(0).Tag.ToString())

            Dim userSetLower As String
            ' ValueChangeByUnit gets the type id from the cell Tag and the displayed text. Its
            ' result is stored in both tables, with commas replaced afterwards, so 5,5 is stored
            ' as 5.5.
            userSetLower = ValueChangeByUnit(Convert.ToInt32(dataGridView1.Rows(i).Cells(1).Tag.ToString()), dataGridView1.Rows(i).Cells(1).Value.ToString())
            userSetLower = userSetLower.Replace(",", ".")
            retDT_UI.Rows.Add(getUserProfileLoAndUp(setType, False), userSetLower)

            Dim userSetUpper As String
            userSetUpper = ValueChangeByUnit(Convert.ToInt32(dataGridView1.Rows(i).Cells(2).Tag.ToString()), dataGridView1.Rows(i).Cells(2).Value.ToString())
            userSetUpper = userSetUpper.Replace(",", ".")
            retDT_UI.Rows.Add(getUserProfileLoAndUp(setType, True), userSetUpper)

            ' The TeldalorBus table pairs the type id text with the same converted lower and upper
            ' strings as the UI table.
            retDT_TeldalorBus.Rows.Add(dataGridView1.Rows(i).Cells(0).Tag.ToString(), userSetLower, userSetUpper)
        Next

        Return True
    End Function

    ''' <summary>
    ''' Switches to a message-only view: navy text when OK is True and red text otherwise. The title
    ''' and both buttons stay hidden until reLoadUI shows them again.
    ''' </summary>
    Friend Sub setMSG(ByVal message As String, ByVal OK As Boolean)
        lb_MSG.Text = message
        If OK = True Then
            lb_MSG.ForeColor = Color.Navy
        Else
            lb_MSG.ForeColor = Color.Red
        End If

        lb_Title.Visible = False
        PB_Back.Visible = False
        PB_Next.Visible = False
    End Sub

    ''' <summary>
    ''' Checks in this order: IsNumeric, an invariant Double parse, CheckTypeAndRange with 0 and 255
    ''' (which returns Min_Max for the message), check_intFloat, and finally that the lower bound is
    ''' not above the upper bound. A failure shows a message, cancels validation so focus stays in
    ''' the cell, and CancelEdit restores the previous value.
    ''' </summary>
    Private Sub dataGridView1_CellValidating(ByVal sender As Object, ByVal e As DataGridViewCellValidatingEventArgs) Handles dataGridView1.CellValidating
        If e.ColumnIndex = 1 OrElse e.ColumnIndex = 2 Then
            Dim bIsCheck As Boolean = True
            If dataGridView1.Rows.Count > 0 Then
                Dim newValue As String = e.FormattedValue.ToString().Trim()
                If PublicFunction.IsNumeric(newValue) = True Then
                    Dim outvalue As Double
                    ' With NumberStyles.Any and invariant info, ',' is read as a group separator,
                    ' so 1,5 parses as 15.
                    If Double.TryParse(newValue, System.Globalization.NumberStyles.Any, Globalization.NumberFormatInfo.InvariantInfo, outvalue) = False Then
                        System.Windows.Forms.MessageBox.Show(MainForm.Default.rm.GetString("MSG_Numeric"), MainForm.APP_Title)
                        bIsCheck = False
                    End If

                    If bIsCheck = True Then
                        Dim Min_Max As String = String.Empty
                        If CheckTypeAndRange(Convert.ToInt32(dataGridView1(0, e.RowIndex).Tag.ToString()), newValue, 0F, 255F, Min_Max) = False Then
                            MessageBox.Show(MainForm.Default.rm.GetString("MSG_Value_x2y").Replace("(XxX)", "0").Replace("(YyY)", Min_Max), MainForm.APP_Title)
                            bIsCheck = False
                        End If
                    End If
                    If bIsCheck = True AndAlso check_intFloat(newValue, Convert.ToInt32(dataGridView1(0, e.RowIndex).Tag.ToString())) = False Then
                        bIsCheck = False
                    End If
                Else
                    MessageBox.Show(MainForm.Default.rm.GetString("MSG_Numeric"), MainForm.APP_Title)
                    bIsCheck = False
                End If

                If bIsCheck = True Then
                    If e.ColumnIndex = 1 Then
                        ' The new text is compared with the other bound's stored value. For
                        ' example, a new lower of 9 against an upper of 7 fails, while equal
                        ' values pass.
                        If Convert.ToSingle(newValue) > Convert.ToSingle(dataGridView1.Rows(e.RowIndex).Cells(2).Value.ToString()) Then
                            bIsCheck = False
                        End If
                    Else
                        If Convert.ToSingle(dataGridView1.Rows(e.RowIndex).Cells(1).Value.ToString()) > Convert.ToSingle(newValue) Then
                            bIsCheck = False
                        End If
                    End If
                    If bIsCheck = False Then
                        MsgBox(MainForm.Default.rm.GetString("MSG_Upper_Lower"), MsgBoxStyle.OkOnly, MainForm.APP_Title)
                    End If
                End If
            End If

            If bIsCheck = False Then
                e.Cancel = True
                dataGridView1.CancelEdit()
            End If
         End If
    End Sub

#Region "Press Button effect"
    ''' <summary>
    ''' rtEvent_Button passes False on every Back click, and True on a Next click only when CheckUI
    ''' passes.
    ''' </summary>
    Friend Delegate Sub returnEvent(ByVal bIsNext As Boolean)
    Friend Event rtEvent_Button As returnEvent

    Private Sub PB_Back_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PB_Back.Click
        RaiseEvent rtEvent_Button(False)
    End Sub

    ''' <summary>
    ''' The Back button shows the pressed image while the mouse is down, the highlight on hover and
    ''' after release, and the plain image when the pointer leaves.
    ''' </summary>
    Private Sub PB_Back_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PB_Back.MouseDown
        PB_Back.Image = My.Resources.Button_Back_Enter
    End Sub

    Private Sub PB_Back_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles PB_Back.MouseEnter
        PB_Back.Image = My.Resources.Button_Back_Select
    End Sub

    Private Sub PB_Back_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles PB_Back.MouseLeave
        PB_Back.Image = My.Resources.Button_Back
    End Sub

    Private Sub PB_Back_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PB_Back.MouseUp
        PB_Back.Image = My.Resources.Button_Back_Select
    End Sub

    Private Sub PB_Next_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PB_Next.Click
        Me.Focus()
        ' The flag is set before the checks run, so MouseUp restores the plain image whether the
        ' checks pass or fail.
        bIsShowMessageBox = True
        If CheckUI() = True Then
            RaiseEvent rtEvent_Button(True)
        End If
    End Sub

    Private Sub PB_Next_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PB_Next.MouseDown
        PB_Next.Image = My.Resources.Button_Next_Enter
    End Sub

    Private Sub PB_Next_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles PB_Next.MouseEnter
        PB_Next.Image = My.Resources.Button_Next_Select
    End Sub

    Private Sub PB_Next_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles PB_Next.MouseLeave
        PB_Next.Image = My.Resources.Button_Next
    End Sub

    ''' <summary>
    ''' When the flag is set it is cleared here and the plain image is shown. Otherwise the hover
    ''' image is shown, because the pointer is still over the button.
    ''' </summary>
    Private Sub PB_Next_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PB_Next.MouseUp
        If bIsShowMessageBox = True Then
            bIsShowMessageBox = False
            PB_Next.Image = My.Resources.Button_Next
        Else
            PB_Next.Image = My.Resources.Button_Next_Select
        End If
    End Sub

#End Region
End Class
