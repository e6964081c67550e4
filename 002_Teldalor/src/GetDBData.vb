Imports System.Data
Imports System.Data.SQLite
Imports System.Data.Common
Imports System.IO

''' <summary>
''' Data-access layer over one password-protected SQLite file. Queries go through Connect2DB, which
''' reads into a DataTable, and Execute2DB, which writes inside a transaction; Insert2DB opens its
''' own connection. Each call opens a fresh connection through OpenConn and closes it before
''' returning, so no connection outlives a call. Unit and "Show" columns hold integer bitmasks,
''' which several methods expand into two-column Display/Value tables.
''' </summary>
Public Class GetDBData

    ''' <summary>
    ''' The path is fixed relative to the executable's folder. OpenConn finds its creation script by
    ''' swapping this extension for .sql, so Result.teldalor_sql and Result.sql must sit side by
    ''' side.
    ''' </summary>
    Private DB_Path As String = System.IO.Path.GetDirectoryName(Application.ExecutablePath) & "\TeldalorData\Result.teldalor_sql"

    ''' <summary>
    ''' Runs a SELECT with optional parameters and returns the first result table. On any exception
    ''' it closes the connection and returns Nothing instead of an empty table, so callers must test
    ''' for Nothing before touching Rows; getUserProfile and ifDataExist do this.
    ''' </summary>
    Private Function Connect2DB(ByVal sCMD As String, ByVal ParamArray params() As SQLiteParameter) As DataTable

        Dim dt As New DataTable
        Dim SQL_CONN As SQLiteConnection = Nothing

        Try
            SQL_CONN = OpenConn(DB_Path)

            Dim SQL_ADT As SQLiteDataAdapter = New SQLiteDataAdapter(sCMD, SQL_CONN)
            ' An empty ParamArray adds no parameters, so parameterless queries pass through
            ' unchanged.
            SQL_ADT.SelectCommand.Parameters.AddRange(params)
            Dim tempDS As New DataSet

            tempDS.Clear()
            ' Fill adds one DataTable per result set. Only Tables(0) is kept below, so a
            ' multi-statement command returns just its first result.
            SQL_ADT.Fill(tempDS)
            dt = tempDS.Tables(0)

            ' The rows have already been copied into memory by Fill, so the returned table stays
            ' usable after the connection closes.
            If SQL_CONN.State = System.Data.ConnectionState.Open Then SQL_CONN.Close()

        Catch ex As Exception
            dt = Nothing
            If SQL_CONN IsNot Nothing Then SQL_CONN.Close()
        End Try

        Return dt

    End Function

    ''' <summary>
    ''' Runs one non-query in its own transaction and returns True only when at least one row was
    ''' affected. A statement that matches nothing commits and returns False. A thrown exception
    ''' rolls back and also returns False, so callers cannot tell "no match" from "failed". Example:
    ''' delUserProfile for a UserNo with no row gives ExecuteNonQuery = 0, which returns False.
    ''' </summary>
    Private Function Execute2DB(ByVal sCMD As String, ByVal ParamArray params() As SQLiteParameter) As Boolean

        Dim ExecuteResult As Integer = -1

        ' OpenConn is outside the Try, so an error opening the file or running the creation script
        ' reaches the caller as an exception and is not turned into False.
        Dim SQL_CONN As SQLiteConnection = OpenConn(DB_Path)
        Dim SQL_CMD As New SQLiteCommand(sCMD, SQL_CONN)
        SQL_CMD.Parameters.AddRange(params)
        ' The transaction is begun on the same connection the command uses and is attached inside
        ' the Try, so any execution error reaches the Rollback.
        Dim tran As SQLiteTransaction = SQL_CONN.BeginTransaction()

        Try
            SQL_CMD.Transaction = tran
            ExecuteResult = SQL_CMD.ExecuteNonQuery()

            tran.Commit()
        Catch ex As Exception
            tran.Rollback()
            ExecuteResult = -1
        End Try

        ' Closing happens after either Commit or Rollback, so the transaction is always finished
        ' before the connection goes away.
        If SQL_CONN.State = System.Data.ConnectionState.Open Then SQL_CONN.Close()


        If ExecuteResult >= 1 Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Returns an already opened connection; callers own it and must close it. The File.Exists test
    ''' has to come before Open, because Open creates a missing file. If the test ran afterwards,
    ''' the file would already exist and the script would never run.
    ''' </summary>
    Private Function OpenConn(ByVal DB_Path As String) As SQLiteConnection

        ' The connection string carries only the data source. The key is applied separately on the
        ' connection object below.
        Dim CONNECT_STRING As String = String.Format("Data Source=" & DB_Path & ";")
        Dim SQL_CONN As New SQLiteConnection
        ' First start: Open below creates the file, then the shipped script TeldalorData\Result.sql
        ' makes its tables and seed rows. An existing file is left as it is.
        Dim sCreateSQL As String = If(File.Exists(DB_Path), "", File.ReadAllText(Path.ChangeExtension(DB_Path, ".sql")))

        ' SetPassword is set before Open, so the file is opened, or created on first start, with
        ' that key.
        SQL_CONN.SetPassword("YOUR_DB_PASSWORD")
        SQL_CONN.ConnectionString = CONNECT_STRING

        If SQL_CONN.State = System.Data.ConnectionState.Open Then SQL_CONN.Close()

        SQL_CONN.Open()

        ' The whole script is passed as one command text, and System.Data.SQLite runs its
        ' statements in sequence. A failing statement throws out of OpenConn, and no transaction
        ' wraps it.
        If sCreateSQL <> "" Then
            Dim SQL_CMD As New SQLiteCommand(sCreateSQL, SQL_CONN)
            SQL_CMD.ExecuteNonQuery()
        End If

        Return SQL_CONN

    End Function
