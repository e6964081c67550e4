''' <summary>
''' Wraps ComboBox1 as a slot picker that fills the whole control. addSlotData rebuilds a two-column
''' DataTable of slot labels and MeterSlotType values. When DBVersion is 111 or above, it picks the
''' slots from the SlotTypeShow bit mask; otherwise it uses a fixed set. It then binds the table to
''' ComboBox1. It reads Rows(0) of dt_SoftSetting, so that table must already hold a row.
''' </summary>
Public Class SlotComboBox
    Public Enum ComboBoxType
        Query = 0
        Edit = 1
    End Enum

    ''' <summary>
    ''' This handler and the Load handler both stretch ComboBox1 to the control's current size.
    ''' </summary>
    Private Sub SlotComboBox_Invalidated(ByVal sender As Object, ByVal e As System.Windows.Forms.InvalidateEventArgs)
        ComboBox1.Top = 0
        ComboBox1.Left = 0
        ComboBox1.Width = Me.Width
        ComboBox1.Height = Me.Height
    End Sub

    Private Sub SlotComboBox_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        ComboBox1.Top = 0
        ComboBox1.Left = 0
        ComboBox1.Width = Me.Width
        ComboBox1.Height = Me.Height
    End Sub

    Public Sub addSlotData(ByVal CBType As SlotComboBox.ComboBoxType)
        ' The binding is dropped first because Items cannot be cleared while a DataSource is set.
        Me.ComboBox1.DataSource = Nothing
        Me.ComboBox1.Items.Clear()
        Dim dt As New DataTable
        dt.Columns.Add("Display", GetType(String))
        dt.Columns.Add("value", GetType(Integer))

        If Convert.ToInt32(dt_SoftSetting.Rows(0)("DBVersion").ToString()) >= 111 Then ' add Bed time slot
            ' SlotTypeShow becomes a binary string read from its last character: bit 0 Gen, 1 AC,
            ' 2 PC, 4 Exercise, 5 BedTime, while bit 3 and higher bits add nothing. Example: 23 is
            ' 10111, giving Gen, AC, PC, Exercise in that order.
            Dim orderListSolt As String = Convert.ToString(Convert.ToInt32(dt_SoftSetting.Rows(0)("SlotTypeShow").ToString()), 2)
            Dim slotIndex As Integer = 0
            While orderListSolt.Length > 0
                If orderListSolt.Substring(orderListSolt.Length - 1, 1) = "1" Then
                    Select Case slotIndex
                        Case 0
                            dt.Rows.Add(MeterSlotType2Lang(0), MeterSlotType.Gen)
                        Case 1
                            dt.Rows.Add(MeterSlotType2Lang(1), MeterSlotType.AC)
                        Case 2
                            dt.Rows.Add(MeterSlotType2Lang(2), MeterSlotType.PC)
                        Case 4
                            dt.Rows.Add(MeterSlotType2Lang(4), MeterSlotType.Exercise)
                        Case 5
                            dt.Rows.Add(MeterSlotType2Lang(5), MeterSlotType.BedTime)
                    End Select
                End If
                orderListSolt = orderListSolt.Substring(0, orderListSolt.Length - 1)
                slotIndex += 1
            End While
        Else
            dt.Rows.Add(MeterSlotType2Lang(0), MeterSlotType.Gen)
            dt.Rows.Add(MeterSlotType2Lang(1), MeterSlotType.AC)
            dt.Rows.Add(MeterSlotType2Lang(2), MeterSlotType.PC)
        End If
        ' Only query mode gets the extra All entry, appended last.
        If CBType = SlotComboBox.ComboBoxType.Query Then
            dt.Rows.Add(MeterSlotType2Lang(99), MeterSlotType.All)
        End If
        Me.ComboBox1.DataSource = dt
        Me.ComboBox1.DisplayMember = "Display"
        Me.ComboBox1.ValueMember = "value"
        Me.ComboBox1.SelectedValue = CInt(MeterSlotType.Gen)

        'Set the width of the dropdown list of the combo box control.
        Dim g = Me.CreateGraphics()
        ' Width is computed by getComboboxDropDownWidth from the table, the combo box and a
        ' Graphics for this control, which is disposed right after.
        Me.ComboBox1.DropDownWidth = getComboboxDropDownWidth(dt, Me.ComboBox1, g)
        g.Dispose()
    End Sub

End Class
