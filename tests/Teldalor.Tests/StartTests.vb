''' <summary>
''' The main window loads an existing user, and each of the 13 content screens
''' its menus open comes up without an error.
''' </summary>
Public Class StartTests

    <Fact>
    Public Sub MainWindowShowsTheUserAndOpensEveryScreen()
        TestDb.Fresh()
        TestDb.AddUser("carl")
        Dim errors As New List(Of String)
        Dim onError As Threading.ThreadExceptionEventHandler = Sub(s, e) errors.Add(e.Exception.ToString)
        AddHandler Application.ThreadException, onError
        Try
            Dim m As MainForm = TestDb.Main
            m.Show()
            Application.DoEvents()
            Assert.Equal("carl", m.CBox_UserName.Text)
            For iType As Short = 1 To 13
                m.OpenPanel(iType)
                Application.DoEvents()
                Assert.Equal(iType, m.P_Panel)
                Assert.Equal(1, m.Panel2.Controls.Count)
            Next
            Assert.Empty(errors)
        Finally
            RemoveHandler Application.ThreadException, onError
            TestDb.Main.Hide()
        End Try
    End Sub
End Class