#Region "Setting"
#Region "Software Setting"

    ''' <summary>
    ''' Count(*) always yields exactly one row when the query succeeds, so Rows(0) exists. If the
    ''' text does not parse, TryParse writes 0 into iCount, so the -1 start value is not what comes
    ''' back on that path.
    ''' </summary>
    Friend Function getUserCount() As Integer
        Dim sCMD As String = "Select Count(*) From UserProfile "
        Dim dt As DataTable = Connect2DB(sCMD)
        Dim iCount As Integer = -1

        Integer.TryParse(dt.Rows(0)(0).ToString(), iCount)

        Return iCount

    End Function

    Friend Function getSoftwareSettingALL() As DataTable

        Dim sCMD As String = "select * from SoftwareSetting "

        Return Connect2DB(sCMD)

    End Function

    ''' <summary>
    ''' Only rows flagged Visible = '1' are returned, in OrderNo order.
    ''' </summary>
    Friend Function getLanguageNameALL() As DataTable

        Dim sCMD As String = "select * from LanguageName where Visible = '1'order by OrderNo "

        Return Connect2DB(sCMD)

    End Function

    Friend Function getUserProfileALL() As DataTable

        Dim sCMD As String = "select * from UserProfile order by UserName "

        Return Connect2DB(sCMD)

    End Function

    ''' <summary>
    ''' Maps a measure type to the column that stores its unit bitmask in SoftwareSetting and
    ''' UserProfile. All four forms of an analyte (base, _Gen, _AC, _PC) share one column; for
    ''' example, Glucose_PC (17) gives "GlucoseUnit". BP_HR and Date_Format fall to Case Else, and
    ''' callers read the empty result as "no unit column".
    ''' </summary>
    Public Function getUnitDBName(ByVal iType As MeasureType) As String
        Dim strResult As String = String.Empty

        Select Case iType
            Case GetDBData.MeasureType.Glucose, GetDBData.MeasureType.Glucose_Gen, _
            GetDBData.MeasureType.Glucose_AC, GetDBData.MeasureType.Glucose_PC
                strResult = "GlucoseUnit"
            Case GetDBData.MeasureType.Ketone, GetDBData.MeasureType.Ketone_Gen, _
                 GetDBData.MeasureType.Ketone_AC, GetDBData.MeasureType.Ketone_PC
                strResult = "KetoneUnit"

            Case GetDBData.MeasureType.CHOL, GetDBData.MeasureType.CHOL_Gen, _
                GetDBData.MeasureType.CHOL_AC, GetDBData.MeasureType.CHOL_PC
                strResult = "CHOLUnit"

            Case GetDBData.MeasureType.UA, GetDBData.MeasureType.UA_Gen, _
                GetDBData.MeasureType.UA_AC, GetDBData.MeasureType.UA_PC
                strResult = "UAUnit"

            Case GetDBData.MeasureType.Lactate, GetDBData.MeasureType.Lactate_Gen, _
                GetDBData.MeasureType.Lactate_AC, GetDBData.MeasureType.Lactate_PC
                strResult = "LactateUnit"

            Case GetDBData.MeasureType.Hb, GetDBData.MeasureType.Hb_Gen, _
                GetDBData.MeasureType.Hb_AC, GetDBData.MeasureType.Hb_PC
                strResult = "HbUnit"

            Case GetDBData.MeasureType.HCT, GetDBData.MeasureType.HCT_Gen, _
                GetDBData.MeasureType.HCT_AC, GetDBData.MeasureType.HCT_PC
                strResult = "HCTUnit"

            Case GetDBData.MeasureType.BP, GetDBData.MeasureType.BP_Sys, _
                GetDBData.MeasureType.BP_Dia
                strResult = "BPUnit"

            Case GetDBData.MeasureType.Thermo
                strResult = "IRTUnit"

            Case GetDBData.MeasureType.HeightUnit
                strResult = "HeightUnit"

            Case GetDBData.MeasureType.WeightUnit
                strResult = "WeightUnit"

            Case Else
                strResult = String.Empty
        End Select

        Return strResult

    End Function

    ''' <summary>
    ''' Lists the units the software supports for a measure type as Display/Value rows. Date_Format
    ''' is read straight from the DateFormat table. Every other type reads a bitmask from
    ''' SoftwareSetting and emits one row per set bit that getUnitString can name.
    ''' </summary>
    Friend Function getSoftwareSupportUnit(ByVal iType As MeasureType) As DataTable

        Dim dtUnit As New DataTable

        ' For date formats the Format text is shown and the row's No becomes the value.
        If iType = GetDBData.MeasureType.Date_Format Then

            dtUnit.Columns.Add("Display", GetType(String))
            dtUnit.Columns.Add("Value", GetType(String))

            Dim sCMD As String = "Select * from DateFormat"
            Dim dt As DataTable = Connect2DB(sCMD)

            For Each dr As DataRow In dt.Rows
                Dim drNew As DataRow = dtUnit.NewRow
                drNew("Display") = dr("Format").ToString
                drNew("Value") = dr("No").ToString

                dtUnit.Rows.Add(drNew)
            Next
        Else

            Dim sUnitDBName As String = getUnitDBName(iType)

            ' Unmapped types return Nothing, not an empty table, so callers have to handle both
            ' outcomes.
            If sUnitDBName = String.Empty Then Return Nothing

            ' A column name cannot be a SQL parameter, so it is concatenated. It only ever comes
            ' from getUnitDBName's fixed list.
            Dim sCMD As String = "Select " & sUnitDBName & " from SoftwareSetting"
            Dim dt As DataTable = Connect2DB(sCMD)
            Dim iLoop As Integer = 0

            ' Only the first SoftwareSetting row is read. A stored 5 becomes the binary string
            ' "101".
            Dim sBinary As String = Convert.ToString(Convert.ToInt32(dt.Rows(0)(sUnitDBName).ToString), 2)

            dtUnit.Columns.Add("Display", GetType(String))
            dtUnit.Columns.Add("Value", GetType(String))

            ' Example with "101". At iLoop 0 the last char is "1", so iValue = 1. Trimming leaves
            ' "10"; at iLoop 1 the last char is "0", so it is skipped. Trimming leaves "1"; at
            ' iLoop 2 iValue = 4. The rows come out in ascending bit order: 1, then 4.
            While sBinary.Length > 0
                If sBinary.Substring(sBinary.Length - 1, 1) = "1" Then      'Binary String最後一個字當作 "0" bits 依此類推

                    ' Math.Pow returns a Double, and Convert.ToInt32 turns it back exactly for
                    ' these powers of two.
                    Dim iValue As Integer = Convert.ToInt32(Math.Pow(2, iLoop))

                    Dim sUnit As String = PublicFunction.getUnitString(iValue)

                    ' Bits that getUnitString maps to an empty string are dropped, so the table
                    ' can have fewer rows than set bits.
                    If sUnit <> String.Empty Then
                        Dim drNew As DataRow = dtUnit.NewRow
                        drNew("Display") = sUnit
                        drNew("Value") = iValue
                        dtUnit.Rows.Add(drNew)
                    End If
                End If

                sBinary = sBinary.Substring(0, sBinary.Length - 1)
                iLoop += 1
            End While


        End If

        Return dtUnit

    End Function

    Friend Function getMeterInfo() As DataTable

        Dim sCMD As String = "Select * from MeterInfo where Visible='1' order by OrderNo"

        Return Connect2DB(sCMD)

    End Function

    ''' <summary>
    ''' Unlike getMeterInfo, this lookup has no Visible filter, so hidden meters are found too.
    ''' </summary>
    Friend Function getMeterInfoByMeterID(ByVal MeterID As String) As DataTable
        Dim sCMD As String = "Select * from MeterInfo where MeterID = @MeterID"

        Return Connect2DB(sCMD, New SQLiteParameter("@MeterID", MeterID))
    End Function

    Friend Function getMeterInfoByMeterNo(ByVal auto_No As String) As DataTable
        Dim sCMD As String = "Select * from MeterInfo where AutoNo = @AutoNo"

        Return Connect2DB(sCMD, New SQLiteParameter("@AutoNo", auto_No))
    End Function


