' Wraps a single ComboBox that fills the whole control and offers the chart grouping choices. Load
' and Invalidated both reset the combo box to position 0,0 and the control's full size, so it
' follows changes that invalidate the control. addBPChartGroupData binds a name/value table of
' three localized labels paired with grouping values, selects the first, and widens the drop-down
' to fit the labels.
Imports System.Data.OleDb
Public Class BPChartGroupComboBox

    Public Sub New()

        ' 此為設計工具所需的呼叫。
        InitializeComponent()

    End Sub

    Private Sub BPChartGroupComboBox_Invalidated(ByVal sender As Object, ByVal e As System.Windows.Forms.InvalidateEventArgs) Handles MyBase.Invalidated
        ComboBox1.Top = 0
        ComboBox1.Left = 0
        ComboBox1.Width = Me.Width
        ComboBox1.Height = Me.Height
    End Sub
    Private Sub BPChartGroupComboBox_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ComboBox1.Top = 0
        ComboBox1.Left = 0
        ComboBox1.Width = Me.Width
        ComboBox1.Height = Me.Height
    End Sub

    Public Sub addBPChartGroupData()
        ' Used only to measure label text for the drop-down width, then disposed.
        Dim grap As Graphics = Me.CreateGraphics()
        Dim dtGroup As New DataTable
        dtGroup.Columns.Add("name", GetType(String))
        dtGroup.Columns.Add("value", GetType(Integer))
        dtGroup.Rows.Add(MainForm.Default.rm.GetString("Date"), BPChartGroup.byDay)
        dtGroup.Rows.Add(MainForm.Default.rm.GetString("Time"), BPChartGroup.byTime)
        dtGroup.Rows.Add(MainForm.Default.rm.GetString("Week"), BPChartGroup.byWeekDay)

        ComboBox1.DataSource = dtGroup
        ComboBox1.DisplayMember = "name"
        ComboBox1.ValueMember = "value"
        ' Index 0 is the first row added, so the date grouping is selected by default.
        ComboBox1.SelectedIndex = 0

        ComboBox1.DropDownWidth = PublicFunction.getComboboxDropDownWidth(dtGroup, ComboBox1, grap, ComboBox1.DisplayMember)
        grap.Dispose()

    End Sub

    Friend Sub addChartGroupData()
        Throw New System.Exception("The method or operation is not implemented.")
    End Sub
End Class
