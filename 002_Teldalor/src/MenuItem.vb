''' <summary>
''' One entry of a flyout panel (PB1..PB5) on the main form. A click opens the entry's screen and
''' hides the flyout it sits in.
''' </summary>
Public Class MenuItem
    ''' <summary>
    ''' Each value is the code MainForm.OpenPanel gives the screen.
    ''' </summary>
    Public Enum MenuItemType
        DownLoadData = 1
        BGDataList = 2
        BGChar = 3
        BGReport = 4
        BPDataList = 5
        BPChar = 6
        BPReport = 7
        SetMeter = 8
        SetSoftware = 9
        SetUserProfile = 10
        ThermoDataList = 11
        ThermoChart = 12
        ThermoReport = 13
    End Enum

    Private mType As MenuItemType = MenuItemType.DownLoadData

    Public Sub New()
        InitializeComponent()
    End Sub

    Public Property ItemType() As MenuItemType
        Get
            Return mType
        End Get
        Set(ByVal value As MenuItemType)
            mType = value
        End Set
    End Property

    ''' <summary>
    ''' The caption is drawn with the largest font size that still fits the item's width.
    ''' </summary>
    Public Property LabelStr() As String
        Get
            Return Label1.Text
        End Get
        Set(ByVal value As String)
            Label1.Text = value
            Label1.Font = New Font("Arial", Cover(value), FontStyle.Bold)
        End Set
    End Property

    ''' <summary>
    ''' Returns the font size, from 12 down to 7 points, at which text in bold Arial fits the item's
    ''' width.
    ''' </summary>
    Public Function Cover(ByVal text As String) As Single
        Dim size As Single = 12
        While size > 7
            Using f As New Font("Arial", size, FontStyle.Bold)
                If TextRenderer.MeasureText(text & "", f).Width <= Me.Width Then Exit While
            End Using
            size -= 0.5!
        End While
        Return size
    End Function

    ''' <summary>
    ''' Drops the pointer-over highlight, back to the plain look.
    ''' </summary>
    Public Sub ClearImage()
        Label1.BackColor = Color.Transparent
        Label1.ForeColor = Color.Navy
    End Sub

    Private Sub MenuItem_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs)
        Label1.BackColor = Color.FromArgb(90, Color.White)
        Label1.ForeColor = Color.Blue
    End Sub

    Private Sub MenuItem_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs)
        ClearImage()
    End Sub

    Private Sub MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ClearImage()
        ' The flyout is the panel the item sits in, as MainForm hides it on a move over the form.
        If Me.Parent IsNot Nothing Then Me.Parent.Visible = False
        MainForm.Default.OpenPanel(CShort(mType))
    End Sub
End Class
