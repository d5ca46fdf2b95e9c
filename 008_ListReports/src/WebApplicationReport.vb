' Collects SharePoint farm configuration and usage data for one selected report and appends it as
' rows to that report's SQL Server table. The caller builds the object, calls SetReportName to
' choose the report and its target table, then calls Run. Run either starts a cancellable progress
' dialog, whose ProcessStart handler calls GetDetails, or, for a named scheduled task, calls
' GetDetails directly and reports progress through the report context. GetDetails opens the shared
' connection, loads the target table's empty schema into a shared DataTable with a generated
' INSERT command, and hands off to one collector chosen by report name. Each collector walks web
' applications, site collections, features or IIS log files, polls for cancellation between items,
' and calls a writer that adds a row and sends it through the shared adapter at once. Most errors
' are logged and skipped one statement or one item at a time rather than ending the run.
Imports System.Data.SqlClient
Imports Microsoft.SharePoint
Imports Microsoft.SharePoint.Administration
Imports Microsoft.SharePoint.Workflow
Imports Pelvera.Office.Application.Logging
Imports Pelvera.Office.Application.UI

''' <summary>
''' Holds all state for one report run: the chosen report and table, the open connection, the shared
''' DataTable and adapter that every writer appends to, and the progress counters that every
''' collector reuses. Only the counters are reset inside a run; the table, adapter and connection
''' carry over from GetDetails to every writer and are released by Run when it finishes.
''' </summary>
Public Class WebApplicationReport
    Inherits ReportBase

    ''' <summary>
    ''' Represents the web application url.
    ''' </summary>
    Private _webApplicationUrl As String

    ''' <summary>
    ''' Execution Path.
    ''' </summary>
    Private _category As String

    ''' <summary>
    ''' Target table resolved by SetReportName from _category and the report name. GetDetails reads
    ''' this table's schema, and every writer inserts rows into it through the shared adapter.
    ''' </summary>
    Private _tableName As String

    ''' <summary>
    ''' Report display name set by SetReportName. GetDetails matches it exactly against the names in
    ''' its Select Case, and progress messages embed it; a name with no matching case collects
    ''' nothing.
    ''' </summary>
    Private _reportTypeSelected As String

    ''' <summary>
    ''' Field is used to store the connection string.
    ''' </summary>
    Private _connString As String

    ''' <summary>
    ''' Current site url.
    ''' </summary>
    Private _taskName As String = ""

    ''' <summary>
    ''' File name part of the IIS log currently being read, set by ProcessFile; for example, a path
    ''' ending in \W3SVC80\ex01.log gives ex01.log.
    ''' </summary>
    Private _currentFileName As String

    ''' <summary>
    ''' Maximum age, in whole days, of a log file's last write for that file to be read when log-day
    ''' filtering is on. ProcessFile may replace it with the global LogDays value, and the
    ''' replacement then stays in effect for later files.
    ''' </summary>
    Private _logDate As Integer

    ''' <summary>
    ''' A value of 1 makes the site collection, administrator, quota, workflow, page visit, site
    ''' feature and blocked file collectors walk every web application plus Central Administration.
    ''' Any other value limits them to the web application at _webApplicationUrl. The
    ''' web-application-level settings reports do not read it.
    ''' </summary>
    Private _isAdmin As Integer

    ''' <summary>
    ''' Progress numerator shared by every collector. Depending on the loop it counts web
    ''' applications, site collections or log files, and each loop sets it back to 0 before it
    ''' starts.
    ''' </summary>
    Private _webApplicationCounter As Integer

    ''' <summary>
    ''' Progress denominator paired with the counter. Collectors raise 0 to 1 before dividing, so
    ''' the percentage counter / total * 100 never divides by zero; for example, the third of four
    ''' items gives 3 / 4 * 100 = 75.
    ''' </summary>
    Private _totalNoOfWebApplication As Integer

    ''' <summary>
    ''' Guard for the IIS log loops. GetLogDetails sets it to True before each log, and GetLogFiles
    ''' and ProcessFile stop reading once it is False.
    ''' </summary>
    Private _continueProcessing As Boolean = True

    ''' <summary>
    ''' Passed only to the connection helper when GetDetails opens the connection.
    ''' </summary>
    Private _isRunNow As Boolean = False

    ''' <summary>
    ''' Cancellation flag read by NeedToCancelReportDataCollection. The cancel event handler sets
    ''' it, or it is seeded from the caller's isCancelPressed in scheduled runs; once it is True,
    ''' every collector stops at its next check.
    ''' </summary>
    Private _errorOccurred As Boolean

    ''' <summary>
    ''' Variable used to store the sqlconnection used for adding the records in the database.
    ''' </summary>
    Private conn As SqlConnection = Nothing

    ''' <summary>
    ''' Variable used to store the Datatable.
    ''' </summary>
    Private sharedDataTable As New DataTable

    ''' <summary>
    ''' Variable used to store the SQL Data Adapter.
    ''' </summary>
    Private sharedSqlDataAdapter As New SqlDataAdapter

    ''' <summary>
    ''' Late-bound IIS log reader, created per log file by GetLogDetails and read by ProcessFile and
    ''' ProcessLine. It is Nothing outside a GetLogDetails call.
    ''' </summary>
    Private _icrunState As Object

    ''' <summary>
    ''' Scripting dictionary created alongside the log reader and passed into ProcessLine. It is
    ''' released when GetLogDetails finishes.
    ''' </summary>
    Private _connectionTimeouts As Object

    ''' <summary>
    ''' When True, CheckUserPermissions also writes each site that lacks rights to the error log,
    ''' and ProcessFile keeps the constructor's log-day window instead of the global override.
    ''' </summary>
    Private _collectUserPermissions As Boolean

    ''' <summary>
    ''' Set to True when any IIS log directory is missing or returns no file listing during page
    ''' visit collection; callers read it through HasPathErrors after Run.
    ''' </summary>
    Private _hasPathErrors As Boolean = False

    ''' <summary>
    ''' Variable used to store the paths with no permission for the web application.
    ''' </summary>
    Private _pendingItems As New ArrayList

    ''' <summary>
    ''' Variable used to store the paths with invalid entries for the connected web application.
    ''' </summary>
    Private _completedItems As New ArrayList

    ''' <summary>
    ''' Progress dialog used only when _taskName is empty. WithEvents lets the ProcessStart and
    ''' ProcessCancel handlers at the end of the class drive collection and cancellation.
    ''' </summary>
    Private WithEvents processStatusUpdater As ProcessStatusUpdater = New ProcessStatusUpdater(True)

    ''' <summary>
    ''' Stores the run settings and creates the report context that the Context property returns. No
    ''' connection is opened here; GetDetails does that later. SetReportName must still be called
    ''' before Run so the target table and the collector are known. An empty taskName selects the
    ''' interactive dialog path, and any other value selects the scheduled path.
    ''' </summary>
    Friend Sub New(ByVal connectionString As String, ByVal category As String, ByVal isadmin As Integer, ByVal webApplicationUrl As String, ByVal logdate As Integer, Optional ByVal collectUserPermissions As Boolean = False, Optional ByVal isRunNow As Boolean = False, Optional ByVal taskName As String = "")
        _context = New ReportSettings.ReportContext()
        _connString = connectionString
        _category = category
        _isAdmin = isadmin
        _webApplicationUrl = webApplicationUrl
        _collectUserPermissions = collectUserPermissions
        _isRunNow = isRunNow
        _taskName = taskName
        _logDate = logdate
    End Sub

    ''' <summary>
    ''' Entry point for a run. With no task name, the work happens inside the dialog's ProcessStart
    ''' event, and the dialog's cancel state is copied back into isCancelPressed afterwards. With a
    ''' task name, GetDetails runs directly, and the flag the caller passes in seeds cancellation.
    ''' isCancelPressed is ByRef so the interactive result reaches the caller.
    ''' </summary>
    Public Sub Run(Optional ByRef isCancelPressed As Boolean = False, Optional ByVal runSilently As Boolean = False)

        Try

            'get current site url details.
            If String.IsNullOrEmpty(_taskName) Then
                ' Cancel must be enabled before the dialog starts, because collectors poll it
                ' through NeedToCancelReportDataCollection while they work.
                Me.processStatusUpdater.CanCancel = True
                ' GetDetails is reached from the ProcessStart handler near the end of the class
                ' rather than being called here.
                Me.processStatusUpdater.StartProcess(Nothing, "", Nothing)
                'cancel button clicked
                isCancelPressed = Me.processStatusUpdater.IsCancelRequested
                ' A user cancel is also recorded in _errorOccurred, so any later checks in this
                ' instance see it.
                _errorOccurred = isCancelPressed
            Else
                ' Scheduled path: the context is marked as working here, and each collector calls
                ' SetWorking(False) after each item it writes.
                Context.SetWorking(True)
                ' A caller that passes True stops the first NeedToCancelReportDataCollection check
                ' before any item is collected. The output tables are still prepared by GetDetails
                ' first.
                _errorOccurred = isCancelPressed
                GetDetails()
            End If

        Catch ex As Exception
            ' Only exceptions that escape the dialog or GetDetails reach here, because GetDetails
            ' and the collectors log most errors themselves and resume.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebApplicationReportCategory", "GetDetails()", "DifferentUserContext" & ex.Message)

        Finally
            'Close and Dispose
            If Not conn Is Nothing AndAlso conn.State = ConnectionState.Open Then
                ' Once the shared connection is open, the adapter is dropped and the connection is
                ' closed and cleared. Afterwards neither is available to this instance, so each
                ' run needs a new instance.
                sharedSqlDataAdapter = Nothing
                conn.Close()
                conn = Nothing
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Must run before Run. It picks the branch GetDetails takes and looks up, by category plus
    ''' report name, the table that the branch's writers fill.
    ''' </summary>
    Public Sub SetReportName(ByVal reportName As String)
        _reportTypeSelected = reportName
        _tableName = CStr(ReportSettings.DataUtilities.GetTableName(_category, _reportTypeSelected))
    End Sub

    ''' <summary>
    ''' Log directory paths whose file listing came back as Nothing during page visit collection.
    ''' The getter returns the list object itself, so callers see every later addition.
    ''' </summary>
    Public Property PendingItems() As ArrayList
        Get
            Return _pendingItems
        End Get
        Set(ByVal value As ArrayList)
            _pendingItems = value
        End Set
    End Property

    ''' <summary>
    ''' Log directory paths that did not exist, each added once by
    ''' GetWebApplicationPageUsageInformation during page visit collection.
    ''' </summary>
    Public Property CompletedItems() As ArrayList
        Get
            Return _completedItems
        End Get
        Set(ByVal value As ArrayList)
            _completedItems = value
        End Set
    End Property

    ''' <summary>
    ''' True after a run in which any log directory was missing or could not be listed. The missing
    ''' paths are in CompletedItems and the unlistable ones in PendingItems.
    ''' </summary>
    Public Property HasPathErrors() As Boolean
        Get
            Return _hasPathErrors
        End Get
        Set(ByVal value As Boolean)
            _hasPathErrors = value
        End Set
    End Property

    ''' <summary>
    ''' Polled before each web application, site collection, log file and log record. Interactive
    ''' runs stop on a dialog cancel request or a recorded error, and tell the dialog to end.
    ''' Scheduled runs stop only when _errorOccurred is set. Exceptions are logged and count as no
    ''' cancel, so a broken dialog does not halt collection.
    ''' </summary>
    Private Function NeedToCancelReportDataCollection() As Boolean
        Dim result As Boolean = False

        Try

            If String.IsNullOrEmpty(_taskName) Then
                Me.processStatusUpdater.CanCancel = True
                ' Or evaluates both operands, and either one alone cancels the run.
                If Me.processStatusUpdater.IsCancelRequested Or _errorOccurred Then
                    'cancel button clicked
                    result = True
                    ' Ends the dialog's process so the display matches the stop; the collector
                    ' that called this then returns.
                    Me.processStatusUpdater.CancelProcess()
                End If
            Else

                ' Scheduled runs have no dialog, so only the flag is consulted.
                If _errorOccurred Then
                    result = True
                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebApplicationReportCategory()", "NeedToCancelReportDataCollection()", ex.Message)
        End Try
        Return result

    End Function

    ''' <summary>
    ''' Routes a status line either to the dialog or to the scheduled-task context. Callers pass a
    ''' Double percentage, which VB converts to Integer with banker's rounding: 2 of 3 gives 66.67,
    ''' which becomes 67, and 1 of 8 gives 12.5, which becomes 12. Zero selects an indeterminate
    ''' marquee and any positive value a determinate bar. Failures are logged and never raised to
    ''' the collector.
    ''' </summary>
    Private Sub UpdateProgressStatus(ByVal info As String, ByVal percentageComplete As Integer)

        Try
            If String.IsNullOrEmpty(_taskName) Then
                ' Zero is used while connecting and before the amount of work is known, so no
                ' percentage is shown.
                If (percentageComplete > 0) Then
                    Me.processStatusUpdater.MarqueeStyle = False
                    Me.processStatusUpdater.OnProcessStatusUpdate(info, percentageComplete)
                Else
                    Me.processStatusUpdater.MarqueeStyle = True
                    Me.processStatusUpdater.OnProcessStatusUpdate(info)
                End If
            Else
                ' Scheduled runs pass the percentage through unchanged, including 0.
                Context.ReportProgress(info, percentageComplete)
            End If
        Catch ex As Exception

            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebApplicationReportCategory()", "UpdateProgressStatus()", ex.Message)

        End Try
    End Sub

    ''' <summary>
    ''' Prepares the output side and hands off to exactly one collector. On Error with Resume Next
    ''' means each failing statement is logged and skipped, and the next statement still runs; a
    ''' failure here therefore does not reach Run as an exception. The collector then works against
    ''' the connection, table and adapter set up here.
    ''' </summary>
    Private Sub GetDetails()
        Dim sharedSqlCommandBuilder As SqlCommandBuilder
        On Error GoTo StopExecution
        ' Reset before collection so that the flag reflects only the permission failures that
        ' CheckUserPermissions finds in this run.
        ReportSettings.ReportGlobals.PermissionErrorFound = False
        'Display Status
        UpdateProgressStatus("Retrieving details...", 0)
        'connect to DB
        conn = ReportSettings.DatabaseHelper.OpenConnection(_connString, _isRunNow, _taskName, "CollectWebApplicationReportData()")
        'delete permission error records
        ReportSettings.DatabaseHelper.ExecuteNonQuery("Delete from UserPermErrorTable", conn, "CollectWebApplicationReportData()-Delete UserPermErrorTable records")
        ' Everything below needs the open connection; if it did not open, nothing is collected.
        ' UserPermErrorTable has already been emptied by this point, so after the run its rows
        ' come from this run's permission checks only.
        If Not (conn Is Nothing) AndAlso conn.State = ConnectionState.Open Then
            'Get dataTable object
            ReportSettings.DataUtilities.DeleteIfExists(conn, _tableName)

            'get sqlCommandBuilder object
            sharedSqlDataAdapter.SelectCommand = New SqlCommand("SELECT * FROM " & _tableName & " WHERE 1=2", conn)
            ' The WHERE 1=2 select returns no rows but full column metadata. That lets
            ' SqlCommandBuilder derive an INSERT covering every column of the report table.
            sharedSqlCommandBuilder = New SqlCommandBuilder(sharedSqlDataAdapter)
            ' With the INSERT fixed here, each writer only adds rows to sharedDataTable. Update
            ' then sends just the rows in Added state, and rows already accepted are not sent
            ' again.
            sharedSqlDataAdapter.InsertCommand = sharedSqlCommandBuilder.GetInsertCommand
            ' Fill with no rows still creates the table's columns in sharedDataTable, so writers
            ' can address them by name, as in itemRow("Web Application").
            sharedSqlDataAdapter.Fill(sharedDataTable)

            If Not (sharedDataTable Is Nothing) Then
                ' Exact string match on the report display name. A name that matches no case
                ' leaves the report table empty.
                Select Case _reportTypeSelected
                    Case "Web Application Summary"
                        GetWebApplicationSummaryInformation()
                    Case "Site Collection Summary"
                        GetWebApplicationSiteCollectionSummaryInformation()
                    Case "Site Collection Administrators"
                        GetWebApplicationSiteCollectionAdministratorsInformation()
                    Case "Site Collection Quotas and Locks"
                        GetWebApplicationSiteCollectionQuotasAndLocksInformation()
                    Case "Self Service Site Management"
                        GetWebApplicationSelfServiceSiteManagementInformation()
                    Case "Web Application Use Confirmation and Deletion"
                        GetWebApplicationUseConfirmationAndDeletionInformation()
                    Case "Web Application General Settings"
                        GetWebApplicationGeneralSettingsInformation()
                    Case "Web Application E-Mail Settings"
                        GetWebApplicationEmailSettingsInformation()
                    Case "Content Databases"
                        GetWebApplicationContentDatabaseInformation()
                    Case "Data Retrieval Settings"
                        GetWebApplicationDataRetrievalSettingsInformation()
                    Case "Web Part Pages Security"
                        GetWebApplicationWebPartPagesSecurityInformation()
                    Case "Web Application User Permissions"
                        GetWebApplicationUserPermissionInformation()
                    ' Page Visits is the only report read from IIS log files rather than from the
                    ' SharePoint object model.
                    Case "Page Visits"
                        CollectPageVisits()
                    Case "Site Collection Workflow Templates"
                        GetWebApplicationSiteCollectionWorkflowTemplatesInformation()
                    Case "Web Application Features"
                        GetWebApplicationFeaturesInformation()
                    Case "Site Collection Features"
                        GetWebApplicationSiteCollectionFeaturesInformation()
                    Case "Blocked File Types"
                        CollectBlockedFileTypes()
                End Select
            End If

        End If
        Exit Sub
' Shared error path: logs the error number and text together with the report name and URL, then
' resumes at the statement after the one that failed.
StopExecution:
        ErrorLog.ActiveErrorLogWriter.WriteToLog("WebApplicationReportCategory", "CollectWebApplicationReportData()", Err.Number & vbTab & Err.Description & "-" & _reportTypeSelected & "-" & _webApplicationUrl)
        Resume Next
    End Sub

#Region " Get Web Application Summary Information "

    ''' <summary>
    ''' Writes one row for each web application in the content service, then one row for Central
    ''' Administration taken from SPAdministrationWebApplication.Local. Progress counts only the
    ''' content service's web applications and is updated after each row is written. Central
    ''' Administration is written without a cancellation check or a progress update.
    ''' </summary>
    Private Sub GetWebApplicationSummaryInformation()

        'Declare variables
        Dim objsharedWebApplicationCollection As SPWebApplicationCollection
        Dim objWebApplication As SPWebApplication
        On Error GoTo StopExecution

        'Display Status
        UpdateProgressStatus("Connecting to SharePoint...", 0)

        'Get Web Applications
        objsharedWebApplicationCollection = SPWebService.ContentService.WebApplications

        'Get webApplication count
        _totalNoOfWebApplication = objsharedWebApplicationCollection.Count
        _webApplicationCounter = 0
        'Check if collection is not empty
        If Not (objsharedWebApplicationCollection Is Nothing) Then
            For Each objWebApplication In objsharedWebApplicationCollection
                'check if operation is to be cancelled
                If (NeedToCancelReportDataCollection() = True) Then
                    Exit Sub
                End If
                ' Keeps the progress division below from dividing by zero.
                If _totalNoOfWebApplication = 0 Then
                    _totalNoOfWebApplication = 1
                End If
                _webApplicationCounter = _webApplicationCounter + 1
                'insert web application info in to table
                WriteWebApplicationSummaryInfoIntoDB(objWebApplication)
                ' Only scheduled runs report to the context here; interactive runs have no context
                ' work to do.
                If Not (String.IsNullOrEmpty(_taskName)) Then
                    Context.SetWorking(False)
                End If

                ' Example: the second of five web applications gives 2 / 5 * 100 = 40.
                UpdateProgressStatus("Retrieving " & _reportTypeSelected & " information for '" & objWebApplication.Name & "'", ((_webApplicationCounter / _totalNoOfWebApplication) * 100))
            Next
            'Dispose object of Web app
            objWebApplication = Nothing

            'Connect webApplication for central admin
            objWebApplication = SPAdministrationWebApplication.Local
            'insert web application info in to table
            WriteWebApplicationSummaryInfoIntoDB(objWebApplication)
        End If

        Exit Sub
