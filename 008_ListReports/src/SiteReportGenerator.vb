Imports System.Math
Imports System.Data.SqlClient
Imports Microsoft.SharePoint
Imports Microsoft.SharePoint.Administration
Imports Pelvera.Office.Application.Logging
Imports Pelvera.Office.Application.UI

Partial Public Class SiteReportGenerator
    Inherits ReportBase

#Region "Public Variables & Objects"
    ' Specifies whether the scheduled report has been cancelled
    Private IsCanceled As Boolean

#Region "Variables used to calculate the progress"
    ''' <summary>
    ''' _processedCount over _totalCount gives _progressPercent, which is 0 when the total is 0.
    ''' </summary>
    Private _processedCount As Integer
    Private _totalCount As Integer
    Private _progressPercent As Integer
#End Region

    ' Specifies the scope of the report to be generated
    Private _reportScope As Integer

    ' Name of the selected report to be generated
    Private ReportName As String
    Private _category As String
    Private _tableName As String

    ' Site Collection URL for the report to be generated
    Private _siteUrl As String

    ' Connection string used to connect to the User Configured Database
    Private _connectionString As String
    Private _isRunNow As Boolean = False
    ''' <summary>
    ''' Empty marks an interactive run, and any other value marks a scheduled run.
    ''' </summary>
    Private _taskName As String = ""

    ' Connection to the User Configured Database
    Private Connection As SqlConnection = Nothing

    ''' <summary>
    ''' Holds only the column schema of the report table and the rows waiting to be inserted.
    ''' </summary>
    Private _reportTable As DataTable = New DataTable()
    Private _dataAdapter As SqlDataAdapter = New SqlDataAdapter()

    Private LogRetentionDays As Integer

    ' Specifies that the report has to be generated for the subsites too
    Private _includeSubsites As Boolean
#End Region

#Region "Process Status"

    ' Process Status Updater object to handle cancel operation along with status update
    Private WithEvents ProcessStatusUpdater As ProcessStatusUpdater = New ProcessStatusUpdater(True)

    Private IsBusy As Boolean = False

    Private Results As ArrayList = New ArrayList()
    Private _reportRows As ArrayList = New ArrayList()

    Private _logReader As Object
    Private _cachedValue As Object
    Private _isSubwebsLoaded As Boolean = False
    Private _errorMessage As String
    Private _scale As Double
    Private _siteCache As Hashtable = New Hashtable()
    Private _currentFile As String = ""
    Private _columnCount As Integer = 0
    Private _pendingWebCount As Integer = 0
    Private _pendingListCount As Integer = 0
    Private _pendingSiteCount As Integer = 0
    Private _pendingItemCount As Integer = 0
    Private _webCache As Hashtable = New Hashtable()

#End Region

    ''' <summary>
    ''' Scope 1 covers the whole web application, and scope 2 also recurses into subwebs for the
    ''' site summary. A non-empty catalog selects a scheduled run.
    ''' </summary>
    Friend Sub New(ByVal connectionString As String, ByVal category As String, ByVal reportScope As Integer, ByVal siteUrl As String, ByVal retentionDays As Integer, Optional ByVal includeSubsites As Boolean = False, Optional ByVal isRunNow As Boolean = False, Optional ByVal taskName As String = "")
        _connectionString = connectionString
        _category = category
        _reportScope = reportScope
        _siteUrl = siteUrl
        LogRetentionDays = retentionDays
        _includeSubsites = includeSubsites
        _isRunNow = isRunNow
        _taskName = taskName
    End Sub

    ' Starts the process status dialog or collects the data directly for a scheduled report
    Public Sub StartStatusProcess(Optional ByRef cancelRequested As Boolean = False, Optional ByVal scheduled As Boolean = False)
        ' An empty _taskName means an interactive run driven by the status dialog. Any other
        ' value means a scheduled run that collects the data directly in this call and reports
        ' through Progress.
        If String.IsNullOrEmpty(_taskName) Then
            ProcessStatusUpdater.CanCancel = True
            ProcessStatusUpdater.StartProcess(Nothing, "", Nothing)
            ' This is read after StartProcess returns, so the caller learns whether the user
            ' cancelled.
            cancelRequested = ProcessStatusUpdater.IsCancelRequested
        Else
            Progress.SetWorking(True)
            ' In a scheduled run the cancel flag is copied once here, and ShouldCancel reads
            ' only this copy.
            IsCanceled = cancelRequested
            CollectSiteReportData2()
        End If
    End Sub

    ''' <summary>
    ''' This must be called before StartStatusProcess. ReportName picks the report routine, and
    ''' _tableName is the table the rows go to.
    ''' </summary>
    Public Sub SetReportName(ByVal name As String)
        ReportName = name
        _tableName = CStr(ReportSettings.DataUtilities.GetTableName(_category, ReportName))
    End Sub

    Public Function GetResults() As ArrayList
        Return _reportRows
    End Function

    Public Sub SetResults(ByVal value As ArrayList)
        _reportRows = value
    End Sub

    Public Function GetTableName() As String
        Return _tableName
    End Function

    ''' <summary>
    ''' The setter ignores assigned values, and the getter always returns _progress.
    ''' </summary>
    Public Property Progress As ReportSettings.ReportContext
        Get
            Return _progress
        End Get
        Set(ByVal value As ReportSettings.ReportContext)
        End Set
    End Property

