Partial Class ThermoPrintReport
    Inherits System.Windows.Forms.UserControl

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    ''NOTE: The following procedure is required by the Windows Form Designer
    ''It can be modified using the Windows Form Designer.
    ''Do not modify it using the code editor.
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.TT_BGPrintReport = New System.Windows.Forms.ToolTip(Me.components)
        Me.PB_OK = New System.Windows.Forms.PictureBox()
        Me.ThermoDataCondition1 = New Teldalor.BPDataCondition()
        CType(Me.PB_OK, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PB_OK
        '
        Me.PB_OK.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.PB_OK.Cursor = System.Windows.Forms.Cursors.Hand
        Me.PB_OK.Image = Global.Teldalor.My.Resources.Resources.Button_OK
        Me.PB_OK.Location = New System.Drawing.Point(608, 490)
        Me.PB_OK.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.PB_OK.Name = "PB_OK"
        Me.PB_OK.Size = New System.Drawing.Size(100, 50)
        Me.PB_OK.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PB_OK.TabIndex = 7
        Me.PB_OK.TabStop = False
        AddHandler Me.PB_OK.MouseLeave, New System.EventHandler(AddressOf Me.PB_OK_MouseLeave)
        AddHandler Me.PB_OK.Click, New System.EventHandler(AddressOf Me.PB_OK_Click)
        AddHandler Me.PB_OK.MouseDown, New System.Windows.Forms.MouseEventHandler(AddressOf Me.PB_OK_MouseDown)
        AddHandler Me.PB_OK.MouseUp, New System.Windows.Forms.MouseEventHandler(AddressOf Me.PB_OK_MouseUp)
        AddHandler Me.PB_OK.MouseEnter, New System.EventHandler(AddressOf Me.PB_OK_MouseEnter)
        '
        'ThermoDataCondition1
        '
        Me.ThermoDataCondition1.ConditionType = Teldalor.BPDataCondition.DataConditionType.Chart
        Me.ThermoDataCondition1.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ThermoDataCondition1.Location = New System.Drawing.Point(14, 5)
        Me.ThermoDataCondition1.Margin = New System.Windows.Forms.Padding(3, 5, 3, 5)
        Me.ThermoDataCondition1.Name = "ThermoDataCondition1"
        Me.ThermoDataCondition1.Size = New System.Drawing.Size(690, 169)
        Me.ThermoDataCondition1.TabIndex = 8
        '
        'ThermoPrintReport
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.ThermoDataCondition1)
        Me.Controls.Add(Me.PB_OK)
        Me.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Name = "ThermoPrintReport"
        Me.Size = New System.Drawing.Size(718, 584)
        AddHandler Load, New System.EventHandler(AddressOf Me.ThermoPrintReport_Load)
        CType(Me.PB_OK, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend TT_BGPrintReport As System.Windows.Forms.ToolTip
    Friend PB_OK As System.Windows.Forms.PictureBox
    Friend ThermoDataCondition1 As Teldalor.BPDataCondition

End Class
