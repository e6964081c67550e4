' Shows and edits the current user's profile: ID, name, birthday, gender, height, weight, and a
' grid of lower and upper target limits with one row per setting code, taken from three
' software-setting tables. Load fills the fields from PublicFunction.dr_Now_UserProfile,
' converting height and weight to the units set in My.Settings, and AdjustObj builds the grid
' through AddItems. TB_KeyPress filters keys as they are typed, and CellValidating checks each
' grid cell. Clicking the save picture runs the whole-form checks in order and stops at the first
' failure. Only then does getUserProfileParameters turn the form into a Name/Value table for
' PublicFunction.SaveUserProfile, after which the grid is rebuilt.
Imports System.Globalization
Public Class UserProfile
    ''' <summary>
    ''' Set to True on every path out of PB_Save_Click. WinForms raises Click before MouseUp for the
    ''' same press, so PB_Save_MouseUp sees the flag, clears it and shows the plain image. A press
    ''' released without a click leaves it False, so MouseUp shows the selected image instead.
    ''' </summary>
    Dim bIsShowMessageBox As Boolean


    Public Sub New()
        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()
        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
    End Sub

    ''' <summary>
    ''' Runs once when the form loads. It sets the captions, adapts the unit widgets, copies the
    ''' stored profile into the controls and only then hooks the grid's editing event. AdjustObj is
    ''' called first, so the grid exists before any field is filled.
    ''' </summary>
    Private Sub UserProfile_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The birthday picker uses the application-wide date format held by MainForm instead of
        ' the system format.
        DTP_Birthday.Format = DateTimePickerFormat.Custom
        DTP_Birthday.CustomFormat = MainForm.sDateFormat

        AdjustObj()
        Label1.Text = MainForm.Default.rm.GetString("UserProfile_UserID")
        Label2.Text = MainForm.Default.rm.GetString("UserName")
        Label3.Text = MainForm.Default.rm.GetString("UserProfile_Birthday")
        Label4.Text = MainForm.Default.rm.GetString("UserProfile_Sex")
        Label5.Text = MainForm.Default.rm.GetString("UserProfile_Height")
        Label6.Text = MainForm.Default.rm.GetString("UserProfile_Weight")
        RB_Male.Text = MainForm.Default.rm.GetString("Sex_M")
        RB_Female.Text = MainForm.Default.rm.GetString("Sex_F")

        TabPage1.Text = MainForm.Default.rm.GetString("UserData")

        ' In cm mode only one height box is shown. In Feet_Inch mode the second box and its label
        ' appear for the inch part. If neither unit matches, the designer defaults stay.
        If My.Settings.Default.SHeightUnit = UnitType.cm Then
            TB_Height1.Visible = False
            Label22.Visible = False
            Label21.Text = MainForm.Default.rm.GetString("HeightUnit_cm")
        ElseIf My.Settings.Default.SHeightUnit = UnitType.Feet_Inch Then
            TB_Height1.Visible = True
            Label22.Visible = True
            Label21.Text = MainForm.Default.rm.GetString("UserProfile_feet")
            Label22.Text = MainForm.Default.rm.GetString("UserProfile_inch")
        End If

        ' If SWeightUnit is neither bounds nor kg, Label23 keeps its designer text.
        If My.Settings.Default.SWeightUnit = UnitType.bounds Then
            Label23.Text = MainForm.Default.rm.GetString("WeightUnit_pound")
        ElseIf My.Settings.Default.SWeightUnit = UnitType.kg Then
            Label23.Text = MainForm.Default.rm.GetString("WeightUnit_kg")
        End If

        ' The birthday string is parsed back through PublicFunction.string2DateTime_Date, the
        ' counterpart of DateTime2String_Date used when saving.
        TB_UserID.Text = PublicFunction.dr_Now_UserProfile("UserID").ToString()
        TB_UserName.Text = PublicFunction.dr_Now_UserProfile("UserName").ToString()
        DTP_Birthday.Value = PublicFunction.string2DateTime_Date(PublicFunction.dr_Now_UserProfile("Birthday").ToString())
        ' A stored Gender of "0" selects male. Any other value, including an empty one, selects
        ' female. Saving writes "0" or "1".
        If PublicFunction.dr_Now_UserProfile("Gender").ToString() = "0" Then
            RB_Male.Checked = True
            RB_Female.Checked = False
        Else
            RB_Male.Checked = False
            RB_Female.Checked = True
        End If
        ' The cm branch shows the stored height with one decimal, and TB_Height1 is set to "0" so
        ' chDBValue_Height still gets a parsable inch value when saving. Any other unit splits the
        ' stored height into feet and inch parts with the chFormValue helpers.
        If My.Settings.Default.SHeightUnit = UnitType.cm Then
            TB_Height.Text = String.Format("{0:F1}", Convert.ToSingle(PublicFunction.dr_Now_UserProfile("Height")))
            TB_Height1.Text = "0"
        Else
            TB_Height.Text = String.Format("{0:F1}", PublicFunction.chFormValue_Height_Feet(Convert.ToSingle(PublicFunction.dr_Now_UserProfile("Height"))))
            TB_Height1.Text = String.Format("{0:F1}", PublicFunction.chFormValue_Height_Inch(Convert.ToSingle(PublicFunction.dr_Now_UserProfile("Height"))))
        End If

        ' Weight is shown as stored when the unit is kg. Otherwise it is converted by
        ' chFormValue_Weight. Both are formatted with one decimal.
        If My.Settings.Default.SWeightUnit = UnitType.kg Then
            TB_Weight.Text = String.Format("{0:F1}", Convert.ToSingle(PublicFunction.dr_Now_UserProfile("Weight")))
        Else
            TB_Weight.Text = String.Format("{0:F1}", PublicFunction.chFormValue_Weight(Convert.ToSingle(PublicFunction.dr_Now_UserProfile("Weight"))))
        End If

        setToolTip()
        ' Added here rather than in the designer. The handler itself removes and re-adds
        ' TB_KeyPress, so the reused editing TextBox never collects duplicate KeyPress
        ' subscriptions.
        AddHandler dataGridView1.EditingControlShowing, AddressOf dataGridView1_EditingControlShowing

    End Sub
    Private Sub setToolTip()
        TT_UserProfile.SetToolTip(PB_Save, MainForm.Default.rm.GetString("Save"))
    End Sub
    ''' <summary>
    ''' Rebuilds the target grid from scratch with four columns: a read-only caption, editable lower
    ''' and upper limits, and a read-only unit. It is called on load and again after a successful
    ''' save, so the grid shows the values just stored.
    ''' </summary>
    Private Sub AdjustObj()
        ' Columns and rows are cleared first, so a repeated call does not stack a second set of
        ' columns.
        dataGridView1.Columns.Clear()

        dataGridView1.Rows.Clear()

        dataGridView1.EditMode = DataGridViewEditMode.EditOnEnter

        Dim myC1 As DataGridViewColumn = New DataGridViewTextBoxColumn()
        myC1.HeaderText = MainForm.Default.rm.GetString("UserProfile_TargetSetting")
        myC1.ReadOnly = True
        myC1.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        dataGridView1.Columns.Add(myC1)

        Dim myC2 As DataGridViewColumn = New DataGridViewTextBoxColumn()
        myC2.HeaderText = MainForm.Default.rm.GetString("UserProfile_Lower")
        myC2.ReadOnly = False
        myC2.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        dataGridView1.Columns.Add(myC2)

        Dim myC3 As DataGridViewColumn = New DataGridViewTextBoxColumn()
        myC3.HeaderText = MainForm.Default.rm.GetString("UserProfile_Upper")
        myC3.ReadOnly = False
        myC3.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        dataGridView1.Columns.Add(myC3)

        Dim myC4 As DataGridViewColumn = New DataGridViewTextBoxColumn()
        myC4.HeaderText = MainForm.Default.rm.GetString("UserProfile_Unit")
        myC4.ReadOnly = True
        myC4.AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
        dataGridView1.Columns.Add(myC4)

        dataGridView1.AutoResizeColumns()
        dataGridView1.RowHeadersVisible = False
        dataGridView1.AllowUserToAddRows = False
        dataGridView1.BackgroundColor = Color.White
        ' The rows are filled before the padding style is applied. AddItems also shrinks the
        ' grid's height to fit the rows it adds.
        Add_Support_TargetSetting()

        Dim CellStyle As DataGridViewCellStyle = New DataGridViewCellStyle()
        CellStyle.Padding = New Padding(5, 0, 0, 0)
        dataGridView1.RowsDefaultCellStyle = CellStyle
    End Sub

#Region " -- Add Support Value utility --"

    ''' <summary>
    ''' Gathers the setting rows from the "MPShow", "BPShow" and "IRTShow" software settings into
    ''' one table, in that order.
    ''' </summary>
    Private Sub Add_Support_TargetSetting()
        Dim TmpDT_BG As DataTable = PublicFunction.getSoftwareSetting("MPShow")
        Dim TmpDT_BP As DataTable = PublicFunction.getSoftwareSetting("BPShow")
        Dim TmpDT_IR As DataTable = PublicFunction.getSoftwareSetting("IRTShow")

        ' The first table is reused as the target, so its rows come first, followed by those of
        ' the other two. Merge appends rows here, since none of the tables is given a primary key
        ' in the code shown.
        TmpDT_BG.Merge(TmpDT_BP)
        TmpDT_BG.Merge(TmpDT_IR)

        AddItems(TmpDT_BG)

    End Sub

    ''' <summary>
    ''' Adds one grid row per setting row. Column 0 shows "Display", and the setting code from
    ''' "Value" is kept as a Tag. Columns 1 and 2 get the lower and upper values from
    ''' getUserProfil_TargerRange, and column 3 gets the unit name from getUserSetting_Unit_Name.
    ''' </summary>
    Private Sub AddItems(ByVal tmp As DataTable)
        dataGridView1.DataSource = Nothing
        dataGridView1.Rows.Clear()
        Dim iRowHeight As Integer = 0
        For Each tmpRow As DataRow In tmp.Rows
            Dim iValue As Integer = Convert.ToInt32(tmpRow("Value").ToString())
            Dim sTmpUnitString As String = PublicFunction.getUserSetting_Unit_Name(iValue)

            dataGridView1.Rows.Add(New String() {tmpRow("Display").ToString()})
            ' The code is kept as a string in the caption cell's Tag. Readers convert it back with
            ' Convert.ToInt32(Tag.ToString()). The code also becomes the Tag of the limit cells,
            ' where it is stored as an Integer.
            dataGridView1.Rows(dataGridView1.Rows.Count - 1).Cells(0).Tag = iValue.ToString()

            '獲取帶單位符號(,),"<",">"的值
            Dim TmpCell As New DataGridViewTextBoxCell
            TmpCell.Value = PublicFunction.getUserProfil_TargerRange(iValue, False)
            ' The row was added with only its caption, so each remaining cell is replaced with a
            ' new text cell carrying its value.
            dataGridView1.Rows(dataGridView1.Rows.Count - 1).Cells(1) = TmpCell
            dataGridView1.Rows(dataGridView1.Rows.Count - 1).Cells(1).Tag = iValue
            ' For codes 1, 2, 18 and 19 to 23, only the lower-limit cell is locked. The
            ' upper-limit cell stays editable.
            Select Case iValue
                Case 1, 18
                    dataGridView1.Rows(dataGridView1.Rows.Count - 1).Cells(1).ReadOnly = True
                Case 19 To 23, 2
                    dataGridView1.Rows(dataGridView1.Rows.Count - 1).Cells(1).ReadOnly = True
            End Select

            Dim TmpCellHigh As New DataGridViewTextBoxCell
            TmpCellHigh.Value = PublicFunction.getUserProfil_TargerRange(iValue, True)
            dataGridView1.Rows(dataGridView1.Rows.Count - 1).Cells(2) = TmpCellHigh
            dataGridView1.Rows(dataGridView1.Rows.Count - 1).Cells(2).Tag = iValue
            Dim TmpCellSign As New DataGridViewTextBoxCell
            TmpCellSign.Value = sTmpUnitString
            dataGridView1.Rows(dataGridView1.Rows.Count - 1).Cells(3) = TmpCellSign

            ' The heights of the added rows are summed so the grid can be shrunk to fit its
            ' content.
            iRowHeight = iRowHeight + dataGridView1.Rows(dataGridView1.Rows.Count - 1).Height
        Next

        ' The grid only ever shrinks, never grows. With a 23-pixel header and five 22-pixel rows
        ' the fit is 23 + 110 + 2 = 135. A 200-pixel grid becomes 135, and a 100-pixel grid is
        ' left as it is.
        If dataGridView1.Height >= dataGridView1.ColumnHeadersHeight + iRowHeight + 2 Then
            dataGridView1.Height = dataGridView1.ColumnHeadersHeight + iRowHeight + 2
        End If
        dataGridView1.AutoResizeColumns()
        dataGridView1.Refresh()
    End Sub