#End Region
#Region "user profile"

    Friend Function EditUserProfile(ByVal DT As DataTable) As Boolean
        Dim sUserNo As String = ""
        Dim sCMD As String = "Update UserProfile set "
        Dim params As New List(Of SQLiteParameter)

        For iLoop As Integer = 0 To DT.Rows.Count - 1
            Dim dr As DataRow = DT.Rows(iLoop)
            If dr("Name").ToString = "UserNo" Then
                sUserNo = dr("Value").ToString
            Else
                sCMD &= dr("Name").ToString & " = "

                sCMD &= "@Value" & iLoop
                ' Using the row index as the suffix keeps placeholder names unique even though the
                ' UserNo row is skipped.
                params.Add(New SQLiteParameter("@Value" & iLoop, dr("Value").ToString))

                If iLoop <> DT.Rows.Count - 1 Then
                    sCMD &= ","
                End If
            End If
        Next
        sCMD &= " where UserNo = @UserNo"
        params.Add(New SQLiteParameter("@UserNo", sUserNo))

        Return Execute2DB(sCMD, params.ToArray())
    End Function

    ''' <summary>
    ''' Reads one range column for a user. getUserProfileLoAndUp picks the column name from the type
    ''' and the lo/up flag. The method returns Nothing when no column is named, and an empty string
    ''' when no user matches.
    ''' </summary>
    Friend Function getUserProfile_Parameter_Range(ByVal sUserID As String, ByVal iType As Integer, ByVal loORup As Boolean) As String
        Dim sRangeValue As String = String.Empty

        Dim sParameter As String = PublicFunction.getUserProfileLoAndUp(iType, loORup)
        If sParameter = String.Empty Then
            Return Nothing
        End If
        Dim sCMD As String = "Select " & sParameter & " from UserProfile where UserID = @UserID"

        Dim dt As DataTable = Connect2DB(sCMD, New SQLiteParameter("@UserID", sUserID))

        If dt.Rows.Count >= 1 Then
            sRangeValue = dt.Rows(0)(sParameter).ToString()
        End If

        Return sRangeValue
    End Function

    Friend Function InsertUserProfile(ByVal DT As DataTable) As Boolean

        Dim sCMD As String = "Insert into UserProfile "

        Dim sName As String = "("
        Dim sValue As String = "values("
        Dim params As New List(Of SQLiteParameter)
        For iLoop As Integer = 0 To DT.Rows.Count - 1
            Dim dr As DataRow = DT.Rows(iLoop)

            sName &= dr("Name").ToString
            sValue &= "@Value" & iLoop
            params.Add(New SQLiteParameter("@Value" & iLoop, dr("Value").ToString))

            ' The closing parenthesis goes after the last row and a comma after every other row,
            ' so both lists stay aligned.
            If iLoop = DT.Rows.Count - 1 Then
                sName &= ")"
                sValue &= ")"
            Else
                sName &= ","
                sValue &= ","
            End If
        Next
        sCMD &= sName & sValue

        Return Execute2DB(sCMD, params.ToArray())
    End Function


    ''' <summary>
    ''' Builds the language picker. AutoNo is kept as the value, and the display text is fetched
    ''' with the key "LanguageName_" followed by LangResName. Only visible languages are included,
    ''' in OrderNo order.
    ''' </summary>
    Friend Function getLanguageList() As DataTable
        Dim dt As New DataTable

        Dim sCMD As String = "Select AutoNo, LangResName from LanguageName where Visible = '1'order by OrderNo"
        Dim dtLangTable As DataTable = Connect2DB(sCMD)

        dt.Columns.Add("LangName", GetType(String))
        dt.Columns.Add("AutoNo", GetType(String))
        For Each dr As DataRow In dtLangTable.Rows
            Dim drNew As DataRow = dt.NewRow
            drNew("AutoNo") = dr("AutoNo").ToString
            drNew("LangName") = MainForm.rm.GetString("LanguageName_" & dr("LangResName").ToString)
            dt.Rows.Add(drNew)
        Next

        Return dt
    End Function

    ''' <summary>
    ''' Returns the LangResName of the first row matching AutoNo, or an empty string when none
    ''' matches.
    ''' </summary>
    Friend Function getLangResName(ByVal sLangCode As String) As String
        Dim stLangText As String = String.Empty

        Dim dtLang As New DataTable

        Dim sCMD As String = "select LangResName from LanguageName where AutoNo = @AutoNo"

        dtLang = Connect2DB(sCMD, New SQLiteParameter("@AutoNo", sLangCode))

        If dtLang.Rows.Count > 0 Then
            For Each mydr As DataRow In dtLang.Rows
                stLangText = mydr.Item("LangResName").ToString()
                Exit For
            Next
        End If

        Return stLangText

    End Function

    ''' <summary>
    ''' Works like getSoftwareSupportUnit but reads the bitmask from UserProfile with no WHERE
    ''' clause, so Rows(0) is whichever user row the query yields first. Each set bit is resolved
    ''' through DB2LocalResource with the column name and bit index. The row value is the resolved
    ''' measureType, not the bit value.
    ''' </summary>
    Friend Function getUserProfileUnit(ByVal Type As Integer) As DataTable

        Dim iType As MeasureType = CType(Type, MeasureType)

        Dim dtUnit As New DataTable

        Dim sUnitDBName As String = getUnitDBName(iType)

        If sUnitDBName = String.Empty Then Return Nothing

        Dim sCMD As String = "Select " & sUnitDBName & " from UserProfile"
        Dim dt As DataTable = Connect2DB(sCMD)
        Dim iLoop As Integer = 0

        Dim sBinary As String = Convert.ToString(Convert.ToInt32(dt.Rows(0)(sUnitDBName).ToString), 2)

        dtUnit.Columns.Add("Display", GetType(String))
        dtUnit.Columns.Add("Value", GetType(String))

        While sBinary.Length > 0
            If sBinary.Substring(sBinary.Length - 1, 1) = "1" Then      'Binary String最後一個字當作 "0" bits 依此類推
                ' Unlike getSoftwareSupportUnit, every set bit adds a row here; none is filtered
                ' out.
                Dim drNew As DataRow = dtUnit.NewRow
                Dim localResource As Meter_Measure = PublicFunction.DB2LocalResource(sUnitDBName, iLoop)

                drNew("Display") = localResource.Name
                drNew("Value") = CInt(localResource.measureType)
                dtUnit.Rows.Add(drNew)
            End If

            sBinary = sBinary.Substring(0, sBinary.Length - 1)
            iLoop += 1
        End While

        Return dtUnit

    End Function

    ''' <summary>
    ''' Returns the user's raw stored unit value for the type. It gives Nothing for types without a
    ''' unit column and an empty string when the user is not found.
    ''' </summary>
    Friend Function getUserSetting_Unit(ByVal sUserID As String, ByVal type As Integer) As String

        Dim iType As MeasureType = CType(type, MeasureType)

        Dim strUnitValue As String = String.Empty

        Dim sUnitDBName As String = getUnitDBName(iType)

        If sUnitDBName = String.Empty Then Return Nothing

        Dim sCMD As String = "Select " & sUnitDBName & " from UserProfile where UserID = @UserID"
        Dim dt As DataTable = Connect2DB(sCMD, New SQLiteParameter("@UserID", sUserID))

        If dt.Rows.Count >= 1 Then
            strUnitValue = dt.Rows(0)(sUnitDBName).ToString()
        End If

        Return strUnitValue

    End Function

