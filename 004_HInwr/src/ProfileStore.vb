Imports System.IO
Imports AdminReport
Imports Pelvera.Office.Application.WindowsManagement

''' <summary>
''' The profile tool's environment: product details for the log headers and the start-up folder
''' (007 AppCommon).
''' </summary>
Public Class AppEnvironment

    Public Shared StartupPath As String

    Public Class ProductDetails
        Public ProductName As String
        Public ProductLongName As String
        Public ProductVersion As String
        Public ProductType As String
    End Class

    Public Shared Function GetProductInfo() As ProductDetails
        If String.IsNullOrEmpty(AppCommon.ProductInfo.ProductCode) Then AppCommon.SetDefaultProductInfo()
        Dim details As New ProductDetails
        details.ProductName = AppCommon.ProductInfo.ProductName
        details.ProductLongName = AppCommon.ProductInfo.ProductFullName
        details.ProductVersion = AppCommon.ProductInfo.ProductVersion
        details.ProductType = AppCommon.ProductInfo.Edition
        Return details
    End Function

    Public Shared Function GetSharepointVersion() As String
        Return AppCommon.GetSharePointVersion()
    End Function

End Class

''' <summary>
''' The logon profiles of the account the tool runs under: each login with its password in the
''' credential store that the suite reads them from (005 WindowsManagement).
''' </summary>
Public Module ProfileStore

    Public CommonApplicationDataFolder As String
    Public ConfigurationFile As String
    Public ConfigUserFilePath As String

    ''' <summary>The current user's data folder: ARKSP2007 under the user's documents.</summary>
    Public Function GetCurrentUserDocumentPath() As String
        Return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments), "ARKSP2007")
    End Function

    Public Sub CreateDataDirectory()
        Directory.CreateDirectory(ConfigUserFilePath)
    End Sub

    Public Function IsProfileExists(ByVal login As String) As Boolean
        Return CredentialStore.LoadCredentials(login)
    End Function

    Public Function CreateProfile(ByVal login As String, ByVal password As String) As Boolean
        WindowsProfileStore.AddCredential(login, password)
        Return True
    End Function

    ''' <summary>Stores the new password of an existing profile.</summary>
    Public Sub UpdateProfile(ByVal login As String, ByVal password As String)
        WindowsProfileStore.UpdateCredential(login, password)
    End Sub

End Module
