' Reads a fixed password-protected Jet database under TeldalorData and maps a measurement time to
' a meal slot using seven boundary times from the user's UserProfile row. Both getUserSlot
' overloads fetch that row through getUserDataTable and read row 0 without checks, so an unknown
' user or a failed query throws to their caller. The other methods swallow errors and return
' Nothing or False. ExecuteCmdPar opens the per-instance connection on demand, while ConnetDB and
' DisConnetDB open and close it explicitly.
Imports System.Data.OleDb
Class DBobj
    Dim objConn As OleDb.OleDbConnection
    Sub New()
        Try
            Dim connStr As String
            ' The Data Source is a relative path, so it resolves against the process's current
            ' directory. If construction fails, objConn stays Nothing.
            connStr = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=TeldalorData\Result.teldalor;Persist Security Info=True;Jet OLEDB:Database Password=<db-password>"
            objConn = New OleDb.OleDbConnection(connStr)
        Catch
        End Try
    End Sub
    Function ConnetDB() As Boolean
        Try
            ' Opening a connection that is already open throws, so False also means it was already
            ' open.
            objConn.Open()
            Return True
        Catch
            Return False
        End Try
    End Function
    Function DisConnetDB() As Boolean
        Try
            ' Closes only when not already closed, so repeated calls still return True.
            If objConn.State <> ConnectionState.Closed Then objConn.Close()
            Return True
        Catch
            Return False
        End Try
    End Function

    Function GetDataTable(ByVal SQL As String) As DataTable
        Try
            Dim dt As New DataTable
            Dim da As OleDbDataAdapter
            da = New OleDbDataAdapter(SQL, objConn)
            da.Fill(dt)
            Return dt
        Catch
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' 取得使用者資料表
    ''' </summary>
    ''' <param name="UserID"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function getUserDataTable(ByVal UserID As String) As DataTable
        Dim dt As New DataTable
        Try
            Dim SQL As String
            SQL = "select *    from UserProfile " & _
                        " where UP_UserID = ?"
            Dim da As New OleDbDataAdapter(SQL, objConn)
            da.SelectCommand.Parameters.AddWithValue("@UP_UserID", If(UserID, String.Empty))
            da.Fill(dt)
            Return dt
        Catch
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' 取得該時段
    ''' </summary>
    ''' <param name="UserID"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function getUserSlot(ByVal UserID As String, ByVal MTime As DateTime) As Short
        ' Rebuilds the time from hour and minute only, parsed onto today like the boundaries, so
        ' only time of day is compared. For example, 07:30:45 becomes "7:30", that is 07:30.
        MTime = Convert.ToDateTime(MTime.Hour.ToString() & ":" & MTime.Minute.ToString())
        Dim dt As DataTable = getUserDataTable(UserID)
        ' Nine entries: midnight, the seven UP_Time boundaries in order, and 23:59 as the end of
        ' the day.
        Dim dtUser(8) As DateTime
        dtUser(0) = Convert.ToDateTime("00:00")
        ' No row for the user throws an index error here, and a failed query throws a null
        ' reference; neither is caught.
        dtUser(1) = Convert.ToDateTime(dt.Rows(0).Item("UP_Time1").ToString)
        dtUser(2) = Convert.ToDateTime(dt.Rows(0).Item("UP_Time2").ToString)
        dtUser(3) = Convert.ToDateTime(dt.Rows(0).Item("UP_Time3").ToString)
        dtUser(4) = Convert.ToDateTime(dt.Rows(0).Item("UP_Time4").ToString)
        dtUser(5) = Convert.ToDateTime(dt.Rows(0).Item("UP_Time5").ToString)
        dtUser(6) = Convert.ToDateTime(dt.Rows(0).Item("UP_Time6").ToString)
        dtUser(7) = Convert.ToDateTime(dt.Rows(0).Item("UP_Time7").ToString)
        dtUser(8) = Convert.ToDateTime("23:59")

        ' Bands are closed at the top and open at the bottom, so a boundary time belongs to the
        ' earlier slot. With UP_Time1 06:00 and UP_Time2 08:00, 08:00 is Before_breakfast and
        ' 08:01 is After_breakfast. The boundaries must ascend, or a band is empty.
        If MTime >= dtUser(0) AndAlso MTime <= dtUser(1) Then    '空腹
            Return SlotRange.Morning
        ElseIf MTime > dtUser(1) AndAlso MTime <= dtUser(2) Then  '早餐前
            Return SlotRange.Before_breakfast
        ElseIf MTime > dtUser(2) AndAlso MTime <= dtUser(3) Then  '早餐後
            Return SlotRange.After_breakfast
        ElseIf MTime > dtUser(3) AndAlso MTime <= dtUser(4) Then  '午餐前
            Return SlotRange.Before_lunch
        ElseIf MTime > dtUser(4) AndAlso MTime <= dtUser(5) Then  '午餐後
            Return SlotRange.After_lunch
        ElseIf MTime > dtUser(5) AndAlso MTime <= dtUser(6) Then  '晚餐前
            Return SlotRange.Before_dinner
        ElseIf MTime > dtUser(6) AndAlso MTime <= dtUser(7) Then   '晚餐後
            Return SlotRange.After_dinner
        ElseIf MTime > dtUser(7) AndAlso MTime <= dtUser(8) Then  '睡前
            Return SlotRange.Night
        End If
        ' Reached only when no band matches. With ascending boundaries this cannot happen, because
        ' every truncated time lies between 00:00 and 23:59.
        Return 0
    End Function


    ''' <summary>
    ''' 12/4 增加值類型
    ''' </summary>
    ''' <param name="UserID"></param>
    ''' <param name="MTime"></param>
    ''' <param name="BGType">例子A、B、C</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function getUserSlot(ByVal UserID As String, ByVal MTime As DateTime, ByVal BGType As String) As Short
        ' Uses the same boundaries, but each meal joins two bands into one span, such as UP_Time1
        ' to UP_Time3 for breakfast, and BGType picks before or after.
        MTime = Convert.ToDateTime(MTime.Hour.ToString() & ":" & MTime.Minute.ToString())
        Dim dt As DataTable = getUserDataTable(UserID)
        Dim dtUser(8) As DateTime
        dtUser(0) = Convert.ToDateTime("00:00")
        dtUser(1) = Convert.ToDateTime(dt.Rows(0).Item("UP_Time1").ToString)
        dtUser(2) = Convert.ToDateTime(dt.Rows(0).Item("UP_Time2").ToString)
        dtUser(3) = Convert.ToDateTime(dt.Rows(0).Item("UP_Time3").ToString)
        dtUser(4) = Convert.ToDateTime(dt.Rows(0).Item("UP_Time4").ToString)
        dtUser(5) = Convert.ToDateTime(dt.Rows(0).Item("UP_Time5").ToString)
        dtUser(6) = Convert.ToDateTime(dt.Rows(0).Item("UP_Time6").ToString)
        dtUser(7) = Convert.ToDateTime(dt.Rows(0).Item("UP_Time7").ToString)
        dtUser(8) = Convert.ToDateTime("23:59")

        If MTime >= dtUser(0) AndAlso MTime <= dtUser(1) Then    '空腹
            Return SlotRange.Morning
        ElseIf MTime > dtUser(1) AndAlso MTime <= dtUser(3) Then  '早餐
            ' BGType is read as hexadecimal and shifted right four bits, keeping the high digit.
            ' "10" is 16, giving 1 (before the meal). "2A" is 42, giving 2 (after the meal). "05"
            ' gives 0, which falls back to the time. A non-hex string throws and is not caught.
            Select Case Convert.ToInt32(BGType, 16) >> 4 ' 以防萬一,故加上Convert.ToInt32加強
                Case 1  '餐前
                    Return SlotRange.Before_breakfast
                Case 2  '餐後
                    Return SlotRange.After_breakfast
                Case Else  '其他 ,再以時間區分
                    ' The fallback splits at UP_Time2, as the first overload does.
                    If MTime > dtUser(2) Then  '過了00:00~餐前再之後，就算是餐後
                        Return SlotRange.After_breakfast '餐後
                    Else
                        Return SlotRange.Before_breakfast '餐前
                    End If
            End Select
        ElseIf MTime > dtUser(3) AndAlso MTime <= dtUser(5) Then  '午餐
            Select Case Convert.ToInt32(BGType, 16) >> 4
                Case 1  '餐前
                    Return SlotRange.Before_lunch
                Case 2  '餐後
                    Return SlotRange.After_lunch
                Case Else  '其他 ,再以時間區分
                    ' Lunch spans UP_Time3 to UP_Time5 and falls back at UP_Time4.
                    If MTime > dtUser(4) Then  '過了00:00~餐前再之後，就算是餐後
                        Return SlotRange.After_lunch '餐後
                    Else
                        Return SlotRange.Before_lunch '餐前
                    End If
            End Select
        ElseIf MTime > dtUser(5) AndAlso MTime <= dtUser(7) Then  '晚餐
            Select Case Convert.ToInt32(BGType, 16) >> 4
                Case 1  '餐前
                    Return SlotRange.Before_dinner
                Case 2  '餐後
                    Return SlotRange.After_dinner
                Case Else  '其他 ,再以時間區分
                    ' Dinner spans UP_Time5 to UP_Time7 and falls back at UP_Time6.
                    If MTime > dtUser(6) Then  '過了00:00~餐前再之後，就算是餐後
                        Return SlotRange.After_dinner '餐後
                    Else
                        Return SlotRange.Before_dinner '餐前
                    End If
            End Select
        ElseIf MTime > dtUser(7) AndAlso MTime <= dtUser(8) Then  '睡前
            Return SlotRange.Night
        End If
        Return 0
    End Function

    ''' <summary>
    ''' 執行資料庫
    ''' </summary>
    ''' <param name="SQL"></param>
    ''' <param name="parameters"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ExecuteCmdPar(ByVal SQL As String, ByVal parameters As OleDbParameterCollection) As OleDbDataReader
        Try
            ' Leaves the connection open, and the caller must close the returned reader. Any
            ' failure returns Nothing.
            If objConn.State <> ConnectionState.Open Then objConn.Open()
            Dim cmd As OleDbCommand = New OleDbCommand(SQL, objConn)
            If parameters IsNot Nothing Then
                cmd.Parameters.Clear()
                For Each parameter As OleDbParameter In parameters
                    cmd.Parameters.AddWithValue(parameter.ParameterName, parameter.Value)
                Next
            End If
            Return cmd.ExecuteReader
        Catch
            Return Nothing
        End Try
    End Function

End Class