StopExecution:
        ErrorLog.ActiveErrorLogWriter.WriteToLog("WebApplicationReportCategory", "GetWebApplicationSummaryInformation()", Err.Number & vbTab & Err.Description & vbTab & objWebApplication.Name)
        Resume Next
    End Sub

#End Region

#Region " Write Web Application Summary information into DB "
    ''' <summary>
    ''' Builds one row from the first IIS zone present, checked in the order Default, Custom,
    ''' Extranet, Internet, Intranet. A web application extended to several zones therefore reports
    ''' only the first one it has. Application pool details, the content database count and a
    ''' comma-joined list of content database names follow, and the row is then inserted at once.
    ''' </summary>
    Private Sub WriteWebApplicationSummaryInfoIntoDB(ByVal objWebApplication As SPWebApplication)

        'Declare variables
        Dim itemRow As System.Data.DataRow
        Dim collection As SPContentDatabaseCollection
        Dim database As SPContentDatabase
        Dim contentDatabase As String
        On Error GoTo StopExecution
        ' A missing web application adds no row.
        If Not objWebApplication Is Nothing Then
            'define a new row of data table
            itemRow = sharedDataTable.NewRow()
            'Add values into data table

            If objWebApplication.IsAdministrationWebApplication Then
                ' Central Administration gets a display name that the helper derives from its
                ' default-zone URL, instead of its object name. Every writer in this class applies
                ' the same rule.
                itemRow("Web Application") = SharePointHelper.GetCentralAdminName2(objWebApplication.GetResponseUri(SPUrlZone.Default).ToString())
            Else
                itemRow("Web Application") = objWebApplication.Name
            End If

            itemRow("Version") = objWebApplication.Version
            If objWebApplication.IisSettings.ContainsKey(SPUrlZone.Default) Then
                ' Zone, anonymous access and authentication come from the matched zone's IIS
                ' settings, while host, port and SSL come from that zone's response URI.
                itemRow("Zone") = "Default"
                itemRow("Allow Anonymous") = objWebApplication.IisSettings(SPUrlZone.Default).AllowAnonymous
                itemRow("Authentication Mode") = objWebApplication.IisSettings(SPUrlZone.Default).AuthenticationMode.ToString
                ' A DisableKerberos value of True is reported as NTLM, and anything else as
                ' Kerberos.
                If objWebApplication.IisSettings.Item(SPUrlZone.Default).DisableKerberos = True Then
                    itemRow("Authentication Provider") = "NTLM"
                Else
                    itemRow("Authentication Provider") = "Kerberos"
                End If

                itemRow("Host Name") = objWebApplication.GetResponseUri(SPUrlZone.Default).Host
                itemRow("Port Number") = objWebApplication.GetResponseUri(SPUrlZone.Default).Port
                itemRow("Use Secure Sockets Layer") = objWebApplication.GetResponseUri(SPUrlZone.Default).AbsoluteUri.ToLower().StartsWith("https://")

            ElseIf objWebApplication.IisSettings.ContainsKey(SPUrlZone.Custom) Then
                ' Reached only when the Default zone is absent. The later zones follow the same
                ' pattern, each reached only when every earlier zone is absent.
                itemRow("Zone") = "Custom"
                itemRow("Allow Anonymous") = objWebApplication.IisSettings(SPUrlZone.Custom).AllowAnonymous
                itemRow("Authentication Mode") = objWebApplication.IisSettings(SPUrlZone.Custom).AuthenticationMode.ToString
                If objWebApplication.IisSettings.Item(SPUrlZone.Custom).DisableKerberos = True Then
                    itemRow("Authentication Provider") = "NTLM"
                Else
                    itemRow("Authentication Provider") = "Kerberos"
                End If

                itemRow("Host Name") = objWebApplication.GetResponseUri(SPUrlZone.Custom).Host
                itemRow("Port Number") = objWebApplication.GetResponseUri(SPUrlZone.Custom).Port
                itemRow("Use Secure Sockets Layer") = objWebApplication.GetResponseUri(SPUrlZone.Custom).AbsoluteUri.ToLower().StartsWith("https://")

            ElseIf objWebApplication.IisSettings.ContainsKey(SPUrlZone.Extranet) Then
                itemRow("Zone") = "Extranet"
                itemRow("Allow Anonymous") = objWebApplication.IisSettings(SPUrlZone.Extranet).AllowAnonymous
                itemRow("Authentication Mode") = objWebApplication.IisSettings(SPUrlZone.Extranet).AuthenticationMode.ToString
                If objWebApplication.IisSettings.Item(SPUrlZone.Extranet).DisableKerberos = True Then
                    itemRow("Authentication Provider") = "NTLM"
                Else
                    itemRow("Authentication Provider") = "Kerberos"
                End If

                itemRow("Host Name") = objWebApplication.GetResponseUri(SPUrlZone.Extranet).Host
                itemRow("Port Number") = objWebApplication.GetResponseUri(SPUrlZone.Extranet).Port
                itemRow("Use Secure Sockets Layer") = objWebApplication.GetResponseUri(SPUrlZone.Extranet).AbsoluteUri.ToLower().StartsWith("https://")

            ElseIf objWebApplication.IisSettings.ContainsKey(SPUrlZone.Internet) Then
                itemRow("Zone") = "Internet"
                itemRow("Allow Anonymous") = objWebApplication.IisSettings(SPUrlZone.Internet).AllowAnonymous
                itemRow("Authentication Mode") = objWebApplication.IisSettings(SPUrlZone.Internet).AuthenticationMode.ToString
                If objWebApplication.IisSettings.Item(SPUrlZone.Internet).DisableKerberos = True Then
                    itemRow("Authentication Provider") = "NTLM"
                Else
                    itemRow("Authentication Provider") = "Kerberos"
                End If

                itemRow("Host Name") = objWebApplication.GetResponseUri(SPUrlZone.Internet).Host
                itemRow("Port Number") = objWebApplication.GetResponseUri(SPUrlZone.Internet).Port
                itemRow("Use Secure Sockets Layer") = objWebApplication.GetResponseUri(SPUrlZone.Internet).AbsoluteUri.ToLower().StartsWith("https://")

            ElseIf objWebApplication.IisSettings.ContainsKey(SPUrlZone.Intranet) Then
                itemRow("Zone") = "Intranet"
                itemRow("Allow Anonymous") = objWebApplication.IisSettings(SPUrlZone.Intranet).AllowAnonymous
                itemRow("Authentication Mode") = objWebApplication.IisSettings(SPUrlZone.Intranet).AuthenticationMode.ToString
                If objWebApplication.IisSettings.Item(SPUrlZone.Intranet).DisableKerberos = True Then
                    itemRow("Authentication Provider") = "NTLM"
                Else
                    itemRow("Authentication Provider") = "Kerberos"
                End If

                itemRow("Host Name") = objWebApplication.GetResponseUri(SPUrlZone.Intranet).Host
                itemRow("Port Number") = objWebApplication.GetResponseUri(SPUrlZone.Intranet).Port
                itemRow("Use Secure Sockets Layer") = objWebApplication.GetResponseUri(SPUrlZone.Intranet).AbsoluteUri.ToLower().StartsWith("https://")
            End If
            ' Pool details are read whichever zone matched. If no zone matched, the zone columns
            ' stay DBNull and the row is still written.
            itemRow("Application Pool Name") = objWebApplication.ApplicationPool.Name.ToString
            itemRow("Application Pool Status") = objWebApplication.ApplicationPool.Status.ToString
            itemRow("Identity Type") = objWebApplication.ApplicationPool.CurrentIdentityType.ToString
            itemRow("User Name") = objWebApplication.ApplicationPool.Username
            itemRow("Number of Content Databases") = objWebApplication.ContentDatabases.Count

            ' Names are joined with a trailing separator, which is trimmed afterwards.
            contentDatabase = ""
            collection = objWebApplication.ContentDatabases
            For Each database In collection
                contentDatabase = contentDatabase & database.Name & ", "
            Next
            If contentDatabase <> "" Then
                If contentDatabase.EndsWith(", ") = True Then
                    ' Drops the final ", ": for databases A and B the loop builds "A, B, ", and
                    ' Mid keeps the first Len - 2 characters, giving "A, B". A web application
                    ' with no content databases leaves the column as an empty string.
                    contentDatabase = Mid(contentDatabase, 1, Len(contentDatabase) - 2)
                End If
            End If
            itemRow("Content Databases") = contentDatabase

            'add the row to data table
            sharedDataTable.Rows.Add(itemRow)

            'update data table object
            sharedSqlDataAdapter.Update(sharedDataTable)

            If Not (itemRow Is Nothing) Then
                itemRow = Nothing
            End If

        End If
        Exit Sub
StopExecution:
        ' Because the handler resumes, a property that fails to read leaves only its own column
        ' empty, and the row is still added and inserted.
        ErrorLog.ActiveErrorLogWriter.WriteToLog("WebApplicationReportCategory", "GetWebApplicationSummaryInformation()", Err.Number & vbTab & Err.Description & vbTab & objWebApplication.Name)
        Resume Next
    End Sub
#End Region

#Region " Get Web Application Site collection summary information"
    ''' <summary>
    ''' This function gets the site collections of the web applications in a server farm.
    ''' </summary>
    Private Sub GetWebApplicationSiteCollectionSummaryInformation()
        ' noOfRows holds a percentage, not a row count. In farm mode (_isAdmin = 1) progress
        ' advances per web application, and that percentage is reused for every site collection
        ' inside it. In single mode it advances per site collection of the one configured web
        ' application.
        Dim noOfRows As Integer
        Dim objsharedSPSite As SPSite
        Dim objsharedSiteCollection As SPSiteCollection
        Dim objWebApplication As SPWebApplication
        Dim objsharedWebApplicationCollection As SPWebApplicationCollection
        On Error GoTo StopExecution
        'Display Status
        UpdateProgressStatus("Connecting to SharePoint...", 0)
        'Get Web Applications
        objsharedWebApplicationCollection = SPWebService.ContentService.WebApplications
        ' Farm mode walks every web application's site collections and then Central
        ' Administration's. The Else branch handles only the web application at
        ' _webApplicationUrl.
        If _isAdmin = 1 Then

            ReportSettings.ReportGlobals.PermissionErrorFound = False
            'get webApplication count
            _totalNoOfWebApplication = objsharedWebApplicationCollection.Count

            _webApplicationCounter = 0
            ReportSettings.ReportGlobals.PermissionErrorFound = False
            'Check if collection is not empty
            If Not (objsharedWebApplicationCollection Is Nothing) Then
                For Each objWebApplication In objsharedWebApplicationCollection
                    If Not (objWebApplication Is Nothing) Then

                        If (NeedToCancelReportDataCollection() = True) Then
                            Exit Sub
                        End If

                        _webApplicationCounter = _webApplicationCounter + 1
                        If _totalNoOfWebApplication = 0 Then
                            _totalNoOfWebApplication = 1
                        End If
                        ' Example: with four web applications, the second gives 2 / 4 * 100 = 50,
                        ' which is shown for each of its site collections.
                        noOfRows = ((_webApplicationCounter / _totalNoOfWebApplication) * 100)
                        UpdateProgressStatus("Retrieving " & _reportTypeSelected & " information for '" & objWebApplication.Name & "'", noOfRows)
                        objsharedSiteCollection = objWebApplication.Sites

                        For Each objsharedSPSite In objsharedSiteCollection
                            ' Checked per site collection as well, so a cancel takes effect
                            ' partway through a web application.
                            If (NeedToCancelReportDataCollection() = True) Then
                                Exit Sub
                            End If
                            If Not (objsharedSPSite Is Nothing) Then
                                'get user permissions
                                CheckUserPermissions(objsharedSPSite.OpenWeb, objWebApplication)
                                WriteWebApplicationSiteCollectionSummaryInfoIntoDB(objWebApplication, objsharedSPSite)

                                If Not (String.IsNullOrEmpty(_taskName)) Then
                                    Context.SetWorking(False)
                                End If

                                UpdateProgressStatus("Retrieving " & _reportTypeSelected & " information for '" & objsharedSPSite.OpenWeb.Title & "' in ' " & objWebApplication.Name & "'", noOfRows)
                                ' Each SPSite from the enumeration is disposed once its row and
                                ' status line are done.
                                objsharedSPSite.Dispose()
                            End If
                        Next

                    End If
                Next

                objWebApplication = Nothing
                objsharedSiteCollection = Nothing
                objsharedSPSite = Nothing

                'Connect webApplication for central admin
                objWebApplication = SPAdministrationWebApplication.Local
                ' Central Administration's site collections are handled after the loop. Their
                ' progress reuses the last web application's percentage, and cancellation is not
                ' polled here.
                objsharedSiteCollection = objWebApplication.Sites
                For Each objsharedSPSite In objsharedSiteCollection
                    If Not (objsharedSPSite Is Nothing) Then
                        'get user permissions
                        CheckUserPermissions(objsharedSPSite.OpenWeb, objWebApplication)

                        WriteWebApplicationSiteCollectionSummaryInfoIntoDB(objWebApplication, objsharedSPSite)

                        If Not (String.IsNullOrEmpty(_taskName)) Then
                            Context.SetWorking(False)
                        End If
                        UpdateProgressStatus("Retrieving " & _reportTypeSelected & " information for '" & objsharedSPSite.OpenWeb.Title & "' in 'Central Administration'", noOfRows)
                        objsharedSPSite.Dispose()
                    End If

                Next

            End If

        Else
            'Connect to the specified web application
            objWebApplication = SPWebApplication.Lookup(New Uri(_webApplicationUrl))
            ' Single mode: Lookup resolves the configured URL to its web application, and progress
            ' counts that web application's site collections.
            objsharedSiteCollection = objWebApplication.Sites
            _totalNoOfWebApplication = objsharedSiteCollection.Count
            _webApplicationCounter = 0

            For Each objsharedSPSite In objsharedSiteCollection

                If (NeedToCancelReportDataCollection() = True) Then
                    Exit Sub
                End If

                _webApplicationCounter = _webApplicationCounter + 1
                If _totalNoOfWebApplication = 0 Then
                    _totalNoOfWebApplication = 1
                End If
                'get user permissions
                CheckUserPermissions(objsharedSPSite.OpenWeb, objWebApplication)

                If Not (String.IsNullOrEmpty(_taskName)) Then
                    Context.SetWorking(False)
                End If
                WriteWebApplicationSiteCollectionSummaryInfoIntoDB(objWebApplication, objsharedSPSite)
                UpdateProgressStatus("Retrieving details for '" & objsharedSPSite.OpenWeb.Title & "'", ((_webApplicationCounter / _totalNoOfWebApplication) * 100))
                objsharedSPSite.Dispose()
            Next

        End If
        ' Forces a garbage collection after all the SPSite objects have been released.
        GC.Collect()
        Exit Sub
StopExecution:
        ErrorLog.ActiveErrorLogWriter.WriteToLog("WebApplicationReportCategory", "GetWebApplicationSiteCollectionSummaryInformation()", Err.Number & vbTab & Err.Description & vbTab & objWebApplication.GetResponseUri(SPUrlZone.Default).ToString)
        Resume Next
    End Sub
#End Region

#Region " Write the web application site collection summary information into database "
    ''' <summary>
    ''' This function writes the site collection summary information into database.
    ''' </summary>
    ''' <param name="objWebApplication">current web application.</param>
    Private Sub WriteWebApplicationSiteCollectionSummaryInfoIntoDB(ByVal objWebApplication As SPWebApplication, ByVal objSPsite As SPSite)
        ' Passed to CountSubWebs with the root web and read afterwards as the number of webs
        ' found.
        Dim noOfSiteCount As Long
        Dim itemRow As System.Data.DataRow
        Dim rootWeb As SPWeb = Nothing
        On Error GoTo StopExecution
        If Not objWebApplication Is Nothing Then
            'define a new row of data table
            itemRow = sharedDataTable.NewRow()

            'Add values into data table
            If objWebApplication.IsAdministrationWebApplication Then
                itemRow("Web Application") = SharePointHelper.GetCentralAdminName2(objWebApplication.GetResponseUri(SPUrlZone.Default).ToString())
            Else
                itemRow("Web Application") = objWebApplication.Name
            End If

            itemRow("Site Collection URL") = objSPsite.Url
            ' The root web is opened once here, used for the date, subweb, user, group and alert
            ' columns, and disposed after the insert.
            rootWeb = objSPsite.OpenWeb
            itemRow("Created Date") = rootWeb.Created

            itemRow("Last Item Modified Date") = rootWeb.LastItemModifiedDate
            itemRow("Last Content Modified Date") = objSPsite.LastContentModifiedDate

            itemRow("Last Security Modified Date") = objSPsite.LastSecurityModifiedDate

            ' Owner columns come from the site's Owner user. An error reading any of them is
            ' logged, and only that column stays empty, because the handler resumes at the next
            ' statement.
            itemRow("Primary Owner Name") = objSPsite.Owner.LoginName
            itemRow("Primary Owner Display Name") = objSPsite.Owner.Name
            itemRow("Primary Owner E-Mail") = objSPsite.Owner.Email
            ' IIf evaluates both branches before choosing, so a missing secondary contact fails on
            ' the first read. The handler then skips the assignment, and the column stays DBNull.
            itemRow("Secondary Owner Name") = IIf(objSPsite.SecondaryContact.LoginName.ToString() <> "", objSPsite.SecondaryContact.LoginName.ToString(), "")
            itemRow("Secondary Owner Display Name") = IIf(objSPsite.SecondaryContact.Name.ToString() <> "", objSPsite.SecondaryContact.Name.ToString(), "")
            itemRow("Secondary Owner E-Mail") = IIf(objSPsite.SecondaryContact.Email.ToString() <> "", objSPsite.SecondaryContact.Email.ToString(), "")
            SharePointHelper.CountSubWebs(rootWeb, noOfSiteCount)
            ' count - 1, because this counts the root web itself also
            If noOfSiteCount > 0 Then
                ' The guard keeps a count of zero from becoming -1. For a root web with four
                ' subwebs, the helper's 5 becomes 4.
                noOfSiteCount = noOfSiteCount - 1
            End If

            itemRow("Number of Subwebs") = noOfSiteCount

            ' Users, groups and alerts are counted on the root web only, not across the subwebs.
            itemRow("Number of Users") = rootWeb.Users.Count
            itemRow("Number of Groups") = rootWeb.Groups.Count
            itemRow("Number of Alerts") = rootWeb.Alerts.Count

            'add the row to data table
            sharedDataTable.Rows.Add(itemRow)
            'update data table object
            sharedSqlDataAdapter.Update(sharedDataTable)
            'Dispose objects
            If Not (rootWeb Is Nothing) Then
                ' Disposal waits until after Update, so every column is read while the web is
                ' still open.
                rootWeb.Dispose()
                rootWeb = Nothing
            End If
            If Not (itemRow Is Nothing) Then
                itemRow = Nothing
            End If
        End If
        Exit Sub
StopExecution:
        ErrorLog.ActiveErrorLogWriter.WriteToLog("WebApplicationReportCategory", "WriteWebApplicationSiteCollectionSummaryInfoIntoDB()", Err.Number & vbTab & Err.Description & vbTab & objSPsite.Url)
        Resume Next
    End Sub

#End Region

#Region " Get Web Application Site Collection Administrator information"

    ''' <summary>
    ''' Same traversal as the site collection summary, but each site's permission check decides
    ''' whether owners and administrators are listed. flag starts True for every site, and
    ''' CheckUserPermissions sets it to False when a right is missing; the writer then emits a
    ''' single row with empty admin columns for that site. Progress follows the same farm and
    ''' single-mode rules as the summary.
    ''' </summary>
    Private Sub GetWebApplicationSiteCollectionAdministratorsInformation()

        'Declare variables
        Dim noOfRows As Integer
        Dim flag As Boolean
        Dim objsharedSPSite As SPSite
        Dim objsharedSiteCollection As SPSiteCollection
        Dim objSPWeb As SPWeb = Nothing
        Dim objWebApplication As SPWebApplication
        Dim objsharedWebApplicationCollection As SPWebApplicationCollection
        On Error GoTo StopExecution

        'Get Web Applications
        objsharedWebApplicationCollection = SPWebService.ContentService.WebApplications
        If _isAdmin = 1 Then
            ReportSettings.ReportGlobals.PermissionErrorFound = False
            'Display Status
            UpdateProgressStatus("Connecting to SharePoint...", 0)

            'get webApplication count
            _totalNoOfWebApplication = objsharedWebApplicationCollection.Count
            _webApplicationCounter = 0
            ReportSettings.ReportGlobals.PermissionErrorFound = False

            'Check if collection is not empty
            If Not (objsharedWebApplicationCollection Is Nothing) Then
                For Each objWebApplication In objsharedWebApplicationCollection
                    If Not (objWebApplication Is Nothing) Then
                        If (NeedToCancelReportDataCollection() = True) Then
                            Exit Sub
                        End If
                        _webApplicationCounter = _webApplicationCounter + 1

                        If _totalNoOfWebApplication = 0 Then
                            _totalNoOfWebApplication = 1
                        End If
                        noOfRows = ((_webApplicationCounter / _totalNoOfWebApplication) * 100)
                        UpdateProgressStatus("Retrieving " & _reportTypeSelected & " information for '" & objWebApplication.Name & "'", noOfRows)

                        objsharedSiteCollection = objWebApplication.Sites

                        For Each objsharedSPSite In objsharedSiteCollection
                            If Not (objsharedSPSite Is Nothing) Then
                                objSPWeb = objsharedSPSite.OpenWeb
                                ' Reset for every site, so one site's failed check does not carry
                                ' over to the next.
                                flag = True
                                'get user permissions
                                CheckUserPermissions(objSPWeb, objWebApplication, flag)

                                WriteWebApplicationSiteCollectionAdministratorsInfoIntoDB(objWebApplication, objsharedSPSite, flag)
                                objSPWeb.Dispose()

                                ' A separate web is opened here only to read the title for the
                                ' status line.
                                UpdateProgressStatus("Retrieving " & _reportTypeSelected & " information for '" & objsharedSPSite.OpenWeb.Title & "' in ' " & objWebApplication.Name & "'", noOfRows)
                                If Not (String.IsNullOrEmpty(_taskName)) Then
                                    Context.SetWorking(False)
                                End If
                            End If
                        Next

                    End If

                Next
                objWebApplication = Nothing
                objsharedSiteCollection = Nothing
                objsharedSPSite = Nothing

                'Connect webApplication for central admin
                objWebApplication = SPAdministrationWebApplication.Local
                objsharedSiteCollection = objWebApplication.Sites

                For Each objsharedSPSite In objsharedSiteCollection
                    If Not (objsharedSPSite Is Nothing) Then
                        objSPWeb = objsharedSPSite.OpenWeb
                        flag = True
                        'get user permissions
                        CheckUserPermissions(objSPWeb, objWebApplication, flag)

                        WriteWebApplicationSiteCollectionAdministratorsInfoIntoDB(objWebApplication, objsharedSPSite, flag)
                        objSPWeb.Dispose()

                        UpdateProgressStatus("Retrieving " & _reportTypeSelected & " information for '" & objsharedSPSite.OpenWeb.Title & "' in 'Central Administration'", noOfRows)
                        If Not (String.IsNullOrEmpty(_taskName)) Then
                            Context.SetWorking(False)
                        End If
                    End If

                Next
            End If

        Else

            ' Single mode: only the configured web application's site collections are read, and
            ' progress counts them.
            objWebApplication = SPWebApplication.Lookup(New Uri(_webApplicationUrl))

            objsharedSiteCollection = objWebApplication.Sites
            _totalNoOfWebApplication = objsharedSiteCollection.Count
            _webApplicationCounter = 0

            For Each objsharedSPSite In objsharedSiteCollection
                If (NeedToCancelReportDataCollection() = True) Then
                    Exit Sub
                End If
                objSPWeb = objsharedSPSite.OpenWeb
                flag = True
                'get user permissions
                CheckUserPermissions(objSPWeb, objWebApplication, flag)

                _webApplicationCounter = _webApplicationCounter + 1
                If _totalNoOfWebApplication = 0 Then
                    _totalNoOfWebApplication = 1
                End If

                WriteWebApplicationSiteCollectionAdministratorsInfoIntoDB(objWebApplication, objsharedSPSite, flag)
                If Not (String.IsNullOrEmpty(_taskName)) Then
                    Context.SetWorking(False)
                End If

                UpdateProgressStatus("Retrieving details for '" & objSPWeb.Title & "'", ((_webApplicationCounter / _totalNoOfWebApplication) * 100))
                objSPWeb.Dispose()

            Next
        End If
        ' Releases whatever web the last iteration left in objSPWeb once all loops are done.
        If Not (objSPWeb Is Nothing) Then
            objSPWeb.Close()
            objSPWeb.Dispose()
            objSPWeb = Nothing
        End If
        GC.Collect()
        Exit Sub
