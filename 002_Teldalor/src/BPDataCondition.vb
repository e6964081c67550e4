' Provides a condition panel where the user picks a date range and a time-of-day range, with an
' extra group row in chart mode. Load formats and disables the pickers and sizes the group box
' from ConditionType. addComboBoxData then fills both combo boxes, wraps the label texts, and
' calls AdjustObject to line the rows up. The SelectionChangeCommitted handlers turn each combo
' choice into picker values or enable the pickers for manual entry. ConditionType must be set
' before Load and addComboBoxData run, since Load, addComboBoxData and AdjustObject all branch on
' it.
Imports Microsoft.VisualBasic
Imports System
Imports System.Collections.Generic

Public Class BPDataCondition
    Public Enum DataConditionType
        DataList = 0
        Chart = 1
        Report = 2
    End Enum

    Private Lang As String
    Private DCType As DataConditionType

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Mode of the panel; Chart adds the group combo row, and Report shows only the group label in
    ''' a taller box.
    ''' </summary>
    Public Property ConditionType() As DataConditionType
        Get
            Return DCType
        End Get
        Set(ByVal value As DataConditionType)
            DCType = value
        End Set
    End Property

    ''' <summary>
    ''' Keeps the group box five pixels narrower than the control on each side combined whenever the
    ''' control is redrawn.
    ''' </summary>
    Private Sub BPDataCondition_Invalidated(ByVal sender As Object, ByVal e As System.Windows.Forms.InvalidateEventArgs)
        GroupBox1.Width = Me.Width - 10
    End Sub

    Private Sub BPDataCondition_Load(ByVal sender As Object, ByVal e As EventArgs)
        DTP_BGFrom.Format = DateTimePickerFormat.Custom
        DTP_BGFrom.CustomFormat = MainForm.sDateFormat
        DTP_BGTo.Format = DateTimePickerFormat.Custom
        DTP_BGTo.CustomFormat = MainForm.sDateFormat
        DateTimePicker1.Format = DateTimePickerFormat.Custom
        DateTimePicker1.CustomFormat = MainForm.sTimeFormat
        DateTimePicker2.Format = DateTimePickerFormat.Custom
        DateTimePicker2.CustomFormat = MainForm.sTimeFormat
        DTP_BGFrom.Enabled = False
        DTP_BGTo.Enabled = False
        ' Starts on one month back to today, the same span the Month_1 row gives when
        ' addComboBoxData selects index 0.
        DTP_BGFrom.Value = DateAdd(DateInterval.Month, -1, Today)
        DTP_BGTo.Value = Today
        DateTimePicker1.Enabled = False
        DateTimePicker2.Enabled = False
        GroupBox1.Width = Me.Width - 10
        CB_TimeRange.SelectedValue = 1
        ' The base height fits two rows; Chart and Report grow it to 139 to make room for the
        ' third row.
        GroupBox1.Size = New Size(687, 115)
        If DCType = DataConditionType.Chart Then
            lb_Group.Visible = True
            BpChartGroupComboBox1.Visible = True
            GroupBox1.Size = New Size(687, 139)
        Else
            If DCType = DataConditionType.Report Then
                GroupBox1.Size = New Size(687, 139)
                lb_Group.Visible = True
                lb_Group.Text = MainForm.Default.rm.GetString("Condition_CharGroup")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds both lists from resource strings, so it must run after the resource manager on
    ''' MainForm is available; the Graphics object measures text for wrapping and drop-down widths
    ''' and is released at the end.
    ''' </summary>
    Public Sub addComboBoxData()
        lb_Date.Text = MainForm.Default.rm.GetString("Condition_Range")
        lb_Time.Text = MainForm.Default.rm.GetString("Condition_Range_Time")
        lb_Group.Text = MainForm.Default.rm.GetString("Condition_CharGroup")

        Dim g As Graphics
        g = Me.CreateGraphics()
        ' Each label is wrapped so its text fits in the space left of the combo box it labels.
        lb_Date.Text = PublicFunction.stringWrap(lb_Date, CB_DataRange.Location.X, g)
        lb_Time.Text = PublicFunction.stringWrap(lb_Time, CB_TimeRange.Location.X, g)
        lb_Group.Text = PublicFunction.stringWrap(lb_Group, BpChartGroupComboBox1.Location.X, g)

        Dim dt As DataTable = New DataTable
        dt.Columns.Add("name", GetType(String))
        dt.Columns.Add("value", GetType(Integer))

        ' The "value" column holds the DateRange members that
        ' CB_DataRange_SelectionChangeCommitted switches on, while "name" is the localized text
        ' shown.
        dt.Rows.Add(New Object() {PublicFunction.DateRange2Lang(1), PublicFunction.DateRange.Month_1})
        dt.Rows.Add(New Object() {PublicFunction.DateRange2Lang(2), PublicFunction.DateRange.Month_2})
        dt.Rows.Add(New Object() {PublicFunction.DateRange2Lang(3), PublicFunction.DateRange.halfyear})
        dt.Rows.Add(New Object() {PublicFunction.DateRange2Lang(4), PublicFunction.DateRange.year})
        dt.Rows.Add(New Object() {PublicFunction.DateRange2Lang(99), PublicFunction.DateRange.All})
        dt.Rows.Add(New Object() {PublicFunction.DateRange2Lang(100), PublicFunction.DateRange.Userdefine})
        CB_DataRange.DataSource = dt
        CB_DataRange.DisplayMember = "name"
        CB_DataRange.ValueMember = "value"
        CB_DataRange.SelectedIndex = 0

        Dim dt_Time As DataTable = New DataTable
        dt_Time.Columns.Add("name", GetType(String))
        dt_Time.Columns.Add("value", GetType(Integer))
        ' Values 0 to 3 match the row positions, which is why the time handler can switch on
        ' SelectedIndex instead of SelectedValue.
        dt_Time.Rows.Add(New Object() {MainForm.Default.rm.GetString("RAll"), 0})
        dt_Time.Rows.Add(New Object() {MainForm.Default.rm.GetString("Time_AM"), 1})
        dt_Time.Rows.Add(New Object() {MainForm.Default.rm.GetString("Time_PM"), 2})
        dt_Time.Rows.Add(New Object() {MainForm.Default.rm.GetString("UserDefine"), 3})

        CB_TimeRange.DataSource = dt_Time
        CB_TimeRange.DisplayMember = "name"
        CB_TimeRange.ValueMember = "value"
        CB_TimeRange.SelectedIndex = 0
        ' Setting the index raises no SelectionChangeCommitted either, so the time pickers are set
        ' here to the first row's full day.
        CB_TimeRange_SelectionChangeCommitted(CB_TimeRange, EventArgs.Empty)

        If DCType = DataConditionType.Chart Then
            BpChartGroupComboBox1.addBPChartGroupData()
        End If

        AdjustObject()
        ' Drop-down widths are measured after layout so each list is wide enough for its longest
        ' localized entry.
        CB_DataRange.DropDownWidth = PublicFunction.getComboboxDropDownWidth(dt, CB_DataRange, g, CB_DataRange.DisplayMember)
        CB_TimeRange.DropDownWidth = PublicFunction.getComboboxDropDownWidth(dt_Time, CB_TimeRange, g, CB_TimeRange.DisplayMember)
        g.Dispose()
    End Sub

    Private Sub CB_DataRange_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Visibility and enabled state are reset first, so leaving All or Userdefine restores the
        ' pickers before the new case applies.
        DTP_BGFrom.Visible = True
        Label4.Visible = True
        DTP_BGTo.Visible = True
        DTP_BGFrom.Enabled = False
        DTP_BGTo.Enabled = False
        ' The cases are the DateRange values stored in the "value" column of the data
        ' range table.
        Select Case CInt(CB_DataRange.SelectedValue)
            Case DateRange.Month_1
                ' DateAdd keeps the day of month where it can and clamps otherwise, so the 31st
                ' moved back one month into a 30-day month lands on the 30th.
                DTP_BGFrom.Value = DateAdd(DateInterval.Month, -1, Today)
                DTP_BGTo.Value = Today
            Case DateRange.Month_2 : DTP_BGFrom.Value = DateAdd(DateInterval.Month, -2, Today) : DTP_BGTo.Value = Today
            Case DateRange.halfyear : DTP_BGFrom.Value = DateAdd(DateInterval.Month, -6, Today) : DTP_BGTo.Value = Today
            Case DateRange.year : DTP_BGFrom.Value = DateAdd(DateInterval.Year, -1, Today) : DTP_BGTo.Value = Today
            Case DateRange.All : DTP_BGFrom.Visible = False : DTP_BGTo.Visible = False : Label4.Visible = False
            ' Userdefine keeps whatever dates the pickers already hold and only unlocks them for
            ' editing.
            Case DateRange.Userdefine : DTP_BGTo.Enabled = True : DTP_BGFrom.Enabled = True
        End Select
    End Sub

    Private Sub CB_TimeRange_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Both time pickers are locked again, so only the user-defined row leaves them editable.
        DateTimePicker1.Enabled = False
        DateTimePicker2.Enabled = False
        Select Case CB_TimeRange.SelectedIndex
            ' Only the time of day matters here, because both pickers show just the time format.
            ' The date part is never displayed; it is read in the invariant culture, since a
            ' culture with another calendar would give a year the pickers refuse.
            Case 0 : DateTimePicker1.Value = Convert.ToDateTime("2006/10/20 00:00", Globalization.CultureInfo.InvariantCulture) : DateTimePicker2.Value = Convert.ToDateTime("2006/10/20 23:59", Globalization.CultureInfo.InvariantCulture)
            Case 1 : DateTimePicker1.Value = Convert.ToDateTime("2006/10/20 00:00", Globalization.CultureInfo.InvariantCulture) : DateTimePicker2.Value = Convert.ToDateTime("2006/10/20 11:59", Globalization.CultureInfo.InvariantCulture)
            Case 2 : DateTimePicker1.Value = Convert.ToDateTime("2006/10/20 12:00", Globalization.CultureInfo.InvariantCulture) : DateTimePicker2.Value = Convert.ToDateTime("2006/10/20 23:59", Globalization.CultureInfo.InvariantCulture)
            ' Row 3 leaves the previous times in place and just lets the user change them.
            Case 3 : DateTimePicker1.Enabled = True : DateTimePicker2.Enabled = True
        End Select
    End Sub

    ''' <summary>
    ''' Returns the widest label; the list always holds at least two widths, so the last item after
    ''' sorting exists. lb_Group counts only in Chart mode.
    ''' </summary>
    Private Function selectLabelObjectMaxX() As Integer
        Dim lbSize = New List(Of Integer)

        lbSize.Add(Me.lb_Date.Size.Width)
        lbSize.Add(Me.lb_Time.Size.Width)
        If DCType = DataConditionType.Chart Then
            lbSize.Add(Me.lb_Group.Size.Width)
        End If
        lbSize.Sort()

        Return lbSize(lbSize.Count - 1)
    End Function

    ''' <summary>
    ''' Places every row from the widest label: each combo starts at the same X, followed by a
    ''' from-picker 12 pixels to its right, a separator label 5 pixels further, and the to-picker 5
    ''' pixels after that.
    ''' </summary>
    Protected Sub AdjustObject()
        Dim MaxWidth As Integer = 0

        MaxWidth = selectLabelObjectMaxX()

        ' The combo column never starts before X = 190. For example, label widths 120 and 150 give
        ' 155, which is raised to 190, while a 210-wide label gives 215.
        If MaxWidth + 5 < 190 Then
            MaxWidth = 190
        Else
            MaxWidth += 5
        End If

        If DCType = DataConditionType.Chart Then
            ' In chart mode the three rows sit 40 pixels apart at Y 22, 62 and 102; otherwise two
            ' rows sit 50 apart at Y 25 and 75.
            Me.lb_Date.Location = New Point(Me.lb_Date.Location.X, 22)
            Me.lb_Time.Location = New Point(Me.lb_Date.Location.X, Me.lb_Date.Location.Y + 40)
            Me.lb_Group.Location = New Point(Me.lb_Time.Location.X, Me.lb_Time.Location.Y + 40)
        Else
            Me.lb_Date.Location = New Point(Me.lb_Date.Location.X, 25)
            Me.lb_Time.Location = New Point(Me.lb_Date.Location.X, Me.lb_Date.Location.Y + 50)
        End If

        Me.CB_DataRange.Location = New Point(MaxWidth, Me.lb_Date.Location.Y)
        ' The one- and two-pixel Y offsets nudge the pickers and separator labels to line up with
        ' the combo box text.
        Me.DTP_BGFrom.Location = New Point(Me.CB_DataRange.Location.X + Me.CB_DataRange.Size.Width + 12, Me.CB_DataRange.Location.Y + 1)
        Me.Label4.Location = New Point(Me.DTP_BGFrom.Location.X + Me.DTP_BGFrom.Size.Width + 5, Me.CB_DataRange.Location.Y + 2)
        Me.DTP_BGTo.Location = New Point(Me.Label4.Location.X + Me.Label4.Size.Width + 5, Me.CB_DataRange.Location.Y + 1)

        Me.CB_TimeRange.Location = New Point(MaxWidth, Me.lb_Time.Location.Y)
        Me.DateTimePicker1.Location = New Point(Me.CB_TimeRange.Location.X + Me.CB_TimeRange.Size.Width + 12, Me.CB_TimeRange.Location.Y + 1)
        Me.Label3.Location = New Point(Me.DateTimePicker1.Location.X + Me.DateTimePicker1.Size.Width + 5, Me.CB_TimeRange.Location.Y + 2)
        Me.DateTimePicker2.Location = New Point(Me.Label3.Location.X + Me.Label3.Size.Width + 5, Me.CB_TimeRange.Location.Y + 1)
        ' The group combo is positioned in every mode, but it only sits on its own row when the
        ' chart layout has placed lb_Group there.
        Me.BpChartGroupComboBox1.Location = New Point(MaxWidth, Me.lb_Group.Location.Y)

    End Sub
End Class
