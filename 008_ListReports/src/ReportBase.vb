<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("ReportWizard")>
<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("Tests")>

''' <summary>
''' Base of the three collectors. It holds the progress context fields the collectors read and the
''' members the task runner calls on each of them; each collector hands those on to its own
''' members below.
''' </summary>
Public MustInherit Class ReportBase

    ''' <summary>
    ''' Has no initializer, so it stays Nothing until a derived collector assigns it; _progress, by
    ''' contrast, gets a fresh context with each collector instance.
    ''' </summary>
    Protected _context As ReportSettings.ReportContext
    Protected _progress As New ReportSettings.ReportContext

    ''' <summary>
    ''' Each collector overrides these by handing the call to its own members, so the task runner
    ''' can drive any of the three through a ReportBase reference.
    ''' </summary>
    Public MustOverride Sub SetTabName(ByVal name As String)
    ''' <summary>
    ''' The cancel flag is ByRef so a collector can pass a cancellation back to the runner; both
    ''' flags default to False when omitted.
    ''' </summary>
    Public MustOverride Sub GetReportDetails(Optional ByRef cancel As Boolean = False, Optional ByVal scheduled As Boolean = False)
    ''' <summary>
    ''' Each override returns its own context object (Session, Progress or Context), not either of
    ''' the fields above.
    ''' </summary>
    Public MustOverride Function GetReportCollectionProcess() As ReportSettings.ReportContext
    ''' <summary>True when an IIS log directory was missing or could not be listed.</summary>
    Public MustOverride Function CheckDatabaseRecordExists() As Boolean
    ''' <summary>
    ''' Each collector fills the two list members from different sources; for example, the web
    ''' application collector returns its pending and completed item lists.
    ''' </summary>
    Public MustOverride Function GetAccessDeniedDirectories() As ArrayList
    Public MustOverride Function GetMissingDirectories() As ArrayList

End Class

''' <summary>The program's own filter of change-log entries.</summary>
Public Enum ChangeKind
    ''' <summary>
    ''' Members are numbered from 0 in declaration order (Created is 0, AnyModification is 3), so
    ''' any stored integer value depends on this order.
    ''' </summary>
    Created
    ItemUpdated
    ItemDeleted
    AnyModification
End Enum

''' <summary>The list collector under the name the task runner uses.</summary>
Public Class ListReport
    Inherits ListReportGenerator

    ''' <summary>
    ''' Friend, so only this assembly and the two assemblies named by InternalsVisibleTo above can
    ''' construct it; the arguments pass through unchanged and in the same order.
    ''' </summary>
    Friend Sub New(ByVal connectionString As String, ByVal category As String, ByVal scope As Integer, ByVal website As String, ByVal listTemplate As String, ByVal days As Integer, Optional ByVal byPassListCheck As Boolean = False, Optional ByVal isRunNow As Boolean = False, Optional ByVal taskName As String = "")
        MyBase.New(connectionString, category, scope, website, listTemplate, days, byPassListCheck, isRunNow, taskName)
    End Sub
End Class

''' <summary>The site collector under the name the task runner uses.</summary>
Public Class SiteReport
    Inherits SiteReportGenerator

    ''' <summary>
    ''' Follows the same pattern as ListReport; includeSubsites, isRunNow and taskName default to
    ''' False, False and an empty name.
    ''' </summary>
    Friend Sub New(ByVal connectionString As String, ByVal category As String, ByVal reportScope As Integer, ByVal siteUrl As String, ByVal retentionDays As Integer, Optional ByVal includeSubsites As Boolean = False, Optional ByVal isRunNow As Boolean = False, Optional ByVal taskName As String = "")
        MyBase.New(connectionString, category, reportScope, siteUrl, retentionDays, includeSubsites, isRunNow, taskName)
    End Sub
End Class

Partial Public Class ListReportGenerator
    Public Overrides Sub SetTabName(ByVal name As String)
        SetReportName(name)
    End Sub
    Public Overrides Sub GetReportDetails(Optional ByRef cancel As Boolean = False, Optional ByVal scheduled As Boolean = False)
        StartCollection(cancel, scheduled)
    End Sub
    Public Overrides Function GetReportCollectionProcess() As ReportSettings.ReportContext
        Return Session
    End Function
    Public Overrides Function CheckDatabaseRecordExists() As Boolean
        ' The status check maps to IsBusy here, to GetIsBusy in the site collector and to
        ' HasPathErrors in the web application collector.
        Return IsBusy()
    End Function
    Public Overrides Function GetAccessDeniedDirectories() As ArrayList
        ' Each list comes from a separate accessor: the list results for access-denied and the
        ' folder results for missing.
        Return GetListResults()
    End Function
    Public Overrides Function GetMissingDirectories() As ArrayList
        Return GetFolderResults()
    End Function
End Class

Partial Public Class SiteReportGenerator
    Public Overrides Sub SetTabName(ByVal name As String)
        SetReportName(name)
    End Sub
    Public Overrides Sub GetReportDetails(Optional ByRef cancel As Boolean = False, Optional ByVal scheduled As Boolean = False)
        StartStatusProcess(cancel, scheduled)
    End Sub
    Public Overrides Function GetReportCollectionProcess() As ReportSettings.ReportContext
        Return Progress
    End Function
    Public Overrides Function CheckDatabaseRecordExists() As Boolean
        Return GetIsBusy()
    End Function
    Public Overrides Function GetAccessDeniedDirectories() As ArrayList
        Return GetResults2()
    End Function
    Public Overrides Function GetMissingDirectories() As ArrayList
        Return GetResults()
    End Function
End Class

Partial Public Class WebApplicationReport
    Public Overrides Sub SetTabName(ByVal name As String)
        SetReportName(name)
    End Sub
    Public Overrides Sub GetReportDetails(Optional ByRef cancel As Boolean = False, Optional ByVal scheduled As Boolean = False)
        Run(cancel, scheduled)
    End Sub
    Public Overrides Function GetReportCollectionProcess() As ReportSettings.ReportContext
        Return Context
    End Function
    Public Overrides Function CheckDatabaseRecordExists() As Boolean
        Return HasPathErrors
    End Function
    Public Overrides Function GetAccessDeniedDirectories() As ArrayList
        Return PendingItems
    End Function
    Public Overrides Function GetMissingDirectories() As ArrayList
        Return CompletedItems
    End Function
End Class

Partial Public Class SharePointHelper
    ''' <summary>
    ''' Shared wrappers, so callers need no helper instance; the result is whatever the validators
    ''' return.
    ''' </summary>
    Public Shared Function IsValidSite(ByVal siteUrl As String) As Boolean
        Return ValidateSiteUrl(siteUrl)
    End Function
    Public Shared Function IsValidList(ByVal listUrl As String, Optional ByVal showError As Boolean = False) As Boolean
        Return ValidateListUrl(listUrl, showError)
    End Function
End Class
