<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MainForm
    Inherits System.Windows.Forms.Form

    'Form 覆寫 Dispose 以清除元件清單。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    '為 Windows Form 設計工具的必要項
    Private components As System.ComponentModel.IContainer

    '注意: 以下為 Windows Form 設計工具所需的程序
    '可以使用 Windows Form 設計工具進行修改。
    '請不要使用程式碼編輯器進行修改
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MainForm))
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.PA1 = New System.Windows.Forms.Panel
        Me.Label2 = New System.Windows.Forms.Label
        Me.PB_Min = New System.Windows.Forms.PictureBox
        Me.PB_Close = New System.Windows.Forms.PictureBox
        Me.PB2 = New System.Windows.Forms.Panel
        Me.MI2_0 = New System.Windows.Forms.Label
        Me.MI2_3 = New Teldalor.MenuItem
        Me.MI2_2 = New Teldalor.MenuItem
        Me.MI2_1 = New Teldalor.MenuItem
        Me.PB1 = New System.Windows.Forms.Panel
        Me.MI1_1 = New Teldalor.MenuItem
        Me.PB5 = New System.Windows.Forms.Panel
        Me.MI5_3 = New Teldalor.MenuItem
        Me.MI5_2 = New Teldalor.MenuItem
        Me.MI5_1 = New Teldalor.MenuItem
        Me.PA5 = New System.Windows.Forms.Panel
        Me.PB4 = New System.Windows.Forms.Panel
        Me.MI4_0 = New System.Windows.Forms.Label
        Me.MI4_3 = New Teldalor.MenuItem
        Me.MI4_2 = New Teldalor.MenuItem
        Me.MI4_1 = New Teldalor.MenuItem
        Me.PA4 = New System.Windows.Forms.Panel
        Me.PB3 = New System.Windows.Forms.Panel
        Me.MI3_0 = New System.Windows.Forms.Label
        Me.MI3_3 = New Teldalor.MenuItem
        Me.MI3_2 = New Teldalor.MenuItem
        Me.MI3_1 = New Teldalor.MenuItem
        Me.PA3 = New System.Windows.Forms.Panel
        Me.PA2 = New System.Windows.Forms.Panel
        Me.LabelPresentUserName = New System.Windows.Forms.Label
        Me.CBox_UserName = New System.Windows.Forms.ComboBox
        Me.Label_Version = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        CType(Me.PB_Min, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PB_Close, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PB2.SuspendLayout()
        Me.PB1.SuspendLayout()
        Me.PB5.SuspendLayout()
        Me.PB4.SuspendLayout()
        Me.PB3.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel2
        '
        Me.Panel2.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Panel2.AutoScroll = True
        Me.Panel2.BackColor = System.Drawing.Color.Transparent
        Me.Panel2.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Panel2.Location = New System.Drawing.Point(257, 135)
        Me.Panel2.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(718, 554)
        Me.Panel2.TabIndex = 2
        '
        'PA1
        '
        Me.PA1.BackgroundImage = Global.Teldalor.My.Resources.Resources.A1
        Me.PA1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.PA1.Location = New System.Drawing.Point(31, 156)
        Me.PA1.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.PA1.Name = "PA1"
        Me.PA1.Size = New System.Drawing.Size(210, 97)
        Me.PA1.TabIndex = 5
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Label2.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.LightYellow
        Me.Label2.Location = New System.Drawing.Point(316, 103)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(184, 22)
        Me.Label2.TabIndex = 27
        Me.Label2.Text = ">> 新增其它使用者"
        '
        'PB_Min
        '
        Me.PB_Min.BackColor = System.Drawing.Color.Transparent
        Me.PB_Min.Image = Global.Teldalor.My.Resources.Resources.Button_Min
        Me.PB_Min.Location = New System.Drawing.Point(885, 18)
        Me.PB_Min.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.PB_Min.Name = "PB_Min"
        Me.PB_Min.Size = New System.Drawing.Size(54, 54)
        Me.PB_Min.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PB_Min.TabIndex = 36
        Me.PB_Min.TabStop = False
        '
        'PB_Close
        '
        Me.PB_Close.BackColor = System.Drawing.Color.Transparent
        Me.PB_Close.Image = Global.Teldalor.My.Resources.Resources.Button_Close
        Me.PB_Close.Location = New System.Drawing.Point(945, 11)
        Me.PB_Close.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.PB_Close.Name = "PB_Close"
        Me.PB_Close.Size = New System.Drawing.Size(69, 69)
        Me.PB_Close.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PB_Close.TabIndex = 35
        Me.PB_Close.TabStop = False
        '
        'PB2
        '
        Me.PB2.BackgroundImage = Global.Teldalor.My.Resources.Resources.B2
        Me.PB2.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.PB2.Controls.Add(Me.MI2_0)
        Me.PB2.Controls.Add(Me.MI2_3)
        Me.PB2.Controls.Add(Me.MI2_2)
        Me.PB2.Controls.Add(Me.MI2_1)
        Me.PB2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.PB2.Location = New System.Drawing.Point(31, 253)
        Me.PB2.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.PB2.Name = "PB2"
        Me.PB2.Size = New System.Drawing.Size(210, 97)
        Me.PB2.TabIndex = 8
        Me.PB2.Visible = False
        '
        'MI2_0
        '
        Me.MI2_0.BackColor = System.Drawing.Color.Transparent
        Me.MI2_0.ForeColor = System.Drawing.Color.Navy
        Me.MI2_0.Location = New System.Drawing.Point(60, 4)
        Me.MI2_0.Name = "MI2_0"
        Me.MI2_0.Size = New System.Drawing.Size(136, 20)
        Me.MI2_0.TabIndex = 3
        Me.MI2_0.Text = "label1"
        Me.MI2_0.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'MI2_3
        '
        Me.MI2_3.BackColor = System.Drawing.Color.Transparent
        Me.MI2_3.Location = New System.Drawing.Point(60, 76)
        Me.MI2_3.Margin = New System.Windows.Forms.Padding(3, 5, 3, 5)
        Me.MI2_3.ItemType = Teldalor.MenuItem.MenuItemType.ThermoDataList
        Me.MI2_3.Name = "MI2_3"
        Me.MI2_3.Size = New System.Drawing.Size(136, 20)
        Me.MI2_3.TabIndex = 2
        '
        'MI2_2
        '
        Me.MI2_2.BackColor = System.Drawing.Color.Transparent
        Me.MI2_2.Location = New System.Drawing.Point(60, 52)
        Me.MI2_2.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.MI2_2.ItemType = Teldalor.MenuItem.MenuItemType.BPDataList
        Me.MI2_2.Name = "MI2_2"
        Me.MI2_2.Size = New System.Drawing.Size(136, 20)
        Me.MI2_2.TabIndex = 1
        '
        'MI2_1
        '
        Me.MI2_1.BackColor = System.Drawing.Color.Transparent
        Me.MI2_1.Location = New System.Drawing.Point(60, 28)
        Me.MI2_1.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.MI2_1.ItemType = Teldalor.MenuItem.MenuItemType.BGDataList
        Me.MI2_1.Name = "MI2_1"
        Me.MI2_1.Size = New System.Drawing.Size(136, 20)
        Me.MI2_1.TabIndex = 0
        '
        'PB1
        '
        Me.PB1.BackgroundImage = Global.Teldalor.My.Resources.Resources.B1
        Me.PB1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.PB1.Controls.Add(Me.MI1_1)
        Me.PB1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.PB1.Location = New System.Drawing.Point(31, 156)
        Me.PB1.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.PB1.Name = "PB1"
        Me.PB1.Size = New System.Drawing.Size(210, 97)
        Me.PB1.TabIndex = 6
        Me.PB1.Visible = False
        '
        'MI1_1
        '
        Me.MI1_1.BackColor = System.Drawing.Color.Transparent
        Me.MI1_1.Location = New System.Drawing.Point(60, 17)
        Me.MI1_1.Margin = New System.Windows.Forms.Padding(4)
        Me.MI1_1.ItemType = Teldalor.MenuItem.MenuItemType.DownLoadData
        Me.MI1_1.Name = "MI1_1"
        Me.MI1_1.Size = New System.Drawing.Size(136, 25)
        Me.MI1_1.TabIndex = 0
        '
        'PB5
        '
        Me.PB5.BackgroundImage = Global.Teldalor.My.Resources.Resources.B5
        Me.PB5.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.PB5.Controls.Add(Me.MI5_3)
        Me.PB5.Controls.Add(Me.MI5_2)
        Me.PB5.Controls.Add(Me.MI5_1)
        Me.PB5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.PB5.Location = New System.Drawing.Point(31, 544)
        Me.PB5.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.PB5.Name = "PB5"
        Me.PB5.Size = New System.Drawing.Size(210, 97)
        Me.PB5.TabIndex = 14
        Me.PB5.Visible = False
        '
        'MI5_3
        '
        Me.MI5_3.BackColor = System.Drawing.Color.Transparent
        Me.MI5_3.Location = New System.Drawing.Point(60, 66)
        Me.MI5_3.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.MI5_3.ItemType = Teldalor.MenuItem.MenuItemType.SetSoftware
        Me.MI5_3.Name = "MI5_3"
        Me.MI5_3.Size = New System.Drawing.Size(136, 25)
        Me.MI5_3.TabIndex = 2
        '
        'MI5_2
        '
        Me.MI5_2.BackColor = System.Drawing.Color.Transparent
        Me.MI5_2.Location = New System.Drawing.Point(60, 36)
        Me.MI5_2.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.MI5_2.ItemType = Teldalor.MenuItem.MenuItemType.SetMeter
        Me.MI5_2.Name = "MI5_2"
        Me.MI5_2.Size = New System.Drawing.Size(136, 25)
        Me.MI5_2.TabIndex = 1
        '
        'MI5_1
        '
        Me.MI5_1.BackColor = System.Drawing.Color.Transparent
        Me.MI5_1.Location = New System.Drawing.Point(60, 6)
        Me.MI5_1.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.MI5_1.ItemType = Teldalor.MenuItem.MenuItemType.SetUserProfile
        Me.MI5_1.Name = "MI5_1"
        Me.MI5_1.Size = New System.Drawing.Size(136, 25)
        Me.MI5_1.TabIndex = 0
        '
        'PA5
        '
        Me.PA5.BackgroundImage = Global.Teldalor.My.Resources.Resources.A5
        Me.PA5.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.PA5.Location = New System.Drawing.Point(31, 544)
        Me.PA5.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.PA5.Name = "PA5"
        Me.PA5.Size = New System.Drawing.Size(210, 97)
        Me.PA5.TabIndex = 13
        '
        'PB4
        '
        Me.PB4.BackgroundImage = Global.Teldalor.My.Resources.Resources.B4
        Me.PB4.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.PB4.Controls.Add(Me.MI4_0)
        Me.PB4.Controls.Add(Me.MI4_3)
        Me.PB4.Controls.Add(Me.MI4_2)
        Me.PB4.Controls.Add(Me.MI4_1)
        Me.PB4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.PB4.Location = New System.Drawing.Point(31, 447)
        Me.PB4.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.PB4.Name = "PB4"
        Me.PB4.Size = New System.Drawing.Size(210, 97)
        Me.PB4.TabIndex = 12
        Me.PB4.Visible = False
        '
        'MI4_0
        '
        Me.MI4_0.BackColor = System.Drawing.Color.Transparent
        Me.MI4_0.ForeColor = System.Drawing.Color.Navy
        Me.MI4_0.Location = New System.Drawing.Point(60, 6)
        Me.MI4_0.Name = "MI4_0"
        Me.MI4_0.Size = New System.Drawing.Size(136, 20)
        Me.MI4_0.TabIndex = 3
        Me.MI4_0.Text = "label1"
        Me.MI4_0.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'MI4_3
        '
        Me.MI4_3.BackColor = System.Drawing.Color.Transparent
        Me.MI4_3.Location = New System.Drawing.Point(60, 76)
        Me.MI4_3.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.MI4_3.ItemType = Teldalor.MenuItem.MenuItemType.ThermoReport
        Me.MI4_3.Name = "MI4_3"
        Me.MI4_3.Size = New System.Drawing.Size(136, 20)
        Me.MI4_3.TabIndex = 2
        '
        'MI4_2
        '
        Me.MI4_2.BackColor = System.Drawing.Color.Transparent
        Me.MI4_2.Location = New System.Drawing.Point(60, 52)
        Me.MI4_2.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.MI4_2.ItemType = Teldalor.MenuItem.MenuItemType.BPReport
        Me.MI4_2.Name = "MI4_2"
        Me.MI4_2.Size = New System.Drawing.Size(136, 20)
        Me.MI4_2.TabIndex = 1
        '
        'MI4_1
        '
        Me.MI4_1.BackColor = System.Drawing.Color.Transparent
        Me.MI4_1.Location = New System.Drawing.Point(60, 30)
        Me.MI4_1.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.MI4_1.ItemType = Teldalor.MenuItem.MenuItemType.BGReport
        Me.MI4_1.Name = "MI4_1"
        Me.MI4_1.Size = New System.Drawing.Size(136, 20)
        Me.MI4_1.TabIndex = 0
        '
        'PA4
        '
        Me.PA4.BackgroundImage = Global.Teldalor.My.Resources.Resources.A4
        Me.PA4.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.PA4.Location = New System.Drawing.Point(31, 447)
        Me.PA4.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.PA4.Name = "PA4"
        Me.PA4.Size = New System.Drawing.Size(210, 97)
        Me.PA4.TabIndex = 11
        '
        'PB3
        '
        Me.PB3.BackgroundImage = Global.Teldalor.My.Resources.Resources.B3
        Me.PB3.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.PB3.Controls.Add(Me.MI3_0)
        Me.PB3.Controls.Add(Me.MI3_3)
        Me.PB3.Controls.Add(Me.MI3_2)
        Me.PB3.Controls.Add(Me.MI3_1)
        Me.PB3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.PB3.Location = New System.Drawing.Point(31, 350)
        Me.PB3.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.PB3.Name = "PB3"
        Me.PB3.Size = New System.Drawing.Size(210, 97)
        Me.PB3.TabIndex = 10
        Me.PB3.Visible = False
        '
        'MI3_0
        '
        Me.MI3_0.BackColor = System.Drawing.Color.Transparent
        Me.MI3_0.ForeColor = System.Drawing.Color.Navy
        Me.MI3_0.Location = New System.Drawing.Point(60, 5)
        Me.MI3_0.Name = "MI3_0"
        Me.MI3_0.Size = New System.Drawing.Size(136, 20)
        Me.MI3_0.TabIndex = 3
        Me.MI3_0.Text = "label1"
        Me.MI3_0.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'MI3_3
        '
        Me.MI3_3.BackColor = System.Drawing.Color.Transparent
        Me.MI3_3.Location = New System.Drawing.Point(60, 77)
        Me.MI3_3.Margin = New System.Windows.Forms.Padding(3, 5, 3, 5)
        Me.MI3_3.ItemType = Teldalor.MenuItem.MenuItemType.ThermoChart
        Me.MI3_3.Name = "MI3_3"
        Me.MI3_3.Size = New System.Drawing.Size(136, 20)
        Me.MI3_3.TabIndex = 2
        '
        'MI3_2
        '
        Me.MI3_2.BackColor = System.Drawing.Color.Transparent
        Me.MI3_2.Location = New System.Drawing.Point(60, 53)
        Me.MI3_2.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.MI3_2.ItemType = Teldalor.MenuItem.MenuItemType.BPChar
        Me.MI3_2.Name = "MI3_2"
        Me.MI3_2.Size = New System.Drawing.Size(136, 20)
        Me.MI3_2.TabIndex = 1
        '
        'MI3_1
        '
        Me.MI3_1.BackColor = System.Drawing.Color.Transparent
        Me.MI3_1.Location = New System.Drawing.Point(60, 29)
        Me.MI3_1.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.MI3_1.ItemType = Teldalor.MenuItem.MenuItemType.BGChar
        Me.MI3_1.Name = "MI3_1"
        Me.MI3_1.Size = New System.Drawing.Size(136, 20)
        Me.MI3_1.TabIndex = 0
        '
        'PA3
        '
        Me.PA3.BackgroundImage = Global.Teldalor.My.Resources.Resources.A3
        Me.PA3.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.PA3.Location = New System.Drawing.Point(31, 350)
        Me.PA3.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.PA3.Name = "PA3"
        Me.PA3.Size = New System.Drawing.Size(210, 97)
        Me.PA3.TabIndex = 9
        '
        'PA2
        '
        Me.PA2.BackgroundImage = Global.Teldalor.My.Resources.Resources.A2
        Me.PA2.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.PA2.Location = New System.Drawing.Point(31, 253)
        Me.PA2.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.PA2.Name = "PA2"
        Me.PA2.Size = New System.Drawing.Size(210, 97)
        Me.PA2.TabIndex = 7
        '
        'LabelPresentUserName
        '
        Me.LabelPresentUserName.AutoSize = True
        Me.LabelPresentUserName.BackColor = System.Drawing.Color.Transparent
        Me.LabelPresentUserName.Font = New System.Drawing.Font("Arial", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelPresentUserName.ForeColor = System.Drawing.Color.LightYellow
        Me.LabelPresentUserName.Location = New System.Drawing.Point(316, 50)
        Me.LabelPresentUserName.Name = "LabelPresentUserName"
        Me.LabelPresentUserName.Size = New System.Drawing.Size(130, 24)
        Me.LabelPresentUserName.TabIndex = 38
        Me.LabelPresentUserName.Text = "user name :"
        '
        'CBox_UserName
        '
        Me.CBox_UserName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CBox_UserName.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CBox_UserName.FormattingEnabled = True
        Me.CBox_UserName.Location = New System.Drawing.Point(576, 73)
        Me.CBox_UserName.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.CBox_UserName.Name = "CBox_UserName"
        Me.CBox_UserName.Size = New System.Drawing.Size(224, 30)
        Me.CBox_UserName.TabIndex = 39
        '
        'Label_Version
        '
        Me.Label_Version.BackColor = System.Drawing.Color.Transparent
        Me.Label_Version.Font = New System.Drawing.Font("Arial", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label_Version.ForeColor = System.Drawing.Color.Lavender
        Me.Label_Version.Location = New System.Drawing.Point(166, 122)
        Me.Label_Version.Name = "Label_Version"
        Me.Label_Version.Size = New System.Drawing.Size(60, 28)
        Me.Label_Version.TabIndex = 40
        Me.Label_Version.Text = "VER : 3.16"
        Me.Label_Version.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Label3.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.LightYellow
        Me.Label3.Location = New System.Drawing.Point(668, 103)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(142, 22)
        Me.Label3.TabIndex = 42
        Me.Label3.Text = ">> 刪除使用者"
        '
        'MainForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackgroundImage = Global.Teldalor.My.Resources.Resources.MainForm
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ClientSize = New System.Drawing.Size(1024, 730)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label_Version)
        Me.Controls.Add(Me.CBox_UserName)
        Me.Controls.Add(Me.LabelPresentUserName)
        Me.Controls.Add(Me.PB_Min)
        Me.Controls.Add(Me.PB_Close)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.PB1)
        Me.Controls.Add(Me.PA1)
        Me.Controls.Add(Me.PB2)
        Me.Controls.Add(Me.PA2)
        Me.Controls.Add(Me.PB3)
        Me.Controls.Add(Me.PA3)
        Me.Controls.Add(Me.PB4)
        Me.Controls.Add(Me.PA4)
        Me.Controls.Add(Me.PB5)
        Me.Controls.Add(Me.PA5)
        Me.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForeColor = System.Drawing.SystemColors.ControlText
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Name = "MainForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "URight"
        Me.TransparencyKey = System.Drawing.Color.Yellow
        CType(Me.PB_Min, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PB_Close, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PB2.ResumeLayout(False)
        Me.PB1.ResumeLayout(False)
        Me.PB5.ResumeLayout(False)
        Me.PB4.ResumeLayout(False)
        Me.PB3.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents PA1 As System.Windows.Forms.Panel
    Friend WithEvents PB1 As System.Windows.Forms.Panel
    Friend WithEvents PA2 As System.Windows.Forms.Panel
    Friend WithEvents PB2 As System.Windows.Forms.Panel
    Friend WithEvents PA3 As System.Windows.Forms.Panel
    Friend WithEvents PB3 As System.Windows.Forms.Panel
    Friend WithEvents PA4 As System.Windows.Forms.Panel
    Friend WithEvents PB4 As System.Windows.Forms.Panel
    Friend WithEvents PA5 As System.Windows.Forms.Panel
    Friend WithEvents PB5 As System.Windows.Forms.Panel
    Friend WithEvents MI2_2 As Teldalor.MenuItem
    Friend WithEvents MI2_1 As Teldalor.MenuItem
    Friend WithEvents MI3_2 As Teldalor.MenuItem
    Friend WithEvents MI3_1 As Teldalor.MenuItem
    Friend WithEvents MI4_2 As Teldalor.MenuItem
    Friend WithEvents MI4_1 As Teldalor.MenuItem
    Friend WithEvents MI5_1 As Teldalor.MenuItem
    Friend WithEvents MI5_3 As Teldalor.MenuItem
    Friend WithEvents MI5_2 As Teldalor.MenuItem
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents PB_Close As System.Windows.Forms.PictureBox
    Friend WithEvents PB_Min As System.Windows.Forms.PictureBox
    Friend WithEvents LabelPresentUserName As System.Windows.Forms.Label
    Friend WithEvents CBox_UserName As System.Windows.Forms.ComboBox
    Friend WithEvents Label_Version As System.Windows.Forms.Label
    Private WithEvents MI1_1 As Teldalor.MenuItem
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents MI2_3 As Teldalor.MenuItem
    Friend WithEvents MI3_3 As Teldalor.MenuItem
    Friend WithEvents MI4_3 As Teldalor.MenuItem
    Private WithEvents MI2_0 As System.Windows.Forms.Label
    Private WithEvents MI3_0 As System.Windows.Forms.Label
    Private WithEvents MI4_0 As System.Windows.Forms.Label
End Class
