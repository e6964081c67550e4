' Builds a temperature report from the current user's stored readings, filtered by the date, time
' and chart options in ThermoDataCondition1. On a query click, PB_OK_Click calls getChart twice.
' The first call, in ascending order, renders one chart image. The second, in descending order,
' fills the rows used for the records table and the statistics. The chart image and the records go
' into a DataSet, and a one-row table of profile data, targets, four stat groups and localized
' captions goes into dt_IRT; both are handed to IRT_ReportViewerForm, shown modally. The mouse
' handlers swap the OK button's image, and they share bIsShowMessageBox with the click handler.
Imports PCLinkMSChart

Public Class ThermoPrintReport
    ''' <summary>
    ''' Set by PB_OK_Click so that the MouseUp arriving after the click shows the plain button image
    ''' once; PB_OK_MouseUp clears it again.
    ''' </summary>
    Dim bIsShowMessageBox As Boolean
    Public ttByte() As Byte
    Private UserID As String
    ''' <summary>
    ''' Rebuilt on every query click as a single-row table holding user profile data, target values,
    ''' statistics and caption texts for the viewer.
    ''' </summary>
    Dim dt_IRT As DataTable

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Fills the condition control's combo boxes before the tooltip is set, so the filters have
    ''' choices as soon as the form shows.
    ''' </summary>
    Private Sub ThermoPrintReport_Load(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ThermoDataCondition1.addComboBoxData()
        setToolTip()
    End Sub
    Private Sub setToolTip()
        ' The tooltip text comes from the localized resource manager, like every caption on this
        ' form.
        TT_BGPrintReport.SetToolTip(Me.PB_OK, MainForm.Default.rm.GetString("Button_Query"))
    End Sub

    ''' <summary>
    ''' Builds a filter and ORDER BY clause from the condition control, runs it through
    ''' findData_MResult and hands the rows back through findData. It then renders the chart type
    ''' chosen in the chart-group combo and returns it as bytes. old2new picks ascending (True) or
    ''' descending (False) by date then time. On any exception it shows the message and returns
    ''' Nothing; findData may already hold the query result by then.
    ''' </summary>
    Public Function getChart(ByRef findData As DataTable, ByVal old2new As Boolean) As Byte()
        Dim chartRecord As New Record2CarolChart
        Dim retChartImage() As Byte = Nothing

        Try
            '設定搜尋條件
            Dim sFrom As DateTime = ThermoDataCondition1.DTP_BGFrom.Value.Date
            Dim sTo As DateTime = ThermoDataCondition1.DTP_BGTo.Value.Date
            Dim sTimeFrom As DateTime = ThermoDataCondition1.DateTimePicker1.Value
            Dim sTimeTo As DateTime = ThermoDataCondition1.DateTimePicker2.Value
            ' The base filter limits rows to the current user's UserNo, read from
            ' dr_Now_UserProfile, and to PParasType 2.
            Dim SelectCmd As String = " where UserNo = " + dr_Now_UserProfile.Item("UserNo").ToString + _
            " and PParasType = " + 2.ToString

            ' The date bounds are added only when a range other than All is chosen. Dates are
            ' compared as the strings DateTime2String_Date produces, so that format has to sort in
            ' the same order as the dates.
            If (Convert.ToInt16(ThermoDataCondition1.CB_DataRange.SelectedValue) <> DateRange.All) Then
                SelectCmd += " and MDate >= '" + DateTime2String_Date(sFrom) + "' and MDate <= '" + DateTime2String_Date(sTo) + "'"
            End If


            ' A time-of-day filter is added for any time-range index other than 0; only the time
            ' parts of the two pickers are used.
            If (ThermoDataCondition1.CB_TimeRange.SelectedIndex <> 0) Then
                SelectCmd += " and MTime >= '" + DateTime2String_Time(sTimeFrom) + "' and MTime <= '" + DateTime2String_Time(sTimeTo) + "'"
            End If

            ' Rows with PMeterSlotType 3 are dropped here; PB_OK_Click repeats the same check
            ' while building records.
            SelectCmd += " and PMeterSlotType != " + 3.ToString
            '以前日期到現在
            If (old2new) Then
                SelectCmd += " Order by MDate Asc,MTime Asc"
            Else
                SelectCmd += " Order by MDate Desc,MTime Desc"
            End If

            ' Assigning the ByRef parameter is how the caller receives the rows, even if chart
            ' building fails afterwards.
            findData = findData_MResult(SelectCmd)
            ' With All selected the pickers give no bounds, so they come from the data. In
            ' ascending order row 0 is the earliest date and becomes sFrom while the last row
            ' becomes sTo; descending order swaps them. An empty result falls back to the month
            ' ending now.
            If (Convert.ToInt16(ThermoDataCondition1.CB_DataRange.SelectedValue) = DateRange.All) Then
                If findData.Rows.Count > 0 Then
                    If (old2new) Then
                        sFrom = string2DateTime_Date(findData.Rows(0).Item("Mdate").ToString())
                        sTo = string2DateTime_Date(findData.Rows(findData.Rows.Count - 1).Item("Mdate").ToString())
                    Else
                        sFrom = string2DateTime_Date(findData.Rows(findData.Rows.Count - 1).Item("Mdate").ToString())
                        sTo = string2DateTime_Date(findData.Rows(0).Item("Mdate").ToString())
                    End If

                Else
                    sFrom = DateTime.Now.AddMonths(-1)
                    sTo = DateTime.Now
                End If


            End If

            ' setSource2IRT converts the rows once; its retList feeds whichever chart is built,
            ' and i1DayMaxCount is used only by the by-day chart.
            Dim stIRT As stTOchart = chartRecord.setSource2IRT(findData)
            Dim sUnit As String = PublicFunction.getUserSetting_Unit_Name(8)
            Dim sShowP1Para As String = MainForm.Default.rm.GetString("Thermo")


            Dim tarUpper As Single = 0
            Dim tarLower As Single = 0

            ' getTarget fills tarUpper and tarLower by reference; every chart type draws them as
            ' its target range.
            PublicFunction.getTarget(tarUpper, tarLower, DB_MPType.IRT)

            ' Index 0 is trend by date, 1 is by time of day and 2 is by weekday. Any other index
            ' leaves retChartImage as Nothing.
            Select Case ThermoDataCondition1.BpChartGroupComboBox1.ComboBox1.SelectedIndex
                Case BPChartGroup.byDay
                    ' The by-day chart is the only one given sFrom and sTo in ExeQuery; the time
                    ' and weekday charts take no date bounds.
                    Dim ltMSChart As New LinearTrend(MainForm.sDateFormat, MainForm.sTimeFormat, MainForm.MSChart_color)
                    ltMSChart.Location = New Point(3, 3)
                    ltMSChart.Para1DataList = stIRT.retList
                    Dim series_infomation As List(Of Series_infomation_Linear) = PublicFunction.getSeries_infomation_Linear(MainForm.Default.rm.GetString("Thermo"), 0)
                    ltMSChart.setSeries(series_infomation)
                    ltMSChart.Para1MaxRecordCountByDate = stIRT.i1DayMaxCount

                    ltMSChart.setHiLoName(New String() {MainForm.Default.rm.GetString("Meter_display_low"), MainForm.Default.rm.GetString("Meter_display_Hi")})
                    ' When the SLang setting is 20, the axis title offsets passed here differ from
                    ' the default ones.
                    If (My.Settings.Default.SLang = 20) Then
                        ltMSChart.setAxisTitle(ThermoDataCondition1.BpChartGroupComboBox1.ComboBox1.Text, -6, 3, 3, 3, sShowP1Para + " (" + sUnit + ")", 0, 0, 0, 0)
                    Else
                        ltMSChart.setAxisTitle(ThermoDataCondition1.BpChartGroupComboBox1.ComboBox1.Text, -2, 5, 0, 0, sShowP1Para + " (" + sUnit + ")", 0, 0, 0, 0)
                    End If

                    ltMSChart.setShowP1Para = sShowP1Para
                    ltMSChart.setPara1TargetRange(tarUpper, tarLower, sShowP1Para + " " + MainForm.Default.rm.GetString("TargetRange"))
                    ' The unit enum follows the SThermoUnit setting, and sUnit supplies the
                    ' matching label text.
                    If (My.Settings.Default.SThermoUnit = UnitType.C) Then
                        ltMSChart.ExeQuery(PCLinkMSChart.LTParaEnum.P9, sFrom, sTo, PCLinkMSChart.MPUnitEnum.P8_Celsius, sUnit, True)
                    Else
                        ltMSChart.ExeQuery(PCLinkMSChart.LTParaEnum.P9, sFrom, sTo, PCLinkMSChart.MPUnitEnum.P8_Fahrenheit, sUnit, True)
                    End If
                    ' All three branches keep the same order: configure the chart, call ExeQuery,
                    ' call showChart, then getImage to capture the result as bytes.
                    ltMSChart.showChart()
                    retChartImage = ltMSChart.getImage()
                Case BPChartGroup.byTime
                    ' The by-time chart also gets a real-time trend style and an average caption,
                    ' which the by-day chart does not set.
                    Dim ltMSChart_Time As New LinearTrendByTime(MainForm.sDateFormat, MainForm.sTimeFormat, MainForm.MSChart_color)
                    ltMSChart_Time.Location = New Point(3, 3)
                    ltMSChart_Time.Para1DataList = stIRT.retList
                    Dim series_infomation As List(Of Series_infomation_Time) = PublicFunction.getSeries_infomation_Time(MainForm.Default.rm.GetString("Thermo"), 0)
                    ltMSChart_Time.setSeries(series_infomation)


                    ltMSChart_Time.setHiLoName(New String() {MainForm.Default.rm.GetString("Meter_display_low"), MainForm.Default.rm.GetString("Meter_display_Hi")})
                    If (My.Settings.Default.SLang = 20) Then
                        ltMSChart_Time.setAxisTitle(ThermoDataCondition1.BpChartGroupComboBox1.ComboBox1.Text, -6, 3, 3, 3, sShowP1Para + " (" + sUnit + ")", 0, 0, 0, 0)
                    Else
                        ltMSChart_Time.setAxisTitle(ThermoDataCondition1.BpChartGroupComboBox1.ComboBox1.Text, -2, 5, 0, 0, sShowP1Para + " (" + sUnit + ")", 0, 0, 0, 0)
                    End If

                    ltMSChart_Time.setShowP1Para = sShowP1Para
                    ltMSChart_Time.TimeStyle = PCLinkMSChart.MPTimeTrendEnum.RealTimeTrend
                    ltMSChart_Time.setShowAverage = MainForm.Default.rm.GetString("RAVG")
                    ltMSChart_Time.setPara1TargetRange(tarUpper, tarLower, sShowP1Para + " " + MainForm.Default.rm.GetString("TargetRange"))
                    If (My.Settings.Default.SThermoUnit = UnitType.C) Then
                        ltMSChart_Time.ExeQuery(PCLinkMSChart.LTParaEnum.P9, PCLinkMSChart.MPUnitEnum.P8_Celsius, sUnit, True, True)
                    Else
                        ltMSChart_Time.ExeQuery(PCLinkMSChart.LTParaEnum.P9, PCLinkMSChart.MPUnitEnum.P8_Fahrenheit, sUnit, True, True)
                    End If
                    ltMSChart_Time.showChart()
                    retChartImage = ltMSChart_Time.getImage()
                Case BPChartGroup.byWeekDay
                    ' WeekDay_1 is appended after WeekDay_2 through WeekDay_7, and setWeekList
                    ' receives the labels in that order.
                    Dim sWeek As New List(Of String)
                    sWeek.Add(MainForm.Default.rm.GetString("WeekDay_2"))
                    sWeek.Add(MainForm.Default.rm.GetString("WeekDay_3"))
                    sWeek.Add(MainForm.Default.rm.GetString("WeekDay_4"))
                    sWeek.Add(MainForm.Default.rm.GetString("WeekDay_5"))
                    sWeek.Add(MainForm.Default.rm.GetString("WeekDay_6"))
                    sWeek.Add(MainForm.Default.rm.GetString("WeekDay_7"))
                    sWeek.Add(MainForm.Default.rm.GetString("WeekDay_1"))

                    Dim ltMSChart_Week As New LinearTrendByWeek(MainForm.sDateFormat, MainForm.sTimeFormat, MainForm.MSChart_color)


                    ltMSChart_Week.setWeekList = sWeek
                    ltMSChart_Week.Location = New Point(3, 3)
                    ltMSChart_Week.Para1DataList = stIRT.retList
                    Dim series_infomation As List(Of Series_infomation_Week) = PublicFunction.getSeries_infomation_Week(MainForm.Default.rm.GetString("Thermo"), 0)
                    ltMSChart_Week.setSeries(series_infomation)

                    ltMSChart_Week.setHiLoName(New String() {MainForm.Default.rm.GetString("Meter_display_low"), MainForm.Default.rm.GetString("Meter_display_Hi")})
                    If (My.Settings.Default.SLang = 20) Then
                        ' Under SLang 20 the weekday chart uses its own offsets (-2, 3, 0, 0)
                        ' instead of the (-6, 3, 3, 3) the other two charts use.
                        ltMSChart_Week.setAxisTitle(ThermoDataCondition1.BpChartGroupComboBox1.ComboBox1.Text, -2, 3, 0, 0, sShowP1Para + " (" + sUnit + ")", 0, 0, 0, 0)
                    Else
                        ltMSChart_Week.setAxisTitle(ThermoDataCondition1.BpChartGroupComboBox1.ComboBox1.Text, -2, 5, 0, 0, sShowP1Para + " (" + sUnit + ")", 0, 0, 0, 0)
                    End If

                    ltMSChart_Week.setShowP1Para = sShowP1Para
                    ltMSChart_Week.setShowAverage = MainForm.Default.rm.GetString("RAVG")
                    ltMSChart_Week.setPara1TargetRange(tarUpper, tarLower, sShowP1Para + " " + MainForm.Default.rm.GetString("TargetRange"))

                    If (My.Settings.Default.SThermoUnit = UnitType.C) Then
                        ltMSChart_Week.ExeQuery(PCLinkMSChart.LTParaEnum.P9, PCLinkMSChart.MPUnitEnum.P8_Celsius, sUnit, True, True)
                    Else
                        ltMSChart_Week.ExeQuery(PCLinkMSChart.LTParaEnum.P9, PCLinkMSChart.MPUnitEnum.P8_Fahrenheit, sUnit, True, True)
                    End If
                    ltMSChart_Week.showChart()
                    retChartImage = ltMSChart_Week.getImage()
            End Select
            ' Nothing comes back when the combo index matches none of the three cases.
            Return retChartImage
        Catch ex As Exception
            ' The error is only shown to the user; the caller stores the Nothing result as the
            ' chart image.
            MessageBox.Show(ex.Message)
            Return Nothing
        End Try
    End Function

    '顯示報表檢視
    Private Sub PB_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' The flag is set before anything else so that the MouseUp following this click resets the
        ' button image, including when validation returns early.
        bIsShowMessageBox = True
        Me.Focus()

        '檢查輸入的資料時間範圍
        If Convert.ToInt16(ThermoDataCondition1.CB_DataRange.SelectedValue) <> DateRange.All Then
            ' The range is validated only for non-All selections, and the method returns before
            ' the cursor changes, so an invalid range leaves the form untouched.
            If checkTimeRange(ThermoDataCondition1.DTP_BGFrom.Value.Date, ThermoDataCondition1.DTP_BGTo.Value.Date) = False Then
                MessageBox.Show(MainForm.Default.rm.GetString("DateRangeWrong"), MainForm.APP_Title)
                Return
            End If
        End If

        Dim dt As DataTable = Nothing
        ThermoDataCondition1.Label3.Focus()
        ' The wait cursor stays until the report data is complete and is restored before the
        ' dialog opens.
        Me.Cursor() = Cursors.WaitCursor
        Dim ds As New DataSet
        ' The Images_IRT table has one byte-array column and one row for the chart, rendered by
        ' the first getChart call from ascending rows.
        ds.Tables.Add("Images_IRT")
        ds.Tables(0).Columns.Add("img", Type.GetType("System.Byte[]"))
        Dim newRows As DataRow = ds.Tables(0).NewRow()
        newRows(0) = getChart(dt, True)
        ds.Tables(0).Rows.Add(newRows)
        ' dt is cleared and refilled by a second call with old2new False, so records and
        ' statistics follow newest-first order; the image from that call is discarded.
        dt = Nothing
        '設定table
        getChart(dt, False)

        ' IRTDataResult holds four string columns, filled by position as date, time, value, note.
        ds.Tables.Add("IRTDataResult")
        ds.Tables(1).Columns.Add("MR_Date", Type.GetType("System.String"))
        ds.Tables(1).Columns.Add("MR_Time", Type.GetType("System.String"))
        ds.Tables(1).Columns.Add("MR_Value1", Type.GetType("System.String"))
        ds.Tables(1).Columns.Add("MR_Note", Type.GetType("System.String"))
        '加入Records
        If Not dt Is Nothing Then
            For Each dr As DataRow In dt.Rows
                If Convert.ToInt16(dr.Item("PMeterSlotType")) <> 3 Then
                    Dim sDate As String = String.Empty
                    Dim sTime As String = String.Empty
                    Dim sValue1 As String = String.Empty
                    Dim sNote As String = String.Empty

                    ' Stored date and time strings are reformatted to the user's chosen display
                    ' formats.
                    sDate = PublicFunction.DateFormat(dr.Item("MDate").ToString(), MainForm.sDateFormat)
                    sTime = PublicFunction.TimeFormat(dr.Item("MTime").ToString(), MainForm.sTimeFormat)
                    ' A normal status shows the converted reading, rounded by getMeterRound for
                    ' that meter and parameter type. underLow and overHi show the localized low or
                    ' high text, and any other status leaves the value empty.
                    If Convert.ToInt16(dr.Item("PMeasuredStatus")) = EnumPMeasuredStatus.normal Then
                        sValue1 = ThermoValueTransfer(Convert.ToSingle(dr.Item("PValue1")), getMeterRound(dr.Item("MeterNo").ToString, Convert.ToInt16(dr.Item("PParasType").ToString))).ToString()
                    ElseIf Convert.ToInt16(dr.Item("PMeasuredStatus")) = EnumPMeasuredStatus.underLow Then
                        sValue1 = MainForm.Default.rm.GetString("Meter_display_low")
                    ElseIf Convert.ToInt16(dr.Item("PMeasuredStatus")) = EnumPMeasuredStatus.overHi Then
                        sValue1 = MainForm.Default.rm.GetString("Meter_display_Hi")
                    End If
                    ' The note is copied as stored, with no formatting.
                    sNote = dr.Item("Note").ToString()


                    Dim newRecords As DataRow = ds.Tables(1).NewRow()
                    newRecords(0) = sDate
                    newRecords(1) = sTime
                    newRecords(2) = sValue1
                    newRecords(3) = sNote
                    ds.Tables(1).Rows.Add(newRecords)
                End If
            Next
        End If

        ' Columns added by name only are String columns, so every value below is stored as text.
        ' The table gets exactly one row.
        dt_IRT = New DataTable()
        dt_IRT.Columns.Add("ReportTitle")
        dt_IRT.Columns.Add("UserID")
        dt_IRT.Columns.Add("UserName")
        dt_IRT.Columns.Add("Birthday")
        dt_IRT.Columns.Add("Sex")
        dt_IRT.Columns.Add("Height")
        dt_IRT.Columns.Add("Weight")
        dt_IRT.Columns.Add("UTraget")
        dt_IRT.Columns.Add("LTraget")
        dt_IRT.Columns.Add("BG_Unit")
        dt_IRT.Columns.Add("N1")
        dt_IRT.Columns.Add("AVG1")
        dt_IRT.Columns.Add("Max1")
        dt_IRT.Columns.Add("Min1")
        dt_IRT.Columns.Add("SD1")
        dt_IRT.Columns.Add("P1")
        dt_IRT.Columns.Add("N2")
        dt_IRT.Columns.Add("AVG2")
        dt_IRT.Columns.Add("Max2")
        dt_IRT.Columns.Add("Min2")
        dt_IRT.Columns.Add("SD2")
        dt_IRT.Columns.Add("P2")
        dt_IRT.Columns.Add("N3")
        dt_IRT.Columns.Add("AVG3")
        dt_IRT.Columns.Add("Max3")
        dt_IRT.Columns.Add("Min3")
        dt_IRT.Columns.Add("SD3")
        dt_IRT.Columns.Add("P3")
        dt_IRT.Columns.Add("N4")
        dt_IRT.Columns.Add("AVG4")
        dt_IRT.Columns.Add("Max4")
        dt_IRT.Columns.Add("Min4")
        dt_IRT.Columns.Add("SD4")
        dt_IRT.Columns.Add("P4")
        dt_IRT.Columns.Add("TID")
        dt_IRT.Columns.Add("TName")
        dt_IRT.Columns.Add("TBirthday")
        dt_IRT.Columns.Add("TSex")
        dt_IRT.Columns.Add("THeight")
        dt_IRT.Columns.Add("TWeight")
        dt_IRT.Columns.Add("TTarget")
        dt_IRT.Columns.Add("TRange")
        dt_IRT.Columns.Add("TNumber")
        dt_IRT.Columns.Add("TPercent")
        dt_IRT.Columns.Add("TMax")
        dt_IRT.Columns.Add("TMin")
        dt_IRT.Columns.Add("TAverage")
        dt_IRT.Columns.Add("TSD")
        dt_IRT.Columns.Add("TAll")
        dt_IRT.Columns.Add("TAboveTarget")
        dt_IRT.Columns.Add("TWithinTarget")
        dt_IRT.Columns.Add("TBelowTarget")
        dt_IRT.Columns.Add("TDate")
        dt_IRT.Columns.Add("TTime")
        dt_IRT.Columns.Add("TValue")
        dt_IRT.Columns.Add("TNote")
        dt_IRT.Columns.Add("NowDate")
        dt_IRT.Columns.Add("NowTime")


        Dim newRow2 As DataRow = dt_IRT.NewRow

        Dim sTitle As String = MainForm.Default.rm.GetString("Thermo")
        newRow2.Item("ReportTitle") = sTitle & " " & MainForm.Default.rm.GetString("Report")
        ' Profile fields come from dr_Now_UserProfile, the same row that scopes the query in
        ' getChart.
        newRow2.Item("UserID") = dr_Now_UserProfile.Item("UserID").ToString
        newRow2.Item("UserName") = dr_Now_UserProfile.Item("UserName").ToString
        newRow2.Item("Birthday") = PublicFunction.DateFormat(dr_Now_UserProfile.Item("Birthday").ToString, MainForm.sDateFormat)
        ' A Gender of "0" prints the male caption; any other value prints the female caption.
        If dr_Now_UserProfile.Item("Gender").ToString = "0" Then
            newRow2.Item("Sex") = MainForm.Default.rm.GetString("Sex_M")
        Else
            newRow2.Item("Sex") = MainForm.Default.rm.GetString("Sex_F")
        End If
        ' Height prints with one decimal in cm, or is split into feet and inches through
        ' chFormValue_Height_Feet and chFormValue_Height_Inch. For example, a stored 170 under cm
        ' becomes "170.0" followed by the cm caption.
        If My.Settings.Default.SHeightUnit = SHeightUnitEnum.cm Then
            newRow2.Item("Height") = String.Format("{0:F1}", Convert.ToSingle(dr_Now_UserProfile.Item("Height"))) & " " & MainForm.Default.rm.GetString("HeightUnit_cm")
        Else
            newRow2.Item("Height") = String.Format("{0:F1}", chFormValue_Height_Feet(Convert.ToSingle(dr_Now_UserProfile.Item("Height")))) & " " & MainForm.Default.rm.GetString("UserProfile_feet") & " " & String.Format("{0:F1}", chFormValue_Height_Inch(Convert.ToSingle(dr_Now_UserProfile.Item("Height")))) & " " & MainForm.Default.rm.GetString("UserProfile_inch")
        End If
        ' Weight likewise prints with one decimal, either as stored in kg or converted by
        ' chFormValue_Weight to pounds.
        If My.Settings.Default.SWeightUnit = SWeightUnitEnum.kg Then
            newRow2.Item("Weight") = String.Format("{0:F1}", Convert.ToSingle(dr_Now_UserProfile.Item("Weight"))) & " " & MainForm.Default.rm.GetString("WeightUnit_kg")
        Else
            newRow2.Item("Weight") = String.Format("{0:F1}", chFormValue_Weight(Convert.ToSingle(dr_Now_UserProfile.Item("Weight")))) & " " & MainForm.Default.rm.GetString("WeightUnit_pound")
        End If
        Dim dTmpTarger As Double

        ' The targets are read twice: as doubles to pass to IRTreportValue, and as raw values for
        ' display in UTraget and LTraget.
        dTmpTarger = Convert.ToDouble(PublicFunction.getUserProfil_TargerRange(8, True))
        Dim dTmpTarger2 As Double
        dTmpTarger2 = Convert.ToDouble(PublicFunction.getUserProfil_TargerRange(8, False))
        newRow2.Item("UTraget") = PublicFunction.getUserProfil_TargerRange(8, True)
        newRow2.Item("LTraget") = PublicFunction.getUserProfil_TargerRange(8, False)
        newRow2.Item("BG_Unit") = PublicFunction.getUserSetting_Unit_Name(8)

        Dim iGroupCount As Integer = 0
        Dim sN1 As String
        Dim sAVG1 As String
        Dim sMax1 As String
        Dim sMin1 As String
        Dim sSD1 As String

        Dim sN2 As String
        Dim sAVG2 As String
        Dim sMax2 As String
        Dim sMin2 As String
        Dim sSD2 As String

        Dim sN3 As String
        Dim sAVG3 As String
        Dim sMax3 As String
        Dim sMin3 As String
        Dim sSD3 As String

        Dim sN4 As String
        Dim sAVG4 As String
        Dim sMax4 As String
        Dim sMin4 As String
        Dim sSD4 As String
        iGroupCount = 0
        ' IRTreportValue receives the descending rows and both targets, and returns four groups of
        ' count, average, max, min and SD as strings through ByRef arguments.
        PublicFunction.IRTreportValue(dt, dTmpTarger, dTmpTarger2, sN1, sAVG1, sMax1, sMin1, sSD1, sN2, sAVG2, sMax2, sMin2, sSD2, sN3, sAVG3, sMax3, sMin3, sSD3, sN4, sAVG4, sMax4, sMin4, sSD4)
        ' iTotalCount keeps the group-1 count as the base for every percentage. iGroupCount is reset
        ' to each group's own count before that group's PercentValue call.
        Dim iTotalCount As Integer = Convert.ToInt32(sN1)
        iGroupCount = Convert.ToInt32(sN1)
        ' Parsing with the invariant culture means the returned strings must use '.' as the
        ' decimal separator. Counts are stored as parsed, while the other values are rounded to
        ' two places and formatted "f2", so "36.456" prints as "36.46".
        newRow2.Item("N1") = Single.Parse(sN1, System.Globalization.CultureInfo.InvariantCulture.NumberFormat)
        newRow2.Item("AVG1") = Math.Round(Single.Parse(sAVG1, System.Globalization.CultureInfo.InvariantCulture.NumberFormat), 2).ToString("f2")
        newRow2.Item("Max1") = Math.Round(Single.Parse(sMax1, System.Globalization.CultureInfo.InvariantCulture.NumberFormat), 2).ToString("f2")
        newRow2.Item("Min1") = Math.Round(Single.Parse(sMin1, System.Globalization.CultureInfo.InvariantCulture.NumberFormat), 2).ToString("f2")
        newRow2.Item("SD1") = Math.Round(Single.Parse(sSD1, System.Globalization.CultureInfo.InvariantCulture.NumberFormat), 2).ToString("f2")
        ' For group 1 both arguments are the same count, so its percentage is of itself.
        newRow2.Item("P1") = PercentValue(iTotalCount, iGroupCount)
        ' From here each group's count is loaded before its PercentValue call. For example, with
        ' sN1 "20" and sN2 "5", P2 is PercentValue(20, 5).
        iGroupCount = Convert.ToInt32(sN2)


        newRow2.Item("N2") = Single.Parse(sN2, System.Globalization.CultureInfo.InvariantCulture.NumberFormat)
        newRow2.Item("AVG2") = Math.Round(Single.Parse(sAVG2, System.Globalization.CultureInfo.InvariantCulture.NumberFormat), 2).ToString("f2")
        newRow2.Item("Max2") = Math.Round(Single.Parse(sMax2, System.Globalization.CultureInfo.InvariantCulture.NumberFormat), 2).ToString("f2")
        newRow2.Item("Min2") = Math.Round(Single.Parse(sMin2, System.Globalization.CultureInfo.InvariantCulture.NumberFormat), 2).ToString("f2")
        newRow2.Item("SD2") = Math.Round(Single.Parse(sSD2, System.Globalization.CultureInfo.InvariantCulture.NumberFormat), 2).ToString("f2")
        newRow2.Item("P2") = PercentValue(iTotalCount, iGroupCount)
        ' Group 3 follows the same pattern: its own count against the group-1 total.
        iGroupCount = Convert.ToInt32(sN3)
        newRow2.Item("N3") = Single.Parse(sN3, System.Globalization.CultureInfo.InvariantCulture.NumberFormat)
        newRow2.Item("AVG3") = Math.Round(Single.Parse(sAVG3, System.Globalization.CultureInfo.InvariantCulture.NumberFormat), 2).ToString("f2")
        newRow2.Item("Max3") = Math.Round(Single.Parse(sMax3, System.Globalization.CultureInfo.InvariantCulture.NumberFormat), 2).ToString("f2")
        newRow2.Item("Min3") = Math.Round(Single.Parse(sMin3, System.Globalization.CultureInfo.InvariantCulture.NumberFormat), 2).ToString("f2")
        newRow2.Item("SD3") = Math.Round(Single.Parse(sSD3, System.Globalization.CultureInfo.InvariantCulture.NumberFormat), 2).ToString("f2")
        newRow2.Item("P3") = PercentValue(iTotalCount, iGroupCount)
        ' Group 4 likewise ends with PercentValue against the group-1 total.
        iGroupCount = Convert.ToInt32(sN4)
        newRow2.Item("N4") = Single.Parse(sN4, System.Globalization.CultureInfo.InvariantCulture.NumberFormat)
        newRow2.Item("AVG4") = Math.Round(Single.Parse(sAVG4, System.Globalization.CultureInfo.InvariantCulture.NumberFormat), 2).ToString("f2")
        newRow2.Item("Max4") = Math.Round(Single.Parse(sMax4, System.Globalization.CultureInfo.InvariantCulture.NumberFormat), 2).ToString("f2")
        newRow2.Item("Min4") = Math.Round(Single.Parse(sMin4, System.Globalization.CultureInfo.InvariantCulture.NumberFormat), 2).ToString("f2")
        newRow2.Item("SD4") = Math.Round(Single.Parse(sSD4, System.Globalization.CultureInfo.InvariantCulture.NumberFormat), 2).ToString("f2")
        newRow2.Item("P4") = PercentValue(iTotalCount, iGroupCount)

        ' The T-prefixed columns hold localized caption texts, so the viewer shows labels in the
        ' current language.
        newRow2.Item("TID") = MainForm.Default.rm.GetString("UserProfile_UserID")
        newRow2.Item("TName") = MainForm.Default.rm.GetString("UserName")
        newRow2.Item("TBirthday") = MainForm.Default.rm.GetString("UserProfile_Birthday")
        newRow2.Item("TSex") = MainForm.Default.rm.GetString("UserProfile_Sex")
        newRow2.Item("THeight") = MainForm.Default.rm.GetString("UserProfile_Height")
        newRow2.Item("TWeight") = MainForm.Default.rm.GetString("UserProfile_Weight")
        ' The target caption reuses the report's title word so that it reads as that measurement's
        ' target.
        newRow2.Item("TTarget") = sTitle & " " & MainForm.Default.rm.GetString("UserProfile_BG_Target")
        newRow2.Item("TRange") = MainForm.Default.rm.GetString("RRange")
        newRow2.Item("TNumber") = MainForm.Default.rm.GetString("RNumber")
        newRow2.Item("TPercent") = MainForm.Default.rm.GetString("RPercent")
        newRow2.Item("TMax") = MainForm.Default.rm.GetString("RMax")
        newRow2.Item("TMin") = MainForm.Default.rm.GetString("RMin")
        newRow2.Item("TAverage") = MainForm.Default.rm.GetString("RAVG")
        newRow2.Item("TSD") = MainForm.Default.rm.GetString("RSD")
        newRow2.Item("TAll") = MainForm.Default.rm.GetString("RAll")
        newRow2.Item("TAboveTarget") = MainForm.Default.rm.GetString("RAbove")
        newRow2.Item("TWithinTarget") = MainForm.Default.rm.GetString("RWithin")
        newRow2.Item("TBelowTarget") = MainForm.Default.rm.GetString("RBelow")
        newRow2.Item("TDate") = MainForm.Default.rm.GetString("Date")
        newRow2.Item("TTime") = MainForm.Default.rm.GetString("Time")
        ' The value column caption includes the unit name in parentheses, matching the unit of the
        ' converted readings.
        newRow2.Item("TValue") = MainForm.Default.rm.GetString("DownLoad_DataGridView_Value") & "(" & PublicFunction.getUserSetting_Unit_Name(8) & ")"
        newRow2.Item("TNote") = MainForm.Default.rm.GetString("Note")
        ' The print date and time go through the same string helpers as the records, so they share
        ' one display format.
        newRow2.Item("NowDate") = PublicFunction.DateFormat(PublicFunction.DateTime2String_Date(DateTime.Now), MainForm.sDateFormat)
        newRow2.Item("NowTime") = PublicFunction.TimeFormat(PublicFunction.DateTime2String_Time(DateTime.Now), MainForm.sTimeFormat)

        dt_IRT.Rows.Add(newRow2)

        ' The cursor is restored before the modal dialog, which blocks until the viewer closes.
        Me.Cursor() = Cursors.Default
        ' LoadData runs before ShowDialog, and the form is disposed once the dialog returns.
        Dim dgf2 As New IRT_ReportViewerForm(dt_IRT, ds)
        dgf2.LoadData()
        dgf2.StartPosition = FormStartPosition.CenterParent

        dgf2.ShowDialog()
        dgf2.Dispose()

        ' Focus goes back to the button after the viewer closes.
        PB_OK.Focus()
    End Sub

    Private Sub PB_OK_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Hover image while the pointer is over the button.
        Me.PB_OK.Image = My.Resources.Resources.Button_OK_Select
    End Sub

    Private Sub PB_OK_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        ' Pressed image while a mouse button is held down.
        Me.PB_OK.Image = My.Resources.Resources.Button_OK_Enter
    End Sub

    Private Sub PB_OK_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        ' After a handled click, the plain image is shown once and the flag is cleared. Otherwise
        ' the pointer is still over the button, so the hover image returns.
        If (bIsShowMessageBox = True) Then
            bIsShowMessageBox = False
            Me.PB_OK.Image = My.Resources.Resources.Button_OK
        Else
            Me.PB_OK.Image = My.Resources.Resources.Button_OK_Select
        End If
    End Sub
  
    Private Sub PB_OK_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Leaving the button always restores the plain image, whatever state the flag is in.
        Me.PB_OK.Image = My.Resources.Resources.Button_OK
    End Sub

End Class
