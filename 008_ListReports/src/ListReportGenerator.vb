' Collects SharePoint list data for one named report and writes it, row by row, into a SQL table.
' The constructor opens the target web, and for scope 3 it also resolves a single list from the
' URL. In task mode, StartCollection runs CollectListReportData2. That method opens the
' connection, prepares an empty table and insert command shaped like the report table, and
' dispatches on the report name to a collector. Collectors such as CollectListSummary and
' CollectListGeneralSettings share _processedCount and _totalCount for progress. Their writers add
' rows to the shared _reportTable and push them through _reportAdapter.
#Region " Imports ..."

Imports System.Data.SqlClient
Imports Microsoft.SharePoint
Imports Pelvera.Office.Application.Logging
Imports Pelvera.Office.Application.UI

#End Region

Partial Public Class ListReportGenerator
    Inherits ReportBase

#Region " Public & Private Members ..."

    Private _cancelRequested As Boolean
    Private _processedCount As Integer
    ''' <summary>
    ''' Denominator for progress percentages: 1 in list scope, otherwise the filtered list count set
    ''' by each collector before writers run.
    ''' </summary>
    Private _totalCount As Integer
    ''' <summary>
    ''' Scope 3 means _siteUrl names a single list rather than a web; every branch on this value in
    ''' the class treats it that way.
    ''' </summary>
    Private _reportScope As Integer
    Private _daysBack As Integer
    Private _elapsedTicks As Long
    Private _siteUrl As String
    Private _listFilter As String
    Private _sourceName As String
    Private _tableName As String
    Private _reportName As String
    ''' <summary>
    ''' Last path segment of a scope-3 URL, used both to look up the list and as the folder path
    ''' passed to GetFolder.
    ''' </summary>
    Private _currentListTitle As String
    Private _serverName As String
    Private _taskName As String
    Private _rootFolderUrl As String
    Private _isRunNow As Boolean = False
    Private _currentWeb As SPWeb
    Private _currentList As SPList
    Private _connection As System.Data.SqlClient.SqlConnection = Nothing
    ''' <summary>
    ''' Starts empty; CollectListReportData2 fills it with the report table's columns only, and
    ''' writers add rows to it.
    ''' </summary>
    Private _reportTable As New DataTable
    ''' <summary>
    ''' Its SelectCommand and InsertCommand are set in CollectListReportData2; writers call Update
    ''' after each row added.
    ''' </summary>
    Private _reportAdapter As New SqlDataAdapter
    Private RequestRecord As Object
    Private _pendingText As String
    Private _pendingObject As Object
    Private _isRunning As Boolean = False
    Private SettingsLoaded As Boolean
    Private _hadErrors As Boolean = False
    Private _listResults As New ArrayList
    Private _folderResults As New ArrayList

    Public ReportStartDate As DateTime

    Private WithEvents ProcessStatus As New ProcessStatusUpdater(True)
    Private _session As New ReportSettings.ReportContext

    Private _resultsByUrl As New Hashtable
    Private TotalWork As Integer = 0
    Private Progress As Integer = 0
    Private BaseProgress As Integer = 0
    Private _changesTotal As Integer = 0
    Private _changesProcessed As Integer = 0
    Private UserNames As New Hashtable
    Private WebTitles As New Hashtable
    Private ListTitles As New Hashtable
    Private _permissionCache As New Hashtable
    Private _listCount As Double

#End Region

#Region " New(ByVal connectionString As String, ByVal category As String, ByVal scope As Integer, ByVal website As String)..."
    Friend Sub New(ByVal connectionString As String, ByVal category As String, ByVal scope As Integer, ByVal website As String, ByVal listTemplate As String, ByVal days As Integer, Optional ByVal byPassListCheck As Boolean = False, Optional ByVal isRunNow As Boolean = False, Optional ByVal taskName As String = "")

        _serverName = connectionString
        _sourceName = category
        _reportScope = scope
        _siteUrl = website
        _daysBack = days
        _listFilter = listTemplate
        ' The bypass flag is kept in SettingsLoaded.
        SettingsLoaded = byPassListCheck
        _isRunNow = isRunNow
        _taskName = taskName
        ' Errors from here on are logged and execution resumes at the next statement, so the
        ' object is always constructed; a failed open leaves _currentWeb as Nothing, which the
        ' check below tolerates.
        On Error GoTo ErrorHandler
        If _reportScope = 3 Then
            If _siteUrl.EndsWith("/") = True Then
                _siteUrl = Mid(_siteUrl, 1, Len(_siteUrl) - 1)
            End If

            Dim webURl As String

            webURl = Mid(_siteUrl, 1, InStrRev(_siteUrl, "/") - 1)

            If LCase(_siteUrl & "/").EndsWith("/lists/") = True Then
                webURl = Mid(_siteUrl, 1, InStrRev(_siteUrl, "/") - 1)
            End If
            _currentListTitle = Mid(_siteUrl, InStrRev(_siteUrl, "/") + 1)

            _currentWeb = New SPSite(webURl).OpenWeb

            If Not _currentWeb Is Nothing Then
                ' Set before the lookup so list objects fetched from this collection carry their
                ' root folder, which is read just below.
                _currentWeb.Lists.IncludeRootFolder = True
                _currentList = GetListFromInternalName2(_currentWeb, _currentListTitle)
                If Not _currentList Is Nothing Then
                    _rootFolderUrl = _currentList.RootFolder.Url
                End If

            End If
        Else
            _currentWeb = New SPSite(_siteUrl).OpenWeb
        End If

        Exit Sub
