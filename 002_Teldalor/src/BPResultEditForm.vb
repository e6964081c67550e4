''' <summary>
''' Note editor for a row of the blood-pressure list (see ResultEditForm).
''' </summary>
Public Class BPResultEditForm
    Inherits ResultEditForm

    Public Sub New(ByVal row As DataGridViewRow)
        MyBase.New(row, "BP")
    End Sub
End Class