#Region "Functions & Procedures used for implementing Cancel Operation"

    ' Returns whether users has cancelled the process
    Private Function ShouldCancel() As Boolean


        Dim blnStatus As Boolean = False
        Try
            'Status message for cancel operation invoked through interface 
            If (String.IsNullOrEmpty(_taskName)) Then
                ' In an interactive run, cancel applies when the dialog requested it or
                ' IsCanceled is set, and the dialog is told to cancel before True is returned.
                Me.ProcessStatusUpdater.CanCancel = True
                If Me.ProcessStatusUpdater.IsCancelRequested = True Or (IsCanceled = True) Then
                    blnStatus = True
                    'Cancels operation
                    Me.ProcessStatusUpdater.CancelProcess()
                End If
            Else
                If IsCanceled = True Then
                    blnStatus = True
                End If
            End If
        Catch ex As Exception
            ' Errors are logged and False is returned, so the walk continues.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteReportCategory", "NeedToCancelReportDataCollection()", ex.Message)
        End Try


        Return blnStatus
    End Function

    ' Updates process status message in process status dialog
    Private Sub UpdateProgressStatus2(ByVal statusMessage As String, ByVal progressPercentage As Integer)
        ' Handles exception

        Try
            If String.IsNullOrEmpty(_taskName) Then
                ' A percentage of 0 or less switches the dialog to marquee style and shows the
                ' message alone. An empty total and the opening "Retrieving details..." step
                ' both produce this.
                If (progressPercentage > 0) Then
                    Me.ProcessStatusUpdater.MarqueeStyle = False
                    Me.ProcessStatusUpdater.OnProcessStatusUpdate(statusMessage, progressPercentage)
                Else
                    Me.ProcessStatusUpdater.MarqueeStyle = True
                    Me.ProcessStatusUpdater.OnProcessStatusUpdate(statusMessage)
                End If
            Else
                Progress.ReportProgress(statusMessage, progressPercentage)
            End If

        Catch localException As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteReportCategory", "UpdateProgressStatus()", localException.Message)
        End Try

    End Sub
#End Region