ErrorHandler:
        ErrorLog.ActiveErrorLogWriter.WriteToLog("ListReportCategory", "New()", Err.Number & vbTab & Err.Description & vbTab & _siteUrl)
        Resume Next
    End Sub
#End Region

#Region " SetReportName() ..."

    Public Sub SetReportName(ByVal value As String)

        _reportName = value
        _tableName = CStr(ReportSettings.DataUtilities.GetTableName(_sourceName, _reportName))

    End Sub

#End Region

#Region " StartCollection() ..."

    ''' <summary>
    ''' The cancel argument is ByRef: in ProcessStatus mode it returns whether cancellation was
    ''' requested; in task mode its incoming value is latched into _cancelRequested for
    ''' NeedToCancelReportDataCollection2.
    ''' </summary>
    Public Sub StartCollection(Optional ByRef cancel As Boolean = False, Optional ByVal ShowSpList As Boolean = False)

        ' Whether _taskName is empty selects the mode throughout this class. When it is
        ' empty, ProcessStatus drives progress and cancellation. Otherwise Session and
        ' ReportGlobals are used.
        If String.IsNullOrEmpty(_taskName) Then
            ProcessStatus.StartProcess(Nothing, "", Nothing)
            cancel = ProcessStatus.IsCancelRequested
        Else
            Session.SetWorking(True)
            _cancelRequested = cancel
            CollectListReportData2()
        End If

    End Sub

#End Region

#Region " Properties ..."

    Public Function IsBusy() As Boolean
        Return _hadErrors
    End Function

    Public Sub SetIsBusy(ByVal value As Boolean)
        _hadErrors = value
    End Sub

    Public Function GetFolderResults() As ArrayList
        Return _folderResults
    End Function

    Public Sub SetFolderResults(ByVal value As ArrayList)
        _folderResults = value
    End Sub

    Public Function GetListResults() As ArrayList
        Return _listResults
    End Function

    Public Sub SetListResults(ByVal value As ArrayList)
        _listResults = value
    End Sub

    Public Property Session() As ReportSettings.ReportContext
        Get
            Return _session
        End Get
        Set(ByVal value As ReportSettings.ReportContext)
        End Set
    End Property

#End Region

#Region " NeedToCancelReportDataCollection2() ..."

    ''' <summary>
    ''' Returns True when either the mode's own cancel source or the latched _cancelRequested flag
    ''' is set. In ProcessStatus mode it also enables cancelling and tells ProcessStatus to cancel.
    ''' Any exception is logged and the result stays False.
    ''' </summary>
    Private Function NeedToCancelReportDataCollection2() As Boolean
        Dim cancel As Boolean = False
        Try
            If String.IsNullOrEmpty(_taskName) Then
                ProcessStatus.CanCancel = True
                If ProcessStatus.IsCancelRequested Or _cancelRequested Then
                    cancel = True
                    ProcessStatus.CancelProcess()
                End If
            Else
                If ReportSettings.ReportGlobals.CancelRequested Or _cancelRequested Then
                    cancel = True
                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ListReportCategory", "NeedToCancelReportDataCollection()", ex.Message)
        End Try
        Return cancel
    End Function

#End Region

