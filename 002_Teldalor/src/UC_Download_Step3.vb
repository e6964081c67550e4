' Provides the wizard's third page, where the user picks how many readings to download and then
' sees them listed. UpdateCombox must run first: it records the meter ID, resolves the meter
' number that ShowData uses for value formatting and record storage, and fills the count choices.
' DownloadCount turns the chosen entry into a number for the caller. ShowData saves each
' downloaded row for the current user profile and fills the grid, giving each row a save status.
Partial Public Class UC_Download_Step3

    Sub New()

        ' 此為設計工具所需的呼叫。
        InitializeComponent()

        ' 在 InitializeComponent() 呼叫之後加入任何初始設定。

    End Sub
    ''' <summary>
    ''' Set by UpdateCombox and empty before it; ShowData formats values and saves records with
    ''' sMeterNo.
    ''' </summary>
    Private sMeterID As String = ""
    Private sMeterNo As String = ""
    Private Sub UC_Download_Step3_Load(ByVal sender As System.Object, ByVal e As System.EventArgs)
        lb_DownloadCount.Text = MainForm.Default.rm.GetString("DownLoad_Step3_Label")
        Label8.Text = MainForm.Default.rm.GetString("Step") & " 3"
    End Sub
    Friend Sub UpdateCombox(ByVal MeterID As String)
        sMeterID = MeterID
        sMeterNo = getMeterNo(sMeterID)

        CBox1.Items.Clear()
        CBox1.Items.Add("1")
        CBox1.Items.Add("5")
        CBox1.Items.Add("10")
        ' The two listed models only get 1, 5 and 10. Every other meter also gets 20 to 100 and
        ' the localized "all" entry.
        If MeterID <> "TD1261" AndAlso _
           MeterID <> "TD1119" Then

            CBox1.Items.Add("20")
            CBox1.Items.Add("30")
            CBox1.Items.Add("50")
            CBox1.Items.Add("100")
            CBox1.Items.Add(MainForm.Default.rm.GetString("RAll"))
        End If
        ' The grid stays hidden until a download fills it.
        DGView1.Visible = False
        ' Passes a Graphics for this control to size the drop-down list's width, then disposes the
        ' Graphics right away.
        Dim g As Graphics = Me.CreateGraphics
        CBox1.DropDownWidth = getComboboxDropDownWidth_1(CBox1, g)
        g.Dispose()
    End Sub
    ''' <summary>
    ''' Example: "all" gives 2000, "50" gives 50, and blank gives 0. "abc" fails to parse and
    ''' "40000" exceeds the Int16 range, so both throw, are caught and give 0, which the caller
    ''' treats as no selection.
    ''' </summary>
    Friend Function DownloadCount() As Integer
        Dim iDowbCount As Integer = 0
        Try
            If CBox1.Text = MainForm.Default.rm.GetString("RAll") Then
                iDowbCount = 2000
            Else
                If CBox1.Text.Trim <> "" Then
                    iDowbCount = Convert.ToInt16(Convert.ToInt32(CBox1.Text))
                End If
            End If
        Catch

        End Try


        Return iDowbCount
    End Function

    Friend Sub ShowData(ByVal DT As DataTable)
        ' Old rows are cleared first, so a Nothing or empty table leaves an empty, still hidden
        ' grid.
        DGView1.Rows.Clear()
        If DT Is Nothing Then
            Exit Sub
        End If
        If DT.Rows.Count <= 0 Then
            Exit Sub
        End If

        DGView1.ReadOnly = True
        DGView1.AllowUserToAddRows = False
        DGView1.AllowUserToDeleteRows = False
        DGView1.RowHeadersVisible = False

        ' Six columns: sequence number, date, time, value text, HCT text and save status. The fill
        ' weights set their relative widths.
        DGView1.ColumnCount = 6
        DGView1.Columns(0).Name = MainForm.Default.rm.GetString("DownLoad_DataGridView_NO")
        DGView1.Columns(1).Name = MainForm.Default.rm.GetString("Date")
        DGView1.Columns(2).Name = MainForm.Default.rm.GetString("Time")
        DGView1.Columns(3).Name = MainForm.Default.rm.GetString("DownLoad_DataGridView_Value")
        DGView1.Columns(4).Name = MainForm.Default.rm.GetString("MPShow_HCT")
        DGView1.Columns(5).Name = MainForm.Default.rm.GetString("DownLoad_DataGridView_State")

        DGView1.Columns(0).FillWeight = 20
        DGView1.Columns(1).FillWeight = 50
        DGView1.Columns(2).FillWeight = 40
        DGView1.Columns(3).FillWeight = 100
        DGView1.Columns(4).FillWeight = 40
        DGView1.Columns(5).FillWeight = 40
        DGView1.Columns(1).DefaultCellStyle.Format = MainForm.sDateFormat


        DGView1.Visible = True
        Dim i As Integer = 0
        For Each dr As DataRow In DT.Rows
            Dim sID As String = ""
            Dim sDate As Date
            Dim sTime As String = ""
            Dim sValue As String = ""
            Dim sHCT As String = ""
            Dim sSaveStatus As String = ""

            '存檔保護
            Dim SaveDT As Date = DateTime.Now
            ' Built fresh for each row with two-digit padding, e.g. 9:05:03 becomes "09:05:03".
            ' Rows in one download can therefore get different save stamps if the clock ticks
            ' between them.
            Dim sSaveDT As String = SaveDT.Year & "/" & SaveDT.Month.ToString("00") & "/" & SaveDT.Day.ToString("00") & " " _
                                     & SaveDT.Hour.ToString("00") & ":" & SaveDT.Minute.ToString("00") & ":" & SaveDT.Second.ToString("00")

            sDate = PublicFunction.string2DateTime_Date(dr("MDate").ToString)
            sTime = PublicFunction.TimeFormat(dr("MTime").ToString, MainForm.sTimeFormat)

            ' The value text depends on the measurement type. A low or high status replaces the
            ' number with a localized label, and an unknown status blanks the text. A type not
            ' listed here also leaves the text empty, so the row is saved but not displayed.
            Select Case Convert.ToInt16(dr.Item("PParasType").ToString)
                Case PublicFunction.ParasType.MP 'HCT
                    sValue = getParasTypeName(Convert.ToInt16(dr("PParasType")), Convert.ToInt16(dr("PParasSubType"))) & ":"
                    Select Case Convert.ToInt16(dr("PMeasuredStatus").ToString)
                        Case PublicFunction.EnumPMeasuredStatus.underLow
                            sValue &= MainForm.Default.rm.GetString("Meter_display_low")
                        Case PublicFunction.EnumPMeasuredStatus.overHi
                            sValue &= MainForm.Default.rm.GetString("Meter_display_Hi")
                        Case PublicFunction.EnumPMeasuredStatus.normal
                            sValue &= PublicFunction.MP_Value(sMeterNo, dr.Item("PParasSubType").ToString, dr.Item("PValue1"), CType(Convert.ToInt16(dr.Item("PParasType").ToString), PublicFunction.ParasType))
                        Case Else
                            sValue = ""
                    End Select

                    ' The HCT column comes from the secondary reading fields, SMPType and SValue1,
                    ' formatted with the primary measurement type.
                    sHCT = ""
                    Select Case Convert.ToInt16(dr.Item("SMeasuredStatus").ToString)
                        Case PublicFunction.EnumSMeasuredStatus.underLow
                            sHCT &= MainForm.Default.rm.GetString("Meter_display_low")
                        Case PublicFunction.EnumSMeasuredStatus.overHi
                            sHCT &= MainForm.Default.rm.GetString("Meter_display_Hi")
                        Case PublicFunction.EnumSMeasuredStatus.normal
                            sHCT &= PublicFunction.MP_Value(sMeterNo, dr.Item("SMPType").ToString, dr.Item("SValue1"), CType(Convert.ToInt16(dr.Item("PParasType").ToString), PublicFunction.ParasType))
                        Case Else
                            sHCT = ""
                    End Select
                    ' Writes the time slot into the row before the existence check and the save,
                    ' so the stored record carries it.
                    dr("PAPSlot") = PublicFunction.findTimeSlot(dr("MTime").ToString).ToString

                Case PublicFunction.ParasType.BP '血压

                    ' Systolic and diastolic are rounded with the meter's rounding from
                    ' getMeterRound. Pulse is shown as stored.
                    sValue = MainForm.Default.rm.GetString("DataGridView_Sys") & ":" _
                        & PublicFunction.BPValueTransfer(Convert.ToSingle(dr.Item("PValue1")), PublicFunction.getMeterRound(sMeterNo, CType(Convert.ToInt16(dr.Item("PParasType").ToString), PublicFunction.ParasType))) & " " _
                        & MainForm.Default.rm.GetString("DataGridView_Dia") & ":" _
                        & PublicFunction.BPValueTransfer(Convert.ToSingle(dr.Item("PValue2")), PublicFunction.getMeterRound(sMeterNo, CType(Convert.ToInt16(dr.Item("PParasType").ToString), PublicFunction.ParasType))) & " " _
                        & MainForm.Default.rm.GetString("Pulse") & ":" & dr.Item("PValue3")

                Case PublicFunction.ParasType.IRT '體溫
                    sValue = PublicFunction.ThermoValueTransfer(Convert.ToSingle(dr.Item("PValue1")), PublicFunction.getMeterRound(sMeterNo, CType(Convert.ToInt16(dr.Item("PParasType").ToString), PublicFunction.ParasType))).ToString
                ' Formatted like the MP case, but without an HCT column and without setting a time
                ' slot.
                Case PublicFunction.ParasType.Is2in1 'TG
                    sValue = PublicFunction.getParasTypeName(Convert.ToInt16(dr("PParasType")), Convert.ToInt16(dr("PParasSubType"))) & ":"
                    Select Case Convert.ToInt16(dr("PMeasuredStatus").ToString)
                        Case PublicFunction.EnumPMeasuredStatus.underLow
                            sValue &= MainForm.Default.rm.GetString("Meter_display_low")
                        Case PublicFunction.EnumPMeasuredStatus.overHi
                            sValue &= MainForm.Default.rm.GetString("Meter_display_Hi")
                        Case PublicFunction.EnumPMeasuredStatus.normal
                            sValue &= PublicFunction.MP_Value(sMeterNo, dr.Item("PParasSubType").ToString, dr.Item("PValue1"), CType(Convert.ToInt16(dr.Item("PParasType").ToString), PublicFunction.ParasType))
                        Case Else
                            sValue = ""
                    End Select
            End Select

            '判断记录是否存在
            If ifDataExist(dr, dr_Now_UserProfile.Item("UserNo").ToString, sMeterNo) Then '记录已存在
                ' Reached when the current user's records for this meter number already hold this
                ' reading; it is not saved again.
                sSaveStatus = MainForm.Default.rm.GetString("SExist")
            Else '记录不存在
                ' New readings are saved with this row's save stamp. If saving fails, the status
                ' stays blank.
                If AddRecoed2DB(dr, dr_Now_UserProfile.Item("UserNo").ToString, sMeterNo, sSaveDT) Then
                    sSaveStatus = MainForm.Default.rm.GetString("SSaved")
                End If
            End If

            ' Rows with slot type 3 are saved but neither shown nor numbered. Other rows are
            ' numbered even when a blank value hides them, so the numbers can skip. Example: slot
            ' types 1, 3, 1 show as 1 and 2, but if the first row's value is blank only row 2
            ' appears.
            If Convert.ToInt32(dr!PMeterSlotType.ToString) <> 3 Then
                i += 1
                sID = i.ToString
                If sValue <> "" Then
                    DGView1.Rows.Add(sID, sDate, sTime, sValue, sHCT, sSaveStatus)

                    DGView1.Rows(DGView1.Rows.Count - 1).Resizable = DataGridViewTriState.[False]
                End If
            End If

            ' Columns are resized and the grid repainted after every source row, not once at the
            ' end.
            DGView1.AutoResizeColumns()
            DGView1.Refresh()
        Next

       
    End Sub


    ''' <summary>
    ''' Asc yields the character code. Keys.D0 to D9 match the codes of '0' to '9', Enter is 13 and
    ''' Back is 8, so only digits, Enter and Backspace reach the box; Handled = True swallows every
    ''' other key.
    ''' </summary>
    Private Sub CBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        If Asc(e.KeyChar) = Keys.D0 Or Asc(e.KeyChar) = Keys.D1 Or Asc(e.KeyChar) = Keys.D2 Or Asc(e.KeyChar) = Keys.D3 Or Asc(e.KeyChar) = Keys.D4 Or _
        Asc(e.KeyChar) = Keys.D5 Or Asc(e.KeyChar) = Keys.D6 Or Asc(e.KeyChar) = Keys.D7 Or Asc(e.KeyChar) = Keys.D8 Or Asc(e.KeyChar) = Keys.D9 Or _
        Asc(e.KeyChar) = Keys.Enter Or Asc(e.KeyChar) = Keys.Back Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Called before each download, so the grid stays hidden when the download fails or returns no
    ''' rows.
    ''' </summary>
    Friend Sub noShow_DGView()
        DGView1.Visible = False
    End Sub
End Class
