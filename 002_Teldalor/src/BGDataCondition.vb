Imports Microsoft.VisualBasic
Imports System
Imports System.Collections.Generic

''' <summary>
''' Filter panel for glucose (MP) readings: date range, meal slot and analyte, plus the chart
''' grouping on the chart and report screens. The host calls addComboBoxData to fill and lay out
''' the controls.
''' </summary>
Public Class BGDataCondition
    Public Enum DataConditionType
        DataList = 0
        Chart = 1
        Report = 2
    End Enum

    Private DCType As DataConditionType

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Set this before Load and addComboBoxData run, because both branch on it.
    ''' </summary>
    Public Property ConditionType() As DataConditionType
        Get
            Return DCType
        End Get
        Set(ByVal value As DataConditionType)
            DCType = value
        End Set
    End Property

    Private Sub BGDataCondition_Invalidated(ByVal sender As Object, ByVal e As System.Windows.Forms.InvalidateEventArgs)
        GroupBox1.Width = Me.Width - 10
    End Sub

    Private Sub BGDataCondition_Load(ByVal sender As Object, ByVal e As EventArgs)
        DTP_BGFrom.Format = DateTimePickerFormat.Custom
        DTP_BGFrom.CustomFormat = MainForm.sDateFormat
        DTP_BGTo.Format = DateTimePickerFormat.Custom
        DTP_BGTo.CustomFormat = MainForm.sDateFormat
        GroupBox1.Width = Me.Width - 10
    End Sub

    Public Sub addComboBoxData()
        lb_Date.Text = MainForm.Default.rm.GetString("Condition_Range")
        lb_Slot.Text = MainForm.Default.rm.GetString("AcPcGen")
        lb_Type.Text = MainForm.Default.rm.GetString("Parameter_Type")
        lb_Group.Text = MainForm.Default.rm.GetString("Condition_CharGroup")

        Dim g As Graphics = Me.CreateGraphics()

        Dim dt As DataTable = New DataTable
        dt.Columns.Add("name", GetType(String))
        dt.Columns.Add("value", GetType(Integer))
        dt.Rows.Add(New Object() {PublicFunction.DateRange2Lang(1), PublicFunction.DateRange.Month_1})
        dt.Rows.Add(New Object() {PublicFunction.DateRange2Lang(2), PublicFunction.DateRange.Month_2})
        dt.Rows.Add(New Object() {PublicFunction.DateRange2Lang(3), PublicFunction.DateRange.halfyear})
        dt.Rows.Add(New Object() {PublicFunction.DateRange2Lang(4), PublicFunction.DateRange.year})
        dt.Rows.Add(New Object() {PublicFunction.DateRange2Lang(99), PublicFunction.DateRange.All})
        dt.Rows.Add(New Object() {PublicFunction.DateRange2Lang(100), PublicFunction.DateRange.Userdefine})
        CB_Date_Range.DataSource = dt
        CB_Date_Range.DisplayMember = "name"
        CB_Date_Range.ValueMember = "value"
        CB_Date_Range.SelectedIndex = 0
        ' Setting the index in code raises no SelectionChangeCommitted, so the pickers are set here.
        CB_Date_Range_SelectionChangeCommitted(CB_Date_Range, EventArgs.Empty)

        SlotComboBox1.addSlotData(SlotComboBox.ComboBoxType.Query)

        ' One entry per analyte bit of SoftwareSetting.MPShow, valued 0..6 (MetergraphType). The
        ' callers build their "all" query from every entry but 99, which must therefore come last.
        Dim dt_Type As DataTable = New DataTable
        dt_Type.Columns.Add("name", GetType(String))
        dt_Type.Columns.Add("value", GetType(Integer))
        Dim sMask As String = Convert.ToString(Convert.ToInt32(dt_SoftSetting.Rows(0).Item("MPShow").ToString), 2)
        For i As Integer = 0 To sMask.Length - 1
            If sMask.Substring(sMask.Length - 1 - i, 1) = "1" Then
                Dim mm As GetDBData.Meter_Measure = PublicFunction.DB2LocalResource("MPShow", i)
                If mm.Name IsNot Nothing Then dt_Type.Rows.Add(New Object() {mm.Name, CInt(mm.measureType)})
            End If
        Next
        ' The chart and report screens look a unit up for the analyte, so only the list offers all.
        If DCType = DataConditionType.DataList Then
            dt_Type.Rows.Add(New Object() {MainForm.Default.rm.GetString("RAll"), 99})
        End If
        cb_MP_Type.DataSource = dt_Type
        cb_MP_Type.DisplayMember = "name"
        cb_MP_Type.ValueMember = "value"
        If dt_Type.Rows.Count > 0 Then cb_MP_Type.SelectedIndex = 0

        If DCType <> DataConditionType.DataList Then
            ChartGroupComboBox1.addBPChartGroupData()
        End If
        lb_Group.Visible = DCType <> DataConditionType.DataList
        ChartGroupComboBox1.Visible = DCType <> DataConditionType.DataList

        ' This must run after the label texts are set, since their AutoSize widths decide the column.
        AdjustObject()
        CB_Date_Range.DropDownWidth = PublicFunction.getComboboxDropDownWidth(dt, CB_Date_Range, g, CB_Date_Range.DisplayMember)
        cb_MP_Type.DropDownWidth = PublicFunction.getComboboxDropDownWidth(dt_Type, cb_MP_Type, g, cb_MP_Type.DisplayMember)
    End Sub

    Private Sub CB_Date_Range_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs)
        DTP_BGFrom.Visible = True
        Label3.Visible = True
        DTP_BGTo.Visible = True
        DTP_BGFrom.Enabled = False
        DTP_BGTo.Enabled = False
        Select Case CInt(CB_Date_Range.SelectedValue)
            Case DateRange.Month_1 : DTP_BGFrom.Value = DateAdd(DateInterval.Month, -1, Today) : DTP_BGTo.Value = Today
            Case DateRange.Month_2 : DTP_BGFrom.Value = DateAdd(DateInterval.Month, -2, Today) : DTP_BGTo.Value = Today
            Case DateRange.halfyear : DTP_BGFrom.Value = DateAdd(DateInterval.Month, -6, Today) : DTP_BGTo.Value = Today
            Case DateRange.year : DTP_BGFrom.Value = DateAdd(DateInterval.Year, -1, Today) : DTP_BGTo.Value = Today
            ' Hidden pickers keep their last dates.
            Case DateRange.All : DTP_BGFrom.Visible = False : DTP_BGTo.Visible = False : Label3.Visible = False
            Case DateRange.Userdefine : DTP_BGTo.Enabled = True : DTP_BGFrom.Enabled = True
        End Select
    End Sub

    ''' <summary>
    ''' Row 1 holds the date range, row 2 the slot and the analyte, row 3 (chart and report) the
    ''' grouping. The control column starts 5 pixels right of the widest row label, at least at 100.
    ''' </summary>
    Protected Sub AdjustObject()
        Dim lbSize = New List(Of Integer)
        lbSize.Add(Me.lb_Date.Size.Width)
        lbSize.Add(Me.lb_Slot.Size.Width)
        If DCType <> DataConditionType.DataList Then lbSize.Add(Me.lb_Group.Size.Width)
        Dim MaxWidth As Integer = Math.Max(lbSize.Max() + 5, 100)

        Me.lb_Date.Location = New Point(6, 20)
        Me.lb_Slot.Location = New Point(6, Me.lb_Date.Location.Y + 33)
        Me.lb_Group.Location = New Point(6, Me.lb_Slot.Location.Y + 33)

        Me.CB_Date_Range.Location = New Point(MaxWidth, Me.lb_Date.Location.Y - 3)
        Me.DTP_BGFrom.Location = New Point(Me.CB_Date_Range.Location.X + Me.CB_Date_Range.Size.Width + 12, Me.CB_Date_Range.Location.Y)
        Me.Label3.Location = New Point(Me.DTP_BGFrom.Location.X + Me.DTP_BGFrom.Size.Width + 5, Me.CB_Date_Range.Location.Y + 3)
        Me.DTP_BGTo.Location = New Point(Me.Label3.Location.X + Me.Label3.Size.Width + 5, Me.CB_Date_Range.Location.Y)

        Me.SlotComboBox1.Location = New Point(MaxWidth, Me.lb_Slot.Location.Y - 3)
        Me.lb_Type.Location = New Point(Me.SlotComboBox1.Location.X + Me.SlotComboBox1.Size.Width + 12, Me.lb_Slot.Location.Y)
        Me.cb_MP_Type.Location = New Point(Me.lb_Type.Location.X + Me.lb_Type.Size.Width + 5, Me.lb_Slot.Location.Y - 3)

        Me.ChartGroupComboBox1.Location = New Point(MaxWidth, Me.lb_Group.Location.Y - 3)

        If DCType = DataConditionType.DataList Then
            GroupBox1.Height = Me.lb_Slot.Location.Y + 35
        Else
            GroupBox1.Height = Me.lb_Group.Location.Y + 35
        End If
    End Sub
End Class