#Region "Entry Point function of the Reports"

    ' Entry point of data collection for the site reports
    Private Sub CollectSiteReportData2()
        On Error GoTo ErrorHandler

        'Initializes the permission error flag
        ReportSettings.ReportGlobals.PermissionErrorsFound = False

        'Retrieves necessary Info to start Collecting Data info into DB
        UpdateProgressStatus2("Retrieving details...", 0)

        'Opens Connection with the User Configured Database
        Connection = ReportSettings.DatabaseHelper.OpenConnection(_connectionString, _isRunNow, _taskName, "")

        'Deletes the records of the permission error table in the User Configured Database
        ReportSettings.DatabaseHelper.ExecuteNonQuery("Delete from UserPermErrorTable", Connection, "CollectSiteReportData()-Delete UserPermErrorTable records")

        Dim web As SPWeb
        ' This web is used only for the permission check of the starting site and is closed
        ' before collection begins.
        Dim permSite As SPSite = New SPSite(_siteUrl)
        web = permSite.OpenWeb()
        CheckSitePermission2(web)

        If Not web Is Nothing Then
            web.Close() : web.Dispose() : web = Nothing
        End If
        If Not permSite Is Nothing Then
            permSite.Dispose() : permSite = Nothing
        End If


        If Not Connection Is Nothing Then
            If (Connection.State = ConnectionState.Open) Then

                ' The three monthly usage reports write to their own hits tables and skip the
                ' schema load below, so _reportTable stays without columns for them.
                If (ReportName = "Page Hits - Monthly Usage") Or (ReportName = "Site Visitors - Monthly Usage") Or (ReportName = "Site Hits Summary - Monthly Usage") Then

                    ' Tables matching this name pattern are dropped first, then the monthly
                    ' and daily hits tables are created.
                    ReportSettings.DatabaseHelper.DropTables(Connection, "SiteMonthlyHitsTable%", "CollectSiteReportData()")

                    ReportSettings.DataUtilities.DropTable(Connection, "SiteMonthlyHitsTable")
                    ReportSettings.DataUtilities.DropTable(Connection, "SiteDailyHitsTable")

                    ' A fresh list replaces any column names left from an earlier run.
                    SharePointHelper.KnownColumnNames = Nothing  'Intializes the array list
                    SharePointHelper.KnownColumnNames = New ArrayList

                    'Collects the data of the sites
                    CollectWebDetails()

                    ' Only web application scope fills the monthly table here.
                    If _reportScope = 1 Then
                        PopulateMonthlyHitsTable()
                    End If

                    'Check if the current report is "Site Hits Summary - Monthly Usage"
                    If (ReportName = "Site Hits Summary - Monthly Usage") Then
                        CalculateSiteHitsSummary()
                    End If

                    'Releases memory used for the site cache
                    If Not (_siteCache Is Nothing) Then
                        _siteCache = Nothing
                    End If

                Else
                    'Creates the specified table for the report
                    ReportSettings.DataUtilities.DeleteIfExists(Connection, _tableName)

                    ' The condition 1=2 matches no rows, so Fill loads only the column schema.
                    ' The command builder needs that schema to generate the insert command
                    ' used by every later Update.
                    _dataAdapter.SelectCommand = New SqlCommand("SELECT * FROM " & _tableName & " WHERE 1=2", Connection)
                    Dim SSSqlCmdBuilder As New SqlCommandBuilder(_dataAdapter)
                    _dataAdapter.InsertCommand = SSSqlCmdBuilder.GetInsertCommand
                    _dataAdapter.Fill(_reportTable)

                    If Not (_reportTable Is Nothing) Then

                        ' With no columns loaded, nothing is collected.
                        If _reportTable.Columns.Count > 0 Then
                            Select Case ReportName

                                ' Audit reports read their data through GetSiteAuditDetails2
                                ' and do not walk the webs through CollectWebDetails.
                                Case "Audit - Page Visits", _
                                     "Audit - Deleted Sites", _
                                     "Audit - Deleted Lists", _
                                     "Audit - Search", _
                                     "Audit - Group Created", _
                                     "Audit - Group Deleted", _
                                     "Audit - Group Member Added", _
                                     "Audit - Group Member Deleted", _
                                     "Audit - Permissions Changed", _
                                     "Audit - Permission Inheritance Changed", _
                                     "Audit - Permission Level Added", _
                                     "Audit - Permission Level Modified", _
                                     "Audit - Permission Level Deleted"

                                    GetSiteAuditDetails2()

                                Case "Site User Logon"
                                    LoadIisLogUsage()

                                Case Else
                                    'Retrieves the details of the sites
                                    CollectWebDetails()

                                    ' Site Hits Summary runs a second step once all webs are
                                    ' collected.
                                    If ReportName = "Site Hits Summary" Then
                                        TransferDataToSiteHitsSummaryTable2()
                                    End If

                            End Select
                        End If
                    End If

                    If Not (SSSqlCmdBuilder Is Nothing) Then
                        SSSqlCmdBuilder.Dispose()
                        SSSqlCmdBuilder = Nothing
                    End If
                End If
            End If
        End If

        'Releases allocated resources used for the report table
        If Not (_reportTable Is Nothing) Then
            ' The table and adapter are created only when the object is built and are released
            ' here, so one generator instance runs one collection.
            _reportTable.Dispose()
            _reportTable = Nothing
        End If

        'Releases allocated resources used for the data adapter
        If Not (_dataAdapter Is Nothing) Then
            _dataAdapter.Dispose()
            _dataAdapter = Nothing
        End If

        'Releases allocated resources used for the connection
        If Not (Connection Is Nothing) Then
            Connection.Close() : Connection.Dispose() : Connection = Nothing
        End If
        Exit Sub

