''' <summary>
''' Note editor for a row of the glucose (MP) list (see ResultEditForm).
''' </summary>
Public Class BGResultEditForm
    Inherits ResultEditForm

    Public Sub New(ByVal row As DataGridViewRow)
        MyBase.New(row, "MP")
    End Sub
End Class
