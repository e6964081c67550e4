Partial Class BPDataCondition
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

    Friend CB_DataRange As System.Windows.Forms.ComboBox
    Friend DTP_BGFrom As System.Windows.Forms.DateTimePicker
    Friend DTP_BGTo As System.Windows.Forms.DateTimePicker
    Friend GroupBox1 As System.Windows.Forms.GroupBox
    Friend Label4 As System.Windows.Forms.Label
    Private lb_Date As System.Windows.Forms.Label
    Friend BpChartGroupComboBox1 As Teldalor.BPChartGroupComboBox
    Friend lb_Group As System.Windows.Forms.Label
    Private lb_Time As System.Windows.Forms.Label
    Friend Label3 As System.Windows.Forms.Label
    Friend DateTimePicker2 As System.Windows.Forms.DateTimePicker
    Friend DateTimePicker1 As System.Windows.Forms.DateTimePicker
    Friend CB_TimeRange As System.Windows.Forms.ComboBox

    Private Sub InitializeComponent()
        Me.CB_DataRange = New System.Windows.Forms.ComboBox()
        Me.DTP_BGFrom = New System.Windows.Forms.DateTimePicker()
        Me.DTP_BGTo = New System.Windows.Forms.DateTimePicker()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.BpChartGroupComboBox1 = New Teldalor.BPChartGroupComboBox()
        Me.lb_Group = New System.Windows.Forms.Label()
        Me.lb_Time = New System.Windows.Forms.Label()
        Me.DateTimePicker2 = New System.Windows.Forms.DateTimePicker()
        Me.DateTimePicker1 = New System.Windows.Forms.DateTimePicker()
        Me.CB_TimeRange = New System.Windows.Forms.ComboBox()
        Me.lb_Date = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'CB_DataRange
        '
        Me.CB_DataRange.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CB_DataRange.DropDownWidth = 200
        Me.CB_DataRange.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CB_DataRange.FormattingEnabled = True
        Me.CB_DataRange.Location = New System.Drawing.Point(156, 16)
        Me.CB_DataRange.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.CB_DataRange.Name = "CB_DataRange"
        Me.CB_DataRange.Size = New System.Drawing.Size(148, 25)
        Me.CB_DataRange.TabIndex = 13
        AddHandler Me.CB_DataRange.SelectionChangeCommitted, AddressOf Me.CB_DataRange_SelectionChangeCommitted
        '
        'DTP_BGFrom
        '
        Me.DTP_BGFrom.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DTP_BGFrom.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.DTP_BGFrom.Location = New System.Drawing.Point(313, 18)
        Me.DTP_BGFrom.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.DTP_BGFrom.Name = "DTP_BGFrom"
        Me.DTP_BGFrom.Size = New System.Drawing.Size(105, 25)
        Me.DTP_BGFrom.TabIndex = 11
        '
        'DTP_BGTo
        '
        Me.DTP_BGTo.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DTP_BGTo.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.DTP_BGTo.Location = New System.Drawing.Point(432, 18)
        Me.DTP_BGTo.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.DTP_BGTo.Name = "DTP_BGTo"
        Me.DTP_BGTo.Size = New System.Drawing.Size(105, 25)
        Me.DTP_BGTo.TabIndex = 12
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.BpChartGroupComboBox1)
        Me.GroupBox1.Controls.Add(Me.lb_Group)
        Me.GroupBox1.Controls.Add(Me.lb_Time)
        Me.GroupBox1.Controls.Add(Me.DateTimePicker2)
        Me.GroupBox1.Controls.Add(Me.DateTimePicker1)
        Me.GroupBox1.Controls.Add(Me.CB_TimeRange)
        Me.GroupBox1.Controls.Add(Me.lb_Date)
        Me.GroupBox1.Controls.Add(Me.DTP_BGTo)
        Me.GroupBox1.Controls.Add(Me.DTP_BGFrom)
        Me.GroupBox1.Controls.Add(Me.CB_DataRange)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Location = New System.Drawing.Point(3, 0)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GroupBox1.Size = New System.Drawing.Size(687, 139)
        Me.GroupBox1.TabIndex = 14
        Me.GroupBox1.TabStop = False
        '
        'BpChartGroupComboBox1
        '
        Me.BpChartGroupComboBox1.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BpChartGroupComboBox1.Location = New System.Drawing.Point(156, 95)
        Me.BpChartGroupComboBox1.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.BpChartGroupComboBox1.Name = "BpChartGroupComboBox1"
        Me.BpChartGroupComboBox1.Size = New System.Drawing.Size(148, 32)
        Me.BpChartGroupComboBox1.TabIndex = 27
        Me.BpChartGroupComboBox1.Visible = False
        '
        'lb_Group
        '
        Me.lb_Group.AutoSize = True
        Me.lb_Group.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lb_Group.ForeColor = System.Drawing.Color.White
        Me.lb_Group.Location = New System.Drawing.Point(6, 100)
        Me.lb_Group.Name = "lb_Group"
        Me.lb_Group.Size = New System.Drawing.Size(46, 16)
        Me.lb_Group.TabIndex = 26
        Me.lb_Group.Text = "Label2"
        Me.lb_Group.Visible = False
        '
        'lb_Time
        '
        Me.lb_Time.AutoSize = True
        Me.lb_Time.Font = New System.Drawing.Font("Arial", 9.75!)
        Me.lb_Time.ForeColor = System.Drawing.Color.White
        Me.lb_Time.Location = New System.Drawing.Point(6, 57)
        Me.lb_Time.Name = "lb_Time"
        Me.lb_Time.Size = New System.Drawing.Size(42, 16)
        Me.lb_Time.TabIndex = 24
        Me.lb_Time.Text = "label1"
        '
        'DateTimePicker2
        '
        Me.DateTimePicker2.CustomFormat = "tt HH"
        Me.DateTimePicker2.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DateTimePicker2.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.DateTimePicker2.Location = New System.Drawing.Point(432, 57)
        Me.DateTimePicker2.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.DateTimePicker2.Name = "DateTimePicker2"
        Me.DateTimePicker2.ShowUpDown = True
        Me.DateTimePicker2.Size = New System.Drawing.Size(105, 21)
        Me.DateTimePicker2.TabIndex = 23
        '
        'DateTimePicker1
        '
        Me.DateTimePicker1.CustomFormat = "tt HH"
        Me.DateTimePicker1.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DateTimePicker1.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.DateTimePicker1.Location = New System.Drawing.Point(313, 58)
        Me.DateTimePicker1.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.DateTimePicker1.Name = "DateTimePicker1"
        Me.DateTimePicker1.ShowUpDown = True
        Me.DateTimePicker1.Size = New System.Drawing.Size(105, 21)
        Me.DateTimePicker1.TabIndex = 22
        '
        'CB_TimeRange
        '
        Me.CB_TimeRange.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CB_TimeRange.DropDownWidth = 148
        Me.CB_TimeRange.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CB_TimeRange.FormattingEnabled = True
        Me.CB_TimeRange.Location = New System.Drawing.Point(156, 56)
        Me.CB_TimeRange.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.CB_TimeRange.Name = "CB_TimeRange"
        Me.CB_TimeRange.Size = New System.Drawing.Size(148, 23)
        Me.CB_TimeRange.TabIndex = 21
        AddHandler Me.CB_TimeRange.SelectionChangeCommitted, AddressOf Me.CB_TimeRange_SelectionChangeCommitted
        '
        'lb_Date
        '
        Me.lb_Date.AutoSize = True
        Me.lb_Date.Font = New System.Drawing.Font("Arial", 9.75!)
        Me.lb_Date.ForeColor = System.Drawing.Color.White
        Me.lb_Date.Location = New System.Drawing.Point(6, 18)
        Me.lb_Date.Name = "lb_Date"
        Me.lb_Date.Size = New System.Drawing.Size(42, 16)
        Me.lb_Date.TabIndex = 17
        Me.lb_Date.Text = "label1"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.ForeColor = System.Drawing.Color.White
        Me.Label4.Location = New System.Drawing.Point(418, 22)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(14, 15)
        Me.Label4.TabIndex = 16
        Me.Label4.Text = "~"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.ForeColor = System.Drawing.Color.White
        Me.Label3.Location = New System.Drawing.Point(418, 60)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(14, 15)
        Me.Label3.TabIndex = 25
        Me.Label3.Text = "~"
        '
        'BPDataCondition
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.GroupBox1)
        Me.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Name = "BPDataCondition"
        Me.Size = New System.Drawing.Size(697, 165)
        AddHandler Me.Load, AddressOf Me.BPDataCondition_Load
        AddHandler Me.Invalidated, AddressOf Me.BPDataCondition_Invalidated
        Me.GroupBox1.ResumeLayout(false)
        Me.GroupBox1.PerformLayout
        Me.ResumeLayout(false)

End Sub
End Class
