Namespace My
    ' The start of the main program: the MDI main window, with the splash screen while it loads.
    Partial Friend Class MyApplication
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.ReportDialogs.My.Forms.MainForm2
        End Sub
        Protected Overrides Sub OnCreateSplashScreen()
            Me.SplashScreen = Global.ReportDialogs.My.Forms.SplashScreen
        End Sub
    End Class
End Namespace
