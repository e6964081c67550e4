Namespace My
    ' The start: the splash screen, then the main window through My.Forms, so that MainForm.Default,
    ' MainForm.rm and My.Forms.MainForm.rm are the same object.
    Partial Friend Class MyApplication
        Protected Overrides Sub OnCreateSplashScreen()
            Me.SplashScreen = Global.Teldalor.SplashScreen1
        End Sub

        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.Teldalor.MainForm
        End Sub
    End Class
End Namespace
