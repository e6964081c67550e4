Partial Class DeleteUser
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

    Friend WithEvents PB_Cancel As System.Windows.Forms.PictureBox
    Friend WithEvents PB_Delete As System.Windows.Forms.PictureBox
    Private WithEvents TT_DeleteUser As System.Windows.Forms.ToolTip
    Private WithEvents panel1 As System.Windows.Forms.Panel
    Private WithEvents label1 As System.Windows.Forms.Label
    Friend WithEvents gvUserID As System.Windows.Forms.DataGridView
    'NOTE: 以下為 Windows Form 設計工具所需的程序
    '您可以使用 Windows Form 設計工具進行修改。
    '請不要使用程式碼編輯器進行修改。
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DeleteUser))
        Me.PB_Cancel = New System.Windows.Forms.PictureBox()
        Me.PB_Delete = New System.Windows.Forms.PictureBox()
        Me.TT_DeleteUser = New System.Windows.Forms.ToolTip(Me.components)
        Me.panel1 = New System.Windows.Forms.Panel()
        Me.gvUserID = New System.Windows.Forms.DataGridView()
        Me.label1 = New System.Windows.Forms.Label()
        CType(Me.PB_Cancel, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PB_Delete, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.panel1.SuspendLayout()
        CType(Me.gvUserID, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PB_Cancel
        '
        Me.PB_Cancel.BackColor = System.Drawing.Color.Transparent
        Me.PB_Cancel.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.PB_Cancel.Cursor = System.Windows.Forms.Cursors.Hand
        Me.PB_Cancel.Image = Global.Teldalor.My.Resources.Resources.Button_Cancel
        Me.PB_Cancel.Location = New System.Drawing.Point(560, 436)
        Me.PB_Cancel.Name = "PB_Cancel"
        Me.PB_Cancel.Size = New System.Drawing.Size(101, 50)
        Me.PB_Cancel.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PB_Cancel.TabIndex = 17
        Me.PB_Cancel.TabStop = False
        '
        'PB_Delete
        '
        Me.PB_Delete.BackColor = System.Drawing.Color.Transparent
        Me.PB_Delete.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.PB_Delete.Cursor = System.Windows.Forms.Cursors.Hand
        Me.PB_Delete.Image = Global.Teldalor.My.Resources.Resources.Button_Del
        Me.PB_Delete.Location = New System.Drawing.Point(453, 436)
        Me.PB_Delete.Name = "PB_Delete"
        Me.PB_Delete.Size = New System.Drawing.Size(101, 50)
        Me.PB_Delete.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PB_Delete.TabIndex = 18
        Me.PB_Delete.TabStop = False
        '
        'panel1
        '
        Me.panel1.BackColor = System.Drawing.SystemColors.Window
        Me.panel1.Controls.Add(Me.gvUserID)
        Me.panel1.Controls.Add(Me.label1)
        Me.panel1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.panel1.Location = New System.Drawing.Point(25, 162)
        Me.panel1.Name = "panel1"
        Me.panel1.Size = New System.Drawing.Size(650, 244)
        Me.panel1.TabIndex = 20
        '
        'gvUserID
        '
        Me.gvUserID.AllowUserToAddRows = False
        Me.gvUserID.AllowUserToDeleteRows = False
        Me.gvUserID.AllowUserToResizeColumns = False
        Me.gvUserID.AllowUserToResizeRows = False
        Me.gvUserID.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.gvUserID.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.gvUserID.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.gvUserID.CellBorderStyle = System.Windows.Forms.DataGridViewCellBorderStyle.SingleVertical
        Me.gvUserID.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.Sunken
        Me.gvUserID.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.gvUserID.Location = New System.Drawing.Point(56, 40)
        Me.gvUserID.MultiSelect = False
        Me.gvUserID.Name = "gvUserID"
        Me.gvUserID.ReadOnly = True
        Me.gvUserID.RowHeadersVisible = False
        Me.gvUserID.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.AutoSizeToAllHeaders
        Me.gvUserID.RowTemplate.Height = 24
        Me.gvUserID.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.gvUserID.Size = New System.Drawing.Size(443, 196)
        Me.gvUserID.TabIndex = 23
        '
        'label1
        '
        Me.label1.AutoSize = True
        Me.label1.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.label1.ForeColor = System.Drawing.Color.Black
        Me.label1.Location = New System.Drawing.Point(52, 10)
        Me.label1.Name = "label1"
        Me.label1.Size = New System.Drawing.Size(61, 22)
        Me.label1.TabIndex = 22
        Me.label1.Text = "label1"
        '
        'DeleteUser
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackgroundImage = Global.Teldalor.My.Resources.Resources.pop_window
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ClientSize = New System.Drawing.Size(700, 525)
        Me.Controls.Add(Me.panel1)
        Me.Controls.Add(Me.PB_Delete)
        Me.Controls.Add(Me.PB_Cancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "DeleteUser"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "URight"
        Me.TopMost = True
        Me.TransparencyKey = System.Drawing.Color.FromArgb(CType(CType(146, Byte), Integer), CType(CType(146, Byte), Integer), CType(CType(0, Byte), Integer))
        CType(Me.PB_Cancel, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PB_Delete, System.ComponentModel.ISupportInitialize).EndInit()
        Me.panel1.ResumeLayout(False)
        Me.panel1.PerformLayout()
        CType(Me.gvUserID, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
End Class
