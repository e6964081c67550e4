<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BPDataList
    Inherits System.Windows.Forms.UserControl

    'UserControl 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents BpDataCondition1 As Teldalor.BPDataCondition
    Friend WithEvents BPDataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents TT_BPDataList As System.Windows.Forms.ToolTip

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.BPDataGridView1 = New System.Windows.Forms.DataGridView()
        Me.TT_BPDataList = New System.Windows.Forms.ToolTip(Me.components)
        Me.l_ExportStatus = New System.Windows.Forms.Label()
        Me.PB_Export = New System.Windows.Forms.PictureBox()
        Me.PB_OK = New System.Windows.Forms.PictureBox()
        Me.BpDataCondition1 = New Teldalor.BPDataCondition()
        CType(Me.BPDataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PB_Export, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PB_OK, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'BPDataGridView1
        '
        Me.BPDataGridView1.AllowUserToAddRows = False
        Me.BPDataGridView1.AllowUserToDeleteRows = False
        Me.BPDataGridView1.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.BPDataGridView1.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.BPDataGridView1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.BPDataGridView1.CellBorderStyle = System.Windows.Forms.DataGridViewCellBorderStyle.SingleVertical
        Me.BPDataGridView1.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.Sunken
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.BPDataGridView1.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.BPDataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.BPDataGridView1.Location = New System.Drawing.Point(17, 129)
        Me.BPDataGridView1.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.BPDataGridView1.MultiSelect = False
        Me.BPDataGridView1.Name = "BPDataGridView1"
        Me.BPDataGridView1.ReadOnly = True
        Me.BPDataGridView1.RowHeadersVisible = False
        Me.BPDataGridView1.RowTemplate.Height = 24
        Me.BPDataGridView1.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.BPDataGridView1.Size = New System.Drawing.Size(687, 428)
        Me.BPDataGridView1.TabIndex = 2
        '
        'l_ExportStatus
        '
        Me.l_ExportStatus.AutoSize = True
        Me.l_ExportStatus.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.l_ExportStatus.ForeColor = System.Drawing.Color.White
        Me.l_ExportStatus.Location = New System.Drawing.Point(22, 141)
        Me.l_ExportStatus.Name = "l_ExportStatus"
        Me.l_ExportStatus.Size = New System.Drawing.Size(65, 24)
        Me.l_ExportStatus.TabIndex = 11
        Me.l_ExportStatus.Text = "label1"
        '
        'PB_Export
        '
        Me.PB_Export.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.PB_Export.Cursor = System.Windows.Forms.Cursors.Hand
        Me.PB_Export.Image = Global.Teldalor.My.Resources.Resources.Button_AddNew
        Me.PB_Export.Location = New System.Drawing.Point(600, 62)
        Me.PB_Export.Name = "PB_Export"
        Me.PB_Export.Size = New System.Drawing.Size(100, 50)
        Me.PB_Export.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.PB_Export.TabIndex = 9
        Me.PB_Export.TabStop = False
        '
        'PB_OK
        '
        Me.PB_OK.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.PB_OK.Cursor = System.Windows.Forms.Cursors.Hand
        Me.PB_OK.Image = Global.Teldalor.My.Resources.Resources.Button_OK
        Me.PB_OK.Location = New System.Drawing.Point(600, 11)
        Me.PB_OK.Name = "PB_OK"
        Me.PB_OK.Size = New System.Drawing.Size(100, 50)
        Me.PB_OK.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.PB_OK.TabIndex = 18
        Me.PB_OK.TabStop = False
        '
        'BpDataCondition1
        '
        Me.BpDataCondition1.ConditionType = Teldalor.BPDataCondition.DataConditionType.DataList
        Me.BpDataCondition1.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BpDataCondition1.Location = New System.Drawing.Point(14, 0)
        Me.BpDataCondition1.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.BpDataCondition1.Name = "BpDataCondition1"
        Me.BpDataCondition1.Size = New System.Drawing.Size(695, 127)
        Me.BpDataCondition1.TabIndex = 0
        '
        'BPDataList
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.PB_OK)
        Me.Controls.Add(Me.l_ExportStatus)
        Me.Controls.Add(Me.PB_Export)
        Me.Controls.Add(Me.BPDataGridView1)
        Me.Controls.Add(Me.BpDataCondition1)
        Me.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Name = "BPDataList"
        Me.Size = New System.Drawing.Size(718, 584)
        CType(Me.BPDataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PB_Export, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PB_OK, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents PB_Export As System.Windows.Forms.PictureBox
    Private WithEvents l_ExportStatus As System.Windows.Forms.Label
    Friend WithEvents PB_OK As System.Windows.Forms.PictureBox

End Class
