' When the form loads, it shows the text of the license file in the application's startup folder.
#Region "Namespace"

Imports System.IO

#End Region

Public Class LicenseForm

#Region "Private"

    ''' <summary>
    ''' Licence Load
    ''' </summary>
    Private Sub License_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' If the file is absent, the text box keeps whatever text it already holds.
        If File.Exists(AppPaths.AppPaths.GetAppIdentity().ApplicationStartupPath & "\License.txt") Then
            Dim vReader As StreamReader = File.OpenText(AppPaths.AppPaths.GetAppIdentity().ApplicationStartupPath & "\" & "license.txt")
            Me.LicenseText.Text = vReader.ReadToEnd()
        End If
    End Sub

#End Region

End Class
