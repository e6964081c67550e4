Namespace Global.PCLinkMSChart

    ''' <summary>
    ''' What the three blood-pressure charts share: systolic and diastolic on the left axis, pulse
    ''' on the right one, their target bands and the axis titles.
    ''' </summary>
    Public MustInherit Class BPChart
        Inherits ChartBase

        Protected sSysName As String = "SYS"
        Protected sDiaName As String = "DIA"
        Protected sHRName As String = "PUL"
        ''' <summary>Target bounds (either order) and legend texts: 0 systolic, 1 diastolic, 2 pulse.</summary>
        Protected ReadOnly fTarget1(2) As Single
        Protected ReadOnly fTarget2(2) As Single
        Protected ReadOnly sTargetName() As String = {String.Empty, String.Empty, String.Empty}

        Protected Sub New(ByVal kind As AxisKind, ByVal sDateFormat As String, ByVal sTimeFormat As String, ByVal color As Chart_Color)
            MyBase.New(kind, sDateFormat, sTimeFormat, color)
        End Sub

        ''' <summary>
        ''' The titles of the X, pressure and pulse axes. The offsets are the screens' per-language
        ''' nudges; ZedGraph lays its titles out by their measured size, so they are not needed.
        ''' </summary>
        Public Sub setAxisTitle(ByVal sXTitle As String, ByVal iX1 As Integer, ByVal iX2 As Integer, ByVal iX3 As Integer, ByVal iX4 As Integer,
                                ByVal sYTitle As String, ByVal iY1 As Integer, ByVal iY2 As Integer, ByVal iY3 As Integer, ByVal iY4 As Integer,
                                ByVal sY2Title As String, ByVal iZ1 As Integer, ByVal iZ2 As Integer, ByVal iZ3 As Integer, ByVal iZ4 As Integer)
            XTitle = sXTitle
            YTitle = sYTitle
            Y2Title = sY2Title
        End Sub

        Protected Sub setTarget(ByVal i As Integer, ByVal f1 As Single, ByVal f2 As Single, ByVal sName As String)
            fTarget1(i) = f1
            fTarget2(i) = f2
            sTargetName(i) = sName
        End Sub

        ''' <summary>
        ''' Turns the readings into the systolic, diastolic and pulse series. bShowBP / bShowHR draw
        ''' that group at all; bShowBPReadings / bShowHRReadings its single readings besides the
        ''' averages.
        ''' </summary>
        Protected Sub buildSeries(ByVal lstData As List(Of BPDataStruct), ByVal unit As MPUnitEnum, ByVal sUnitName As String,
                                  ByVal bShowBP As Boolean, ByVal bShowBPReadings As Boolean,
                                  ByVal sHRUnitName As String, ByVal bShowHR As Boolean, ByVal bShowHRReadings As Boolean, ByVal bShowAverage As Boolean)
            lstSeries.Clear()
            lstBand.Clear()
            ValueFormat = unitFormat(unit)
            YFromZero = True
            If bShowBP Then
                addBand(fTarget1(0), fTarget2(0), sTargetName(0), ChartColor.Color_SysTarget, False)
                addBand(fTarget1(1), fTarget2(1), sTargetName(1), ChartColor.Color_DiaTarget, False)
            End If
            If bShowHR Then addBand(fTarget1(2), fTarget2(2), sTargetName(2), ChartColor.Color_HRTarget, True)

            Dim sSys As ChartSeries = newSeries(sSysName, ChartColor.Color_Sys, ChartColor.Color_SysAvg, MSchart_MarkerStyle.Triangle, False, bShowBPReadings, bShowAverage)
            Dim sDia As ChartSeries = newSeries(sDiaName, ChartColor.Color_Dia, ChartColor.Color_DiaAvg, MSchart_MarkerStyle.Diamond, False, bShowBPReadings, bShowAverage)
            Dim sHR As ChartSeries = newSeries(sHRName, ChartColor.Color_HR, ChartColor.Color_HRAvg, MSchart_MarkerStyle.Square, True, bShowHRReadings, bShowAverage)
            If lstData IsNot Nothing Then
                For Each d As BPDataStruct In lstData
                    Dim at As Date
                    If Not d.hasValue OrElse Not toDateTime(d.mDate, d.mTime, at) Then Continue For
                    Dim sWhen As String = vbCrLf & d.mDate & " " & d.mTime
                    addReading(sSys, at, d.SysValue, sSysName & ": " & d.SysValue.ToString(ValueFormat) & " " & sUnitName & sWhen)
                    addReading(sDia, at, d.DiaValue, sDiaName & ": " & d.DiaValue.ToString(ValueFormat) & " " & sUnitName & sWhen)
                    addReading(sHR, at, d.HRValue, sHRName & ": " & d.HRValue.ToString("0") & " " & sHRUnitName & sWhen)
                Next
            End If
            If bShowBP Then
                lstSeries.Add(sSys)
                lstSeries.Add(sDia)
            End If
            If bShowHR Then lstSeries.Add(sHR)
        End Sub

        Private Function newSeries(ByVal sName As String, ByVal cLine As Color, ByVal cAvg As Color, ByVal mark As MSchart_MarkerStyle,
                                   ByVal bY2 As Boolean, ByVal bShowReadings As Boolean, ByVal bShowAverage As Boolean) As ChartSeries
            Dim s As New ChartSeries()
            s.Name = sName
            s.LineColor = cLine
            s.AvgColor = cAvg
            s.Mark = mark
            s.IsY2 = bY2
            s.ShowReadings = bShowReadings
            s.ShowAverage = bShowAverage
            Return s
        End Function

        Private Shared Sub addReading(ByVal s As ChartSeries, ByVal at As Date, ByVal fValue As Single, ByVal sTip As String)
            Dim r As New ChartReading()
            r.At = at
            r.Value = fValue
            r.Tip = sTip
            r.HiLo = String.Empty
            s.Readings.Add(r)
        End Sub

    End Class

    ''' <summary>The setters of the by-time and by-week blood-pressure charts.</summary>
    Public MustInherit Class BPGroupedChart
        Inherits BPChart

        Public Para1DataList As List(Of BPDataStruct)

        Protected Sub New(ByVal kind As AxisKind, ByVal sDateFormat As String, ByVal sTimeFormat As String, ByVal color As Chart_Color)
            MyBase.New(kind, sDateFormat, sTimeFormat, color)
        End Sub

        ''' <summary>The names of systolic, diastolic and pulse, in this order.</summary>
        Public Sub setSlotName(ByVal sSlotName() As String)
            sSysName = sSlotName(0)
            sDiaName = sSlotName(1)
            sHRName = sSlotName(2)
        End Sub

        Public Sub setPara1TargetRange_Sys(ByVal fTarget1 As Single, ByVal fTarget2 As Single, ByVal sName As String)
            setTarget(0, fTarget1, fTarget2, sName)
        End Sub

        Public Sub setPara1TargetRange_Dia(ByVal fTarget1 As Single, ByVal fTarget2 As Single, ByVal sName As String)
            setTarget(1, fTarget1, fTarget2, sName)
        End Sub

        Public Sub setPara1TargetRange_HR(ByVal fTarget1 As Single, ByVal fTarget2 As Single, ByVal sName As String)
            setTarget(2, fTarget1, fTarget2, sName)
        End Sub

        Public Sub ExeQuery(ByVal unit As MPUnitEnum, ByVal sUnitName As String, ByVal bShowBP As Boolean, ByVal bShowBPReadings As Boolean,
                            ByVal sHRUnitName As String, ByVal bShowHR As Boolean, ByVal bShowHRReadings As Boolean)
            buildSeries(Para1DataList, unit, sUnitName, bShowBP, bShowBPReadings, sHRUnitName, bShowHR, bShowHRReadings, Not String.IsNullOrEmpty(AverageName))
        End Sub

    End Class

    ''' <summary>Systolic, diastolic and pulse against date, from the screen's date range.</summary>
    Public Class PressureLinearTrend
        Inherits BPChart

        Public BPDataList As List(Of BPDataStruct)

        Public Sub New(ByVal sDateFormat As String, ByVal sTimeFormat As String, ByVal color As Chart_Color)
            MyBase.New(AxisKind.ByDate, sDateFormat, sTimeFormat, color)
        End Sub

        Public WriteOnly Property BPMaxRecordCountByDate() As Integer
            Set(ByVal value As Integer)
                MaxPerDay = value
            End Set
        End Property

        ''' <summary>The legend texts of systolic, diastolic and pulse.</summary>
        Public Sub setLegends(ByVal sSys As String, ByVal sDia As String, ByVal sHR As String)
            sSysName = sSys
            sDiaName = sDia
            sHRName = sHR
        End Sub

        ''' <summary>The three target bands, each pair in either order (the screens pass lower first here).</summary>
        Public Sub setTargetRange(ByVal fSys1 As Single, ByVal fSys2 As Single, ByVal fDia1 As Single, ByVal fDia2 As Single, ByVal fHR1 As Single, ByVal fHR2 As Single,
                                  ByVal sSysTarget As String, ByVal sDiaTarget As String, ByVal sHRTarget As String)
            setTarget(0, fSys1, fSys2, sSysTarget)
            setTarget(1, fDia1, fDia2, sDiaTarget)
            setTarget(2, fHR1, fHR2, sHRTarget)
        End Sub

        ''' <summary>bShowHR: draw the pulse as well.</summary>
        Public Sub ExeQuery(ByVal dtFrom As DateTime, ByVal dtTo As DateTime, ByVal unit As MPUnitEnum, ByVal sUnitName As String, ByVal sHRUnitName As String, ByVal bShowHR As Boolean)
            DateFrom = dtFrom
            DateTo = dtTo
            buildSeries(BPDataList, unit, sUnitName, True, True, sHRUnitName, bShowHR, True, False)
        End Sub

    End Class

    ''' <summary>Systolic, diastolic and pulse against time of day, with averages per hour.</summary>
    Public Class PressureLinearTrendByTime
        Inherits BPGroupedChart

        Public Sub New(ByVal sDateFormat As String, ByVal sTimeFormat As String, ByVal color As Chart_Color)
            MyBase.New(AxisKind.ByTime, sDateFormat, sTimeFormat, color)
        End Sub

        Public Property TimeStyle() As MPTimeTrendEnum
            Get
                Return TimeTrend
            End Get
            Set(ByVal value As MPTimeTrendEnum)
                TimeTrend = value
            End Set
        End Property

        ''' <summary>
        ''' The screens' per-language legend offset and width change. ZedGraph sizes its legend
        ''' (above the chart) by its text, so nothing needs to move.
        ''' </summary>
        Public Sub setLegend(ByVal fX As Single, ByVal fWidth As Single)
        End Sub

    End Class

    ''' <summary>Systolic, diastolic and pulse against weekday, with averages per weekday.</summary>
    Public Class PressureLinearTrendByWeek
        Inherits BPGroupedChart

        Public Sub New(ByVal sDateFormat As String, ByVal sTimeFormat As String, ByVal color As Chart_Color)
            MyBase.New(AxisKind.ByWeek, sDateFormat, sTimeFormat, color)
        End Sub

        ''' <summary>The weekday names, Monday first.</summary>
        Public WriteOnly Property setWeekList() As List(Of String)
            Set(ByVal value As List(Of String))
                WeekNames = value
            End Set
        End Property

    End Class

End Namespace
