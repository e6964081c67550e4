' Charts the current user's temperature records, filtered by the date and time options in
' ThermoDataCondition1. ApplyChart validates the range, builds a WHERE clause, loads rows through
' findData_MResult, and converts them with Record2CarolChart. It then replaces the single chart in
' panel1 with a by-day, by-time or by-weekday trend control. Load fills the condition combo boxes
' before the first ApplyChart, and the query button calls ApplyChart again. bIsShowMessageBox
' carries a validation failure from ApplyChart to the button's MouseUp handler so the right image
' is restored.
Imports System.Data.SqlClient
Imports System.Text
Imports PCLinkMSChart
Imports System.ComponentModel

Public Class ThermoChartScatter

    ''' <summary>
    ''' Set by ApplyChart when it stops on an invalid date range. It is read and cleared by
    ''' PB_OK_MouseUp.
    ''' </summary>
    Private bIsShowMessageBox As Boolean
    ''' <summary>
    ''' Turns the queried DataTable into the stTOchart structure whose list and per-day maximum
    ''' count feed the chart controls.
    ''' </summary>
    Private R2CC As New Record2CarolChart()
    Private UserName As String = ""
    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        UserName = dr_Now_UserProfile("UserName").ToString
    End Sub

    Private Sub ThermoChartScatter_Load(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' The combo boxes must be filled first, because ApplyChart reads their selections.
        ThermoDataCondition1.addComboBoxData()
        ApplyChart()
        Call setToolTip()
    End Sub

    Private Sub ApplyChart()
        Dim dtFromDT As Date
        Dim dtToDT As Date
        Dim dtFromTime As Date
        Dim dtToTime As Date
        ' The flag is reset on every run, so only the current attempt's failure affects the button
        ' image.
        bIsShowMessageBox = False

        Me.Focus()
        ' The date order is checked only when a limited range is chosen. On failure the method
        ' returns before the cursor changes and before panel1 is touched, so the previous chart
        ' stays.
        If Convert.ToInt16(ThermoDataCondition1.CB_DataRange.SelectedValue) <> DateRange.All Then
            If Not checkTimeRange(ThermoDataCondition1.DTP_BGFrom.Value.Date, ThermoDataCondition1.DTP_BGTo.Value.Date) Then
                MessageBox.Show(MainForm.Default.rm.GetString("DateRangeWrong"), MainForm.APP_Title)
                bIsShowMessageBox = True
                Exit Sub
            End If
        End If

        Me.Cursor = Cursors.WaitCursor

        dtFromDT = ThermoDataCondition1.DTP_BGFrom.Value.Date
        dtToDT = ThermoDataCondition1.DTP_BGTo.Value.Date
        dtFromTime = ThermoDataCondition1.DateTimePicker1.Value
        dtToTime = ThermoDataCondition1.DateTimePicker2.Value

        ' Records are limited to the current user's UserNo with PParasType 2. Date bounds are
        ' added only for a limited range, and time bounds only when the time-range index is not 0.
        ' Both pairs of bounds are inclusive.
        Dim whereSqlCmd As String = " where UserNo = " & dr_Now_UserProfile("UserNo").ToString & " and PParasType = " & 2
        If Convert.ToInt16(ThermoDataCondition1.CB_DataRange.SelectedValue) <> DateRange.All Then
            whereSqlCmd = whereSqlCmd & " and MDate >= '" & DateTime2String_Date(dtFromDT) & "' and MDate <= '" & DateTime2String_Date(dtToDT) & "'"
        End If

        If ThermoDataCondition1.CB_TimeRange.SelectedIndex <> 0 Then
            whereSqlCmd = whereSqlCmd & " and MTime >= '" & DateTime2String_Time(dtFromTime) & "' and MTime <= '" & DateTime2String_Time(dtToTime) & "'"
        End If
        whereSqlCmd = whereSqlCmd & " and PMeterSlotType != " & 3
        ' The ascending date/time order matters: the All branch below takes the first row as the
        ' earliest date and the last row as the latest.
        whereSqlCmd = whereSqlCmd & " Order by MDate Asc,MTime Asc"

        Dim dtThermoChartData As DataTable = findData_MResult(whereSqlCmd)

        ' With range All the chart span comes from the data itself. With no rows it falls back to
        ' the month before now, ending now.
        If Convert.ToInt16(ThermoDataCondition1.CB_DataRange.SelectedValue) = DateRange.All Then
            If dtThermoChartData.Rows.Count > 0 Then
                dtFromDT = Convert.ToDateTime(dtThermoChartData.Rows(0)("Mdate").ToString)
                dtToDT = Convert.ToDateTime(dtThermoChartData.Rows(dtThermoChartData.Rows.Count - 1)("Mdate").ToString)
            Else
                dtFromDT = DateTime.Now.AddMonths(-1)
                dtToDT = DateTime.Now
            End If
        End If

        ' With no time filter, the time window is widened to a whole day, from midnight to
        ' 23:59:59.
        If ThermoDataCondition1.CB_TimeRange.SelectedIndex = 0 Then
            dtFromTime = Convert.ToDateTime("2017/10/14 00:00:00")
            dtToTime = Convert.ToDateTime("2017/10/14 23:59:59")
        End If

        Dim stIRT As stTOchart
        stIRT = R2CC.setSource2IRT(dtThermoChartData)
        Dim sUnit As String = getUserSetting_Unit_Name(8)

        ' Removes and disposes the previous chart so panel1 holds only the one built below.
        If panel1.Controls.Count > 0 Then panel1.Controls(0).Dispose()
        panel1.Controls.Clear()
        Dim sShowP1Para As String = MainForm.Default.rm.GetString("Thermo")
        Dim fP1Target1 As Single = 0
        Dim fP1Target2 As Single = 0
        ' Both targets start at 0 and are passed to getTarget with DB_MPType.IRT. Their values
        ' afterwards become the target band drawn on the chart.
        getTarget(fP1Target1, fP1Target2, DB_MPType.IRT)
        ' The selected index is compared with the BPChartGroup values. An index matching none of
        ' the three cases leaves panel1 empty.
        Select Case ThermoDataCondition1.BpChartGroupComboBox1.ComboBox1.SelectedIndex
            Case BPChartGroup.byDay
                ' The by-day chart is the only one given the date span and the largest per-day
                ' record count.
                Dim ucTrendChart_LT As New LinearTrend(MainForm.sDateFormat, MainForm.sTimeFormat, MainForm.MSChart_color)
                ucTrendChart_LT.Location = New Point(3, 3)

                ucTrendChart_LT.Para1DataList = stIRT.retList
                Dim listSeries_LT As List(Of PCLinkMSChart.Series_infomation_Linear) = getSeries_infomation_Linear(MainForm.Default.rm.GetString("Thermo"), 0)
                ucTrendChart_LT.setSeries(listSeries_LT)

                ucTrendChart_LT.Para1MaxRecordCountByDate = stIRT.i1DayMaxCount

                ucTrendChart_LT.setHiLoName(New String() {MainForm.Default.rm.GetString("Meter_display_low"), MainForm.Default.rm.GetString("Meter_display_Hi")})

                ' For language setting 20 the x-axis title offset is -6 instead of -2.
                If My.Settings.SLang = 20 Then
                    ucTrendChart_LT.setAxisTitle(ThermoDataCondition1.BpChartGroupComboBox1.ComboBox1.Text, -6, 5, 0, 0, sShowP1Para & " (" & sUnit & ")", 0, 0, 0, 0)
                Else
                    ucTrendChart_LT.setAxisTitle(ThermoDataCondition1.BpChartGroupComboBox1.ComboBox1.Text, -2, 5, 0, 0, sShowP1Para & " (" & sUnit & ")", 0, 0, 0, 0)
                End If
                ucTrendChart_LT.setShowP1Para = sShowP1Para
                ucTrendChart_LT.setPara1TargetRange(fP1Target1, fP1Target2, sShowP1Para & " " & MainForm.Default.rm.GetString("TargetRange"))
                ' A thermometer unit setting of 128 selects Fahrenheit; any other value selects
                ' Celsius. sUnit supplies the label in both cases.
                If My.Settings.SThermoUnit = 128 Then
                    ucTrendChart_LT.ExeQuery(LTParaEnum.Thermo, dtFromDT, dtToDT, MPUnitEnum.Fahrenheit, sUnit, True)
                Else
                    ucTrendChart_LT.ExeQuery(LTParaEnum.Thermo, dtFromDT, dtToDT, MPUnitEnum.Celsius, sUnit, True)
                End If

                ' The control is added to panel1 before showChart is called.
                panel1.Controls.Add(ucTrendChart_LT)

                ucTrendChart_LT.showChart()

            ' The by-time chart's ExeQuery takes no date span, unlike the by-day chart.
            Case BPChartGroup.byTime
                Dim ucTrendChart_LT As New LinearTrendByTime(MainForm.sDateFormat, MainForm.sTimeFormat, MainForm.MSChart_color)
                ucTrendChart_LT.Location = New Point(3, 3)
                ucTrendChart_LT.Para1DataList = stIRT.retList
                Dim listSeries_LT As List(Of PCLinkMSChart.Series_infomation_Time) = getSeries_infomation_Time(MainForm.Default.rm.GetString("Thermo"), 0)
                ucTrendChart_LT.setSeries(listSeries_LT)

                ucTrendChart_LT.setHiLoName(New String() {MainForm.Default.rm.GetString("Meter_display_low"), MainForm.Default.rm.GetString("Meter_display_Hi")})

                If My.Settings.SLang = 20 Then
                    ucTrendChart_LT.setAxisTitle(ThermoDataCondition1.BpChartGroupComboBox1.ComboBox1.Text, -4, 5, 0, 0, sShowP1Para & " (" & sUnit & ")", 0, 0, 0, 0)
                Else
                    ucTrendChart_LT.setAxisTitle(ThermoDataCondition1.BpChartGroupComboBox1.ComboBox1.Text, -2, 5, 0, 0, sShowP1Para & " (" & sUnit & ")", 0, 0, 0, 0)
                End If
                ucTrendChart_LT.setShowP1Para = sShowP1Para
                ' This chart also shows an average line labelled with the RAVG resource.
                ucTrendChart_LT.TimeStyle = MPTimeTrendEnum.AM
                ucTrendChart_LT.setShowAverage = MainForm.Default.rm.GetString("RAVG")
                ucTrendChart_LT.setPara1TargetRange(fP1Target1, fP1Target2, sShowP1Para & " " & MainForm.Default.rm.GetString("TargetRange"))
                If My.Settings.SThermoUnit = 128 Then
                    ucTrendChart_LT.ExeQuery(LTParaEnum.Thermo, MPUnitEnum.Fahrenheit, sUnit, True, True)
                Else
                    ucTrendChart_LT.ExeQuery(LTParaEnum.Thermo, MPUnitEnum.Celsius, sUnit, True, True)
                End If

                panel1.Controls.Add(ucTrendChart_LT)

                ucTrendChart_LT.showChart()

            Case BPChartGroup.byWeekDay
                ' The week labels start at WeekDay_2 and end with WeekDay_1, so the resource
                ' numbered 1 is placed last on the axis.
                Dim listWeek As New List(Of String)
                listWeek.Add(MainForm.Default.rm.GetString("WeekDay_2"))
                listWeek.Add(MainForm.Default.rm.GetString("WeekDay_3"))
                listWeek.Add(MainForm.Default.rm.GetString("WeekDay_4"))
                listWeek.Add(MainForm.Default.rm.GetString("WeekDay_5"))
                listWeek.Add(MainForm.Default.rm.GetString("WeekDay_6"))
                listWeek.Add(MainForm.Default.rm.GetString("WeekDay_7"))
                listWeek.Add(MainForm.Default.rm.GetString("WeekDay_1"))
                Dim ucTrendChart_LT As New LinearTrendByWeek(MainForm.sDateFormat, MainForm.sTimeFormat, MainForm.MSChart_color)
                ucTrendChart_LT.setWeekList = listWeek
                ucTrendChart_LT.Location = New Point(3, 3)
                ucTrendChart_LT.Para1DataList = stIRT.retList
                Dim listSeries_LT As List(Of PCLinkMSChart.Series_infomation_Week) = getSeries_infomation_Week(MainForm.Default.rm.GetString("Thermo"), 0)
                ucTrendChart_LT.setSeries(listSeries_LT)

                ucTrendChart_LT.setHiLoName(New String() {MainForm.Default.rm.GetString("Meter_display_low"), MainForm.Default.rm.GetString("Meter_display_Hi")})

                ' This chart type uses the -2 axis-title offset for every language.
                ucTrendChart_LT.setAxisTitle(ThermoDataCondition1.BpChartGroupComboBox1.ComboBox1.Text, -2, 5, 0, 0, sShowP1Para & " (" & sUnit & ")", 0, 0, 0, 0)
                ucTrendChart_LT.setShowP1Para = sShowP1Para
                ucTrendChart_LT.setShowAverage = MainForm.Default.rm.GetString("RAVG")
                ucTrendChart_LT.setPara1TargetRange(fP1Target1, fP1Target2, sShowP1Para & " " & MainForm.Default.rm.GetString("TargetRange"))
                If My.Settings.SThermoUnit = 128 Then
                    ucTrendChart_LT.ExeQuery(LTParaEnum.Thermo, MPUnitEnum.Fahrenheit, sUnit, True, True)
                Else
                    ucTrendChart_LT.ExeQuery(LTParaEnum.Thermo, MPUnitEnum.Celsius, sUnit, True, True)
                End If

                panel1.Controls.Add(ucTrendChart_LT)

                ucTrendChart_LT.showChart()

        End Select

        ' The default cursor is restored only on this path. The early validation exit never set
        ' the wait cursor.
        Me.Cursor = Cursors.Default

    End Sub


    Private Sub setToolTip()
        TT_BGChartScatter.SetToolTip(PB_OK, MainForm.Default.rm.GetString("Button_Query"))
    End Sub

    Private Sub PB_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Focus is moved onto a label in the condition panel before ApplyChart reads the pickers,
        ' then handed back to the button.
        ThermoDataCondition1.Label4.Focus()
        ApplyChart()
        PB_OK.Focus()
    End Sub

    Private Sub PB_OK_MouseEnter(ByVal sender As System.Object, ByVal e As System.EventArgs)
        PB_OK.Image = My.Resources.Button_OK_Select
    End Sub

    Private Sub PB_OK_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        PB_OK.Image = My.Resources.Button_OK_Enter
    End Sub

    Private Sub PB_OK_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        ' MouseUp follows the Click handler. If that click's ApplyChart failed validation, the
        ' plain image is shown and the flag is cleared; otherwise the hover image is shown.
        If bIsShowMessageBox Then
            bIsShowMessageBox = False
            PB_OK.Image = My.Resources.Button_OK
        Else
            PB_OK.Image = My.Resources.Button_OK_Select
        End If
    End Sub

    Private Sub PB_OK_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs)
        PB_OK.Image = My.Resources.Button_OK
    End Sub

End Class
