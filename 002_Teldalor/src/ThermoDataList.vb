' Lists one user's thermometer readings in a grid and exports them to a text file. Apply_Data
' builds a filter from the condition control (user number, reading type, optional date and time
' windows, slot type), fills the grid, and caches the localized header texts in fields.
' PB_Export_Click calls Apply_Data first and then reads both the grid and those cached headers to
' write the file. bIsShowMessageBox is shared by the click and MouseUp handlers so a button shows
' its plain image after a message box or an export. Double-clicking a row opens an edit form and
' then reloads the grid.
Imports System.IO
Imports System.Text

Public Class ThermoDataList
    ''' <summary>
    ''' Set True when a message box is shown and at the end of every export. The next MouseUp on
    ''' either button reads it, clears it and shows the plain image instead of the hover image.
    ''' </summary>
    Dim bIsShowMessageBox As Boolean
    ''' <summary>
    ''' Localized column titles, filled only by Apply_Data. PB_Export_Click writes them as the
    ''' file's header line, so they are empty until a query has run.
    ''' </summary>
    Dim hUserID, hUserName, hDate, hTime, hThermo, hNote As String
    Dim sExFName As String = ""
    Dim sDelimiter As String = vbTab
    ''' <summary>
    ''' Account ID and name of the current profile, read once in the constructor. They are written
    ''' only into exported rows, not into the grid.
    ''' </summary>
    Dim UserID As String = ""
    Dim UserName As String = ""

    Public Sub New()
        ' 此為設計工具所需的呼叫。
        InitializeComponent()

        ' 在 InitializeComponent() 呼叫之後加入任何初始設定。
        ' 加這兩行, 以取得使用者ID
        UserID = dr_Now_UserProfile.Item("UserID").ToString
        UserName = dr_Now_UserProfile.Item("UserName").ToString
    End Sub

    Private Sub ThermoDataList_Load(ByVal sender As System.Object, ByVal e As System.EventArgs)
        BpDataCondition1.addComboBoxData()
        Apply_Data(True)
        l_ExportStatus.Visible = False
        setToolTip()
    End Sub

    Private Sub setToolTip()
        TT_BPDataList.SetToolTip(PB_OK, MainForm.Default.rm.GetString("Button_Query"))
        TT_BPDataList.SetToolTip(PB_Export, MainForm.Default.rm.GetString("Button_Export"))
    End Sub
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Apply_Data(True)
    End Sub

    ''' <summary>
    ''' Clears the grid before validating. If the date range check fails, the grid stays empty with
    ''' its old columns and the method returns before any query. When bShow is False the grid is
    ''' rebuilt but hidden, which is how the export refreshes the data without showing it.
    ''' </summary>
    Private Sub Apply_Data(ByVal bShow As Boolean)
        Dim dStart, dEnd As Date

        ' Cleared on every run, so only a failed range check in this call leaves it True.
        bIsShowMessageBox = False
        Me.Focus()
        BPDataGridView1.Rows.Clear()

        'Validate range 99 : All
        If Convert.ToInt16(BpDataCondition1.CB_DataRange.SelectedValue) <> DateRange.All Then
            If Not checkTimeRange(BpDataCondition1.DTP_BGFrom.Value.Date, BpDataCondition1.DTP_BGTo.Value.Date) Then
                MessageBox.Show(MainForm.Default.rm.GetString("DateRangeWrong"), MainForm.APP_Title)
                bIsShowMessageBox = True
                Return
            End If
        End If

        Me.Cursor = Cursors.WaitCursor
        BPDataGridView1.Rows.Clear()
        ' Columns are rebuilt on each call because the value header includes the current unit
        ' setting, which may have changed since the last query.
        BPDataGridView1.Columns.Clear()
        BPDataGridView1.Visible = bShow
        dStart = BpDataCondition1.DTP_BGFrom.Value.Date
        dEnd = BpDataCondition1.DTP_BGTo.Value.Date
        Dim dtFrom As Date = BpDataCondition1.DateTimePicker1.Value
        Dim dtTo As Date = BpDataCondition1.DateTimePicker2.Value

        hUserID = MainForm.Default.rm.GetString("UserProfile_UserID")
        hUserName = MainForm.Default.rm.GetString("UserName")
        hDate = MainForm.Default.rm.GetString("Date")
        hTime = MainForm.Default.rm.GetString("Time")
        hThermo = MainForm.Default.rm.GetString("DownLoad_DataGridView_Value") & "(" & PublicFunction.getUnitString(My.Settings.SThermoUnit) & ")"      '2011-03-31 Add getUnitString
        hNote = MainForm.Default.rm.GetString("Note")

        BPDataGridView1.Columns.Add("MR_Date", hDate)
        BPDataGridView1.Columns.Add("MR_Time", hTime)
        BPDataGridView1.Columns.Add("MR_Value1", hThermo)
        BPDataGridView1.Columns.Add("MR_Note", hNote)
        BPDataGridView1.Columns("MR_Date").DefaultCellStyle.Format = MainForm.sDateFormat

        Dim sSql As String
        ' The filter always limits rows to the current profile's UserNo and the IRT reading type.
        ' Date bounds are added only when the range is not All (99), and time bounds only when the
        ' time combo is not at index 0. Both bounds are inclusive.
        sSql = " where UserNo = " & dr_Now_UserProfile.Item("UserNo").ToString
        sSql += " and PParasType = " & ParasType.IRT

        ' MDate
        If Convert.ToInt16(BpDataCondition1.CB_DataRange.SelectedValue) <> DateRange.All Then
            sSql += " and MDate >= '" & PublicFunction.DateTime2String_Date(dStart) & "'"
            sSql += " and MDate <= '" & PublicFunction.DateTime2String_Date(dEnd) & "'"
        End If

        'MTime
        If BpDataCondition1.CB_TimeRange.SelectedIndex <> 0 Then
            sSql += " and MTime >= '" & PublicFunction.DateTime2String_Time(dtFrom) & "'"
            sSql += " and MTime <= '" & PublicFunction.DateTime2String_Time(dtTo) & "'"
        End If

        ' Readings from QC meter slots are always excluded. The newest rows come first, ordered by
        ' date and then by time.
        sSql += " and PMeterSlotType != " & MeterSlotType.QC     'Filter Undefine
        sSql += " Order by MDate Desc,MTime Desc"

        Dim dt As DataTable = PublicFunction.findData_MResult(sSql)
        ' If findData_MResult returns Nothing, the grid keeps its headers and has no rows.
        If dt IsNot Nothing Then
            For Each r As DataRow In dt.Rows
                Dim tdate As Date
                Dim ttime As String = String.Empty
                Dim sDegree As String = String.Empty
                Dim sNote As String = String.Empty

                tdate = PublicFunction.string2DateTime_Date(r.Item("MDate").ToString)
                ttime = PublicFunction.TimeFormat(r("MTime").ToString, MainForm.sTimeFormat)

                ' The stored PValue1 is converted to Single and passed to ThermoValueTransfer
                ' along with a rounding value. That rounding value is looked up from the row's
                ' MeterNo and PParasType, and the result is shown as text.
                sDegree = PublicFunction.ThermoValueTransfer(Convert.ToSingle(r.Item("PValue1")), PublicFunction.getMeterRound(r.Item("MeterNo").ToString, CType(Convert.ToInt16(r.Item("PParasType").ToString), PublicFunction.ParasType))).ToString
                sNote = r.Item("Note").ToString()

                BPDataGridView1.Rows.Add(tdate, ttime, sDegree, sNote)
                ' The record's AutoNo is stored in the Tag of the row just added. The double-click
                ' handler passes this whole row to the edit form.
                BPDataGridView1.Rows(BPDataGridView1.Rows.Count - 1).Tag = r.Item("AutoNo").ToString
            Next
        End If
        Me.Cursor = Cursors.Default
    End Sub


    Private Sub PB_OK_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        BpDataCondition1.Label4.Focus()

        l_ExportStatus.Visible = False
        Apply_Data(True)
        PB_OK.Focus()
    End Sub

    Private Sub PB_OK_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs)
        PB_OK.Image = My.Resources.Button_OK_Select
    End Sub

    Private Sub PB_OK_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        PB_OK.Image = My.Resources.Button_OK_Enter
    End Sub

    ''' <summary>
    ''' The click event fires before MouseUp, so a flag set during the click makes this MouseUp
    ''' restore the normal image instead of the hover image.
    ''' </summary>
    Private Sub PB_OK_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If bIsShowMessageBox Then
            bIsShowMessageBox = False
            PB_OK.Image = My.Resources.Button_OK
        Else
            PB_OK.Image = My.Resources.Button_OK_Select
        End If
    End Sub

    Private Sub PB_OK_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs)
        PB_OK.Image = My.Resources.Button_OK
    End Sub
    ''' <summary>
    ''' Validates the range first, then reruns Apply_Data(False) so the grid and header fields match
    ''' the current conditions. After that it asks for a path and writes every grid row to that
    ''' path. Every outcome ends in a status label text.
    ''' </summary>
    Private Sub PB_Export_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim IsCsvFile As Boolean
        Me.Focus()
        'Validate range 99 : All
        If Convert.ToInt16(BpDataCondition1.CB_DataRange.SelectedValue) <> DateRange.All Then
            If Not checkTimeRange(BpDataCondition1.DTP_BGFrom.Value.Date, BpDataCondition1.DTP_BGTo.Value.Date) Then
                MessageBox.Show(MainForm.Default.rm.GetString("DateRangeWrong"), MainForm.APP_Title)
                bIsShowMessageBox = True
                Return
            End If
        End If

        BpDataCondition1.Label4.Focus()

        Dim sExportString As String = String.Empty
        Dim sExportLine As String = String.Empty
        ' Int16 row index: a grid with more than 32767 rows overflows in the loop, and the outer
        ' Catch turns that into the failure status.
        Dim i As Int16

        Try
            Apply_Data(False)

            'show dialog to select filename path
            Dim ExportDialog As New Export
            If ExportDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
                sExFName = ExportDialog.tb_Path.Text
                ' IsCsvFile is True for a name ending in ".csv", so .csv files take the
                ' tab-delimited branch below with each cell wrapped as ="...", while .txt files
                ' take the comma branch.
                IsCsvFile = sExFName.EndsWith(".csv")
                ' Only names ending in .csv or .txt are written, and any other name gets the
                ' failure status. A name shorter than four characters makes Substring throw, which
                ' the outer Catch also reports as a failure.
                If (sExFName <> String.Empty AndAlso sExFName.Substring(sExFName.Length - 4, 4) = ".csv") OrElse _
                         ((sExFName <> String.Empty AndAlso sExFName.Substring(sExFName.Length - 4, 4) = ".txt")) Then

                    If Not (IsCsvFile) Then
                        'compose string and put file ( CSV style ) 
                        sDelimiter = ","
                        ' Each line has six fields: user ID, user name, date, time, value and
                        ' note. The first two come from the constructor fields, not from grid
                        ' columns.
                        sExportLine = hUserID & sDelimiter & hUserName & sDelimiter & hDate & sDelimiter & hTime & sDelimiter & _
                                      hThermo & sDelimiter & hNote
                        sExportString += sExportLine & System.Environment.NewLine
                        For i = 0 To (BPDataGridView1.RowCount() - 1)
                            sExportLine = String.Empty
                            sExportLine = sExportLine & UserID & sDelimiter
                            sExportLine = sExportLine & UserName & sDelimiter
                            ' The grid's date cell is converted to the stored date string and then
                            ' formatted with sDateFormat. The exported date therefore follows the
                            ' same display format as the grid column.
                            sExportLine = sExportLine & PublicFunction.DateFormat(PublicFunction.DateTime2String_Date(CType(BPDataGridView1.Rows(i).Cells("MR_Date").Value, Date)), MainForm.sDateFormat) & sDelimiter
                            sExportLine = sExportLine & BPDataGridView1.Rows(i).Cells("MR_Time").Value.ToString & sDelimiter
                            sExportLine = sExportLine & BPDataGridView1.Rows(i).Cells("MR_Value1").Value.ToString & sDelimiter
                            ' Notes are trimmed and CRLF pairs become spaces so each record stays
                            ' on one line. The note is quoted, its quotes doubled, so a comma in it
                            ' stays in the one field.
                            sExportLine = sExportLine & """" & BPDataGridView1.Rows(i).Cells("MR_Note").Value.ToString.Trim.Replace(vbCrLf, " ").Replace("""", """""") & """"

                            sExportString += sExportLine & System.Environment.NewLine

                        Next
                    Else
                        sDelimiter = vbTab
                        sExportLine = hUserID & sDelimiter & hUserName & sDelimiter & hDate & sDelimiter & hTime & sDelimiter & _
                                      hThermo & sDelimiter & hNote
                        sExportString += sExportLine & System.Environment.NewLine
                        For i = 0 To (BPDataGridView1.RowCount() - 1)
                            sExportLine = String.Empty
                            ' Every field is written as ="value" with tabs between fields. A tab
                            ' also follows the note, so each data line ends with a delimiter while
                            ' the header line does not. Quotes inside notes are not doubled in
                            ' this branch.
                            sExportLine = sExportLine & "=""" & UserID & """" & sDelimiter
                            sExportLine = sExportLine & "=""" & UserName & """" & sDelimiter
                            sExportLine = sExportLine & "=""" & PublicFunction.DateFormat(PublicFunction.DateTime2String_Date(CType(BPDataGridView1.Rows(i).Cells("MR_Date").Value, Date)), MainForm.sDateFormat) & """" & sDelimiter
                            sExportLine = sExportLine & "=""" & BPDataGridView1.Rows(i).Cells("MR_Time").Value.ToString & """" & sDelimiter
                            sExportLine = sExportLine & "=""" & BPDataGridView1.Rows(i).Cells("MR_Value1").Value.ToString & """" & sDelimiter
                            sExportLine = sExportLine & "=""" & BPDataGridView1.Rows(i).Cells("MR_Note").Value.ToString.Trim.Replace(vbCrLf, " ") & """" & sDelimiter

                            sExportString += sExportLine & System.Environment.NewLine
                        Next
                    End If

                    Try
                        ' Append is False, so an existing file is overwritten. Encoding.Unicode
                        ' writes UTF-16 little-endian text through a 512-byte buffer.
                        Using writer As New StreamWriter(sExFName, False, Encoding.Unicode, 512)
                            writer.Write(sExportString)
                        End Using
                        l_ExportStatus.Visible = True
                        l_ExportStatus.Text = MainForm.Default.rm.GetString("Export_OK")
                    Catch ex As System.IO.IOException
                        ' For an IOException whose HRESULT has low 16 bits equal to 32, the status
                        ' adds the Export_ErrMsg text. Any other IO error shows only the plain
                        ' failure text.
                        If (System.Runtime.InteropServices.Marshal.GetHRForException(ex) And 65535) = 32 Then
                            l_ExportStatus.Visible = True
                            l_ExportStatus.Text = MainForm.Default.rm.GetString("Export_Fail") + "( " + MainForm.Default.rm.GetString("Export_ErrMsg") + " )"
                        Else
                            l_ExportStatus.Visible = True
                            l_ExportStatus.Text = MainForm.Default.rm.GetString("Export_Fail")
                        End If
                    Catch ex As Exception
                        l_ExportStatus.Visible = True
                        l_ExportStatus.Text = MainForm.Default.rm.GetString("Export_Fail")
                    End Try


                Else
                    l_ExportStatus.Visible = True
                    l_ExportStatus.Text = MainForm.Default.rm.GetString("Export_Fail")
                End If
            Else
                ' Cancelling the dialog is reported with the same failure text as a failed write.
                l_ExportStatus.Visible = True
                l_ExportStatus.Text = MainForm.Default.rm.GetString("Export_Fail")
            End If
        Catch
            l_ExportStatus.Visible = True
            l_ExportStatus.Text = MainForm.Default.rm.GetString("Export_Fail")
        End Try
        ' Set whatever the outcome, so the MouseUp that follows this click shows the plain image.
        bIsShowMessageBox = True
        PB_Export.Focus()
    End Sub

    Private Sub PB_Export_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        PB_Export.Image = My.Resources.Button_AddNew_Enter
    End Sub

    Private Sub PB_Export_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs)
        PB_Export.Image = My.Resources.Button_AddNew_Select
    End Sub

    Private Sub PB_Export_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs)
        PB_Export.Image = My.Resources.Button_AddNew
    End Sub

    Private Sub PB_Export_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If bIsShowMessageBox Then
            bIsShowMessageBox = False
            PB_Export.Image = My.Resources.Button_AddNew
        Else
            PB_Export.Image = My.Resources.Button_AddNew_Select
        End If
    End Sub

    ''' <summary>
    ''' The edit form gets the grid row itself, including the AutoNo in its Tag. The grid is
    ''' reloaded after every double-click, including one on the header row (RowIndex -1), where no
    ''' form opens.
    ''' </summary>
    Private Sub BPDataGridView1_CellDoubleClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs)
        If e.RowIndex >= 0 Then
            Dim editForm As New ThermoResultEditForm1(BPDataGridView1.Rows(e.RowIndex))      '2011-05-23 change to single form for 5000/5003
            editForm.ShowDialog()
        End If
        Apply_Data(True)
    End Sub

End Class
