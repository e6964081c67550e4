' Shows the current user's self-measured blood pressure readings in a grid, filtered by the date
' and time range chosen in BpDataCondition1, and exports them to a .csv or .txt file. Apply_Data
' is the one path that loads data: it checks the date range, rebuilds the grid columns, queries
' findData_MResult and fills one row per reading. Loading, the query button, a double-click edit
' and export all call it. Export then reads the cells back from the grid, not from the database,
' together with the header texts and user fields that the constructor and Apply_Data keep in
' fields. The flag bIsShowMessageBox links a shown message or a finished export to the next
' MouseUp of a button, which then shows the plain image instead of the hover image.
Imports System.Drawing.Printing
Imports System.IO
Imports System.Text

Public Class BPDataList

    Private sExFName As String = "" '导出文件路径
    ''' <summary>
    ''' Each export resets this to a comma for .txt or a tab for .csv, so the starting value only
    ''' matters until the first export.
    ''' </summary>
    Private sDelimiter As String = Chr(9) '分隔符
    Private UserID As String = ""
    Private UserName As String = ""

    ''' <summary>
    ''' Header texts filled by Apply_Data from the resource manager; export writes them as its title
    ''' row, so they are set only once Apply_Data has got past its date check.
    ''' </summary>
    Private hUserID As String
    Private hUserName As String
    Private hDate As String
    Private hTime As String
    Private hSys As String
    Private hDia As String
    Private hPulse As String
    Private hNote As String

    Public Sub New()
        '此调用是设计器所必需的。
        InitializeComponent()
        ' 在 InitializeComponent() 调用之后添加任何初始化。
        UserID = dr_Now_UserProfile("UserID").ToString
        ' The user's ID and name are read once here and repeated in every exported data row; the
        ' grid itself does not show them.
        UserName = dr_Now_UserProfile("UserName").ToString
    End Sub

#Region "画面初始化"
    '*---------------------------------------------------------------------------------------
    '* 函数名称：BPDataList_Load
    '* 函数功能：初始化设定
    '* 引    数：sender  调用元的标识
    '*           e       事件程序
    '* 特殊说明：无
    '*---------------------------------------------------------------------------------------
    Private Sub BPDataList_Load(ByVal sender As System.Object, _
                                ByVal e As System.EventArgs) Handles MyBase.Load
        ' The combo boxes are filled first because Apply_Data reads CB_DataRange.SelectedValue and
        ' CB_TimeRange.SelectedIndex to build its filter.
        BpDataCondition1.addComboBoxData()
        Apply_Data(True)
        l_ExportStatus.Visible = False
        setToolTip()
    End Sub

    Private Sub setToolTip()
        TT_BPDataList.SetToolTip(PB_OK, MainForm.rm.GetString("Button_Query"))
        TT_BPDataList.SetToolTip(PB_Export, MainForm.rm.GetString("Button_Export"))
    End Sub

#End Region