' On Error with Resume Next: a failing statement is logged and execution carries on with the next
' one, so the cleanup at the end still runs and one bad step does not end the report.
ErrorHandler:
        'Writes error message into log
        ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteReportCategory", "CollectSiteReportData()", Err.Number & ControlChars.Tab & Err.Description & ControlChars.Tab & _siteUrl)
        Resume Next
    End Sub

#End Region

#Region "Function used to retrieve the complete information of Site Collection"

    ' Retrieves all Site Collection Details from the Specified Location
    Private Sub CollectWebDetails()
        Dim webApplication As SPWebApplication
        Dim SpWebColl As SPWebCollection
        Dim valSCWeb As String = ""
        On Error GoTo ErrorHandler

        UpdateProgressStatus2("Retrieving details for '" & _siteUrl & "'", 0)

        ' Scope 1 walks every site collection of the web application found from _siteUrl. Any
        ' other scope starts from the web at _siteUrl.
        If (_reportScope = 1) Then

            'begin to get the application server
            webApplication = SPWebApplication.Lookup(New System.Uri(_siteUrl))
            'end to get the application server   

            If Not (webApplication Is Nothing) Then

                _totalCount = CInt(CountAllWebs(webApplication))

                Dim collec As SPSiteCollection

                collec = webApplication.Sites

                If (Not collec Is Nothing) Then
                    For Each getInfoSiteColl As SPSite In collec

                        ' Using disposes the root web and its site collection when the loop
                        ' moves on or when a cancel returns early.
                        Using getInfoSite As SPSite = getInfoSiteColl, getWebinfo As SPWeb = getInfoSite.RootWeb
                            'gets user permission of the current site
                            CheckSitePermission2(getWebinfo)

                            'Collects the report data of the root web
                            DispatchReport(getWebinfo)

                            ' Only the immediate subwebs visible to the current user are
                            ' dispatched here. Deeper levels are left to the report routine.
                            SpWebColl = getWebinfo.GetSubwebsForCurrentUser()

                            If Not (SpWebColl Is Nothing) Then
                                For Each getWeb As SPWeb In SpWebColl

                                    'Get Current Web URL
                                    valSCWeb = getWeb.Url

                                    If Not String.IsNullOrEmpty(valSCWeb) Then

                                        ' Return leaves the whole walk, and the Using block
                                        ' still disposes the root web.
                                        If (ShouldCancel()) Then getWeb.Dispose() : Return

                                        'Gets user permission of the current web
                                        CheckSitePermission2(getWeb)

                                        'Calculates the progress in percentage
                                        If (_totalCount > 0) Then
                                            _processedCount += 1
                                            ' Example: 3 of 8 webs gives CInt(37.5) = 38. In web
                                            ' application scope only subwebs advance
                                            ' _processedCount, and root webs are dispatched
                                            ' without counting. _processedCount is not reset
                                            ' between site collections, so it is measured
                                            ' against the whole total from CountAllWebs.
                                            _progressPercent = CInt((_processedCount / _totalCount) * 100)
                                        Else
                                            _processedCount += 0
                                            _progressPercent = 0
                                        End If

                                        If Not String.IsNullOrEmpty(_taskName) Then
                                            Progress.SetWorking(False)
                                        End If

                                        ' The URL is shown when the web has no title.
                                        UpdateProgressStatus2("Retrieving " & ReportName & " information for '" & IIf(getWeb.Title.ToString() <> "", getWeb.Title, getWeb.Url) & "'", _progressPercent)

                                        'Retrieves and Updates Web Properties into Database Field.
                                        DispatchReport(getWeb)

                                        'Begins to reinitialize the necessary variables.
                                        valSCWeb = ""

                                    End If
                                    getWeb.Dispose()
                                Next
                            End If
                        End Using

                        valSCWeb = ""
                        SpWebColl = Nothing
                    Next
                End If

                webApplication = Nothing
            End If
        Else
            Using siteInfo As SPSite = New SPSite(_siteUrl), getWebInfo As SPWeb = siteInfo.OpenWeb()

                'Gets permissions of the current web
                CheckSitePermission2(getWebInfo)

                'Bind web count
                If (_reportScope = 1) Then
                    _totalCount = 1
                ElseIf (_reportScope = 2) Then
                    ' The root web and every subweb level visible to the current user are
                    ' counted, and the root web then takes the first step. Example: 4 subwebs
                    ' with no deeper levels makes the root web 20 percent.
                    Dim webTotal As Long = 0
                    CountSubwebs(getWebInfo, webTotal)
                    _totalCount = CInt(webTotal)
                Else
                    ' Only the immediate subwebs visible to the current user are counted, and
                    ' the root web then takes the first step. Example: 4 subwebs makes the
                    ' root web 25 percent.
                    _totalCount = getWebInfo.GetSubwebsForCurrentUser().Count
                End If


                'Calculates the progress in percentage
                If (_totalCount > 0) Then
                    _processedCount += 1
                    _progressPercent = CInt((_processedCount / _totalCount) * 100)
                Else
                    _processedCount += 0
                    _progressPercent = 0
                End If

                If Not String.IsNullOrEmpty(_taskName) Then
                    Progress.SetWorking(False)
                End If

                'Process Status Text
                UpdateProgressStatus2("Retrieving " & ReportName & " information for '" & IIf(getWebInfo.Title.ToString() <> "", getWebInfo.Title, getWebInfo.Url) & "'", _progressPercent)

                'Calls the procedure to update the values in the database. This call is for Root Web.
                DispatchReport(getWebInfo)

            End Using
        End If
        Exit Sub