StopExecution:
        ErrorLog.ActiveErrorLogWriter.WriteToLog("WebApplicationReportCategory", "GetWebApplicationSiteCollectionAdministratorsInformation()", Err.Number & vbTab & Err.Description & vbTab & objWebApplication.GetResponseUri(SPUrlZone.Default).ToString)
        Resume Next
    End Sub

#End Region

#Region "Write the web application site collection administrators information into database"
    ''' <summary>
    ''' This function writes site collection administrators information in web application into database.
    ''' </summary>
    ''' <param name="objWebApplication">Current web application.</param>
    ''' <param name="objSPsite">Current sharepoint site.</param>
    Private Sub WriteWebApplicationSiteCollectionAdministratorsInfoIntoDB(ByVal objWebApplication As SPWebApplication, ByVal objSPsite As SPSite, ByVal flag As Boolean)
        ' Four parallel arrays that share the same index: 0 is the primary owner, 1 the secondary
        ' contact, and higher indexes other site administrators.
        Dim adminEmailID() As String
        Dim adminLoginName() As String
        Dim adminName() As String
        Dim adminType() As String
        Dim noOfAdmin As Long
        Dim itemRow As System.Data.DataRow
        On Error GoTo StopExecution
        If Not objWebApplication Is Nothing And Not objSPsite Is Nothing Then

            ' Each array starts with one empty slot. When flag is False, or the admin lookup
            ' fails, the loop below still writes one row for the site with blank admin columns.
            ReDim Preserve adminType(0)
            adminType(0) = ""
            ReDim Preserve adminName(0)
            adminName(0) = ""
            ReDim Preserve adminLoginName(0)
            adminLoginName(0) = ""
            ReDim Preserve adminEmailID(0)
            adminEmailID(0) = ""

            If flag Then
                ' Fills and grows all four arrays through ByRef parameters.
                GetSiteCollectionAdminUsers(objSPsite, adminType, adminName, adminLoginName, adminEmailID)
            End If

            ' Writes one row per array index from LBound to UBound. For example, an owner, a
            ' secondary contact and one further site admin give indexes 0 to 2 and three rows,
            ' each repeating the site URL.
            For noOfAdmin = LBound(adminType) To UBound(adminType)
                'define a new row of data table
                itemRow = sharedDataTable.NewRow()
                'Add values into data table
                If objWebApplication.IsAdministrationWebApplication Then
                    itemRow("Web Application") = SharePointHelper.GetCentralAdminName2(objWebApplication.GetResponseUri(SPUrlZone.Default).ToString())
                Else
                    itemRow("Web Application") = objWebApplication.Name
                End If
                itemRow("Site Collection URL") = objSPsite.Url
                If (flag) Then
                    ' Created Date is read only when the permission check passed; otherwise it
                    ' stays DBNull.
                    itemRow("Created Date") = objSPsite.OpenWeb.Created
                End If
                itemRow("Admin Type") = adminType(noOfAdmin)
                itemRow("Admin Name") = adminName(noOfAdmin)
                itemRow("Admin Login Name") = adminLoginName(noOfAdmin)
                itemRow("Admin E-Mail") = adminEmailID(noOfAdmin)

                'add the row to data table
                sharedDataTable.Rows.Add(itemRow)
                'update data table object
                sharedSqlDataAdapter.Update(sharedDataTable)

                'Dispose objects
                If Not (itemRow Is Nothing) Then
                    itemRow = Nothing
                End If
            Next

        End If
        Exit Sub
StopExecution:
        ErrorLog.ActiveErrorLogWriter.WriteToLog("WebApplicationReportCategory", "WriteWebApplicationSiteCollectionAdministratorsInfoIntoDB()", Err.Number & vbTab & Err.Description & vbTab & objSPsite.Url)
        Resume Next
    End Sub
#End Region

#Region " Get Web Application Site collection quotas and locks information"

    ''' <summary>
    ''' Same farm or single-mode traversal as the other site collection reports, writing one row per
    ''' site collection from its quota and usage. In single mode the permission check runs before
    ''' the cancel check. There, cancelling leaves the loop with Exit For, which also ends the
    ''' method because nothing follows the loop.
    ''' </summary>
    Private Sub GetWebApplicationSiteCollectionQuotasAndLocksInformation()
        'Declare variables
        Dim noOfRows As Integer
        Dim objsharedSPSite As SPSite
        Dim objsharedSiteCollection As SPSiteCollection
        Dim objWebApplication As SPWebApplication
        Dim objsharedWebApplicationCollection As SPWebApplicationCollection
        On Error GoTo StopExecution

        'Display Status
        UpdateProgressStatus("Connecting to SharePoint...", 0)

        'Get Web Applications
        objsharedWebApplicationCollection = SPWebService.ContentService.WebApplications

        If _isAdmin = 1 Then

            'get webApplication count
            _totalNoOfWebApplication = objsharedWebApplicationCollection.Count
            _webApplicationCounter = 0
            ReportSettings.ReportGlobals.PermissionErrorFound = False

            'Check if collection is not empty
            If Not (objsharedWebApplicationCollection Is Nothing) Then
                For Each objWebApplication In objsharedWebApplicationCollection
                    If Not (objWebApplication Is Nothing) Then
                        If (NeedToCancelReportDataCollection() = True) Then
                            Exit Sub
                        End If
                        _webApplicationCounter = _webApplicationCounter + 1

                        If _totalNoOfWebApplication = 0 Then
                            _totalNoOfWebApplication = 1
                        End If
                        ' Percentage for this web application, reused for every site collection
                        ' inside it.
                        noOfRows = ((_webApplicationCounter / _totalNoOfWebApplication) * 100)
                        objsharedSiteCollection = objWebApplication.Sites
                        UpdateProgressStatus("Retrieving " & _reportTypeSelected & " information for '" & objWebApplication.Name & "'", noOfRows)

                        For Each objsharedSPSite In objsharedSiteCollection
                            If (NeedToCancelReportDataCollection() = True) Then
                                Exit Sub
                            End If
                            'get user permissions
                            CheckUserPermissions(objsharedSPSite.OpenWeb, objWebApplication)
                            If Not (objsharedSPSite Is Nothing) Then
                                UpdateProgressStatus("Retrieving " & _reportTypeSelected & " information for '" & objsharedSPSite.OpenWeb.Title & "' in ' " & objWebApplication.Name & "'", noOfRows)

                                ' The row is written whether or not the permission check passed.
                                WriteWebApplicationSiteCollectionQuotasAndLocksInfoIntoDB(objWebApplication, objsharedSPSite)

                                If Not (String.IsNullOrEmpty(_taskName)) Then
                                    Context.SetWorking(False)
                                End If
                            End If
                        Next

                    End If
                Next

                objWebApplication = Nothing
                objsharedSiteCollection = Nothing
                objsharedSPSite = Nothing

                'Connect webApplication for central admin
                objWebApplication = SPAdministrationWebApplication.Local
                objsharedSiteCollection = objWebApplication.Sites
                For Each objsharedSPSite In objsharedSiteCollection
                    If Not (objsharedSPSite Is Nothing) Then
                        'get user permissions
                        CheckUserPermissions(objsharedSPSite.OpenWeb, objWebApplication)
                        WriteWebApplicationSiteCollectionQuotasAndLocksInfoIntoDB(objWebApplication, objsharedSPSite)

                        If Not (String.IsNullOrEmpty(_taskName)) Then
                            Context.SetWorking(False)
                        End If
                        UpdateProgressStatus("Retrieving " & _reportTypeSelected & " information for '" & objsharedSPSite.OpenWeb.Title & "' in 'Central Administration'", noOfRows)
                    End If

                Next

            End If
        Else
            ReportSettings.ReportGlobals.PermissionErrorFound = False
            'Connect to the specified web application
            objWebApplication = SPWebApplication.Lookup(New Uri(_webApplicationUrl))
            objsharedSiteCollection = objWebApplication.Sites
            _totalNoOfWebApplication = objsharedSiteCollection.Count

            _webApplicationCounter = 0

            For Each objsharedSPSite In objsharedSiteCollection
                'get user permissions
                CheckUserPermissions(objsharedSPSite.OpenWeb, objWebApplication)

                ' Exit For here has the same effect as the Exit Sub used in the farm branch.
                If (NeedToCancelReportDataCollection() = True) Then
                    Exit For
                End If

                _webApplicationCounter = _webApplicationCounter + 1

                WriteWebApplicationSiteCollectionQuotasAndLocksInfoIntoDB(objWebApplication, objsharedSPSite)

                If Not (String.IsNullOrEmpty(_taskName)) Then
                    Context.SetWorking(False)
                End If
                If _totalNoOfWebApplication = 0 Then
                    _totalNoOfWebApplication = 1
                End If
                UpdateProgressStatus("Retrieving " & _reportTypeSelected & " information for '" & objsharedSPSite.OpenWeb.Title & "'", ((_webApplicationCounter / _totalNoOfWebApplication) * 100))

            Next

        End If

        Exit Sub
StopExecution:
        ErrorLog.ActiveErrorLogWriter.WriteToLog("WebApplicationReportCategory", "GetWebApplicationSiteCollectionQuotasAndLocksInformation()", Err.Number & vbTab & Err.Description & vbTab & objWebApplication.GetResponseUri(SPUrlZone.Default).ToString)
        Resume Next
    End Sub
#End Region

#Region " Write the web application site collection quotas and locks information into db "
    ''' <summary>
    ''' This function writes quota and lock information related to a web application and sharepoint site into DB
    ''' </summary>
    ''' <param name="objWebApplication">current web application.</param>
    ''' <param name="objSPsite">current sharepoint site.</param>
    Private Sub WriteWebApplicationSiteCollectionQuotasAndLocksInfoIntoDB(ByVal objWebApplication As SPWebApplication, ByVal objSPsite As SPSite)
        ' Stays "Individual Quota" when the site's QuotaID matches none of the farm's quota
        ' templates.
        Dim quotaTemplateName As String
        Dim quotaTemplate As SPQuotaTemplate
        Dim quotaCollection As SPQuotaTemplateCollection
        Dim itemRow As System.Data.DataRow
        Dim spSiteUsageInfo As SPSite.UsageInfo
        On Error GoTo StopExecution
        If Not objWebApplication Is Nothing Then
            'define a new row of data table
            itemRow = sharedDataTable.NewRow()

            'Add values into data table
            If objWebApplication.IsAdministrationWebApplication Then
                itemRow("Web Application") = SharePointHelper.GetCentralAdminName2(objWebApplication.GetResponseUri(SPUrlZone.Default).ToString())
            Else
                itemRow("Web Application") = objWebApplication.Name
            End If

            itemRow("Site URL") = objSPsite.Url
            itemRow("Owner Login Name") = objSPsite.Owner.LoginName

            quotaCollection = SPWebService.ContentService.QuotaTemplates
            quotaTemplateName = "Individual Quota"
            For Each quotaTemplate In quotaCollection
                ' The first template whose QuotaID equals the site's supplies the name.
                If objSPsite.Quota.QuotaID = quotaTemplate.QuotaID Then
                    quotaTemplateName = quotaTemplate.Name
                    Exit For
                End If
            Next
            itemRow("Quota Template") = quotaTemplateName
            ' Converts bytes to MB and rounds to two decimals by formatting with "#.00" and
            ' converting back to Double. For example, 104857600 bytes gives 100, then "100.00",
            ' then 100; 1572864 bytes gives 1.5.
            itemRow("Storage Maximum Level (in MB)") = CDbl(Format((objSPsite.Quota.StorageMaximumLevel / (1024 * 1024)), "#.00"))
            ' Usage is read once and reused for the storage-used column.
            spSiteUsageInfo = objSPsite.Usage
            itemRow("Current Storage Used (in MB)") = CDbl(Format((spSiteUsageInfo.Storage / (1024 * 1024)), "#.00"))
            itemRow("Storage Warning Level (in MB)") = CDbl(Format((objSPsite.Quota.StorageWarningLevel / (1024 * 1024)), "#.00"))
            ' Read and write locks are copied as Booleans straight from the site.
            itemRow("Read Locked") = objSPsite.ReadLocked
            itemRow("Write Locked") = objSPsite.WriteLocked

            'add the row to data table
            sharedDataTable.Rows.Add(itemRow)

            'Dispose objects
            If Not (itemRow Is Nothing) Then
                itemRow = Nothing
            End If

            'update data table object
            sharedSqlDataAdapter.Update(sharedDataTable)
        End If
        Exit Sub
StopExecution:
        ErrorLog.ActiveErrorLogWriter.WriteToLog("WebApplicationReportCategory", "WriteWebApplicationSiteCollectionQuotasAndLocksInfoIntoDB()", Err.Number & vbTab & Err.Description & vbTab & objSPsite.Url)
        Resume Next
    End Sub
#End Region

