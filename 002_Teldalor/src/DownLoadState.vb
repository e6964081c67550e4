''' <summary>
''' Progress window that opens without taking focus. Each setContent call replaces the label text,
''' moves the progress bar up by one and processes pending messages, so the window repaints during
''' work on the UI thread.
''' </summary>
Public Class DownLoadState
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' Show then leaves focus on the window that was active.
    ''' </summary>
    Protected Overrides ReadOnly Property ShowWithoutActivation() As Boolean
        Get
            Return True
        End Get
    End Property

    Private Sub DownLoadState_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        adjustForm()
    End Sub

    Private Sub adjustForm()
        'Create rounded rectangle using Path
        Dim Path As New System.Drawing.Drawing2D.GraphicsPath()
        Dim curve As Single = 0
        Dim topOffset As Single = 0
        Dim formWidth As Single = MyBase.Size.Width
        Dim formHeight As Single = MyBase.Size.Height
        ' 20 by 20 arc boxes give a 10-pixel corner radius.
        Dim arcRectWidth As Single = 20
        Dim arcRectHeight As Single = 20
        Path.AddArc(curve, topOffset, arcRectWidth, arcRectHeight, 180, 90)
        Path.AddArc(formWidth - arcRectWidth, topOffset, arcRectWidth, arcRectHeight, 270, 90)
        Path.AddArc(formWidth - arcRectWidth, formHeight - arcRectHeight, arcRectWidth, arcRectHeight, 0, 90)
        Path.AddArc(curve, formHeight - arcRectHeight, arcRectWidth, arcRectHeight, 90, 90)
        Path.CloseAllFigures()

        'Create region from path and associate to form
        MyBase.Region = New Region(Path)
        Path.Dispose()

    End Sub

    Public Sub setContent(ByVal content As String)

        Label1.Text = content

        ' Raising Value past the bar's Maximum throws, so calls must not exceed Maximum minus the
        ' starting value.
        ProgressBar1.Value = ProgressBar1.Value + 1
        Application.DoEvents()

    End Sub

End Class