#End Region
    ''' <summary>
    ''' Builds the Name/Value table passed to SaveUserProfile. It holds the fixed profile fields
    ''' first and then, for each grid row, the lower-limit entries followed by the upper-limit
    ''' entries. The validators in PB_Save_Click must have passed first, since every Convert here
    ''' throws on text that does not parse.
    ''' </summary>
    Private Function getUserProfileParameters() As DataTable

        Dim dt_UpdateUserProfile As New DataTable
        dt_UpdateUserProfile.Columns.Add("Name", GetType(System.String))
        dt_UpdateUserProfile.Columns.Add("Value", GetType(System.String))

        ' UserNo is not editable on this form, so it is copied from the loaded profile row.
        dt_UpdateUserProfile.Rows.Add(New Object() {"UserNo", PublicFunction.dr_Now_UserProfile("UserNo").ToString()})

        ' Every value goes in as it is: EditUserProfile passes each one as a parameter.
        dt_UpdateUserProfile.Rows.Add(New Object() {"UserID", Me.TB_UserID.Text.Trim})
        dt_UpdateUserProfile.Rows.Add(New Object() {"UserName", Me.TB_UserName.Text.Trim})
        dt_UpdateUserProfile.Rows.Add(New Object() {"Birthday", PublicFunction.DateTime2String_Date(Me.DTP_Birthday.Value)})
        ' IIf evaluates both branches, which is harmless here because both are constants.
        dt_UpdateUserProfile.Rows.Add(New Object() {"Gender", IIf(Me.RB_Male.Checked = True, "0", "1")})

        Dim fValue As Double = 0
        ' In cm mode TB_Height1 holds "0", so the same call serves both height units and
        ' chDBValue_Height combines the two boxes into the stored value.
        fValue = PublicFunction.chDBValue_Height(Convert.ToSingle(Me.TB_Height.Text), Convert.ToSingle(Me.TB_Height1.Text))
        ' The "F" format with en-US gives two decimals and a dot separator in any UI culture. For
        ' example, 172.5 is written as "172.50".
        dt_UpdateUserProfile.Rows.Add(New Object() {"Height", fValue.ToString("F", CultureInfo.CreateSpecificCulture("en-US"))})

        fValue = PublicFunction.chDBValue_Weight(Convert.ToSingle(Me.TB_Weight.Text))
        dt_UpdateUserProfile.Rows.Add(New Object() {"Weight", fValue.ToString("F", CultureInfo.CreateSpecificCulture("en-US"))})

        For i As Integer = 0 To dataGridView1.Rows.Count - 1

            ' This is the setting code stored in the caption cell's Tag. It decides how many names
            ' the values are written under.
            Dim tmpValue As Integer = Convert.ToInt32(dataGridView1.Rows(i).Cells(0).Tag.ToString())

            '獲取數值時過濾掉單位符號(,),"<",">"
            Dim tmpString As String = PublicFunction.ValueChangeByUnit(Convert.ToInt32(dataGridView1.Rows(i).Cells(1).Tag.ToString()), dataGridView1.Rows(i).Cells(1).Value.ToString())
            ' Any decimal comma left by ValueChangeByUnit becomes a dot, so "5,5" is stored as
            ' "5.5".
            tmpString = tmpString.Replace(","c, "."c)
            ' Codes 0 to 6 each write the same value under three names: the code itself and codes
            ' 3n+16 and 3n+17. For example, code 4 also writes to the names for 28 and 29. One
            ' grid row therefore sets three stored limits.
            If tmpValue = 0 Then
                dt_UpdateUserProfile.Rows.Add(New Object() {PublicFunction.getUserProfileLoAndUp(tmpValue, False), tmpString})
                dt_UpdateUserProfile.Rows.Add(New Object() {PublicFunction.getUserProfileLoAndUp(16, False), tmpString})
                dt_UpdateUserProfile.Rows.Add(New Object() {PublicFunction.getUserProfileLoAndUp(17, False), tmpString})
            ElseIf tmpValue = 1 Then
                dt_UpdateUserProfile.Rows.Add(New Object() {PublicFunction.getUserProfileLoAndUp(tmpValue, False), tmpString})
                dt_UpdateUserProfile.Rows.Add(New Object() {PublicFunction.getUserProfileLoAndUp(19, False), tmpString})
                dt_UpdateUserProfile.Rows.Add(New Object() {PublicFunction.getUserProfileLoAndUp(20, False), tmpString})
            ElseIf tmpValue = 2 Then
                dt_UpdateUserProfile.Rows.Add(New Object() {PublicFunction.getUserProfileLoAndUp(tmpValue, False), tmpString})
                dt_UpdateUserProfile.Rows.Add(New Object() {PublicFunction.getUserProfileLoAndUp(22, False), tmpString})
                dt_UpdateUserProfile.Rows.Add(New Object() {PublicFunction.getUserProfileLoAndUp(23, False), tmpString})
            ElseIf tmpValue = 3 Then
                dt_UpdateUserProfile.Rows.Add(New Object() {PublicFunction.getUserProfileLoAndUp(tmpValue, False), tmpString})
                dt_UpdateUserProfile.Rows.Add(New Object() {PublicFunction.getUserProfileLoAndUp(25, False), tmpString})
                dt_UpdateUserProfile.Rows.Add(New Object() {PublicFunction.getUserProfileLoAndUp(26, False), tmpString})
            ElseIf tmpValue = 4 Then
                dt_UpdateUserProfile.Rows.Add(New Object() {PublicFunction.getUserProfileLoAndUp(tmpValue, False), tmpString})
                dt_UpdateUserProfile.Rows.Add(New Object() {PublicFunction.getUserProfileLoAndUp(28, False), tmpString})
                dt_UpdateUserProfile.Rows.Add(New Object() {PublicFunction.getUserProfileLoAndUp(29, False), tmpString})
            ElseIf tmpValue = 5 Then
                dt_UpdateUserProfile.Rows.Add(New Object() {PublicFunction.getUserProfileLoAndUp(tmpValue, False), tmpString})
                dt_UpdateUserProfile.Rows.Add(New Object() {PublicFunction.getUserProfileLoAndUp(31, False), tmpString})
                dt_UpdateUserProfile.Rows.Add(New Object() {PublicFunction.getUserProfileLoAndUp(32, False), tmpString})
            ElseIf tmpValue = 6 Then
                dt_UpdateUserProfile.Rows.Add(New Object() {PublicFunction.getUserProfileLoAndUp(tmpValue, False), tmpString})
                dt_UpdateUserProfile.Rows.Add(New Object() {PublicFunction.getUserProfileLoAndUp(34, False), tmpString})
                dt_UpdateUserProfile.Rows.Add(New Object() {PublicFunction.getUserProfileLoAndUp(35, False), tmpString})
            Else
                ' Every other code writes a single entry under its own name.
                dt_UpdateUserProfile.Rows.Add(New Object() {PublicFunction.getUserProfileLoAndUp(tmpValue, False), tmpString})
            End If


            '獲取數值時過濾掉單位符號(,),"<",">"
            Dim tmpStringHigh As String = PublicFunction.ValueChangeByUnit(Convert.ToInt32(dataGridView1.Rows(i).Cells(2).Tag.ToString()), dataGridView1.Rows(i).Cells(2).Value.ToString())
            ' The upper limit follows the same code-to-names mapping as the lower limit, but with
            ' the upper-limit names (True).
            tmpStringHigh = tmpStringHigh.Replace(","c, "."c)
            If tmpValue = 0 Then
                dt_UpdateUserProfile.Rows.Add(New Object() {PublicFunction.getUserProfileLoAndUp(tmpValue, True), tmpStringHigh})
                dt_UpdateUserProfile.Rows.Add(New Object() {PublicFunction.getUserProfileLoAndUp(16, True), tmpStringHigh})
                dt_UpdateUserProfile.Rows.Add(New Object() {PublicFunction.getUserProfileLoAndUp(17, True), tmpStringHigh})
            ElseIf tmpValue = 1 Then
                dt_UpdateUserProfile.Rows.Add(New Object() {PublicFunction.getUserProfileLoAndUp(tmpValue, True), tmpStringHigh})
                dt_UpdateUserProfile.Rows.Add(New Object() {PublicFunction.getUserProfileLoAndUp(19, True), tmpStringHigh})
                dt_UpdateUserProfile.Rows.Add(New Object() {PublicFunction.getUserProfileLoAndUp(20, True), tmpStringHigh})
            ElseIf tmpValue = 2 Then
                dt_UpdateUserProfile.Rows.Add(New Object() {PublicFunction.getUserProfileLoAndUp(tmpValue, True), tmpStringHigh})
                dt_UpdateUserProfile.Rows.Add(New Object() {PublicFunction.getUserProfileLoAndUp(22, True), tmpStringHigh})
                dt_UpdateUserProfile.Rows.Add(New Object() {PublicFunction.getUserProfileLoAndUp(23, True), tmpStringHigh})
            ElseIf tmpValue = 3 Then
                dt_UpdateUserProfile.Rows.Add(New Object() {PublicFunction.getUserProfileLoAndUp(tmpValue, True), tmpStringHigh})
                dt_UpdateUserProfile.Rows.Add(New Object() {PublicFunction.getUserProfileLoAndUp(25, True), tmpStringHigh})
                dt_UpdateUserProfile.Rows.Add(New Object() {PublicFunction.getUserProfileLoAndUp(26, True), tmpStringHigh})
            ElseIf tmpValue = 4 Then
                dt_UpdateUserProfile.Rows.Add(New Object() {PublicFunction.getUserProfileLoAndUp(tmpValue, True), tmpStringHigh})
                dt_UpdateUserProfile.Rows.Add(New Object() {PublicFunction.getUserProfileLoAndUp(28, True), tmpStringHigh})
                dt_UpdateUserProfile.Rows.Add(New Object() {PublicFunction.getUserProfileLoAndUp(29, True), tmpStringHigh})
            ElseIf tmpValue = 5 Then
                dt_UpdateUserProfile.Rows.Add(New Object() {PublicFunction.getUserProfileLoAndUp(tmpValue, True), tmpStringHigh})
                dt_UpdateUserProfile.Rows.Add(New Object() {PublicFunction.getUserProfileLoAndUp(31, True), tmpStringHigh})
                dt_UpdateUserProfile.Rows.Add(New Object() {PublicFunction.getUserProfileLoAndUp(32, True), tmpStringHigh})
            ElseIf tmpValue = 6 Then
                dt_UpdateUserProfile.Rows.Add(New Object() {PublicFunction.getUserProfileLoAndUp(tmpValue, True), tmpStringHigh})
                dt_UpdateUserProfile.Rows.Add(New Object() {PublicFunction.getUserProfileLoAndUp(34, True), tmpStringHigh})
                dt_UpdateUserProfile.Rows.Add(New Object() {PublicFunction.getUserProfileLoAndUp(35, True), tmpStringHigh})
            Else
                dt_UpdateUserProfile.Rows.Add(New Object() {PublicFunction.getUserProfileLoAndUp(tmpValue, True), tmpStringHigh})
            End If
        Next

        ' Row order is fixed fields, then each grid row's lower entries, then its upper entries.
        Return dt_UpdateUserProfile
    End Function

