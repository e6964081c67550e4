''' <summary>
''' Holds no logic beyond calling InitializeComponent in its constructor.
''' </summary>
Public Class BGExport

    Public Sub New()
        InitializeComponent()
    End Sub
End Class
