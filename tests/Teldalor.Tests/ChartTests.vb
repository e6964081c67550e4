Imports PCLinkMSChart
Imports ZedGraph

''' <summary>
''' The chart library through the screens' own calls: MResult rows go through Record2CarolChart
''' and PublicFunction.getSeries_infomation_*, then into the chart controls as the chart and
''' report screens set them up.
''' </summary>
Public Class ChartTests

    ''' <summary>
    ''' xUnit builds a new instance for every test, so this setup runs before each one. It fixes the
    ''' date and time formats and the saved units that the chart code reads.
    ''' </summary>
    Public Sub New()
        If TestDb.Main.rm Is Nothing Then
            MainForm.Default.rm = New System.Resources.ResourceManager("Teldalor.LocalResource.Teldalor", GetType(MainForm).Assembly)
        End If
        ' Gives code that reads dt_AllMeter an empty table rather than Nothing when no meters have
        ' been loaded.
        If PublicFunction.dt_AllMeter Is Nothing Then PublicFunction.dt_AllMeter = New DataTable()
        MainForm.sDateFormat = "dd/MM/yyyy"
        MainForm.sTimeFormat = "HH:mm"
        Global.Teldalor.My.MySettings.Default.GlucoseUnit = 1
        Global.Teldalor.My.MySettings.Default.SBPUnit = 32
    End Sub

    ''' <summary>MResult rows of glucose readings: date, time, slot, mg/dL, secondary status (3 none).</summary>
    Private Shared Function mpRows(ParamArray rows()() As Object) As DataTable
        ' The first five columns take each row array by position, so the values must come as date,
        ' time, slot, value, status.
        Dim dt As New DataTable()
        For Each c As String In {"MDate", "MTime", "PMeterSlotType", "PValue1", "SMeasuredStatus"}
            dt.Columns.Add(c)
        Next
        For Each c As String In {"PMeasuredStatus", "MeterNo", "PParasType", "PParasSubType", "SMPType", "SValue1"}
            ' These columns are untyped (String). MeterNo defaults to "1", SMPType to "6" and the
            ' others to "0".
            dt.Columns.Add(c).DefaultValue = If(c = "MeterNo", "1", If(c = "SMPType", "6", "0"))
        Next
        For Each r() As Object In rows
            ' An array shorter than the column list leaves the remaining columns at their
            ' DefaultValue.
            dt.Rows.Add(r)
        Next
        Return dt
    End Function

    ''' <summary>The slot combo as SlotComboBox.addSlotData fills it in query mode.</summary>
    Private Shared Function slotCombo() As ComboBox
        ' The combo is never placed on a form. It gets its own BindingContext so that DataSource
        ' binds and SelectedValue works.
        Dim dt As New DataTable()
        dt.Columns.Add("Display", GetType(String))
        dt.Columns.Add("value", GetType(Integer))
        dt.Rows.Add("Gen", 0)
        dt.Rows.Add("AC", 1)
        ' The "All" row carries 99, the value each chart test passes to getSeries_infomation_*.
        dt.Rows.Add("All", 99)
        Dim cb As New ComboBox()
        cb.BindingContext = New BindingContext()
        cb.DataSource = dt
        cb.DisplayMember = "Display"
        cb.ValueMember = "value"
        Return cb
    End Function

    Private Shared Function paneOf(ByVal chart As Control) As GraphPane
        ' DirectCast takes the chart's first child as its ZedGraphControl and throws if that child
        ' is of another type.
        Return DirectCast(chart.Controls(0), ZedGraphControl).GraphPane
    End Function

    Private Shared Function points(ByVal pane As GraphPane, ByVal sLabel As String) As List(Of PointPair)
        ' CurveList finds a curve by its label. The NotNull check makes a missing series fail
        ' here, not as a null reference on the next line.
        Dim curve As CurveItem = pane.CurveList(sLabel)
        Assert.NotNull(curve)
        Return Enumerable.Range(0, curve.Points.Count).Select(Function(i) curve.Points(i)).ToList()
    End Function

    <Fact>
    Public Sub LinearTrend_PlotsEachSlotsReadingsOnTheirDates_AndLabelsHi()
        Dim sTOc As stTOchart = New Record2CarolChart().setSource2MP(mpRows(
            {"2024/05/01", "08:10", "0", "100", "3"},
            {"2024/05/01", "20:00", "1", "200", "2"},
            {"2024/05/03", "07:00", "0", "90", "3"}))
        Dim LT1 As New LinearTrend(MainForm.sDateFormat, MainForm.sTimeFormat, MainForm.MSChart_color)
        LT1.Para1DataList = sTOc.retList
        LT1.setSeries(PublicFunction.getSeries_infomation_Linear(99, slotCombo()))
        LT1.Para1MaxRecordCountByDate = sTOc.i1DayMaxCount
        LT1.setHiLoName(New String() {"Lo", "Hi"})
        LT1.setPara1TargetRange(180, 70, "Target")
        LT1.ExeQuery(LTParaEnum.BG, New Date(2024, 5, 1), New Date(2024, 5, 3), CType(0, MPUnitEnum), "mg/dL", True)
        LT1.showChart()

        ' Slot 0 readings must land on the curve labelled Gen and slot 1 on AC. Each X is the
        ' reading's date and time as an XDate: 2024/05/01 08:10 for the first Gen point.
        Dim pane As GraphPane = paneOf(LT1)
        Dim gen As List(Of PointPair) = points(pane, "Gen")
        Assert.Equal(2, gen.Count)
        ' The third argument, 5, is the number of decimal places to which the two doubles must
        ' agree.
        Assert.Equal(XDate.DateTimeToXLDate(New Date(2024, 5, 1, 8, 10, 0)), gen(0).X, 5)
        Assert.Equal(100, gen(0).Y)
        Assert.Equal(XDate.DateTimeToXLDate(New Date(2024, 5, 3, 7, 0, 0)), gen(1).X, 5)
        Assert.Equal(90, gen(1).Y)
        Dim ac As List(Of PointPair) = points(pane, "AC")
        Assert.Equal(XDate.DateTimeToXLDate(New Date(2024, 5, 1, 20, 0, 0)), Assert.Single(ac).X, 5)
        Assert.Equal(200, ac(0).Y)
        ' Exactly one text object may end with Hi. Of 100, 200 and 90, only 200 lies above the
        ' upper target of 180 set above.
        Assert.Single(pane.GraphObjList.OfType(Of TextObj)(), Function(t) t.Text.EndsWith("Hi"))
    End Sub

    <Fact>
    Public Sub LinearTrendByTime_AveragesEachSlotPerHour()
        Dim sTOc As stTOchart = New Record2CarolChart().setSource2MP(mpRows(
            {"2024/05/01", "08:10", "0", "100", "3"},
            {"2024/05/02", "08:50", "0", "140", "3"},
            {"2024/05/02", "20:00", "0", "200", "3"},
            {"2024/05/02", "08:30", "1", "160", "3"}))
        Dim wLT1 As New LinearTrendByTime(MainForm.sDateFormat, MainForm.sTimeFormat, MainForm.MSChart_color)
        wLT1.Para1DataList = sTOc.retList
        wLT1.setSeries(PublicFunction.getSeries_infomation_Time(99, slotCombo()))
        wLT1.TimeStyle = MPTimeTrendEnum.Scatter
        wLT1.setShowAverage = "AVG"
        wLT1.ExeQuery(LTParaEnum.BG, CType(0, MPUnitEnum), "mg/dL", True, True)
        wLT1.showChart()

        Dim pane As GraphPane = paneOf(wLT1)
        Dim gen As List(Of PointPair) = points(pane, "Gen AVG")
        ' Gen readings are grouped by hour across days and plotted at the middle of the hour. The
        ' 08:10 and 08:50 readings average (100+140)/2 = 120 at X 8.5, and the one 20:00 reading
        ' gives 200 at 20.5.
        Assert.Equal(New Double() {8.5, 20.5}, gen.Select(Function(p) p.X).ToArray())
        Assert.Equal(New Double() {120, 200}, gen.Select(Function(p) p.Y).ToArray())
        Assert.Equal(160, Assert.Single(points(pane, "AC AVG")).Y)
        ' The scatter curve still holds all three raw Gen readings next to the averages.
        Assert.Equal(3, points(pane, "Gen").Count)
    End Sub

    <Fact>
    Public Sub LinearTrendByWeek_AveragesPerWeekday()
        ' 2024/05/06 and 2024/05/13 are Mondays, 2024/05/08 a Wednesday.
        Dim sTOc As stTOchart = New Record2CarolChart().setSource2MP(mpRows(
            {"2024/05/06", "08:00", "0", "100", "3"},
            {"2024/05/13", "09:00", "0", "140", "3"},
            {"2024/05/08", "08:00", "0", "90", "3"}))
        Dim LTWeek1 As New LinearTrendByWeek(MainForm.sDateFormat, MainForm.sTimeFormat, MainForm.MSChart_color)
        ' The seven labels run Monday first, which fits the X of 1 for Monday and 3 for Wednesday
        ' expected below.
        LTWeek1.setWeekList = New List(Of String) From {"Mon", "Tue", "Wed", "Thu", "Fri", "Sat", "Sun"}
        LTWeek1.Para1DataList = sTOc.retList
        LTWeek1.setSeries(PublicFunction.getSeries_infomation_Week(99, slotCombo()))
        LTWeek1.setShowAverage = "AVG"
        LTWeek1.ExeQuery(LTParaEnum.BG, CType(0, MPUnitEnum), "mg/dL", True, True)
        LTWeek1.showChart()

        Dim gen As List(Of PointPair) = points(paneOf(LTWeek1), "Gen AVG")
        ' The two Monday readings average (100+140)/2 = 120 at X 1, and the single Wednesday
        ' reading gives 90 at X 3.
        Assert.Equal(New Double() {1, 3}, gen.Select(Function(p) p.X).ToArray())
        Assert.Equal(New Double() {120, 90}, gen.Select(Function(p) p.Y).ToArray())
    End Sub

    <Fact>
    Public Sub PressureLinearTrend_GetImage_ReturnsPng()
        Dim dt As New DataTable()
        For Each c As String In {"MDate", "MTime", "PValue1", "PValue2", "PValue3"}
            dt.Columns.Add(c)
        Next
        For Each c As String In {"PMeterSlotType", "MeterNo", "PParasType"}
            ' PParasType defaults to "1" for these pressure rows, while slot and meter default to
            ' "0".
            dt.Columns.Add(c).DefaultValue = If(c = "PParasType", "1", "0")
        Next
        dt.Rows.Add("2024/05/01", "08:10", "120", "80", "70")
        dt.Rows.Add("2024/05/02", "19:00", "140", "85", "75")
        Dim tmp As stBPchart = New Record2CarolChart().setSource2BP(dt)
        Dim newChart As New PressureLinearTrend(MainForm.sDateFormat, MainForm.sTimeFormat, MainForm.MSChart_color)
        newChart.BPDataList = tmp.retList
        newChart.BPMaxRecordCountByDate = tmp.i1DayMaxCount
        newChart.setLegends("SYS", "DIA", "Pulse")
        newChart.setTargetRange(90, 140, 60, 90, 60, 100, "SYS target", "DIA target", "Pulse target")
        newChart.ExeQuery(New Date(2024, 5, 1), New Date(2024, 5, 2), MPUnitEnum.mmHg, "mmHg", "BPM", True)
        newChart.showChart()

        ' The bytes from getImage are decoded to check two things: the format is PNG and the image
        ' is as wide as the control.
        Using ms As New IO.MemoryStream(newChart.getImage())
            Using img As System.Drawing.Image = System.Drawing.Image.FromStream(ms)
                Assert.Equal(System.Drawing.Imaging.ImageFormat.Png.Guid, img.RawFormat.Guid)
                Assert.Equal(newChart.Width, img.Width)
            End Using
        End Using
        ' Pulse, given in BPM, must be drawn against the second Y axis rather than with the mmHg
        ' pressures.
        Assert.True(paneOf(newChart).CurveList("Pulse").IsY2Axis)
    End Sub

    <Fact>
    Public Sub ThermoChartScatter_QueryAgainDisposesTheOldChart()
        TestDb.Fresh()
        TestDb.AddUser("ann")
        Dim screen As New Teldalor.ThermoChartScatter
        Dim host As Form = TestDb.Shown(screen)
        ' The chart first in panel1 before the query is kept, to compare with what the panel holds
        ' afterwards.
        Dim panel As Control = screen.Controls.Find("panel1", True)(0)
        Dim oldChart As Control = panel.Controls(0)

        ' OnClick is protected, so it is invoked by reflection to raise PB_OK's Click as a user
        ' click would.
        GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(screen.PB_OK, New Object() {EventArgs.Empty})

        Assert.NotSame(oldChart, panel.Controls(0))
        ' The old chart must be disposed as well as replaced, not merely taken off the panel.
        Assert.True(oldChart.IsDisposed)
        ' Disposing the host releases the screen and its controls before the next test.
        host.Dispose()
    End Sub

End Class
