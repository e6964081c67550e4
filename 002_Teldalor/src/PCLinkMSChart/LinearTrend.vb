Namespace Global.PCLinkMSChart

    ''' <summary>
    ''' What the three single-parameter charts (glucose family, thermometer) share: the readings
    ''' (Para1DataList, from Record2CarolChart), one series per meal slot (setSeries), the target
    ''' band, the Hi/Lo texts and the axis titles.
    ''' </summary>
    Public MustInherit Class MPChart
        Inherits ChartBase

        Public Para1DataList As List(Of MPDataStruct)
        ''' <summary>The list of setSeries: Series_infomation_Linear, _Time or _Week.</summary>
        Protected lstInfo As IList
        Private sP1Para As String = String.Empty
        Private fTargetA As Single
        Private fTargetB As Single
        Private sTargetName As String = String.Empty

        Protected Sub New(ByVal kind As AxisKind, ByVal sDateFormat As String, ByVal sTimeFormat As String, ByVal color As Chart_Color)
            MyBase.New(kind, sDateFormat, sTimeFormat, color)
        End Sub

        ''' <summary>
        ''' The axis titles. The offsets are the per-language nudges the screens give the titles;
        ''' ZedGraph lays its titles out by their measured size, so they are not needed.
        ''' </summary>
        Public Sub setAxisTitle(ByVal sXTitle As String, ByVal iX1 As Integer, ByVal iX2 As Integer, ByVal iX3 As Integer, ByVal iX4 As Integer,
                                ByVal sYTitle As String, ByVal iY1 As Integer, ByVal iY2 As Integer, ByVal iY3 As Integer, ByVal iY4 As Integer)
            XTitle = sXTitle
            YTitle = sYTitle
        End Sub

        ''' <summary>The parameter's name, shown in the point labels.</summary>
        Public WriteOnly Property setShowP1Para() As String
            Set(ByVal value As String)
                sP1Para = value
            End Set
        End Property

        ''' <summary>The target band, bounds in either order (the screens pass upper first).</summary>
        Public Sub setPara1TargetRange(ByVal fTarget1 As Single, ByVal fTarget2 As Single, ByVal sName As String)
            fTargetA = fTarget1
            fTargetB = fTarget2
            sTargetName = sName
        End Sub

        ''' <summary>
        ''' Turns Para1DataList into the series to draw. bShowPara1 False draws the band only;
        ''' bShowReadings False draws only the averages.
        ''' </summary>
        Protected Sub buildSeries(ByVal para As LTParaEnum, ByVal unit As MPUnitEnum, ByVal sUnitName As String,
                                  ByVal bShowPara1 As Boolean, ByVal bShowReadings As Boolean, ByVal bShowAverage As Boolean)
            lstSeries.Clear()
            lstBand.Clear()
            ValueFormat = unitFormat(unit)
            ' Body temperatures lie far from zero, so that axis hugs the readings.
            YFromZero = para <> LTParaEnum.Thermo
            addBand(fTargetA, fTargetB, sTargetName, ChartColor.Color_Target, False)
            If Not bShowPara1 OrElse lstInfo Is Nothing Then Return

            For Each info As Series_infomation In lstInfo
                Dim s As New ChartSeries()
                s.Name = info.Name
                s.LineColor = info.Color_Line
                s.AvgColor = info.Color_Avg
                s.Mark = info.MarkStyle
                s.ShowReadings = bShowReadings
                s.ShowAverage = bShowAverage
                If Para1DataList IsNot Nothing Then
                    For Each d As MPDataStruct In Para1DataList
                        Dim at As Date
                        If Not d.hasValue OrElse d.PSlot <> info.PSlot OrElse Not toDateTime(d.mDate, d.mTime, at) Then Continue For
                        Dim r As New ChartReading()
                        r.At = at
                        r.Value = d.PValue
                        r.HiLo = hiLoText(d.iSStatus)
                        Dim sSecond As String = String.Empty
                        If Not String.IsNullOrEmpty(d.sShowSName) Then
                            Dim sSValue As String = d.SValue.ToString()
                            If r.HiLo <> String.Empty Then
                                sSValue = r.HiLo
                                r.HiLo = d.sShowSName & " " & r.HiLo
                            End If
                            sSecond = vbCrLf & d.sShowSName & ": " & sSValue & " " & d.sShowSUnit
                        End If
                        Dim sPName As String = d.sShowPName
                        If String.IsNullOrEmpty(sPName) Then sPName = sP1Para
                        r.Tip = sPName & ": " & d.PValue.ToString(ValueFormat) & " " & sUnitName &
                                vbCrLf & d.mDate & " " & d.mTime & sSecond
                        s.Readings.Add(r)
                    Next
                End If
                lstSeries.Add(s)
            Next
        End Sub

    End Class

    ''' <summary>The legend setter and ExeQuery of the by-time and by-week charts.</summary>
    Public MustInherit Class MPGroupedChart
        Inherits MPChart

        Protected Sub New(ByVal kind As AxisKind, ByVal sDateFormat As String, ByVal sTimeFormat As String, ByVal color As Chart_Color)
            MyBase.New(kind, sDateFormat, sTimeFormat, color)
        End Sub

        ''' <summary>
        ''' The screens' per-language legend offset and width change. ZedGraph sizes its legend
        ''' (above the chart) by its text, so nothing needs to move.
        ''' </summary>
        Public Sub setLegend(ByVal fX As Single, ByVal fWidth As Single)
        End Sub

        ''' <summary>bShowPara1: draw the parameter at all; bShowReadings: the single readings besides the averages.</summary>
        Public Sub ExeQuery(ByVal para As LTParaEnum, ByVal unit As MPUnitEnum, ByVal sUnitName As String, ByVal bShowPara1 As Boolean, ByVal bShowReadings As Boolean)
            buildSeries(para, unit, sUnitName, bShowPara1, bShowReadings, Not String.IsNullOrEmpty(AverageName))
        End Sub

    End Class

    ''' <summary>Readings against date, from the screen's date range; one line per meal slot.</summary>
    Public Class LinearTrend
        Inherits MPChart

        Public Sub New(ByVal sDateFormat As String, ByVal sTimeFormat As String, ByVal color As Chart_Color)
            MyBase.New(AxisKind.ByDate, sDateFormat, sTimeFormat, color)
        End Sub

        ''' <summary>One series per entry; a reading belongs to the entry with its PSlot.</summary>
        Public Sub setSeries(ByVal lstSeries_infomation As List(Of Series_infomation_Linear))
            lstInfo = lstSeries_infomation
        End Sub

        Public WriteOnly Property Para1MaxRecordCountByDate() As Integer
            Set(ByVal value As Integer)
                MaxPerDay = value
            End Set
        End Property

        Public Sub ExeQuery(ByVal para As LTParaEnum, ByVal dtFrom As DateTime, ByVal dtTo As DateTime, ByVal unit As MPUnitEnum, ByVal sUnitName As String, ByVal bShowPara1 As Boolean)
            DateFrom = dtFrom
            DateTo = dtTo
            buildSeries(para, unit, sUnitName, bShowPara1, True, False)
        End Sub

    End Class

    ''' <summary>Readings against time of day, with each slot's average per hour.</summary>
    Public Class LinearTrendByTime
        Inherits MPGroupedChart

        Public Sub New(ByVal sDateFormat As String, ByVal sTimeFormat As String, ByVal color As Chart_Color)
            MyBase.New(AxisKind.ByTime, sDateFormat, sTimeFormat, color)
        End Sub

        ''' <summary>One series per entry; a reading belongs to the entry with its PSlot.</summary>
        Public Sub setSeries(ByVal lstSeries_infomation As List(Of Series_infomation_Time))
            lstInfo = lstSeries_infomation
        End Sub

        Public Property TimeStyle() As MPTimeTrendEnum
            Get
                Return TimeTrend
            End Get
            Set(ByVal value As MPTimeTrendEnum)
                TimeTrend = value
            End Set
        End Property

    End Class

    ''' <summary>Readings against weekday, with each slot's average per weekday.</summary>
    Public Class LinearTrendByWeek
        Inherits MPGroupedChart

        Public Sub New(ByVal sDateFormat As String, ByVal sTimeFormat As String, ByVal color As Chart_Color)
            MyBase.New(AxisKind.ByWeek, sDateFormat, sTimeFormat, color)
        End Sub

        ''' <summary>One series per entry; a reading belongs to the entry with its PSlot.</summary>
        Public Sub setSeries(ByVal lstSeries_infomation As List(Of Series_infomation_Week))
            lstInfo = lstSeries_infomation
        End Sub

        ''' <summary>The weekday names, Monday first.</summary>
        Public WriteOnly Property setWeekList() As List(Of String)
            Set(ByVal value As List(Of String))
                WeekNames = value
            End Set
        End Property

    End Class

End Namespace