#End Region
#Region "Setting UI"
    Friend Function getSoftwareSettingDefaultLang() As String
        Dim sCMD As String = "Select InitialLang from SoftwareSetting"

        ' Reads InitialLang from the first SoftwareSetting row.
        Return Connect2DB(sCMD).Rows(0)(0).ToString
    End Function

    ''' <summary>
    ''' Only base types 0 to 10 have Default_ columns. Variants such as Glucose_AC (16) fall to Case
    ''' Else in getDefault_UnitDBName, so this returns Nothing for them.
    ''' </summary>
    Friend Function getSoftwareSettingDefaultUnit(ByVal iType As Integer) As String

        Dim sUnit As String = getDefault_UnitDBName(iType)

        If sUnit = String.Empty Then Return Nothing

        Dim sCMD As String = "Select " & sUnit & " from SoftwareSetting"

        Return Connect2DB(sCMD).Rows(0)(sUnit).ToString

    End Function

    ''' <summary>
    ''' Takes a plain Integer, which Select Case compares against the enum values, so a number
    ''' outside the enum simply yields an empty string.
    ''' </summary>
    Private Function getDefault_UnitDBName(ByVal iType As Integer) As String
        Dim strResult As String = String.Empty

        Select Case iType
            Case GetDBData.MeasureType.Glucose
                strResult = "Default_GlucoseUnit"
            Case GetDBData.MeasureType.Ketone
                strResult = "Default_KetoneUnit"
            Case GetDBData.MeasureType.CHOL
                strResult = "Default_CHOLUnit"
            Case GetDBData.MeasureType.UA
                strResult = "Default_UAUnit"
            Case GetDBData.MeasureType.Lactate
                strResult = "Default_LactateUnit"
            Case GetDBData.MeasureType.Hb
                strResult = "Default_HbUnit"
            Case GetDBData.MeasureType.HCT
                strResult = "Default_HCTUnit"
            Case GetDBData.MeasureType.BP
                strResult = "Default_BPUnit"
            Case GetDBData.MeasureType.Thermo
                strResult = "Default_IRTUnit"
            Case GetDBData.MeasureType.HeightUnit
                strResult = "Default_HeightUnit"
            Case GetDBData.MeasureType.WeightUnit
                strResult = "Default_WeightUnit"
            Case Else
                strResult = String.Empty
        End Select

        Return strResult

    End Function