#Region "Get Web Application Site collection Workflow Templates information"
    ''' <summary>
    ''' This function collects the workflow templates of the site collections.
    ''' </summary>
    Private Sub GetWebApplicationSiteCollectionWorkflowTemplatesInformation()
        'Declare variables
        Dim noOfRows As Integer
        ' Walks the same farm or single-mode set of site collections as the other site reports.
        ' For each one it opens the root web for the permission check and passes the site to the
        ' writer, which lists that web's workflow templates.
        Dim objsharedSPSite As SPSite
        Dim sharedSiteCollection As SPSiteCollection
        Dim objSPWeb As SPWeb = Nothing
        Dim objWebApplication As SPWebApplication
        Dim objsharedWebApplicationCollection As SPWebApplicationCollection
        On Error GoTo StopExecution

        'Display Status
        UpdateProgressStatus("Connecting to SharePoint...", 0)

        'Get Web Applications
        objsharedWebApplicationCollection = SPWebService.ContentService.WebApplications

        If _isAdmin = 1 Then

            'get webApplication count
            _totalNoOfWebApplication = objsharedWebApplicationCollection.Count
            _webApplicationCounter = 0
            ReportSettings.ReportGlobals.PermissionErrorFound = False
            'Check if collection is not empty
            If Not (objsharedWebApplicationCollection Is Nothing) Then
                For Each objWebApplication In objsharedWebApplicationCollection
                    If Not (objWebApplication Is Nothing) Then

                        If (NeedToCancelReportDataCollection() = True) Then
                            Exit Sub
                        End If
                        _webApplicationCounter = _webApplicationCounter + 1

                        If _totalNoOfWebApplication = 0 Then
                            _totalNoOfWebApplication = 1
                        End If
                        sharedSiteCollection = objWebApplication.Sites
                        If Not String.IsNullOrEmpty(_taskName) Then
                            Context.SetWorking(False)
                        End If
                        noOfRows = ((_webApplicationCounter / _totalNoOfWebApplication) * 100)
                        UpdateProgressStatus("Retrieving " & _reportTypeSelected & " information for '" & objWebApplication.Name & "'", noOfRows)

                        For Each objsharedSPSite In sharedSiteCollection
                            If (NeedToCancelReportDataCollection() = True) Then
                                Exit Sub
                            End If
                            ' The web opened here is used for the permission check and disposed
                            ' after the write. The writer opens its own web to read the templates.
                            objSPWeb = objsharedSPSite.OpenWeb
                            'get user permissions
                            CheckUserPermissions(objSPWeb, objWebApplication)
                            If Not (objsharedSPSite Is Nothing) Then
                                UpdateProgressStatus("Retrieving " & _reportTypeSelected & " information for '" & objsharedSPSite.OpenWeb.Title & "' in ' " & objWebApplication.Name & "'", noOfRows)

                                WriteWebApplicationSiteCollectionWorkflowTemplatesInfoIntoDB(objWebApplication, objsharedSPSite)
                                objSPWeb.Dispose()
                            End If
                        Next

                    End If
                Next

                objWebApplication = Nothing
                sharedSiteCollection = Nothing
                objsharedSPSite = Nothing

                'Connect webApplication for central admin
                objWebApplication = SPAdministrationWebApplication.Local
                sharedSiteCollection = objWebApplication.Sites
                For Each objsharedSPSite In sharedSiteCollection
                    If Not (objsharedSPSite Is Nothing) Then
                        objSPWeb = objsharedSPSite.OpenWeb
                        'get user permissions
                        CheckUserPermissions(objSPWeb, objWebApplication)
                        WriteWebApplicationSiteCollectionWorkflowTemplatesInfoIntoDB(objWebApplication, objsharedSPSite)
                        objSPWeb.Dispose()

                        UpdateProgressStatus("Retrieving " & _reportTypeSelected & " information for '" & objsharedSPSite.OpenWeb.Title & "' in 'Central Administration'", noOfRows)
                    End If

                Next

            End If
        Else
            ReportSettings.ReportGlobals.PermissionErrorFound = False
            'Connect to the specified web application
            objWebApplication = SPWebApplication.Lookup(New Uri(_webApplicationUrl))
            sharedSiteCollection = objWebApplication.Sites
            _totalNoOfWebApplication = sharedSiteCollection.Count

            _webApplicationCounter = 0

            For Each objsharedSPSite In sharedSiteCollection

                If (NeedToCancelReportDataCollection() = True) Then
                    Exit Sub
                End If

                _webApplicationCounter = _webApplicationCounter + 1

                If _totalNoOfWebApplication = 0 Then
                    _totalNoOfWebApplication = 1
                End If
                objSPWeb = objsharedSPSite.OpenWeb
                'get user permissions
                CheckUserPermissions(objSPWeb, objWebApplication)
                WriteWebApplicationSiteCollectionWorkflowTemplatesInfoIntoDB(objWebApplication, objsharedSPSite)
                objSPWeb.Dispose()
                If Not String.IsNullOrEmpty(_taskName) Then
                    Context.SetWorking(False)
                End If
                UpdateProgressStatus("Retrieving " & _reportTypeSelected & " information for '" & objsharedSPSite.OpenWeb.Title & "'", ((_webApplicationCounter / _totalNoOfWebApplication) * 100))

            Next

        End If
        If Not (objSPWeb Is Nothing) Then
            objSPWeb.Close()
            objSPWeb.Dispose()
            objSPWeb = Nothing
        End If
        Exit Sub
StopExecution:
        ErrorLog.ActiveErrorLogWriter.WriteToLog("WebApplicationReportCategory", "GetWebApplicationSiteCollectionWorkflowTemplatesInformation()", Err.Number & vbTab & Err.Description & vbTab & objWebApplication.GetResponseUri(SPUrlZone.Default).ToString)
        Resume Next
    End Sub

#End Region

#Region " Write the web application site collection Workflow Templates information into db "
    ''' <summary>
    ''' This function writes Workflow Templates information into database.
    ''' </summary>
    ''' <param name="objWebApplication">current web application.</param>
    ''' <param name="objSPsite">current sharepoint site.</param>
    Private Sub WriteWebApplicationSiteCollectionWorkflowTemplatesInfoIntoDB(ByVal objWebApplication As SPWebApplication, ByVal objSPsite As SPSite)

        ' Emits one row per template in the site's root web WorkflowTemplates collection, so a
        ' site with no templates adds no rows. Associations and In Progress are counted by the
        ' site's WorkflowManager for that template across the site collection.
        Dim objWorkflowTemp As SPWorkflowTemplate
        Dim objWorkflowTempCol As SPWorkflowTemplateCollection
        Dim itemRow As DataRow
        On Error GoTo StopExecution
        If Not objWebApplication Is Nothing Then

            objWorkflowTempCol = objSPsite.OpenWeb.WorkflowTemplates
            For Each objWorkflowTemp In objWorkflowTempCol
                'define a new row of data table
                itemRow = sharedDataTable.NewRow()
                If objWebApplication.IsAdministrationWebApplication Then
                    itemRow("Web Application") = SharePointHelper.GetCentralAdminName2(objWebApplication.GetResponseUri(SPUrlZone.Default).ToString())
                Else
                    itemRow("Web Application") = objWebApplication.Name
                End If
                itemRow("Site URL") = objSPsite.Url
                itemRow("Workflow Template Name") = objWorkflowTemp.Name.ToString
                itemRow("Description") = objWorkflowTemp.Description.ToString
                ' Both counts come from the same WorkflowManager and are scoped to the site
                ' collection passed in.
                itemRow("Associations") = objSPsite.WorkflowManager.CountWorkflowAssociations(objWorkflowTemp, objSPsite)
                itemRow("In Progress") = objSPsite.WorkflowManager.CountWorkflows(objWorkflowTemp, objSPsite)

                'add the row to data table
                sharedDataTable.Rows.Add(itemRow)

                'Dispose objects
                If Not (itemRow Is Nothing) Then
                    itemRow = Nothing
                End If

                'update data table object
                sharedSqlDataAdapter.Update(sharedDataTable)
            Next
        End If

        Exit Sub
StopExecution:
        ErrorLog.ActiveErrorLogWriter.WriteToLog("WebApplicationReportCategory", "WriteWebApplicationSiteCollectionWorkflowTemplatesInfoIntoDB()", Err.Number & vbTab & Err.Description & vbTab & objSPsite.Url)
        Resume Next
    End Sub
#End Region

    ''' <summary>
    ''' Web-application-level report: one row for each content service web application, then one for
    ''' Central Administration; _isAdmin is not consulted.
    ''' </summary>
    Private Sub GetWebApplicationUseConfirmationAndDeletionInformation()
        'Declare variables
        Dim noOfRows As Integer
        Dim objWebApplication As SPWebApplication
        Dim objsharedWebApplicationCollection As SPWebApplicationCollection
        On Error GoTo StopExecution

        'Display Status
        UpdateProgressStatus("Connecting to SharePoint...", 0)

        'Get Web Applications
        objsharedWebApplicationCollection = SPWebService.ContentService.WebApplications

        'get webApplication count
        _totalNoOfWebApplication = objsharedWebApplicationCollection.Count
        _webApplicationCounter = 0

        'Check if collection is not empty
        If Not (objsharedWebApplicationCollection Is Nothing) Then
            For Each objWebApplication In objsharedWebApplicationCollection
                'check if operation is to be cancelled
                If (NeedToCancelReportDataCollection() = True) Then
                    Exit Sub
                End If
                _webApplicationCounter = _webApplicationCounter + 1

                If _totalNoOfWebApplication = 0 Then
                    _totalNoOfWebApplication = 1
                End If
                noOfRows = ((_webApplicationCounter / _totalNoOfWebApplication) * 100)

                'insert web application info in to table
                WriteWebApplicationUseConfirmationAndDeletionInfoIntoDB(objWebApplication)
                If Not (String.IsNullOrEmpty(_taskName)) Then
                    Context.SetWorking(False)
                End If
                UpdateProgressStatus("Retrieving " & _reportTypeSelected & " information for '" & objWebApplication.Name & "'", noOfRows)
            Next
            'Dispose object of Web app
            objWebApplication = Nothing

            'Connect webApplication for central admin
            objWebApplication = SPAdministrationWebApplication.Local
            'insert web application info in to table
            WriteWebApplicationUseConfirmationAndDeletionInfoIntoDB(objWebApplication)
        End If

        Exit Sub
StopExecution:
        ErrorLog.ActiveErrorLogWriter.WriteToLog("WebApplicationReportCategory", "GetWebApplicationUseConfirmationAndDeletionInformation()", Err.Number & vbTab & Err.Description & vbTab & objWebApplication.Name)
        Resume Next
    End Sub

    Private Sub WriteWebApplicationUseConfirmationAndDeletionInfoIntoDB(ByVal objWebApplication As SPWebApplication)
        Dim itemRow As System.Data.DataRow
        On Error GoTo StopExecution
        If Not objWebApplication Is Nothing Then

            'define a new row of data table
            itemRow = sharedDataTable.NewRow()

            'Add values into data table
            If objWebApplication.IsAdministrationWebApplication Then
                itemRow("Web Application") = SharePointHelper.GetCentralAdminName2(objWebApplication.GetResponseUri(SPUrlZone.Default).ToString())
            Else
                itemRow("Web Application") = objWebApplication.Name
            End If
            itemRow("Send Unused Site Collection E-Mail Notification") = objWebApplication.SendUnusedSiteCollectionNotifications
            ' Days is the whole-day part of the notification period TimeSpan, so 30 days and 12
            ' hours gives 30.
            itemRow("Send Notifications After (in days)") = objWebApplication.UnusedSiteNotificationPeriod.Days
            itemRow("Unconfirmed Site Collection Deletion Enabled") = objWebApplication.AutomaticallyDeleteUnusedSiteCollections
            itemRow("Number of Notifications Before Deletion") = objWebApplication.UnusedSiteNotificationsBeforeDeletion

            'add the row to data table
            sharedDataTable.Rows.Add(itemRow)

            'Dispose objects
            If Not (itemRow Is Nothing) Then
                itemRow = Nothing
            End If

            'update data table object
            sharedSqlDataAdapter.Update(sharedDataTable)
        End If
        Exit Sub
StopExecution:
        ErrorLog.ActiveErrorLogWriter.WriteToLog("WebApplicationReportCategory", "WriteWebApplicationUseConfirmationAndDeletionInfoIntoDB()", Err.Number & vbTab & Err.Description & vbTab & objWebApplication.Name)
        Resume Next
    End Sub

    ''' <summary>
    ''' Web-application-level report with one row per web application plus Central Administration,
    ''' in the same order and with the same progress as the e-mail and user permission reports.
    ''' </summary>
    Private Sub GetWebApplicationSelfServiceSiteManagementInformation()

        'Declare variables
        Dim objWebApplication As SPWebApplication
        Dim objsharedWebApplicationCollection As SPWebApplicationCollection
        On Error GoTo StopExecution

        'Display Status
        UpdateProgressStatus("Connecting to SharePoint...", 0)

        'Get Web Applications
        objsharedWebApplicationCollection = SPWebService.ContentService.WebApplications

        'get webApplication count
        _totalNoOfWebApplication = objsharedWebApplicationCollection.Count
        _webApplicationCounter = 0

        'Check if collection is not empty
        If Not (objsharedWebApplicationCollection Is Nothing) Then
            For Each objWebApplication In objsharedWebApplicationCollection
                'check if operation is to be cancelled
                If (NeedToCancelReportDataCollection() = True) Then
                    Exit Sub
                End If
                _webApplicationCounter = _webApplicationCounter + 1

                If _totalNoOfWebApplication = 0 Then
                    _totalNoOfWebApplication = 1
                End If

                'insert web application info in to table
                WriteWebApplicationSelfServiceSiteManagementInfoIntoDB(objWebApplication)
                If Not (String.IsNullOrEmpty(_taskName)) Then
                    Context.SetWorking(False)
                End If
                UpdateProgressStatus("Retrieving " & _reportTypeSelected & " information for '" & objWebApplication.Name & "'", ((_webApplicationCounter / _totalNoOfWebApplication) * 100))
            Next
            'Dispose object of Web app
            objWebApplication = Nothing

            'Connect webApplication for central admin
            objWebApplication = SPAdministrationWebApplication.Local
            'insert web application info in to table
            WriteWebApplicationSelfServiceSiteManagementInfoIntoDB(objWebApplication)
        End If

        Exit Sub
StopExecution:
        ErrorLog.ActiveErrorLogWriter.WriteToLog("WebApplicationReportCategory", "GetWebApplicationSelfServiceSiteManagementInformation()", Err.Number & vbTab & Err.Description & vbTab & objWebApplication.Name)
        Resume Next
    End Sub

    Private Sub WriteWebApplicationSelfServiceSiteManagementInfoIntoDB(ByVal objWebApplication As SPWebApplication)
        Dim itemRow As System.Data.DataRow
        On Error GoTo StopExecution
        If Not objWebApplication Is Nothing Then

            'define a new row of data table
            itemRow = sharedDataTable.NewRow()

            'Add values into data table
            If objWebApplication.IsAdministrationWebApplication Then
                itemRow("Web Application") = SharePointHelper.GetCentralAdminName2(objWebApplication.GetResponseUri(SPUrlZone.Default).ToString())
            Else
                itemRow("Web Application") = objWebApplication.Name
            End If

            ' Both values are copied as Booleans straight from the web application.
            itemRow("Self Service Site Creation Enabled") = objWebApplication.SelfServiceSiteCreationEnabled
            itemRow("Require Secondary Contact") = objWebApplication.RequireContactForSelfServiceSiteCreation

            'add the row to data table
            sharedDataTable.Rows.Add(itemRow)

            'Dispose objects
            If Not (itemRow Is Nothing) Then
                itemRow = Nothing
            End If

            'update data table object
            sharedSqlDataAdapter.Update(sharedDataTable)
        End If
        Exit Sub
StopExecution:
        ErrorLog.ActiveErrorLogWriter.WriteToLog("WebApplicationReportCategory", "WriteWebApplicationSelfServiceSiteManagementInfoIntoDB()", Err.Number & vbTab & Err.Description & vbTab & objWebApplication.Name)
        Resume Next
    End Sub

    ''' <summary>
    ''' Resolves the install drive once, before the loop, and passes it to every writer for the time
    ''' zone lookup.
    ''' </summary>
    Private Sub GetWebApplicationGeneralSettingsInformation()
        'Declare variables
        Dim shredpointInstallpath As String
        Dim objWebApplication As SPWebApplication
        Dim objsharedWebApplicationCollection As SPWebApplicationCollection
        On Error GoTo StopExecution

        'Display Status
        UpdateProgressStatus("Connecting to SharePoint...", 0)

        'Get Web Applications
        objsharedWebApplicationCollection = SPWebService.ContentService.WebApplications

        'get webApplication count
        _totalNoOfWebApplication = objsharedWebApplicationCollection.Count
        _webApplicationCounter = 0

        ' An empty result makes every time zone lookup fail and log, which sets that column to an
        ' empty string.
        shredpointInstallpath = GetSharepointInstallPath()
        'Check if collection is not empty
        If Not (objsharedWebApplicationCollection Is Nothing) Then

            For Each objWebApplication In objsharedWebApplicationCollection
                'check if operation is to be cancelled
                If (NeedToCancelReportDataCollection() = True) Then
                    Exit Sub
                End If

                If _totalNoOfWebApplication = 0 Then
                    _totalNoOfWebApplication = 1
                End If

                _webApplicationCounter = _webApplicationCounter + 1

                'insert web application info in to table
                WriteWebApplicationGeneralSettingsInfoIntoDB(objWebApplication, shredpointInstallpath)
                If Not (String.IsNullOrEmpty(_taskName)) Then
                    Context.SetWorking(False)
                End If
                UpdateProgressStatus("Retrieving " & _reportTypeSelected & " information for '" & objWebApplication.Name & "'", ((_webApplicationCounter / _totalNoOfWebApplication) * 100))
            Next
            'Dispose object of Web app
            objWebApplication = Nothing

            'Connect webApplication for central admin
            objWebApplication = SPAdministrationWebApplication.Local
            'insert web application info in to table
            WriteWebApplicationGeneralSettingsInfoIntoDB(objWebApplication, shredpointInstallpath)

        End If

        Exit Sub
