Imports AdminReport

' The application layer the wizards read: paths, product texts, report catalogue and helpers.
' Each member hands on to part 007 (AdminReport) where the job stands there.
Namespace Global.AppCore

    Public Class AppEnvironment

        ''' <summary>
        ''' Each of the five fields is filled from AppCommon when an instance is built, so Title,
        ''' Caption and ProductCaption all carry the same text, ProductTitleWithAcronym.
        ''' </summary>
        Public Class AppInfo2
            Public ProductName As String = AppCommon.ProductFullTitle
            Public ProductCaption As String = AppCommon.ProductTitleWithAcronym
            Public ApplicationName As String = AppCommon.ProductAcronym
            Public Title As String = AppCommon.ProductTitleWithAcronym
            Public Caption As String = AppCommon.ProductTitleWithAcronym
        End Class

        ''' <summary>
        ''' A fresh AppInfo2 is built on every call, so the texts are read from AppCommon at call
        ''' time and callers never share one instance.
        ''' </summary>
        Public Shared Function AppInfo() As AppInfo2
            Return New AppInfo2
        End Function

        ' The settings root: ARKSPSettings lies under it.
        Public Shared ReadOnly Property LocalRootFolderPath() As String
            Get
                Return AppCommon.AppDataPath
            End Get
        End Property

        ' The program's own folder.
        Public Shared ReadOnly Property ApplicationPath() As String
            Get
                ' Assembly.Location is the full path of the file that holds AppEnvironment, and
                ' GetDirectoryName strips the file name from it, leaving the folder.
                Return IO.Path.GetDirectoryName(GetType(AppEnvironment).Assembly.Location)
            End Get
        End Property

        ' "" when the farm can be read, else the message to show.
        Public Shared Function CheckPermission() As String
            Return AppCommon.CheckContentServicePermission()
        End Function

        Public Shared Function IsIisLogDirectoryConfigured() As Boolean
            Return AppCommon.CheckIisLogUsageSettings()
        End Function

        ' The quick-reports wizard's choice and presets.
        Public Shared CurrentQuickReportsWizardId As String = ""
        ''' <summary>
        ''' These shared fields live for the whole process. Values set in one wizard run stay until
        ''' something reassigns them, and SelectedReportNode is Nothing until one is chosen.
        ''' </summary>
        Public Shared CurrentQuickReportsDataId As String = ""
        Public Shared SelectedReportNode As TreeNode
        Public Shared ReportType As String = ""
        Public Shared ListUrl As String = ""
        Public Shared Scope As String = ""

        ''' <summary>
        ''' Only a second name for ListUrl: reading or writing it reads or writes the same shared
        ''' field.
        ''' </summary>
        Public Shared Property __n44e50735949f44cf15161f1c() As String
            Get
                Return ListUrl
            End Get
            Set(ByVal value As String)
                ListUrl = value
            End Set
        End Property
        ''' <summary>
        ''' Only a second name for Scope, backed by the same shared field.
        ''' </summary>
        Public Shared Property __n10c63c5851a26f5fdee69a81() As String
            Get
                Return Scope
            End Get
            Set(ByVal value As String)
                Scope = value
            End Set
        End Property

        ' The e-mail settings (smtp server, sender) from the server settings file.
        Public Shared Sub Emailsettings(ByRef path As String, ByRef server As String, ByRef auth As String, ByRef user As String, ByRef pwd As String, ByRef smtp As String, ByRef sender As String, ByRef dirServer As String, ByRef dirOption As String, ByRef dirUser As String, ByRef dirPwd As String, ByRef truncDays As Integer, ByRef lastTruncDate As Date, ByRef truncDisabled As Boolean)
            ' Every argument is ByRef and passed by position, so the caller's own variables
            ' receive whatever ReadServerSettingsFromXml stores, and the order must match that
            ' method's parameter list.
            AppCommon.ReadServerSettingsFromXml(path, server, auth, user, pwd, smtp, sender, dirServer, dirOption, dirUser, dirPwd, truncDays, lastTruncDate, truncDisabled)
        End Sub

        ' Names resolved to e-mail addresses.
        Public Shared ResolvedAddresses As New Dictionary(Of String, String)
        ''' <summary>
        ''' New Dictionary(Of String, String) uses the default string comparer, which is
        ''' case-sensitive, so keys differing only in case are separate entries.
        ''' </summary>
        Public Shared EmailDetails As New Dictionary(Of String, String)
        ''' <summary>
        ''' Both flags start as False and are shared process-wide like the fields above.
        ''' </summary>
        Public Shared IsCancelClass As Boolean
        Public Shared ErrorMessageMailAddress As Boolean
    End Class

    Public Class ReportCatalog

        ' "name|image|key;…" for the categories, or the category's report names.
        Public Shared Function GetReportList(Optional ByVal category As String = "") As String
            ' VB's = treats Nothing as equal to "", so both an omitted category and Nothing return
            ' the scope list; any other value returns that category's report names.
            If category = "" Then Return ReportTableManager.GetReportScopes()
            Return ReportTableManager.GetReportNames(category)
        End Function
        ''' <summary>
        ''' For a non-empty category this gives the same result as GetReportList. An empty category
        ''' is passed straight to GetReportNames instead of switching to the scope list.
        ''' </summary>
        Public Shared Function GetReportNames(ByVal category As String) As String
            Return ReportTableManager.GetReportNames(category)
        End Function

        Public Shared Function GetCategoryDescription(ByVal category As String) As String
            Return ReportTableManager.GetScopeDescription(category)
        End Function
        Public Shared Function GetReportDescription(ByVal scope As String, ByVal reportName As String) As String
            Return ReportTableManager.GetReportDescription(scope, reportName)
        End Function

        ' "|"-separated field names.
        Public Shared Function GetReportFields(ByVal scope As String, ByVal reportName As String, ByVal showVersionInfo As Boolean) As String
            Return ReportTableManager.GetReportColumnList(scope, reportName, showVersionInfo)
        End Function
        ''' <summary>
        ''' The scope is looked up from the report name through ReportManager.GetReportScope, so
        ''' callers need only the name. The result matches GetReportFields(GetReportScope(name),
        ''' name, showVersionInfo).
        ''' </summary>
        Public Shared Function getFields(ByVal reportName As String, ByVal template As String, ByVal showVersionInfo As Boolean) As String
            Return ReportTableManager.GetReportColumnList(ReportWizard.ReportManager.GetReportScope(reportName), reportName, showVersionInfo)
        End Function
        ''' <summary>
        ''' Resolves the scope from the report name, then returns the table name that GetTableName
        ''' gives for that scope and report.
        ''' </summary>
        Public Shared Function getFieldID(ByVal reportName As String, ByVal template As String) As String
            Return GetTableName(ReportWizard.ReportManager.GetReportScope(reportName), reportName)
        End Function
        ''' <summary>
        ''' Only the scope comes from the report name; tableName and field are passed on unchanged.
        ''' </summary>
        Public Shared Function getFieldDataType(ByVal reportName As String, ByVal tableName As String, ByVal field As String) As String
            Return GetColumnType(ReportWizard.ReportManager.GetReportScope(reportName), tableName, field)
        End Function
        Public Shared Function GetTableName(ByVal scope As String, ByVal reportName As String) As Object
            Return ReportTableManager.GetTableName(scope, reportName)
        End Function
        Public Shared Function GetColumnType(ByVal scope As String, ByVal tableName As String, ByVal field As String) As String
            Return ReportTableManager.GetFieldDataType2(scope, tableName, field)
        End Function

        ' The columns of the settings files.
        Public Shared Sub GetReportCustomReportSettingsStructure(ByVal table As DataTable)
            ' Each Get…Structure method adds columns to the DataTable the caller passes in and
            ' returns nothing, so the caller keeps and uses that table.
            ReportTableManager.AddCustomReportColumns(table)
        End Sub
        Public Shared Sub GetTaskPropertiesTableStructure(ByVal table As DataTable)
            ReportTableManager.AddTaskScheduleColumns(table)
        End Sub
        Public Shared Sub GetApplicationLaunchSettingsStructure(ByVal table As DataTable)
            ReportTableManager.AddRecentTasksColumn(table)
        End Sub
        Public Shared Sub GetReportSettingsStructure(ByVal table As DataTable)
            ReportTableManager.AddReportTaskColumns(table)
        End Sub
        Public Shared Sub GetReportExportSettingsStructure(ByVal table As DataTable)
            ReportTableManager.AddDeliveryOptionColumns(table)
        End Sub
        Public Shared Sub GetTaskHistoryTableStructure(ByVal table As DataTable)
            ReportTableManager.AddTaskLogColumns(table)
        End Sub
    End Class

    Public Class DateFieldHelper

        Public Shared Function IsAuditReport(ByVal reportName As String) As Boolean
            Return ReportHelpers.IsAuditStyleReport(reportName)
        End Function
        ' Reports whose data carries dates take a "last N days" filter.
        Public Shared Function HasDaysFilter(ByVal reportName As String) As Boolean
            ' True when either check holds; OrElse skips the activity check once the audit check
            ' is True.
            Return ReportHelpers.IsAuditStyleReport(reportName) OrElse ReportHelpers.IsActivityReport(reportName)
        End Function
        ''' <summary>
        ''' HasSubSitesSummary, IsDailyLogEntity and IsCRMATemplate all call IsMonthlyUsageReport,
        ''' so they always agree for the same string.
        ''' </summary>
        Public Shared Function HasSubSitesSummary(ByVal reportName As String) As Boolean
            Return ReportHelpers.IsMonthlyUsageReport(reportName)
        End Function

        ' Group-by fields, "|"-separated, and the default among them.
        Public Shared Function GetAuditFields(ByVal reportName As String) As String
            ' GetReportColumns is called without the isSite flag here, whereas GetGroupByFields
            ' passes one.
            Return ReportHelpers.GetReportColumns(reportName)
        End Function
        Public Shared Function GetGroupByFields(ByVal reportName As String, ByVal isSite As Boolean) As String
            Return ReportHelpers.GetReportColumns(reportName, isSite)
        End Function
        Public Shared Function GetDefaultGroupBy(ByVal reportName As String) As String
            Return ReportHelpers.GetReportUrlScope(reportName)
        End Function

        ' The monthly usage reports and their fields.
        Public Shared Function IsDailyLogEntity(ByVal entity As String) As Boolean
            Return ReportHelpers.IsMonthlyUsageReport(entity)
        End Function
        Public Shared Function GetDailyLogFields(ByVal entity As String) As String
            Return ReportHelpers.GetUsageReportHeaders(entity)
        End Function
        Public Shared Function IsCRMATemplate(ByVal template As String) As Boolean
            Return ReportHelpers.IsMonthlyUsageReport(template)
        End Function
        Public Shared Function getCRMAField(ByVal template As String) As String
            Return ReportHelpers.GetUsageReportHeaders(template)
        End Function

        ' A scheduler start time as "HH:mm".
        Public Shared Function ConvertTimeStamp(ByVal value As String) As String
            ' CDate parses the text under the current culture, so "2:05 PM" becomes "14:05". "HH"
            ' gives a 24-hour hour, and text CDate cannot parse throws instead of returning a
            ' value.
            Return Format(CDate(value), "HH:mm")
        End Function
    End Class

    Public Class SqlDatabaseHelper
        ''' <summary>
        ''' Both methods pass adminTask and processId through unchanged and return the utility's
        ''' Boolean as is.
        ''' </summary>
        Public Shared Function DatabaseExists(ByVal name As String, ByVal adminTask As Boolean, ByVal processId As String) As Boolean
            Return DatabaseUtilities.DoesDatabaseExist(name, adminTask, processId)
        End Function
        Public Shared Function DeleteDatabase(ByVal name As String, ByVal adminTask As Boolean, ByVal processId As String) As Boolean
            Return DatabaseUtilities.DeleteDatabase(name, adminTask, processId)
        End Function
    End Class
End Namespace

Namespace Global.Utilities
    Public Class TextNormalizer
        Public Shared Function Trim(ByVal value As String, ByVal nothingAsEmpty As Boolean) As String
            ' Nothing becomes "" when nothingAsEmpty is True and stays Nothing otherwise. Any
            ' other string loses its leading and trailing white space, so "  a " gives "a".
            If value Is Nothing Then Return If(nothingAsEmpty, "", Nothing)
            Return value.Trim()
        End Function
        Public Shared Function HasValue(ByVal value As String) As Boolean
            ' Nothing, "" and white-space-only text all trim to "", so each of them gives False.
            Return Trim(value, True) <> ""
        End Function
    End Class
End Namespace