#Region " ReportProgress() ..."

    ''' <summary>
    ''' A percent of zero or less switches ProcessStatus to marquee style with a message only; a
    ''' positive percent shows a determinate bar. In task mode both are passed to Session unchanged.
    ''' </summary>
    Private Sub ReportProgress(ByVal message As String, Optional ByVal percent As Integer = 0)
        If String.IsNullOrEmpty(_taskName) Then
            If percent > 0 Then
                ProcessStatus.MarqueeStyle = False
                ProcessStatus.OnProcessStatusUpdate(message, percent)
            Else
                ProcessStatus.MarqueeStyle = True
                ProcessStatus.OnProcessStatusUpdate(message)
            End If
        Else
            Session.ReportProgress(message, percent)
        End If
    End Sub

#End Region

#Region " CollectListReportData2()..."

    Private Sub CollectListReportData2()

        On Error GoTo ErrorHandler

        ReportSettings.ReportGlobals.Bracket = False
        ' All later steps use this connection; it is closed and disposed at the end of this method
        ' on both the normal and the error path.
        _connection = ReportSettings.DatabaseHelper.OpenConnection(_serverName, _isRunNow, _taskName, "")
        ' Cleared before the permission check below, so the table holds only this run's entries.
        ReportSettings.DatabaseHelper.ExecuteNonQuery("Delete from UserPermErrorTable", _connection, "CollectListReportData()-Delete UserPermErrorTable records")

        If _reportScope = 3 Then
            ' In list scope the check runs against the web that owns the list's collection, not
            ' the list itself.
            CheckListPermission2(_currentList.Lists.Web)
        Else
            CheckListPermission2(_currentWeb)
        End If
        ReportProgress("Retrieving details for '" & _currentWeb.Title & "'", 0)

        If Not _connection Is Nothing And _connection.State = ConnectionState.Open Then

            ' The monthly hits report drops and rebuilds its own tables (the % pattern matches
            ' every SiteMonthlyHitsTable variant) and never uses _reportAdapter or _reportTable.
            If _reportName = "List Hits - Monthly Usage" Then

                ReportSettings.DatabaseHelper.DropTables(_connection, "SiteMonthlyHitsTable%", "CollectListReportData()")
                ReportSettings.DataUtilities.DropTable(_connection, "SiteMonthlyHitsTable")
                ReportSettings.DataUtilities.DropTable(_connection, "SiteDailyHitsTable")
                ' Resetting to a fresh ArrayList clears column names left over from any earlier
                ' run held in this shared member.
                SharePointHelper.KnownColumnNames = Nothing
                SharePointHelper.KnownColumnNames = New ArrayList

                WriteListHitsMonthly()
            Else

                ReportSettings.DataUtilities.DeleteIfExists(_connection, _tableName)

                ' The 1=2 condition returns no rows, so Fill below only loads the column schema;
                ' SqlCommandBuilder derives the INSERT statement from this same SELECT.
                _reportAdapter.SelectCommand = New SqlClient.SqlCommand("SELECT * FROM " & _tableName & " WHERE 1=2", _connection)

                Dim dtcmd As New SqlCommandBuilder(_reportAdapter)

                _reportAdapter.InsertCommand = dtcmd.GetInsertCommand

                ' After this the table is empty but has the report's columns, so writers can index
                ' rows by column name.
                _reportAdapter.Fill(_reportTable)

                If Not _reportTable Is Nothing Then
                    ' Matching is exact text, including the en dash in the audit names; a report
                    ' name not listed here collects nothing and the method proceeds straight to
                    ' cleanup.
                    Select Case _reportName
                        Case "List Summary"
                            CollectListSummary()
                        Case "List General Settings"
                            CollectListGeneralSettings()
                        Case "List Views"
                            WriteListViewsReportInfoIntoDB()
                        Case "List Columns"
                            ExportListColumns()
                        Case "File Types"
                            ExportListFileTypes()
                        Case "List Permissions"
                            ExportListRoleAssignments()
                        Case "List Workflow Settings"
                            ExportListWorkflows()
                        Case "List Workflow Status - Completed", "List Workflow Status - In Progress", "List Workflow Status - Not Started", "List Workflow Status - Failed", "List Workflow Status - Error Occurred", "List Workflow Status - Canceled"
                            StartListItemReport()
                        Case "List Item Summary"
                            WriteItemLevelPermissionsInfoIntoDB()
                        Case "List Item Security"
                            StartListReport()
                        Case "List Folders Security"
                            StartFolderSecurityReport()
                        Case "List Hits"
                            ProcessWeb()
                        Case "Checked Out Documents", "Checked Out Documents (Library only)"
                            CollectCheckedOutDocuments()
                        Case "Version History", "Version History (Library only)"
                            RunReport()
                        Case "List Visits"
                            GenerateReport()
                        Case "Audit – Visited Items", "Audit – Updated Items", "Audit – Copied Items", "Audit – Renamed Items", "Audit – Checked-In Items", "Audit – Checked-Out Items", "Audit – Deleted Items", "Audit – Restored Items", "Audit – Profile Changed"
                            WriteAuditEventReport()
                        Case "Newly Added Items"
                            GenerateReport(ChangeKind.Created)
                        Case "Last Modified Items"
                            GenerateReport(ChangeKind.ItemUpdated)
                        Case "Last Deleted Items"
                            GenerateReport(ChangeKind.ItemDeleted)
                        Case "List Activity"
                            GenerateReport(ChangeKind.AnyModification)
                        Case "List Transaction"
                            FillChangeLogItems(ChangeKind.AnyModification)

                    End Select
                End If
            End If
        End If

        ' Cleanup is repeated in the error handler because Exit Sub below skips it when an error
        ' jumps there.
        If Not _reportTable Is Nothing Then
            _reportTable.Dispose()
            _reportTable = Nothing
        End If
        If Not _reportAdapter Is Nothing Then
            _reportAdapter.Dispose()
            _reportAdapter = Nothing
        End If
        If Not _connection Is Nothing Then
            _connection.Close()
            _connection.Dispose()
            _connection = Nothing
        End If

        Exit Sub

