' A ListView that takes keyboard focus on every vertical or horizontal scroll message before the
' base handling processes it.
Imports System.Windows.Forms

Partial Public Class Unit_UserControl
    Inherits System.Windows.Forms.ListView

#Region "Fixed bug :62629"
    '解决refresh()刷新ListView时滚动条自动返回至顶部的现象
    Private Const WM_VSCROLL As Integer = 277
    Private Const WM_HSCROLL As Integer = 276

    Protected Overrides Sub WndProc(ByRef msg As System.Windows.Forms.Message)
        If msg.Msg = WM_VSCROLL OrElse msg.Msg = WM_HSCROLL Then
            Me.Focus()
        End If
        MyBase.WndProc(msg)
    End Sub
#End Region


End Class
