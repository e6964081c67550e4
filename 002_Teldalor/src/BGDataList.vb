''' <summary>
''' Shows the current user's measurement records in a grid and exports that grid to a delimited text
''' file. The records are filtered by the date range, measurement type and slot chosen in the
''' embedded condition control. Apply_Data is the one path that checks the range, rebuilds the
''' columns, builds the where-clause and fills the rows. Load, the query button, the edit
''' double-click and export all call it. Export reuses the localized header texts that Apply_Data
''' caches in fields, so it runs Apply_Data first. A shared flag tells the button mouse-up handlers
''' to show the plain image rather than the hover image after a dialog or an export.
''' </summary>
Public Class BGDataList
    ''' <summary>
    ''' Path typed in the Export dialog, replaced on every export.
    ''' </summary>
    Private sExFName As String = ""
    ''' <summary>
    ''' Chosen again on each export from the file extension, so the starting value is overwritten
    ''' before any use.
    ''' </summary>
    Private sDelimiter As String = vbTab
    ''' <summary>
    ''' Set when a message box was shown or an export finished. The next mouse-up on either button
    ''' clears it and shows the plain image instead of the hover image.
    ''' </summary>
    Private bIsShowMessageBox As Boolean
    ''' <summary>
    ''' Read once in the constructor and written at the start of every exported line.
    ''' </summary>
    Private UserID As String = ""
    Private UserName As String = ""
    ''' <summary>
    ''' Header texts filled by Apply_Data. hUserID and hUserName only appear in the export header,
    ''' because the grid has no user columns.
    ''' </summary>
    Private hUserID As String
    Private hUserName As String
    Private hDate As String
    Private hTime As String
    Private hParasType As String
    Private hValue As String
    Private hValue2 As String
    Private hSlot As String
    Private hNote As String

    ''' <summary>
    ''' Takes UserID and UserName from the current profile row at construction, so a later profile
    ''' change is not seen by this instance.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        UserID = dr_Now_UserProfile.Item("UserID").ToString
        UserName = dr_Now_UserProfile.Item("UserName").ToString
    End Sub
    ''' <summary>
    ''' The combo boxes are filled before Apply_Data because the query reads their SelectedValue.
    ''' </summary>
    Private Sub BGDataList_Load(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.BgDataCondition1.addComboBoxData()
        Me.Apply_Data(True)
        Me.l_ExportStatus.Visible = False
        setToolTip()
    End Sub
    Private Sub setToolTip()
        Me.TT_BGDataList.SetToolTip(Me.PB_OK, MainForm.Default.rm.GetString("Button_Query"))
        Me.TT_BGDataList.SetToolTip(Me.PB_Export, MainForm.Default.rm.GetString("Button_Export"))
    End Sub
    ''' <summary>
    ''' Returns False only when the date check fails, after showing the message and setting the
    ''' flag. Otherwise it returns True, even when no rows come back. bShow only sets the grid's
    ''' visibility.
    ''' </summary>
    Private Function Apply_Data(ByVal bShow As Boolean) As Boolean
        bIsShowMessageBox = False
        Me.Focus()
        Me.BGDataGridView1.Rows.Clear()

        ' The From/To check is skipped when the range is All, because those pickers then take no
        ' part in the query.
        If Convert.ToInt16(Me.BgDataCondition1.CB_Date_Range.SelectedValue) <> DateRange.All Then
            If checkTimeRange(Me.BgDataCondition1.DTP_BGFrom.Value.Date, Me.BgDataCondition1.DTP_BGTo.Value.Date) = False Then
                MessageBox.Show(MainForm.Default.rm.GetString("DateRangeWrong"), MainForm.APP_Title)
                bIsShowMessageBox = True
                Return False
            End If
        End If

        Me.Cursor = Cursors.WaitCursor

        ' Columns are removed and added again on each call, so their headers follow the current
        ' resource strings.
        Me.BGDataGridView1.Rows.Clear()
        Me.BGDataGridView1.Columns.Clear()
        BGDataGridView1.Visible = bShow

        Dim DTFrom As DateTime = Me.BgDataCondition1.DTP_BGFrom.Value.Date
        Dim DTTo As DateTime = Me.BgDataCondition1.DTP_BGTo.Value.Date
        Dim SelectSlot As Integer = Convert.ToInt32(Me.BgDataCondition1.SlotComboBox1.ComboBox1.SelectedValue)

        ' Cached in fields so the export header uses the same texts as the grid.
        hUserID = MainForm.Default.rm.GetString("UserProfile_UserID")
        hUserName = MainForm.Default.rm.GetString("UserName")
        hDate = MainForm.Default.rm.GetString("Date")
        hTime = MainForm.Default.rm.GetString("Time")
        hParasType = MainForm.Default.rm.GetString("Parameter_Type")
        hValue = MainForm.Default.rm.GetString("DownLoad_DataGridView_Value")
        hValue2 = MainForm.Default.rm.GetString("MPShow_HCT")
        hSlot = MainForm.Default.rm.GetString("AcPcGen")
        hNote = MainForm.Default.rm.GetString("Note")

        Me.BGDataGridView1.Columns.Add("MR_Date", hDate)
        Me.BGDataGridView1.Columns.Add("MR_Time", hTime)
        Me.BGDataGridView1.Columns.Add("MR_ParameterType", hParasType)
        Me.BGDataGridView1.Columns.Add("MR_Value1", hValue)
        Me.BGDataGridView1.Columns.Add("MR_Value2", hValue2)
        Me.BGDataGridView1.Columns.Add("slot", hSlot)
        ' The hidden column keeps the raw PMeterSlotType number next to the localized slot text.
        ' The row handed to the edit form therefore carries both.
        Me.BGDataGridView1.Columns.Add("slotVlue", "")
        Me.BGDataGridView1.Columns("slotVlue").Visible = False
        Me.BGDataGridView1.Columns.Add("MR_Note", hNote)
        ' FillWeight is relative, not in pixels: only the ratios between columns count. In the
        ' SLang 14/17 branch every column gets 12.5, which gives them equal shares.
        Me.BGDataGridView1.Columns("MR_Date").FillWeight = 100
        Me.BGDataGridView1.Columns("MR_Time").FillWeight = 100
        Me.BGDataGridView1.Columns("MR_ParameterType").FillWeight = 120
        Me.BGDataGridView1.Columns("MR_Value1").FillWeight = 110
        Me.BGDataGridView1.Columns("MR_Value2").FillWeight = 70
        Me.BGDataGridView1.Columns("slot").FillWeight = 100
        Me.BGDataGridView1.Columns("slotVlue").FillWeight = 100
        Me.BGDataGridView1.Columns("MR_Note").FillWeight = 100

        ' Some SLang values override part of the default weights. Other values keep the defaults
        ' above.
        If My.Settings.Default.SLang = 3 Then
            Me.BGDataGridView1.Columns("MR_ParameterType").FillWeight = 100
            Me.BGDataGridView1.Columns("MR_Value1").FillWeight = 100
            Me.BGDataGridView1.Columns("MR_Value2").FillWeight = 100
        ElseIf My.Settings.Default.SLang = 20 Then
            Me.BGDataGridView1.Columns("MR_Date").FillWeight = 100
            Me.BGDataGridView1.Columns("MR_Time").FillWeight = 95
            Me.BGDataGridView1.Columns("MR_ParameterType").FillWeight = 100
            Me.BGDataGridView1.Columns("MR_Value1").FillWeight = 100
            Me.BGDataGridView1.Columns("MR_Value2").FillWeight = 70
            Me.BGDataGridView1.Columns("slot").FillWeight = 135
        ElseIf My.Settings.Default.SLang = 14 OrElse My.Settings.Default.SLang = 17 Then
            Me.BGDataGridView1.Columns("MR_Date").FillWeight = 12.5
            Me.BGDataGridView1.Columns("MR_Time").FillWeight = 12.5
            Me.BGDataGridView1.Columns("MR_ParameterType").FillWeight = 12.5
            Me.BGDataGridView1.Columns("MR_Value1").FillWeight = 12.5
            Me.BGDataGridView1.Columns("MR_Value2").FillWeight = 12.5
            Me.BGDataGridView1.Columns("slot").FillWeight = 12.5
            Me.BGDataGridView1.Columns("slotVlue").FillWeight = 12.5
            Me.BGDataGridView1.Columns("MR_Note").FillWeight = 12.5
        End If

        ' The cell holds a DateTime, and this format only changes how it is displayed.
        Me.BGDataGridView1.Columns("MR_Date").DefaultCellStyle.Format = MainForm.sDateFormat
        ' The where-clause is built by string concatenation. It is limited to the profile's UserNo
        ' and to PParasType 3 or 0.
        Dim command_1 As String = " where UserNo = " & dr_Now_UserProfile.Item("UserNo").ToString & " and (PParasType = 3 or PParasType = 0)"
        Dim dt_Glucose As System.Data.DataTable

        ' A type value of 99 means every type. Any other value adds a single PParasSubType match,
        ' converted by DB_MP_Convert2_DLL.
        If Convert.ToInt16(Me.BgDataCondition1.cb_MP_Type.SelectedValue) <> 99 Then
            command_1 &= " and PParasSubType = " & DB_MP_Convert2_DLL(Convert.ToInt16(Me.BgDataCondition1.cb_MP_Type.SelectedValue))
        Else
            ' The 99 item is skipped and the other items are ORed. For example, items 1, 2, 99 in
            ' that order give " and (PParasSubType = c(1) or PParasSubType = c(2)) ", where c is
            ' DB_MP_Convert2_DLL.
            command_1 &= " and ("
            For i As Integer = 0 To Me.BgDataCondition1.cb_MP_Type.Items.Count - 1
                Dim DRV As DataRowView = Me.BgDataCondition1.cb_MP_Type.Items.Item(i)
                If DRV.Row.ItemArray(1).ToString <> "99" Then
                    If i <> 0 Then
                        command_1 &= " or "
                    End If
                    command_1 &= "PParasSubType = " & DB_MP_Convert2_DLL(Convert.ToInt16(DRV.Row.ItemArray(1).ToString))
                End If
            Next
            command_1 &= ") "
        End If

        ' Both ends are inclusive. The dates are compared as strings in the form
        ' DateTime2String_Date produces.
        If Convert.ToInt16(Me.BgDataCondition1.CB_Date_Range.SelectedValue) <> DateRange.All Then
            command_1 &= " and MDate >= '" & DateTime2String_Date(DTFrom) & "' and MDate <= '" & DateTime2String_Date(DTTo) & "'"
        End If
        ' Same pattern as the type filter, with the raw slot numbers used directly and the 99 item
        ' skipped.
        If SelectSlot <> MeterSlotType.All Then
            command_1 &= " and PMeterSlotType = " & Convert.ToInt32(Me.BgDataCondition1.SlotComboBox1.ComboBox1.SelectedValue)
        Else
            command_1 &= " and ("
            For i As Integer = 0 To Me.BgDataCondition1.SlotComboBox1.ComboBox1.Items.Count - 1
                Dim DRV As DataRowView = Me.BgDataCondition1.SlotComboBox1.ComboBox1.Items.Item(i)
                If DRV.Row.ItemArray(1).ToString <> "99" Then
                    If i <> 0 Then
                        command_1 &= " or "
                    End If
                    command_1 &= "PMeterSlotType = " & DRV.Row.ItemArray(1).ToString
                End If
            Next
            command_1 &= ") "
        End If
        ' QC slot records are excluded whatever slot is chosen.
        command_1 &= " and PMeterSlotType != " & MeterSlotType.QC
        ' Newest date first, then newest time within a date.
        command_1 &= " Order by MDate Desc,MTime Desc"

        dt_Glucose = findData_MResult(command_1)

        ' When findData_MResult returns Nothing, the grid keeps its columns and shows no rows.
        If dt_Glucose IsNot Nothing Then

            Dim MeasDate As DateTime
            Dim MeasTime As String
            Dim strParasType As String
            Dim strValue As String
            Dim strValue2 As String
            Dim strSlotType As String
            Dim strNote As String

            For Each dr As DataRow In dt_Glucose.Rows
                ' Reset for each row, so a status that matches no branch below gives empty text
                ' rather than the previous row's value.
                MeasTime = String.Empty
                strParasType = String.Empty
                strValue = String.Empty
                strValue2 = String.Empty
                strSlotType = String.Empty
                strNote = String.Empty

                MeasDate = string2DateTime_Date(dr.Item("MDate").ToString)
                MeasTime = TimeFormat(dr.Item("MTime").ToString, MainForm.sTimeFormat)
                strParasType = getParasTypeName(Convert.ToInt16(dr.Item("PParasType")), Convert.ToInt16(dr.Item("PParasSubType")))
                ' A normal status is formatted by MP_Value. A low or high status shows the
                ' localized low/Hi word instead of a number.
                If Convert.ToInt16(dr.Item("PMeasuredStatus")) = EnumPMeasuredStatus.normal Then
                    strValue = MP_Value(dr.Item("MeterNo").ToString, dr.Item("PParasSubType").ToString, dr.Item("PValue1"), CType(Convert.ToInt16(dr.Item("PParasType").ToString), ParasType))
                ElseIf Convert.ToInt16(dr.Item("PMeasuredStatus")) = EnumPMeasuredStatus.underLow Then
                    strValue = MainForm.Default.rm.GetString("Meter_display_low")
                ElseIf Convert.ToInt16(dr.Item("PMeasuredStatus")) = EnumPMeasuredStatus.overHi Then
                    strValue = MainForm.Default.rm.GetString("Meter_display_Hi")
                End If
                If Convert.ToInt16(dr.Item("SMeasuredStatus")) = EnumSMeasuredStatus.normal Then
                    ' The secondary value uses SMPType and SValue1 but still takes the primary
                    ' PParasType for formatting.
                    strValue2 = MP_Value(dr.Item("MeterNo").ToString, dr.Item("SMPType").ToString, dr.Item("SValue1"), CType(Convert.ToInt16(dr.Item("PParasType").ToString), ParasType))
                ElseIf Convert.ToInt16(dr.Item("SMeasuredStatus")) = EnumSMeasuredStatus.underLow Then
                    strValue2 = MainForm.Default.rm.GetString("Meter_display_low")
                ElseIf Convert.ToInt16(dr.Item("SMeasuredStatus")) = EnumSMeasuredStatus.overHi Then
                    strValue2 = MainForm.Default.rm.GetString("Meter_display_Hi")
                Else
                    strValue2 = String.Empty
                End If
                strSlotType = MeterSlotType2Lang(Convert.ToInt16(dr.Item("PMeterSlotType")))
                strNote = dr.Item("Note").ToString

                ' QC rows are skipped again here as well as in the query.
                If Convert.ToInt16(dr.Item("PMeterSlotType")) <> MeterSlotType.QC Then
                    BGDataGridView1.Rows.Add(MeasDate, MeasTime, strParasType, strValue, strValue2, strSlotType, dr.Item("PMeterSlotType").ToString, strNote)
                    ' AutoNo in the row Tag identifies the stored record for the edit form. Fixed
                    ' row height keeps rows uniform.
                    BGDataGridView1.Rows(BGDataGridView1.Rows.Count - 1).Tag = dr.Item("AutoNo").ToString
                    BGDataGridView1.Rows(BGDataGridView1.Rows.Count - 1).Resizable = DataGridViewTriState.False
                End If

            Next
        End If

        ' Only the normal path restores the cursor. The early return happens before WaitCursor is
        ' set, so there is nothing to restore there.
        Me.Cursor = Cursors.Default


        Return True
    End Function

    ''' <summary>
    ''' A RowIndex of -1 is the header row, so no editor opens for it.
    ''' </summary>
    Private Sub BGDataGridView1_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs)
        If e.RowIndex >= 0 Then
            Dim bgef As New BGResultEditForm(BGDataGridView1.Rows(e.RowIndex))
            bgef.ShowDialog()
        End If
        ' Reloads after every double-click, including header clicks and a cancelled editor, so
        ' edits show at once.
        Me.Apply_Data(True)
    End Sub


    ''' <summary>
    ''' The OK button swaps images for hover, press, release and leave.
    ''' </summary>
    Private Sub PB_OK_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.PB_OK.Image = My.Resources.Button_OK_Select
    End Sub

    Private Sub PB_OK_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Me.PB_OK.Image = My.Resources.Button_OK_Enter
    End Sub

    ''' <summary>
    ''' After a message box the pointer may no longer be over the button, so the plain image is
    ''' shown once and the flag is cleared.
    ''' </summary>
    Private Sub PB_OK_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If Me.bIsShowMessageBox = True Then
            bIsShowMessageBox = False
            Me.PB_OK.Image = My.Resources.Button_OK
        Else
            Me.PB_OK.Image = My.Resources.Button_OK_Select
        End If
    End Sub

    Private Sub PB_OK_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.PB_OK.Image = My.Resources.Button_OK
    End Sub

    ''' <summary>
    ''' Focus moves into the condition panel before querying and comes back to the button afterward.
    ''' The old export status is hidden.
    ''' </summary>
    Private Sub PB_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.BgDataCondition1.Label3.Focus()
        Me.l_ExportStatus.Visible = False
        Apply_Data(True)
        PB_OK.Focus()
    End Sub

    ''' <summary>
    ''' Export writes the grid exactly as Apply_Data rebuilt it, one line per visible row, after a
    ''' header line.
    ''' </summary>
    Private Sub PB_Export_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.BgDataCondition1.Label3.Focus()
        Dim sTitle As String = String.Empty
        Dim sData As String = String.Empty
        Try
            ' Queries again with the grid hidden. If the date check fails, the method returns
            ' before any export status is shown.
            If Me.Apply_Data(False) = False Then
                Exit Sub
            End If

            ' Cancelling the dialog shows Export_Fail.
            Dim Exdlg As New Export
            If Exdlg.ShowDialog = DialogResult.OK Then
                sExFName = Exdlg.tb_Path.Text
                Dim bIsCsv As Boolean

                ' Only paths ending in lowercase ".csv" or ".txt" are accepted. Any other path,
                ' including an empty one, gets Export_Fail.
                bIsCsv = sExFName.EndsWith(".csv")
                If sExFName <> String.Empty AndAlso sExFName.Substring(sExFName.Length - 4, 4) = ".csv" OrElse sExFName <> String.Empty AndAlso sExFName.Substring(sExFName.Length - 4, 4) = ".txt" Then
                    ' .csv files get a tab delimiter and .txt files get a comma.
                    If bIsCsv Then
                        sDelimiter = vbTab
                    Else
                        sDelimiter = ","
                    End If
                    ' Header order matches the data fields below: user ID, user name, date, time,
                    ' type, value, second value, slot, note.
                    sData = hUserID & sDelimiter & hUserName & sDelimiter & hDate & sDelimiter & hTime & sDelimiter & hParasType & sDelimiter & hValue & sDelimiter & hValue2 & sDelimiter & hSlot & sDelimiter & hNote
                    sTitle = sTitle & sData & Environment.NewLine
                    ' Each data line has nine fields, for example
                    ' "ID<d>Name<d>date<d>time<d>type<d>value<d>value2<d>slot<d>note". The text
                    ' fields are trimmed.
                    For i As Short = 0 To Me.BGDataGridView1.RowCount - 1
                        sData = String.Empty

                        sData &= UserID & sDelimiter
                        sData &= UserName & sDelimiter
                        ' The grid's DateTime is turned back into the stored date string and then
                        ' formatted with sDateFormat, matching the grid display.
                        sData &= PublicFunction.DateFormat(PublicFunction.DateTime2String_Date(CDate(BGDataGridView1.Rows(i).Cells("MR_Date").Value)), MainForm.sDateFormat) & sDelimiter
                        sData &= BGDataGridView1.Rows(i).Cells("MR_Time").Value.ToString & sDelimiter

                        sData &= BGDataGridView1.Rows(i).Cells("MR_ParameterType").Value.ToString.Trim & sDelimiter
                        sData &= BGDataGridView1.Rows(i).Cells("MR_Value1").Value.ToString.Trim & sDelimiter
                        sData &= BGDataGridView1.Rows(i).Cells("MR_Value2").Value.ToString.Trim & sDelimiter
                        sData &= BGDataGridView1.Rows(i).Cells("slot").Value.ToString.Trim & sDelimiter

                        ' Only CRLF is replaced, so a lone CR or LF would still split the record.
                        ' The note is the last field and has no delimiter after it. In the
                        ' comma-delimited .txt it is quoted, its quotes doubled, so a comma in it
                        ' stays in the one field.
                        Dim sNote As String = BGDataGridView1.Rows(i).Cells("MR_Note").Value.ToString.Trim.Replace(vbCrLf, " ")
                        ' In .txt an empty note becomes two quote characters, so the empty check
                        ' below only drops empty notes in .csv.
                        If Not bIsCsv Then sNote = Chr(34) & sNote.Replace(Chr(34), Chr(34) & Chr(34)) & Chr(34)
                        If sNote <> String.Empty Then
                            sData &= sNote
                        End If

                        sTitle = sTitle & sData & Environment.NewLine
                    Next

                    Try
                        ' Writes the whole text in one call as UTF-16 with a byte-order mark,
                        ' overwriting any existing file.
                        Using wFile As New System.IO.StreamWriter(sExFName, False, System.Text.Encoding.Unicode, 512)
                            wFile.Write(sTitle)
                        End Using
                        l_ExportStatus.Visible = True
                        l_ExportStatus.Text = MainForm.Default.rm.GetString("Export_OK")
                    Catch ex As System.IO.IOException
                        ' 檔案被佔用時.
                        If (System.Runtime.InteropServices.Marshal.GetHRForException(ex) And 65535) = 32 Then
                            l_ExportStatus.Visible = True
                            l_ExportStatus.Text = MainForm.Default.rm.GetString("Export_Fail") & "( " & MainForm.Default.rm.GetString("Export_ErrMsg") & " )"
                        Else
                            l_ExportStatus.Visible = True
                            l_ExportStatus.Text = MainForm.Default.rm.GetString("Export_Fail")
                        End If
                    Catch e1 As Exception
                        l_ExportStatus.Visible = True
                        l_ExportStatus.Text = MainForm.Default.rm.GetString("Export_Fail")
                    End Try
                Else
                    ' The path did not end in .csv or .txt.
                    l_ExportStatus.Visible = True
                    l_ExportStatus.Text = MainForm.Default.rm.GetString("Export_Fail")
                End If
            Else
                l_ExportStatus.Visible = True
                l_ExportStatus.Text = MainForm.Default.rm.GetString("Export_Fail")
            End If

        Catch
            ' Catches anything else in this method, including exceptions from Apply_Data or the
            ' dialog.
            l_ExportStatus.Visible = True
            l_ExportStatus.Text = MainForm.Default.rm.GetString("Export_Fail")
        End Try
        ' After the export, the next mouse-up on the export button shows the plain image.
        bIsShowMessageBox = True
        PB_Export.Focus()
    End Sub

    ''' <summary>
    ''' The export button uses the AddNew image set for its press, hover and leave states.
    ''' </summary>
    Private Sub PB_Export_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        PB_Export.Image = My.Resources.Button_AddNew_Enter
    End Sub

    Private Sub PB_Export_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs)
        PB_Export.Image = My.Resources.Button_AddNew_Select
    End Sub

    Private Sub PB_Export_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs)
        PB_Export.Image = My.Resources.Button_AddNew
    End Sub

    ''' <summary>
    ''' Same flag handling as the OK button's mouse-up.
    ''' </summary>
    Private Sub PB_Export_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If Me.bIsShowMessageBox = True Then
            bIsShowMessageBox = False
            Me.PB_Export.Image = My.Resources.Button_AddNew
        Else
            Me.PB_Export.Image = My.Resources.Button_AddNew_Select
        End If
    End Sub

End Class
