''' <summary>
''' Note editor for a row of the thermometer list (see ResultEditForm).
''' </summary>
Public Class ThermoResultEditForm1
    Inherits ResultEditForm

    Public Sub New(ByVal row As DataGridViewRow)
        MyBase.New(row, "Thermo")
    End Sub
End Class
