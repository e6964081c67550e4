' Builds a printable measurement report for the current user from the selections in the
' BgDataCondition1 filter control. Clicking PB_OK validates the date range and calls getChart
' twice. The first call, in ascending order, supplies the chart image. The second, in descending
' order, leaves findData holding the rows for the detail table and the summary statistics. Those
' results go into a DataSet and a one-row header table, and both are handed to
' BG_ReportViewerForm, which is shown modally. The bIsShowMessageBox field links the click handler
' to the mouse handlers that swap the button's images.
Imports System.Globalization


Public Class BGPrintReport
    ''' <summary>
    ''' Set by PB_OK_Click and read and cleared by PB_OK_MouseUp, so the button returns to its plain
    ''' image after a click rather than the hover image.
    ''' </summary>
    Dim bIsShowMessageBox As Boolean

    ''' <summary>
    ''' One-row table of header text, user profile fields, targets, statistics and localized labels.
    ''' It is rebuilt on every click and passed to the report viewer together with the DataSet.
    ''' </summary>
    Dim dt_MP As DataTable

    ''' <summary>
    ''' Fills the filter combo boxes before anything else runs, because getChart and PB_OK_Click
    ''' read their SelectedValue and Items.
    ''' </summary>
    Private Sub BGPrintReport_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        BgDataCondition1.addComboBoxData()
        setToolTip()
    End Sub

    ''' <summary>
    ''' Only the OK button gets a tooltip, taken from the localized resource key Button_Query.
    ''' </summary>
    Private Sub setToolTip()
        TT_BGPrintReport.SetToolTip(PB_OK, MainForm.rm.GetString("Button_Query"))

    End Sub
    ''' <summary>
    ''' Builds a SQL filter from the current selections and loads the matching rows into findData,
    ''' which is ByRef so the caller receives them. It renders the chart type picked in
    ''' ChartGroupComboBox1 and returns its image bytes. It returns Nothing if any step throws, or
    ''' if the chart group index matches no case. old2new sets the row order and therefore how the
    ''' All date span is derived.
    ''' </summary>
    Public Function getChart(ByRef findData As DataTable, ByVal old2new As Boolean) As Byte()
        Dim chartRecord As New Record2CarolChart

        Dim retChartImage() As Byte = Nothing
        Try

            Dim dtFrom, dtTo As DateTime
            ' Only the date part of each picker is used, so both bounds are whole days.
            dtFrom = BgDataCondition1.DTP_BGFrom.Value.Date
            dtTo = BgDataCondition1.DTP_BGTo.Value.Date

            ' Read once here and reused below to choose the series list and the legend size.
            Dim slotType As Integer = CInt(BgDataCondition1.SlotComboBox1.ComboBox1.SelectedValue)
            ' The filter text is built by concatenation. It always limits rows to the current
            ' profile's UserNo and to PParasType 3 or the BG type.
            Dim sqlCmd As String = " where UserNo = " & PublicFunction.dr_Now_UserProfile.Item("UserNo").ToString() & " and (PParasType = 3 or PParasType = " & PublicFunction.ParasType.BG & ")"
            Dim result As stTOchart

            ' A selected value of 99 stands for every type. The Else branch ORs together a
            ' PParasSubType term for each other combo item, converting each value with
            ' DB_MP_Convert2_DLL just as the single-type branch does.
            If CShort(BgDataCondition1.cb_MP_Type.SelectedValue) <> 99 Then
                sqlCmd &= " and PParasSubType = " & PublicFunction.DB_MP_Convert2_DLL(CShort(BgDataCondition1.cb_MP_Type.SelectedValue))
            Else
                sqlCmd += " and ("
                ' Items are DataRowView rows whose second column holds the value. The entry
                ' reading "99" is skipped, and terms after index 0 are joined with " or ".
                For i As Integer = 0 To BgDataCondition1.cb_MP_Type.Items.Count - 1

                    Dim imDrv As DataRowView = BgDataCondition1.cb_MP_Type.Items(i)
                    If imDrv.Row.ItemArray(1).ToString <> "99" Then
                        If i <> 0 Then
                            sqlCmd += " or "
                        End If
                        sqlCmd &= "PParasSubType = " & PublicFunction.DB_MP_Convert2_DLL(CShort(imDrv.Row.ItemArray(1).ToString))
                    End If
                Next
                sqlCmd += ") "
            End If

            ' The date bounds are applied only when the range is not All. MDate is compared
            ' against strings from DateTime2String_Date, and both ends are inclusive.
            If CShort(BgDataCondition1.CB_Date_Range.SelectedValue) <> PublicFunction.DateRange.All Then
                sqlCmd += " and MDate >= '" + PublicFunction.DateTime2String_Date(dtFrom) + "' and MDate <= '" + PublicFunction.DateTime2String_Date(dtTo) + "'"
            End If

            ' Works like the type filter: one PMeterSlotType for a specific slot, or an OR of
            ' every slot item except the one reading "99" when All is chosen.
            If CInt(BgDataCondition1.SlotComboBox1.ComboBox1.SelectedValue) <> PublicFunction.MeterSlotType.All Then
                sqlCmd += " and PMeterSlotType = " + CInt(BgDataCondition1.SlotComboBox1.ComboBox1.SelectedValue).ToString
            Else
                sqlCmd += " and ("
                For i As Integer = 0 To BgDataCondition1.SlotComboBox1.ComboBox1.Items.Count - 1
                    Dim imDrv As DataRowView = BgDataCondition1.SlotComboBox1.ComboBox1.Items(i)
                    If imDrv.Row.ItemArray(1).ToString <> "99" Then
                        If i <> 0 Then
                            sqlCmd += " or "
                        End If
                        sqlCmd += "PMeterSlotType = " + imDrv.Row.ItemArray(1).ToString
                    End If
                Next
                sqlCmd += ") "
            End If

            'Sql 不顯示 餐型 為 24 時間
            sqlCmd &= " and PMeterSlotType != " & PublicFunction.DB_MeterSlotType.TwentyFourHourPP


            ' The order matters below. When the range is All, the first and last rows give the
            ' chart span, and PB_OK_Click relies on the descending call to fill the detail table
            ' newest first.
            If old2new = True Then
                sqlCmd += " Order by MDate Asc,MTime Asc"
            Else
                sqlCmd += " Order by MDate Desc,MTime Desc"
            End If


            findData = PublicFunction.findData_MResult(sqlCmd)


            ' With the All range the pickers are ignored and the span comes from the data.
            ' Ascending rows put the earliest MDate in row 0 and the latest in the last row;
            ' descending rows reverse this. Both branches therefore yield the same dtFrom to dtTo.
            If CShort(BgDataCondition1.CB_Date_Range.SelectedValue) = PublicFunction.DateRange.All Then

                If findData.Rows.Count > 0 Then
                    If old2new = True Then
                        dtFrom = PublicFunction.string2DateTime_Date(findData.Rows(0).Item("Mdate").ToString)
                        dtTo = PublicFunction.string2DateTime_Date(findData.Rows(findData.Rows.Count - 1).Item("Mdate").ToString)
                    Else
                        dtFrom = PublicFunction.string2DateTime_Date(findData.Rows(findData.Rows.Count - 1).Item("Mdate").ToString)
                        dtTo = PublicFunction.string2DateTime_Date(findData.Rows(0).Item("Mdate").ToString)
                    End If
                Else

                    ' With no rows, the span falls back to the month ending now, so the chart
                    ' still gets a valid range.
                    dtFrom = DateTime.Now.AddMonths(-1)
                    dtTo = DateTime.Now

                End If

            End If

            ' Converts the rows into the chart input. retList feeds every chart type, and
            ' i1DayMaxCount is used only by the serial chart.
            result = chartRecord.setSource2MP(findData)

            ' The unit and item names build the axis title ("item (unit)") and the target range
            ' label for every chart type.
            Dim strUnit As String = PublicFunction.getUserSetting_Unit_Name(CShort(BgDataCondition1.cb_MP_Type.SelectedValue))
            Dim strItem As String = PublicFunction.getParasTypeName2(PublicFunction.ParasType.BG, CShort(BgDataCondition1.cb_MP_Type.SelectedValue))

            Dim P1Upper As Single = 0.0
            Dim P1Lower As Single = 0.0
            ' Fills P1Upper and P1Lower by reference, for the selected type and slot combo, to
            ' draw the target band.
            PublicFunction.getTarget(P1Upper, P1Lower, CShort(BgDataCondition1.cb_MP_Type.SelectedValue), BgDataCondition1.SlotComboBox1.ComboBox1)

            Dim xLegend As Single = 0.0
            Dim yLegend As Single = 0.0
            ' A single slot counts as one legend entry. For All, the count is the combo's item
            ' count minus one, so 5 items give 4. Legend_Convert turns the count into xLegend and
            ' yLegend, which only the time and week charts use through setLegend.
            Dim iSlotCount As Integer = 1
            If slotType = PublicFunction.MeterSlotType.All Then
                iSlotCount = BgDataCondition1.SlotComboBox1.ComboBox1.Items.Count - 1
            End If
            PublicFunction.Legend_Convert(iSlotCount, xLegend, yLegend)

            ' Compares SelectedIndex, not the value, with the ChartGroup members, so the combo's
            ' item order must match them. Any other index leaves retChartImage as Nothing.
            Select Case BgDataCondition1.ChartGroupComboBox1.ComboBox1.SelectedIndex
                Case PublicFunction.ChartGroup.Serial
                    ' The serial chart is the only type whose ExeQuery takes dtFrom and dtTo. The
                    ' time and week charts get no date span.
                    Dim ltMSChart As New PCLinkMSChart.LinearTrend(MainForm.sDateFormat, MainForm.sTimeFormat, MainForm.MSChart_color)
                    ltMSChart.Location = New System.Drawing.Point(3, 3)

                    ltMSChart.Para1DataList = result.retList
                    Dim series_infomation As List(Of PCLinkMSChart.Series_infomation_Linear) = PublicFunction.getSeries_infomation_Linear(slotType, BgDataCondition1.SlotComboBox1.ComboBox1)

                    ltMSChart.setSeries(series_infomation)
                    ltMSChart.Para1MaxRecordCountByDate = result.i1DayMaxCount
                    ltMSChart.setHiLoName({MainForm.rm.GetString("Meter_display_low"), MainForm.rm.GetString("Meter_display_Hi")})
                    ' The axis title offsets depend on the interface language. Russia and Cyprus
                    ' share one set of numbers, and Bulgaria and Greek share another whose last
                    ' argument is 5.
                    If My.Settings.SLang = PublicFunction.CultureLanguage.Russia Then
                        ltMSChart.setAxisTitle(BgDataCondition1.ChartGroupComboBox1.ComboBox1.Text, -6, 3, 3, 3, strItem + " (" + strUnit + ")", 0, 0, 0, 0)
                    ElseIf My.Settings.SLang = PublicFunction.CultureLanguage.Cyprus Then
                        ltMSChart.setAxisTitle(BgDataCondition1.ChartGroupComboBox1.ComboBox1.Text, -6, 3, 3, 3, strItem + " (" + strUnit + ")", 0, 0, 0, 0)
                    ElseIf My.Settings.SLang = PublicFunction.CultureLanguage.Bulgaria OrElse My.Settings.SLang = PublicFunction.CultureLanguage.Greek Then
                        ltMSChart.setAxisTitle(BgDataCondition1.ChartGroupComboBox1.ComboBox1.Text, -2, 5, 0, 0, strItem + " (" + strUnit + ")", 0, 0, 0, 5)
                    Else
                        ltMSChart.setAxisTitle(BgDataCondition1.ChartGroupComboBox1.ComboBox1.Text, -2, 5, 0, 0, strItem + " (" + strUnit + ")", 0, 0, 0, 0)
                    End If

                    ltMSChart.setShowP1Para = strItem

                    ltMSChart.setPara1TargetRange(P1Upper, P1Lower, strItem + " " + MainForm.rm.GetString("TargetRange"))
                    ' Values 0 to 6 select the parameter. For 0, 2 and 3, the unit enum follows
                    ' the matching unit setting (mg/dL or the alternative). A value outside 0 to
                    ' 6, such as 99, matches no case here, so showChart runs without an ExeQuery
                    ' call.
                    Select Case CShort(BgDataCondition1.cb_MP_Type.SelectedValue)
                        Case 0
                            If My.Settings.GlucoseUnit = PublicFunction.UnitType.mgdL Then
                                ltMSChart.ExeQuery(PCLinkMSChart.LTParaEnum.BloodGlucose, dtFrom, dtTo, PCLinkMSChart.MPUnitEnum.BloodGlucose_mg_dl, strUnit, True)
                            Else
                                ltMSChart.ExeQuery(PCLinkMSChart.LTParaEnum.BloodGlucose, dtFrom, dtTo, PCLinkMSChart.MPUnitEnum.BG_mmol_l, strUnit, True)
                            End If
                        Case 1
                            ltMSChart.ExeQuery(PCLinkMSChart.LTParaEnum.KETONES, dtFrom, dtTo, PCLinkMSChart.MPUnitEnum.Ketones, strUnit, True)
                        Case 2
                            If My.Settings.CHOLUnit = PublicFunction.UnitType.mgdL Then
                                ltMSChart.ExeQuery(PCLinkMSChart.LTParaEnum.CHOLESTEROL, dtFrom, dtTo, PCLinkMSChart.MPUnitEnum.Cholesterol_mg_dl, strUnit, True)
                            Else
                                ltMSChart.ExeQuery(PCLinkMSChart.LTParaEnum.CHOLESTEROL, dtFrom, dtTo, PCLinkMSChart.MPUnitEnum.C_mmol_l, strUnit, True)
                            End If
                        Case 3
                            If My.Settings.UAUnit = PublicFunction.UnitType.mgdL Then
                                ltMSChart.ExeQuery(PCLinkMSChart.LTParaEnum.UricAcid, dtFrom, dtTo, PCLinkMSChart.MPUnitEnum.Uric_mg_dl, strUnit, True)
                            Else
                                ltMSChart.ExeQuery(PCLinkMSChart.LTParaEnum.UricAcid, dtFrom, dtTo, PCLinkMSChart.MPUnitEnum.U_umol_L, strUnit, True)
                            End If

                        Case 4
                            ltMSChart.ExeQuery(PCLinkMSChart.LTParaEnum.BloodPressure, dtFrom, dtTo, PCLinkMSChart.MPUnitEnum.BloodPressure, strUnit, True)
                        Case 5

                            ltMSChart.ExeQuery(PCLinkMSChart.LTParaEnum.PEF, dtFrom, dtTo, PCLinkMSChart.MPUnitEnum.PEF, strUnit, True)
                        Case 6
                            ltMSChart.ExeQuery(PCLinkMSChart.LTParaEnum.OXYGEN, dtFrom, dtTo, PCLinkMSChart.MPUnitEnum.OXYGEN, strUnit, True)
                    End Select


                    ' The image is taken only after showChart, so it reflects the rendered chart.
                    ltMSChart.showChart()
                    retChartImage = ltMSChart.getImage

                ' Averages by time of day (TimeStyle Time_Day). Its language branches differ from
                ' the serial chart's: Russia falls to the default offsets.
                Case PublicFunction.ChartGroup.Average_Time
                    Dim ltMSChart_Time As New PCLinkMSChart.LinearTrendByTime(MainForm.sDateFormat, MainForm.sTimeFormat, MainForm.MSChart_color)
                    ltMSChart_Time.Location = New System.Drawing.Point(3, 3)

                    ltMSChart_Time.Para1DataList = result.retList
                    Dim series_infomation_time As List(Of PCLinkMSChart.Series_infomation_Time) = PublicFunction.getSeries_infomation_Time(slotType, BgDataCondition1.SlotComboBox1.ComboBox1)
                    ltMSChart_Time.setSeries(series_infomation_time)

                    ltMSChart_Time.setHiLoName({MainForm.rm.GetString("Meter_display_low"), MainForm.rm.GetString("Meter_display_Hi")})
                    If My.Settings.SLang = PublicFunction.CultureLanguage.Cyprus Then
                        ltMSChart_Time.setAxisTitle(BgDataCondition1.ChartGroupComboBox1.ComboBox1.Text, -6, 3, 3, 3, strItem + " (" + strUnit + ")", 0, 0, 0, 0)
                    ElseIf My.Settings.SLang = PublicFunction.CultureLanguage.Bulgaria OrElse My.Settings.SLang = PublicFunction.CultureLanguage.Greek Then
                        ltMSChart_Time.setAxisTitle(BgDataCondition1.ChartGroupComboBox1.ComboBox1.Text, -2, 5, 0, 0, strItem + " (" + strUnit + ")", 0, 0, 0, 5)
                    Else
                        ltMSChart_Time.setAxisTitle(BgDataCondition1.ChartGroupComboBox1.ComboBox1.Text, -2, 5, 0, 0, strItem + " (" + strUnit + ")", 0, 0, 0, 0)
                    End If


                    ltMSChart_Time.setShowP1Para = strItem
                    ltMSChart_Time.TimeStyle = PCLinkMSChart.MPTimeTrendEnum.Time_Day

                    ' Sets the localized average label, the same RAVG text used for TAverage in
                    ' the report header.
                    ltMSChart_Time.setShowAverage = MainForm.rm.GetString("RAVG")

                    ltMSChart_Time.setPara1TargetRange(P1Upper, P1Lower, strItem + " " + MainForm.rm.GetString("TargetRange"))
                    ltMSChart_Time.setLegend(xLegend, yLegend)

                    Select Case CShort(BgDataCondition1.cb_MP_Type.SelectedValue)
                        Case 0
                            If My.Settings.GlucoseUnit = PublicFunction.UnitType.mgdL Then
                                ltMSChart_Time.ExeQuery(PCLinkMSChart.LTParaEnum.BloodGlucose, PCLinkMSChart.MPUnitEnum.BloodGlucose_mg_dl, strUnit, True, True)
                            Else
                                ltMSChart_Time.ExeQuery(PCLinkMSChart.LTParaEnum.BloodGlucose, PCLinkMSChart.MPUnitEnum.BG_mmol_l, strUnit, True, True)
                            End If
                        Case 1
                            ltMSChart_Time.ExeQuery(PCLinkMSChart.LTParaEnum.KETONES, PCLinkMSChart.MPUnitEnum.Ketones, strUnit, True, True)
                        Case 2

                            If My.Settings.CHOLUnit = PublicFunction.UnitType.mgdL Then
                                ltMSChart_Time.ExeQuery(PCLinkMSChart.LTParaEnum.CHOLESTEROL, PCLinkMSChart.MPUnitEnum.Cholesterol_mg_dl, strUnit, True, True)
                            Else
                                ltMSChart_Time.ExeQuery(PCLinkMSChart.LTParaEnum.CHOLESTEROL, PCLinkMSChart.MPUnitEnum.C_mmol_l, strUnit, True, True)
                            End If
                        Case 3
                            If My.Settings.UAUnit = PublicFunction.UnitType.mgdL Then
                                ltMSChart_Time.ExeQuery(PCLinkMSChart.LTParaEnum.UricAcid, PCLinkMSChart.MPUnitEnum.Uric_mg_dl, strUnit, True, True)
                            Else
                                ltMSChart_Time.ExeQuery(PCLinkMSChart.LTParaEnum.UricAcid, PCLinkMSChart.MPUnitEnum.U_umol_L, strUnit, True, True)
                            End If

                        Case 4
                            ltMSChart_Time.ExeQuery(PCLinkMSChart.LTParaEnum.BloodPressure, PCLinkMSChart.MPUnitEnum.BloodPressure, strUnit, True, True)
                        Case 5

                            ltMSChart_Time.ExeQuery(PCLinkMSChart.LTParaEnum.PEF, PCLinkMSChart.MPUnitEnum.PEF, strUnit, True, True)
                        Case 6
                            ltMSChart_Time.ExeQuery(PCLinkMSChart.LTParaEnum.OXYGEN, PCLinkMSChart.MPUnitEnum.OXYGEN, strUnit, True, True)
                    End Select
                    ltMSChart_Time.showChart()
                    retChartImage = ltMSChart_Time.getImage

                ' Averages by weekday. The same ExeQuery mapping is used, with no date span.
                Case PublicFunction.ChartGroup.Average_Week

                    ' Seven labels, taken from resource keys WeekDay_2 to WeekDay_7 and then
                    ' WeekDay_1, in the order passed to setWeekList.
                    Dim weekList As New List(Of String)
                    weekList.Add(MainForm.rm.GetString("WeekDay_2"))
                    weekList.Add(MainForm.rm.GetString("WeekDay_3"))
                    weekList.Add(MainForm.rm.GetString("WeekDay_4"))
                    weekList.Add(MainForm.rm.GetString("WeekDay_5"))
                    weekList.Add(MainForm.rm.GetString("WeekDay_6"))
                    weekList.Add(MainForm.rm.GetString("WeekDay_7"))
                    weekList.Add(MainForm.rm.GetString("WeekDay_1"))

                    Dim ltMSChart_Week As New PCLinkMSChart.LinearTrendByWeek(MainForm.sDateFormat, MainForm.sTimeFormat, MainForm.MSChart_color)
                    ltMSChart_Week.setWeekList = weekList
                    ltMSChart_Week.Location = New System.Drawing.Point(3, 3)
                    ltMSChart_Week.Para1DataList = result.retList

                    Dim series_infomation As List(Of PCLinkMSChart.Series_infomation_Week) = PublicFunction.getSeries_infomation_Week(slotType, BgDataCondition1.SlotComboBox1.ComboBox1)

                    ltMSChart_Week.setSeries(series_infomation)


                    ltMSChart_Week.setHiLoName({MainForm.rm.GetString("Meter_display_low"), MainForm.rm.GetString("Meter_display_Hi")})

                    ' Polish and Russia share the wider offsets here. Bulgaria and Greek use -4
                    ' rather than the -2 of the other chart types.
                    If My.Settings.SLang = PublicFunction.CultureLanguage.Polish OrElse My.Settings.SLang = PublicFunction.CultureLanguage.Russia Then
                        ltMSChart_Week.setAxisTitle(BgDataCondition1.ChartGroupComboBox1.ComboBox1.Text, -6, 3, 3, 3, strItem + " (" + strUnit + ")", 0, 0, 0, 0)
                    ElseIf My.Settings.SLang = PublicFunction.CultureLanguage.Bulgaria OrElse My.Settings.SLang = PublicFunction.CultureLanguage.Greek Then
                        ltMSChart_Week.setAxisTitle(BgDataCondition1.ChartGroupComboBox1.ComboBox1.Text, -4, 5, 0, 0, strItem + " (" + strUnit + ")", 0, 0, 0, 5)
                    Else
                        ltMSChart_Week.setAxisTitle(BgDataCondition1.ChartGroupComboBox1.ComboBox1.Text, -2, 5, 0, 0, strItem + " (" + strUnit + ")", 0, 0, 0, 0)
                    End If

                    ltMSChart_Week.setShowP1Para = strItem
                    ltMSChart_Week.setShowAverage = MainForm.rm.GetString("RAVG")


                    ltMSChart_Week.setPara1TargetRange(P1Upper, P1Lower, strItem + " " + MainForm.rm.GetString("TargetRange"))
                    ltMSChart_Week.setLegend(xLegend, yLegend)

                    Select Case CShort(BgDataCondition1.cb_MP_Type.SelectedValue)
                        Case 0
                            If My.Settings.GlucoseUnit = PublicFunction.UnitType.mgdL Then
                                ltMSChart_Week.ExeQuery(PCLinkMSChart.LTParaEnum.BloodGlucose, PCLinkMSChart.MPUnitEnum.BloodGlucose_mg_dl, strUnit, True, True)
                            Else
                                ltMSChart_Week.ExeQuery(PCLinkMSChart.LTParaEnum.BloodGlucose, PCLinkMSChart.MPUnitEnum.BG_mmol_l, strUnit, True, True)
                            End If
                        Case 1
                            ltMSChart_Week.ExeQuery(PCLinkMSChart.LTParaEnum.KETONES, PCLinkMSChart.MPUnitEnum.Ketones, strUnit, True, True)

                        Case 2
                            If My.Settings.CHOLUnit = PublicFunction.UnitType.mgdL Then
                                ltMSChart_Week.ExeQuery(PCLinkMSChart.LTParaEnum.CHOLESTEROL, PCLinkMSChart.MPUnitEnum.Cholesterol_mg_dl, strUnit, True, True)
                            Else
                                ltMSChart_Week.ExeQuery(PCLinkMSChart.LTParaEnum.CHOLESTEROL, PCLinkMSChart.MPUnitEnum.C_mmol_l, strUnit, True, True)
                            End If
                        Case 3
                            If My.Settings.UAUnit = PublicFunction.UnitType.mgdL Then
                                ltMSChart_Week.ExeQuery(PCLinkMSChart.LTParaEnum.UricAcid, PCLinkMSChart.MPUnitEnum.Uric_mg_dl, strUnit, True, True)
                            Else
                                ltMSChart_Week.ExeQuery(PCLinkMSChart.LTParaEnum.UricAcid, PCLinkMSChart.MPUnitEnum.U_umol_L, strUnit, True, True)
                            End If


                        Case 4
                            ltMSChart_Week.ExeQuery(PCLinkMSChart.LTParaEnum.BloodPressure, PCLinkMSChart.MPUnitEnum.BloodPressure, strUnit, True, True)

                        Case 5
                            ltMSChart_Week.ExeQuery(PCLinkMSChart.LTParaEnum.PEF, PCLinkMSChart.MPUnitEnum.PEF, strUnit, True, True)

                        Case 6
                            ltMSChart_Week.ExeQuery(PCLinkMSChart.LTParaEnum.OXYGEN, PCLinkMSChart.MPUnitEnum.OXYGEN, strUnit, True, True)
                    End Select
                    ltMSChart_Week.showChart()
                    retChartImage = ltMSChart_Week.getImage

            End Select

            Return retChartImage
        Catch ex As Exception
            MessageBox.Show(ex.Message)
            Return Nothing
        End Try

    End Function
    ''' <summary>
    ''' Produces the report in order: range check, chart image, detail rows, header row with
    ''' statistics, then the modal viewer.
    ''' </summary>
    Private Sub PB_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PB_OK.Click
        ' Tells PB_OK_MouseUp to restore the plain button image instead of the hover image.
        bIsShowMessageBox = True
        Me.Focus()
        ' A custom range must pass checkTimeRange. Otherwise a localized message is shown and
        ' nothing else runs. The All range skips the check.
        If CShort(BgDataCondition1.CB_Date_Range.SelectedValue) <> PublicFunction.DateRange.All Then
            If PublicFunction.checkTimeRange(BgDataCondition1.DTP_BGFrom.Value.Date, BgDataCondition1.DTP_BGTo.Value.Date) = False Then
                MessageBox.Show(MainForm.rm.GetString("DateRangeWrong"), MainForm.APP_Title)
                Exit Sub
            End If
        End If

        Dim findData As DataTable = Nothing
        BgDataCondition1.Label3.Focus()

        Cursor = Cursors.WaitCursor
        ' Table 0, "Images", holds one row with a single byte-array column for the chart. The
        ' viewer receives it through ds.
        Dim ds As New DataSet
        ds.Tables.Add("Images")

        ds.Tables(0).Columns.Add("img", Type.GetType("System.Byte[]"))

        Dim dr As DataRow
        dr = ds.Tables(0).NewRow()
        ' The ascending call supplies the image. If getChart fails, the cell holds Nothing.
        dr(0) = getChart(findData, True)
        ds.Tables(0).Rows.Add(dr)
        ' The second call runs in descending order. Its image is discarded, and findData now holds
        ' the rows that fill table 1 and feed MPreportValue.
        findData = Nothing
        getChart(findData, False)


        ' Table 1, "MPDataResult", has seven string columns. Their positions 0 to 6 match the
        ' ld_Row2 index assignments below.
        ds.Tables.Add("MPDataResult")
        ds.Tables(1).Columns.Add("MR_Date", Type.GetType("System.String"))
        ds.Tables(1).Columns.Add("MR_Time", Type.GetType("System.String"))
        ds.Tables(1).Columns.Add("MR_ParaType", Type.GetType("System.String"))
        ds.Tables(1).Columns.Add("MR_ParaValue", Type.GetType("System.String"))
        ds.Tables(1).Columns.Add("MR_SecondValue", Type.GetType("System.String"))
        ds.Tables(1).Columns.Add("MR_Slot", Type.GetType("System.String"))
        ds.Tables(1).Columns.Add("MR_Note", Type.GetType("System.String"))

        'Page 2
        Dim ld_Row2 As DataRow

        Dim strTitle As String
        ' The selected type's display text is used in ReportTitle and TTarget.
        strTitle = BgDataCondition1.cb_MP_Type.Text  ' "BG"

        Dim setUpper, setLower As Double
        Dim nTemp, nRemmber As Integer
        Dim strN1, strAVG1, strMax1, strMin1, strSD1 As String
        Dim strN2, strAVG2, strMax2, strMin2, strSD2 As String
        Dim strN3, strAVG3, strMax3, strMin3, strSD3 As String
        Dim strN4, strAVG4, strMax4, strMin4, strSD4 As String


        ' findData stays Nothing if getChart threw before the query ran. In that case no detail
        ' rows are added.
        If Not findData Is Nothing Then

            For Each tmpData As DataRow In findData.Rows

                ' Rows in the 24-hour slot are skipped again here, matching the exclusion already
                ' in the SQL filter.
                If CShort(tmpData.Item("PMeterSlotType")) <> PublicFunction.DB_MeterSlotType.TwentyFourHourPP Then
                    Dim strMR_Date As String = String.Empty
                    Dim strMR_Time As String = String.Empty
                    Dim strMR_ParaType As String = String.Empty
                    Dim strMR_ParaValue As String = String.Empty
                    Dim strMR_SecondValue As String = String.Empty
                    Dim strMR_Slot As String = String.Empty
                    Dim strMR_Note As String = String.Empty

                    'Fill Data Grid
                    strMR_Date = PublicFunction.DateFormat(tmpData.Item("MDate").ToString, MainForm.sDateFormat)
                    strMR_Time = PublicFunction.TimeFormat(tmpData.Item("MTime").ToString, MainForm.sTimeFormat)
                    strMR_ParaType = PublicFunction.getParasTypeName(CShort(tmpData.Item("PParasType")), CShort(tmpData.Item("PParasSubType")))

                    ' Normal readings are formatted by MP_Value from the meter number, subtype and
                    ' PValue1. Under-low and over-high show the localized Lo/Hi text. Any other
                    ' status leaves the cell empty.
                    If CShort(tmpData.Item("PMeasuredStatus")) = PublicFunction.EnumPMeasuredStatus.normal Then
                        strMR_ParaValue = PublicFunction.MP_Value(tmpData.Item("MeterNo").ToString, tmpData.Item("PParasSubType").ToString, tmpData.Item("PValue1"), CType(CShort(tmpData.Item("PParasType").ToString), PublicFunction.ParasType))
                    ElseIf CShort(tmpData.Item("PMeasuredStatus")) = PublicFunction.EnumPMeasuredStatus.underLow Then
                        strMR_ParaValue = MainForm.rm.GetString("Meter_display_low")
                    ElseIf CShort(tmpData.Item("PMeasuredStatus")) = PublicFunction.EnumPMeasuredStatus.overHi Then
                        strMR_ParaValue = MainForm.rm.GetString("Meter_display_Hi")
                    End If

                    ' The second value is decided the same way from SMeasuredStatus, SMPType and
                    ' SValue1, but it still passes the row's PParasType.
                    If CShort(tmpData.Item("SMeasuredStatus")) = PublicFunction.EnumSMeasuredStatus.normal Then
                        strMR_SecondValue = PublicFunction.MP_Value(tmpData.Item("MeterNo").ToString, tmpData.Item("SMPType").ToString, tmpData.Item("SValue1"), CType(CShort(tmpData.Item("PParasType").ToString), PublicFunction.ParasType))
                    ElseIf CShort(tmpData.Item("SMeasuredStatus")) = PublicFunction.EnumSMeasuredStatus.underLow Then
                        strMR_SecondValue = MainForm.rm.GetString("Meter_display_low")
                    ElseIf CShort(tmpData.Item("SMeasuredStatus")) = PublicFunction.EnumSMeasuredStatus.overHi Then
                        strMR_SecondValue = MainForm.rm.GetString("Meter_display_Hi")
                    End If

                    ' The slot code is converted to its localized name for display.
                    strMR_Slot = PublicFunction.MeterSlotType2Lang(CShort(tmpData.Item("PMeterSlotType")))

                    strMR_Note = tmpData.Item("Note").ToString

                    'Fill Data Grid
                    ld_Row2 = ds.Tables(1).NewRow()
                    ld_Row2(0) = strMR_Date
                    ld_Row2(1) = strMR_Time
                    ld_Row2(2) = strMR_ParaType
                    ld_Row2(3) = strMR_ParaValue
                    ld_Row2(4) = strMR_SecondValue
                    ld_Row2(5) = strMR_Slot
                    ld_Row2(6) = strMR_Note
                    ds.Tables(1).Rows.Add(ld_Row2)
                End If
            Next

        End If


        ' Every column is an untyped string column. Later lines write to them by name, so a
        ' renamed column must be renamed in both places.
        dt_MP = New DataTable
        dt_MP.Columns.Add("ReportTitle")
        dt_MP.Columns.Add("UserID")

        dt_MP.Columns.Add("UserName")
        dt_MP.Columns.Add("Birthday")
        dt_MP.Columns.Add("Sex")
        dt_MP.Columns.Add("Height")
        dt_MP.Columns.Add("Weight")

        dt_MP.Columns.Add("UTraget")
        dt_MP.Columns.Add("LTraget")
        dt_MP.Columns.Add("BG_Unit")

        dt_MP.Columns.Add("N1")
        dt_MP.Columns.Add("AVG1")
        dt_MP.Columns.Add("Max1")
        dt_MP.Columns.Add("Min1")
        dt_MP.Columns.Add("SD1")
        dt_MP.Columns.Add("P1")

        dt_MP.Columns.Add("N2")
        dt_MP.Columns.Add("AVG2")
        dt_MP.Columns.Add("Max2")
        dt_MP.Columns.Add("Min2")
        dt_MP.Columns.Add("SD2")
        dt_MP.Columns.Add("P2")

        dt_MP.Columns.Add("N3")
        dt_MP.Columns.Add("AVG3")
        dt_MP.Columns.Add("Max3")
        dt_MP.Columns.Add("Min3")
        dt_MP.Columns.Add("SD3")
        dt_MP.Columns.Add("P3")

        dt_MP.Columns.Add("N4")
        dt_MP.Columns.Add("AVG4")
        dt_MP.Columns.Add("Max4")
        dt_MP.Columns.Add("Min4")
        dt_MP.Columns.Add("SD4")
        dt_MP.Columns.Add("P4")

        dt_MP.Columns.Add("TID")
        dt_MP.Columns.Add("TName")
        dt_MP.Columns.Add("TBirthday")
        dt_MP.Columns.Add("TSex")
        dt_MP.Columns.Add("THeight")
        dt_MP.Columns.Add("TWeight")

        dt_MP.Columns.Add("TTarget")
        dt_MP.Columns.Add("TRange")
        dt_MP.Columns.Add("TNumber")
        dt_MP.Columns.Add("TPercent")
        dt_MP.Columns.Add("TMax")
        dt_MP.Columns.Add("TMin")
        dt_MP.Columns.Add("TAverage")
        dt_MP.Columns.Add("TSD")
        dt_MP.Columns.Add("TAll")
        dt_MP.Columns.Add("TAboveTarget")

        dt_MP.Columns.Add("TWithinTarget")
        dt_MP.Columns.Add("TBelowTarget")

        dt_MP.Columns.Add("TDate")
        dt_MP.Columns.Add("TTime")
        dt_MP.Columns.Add("TParameterType")
        dt_MP.Columns.Add("TValue1")
        dt_MP.Columns.Add("TValue2")
        dt_MP.Columns.Add("TGENACPC")
        dt_MP.Columns.Add("TNote")
        dt_MP.Columns.Add("NowDate")
        dt_MP.Columns.Add("NowTime")

        Dim ld_Row As DataRow = dt_MP.NewRow
        ld_Row.Item("ReportTitle") = strTitle + " " + MainForm.rm.GetString("Report")
        ld_Row.Item("UserID") = PublicFunction.dr_Now_UserProfile.Item("UserID").ToString()
        ld_Row.Item("UserName") = PublicFunction.dr_Now_UserProfile.Item("UserName").ToString()
        ld_Row.Item("Birthday") = PublicFunction.DateFormat(PublicFunction.dr_Now_UserProfile.Item("Birthday").ToString(), MainForm.sDateFormat)
        ' A Gender of "0" prints Sex_M. Any other value, including an empty one, prints Sex_F.
        If PublicFunction.dr_Now_UserProfile.Item("Gender").ToString() = "0" Then
            ld_Row.Item("Sex") = MainForm.rm.GetString("Sex_M")
        Else
            ld_Row.Item("Sex") = MainForm.rm.GetString("Sex_F")
        End If
        ' Height is shown to one decimal, in cm or as separate feet and inch parts depending on
        ' the height unit setting. Weight follows the same pattern with kg or pounds.
        If My.Settings.SHeightUnit = PublicFunction.HeightUnit.cm Then
            ld_Row.Item("Height") = String.Format("{0:F1}", CSng(PublicFunction.dr_Now_UserProfile.Item("Height"))) + " " + MainForm.rm.GetString("HeightUnit_cm")
        Else
            ld_Row.Item("Height") = String.Format("{0:F1}", PublicFunction.chFormValue_Height_Feet(CSng(PublicFunction.dr_Now_UserProfile.Item("Height")))) + " " + MainForm.rm.GetString("UserProfile_feet") + " " + String.Format("{0:F1}", PublicFunction.chFormValue_Height_Inch(CSng(PublicFunction.dr_Now_UserProfile.Item("Height")))) + " " + MainForm.rm.GetString("UserProfile_inch")
        End If

        If My.Settings.SWeightUnit = PublicFunction.WeightUnit.kg Then
            ld_Row.Item("Weight") = String.Format("{0:F1}", CSng(PublicFunction.dr_Now_UserProfile.Item("Weight"))) + " " + MainForm.rm.GetString("WeightUnit_kg")
        Else
            ld_Row.Item("Weight") = String.Format("{0:F1}", PublicFunction.chFormValue_Weight(CSng(PublicFunction.dr_Now_UserProfile.Item("Weight")))) + " " + MainForm.rm.GetString("WeightUnit_pound")
        End If

        Dim dTraget, dLtraget As Single
        dTraget = 0.0
        dLtraget = 0.0
        ' Fetches the same target pair used for the chart band. It is rounded to one decimal by
        ' formatting with "f1" and parsing back, so 7.84 becomes 7.8 both in the header and in the
        ' statistics call.
        PublicFunction.getTarget(dTraget, dLtraget, CShort(BgDataCondition1.cb_MP_Type.SelectedValue), BgDataCondition1.SlotComboBox1.ComboBox1)
        setUpper = CDbl(dTraget.ToString("f1"))
        setLower = CDbl(dLtraget.ToString("f1"))
        ' UTraget takes setUpper, the first value getTarget fills. LTraget takes setLower, the second.
        ld_Row.Item("UTraget") = setUpper.ToString
        ld_Row.Item("LTraget") = setLower.ToString
        ' The unit name for the selected type, from the same call that builds the chart's axis
        ' title.
        ld_Row.Item("BG_Unit") = PublicFunction.getUserSetting_Unit_Name(CShort(BgDataCondition1.cb_MP_Type.SelectedValue))

        ' nRemmber holds the current group's count for each PercentValue call below.
        nRemmber = 0

        'Get All
        PublicFunction.MPreportValue(findData, setUpper, setLower, strN1, strAVG1, strMax1, strMin1, strSD1, _
                                            strN2, strAVG2, strMax2, strMin2, strSD2, _
                                            strN3, strAVG3, strMax3, strMin3, strSD3, _
                                            strN4, strAVG4, strMax4, strMin4, strSD4)


        ' Group 1 is the "Get All" group, so its count nTemp is the first argument to every
        ' PercentValue call. With N1 = 20 and N3 = 5, P3 comes from PercentValue(20, 5), and P1
        ' from PercentValue(20, 20).
        nTemp = CInt(strN1)
        nRemmber = CInt(strN1)
        ld_Row.Item("N1") = strN1
        ' MPreportValue's strings are parsed with the invariant culture, so they must use '.' as
        ' the decimal separator. Each is rounded to two places and printed with "f2", so "5.678"
        ' becomes "5.68". A non-numeric string throws here, and this handler has no Try block.
        ld_Row.Item("AVG1") = (Math.Round(Single.Parse(strAVG1, CultureInfo.InvariantCulture.NumberFormat), 2)).ToString("f2")
        ld_Row.Item("Max1") = (Math.Round(Single.Parse(strMax1, CultureInfo.InvariantCulture.NumberFormat), 2)).ToString("f2")
        ld_Row.Item("Min1") = (Math.Round(Single.Parse(strMin1, CultureInfo.InvariantCulture.NumberFormat), 2)).ToString("f2")
        ld_Row.Item("SD1") = (Math.Round(Single.Parse(strSD1, CultureInfo.InvariantCulture.NumberFormat), 2)).ToString("f2")
        ld_Row.Item("P1") = PublicFunction.PercentValue(nTemp, nRemmber)

        ' Groups 2 to 4 repeat the group 1 pattern, each with its own count in nRemmber and the
        ' same total in nTemp.
        nRemmber = CInt(strN2)
        ld_Row.Item("N2") = strN2
        ld_Row.Item("AVG2") = (Math.Round(Single.Parse(strAVG2, CultureInfo.InvariantCulture.NumberFormat), 2)).ToString("f2")
        ld_Row.Item("Max2") = (Math.Round(Single.Parse(strMax2, CultureInfo.InvariantCulture.NumberFormat), 2)).ToString("f2")
        ld_Row.Item("Min2") = (Math.Round(Single.Parse(strMin2, CultureInfo.InvariantCulture.NumberFormat), 2)).ToString("f2")
        ld_Row.Item("SD2") = (Math.Round(Single.Parse(strSD2, CultureInfo.InvariantCulture.NumberFormat), 2)).ToString("f2")
        ld_Row.Item("P2") = PublicFunction.PercentValue(nTemp, nRemmber)

        nRemmber = CInt(strN3)
        ld_Row.Item("N3") = strN3
        ld_Row.Item("AVG3") = (Math.Round(Single.Parse(strAVG3, CultureInfo.InvariantCulture.NumberFormat), 2)).ToString("f2")
        ld_Row.Item("Max3") = (Math.Round(Single.Parse(strMax3, CultureInfo.InvariantCulture.NumberFormat), 2)).ToString("f2")
        ld_Row.Item("Min3") = (Math.Round(Single.Parse(strMin3, CultureInfo.InvariantCulture.NumberFormat), 2)).ToString("f2")
        ld_Row.Item("SD3") = (Math.Round(Single.Parse(strSD3, CultureInfo.InvariantCulture.NumberFormat), 2)).ToString("f2")
        ld_Row.Item("P3") = PublicFunction.PercentValue(nTemp, nRemmber)

        nRemmber = CInt(strN4)
        ld_Row.Item("N4") = strN4
        ld_Row.Item("AVG4") = (Math.Round(Single.Parse(strAVG4, CultureInfo.InvariantCulture.NumberFormat), 2)).ToString("f2")
        ld_Row.Item("Max4") = (Math.Round(Single.Parse(strMax4, CultureInfo.InvariantCulture.NumberFormat), 2)).ToString("f2")
        ld_Row.Item("Min4") = (Math.Round(Single.Parse(strMin4, CultureInfo.InvariantCulture.NumberFormat), 2)).ToString("f2")
        ld_Row.Item("SD4") = (Math.Round(Single.Parse(strSD4, CultureInfo.InvariantCulture.NumberFormat), 2)).ToString("f2")
        ld_Row.Item("P4") = PublicFunction.PercentValue(nTemp, nRemmber)


        ' The T-prefixed columns carry localized captions for the report layout rather than data.
        ld_Row.Item("TID") = MainForm.rm.GetString("UserProfile_UserID")
        ld_Row.Item("TName") = MainForm.rm.GetString("UserName")
        ld_Row.Item("TBirthday") = MainForm.rm.GetString("UserProfile_Birthday")
        ld_Row.Item("TSex") = MainForm.rm.GetString("UserProfile_Sex")
        ld_Row.Item("THeight") = MainForm.rm.GetString("UserProfile_Height")
        ld_Row.Item("TWeight") = MainForm.rm.GetString("UserProfile_Weight")

        ' The target caption is prefixed with the selected type's text, in the same way as
        ' ReportTitle.
        ld_Row.Item("TTarget") = strTitle + " " + MainForm.rm.GetString("UserProfile_BG_Target")
        ld_Row.Item("TRange") = MainForm.rm.GetString("RRange")
        ld_Row.Item("TNumber") = MainForm.rm.GetString("RNumber")
        ld_Row.Item("TPercent") = MainForm.rm.GetString("RPercent")
        ld_Row.Item("TMax") = MainForm.rm.GetString("RMax")
        ld_Row.Item("TMin") = MainForm.rm.GetString("RMin")
        ld_Row.Item("TAverage") = MainForm.rm.GetString("RAVG")
        ld_Row.Item("TSD") = MainForm.rm.GetString("RSD")
        ld_Row.Item("TAll") = MainForm.rm.GetString("RAll")
        ld_Row.Item("TAboveTarget") = MainForm.rm.GetString("RAbove")

        ld_Row.Item("TWithinTarget") = MainForm.rm.GetString("RWithin")
        ld_Row.Item("TBelowTarget") = MainForm.rm.GetString("RBelow")

        ld_Row.Item("TDate") = MainForm.rm.GetString("Date")
        ld_Row.Item("TTime") = MainForm.rm.GetString("Time")
        ld_Row.Item("TParameterType") = MainForm.rm.GetString("Parameter_Type")
        ld_Row.Item("TValue1") = MainForm.rm.GetString("DownLoad_DataGridView_Value")
        ld_Row.Item("TValue2") = MainForm.rm.GetString("MPShow_HCT")
        ld_Row.Item("TGENACPC") = MainForm.rm.GetString("AcPcGen")
        ld_Row.Item("TNote") = MainForm.rm.GetString("Note")
        ' Print date and time are formatted with the same date and time formats as the detail
        ' rows.
        ld_Row.Item("NowDate") = PublicFunction.DateFormat(PublicFunction.DateTime2String_Date(DateTime.Now), MainForm.sDateFormat)
        ld_Row.Item("NowTime") = PublicFunction.TimeFormat(PublicFunction.DateTime2String_Time(DateTime.Now), MainForm.sTimeFormat)
        dt_MP.Rows.Add(ld_Row)
        ' The wait cursor set before the chart calls is cleared before the viewer dialog opens.
        Cursor = Cursors.Default

        ' The viewer gets dt_MP and ds, loads them through LoadData, and is shown modally. It is
        ' disposed once the dialog closes, and focus then returns to PB_OK.
        Dim bGReportViewerForm As New BG_ReportViewerForm(dt_MP, ds)
        bGReportViewerForm.LoadData()

        bGReportViewerForm.StartPosition = FormStartPosition.CenterParent
        bGReportViewerForm.ShowDialog()
        bGReportViewerForm.Dispose()
        PB_OK.Focus()
    End Sub

    ''' <summary>
    ''' The four mouse handlers swap PB_OK's image among its plain, select and enter resources to
    ''' simulate button states.
    ''' </summary>
    Private Sub PB_OK_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles PB_OK.MouseEnter
        PB_OK.Image = My.Resources.Button_OK_Select
    End Sub

    Private Sub PB_OK_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PB_OK.MouseDown
        PB_OK.Image = My.Resources.Button_OK_Enter
    End Sub

    Private Sub PB_OK_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PB_OK.MouseUp

        ' After a click, the plain image is restored and the flag cleared. Without a click, the
        ' hover image is shown again.
        If bIsShowMessageBox = True Then
            bIsShowMessageBox = False
            PB_OK.Image = My.Resources.Button_OK

            Exit Sub
        End If

        PB_OK.Image = My.Resources.Button_OK_Select
    End Sub
    Private Sub PB_OK_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles PB_OK.MouseLeave
        PB_OK.Image = My.Resources.Button_OK
    End Sub
End Class
