' A splash form whose window is clipped to a rounded rectangle with 15x15 corner arcs when it
' loads. It closes itself on the first tick of timer1. The corner outline is built the same way as
' in the export dialog, using the form size at load time.
Imports System.Drawing.Drawing2D

Public NotInheritable Class SplashScreen1
    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs)

        ' Closing on the first tick makes the timer interval the splash duration.
        Me.Close()
    End Sub

    Private Sub SplashScreen1_Load_1(ByVal sender As System.Object, ByVal e As System.EventArgs)

        adjustForm()
    End Sub

    Private Sub adjustForm()
        Dim GP As New GraphicsPath()
        Dim x As Single = 0
        Dim y As Single = 0
        Dim w As Single = Size.Width
        Dim h As Single = Size.Height
        Dim d As Single = 15
        Dim e As Single = 15

        GP.AddArc(x, y, d, e, 180, 90)
        GP.AddArc(w - d, y, d, e, 270, 90)
        GP.AddArc(w - d, h - e, d, e, 0, 90)
        GP.AddArc(x, h - e, d, e, 90, 90)
        GP.CloseAllFigures()

        Me.Region = New Region(GP)
        GP.Dispose()
    End Sub
End Class
