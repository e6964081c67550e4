Imports Microsoft.Reporting.WinForms

Public Class BP_ReportViewerForm
    Private dt As DataTable = New DataTable

    Private _dsResult As DataSet = New DataSet

    ''' <summary>
    ''' dt_BP is the one-row header table BPPrintReport builds (profile, targets, statistics and
    ''' captions); imageDS holds the ImageBP and DataResultBP tables. Both are only stored here and
    ''' read when LoadData runs.
    ''' </summary>
    Public Sub New(ByVal dt_BP As DataTable, ByVal imageDS As DataSet)
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.Text = MainForm.Default.rm.GetString("BP") & " " & MainForm.Default.rm.GetString("Report")

        dt = dt_BP

        _dsResult = imageDS
    End Sub

    Private Sub BP_ReportViewerForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' LoadData has already set the parameters and data, so this only renders them again.
        reportViewer1.RefreshReport()
    End Sub

    ''' <summary>
    ''' Every column of the header table becomes a report parameter of the same name (S_AVG1,
    ''' Sys_LTraget, TPulse ...), so a column BPPrintReport adds reaches the report without a change
    ''' here. As in the sibling forms, each row sets the same parameters again and the last row wins.
    ''' </summary>
    Public Sub LoadData()

        For Each Row As DataRow In dt.Rows
            Dim parameters As New List(Of ReportParameter)
            For Each Column As DataColumn In dt.Columns
                parameters.Add(New ReportParameter(Column.ColumnName, Row.Item(Column).ToString))
            Next
            Me.reportViewer1.LocalReport.SetParameters(parameters.ToArray())
        Next

        ' The designer fixed the DataMember of each binding source ("ImageBP" and "DataResultBP"),
        ' so imageDS must hold tables with exactly those names.
        Me.ImageBPBindingSource.DataSource = Me._dsResult
        Me.DataResultBPBindingSource.DataSource = Me._dsResult

        ' Parameters and bindings are only picked up on refresh, so this comes after they are set.
        reportViewer1.RefreshReport()
    End Sub
End Class
