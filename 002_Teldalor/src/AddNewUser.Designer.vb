Partial Class AddNewUser
    Inherits System.Windows.Forms.Form

    'Form 覆寫 Dispose 以清除元件清單。
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    '為 Windows Form 設計工具的必要項
    Private components As System.ComponentModel.IContainer

    Friend WithEvents PB_OK As System.Windows.Forms.PictureBox
    Friend WithEvents PB_Cancel As System.Windows.Forms.PictureBox
    Private WithEvents TT_AddNewUser As System.Windows.Forms.ToolTip
    Private WithEvents lb_Title As System.Windows.Forms.Label
    Private WithEvents Label1 As System.Windows.Forms.Label
    Private WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents TB_UserID As System.Windows.Forms.TextBox
    Friend WithEvents TB_UserName As System.Windows.Forms.TextBox
    Friend WithEvents lb_MSG As System.Windows.Forms.Label
    'NOTE: 以下為 Windows Form 設計工具所需的程序
    '您可以使用 Windows Form 設計工具進行修改。
    '請不要使用程式碼編輯器進行修改。
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.PB_OK = New System.Windows.Forms.PictureBox()
        Me.PB_Cancel = New System.Windows.Forms.PictureBox()
        Me.TT_AddNewUser = New System.Windows.Forms.ToolTip(Me.components)
        Me.lb_Title = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.TB_UserID = New System.Windows.Forms.TextBox()
        Me.TB_UserName = New System.Windows.Forms.TextBox()
        Me.lb_MSG = New System.Windows.Forms.Label()
        CType(Me.PB_OK, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PB_Cancel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lb_Title
        '
        Me.lb_Title.AutoSize = True
        Me.lb_Title.BackColor = System.Drawing.Color.Transparent
        Me.lb_Title.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lb_Title.ForeColor = System.Drawing.Color.Navy
        Me.lb_Title.Location = New System.Drawing.Point(25, 20)
        Me.lb_Title.Name = "lb_Title"
        Me.lb_Title.Size = New System.Drawing.Size(61, 22)
        Me.lb_Title.TabIndex = 0
        Me.lb_Title.Text = "label1"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.Black
        Me.Label1.Location = New System.Drawing.Point(30, 80)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(46, 16)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Label1"
        '
        'TB_UserID
        '
        Me.TB_UserID.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TB_UserID.Location = New System.Drawing.Point(170, 77)
        Me.TB_UserID.Name = "TB_UserID"
        Me.TB_UserID.Size = New System.Drawing.Size(230, 22)
        Me.TB_UserID.TabIndex = 2
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.Black
        Me.Label2.Location = New System.Drawing.Point(30, 120)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(46, 16)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Label2"
        '
        'TB_UserName
        '
        Me.TB_UserName.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TB_UserName.Location = New System.Drawing.Point(170, 117)
        Me.TB_UserName.Name = "TB_UserName"
        Me.TB_UserName.Size = New System.Drawing.Size(230, 22)
        Me.TB_UserName.TabIndex = 4
        '
        'lb_MSG
        '
        Me.lb_MSG.BackColor = System.Drawing.Color.Transparent
        Me.lb_MSG.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lb_MSG.ForeColor = System.Drawing.Color.Red
        Me.lb_MSG.Location = New System.Drawing.Point(30, 155)
        Me.lb_MSG.Name = "lb_MSG"
        Me.lb_MSG.Size = New System.Drawing.Size(372, 60)
        Me.lb_MSG.TabIndex = 5
        '
        'PB_OK
        '
        Me.PB_OK.BackColor = System.Drawing.Color.Transparent
        Me.PB_OK.Cursor = System.Windows.Forms.Cursors.Hand
        Me.PB_OK.Image = Global.Teldalor.My.Resources.Resources.Button_OK
        Me.PB_OK.Location = New System.Drawing.Point(196, 235)
        Me.PB_OK.Name = "PB_OK"
        Me.PB_OK.Size = New System.Drawing.Size(100, 50)
        Me.PB_OK.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PB_OK.TabIndex = 6
        Me.PB_OK.TabStop = False
        '
        'PB_Cancel
        '
        Me.PB_Cancel.BackColor = System.Drawing.Color.Transparent
        Me.PB_Cancel.Cursor = System.Windows.Forms.Cursors.Hand
        Me.PB_Cancel.Image = Global.Teldalor.My.Resources.Resources.Button_Cancel
        Me.PB_Cancel.Location = New System.Drawing.Point(302, 235)
        Me.PB_Cancel.Name = "PB_Cancel"
        Me.PB_Cancel.Size = New System.Drawing.Size(101, 50)
        Me.PB_Cancel.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PB_Cancel.TabIndex = 7
        Me.PB_Cancel.TabStop = False
        '
        'AddNewUser
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackgroundImage = Global.Teldalor.My.Resources.Resources.pop_window
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ClientSize = New System.Drawing.Size(432, 302)
        Me.Controls.Add(Me.lb_Title)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.TB_UserID)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.TB_UserName)
        Me.Controls.Add(Me.lb_MSG)
        Me.Controls.Add(Me.PB_OK)
        Me.Controls.Add(Me.PB_Cancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "AddNewUser"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "AddNewUser"
        Me.TopMost = True
        CType(Me.PB_OK, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PB_Cancel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
