<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UC_TargetSetting
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Me.components = New System.ComponentModel.Container
        Me.panel1 = New System.Windows.Forms.Panel
        Me.PB_Next = New System.Windows.Forms.PictureBox
        Me.PB_Back = New System.Windows.Forms.PictureBox
        Me.lb_MSG = New System.Windows.Forms.Label
        Me.lb_Title = New System.Windows.Forms.Label
        Me.TT_MeterSet = New System.Windows.Forms.ToolTip(Me.components)
        Me.dataGridView1 = New System.Windows.Forms.DataGridView
        Me.panel1.SuspendLayout()
        CType(Me.PB_Next, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PB_Back, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'panel1
        '
        Me.panel1.BackColor = System.Drawing.Color.Transparent
        Me.panel1.Controls.Add(Me.dataGridView1)
        Me.panel1.Controls.Add(Me.PB_Next)
        Me.panel1.Controls.Add(Me.PB_Back)
        Me.panel1.Controls.Add(Me.lb_MSG)
        Me.panel1.Controls.Add(Me.lb_Title)
        Me.panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.panel1.Location = New System.Drawing.Point(0, 0)
        Me.panel1.Name = "panel1"
        Me.panel1.Size = New System.Drawing.Size(704, 518)
        Me.panel1.TabIndex = 0
        '
        'PB_Next
        '
        Me.PB_Next.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.PB_Next.Cursor = System.Windows.Forms.Cursors.Hand
        Me.PB_Next.Image = Global.Teldalor.My.Resources.Resources.Button_Next
        Me.PB_Next.Location = New System.Drawing.Point(600, 455)
        Me.PB_Next.Margin = New System.Windows.Forms.Padding(3, 5, 3, 5)
        Me.PB_Next.Name = "PB_Next"
        Me.PB_Next.Size = New System.Drawing.Size(106, 59)
        Me.PB_Next.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PB_Next.TabIndex = 12
        Me.PB_Next.TabStop = False
        '
        'PB_Back
        '
        Me.PB_Back.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.PB_Back.Cursor = System.Windows.Forms.Cursors.Hand
        Me.PB_Back.Image = Global.Teldalor.My.Resources.Resources.Button_Back
        Me.PB_Back.Location = New System.Drawing.Point(500, 455)
        Me.PB_Back.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.PB_Back.Name = "PB_Back"
        Me.PB_Back.Size = New System.Drawing.Size(106, 59)
        Me.PB_Back.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PB_Back.TabIndex = 13
        Me.PB_Back.TabStop = False
        '
        'lb_MSG
        '
        Me.lb_MSG.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lb_MSG.ForeColor = System.Drawing.Color.Navy
        Me.lb_MSG.Location = New System.Drawing.Point(21, 88)
        Me.lb_MSG.Name = "lb_MSG"
        Me.lb_MSG.Size = New System.Drawing.Size(638, 55)
        Me.lb_MSG.TabIndex = 8
        Me.lb_MSG.Text = "text4"
        '
        'lb_Title
        '
        Me.lb_Title.AutoSize = True
        Me.lb_Title.Font = New System.Drawing.Font("Arial", 24.0!, System.Drawing.FontStyle.Bold)
        Me.lb_Title.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.lb_Title.Location = New System.Drawing.Point(17, 30)
        Me.lb_Title.Name = "lb_Title"
        Me.lb_Title.Size = New System.Drawing.Size(113, 37)
        Me.lb_Title.TabIndex = 6
        Me.lb_Title.Text = "Step 3"
        '
        'dataGridView1
        '
        Me.dataGridView1.AllowUserToAddRows = False
        Me.dataGridView1.AllowUserToDeleteRows = False
        Me.dataGridView1.AllowUserToResizeColumns = False
        Me.dataGridView1.AllowUserToResizeRows = False
        Me.dataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dataGridView1.Location = New System.Drawing.Point(50, 173)
        Me.dataGridView1.Name = "dataGridView1"
        Me.dataGridView1.RowTemplate.Height = 24
        Me.dataGridView1.Size = New System.Drawing.Size(609, 242)
        Me.dataGridView1.TabIndex = 14
        '
        'UC_TargetSetting
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.panel1)
        Me.Font = New System.Drawing.Font("Arial", 9.75!)
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Name = "UC_TargetSetting"
        Me.Size = New System.Drawing.Size(704, 518)
        AddHandler Me.Load, AddressOf Me.UC_TargetSetting_Load
        Me.panel1.ResumeLayout(False)
        Me.panel1.PerformLayout()
        CType(Me.PB_Next, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PB_Back, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Private WithEvents panel1 As System.Windows.Forms.Panel
    Friend WithEvents lb_Title As System.Windows.Forms.Label
    Friend WithEvents lb_MSG As System.Windows.Forms.Label
    Friend WithEvents PB_Next As System.Windows.Forms.PictureBox
    Friend WithEvents PB_Back As System.Windows.Forms.PictureBox
    Private WithEvents TT_MeterSet As System.Windows.Forms.ToolTip
    Private WithEvents dataGridView1 As System.Windows.Forms.DataGridView

End Class
