Imports System.Globalization
Imports System.IO
Imports ZedGraph

Namespace Global.PCLinkMSChart

    ''' <summary>
    ''' What the six chart controls share: a ZedGraphControl filling the control, and the drawing of
    ''' the series, averages, target bands and Hi/Lo labels that the derived controls collect from
    ''' the screens' data lists in ExeQuery. showChart draws on screen; getImage renders the same
    ''' pane into a PNG without a window.
    ''' </summary>
    Public MustInherit Class ChartBase
        Inherits UserControl

        Protected Enum AxisKind
            ''' <summary>Readings against date and time, from DateFrom to DateTo.</summary>
            ByDate
            ''' <summary>Readings against time of day; averages per hour.</summary>
            ByTime
            ''' <summary>Readings against weekday (WeekNames, Monday first); averages per weekday.</summary>
            ByWeek
        End Enum

        Protected Class ChartReading
            Public At As Date
            Public Value As Double
            Public Tip As String
            ''' <summary>Label drawn beside the point; empty for none.</summary>
            Public HiLo As String
        End Class

        Protected Class ChartSeries
            Public Name As String
            Public LineColor As Color
            Public AvgColor As Color
            Public Mark As MSchart_MarkerStyle
            Public IsY2 As Boolean
            Public ShowReadings As Boolean
            Public ShowAverage As Boolean
            Public ReadOnly Readings As New List(Of ChartReading)
        End Class

        Protected Class TargetBand
            Public Low As Double
            Public High As Double
            Public Name As String
            Public Color As Color
            Public IsY2 As Boolean
        End Class


        Private ReadOnly Kind As AxisKind
        Private ReadOnly zg As ZedGraphControl
        Protected ReadOnly ChartColor As Chart_Color
        ''' <summary>MainForm's formats as .NET formats, as PublicFunction.DateFormat/TimeFormat read them.</summary>
        Protected ReadOnly DateFormatNet As String
        Protected ReadOnly TimeFormatNet As String

        Protected ReadOnly lstSeries As New List(Of ChartSeries)
        Protected ReadOnly lstBand As New List(Of TargetBand)
        Protected XTitle As String = String.Empty
        Protected YTitle As String = String.Empty
        Protected Y2Title As String = String.Empty
        Protected ValueFormat As String = "0"
        Protected YFromZero As Boolean = True
        Protected DateFrom As Date = Date.Today.AddMonths(-1)
        Protected DateTo As Date = Date.Today
        Protected WeekNames As List(Of String)
        Protected TimeTrend As MPTimeTrendEnum = MPTimeTrendEnum.Scatter
        ''' <summary>The average's legend text (setShowAverage); empty means no averages.</summary>
        Protected AverageName As String = String.Empty
        Protected HiLoNames() As String
        ''' <summary>Most readings on one day; many readings a day get smaller markers.</summary>
        Protected MaxPerDay As Integer

        Protected Sub New(ByVal kind As AxisKind, ByVal sDateFormat As String, ByVal sTimeFormat As String, ByVal color As Chart_Color)
            Me.Kind = kind
            If color Is Nothing Then
                ChartColor = New Chart_Color
            Else
                ChartColor = color
            End If
            DateFormatNet = sDateFormat.ToLower().Replace("mm", "MM")
            TimeFormatNet = sTimeFormat.ToLower().Replace("hh", "HH")
            Size = New Size(684, 395)
            zg = New ZedGraphControl()
            zg.Dock = DockStyle.Fill
            zg.IsShowPointValues = True
            Controls.Add(zg)
        End Sub

        ''' <summary>Draws the chart from what ExeQuery collected.</summary>
        Public Sub showChart()
            drawPane(zg.GraphPane)
            zg.AxisChange()
            zg.Invalidate()
        End Sub

        ''' <summary>The chart as PNG bytes, at the control's size, without showing it.</summary>
        Public Function getImage() As Byte()
            Dim pane As GraphPane = zg.GraphPane
            If pane.CurveList.Count = 0 Then drawPane(pane)
            Using bmp As Bitmap = pane.GetImage(Width, Height, 96.0F)
                Using ms As New MemoryStream()
                    bmp.Save(ms, Imaging.ImageFormat.Png)
                    Return ms.ToArray()
                End Using
            End Using
        End Function

        ''' <summary>
        ''' Reads a reading's date and time, written by PublicFunction.DateFormat and TimeFormat.
        ''' False when the date cannot be read.
        ''' </summary>
        Protected Function toDateTime(ByVal sDate As String, ByVal sTime As String, ByRef at As Date) As Boolean
            Dim d As Date
            If Not Date.TryParseExact(sDate, DateFormatNet, CultureInfo.InvariantCulture, DateTimeStyles.None, d) Then Return False
            Dim t As Date
            If Date.TryParseExact(sTime, TimeFormatNet, CultureInfo.InvariantCulture, DateTimeStyles.NoCurrentDateDefault, t) Then
                d = d.Add(t.TimeOfDay)
            End If
            at = d
            Return True
        End Function

        ''' <summary>The setHiLoName text of a secondary status: 1 Lo, 2 Hi, else empty.</summary>
        Protected Function hiLoText(ByVal iStatus As Integer) As String
            If HiLoNames Is Nothing OrElse iStatus < 1 OrElse iStatus > 2 OrElse HiLoNames.Length < iStatus Then Return String.Empty
            Return HiLoNames(iStatus - 1)
        End Function

        Protected Shared Function unitFormat(ByVal unit As MPUnitEnum) As String
            Select Case unit
                Case MPUnitEnum.BG_mmol_l, MPUnitEnum.PEF, MPUnitEnum.KPa, MPUnitEnum.Celsius, MPUnitEnum.Fahrenheit
                    Return "0.0"
                Case Else
                    Return "0"
            End Select
        End Function

        ''' <summary>The average's legend text; set, the by-time and by-week charts draw the average lines.</summary>
        Public WriteOnly Property setShowAverage() As String
            Set(ByVal value As String)
                AverageName = value
            End Set
        End Property

        ''' <summary>
        ''' The texts for Lo and Hi, in this order. Blood-pressure readings carry no Lo/Hi status, so
        ''' those charts label none.
        ''' </summary>
        Public Sub setHiLoName(ByVal sHiLoName() As String)
            HiLoNames = sHiLoName
        End Sub

        ''' <summary>A target band between a and b (either order); none when both are equal.</summary>
        Protected Sub addBand(ByVal a As Single, ByVal b As Single, ByVal sName As String, ByVal color As Color, ByVal bY2 As Boolean)
            Dim band As New TargetBand()
            band.Low = a
            band.High = b
            band.Name = sName
            band.Color = color
            band.IsY2 = bY2
            lstBand.Add(band)
        End Sub

