Partial Class ResultEditForm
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

    Friend WithEvents PB_Save As System.Windows.Forms.PictureBox
    Friend WithEvents PB_Cancel As System.Windows.Forms.PictureBox
    Private WithEvents TT_Edit As System.Windows.Forms.ToolTip
    Private WithEvents lb_Title As System.Windows.Forms.Label
    Friend WithEvents lb_Reading As System.Windows.Forms.Label
    Private WithEvents lb_Note As System.Windows.Forms.Label
    Friend WithEvents TB_Note As System.Windows.Forms.TextBox
    'NOTE: 以下為 Windows Form 設計工具所需的程序
    '您可以使用 Windows Form 設計工具進行修改。
    '請不要使用程式碼編輯器進行修改。
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.PB_Save = New System.Windows.Forms.PictureBox()
        Me.PB_Cancel = New System.Windows.Forms.PictureBox()
        Me.TT_Edit = New System.Windows.Forms.ToolTip(Me.components)
        Me.lb_Title = New System.Windows.Forms.Label()
        Me.lb_Reading = New System.Windows.Forms.Label()
        Me.lb_Note = New System.Windows.Forms.Label()
        Me.TB_Note = New System.Windows.Forms.TextBox()
        CType(Me.PB_Save, System.ComponentModel.ISupportInitialize).BeginInit()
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
        'lb_Reading
        '
        Me.lb_Reading.BackColor = System.Drawing.Color.Transparent
        Me.lb_Reading.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lb_Reading.ForeColor = System.Drawing.Color.Black
        Me.lb_Reading.Location = New System.Drawing.Point(30, 55)
        Me.lb_Reading.Name = "lb_Reading"
        Me.lb_Reading.Size = New System.Drawing.Size(372, 95)
        Me.lb_Reading.TabIndex = 1
        '
        'lb_Note
        '
        Me.lb_Note.AutoSize = True
        Me.lb_Note.BackColor = System.Drawing.Color.Transparent
        Me.lb_Note.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lb_Note.ForeColor = System.Drawing.Color.Black
        Me.lb_Note.Location = New System.Drawing.Point(30, 152)
        Me.lb_Note.Name = "lb_Note"
        Me.lb_Note.Size = New System.Drawing.Size(46, 16)
        Me.lb_Note.TabIndex = 2
        Me.lb_Note.Text = "Note"
        '
        'TB_Note
        '
        Me.TB_Note.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TB_Note.Location = New System.Drawing.Point(30, 172)
        Me.TB_Note.Multiline = True
        Me.TB_Note.Name = "TB_Note"
        Me.TB_Note.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TB_Note.Size = New System.Drawing.Size(372, 55)
        Me.TB_Note.TabIndex = 3
        '
        'PB_Save
        '
        Me.PB_Save.BackColor = System.Drawing.Color.Transparent
        Me.PB_Save.Cursor = System.Windows.Forms.Cursors.Hand
        Me.PB_Save.Image = Global.Teldalor.My.Resources.Resources.Button_Save
        Me.PB_Save.Location = New System.Drawing.Point(190, 235)
        Me.PB_Save.Name = "PB_Save"
        Me.PB_Save.Size = New System.Drawing.Size(106, 59)
        Me.PB_Save.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PB_Save.TabIndex = 4
        Me.PB_Save.TabStop = False
        '
        'PB_Cancel
        '
        Me.PB_Cancel.BackColor = System.Drawing.Color.Transparent
        Me.PB_Cancel.Cursor = System.Windows.Forms.Cursors.Hand
        Me.PB_Cancel.Image = Global.Teldalor.My.Resources.Resources.Button_Cancel
        Me.PB_Cancel.Location = New System.Drawing.Point(302, 239)
        Me.PB_Cancel.Name = "PB_Cancel"
        Me.PB_Cancel.Size = New System.Drawing.Size(101, 50)
        Me.PB_Cancel.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PB_Cancel.TabIndex = 5
        Me.PB_Cancel.TabStop = False
        '
        'ResultEditForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackgroundImage = Global.Teldalor.My.Resources.Resources.pop_window
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ClientSize = New System.Drawing.Size(432, 302)
        Me.Controls.Add(Me.lb_Title)
        Me.Controls.Add(Me.lb_Reading)
        Me.Controls.Add(Me.lb_Note)
        Me.Controls.Add(Me.TB_Note)
        Me.Controls.Add(Me.PB_Save)
        Me.Controls.Add(Me.PB_Cancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "ResultEditForm"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Note"
        CType(Me.PB_Save, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PB_Cancel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