#Region "--save userProfile--"

    ''' <summary>
    ''' The three mouse handlers only swap the picture that makes PB_Save look like a button.
    ''' </summary>
    Private Sub PB_Save_MouseEnter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PB_Save.MouseEnter
        PB_Save.Image = My.Resources.Button_Save_Select
    End Sub

    Private Sub PB_Save_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PB_Save.MouseDown
        PB_Save.Image = My.Resources.Button_Save_Enter
    End Sub


    ''' <summary>
    ''' This handler runs after PB_Save_Click. If the click set the flag, the plain image is
    ''' restored and the flag cleared. Otherwise the pointer is still over the button, so the
    ''' selected image is shown.
    ''' </summary>
    Private Sub PB_Save_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PB_Save.MouseUp
        If bIsShowMessageBox Then
            bIsShowMessageBox = False
            PB_Save.Image = My.Resources.Button_Save
            Exit Sub
        Else
            PB_Save.Image = My.Resources.Button_Save_Select
        End If
    End Sub

    Private Sub PB_Save_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PB_Save.MouseLeave
        PB_Save.Image = My.Resources.Button_Save
    End Sub

    ''' <summary>
    ''' Runs the checks in a fixed order and stops at the first failure: grid commit, non-empty ID,
    ''' ID uniqueness, height, inch (Feet_Inch only), weight, lower versus upper limits, then the
    ''' number format of each limit cell. Each exit sets bIsShowMessageBox, and so does the normal
    ''' end.
    ''' </summary>
    Private Sub PB_Save_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PB_Save.Click
        ' Moving the current cell commits any edit in progress and raises CellValidating for it.
        ' If that validation cancels, or the grid has no row 0, the assignment throws and the
        ' catch ends the save silently.
        dataGridView1.Focus()
        Try
            dataGridView1.CurrentCell = dataGridView1.Rows(0).Cells(0)
        Catch
            bIsShowMessageBox = True
            Exit Sub
        End Try
        If Me.TB_UserID.Text.Trim = "" Then
            MessageBox.Show(MainForm.Default.rm.GetString("Msg_NotEmpty"), MainForm.APP_Title)
            bIsShowMessageBox = True
            Exit Sub
        End If

        ' If PublicFunction.checkUserIDExist reports the entered ID as existing, the save stops
        ' with a message.
        If PublicFunction.checkUserIDExist(Me.TB_UserID.Text, False) Then
            MessageBox.Show(MainForm.Default.rm.GetString("Msg_UserIDExist"), MainForm.APP_Title)
            bIsShowMessageBox = True
            Exit Sub
        End If

        If Not Check_Height() Then
            TB_Height.Focus()
            bIsShowMessageBox = True
            Exit Sub
        End If
        ' The inch box is only checked in Feet_Inch mode. In cm mode it holds the "0" written on
        ' load.
        If My.Settings.Default.SHeightUnit = UnitType.Feet_Inch Then
            If Not Check_Inch() Then
                TB_Height1.Focus()
                bIsShowMessageBox = True
                Exit Sub
            End If
        End If

        If Not Check_Weight() Then
            TB_Weight.Focus()
            bIsShowMessageBox = True
            Exit Sub
        End If
        If Not Check_TargetSetting() Then
            bIsShowMessageBox = True
            Exit Sub
        End If

        ' Both limit columns of every row are checked again against the row's code. The first
        ' failing cell is made current so the user lands on it.
        For i As Integer = 0 To dataGridView1.Rows.Count - 1
            For liCol = 1 To 2
                If Not check_intFloat(dataGridView1.Rows(i).Cells(liCol).Value.ToString(), Convert.ToInt32(dataGridView1.Rows(i).Cells(liCol).Tag.ToString())) Then
                    dataGridView1.Focus()
                    dataGridView1.CurrentCell = dataGridView1(liCol, i)
                    bIsShowMessageBox = True
                    Exit Sub

                End If
            Next

        Next

        ' After a successful save, the ID is stored as the current user in My.Settings. AdjustObj
        ' then reloads the grid from the saved settings, and MainForm refreshes the shown user
        ' name.
        If PublicFunction.SaveUserProfile(getUserProfileParameters()) Then
            My.Settings.Default.SUserID = Me.TB_UserID.Text.Trim
            MsgBox(MainForm.Default.rm.GetString("SoftwareSet_SaveOK"), MsgBoxStyle.OkOnly, MainForm.APP_Title)
            AdjustObj()
            MainForm.Default.REflashUserName()

        Else
            MsgBox(MainForm.Default.rm.GetString("SoftwareSet_SaveFail"), MsgBoxStyle.OkOnly, MainForm.APP_Title)
        End If
        ' Reached after both success and failure, so the next MouseUp restores the plain save
        ' image.
        bIsShowMessageBox = True
    End Sub