ErrorHandler:
        'Writes error message into log
        ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteReportCategory", "CollectSiteReportData()", Err.Number & ControlChars.Tab & Err.Description & ControlChars.Tab & _siteUrl)
        Resume Next
    End Sub

    ' Calls the routine of the selected report for the given web
    Private Sub DispatchReport(ByVal currentWebType As SPWeb)
        ' Every exception is caught and dropped, so a failure in one report routine skips that
        ' web without stopping the walk. A report name matching no case writes nothing.
        Try

            ' Selects the routine for the calling report
            Select Case ReportName

                Case "Site Summary"

                    ' Writes the site summary information to the database
                    WriteSiteSummaryInfoIntoDB2(currentWebType)

                Case "Site Settings"

                    ' Writes the site configuration information to the database
                    WriteSiteSettings(currentWebType)

                Case "Site Security"

                    ' Writes the site security information to the database
                    WriteSiteSecurity(currentWebType)

                Case "Page Hits"

                    WritePageHitsToDb(currentWebType)

                ' The three monthly usage reports share one routine.
                Case "Page Hits - Monthly Usage", "Site Visitors - Monthly Usage", "Site Hits Summary - Monthly Usage"
                    PopulateSiteHits(currentWebType)

                Case "Site Visitors"

                    WriteSiteVisitorsInfo(currentWebType)

                Case "Site Hits Summary"

                    ' Collects and inserts Site Hits Summary data to the DataBase
                    WriteSiteHitsSummaryInfo(currentWebType)

                Case "Site Content Types"

                    ' Collects Site Content Types
                    WriteContentTypesInfo(currentWebType)

                Case "Site Columns"

                    ' Collects Site Columns
                    WriteSiteColumnsInfo(currentWebType)

                Case "Site Group Settings"

                    ' Collects Site Group Settings
                    WriteSiteGroupsandUsersInfoIntoDB(currentWebType)

                Case "Site Permissions"

                    ' Collects Site Permissions
                    WriteSitePermissionsInfo(currentWebType)

                Case "Invited Users - Feature Status"

                    WriteSiteInvitedUsersFeatureStatusInfoIntoDB(currentWebType)

                Case "Site Permission Levels"

                    WritePermissionLevelsInfo(currentWebType)

                Case "Alerts"

                    ' Collects Alerts Information
                    WriteSiteAlertsInfoIntoDB(currentWebType)

                Case "List Templates"

                    'Collects List Templates
                    WriteListTemplatesInfoIntoDB(currentWebType)

                Case "Web Parts"

                    'Collects Web Parts
                    WriteSiteWebPartsInfo(currentWebType)

                Case "Web Pages"

                    'Collects Web Pages
                    WriteWebPagesInfo(currentWebType)

                Case "Web Parts Utilization"

                    ' Collects Web Part Utilization
                    SaveWebPartUsage(currentWebType)

                Case "Recycle Bin Summary"

                    'Collects Recycle Bin Summary Info
                    WriteRecycleBinSummary(currentWebType)

                Case "Site Features"

                    'Collects Site Feature Info
                    CollectWebFeatures(currentWebType)

                Case "Site Activity"

                    'Collects Site Activity Info
                    CollectSiteActivities(currentWebType)

                Case "Regional Settings"

                    WriteRegionalSettings(currentWebType)

            End Select
        Catch ex As Exception

        End Try
    End Sub
