''' <summary>
''' Builds a pressure and pulse chart for the current user from stored measurement rows, filtered by
''' the date and time choices in BpDataCondition1. ApplyChart runs on load and on each PB_OK click.
''' It checks the date range, builds a where clause, loads rows through
''' PublicFunction.findData_MResult, converts them with R2CC, and puts one of three chart controls
''' into panel1 according to the grouping combo box. The bIsShowMessageBox field carries a failed
''' date check from ApplyChart to PB_OK_MouseUp, which then resets the button image.
''' </summary>
Public Class BPChartScatter

    ''' <summary>
    ''' Turns the query result table into an stBPchart, whose retList and i1DayMaxCount feed the
    ''' chart controls.
    ''' </summary>
    Private R2CC As New Record2CarolChart
    Dim UserName As String = ""
    ''' <summary>
    ''' The profile lookup runs after InitializeComponent, so dr_Now_UserProfile must already hold a
    ''' row when the form is built. A missing "UserName" column throws here.
    ''' </summary>
    Public Sub New()

        ' 此為設計工具所需的呼叫。
        InitializeComponent()

        ' 在 InitializeComponent() 呼叫之後加入任何初始設定。
        UserName = dr_Now_UserProfile.Item("UserName").ToString

    End Sub


    ''' <summary>
    ''' addComboBoxData must run before ApplyChart, which reads the selectors' SelectedValue and
    ''' SelectedIndex to build the first chart.
    ''' </summary>
    Private Sub BPChartScatter_Load(sender As Object, e As EventArgs) Handles Me.Load
        BpDataCondition1.addComboBoxData()
        ApplyChart()
        setToolTip()
    End Sub

    ''' <summary>
    ''' The flag is reset first, so it is True afterwards only when this run stopped on a bad date
    ''' range.
    ''' </summary>
    Private Sub ApplyChart()
        bIsShowMessageBox = False

        ' The range check is skipped for "All" because the query then ignores the date pickers.
        If Convert.ToInt16(BpDataCondition1.CB_DataRange.SelectedValue) <> PublicFunction.DateRange.All Then
            '檢查日期區間是否有誤, 放在此以免畫面顯示一半..
            If PublicFunction.checkTimeRange(BpDataCondition1.DTP_BGFrom.Value.Date, BpDataCondition1.DTP_BGTo.Value.Date) = False Then
                MessageBox.Show(MainForm.Default.rm.GetString("DateRangeWrong"), MainForm.APP_Title)
                bIsShowMessageBox = True
                ' Leaving here, before the cursor change and before panel1 is cleared, keeps the
                ' previous chart on screen.
                Exit Sub
            End If
        End If

        'Show wait mouse cursor
        Me.Cursor = Cursors.WaitCursor

        ' .Date drops the time part for the day filter. The time pickers keep their full value
        ' because only their time of day goes into the MTime clause.
        Dim DTP_From As DateTime = BpDataCondition1.DTP_BGFrom.Value.Date
        Dim DTP_To As DateTime = BpDataCondition1.DTP_BGTo.Value.Date
        Dim DTP_From_Time As DateTime = BpDataCondition1.DateTimePicker1.Value
        Dim DTP_To_Time As DateTime = BpDataCondition1.DateTimePicker2.Value

        ' The base filter selects the current user's rows with PParasType 1, and each later clause
        ' is appended with " and ". Example: with no date or time filter and UserNo 7, the
        ' finished string is " where UserNo = 7 and PParasType = 1 and PMeterSlotType != 3 Order
        ' by MDate Asc,MTime Asc".
        Dim strSQL As String = " where UserNo = " & PublicFunction.dr_Now_UserProfile.Item("UserNo").ToString & " and PParasType = " & 1

        If Convert.ToInt16(BpDataCondition1.CB_DataRange.SelectedValue) <> PublicFunction.DateRange.All Then
            ' MDate is compared as text, and both bounds are inclusive.
            strSQL = strSQL & " and MDate >= '" & PublicFunction.DateTime2String_Date(DTP_From) & _
                           "' and MDate <= '" & PublicFunction.DateTime2String_Date(DTP_To) & "'"
        End If

        ' Index 0 of CB_TimeRange means no time filter. Any other index applies the two pickers'
        ' times, both inclusive.
        If BpDataCondition1.CB_TimeRange.SelectedIndex <> 0 Then
            strSQL = strSQL & " and MTime >= '" & PublicFunction.DateTime2String_Time(DTP_From_Time) & _
                           "' and MTime <= '" & PublicFunction.DateTime2String_Time(DTP_To_Time) & "'"
        End If

        '要排除掉手動輸入的數值
        strSQL &= " and PMeterSlotType != " & 3

        ' The "All" branch below depends on this order, because it takes the first and last rows
        ' as the earliest and latest dates.
        strSQL &= " Order by MDate Asc,MTime Asc"

        Dim dt As DataTable = PublicFunction.findData_MResult(strSQL)

        ' With "All", the chart span runs from the first row's date to the last row's date. If
        ' there are no rows, it falls back to the month before now.
        If Convert.ToInt16(BpDataCondition1.CB_DataRange.SelectedValue) = PublicFunction.DateRange.All Then
            If dt.Rows.Count > 0 Then
                DTP_From = PublicFunction.string2DateTime_Date(dt.Rows(0).Item("Mdate").ToString)
                DTP_To = PublicFunction.string2DateTime_Date(dt.Rows(dt.Rows.Count - 1).Item("Mdate").ToString)
            Else
                DTP_From = Date.Now.AddMonths(-1)
                DTP_To = Date.Now
            End If
        End If

        ' Each pair starts at 0 and is filled through getTarget's arguments for the systolic,
        ' diastolic and heart-rate target types.
        Dim fSysUpper As Single = 0
        Dim fSysLower As Single = 0
        Dim fDiaUpper As Single = 0
        Dim fDiaLower As Single = 0
        Dim fHRUpper As Single = 0
        Dim fHRLower As Single = 0

        PublicFunction.getTarget(fSysUpper, fSysLower, PublicFunction.ParasType.BP1_Sys_Target)
        PublicFunction.getTarget(fDiaUpper, fDiaLower, PublicFunction.ParasType.BP1_Dia_Target)
        PublicFunction.getTarget(fHRUpper, fHRLower, PublicFunction.ParasType.BP1_HR_Target)

        Dim stBP As stBPchart = R2CC.setSource2BP(dt)


        'Location.X, Location.Y
        Dim Legend_x As Single = 0
        ' Legend_Convert_BP fills both values, and only the by-time chart uses them.
        Dim Legend_y As Single = 0
        Call PublicFunction.Legend_Convert_BP(Legend_x, Legend_y)

        ' Each run replaces and disposes the chart, so panel1 never holds more than one.
        If panel1.Controls.Count > 0 Then panel1.Controls(0).Dispose()
        panel1.Controls.Clear()
        ' SelectedIndex is compared with ChartTypeEnum (0 day, 1 time, 2 week), so the combo box
        ' items must stay in that order. Any other index leaves panel1 empty.
        Select Case BpDataCondition1.BpChartGroupComboBox1.ComboBox1.SelectedIndex

            Case ChartTypeEnum.Day '依Day
                ' Only the by-day chart receives the date span DTP_From and DTP_To and the per-day
                ' maximum record count.
                Dim PLTD As New PCLinkMSChart.PressureLinearTrend(MainForm.sDateFormat, MainForm.sTimeFormat, MainForm.MSChart_color)
                PLTD.Location = New Point(3, 3)
                '------------设置数据--------------------------
                PLTD.BPDataList = stBP.retList
                PLTD.BPMaxRecordCountByDate = stBP.i1DayMaxCount
                PLTD.setLegends(MainForm.Default.rm.GetString("DataGridView_Sys"), MainForm.Default.rm.GetString("DataGridView_Dia"), MainForm.Default.rm.GetString("Pulse"))
                PLTD.setAxisTitle(MainForm.Default.rm.GetString("Date"), 0, 0, 0, 0, MainForm.Default.rm.GetString("BP") & " (" & PublicFunction.getUnitString(My.Settings.Default.SBPUnit) & ")", 0, 0, 0, 0, MainForm.Default.rm.GetString("UserProfile_Heartrate") & " (" & MainForm.Default.rm.GetString("BPM") & ")", 0, 0, 0, 0)
                ' This setter takes each target pair with the second value first (fSysLower,
                ' fSysUpper). The by-time and by-week setters take fSysUpper, fSysLower. Keep each
                ' call's order when changing either.
                PLTD.setTargetRange(fSysLower, fSysUpper, fDiaLower, fDiaUpper, fHRLower, fHRUpper, MainForm.Default.rm.GetString("DataGridView_Sys") & " " & MainForm.Default.rm.GetString("TargetRange"), MainForm.Default.rm.GetString("DataGridView_Dia") & " " & MainForm.Default.rm.GetString("TargetRange"), MainForm.Default.rm.GetString("Pulse") & " " & MainForm.Default.rm.GetString("TargetRange"))
                ' Both branches pass the same unit label string. Only the unit enum given to
                ' ExeQuery differs.
                If My.Settings.Default.SBPUnit = PublicFunction.SBPUnitEnum.mmHG Then
                    PLTD.ExeQuery(DTP_From, DTP_To, PCLinkMSChart.MPUnitEnum.mmHg, PublicFunction.getUnitString(My.Settings.Default.SBPUnit), MainForm.Default.rm.GetString("BPM"), True)
                Else
                    PLTD.ExeQuery(DTP_From, DTP_To, PCLinkMSChart.MPUnitEnum.KPa, PublicFunction.getUnitString(My.Settings.Default.SBPUnit), MainForm.Default.rm.GetString("BPM"), True)
                End If
                ' The chart is drawn with showChart before it is added to panel1.
                PLTD.showChart()

                Me.panel1.Controls.Add(PLTD)

            Case ChartTypeEnum.Time '依時間
                Dim PLTT As New PCLinkMSChart.PressureLinearTrendByTime(MainForm.sDateFormat, MainForm.sTimeFormat, MainForm.MSChart_color)
                PLTT.Location = New Point(3, 3)
                '------------设置数据--------------------------
                PLTT.Para1DataList = stBP.retList
                PLTT.setSlotName(New String() {MainForm.Default.rm.GetString("DataGridView_Sys"), MainForm.Default.rm.GetString("DataGridView_Dia"), MainForm.Default.rm.GetString("Pulse")})
                PLTT.setHiLoName(New String() {MainForm.Default.rm.GetString("Meter_display_low"), MainForm.Default.rm.GetString("Meter_display_Hi")})
                ' The x-axis title is the selected grouping's text instead of a fixed resource
                ' string.
                PLTT.setAxisTitle(BpDataCondition1.BpChartGroupComboBox1.ComboBox1.Text, 0, 0, 0, 0, MainForm.Default.rm.GetString("BP") & " (" & PublicFunction.getUnitString(My.Settings.Default.SBPUnit) & ")", 0, 0, 0, 0, MainForm.Default.rm.GetString("UserProfile_Heartrate") & " (" & MainForm.Default.rm.GetString("BPM") & ")", 0, 0, 0, 0)
                PLTT.TimeStyle = PCLinkMSChart.MPTimeTrendEnum.Scatter
                PLTT.setShowAverage = MainForm.Default.rm.GetString("RAVG")
                PLTT.setPara1TargetRange_Sys(fSysUpper, fSysLower, MainForm.Default.rm.GetString("DataGridView_Sys") & " " & MainForm.Default.rm.GetString("TargetRange"))
                PLTT.setPara1TargetRange_Dia(fDiaUpper, fDiaLower, MainForm.Default.rm.GetString("DataGridView_Dia") & " " & MainForm.Default.rm.GetString("TargetRange"))
                PLTT.setPara1TargetRange_HR(fHRUpper, fHRLower, MainForm.Default.rm.GetString("Pulse") & " " & MainForm.Default.rm.GetString("TargetRange"))

                ' Languages 19 and 20 move the legend 5 left and 10 down. For example, (100, 40)
                ' becomes (95, 50).
                If My.Settings.Default.SLang = 19 OrElse _
                    My.Settings.Default.SLang = 20 Then
                    PLTT.setLegend(Legend_x - 5, Legend_y + 10)
                Else
                    PLTT.setLegend(Legend_x, Legend_y)
                End If

                If My.Settings.Default.SBPUnit = PublicFunction.SBPUnitEnum.mmHG Then
                    PLTT.ExeQuery(PCLinkMSChart.MPUnitEnum.mmHg, PublicFunction.getUnitString(My.Settings.Default.SBPUnit), True, True, MainForm.Default.rm.GetString("BPM"), True, True)
                Else
                    PLTT.ExeQuery(PCLinkMSChart.MPUnitEnum.KPa, PublicFunction.getUnitString(My.Settings.Default.SBPUnit), True, True, MainForm.Default.rm.GetString("BPM"), True, True)
                End If
                PLTT.showChart()

                Me.panel1.Controls.Add(PLTT)

            Case ChartTypeEnum.Week '依星期
                ' The list goes from WeekDay_2 through WeekDay_7 and then WeekDay_1. The chart
                ' receives these seven labels in this order.
                Dim myWeekList As New List(Of String)
                myWeekList.Add(MainForm.Default.rm.GetString("WeekDay_2"))
                myWeekList.Add(MainForm.Default.rm.GetString("WeekDay_3"))
                myWeekList.Add(MainForm.Default.rm.GetString("WeekDay_4"))
                myWeekList.Add(MainForm.Default.rm.GetString("WeekDay_5"))
                myWeekList.Add(MainForm.Default.rm.GetString("WeekDay_6"))
                myWeekList.Add(MainForm.Default.rm.GetString("WeekDay_7"))
                myWeekList.Add(MainForm.Default.rm.GetString("WeekDay_1"))

                Dim PLTW As New PCLinkMSChart.PressureLinearTrendByWeek(MainForm.sDateFormat, MainForm.sTimeFormat, MainForm.MSChart_color)
                PLTW.setWeekList = myWeekList
                PLTW.Location = New Point(3, 3)
                '------------设置数据--------------------------
                PLTW.Para1DataList = stBP.retList
                PLTW.setSlotName(New String() {MainForm.Default.rm.GetString("DataGridView_Sys"), MainForm.Default.rm.GetString("DataGridView_Dia"), MainForm.Default.rm.GetString("Pulse")})
                PLTW.setHiLoName(New String() {MainForm.Default.rm.GetString("Meter_display_low"), MainForm.Default.rm.GetString("Meter_display_Hi")})
                PLTW.setAxisTitle(BpDataCondition1.BpChartGroupComboBox1.ComboBox1.Text, 0, 0, 0, 0, MainForm.Default.rm.GetString("BP") & " (" & PublicFunction.getUnitString(My.Settings.Default.SBPUnit) & ")", 0, 0, 0, 0, MainForm.Default.rm.GetString("UserProfile_Heartrate") & " (" & MainForm.Default.rm.GetString("BPM") & ")", 0, 0, 0, 0)
                PLTW.setShowAverage = MainForm.Default.rm.GetString("RAVG")
                PLTW.setPara1TargetRange_Sys(fSysUpper, fSysLower, MainForm.Default.rm.GetString("DataGridView_Sys") & " " & MainForm.Default.rm.GetString("TargetRange"))
                PLTW.setPara1TargetRange_Dia(fDiaUpper, fDiaLower, MainForm.Default.rm.GetString("DataGridView_Dia") & " " & MainForm.Default.rm.GetString("TargetRange"))
                PLTW.setPara1TargetRange_HR(fHRUpper, fHRLower, MainForm.Default.rm.GetString("Pulse") & " " & MainForm.Default.rm.GetString("TargetRange"))
                If My.Settings.Default.SBPUnit = PublicFunction.SBPUnitEnum.mmHG Then
                    ' This call differs from the by-time call only in the fourth and seventh
                    ' arguments, which are False here and True there.
                    PLTW.ExeQuery(PCLinkMSChart.MPUnitEnum.mmHg, PublicFunction.getUnitString(My.Settings.Default.SBPUnit), True, False, MainForm.Default.rm.GetString("BPM"), True, False)
                Else
                    PLTW.ExeQuery(PCLinkMSChart.MPUnitEnum.KPa, PublicFunction.getUnitString(My.Settings.Default.SBPUnit), True, False, MainForm.Default.rm.GetString("BPM"), True, False)
                End If
                PLTW.showChart()

                Me.panel1.Controls.Add(PLTW)

        End Select

        'Show Arrow
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Byte values Day=0, Time=1 and Week=2 are matched against the grouping combo box's
    ''' SelectedIndex.
    ''' </summary>
    Enum ChartTypeEnum As Byte
        Day
        Time
        Week
    End Enum

    '給滑鼠停留在button上所會顯示的字串
    Private Sub setToolTip()
        ' The tooltip text comes from the same resource manager as the chart labels, so it follows
        ' the same language.
        Dim rm As System.Resources.ResourceManager = MainForm.Default.rm
        TT_BPChartScatter.SetToolTip(PB_OK, rm.GetString("Button_Query"))
    End Sub

    ''' <summary>
    ''' Only ApplyChart sets this to True, and only when the date check fails. PB_OK_MouseUp reads
    ''' it and clears it.
    ''' </summary>
    Dim bIsShowMessageBox As Boolean
    Private Sub PB_OK_Click(sender As Object, e As EventArgs) Handles PB_OK.Click
        ' Focus moves to a label during the rebuild and returns to PB_OK afterwards.
        BpDataCondition1.Label4.Focus()
        Call ApplyChart()
        PB_OK.Focus()
    End Sub
    ''' <summary>
    ''' The button swaps images by mouse state: Select while hovering, Enter while pressed, Select
    ''' again on release, and plain Button_OK on leave.
    ''' </summary>
    Private Sub PB_OK_MouseEnter(sender As Object, e As EventArgs) Handles PB_OK.MouseEnter
        PB_OK.Image = My.Resources.Button_OK_Select
    End Sub

    Private Sub PB_OK_MouseDown(sender As Object, e As MouseEventArgs) Handles PB_OK.MouseDown
        PB_OK.Image = My.Resources.Button_OK_Enter
    End Sub

    Private Sub PB_OK_MouseUp(sender As Object, e As MouseEventArgs) Handles PB_OK.MouseUp
        ' In WinForms, Click fires before MouseUp, so a failed date check in the click's
        ' ApplyChart is already flagged here. The plain image is then shown instead of the hover
        ' image, and the flag is cleared so the next release behaves normally.
        If bIsShowMessageBox Then
            bIsShowMessageBox = False
            PB_OK.Image = My.Resources.Button_OK
            Exit Sub
        End If
        PB_OK.Image = My.Resources.Button_OK_Select
    End Sub

    Private Sub PB_OK_MouseLeave(sender As Object, e As EventArgs) Handles PB_OK.MouseLeave
        PB_OK.Image = My.Resources.Button_OK
    End Sub
End Class