StopExecution:
        ErrorLog.ActiveErrorLogWriter.WriteToLog("WebApplicationReportCategory", "GetWebApplicationGeneralSettingsInformation()", Err.Number & vbTab & Err.Description & vbTab & objWebApplication.Name)
        Resume Next
    End Sub

    ''' <summary>
    ''' Conditional columns are written only when their controlling setting is on, and otherwise
    ''' remain DBNull. Maximum alerts needs alerts to be limited, the validation timeout needs form
    ''' digests to expire, log retention needs change log expiry, and the recycle bin retention and
    ''' quota need cleanup to be enabled.
    ''' </summary>
    Private Sub WriteWebApplicationGeneralSettingsInfoIntoDB(ByVal objWebApplication As SPWebApplication, ByVal sharepointInstallPath As String)
        Dim itemRow As System.Data.DataRow
        On Error GoTo StopExecution
        If Not objWebApplication Is Nothing Then

            'define a new row of data table
            itemRow = sharedDataTable.NewRow()

            'Add values into data table
            If objWebApplication.IsAdministrationWebApplication Then
                itemRow("Web Application") = SharePointHelper.GetCentralAdminName2(objWebApplication.GetResponseUri(SPUrlZone.Default).ToString())
            Else
                itemRow("Web Application") = objWebApplication.Name
            End If
            ' A value of -1 leaves Default Time Zone empty; any other value is looked up by ID in
            ' timezone.xml.
            If objWebApplication.DefaultTimeZone <> -1 Then
                itemRow("Default Time Zone") = GetTimeZone(objWebApplication.DefaultTimeZone, sharepointInstallPath, objWebApplication)
            End If
            itemRow("Default Quota Template") = objWebApplication.DefaultQuotaTemplate
            itemRow("Presence Enabled") = objWebApplication.PresenceEnabled
            itemRow("Maximum Upload Size (in MB)") = objWebApplication.MaximumFileSize
            itemRow("Alerts Enabled") = objWebApplication.AlertsEnabled
            itemRow("Alerts Limited") = objWebApplication.AlertsLimited
            If objWebApplication.AlertsLimited = True Then
                itemRow("Maximum Alerts") = objWebApplication.AlertsMaximum
            End If

            itemRow("RSS Feeds Enabled") = objWebApplication.SyndicationEnabled
            itemRow("Blog API Enabled") = objWebApplication.MetaWeblogEnabled
            itemRow("Blog API Authentication Enabled") = objWebApplication.MetaWeblogAuthenticationEnabled

            itemRow("Security Validation Enabled") = objWebApplication.FormDigestSettings.Enabled
            itemRow("Security Validation Expires") = objWebApplication.FormDigestSettings.Expires
            If objWebApplication.FormDigestSettings.Expires = True Then
                ' TotalMinutes is a Double and CInt rounds it, so a 30-minute TimeSpan gives 30
                ' and 90 seconds gives 1.5, which becomes 2.
                itemRow("Security Validation Timeout (in mins)") = CInt(objWebApplication.FormDigestSettings.Timeout.TotalMinutes)
            End If
            itemRow("Send Login Credentials By E-Mail") = objWebApplication.SendLoginCredentialsByEmail
            itemRow("Event Handlers Enabled") = objWebApplication.EventHandlersEnabled
            itemRow("Delete Log Entries") = objWebApplication.ChangeLogExpirationEnabled
            If objWebApplication.ChangeLogExpirationEnabled = True Then
                ' Whole days of the retention TimeSpan.
                itemRow("Log Retention Period (in days)") = objWebApplication.ChangeLogRetentionPeriod.Days
            End If
            itemRow("Recycle Bin Enabled") = objWebApplication.RecycleBinEnabled
            itemRow("Recycle Bin Cleanup Enabled") = objWebApplication.RecycleBinCleanupEnabled
            If objWebApplication.RecycleBinCleanupEnabled = True Then
                itemRow("Recycle Bin Retention Period (in days)") = objWebApplication.RecycleBinRetentionPeriod
                itemRow("Second Stage Recycle Bin Quota (in percentage)") = objWebApplication.SecondStageRecycleBinQuota
            End If

            'add the row to data table
            sharedDataTable.Rows.Add(itemRow)

            'Dispose objects
            If Not (itemRow Is Nothing) Then
                itemRow = Nothing
            End If

            'update data table object
            sharedSqlDataAdapter.Update(sharedDataTable)
        End If
        Exit Sub
StopExecution:
        ErrorLog.ActiveErrorLogWriter.WriteToLog("WebApplicationReportCategory", "WriteWebApplicationGeneralSettingsInfoIntoDB()", Err.Number & vbTab & Err.Description & vbTab & objWebApplication.Name)
        Resume Next
    End Sub

    ''' <summary>
    ''' Returns the Name attribute of the time zone whose ID is timeZoneIndex under the first
    ''' TimeZones element of timezone.xml. Any failure, including an ID the file doesn't hold or
    ''' an empty install path, is logged and returns "".
    ''' </summary>
    Private Function GetTimeZone(ByVal timeZoneIndex As Short, ByVal shredpointInstallpath As String, ByVal objWebApplication As SPWebApplication) As String
        Dim timeZoneDoc As New System.Xml.XmlDataDocument
        Try
            Dim timeZoneNode As System.Xml.XmlNode
            Dim oNode As System.Xml.XmlNode
            ' The path is the drive from GetSharepointInstallPath followed by a fixed relative
            ' path, so "C:" gives C:\Program Files\...\CONFIG\timezone.xml.
            timeZoneDoc.Load(shredpointInstallpath & "\Program Files\Common Files\Microsoft Shared\web server extensions\12\CONFIG\timezone.xml")
            Dim oNodeList As System.Xml.XmlNodeList = timeZoneDoc.DocumentElement.GetElementsByTagName("TimeZones")
            ' Only the first TimeZones element is searched. The XPath below is built by
            ' concatenation, so an index of 13 gives TimeZone[@ID='13'].
            timeZoneNode = oNodeList(0)
            ' The web application's default time zone is the ID attribute of a TimeZone node.
            oNode = timeZoneNode.SelectSingleNode("TimeZone[@ID='" & timeZoneIndex & "']")
            Return oNode.Attributes("Name").Value
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebApplicationReportCategory", "GetTimeZone()", ex.Message & " - " & objWebApplication.GetResponseUri(SPUrlZone.Default).ToString)
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Finds the drive that holds Central Administration's _vti_adm virtual directory through the
    ''' IIS metabase and returns the first two characters of its path, the drive letter and colon.
    ''' For example, a Path of D:\Program Files\... gives "D:". Any failure is logged and returns
    ''' "".
    ''' </summary>
    Private Function GetSharepointInstallPath() As String
        Dim installPath As String
        Dim iisAdminObject As Object
        Dim partialPath As String
        Try
            ' Metabase path built from the machine name, Central Administration's default-zone IIS
            ' site instance ID, and then ROOT/_vti_adm.
            Dim iisPath As String = "IIS://" & System.Environment.MachineName & "/w3svc/" & SPAdministrationWebApplication.Local.IisSettings(SPUrlZone.Default).PreferredInstanceId.ToString() & "/ROOT/_vti_adm"
            iisAdminObject = GetObject(iisPath)
            ' Late-bound read of the directory's physical Path property.
            partialPath = iisAdminObject.[Get]("Path")
            partialPath = partialPath.Substring(0, 2)
            installPath = partialPath
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebApplicationReportCategory", "GetSharePointInstallPath()", ex.Message)
            Return ""
        End Try

        Return installPath
    End Function

#Region " Get Web Application E-Mail Settings Information "

    ''' <summary>
    ''' Web-application-level report: one row per web application, then one for Central
    ''' Administration.
    ''' </summary>
    Private Sub GetWebApplicationEmailSettingsInformation()

        'Declare variables
        Dim objWebApplication As SPWebApplication
        Dim objsharedWebApplicationCollection As SPWebApplicationCollection
        On Error GoTo StopExecution

        'Display Status
        UpdateProgressStatus("Connecting to SharePoint...", 0)

        'Get Web Applications
        objsharedWebApplicationCollection = SPWebService.ContentService.WebApplications
        'get webApplication count
        _totalNoOfWebApplication = objsharedWebApplicationCollection.Count
        _webApplicationCounter = 0
        'Check if collection is not empty
        If Not (objsharedWebApplicationCollection Is Nothing) Then
            For Each objWebApplication In objsharedWebApplicationCollection
                'check if operation is to be cancelled
                If (NeedToCancelReportDataCollection() = True) Then
                    Exit Sub
                End If
                _webApplicationCounter = _webApplicationCounter + 1

                If _totalNoOfWebApplication = 0 Then
                    _totalNoOfWebApplication = 1
                End If

                'insert web application info in to table
                WriteWebApplicationEmailSettingsInfoIntoDB(objWebApplication)
                If Not (String.IsNullOrEmpty(_taskName)) Then
                    Context.SetWorking(False)
                End If
                UpdateProgressStatus("Retrieving " & _reportTypeSelected & " information for '" & objWebApplication.Name & "'", ((_webApplicationCounter / _totalNoOfWebApplication) * 100))

            Next
            'Dispose object of Web app
            objWebApplication = Nothing

            'Connect webApplication for central admin
            objWebApplication = SPAdministrationWebApplication.Local
            'insert web application info in to table
            WriteWebApplicationEmailSettingsInfoIntoDB(objWebApplication)
        End If

        Exit Sub
StopExecution:
        ErrorLog.ActiveErrorLogWriter.WriteToLog("WebApplicationReportCategory", "GetWebApplicationEmailSettingsInformation()", Err.Number & vbTab & Err.Description & vbTab & objWebApplication.Name)
        Resume Next
    End Sub

    Private Sub WriteWebApplicationEmailSettingsInfoIntoDB(ByVal objWebApplication As SPWebApplication)
        Dim itemRow As System.Data.DataRow
        On Error GoTo StopExecution
        If Not objWebApplication Is Nothing Then

            'define a new row of data table
            itemRow = sharedDataTable.NewRow()

            'Add values into data table
            If objWebApplication.IsAdministrationWebApplication Then
                itemRow("Web Application") = SharePointHelper.GetCentralAdminName2(objWebApplication.GetResponseUri(SPUrlZone.Default).ToString())
            Else
                itemRow("Web Application") = objWebApplication.Name
            End If
            itemRow("From Address") = objWebApplication.OutboundMailSenderAddress
            itemRow("Reply To Address") = objWebApplication.OutboundMailReplyToAddress
            ' The server name is reached through OutboundMailServiceInstance. If that is Nothing,
            ' the error is logged, the column stays empty and the row is still added.
            itemRow("Outbound SMTP Server") = objWebApplication.OutboundMailServiceInstance.Server.Name

            'add the row to data table
            sharedDataTable.Rows.Add(itemRow)

            'Dispose objects
            If Not (itemRow Is Nothing) Then
                itemRow = Nothing
            End If

            'update data table object
            sharedSqlDataAdapter.Update(sharedDataTable)
        End If
        Exit Sub
StopExecution:
        ErrorLog.ActiveErrorLogWriter.WriteToLog("WebApplicationReportCategory", "WriteWebApplicationEmailSettingsInfoIntoDB()", Err.Number & vbTab & Err.Description & vbTab & objWebApplication.Name)
        Resume Next
    End Sub

#End Region

    ''' <summary>
    ''' Returns the context created in the constructor. Scheduled runs report progress and working
    ''' state through it.
    ''' </summary>
    Public Property Context() As ReportSettings.ReportContext
        Get
            Return _context
        End Get
        Set(ByVal value As ReportSettings.ReportContext)
        End Set
    End Property

#Region " Get Web Application ContentDatabase Information "

    ''' <summary>
    ''' The writer emits one row per content database, so a web application with three databases
    ''' adds three rows. The percentage is computed after the write.
    ''' </summary>
    Private Sub GetWebApplicationContentDatabaseInformation()

        'Declare variables
        Dim objWebApplication As SPWebApplication
        Dim objsharedWebApplicationCollection As SPWebApplicationCollection
        Dim noOfRows As Integer
        On Error GoTo StopExecution

        'Display Status
        UpdateProgressStatus("Connecting to SharePoint...", 0)

        'Get Web Applications
        objsharedWebApplicationCollection = SPWebService.ContentService.WebApplications

        'get webApplication count
        _totalNoOfWebApplication = objsharedWebApplicationCollection.Count
        _webApplicationCounter = 0

        'Check if collection is not empty
        If Not (objsharedWebApplicationCollection Is Nothing) Then
            For Each objWebApplication In objsharedWebApplicationCollection
                'check if operation is to be cancelled
                If (NeedToCancelReportDataCollection() = True) Then
                    Exit Sub
                End If

                _webApplicationCounter = _webApplicationCounter + 1

                If _totalNoOfWebApplication = 0 Then
                    _totalNoOfWebApplication = 1
                End If
                'insert web application info in to table
                WriteWebApplicationContentDatabaseInfoIntoDB(objWebApplication)
                noOfRows = ((_webApplicationCounter / _totalNoOfWebApplication) * 100)
                If Not (String.IsNullOrEmpty(_taskName)) Then
                    Context.SetWorking(False)
                End If
                UpdateProgressStatus("Retrieving " & _reportTypeSelected & " information for '" & objWebApplication.Name & "'", noOfRows)
            Next
            'Dispose object of Web app
            objWebApplication = Nothing

            'Connect webApplication for central admin
            objWebApplication = SPAdministrationWebApplication.Local
            'insert web application info in to table
            WriteWebApplicationContentDatabaseInfoIntoDB(objWebApplication)
        End If

        Exit Sub
StopExecution:
        ErrorLog.ActiveErrorLogWriter.WriteToLog("WebApplicationReportCategory", "GetWebApplicationContentDatabaseInformation()", Err.Number & vbTab & Err.Description & vbTab & objWebApplication.Name)
        Resume Next
    End Sub

    Private Sub WriteWebApplicationContentDatabaseInfoIntoDB(ByVal objWebApplication As SPWebApplication)

        'Declare variables
        Dim database As SPContentDatabase
        Dim collection As SPContentDatabaseCollection
        Dim bytes As ULong
        Dim max As ULong
        Dim itemRow As System.Data.DataRow
        On Error GoTo StopExecution
        If Not objWebApplication Is Nothing Then
            ' Compared with each database's DiskSizeRequired; that value and 0 both leave the
            ' backup size column empty.
            max = ULong.MaxValue
            collection = objWebApplication.ContentDatabases
            For Each database In collection
                ' Reset for each database so a failed read cannot reuse the previous database's
                ' size.
                bytes = 0
                'define a new row of data table
                itemRow = sharedDataTable.NewRow()

                'Add values into data table
                If objWebApplication.IsAdministrationWebApplication Then
                    itemRow("Web Application") = SharePointHelper.GetCentralAdminName2(objWebApplication.GetResponseUri(SPUrlZone.Default).ToString())
                Else
                    itemRow("Web Application") = objWebApplication.Name
                End If

                itemRow("Database Name") = database.Name
                itemRow("Database Status") = database.Status.ToString
                itemRow("Database Server") = database.Server
                itemRow("Current Number of Sites") = database.CurrentSiteCount
                itemRow("Site Level Warning") = database.WarningSiteCount
                itemRow("Maximum Number of Sites") = database.MaximumSiteCount
                bytes = database.DiskSizeRequired
                If Not (bytes = max) And Not (bytes = Decimal.Zero) Then
                    ' Bytes to MB rounded to two decimals: 52428800 bytes gives 50.00, which
                    ' becomes 50.
                    itemRow("Disk Size Required For Backup (in MB)") = CDbl(Format((bytes / (1024 * 1024)), "#.00"))
                End If

                'add the row to data table
                sharedDataTable.Rows.Add(itemRow)

                'Dispose objects
                If Not (itemRow Is Nothing) Then
                    itemRow = Nothing
                End If

                'update data table object
                sharedSqlDataAdapter.Update(sharedDataTable)
            Next
        End If
        Exit Sub
StopExecution:
        ErrorLog.ActiveErrorLogWriter.WriteToLog("WebApplicationReportCategory", "WriteWebApplicationContentDatabaseInfoIntoDB()", Err.Number & vbTab & Err.Description & vbTab & objWebApplication.Name)
        Resume Next
    End Sub

#End Region

#Region " Get Web Application Data Retrieval Settings Information "

    ''' <summary>
    ''' Web-application-level report: one row per web application, then one for Central
    ''' Administration.
    ''' </summary>
    Private Sub GetWebApplicationDataRetrievalSettingsInformation()

        'Declare variables
        Dim objWebApplication As SPWebApplication
        Dim objsharedWebApplicationCollection As SPWebApplicationCollection
        On Error GoTo StopExecution

        'Display Status
        UpdateProgressStatus("Connecting to SharePoint...", 0)

        'Get Web Applications
        objsharedWebApplicationCollection = SPWebService.ContentService.WebApplications

        'get webApplication count
        _totalNoOfWebApplication = objsharedWebApplicationCollection.Count
        _webApplicationCounter = 0
        'Check if collection is not empty
        If Not (objsharedWebApplicationCollection Is Nothing) Then
            For Each objWebApplication In objsharedWebApplicationCollection
                'check if operation is to be cancelled
                If (NeedToCancelReportDataCollection() = True) Then
                    Exit Sub
                End If
                _webApplicationCounter = _webApplicationCounter + 1

                If _totalNoOfWebApplication = 0 Then
                    _totalNoOfWebApplication = 1
                End If

                'insert web application info in to table
                WriteWebApplicationDataRetrievalSettingsInfoIntoDB(objWebApplication)
                If Not (String.IsNullOrEmpty(_taskName)) Then
                    Context.SetWorking(False)
                End If
                UpdateProgressStatus("Retrieving " & _reportTypeSelected & " information for '" & objWebApplication.Name & "'", ((_webApplicationCounter / _totalNoOfWebApplication) * 100))
            Next
            'Dispose object of Web app
            objWebApplication = Nothing

            'Connect webApplication for central admin
            objWebApplication = SPAdministrationWebApplication.Local
            'insert web application info in to table
            WriteWebApplicationDataRetrievalSettingsInfoIntoDB(objWebApplication)
        End If

        Exit Sub
StopExecution:
        ErrorLog.ActiveErrorLogWriter.WriteToLog("WebApplicationReportCategory", "GetWebApplicationDataRetrievalSettingsInformation()", Err.Number & vbTab & Err.Description & vbTab & objWebApplication.Name)
        Resume Next
    End Sub

    Private Sub WriteWebApplicationDataRetrievalSettingsInfoIntoDB(ByVal objWebApplication As SPWebApplication)
        'Declare variables
        Dim provider As String
        Dim j As Integer
        Dim noOfProviders As Integer
        Dim itemRow As System.Data.DataRow
        On Error GoTo StopExecution
        If Not objWebApplication Is Nothing Then
            ' Providers are joined with ", " and the trailing separator is trimmed, so providers X
            ' and Y give "X, Y" and no providers gives "".
            noOfProviders = objWebApplication.DataRetrievalProvider.OleDbProviders.Count
            provider = ""
            For j = 0 To noOfProviders - 1
                provider = provider & objWebApplication.DataRetrievalProvider.OleDbProviders.Item(j) & ", "
            Next
            If provider.EndsWith(", ") = True Then
                provider = Mid(provider, 1, Len(provider) - 2)
            End If

            'define a new row of data table
            itemRow = sharedDataTable.NewRow()

            'Add values into data table
            If objWebApplication.IsAdministrationWebApplication Then
                itemRow("Web Application") = SharePointHelper.GetCentralAdminName2(objWebApplication.GetResponseUri(SPUrlZone.Default).ToString())
            Else
                itemRow("Web Application") = objWebApplication.Name
            End If

            itemRow("Inherit Central Administration Application Settings") = objWebApplication.InheritDataRetrievalSettings
            itemRow("Data Retrieval Services") = provider
            ' The response size limit is stored as a Double in the KB column.
            itemRow("Limit Response Size (in KB)") = CDbl(objWebApplication.DataRetrievalProvider.MaximumResponseSize)
            itemRow("Data Source Time-out (in secs)") = objWebApplication.DataRetrievalProvider.RequestTimeout
            itemRow("Services Enabled") = objWebApplication.DataRetrievalProvider.Enabled
            itemRow("Update Support Enabled") = objWebApplication.DataRetrievalProvider.UpdateAllowed

            'add the row to data table
            sharedDataTable.Rows.Add(itemRow)

            'Dispose objects
            If Not (itemRow Is Nothing) Then
                itemRow = Nothing
            End If

            'update data table object
            sharedSqlDataAdapter.Update(sharedDataTable)
        End If
        Exit Sub
StopExecution:
        ErrorLog.ActiveErrorLogWriter.WriteToLog("WebApplicationReportCategory", "WriteWebApplicationDataRetrievalSettingsInfoIntoDB()", Err.Number & vbTab & Err.Description & vbTab & objWebApplication.Name)
        Resume Next
    End Sub

#End Region

#Region " Get Web Application User Permission Information "
    ''' <summary>
    ''' Web-application-level report: one row per web application, then one for Central
    ''' Administration.
    ''' </summary>
    Private Sub GetWebApplicationUserPermissionInformation()
        'Declare variables
        Dim objWebApplication As SPWebApplication
        Dim objsharedWebApplicationCollection As SPWebApplicationCollection
        On Error GoTo StopExecution

        'Display Status
        UpdateProgressStatus("Connecting to SharePoint...", 0)

        'Get Web Applications
        objsharedWebApplicationCollection = SPWebService.ContentService.WebApplications
        'get webApplication count
        _totalNoOfWebApplication = objsharedWebApplicationCollection.Count
        _webApplicationCounter = 0
        'Check if collection is not empty
        If Not (objsharedWebApplicationCollection Is Nothing) Then
            For Each objWebApplication In objsharedWebApplicationCollection
                'check if operation is to be cancelled
                If (NeedToCancelReportDataCollection() = True) Then
                    Exit Sub
                End If
                _webApplicationCounter = _webApplicationCounter + 1

                If _totalNoOfWebApplication = 0 Then
                    _totalNoOfWebApplication = 1
                End If

                'insert web application info in to table
                WriteWebApplicationUserPermissionInfoIntoDB(objWebApplication)
                If Not (String.IsNullOrEmpty(_taskName)) Then
                    Context.SetWorking(False)
                End If
                UpdateProgressStatus("Retrieving " & _reportTypeSelected & " information for '" & objWebApplication.Name & "'", ((_webApplicationCounter / _totalNoOfWebApplication) * 100))
            Next

            'Dispose object of Web app
            objWebApplication = Nothing

            'Connect webApplication for central admin
            objWebApplication = SPAdministrationWebApplication.Local
            'insert web application info in to table
            WriteWebApplicationUserPermissionInfoIntoDB(objWebApplication)
        End If

        Exit Sub
StopExecution:
        ErrorLog.ActiveErrorLogWriter.WriteToLog("WebApplicationReportCategory", "GetWebApplicationUserPermissionInformation()", Err.Number & vbTab & Err.Description & vbTab & objWebApplication.Name)
        Resume Next
    End Sub

    Private Sub WriteWebApplicationUserPermissionInfoIntoDB(ByVal objWebApplication As SPWebApplication)
        Dim itemRow As System.Data.DataRow
        On Error GoTo StopExecution
        If Not objWebApplication Is Nothing Then

            'define a new row of data table
            itemRow = sharedDataTable.NewRow()

            'Add values into data table
            If objWebApplication.IsAdministrationWebApplication Then
                itemRow("Web Application") = SharePointHelper.GetCentralAdminName2(objWebApplication.GetResponseUri(SPUrlZone.Default).ToString())
            Else
                itemRow("Web Application") = objWebApplication.Name
            End If
            ' RightsMask is a flags value, so ToString lists every granted right by name,
            ' separated by commas.
            itemRow("User Permissions") = objWebApplication.RightsMask.ToString

            'add the row to data table
            sharedDataTable.Rows.Add(itemRow)

            'Dispose objects
            If Not (itemRow Is Nothing) Then
                itemRow = Nothing
            End If

            'update data table object
            sharedSqlDataAdapter.Update(sharedDataTable)
        End If
        Exit Sub
StopExecution:
        ErrorLog.ActiveErrorLogWriter.WriteToLog("WebApplicationReportCategory", "WriteWebApplicationUserPermissionInfoIntoDB()", Err.Number & vbTab & Err.Description & vbTab & objWebApplication.Name)
        Resume Next
    End Sub

#End Region

#Region " Get Web Application WebPart Pages Security Information "
    ''' <summary>
    ''' Web-application-level report: one row per web application, then one for Central
    ''' Administration.
    ''' </summary>
    Private Sub GetWebApplicationWebPartPagesSecurityInformation()

        'Declare variables
        Dim objWebApplication As SPWebApplication
        Dim objsharedWebApplicationCollection As SPWebApplicationCollection
        On Error GoTo StopExecution
        'Display Status
        UpdateProgressStatus("Connecting to SharePoint...", 0)
        'Get Web Applications
        objsharedWebApplicationCollection = SPWebService.ContentService.WebApplications
        'get webApplication count
        _totalNoOfWebApplication = objsharedWebApplicationCollection.Count
        _webApplicationCounter = 0

        'Check if collection is not empty
        If Not (objsharedWebApplicationCollection Is Nothing) Then
            For Each objWebApplication In objsharedWebApplicationCollection
                'check if operation is to be cancelled
                If (NeedToCancelReportDataCollection() = True) Then
                    Exit Sub
                End If
                _webApplicationCounter = _webApplicationCounter + 1

                If _totalNoOfWebApplication = 0 Then
                    _totalNoOfWebApplication = 1
                End If

                'insert web application info in to table
                WriteWebApplicationWebPartPagesSecurityInfoIntoDB(objWebApplication)
                If Not (String.IsNullOrEmpty(_taskName)) Then
                    Context.SetWorking(False)
                End If
                UpdateProgressStatus("Retrieving " & _reportTypeSelected & " information for '" & objWebApplication.Name & "'", ((_webApplicationCounter / _totalNoOfWebApplication) * 100))
            Next
            'Dispose object of Web app
            objWebApplication = Nothing

            'Connect webApplication for central admin
            objWebApplication = SPAdministrationWebApplication.Local
            'insert web application info in to table
            WriteWebApplicationWebPartPagesSecurityInfoIntoDB(objWebApplication)
        End If

        Exit Sub
StopExecution:
        ErrorLog.ActiveErrorLogWriter.WriteToLog("WebApplicationReportCategory", "GetWebApplicationWebPartPagesSecurityInformation()", Err.Number & vbTab & Err.Description & vbTab & objWebApplication.Name)
        Resume Next
    End Sub

    Private Sub WriteWebApplicationWebPartPagesSecurityInfoIntoDB(ByVal objWebApplication As SPWebApplication)
        Dim itemRow As System.Data.DataRow
        On Error GoTo StopExecution
        If Not objWebApplication Is Nothing Then

            'define a new row of data table
            itemRow = sharedDataTable.NewRow()

            'Add values into data table
            If objWebApplication.IsAdministrationWebApplication Then
                itemRow("Web Application") = SharePointHelper.GetCentralAdminName2(objWebApplication.GetResponseUri(SPUrlZone.Default).ToString())
            Else
                itemRow("Web Application") = objWebApplication.Name
            End If
            ' Both Web Part settings are copied as Booleans from the web application.
            itemRow("Allow Web Parts To Communicate") = objWebApplication.AllowPartToPartCommunication
            itemRow("Allow Access To Web Part Catalog") = objWebApplication.AllowAccessToWebPartCatalog

            'add the row to data table
            sharedDataTable.Rows.Add(itemRow)

            'Dispose objects
            If Not (itemRow Is Nothing) Then
                itemRow = Nothing
            End If

            'update data table object
            sharedSqlDataAdapter.Update(sharedDataTable)
        End If
        Exit Sub
StopExecution:
        ErrorLog.ActiveErrorLogWriter.WriteToLog("WebApplicationReportCategory", "WriteWebApplicationWebPartPagesSecurityInfoIntoDB()", Err.Number & vbTab & Err.Description & vbTab & objWebApplication.Name)
        Resume Next
    End Sub

#End Region

#Region " Get Web Application Page Visits Information "

    ''' <summary>
    ''' Reads page requests from the IIS log files of each web application. Farm mode walks every
    ''' web application and then Central Administration, while single mode reads only the configured
    ''' one. Each is handed to GetWebApplicationPageUsageInformation, which resets the progress
    ''' counters per log directory. After the status line for each web application, the bar
    ''' therefore shows file progress within the directory being read.
    ''' </summary>
    Public Sub CollectPageVisits()
        'Declare variables
        Dim noOfRows As Integer
        Dim objWebApplication As SPWebApplication
        Dim objsharedWebApplicationCollection As SPWebApplicationCollection
        On Error GoTo StopExecution

        'Display Status
        UpdateProgressStatus("Connecting to SharePoint...", 0)

        'Get Web Applications
        objsharedWebApplicationCollection = SPWebService.ContentService.WebApplications

        If _isAdmin = 1 Then

            'get webApplication count
            _totalNoOfWebApplication = objsharedWebApplicationCollection.Count
            _webApplicationCounter = 0
            'Check if collection is not empty
            If Not (objsharedWebApplicationCollection Is Nothing) Then
                For Each objWebApplication In objsharedWebApplicationCollection
                    If Not (objWebApplication Is Nothing) Then
                        If (NeedToCancelReportDataCollection() = True) Then
                            Exit Sub
                        End If
                        _webApplicationCounter = _webApplicationCounter + 1

                        If _totalNoOfWebApplication = 0 Then
                            _totalNoOfWebApplication = 1
                        End If

                        If Not (String.IsNullOrEmpty(_taskName)) Then
                            Context.SetWorking(False)
                        End If
                        ' Shown only in the status line that announces the web application, before
                        ' its log files are read.
                        noOfRows = ((_webApplicationCounter / _totalNoOfWebApplication) * 100)
                        UpdateProgressStatus("Retrieving " & _reportTypeSelected & " information for '" & objWebApplication.Name & "'", noOfRows)

                        'get web application usage information
                        GetWebApplicationPageUsageInformation(objWebApplication)
                    End If
                Next
                objWebApplication = Nothing
                objWebApplication = SPAdministrationWebApplication.Local
                ' Central Administration reuses the last web application's percentage.
                UpdateProgressStatus("Retrieving " & _reportTypeSelected & " information for 'Central Administration'", noOfRows)
                GetWebApplicationPageUsageInformation(objWebApplication)
            End If
        Else
            objWebApplication = SPWebApplication.Lookup(New Uri(_webApplicationUrl))
            ' Zero selects the marquee, because the number of log files is not yet known.
            UpdateProgressStatus("Retrieving " & _reportTypeSelected & " information for '" & objWebApplication.Name & "'", 0)
            GetWebApplicationPageUsageInformation(objWebApplication)
        End If

        'Dispose objects
        objWebApplication = Nothing
        ' Forces a garbage collection after all log readers have been released.
        GC.Collect()
        Exit Sub