#End Region

#Region "Functions and Sub Procedures used to collect the Site Summary"

    ' This method is used to Collect the information from SharePoint and writes 
    ' the information regarding the Site Summary to the specified Database Table 
    Private Sub WriteSiteSummaryInfoIntoDB2(ByVal getWeb As SPWeb)
        On Error GoTo ErrorHandler

        If Not getWeb Is Nothing Then
            ' A web rejected by ValidateSiteUrl gets no row, and its subwebs are not visited.
            If SharePointHelper.ValidateSiteUrl(getWeb.Url, _includeSubsites, False) Then
                Dim objFieldColl As SPFieldCollection

                Dim NumSiteColumn As Integer = 0
                ' Gets the available collection of Fields information of the SPFieldCollection
                objFieldColl = getWeb.Fields

                Dim siteField As SPField

                For Each siteField In objFieldColl
                    ' The group is lowercased first, so "_Hidden" is excluded too.
                    If siteField.Group.ToLower <> "_hidden" Then 'Excluding hidden Field objects
                        If (SharePointHelper.IsProperField2(siteField)) Then
                            NumSiteColumn = NumSiteColumn + 1
                        End If
                    End If
                Next siteField
                objFieldColl = Nothing

                Dim webCount As Long
                ' Counts the subwebs including the current web
                CountSubwebs(getWeb, webCount)
                ' Excluding the current web
                If webCount > 0 Then
                    ' CountSubwebs counts the web itself plus every descendant visible to the
                    ' current user, so one is taken off. Example: two child webs and one
                    ' grandchild give 4, stored as 3.
                    webCount = webCount - 1
                End If


                ' Object variable of the datarow and variable declarations
                Dim row As DataRow
                ' This stays 0 unless the size from GetWebSizeFromDatabase is above zero. If
                ' the URL is empty, the size column is not set at all.
                Dim webUsedSpace As Double

                ' Adds collected rows to the specified Database table
                row = Nothing
                ' Each web gets its own row, which is added and sent through Update at once.
                ' Update inserts only rows in the Added state and then marks them unchanged,
                ' so earlier rows are not inserted again and rows written before a cancel stay
                ' in the table.
                row = _reportTable.NewRow()


                row("Web URL") = CType(getWeb.Url, String)                                             ' Specifies url of the web
                row("Web Title") = CType(getWeb.Title, String)                                         ' Specifies title of the web       
                row("Author") = CType(getWeb.Author.LoginName, String)                                 ' Specifies authors login name of the web
                row("Created Date") = CType(getWeb.Created, DateTime)                                  ' Specifies created date of the web
                row("Last Item Modified Date") = CType(getWeb.LastItemModifiedDate, DateTime)          ' Specifies last modified date of the web

                'Assign variable values to the variable for the calculated web size.
                If Not String.IsNullOrEmpty(getWeb.Url) Then
                    Dim decWebSize As Decimal 'Variable used to store the rounded Web Size
                    Dim decWebSizeKB As Decimal = 0 'Variable used to store the Web Size

                    'Calculated web size is initiated to the variable "decWebSizeKB"
                    decWebSizeKB = GetWebSizeFromDatabase(getWeb)

                    'Check whether the web size is greater than "0" or not.
                    If (decWebSizeKB > 0) Then

                        decWebSize = decWebSizeKB
                        If (decWebSize > 0) Then
                            ' Math.Round on a Decimal rounds half to even: 12.345 becomes
                            ' 12.34 and 12.3456 becomes 12.35.
                            decWebSize = Round(decWebSize, 2)
                        End If

                        'Convert the value from Decimal to Double
                        webUsedSpace = Convert.ToDouble(decWebSize)
                    End If


                    'Specifies the used web size to the datarow in double
                    row("Web Size (in MB)") = CType(webUsedSpace, Double)


                    'Assigning zero (0) to the variable
                    decWebSizeKB = 0
                End If
                ' This counts all descendant levels, not only direct children.
                row("Number of Subwebs") = CType(webCount, Long)                                       ' Specifies the number of subwebs under the web
                row("Number of Users") = CType(getWeb.Users.Count, Integer)                            ' Specifies the number of users present in the web
                row("Number of Groups") = CType(getWeb.Groups.Count, Integer)                          ' Specifies the number of groups defined under web level
                row("Number of Lists") = CType(getWeb.Lists.Count, Integer)                            ' Specifies the number of lists present in web level
                row("Number of Alerts") = CType(getWeb.Alerts.Count, Integer)                          ' Specifies the number of alerts created in the web
                row("Number of Content Types") = CType(CountContentTypes(getWeb), Integer)             ' Gets the number of content types created in the web
                row("Number of Site Columns") = CType(NumSiteColumn, Integer)


                ' Adds the data row to the data table object
                _reportTable.Rows.Add(row)

                ' Updates the row values in the table through SQLDataAdapter
                _dataAdapter.Update(_reportTable)

                ' Clears the local variables
                If Not row Is Nothing Then
                    row = Nothing

                End If

                'Handles sites and subsites
                If _reportScope = 2 Or (_reportScope = 1 And Not getWeb.IsRootWeb) Then

                    ' Scope 2 recurses through every subweb level here, and each subweb gets
                    ' its own row. Scope 1 recurses only below the root web, whose immediate
                    ' subwebs CollectWebDetails dispatches.
                    Dim subWebsColl As SPWebCollection
                    Dim webInfoOfSiteColl As SPWeb

                    subWebsColl = getWeb.GetSubwebsForCurrentUser()
                    ' Each level checks ShouldCancel before its next subweb. Return leaves
                    ' only the current level, and the parent's loop returns at its own next
                    ' check.
                    For Each webInfoOfSiteColl In subWebsColl

                        'Gets user permission of the current web
                        CheckSitePermission2(webInfoOfSiteColl)

                        ' Checks whether the cancel operation is initiated from UI or by scheduling report
                        If (ShouldCancel()) Then webInfoOfSiteColl.Dispose() : Return

                        ' Calculate progress in percentage
                        If (_totalCount > 0) Then
                            _processedCount += 1
                            _progressPercent = CInt((_processedCount / _totalCount) * 100)
                        Else
                            _processedCount += 0
                            _progressPercent = 0
                        End If

                        If Not String.IsNullOrEmpty(_taskName) Then
                            Progress.SetWorking(False)
                        End If

                        ' Displaying Process Status Text
                        UpdateProgressStatus2("Retrieving " & ReportName & " information for '" & IIf(webInfoOfSiteColl.Title.ToString() <> "", webInfoOfSiteColl.Title, webInfoOfSiteColl.Url) & "'", _progressPercent)

                        ' Collects the summary of the subweb
                        WriteSiteSummaryInfoIntoDB2(webInfoOfSiteColl)
                        webInfoOfSiteColl.Dispose()

                    Next webInfoOfSiteColl

                End If
            End If
        End If
        Exit Sub