#Region "显示血压数据"
    '*---------------------------------------------------------------------------------------
    '* 函数名称：Apply_Data
    '* 函数功能：血压(血压值，脉冲)，当前结果列表
    '* 引    数：bShow  是否显示列表
    '* 特殊说明：无
    '*---------------------------------------------------------------------------------------
    Dim bIsShowMessageBox As Boolean
    ''' <summary>
    ''' Returns False only when the date range fails checkTimeRange; then the message is shown and
    ''' bIsShowMessageBox is set so the query button's MouseUp resets its image. bShow sets grid
    ''' visibility, so export's call with False leaves the grid hidden until a later call with True.
    ''' </summary>
    Private Function Apply_Data(ByVal bShow As Boolean) As Boolean
        bIsShowMessageBox = False
        Me.Focus()
        ' Rows are cleared before validation, so a rejected range leaves an empty grid.
        BPDataGridView1.Rows.Clear()

        ' With the All range selected the from and to dates are neither checked nor added to the
        ' filter.
        If Convert.ToInt16(BpDataCondition1.CB_DataRange.SelectedValue) <> DateRange.All Then
            If Not checkTimeRange(BpDataCondition1.DTP_BGFrom.Value.Date, BpDataCondition1.DTP_BGTo.Value.Date) Then
                MessageBox.Show(MainForm.rm.GetString("DateRangeWrong"), MainForm.APP_Title)
                bIsShowMessageBox = True
                Return False
            End If
        End If

        Cursor = Cursors.WaitCursor
        BPDataGridView1.Rows.Clear()
        ' Columns are removed and added again on each call, so the header texts are read fresh
        ' from the resource manager every time.
        BPDataGridView1.Columns.Clear()
        BPDataGridView1.Visible = bShow

        Dim sDateBGFrom As Date = BpDataCondition1.DTP_BGFrom.Value.Date
        Dim sDateBGTo As Date = BpDataCondition1.DTP_BGTo.Value.Date
        Dim sTimeFrom As Date = BpDataCondition1.DateTimePicker1.Value
        Dim sTimeTo As Date = BpDataCondition1.DateTimePicker2.Value

        '给导出准备列标题
        hUserID = MainForm.rm.GetString("UserProfile_UserID")
        hUserName = MainForm.rm.GetString("UserName")
        hDate = MainForm.rm.GetString("Date")
        hTime = MainForm.rm.GetString("Time")
        hSys = MainForm.rm.GetString("DataGridView_Sys")
        hDia = MainForm.rm.GetString("DataGridView_Dia")
        hPulse = MainForm.rm.GetString("Pulse")
        hNote = MainForm.rm.GetString("Note")

        BPDataGridView1.Columns.Add("MR_Date", hDate)
        BPDataGridView1.Columns.Add("MR_Time", hTime)
        BPDataGridView1.Columns.Add("MR_Value1", hSys)
        BPDataGridView1.Columns.Add("MR_Value2", hDia)
        BPDataGridView1.Columns.Add("MR_Value3", hPulse)
        BPDataGridView1.Columns.Add("MR_Note", hNote)

        ' Only the date column gets a display format; it holds Date values, while the time and the
        ' readings are stored as ready-made strings.
        BPDataGridView1.Columns("MR_Date").DefaultCellStyle.Format = MainForm.sDateFormat

        ' The filter always limits the query to the current user's number and the self-measured BP
        ' type; date and time bounds are appended as quoted strings, and both ends are inclusive
        ' (>= and <=).
        Dim sWhere As String = " where UserNo = " & dr_Now_UserProfile("UserNo").ToString & _
                               " and PParasType = " & ParasType._BP_Self
        If Convert.ToInt16(BpDataCondition1.CB_DataRange.SelectedValue) <> DateRange.All Then
            sWhere &= " and MDate >= '" & DateTime2String_Date(sDateBGFrom) & "' and MDate <= '" & DateTime2String_Date(sDateBGTo) & "'"
        End If
        ' Index 0 of CB_TimeRange means no time filter; any other index adds the two picker times.
        If BpDataCondition1.CB_TimeRange.SelectedIndex <> 0 Then
            sWhere &= " and MTime >= '" & DateTime2String_Time(sTimeFrom) & "' and MTime <= '" & DateTime2String_Time(sTimeTo) & "'"
        End If

        Dim m_dt_Find As DataTable = findData_MResult(sWhere)
        ' A Nothing result leaves the grid with headers and no rows, and the function still
        ' returns True.
        If Not m_dt_Find Is Nothing Then
            '明细
            For Each dr As DataRow In m_dt_Find.Rows
                Dim MDate As Date
                Dim MTime As String = String.Empty
                Dim Value1 As String = String.Empty
                Dim Value2 As String = String.Empty
                Dim Value3 As String = String.Empty
                Dim Note As String = String.Empty

                MDate = string2DateTime_Date(dr("MDate").ToString)
                MTime = TimeFormat(dr("MTime").ToString, MainForm.sTimeFormat)
                ' Systolic and diastolic values go through BPValueTransfer with a rounding looked
                ' up by meter number and parameter type, then get the unit text from the SBPUnit
                ' setting; pulse is written as the raw number with the BPM text.
                Value1 = BPValueTransfer(Convert.ToSingle(dr("PValue1")), getMeterRound(dr("MeterNo").ToString, CType(Convert.ToInt16(dr("PParasType").ToString), ParasType))) & " " & getUnitString(My.Settings.SBPUnit)
                Value2 = BPValueTransfer(Convert.ToSingle(dr("PValue2")), getMeterRound(dr("MeterNo").ToString, CType(Convert.ToInt16(dr("PParasType").ToString), ParasType))) & " " & getUnitString(My.Settings.SBPUnit)
                Value3 = Convert.ToSingle(dr("PValue3")) & " " & MainForm.rm.GetString("BPM")
                Note = dr("Note").ToString

                BPDataGridView1.Rows.Add(MDate, MTime, Value1, Value2, Value3, Note)
                ' The last row is the one just added; its Tag keeps the record's AutoNo, so the
                ' row handed to BPResultEditForm carries the record key.
                BPDataGridView1.Rows.Item(BPDataGridView1.Rows.Count - 1).Tag = dr("AutoNo").ToString
            Next
        End If

        Cursor = Cursors.Default
        Return True
    End Function

#End Region

#Region "双击列表中的值进行修改"
    Private Sub BPDataGridView1_CellDoubleClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles BPDataGridView1.CellDoubleClick
        If e.RowIndex >= 0 Then
            Dim edit As New BPResultEditForm(BPDataGridView1.Rows(e.RowIndex))
            edit.ShowDialog()
        End If
        ' The grid is reloaded after any double-click, even on the header (RowIndex -1) where no
        ' edit form opens, so changes made in the dialog show at once.
        Apply_Data(True)
    End Sub
#End Region

#Region "重新检索"
    Private Sub PB_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PB_OK.Click
        BpDataCondition1.Label4.Focus()
        l_ExportStatus.Visible = False
        Apply_Data(True)
        PB_OK.Focus()
    End Sub

    Private Sub PB_OK_MouseEnter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PB_OK.MouseEnter
        PB_OK.Image = Global.Teldalor.My.Resources.Button_OK_Select
    End Sub

    Private Sub PB_OK_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PB_OK.MouseDown
        PB_OK.Image = Global.Teldalor.My.Resources.Button_OK_Enter
    End Sub

    ''' <summary>
    ''' After a message box or an export, bIsShowMessageBox makes this one MouseUp show the normal
    ''' image instead of the hover image, then clears the flag.
    ''' </summary>
    Private Sub PB_OK_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PB_OK.MouseUp
        If bIsShowMessageBox Then
            bIsShowMessageBox = False
            PB_OK.Image = Global.Teldalor.My.Resources.Button_OK
        Else
            PB_OK.Image = Global.Teldalor.My.Resources.Button_OK_Select
        End If
    End Sub

    Private Sub PB_OK_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PB_OK.MouseLeave
        PB_OK.Image = Global.Teldalor.My.Resources.Button_OK
    End Sub
#End Region

#Region "导出"
    '*---------------------------------------------------------------------------------------
    '* 函数名称：PB_Export_Click
    '* 函数功能：导出文件
    '* 引    数：e       事件程序
    '* 特殊说明：无
    '*---------------------------------------------------------------------------------------
    Private Sub PB_Export_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PB_Export.Click
        Me.Focus()

        ' Apply_Data would reject the same range, but checking here exits before the export flow
        ' starts.
        If Convert.ToInt16(BpDataCondition1.CB_DataRange.SelectedValue) <> DateRange.All Then
            If Not checkTimeRange(BpDataCondition1.DTP_BGFrom.Value.Date, BpDataCondition1.DTP_BGTo.Value.Date) Then
                MessageBox.Show(MainForm.rm.GetString("DateRangeWrong"), MainForm.APP_Title)
                bIsShowMessageBox = True
                Exit Sub
            End If
        End If

        BpDataCondition1.Label4.Focus()
        Dim sExportData$ = String.Empty '非文件导出数据暂时存储
        Dim str$ = String.Empty '导出文件每行数据
        Dim bIsExcel As Boolean
        Try
            ' Reloading first refreshes the grid rows and the header fields that the export reads.
            ' A False return exits at once, so the status label and the flag at the end are left
            ' as they are.
            If Apply_Data(False) = False Then Exit Sub
            Dim exdialog As New Export

            ' Cancelling the dialog is reported as Export_Fail through the last Else.
            If exdialog.ShowDialog() = Windows.Forms.DialogResult.OK Then

                sExFName = exdialog.tb_Path.Text
                ' True when the path ends in ".csv". The .csv branch writes
                ' tab-separated cells in the form ="value" so a spreadsheet keeps them as text,
                ' and the .txt branch writes plain comma-separated cells.
                bIsExcel = sExFName.EndsWith(".csv")

                ' AndAlso binds tighter than OrElse, so this reads as non-empty and ending .csv,
                ' or non-empty and ending .txt. The match is case-sensitive, so a path such as
                ' DATA.CSV takes the Else and reports failure. A non-empty path shorter than four
                ' characters makes Substring throw, which the outer Catch reports as Export_Fail.
                If sExFName <> String.Empty AndAlso sExFName.Substring(sExFName.Length - 4, 4) = ".csv" OrElse _
                sExFName <> String.Empty AndAlso sExFName.Substring(sExFName.Length - 4, 4) = ".txt" Then

                    If Not bIsExcel Then
                        sDelimiter = ","
                        '添加标题行
                        str = hUserID & sDelimiter & _
                              hUserName & sDelimiter & _
                              hDate & sDelimiter & _
                              hTime & sDelimiter & _
                              hSys & sDelimiter & _
                              hDia & sDelimiter & _
                              hPulse & sDelimiter & _
                              hNote
                        sExportData &= str & Environment.NewLine
                        '添加数据行
                        For iRec As Int16 = 0 To BPDataGridView1.RowCount - 1 Step 1
                            str = String.Empty
                            str &= UserID & sDelimiter
                            str &= UserName & sDelimiter
                            ' The Date in the cell is turned into a string by DateTime2String_Date
                            ' and then reformatted with MainForm.sDateFormat.
                            str &= PublicFunction.DateFormat(DateTime2String_Date(DirectCast(BPDataGridView1.Rows(iRec).Cells("MR_Date").Value, Date)), MainForm.sDateFormat) & sDelimiter
                            ' Time and readings are written as their grid text, units included; a
                            ' systolic cell, for example, holds the number, a space and the unit
                            ' text.
                            str &= BPDataGridView1.Rows(iRec).Cells("MR_Time").Value.ToString & sDelimiter
                            str &= BPDataGridView1.Rows(iRec).Cells("MR_Value1").Value.ToString & sDelimiter
                            str &= BPDataGridView1.Rows(iRec).Cells("MR_Value2").Value.ToString & sDelimiter
                            str &= BPDataGridView1.Rows(iRec).Cells("MR_Value3").Value.ToString & sDelimiter
                            ' Line breaks in the note become spaces so that each reading stays on
                            ' one line of the file. The note is quoted, its quotes doubled, so a
                            ' comma in it stays in the one field.
                            str &= Chr(34) & BPDataGridView1.Rows(iRec).Cells("MR_Note").Value.ToString.Trim.Replace(vbCrLf, " ").Replace(Chr(34), Chr(34) & Chr(34)) & Chr(34)
                            sExportData &= str & Environment.NewLine
                        Next
                    Else
                        sDelimiter = Chr(9)
                        '添加标题行
                        str = hUserID & sDelimiter & _
                              hUserName & sDelimiter & _
                              hDate & sDelimiter & _
                              hTime & sDelimiter & _
                              hSys & sDelimiter & _
                              hDia & sDelimiter & _
                              hPulse & sDelimiter & _
                              hNote
                        sExportData &= str & Environment.NewLine

                        '添加数据行
                        For iRec As Int16 = 0 To BPDataGridView1.RowCount - 1 Step 1
                            str = String.Empty
                            ' Each cell is written as ="value", and a tab also follows the note,
                            ' so every data row ends with a tab.
                            str &= "=" & Chr(34) & UserID & Chr(34) & sDelimiter
                            str &= "=" & Chr(34) & UserName & Chr(34) & sDelimiter
                            str &= "=" & Chr(34) & PublicFunction.DateFormat(DateTime2String_Date(DirectCast(BPDataGridView1.Rows(iRec).Cells("MR_Date").Value, Date)), MainForm.sDateFormat) & Chr(34) & sDelimiter
                            str &= "=" & Chr(34) & BPDataGridView1.Rows(iRec).Cells("MR_Time").Value.ToString & Chr(34) & sDelimiter
                            str &= "=" & Chr(34) & BPDataGridView1.Rows(iRec).Cells("MR_Value1").Value.ToString & Chr(34) & sDelimiter
                            str &= "=" & Chr(34) & BPDataGridView1.Rows(iRec).Cells("MR_Value2").Value.ToString & Chr(34) & sDelimiter
                            str &= "=" & Chr(34) & BPDataGridView1.Rows(iRec).Cells("MR_Value3").Value.ToString & Chr(34) & sDelimiter
                            ' Only CR LF pairs become spaces; a lone line feed stays in the note
                            ' text.
                            str &= "=" & Chr(34) & BPDataGridView1.Rows(iRec).Cells("MR_Note").Value.ToString.Trim.Replace(vbCrLf, " ") & Chr(34) & sDelimiter
                            sExportData &= str & Environment.NewLine
                        Next
                    End If

                    Try
                        '写数据
                        Using sw As New StreamWriter(sExFName, False, Encoding.Unicode, 512)
                            sw.Write(sExportData)
                        End Using
                        l_ExportStatus.Visible = True
                        l_ExportStatus.Text = MainForm.rm.GetString("Export_OK")
                    Catch ioEx As IOException
                        ' The low 16 bits of the exception's HRESULT are compared with 32; on a
                        ' match the failure text gets the extra Export_ErrMsg part in brackets.
                        If (System.Runtime.InteropServices.Marshal.GetHRForException(ioEx) And 65535) = 32 Then
                            l_ExportStatus.Visible = True
                            l_ExportStatus.Text = MainForm.rm.GetString("Export_Fail") & "( " & MainForm.rm.GetString("Export_ErrMsg") & " )"
                        Else
                            l_ExportStatus.Visible = True
                            l_ExportStatus.Text = MainForm.rm.GetString("Export_Fail")
                        End If
                    Catch ex As Exception
                        l_ExportStatus.Visible = True
                        l_ExportStatus.Text = MainForm.rm.GetString("Export_Fail")
                    End Try
                Else
                    l_ExportStatus.Visible = True
                    l_ExportStatus.Text = MainForm.rm.GetString("Export_Fail")
                End If
            Else
                l_ExportStatus.Visible = True
                l_ExportStatus.Text = MainForm.rm.GetString("Export_Fail")
            End If
        Catch
            l_ExportStatus.Visible = True
            l_ExportStatus.Text = MainForm.rm.GetString("Export_Fail")
        End Try
        ' Set after every export that gets past the reload, so the next MouseUp on the export
        ' button shows its normal image.
        bIsShowMessageBox = True
        PB_Export.Focus()
    End Sub

    ''' <summary>
    ''' The four mouse handlers swap pressed, hover and normal images; the export button uses the
    ''' AddNew image set.
    ''' </summary>
    Private Sub PB_Export_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PB_Export.MouseDown
        PB_Export.Image = Global.Teldalor.My.Resources.Button_AddNew_Enter
    End Sub

    Private Sub PB_Export_MouseEnter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PB_Export.MouseEnter
        PB_Export.Image = Global.Teldalor.My.Resources.Button_AddNew_Select
    End Sub

    Private Sub PB_Export_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PB_Export.MouseLeave
        PB_Export.Image = Global.Teldalor.My.Resources.Button_AddNew
    End Sub

    ''' <summary>
    ''' Same pattern as the query button: after a message or an export the flag is used up once and
    ''' the normal image shown; otherwise the hover image returns on release.
    ''' </summary>
    Private Sub PB_Export_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PB_Export.MouseUp
        If bIsShowMessageBox Then
            bIsShowMessageBox = False
            PB_Export.Image = Global.Teldalor.My.Resources.Button_AddNew
        Else
            PB_Export.Image = Global.Teldalor.My.Resources.Button_AddNew_Select
        End If
    End Sub

#End Region

End Class