' The handler has no Resume, so an error anywhere above ends the run after logging and releasing
' the table, adapter and connection.
ErrorHandler:
        ErrorLog.ActiveErrorLogWriter.WriteToLog("ListReportCategory", "CollectListReportData()", Err.Number & vbTab & Err.Description & vbTab & _siteUrl)

        If Not _reportTable Is Nothing Then
            _reportTable.Dispose()
            _reportTable = Nothing
        End If
        If Not _reportAdapter Is Nothing Then
            _reportAdapter.Dispose()
            _reportAdapter = Nothing
        End If
        If Not _connection Is Nothing Then
            _connection.Close()
            _connection.Dispose()
            _connection = Nothing
        End If

    End Sub

#End Region

#Region " CollectListSummary()..."

    Private Sub CollectListSummary()

        ' Errors skip the failing statement and continue, so a failed count or enumeration does
        ' not stop the method.
        On Error Resume Next

        ' Counters are reset here because writers increment _processedCount and divide by
        ' _totalCount to get progress.
        _totalCount = 0
        _processedCount = 0

        If _reportScope = 3 Then
            ' In list scope only one row is written, so progress ends at 1/1 = 100%.
            _totalCount = 1
            WriteListSummaryInfo(_currentWeb, _currentList)
            Exit Sub
        End If
        ReportProgress("Retrieving details for '" & _currentWeb.Title & "'", 0)

        Dim Lists As SPListCollection
        Lists = _currentWeb.Lists
        _totalCount = CInt(GetAllListCount2(_currentWeb, _listFilter))

        EnumerateLists2(_currentWeb, Lists)
    End Sub
#End Region

