' The settings screens' names for the application layer.
Namespace AppNamespace
    ''' <summary>The settings screens' names for the application layer (AppPaths.AppPaths).</summary>
    Public Class AppInfo
        Public Shared ReadOnly Property ApplicationDataFolderPath() As String
            Get
                Return AppPaths.AppPaths.AppDataPath
            End Get
        End Property
        Public Shared ReadOnly Property ApplicationDataPath() As String
            Get
                Return AppPaths.AppPaths.AppDataPath
            End Get
        End Property
        Public Shared ReadOnly Property ApplicationPath() As String
            Get
                Return AppPaths.AppPaths.AppDataPath
            End Get
        End Property
        Public Shared Function IsValidEmailAddress(ByVal addresses As String, Optional ByVal showMessage As Boolean = False) As Boolean
            Return AdminReport.AppCommon.ValidateEmailAddresses(addresses, showMessage)
        End Function
        ''' <summary>True when the name holds a character a file name may not (007 AppCommon).</summary>
        Public Shared Function SpecialCharCheck(ByVal name As String) As Boolean
            Return AdminReport.AppCommon.ValidateFileNameCharacters(name, False)
        End Function
        ''' <summary>Stores the login's profile for the task's account, with the same arguments as AppPaths.CreateUserProfile.</summary>
        Public Shared Function InsertProfileRecord(ByVal domain As String, ByVal userName As String, ByVal connectionType As Object, ByVal login As String, ByVal loginPassword As String) As Boolean
            Return AppPaths.AppPaths.CreateUserProfile(domain, userName, CStr(connectionType), login, loginPassword)
        End Function
    End Class
End Namespace