' Resume Next after a failed column read carries on, so the row can still be written with that
' column unset.
ErrorHandler:
        'Writes error message into log
        ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteReportCategory", "WriteSiteSummaryInfoIntoDB()", Err.Description & ControlChars.Tab & getWeb.Url)
        Resume Next
    End Sub

    ' Gets SubWeb Count
    Public Sub CountSubwebs(ByVal getSiteCollection As SPWeb, ByRef webCount As Long)
        On Error GoTo ErrorHandler

        ' Recursive search for Sub Webs
        webCount += 1


        Dim webInfoInSiteColl As SPWeb

        ' For Each objects loops through all the available subwebs
        For Each webInfoInSiteColl In getSiteCollection.GetSubwebsForCurrentUser()
            ' webCount is passed by reference, so the whole subtree adds to one total. Each
            ' child is disposed once its subtree is counted.
            CountSubwebs(webInfoInSiteColl, webCount)
            webInfoInSiteColl.Dispose()
        Next webInfoInSiteColl
        Exit Sub

' There is no Resume here, so an error ends this level with the count reached so far, and the
' caller's loop goes on with the next child.
ErrorHandler:
        'Writes error message into log
        ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteReportCategory", "GetSubWebsCount()", Err.Number & ControlChars.Tab & Err.Description & ControlChars.Tab & getSiteCollection.Url)

    End Sub

    ' Gets the number of content types of the web, excluding hidden ones
    Public Function CountContentTypes(ByVal getWeb As SPWeb) As Integer
        On Error GoTo ErrorHandler

        Dim contentTypeCount As Integer = 0
        Dim contentType As SPContentType

        ' Content types whose group is _hidden, in any letter case, are left out.
        For Each contentType In getWeb.ContentTypes
            If contentType.Group.ToLower <> "_hidden" Then
                contentTypeCount = contentTypeCount + 1
            End If
        Next contentType

        Return contentTypeCount

' Without a Resume the function ends here and returns its default of 0, not the partial count.
ErrorHandler:
        'Writes error message into log
        ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteReportCategory", "GetContentTypeCount()", Err.Number & ControlChars.Tab & Err.Description & ControlChars.Tab & getWeb.Url)
    End Function
#End Region




End Class
