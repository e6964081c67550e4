''' <summary>
''' Lets the user view and save software settings: language, height unit, weight unit and, for
''' database version 108 or later, date format in DGV_personal; one unit per measure type in
''' dataGridView1; and meter settings in a UC_Meter control. getComboData builds both grids from
''' My.Settings and PublicFunction tables, and AddItems fills the unit rows. findUnit and
''' Unit_CellFormatting map between unit codes and shown names. On save, getUserProfileParameters
''' reads the grids by row position and Tag and merges in the meter control's parameters.
''' PB_Save_Click then stores the result with PublicFunction.SaveUserProfile, copies it into
''' My.Settings, switches the language resource and rebuilds the controls, so the rows read on save
''' must be built in the same order and under the same version test as in getComboData.
''' </summary>
Public Class SoftwareSet

    ''' <summary>
    ''' The meter control currently on the form. getUserProfileParameters and PB_Save_Click read it,
    ''' and reload_UCMeter replaces it.
    ''' </summary>
    Private uc_Meter As UC_Meter


    Public Sub New()

        ' 設計工具需要此呼叫。
        InitializeComponent()

        ' 在 InitializeComponent() 呼叫之後加入任何初始設定。

    End Sub

#Region "Item"
    ''' <summary>
    ''' The old meter control is removed and disposed before a new one is added, so reloads do not
    ''' stack controls.
    ''' </summary>
    Private Sub reload_UCMeter()
        Me.Controls.Remove(uc_Meter)
        If uc_Meter IsNot Nothing Then uc_Meter.Dispose()
        ' A new instance is created on every call, so after a save the control is built again
        ' under the newly applied language resource.
        uc_Meter = New UC_Meter(True, Color.White, UC_Step12.setMode.softsetting)
        uc_Meter.Location = New Point(14, 4)
        uc_Meter.Size = New Size(358, 555)
        Me.Controls.Add(uc_Meter)
    End Sub

    ''' <summary>
    ''' label1 is cleared first because getComboData only writes it when the date-format row exists
    ''' and the saved format is found. Otherwise the label would keep stale text.
    ''' </summary>
    Private Sub SoftwareSet_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        label1.Text = "" '軟設日期格式顯示用
        reload_UCMeter()
        getComboData()
        setToolTip()
    End Sub

    ''' <summary>
    ''' Re-run after each save, because the tooltip text comes from the resource manager and the
    ''' language may just have changed.
    ''' </summary>
    Private Sub setToolTip()
        TT_SoftwareSet.SetToolTip(PB_Save, MainForm.Default.rm.GetString("Save"))
    End Sub

    ''' <summary>
    ''' Adds one row to dataGridView1 for each measure type in DT_tmp, which must have "Display" and
    ''' "Value" columns. Column 0 shows the type name and carries the type in its Tag. Column 1 gets
    ''' a combo cell of that type's supported units, preset from My.Settings. The grid height is
    ''' then set to fit all added rows exactly.
    ''' </summary>
    Private Sub AddItems(ByVal DT_tmp As DataTable)
        ' The Graphics object is used only to measure item text for the drop-down widths, and it
        ' is disposed after the loop.
        Dim myGraphics As Graphics = Me.CreateGraphics()
        Dim iRowsHeight As Integer = 0
        For Each dr As DataRow In DT_tmp.Rows
            ' The type's code is read from the Value column as an integer; a non-numeric value
            ' throws here, before the Try below.
            Dim DT_Unit As DataTable = PublicFunction.getSoftwareSettingSupportUnit(Convert.ToInt32(dr("Value").ToString()))
            ' A type with no supported units gets no row; the loop goes on with the next type.
            If DT_Unit.Rows.Count = 0 Then Continue For
            For i As Integer = 0 To DT_Unit.Rows.Count - 1
                ' A leading space is added to every unit name before the table is bound, so each
                ' name in the drop-down and in the cell starts with a space.
                DT_Unit.Rows(i)("Display") = " " & DT_Unit.Rows(i)("Display")
            Next
            dataGridView1.Rows.Add(New String() {dr("Display").ToString()})
            ' findNowUnit later finds this row by this Tag, so the Tag must stay the measure
            ' type's numeric code as a string.
            dataGridView1.Rows(dataGridView1.Rows.Count - 1).Cells(0).Tag = dr("Value").ToString
            Dim cmbCell As DataGridViewComboBoxCell = New DataGridViewComboBoxCell()
            cmbCell.DataSource = Nothing
            cmbCell.Items.Clear()
            cmbCell.MaxDropDownItems = 4
            ' Stays empty for any measure type not listed below or when the lookup fails, which
            ' leaves the combo cell with no selection.
            Dim tmp_value As String = String.Empty
            ' Any exception while reading the setting is swallowed, so one bad type still gets a
            ' row, just without a preset unit.
            Try
                Dim tmp_iValue As Integer = Convert.ToInt32(dr("Value").ToString())
                Select Case tmp_iValue
                    Case GetDBData.MeasureType.Unit_Gloc '用ValueMember的Value塞入default值，後續SoftwareSet_Load可拿到已用單位
                        tmp_iValue = My.Settings.Default.GlucoseUnit : tmp_value = tmp_iValue.ToString
                    Case GetDBData.MeasureType.Unit_Keto
                        tmp_iValue = My.Settings.Default.KetoneUnit : tmp_value = tmp_iValue.ToString
                    Case GetDBData.MeasureType.Unit_CHOL
                        tmp_iValue = My.Settings.Default.CHOLUnit : tmp_value = tmp_iValue.ToString
                    Case GetDBData.MeasureType.Unit_UA
                        tmp_iValue = My.Settings.Default.UAUnit : tmp_value = tmp_iValue.ToString
                    Case GetDBData.MeasureType.Unit_Lactate
                        tmp_iValue = My.Settings.Default.LactateUnit : tmp_value = tmp_iValue.ToString
                    Case GetDBData.MeasureType.Unit_Hb
                        tmp_iValue = My.Settings.Default.HbUnit : tmp_value = tmp_iValue.ToString
                    Case GetDBData.MeasureType.Unit_HbA1c
                        tmp_iValue = My.Settings.Default.HCTUnit : tmp_value = tmp_iValue.ToString
                    Case GetDBData.MeasureType.Unit_SBP
                        tmp_iValue = My.Settings.Default.SBPUnit : tmp_value = tmp_iValue.ToString
                    Case GetDBData.MeasureType.Unit_Thermo
                        tmp_iValue = My.Settings.Default.SThermoUnit : tmp_value = tmp_iValue.ToString
                End Select
            Catch
            End Try

            cmbCell.DataSource = DT_Unit
            cmbCell.DisplayMember = "Display"
            cmbCell.ValueMember = "Value"
            cmbCell.DisplayStyle = DataGridViewComboBoxDisplayStyle.ComboBox
            ' The width is computed from DGV_personal's unit column and font, measured against
            ' this cell's unit names.
            cmbCell.DropDownWidth = PublicFunction.getComboboxDropDownWidth(DGV_personal.Columns(1).Width, CType(cmbCell.DataSource, DataTable), cmbCell.DisplayMember, myGraphics, DGV_personal.Font)
            dataGridView1.Rows(dataGridView1.Rows.Count - 1).Cells(1) = cmbCell
            ' The cell value is the unit code (ValueMember), not its name; Unit_CellFormatting
            ' turns it into the name when the cell is painted.
            dataGridView1.Rows(dataGridView1.Rows.Count - 1).Cells(1).Value = tmp_value
            dataGridView1.Rows(dataGridView1.Rows.Count - 1).Cells(0).Style.Padding = New Padding(5, 0, 0, 0)
            iRowsHeight += dataGridView1.Rows(dataGridView1.Rows.Count - 1).Height
        Next
        ' Header height plus the summed row heights plus 2, so the grid shows every row without a
        ' scroll bar; with no rows added it shrinks to the header alone.
        dataGridView1.Height = dataGridView1.ColumnHeadersHeight + iRowsHeight + 2
        myGraphics.Dispose()

    End Sub

    ''' <summary>
    ''' Rebuilds both grids from scratch, clearing columns and rows first, so it can run again after
    ''' a save without duplicating anything.
    ''' </summary>
    Private Sub getComboData()

        Dim myGraphics As Graphics = Me.CreateGraphics()

        DGV_personal.Columns.Clear()
        DGV_personal.Rows.Clear()
        ' EditOnEnter opens the combo editor as soon as a cell is entered, which is what raises
        ' DGV_personal_EditingControlShowing.
        DGV_personal.EditMode = DataGridViewEditMode.EditOnEnter
        Dim dgvtxtcolEN As DataGridViewColumn = New DataGridViewTextBoxColumn()
        dgvtxtcolEN.HeaderText = "Unit_item"
        dgvtxtcolEN.ReadOnly = True
        dgvtxtcolEN.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        DGV_personal.Columns.Add(dgvtxtcolEN)
        Dim dgvtxtcol As DataGridViewColumn = New DataGridViewComboBoxColumn()
        dgvtxtcol.HeaderText = MainForm.Default.rm.GetString("UserProfile_Unit")
        dgvtxtcol.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        DGV_personal.Columns.Add(dgvtxtcol)
        DGV_personal.Columns(0).FillWeight = 100
        DGV_personal.Columns(1).FillWeight = 70
        DGV_personal.ColumnHeadersVisible = False
        DGV_personal.RowHeadersVisible = False
        DGV_personal.AllowUserToAddRows = False
        DGV_personal.DataSource = Nothing
        DGV_personal.Rows.Clear()


        '語系
        DGV_personal.Rows.Add(New String() {MainForm.Default.rm.GetString("SoftwareSet_Lang")})
        ' getUserProfileParameters reads these rows by index (0 language, 1 height, 2 weight, 3
        ' date format), not by Tag, so the order they are added in must not change.
        DGV_personal.Rows(DGV_personal.Rows.Count - 1).Cells(0).Tag = "Lang"

        Dim cmbCell As DataGridViewComboBoxCell = New DataGridViewComboBoxCell()
        cmbCell.DataSource = Nothing
        cmbCell.Items.Clear()
        cmbCell.MaxDropDownItems = 4
        ' Language choices: the shown name comes from the "LanguageName_" resource plus each
        ' language's LangResName, and the value is its AutoNo, which is compared with the saved
        ' SLang.
        Dim tmd As DataTable = New DataTable()
        tmd.Columns.Add("Name", GetType(String))
        tmd.Columns.Add("Value", GetType(String))

        For Each dr As DataRow In PublicFunction.dt_Lang.Rows
            tmd.Rows.Add(MainForm.Default.rm.GetString("LanguageName_" & dr("LangResName").ToString()), dr("AutoNo").ToString())
        Next

        cmbCell.DataSource = tmd
        cmbCell.DisplayMember = "Name"
        cmbCell.ValueMember = "Value"
        cmbCell.DisplayStyle = DataGridViewComboBoxDisplayStyle.ComboBox
        cmbCell.DropDownWidth = PublicFunction.getComboboxDropDownWidth(DGV_personal.Columns(1).Width, CType(cmbCell.DataSource, DataTable), cmbCell.DisplayMember, myGraphics, DGV_personal.Font)
        DGV_personal.Rows(DGV_personal.Rows.Count - 1).Cells(1) = cmbCell
        DGV_personal.Rows(DGV_personal.Rows.Count - 1).Cells(1).Value = My.Settings.Default.SLang.ToString

        '身高unit
        DGV_personal.Rows.Add(New String() {MainForm.Default.rm.GetString("HeightUnit")})
        ' Height units come from the same support-unit lookup that AddItems uses, with the grid
        ' cell holding the code from SHeightUnit.
        DGV_personal.Rows(DGV_personal.Rows.Count - 1).Cells(0).Tag = "Height"
        Dim cmbCell_Height As DataGridViewComboBoxCell = New DataGridViewComboBoxCell()
        cmbCell_Height.DataSource = Nothing
        cmbCell_Height.Items.Clear()
        cmbCell_Height.MaxDropDownItems = 4
        cmbCell_Height.DataSource = PublicFunction.getSoftwareSettingSupportUnit(GetDBData.MeasureType.HeightUnit)
        cmbCell_Height.DisplayMember = "Display"
        cmbCell_Height.ValueMember = "Value"
        cmbCell_Height.DisplayStyle = DataGridViewComboBoxDisplayStyle.ComboBox
        cmbCell_Height.DropDownWidth = PublicFunction.getComboboxDropDownWidth(DGV_personal.Columns(1).Width, CType(cmbCell_Height.DataSource, DataTable), cmbCell_Height.DisplayMember, myGraphics, DGV_personal.Font)
        DGV_personal.Rows(DGV_personal.Rows.Count - 1).Cells(1) = cmbCell_Height
        DGV_personal.Rows(DGV_personal.Rows.Count - 1).Cells(1).Value = My.Settings.Default.SHeightUnit.ToString

        '體重unit
        DGV_personal.Rows.Add(New String() {MainForm.Default.rm.GetString("WeightUnit")})
        ' Weight units are set up the same way as the height row, preset from SWeightUnit.
        DGV_personal.Rows(DGV_personal.Rows.Count - 1).Cells(0).Tag = "Weight"
        Dim cmbCell_Weight As DataGridViewComboBoxCell = New DataGridViewComboBoxCell()
        cmbCell_Weight.DataSource = Nothing
        cmbCell_Weight.Items.Clear()
        cmbCell_Weight.MaxDropDownItems = 4
        cmbCell_Weight.DataSource = PublicFunction.getSoftwareSettingSupportUnit(GetDBData.MeasureType.WeightUnit)
        cmbCell_Weight.DisplayMember = "Display"
        cmbCell_Weight.ValueMember = "Value"
        cmbCell_Weight.DisplayStyle = DataGridViewComboBoxDisplayStyle.ComboBox
        cmbCell_Weight.DropDownWidth = PublicFunction.getComboboxDropDownWidth(DGV_personal.Columns(1).Width, CType(cmbCell_Weight.DataSource, DataTable), cmbCell_Weight.DisplayMember, myGraphics, DGV_personal.Font)
        DGV_personal.Rows(DGV_personal.Rows.Count - 1).Cells(1) = cmbCell_Weight
        DGV_personal.Rows(DGV_personal.Rows.Count - 1).Cells(1).Value = My.Settings.Default.SWeightUnit.ToString

        ' A fixed height for the three rows above; the optional date-format row adds 23 below.
        DGV_personal.Height = 76

        '日期格式
        If Convert.ToInt32(PublicFunction.dt_SoftSetting.Rows(0)("DBVersion")) >= 108 Then
            ' The date-format row exists only when the stored database version is 108 or more.
            ' getUserProfileParameters repeats the same test before reading row 3.
            DGV_personal.Rows.Add(New String() {MainForm.Default.rm.GetString("UserProfile_DateFormat")})
            DGV_personal.Rows(DGV_personal.Rows.Count - 1).Cells(0).Tag = "Date_Format"
            Dim cmbCell_DateFormat As DataGridViewComboBoxCell = New DataGridViewComboBoxCell()
            cmbCell_DateFormat.DataSource = Nothing
            cmbCell_DateFormat.Items.Clear()
            cmbCell_DateFormat.MaxDropDownItems = 4
            Dim dt_Date_Format As DataTable = PublicFunction.getSoftwareSettingSupportUnit(GetDBData.MeasureType.Date_Format)
            cmbCell_DateFormat.DataSource = dt_Date_Format
            cmbCell_DateFormat.DisplayMember = "Display"
            cmbCell_DateFormat.ValueMember = "Value"
            cmbCell_DateFormat.DisplayStyle = DataGridViewComboBoxDisplayStyle.ComboBox
            cmbCell_DateFormat.DropDownWidth = PublicFunction.getComboboxDropDownWidth(DGV_personal.Columns(1).Width, CType(cmbCell_DateFormat.DataSource, DataTable), cmbCell_DateFormat.DisplayMember, myGraphics, DGV_personal.Font)
            DGV_personal.Rows(DGV_personal.Rows.Count - 1).Cells(1) = cmbCell_DateFormat
            DGV_personal.Rows(DGV_personal.Rows.Count - 1).Cells(1).Value = My.Settings.Default.DateFormat.ToString

            DGV_personal.Height += 23

            ' label1 is moved to 5 pixels below the grid's new bottom edge, after the height has
            ' grown for this row.
            label1.Location = New Point(label1.Location.X, DGV_personal.Location.Y + DGV_personal.Size.Height + 5)
            ' Finds the display pattern of the saved date format and shows today's date in it as a
            ' preview; if no pattern matches, label1 stays empty.
            For i As Integer = 0 To dt_Date_Format.Rows.Count - 1
                If dt_Date_Format.Rows(i)("Value").ToString() = My.Settings.Default.DateFormat.ToString() Then
                    label1.Text = PublicFunction.DateFormat(PublicFunction.DateTime2String_Date(Date.Now), dt_Date_Format.Rows(i)("Display").ToString())
                    Exit For
                End If
            Next

        End If


        ' dataGridView1 starts with a text column and a combo column; AddItems then replaces each
        ' row's unit cell with its own combo cell.
        dataGridView1.Columns.Clear()
        dataGridView1.DataSource = Nothing
        dataGridView1.Rows.Clear()
        Dim dgvtxtcol1 As DataGridViewColumn = New DataGridViewTextBoxColumn()
        dgvtxtcol1.HeaderText = MainForm.Default.rm.GetString("Parameter_Type")
        dgvtxtcol1.ReadOnly = True
        dgvtxtcol1.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        dataGridView1.Columns.Add(dgvtxtcol1)
        Dim dgvtxtcol2 As DataGridViewColumn = New DataGridViewComboBoxColumn()
        dgvtxtcol2.HeaderText = MainForm.Default.rm.GetString("UserProfile_Unit")
        dgvtxtcol2.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        dataGridView1.Columns.Add(dgvtxtcol2)
        dataGridView1.Columns(0).FillWeight = 100
        dataGridView1.Columns(1).FillWeight = 70
        dataGridView1.RowHeadersVisible = False
        dataGridView1.AllowUserToAddRows = False
        Dim dt_Unit As DataTable = Nothing
        Dim tmp_Column As String = String.Empty
        ' Pass 0 reads MPShow, pass 1 BPShow and pass 2 IRTShow from the first software-setting
        ' row; each is a bit mask of the measure types to list.
        For i As Integer = 0 To 2
            Select Case (i)
                Case 0
                    tmp_Column = "MPShow"
                Case 1
                    tmp_Column = "BPShow"
                Case 2
                    tmp_Column = "IRTShow"
            End Select
            Select Case (i)
                Case 0
                    tmp_Column = "MPShow"
                Case 1
                    tmp_Column = "BPShow"
                Case 2
                    tmp_Column = "IRTShow"
            End Select

            Dim tmp_dt_Unit As DataTable = New DataTable
            Dim count As Integer = 0
            ' The mask is turned into a binary string and read from its last character, with count
            ' as the bit position. For example, 6 becomes "110": position 0 is skipped, and
            ' positions 1 and 2 are looked up with DB2LocalResource.
            Dim totalStr As String = Convert.ToString(Convert.ToInt32(PublicFunction.dt_SoftSetting.Rows(0)(tmp_Column).ToString()), 2)
            tmp_dt_Unit.Columns.Add("Display", GetType(String))
            tmp_dt_Unit.Columns.Add("Value", GetType(String))
            Do While (totalStr.Length > 0)

                If (totalStr.Substring(totalStr.Length - 1, 1) = "1") Then
                    Dim tmp_dr As DataRow
                    tmp_dr = tmp_dt_Unit.NewRow()
                    Dim Meter_Measure_tmp As GetDBData.Meter_Measure = PublicFunction.DB2LocalResource(tmp_Column, count)
                    ' A bit whose lookup gives no name adds nothing, so set bits can map to no
                    ' row.
                    If Not Meter_Measure_tmp.Name Is Nothing AndAlso Meter_Measure_tmp.Name <> String.Empty Then
                        tmp_dr("Display") = Meter_Measure_tmp.Name
                        tmp_dr("Value") = CInt(Meter_Measure_tmp.measureType)
                        tmp_dt_Unit.Rows.Add(tmp_dr)
                    End If
                End If
                ' Dropping the last character moves to the next higher bit; the loop ends when the
                ' string is empty.
                totalStr = totalStr.Substring(0, totalStr.Length - 1)
                count = count + 1
            Loop
            ' The first pass's table becomes the result and the later ones are merged into it. The
            ' tables have no key, so their rows are appended in MP, BP, IRT order.
            If i = 0 Then
                dt_Unit = tmp_dt_Unit
            Else
                dt_Unit.Merge(tmp_dt_Unit)
            End If
        Next
        AddItems(dt_Unit)
        myGraphics.Dispose()

    End Sub
    ''' <summary>
    ''' Fills dataGridView1 with the unit rows PublicFunction.getMeterUnitShow returns for the given
    ''' meter ID. Both columns start as text columns, and AddItems swaps combo cells into column 1
    ''' row by row.
    ''' </summary>
    Private Sub getMeterUnit(ByVal sSeleMeterID As String, ByVal bMultiUser As Boolean)
        dataGridView1.Columns.Clear()
        dataGridView1.DataSource = Nothing
        dataGridView1.Rows.Clear()
        Dim dgvtxtcol0 As DataGridViewColumn = New DataGridViewTextBoxColumn()
        dgvtxtcol0.HeaderText = "Unit_item"
        dgvtxtcol0.ReadOnly = True
        dgvtxtcol0.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        dataGridView1.Columns.Add(dgvtxtcol0)
        Dim dgvtxtcol As DataGridViewColumn = New DataGridViewTextBoxColumn()
        dgvtxtcol.HeaderText = MainForm.Default.rm.GetString("UserProfile_Unit")
        dgvtxtcol.AutoSizeMode = DataGridViewAutoSizeColumnMode.DisplayedCells
        dataGridView1.Columns.Add(dgvtxtcol)
        dataGridView1.AutoResizeColumns()
        dataGridView1.RowHeadersVisible = False
        dataGridView1.AllowUserToAddRows = False
        Dim dt_Unit As DataTable = PublicFunction.getMeterUnitShow(sSeleMeterID)
        AddItems(dt_Unit)
    End Sub
    ''' <summary>
    ''' Returns the two connection choices, wired as "1" and wireless as "2", with localized names.
    ''' Its name column is spelled "Dispaly", so a combo bound to it must use that spelling as its
    ''' DisplayMember.
    ''' </summary>
    Private Function getConway() As DataTable
        '連線方式
        Dim dt As DataTable = New DataTable
        dt.Columns.Add("Dispaly", GetType(String))
        dt.Columns.Add("Value", GetType(String))
        dt.Rows.Add(MainForm.Default.rm.GetString("Conway_Wired"), "1")
        dt.Rows.Add(MainForm.Default.rm.GetString("Conway_Wireless"), "2")
        Return dt
    End Function
    ''' <summary>
    ''' Collects everything to save as Name/Value rows: user number, the DGV_personal choices by row
    ''' index, one row for each unit found in dataGridView1, then the rows from
    ''' uc_Meter.getParameter. It returns Nothing when the meter control gives Nothing, and
    ''' PB_Save_Click takes that as a reason not to save.
    ''' </summary>
    Private Function getUserProfileParameters() As DataTable
        Dim dt_Profile_save As New DataTable
        dt_Profile_save.Columns.Add("Name", GetType(String))
        dt_Profile_save.Columns.Add("Value", GetType(String))
        dt_Profile_save.Rows.Add(New Object() {"UserNo", PublicFunction.dr_Now_UserProfile("UserNo")})
        ' findUnit with toName False turns a cell that holds a shown name back into its code, so
        ' the saved value is always the code when a match exists.
        dt_Profile_save.Rows.Add(New Object() {"LanguageNo", findUnit(DGV_personal.Rows(0).Cells(1), DGV_personal.Rows(0).Cells(1).Value, False).ToString()})
        dt_Profile_save.Rows.Add(New Object() {"HeightUnit", findUnit(DGV_personal.Rows(1).Cells(1), DGV_personal.Rows(1).Cells(1).Value, False).ToString()})
        dt_Profile_save.Rows.Add(New Object() {"WeightUnit", findUnit(DGV_personal.Rows(2).Cells(1), DGV_personal.Rows(2).Cells(1).Value, False).ToString()})
        If Convert.ToInt32(PublicFunction.dt_SoftSetting.Rows(0)("DBVersion")) >= 108 Then
            dt_Profile_save.Rows.Add(New Object() {"Date_Format", findUnit(DGV_personal.Rows(3).Cells(1), DGV_personal.Rows(3).Cells(1).Value, False).ToString()})
        End If
        ' The index i is compared with the row Tags set by AddItems, so the name at position i is
        ' saved for the row tagged with code i. Codes that have no row give "-1" and are left out.
        For i As Integer = 0 To 8
            Dim tmp_str As String = String.Empty
            Select Case (i)
                Case 0
                    tmp_str = "GlucoseUnit"
                Case 1
                    tmp_str = "KetoneUnit"
                Case 2
                    tmp_str = "CHOLUnit"
                Case 3
                    tmp_str = "UAUnit"
                Case 4
                    tmp_str = "LactateUnit"
                Case 5
                    tmp_str = "HbUnit"
                Case 6
                    tmp_str = "HCTUnit"
                Case 7
                    tmp_str = "BPUnit"
                Case 8
                    tmp_str = "IrtUnit"
            End Select
            Dim tmp_nowUnit As String = findNowUnit(i)
            If tmp_nowUnit <> "-1" Then
                dt_Profile_save.Rows.Add(New Object() {tmp_str, tmp_nowUnit})
            End If
        Next
        ' Rows from the meter control are appended through Merge; PB_Save_Click matches names such
        ' as MeterNo, ConWay and MeterComPort, which are not added in this method.
        Dim dt_Meter As DataTable = uc_Meter.getParameter
        If dt_Meter Is Nothing Then Return Nothing
        dt_Profile_save.Merge(dt_Meter)
        Return dt_Profile_save
    End Function

    ''' <summary>
    ''' Returns the selected unit value of the row whose Tag equals iMeasureType, or "-1" if no row has it.
    ''' </summary>
    Private Function findNowUnit(ByVal iMeasureType As Integer) As String
        ' Only the first row with a matching Tag counts. Every row's Tag is read, so each row in
        ' dataGridView1 needs one, as AddItems sets.
        Dim returnStr As String = "-1"
        For count As Integer = 0 To dataGridView1.Rows.Count - 1
            If dataGridView1.Rows(count).Cells(0).Tag.ToString() = iMeasureType.ToString() Then
                returnStr = findUnit(dataGridView1.Rows(count).Cells(1), dataGridView1.Rows(count).Cells(1).Value, False).ToString()
                Exit For
            End If
        Next
        Return returnStr
    End Function

    ''' <summary>
    ''' Under Mono a combo cell shows its Value as it is and, once changed, holds the chosen name: so
    ''' a code is shown as its name (toName) and a name is read back as its code. Anything else, as
    ''' everything on .NET, is returned as it is.
    ''' </summary>
    Private Function findUnit(ByVal cell As DataGridViewCell, ByVal value As Object, ByVal toName As Boolean) As Object
        ' Plain text cells, and combo cells with no bound table, pass the value through unchanged.
        Dim cmbCell As DataGridViewComboBoxCell = TryCast(cell, DataGridViewComboBoxCell)
        If cmbCell Is Nothing OrElse cmbCell.DataSource Is Nothing Then Return value
        ' Example: for a row with Display "A" and Value "2", toName True maps "2" to "A", and
        ' toName False maps "A" to "2". A value that matches nothing in the asked direction is
        ' returned as it is.
        For Each dr As DataRow In CType(cmbCell.DataSource, DataTable).Rows
            If toName AndAlso dr(cmbCell.ValueMember).ToString() = Convert.ToString(value) Then Return dr(cmbCell.DisplayMember)
            If Not toName AndAlso dr(cmbCell.DisplayMember).ToString() = Convert.ToString(value) Then Return dr(cmbCell.ValueMember)
        Next
        Return value
    End Function

    ''' <summary>
    ''' Handles both grids: for any data row's unit cell, the shown text becomes the unit name for
    ''' the stored code; header rows and column 0 are left alone.
    ''' </summary>
    Private Sub Unit_CellFormatting(ByVal sender As Object, ByVal e As DataGridViewCellFormattingEventArgs) Handles DGV_personal.CellFormatting, dataGridView1.CellFormatting
        If e.RowIndex >= 0 AndAlso e.ColumnIndex = 1 Then
            e.Value = findUnit(CType(sender, DataGridView).Rows(e.RowIndex).Cells(1), e.Value, True)
        End If
    End Sub
#End Region

#Region "Save"

    ''' <summary>
    ''' Set by PB_Save_Click and read and reset in PB_Save_MouseUp. WinForms raises Click before
    ''' MouseUp, so a completed click ends with the plain image and a press without a click ends
    ''' with the hover image.
    ''' </summary>
    Private bChangeIMG As Boolean
    Private Sub PB_Save_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles PB_Save.MouseEnter
        ' Hover image while the pointer is over the button.
        PB_Save.Image = My.Resources.Button_Save_Select
    End Sub

    Private Sub PB_Save_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PB_Save.MouseDown
        ' Pressed image while the mouse button is down.
        PB_Save.Image = My.Resources.Button_Save_Enter
    End Sub

    Private Sub PB_Save_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PB_Save.MouseUp
        If bChangeIMG Then
            PB_Save.Image = My.Resources.Button_Save
        Else
            PB_Save.Image = My.Resources.Button_Save_Select
        End If
        bChangeIMG = False
    End Sub

    Private Sub PB_Save_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles PB_Save.MouseLeave
        ' Leaving the button always restores the plain image.
        PB_Save.Image = My.Resources.Button_Save
    End Sub

    Private Sub PB_Save_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PB_Save.Click

        bChangeIMG = True
        ' Moving the current cell to row 0 of dataGridView1 ends any open combo edit there, so the
        ' grid's cells hold the final choices before they are read.
        dataGridView1.Focus()
        dataGridView1.CurrentCell = dataGridView1.Rows(0).Cells(0)
        ' A return of 1 or 2 stops the save with a message; any other code goes on.
        Dim tmp_Code As Integer = uc_Meter.checkUIbySave
        If tmp_Code = 1 Then 'unselect Meter or Connect Way
            MsgBox(MainForm.Default.rm.GetString("Msg_NotEmpty"), MsgBoxStyle.OkOnly, MainForm.APP_Title)
            PB_Save.Image = My.Resources.Button_Save
            Exit Sub
        ElseIf tmp_Code = 2 Then  'GetParameter Fail
            MsgBox(MainForm.Default.rm.GetString("Msg_ComError"), MsgBoxStyle.OkOnly, MainForm.APP_Title)
            PB_Save.Image = My.Resources.Button_Save
            Exit Sub
        End If

        ' Nothing here means the meter control gave no parameters; the save stops without a
        ' message.
        Dim dt_Profile_save As DataTable = getUserProfileParameters()
        If dt_Profile_save Is Nothing Then
            PB_Save.Image = My.Resources.Button_Save
            Exit Sub
        End If
        If PublicFunction.SaveUserProfile(dt_Profile_save) Then
            MsgBox(MainForm.Default.rm.GetString("SoftwareSet_SaveOK"), MsgBoxStyle.OkOnly, MainForm.APP_Title)

            ' Each saved name is copied into its matching setting. "UserName" and any name not
            ' listed change nothing, and non-numeric values for the Convert.ToInt32 cases throw.
            For i As Integer = 0 To dt_Profile_save.Rows.Count - 1
                Select Case dt_Profile_save.Rows(i)("Name").ToString()
                    Case "UserName"

                    Case "LanguageNo"
                        My.Settings.Default.SLang = Convert.ToInt32(dt_Profile_save.Rows(i)("Value").ToString())
                    Case "MeterNo"
                        My.Settings.Default.SMeter = Convert.ToInt32(dt_Profile_save.Rows(i)("Value").ToString())
                    Case "MeterUserNo"
                        ' Every non-digit character is stripped before conversion, so a value such
                        ' as "No.12" is stored as 12.
                        My.Settings.Default.SUserNo = Convert.ToInt32(System.Text.RegularExpressions.Regex.Replace(dt_Profile_save.Rows(i)("Value").ToString(), "[^0-9]", ""))
                    Case "ConWay"
                        My.Settings.Default.SConWay = dt_Profile_save.Rows(i)("Value").ToString()
                    Case "MeterComPort"
                        My.Settings.Default.SCom = Convert.ToInt32(dt_Profile_save.Rows(i)("Value").ToString())
                    Case "GlucoseUnit"
                        My.Settings.Default.GlucoseUnit = Convert.ToInt32(dt_Profile_save.Rows(i)("Value").ToString())
                    Case "KetoneUnit"
                        My.Settings.Default.KetoneUnit = Convert.ToInt32(dt_Profile_save.Rows(i)("Value").ToString())
                    Case "CHOLUnit"
                        My.Settings.Default.CHOLUnit = Convert.ToInt32(dt_Profile_save.Rows(i)("Value").ToString())
                    Case "UAUnit"
                        My.Settings.Default.UAUnit = Convert.ToInt32(dt_Profile_save.Rows(i)("Value").ToString())
                    Case "LactateUnit"
                        My.Settings.Default.LactateUnit = Convert.ToInt32(dt_Profile_save.Rows(i)("Value").ToString())
                    Case "HbUnit"
                        My.Settings.Default.HbUnit = Convert.ToInt32(dt_Profile_save.Rows(i)("Value").ToString())
                    Case "HCTUnit"
                        My.Settings.Default.HCTUnit = Convert.ToInt32(dt_Profile_save.Rows(i)("Value").ToString())
                    Case "BPUnit"
                        My.Settings.Default.SBPUnit = Convert.ToInt32(dt_Profile_save.Rows(i)("Value").ToString())
                    Case "IrtUnit"
                        My.Settings.Default.SThermoUnit = Convert.ToInt32(dt_Profile_save.Rows(i)("Value").ToString())
                    Case "HeightUnit"
                        My.Settings.Default.SHeightUnit = Convert.ToInt32(dt_Profile_save.Rows(i)("Value").ToString())
                    Case "WeightUnit"
                        My.Settings.Default.SWeightUnit = Convert.ToInt32(dt_Profile_save.Rows(i)("Value").ToString())
                    Case "Date_Format"
                        My.Settings.Default.DateFormat = Convert.ToInt32(dt_Profile_save.Rows(i)("Value").ToString())
                End Select
            Next

            ' The settings are saved before the rebuild, because the language switch and
            ' getComboData read them back: the new language is applied first, then the meter
            ' control, the grids and the tooltip are rebuilt in that language.
            My.Settings.Default.Save()
            MainForm.Default.setLocalResource(My.Settings.Default.SLang.ToString)
            reload_UCMeter()
            getComboData()
            setToolTip()
        Else
            MsgBox(MainForm.Default.rm.GetString("SoftwareSet_SaveFail"), MsgBoxStyle.OkOnly, MainForm.APP_Title)
        End If
        ' The plain button image is restored on both success and failure.
        PB_Save.Image = My.Resources.Button_Save
    End Sub

