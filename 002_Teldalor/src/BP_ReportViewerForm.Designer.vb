<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BP_ReportViewerForm
    Inherits System.Windows.Forms.Form

    'Form overrides Dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim ReportDataSource1 As Microsoft.Reporting.WinForms.ReportDataSource = New Microsoft.Reporting.WinForms.ReportDataSource()
        Dim ReportDataSource2 As Microsoft.Reporting.WinForms.ReportDataSource = New Microsoft.Reporting.WinForms.ReportDataSource()
        Me.DataResultBPBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.ImageBPBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.reportViewer1 = New Microsoft.Reporting.WinForms.ReportViewer()
        CType(Me.DataResultBPBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ImageBPBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'DataResultBPBindingSource
        '
        Me.DataResultBPBindingSource.DataMember = "DataResultBP"
        '
        'ImageBPBindingSource
        '
        Me.ImageBPBindingSource.DataMember = "ImageBP"
        '
        'reportViewer1
        '
        Me.reportViewer1.Dock = System.Windows.Forms.DockStyle.Fill
        ReportDataSource1.Name = "DataSet_BP_Result"
        ReportDataSource1.Value = Me.DataResultBPBindingSource
        ReportDataSource2.Name = "DataSet_BP_Image"
        ReportDataSource2.Value = Me.ImageBPBindingSource
        Me.reportViewer1.LocalReport.DataSources.Add(ReportDataSource1)
        Me.reportViewer1.LocalReport.DataSources.Add(ReportDataSource2)
        Me.reportViewer1.LocalReport.ReportEmbeddedResource = "Teldalor.Report.BPReport.rdlc"
        Me.reportViewer1.Location = New System.Drawing.Point(0, 0)
        Me.reportViewer1.Name = "reportViewer1"
        Me.reportViewer1.Size = New System.Drawing.Size(635, 552)
        Me.reportViewer1.TabIndex = 0
        '
        'BP_ReportViewerForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(635, 552)
        Me.Controls.Add(Me.reportViewer1)
        Me.Name = "BP_ReportViewerForm"
        Me.Text = "Report View"
        CType(Me.DataResultBPBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ImageBPBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Private reportViewer1 As Microsoft.Reporting.WinForms.ReportViewer
    Private DataResultBPBindingSource As System.Windows.Forms.BindingSource
    Private ImageBPBindingSource As System.Windows.Forms.BindingSource

End Class
