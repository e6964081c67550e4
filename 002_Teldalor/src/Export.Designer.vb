<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Export
    Inherits System.Windows.Forms.Form

    'Form 覆寫 Dispose 以清除元件清單。
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend l_Path As System.Windows.Forms.Label
    Friend PB_Next As System.Windows.Forms.PictureBox
    Friend PB_Cancel As System.Windows.Forms.PictureBox
    Private tt_Export As System.Windows.Forms.ToolTip
    Public tb_Path As System.Windows.Forms.TextBox
    Private sfd_FileName As System.Windows.Forms.SaveFileDialog

    '為 Windows Form 設計工具的必要項
    Private components As System.ComponentModel.IContainer

    '注意: 以下為 Windows Form 設計工具所需的程序
    '可以使用 Windows Form 設計工具進行修改。
    '請不要使用程式碼編輯器進行修改。
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Export))
        Me.l_Path = New System.Windows.Forms.Label()
        Me.tb_Path = New System.Windows.Forms.TextBox()
        Me.PB_Next = New System.Windows.Forms.PictureBox()
        Me.PB_Cancel = New System.Windows.Forms.PictureBox()
        Me.tt_Export = New System.Windows.Forms.ToolTip(Me.components)
        Me.sfd_FileName = New System.Windows.Forms.SaveFileDialog()
        CType(Me.PB_Next, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PB_Cancel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'l_Path
        '
        Me.l_Path.AutoSize = True
        Me.l_Path.BackColor = System.Drawing.Color.Transparent
        Me.l_Path.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.l_Path.Location = New System.Drawing.Point(32, 96)
        Me.l_Path.Name = "l_Path"
        Me.l_Path.Size = New System.Drawing.Size(42, 16)
        Me.l_Path.TabIndex = 0
        Me.l_Path.Text = "label1"
        '
        'tb_Path
        '
        Me.tb_Path.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tb_Path.Location = New System.Drawing.Point(25, 115)
        Me.tb_Path.Multiline = True
        Me.tb_Path.Name = "tb_Path"
        Me.tb_Path.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.tb_Path.Size = New System.Drawing.Size(382, 99)
        Me.tb_Path.TabIndex = 3
        AddHandler Me.tb_Path.Click, New System.EventHandler(AddressOf Me.tb_Path_Click)
        '
        'PB_Next
        '
        Me.PB_Next.BackColor = System.Drawing.Color.Transparent
        Me.PB_Next.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.PB_Next.Cursor = System.Windows.Forms.Cursors.Hand
        Me.PB_Next.Image = Global.Teldalor.My.Resources.Resources.Button_Next
        Me.PB_Next.Location = New System.Drawing.Point(212, 228)
        Me.PB_Next.Name = "PB_Next"
        Me.PB_Next.Size = New System.Drawing.Size(101, 50)
        Me.PB_Next.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PB_Next.TabIndex = 12
        Me.PB_Next.TabStop = False
        AddHandler Me.PB_Next.MouseLeave, New System.EventHandler(AddressOf Me.PB_Next_MouseLeave)
        AddHandler Me.PB_Next.Click, New System.EventHandler(AddressOf Me.PB_Next_Click)
        AddHandler Me.PB_Next.MouseDown, New System.Windows.Forms.MouseEventHandler(AddressOf Me.PB_Next_MouseDown)
        AddHandler Me.PB_Next.MouseUp, New System.Windows.Forms.MouseEventHandler(AddressOf Me.PB_Next_MouseUp)
        AddHandler Me.PB_Next.MouseEnter, New System.EventHandler(AddressOf Me.PB_Next_MouseEnter)
        '
        'PB_Cancel
        '
        Me.PB_Cancel.BackColor = System.Drawing.Color.Transparent
        Me.PB_Cancel.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.PB_Cancel.Cursor = System.Windows.Forms.Cursors.Hand
        Me.PB_Cancel.Image = Global.Teldalor.My.Resources.Resources.Button_Cancel
        Me.PB_Cancel.Location = New System.Drawing.Point(319, 228)
        Me.PB_Cancel.Name = "PB_Cancel"
        Me.PB_Cancel.Size = New System.Drawing.Size(101, 50)
        Me.PB_Cancel.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PB_Cancel.TabIndex = 17
        Me.PB_Cancel.TabStop = False
        AddHandler Me.PB_Cancel.MouseLeave, New System.EventHandler(AddressOf Me.PB_Cancel_MouseLeave)
        AddHandler Me.PB_Cancel.Click, New System.EventHandler(AddressOf Me.PB_Cancel_Click)
        AddHandler Me.PB_Cancel.MouseDown, New System.Windows.Forms.MouseEventHandler(AddressOf Me.PB_Cancel_MouseDown)
        AddHandler Me.PB_Cancel.MouseUp, New System.Windows.Forms.MouseEventHandler(AddressOf Me.PB_Cancel_MouseUp)
        AddHandler Me.PB_Cancel.MouseEnter, New System.EventHandler(AddressOf Me.PB_Cancel_MouseEnter)
        '
        'Export
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackgroundImage = Global.Teldalor.My.Resources.Resources.pop_window
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ClientSize = New System.Drawing.Size(432, 302)
        Me.Controls.Add(Me.PB_Cancel)
        Me.Controls.Add(Me.PB_Next)
        Me.Controls.Add(Me.tb_Path)
        Me.Controls.Add(Me.l_Path)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Export"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Export"
        AddHandler Load, New System.EventHandler(AddressOf Me.Export_Load)
        CType(Me.PB_Next, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PB_Cancel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
