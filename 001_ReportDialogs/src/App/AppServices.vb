' The program's other names for My.Forms (the default form instances).
Namespace Global.AppLauncher
    ''' <summary>
    ''' Both modules return the same My.Forms object, so AppLauncher.AppServices.Forms and
    ''' App.AppServices.Forms reach the same default form instances, such as MainForm2.
    ''' </summary>
    Public Module AppServices
        Friend ReadOnly Property Forms() As Global.ReportDialogs.My.MyProject.MyForms
            Get
                Return Global.ReportDialogs.My.MyProject.Forms
            End Get
        End Property
    End Module
End Namespace
Namespace Global.App
    Public Module AppServices
        Friend ReadOnly Property Forms() As Global.ReportDialogs.My.MyProject.MyForms
            Get
                Return Global.ReportDialogs.My.MyProject.Forms
            End Get
        End Property
    End Module
End Namespace