#Region " WriteListSummaryInfo()..."

    Private Sub WriteListSummaryInfo(ByVal web As SPWeb, ByVal list As SPList)
        Dim folderCount As Long

        On Error GoTo ErrorHandler

        Dim listTitle As String
        Dim drSPGeneric As DataRow

        listTitle = list.Title
        ' Incremented before progress is reported, so the first list shows 1/_totalCount; the 3rd
        ' of 8 lists gives CInt(37.5) = 38%.
        _processedCount = _processedCount + 1

        If Not String.IsNullOrEmpty(_taskName) Then
            Session.SetWorking(False)
        End If

        ' In list scope progress is reported after the row is built instead of here.
        If _reportScope <> 3 Then
            ReportProgress("Retrieving " & _reportName & " information for '" & list.Title & "' in '" & web.Title & "'", CInt((_processedCount / _totalCount) * 100))
        End If

        Dim Folder As SPFolder

        ' The folder path depends on the case: list scope uses the URL segment, libraries sit at
        ' the web root under their internal name, and other lists sit under "lists/".
        If _reportScope = 3 Then
            Folder = web.GetFolder(_currentListTitle)
        ElseIf IsLibrary2(list) = True Then
            Folder = web.GetFolder(GetListInternalName2(list))
        Else
            Folder = web.GetFolder("lists/" & GetListInternalName2(list))
        End If

        ' Counts the root folder itself plus its subfolders; it skips Forms, _t and _w.
        GetFolderCount2(Folder, folderCount)

        Dim size As Long
        Dim totalLength As Double
        size = 0
        totalLength = 0
        GetListSize2(Folder, size, totalLength)
        drSPGeneric = _reportTable.NewRow()
        drSPGeneric("Web URL") = web.Url
        drSPGeneric("Web Title") = web.Title
        drSPGeneric("Base Template") = list.BaseTemplate.ToString
        drSPGeneric("List Name") = listTitle
        drSPGeneric("Number of Columns") = GetColCount(list)
        drSPGeneric("Number of Users") = GetUserCount2(list)

        If IsLibrary2(list) = True Then
            ' Subtracts the root folder counted above: a root with 3 subfolders yields 4, reported
            ' as 3. Folder and size columns are set only for libraries and stay empty for other
            ' lists.
            drSPGeneric("Number of Folders") = IIf(folderCount > 1, folderCount - 1, 0)
            ' totalLength is accumulated in KB, so dividing by 1024 gives MB: files totalling
            ' 2,621,440 bytes give 2560.00 KB and 2.50 MB.
            drSPGeneric("List Size (in MB)") = CDbl(Format(totalLength / 1024, "#.00"))
        End If
        drSPGeneric("Number of Items") = list.Items.Count
        drSPGeneric("Author") = list.Author.Name
        ' The list's stored UTC timestamps are shown in the parent web's regional time zone.
        drSPGeneric("Created Date") = list.ParentWeb.RegionalSettings.TimeZone.UTCToLocalTime(list.Created)
        drSPGeneric("Last Modified Date") = list.ParentWeb.RegionalSettings.TimeZone.UTCToLocalTime(list.LastItemModifiedDate)
        drSPGeneric("Last Item Deleted Date") = list.ParentWeb.RegionalSettings.TimeZone.UTCToLocalTime(list.LastItemDeletedDate)

        If _reportScope = 3 Then
            ReportProgress("Retrieving " & _reportName & " information for '" & list.Title & "' in '" & web.Title & "'", CInt((_processedCount / _totalCount) * 100))
        End If

        _reportTable.Rows.Add(drSPGeneric)
        ' Update sends the new row as an INSERT and then accepts changes, so each later call
        ' inserts only rows added since.
        _reportAdapter.Update(_reportTable)
        If Not drSPGeneric Is Nothing Then
            drSPGeneric = Nothing
        End If
        Exit Sub
' Resume Next means a failing field is logged and left unset while the row is still added and
' saved.
ErrorHandler:
        ErrorLog.ActiveErrorLogWriter.WriteToLog("ListReportCategory", "WriteListSummaryReportInfoIntoDB()", Err.Number & vbTab & Err.Description & vbTab & web.Url)
        Resume Next
    End Sub
#End Region

