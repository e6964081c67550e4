' Builds a blood-pressure report for the current user from the query conditions chosen in
' BpDataCondition1. getChart turns those conditions into a filter string, fills the caller's
' DataTable through its ByRef argument, and renders one of three trend charts to a byte array.
' PB_OK_Click calls getChart twice, ascending for the chart image and descending for the listed
' readings, then tabulates each reading into a DataSet. It builds a one-row table of profile,
' target, statistics and caption fields and opens BP_ReportViewerForm modally with both. The mouse
' handlers swap the OK button's images, and bIsShowMessageBox links the click to the following
' mouse-up.
Imports Teldalor.StructLibrary
Imports PCLinkMSChart

''' <summary>
''' Query form whose only action is the OK picture button; all report data is rebuilt from scratch
''' on each click, so nothing carries over between reports except the fields below.
''' </summary>
Public Class BPPrintReport
    ''' <summary>
    ''' getChart declares a local with the same name, so chart-source conversion there runs on a
    ''' fresh Record2CarolChart for each call rather than on this instance.
    ''' </summary>
    Dim R2CC As New Record2CarolChart
    ''' <summary>
    ''' Filled once in the constructor, so it holds the profile's name as it was when the form was
    ''' created; the report row reads the profile again at click time.
    ''' </summary>
    Dim UserName As String = ""
    ''' <summary>
    ''' Set True by each OK click and cleared by the next mouse-up; because WinForms raises Click
    ''' before MouseUp, the mouse-up after the modal report closes sees True and restores the plain
    ''' button image instead of the hover one.
    ''' </summary>
    Dim bIsShowMessageBox As Boolean
    ''' <summary>
    ''' Rebuilt on every click as a one-row table of untyped (string) columns that carries every
    ''' header, target, statistic and caption value to the report viewer.
    ''' </summary>
    Dim dt_BP As DataTable
    ''' <summary>
    ''' Requires PublicFunction.dr_Now_UserProfile to hold a row with a UserName column before the
    ''' form is constructed; otherwise the lookup below throws during construction.
    ''' </summary>
    Public Sub New()

        ' 此為設計工具所需的呼叫。
        InitializeComponent()

        ' 在 InitializeComponent() 呼叫之後加入任何初始設定。
        UserName = PublicFunction.dr_Now_UserProfile.Item("UserName").ToString
    End Sub

    ''' <summary>
    ''' Fills the condition combo boxes before any query can run, since getChart and PB_OK_Click
    ''' read CB_DataRange.SelectedValue and the chart-group index that these lists supply.
    ''' </summary>
    Private Sub BPPrintReport_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Call BpDataCondition1.addComboBoxData()
        Call setToolTip()
    End Sub

    ''' <summary>
    ''' The tooltip text comes from MainForm's resource manager, so it follows the application's
    ''' current language.
    ''' </summary>
    Private Sub setToolTip()
        TT_BPPrintReport.SetToolTip(PB_OK, MainForm.Default.rm.GetString("Button_Query"))
    End Sub

    ''' <summary>
    ''' Fills findData through ByRef with the queried rows and returns the rendered chart bytes;
    ''' old2new True sorts oldest first. Returns Nothing after showing the message when anything
    ''' throws, and also when the chart-group index matches none of the three cases, because
    ''' imageByte keeps its initial Nothing.
    ''' </summary>
    Private Function getChart(ByRef findData As DataTable, ByVal old2new As Boolean) As Byte()
        Dim R2CC As New Record2CarolChart
        Dim imageByte As Byte() = Nothing

        Try
            '判斷圖上所劃的趨勢格式:
            ' 1. TrendChart (趨勢圖)
            ' 2. TrendChartByTime 日平均(趨勢圖-依時間) 為橘黃色與灰色對照
            ' 3. TrendChartByWeek 星期平均 (趨勢圖-依星期)
            Dim sDate As DateTime = BpDataCondition1.DTP_BGFrom.Value.Date
            ' Both date bounds are taken with .Date so only the calendar day reaches the filter,
            ' while the two time pickers below keep their full value and only their time part is
            ' formatted.
            Dim eDate As DateTime = BpDataCondition1.DTP_BGTo.Value.Date
            Dim sTime As DateTime = BpDataCondition1.DateTimePicker1.Value
            Dim eTime As DateTime = BpDataCondition1.DateTimePicker2.Value
            ' Every query is restricted to the current user's number and the pressure parameter
            ' type; the date, time, slot and order clauses that follow are appended to this text
            ' in that order, and the result goes to findData_MResult.
            Dim condition As String = " where" & " UserNo = " & PublicFunction.dr_Now_UserProfile.Item("UserNo").ToString() & " and PParasType = " & PublicFunction.ParasType.PressureType

            '設定日期區域
            If Convert.ToInt16(BpDataCondition1.CB_DataRange.SelectedValue) <> PublicFunction.DateRange.All Then
                ' The date filter is inclusive at both ends and is added only when the range is
                ' not All; with All the pickers are ignored and the span is derived from the data
                ' further down.
                condition = condition & " and MDate >= '" & PublicFunction.DateTime2String_Date(sDate) & "'" & " and MDate <= '" & PublicFunction.DateTime2String_Date(eDate) & "'"
            End If

            '設定時間數狀態為(全部),不設定時間區域
            If BpDataCondition1.CB_TimeRange.SelectedIndex <> 0 Then
                ' Inclusive time-of-day window applied to every day independently of the date
                ' filter, so a 08:00 to 12:00 window keeps only morning readings across the whole
                ' date span.
                condition = condition & " and MTime >= '" & PublicFunction.DateTime2String_Time(sTime) & "'" & " and MTime <= '" & PublicFunction.DateTime2String_Time(eTime) & "'"
            End If

            ' Readings of the PARA1AVG slot type never reach the chart or the listing; PB_OK_Click
            ' filters them again row by row.
            condition = condition & " and PMeterSlotType" & " != " & PublicFunction.SlotTypeEnum.PARA1AVG 'not view para1avg.

            ' The sort order matters for the All-range branch below, which takes the first row as
            ' the start date and the last row as the end date; that holds chronologically only
            ' with ascending order.
            If old2new = True Then
                condition = condition & " Order by MDate " & "Asc" & "," & "MTime " & "Asc"
            Else
                condition = condition & " Order by MDate " & "Desc" & "," & "MTime " & "Desc"
            End If

            ' The caller's table is replaced here, so after a successful query PB_OK_Click sees
            ' exactly these rows even though the chart itself is built from the converted list.
            findData = PublicFunction.findData_MResult(condition)

            ' With the All range the chart span comes from the data: the first and last MDate of
            ' the result, or one month back to now when nothing matched, so an empty query still
            ' has a valid axis range.
            If Convert.ToInt16(BpDataCondition1.CB_DataRange.SelectedValue) = PublicFunction.DateRange.All Then
                If findData.Rows.Count > 0 Then
                    ' MDate is read as text and parsed with Convert.ToDateTime, so the stored date
                    ' text must be parseable under the current culture.
                    sDate = Convert.ToDateTime(findData.Rows(0).Item("Mdate").ToString())
                    eDate = Convert.ToDateTime(findData.Rows(findData.Rows.Count - 1).Item("Mdate").ToString())
                Else
                    sDate = DateTime.Now.AddMonths(-1)
                    eDate = DateTime.Now
                End If
            End If


            '-----------------------------------------------------------------------------------------------------
            Dim BP1UpperTrget, BP1LowerTrget, BP2UpperTrget, BP2LowerTrget, BP3UpperTrget, BP3LowerTrget As Single
            ' All six bounds start at zero and are filled in pairs by getTarget through its ByRef
            ' arguments; a target that getTarget leaves untouched stays zero.
            BP1UpperTrget = 0.0
            BP1LowerTrget = 0.0
            BP2UpperTrget = 0.0
            BP2LowerTrget = 0.0
            BP3UpperTrget = 0.0
            BP3LowerTrget = 0.0

            ' BP1 holds the systolic target, BP2 the diastolic target and BP3 the heart-rate
            ' target, chosen by the ParasType passed in each call.
            PublicFunction.getTarget(BP1UpperTrget, BP1LowerTrget, PublicFunction.ParasType.BP1_Sys_Target)
            PublicFunction.getTarget(BP2UpperTrget, BP2LowerTrget, PublicFunction.ParasType.BP1_Dia_Target)
            PublicFunction.getTarget(BP3UpperTrget, BP3LowerTrget, PublicFunction.ParasType.BP1_HR_Target)

            '-----------------------------------------------------------------------------------------------------

            Dim mstBPchart As stBPchart = R2CC.setSource2BP(findData)

            ' Filled by reference by Legend_Convert_BP together with sHigh; only the by-time chart
            ' consumes the pair, through setLegend.
            Dim sLow As Single = 0 'set the low display left side.
            Dim sHigh As Single = 0 'set the High display left side.

            PublicFunction.Legend_Convert_BP(sLow, sHigh)


            ' The chart-group combo picks exactly one of three chart classes; each branch
            ' configures its chart, renders it with showChart and then reads its bytes with
            ' getImage.
            Select Case Me.BpDataCondition1.BpChartGroupComboBox1.ComboBox1.SelectedIndex
                Case PublicFunction.BPChartGroup.byDay
                    '---BPLinearTrend---
                    Dim newChart As New PCLinkMSChart.PressureLinearTrend(MainForm.sDateFormat, MainForm.sTimeFormat, MainForm.MSChart_color)
                    newChart.Location = New System.Drawing.Point(3, 3)
                    newChart.BPDataList = mstBPchart.retList
                    ' Passes the largest number of readings falling on one date, as computed by
                    ' setSource2BP, to the by-day chart.
                    newChart.BPMaxRecordCountByDate = mstBPchart.i1DayMaxCount
                    newChart.setLegends(MainForm.Default.rm.GetString("DataGridView_Sys"), MainForm.Default.rm.GetString("DataGridView_Dia"), MainForm.Default.rm.GetString("Pulse"))
                    ' Three axis titles are set: date, pressure with the current unit string, and
                    ' heart rate in BPM; every numeric argument after each title is passed as
                    ' zero.
                    newChart.setAxisTitle(MainForm.Default.rm.GetString("Date"), 0, 0, 0, 0,
                                          MainForm.Default.rm.GetString("BP") & " (" & PublicFunction.getUnitString(My.Settings.Default.SBPUnit) & ")", 0, 0, 0, 0,
                                          MainForm.Default.rm.GetString("UserProfile_Heartrate") & " (" & MainForm.Default.rm.GetString("BPM") & ")", 0, 0, 0, 0)
                    ' This setter takes each target as a lower-then-upper pair, while the by-time
                    ' and by-week setters below take upper before lower; keep the orders apart
                    ' when editing.
                    newChart.setTargetRange(BP1LowerTrget, BP1UpperTrget, BP2LowerTrget, BP2UpperTrget, BP3LowerTrget, BP3UpperTrget,
                                            MainForm.Default.rm.GetString("DataGridView_Sys") & " " & MainForm.Default.rm.GetString("TargetRange"), MainForm.Default.rm.GetString("DataGridView_Dia") & " " & MainForm.Default.rm.GetString("TargetRange"), MainForm.Default.rm.GetString("Pulse") & " " & MainForm.Default.rm.GetString("TargetRange"))
                    ' The stored pressure unit setting selects the chart's unit enum, while the
                    ' label beside it comes from getUnitString on the same setting, so values and
                    ' labels switch together.
                    If My.Settings.Default.SBPUnit = PublicFunction.SBPUnitEnum.mmHG Then
                        ' Only the by-day chart receives sDate and eDate, the picker dates or the
                        ' span derived from the data when the range is All.
                        newChart.ExeQuery(sDate, eDate, MPUnitEnum.mmHg, PublicFunction.getUnitString(My.Settings.Default.SBPUnit), MainForm.Default.rm.GetString("BPM"), True)
                    Else
                        newChart.ExeQuery(sDate, eDate, MPUnitEnum.kPa, PublicFunction.getUnitString(My.Settings.Default.SBPUnit), MainForm.Default.rm.GetString("BPM"), True)
                    End If
                    newChart.showChart()
                    imageByte = newChart.getImage

                Case PublicFunction.BPChartGroup.byTime
                    '---BPLinearTrendByTime---
                    Dim newChart As New PCLinkMSChart.PressureLinearTrendByTime(MainForm.sDateFormat, MainForm.sTimeFormat, MainForm.MSChart_color)
                    newChart.Location = New System.Drawing.Point(3, 3)
                    ' The by-time chart takes the same converted list through Para1DataList, and
                    ' its ExeQuery below gets no date bounds, so its span comes only from that
                    ' list.
                    newChart.Para1DataList = mstBPchart.retList
                    newChart.setSlotName(New String() {MainForm.Default.rm.GetString("DataGridView_Sys"), MainForm.Default.rm.GetString("DataGridView_Dia"), MainForm.Default.rm.GetString("Pulse")})
                    newChart.setHiLoName(New String() {MainForm.Default.rm.GetString("Meter_display_low"), MainForm.Default.rm.GetString("Meter_display_Hi")}) '設定 低壓與高壓

                    ' The x-axis title is the visible text of the selected chart group rather than
                    ' a fixed resource string.
                    newChart.setAxisTitle(BpDataCondition1.BpChartGroupComboBox1.ComboBox1.Text, 0, 0, 0, 0,
                                    MainForm.Default.rm.GetString("BP") & " (" & PublicFunction.getUnitString(My.Settings.Default.SBPUnit) & ")", 0, 0, 0, 0,
                                    MainForm.Default.rm.GetString("UserProfile_Heartrate") & " (" & MainForm.Default.rm.GetString("BPM") & ")", 0, 0, 0, 0)
                    newChart.TimeStyle = 0 'MPTimeTrendEnum.Upper_Down_time
                    ' The localized average caption is passed to the chart through this property.
                    newChart.setShowAverage = MainForm.Default.rm.GetString("RAVG")
                    ' Each target band is given upper bound first, then lower, then a caption
                    ' built from the parameter name plus the TargetRange text.
                    newChart.setPara1TargetRange_Sys(BP1UpperTrget, BP1LowerTrget, MainForm.Default.rm.GetString("DataGridView_Sys") & " " & MainForm.Default.rm.GetString("TargetRange"))
                    newChart.setPara1TargetRange_Dia(BP2UpperTrget, BP2LowerTrget, MainForm.Default.rm.GetString("DataGridView_Dia") & " " & MainForm.Default.rm.GetString("TargetRange"))
                    newChart.setPara1TargetRange_HR(BP3UpperTrget, BP3LowerTrget, MainForm.Default.rm.GetString("Pulse") & " " & MainForm.Default.rm.GetString("TargetRange"))
                    ' Only this chart type receives the legend values computed by
                    ' Legend_Convert_BP.
                    newChart.setLegend(sLow, sHigh)
                    If (My.Settings.Default.SBPUnit = PublicFunction.SBPUnitEnum.mmHG) Then
                        ' Differs from the by-week call only in the fourth and seventh boolean
                        ' arguments, which are True here and False there.
                        newChart.ExeQuery(MPUnitEnum.mmHg, PublicFunction.getUnitString(My.Settings.Default.SBPUnit), True, True, MainForm.Default.rm.GetString("BPM"), True, True)
                    Else
                        newChart.ExeQuery(MPUnitEnum.kPa, PublicFunction.getUnitString(My.Settings.Default.SBPUnit), True, True, MainForm.Default.rm.GetString("BPM"), True, True)
                    End If
                    newChart.showChart()
                    imageByte = newChart.getImage()

                Case PublicFunction.BPChartGroup.byWeekDay
                    '---BPLinearTrendByWeek---
                    Dim weekList As New List(Of String)
                    ' Seven localized day labels are added with WeekDay_2 first and WeekDay_1
                    ' last, and the list is handed to the chart in exactly that order.
                    weekList.Add(MainForm.Default.rm.GetString("WeekDay_2"))
                    weekList.Add(MainForm.Default.rm.GetString("WeekDay_3"))
                    weekList.Add(MainForm.Default.rm.GetString("WeekDay_4"))
                    weekList.Add(MainForm.Default.rm.GetString("WeekDay_5"))
                    weekList.Add(MainForm.Default.rm.GetString("WeekDay_6"))
                    weekList.Add(MainForm.Default.rm.GetString("WeekDay_7"))
                    weekList.Add(MainForm.Default.rm.GetString("WeekDay_1"))

                    Dim newChart As New PCLinkMSChart.PressureLinearTrendByWeek(MainForm.sDateFormat, MainForm.sTimeFormat, MainForm.MSChart_color)
                    ' The week labels are assigned before the data list and the query, like the
                    ' other settings here.
                    newChart.setWeekList = weekList
                    newChart.Location = New System.Drawing.Point(3, 3)
                    newChart.Para1DataList = mstBPchart.retList
                    newChart.setSlotName(New String() {MainForm.Default.rm.GetString("DataGridView_Sys"), MainForm.Default.rm.GetString("DataGridView_Dia"), MainForm.Default.rm.GetString("Pulse")})
                    newChart.setHiLoName(New String() {MainForm.Default.rm.GetString("Meter_display_low"), MainForm.Default.rm.GetString("Meter_display_Hi")}) '設定 低壓與高壓
                    newChart.setAxisTitle(BpDataCondition1.BpChartGroupComboBox1.ComboBox1.Text, 0, 0, 0, 0,
                                          MainForm.Default.rm.GetString("BP") & " (" & PublicFunction.getUnitString(My.Settings.Default.SBPUnit) & ")", 0, 0, 0, 0,
                                          MainForm.Default.rm.GetString("UserProfile_Heartrate") & " (" & MainForm.Default.rm.GetString("BPM") & ")", 0, 0, 0, 0)
                    newChart.setShowAverage = MainForm.Default.rm.GetString("RAVG")
                    newChart.setPara1TargetRange_Sys(BP1UpperTrget, BP1LowerTrget, MainForm.Default.rm.GetString("DataGridView_Sys") & " " & MainForm.Default.rm.GetString("TargetRange"))
                    newChart.setPara1TargetRange_Dia(BP2UpperTrget, BP2LowerTrget, MainForm.Default.rm.GetString("DataGridView_Dia") & " " & MainForm.Default.rm.GetString("TargetRange"))
                    newChart.setPara1TargetRange_HR(BP3UpperTrget, BP3LowerTrget, MainForm.Default.rm.GetString("Pulse") & " " & MainForm.Default.rm.GetString("TargetRange"))
                    If My.Settings.Default.SBPUnit = PublicFunction.SBPUnitEnum.mmHG Then
                        ' Passes False where the by-time chart passes True in the fourth and
                        ' seventh boolean arguments; all other arguments follow the same pattern.
                        newChart.ExeQuery(MPUnitEnum.mmHg, PublicFunction.getUnitString(My.Settings.Default.SBPUnit), True, False, MainForm.Default.rm.GetString("BPM"), True, False)
                    Else
                        newChart.ExeQuery(MPUnitEnum.kPa, PublicFunction.getUnitString(My.Settings.Default.SBPUnit), True, False, MainForm.Default.rm.GetString("BPM"), True, False)
                    End If
                    newChart.showChart()
                    imageByte = newChart.getImage()

            End Select

            ' Reached for every chart group; imageByte is still Nothing here when no case matched.
            Return imageByte
        Catch ex As Exception
            ' Any failure, including one in the query, is reported to the user and turned into a
            ' Nothing result; findData may already hold rows if the failure came after the query.
            MessageBox.Show(ex.Message)
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Validates the date range, gathers the chart image and reading rows into imageDS, builds the
    ''' one-row dt_BP, and shows the report modally; nothing is displayed when validation fails.
    ''' </summary>
    Private Sub PB_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PB_OK.Click
        ' Raised before the modal dialog opens so the mouse-up after it closes resets the button
        ' image.
        bIsShowMessageBox = True
        Me.Focus()
        '判斷日期區間選定是否有茄正常
        If Convert.ToInt16(BpDataCondition1.CB_DataRange.SelectedValue) <> PublicFunction.DateRange.All Then
            ' The date range is only checked when a specific range is chosen; on failure the
            ' handler exits before the cursor or any table changes.
            If PublicFunction.checkTimeRange(BpDataCondition1.DTP_BGFrom.Value.Date, BpDataCondition1.DTP_BGTo.Value.Date) = False Then
                MessageBox.Show(MainForm.Default.rm.GetString("DateRangeWrong"), MainForm.APP_Title)
                Exit Sub
            End If
        End If

        ' Passed ByRef into getChart, which replaces it with the query result.
        Dim findData As DataTable = Nothing

        BpDataCondition1.Label4.Focus()  '147640 藉此讓MsFlexGrid離開Edit狀態
        ' The wait cursor stays until the report row is finished and is switched back just before
        ' the viewer opens.
        Me.Cursor = Cursors.WaitCursor

        ' Tables are addressed below by index 0 and 1, so ImageBP must be added before
        ' DataResultBP.
        Dim imageDS As New DataSet
        imageDS.Tables.Add("ImageBP")
        imageDS.Tables.Item(0).Columns.Add("image", Type.GetType("System.Byte[]"))
        Dim imageDR As DataRow = imageDS.Tables.Item(0).NewRow
        ' The report image comes from the ascending (oldest-first) query, so that chart runs in
        ' chronological order.
        imageDR.Item(0) = getChart(findData, True)

        imageDS.Tables.Item(0).Rows.Add(imageDR)
        findData = Nothing
        ' Re-runs the query newest first and ignores the returned image; only the refilled
        ' findData is used, for the listing and the statistics below.
        getChart(findData, False)
        imageDS.Tables.Add("DataResultBP")
        ' Every listing column is a string because values are stored already formatted with their
        ' unit text.
        imageDS.Tables.Item(1).Columns.Add("M_Date", Type.GetType("System.String"))
        imageDS.Tables.Item(1).Columns.Add("M_Time", Type.GetType("System.String"))
        imageDS.Tables.Item(1).Columns.Add("M_Value1", Type.GetType("System.String"))
        imageDS.Tables.Item(1).Columns.Add("M_Value2", Type.GetType("System.String"))
        imageDS.Tables.Item(1).Columns.Add("M_Value3", Type.GetType("System.String"))
        imageDS.Tables.Item(1).Columns.Add("M_Note", Type.GetType("System.String"))
        Dim ReportTitle As String = MainForm.Default.rm.GetString("BP")
        ' findData stays Nothing when the second getChart failed before its query finished; the
        ' listing table then stays empty.
        If findData IsNot Nothing Then
            Dim MDate As String = String.Empty
            Dim MTime As String = String.Empty
            Dim s_Value As String = String.Empty
            Dim d_Value As String = String.Empty
            Dim p_Value As String = String.Empty
            Dim Note As String = String.Empty
            For Each dr As DataRow In findData.Rows
                ' Rows of the PARA1AVG slot type are skipped here as well as in the query text.
                If Convert.ToInt16(dr.Item("PMeterSlotType")) <> PublicFunction.SlotTypeEnum.PARA1AVG Then
                    MDate = ""
                    MTime = ""
                    s_Value = ""
                    d_Value = ""
                    p_Value = ""
                    Note = ""

                    ' Date and time are reformatted with the application's configured display
                    ' formats.
                    MDate = PublicFunction.DateFormat(dr.Item("MDate").ToString, MainForm.sDateFormat)
                    MTime = PublicFunction.TimeFormat(dr.Item("MTime").ToString, MainForm.sTimeFormat)
                    ' Systolic (PValue1) is passed to BPValueTransfer with the rounding returned
                    ' by getMeterRound for this row's meter and parameter type, then suffixed with
                    ' the configured pressure unit; diastolic below follows the same path with
                    ' PValue2.
                    s_Value = PublicFunction.BPValueTransfer(Convert.ToSingle(dr.Item("PValue1")), PublicFunction.getMeterRound(dr.Item("MeterNo").ToString, CType(Convert.ToInt16(dr.Item("PParasType").ToString), PublicFunction.ParasType))) & " " & PublicFunction.getUnitString(My.Settings.Default.SBPUnit)
                    d_Value = PublicFunction.BPValueTransfer(Convert.ToSingle(dr.Item("PValue2")), PublicFunction.getMeterRound(dr.Item("MeterNo").ToString, CType(Convert.ToInt16(dr.Item("PParasType").ToString), PublicFunction.ParasType))) & " " & PublicFunction.getUnitString(My.Settings.Default.SBPUnit)
                    ' Pulse (PValue3) is written as its Single value plus the BPM label, with no
                    ' unit conversion or meter rounding.
                    p_Value = Convert.ToSingle(dr.Item("PValue3")) & " " & MainForm.Default.rm.GetString("BPM")
                    Note = dr.Item("Note").ToString
                    Dim newRow As DataRow = imageDS.Tables.Item(1).NewRow
                    newRow.Item(0) = MDate
                    newRow.Item(1) = MTime
                    newRow.Item(2) = s_Value
                    newRow.Item(3) = d_Value
                    newRow.Item(4) = p_Value
                    newRow.Item(5) = Note
                    imageDS.Tables.Item(1).Rows.Add(newRow)
                End If
            Next
        End If


        ' A fresh table per click; the column names here are the field names the report viewer
        ' reads from this row, spellings included.
        dt_BP = New DataTable
        dt_BP.Columns.Add("ReportTitle")
        dt_BP.Columns.Add("UserID")
        dt_BP.Columns.Add("UserName")
        dt_BP.Columns.Add("Birthday")
        dt_BP.Columns.Add("Sex")
        dt_BP.Columns.Add("Height")
        dt_BP.Columns.Add("Weight")
        dt_BP.Columns.Add("Sys_LTraget")
        dt_BP.Columns.Add("Sys_UTraget")
        dt_BP.Columns.Add("Dia_LTraget")
        dt_BP.Columns.Add("Dia_UTraget")
        dt_BP.Columns.Add("HR_LTraget")
        dt_BP.Columns.Add("HR_UTraget")
        dt_BP.Columns.Add("BP_Unit")
        dt_BP.Columns.Add("HR_Unit")
        dt_BP.Columns.Add("S_N1")
        dt_BP.Columns.Add("S_AVG1")
        dt_BP.Columns.Add("S_Max1")
        dt_BP.Columns.Add("S_Min1")
        dt_BP.Columns.Add("S_SD1")
        dt_BP.Columns.Add("S_P1")
        dt_BP.Columns.Add("S_N2")
        dt_BP.Columns.Add("S_AVG2")
        dt_BP.Columns.Add("S_Max2")
        dt_BP.Columns.Add("S_Min2")
        dt_BP.Columns.Add("S_SD2")
        dt_BP.Columns.Add("S_P2")
        dt_BP.Columns.Add("S_N3")
        dt_BP.Columns.Add("S_AVG3")
        dt_BP.Columns.Add("S_Max3")
        dt_BP.Columns.Add("S_Min3")
        dt_BP.Columns.Add("S_SD3")
        dt_BP.Columns.Add("S_P3")
        dt_BP.Columns.Add("S_N4")
        dt_BP.Columns.Add("S_AVG4")
        dt_BP.Columns.Add("S_Max4")
        dt_BP.Columns.Add("S_Min4")
        dt_BP.Columns.Add("S_SD4")
        dt_BP.Columns.Add("S_P4")
        dt_BP.Columns.Add("D_N1")
        dt_BP.Columns.Add("D_AVG1")
        dt_BP.Columns.Add("D_Max1")
        dt_BP.Columns.Add("D_Min1")
        dt_BP.Columns.Add("D_SD1")
        dt_BP.Columns.Add("D_P1")
        dt_BP.Columns.Add("D_N2")
        dt_BP.Columns.Add("D_AVG2")
        dt_BP.Columns.Add("D_Max2")
        dt_BP.Columns.Add("D_Min2")
        dt_BP.Columns.Add("D_SD2")
        dt_BP.Columns.Add("D_P2")
        dt_BP.Columns.Add("D_N3")
        dt_BP.Columns.Add("D_AVG3")
        dt_BP.Columns.Add("D_Max3")
        dt_BP.Columns.Add("D_Min3")
        dt_BP.Columns.Add("D_SD3")
        dt_BP.Columns.Add("D_P3")
        dt_BP.Columns.Add("D_N4")
        dt_BP.Columns.Add("D_AVG4")
        dt_BP.Columns.Add("D_Max4")
        dt_BP.Columns.Add("D_Min4")
        dt_BP.Columns.Add("D_SD4")
        dt_BP.Columns.Add("D_P4")
        dt_BP.Columns.Add("H_N1")
        dt_BP.Columns.Add("H_AVG1")
        dt_BP.Columns.Add("H_Max1")
        dt_BP.Columns.Add("H_Min1")
        dt_BP.Columns.Add("H_SD1")
        dt_BP.Columns.Add("H_P1")
        dt_BP.Columns.Add("H_N2")
        dt_BP.Columns.Add("H_AVG2")
        dt_BP.Columns.Add("H_Max2")
        dt_BP.Columns.Add("H_Min2")
        dt_BP.Columns.Add("H_SD2")
        dt_BP.Columns.Add("H_P2")
        dt_BP.Columns.Add("H_N3")
        dt_BP.Columns.Add("H_AVG3")
        dt_BP.Columns.Add("H_Max3")
        dt_BP.Columns.Add("H_Min3")
        dt_BP.Columns.Add("H_SD3")
        dt_BP.Columns.Add("H_P3")
        dt_BP.Columns.Add("H_N4")
        dt_BP.Columns.Add("H_AVG4")
        dt_BP.Columns.Add("H_Max4")
        dt_BP.Columns.Add("H_Min4")
        dt_BP.Columns.Add("H_SD4")
        dt_BP.Columns.Add("H_P4")
        dt_BP.Columns.Add("TID")
        dt_BP.Columns.Add("TName")
        dt_BP.Columns.Add("TBirthday")
        dt_BP.Columns.Add("TSex")
        dt_BP.Columns.Add("THeight")
        dt_BP.Columns.Add("TWeight")
        dt_BP.Columns.Add("TSysTarget")
        dt_BP.Columns.Add("TDiaTarget")
        dt_BP.Columns.Add("THRTarget")
        dt_BP.Columns.Add("TRange")
        dt_BP.Columns.Add("TNumber")
        dt_BP.Columns.Add("TPercent")
        dt_BP.Columns.Add("TMax")
        dt_BP.Columns.Add("TMin")
        dt_BP.Columns.Add("TAverage")
        dt_BP.Columns.Add("TSD")
        dt_BP.Columns.Add("TAll")
        dt_BP.Columns.Add("TAbove")
        dt_BP.Columns.Add("TWithin")
        dt_BP.Columns.Add("TBelow")
        dt_BP.Columns.Add("TDate")
        dt_BP.Columns.Add("TTime")
        dt_BP.Columns.Add("TSys")
        dt_BP.Columns.Add("TDia")
        dt_BP.Columns.Add("TPulse")
        dt_BP.Columns.Add("TNote")
        dt_BP.Columns.Add("NowDate")
        dt_BP.Columns.Add("NowTime")
        ' The table holds exactly one row, filled field by field below and added only at the end.
        Dim dr_BP As DataRow = dt_BP.NewRow
        'Final Template
        dr_BP.Item("ReportTitle") = ReportTitle & " " & MainForm.Default.rm.GetString("Report")
        dr_BP.Item("UserID") = PublicFunction.dr_Now_UserProfile.Item("UserID").ToString
        dr_BP.Item("UserName") = PublicFunction.dr_Now_UserProfile.Item("UserName").ToString
        dr_BP.Item("Birthday") = PublicFunction.DateFormat(PublicFunction.dr_Now_UserProfile.Item("Birthday").ToString, MainForm.sDateFormat)
        ' Only a Gender value of "0" gives the male label; any other value, empty included, gives
        ' the female label.
        If (PublicFunction.dr_Now_UserProfile.Item("Gender").ToString = "0") Then
            dr_BP.Item("Sex") = MainForm.Default.rm.GetString("Sex_M")
        Else
            dr_BP.Item("Sex") = MainForm.Default.rm.GetString("Sex_F")
        End If

        ' With centimetres the stored height is shown with one decimal; otherwise the stored value
        ' is converted into a feet part and an inch part, each shown with one decimal and its own
        ' label.
        If My.Settings.Default.SHeightUnit = PublicFunction.SHeightUnitEnum.cm Then
            dr_BP.Item("Height") = String.Format("{0:F1}", Convert.ToSingle(PublicFunction.dr_Now_UserProfile.Item("Height"))) & " " & MainForm.Default.rm.GetString("HeightUnit_cm")

        Else
            dr_BP.Item("Height") = String.Format("{0:F1}", PublicFunction.chFormValue_Height_Feet(Convert.ToSingle(PublicFunction.dr_Now_UserProfile.Item("Height")))) & " " & MainForm.Default.rm.GetString("UserProfile_feet") & " " & String.Format("{0:F1}", PublicFunction.chFormValue_Height_Inch(Convert.ToSingle(PublicFunction.dr_Now_UserProfile.Item("Height")))) & " " & MainForm.Default.rm.GetString("UserProfile_inch")

        End If

        ' Weight follows the same pattern: the stored value in kg with one decimal, or
        ' chFormValue_Weight of it labelled in pounds.
        If My.Settings.Default.SWeightUnit = PublicFunction.SWeightUnitEnum.kg Then
            dr_BP.Item("Weight") = String.Format("{0:F1}", Convert.ToSingle(PublicFunction.dr_Now_UserProfile.Item("Weight"))) & " " & MainForm.Default.rm.GetString("WeightUnit_kg")

        Else
            dr_BP.Item("Weight") = String.Format("{0:F1}", PublicFunction.chFormValue_Weight(Convert.ToSingle(PublicFunction.dr_Now_UserProfile.Item("Weight")))) & " " & MainForm.Default.rm.GetString("WeightUnit_pound")

        End If

        ' The targets are read again here instead of reusing getChart's locals, with the same zero
        ' start and the same three getTarget calls.
        Dim BP1UpperTrget, BP1LowerTrget, BP2UpperTrget, BP2LowerTrget, BP3UpperTrget, BP3LowerTrget As Single
        BP1UpperTrget = 0.0
        BP1LowerTrget = 0.0
        BP2UpperTrget = 0.0
        BP2LowerTrget = 0.0
        BP3UpperTrget = 0.0
        BP3LowerTrget = 0.0

        PublicFunction.getTarget(BP1UpperTrget, BP1LowerTrget, PublicFunction.ParasType.BP1_Sys_Target)
        PublicFunction.getTarget(BP2UpperTrget, BP2LowerTrget, PublicFunction.ParasType.BP1_Dia_Target)
        PublicFunction.getTarget(BP3UpperTrget, BP3LowerTrget, PublicFunction.ParasType.BP1_HR_Target)
        ' In mmHg the bounds are truncated toward zero and shown as integers, so 139.8 becomes
        ' 139; in other units they keep one decimal, so 18.66 becomes "18.7". Heart-rate bounds
        ' are stored unformatted in both cases.
        If My.Settings.Default.SBPUnit = PublicFunction.SBPUnitEnum.mmHG Then
            dr_BP.Item("Sys_LTraget") = CInt(Fix(BP1LowerTrget))
            dr_BP.Item("Sys_UTraget") = CInt(Fix(BP1UpperTrget))
            dr_BP.Item("Dia_LTraget") = CInt(Fix(BP2LowerTrget))
            dr_BP.Item("Dia_UTraget") = CInt(Fix(BP2UpperTrget))
        Else
            dr_BP.Item("Sys_LTraget") = String.Format("{0:F1}", BP1LowerTrget)
            dr_BP.Item("Sys_UTraget") = String.Format("{0:F1}", BP1UpperTrget)
            dr_BP.Item("Dia_LTraget") = String.Format("{0:F1}", BP2LowerTrget)
            dr_BP.Item("Dia_UTraget") = String.Format("{0:F1}", BP2UpperTrget)
        End If
        dr_BP.Item("HR_LTraget") = BP3LowerTrget
        dr_BP.Item("HR_UTraget") = BP3UpperTrget
        dr_BP.Item("BP_Unit") = PublicFunction.getUnitString(My.Settings.Default.SBPUnit)
        dr_BP.Item("HR_Unit") = MainForm.Default.rm.GetString("BPM")
        '//S_N
        Dim i_ALL As Integer
        Dim iGroupCount As Integer = 0
        Dim sN1, sAVG1, sMax1, sMin1, sSD1, sN2, sAVG2, sMax2, sMin2, sSD2, sN3, sAVG3, sMax3, sMin3, sSD3, sN4, sAVG4, sMax4, sMin4, sSD4 As String
        ' Parameter index 1 asks BPreportValue for systolic figures against the systolic targets;
        ' it fills the twenty strings by reference as four groups, each holding count, average,
        ' maximum, minimum and standard deviation.
        PublicFunction.BPreportValue(1, findData, BP1UpperTrget, BP1LowerTrget, sN1, sAVG1, sMax1, sMin1, sSD1, sN2, sAVG2, sMax2, sMin2, sSD2, sN3, sAVG3, sMax3, sMin3, sSD3, sN4, sAVG4, sMax4, sMin4, sSD4)

        ' Group 1's count is taken as the total, so every percentage of this parameter is relative
        ' to it and group 1's own percentage compares the total with itself.
        i_ALL = Convert.ToInt32(sN1)
        ' iGroupCount holds the count of the group being written, which PercentValue sets
        ' against i_ALL.
        iGroupCount = Convert.ToInt32(sN1)
        dr_BP.Item("S_N1") = sN1

        ' The figures are parsed with the invariant culture, rounded to two places and formatted
        ' with two decimals, so "118.333" becomes "118.33".
        dr_BP.Item("S_AVG1") = Math.Round(Single.Parse(sAVG1, System.Globalization.CultureInfo.InvariantCulture.NumberFormat), 2).ToString("f2")
        dr_BP.Item("S_Max1") = Math.Round(Single.Parse(sMax1, System.Globalization.CultureInfo.InvariantCulture.NumberFormat), 2).ToString("f2")
        dr_BP.Item("S_Min1") = Math.Round(Single.Parse(sMin1, System.Globalization.CultureInfo.InvariantCulture.NumberFormat), 2).ToString("f2")
        dr_BP.Item("S_SD1") = Math.Round(Single.Parse(sSD1, System.Globalization.CultureInfo.InvariantCulture.NumberFormat), 2).ToString("f2")
        dr_BP.Item("S_P1") = PublicFunction.PercentValue(i_ALL, iGroupCount)

        ' Group 2 reuses the same total; only the group count changes.
        iGroupCount = Convert.ToInt32(sN2)

        dr_BP.Item("S_N2") = sN2
        dr_BP.Item("S_AVG2") = Math.Round(Single.Parse(sAVG2, System.Globalization.CultureInfo.InvariantCulture.NumberFormat), 2).ToString("f2")
        dr_BP.Item("S_Max2") = Math.Round(Single.Parse(sMax2, System.Globalization.CultureInfo.InvariantCulture.NumberFormat), 2).ToString("f2")
        dr_BP.Item("S_Min2") = Math.Round(Single.Parse(sMin2, System.Globalization.CultureInfo.InvariantCulture.NumberFormat), 2).ToString("f2")
        dr_BP.Item("S_SD2") = Math.Round(Single.Parse(sSD2, System.Globalization.CultureInfo.InvariantCulture.NumberFormat), 2).ToString("f2")
        dr_BP.Item("S_P2") = PublicFunction.PercentValue(i_ALL, iGroupCount)
        iGroupCount = Convert.ToInt32(sN3)
        dr_BP.Item("S_N3") = sN3
        dr_BP.Item("S_AVG3") = Math.Round(Single.Parse(sAVG3, System.Globalization.CultureInfo.InvariantCulture.NumberFormat), 2).ToString("f2")
        dr_BP.Item("S_Max3") = Math.Round(Single.Parse(sMax3, System.Globalization.CultureInfo.InvariantCulture.NumberFormat), 2).ToString("f2")
        dr_BP.Item("S_Min3") = Math.Round(Single.Parse(sMin3, System.Globalization.CultureInfo.InvariantCulture.NumberFormat), 2).ToString("f2")
        dr_BP.Item("S_SD3") = Math.Round(Single.Parse(sSD3, System.Globalization.CultureInfo.InvariantCulture.NumberFormat), 2).ToString("f2")
        dr_BP.Item("S_P3") = PublicFunction.PercentValue(i_ALL, iGroupCount)
        iGroupCount = Convert.ToInt32(sN4)
        dr_BP.Item("S_N4") = sN4
        dr_BP.Item("S_AVG4") = Math.Round(Single.Parse(sAVG4, System.Globalization.CultureInfo.InvariantCulture.NumberFormat), 2).ToString("f2")
        dr_BP.Item("S_Max4") = Math.Round(Single.Parse(sMax4, System.Globalization.CultureInfo.InvariantCulture.NumberFormat), 2).ToString("f2")
        dr_BP.Item("S_Min4") = Math.Round(Single.Parse(sMin4, System.Globalization.CultureInfo.InvariantCulture.NumberFormat), 2).ToString("f2")
        dr_BP.Item("S_SD4") = Math.Round(Single.Parse(sSD4, System.Globalization.CultureInfo.InvariantCulture.NumberFormat), 2).ToString("f2")
        dr_BP.Item("S_P4") = PublicFunction.PercentValue(i_ALL, iGroupCount)


        ' Parameter index 2 gives diastolic figures against the diastolic targets, overwriting the
        ' same twenty strings, so the systolic values must all be written before this call.
        PublicFunction.BPreportValue(2, findData, BP2UpperTrget, BP2LowerTrget, sN1, sAVG1, sMax1, sMin1, sSD1, sN2, sAVG2, sMax2, sMin2, sSD2, sN3, sAVG3, sMax3, sMin3, sSD3, sN4, sAVG4, sMax4, sMin4, sSD4)
        ' The total is reset from the diastolic group 1 count, so diastolic percentages never use
        ' the systolic total.
        i_ALL = Convert.ToInt32(sN1)
        iGroupCount = Convert.ToInt32(sN1)
        dr_BP.Item("D_N1") = sN1

        dr_BP.Item("D_AVG1") = Math.Round(Single.Parse(sAVG1, System.Globalization.CultureInfo.InvariantCulture.NumberFormat), 2).ToString("f2")
        dr_BP.Item("D_Max1") = Math.Round(Single.Parse(sMax1, System.Globalization.CultureInfo.InvariantCulture.NumberFormat), 2).ToString("f2")
        dr_BP.Item("D_Min1") = Math.Round(Single.Parse(sMin1, System.Globalization.CultureInfo.InvariantCulture.NumberFormat), 2).ToString("f2")
        dr_BP.Item("D_SD1") = Math.Round(Single.Parse(sSD1, System.Globalization.CultureInfo.InvariantCulture.NumberFormat), 2).ToString("f2")
        dr_BP.Item("D_P1") = PublicFunction.PercentValue(i_ALL, iGroupCount)

        iGroupCount = Convert.ToInt32(sN2)
        dr_BP.Item("D_N2") = sN2
        dr_BP.Item("D_AVG2") = Math.Round(Single.Parse(sAVG2, System.Globalization.CultureInfo.InvariantCulture.NumberFormat), 2).ToString("f2")
        dr_BP.Item("D_Max2") = Math.Round(Single.Parse(sMax2, System.Globalization.CultureInfo.InvariantCulture.NumberFormat), 2).ToString("f2")
        dr_BP.Item("D_Min2") = Math.Round(Single.Parse(sMin2, System.Globalization.CultureInfo.InvariantCulture.NumberFormat), 2).ToString("f2")
        dr_BP.Item("D_SD2") = Math.Round(Single.Parse(sSD2, System.Globalization.CultureInfo.InvariantCulture.NumberFormat), 2).ToString("f2")
        dr_BP.Item("D_P2") = PublicFunction.PercentValue(i_ALL, iGroupCount)
        iGroupCount = Convert.ToInt32(sN3)
        dr_BP.Item("D_N3") = sN3
        dr_BP.Item("D_AVG3") = Math.Round(Single.Parse(sAVG3, System.Globalization.CultureInfo.InvariantCulture.NumberFormat), 2).ToString("f2")
        dr_BP.Item("D_Max3") = Math.Round(Single.Parse(sMax3, System.Globalization.CultureInfo.InvariantCulture.NumberFormat), 2).ToString("f2")
        dr_BP.Item("D_Min3") = Math.Round(Single.Parse(sMin3, System.Globalization.CultureInfo.InvariantCulture.NumberFormat), 2).ToString("f2")
        dr_BP.Item("D_SD3") = Math.Round(Single.Parse(sSD3, System.Globalization.CultureInfo.InvariantCulture.NumberFormat), 2).ToString("f2")
        dr_BP.Item("D_P3") = PublicFunction.PercentValue(i_ALL, iGroupCount)
        iGroupCount = Convert.ToInt32(sN4)
        dr_BP.Item("D_N4") = sN4
        dr_BP.Item("D_AVG4") = Math.Round(Single.Parse(sAVG4, System.Globalization.CultureInfo.InvariantCulture.NumberFormat), 2).ToString("f2")
        dr_BP.Item("D_Max4") = Math.Round(Single.Parse(sMax4, System.Globalization.CultureInfo.InvariantCulture.NumberFormat), 2).ToString("f2")
        dr_BP.Item("D_Min4") = Math.Round(Single.Parse(sMin4, System.Globalization.CultureInfo.InvariantCulture.NumberFormat), 2).ToString("f2")
        dr_BP.Item("D_SD4") = Math.Round(Single.Parse(sSD4, System.Globalization.CultureInfo.InvariantCulture.NumberFormat), 2).ToString("f2")
        dr_BP.Item("D_P4") = PublicFunction.PercentValue(i_ALL, iGroupCount)

        ' Parameter index 3 gives heart-rate figures against the heart-rate targets, again
        ' overwriting the shared strings.
        PublicFunction.BPreportValue(3, findData, BP3UpperTrget, BP3LowerTrget, sN1, sAVG1, sMax1, sMin1, sSD1, sN2, sAVG2, sMax2, sMin2, sSD2, sN3, sAVG3, sMax3, sMin3, sSD3, sN4, sAVG4, sMax4, sMin4, sSD4)
        ' The heart-rate total likewise comes from its own group 1 count.
        i_ALL = Convert.ToInt32(sN1)
        iGroupCount = Convert.ToInt32(sN1)
        dr_BP.Item("H_N1") = sN1

        dr_BP.Item("H_AVG1") = Math.Round(Single.Parse(sAVG1, System.Globalization.CultureInfo.InvariantCulture.NumberFormat), 2).ToString("f2")
        dr_BP.Item("H_Max1") = Math.Round(Single.Parse(sMax1, System.Globalization.CultureInfo.InvariantCulture.NumberFormat), 2).ToString("f2")
        dr_BP.Item("H_Min1") = Math.Round(Single.Parse(sMin1, System.Globalization.CultureInfo.InvariantCulture.NumberFormat), 2).ToString("f2")
        dr_BP.Item("H_SD1") = Math.Round(Single.Parse(sSD1, System.Globalization.CultureInfo.InvariantCulture.NumberFormat), 2).ToString("f2")
        dr_BP.Item("H_P1") = PublicFunction.PercentValue(i_ALL, iGroupCount)
        iGroupCount = Convert.ToInt32(sN2)
        dr_BP.Item("H_N2") = sN2
        dr_BP.Item("H_AVG2") = Math.Round(Single.Parse(sAVG2, System.Globalization.CultureInfo.InvariantCulture.NumberFormat), 2).ToString("f2")
        dr_BP.Item("H_Max2") = Math.Round(Single.Parse(sMax2, System.Globalization.CultureInfo.InvariantCulture.NumberFormat), 2).ToString("f2")
        dr_BP.Item("H_Min2") = Math.Round(Single.Parse(sMin2, System.Globalization.CultureInfo.InvariantCulture.NumberFormat), 2).ToString("f2")
        dr_BP.Item("H_SD2") = Math.Round(Single.Parse(sSD2, System.Globalization.CultureInfo.InvariantCulture.NumberFormat), 2).ToString("f2")
        dr_BP.Item("H_P2") = PublicFunction.PercentValue(i_ALL, iGroupCount)
        iGroupCount = Convert.ToInt32(sN3)
        dr_BP.Item("H_N3") = sN3
        dr_BP.Item("H_AVG3") = Math.Round(Single.Parse(sAVG3, System.Globalization.CultureInfo.InvariantCulture.NumberFormat), 2).ToString("f2")
        dr_BP.Item("H_Max3") = Math.Round(Single.Parse(sMax3, System.Globalization.CultureInfo.InvariantCulture.NumberFormat), 2).ToString("f2")
        dr_BP.Item("H_Min3") = Math.Round(Single.Parse(sMin3, System.Globalization.CultureInfo.InvariantCulture.NumberFormat), 2).ToString("f2")
        dr_BP.Item("H_SD3") = Math.Round(Single.Parse(sSD3, System.Globalization.CultureInfo.InvariantCulture.NumberFormat), 2).ToString("f2")
        dr_BP.Item("H_P3") = PublicFunction.PercentValue(i_ALL, iGroupCount)
        iGroupCount = Convert.ToInt32(sN4)
        dr_BP.Item("H_N4") = sN4
        dr_BP.Item("H_AVG4") = Math.Round(Single.Parse(sAVG4, System.Globalization.CultureInfo.InvariantCulture.NumberFormat), 2).ToString("f2")
        dr_BP.Item("H_Max4") = Math.Round(Single.Parse(sMax4, System.Globalization.CultureInfo.InvariantCulture.NumberFormat), 2).ToString("f2")
        dr_BP.Item("H_Min4") = Math.Round(Single.Parse(sMin4, System.Globalization.CultureInfo.InvariantCulture.NumberFormat), 2).ToString("f2")
        dr_BP.Item("H_SD4") = Math.Round(Single.Parse(sSD4, System.Globalization.CultureInfo.InvariantCulture.NumberFormat), 2).ToString("f2")
        dr_BP.Item("H_P4") = PublicFunction.PercentValue(i_ALL, iGroupCount)


        ' The T-prefixed fields carry localized caption text for the report's labels, so the
        ' printed layout follows the application language.
        dr_BP.Item("TID") = MainForm.Default.rm.GetString("UserProfile_UserID")
        dr_BP.Item("TName") = MainForm.Default.rm.GetString("UserName")
        dr_BP.Item("TBirthday") = MainForm.Default.rm.GetString("UserProfile_Birthday")
        dr_BP.Item("TSex") = MainForm.Default.rm.GetString("UserProfile_Sex")
        dr_BP.Item("THeight") = MainForm.Default.rm.GetString("UserProfile_Height")
        dr_BP.Item("TWeight") = MainForm.Default.rm.GetString("UserProfile_Weight")

        ' All three target captions combine a parameter name with the UserProfile_BG_Target text.
        dr_BP.Item("TSysTarget") = MainForm.Default.rm.GetString("DataGridView_Sys") & " " & MainForm.Default.rm.GetString("UserProfile_BG_Target")
        dr_BP.Item("TDiaTarget") = MainForm.Default.rm.GetString("DataGridView_Dia") & " " & MainForm.Default.rm.GetString("UserProfile_BG_Target")
        dr_BP.Item("THRTarget") = MainForm.Default.rm.GetString("UserProfile_Heartrate") & " " & MainForm.Default.rm.GetString("UserProfile_BG_Target")
        dr_BP.Item("TRange") = MainForm.Default.rm.GetString("RRange")
        dr_BP.Item("TNumber") = MainForm.Default.rm.GetString("RNumber")
        dr_BP.Item("TPercent") = MainForm.Default.rm.GetString("RPercent")
        dr_BP.Item("TMax") = MainForm.Default.rm.GetString("RMax")
        dr_BP.Item("TMin") = MainForm.Default.rm.GetString("RMin")
        dr_BP.Item("TAverage") = MainForm.Default.rm.GetString("RAVG")
        dr_BP.Item("TSD") = MainForm.Default.rm.GetString("RSD")
        dr_BP.Item("TAll") = MainForm.Default.rm.GetString("RAll")
        dr_BP.Item("TAbove") = MainForm.Default.rm.GetString("RAbove")
        dr_BP.Item("TWithin") = MainForm.Default.rm.GetString("RWithin")
        dr_BP.Item("TBelow") = MainForm.Default.rm.GetString("RBelow")
        dr_BP.Item("TDate") = MainForm.Default.rm.GetString("Date")
        dr_BP.Item("TTime") = MainForm.Default.rm.GetString("Time")
        dr_BP.Item("TSys") = MainForm.Default.rm.GetString("DataGridView_Sys")
        dr_BP.Item("TDia") = MainForm.Default.rm.GetString("DataGridView_Dia")
        dr_BP.Item("TPulse") = MainForm.Default.rm.GetString("Pulse")
        dr_BP.Item("TNote") = MainForm.Default.rm.GetString("Note")

        ' The print date and time go through the same string conversion and display formats as the
        ' listed readings.
        dr_BP.Item("NowDate") = PublicFunction.DateFormat(PublicFunction.DateTime2String_Date(Date.Now), MainForm.sDateFormat)
        dr_BP.Item("NowTime") = PublicFunction.TimeFormat(PublicFunction.DateTime2String_Time(Date.Now), MainForm.sTimeFormat)

        ' The cursor is restored before the modal viewer opens, so the viewer does not show the
        ' wait cursor.
        dt_BP.Rows.Add(dr_BP)
        Me.Cursor = Cursors.Default

        ' The viewer receives the one-row field table and the image/listing DataSet; LoadData runs
        ' before ShowDialog, and the form is disposed explicitly because a form shown with
        ' ShowDialog is not disposed when it closes.
        Dim DisplayReport As New BP_ReportViewerForm(dt_BP, imageDS)
        DisplayReport.LoadData()
        DisplayReport.StartPosition = FormStartPosition.CenterParent
        DisplayReport.ShowDialog()
        DisplayReport.Dispose()
        ' Focus goes back to the button after the dialog closes, ready for another report.
        PB_OK.Focus()
    End Sub
    Private Sub PB_OK_MouseEnter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PB_OK.MouseEnter
        ' Hover image while the pointer is over the button.
        PB_OK.Image = My.Resources.Button_OK_Select
    End Sub

    Private Sub PB_OK_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PB_OK.MouseDown
        ' Pressed image while the mouse button is down.
        PB_OK.Image = My.Resources.Button_OK_Enter
    End Sub

    Private Sub PB_OK_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PB_OK.MouseUp
        ' After an OK click the flag is cleared and the plain image restored; otherwise the hover
        ' image returns because the pointer is still over the button.
        If bIsShowMessageBox Then
            bIsShowMessageBox = False
            PB_OK.Image = My.Resources.Button_OK
        Else
            PB_OK.Image = My.Resources.Button_OK_Select
        End If
    End Sub
    Private Sub PB_OK_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles PB_OK.MouseLeave
        ' Leaving the button always restores the plain image, whatever the flag holds.
        PB_OK.Image = My.Resources.Button_OK
    End Sub

End Class