#End Region
#Region "Meter Info"
    ''' <summary>
    ''' Returns the first matching meter's name, or an empty string when no row matches.
    ''' </summary>
    Friend Function getMeterInfoFindMeterName(ByVal sMeterID As String) As String
        Dim sName As String = String.Empty

        Dim sCMD As String = "Select MeterName from MeterInfo where MeterID = @MeterID"

        For Each dr As DataRow In Connect2DB(sCMD, New SQLiteParameter("@MeterID", sMeterID)).Rows
            sName = dr("MeterName").ToString
            Exit For
        Next
        Return sName
    End Function

    ''' <summary>
    ''' OrderNo is matched as a bound parameter; the first matching row's MeterID wins.
    ''' </summary>
    Friend Function getMeterInfo_OrderNo2MeterID(ByVal sOrderNo As String) As String
        Dim sMeterID As String = String.Empty

        Dim sCMD As String = "Select MeterID from MeterInfo where OrderNo = @OrderNo"

        For Each dr As DataRow In Connect2DB(sCMD, New SQLiteParameter("@OrderNo", sOrderNo)).Rows
            sMeterID = dr("MeterID").ToString
            Exit For
        Next
        Return sMeterID
    End Function

    Friend Function getMeterInfo_MeterID2AutoNo(ByVal sMeterID As String) As String
        Dim sAutoNo As String = String.Empty

        Dim sCMD As String = "Select AutoNo from MeterInfo where MeterID = @MeterID"

        For Each dr As DataRow In Connect2DB(sCMD, New SQLiteParameter("@MeterID", sMeterID)).Rows
            sAutoNo = dr("AutoNo").ToString
            Exit For
        Next
        Return sAutoNo
    End Function

    ''' <summary>
    ''' Only visible meters count. The loop stops at the first UserNo that parses; a failed parse
    ''' sets iUserNo to 0 and moves on, so 0 also means "none found".
    ''' </summary>
    Friend Function getMeterUserNo(ByVal sMeterID As String) As Integer
        Dim iUserNo As Integer = 0

        Dim sCMD As String = "Select UserNo from MeterInfo where Visible = '1' and MeterID = @MeterID"

        For Each dr As DataRow In Connect2DB(sCMD, New SQLiteParameter("@MeterID", sMeterID)).Rows
            If Integer.TryParse(dr("UserNo").ToString, iUserNo) = True Then
                Exit For
            End If
        Next
        Return iUserNo
    End Function


    ''' <summary>
    ''' Returns True only when at least one result row was deleted. A user with no stored results
    ''' therefore reports False here even though nothing went wrong.
    ''' </summary>
    Friend Function delMResultbyUserNo(ByVal UserNo As String) As Boolean
        Dim sCMD As String = "Delete from MResult where UserNo = @UserNo"

        Return Execute2DB(sCMD, New SQLiteParameter("@UserNo", UserNo))
    End Function

    ''' <summary>
    ''' This runs as its own transaction, separate from delMResultbyUserNo, so deleting results and
    ''' deleting the profile succeed or fail independently.
    ''' </summary>
    Friend Function delUserProfile(ByVal UserNo As String) As Boolean
        Dim sCMD As String = "Delete from UserProfile where UserNo = @UserNo"

        Return Execute2DB(sCMD, New SQLiteParameter("@UserNo", UserNo))
    End Function


    ''' <summary>
    ''' Merges one meter's three bitmask columns (MPShow, BPShow, IRTShow) into one Display/Value
    ''' table. Each column's bits are resolved with that column's name, so bit 0 of MPShow and bit 0
    ''' of BPShow can map to different entries. Each pass runs its own query and connection.
    ''' </summary>
    Friend Function getMeterInfo_UnitShow(ByVal sMeterID As String) As DataTable
        Dim dtUnit As DataTable = Nothing

        Dim sUnitDBName As String = String.Empty

        For i As Integer = 0 To 2
            Select Case i
                Case 0
                    sUnitDBName = "MPShow"
                Case 1
                    sUnitDBName = "BPShow"
                Case 2
                    sUnitDBName = "IRTShow"
            End Select

            Dim dt As New DataTable

            Dim sCMD As String = "Select " & sUnitDBName & " from MeterInfo where MeterID = @MeterID"
            Dim dtUnitDB As DataTable = Connect2DB(sCMD, New SQLiteParameter("@MeterID", sMeterID))
            Dim iLoop As Integer = 0

            Dim sBinary As String = Convert.ToString(Convert.ToInt32(dtUnitDB.Rows(0)(sUnitDBName).ToString), 2)

            dt.Columns.Add("Display", GetType(String))
            dt.Columns.Add("Value", GetType(String))

            While sBinary.Length > 0
                If sBinary.Substring(sBinary.Length - 1, 1) = "1" Then      'Binary String最後一個字當作 "0" bits 依此類推
                    Dim drNew As DataRow = dt.NewRow
                    Dim localResource As Meter_Measure = PublicFunction.DB2LocalResource(sUnitDBName, iLoop)
                    drNew("Display") = localResource.Name
                    drNew("Value") = CInt(localResource.measureType)
                    dt.Rows.Add(drNew)
                End If

                sBinary = sBinary.Substring(0, sBinary.Length - 1)
                iLoop += 1
            End While

            ' The first pass's table becomes the result. Later passes are merged in, and since no
            ' primary key is set, Merge appends their rows after the existing ones.
            If i = 0 Then
                dtUnit = dt
            Else
                dtUnit.Merge(dt)
            End If
        Next

        Return dtUnit
    End Function

#End Region
#End Region
#Region "Measure Data"
    ''' <summary>
    ''' Reports whether MResult already holds a row matching UserNo and ten measurement fields. All
    ''' fields are bound as strings from ToString, so they must match the stored text exactly. A
    ''' failed query returns False, which reads the same as "not present".
    ''' </summary>
    Friend Function ifDataExist(ByVal item As DataRow, ByVal UserNo As String, ByVal MeterNo As String) As Boolean
        Dim iMResultCount As Integer = -1
        Dim sCMD_1 As String = "SELECT Count(*) FROM  MResult where " & " UserNo = @UserNo" & " and " & _
               "MDate = @MDate" & " and " & _
               "MTime = @MTime" & " and " & _
               "PParasType = @PParasType" & " and " & _
               "PParasSubType = @PParasSubType" & " and " & _
               "PValue1 = @PValue1" & " and " & _
               "PValue2 = @PValue2" & " and " & _
               "PValue3 = @PValue3" & " and " & _
               "PMeterSlotType = @PMeterSlotType" & " and " & _
               "SMPType = @SMPType" & " and " & _
               "SValue1 = @SValue1"

        Dim DT As DataTable = Connect2DB(sCMD_1, _
               New SQLiteParameter("@UserNo", UserNo), _
               New SQLiteParameter("@MDate", item("MDate").ToString), _
               New SQLiteParameter("@MTime", item("MTime").ToString), _
               New SQLiteParameter("@PParasType", item("PParasType").ToString), _
               New SQLiteParameter("@PParasSubType", item("PParasSubType").ToString), _
               New SQLiteParameter("@PValue1", item("PValue1").ToString), _
               New SQLiteParameter("@PValue2", item("PValue2").ToString), _
               New SQLiteParameter("@PValue3", item("PValue3").ToString), _
               New SQLiteParameter("@PMeterSlotType", item("PMeterSlotType").ToString), _
               New SQLiteParameter("@SMPType", item("SMPType").ToString), _
               New SQLiteParameter("@SValue1", item("SValue1").ToString))

        If DT Is Nothing Then
            Return False
        End If

        For Each dr As DataRow In DT.Rows
            If Integer.TryParse(dr(0).ToString, iMResultCount) = True Then
                Exit For
            End If
        Next

        ' Count(*) gives a single row, so the loop reads at most one value; any count above zero
        ' counts as a duplicate.
        If iMResultCount > 0 Then
            Return True
        End If

        Return False
    End Function


    Friend Function Insert2DB(ByVal item As DataRow) As Boolean
        Dim ExecuteResult As Integer = -1

        Dim sCMD As String = "Insert into MResult " & _
                             "(UserNo, MDate, MTime, PParasType, PParasSubType, " & _
                             "PValue1, PValue2, PValue3, PMeterSlotType, PAPSlot, " & _
                             "SMPType, SValue1, Note, MeterNo, SaveDTime , PMeasuredStatus, SMeasuredStatus) " & _
                             "values( @Value1, @Value2, @Value3, @Value4, @Value5, " & _
                             "        @Value6, @Value7, @Value8, @Value9, @Value10, " & _
                             "        @Value11, @Value12, @Value13, @Value14, @Value15, " & _
                             "        @Value16, @Value17 )"

        Dim SQL_CONN As SQLiteConnection = OpenConn(DB_Path)
        Dim SQL_CMD As New SQLiteCommand(sCMD, SQL_CONN)

        SQL_CMD.Parameters.AddWithValue("@Value1", item("UserNo").ToString)
        SQL_CMD.Parameters.AddWithValue("@Value2", item("MDate").ToString)
        SQL_CMD.Parameters.AddWithValue("@Value3", item("MTime").ToString)
        SQL_CMD.Parameters.AddWithValue("@Value4", item("PParasType").ToString)
        SQL_CMD.Parameters.AddWithValue("@Value5", item("PParasSubType").ToString)
        SQL_CMD.Parameters.AddWithValue("@Value6", item("PValue1").ToString)
        SQL_CMD.Parameters.AddWithValue("@Value7", item("PValue2").ToString)
        SQL_CMD.Parameters.AddWithValue("@Value8", item("PValue3").ToString)
        SQL_CMD.Parameters.AddWithValue("@Value9", item("PMeterSlotType").ToString)
        SQL_CMD.Parameters.AddWithValue("@Value10", item("PAPSlot").ToString)
        SQL_CMD.Parameters.AddWithValue("@Value11", item("SMPType").ToString)
        SQL_CMD.Parameters.AddWithValue("@Value12", item("SValue1").ToString)
        SQL_CMD.Parameters.AddWithValue("@Value13", item("Note").ToString)
        SQL_CMD.Parameters.AddWithValue("@Value14", item("MeterNo").ToString)
        SQL_CMD.Parameters.AddWithValue("@Value15", item("SaveDTime").ToString)
        SQL_CMD.Parameters.AddWithValue("@Value16", item("PMeasuredStatus").ToString)
        SQL_CMD.Parameters.AddWithValue("@Value17", item("SMeasuredStatus").ToString)

        Try
            ExecuteResult = SQL_CMD.ExecuteNonQuery()

        Catch ex As Exception
            ExecuteResult = -1
        End Try

        If SQL_CONN.State = System.Data.ConnectionState.Open Then SQL_CONN.Close()

        If ExecuteResult >= 1 Then
            Return True
        Else
            Return False
        End If

    End Function


    ''' <summary>
    ''' sWhere is appended verbatim after "Select * from MResult ", so it must be empty or a
    ''' complete clause such as one starting with "where" or "order by".
    ''' </summary>
    Friend Function findData_MResult(ByVal sWhere As String) As DataTable

        Dim sCMD As String = "Select * from MResult " & sWhere

        Return Connect2DB(sCMD)

    End Function


    ''' <summary>
    ''' Returns False when no row has the given AutoNo, because Execute2DB needs at least one
    ''' affected row.
    ''' </summary>
    Friend Function UpdateMResult(ByVal AutoNo As String, ByVal Note As String) As Boolean
        Dim sCMD As String = "Update MResult set Note = @Note where AutoNo = @AutoNo"
        Return Execute2DB(sCMD, New SQLiteParameter("@Note", Note), New SQLiteParameter("@AutoNo", AutoNo))
    End Function