#End Region

#Region "--check input value--"
    ''' <summary>
    ''' Decides whether a limit value has an allowed number form for setting code iType. If
    ''' IsInteger returns False, the value fails with no message. Otherwise a value accepted by
    ''' checkUnit_Decimal passes, and any other value passes only when isInt comes back True. When
    ''' isInt is False, MSG_Integer is shown.
    ''' </summary>
    Private Function check_intFloat(ByVal sValue As String, ByVal iType As Integer) As Boolean
        Dim bCheckDecimal As Boolean = PublicFunction.checkUnit_Decimal(sValue, iType)
        Dim isInt As Boolean = False
        If PublicFunction.IsInteger(sValue, isInt) Then
            If bCheckDecimal Then
                Return True
            ElseIf Not isInt Then
                MessageBox.Show(MainForm.Default.rm.GetString("MSG_Integer"), MainForm.APP_Title)
                Return False
            Else
                Return True
            End If
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Equal lower and upper limits are allowed. Only a lower limit strictly above the upper one
    ''' fails, and the offending row's lower cell is then made current.
    ''' </summary>
    Private Function Check_TargetSetting() As Boolean
        For i As Integer = 0 To dataGridView1.Rows.Count - 1
            If Convert.ToSingle(dataGridView1.Rows(i).Cells(1).Value.ToString()) > Convert.ToSingle(dataGridView1.Rows(i).Cells(2).Value.ToString()) Then
                MsgBox(MainForm.Default.rm.GetString("MSG_Upper_Lower"), MsgBoxStyle.OkOnly, MainForm.APP_Title)
                dataGridView1.Focus()
                dataGridView1.CurrentCell = dataGridView1.Rows(i).Cells(1)
                Return False
            End If
        Next
        Return True
    End Function
    ''' <summary>
    ''' The brush is built from e.ClipRectangle, so the white-to-SteelBlue gradient spans only the
    ''' area being repainted. The brush is disposed right after use.
    ''' </summary>
    Private Sub TabPage1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles TabPage1.Paint
        'set the background brush for the tab page
        Dim backBrush As Drawing2D.LinearGradientBrush = New Drawing2D.LinearGradientBrush(e.ClipRectangle, Color.White, Color.SteelBlue, Drawing2D.LinearGradientMode.Vertical)
        e.Graphics.FillRectangle(backBrush, e.ClipRectangle)
        backBrush.Dispose()
    End Sub

    ''' <summary>
    ''' Returns the MSG_Upper_Lower text when low is above high, otherwise an empty string. Both
    ''' strings must be convertible by Convert.ToSingle.
    ''' </summary>
    Private Function Compare2Num(ByVal low As String, ByVal high As String) As String
        If Convert.ToSingle(low) > Convert.ToSingle(high) Then
            Return MainForm.Default.rm.GetString("MSG_Upper_Lower")
        End If
        Return ""
    End Function

    ''' <summary>
    ''' Trims TB_Height, rounds it with PublicFunction.Round4To5 and writes the rounded text back,
    ''' so the value saved is the one checked. It then requires the text to parse with invariant
    ''' rules and to lie between 0 and 999.
    ''' </summary>
    Private Function Check_Height() As Boolean
        TB_Height.Text = TB_Height.Text.Trim
        If PublicFunction.IsNumeric(TB_Height.Text) Then
            ' Convert.ToSingle follows the current culture, while the TryParse below uses
            ' invariant rules. Both must accept the text for the check to pass.
            TB_Height.Text = Convert.ToString(PublicFunction.Round4To5(Convert.ToSingle(TB_Height.Text)))
            Dim fValue As Double = 0
            If Not Double.TryParse(TB_Height.Text, NumberStyles.Any, NumberFormatInfo.InvariantInfo, fValue) Then
                MsgBox(MainForm.Default.rm.GetString("MSG_Numeric"), MsgBoxStyle.OkOnly, MainForm.APP_Title)
                Return False
            ElseIf Not PublicFunction.CheckValueRange(TB_Height.Text, 0.0F, 999.0F) Then
                MsgBox(MainForm.Default.rm.GetString("MSG_Value_0To999"), MsgBoxStyle.OkOnly, MainForm.APP_Title)
                Return False
            Else
                Return True
            End If
        Else
            MsgBox(MainForm.Default.rm.GetString("MSG_Numeric"), MsgBoxStyle.OkOnly, MainForm.APP_Title)
            Return False
        End If
    End Function

    ''' <summary>
    ''' Same checks as Check_Height, applied to the inch box TB_Height1. It is only called in
    ''' Feet_Inch mode.
    ''' </summary>
    Private Function Check_Inch() As Boolean
        TB_Height1.Text = TB_Height1.Text.Trim
        If PublicFunction.IsNumeric(TB_Height1.Text) Then
            TB_Height1.Text = Convert.ToString(PublicFunction.Round4To5(Convert.ToSingle(TB_Height1.Text)))
            Dim fValue As Double = 0
            If Not Double.TryParse(TB_Height1.Text, NumberStyles.Any, NumberFormatInfo.InvariantInfo, fValue) Then
                MsgBox(MainForm.Default.rm.GetString("MSG_Numeric"), MsgBoxStyle.OkOnly, MainForm.APP_Title)
                Return False
            ElseIf Not PublicFunction.CheckValueRange(TB_Height1.Text, 0.0F, 999.0F) Then
                MsgBox(MainForm.Default.rm.GetString("MSG_Value_0To999"), MsgBoxStyle.OkOnly, MainForm.APP_Title)
                Return False
            Else
                Return True
            End If
        Else
            MsgBox(MainForm.Default.rm.GetString("MSG_Numeric"), MsgBoxStyle.OkOnly, MainForm.APP_Title)
            Return False
        End If
    End Function

    ''' <summary>
    ''' Same checks as Check_Height, applied to TB_Weight. The 0 to 999 range holds for both kg and
    ''' bounds.
    ''' </summary>
    Private Function Check_Weight() As Boolean
        TB_Weight.Text = TB_Weight.Text.Trim
        If PublicFunction.IsNumeric(TB_Weight.Text) Then
            TB_Weight.Text = Convert.ToString(PublicFunction.Round4To5(Convert.ToSingle(TB_Weight.Text)))
            Dim fValue As Double = 0
            If Not Double.TryParse(TB_Weight.Text, NumberStyles.Any, NumberFormatInfo.InvariantInfo, fValue) Then
                MsgBox(MainForm.Default.rm.GetString("MSG_Numeric"), MsgBoxStyle.OkOnly, MainForm.APP_Title)
                Return False
            ElseIf Not PublicFunction.CheckValueRange(TB_Weight.Text, 0.0F, 999.0F) Then
                MsgBox(MainForm.Default.rm.GetString("MSG_Value_0To999"), MsgBoxStyle.OkOnly, MainForm.APP_Title)
                Return False
            Else
                Return True
            End If
        Else
            MsgBox(MainForm.Default.rm.GetString("MSG_Numeric"), MsgBoxStyle.OkOnly, MainForm.APP_Title)
            Return False
        End If
    End Function

    ''' <summary>
    ''' Checks a lower or upper limit as the user leaves the cell. The value must be numeric and in
    ''' range for its row's code, must have an allowed number form, and must not cross the other
    ''' limit of the same row. Each failure shows its own message and keeps the old value.
    ''' </summary>
    Private Sub dataGridView1_CellValidating(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellValidatingEventArgs) _
   Handles dataGridView1.CellValidating

        ' Only validate the lower and upper limit columns.
        ' All other cells we let go, so exit
        ' the sub without validating any further.
        If e.ColumnIndex <> 1 AndAlso e.ColumnIndex <> 2 Then
            Exit Sub
        End If

        ' We'll start by assuming everything is fine.
        Dim ok As Boolean = True

        ' Check if any data exists in the grid first.
        ' Exit if there's no row count.
        If dataGridView1.Rows.Count <= 0 Then
            Exit Sub
        End If
        ' FormattedValue is the text being committed, not the cell's current Value. That is why
        ' the opposite limit is read from the other cell's Value.
        Dim str As String = e.FormattedValue.ToString.Trim()

        Dim fValue As Double = 0
        If PublicFunction.IsNumeric(str) Then
            If Not Double.TryParse(str, NumberStyles.Any, NumberFormatInfo.InvariantInfo, fValue) Then
                MessageBox.Show(MainForm.Default.rm.GetString("MSG_Numeric"), MainForm.APP_Title)
                ok = False
            End If
            If ok Then
                ' Codes 0, 15, 16 and 17 are checked through CheckTypeAndRange, which also fills
                ' sMaxValue for the message. All other codes use the fixed 0 to 999 range.
                Select Case Convert.ToInt32(dataGridView1(0, e.RowIndex).Tag.ToString)
                    Case 0, 15, 16, 17
                        Dim sMaxValue As String = String.Empty
                        If Not PublicFunction.CheckTypeAndRange(Convert.ToInt32(dataGridView1(0, e.RowIndex).Tag.ToString), str, 0.0F, 255.0F, sMaxValue) Then
                            ' The range message is a template. "(XxX)" becomes 0 and "(YyY)"
                            ' becomes the maximum returned by CheckTypeAndRange.
                            MessageBox.Show(MainForm.Default.rm.GetString("MSG_Value_x2y").Replace("(XxX)", "0").Replace("(YyY)", sMaxValue), MainForm.APP_Title)
                            ok = False
                        End If
                    Case Else
                        If Not PublicFunction.CheckValueRange(str, 0.0F, 999.0F) Then
                            MessageBox.Show(MainForm.Default.rm.GetString("MSG_Value_0To999"), MainForm.APP_Title)
                            ok = False
                        End If
                End Select
            End If
            ' The format check only runs after the range check passes, so at most one message is
            ' shown per failure.
            If ok AndAlso Not check_intFloat(str, Convert.ToInt32(dataGridView1(0, e.RowIndex).Tag.ToString)) Then
                ok = False
            End If
        Else
            MessageBox.Show(MainForm.Default.rm.GetString("MSG_Numeric"), MainForm.APP_Title)
            ok = False
        End If
        ' We'll now check that the lower limit
        ' is not above the upper limit.
        If ok Then
            ' Only the edited side is new, so it is compared against the stored value of the other
            ' limit in the same row.
            If e.ColumnIndex = 1 Then
                'look after High
                If Convert.ToSingle(str) > Convert.ToSingle(dataGridView1.Rows(e.RowIndex).Cells(2).Value.ToString) Then
                    ok = False
                End If
            Else
                'look after Low
                If Convert.ToSingle(dataGridView1.Rows(e.RowIndex).Cells(1).Value.ToString) > Convert.ToSingle(str) Then
                    ok = False
                End If
            End If
            If Not ok Then
                MsgBox(MainForm.Default.rm.GetString("MSG_Upper_Lower"), MsgBoxStyle.OkOnly, MainForm.APP_Title)
            End If
        End If

        ' If ok is still true, we'll assume then that the given
        ' input for the cell is indeed valid. If ok is false
        ' an error occured. In this case,
        ' 1. Cancel the cell leave event.
        ' 2. Cancel the current grid cell entry.
        If Not ok Then
            ' Cancel keeps focus in the cell, and CancelEdit puts the previous value back, so the
            ' grid never holds a value that failed these checks.
            e.Cancel = True
            dataGridView1.CancelEdit()
        End If
    End Sub

    ''' <summary>
    ''' Used for the height and weight boxes and, through dataGridView1_EditingControlShowing, for
    ''' the grid's cell editor. It lets through control keys, digits, '.' and ','. Every other typed
    ''' character is swallowed by setting Handled.
    ''' </summary>
    Private Sub TB_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TB_Height.KeyPress, TB_Height1.KeyPress, TB_Weight.KeyPress
        If Not Char.IsControl(e.KeyChar) AndAlso Not Char.IsDigit(e.KeyChar) AndAlso e.KeyChar <> "."c AndAlso e.KeyChar <> ","c AndAlso e.KeyChar <> ChrW(Keys.Back) Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' The grid reuses one TextBox for editing. Removing the handler before adding it keeps exactly
    ''' one TB_KeyPress subscription however often editing starts.
    ''' </summary>
    Private Sub dataGridView1_EditingControlShowing(ByVal sender As Object, ByVal e As DataGridViewEditingControlShowingEventArgs)
        If TypeOf e.Control Is TextBox Then
            RemoveHandler CType(e.Control, TextBox).KeyPress, AddressOf TB_KeyPress
            AddHandler CType(e.Control, TextBox).KeyPress, AddressOf TB_KeyPress
        End If
    End Sub

#End Region

End Class
