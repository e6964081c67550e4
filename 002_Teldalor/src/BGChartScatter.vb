''' <summary>
''' Draws a chart of one measurement type for the current user, using stored results filtered by the
''' type, date range, slot and chart group chosen in BgDataCondition1. ApplyChart runs on load and
''' on each OK click. It checks the dates, builds a WHERE/ORDER BY tail for
''' PublicFunction.findData_MResult, converts the rows with R2CC.setSource2MP, and places one chart
''' control in panel1. The bIsShowMessageBox flag links ApplyChart to the OK button's mouse
''' handlers: after the range-error message, the next mouse-up shows the plain button image instead
''' of the hover image.
''' </summary>
Public Class BGChartScatter

    ''' <summary>
    ''' Created once with the form and reused by every ApplyChart call to turn the raw result table
    ''' into the data list that the chart receives.
    ''' </summary>
    Private R2CC As New Record2CarolChart
    Private UserName As String = ""
    ''' <summary>
    ''' Set to True only when ApplyChart shows the date-range message. PB_OK_MouseUp reads it and
    ''' resets it, so it affects just one mouse-up.
    ''' </summary>
    Private bIsShowMessageBox As Boolean

    ''' <summary>
    ''' Reads UserName from PublicFunction.dr_Now_UserProfile, so that profile row has to exist
    ''' before this form is built.
    ''' </summary>
    Public Sub New()

        ' 此為設計工具所需的呼叫。
        InitializeComponent()

        ' 在 InitializeComponent() 呼叫之後加入任何初始設定。
        UserName = PublicFunction.dr_Now_UserProfile.Item("UserName").ToString

    End Sub

    ''' <summary>
    ''' The combo data has to be loaded before ApplyChart, because ApplyChart reads SelectedValue or
    ''' SelectedIndex from the type, date-range, slot and chart-group combos right away.
    ''' </summary>
    Private Sub BGChart_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        Me.BgDataCondition1.addComboBoxData()
        ApplyChart()
        setToolTip()

    End Sub

#Region " ApplyChart "

    ''' <summary>
    ''' Rebuilds the chart from the current conditions. Every filter is added as text to strSQL, and
    ''' the same selected type value then chooses the unit name, the type name, the target range and
    ''' the ExeQuery parameter. Only the chart group decides which chart control is built.
    ''' </summary>
    Private Sub ApplyChart()


        ' Reset at the start, so the flag is left True only when this run stops at the range
        ' check.
        bIsShowMessageBox = False
        Me.Focus()
        ' The old chart is removed and disposed before validation, so a failed range check leaves
        ' the panel empty.
        If panel1.Controls.Count > 0 Then panel1.Controls(0).Dispose()
        panel1.Controls.Clear()

        ' The range check is skipped when All is chosen, because the span is then taken from the
        ' returned rows further down.
        If Convert.ToInt16(BgDataCondition1.CB_Date_Range.SelectedValue) <> PublicFunction.DateRange.All Then
            If Not PublicFunction.checkTimeRange(BgDataCondition1.DTP_BGFrom.Value.Date, BgDataCondition1.DTP_BGTo.Value.Date) Then
                MessageBox.Show(MainForm.Default.rm.GetString("DateRangeWrong"), MainForm.APP_Title)
                bIsShowMessageBox = True
                Exit Sub
            End If
        End If

        ' The wait cursor is set only after validation, so the early Exit Sub can never leave it
        ' showing.
        Cursor = Cursors.WaitCursor

        Dim DateFrom As DateTime = BgDataCondition1.DTP_BGFrom.Value.Date
        Dim DateTo As DateTime = BgDataCondition1.DTP_BGTo.Value.Date
        ' Read once here; later it decides the legend count and which series the helper functions
        ' build.
        Dim iSelectedSlot As Integer = Convert.ToInt32(BgDataCondition1.SlotComboBox1.ComboBox1.SelectedValue)

        ' Every query is limited to the current profile's UserNo and to PParasType 0 or 3. strSQL
        ' carries only the clause that findData_MResult receives, not a full statement.
        Dim strSQL As String = " where UserNo = " & PublicFunction.dr_Now_UserProfile.Item("UserNo").ToString & _
                                " and (PParasType = 3 or PParasType = 0)"

        ' A type value other than 99 filters on that one type after mapping it through
        ' DB_MP_Convert2_DLL. Value 99 instead builds an OR group of every combo entry whose value
        ' is not 99. For entries 0, 1, 99 this gives " and (PParasSubType = a or PParasSubType =
        ' b) ", where a and b are the mapped values.
        If Convert.ToInt16(BgDataCondition1.cb_MP_Type.SelectedValue) <> 99 Then
            strSQL = strSQL & " and PParasSubType = " & PublicFunction.DB_MP_Convert2_DLL(Convert.ToInt16(BgDataCondition1.cb_MP_Type.SelectedValue))
        Else
            strSQL = strSQL & " and ("

            For i As Integer = 0 To BgDataCondition1.cb_MP_Type.Items.Count - 1
                ' Column 1 of each bound row holds the value that is compared with "99" and passed
                ' to the mapping function.
                Dim dr As DataRowView = BgDataCondition1.cb_MP_Type.Items.Item(i)
                If dr.Row.ItemArray(1).ToString <> "99" Then
                    If i <> 0 Then strSQL += " or "
                    strSQL = strSQL & "PParasSubType = " & PublicFunction.DB_MP_Convert2_DLL(Convert.ToInt16(dr.Row.ItemArray(1).ToString))
                End If
            Next
            strSQL += ") "

        End If

        ' Both ends of the range are inclusive, and MDate is compared as the text produced by
        ' DateTime2String_Date.
        If Convert.ToInt16(BgDataCondition1.CB_Date_Range.SelectedValue) <> PublicFunction.DateRange.All Then
            strSQL = strSQL & " and MDate >= '" & PublicFunction.DateTime2String_Date(DateFrom) & "' and MDate <= '" & PublicFunction.DateTime2String_Date(DateTo) & "'"
        End If

        ' Built like the type filter, but slot values go into the clause as they are, with no
        ' mapping.
        If Convert.ToInt32(BgDataCondition1.SlotComboBox1.ComboBox1.SelectedValue) <> PublicFunction.MeterSlotType.All Then
            strSQL = strSQL & " and PMeterSlotType = " & Convert.ToInt32(BgDataCondition1.SlotComboBox1.ComboBox1.SelectedValue)
        Else
            strSQL = strSQL & " and ("
            For i As Integer = 0 To BgDataCondition1.SlotComboBox1.ComboBox1.Items.Count - 1
                Dim dr As DataRowView = BgDataCondition1.SlotComboBox1.ComboBox1.Items.Item(i)
                If dr.Row.ItemArray(1).ToString <> "99" Then
                    If i <> 0 Then strSQL += " or "
                    strSQL = strSQL & "PMeterSlotType = " & dr.Row.ItemArray(1).ToString
                End If
            Next
            strSQL += ") "
        End If
        ' Slot type 3 is left out whatever slot choice was made.
        strSQL = strSQL & " and PMeterSlotType != 3"

        ' The ascending date and time order matters below: for the All range, the first and last
        ' rows give the earliest and latest dates.
        strSQL += " Order by MDate Asc,MTime Asc"

        Dim dt_Raw As DataTable
        dt_Raw = PublicFunction.findData_MResult(strSQL)

        ' With All, the span runs from the first row's Mdate to the last row's. With no rows it
        ' falls back to one month before now until now, and these two values keep the time of day,
        ' unlike the .Date values used on the other path.
        If Convert.ToInt16(BgDataCondition1.CB_Date_Range.SelectedValue) = PublicFunction.DateRange.All Then
            If dt_Raw.Rows.Count > 0 Then
                DateFrom = PublicFunction.string2DateTime_Date(dt_Raw.Rows(0).Item("Mdate").ToString)
                DateTo = PublicFunction.string2DateTime_Date(dt_Raw.Rows(dt_Raw.Rows.Count - 1).Item("Mdate").ToString)
            Else
                DateFrom = DateTime.Now.AddMonths(-1)
                DateTo = DateTime.Now
            End If
        End If
        ' sTOc supplies retList, which every chart type receives, and i1DayMaxCount, which only
        ' the serial chart uses.
        Dim sTOc As stTOchart = R2CC.setSource2MP(dt_Raw)


        Dim Para1_Unit As String = PublicFunction.getUserSetting_Unit_Name(Convert.ToInt16(BgDataCondition1.cb_MP_Type.SelectedValue))
        ' Clearing panel1 again just before a chart is built leaves it holding at most the single
        ' control added in the Select below.
        panel1.Controls.Clear()
        Dim strPara1Type As String = PublicFunction.getParasTypeName2(0, Convert.ToInt16(BgDataCondition1.cb_MP_Type.SelectedValue))

        Dim para1Upper As Single = 0
        Dim para1Lower As Single = 0
        ' The target range comes from the selected type and the slot combo. para1Upper and
        ' para1Lower start at 0 before getTarget runs.
        PublicFunction.getTarget(para1Upper, para1Lower, Convert.ToInt16(BgDataCondition1.cb_MP_Type.SelectedValue), BgDataCondition1.SlotComboBox1.ComboBox1)

        Dim p1Left As Single = 0
        Dim p1Top As Single = 0
        ' Legend sizing counts one series for a single slot. For All it counts the slot combo's
        ' items minus one, so a combo with 5 items gives pCount 4.
        Dim pCount As Integer = 1
        If iSelectedSlot = PublicFunction.MeterSlotType.All Then pCount = BgDataCondition1.SlotComboBox1.ComboBox1.Items.Count - 1 '排除空腹跟隨機

        ' Legend_Convert fills p1Left and p1Top by reference from pCount. Only the time and week
        ' charts use them, through setLegend.
        PublicFunction.Legend_Convert(pCount, p1Left, p1Top)

        ' SelectedIndex is compared with ChartGroup values, so the order of the chart-group combo
        ' must match that enum. Any other index builds no chart and leaves panel1 empty.
        Select Case BgDataCondition1.ChartGroupComboBox1.ComboBox1.SelectedIndex
            Case PublicFunction.ChartGroup.Serial

                ' The serial chart is the only one that gets DateFrom and DateTo through ExeQuery
                ' and the per-day maximum record count.
                Dim LT1 As New PCLinkMSChart.LinearTrend(MainForm.sDateFormat, MainForm.sTimeFormat, MainForm.MSChart_color)
                LT1.Location = New Point(3, 3)
                LT1.Para1DataList = sTOc.retList

                Dim lstSeries_infomation_Linear As List(Of PCLinkMSChart.Series_infomation_Linear) = PublicFunction.getSeries_infomation_Linear(iSelectedSlot, BgDataCondition1.SlotComboBox1.ComboBox1)
                LT1.setSeries(lstSeries_infomation_Linear)

                LT1.Para1MaxRecordCountByDate = sTOc.i1DayMaxCount
                LT1.setHiLoName(New String() {MainForm.Default.rm.GetString("Meter_display_low"), MainForm.Default.rm.GetString("Meter_display_Hi")})
                ' Only the numeric offset arguments change between SLang values. The axis title
                ' texts are the same in every branch.
                If Global.Teldalor.My.Settings.Default.SLang = 9 Or Global.Teldalor.My.Settings.Default.SLang = 20 Then
                    LT1.setAxisTitle(BgDataCondition1.ChartGroupComboBox1.ComboBox1.Text, -6, 3, 3, 3, strPara1Type & " (" & Para1_Unit & ")", 0, 0, 0, 0)
                ElseIf Global.Teldalor.My.Settings.Default.SLang = 14 Or Global.Teldalor.My.Settings.Default.SLang = 17 Then
                    LT1.setAxisTitle(BgDataCondition1.ChartGroupComboBox1.ComboBox1.Text, -2, 5, 0, 0, strPara1Type & " (" & Para1_Unit & ")", 0, 0, 0, 5)
                Else
                    LT1.setAxisTitle(BgDataCondition1.ChartGroupComboBox1.ComboBox1.Text, -2, 5, 0, 0, strPara1Type & " (" & Para1_Unit & ")", 0, 0, 0, 0)
                End If
                LT1.setShowP1Para = strPara1Type

                LT1.setPara1TargetRange(para1Upper, para1Lower, strPara1Type & " " & MainForm.Default.rm.GetString("TargetRange"))

                ' Each type value picks a chart parameter and a unit enum. BG, CHO and UA follow
                ' the user's unit setting, and the other types use a fixed unit. A value outside 0
                ' to 6, including 99, calls no ExeQuery, but the control is still added and shown.
                Select Case Convert.ToInt16(BgDataCondition1.cb_MP_Type.SelectedValue)
                    Case 0
                        If Global.Teldalor.My.Settings.Default.GlucoseUnit = PublicFunction.UnitType.mgdL Then
                            LT1.ExeQuery(PCLinkMSChart.LTParaEnum.BG, DateFrom, DateTo, CType(0, PCLinkMSChart.MPUnitEnum), Para1_Unit, True)
                        Else
                            LT1.ExeQuery(PCLinkMSChart.LTParaEnum.BG, DateFrom, DateTo, CType(1, PCLinkMSChart.MPUnitEnum), Para1_Unit, True)
                        End If
                    Case 1
                        LT1.ExeQuery(PCLinkMSChart.LTParaEnum.KE, DateFrom, DateTo, CType(1, PCLinkMSChart.MPUnitEnum), Para1_Unit, True)
                    Case 2
                        If Global.Teldalor.My.Settings.Default.CHOLUnit = PublicFunction.UnitType.mgdL Then
                            LT1.ExeQuery(PCLinkMSChart.LTParaEnum.CHO, DateFrom, DateTo, CType(0, PCLinkMSChart.MPUnitEnum), Para1_Unit, True)
                        Else
                            LT1.ExeQuery(PCLinkMSChart.LTParaEnum.CHO, DateFrom, DateTo, CType(1, PCLinkMSChart.MPUnitEnum), Para1_Unit, True)
                        End If
                    Case 3
                        If Global.Teldalor.My.Settings.Default.UAUnit = PublicFunction.UnitType.mgdL Then
                            LT1.ExeQuery(PCLinkMSChart.LTParaEnum.UA, DateFrom, DateTo, CType(0, PCLinkMSChart.MPUnitEnum), Para1_Unit, True)
                        Else
                            LT1.ExeQuery(PCLinkMSChart.LTParaEnum.UA, DateFrom, DateTo, CType(2, PCLinkMSChart.MPUnitEnum), Para1_Unit, True)
                        End If
                    Case 4
                        LT1.ExeQuery(PCLinkMSChart.LTParaEnum.Create, DateFrom, DateTo, CType(1, PCLinkMSChart.MPUnitEnum), Para1_Unit, True)
                    Case 5
                        LT1.ExeQuery(PCLinkMSChart.LTParaEnum.Protein, DateFrom, DateTo, CType(3, PCLinkMSChart.MPUnitEnum), Para1_Unit, True)
                    Case 6
                        LT1.ExeQuery(PCLinkMSChart.LTParaEnum.Ketone, DateFrom, DateTo, CType(4, PCLinkMSChart.MPUnitEnum), Para1_Unit, True)
                End Select

                panel1.Controls.Add(LT1)
                LT1.showChart()
            Case PublicFunction.ChartGroup.Average_Time
                ' This time chart gets no dates in ExeQuery. DateFrom and DateTo reach it only
                ' through the rows the date clause already filtered. It also sets a scatter time
                ' style and an average label.
                Dim wLT1 As New PCLinkMSChart.LinearTrendByTime(MainForm.sDateFormat, MainForm.sTimeFormat, MainForm.MSChart_color)
                wLT1.Location = New Point(3, 3)
                wLT1.Para1DataList = sTOc.retList
                Dim wlstSI As List(Of PCLinkMSChart.Series_infomation_Time) = PublicFunction.getSeries_infomation_Time(iSelectedSlot, BgDataCondition1.SlotComboBox1.ComboBox1)
                wLT1.setSeries(wlstSI)
                wLT1.setHiLoName(New String() {MainForm.Default.rm.GetString("Meter_display_low"), MainForm.Default.rm.GetString("Meter_display_Hi")})
                If Global.Teldalor.My.Settings.Default.SLang = 20 Then
                    wLT1.setAxisTitle(BgDataCondition1.ChartGroupComboBox1.ComboBox1.Text, -4, 5, 0, 0, strPara1Type & " (" & Para1_Unit & ")", 0, 0, 0, 0)
                ElseIf Global.Teldalor.My.Settings.Default.SLang = 14 Or Global.Teldalor.My.Settings.Default.SLang = 17 Then
                    wLT1.setAxisTitle(BgDataCondition1.ChartGroupComboBox1.ComboBox1.Text, -2, 5, 0, 0, strPara1Type & " (" & Para1_Unit & ")", 0, 0, 0, 5)
                Else
                    wLT1.setAxisTitle(BgDataCondition1.ChartGroupComboBox1.ComboBox1.Text, -2, 5, 0, 0, strPara1Type & " (" & Para1_Unit & ")", 0, 0, 0, 0)
                End If
                wLT1.setShowP1Para = strPara1Type
                wLT1.TimeStyle = PCLinkMSChart.MPTimeTrendEnum.Scatter
                wLT1.setShowAverage = MainForm.Default.rm.GetString("RAVG")
                wLT1.setPara1TargetRange(para1Upper, para1Lower, strPara1Type & " " & MainForm.Default.rm.GetString("TargetRange"))
                wLT1.setLegend(p1Left, p1Top)

                ' The type-to-parameter and unit mapping is the same as in the serial branch. Only
                ' the ExeQuery overload differs, taking two Boolean flags instead of the dates.
                Select Case Convert.ToInt16(BgDataCondition1.cb_MP_Type.SelectedValue)
                    Case 0
                        If Global.Teldalor.My.Settings.Default.GlucoseUnit = PublicFunction.UnitType.mgdL Then
                            wLT1.ExeQuery(PCLinkMSChart.LTParaEnum.BG, CType(0, PCLinkMSChart.MPUnitEnum), Para1_Unit, True, True)
                        Else
                            wLT1.ExeQuery(PCLinkMSChart.LTParaEnum.BG, CType(1, PCLinkMSChart.MPUnitEnum), Para1_Unit, True, True)
                        End If
                    Case 1
                        wLT1.ExeQuery(PCLinkMSChart.LTParaEnum.KE, CType(1, PCLinkMSChart.MPUnitEnum), Para1_Unit, True, True)
                    Case 2
                        If Global.Teldalor.My.Settings.Default.CHOLUnit = PublicFunction.UnitType.mgdL Then
                            wLT1.ExeQuery(PCLinkMSChart.LTParaEnum.CHO, CType(0, PCLinkMSChart.MPUnitEnum), Para1_Unit, True, True)
                        Else
                            wLT1.ExeQuery(PCLinkMSChart.LTParaEnum.CHO, CType(1, PCLinkMSChart.MPUnitEnum), Para1_Unit, True, True)
                        End If
                    Case 3
                        If Global.Teldalor.My.Settings.Default.UAUnit = PublicFunction.UnitType.mgdL Then
                            wLT1.ExeQuery(PCLinkMSChart.LTParaEnum.UA, CType(0, PCLinkMSChart.MPUnitEnum), Para1_Unit, True, True)
                        Else
                            wLT1.ExeQuery(PCLinkMSChart.LTParaEnum.UA, CType(2, PCLinkMSChart.MPUnitEnum), Para1_Unit, True, True)
                        End If
                    Case 4
                        wLT1.ExeQuery(PCLinkMSChart.LTParaEnum.Create, CType(1, PCLinkMSChart.MPUnitEnum), Para1_Unit, True, True)
                    Case 5
                        wLT1.ExeQuery(PCLinkMSChart.LTParaEnum.Protein, CType(3, PCLinkMSChart.MPUnitEnum), Para1_Unit, True, True)
                    Case 6
                        wLT1.ExeQuery(PCLinkMSChart.LTParaEnum.Ketone, CType(4, PCLinkMSChart.MPUnitEnum), Para1_Unit, True, True)
                End Select

                panel1.Controls.Add(wLT1)
                wLT1.showChart()


            Case PublicFunction.ChartGroup.Average_Week
                ' The labels are added with WeekDay_1 last, so the list runs WeekDay_2 through
                ' WeekDay_7 and then WeekDay_1. setWeekList takes them in this order.
                Dim lstWeek2 As New List(Of String)
                lstWeek2.Add(MainForm.Default.rm.GetString("WeekDay_2"))
                lstWeek2.Add(MainForm.Default.rm.GetString("WeekDay_3"))
                lstWeek2.Add(MainForm.Default.rm.GetString("WeekDay_4"))
                lstWeek2.Add(MainForm.Default.rm.GetString("WeekDay_5"))
                lstWeek2.Add(MainForm.Default.rm.GetString("WeekDay_6"))
                lstWeek2.Add(MainForm.Default.rm.GetString("WeekDay_7"))
                lstWeek2.Add(MainForm.Default.rm.GetString("WeekDay_1"))


                Dim LTWeek1 As New PCLinkMSChart.LinearTrendByWeek(MainForm.sDateFormat, MainForm.sTimeFormat, MainForm.MSChart_color)
                LTWeek1.setWeekList = lstWeek2
                LTWeek1.Location = New Point(3, 3)
                LTWeek1.Para1DataList = sTOc.retList
                Dim lstSeries_infomation_Week As List(Of PCLinkMSChart.Series_infomation_Week) = PublicFunction.getSeries_infomation_Week(iSelectedSlot, BgDataCondition1.SlotComboBox1.ComboBox1)
                LTWeek1.setSeries(lstSeries_infomation_Week)
                LTWeek1.setHiLoName(New String() {MainForm.Default.rm.GetString("Meter_display_low"), MainForm.Default.rm.GetString("Meter_display_Hi")})
                ' The week chart checks its own set of SLang values for the wider offsets (11 or
                ' 9), which differs from the serial branch (9 or 20) and the time branch (20).
                If Global.Teldalor.My.Settings.Default.SLang = 11 Or Global.Teldalor.My.Settings.Default.SLang = 9 Then
                    LTWeek1.setAxisTitle(BgDataCondition1.ChartGroupComboBox1.ComboBox1.Text, -6, 3, 3, 3, strPara1Type & " (" & Para1_Unit & ")", 0, 0, 0, 0)
                ElseIf Global.Teldalor.My.Settings.Default.SLang = 14 Or Global.Teldalor.My.Settings.Default.SLang = 17 Then
                    LTWeek1.setAxisTitle(BgDataCondition1.ChartGroupComboBox1.ComboBox1.Text, -4, 5, 0, 0, strPara1Type & " (" & Para1_Unit & ")", 0, 0, 0, 5)
                Else
                    LTWeek1.setAxisTitle(BgDataCondition1.ChartGroupComboBox1.ComboBox1.Text, -2, 5, 0, 0, strPara1Type & " (" & Para1_Unit & ")", 0, 0, 0, 0)
                End If
                LTWeek1.setShowP1Para = strPara1Type
                LTWeek1.setShowAverage = MainForm.Default.rm.GetString("RAVG")
                LTWeek1.setPara1TargetRange(para1Upper, para1Lower, strPara1Type & " " & MainForm.Default.rm.GetString("TargetRange"))
                LTWeek1.setLegend(p1Left, p1Top)

                ' The same type mapping as the other two branches, using the week chart's ExeQuery
                ' overload without dates.
                Select Case Convert.ToInt16(BgDataCondition1.cb_MP_Type.SelectedValue)
                    Case 0
                        If Global.Teldalor.My.Settings.Default.GlucoseUnit = PublicFunction.UnitType.mgdL Then
                            LTWeek1.ExeQuery(PCLinkMSChart.LTParaEnum.BG, CType(0, PCLinkMSChart.MPUnitEnum), Para1_Unit, True, True)
                        Else
                            LTWeek1.ExeQuery(PCLinkMSChart.LTParaEnum.BG, CType(1, PCLinkMSChart.MPUnitEnum), Para1_Unit, True, True)
                        End If
                    Case 1
                        LTWeek1.ExeQuery(PCLinkMSChart.LTParaEnum.KE, CType(1, PCLinkMSChart.MPUnitEnum), Para1_Unit, True, True)
                    Case 2
                        If Global.Teldalor.My.Settings.Default.CHOLUnit = PublicFunction.UnitType.mgdL Then
                            LTWeek1.ExeQuery(PCLinkMSChart.LTParaEnum.CHO, CType(0, PCLinkMSChart.MPUnitEnum), Para1_Unit, True, True)
                        Else
                            LTWeek1.ExeQuery(PCLinkMSChart.LTParaEnum.CHO, CType(1, PCLinkMSChart.MPUnitEnum), Para1_Unit, True, True)
                        End If
                    Case 3
                        If Global.Teldalor.My.Settings.Default.UAUnit = PublicFunction.UnitType.mgdL Then
                            LTWeek1.ExeQuery(PCLinkMSChart.LTParaEnum.UA, CType(0, PCLinkMSChart.MPUnitEnum), Para1_Unit, True, True)
                        Else
                            LTWeek1.ExeQuery(PCLinkMSChart.LTParaEnum.UA, CType(2, PCLinkMSChart.MPUnitEnum), Para1_Unit, True, True)
                        End If
                    Case 4
                        LTWeek1.ExeQuery(PCLinkMSChart.LTParaEnum.Create, CType(1, PCLinkMSChart.MPUnitEnum), Para1_Unit, True, True)
                    Case 5
                        LTWeek1.ExeQuery(PCLinkMSChart.LTParaEnum.Protein, CType(3, PCLinkMSChart.MPUnitEnum), Para1_Unit, True, True)
                    Case 6
                        LTWeek1.ExeQuery(PCLinkMSChart.LTParaEnum.Ketone, CType(4, PCLinkMSChart.MPUnitEnum), Para1_Unit, True, True)
                End Select

                panel1.Controls.Add(LTWeek1)
                LTWeek1.showChart()

        End Select


        ' Reached on every path after validation, including an unmatched chart group, so the wait
        ' cursor is restored once the chart is built.
        Cursor = Cursors.Default

    End Sub

