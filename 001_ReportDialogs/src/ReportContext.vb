' The report chosen in the Quick Reports wizard (name, category, scope, URL), read by the report
' windows; the wizard's own record (009 RecordState) carries the same values.
Public Class ReportContext
    Public NameOfReport As String = ""
    Public Category As String = ""
    Public ScopeOfReport As Integer
    Public GetVariable As String = ""

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Copies the wizard's record: Label becomes the name, Tooltip the category, Order the scope
    ''' and Format the URL that GetUrl returns.
    ''' </summary>
    Public Sub New(ByVal state As ReportWizard.RecordState)
        NameOfReport = state.Label
        Category = state.Tooltip
        ScopeOfReport = state.Order
        GetVariable = state.Format
    End Sub

    Public ReadOnly Property GetConnectionString() As String
        Get
            ' Read from AppPaths on each call, so it follows any change there.
            Return AppPaths.AppPaths.GetConnectionInfo().ConnectionString
        End Get
    End Property

    Public Function GetReportName() As String
        Return NameOfReport
    End Function
    Public Function GetReportCategory() As String
        Return Category
    End Function
    ''' <summary>
    ''' Returns the category text, the same value as GetReportCategory.
    ''' </summary>
    Public Function GetReportScope() As String
        Return Category
    End Function
    Public Function GetScope() As Integer
        Return ScopeOfReport
    End Function
    Public Function GetUrl() As String
        Return GetVariable
    End Function
    Public Function GetUrlRecursiveAll() As Boolean
        ' True only for scope 1, so scope 0 or 2 gives False.
        Return ScopeOfReport = 1
    End Function
    Public Function __n9ebc962ef89a3d498e5b5697() As String
        Return GetUrl()
    End Function
    Public Function __n55433307fa7642c3c7c08b01() As String
        Return GetReportCategory()
    End Function

    ''' <summary>
    ''' A shallow copy. Because the fields are strings and an integer, reassigning them on the copy
    ''' leaves this instance unchanged.
    ''' </summary>
    Public Function Clone() As AppGlobals.ReportContext
        Return CType(MemberwiseClone(), AppGlobals.ReportContext)
    End Function
End Class