#End Region

    ''' <summary>
    ''' Returns the first matching row, or Nothing when the query fails or matches no row.
    ''' </summary>
    Friend Function getUserProfile(ByVal UserNo As String) As DataRow
        Dim sCMD As String = "select * from UserProfile where UserNo = @UserNo"
        Dim dt As DataTable = Connect2DB(sCMD, New SQLiteParameter("@UserNo", UserNo))

        If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
            Return dt.Rows(0)
        End If

        Return Nothing

    End Function

    ''' <summary>
    ''' Values 0 to 10 are base types that also select unit columns. Values 11 to 13 are
    ''' blood-pressure parts, and 14 is the date format. Values 15 to 35 are three variants per
    ''' analyte. The Unit_ aliases reuse base values; for example, Unit_HbA1c equals HCT (6), so
    ''' Select Case treats them as the same case.
    ''' </summary>
    Public Enum MeasureType
        Glucose = 0
        Ketone = 1
        CHOL = 2
        UA = 3
        Lactate = 4
        Hb = 5
        HCT = 6
        BP = 7
        Thermo = 8
        HeightUnit = 9
        WeightUnit = 10
        BP_Sys = 11
        BP_Dia = 12
        BP_HR = 13
        Date_Format = 14
        Glucose_Gen = 15
        Glucose_AC = 16
        Glucose_PC = 17
        Ketone_Gen = 18
        Ketone_AC = 19
        Ketone_PC = 20
        CHOL_Gen = 21
        CHOL_AC = 22
        CHOL_PC = 23
        UA_Gen = 24
        UA_AC = 25
        UA_PC = 26
        Lactate_Gen = 27
        Lactate_AC = 28
        Lactate_PC = 29
        Hb_Gen = 30
        Hb_AC = 31
        Hb_PC = 32
        HCT_Gen = 33
        HCT_AC = 34
        HCT_PC = 35
        Unit_Gloc = Glucose
        Unit_Keto = Ketone
        Unit_CHOL = CHOL
        Unit_UA = UA
        Unit_Lactate = Lactate
        Unit_Hb = Hb
        Unit_HbA1c = HCT
        Unit_SBP = BP
        Unit_Thermo = Thermo
    End Enum

    ''' <summary>
    ''' This is the result type of DB2LocalResource. Name fills the Display column and measureType,
    ''' cast to Integer, fills Value.
    ''' </summary>
    Friend Structure Meter_Measure
        Friend Name As String
        Friend measureType As MeasureType
    End Structure


End Class