StopExecution:
        ErrorLog.ActiveErrorLogWriter.WriteToLog("WebApplicationReportCategory", "GetWebApplicationPageVisitsInformation()", Err.Number & vbTab & Err.Description & vbTab & objWebApplication.GetResponseUri(SPUrlZone.Default).ToString)
        Resume Next
    End Sub

    ''' <summary>
    ''' Creates the log reader and dictionary in fields, runs GetLogFiles for one path, then
    ''' releases both. The fields must be set before GetLogFiles runs, because ProcessFile and
    ''' ProcessLine read the reader from _icrunState.
    ''' </summary>
    Private Sub GetLogDetails(ByVal objWebApplication As SPWebApplication, ByVal logFilePath As String, ByVal activeLogFileFormat As Object, ByVal port As Integer)
        On Error GoTo StopExecution

        'initialize log contents object
        _icrunState = New IISLog.LogScriptingClass
        'initialize dictionary object
        _connectionTimeouts = CreateObject("Scripting.Dictionary")

        ' Reset for each log, so a stop during an earlier log does not skip this one.
        _continueProcessing = True

        GetLogFiles(objWebApplication, logFilePath, activeLogFileFormat, port)

        'release log object and dictionary object
        _icrunState = Nothing
        _connectionTimeouts = Nothing

        Exit Sub
StopExecution:
        ErrorLog.ActiveErrorLogWriter.WriteToLog("WebApplicationReportCategory", "GetLogDetails()", Err.Number & vbTab & Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' Accepts either a single file or a directory. A file is processed directly. For a directory,
    ''' each *.Log file in it is processed in turn, stopping early once _continueProcessing is
    ''' False. The page usage path passes a file taken from a directory listing.
    ''' </summary>
    Private Sub GetLogFiles(ByVal objWebApplication As SPWebApplication, ByVal filenamePath As String, ByVal activeLogFileFormat As Object, ByVal port As Integer)
        'Declare variables
        Dim logFile As String
        On Error GoTo StopExecution

        If System.IO.File.Exists(filenamePath) Then
            ProcessFile(objWebApplication, filenamePath, activeLogFileFormat, port)
        Else
            For Each logFile In System.IO.Directory.GetFiles(filenamePath, "*.Log")
                ProcessFile(objWebApplication, logFile, activeLogFileFormat, port)
                If Not (_continueProcessing) Then Exit Sub
            Next
        End If

        Exit Sub
