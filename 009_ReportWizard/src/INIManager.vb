''' <summary>
''' Stores six report text settings, each in its own private field behind a plain property, and
''' exposes the same values again under alias names. The aliases hold no storage of their own. Each
''' one forwards to one of the six base properties, so several names read and write one field.
''' ReportWindow keeps a single shared ReportOptions instance as the default and hands it out
''' through a read-only property, so every caller works on the same object.
''' </summary>
Public Class ReportOptions

    ''' <summary>
    ''' Title is the most shared field. ReportTitle, ReportName, ReportDisplayName and
    ''' DefaultCRSource all read and write it, so setting DefaultCRSource to "Sales" also makes
    ''' ReportName return "Sales".
    ''' </summary>
    Private _title As String = String.Empty
    ''' <summary>
    ''' Subtitle is reached only through ReportType, so a report type written there is what Subtitle
    ''' returns.
    ''' </summary>
    Private _subtitle As String = String.Empty
    ''' <summary>
    ''' Footer has one alias, DefaultCRTitle, and the two names always hold the same value.
    ''' </summary>
    Private _footer As String = String.Empty
    ''' <summary>
    ''' Unlike the other fields, this one has no initializer, so Version returns Nothing until it is
    ''' set. Callers that concatenate or measure it must allow for that.
    ''' </summary>
    Private _version As String
    ''' <summary>
    ''' Description backs four aliases: FilterSettings, ConditionStr, NewFilter and
    ''' DefaultCRCriteria. A string written through one of them overwrites whatever any of the
    ''' others last stored.
    ''' </summary>
    Private _description As String = String.Empty
    ''' <summary>
    ''' Author backs both SelectedColumns and DefaultCRFields, so a column list and the default
    ''' field list cannot hold different values at the same time.
    ''' </summary>
    Private _author As String = String.Empty

    Public Property Title() As String
        Get
            Return _title
        End Get
        Set(ByVal value As String)
            _title = value
        End Set
    End Property

    Public Property Subtitle() As String
        Get
            Return _subtitle
        End Get
        Set(ByVal value As String)
            _subtitle = value
        End Set
    End Property

    Public Property Footer() As String
        Get
            Return _footer
        End Get
        Set(ByVal value As String)
            _footer = value
        End Set
    End Property

    Public Property Author() As String
        Get
            Return _author
        End Get
        Set(ByVal value As String)
            _author = value
        End Set
    End Property

    Public Property Version() As String
        Get
            Return _version
        End Get
        Set(ByVal value As String)
            _version = value
        End Set
    End Property

    Public Property Description() As String
        Get
            Return _description
        End Get
        Set(ByVal value As String)
            _description = value
        End Set
    End Property


    ' The names the custom-report pages use for the options above.
    Public Property ReportTitle() As String
        Get
            Return Title
        End Get
        Set(ByVal value As String)
            Title = value
        End Set
    End Property
    Public Property ReportName() As String
        Get
            Return Title
        End Get
        Set(ByVal value As String)
            Title = value
        End Set
    End Property
    Public Property ReportDisplayName() As String
        Get
            Return Title
        End Get
        Set(ByVal value As String)
            Title = value
        End Set
    End Property
    Public Property ReportType() As String
        Get
            Return Subtitle
        End Get
        Set(ByVal value As String)
            Subtitle = value
        End Set
    End Property
    Public Property SelectedColumns() As String
        Get
            Return Author
        End Get
        Set(ByVal value As String)
            Author = value
        End Set
    End Property
    Public Property FilterSettings() As String
        Get
            Return Description
        End Get
        Set(ByVal value As String)
            Description = value
        End Set
    End Property
    Public Property ConditionStr() As String
        Get
            Return Description
        End Get
        Set(ByVal value As String)
            Description = value
        End Set
    End Property
    Public Property NewFilter() As String
        Get
            Return Description
        End Get
        Set(ByVal value As String)
            Description = value
        End Set
    End Property
    Public Property DefaultCRTitle() As String
        Get
            Return Footer
        End Get
        Set(ByVal value As String)
            Footer = value
        End Set
    End Property
    ''' <summary>
    ''' Forwards to Version, so this returns Nothing rather than an empty string until something
    ''' sets it, unlike every other alias here.
    ''' </summary>
    Public Property DefaultCRDescription() As String
        Get
            Return Version
        End Get
        Set(ByVal value As String)
            Version = value
        End Set
    End Property
    Public Property DefaultCRSource() As String
        Get
            Return Title
        End Get
        Set(ByVal value As String)
            Title = value
        End Set
    End Property
    Public Property DefaultCRFields() As String
        Get
            Return Author
        End Get
        Set(ByVal value As String)
            Author = value
        End Set
    End Property
    Public Property DefaultCRCriteria() As String
        Get
            Return Description
        End Get
        Set(ByVal value As String)
            Description = value
        End Set
    End Property

End Class

Public Class ReportWindow

    ''' <summary>
    ''' Freezes repainting of one window. Only one window can be locked at a time.
    ''' </summary>
    Public Declare Function LockWindowUpdate Lib "user32" Alias "LockWindowUpdate" (ByVal hwndLock As IntPtr) As Integer

    Private Const ModuleName = "ReportManager"

    ''' <summary>
    ''' A single instance shared by every ReportWindow. Changing a property here changes the
    ''' defaults everywhere, and since this is a public field, any caller can replace the whole
    ''' object.
    ''' </summary>
    Public Shared DefaultOptions As New ReportOptions

    ''' <summary>
    ''' Returns the current DefaultOptions object itself rather than a separate instance. The
    ''' property is read-only, but the object it returns can still be changed through its setters.
    ''' If DefaultOptions is reassigned, this returns the new instance from then on.
    ''' </summary>
    Public Shared ReadOnly Property ReportState() As ReportOptions
        Get
            Return DefaultOptions
        End Get
    End Property

End Class
