' Turns rows of a reading query into chart-ready lists. setSource2MP handles readings split by
' slot type, setSource2IRT handles values converted by ThermoValueTransfer, and setSource2BP
' handles BPDataStruct points. Each builder first collects the MDate strings of selected rows and
' uses findListMax to find the most readings on one date. It then makes one struct per row, with a
' formatted date and time, converted values and display labels. Results come back in stTOchart or
' stBPchart, which pair the list with that per-day maximum. A Nothing table yields an empty
' container whose count stays 0.
Imports PCLinkMSChart

''' <summary>
''' Result of setSource2MP and setSource2IRT: the chart points plus the largest number of readings
''' found on a single date.
''' </summary>
Public Class stTOchart

    Public retList As New List(Of MPDataStruct)
    ''' <summary>
    ''' Most readings on one MDate, taken over the slot lists the builder counted; 0 when nothing
    ''' was counted.
    ''' </summary>
    Public i1DayMaxCount As Integer

End Class
''' <summary>
''' Same shape as stTOchart but holding BPDataStruct points built by setSource2BP.
''' </summary>
Public Class stBPchart

    Public retList As New List(Of BPDataStruct)
    Public i1DayMaxCount As Integer

End Class
Public Class Record2CarolChart
    ''' <summary>
    ''' Returns the most times any one string occurs in dateList, which is the most readings on one day.
    ''' Example: {"B","A","B"} sorts to {"A","B","B"}, the runs give 1, 1, 2, and the result is 2.
    ''' An empty list returns 0.
    ''' </summary>
    Private Function findListMax(ByVal dateList As List(Of String)) As Integer

        Dim returnListCount As New List(Of Integer)
        Dim CountTime As Integer = 0
        Dim DateTemp As String = String.Empty


        ' Sorting puts equal dates next to each other so a single pass can count each run; the
        ' caller's list is sorted in place.
        dateList.Sort()
        For Each sDate As String In dateList
            If sDate <> DateTemp Then
                CountTime = 1
                returnListCount.Add(CountTime)
                DateTemp = sDate
            Else
                CountTime += 1
                returnListCount.Add(CountTime)
            End If
        Next
        ' Within a run the count only rises, so once sorted the last entry is the longest run.
        returnListCount.Sort()
        If returnListCount.Count <= 0 Then
            Return 0
        Else
            Return returnListCount(returnListCount.Count - 1)
        End If

    End Function
    ''' <summary>
    ''' Only rows with PMeasuredStatus 0 become points, but the per-day maximum is counted from rows
    ''' of every status.
    ''' </summary>
    Friend Function setSource2MP(ByVal findData As DataTable) As stTOchart

        Dim returnstTO As New stTOchart

        If Not findData Is Nothing Then

            Dim returnMaxcount As Integer = 0
            Dim GendateList As New List(Of String)
            Dim AcdateList As New List(Of String)
            Dim PcdateList As New List(Of String)
            Dim ExcytedateList As New List(Of String)
            Dim Bedtimelist As New List(Of String)

            ' First pass: MDate strings are split by slot so each slot's busiest day is counted on
            ' its own; rows with any other slot value are not counted, and Convert.ToInt16 throws
            ' if PMeterSlotType is DBNull.
            For Each dr As DataRow In findData.Rows

                If Convert.ToInt16(dr("PMeterSlotType")) = MeterSlotType.Gen Then

                    GendateList.Add(dr("MDate").ToString())

                ElseIf Convert.ToInt16(dr("PMeterSlotType")) = MeterSlotType.AC Then

                    AcdateList.Add(dr("MDate").ToString())

                ElseIf Convert.ToInt16(dr("PMeterSlotType")) = MeterSlotType.PC Then

                    PcdateList.Add(dr("MDate").ToString())

                ElseIf Convert.ToInt16(dr("PMeterSlotType")) = MeterSlotType.Exercise Then

                    ExcytedateList.Add(dr("MDate").ToString())

                ElseIf Convert.ToInt16(dr("PMeterSlotType")) = MeterSlotType.BedTime Then

                    Bedtimelist.Add(dr("MDate").ToString())

                End If
            Next

            Dim iGenCount As Integer = findListMax(GendateList)
            Dim iAcCount As Integer = findListMax(AcdateList)
            Dim iPcCount As Integer = findListMax(PcdateList)
            Dim iExcytedCount As Integer = findListMax(ExcytedateList)
            Dim iBedTimeCount As Integer = findListMax(Bedtimelist)

            ' Keeps the largest of the five slot maxima. Example: Gen 3, AC 2, PC 0, Exercise 1,
            ' BedTime 4 gives 4.
            If returnMaxcount <= iGenCount Then

                returnMaxcount = iGenCount

            End If
            If returnMaxcount <= iAcCount Then

                returnMaxcount = iAcCount

            End If
            If returnMaxcount <= iPcCount Then

                returnMaxcount = iPcCount

            End If
            If returnMaxcount <= iExcytedCount Then

                returnMaxcount = iExcytedCount

            End If
            If returnMaxcount <= iBedTimeCount Then

                returnMaxcount = iBedTimeCount

            End If

            ' Second pass builds one MPDataStruct per measured row, in table order.
            For Each dr As DataRow In findData.Rows

                If Convert.ToInt16(dr("PMeasuredStatus")) = 0 Then ' "0" means measured values; "1" means QA values

                    Dim _TOchart As New MPDataStruct

                    _TOchart.mDate = PublicFunction.DateFormat(dr("MDate").ToString(), MainForm.sDateFormat)
                    _TOchart.mTime = TimeFormat(dr("MTime").ToString(), MainForm.sTimeFormat)
                    _TOchart.PSlot = Convert.ToInt16(dr("PMeterSlotType").ToString())
                    Dim pValue As Single = 0
                    Dim sValue As Single = 0
                    Dim p_Unit As String = String.Empty
                    Dim s_Unit As String = String.Empty

                    ' pValue and p_Unit go in as locals and are read back after the call to fill
                    ' PValue and sShowPUnit; PParasType is passed as the rounding type.
                    MP_Value(dr("MeterNo").ToString(), (dr("PParasSubType").ToString), dr("PValue1"), Convert.ToInt16(dr("PParasType").ToString()), pValue, p_Unit)
                    _TOchart.PValue = pValue
                    _TOchart.iSStatus = Convert.ToInt16(dr("SMeasuredStatus"))
                    ' A secondary value is converted only for statuses normal, overHi or underLow;
                    ' any other status leaves SValue as NaN with empty labels, while iSStatus
                    ' above still holds the raw status.
                    If Convert.ToInt16(dr("SMeasuredStatus")) = EnumSMeasuredStatus.normal OrElse Convert.ToInt16(dr("SMeasuredStatus")) = EnumSMeasuredStatus.overHi OrElse Convert.ToInt16(dr("SMeasuredStatus")) = EnumSMeasuredStatus.underLow Then
                        MP_Value(dr("MeterNo").ToString(), (dr("SMPType").ToString), dr("SValue1"), Convert.ToInt16(dr("PParasType").ToString()), sValue, s_Unit)
                        _TOchart.SValue = sValue
                        _TOchart.sShowSName = getParasTypeName(0, Convert.ToInt16(dr("SMPType")))
                        _TOchart.sShowSUnit = s_Unit
                    Else
                        _TOchart.SValue = Single.NaN
                        _TOchart.sShowSName = String.Empty
                        _TOchart.sShowSUnit = String.Empty
                    End If

                    _TOchart.hasValue = True
                    _TOchart.sShowPName = getParasTypeName(0, Convert.ToInt16(dr("PParasSubType")))
                    _TOchart.sShowPUnit = p_Unit

                    returnstTO.retList.Add(_TOchart)

                End If

            Next

            returnstTO.i1DayMaxCount = returnMaxcount

        End If

        Return returnstTO

    End Function
    ''' <summary>
    ''' Unlike setSource2MP, every row becomes a point whatever its PMeasuredStatus, and only Gen
    ''' rows count toward the per-day maximum.
    ''' </summary>
    Friend Function setSource2IRT(ByVal findData As DataTable) As stTOchart

        Dim returnstTO As New stTOchart

        If Not findData Is Nothing Then

            Dim returnMaxcount As Integer = 0
            Dim Unit As String = String.Empty
            Dim GendateList As New List(Of String)

            For Each dr As DataRow In findData.Rows

                If Convert.ToInt16(dr("PMeterSlotType")) = MeterSlotType.Gen Then
                    GendateList.Add(dr("MDate").ToString())
                End If

            Next

            Dim iGenCount As Integer = findListMax(GendateList)

            If returnMaxcount <= iGenCount Then

                returnMaxcount = iGenCount

            End If

            For Each dr As DataRow In findData.Rows

                Dim _TOchart As New MPDataStruct

                _TOchart.mDate = PublicFunction.DateFormat(dr("MDate").ToString(), MainForm.sDateFormat)
                _TOchart.mTime = TimeFormat(dr("MTime").ToString(), MainForm.sTimeFormat)
                _TOchart.PSlot = Convert.ToInt16(dr("PMeterSlotType").ToString())
                Dim p_Unit As String = String.Empty
                Dim sValue As String = String.Empty
                ' Rounding comes from getMeterRound for this meter and PParasType, and the unit
                ' label comes from the SThermoUnit setting, so the label follows the current
                ' setting rather than the row.
                _TOchart.PValue = ThermoValueTransfer(Convert.ToSingle(dr("PValue1")), getMeterRound(dr("MeterNo").ToString(), Convert.ToInt16(dr("PParasType").ToString())))
                p_Unit = getUnitString(My.Settings.Default.SThermoUnit)
                If Convert.ToInt16(dr("SMeasuredStatus")) = EnumSMeasuredStatus.normal OrElse Convert.ToInt16(dr("SMeasuredStatus")) = EnumSMeasuredStatus.overHi OrElse Convert.ToInt16(dr("SMeasuredStatus")) = EnumSMeasuredStatus.underLow Then

                    _TOchart.iSStatus = Convert.ToInt16(dr("SMeasuredStatus"))
                    ' Secondary rounding is looked up with SMPType instead of PParasType.
                    _TOchart.SValue = ThermoValueTransfer(Convert.ToSingle(dr("SValue1")), getMeterRound(dr("MeterNo").ToString(), Convert.ToInt16(dr("SMPType").ToString())))
                    Dim s_Unit As String = getUnitString(My.Settings.Default.SThermoUnit)
                    _TOchart.sShowSName = getParasTypeName(2, Convert.ToInt16(dr("SMPType")))
                    _TOchart.sShowSUnit = s_Unit

                Else

                    ' -1 marks a point with no secondary value; unlike setSource2MP, the raw
                    ' status is not kept here.
                    _TOchart.iSStatus = -1
                    _TOchart.SValue = Single.NaN
                    _TOchart.sShowSName = String.Empty
                    _TOchart.sShowSUnit = String.Empty

                End If

                _TOchart.hasValue = True
                _TOchart.sShowPName = getParasTypeName(2, Convert.ToInt16(dr("PParasSubType")))
                _TOchart.sShowPUnit = p_Unit

                returnstTO.retList.Add(_TOchart)

            Next

            returnstTO.i1DayMaxCount = returnMaxcount

        End If

        Return returnstTO

    End Function
    ''' <summary>
    ''' Every row becomes a BPDataStruct point, with the per-day maximum counted from Gen rows only.
    ''' </summary>
    Friend Function setSource2BP(ByVal findData As DataTable) As stBPchart

        Dim returnstBP As New stBPchart

        If Not findData Is Nothing Then

            Dim returnMaxcount As Integer = 0
            Dim Unit As String = String.Empty
            Dim GendateList As New List(Of String)

            For Each dr As DataRow In findData.Rows

                If Convert.ToInt16(dr("PMeterSlotType")) = MeterSlotType.Gen Then
                    GendateList.Add(dr("MDate").ToString())
                End If

            Next

            Dim iGenCount As Integer = findListMax(GendateList)

            If returnMaxcount <= iGenCount Then

                returnMaxcount = iGenCount

            End If

            For Each dr As DataRow In findData.Rows

                Dim _BPchart As New BPDataStruct

                _BPchart.mDate = PublicFunction.DateFormat(dr("MDate").ToString(), MainForm.sDateFormat)
                _BPchart.mTime = TimeFormat(dr("MTime").ToString(), MainForm.sTimeFormat)

                ' PValue1 and PValue2 go through BPValueTransfer with rounding looked up by
                ' PParasType, while PValue3 is stored without conversion.
                _BPchart.SysValue = BPValueTransfer(Convert.ToSingle(dr("PValue1")), getMeterRound(dr("MeterNo").ToString(), Convert.ToInt16(dr("PParasType").ToString())))
                _BPchart.DiaValue = BPValueTransfer(Convert.ToSingle(dr("PValue2")), getMeterRound(dr("MeterNo").ToString(), Convert.ToInt16(dr("PParasType").ToString())))
                _BPchart.HRValue = Convert.ToSingle(dr("PValue3"))
                _BPchart.hasValue = True

                returnstBP.retList.Add(_BPchart)

            Next

            returnstBP.i1DayMaxCount = returnMaxcount

        End If

        Return returnstBP

    End Function

End Class
