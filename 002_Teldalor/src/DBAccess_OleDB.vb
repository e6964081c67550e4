' Runs SQL against a password-protected Jet database file over OLE DB and shows every failure in a
' message box instead of throwing, returning Nothing or 0. The first instance's connection is
' stored in a shared field and reused by each later instance until ClearConnect drops it, so
' database names passed to later constructors are ignored until then. The command methods open
' that shared connection on demand and never close it, while GetDataTable leaves opening to the
' data adapter.
Imports System.Data.OleDb


Public Class DBAccess_OleDB
    Private conn As OleDb.OleDbConnection
    Private connStr As String
    Private Shared defaultinstinct As OleDbConnection
    Private Shared iInstinct As Integer
    Public Sub New(ByVal OleDbExpressDbName As String)
        ' Reusing the shared connection skips building connStr, so connStr stays Nothing on these
        ' instances.
        If defaultinstinct IsNot Nothing Then
            conn = defaultinstinct
            Exit Sub
        End If
        Try
            connStr = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & OleDbExpressDbName & ";Persist Security Info=True;Jet OLEDB:Database Password=<db-password>"
            conn = New OleDbConnection(connStr)
            defaultinstinct = conn
            iInstinct += 1
        Catch ex As Exception
            ' On failure conn stays Nothing, and each later call then shows its own error box.
            MsgBox("OleDB:" & ex.Message, MsgBoxStyle.Critical, MainForm.APP_Title)
        End Try
    End Sub
    Public Function GetDataTable(ByVal SQL As String) As DataTable
        Try
            Dim dt As DataTable = New DataTable
            Dim da As OleDbDataAdapter
            da = New OleDbDataAdapter(SQL, conn)
            dt.Clear()
            da.Fill(dt)
            Return dt
        Catch ex As Exception
            MsgBox("OleDB:" & ex.Message, MsgBoxStyle.Critical, MainForm.APP_Title)
            ' Callers must check for Nothing, which is also returned when the SQL itself fails.
            Return Nothing
        End Try
    End Function
    Public Function ExecuteCmd(ByVal SQL As String) As Object
        Return ExecuteCmd(SQL, Nothing)
    End Function
    ''' <summary>
    ''' Parameters are copied by name and value into a new command, and OLE DB binds them by
    ''' position to ? markers, so their order must match the SQL.
    ''' </summary>
    Public Function ExecuteCmd(ByVal SQL As String, ByVal parameters As OleDbParameterCollection) As Integer
        Try
            If conn.State <> ConnectionState.Open Then conn.Open()
            Dim cmd As OleDbCommand = New OleDbCommand(SQL, conn)
            If parameters IsNot Nothing Then
                cmd.Parameters.Clear()
                For Each parameter As OleDbParameter In parameters
                    cmd.Parameters.AddWithValue(parameter.ParameterName, parameter.Value)
                Next
            End If
            Return cmd.ExecuteNonQuery
        Catch ex As Exception
            MsgBox("OleDB" & ex.Message, MsgBoxStyle.Critical, MainForm.APP_Title)
            ' A failure returns 0, the same as a statement that affected no rows.
            Return 0
        Finally

        End Try
    End Function

    Public Function ExecuteCmdPar(ByVal SQL As String) As Object
        Return ExecuteCmdPar(SQL, Nothing)
    End Function

    Public Function ExecuteCmdPar(ByVal SQL As String, ByVal parameters As OleDbParameterCollection) As OleDbDataReader
        Try
            If conn.State <> ConnectionState.Open Then conn.Open()
            Dim cmd As OleDbCommand = New OleDbCommand(SQL, conn)
            If parameters IsNot Nothing Then
                cmd.Parameters.Clear()
                For Each parameter As OleDbParameter In parameters
                    cmd.Parameters.AddWithValue(parameter.ParameterName, parameter.Value)
                Next
            End If
            ' The reader is returned open on the shared connection, and the caller must close it.
            Return cmd.ExecuteReader
        Catch ex As Exception
            MsgBox("OleDB:" & ex.Message, MsgBoxStyle.Critical, MainForm.APP_Title)
            Return Nothing
        Finally
        End Try
    End Function
    Public Function ExecuteScalar(ByVal SQL As String) As String
        Try
            If conn.State <> ConnectionState.Open Then conn.Open()
            Dim cmd As OleDbCommand = New OleDbCommand(SQL, conn)
            ' A query with no rows yields Nothing, so ToString throws and the caller gets the
            ' error box and Nothing, while a DBNull value gives an empty string.
            Return cmd.ExecuteScalar.ToString
        Catch ex As Exception
            MsgBox("OleDB:" & ex.Message, MsgBoxStyle.Critical, MainForm.APP_Title)
            Return Nothing
        Finally
        End Try
    End Function
    Public Sub ClearConnect()
        ' Forgets the shared reference without closing it, so the next constructor builds a fresh
        ' connection from its own file name.
        defaultinstinct = Nothing
    End Sub
End Class