#Region " GetListSize2()..."

    ''' <summary>
    ''' Recurses through every subfolder of the given folder. It adds one to count per folder
    ''' visited. Each file's current size and every stored version size go into totalLength in KB,
    ''' each term rounded to two decimals.
    ''' </summary>
    Private Sub GetListSize2(ByVal web As SPFolder, ByRef count As Long, ByRef totalLength As Double)
        On Error GoTo ErrorHandler

        count = count + 1
        For Each SPFile As SPFile In web.Files
            totalLength = totalLength + Format((SPFile.TotalLength / 1024), "#.00")

            For i As Integer = 0 To SPFile.Versions.Count - 1
                totalLength = totalLength + Format((SPFile.Versions(i).Size / 1024), "#.00")
            Next
        Next

        For Each SubWeb As SPFolder In web.SubFolders
            GetListSize2(SubWeb, count, totalLength)
        Next

        Exit Sub
' No Resume here: an error ends this folder's walk, including files and subfolders not yet
' visited, while the caller carries on with its next subfolder.
ErrorHandler:
        ErrorLog.ActiveErrorLogWriter.WriteToLog("ListReportCategory", "GetListSize()", Err.Number & vbTab & Err.Description & vbTab & _currentWeb.Url)
    End Sub
#End Region

#Region " GetFolderCount2()..."

    Public Sub GetFolderCount2(ByVal objspf As SPFolder, ByRef count As Integer)
        On Error GoTo ErrorHandler
        Dim objspf2 As SPFolder
        Dim objspfc As SPFolderCollection
        ' The comparison is trimmed and case-insensitive; a skipped folder's whole subtree is
        ' excluded, not just the folder.
        If objspf.Name.ToString.Trim.ToUpper <> "FORMS" And objspf.Name.ToString.Trim.ToUpper <> "_T" And objspf.Name.ToString.Trim.ToUpper <> "_W" Then
            count += 1
            objspfc = objspf.SubFolders
            If Not IsNothing(objspfc) Then
                For Each objspf2 In objspfc
                    GetFolderCount2(objspf2, count)
                Next
            End If
        End If

        Exit Sub
' An error ends this branch only; the recursion continues with the caller's next subfolder.
ErrorHandler:
        ErrorLog.ActiveErrorLogWriter.WriteToLog("ListReportCategory", "GetFolderCount()", Err.Number & vbTab & Err.Description & vbTab & _currentWeb.Url)
    End Sub

#End Region

#Region " CollectListGeneralSettings() ..."

    Private Sub CollectListGeneralSettings()

        On Error Resume Next

        _totalCount = 0
        _processedCount = 0

        Dim Lists As SPListCollection

        If _reportScope = 3 Then
            _totalCount = 1
            ' With _processedCount still 0 this reports 0%, which ReportProgress shows as a
            ' marquee until the writer increments the counter.
            ReportProgress("Retrieving " & _reportName & " information for '" & _currentList.Title & "' in '" & _currentWeb.Title & "'", CInt((_processedCount / _totalCount) * 100))
            WriteListGeneralSettingsInfo(_currentWeb, _currentList)
            Exit Sub
        End If
        Lists = _currentWeb.Lists
        ' Sets the progress denominator for the writer calls made during enumeration.
        _totalCount = CInt(GetAllListCount2(_currentWeb, _listFilter))

        EnumerateLists2(_currentWeb, Lists)
    End Sub
#End Region

#Region " WriteListGeneralSettingsInfo() ..."

    Private Sub WriteListGeneralSettingsInfo(ByVal web As SPWeb, ByVal list As SPList)

        On Error GoTo ErrorHandler

        ' Incremented before progress, so the percentage counts the list now being written.
        _processedCount = _processedCount + 1

        Dim drSPGeneric As DataRow

        ReportProgress("Retrieving " & _reportName & " information for '" & list.Title & "' in '" & web.Title & "'", CInt((_processedCount / _totalCount) * 100))

        If Not String.IsNullOrEmpty(_taskName) Then
            Session.SetWorking(False)
        End If

        drSPGeneric = _reportTable.NewRow()
        drSPGeneric("Web URL") = web.Url
        drSPGeneric("Web Title") = web.Title
        drSPGeneric("Base Template") = list.BaseTemplate.ToString
        drSPGeneric("List Name") = list.Title

        drSPGeneric("Attachments Enabled") = list.EnableAttachments
        drSPGeneric("Description") = list.Description
        drSPGeneric("On Quick Launch Bar") = list.OnQuickLaunch
        ' The text is the inverse of the Unique Role Assignments column below: "True" when the
        ' list inherits its permissions.
        drSPGeneric("Permission Inheritance") = IIf(list.HasUniqueRoleAssignments = False, "True", "False")
        drSPGeneric("Versioning Enabled") = list.EnableVersioning
        drSPGeneric("Minor Versions Enabled") = list.EnableMinorVersions
        drSPGeneric("Folder Creation Enabled") = list.EnableFolderCreation
        drSPGeneric("RSS Enabled") = list.EnableSyndication
        drSPGeneric("Major Version Limit") = list.MajorVersionLimit
        drSPGeneric("Major With Minor Version Limit") = list.MajorWithMinorVersionsLimit
        drSPGeneric("Unique Role Assignments") = list.HasUniqueRoleAssignments
        drSPGeneric("Force Check Out") = list.ForceCheckout
        drSPGeneric("Allow Content Types") = list.ContentTypesEnabled
        drSPGeneric("Allow Everyone To View Items") = list.AllowEveryoneViewItems


        _reportTable.Rows.Add(drSPGeneric)
        If Not drSPGeneric Is Nothing Then
            drSPGeneric = Nothing
        End If
        ' Saves after every row, so rows already written stay in the table if a later list fails.
        _reportAdapter.Update(_reportTable)
        Exit Sub
' Resume Next lets a failing property leave its column unset; the row is still added and saved.
ErrorHandler:
        ErrorLog.ActiveErrorLogWriter.WriteToLog("ListReportCategory", "WriteListGeneralSettingsReportInfoIntoDB()", Err.Number & vbTab & Err.Description & vbTab & web.Url)
        Resume Next
    End Sub
#End Region

End Class
