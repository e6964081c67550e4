Partial Class UC_DownLoad
    Inherits System.Windows.Forms.UserControl

    ''' <summary> 
    ''' 設計工具所需的變數。
    ''' </summary> 
    Private components As System.ComponentModel.IContainer

    ''' <summary> 
    ''' 清除任何使用中的資源。
    ''' </summary> 
    ''' <param name="disposing">如果應該處置 Managed 資源則為 true，否則為 false。</param> 
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

#Region "元件設計工具產生的程式碼"

    ''' <summary> 
    ''' 此為設計工具支援所需的方法 - 請勿使用程式碼編輯器修改
    ''' 這個方法的內容。
    ''' </summary> 
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.panel1 = New System.Windows.Forms.Panel
        Me.PB_Next = New System.Windows.Forms.PictureBox
        Me.PB_Back = New System.Windows.Forms.PictureBox
        Me.toolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.panel1.SuspendLayout()
        CType(Me.PB_Next, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PB_Back, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'panel1
        '
        Me.panel1.Controls.Add(Me.PB_Next)
        Me.panel1.Controls.Add(Me.PB_Back)
        Me.panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.panel1.Location = New System.Drawing.Point(0, 0)
        Me.panel1.Name = "panel1"
        Me.panel1.Size = New System.Drawing.Size(718, 555)
        Me.panel1.TabIndex = 0
        '
        'PB_Next
        '
        Me.PB_Next.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.PB_Next.Cursor = System.Windows.Forms.Cursors.Hand
        Me.PB_Next.Image = Global.Teldalor.My.Resources.Resources.Button_Next
        Me.PB_Next.Location = New System.Drawing.Point(599, 480)
        Me.PB_Next.Margin = New System.Windows.Forms.Padding(3, 5, 3, 5)
        Me.PB_Next.Name = "PB_Next"
        Me.PB_Next.Size = New System.Drawing.Size(106, 59)
        Me.PB_Next.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PB_Next.TabIndex = 14
        Me.PB_Next.TabStop = False
        AddHandler Me.PB_Next.MouseLeave, AddressOf Me.PB_Next_MouseLeave
        AddHandler Me.PB_Next.Click, AddressOf Me.PB_Next_Click
        AddHandler Me.PB_Next.MouseDown, AddressOf Me.PB_Next_MouseDown
        AddHandler Me.PB_Next.MouseUp, AddressOf Me.PB_Next_MouseUp
        AddHandler Me.PB_Next.MouseEnter, AddressOf Me.PB_Next_MouseEnter
        '
        'PB_Back
        '
        Me.PB_Back.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.PB_Back.Cursor = System.Windows.Forms.Cursors.Hand
        Me.PB_Back.Image = Global.Teldalor.My.Resources.Resources.Button_Back
        Me.PB_Back.Location = New System.Drawing.Point(487, 480)
        Me.PB_Back.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.PB_Back.Name = "PB_Back"
        Me.PB_Back.Size = New System.Drawing.Size(106, 59)
        Me.PB_Back.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PB_Back.TabIndex = 15
        Me.PB_Back.TabStop = False
        Me.PB_Back.Visible = False
        AddHandler Me.PB_Back.MouseLeave, AddressOf Me.PB_Back_MouseLeave
        AddHandler Me.PB_Back.Click, AddressOf Me.PB_Back_Click
        AddHandler Me.PB_Back.MouseDown, AddressOf Me.PB_Back_MouseDown
        AddHandler Me.PB_Back.MouseUp, AddressOf Me.PB_Back_MouseUp
        AddHandler Me.PB_Back.MouseEnter, AddressOf Me.PB_Back_MouseEnter
        '
        'UC_DownLoad
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.panel1)
        Me.Font = New System.Drawing.Font("Arial", 9.75!)
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Name = "UC_DownLoad"
        Me.Size = New System.Drawing.Size(718, 555)
        AddHandler Me.Load, AddressOf Me.UC_DownLoad_Load
        Me.panel1.ResumeLayout(False)
        CType(Me.PB_Next, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PB_Back, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

#End Region

    Private panel1 As System.Windows.Forms.Panel
    Friend PB_Next As System.Windows.Forms.PictureBox
    Friend PB_Back As System.Windows.Forms.PictureBox
    Private toolTip1 As System.Windows.Forms.ToolTip


End Class
