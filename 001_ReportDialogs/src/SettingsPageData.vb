''' <summary>
''' Six data classes hold the values for the settings pages. Each one has public fields for its
''' values: SQL Server connection details, directory server details, SMTP details, or a DataSet of
''' log data. Each also has a Modified flag stored in a private field and implements
''' IWelcomeContract.Acknowledge. The navigator in this document casts its Object argument to one of
''' these classes by page name and passes that same instance to the matching view.
''' </summary>
Public Class SqlServerSettings
    Implements IWelcomeContract
    Public ServerName As String
    Public DatabaseName As String
    Public UserName As String
    Public Password As String
    ''' <summary>
    ''' A Boolean field starts as False. Nothing in these classes changes it, so it only becomes
    ''' True when a caller uses the Modified setter.
    ''' </summary>
    Private _modified As Boolean
    Public Property Modified() As Boolean
        Get
            Return _modified
        End Get
        Set(ByVal value As Boolean)
            _modified = value
        End Set
    End Property
    Public Sub Acknowledge() Implements IWelcomeContract.Acknowledge
    End Sub
    Public Enum [Option]
        First
        Second
    End Enum
End Class
Public Class DirectoryServerSettings
    Implements IWelcomeContract
    Public ServerAddress As String
    Public UserName As String
    Public SearchBase As String
    Public Domain As String
    Private _modified As Boolean
    Public Property Modified() As Boolean
        Get
            Return _modified
        End Get
        Set(ByVal value As Boolean)
            _modified = value
        End Set
    End Property
    Public Sub Acknowledge() Implements IWelcomeContract.Acknowledge
    End Sub
End Class
Public Class EmailSettings
    Implements IWelcomeContract
    Public SmtpServer As String
    Public SenderAddress As String
    Private _modified As Boolean
    Public Property Modified() As Boolean
        Get
            Return _modified
        End Get
        Set(ByVal value As Boolean)
            _modified = value
        End Set
    End Property
    Public Sub Acknowledge() Implements IWelcomeContract.Acknowledge
        Try
        Catch ex As Exception

        End Try

    End Sub
End Class
Public Class IisLogSettings
    Implements IWelcomeContract
    ''' <summary>
    ''' The DataSet is created along with each instance, so LogData is not Nothing unless a caller
    ''' replaces it. Because it is a public field, the view gets the very same DataSet through this
    ''' object.
    ''' </summary>
    Public LogData As New System.Data.DataSet
    Private _modified As Boolean
    Public Property Modified() As Boolean
        Get
            Return _modified
        End Get
        Set(ByVal value As Boolean)
            _modified = value
        End Set
    End Property
    Public Sub Acknowledge() Implements IWelcomeContract.Acknowledge
    End Sub
End Class
''' <summary>
''' This class holds only the Modified flag. It has none of the value fields that the SQL, directory
''' and email settings classes carry.
''' </summary>
Public Class AuditSettings
    Implements IWelcomeContract
    Private _modified As Boolean
    Public Property Modified() As Boolean
        Get
            Return _modified
        End Get
        Set(ByVal value As Boolean)
            _modified = value
        End Set
    End Property
    Public Sub Acknowledge() Implements IWelcomeContract.Acknowledge
    End Sub
End Class
Public Class ProfileManagerSettings
    Implements IWelcomeContract
    Private _modified As Boolean
    Public Property Modified() As Boolean
        Get
            Return _modified
        End Get
        Set(ByVal value As Boolean)
            _modified = value
        End Set
    End Property
    Public Sub Acknowledge() Implements IWelcomeContract.Acknowledge
    End Sub
End Class