#Region " Drawing "

        Private Sub drawPane(ByVal pane As GraphPane)
            pane.CurveList.Clear()
            pane.GraphObjList.Clear()
            pane.Title.IsVisible = False
            pane.IsFontsScaled = False
            pane.Border.IsVisible = False
            pane.Fill = New Fill(ChartColor.Color_Background)
            pane.Chart.Fill = New Fill(ChartColor.Color_Background)
            pane.Legend.Position = LegendPos.Top
            pane.Legend.Border.IsVisible = False
            pane.Legend.FontSpec.Size = 9

            Dim bY2 As Boolean = False
            For Each s As ChartSeries In lstSeries
                If s.IsY2 Then bY2 = True
            Next
            setAxis(pane.YAxis, YTitle, ValueFormat)
            setAxis(pane.Y2Axis, Y2Title, "0")
            pane.Y2Axis.IsVisible = bY2
            pane.YAxis.MajorTic.IsOpposite = Not bY2
            pane.YAxis.MinorTic.IsOpposite = Not bY2
            pane.Y2Axis.MajorTic.IsOpposite = False
            pane.Y2Axis.MinorTic.IsOpposite = False
            pane.Y2Axis.MajorGrid.IsVisible = False
            setAxis(pane.XAxis, XTitle, Nothing)

            Dim x1 As Double
            Dim x2 As Double
            ' The X axis is linear in every chart, labelled by xLabel: days (OLE dates) by date,
            ' hours 0-24 by time, 1-7 by weekday. (ZedGraph's date axis picks its own step unit,
            ' and its text axis places points by their index.)
            Dim fStep As Double
            Select Case Kind
                Case AxisKind.ByDate
                    Dim dFrom As Date = DateFrom.Date
                    Dim dTo As Date = DateTo.Date.AddDays(1)
                    If dTo <= dFrom Then dTo = dFrom.AddDays(1)
                    x1 = XDate.DateTimeToXLDate(dFrom)
                    x2 = XDate.DateTimeToXLDate(dTo)
                    fStep = Math.Max(1, Math.Ceiling((x2 - x1) / 7.0))
                    If x2 - x1 <= 62 Then
                        pane.XAxis.Scale.MinorStep = 1
                    Else
                        pane.XAxis.Scale.MinorStep = fStep
                    End If
                Case AxisKind.ByTime
                    x1 = 0
                    x2 = 24
                    fStep = 2
                    pane.XAxis.Scale.MinorStep = 1
                Case Else
                    x1 = 0.5
                    x2 = 7.5
                    fStep = 1
                    pane.XAxis.Scale.MinorStep = 1
            End Select
            pane.XAxis.Type = AxisType.Linear
            pane.XAxis.Scale.MagAuto = False
            pane.XAxis.Scale.Mag = 0
            pane.XAxis.Scale.MajorStep = fStep
            If Kind = AxisKind.ByWeek Then
                pane.XAxis.Scale.BaseTic = 1
            Else
                pane.XAxis.Scale.BaseTic = x1
            End If
            RemoveHandler pane.XAxis.ScaleFormatEvent, AddressOf xLabel
            AddHandler pane.XAxis.ScaleFormatEvent, AddressOf xLabel
            pane.XAxis.Scale.Min = x1
            pane.XAxis.Scale.Max = x2

            Dim yValues As New List(Of Double)
            Dim y2Values As New List(Of Double)

            For Each band As TargetBand In lstBand
                Dim lo As Double = Math.Min(band.Low, band.High)
                Dim hi As Double = Math.Max(band.Low, band.High)
                If hi <= lo Then Continue For
                Dim box As New BoxObj(x1, hi, x2 - x1, hi - lo, Color.Empty, band.Color)
                box.Border.IsVisible = False
                If band.IsY2 Then
                    box.Location.CoordinateFrame = CoordType.AxisXY2Scale
                    y2Values.AddRange({lo, hi})
                Else
                    box.Location.CoordinateFrame = CoordType.AxisXYScale
                    yValues.AddRange({lo, hi})
                End If
                box.ZOrder = ZOrder.E_BehindCurves
                box.IsClippedToChartRect = True
                pane.GraphObjList.Add(box)
                ' An empty curve gives the band its legend entry.
                Dim key As LineItem = pane.AddCurve(band.Name, New PointPairList(), band.Color, SymbolType.Square)
                key.Line.IsVisible = False
                key.Symbol.Fill = New Fill(band.Color)
                key.Symbol.Border.IsVisible = False
                key.Symbol.Size = 10
            Next

            Dim fMark As Single = 7.0F
            If MaxPerDay > 6 Then fMark = 5.0F
            For i As Integer = 0 To lstSeries.Count - 1
                Dim s As ChartSeries = lstSeries(i)
                Dim values As List(Of Double) = yValues
                Dim coord As CoordType = CoordType.AxisXYScale
                If s.IsY2 Then
                    values = y2Values
                    coord = CoordType.AxisXY2Scale
                End If
                ' On the weekday chart the series sit a little apart, so the slots stay readable.
                Dim fShift As Double = (i - (lstSeries.Count - 1) / 2.0) * 0.08

                If s.ShowReadings Then
                    Dim bJoined As Boolean = Kind = AxisKind.ByDate OrElse (Kind = AxisKind.ByTime AndAlso TimeTrend = MPTimeTrendEnum.RealTimeTrend)
                    Dim pts As New PointPairList()
                    For Each r As ChartReading In s.Readings
                        Dim x As Double = readingX(r.At, fShift)
                        pts.Add(New PointPair(x, r.Value, r.Tip))
                        values.Add(r.Value)
                        If r.HiLo <> String.Empty Then
                            Dim txt As New TextObj(r.HiLo, x, r.Value, coord, AlignH.Left, AlignV.Bottom)
                            txt.FontSpec.Size = 8
                            txt.FontSpec.FontColor = ChartColor.Color_HiLo
                            txt.FontSpec.Border.IsVisible = False
                            txt.FontSpec.Fill.IsVisible = False
                            txt.IsClippedToChartRect = True
                            pane.GraphObjList.Add(txt)
                        End If
                    Next
                    pts.Sort()
                    Dim curve As LineItem = pane.AddCurve(s.Name, pts, s.LineColor, toSymbol(s.Mark))
                    curve.Line.IsVisible = bJoined
                    curve.Symbol.Fill = New Fill(s.LineColor)
                    curve.Symbol.Size = fMark
                    If s.Mark = MSchart_MarkerStyle.None Then curve.Symbol.Size = fMark - 2
                    curve.IsY2Axis = s.IsY2
                End If

                If s.ShowAverage AndAlso Kind <> AxisKind.ByDate Then
                    ' Sum and count per hour (0-23) or weekday (1-7), in the readings' order.
                    Dim fSum(23) As Double
                    Dim iCount(23) As Integer
                    For Each r As ChartReading In s.Readings
                        Dim iBucket As Integer = bucketOf(r.At)
                        fSum(iBucket) += r.Value
                        iCount(iBucket) += 1
                    Next
                    Dim sAvgFormat As String = "0.0"
                    If Not s.IsY2 Then
                        sAvgFormat = ValueFormat & ".0"
                        If ValueFormat.Contains(".") Then sAvgFormat = ValueFormat & "0"
                    End If
                    Dim avg As New PointPairList()
                    For iBucket As Integer = 0 To 23
                        If iCount(iBucket) = 0 Then Continue For
                        Dim fAvg As Double = fSum(iBucket) / iCount(iBucket)
                        avg.Add(New PointPair(bucketX(iBucket), fAvg, s.Name & " " & AverageName & ": " & fAvg.ToString(sAvgFormat) & " (" & iCount(iBucket).ToString() & ")"))
                        values.Add(fAvg)
                    Next
                    Dim curve As LineItem = pane.AddCurve(s.Name & " " & AverageName, avg, s.AvgColor, SymbolType.Circle)
                    curve.Line.Width = 2
                    curve.Symbol.Fill = New Fill(s.AvgColor)
                    curve.Symbol.Size = 6
                    curve.IsY2Axis = s.IsY2
                End If
            Next

            setYRange(pane.YAxis.Scale, yValues)
            setYRange(pane.Y2Axis.Scale, y2Values)
        End Sub

        Private Sub setAxis(ByVal axis As Axis, ByVal sTitle As String, ByVal sFormat As String)
            axis.Title.Text = sTitle
            axis.Title.FontSpec.Size = 10
            axis.Scale.FontSpec.Size = 9
            axis.MajorGrid.IsVisible = True
            axis.MajorGrid.Color = ChartColor.Color_Grid
            If sFormat IsNot Nothing Then axis.Scale.Format = sFormat
        End Sub

        ''' <summary>Fixes the value axis over the readings, averages and bands, with a margin.</summary>
        Private Sub setYRange(ByVal sc As Scale, ByVal values As List(Of Double))
            If values.Count = 0 Then Return
            Dim lo As Double = values(0)
            Dim hi As Double = values(0)
            For Each fValue As Double In values
                If fValue < lo Then lo = fValue
                If fValue > hi Then hi = fValue
            Next
            Dim fPad As Double = Math.Max((hi - lo) * 0.1, Math.Abs(hi) * 0.05)
            If fPad <= 0 Then fPad = 1
            If YFromZero AndAlso lo >= 0 Then
                sc.Min = 0
            Else
                sc.Min = lo - fPad
            End If
            sc.Max = hi + fPad
        End Sub

        ''' <summary>Where a reading sits on the X axis.</summary>
        Private Function readingX(ByVal at As Date, ByVal fWeekShift As Double) As Double
            Select Case Kind
                Case AxisKind.ByDate
                    Return XDate.DateTimeToXLDate(at)
                Case AxisKind.ByTime
                    Return at.TimeOfDay.TotalHours
                Case Else
                    Return weekPos(at) + fWeekShift
            End Select
        End Function

        ''' <summary>The average's group: the hour (by time) or the weekday position (by week).</summary>
        Private Function bucketOf(ByVal at As Date) As Integer
            If Kind = AxisKind.ByTime Then Return at.Hour
            Return weekPos(at)
        End Function

        ''' <summary>An hour's average sits at half past the hour; a weekday's on its label.</summary>
        Private Function bucketX(ByVal iBucket As Integer) As Double
            If Kind = AxisKind.ByTime Then Return iBucket + 0.5
            Return iBucket
        End Function

        Private Function xLabel(ByVal pane As GraphPane, ByVal axis As Axis, ByVal fValue As Double, ByVal iIndex As Integer) As String
            Select Case Kind
                Case AxisKind.ByDate
                    Return XDate.XLDateToDateTime(fValue).ToString(DateFormatNet, CultureInfo.InvariantCulture)
                Case AxisKind.ByTime
                    Return Date.MinValue.AddHours(fValue).ToString(TimeFormatNet, CultureInfo.InvariantCulture)
                Case Else
                    Dim i As Integer = CInt(Math.Round(fValue)) - 1
                    If WeekNames Is Nothing OrElse i < 0 OrElse i >= WeekNames.Count Then Return String.Empty
                    Return WeekNames(i)
            End Select
        End Function

        ''' <summary>1 for Monday ... 7 for Sunday, the order of the screens' week lists.</summary>
        Private Shared Function weekPos(ByVal at As Date) As Integer
            Return ((CInt(at.DayOfWeek) + 6) Mod 7) + 1
        End Function

        ''' <summary>
        ''' ZedGraph's marker for a style. None (slots without a marker of their own, the
        ''' thermometer) gets a small plain circle, so that loose points and a day's single reading
        ''' still show.
        ''' </summary>
        Private Shared Function toSymbol(ByVal mark As MSchart_MarkerStyle) As SymbolType
            Select Case mark
                Case MSchart_MarkerStyle.Square
                    Return SymbolType.Square
                Case MSchart_MarkerStyle.Diamond
                    Return SymbolType.Diamond
                Case MSchart_MarkerStyle.Triangle
                    Return SymbolType.Triangle
                Case MSchart_MarkerStyle.Star5
                    Return SymbolType.Star
                Case Else
                    Return SymbolType.Circle
            End Select
        End Function

#End Region

    End Class

End Namespace
