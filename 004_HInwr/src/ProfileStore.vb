Imports System.IO
Imports System.Xml

''' <summary>
''' The profile tool's environment: product details for the log headers and the start-up folder.
''' </summary>
Public Class AppEnvironment

    Public Shared StartupPath As String

    Public Class ProductDetails
        Public ProductName As String = "ARKSP"
        Public ProductLongName As String = "Admin Report Kit for SharePoint 2007"
        Public ProductVersion As String = "4.1"
        Public ProductType As String = If(Environment.Is64BitProcess, "x64 edition", "x86 edition")
    End Class

    Public Shared Function GetProductInfo() As ProductDetails
        Return New ProductDetails()
    End Function

    ''' <summary>The version SharePoint records in the registry, or empty when it is not installed.</summary>
    Public Shared Function GetSharepointVersion() As String
        Using key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Shared Tools\Web Server Extensions\12.0")
            If key Is Nothing Then Return ""
            Return CStr(key.GetValue("Version", ""))
        End Using
    End Function

End Class

''' <summary>
''' The user's profiles: Profiles.xml in the user's data folder holds each profile by name with the
''' commands added to it.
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

    Private Function ProfilesFile() As String
        Return Path.Combine(ConfigUserFilePath, "Profiles.xml")
    End Function

    Private Function LoadProfiles() As XmlDocument
        Dim document As New XmlDocument()
        If File.Exists(ProfilesFile()) Then
            document.Load(ProfilesFile())
        Else
            document.AppendChild(document.CreateElement("Profiles"))
        End If
        Return document
    End Function

    Private Function FindProfile(ByVal document As XmlDocument, ByVal profileName As String) As XmlElement
        For Each profile As XmlElement In document.DocumentElement.SelectNodes("Profile")
            If String.Equals(profile.GetAttribute("Name"), profileName, StringComparison.OrdinalIgnoreCase) Then Return profile
        Next
        Return Nothing
    End Function

    Public Function IsProfileExists(ByVal profileName As String) As Boolean
        Return FindProfile(LoadProfiles(), profileName) IsNot Nothing
    End Function

    Public Function CreateProfile(ByVal profileName As String, ByVal commands As String) As Boolean
        Dim document As XmlDocument = LoadProfiles()
        Dim profile As XmlElement = document.CreateElement("Profile")
        profile.SetAttribute("Name", profileName)
        document.DocumentElement.AppendChild(profile)
        document.Save(ProfilesFile())
        AddCommandsToRibbon(profileName, commands)
        Return True
    End Function

    ''' <summary>Adds each command of the comma- or semicolon-separated list that the profile lacks.</summary>
    Public Sub AddCommandsToRibbon(ByVal profileName As String, ByVal commands As String)
        Dim document As XmlDocument = LoadProfiles()
        Dim profile As XmlElement = FindProfile(document, profileName)
        Dim existing As New List(Of String)
        For Each node As XmlNode In profile.SelectNodes("Command")
            existing.Add(node.InnerText)
        Next
        For Each command As String In commands.Split(New Char() {","c, ";"c}, StringSplitOptions.RemoveEmptyEntries)
            command = command.Trim()
            If command.Length > 0 AndAlso Not existing.Contains(command) Then
                profile.AppendChild(document.CreateElement("Command")).InnerText = command
                existing.Add(command)
            End If
        Next
        document.Save(ProfilesFile())
    End Sub

End Module