#End Region

    ''' <summary>
    ''' The grid reuses its combo editing control, so the handler is always removed first. Without
    ''' that, each edit would add one more subscription. RemoveHandler with a new delegate works
    ''' because delegates for the same method and instance compare equal.
    ''' </summary>
    Private Sub DGV_personal_EditingControlShowing(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewEditingControlShowingEventArgs) Handles DGV_personal.EditingControlShowing
        Dim combo As ComboBox = TryCast(e.Control, ComboBox)
        RemoveHandler combo.SelectedIndexChanged, New EventHandler(AddressOf Me.LastColumnComboSelectionChanged)
        ' Only row 3, the date-format row that exists for database version 108 or more, previews
        ' the format while a choice is being made.
        If DGV_personal.CurrentCell.RowIndex = 3 AndAlso DGV_personal.CurrentCell.ColumnIndex = 1 Then
            AddHandler combo.SelectedIndexChanged, New EventHandler(AddressOf Me.LastColumnComboSelectionChanged)
        End If
    End Sub

    ''' <summary>
    ''' Updates the label1 preview while the date-format combo changes. The combo's current text is
    ''' looked up among the date-format display patterns, and on a match today's date is shown in
    ''' that pattern. Text that matches no pattern leaves label1 unchanged.
    ''' </summary>
    Private Sub LastColumnComboSelectionChanged(ByVal sender As Object, ByVal e As EventArgs)
        Dim currentcellcoord As Point = Me.dataGridView1.CurrentCellAddress
        Dim cmb As DataGridViewComboBoxEditingControl = TryCast(sender, DataGridViewComboBoxEditingControl)
        Dim dt_Date_Format As DataTable = PublicFunction.getSoftwareSettingSupportUnit(GetDBData.MeasureType.Date_Format)
        For i As Integer = 0 To dt_Date_Format.Rows.Count - 1
            If dt_Date_Format.Rows(i)("Display").ToString() = cmb.EditingControlFormattedValue.ToString() Then
                label1.Text = PublicFunction.DateFormat(PublicFunction.DateTime2String_Date(Date.Now), cmb.EditingControlFormattedValue.ToString())
                Exit For
            End If
        Next
    End Sub


End Class
