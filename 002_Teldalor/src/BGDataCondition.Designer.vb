Partial Class BGDataCondition
    Inherits System.Windows.Forms.UserControl

    'UserControl 覆寫 Dispose 以清除元件清單。
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    '為 Windows Form 設計工具的必要項
    Private components As System.ComponentModel.Container

    Friend CB_Date_Range As System.Windows.Forms.ComboBox
    Friend DTP_BGFrom As System.Windows.Forms.DateTimePicker
    Friend DTP_BGTo As System.Windows.Forms.DateTimePicker
    Friend GroupBox1 As System.Windows.Forms.GroupBox
    Friend Label3 As System.Windows.Forms.Label
    Private lb_Date As System.Windows.Forms.Label
    Private lb_Slot As System.Windows.Forms.Label
    Private lb_Type As System.Windows.Forms.Label
    Friend lb_Group As System.Windows.Forms.Label
    Friend SlotComboBox1 As Teldalor.SlotComboBox
    Friend cb_MP_Type As System.Windows.Forms.ComboBox
    Friend ChartGroupComboBox1 As Teldalor.BPChartGroupComboBox

    Private Sub InitializeComponent()
        Me.CB_Date_Range = New System.Windows.Forms.ComboBox()
        Me.DTP_BGFrom = New System.Windows.Forms.DateTimePicker()
        Me.DTP_BGTo = New System.Windows.Forms.DateTimePicker()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.ChartGroupComboBox1 = New Teldalor.BPChartGroupComboBox()
        Me.lb_Group = New System.Windows.Forms.Label()
        Me.cb_MP_Type = New System.Windows.Forms.ComboBox()
        Me.lb_Type = New System.Windows.Forms.Label()
        Me.SlotComboBox1 = New Teldalor.SlotComboBox()
        Me.lb_Slot = New System.Windows.Forms.Label()
        Me.lb_Date = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'CB_Date_Range
        '
        Me.CB_Date_Range.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CB_Date_Range.DropDownWidth = 200
        Me.CB_Date_Range.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CB_Date_Range.FormattingEnabled = True
        Me.CB_Date_Range.Location = New System.Drawing.Point(100, 17)
        Me.CB_Date_Range.Name = "CB_Date_Range"
        Me.CB_Date_Range.Size = New System.Drawing.Size(148, 23)
        Me.CB_Date_Range.TabIndex = 1
        AddHandler Me.CB_Date_Range.SelectionChangeCommitted, AddressOf Me.CB_Date_Range_SelectionChangeCommitted
        '
        'DTP_BGFrom
        '
        Me.DTP_BGFrom.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DTP_BGFrom.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.DTP_BGFrom.Location = New System.Drawing.Point(260, 17)
        Me.DTP_BGFrom.Name = "DTP_BGFrom"
        Me.DTP_BGFrom.Size = New System.Drawing.Size(105, 21)
        Me.DTP_BGFrom.TabIndex = 2
        '
        'DTP_BGTo
        '
        Me.DTP_BGTo.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DTP_BGTo.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.DTP_BGTo.Location = New System.Drawing.Point(389, 17)
        Me.DTP_BGTo.Name = "DTP_BGTo"
        Me.DTP_BGTo.Size = New System.Drawing.Size(105, 21)
        Me.DTP_BGTo.TabIndex = 3
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.ChartGroupComboBox1)
        Me.GroupBox1.Controls.Add(Me.lb_Group)
        Me.GroupBox1.Controls.Add(Me.cb_MP_Type)
        Me.GroupBox1.Controls.Add(Me.lb_Type)
        Me.GroupBox1.Controls.Add(Me.SlotComboBox1)
        Me.GroupBox1.Controls.Add(Me.lb_Slot)
        Me.GroupBox1.Controls.Add(Me.lb_Date)
        Me.GroupBox1.Controls.Add(Me.DTP_BGTo)
        Me.GroupBox1.Controls.Add(Me.DTP_BGFrom)
        Me.GroupBox1.Controls.Add(Me.CB_Date_Range)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Location = New System.Drawing.Point(3, 0)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(570, 121)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        '
        'ChartGroupComboBox1
        '
        Me.ChartGroupComboBox1.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ChartGroupComboBox1.Location = New System.Drawing.Point(100, 83)
        Me.ChartGroupComboBox1.Name = "ChartGroupComboBox1"
        Me.ChartGroupComboBox1.Size = New System.Drawing.Size(148, 26)
        Me.ChartGroupComboBox1.TabIndex = 7
        Me.ChartGroupComboBox1.Visible = False
        '
        'lb_Group
        '
        Me.lb_Group.AutoSize = True
        Me.lb_Group.Font = New System.Drawing.Font("Arial", 9.75!)
        Me.lb_Group.ForeColor = System.Drawing.Color.White
        Me.lb_Group.Location = New System.Drawing.Point(6, 86)
        Me.lb_Group.Name = "lb_Group"
        Me.lb_Group.Size = New System.Drawing.Size(46, 16)
        Me.lb_Group.TabIndex = 6
        Me.lb_Group.Text = "label1"
        Me.lb_Group.Visible = False
        '
        'cb_MP_Type
        '
        Me.cb_MP_Type.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_MP_Type.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cb_MP_Type.FormattingEnabled = True
        Me.cb_MP_Type.Location = New System.Drawing.Point(360, 50)
        Me.cb_MP_Type.Name = "cb_MP_Type"
        Me.cb_MP_Type.Size = New System.Drawing.Size(148, 23)
        Me.cb_MP_Type.TabIndex = 5
        '
        'lb_Type
        '
        Me.lb_Type.AutoSize = True
        Me.lb_Type.Font = New System.Drawing.Font("Arial", 9.75!)
        Me.lb_Type.ForeColor = System.Drawing.Color.White
        Me.lb_Type.Location = New System.Drawing.Point(260, 53)
        Me.lb_Type.Name = "lb_Type"
        Me.lb_Type.Size = New System.Drawing.Size(46, 16)
        Me.lb_Type.TabIndex = 9
        Me.lb_Type.Text = "label1"
        '
        'SlotComboBox1
        '
        Me.SlotComboBox1.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SlotComboBox1.Location = New System.Drawing.Point(100, 50)
        Me.SlotComboBox1.Name = "SlotComboBox1"
        Me.SlotComboBox1.Size = New System.Drawing.Size(148, 26)
        Me.SlotComboBox1.TabIndex = 4
        '
        'lb_Slot
        '
        Me.lb_Slot.AutoSize = True
        Me.lb_Slot.Font = New System.Drawing.Font("Arial", 9.75!)
        Me.lb_Slot.ForeColor = System.Drawing.Color.White
        Me.lb_Slot.Location = New System.Drawing.Point(6, 53)
        Me.lb_Slot.Name = "lb_Slot"
        Me.lb_Slot.Size = New System.Drawing.Size(46, 16)
        Me.lb_Slot.TabIndex = 8
        Me.lb_Slot.Text = "label1"
        '
        'lb_Date
        '
        Me.lb_Date.AutoSize = True
        Me.lb_Date.Font = New System.Drawing.Font("Arial", 9.75!)
        Me.lb_Date.ForeColor = System.Drawing.Color.White
        Me.lb_Date.Location = New System.Drawing.Point(6, 20)
        Me.lb_Date.Name = "lb_Date"
        Me.lb_Date.Size = New System.Drawing.Size(46, 16)
        Me.lb_Date.TabIndex = 0
        Me.lb_Date.Text = "label1"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.ForeColor = System.Drawing.Color.White
        Me.Label3.Location = New System.Drawing.Point(370, 20)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(14, 15)
        Me.Label3.TabIndex = 10
        Me.Label3.Text = "~"
        '
        'BGDataCondition
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.GroupBox1)
        Me.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "BGDataCondition"
        Me.Size = New System.Drawing.Size(580, 130)
        AddHandler Me.Load, AddressOf Me.BGDataCondition_Load
        AddHandler Me.Invalidated, AddressOf Me.BGDataCondition_Invalidated
        Me.GroupBox1.ResumeLayout(false)
        Me.GroupBox1.PerformLayout
        Me.ResumeLayout(false)

End Sub
End Class