#End Region

#Region " 設定ToolTip "

    ''' <summary>
    ''' The tooltip text comes from the main form's resource manager, so it follows the language
    ''' loaded there.
    ''' </summary>
    Private Sub setToolTip()

        TT_BGChartScatter.SetToolTip(Me.PB_OK, MainForm.Default.rm.GetString("Button_Query"))

    End Sub

#End Region

#Region " 按下確認鈕，執行搜揸 "

    Private Sub PB_OK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PB_OK.Click
        ' Focus moves to Label3 before the query, which takes it off any condition control being
        ' edited. Afterwards it returns to the OK button.
        BgDataCondition1.Label3.Focus()
        ApplyChart()
        PB_OK.Focus()
    End Sub

#End Region

#Region " ButtonOK "

    Private Sub PB_OK_MouseEnter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PB_OK.MouseEnter
        ' Hover image; the mouse-up handler also uses it while the pointer stays on the button.
        PB_OK.Image = My.Resources.Button_OK_Select
    End Sub

    Private Sub PB_OK_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PB_OK.MouseDown
        PB_OK.Image = My.Resources.Button_OK_Enter
    End Sub

    Private Sub PB_OK_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PB_OK.MouseUp
        ' After a range-error message the button goes back to the plain image, and the flag is
        ' cleared so later clicks get the hover image again.
        If bIsShowMessageBox Then
            PB_OK.Image = My.Resources.Button_OK
            bIsShowMessageBox = False
            Return
        End If
        PB_OK.Image = My.Resources.Button_OK_Select
    End Sub

    Private Sub PB_OK_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles PB_OK.MouseLeave
        ' Leaving the button always restores the plain image, whatever state the press left it in.
        PB_OK.Image = My.Resources.Button_OK
    End Sub

#End Region

End Class
