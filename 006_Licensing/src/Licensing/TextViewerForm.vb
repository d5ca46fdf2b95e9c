Namespace Licensing
    ''' <summary>The licence text viewer, showing the licence agreement that sits in the program folder.</summary>
    Friend Class TextViewerForm
        Inherits LicenseViewForm

        Public Sub ConfigureView()
            LicenseFilePath = LicenseAgreementFile
            AddHandler Shown, AddressOf ShowAgreement
        End Sub

        Private Sub ShowAgreement(ByVal sender As Object, ByVal e As EventArgs)
            LoadLicenseFile(IO.Path.Combine(Application.StartupPath, LicenseAgreementFile))
        End Sub
    End Class
End Namespace