StopExecution:
        ErrorLog.ActiveErrorLogWriter.WriteToLog("WebApplicationReportCategory", "GetLogFiles()", Err.Number & vbTab & Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' Reads one IIS log file if its last-write date passes the date filter, handing each record to
    ''' ProcessLine. With UseLogDays on, the file's last-write day must be at most _logDate days
    ''' before today in UTC. Otherwise it must fall within LogStartDate to LogEndDate inclusive.
    ''' </summary>
    Private Sub ProcessFile(ByVal objWebApplication As SPWebApplication, ByVal logFileName As String, ByVal activeLogFileFormat As Object, ByVal port As Integer)
        On Error GoTo StopExecution

        Dim isBlnReadCurrent As Boolean = False

        'check file last updated date
        If ReportSettings.ReportGlobals.UseLogDays = True Then

            ' When user permissions are not being collected, OverrideLogDays replaces the
            ' constructor's window, and the new value stays in _logDate for later files.
            If Not _collectUserPermissions Then
                If ReportSettings.ReportGlobals.OverrideLogDays Then
                    _logDate = ReportSettings.ReportGlobals.LogDays
                End If
            End If

            Dim logDate As DateTime = DateTime.UtcNow
            Dim lastLoggedDate As Date = logDate.Date
            ' Directory.GetLastWriteTimeUtc also accepts a file path and returns that file's last
            ' write time.
            Dim fileLastWriteTime As DateTime = System.IO.Directory.GetLastWriteTimeUtc(logFileName)
            ' Whole-day difference between today's UTC date and the file's UTC last-write date.
            ' For example, a file last written three days ago gives Days = 3 and is read when
            ' _logDate is 3 or more; a file written today gives 0.
            Dim selectedDate As TimeSpan = lastLoggedDate.Subtract(fileLastWriteTime.Date)

            If selectedDate.Days <= _logDate Then
                isBlnReadCurrent = True
            End If

        Else

            ' Only the date parts are compared, so any time on the end date still qualifies.
            If (System.IO.Directory.GetLastWriteTimeUtc(logFileName).Date >= ReportSettings.ReportGlobals.LogStartDate And System.IO.Directory.GetLastWriteTimeUtc(logFileName).Date <= ReportSettings.ReportGlobals.LogEndDate) Then
                isBlnReadCurrent = True
            End If

        End If
        If (isBlnReadCurrent) Then
            'Open the log file for processing
            _currentFileName = Mid(logFileName, InStrRev(logFileName, "\") + 1)

            ' The reader is opened for the W3SVC service on the given port, in W3C extended
            ' format.
            _icrunState.OpenLogFile(logFileName, IISLog.IOMode.ForReading, "W3SVC", port, "W3C Extended Log File Format")
            ' Priming read: the loop tests AtEndOfLog before handling each record and reads the
            ' next record at the bottom.
            _icrunState.ReadLogRecord()
            Do While Not _icrunState.AtEndOfLog And _continueProcessing
                If (NeedToCancelReportDataCollection() = True) Then
                    ' The log is closed on the cancel path as well as after the loop ends
                    ' normally.
                    _icrunState.CloseLogFiles(IISLog.IOMode.ForReading)
                    Exit Sub
                End If

                ProcessLine(objWebApplication, _icrunState, _connectionTimeouts)
                _icrunState.ReadLogRecord()
            Loop
            _icrunState.CloseLogFiles(IISLog.IOMode.ForReading)
        End If

        Exit Sub
StopExecution:
        ErrorLog.ActiveErrorLogWriter.WriteToLog("WebApplicationReportCategory", "ProcessFile()", Err.Number & vbTab & Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' Turns one log record into a Page Visits row when its URI stem ends in .aspx and it carries a
    ''' user name; every other request is dropped. The record is read from _icrunState, which the
    ''' caller has just advanced. Each row that is kept is inserted immediately with its own Update
    ''' call.
    ''' </summary>
    Private Sub ProcessLine(ByVal objWebApplication As SPWebApplication, ByVal logEntery As Object, ByVal connectionTimeouts As Object)
        On Error GoTo StopExecution
        If (NeedToCancelReportDataCollection() = True) Then
            Exit Sub
        End If

        'only page requests of known users are recorded
        If SharePointHelper.ReplaceDbNullWithValue(_icrunState.URIStem, True).ToString.EndsWith(".aspx") And Not IsNothing(_icrunState.UserName) Then
            Dim itemRow As System.Data.DataRow

            'define a new row of data table
            itemRow = sharedDataTable.NewRow()

            'Add values into data table
            If objWebApplication.IsAdministrationWebApplication Then
                itemRow("Web Application") = SharePointHelper.GetCentralAdminName2(objWebApplication.GetResponseUri(SPUrlZone.Default).ToString())
            Else
                itemRow("Web Application") = objWebApplication.Name
            End If

            ' The server name comes from the shared global that
            ' GetWebApplicationPageUsageInformation sets for the front-end server whose
            ' directories are being read.
            itemRow("Front-end Web Server") = ReportSettings.ReportGlobals.CurrentServerName
            ' Site URL is the web application's default-zone URL, the same for every record of
            ' that web application.
            itemRow("Site URL") = objWebApplication.GetResponseUri(SPUrlZone.Default).ToString
            ' The URL is decoded, so /Pages/Team%20News.aspx becomes /Pages/Team News.aspx.
            itemRow("Page URL") = System.Web.HttpUtility.UrlDecode(CStr(SharePointHelper.ReplaceDbNullWithValue(_icrunState.URIStem, True)))
            itemRow("User") = SharePointHelper.ReplaceDbNullWithValue(_icrunState.UserName, False)
            itemRow("Client IP Address") = SharePointHelper.ReplaceDbNullWithValue(_icrunState.ClientIP.ToString, False)
            ' The visit time is converted with ToLocalTime to the local time of the machine doing
            ' the collection.
            itemRow("Visited Date") = SharePointHelper.ReplaceDbNullWithValue(_icrunState.DateTime.ToLocalTime, False)

            'add the row to data table
            sharedDataTable.Rows.Add(itemRow)

            'Dispose objects
            If Not (itemRow Is Nothing) Then
                itemRow = Nothing
            End If
            'update data table object
            sharedSqlDataAdapter.Update(sharedDataTable)
        End If

        Exit Sub
StopExecution:
        ErrorLog.ActiveErrorLogWriter.WriteToLog("WebApplicationReportCategory", "ProcessLine()", Err.Number & vbTab & Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' Finds one web application's IIS log directories, grouped by front-end server, and processes
    ''' every file in each existing W3SVC&lt;port&gt; directory. Missing directories are logged, set
    ''' _hasPathErrors, and are listed once in CompletedItems. A directory whose file listing is
    ''' Nothing goes to PendingItems.
    ''' </summary>
    Private Sub GetWebApplicationPageUsageInformation(ByVal objWebApplication As SPWebApplication)
        Dim port As Long
        Dim uri As String
        Dim connectionTimeoutArray As Object
        Dim filePath As String = ""
        On Error GoTo StopExecution
        connectionTimeoutArray = Nothing

        If Not (objWebApplication Is Nothing) Then
            Dim webAppUrl As String = objWebApplication.GetResponseUri(SPUrlZone.Default).ToString
            Dim returnTable As DataTable = New DataTable("IISLogFilePathTable")
            ' Fills returnTable with rows of front-end server and log directory for the web
            ' application's default-zone URL. port is read after this call to name the W3SVC
            ' folder.
            SharePointHelper.GetIisLogFilesPath(webAppUrl, returnTable, port)
            If returnTable.Rows.Count > 0 Then
                Dim collFiles As Hashtable = New Hashtable()
                Dim strPaths As String = ""
                Dim rowvalues As String = ""
                Dim dataRow As DataRow
                Dim objFep As Object
                ' Groups directories by server, joining them with "|". For example, rows (FE1,
                ' C:\logs), (FE1, D:\logs) and (FE2, C:\logs) give FE1 mapped to "C:\logs|D:\logs"
                ' and FE2 mapped to "C:\logs". Remove followed by Add replaces an entry with the
                ' longer string.
                For Each dataRow In returnTable.Rows
                    rowvalues = dataRow("Front-end Web Server")
                    strPaths = dataRow("IIS log directory")
                    If collFiles.ContainsKey(rowvalues) Then
                        strPaths = collFiles(rowvalues).ToString & "|" & strPaths
                        collFiles.Remove(rowvalues)
                        collFiles.Add(dataRow("Front-end Web Server"), strPaths)
                    Else
                        collFiles.Add(dataRow("Front-end Web Server"), strPaths)
                    End If
                    rowvalues = ""
                    strPaths = ""

                Next
                ' Hashtable key order is not defined, so the order in which servers are processed
                ' is not fixed.
                For Each objFep In collFiles.Keys
                    ReportSettings.ReportGlobals.CurrentServerName = ""
                    ' Set before reading, so ProcessLine stamps rows with this server's name.
                    ReportSettings.ReportGlobals.CurrentServerName = objFep.ToString()

                    Dim logFilePaths() As String = collFiles(objFep).ToString().Split("|"c)
                    ' The server's directories are processed in alphabetical order.
                    Array.Sort(logFilePaths)
                    Dim arrayPath As New ArrayList
                    For i As Integer = 0 To logFilePaths.Length - 1
                        filePath = ""
                        Dim loginfopath As String = logFilePaths(i)
                        ' A path that already names the W3SVC folder is used as it is; otherwise
                        ' the folder is appended. With port 80, C:\logs becomes C:\logs\W3SVC80,
                        ' and C:\logs\W3SVC80 stays unchanged.
                        If LCase(loginfopath).Contains(LCase("W3SVC" & port)) Then
                            filePath = loginfopath
                        Else
                            filePath = System.IO.Path.Combine(loginfopath, "W3SVC" & port)
                        End If

                        ' arrayPath holds the lowercased paths already read for this server, so a
                        ' directory listed twice is read once. It starts empty for each server.
                        If (arrayPath.Contains(LCase(filePath)) = False) Then
                            If (System.IO.Directory.Exists(filePath)) Then
                                arrayPath.Add(LCase(filePath))
                                ' Every file in the directory is taken, whatever its extension.
                                Dim logFiles() As String = System.IO.Directory.GetFiles(filePath)
                                'call the method to collect the log details
                                If Not (logFiles Is Nothing) Then
                                    ' Progress restarts for each directory, so four files show 25,
                                    ' 50, 75 and 100.
                                    _totalNoOfWebApplication = logFiles.Length
                                    _webApplicationCounter = 0
                                    For Each logFile As String In logFiles
                                        'check if operation is to be cancelled
                                        If (NeedToCancelReportDataCollection() = True) Then
                                            Exit Sub
                                        End If

                                        _webApplicationCounter = _webApplicationCounter + 1
                                        UpdateProgressStatus("Processing file " & logFile, ((_webApplicationCounter / _totalNoOfWebApplication) * 100))

                                        uri = logFile
                                        ' One GetLogDetails call per file, each with a fresh log
                                        ' reader and dictionary.
                                        GetLogDetails(objWebApplication, uri, connectionTimeoutArray, port)
                                    Next
                                    logFiles = Nothing
                                Else
                                    _hasPathErrors = True
                                    PendingItems.Add(filePath)
                                End If

                            Else
                                'write error in to log file
                                ErrorLog.ActiveErrorLogWriter.WriteToLog("WebApplicationReportCategory", "GetWebApplicationPageUsageInformation()", "The path specified " & filePath & " does not exists.")
                                _hasPathErrors = True
                                'if file path not accessible, keep the file path.
                                If Not (CompletedItems.Contains(filePath)) Then
                                    ' A missing path is recorded once, even if several servers
                                    ' point to it.
                                    CompletedItems.Add(filePath)
                                End If
                            End If
                        End If

                    Next
                    arrayPath = Nothing
                    logFilePaths = Nothing
                Next
                collFiles = Nothing
            End If
        End If

        Exit Sub
StopExecution:
        ErrorLog.ActiveErrorLogWriter.WriteToLog("WebApplicationReportCategory", "GetWebApplicationPageUsageInformation()", Err.Number & vbTab & Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' Maps a site's logging plugin to a format name. It reads the LogModuleId of the four standard
    ''' IIS logging modules from the local metabase and compares each with
    ''' logModuleId.LogPluginClsid. A plugin that matches none returns "". Errors are logged and
    ''' execution resumes at the next statement.
    ''' </summary>
    Private Function GetActiveLogFileFormat(ByVal logModuleId As Object) As String
        'Declare variables
        Dim msflLogModule As Object
        Dim ncsaLogModule As Object
        Dim odbcLogModule As Object
        Dim w3cLogModule As Object
        Dim returnText As String
        Dim msflText As String
        Dim logPluginClsid As Object
        Dim WebServer As String = "LocalHost"
        Dim ncsaText As String = "NCSA Common Log File Format"
        msflText = "Microsoft IIS Log File Format"
        Dim logObject As Object
        Dim odbcText As String
        Dim w3cText As String = "W3C Extended Log File Format"
        odbcText = "ODBC Logging"
        On Error GoTo StopExecution

        ' Retrieve the LogModuleIDs for all the Logging Systems

        '-- NCSA Text File
        logObject = GetObject("IIS://" & WebServer & "/Logging/" & ncsaText)
        ncsaLogModule = logObject.LogModuleId

        '-- MS IIS Log File Format
        logObject = GetObject("IIS://" & WebServer & "/Logging/" & msflText)
        msflLogModule = logObject.LogModuleId

        '-- W3C Extended Log File Format
        logObject = GetObject("IIS://" & WebServer & "/Logging/" & w3cText)
        w3cLogModule = logObject.LogModuleId

        '-- ODBC Logging
        logObject = GetObject("IIS://" & WebServer & "/Logging/" & odbcText)
        odbcLogModule = logObject.LogModuleId

        ' Check which of the above logModuleIds matches the plugin of the site
        logPluginClsid = logModuleId.LogPluginClsid
        ' Comparisons run in a fixed order: NCSA, Microsoft IIS, W3C, then ODBC; the first match
        ' decides.
        If logPluginClsid = ncsaLogModule Then
            returnText = ncsaText
        ElseIf logPluginClsid = msflLogModule Then
            returnText = msflText
        ElseIf logPluginClsid = w3cLogModule Then
            returnText = w3cText
        ElseIf logPluginClsid = odbcLogModule Then
            returnText = odbcText
        Else
            ' a custom log module is used
            returnText = ""
        End If

        ncsaLogModule = Nothing
        msflLogModule = Nothing
        w3cLogModule = Nothing
        odbcLogModule = Nothing
        logPluginClsid = Nothing
        logModuleId = Nothing

        ' Returning here keeps the success path from falling into the error handling below.
        Return returnText
StopExecution:
        ErrorLog.ActiveErrorLogWriter.WriteToLog("WebApplicationReportCategory", "GetActiveLogFileFormat()", Err.Number & vbTab & Err.Description)
        Resume Next
        Return returnText
    End Function
#End Region

#Region "Get web application features information"
    ''' <summary>
    ''' This function collects the features that are available in the web applications.
    ''' </summary>
    Private Sub GetWebApplicationFeaturesInformation()
        ' Writes feature rows for each web application in the content service through
        ' WriteFeaturesInfoIntoDB. An exception inside the loop is caught outside it, so after
        ' logging, the remaining web applications are skipped. Central Administration is not
        ' visited by this report.
        UpdateProgressStatus("Connecting to SharePoint...", 0)
        Dim objwebApp As SPWebApplication
        Dim webApplicationCol As SPWebApplicationCollection = Nothing
        objwebApp = Nothing
        Try
            webApplicationCol = SPWebService.ContentService.WebApplications
            ' A collection of Nothing is logged, and no rows are written.
            If Not webApplicationCol Is Nothing Then
                _totalNoOfWebApplication = webApplicationCol.Count
                _webApplicationCounter = 0
                Try
                    For Each objwebApp In webApplicationCol
                        If (NeedToCancelReportDataCollection() = True) Then
                            Exit Sub
                        End If
                        _webApplicationCounter = _webApplicationCounter + 1
                        If _totalNoOfWebApplication = 0 Then _totalNoOfWebApplication = 1
                        If Not (String.IsNullOrEmpty(_taskName)) Then
                            Context.SetWorking(False)
                        End If
                        UpdateProgressStatus("Retrieving " & _reportTypeSelected & " information for '" & objwebApp.Name & "'", ((_webApplicationCounter / _totalNoOfWebApplication) * 100))
                        WriteFeaturesInfoIntoDB(objwebApp)
                    Next
                Catch excep As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("WebApplicationReportCategory", "GetWebApplicationFeaturesInformation()- Collect details for each web application", excep.Message & vbTab & objwebApp.GetResponseUri(SPUrlZone.Default).ToString)
                End Try
            Else
                ErrorLog.ActiveErrorLogWriter.WriteToLog("WebApplicationReportCategory", "GetWebApplicationFeaturesInformation()", "Web application collection is nothing")
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebApplicationReportCategory", "GetWebApplicationFeaturesInformation()", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' This function writes all the web application features from the features collection.
    ''' </summary>
    ''' <param name="objWebApp"></param>
    Private Sub WriteFeaturesInfoIntoDB(ByVal objWebApp As SPWebApplication)
        ' The name lookup and the feature writing sit in separate Try blocks. A failure to resolve
        ' the name leaves it as "", and the features are still written under that empty name.
        If Not (objWebApp Is Nothing) Then
            Dim featuresColl As SPFeatureCollection
            Dim webAppName As String = ""
            Try
                If objWebApp.IsAdministrationWebApplication Then
                    webAppName = SharePointHelper.GetCentralAdminName2(objWebApp.GetResponseUri(SPUrlZone.Default).ToString())
                Else
                    webAppName = objWebApp.Name
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("WebApplicationReportCategory", "GetWebApplicationFeatures()- get web application name", ex.Message & vbTab & objWebApp.GetResponseUri(SPUrlZone.Default).ToString)
            End Try
            Try
                featuresColl = objWebApp.Features
                ' No site URL is passed, so web application feature rows leave Site URL empty.
                AllFeaturesInsertDB(featuresColl, webAppName)
            Catch e As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("WebApplicationReportCategory", "GetWebApplicationFeatures()", e.Message & vbTab & objWebApp.Name)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' This function collects the features of the site collections in the web applications.
    ''' </summary>
    Private Sub GetWebApplicationSiteCollectionFeaturesInformation()
        ' Farm mode walks every web application's site collections and then Central
        ' Administration's; single mode walks only the configured web application. Structured Try
        ' blocks wrap each loop, so an exception ends only the rest of that loop. In farm mode the
        ' denominator includes one extra step for Central Administration: with three web
        ' applications it is 4, giving 25, 50 and 75, and Central Administration's sites reuse 75.
        Dim percentageValue As Integer
        Dim siteInWebApp As SPSite = Nothing
        Dim objSiteColl As SPSiteCollection
        Dim objWebApp As SPWebApplication = Nothing
        UpdateProgressStatus("Connecting to SharePoint...", 0)
        Dim objWebAppColl As SPWebApplicationCollection
        If _isAdmin = 1 Then
            Try
                objWebAppColl = SPWebService.ContentService.WebApplications
                If Not (objWebAppColl Is Nothing) Then
                    ' The extra step for Central Administration is never counted, so farm-mode
                    ' progress stops one step short of 100.
                    _totalNoOfWebApplication = objWebAppColl.Count + 1 ' including the CA site collection
                    _webApplicationCounter = 0
                    ReportSettings.ReportGlobals.PermissionErrorFound = False
                    Try
                        For Each objWebApp In objWebAppColl
                            If Not (objWebApp Is Nothing) Then
                                _webApplicationCounter = _webApplicationCounter + 1
                                If _totalNoOfWebApplication = 0 Then
                                    _totalNoOfWebApplication = 1
                                End If
                                objSiteColl = objWebApp.Sites
                                If Not (String.IsNullOrEmpty(_taskName)) Then
                                    Context.SetWorking(False)
                                End If
                                percentageValue = ((_webApplicationCounter / _totalNoOfWebApplication) * 100)
                                UpdateProgressStatus("Retrieving " & _reportTypeSelected & " information for '" & objWebApp.Name & "'", percentageValue)
                                If Not (objSiteColl Is Nothing) Then
                                    Try
                                        For Each siteInWebApp In objSiteColl
                                            If NeedToCancelReportDataCollection() = True Then
                                                Exit Sub
                                            End If
                                            'get user permissions
                                            CheckUserPermissions(siteInWebApp.OpenWeb, objWebApp)
                                            If Not (siteInWebApp Is Nothing) Then
                                                UpdateProgressStatus("Retrieving " & _reportTypeSelected & " information for '" & siteInWebApp.OpenWeb.Title & "' in ' " & objWebApp.Name & "'", percentageValue)
                                                WriteSiteCollectionFeaturesInfoIntoDB(objWebApp, siteInWebApp)
                                            End If
                                        Next
                                    Catch ex As Exception
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog("WebApplicationReportCategory", "GetWebApplicationSiteCollectionFeaturesInformation()-get site in site collection", ex.Message & vbTab & siteInWebApp.Url)
                                    End Try
                                End If
                            End If
                        Next
                    Catch ex As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("WebApplicationReportCategory", "GetWebApplicationSiteCollectionFeaturesInformation()-get webapplication in webapplication collection", ex.Message & vbTab & objWebApp.GetResponseUri(SPUrlZone.Default).ToString)
                    End Try
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("WebApplicationReportCategory", "GetWebApplicationSiteCollectionFeaturesInformation()", ex.Message & vbTab & objWebApp.GetResponseUri(SPUrlZone.Default).ToString)
            End Try
            objWebApp = Nothing
            objSiteColl = Nothing
            ' Releases the SPSite left in siteInWebApp by the loop before switching to Central
            ' Administration.
            If Not (siteInWebApp Is Nothing) Then
                siteInWebApp.Close()
                siteInWebApp.Dispose()
                siteInWebApp = Nothing
            End If
            Try
                objWebApp = SPAdministrationWebApplication.Local
                objSiteColl = objWebApp.Sites
                If Not (objSiteColl Is Nothing) Then
                    Try
                        For Each siteInWebApp In objSiteColl
                            If Not (siteInWebApp Is Nothing) Then
                                'get user permissions
                                CheckUserPermissions(siteInWebApp.OpenWeb, objWebApp)
                                WriteSiteCollectionFeaturesInfoIntoDB(objWebApp, siteInWebApp)
                                UpdateProgressStatus("Retrieving " & _reportTypeSelected & " information for '" & siteInWebApp.OpenWeb.Title & "' in 'Central Administration'", percentageValue)
                            End If
                        Next
                    Catch ex As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("WebApplicationReportCategory", "GetWebApplicationSiteCollectionFeaturesInformation()-get each site central admin", ex.Message & vbTab & objWebApp.GetResponseUri(SPUrlZone.Default).ToString)
                    End Try
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("WebApplicationReportCategory", "GetWebApplicationSiteCollectionFeaturesInformation()-get central admin", ex.Message & vbTab & objWebApp.GetResponseUri(SPUrlZone.Default).ToString)
            End Try
            objWebApp = Nothing
            objSiteColl = Nothing
            If Not (siteInWebApp Is Nothing) Then
                siteInWebApp.Close()
                siteInWebApp.Dispose()
                siteInWebApp = Nothing
            End If
        Else
            ReportSettings.ReportGlobals.PermissionErrorFound = False
            Try
                objWebApp = SPWebApplication.Lookup(New Uri(_webApplicationUrl))
                objSiteColl = objWebApp.Sites
                _totalNoOfWebApplication = objSiteColl.Count
                _webApplicationCounter = 0
                Try
                    For Each siteInWebApp In objSiteColl
                        'get user permissions
                        CheckUserPermissions(siteInWebApp.OpenWeb, objWebApp)
                        ' In single mode the permission check runs before the cancel check.
                        If NeedToCancelReportDataCollection() = True Then
                            Exit Sub
                        End If
                        _webApplicationCounter = _webApplicationCounter + 1
                        If _totalNoOfWebApplication = 0 Then
                            _totalNoOfWebApplication = 1
                        End If
                        WriteSiteCollectionFeaturesInfoIntoDB(objWebApp, siteInWebApp)
                        UpdateProgressStatus("Retrieving " & _reportTypeSelected & " information for '" & siteInWebApp.OpenWeb.Title & "'", ((_webApplicationCounter / _totalNoOfWebApplication) * 100))
                    Next
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("WebApplicationReportCategory", "GetWebApplicationSiteCollectionFeaturesInformation()- for connected webapplication, get site in site collection", ex.Message & vbTab & siteInWebApp.Url)
                End Try
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("WebApplicationReportCategory", "GetWebApplicationSiteCollectionFeaturesInformation()- for connected webapplication", ex.Message & vbTab & objWebApp.GetResponseUri(SPUrlZone.Default).ToString)
            End Try
            objWebApp = Nothing
            objSiteColl = Nothing
            If Not (siteInWebApp Is Nothing) Then
                siteInWebApp.Close()
                siteInWebApp.Dispose()
                siteInWebApp = Nothing
            End If
        End If
    End Sub

    ''' <summary>
    ''' This function writes all the features of a site collection.
    ''' </summary>
    ''' <param name="objWebApp"></param>
    Private Sub WriteSiteCollectionFeaturesInfoIntoDB(ByVal objWebApp As SPWebApplication, ByVal objSPSite As SPSite)
        ' Resolves the web application's display name and the site URL in separate Try blocks.
        ' Either one failing leaves "" and the features are still written; when the URL could not
        ' be read, the rows have no Site URL.
        If Not (objWebApp Is Nothing) Then
            Dim siteFeaturesColl As SPFeatureCollection
            Dim siteUrl As String
            Dim webAppName As String = ""
            siteUrl = ""
            Try
                If objWebApp.IsAdministrationWebApplication Then
                    webAppName = SharePointHelper.GetCentralAdminName2(objWebApp.GetResponseUri(SPUrlZone.Default).ToString())
                Else
                    webAppName = objWebApp.Name
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("WebApplicationReportCategory", "GetWebApplicationSiteCollectionFeatures()-get webapplication name", ex.Message & vbTab & objWebApp.GetResponseUri(SPUrlZone.Default).ToString)
            End Try
            Try
                siteUrl = objSPSite.Url
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("WebApplicationReportCategory", "GetWebApplicationSiteCollectionFeatures()-get site url", ex.Message)
            End Try

            Try
                siteFeaturesColl = objSPSite.Features
                AllFeaturesInsertDB(siteFeaturesColl, webAppName, siteUrl)
            Catch e As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("WebApplicationReportCategory", "GetWebApplicationSiteCollectionFeatures()", e.Message & vbTab & objWebApp.Name)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' This function writes site and web features details into DB.
    ''' </summary>
    Private Sub AllFeaturesInsertDB(ByVal features As SPFeatureCollection, ByRef webAppUrl As String, Optional ByVal siteUrl As String = "")
        ' Writes one row per activated feature, or one row per activation dependency when a
        ' feature has any; a feature with two dependencies gives two rows that differ only in
        ' Action Dependency Feature. Titles and descriptions are localised with the SharePoint
        ' locale, and without a locale nothing is written. webAppUrl carries whatever label the
        ' caller passes, which here is the web application's display name.
        Dim iLocaleID As Integer
        If SharePointHelper.TryGetLocaleId(iLocaleID) Then
            Dim siteFeatDepsColl As SPFeatureDependencyCollection
            Dim siteFeatureDepend As SPFeatureDependency
            Dim siteFeature As SPFeature
            Dim siteFeatureDefinition As SPFeatureDefinition
            ' The culture is built from the locale ID so that GetTitle and GetDescription return
            ' text in that language.
            Dim oCultureInfo As New System.Globalization.CultureInfo(iLocaleID)
            Dim itemRow As System.Data.DataRow
            Try
                For Each siteFeature In features
                    Try
                        siteFeatureDefinition = siteFeature.Definition
                        Try
                            ' Nested Try blocks isolate failures: a bad dependency skips one row,
                            ' a bad feature skips that feature, and only a failure of the
                            ' enumeration itself ends the method.
                            If siteFeature.Definition.ActivationDependencies.Count > 0 Then
                                siteFeatDepsColl = siteFeatureDefinition.ActivationDependencies
                                If siteFeatDepsColl Is Nothing Then
                                    ' Exit Try leaves the dependency block without writing a row
                                    ' for this feature.
                                    Exit Try
                                End If
                                For Each siteFeatureDepend In siteFeatDepsColl
                                    Try
                                        itemRow = sharedDataTable.NewRow()
                                        itemRow("Web Application") = webAppUrl
                                        ' Site URL is set only for site collection features; web
                                        ' application features pass none.
                                        If Not siteUrl = "" Then itemRow("Site URL") = siteUrl
                                        itemRow("Feature Name") = siteFeature.Definition.GetTitle(oCultureInfo)
                                        itemRow("Feature Folder Name") = siteFeature.Definition.DisplayName
                                        itemRow("Description") = siteFeature.Definition.GetDescription(oCultureInfo)

                                        Try
                                            ' The dependency name is the DisplayName of the farm
                                            ' feature definition whose ID matches. If that lookup
                                            ' fails, the column stays empty and the row is still
                                            ' written.
                                            itemRow("Action Dependency Feature") = siteFeature.Definition.Farm.FeatureDefinitions(siteFeatureDepend.FeatureId).DisplayName
                                        Catch ex As Exception
                                            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebApplicationReportCategory", "WriteFeaturesInfoIntoDB()- get actionDependency name from farm", ex.Message)
                                        End Try

                                        ' Stored as the text "True" or "False".
                                        itemRow("Hidden") = siteFeature.Definition.Hidden.ToString()
                                        sharedDataTable.Rows.Add(itemRow)
                                        If Not (itemRow Is Nothing) Then
                                            itemRow = Nothing
                                        End If
                                        sharedSqlDataAdapter.Update(sharedDataTable)

                                    Catch ex As Exception
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog("WebApplicationReportCategory", "WriteFeaturesInfoIntoDB()- add feature details into DB (dependency)", ex.Message)
                                    End Try
                                Next
                            Else
                                Try
                                    itemRow = sharedDataTable.NewRow()
                                    itemRow("Web Application") = webAppUrl
                                    If Not siteUrl = "" Then itemRow("Site URL") = siteUrl
                                    itemRow("Feature Name") = siteFeature.Definition.GetTitle(oCultureInfo)
                                    itemRow("Feature Folder Name") = siteFeature.Definition.DisplayName
                                    itemRow("Description") = siteFeature.Definition.GetDescription(oCultureInfo)
                                    itemRow("Hidden") = siteFeature.Definition.Hidden.ToString()
                                    sharedDataTable.Rows.Add(itemRow)
                                    If Not (itemRow Is Nothing) Then
                                        itemRow = Nothing
                                    End If
                                    sharedSqlDataAdapter.Update(sharedDataTable)
                                Catch ex As Exception
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog("WebApplicationReportCategory", "WriteFeaturesInfoIntoDB()- add feature details into DB ", ex.Message)
                                End Try
                            End If
                        Catch excep As Exception
                            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebApplicationReportCategory", "WriteFeaturesInfoIntoDB()- get actionDependencies", excep.Message)
                        End Try
                    Catch excep As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("WebApplicationReportCategory", "WriteFeaturesInfoIntoDB()- get featureDefinition", excep.Message)
                    End Try
                Next
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("WebApplicationReportCategory", "WriteFeaturesInfoIntoDB()", ex.Message)
                Exit Sub
            End Try
        Else
            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebApplicationReportCategory", "WriteFeaturesInfoIntoDB()", "Unable to get SharePoint locale id")
        End If
    End Sub
#End Region

#Region "Get Webapplication Blocked File Types information"
    ''' <summary>
    ''' Farm mode writes each web application's blocked extensions and then Central
    ''' Administration's; single mode writes only the configured web application's. The farm
    ''' denominator counts Central Administration as one more step, so with three web applications
    ''' the steps show 25, 50 and 75, and Central Administration shows 100.
    ''' </summary>
    Public Sub CollectBlockedFileTypes()
        Dim i As Integer
        Dim webApp As SPWebApplication
        Dim webAppColl As SPWebApplicationCollection
        On Error GoTo StopExecution
        UpdateProgressStatus("Connecting to SharePoint...", 0)
        If _isAdmin = 1 Then
            webAppColl = SPWebService.ContentService.WebApplications
            _totalNoOfWebApplication = webAppColl.Count + 1  ' including the CA site collection
            _webApplicationCounter = 0
            If Not (webAppColl Is Nothing) Then
                For Each webApp In webAppColl
                    If Not webApp Is Nothing Then

                        If (NeedToCancelReportDataCollection() = True) Then
                            Exit Sub
                        End If
                        _webApplicationCounter = _webApplicationCounter + 1
                        If _totalNoOfWebApplication = 0 Then
                            _totalNoOfWebApplication = 1
                        End If
                        If Not (String.IsNullOrEmpty(_taskName)) Then
                            Context.SetWorking(False)
                        End If
                        i = ((_webApplicationCounter / _totalNoOfWebApplication) * 100)
                        UpdateProgressStatus("Retrieving " & _reportTypeSelected & " information for '" & webApp.Name & "'", i)
                        WriteBlockedFileTypesInfoIntoDB(webApp)
                    End If
                Next
                webApp = Nothing
                webApp = SPAdministrationWebApplication.Local
                _webApplicationCounter = _webApplicationCounter + 1
                i = ((_webApplicationCounter / _totalNoOfWebApplication) * 100)

                UpdateProgressStatus("Retrieving " & _reportTypeSelected & " information for 'Central Administration'", i)
                WriteBlockedFileTypesInfoIntoDB(webApp)

            End If
        Else
            webApp = SPWebApplication.Lookup(New Uri(_webApplicationUrl))
            ' Single mode is one step: 0 before writing and 100 after.
            _totalNoOfWebApplication = 1
            _webApplicationCounter = 0
            UpdateProgressStatus("Retrieving " & _reportTypeSelected & " information for '" & webApp.Name & "'", 0)

            WriteBlockedFileTypesInfoIntoDB(webApp)

            UpdateProgressStatus("Retrieving " & _reportTypeSelected & " information for '" & webApp.Name & "'", 100)

        End If
        webApp = Nothing
        Exit Sub
StopExecution:
        ErrorLog.ActiveErrorLogWriter.WriteToLog("WebApplicationReportCategory", "GetWebApplicationPageVisitsInformation()", Err.Number & vbTab & Err.Description & vbTab & webApp.GetResponseUri(SPUrlZone.Default).ToString)
        Resume Next
    End Sub

    ''' <summary>
    ''' Writes one row per blocked extension, inserting each row as it is added; an empty or missing
    ''' list adds nothing. An exception stops the remaining extensions for this web application and
    ''' is logged with its URL.
    ''' </summary>
    Private Sub WriteBlockedFileTypesInfoIntoDB(ByRef webApp As SPWebApplication)
        Dim blockFilesColl As New System.Collections.ObjectModel.Collection(Of String)
        Dim itemName As String = ""
        Dim itemRow As System.Data.DataRow
        Try
            If webApp.IsAdministrationWebApplication Then
                itemName = SharePointHelper.GetCentralAdminName2(webApp.GetResponseUri(SPUrlZone.Default).ToString())
            Else
                itemName = webApp.Name
            End If

            ' Replaces the empty collection created at the declaration.
            blockFilesColl = webApp.BlockedFileExtensions

            If (Not blockFilesColl Is Nothing) AndAlso blockFilesColl.Count > 0 Then
                For Each item As String In blockFilesColl
                    itemRow = sharedDataTable.NewRow()
                    itemRow("Web Application") = itemName
                    itemRow("Blocked File Types") = item
                    sharedDataTable.Rows.Add(itemRow)
                    sharedSqlDataAdapter.Update(sharedDataTable)
                    If Not (itemRow Is Nothing) Then
                        itemRow = Nothing
                    End If
                Next
            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebApplicationReportCategory", "WriteBlockedFileTypesInformationIntoDB()", ex.Message & vbTab & webApp.GetResponseUri(SPUrlZone.Default).ToString)
        Finally
            blockFilesColl = Nothing
        End Try
    End Sub

#End Region

#Region "Get the administrators of the site collection"
    ''' <summary>
    ''' This function gets the administrators of the site collection.
    ''' </summary>
    ''' <param name="spsite">The site collection.</param>
    ''' <param name="primaryAdmin">This param is used to store the administrator type.</param>
    ''' <param name="primaryAdminName">This param is used to store the administrator name.</param>
    ''' <param name="primaryAdminLoginName">This param is used to store the administrator login name.</param>
    ''' <param name="primaryAdminEMail">This param is used to store the administrator e-mail address.</param>
    Private Sub GetSiteCollectionAdminUsers(ByRef spsite As SPSite, ByRef primaryAdmin() As String, ByRef primaryAdminName() As String, ByRef primaryAdminLoginName() As String, ByRef primaryAdminEMail() As String)
        ' Fills the admin arrays through ByRef parameters: slot 0 is the primary owner, slot 1 the
        ' secondary contact, then each further site user with IsSiteAdmin whose display name
        ' matches neither owner. Matching is by display name. For example, owner user A, secondary
        ' user B and site admins A, B and C give Primary A, Secondary B and Others C.
        Dim NoAdmin As Long
        Dim Email As String
        Dim LoginName As String
        Dim Name As String
        Dim adminName As String
        Dim pOwner As String
        Dim sOwner As String
        Dim usr As SPUser
        Dim web As SPWeb = Nothing
        On Error GoTo StopExecution
        usr = Nothing
        NoAdmin = 0
        adminName = "Others"
        Name = ""
        LoginName = ""
        Email = ""
        pOwner = ""
        sOwner = ""

        ReDim Preserve primaryAdmin(0)
        ' Each slot is filled with "" before the owner property is read, so a failed read skipped
        ' by the resume handler still leaves a string in the slot.
        primaryAdmin(0) = "Primary"
        ReDim Preserve primaryAdminName(0)
        primaryAdminName(0) = ""
        pOwner = spsite.Owner.Name
        primaryAdminName(0) = pOwner
        ReDim Preserve primaryAdminLoginName(0)
        primaryAdminLoginName(0) = ""
        primaryAdminLoginName(0) = spsite.Owner.LoginName
        ReDim Preserve primaryAdminEMail(0)
        primaryAdminEMail(0) = ""
        primaryAdminEMail(0) = spsite.Owner.Email

        ReDim Preserve primaryAdmin(1)
        primaryAdmin(1) = "Secondary"
        ReDim Preserve primaryAdminName(1)
        primaryAdminName(1) = ""
        sOwner = spsite.SecondaryContact.Name
        primaryAdminName(1) = sOwner
        ReDim Preserve primaryAdminLoginName(1)
        primaryAdminLoginName(1) = ""
        primaryAdminLoginName(1) = spsite.SecondaryContact.LoginName
        ReDim Preserve primaryAdminEMail(1)
        primaryAdminEMail(1) = ""
        primaryAdminEMail(1) = spsite.SecondaryContact.Email

        ' Other admins start at index 2, after the two fixed slots.
        NoAdmin = UBound(primaryAdmin) + 1
        web = spsite.OpenWeb
        If Not (web Is Nothing) Then
            For Each usr In web.SiteUsers
                adminName = "Others"
                Name = ""
                LoginName = ""
                Email = ""
                If Not (usr Is Nothing) Then
                    If (usr.IsSiteAdmin) Then
                        Name = usr.Name
                        LoginName = usr.LoginName
                        Email = usr.Email
                        ' An empty owner name never matches, so an unset owner or secondary
                        ' contact cannot take in an admin whose name is also empty.
                        If (pOwner <> "") And (Name = pOwner) Then
                            adminName = "Primary"
                        ElseIf (sOwner <> "") And (Name = sOwner) Then
                            adminName = "Secondary"
                        Else
                            adminName = "Others"
                        End If
                        If (adminName = "Others") Then
                            ' Each further admin grows all four arrays by one slot, keeping the
                            ' indexes aligned.
                            ReDim Preserve primaryAdmin(NoAdmin)
                            primaryAdmin(NoAdmin) = adminName
                            ReDim Preserve primaryAdminName(NoAdmin)
                            primaryAdminName(NoAdmin) = Name
                            ReDim Preserve primaryAdminLoginName(NoAdmin)
                            primaryAdminLoginName(NoAdmin) = LoginName
                            ReDim Preserve primaryAdminEMail(NoAdmin)
                            primaryAdminEMail(NoAdmin) = Email
                            NoAdmin = NoAdmin + 1
                        End If
                    End If
                End If
            Next
        End If
        If Not (usr Is Nothing) Then
            usr = Nothing
        End If
        If Not (web Is Nothing) Then
            ' The web opened for the user scan is closed and disposed here, after the loop.
            web.Close()
            web.Dispose()
            web = Nothing
        End If
        Exit Sub
StopExecution:
        ErrorLog.ActiveErrorLogWriter.WriteToLog("WebApplicationReportCategory", "GetSiteCollectionAdminUsers()", Err.Number & vbTab & Err.Description & vbTab & spsite.Url)
        Resume Next
    End Sub

#End Region

    ''' <summary>
    ''' Runs when the user cancels in the dialog. Setting _errorOccurred makes the next
    ''' NeedToCancelReportDataCollection call return True, and turning off CanCancel makes the
    ''' request take effect only once. The cancel is logged.
    ''' </summary>
    Private Sub processStatusUpdater_ProcessCancel(ByVal sender As Object, ByVal e As ProcessCancelEventArgs) Handles processStatusUpdater.ProcessCancel
        _errorOccurred = True
        processStatusUpdater.CanCancel = False
        e.Cancel = False
        ErrorLog.ActiveErrorLogWriter.WriteToLog("WebApplicationReportCategory", "processStatusUpdater_ProcessCancel()", "Data collection has been canceled by the user.")
    End Sub

    ''' <summary>
    ''' For interactive runs the whole collection runs inside this handler, so when it returns the
    ''' report has either finished or stopped.
    ''' </summary>
    Private Sub processStatusUpdater_ProcessStart(ByVal sender As Object, ByVal e As ProcessStartEventArgs) Handles processStatusUpdater.ProcessStart
        'initialize the cancel flag
        processStatusUpdater.CanCancel = True
        GetDetails()
    End Sub

#Region "Check Permission For SiteCollection"
    ''' <summary>
    ''' This function checks the permissions for the site collection while collecting information.
    ''' </summary>
    ''' <param name="spweb">This param is used for checking the permissions</param>
    Public Sub CheckUserPermissions(ByVal spweb As SPWeb, ByVal objWebApplication As SPWebApplication, Optional ByRef needToCollectInfo As Boolean = True)
        ' Tests the current account's rights on the web in a fixed order (browse directories, view
        ' pages, view usage data) and stops at the first missing right, so the message names only
        ' that one. On a miss it clears needToCollectInfo, sets the global permission flag,
        ' inserts a row into UserPermErrorTable over the shared connection, and closes and
        ' disposes the web passed in; callers cannot use that web afterwards. When all three
        ' rights are present, nothing happens.
        Dim spDataAdaptor As SqlDataAdapter
        Dim spDataTable As New DataTable
        Dim insertRow As DataRow
        Dim siteUrl As String
        Dim cbudd As SqlCommandBuilder
        Dim noPermissionMessage As String = ""
        On Error GoTo StopExecution
        ' check permission for Site collection: 1. Browse directories 2. View pages 3. View usage data
        spDataAdaptor = New SqlDataAdapter

        If (Not spweb.DoesUserHavePermissions(SPBasePermissions.BrowseDirectories)) Then
            noPermissionMessage = "- Browse Directories"
            ' GoTo Loop1 skips the remaining checks once one right is missing.
            GoTo Loop1
        End If

        If (Not spweb.DoesUserHavePermissions(SPBasePermissions.ViewPages)) Then
            ' With only View Pages missing, the message is a newline followed by "- View Pages";
            ' the code only tests whether the message is non-empty.
            noPermissionMessage = noPermissionMessage & vbNewLine & "- View Pages"
            GoTo Loop1
        End If

        If (Not spweb.DoesUserHavePermissions(SPBasePermissions.ViewUsageData)) Then
            noPermissionMessage = noPermissionMessage & vbNewLine & "- ViewUsageData"
            GoTo Loop1
        End If
Loop1:
        If (noPermissionMessage <> "") Then
            needToCollectInfo = False
            ReportSettings.ReportGlobals.PermissionErrorFound = True
            siteUrl = spweb.Url
            ' A second adapter on the connection GetDetails opened provides the columns and
            ' generates the INSERT for UserPermErrorTable. Fill also loads the rows already
            ' recorded in this run.
            spDataAdaptor = New SqlDataAdapter("SELECT * FROM UserPermErrorTable", conn)

            cbudd = New SqlCommandBuilder(spDataAdaptor)
            spDataAdaptor.InsertCommand = cbudd.GetInsertCommand
            spDataAdaptor.Fill(spDataTable)
            If Not spDataTable Is Nothing Then
                insertRow = spDataTable.NewRow()
                insertRow("Web Application") = objWebApplication.GetResponseUri(SPUrlZone.Default).ToString
                insertRow("Web URL") = spweb.Url
                ' The resolution text always lists all three rights and names the account doing
                ' the collection, whichever right was missing.
                insertRow("Resolution") = "Ensure '" & System.Environment.UserDomainName & "\" & System.Environment.UserName & "' has the following rights at web application level:" & vbNewLine & "   - Browse Directories" & vbNewLine & "   - View Pages" & vbNewLine & "   - View Usage Data"
                spDataTable.Rows.Add(insertRow)
                insertRow = Nothing
                spDataAdaptor.Update(spDataTable)
            End If
            If Not (spDataTable Is Nothing) Then
                spDataTable = Nothing
            End If
            spDataAdaptor = Nothing
            If Not (spweb Is Nothing) Then
                ' The web is closed here, including webs the caller opened inline just for this
                ' call.
                spweb.Close()
                spweb.Dispose()
                spweb = Nothing
            End If
            ' When user permissions are being collected, each site with missing rights is also
            ' written to the error log together with its URL.
            If _collectUserPermissions = True Then
                ErrorLog.ActiveErrorLogWriter.WriteToLog("WebApplicationReportCategory", "CheckPermission()", "Ensure '" & System.Environment.UserDomainName & "\" & System.Environment.UserName & "' has the following rights at web application level:- Browse Directories,View Pages,View Usage Data (URL-" & siteUrl & ")")
            End If
        End If
        Exit Sub
StopExecution:
        ' Logs against the web application's name and resumes, so a failed insert does not stop
        ' the caller's loop.
        ErrorLog.ActiveErrorLogWriter.WriteToLog("WebApplicationReportCategory", "CheckPermission()", Err.Number & vbTab & Err.Description & vbTab & objWebApplication.Name)
        Resume Next
    End Sub

#End Region

End Class
