' Builds list-level report rows from SharePoint. It writes one row per task for each workflow
' whose status matches the selected report, one row of hit totals per list from the web's
' last-month URL usage data, and monthly hit data in SiteMonthlyHitsTable with a web title added
' to each site. Each writer adds rows to the shared _reportTable and calls _reportAdapter.Update
' right after each add, so rows are saved one at a time rather than in a batch. Progress is
' _processedCount divided by _totalCount as a percentage. The methods reset or increase these two
' counters according to _reportScope. Most failures are logged and execution resumes, so a bad
' item or field skips only that step.
Imports System.Data.SqlClient

Imports Microsoft.SharePoint
Imports Microsoft.SharePoint.Administration
Imports Microsoft.SharePoint.Workflow

Imports Pelvera.Office.Application.Logging

Partial Public Class ListReportGenerator
    Inherits ReportBase

    'HashTable for MOSS Hits Information Report

#Region "Write workflow status information into Database"

    ''' <summary>
    ''' Handles one list for the workflow status reports. It counts the list toward progress, checks
    ''' that the list has workflows and WorkflowStatus columns, maps the report name to a status,
    ''' then hands off to WriteWorkflowTaskRows. Because of On Error Resume Next, a failing
    ''' statement is skipped rather than aborting the list.
    ''' </summary>
    Private Sub WriteListWorkflowStatus(ByVal currentWeb As SPWeb, ByVal currentList As SPList)
        On Error Resume Next
        Me._currentList = currentList
        Me._processedCount += 1
        Dim workflowStatus As SPWorkflowStatus
        Dim workFlowColumns As Hashtable
        ' Example: with 3 of 12 lists processed the percent is 25. If _totalCount is zero, the
        ' Double division is not finite, CInt throws, and Resume Next skips this progress call.
        Me.ReportProgress("Retrieving " & Me._reportName & " information for '" & Me._currentList.Title & "' in '" & currentWeb.Title & "'", CInt((Me._processedCount / Me._totalCount) * 100))
        If Not String.IsNullOrEmpty(Me._taskName) Then
            Session.SetWorking(False)
        End If
        ' Only lists with at least one workflow association go on. All other lists get a log entry
        ' and write no rows.
        If Me._currentList.WorkflowAssociations.Count > 0 Then
            workFlowColumns = New Hashtable()
            Me.CollectStatusColumns(Me._currentList, workFlowColumns)
            ' The list has associations but no WorkflowStatus field to filter on, so there is
            ' nothing to query. The same message is logged and the list is left.
            If workFlowColumns.Count = 0 Then
                ErrorLog.ActiveErrorLogWriter.WriteToLog("ListReportCategory", "WriteListWorkflowStatusInfoIntoDB()", "SharePoint List '" & Me._currentList.Title & "' does not have any workflows associated with the list items.")
                Exit Sub
            End If
            ' Exact, case-sensitive match on the report name. "Failed" maps to
            ' FailedOnStartRetrying, "Error Occurred" to ErrorOccurredRetrying and "Canceled" to
            ' StoppedByUser. A name outside these six leaves workflowStatus at the enum's default
            ' value.
            Select Case Me._reportName
                Case "List Workflow Status - Completed"
                    workflowStatus = SPWorkflowStatus.Completed

                Case "List Workflow Status - In Progress"
                    workflowStatus = SPWorkflowStatus.InProgress

                Case "List Workflow Status - Not Started"
                    workflowStatus = SPWorkflowStatus.NotStarted

                Case "List Workflow Status - Failed"
                    workflowStatus = SPWorkflowStatus.FailedOnStartRetrying

                Case "List Workflow Status - Error Occurred"
                    workflowStatus = SPWorkflowStatus.ErrorOccurredRetrying

                Case "List Workflow Status - Canceled"
                    workflowStatus = SPWorkflowStatus.StoppedByUser

            End Select
            Me.WriteWorkflowTaskRows(currentWeb, Me._currentList, workflowStatus, workFlowColumns)

        Else
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ListReportCategory", "WriteListWorkflowStatusInfoIntoDB()", "SharePoint List '" & Me._currentList.Title & "' does not have any workflows associated with the list items.")
        End If
    End Sub

    ''' <summary>
    ''' Queries the list for items whose workflow status columns match workflowStatus. For each
    ''' workflow instance that GetWorkflowStatus2 accepts, it writes one row per task, or one row
    ''' with empty task columns when the workflow has no tasks. The error handler logs and resumes
    ''' at the statement after the failure, so one unreadable field does not end the loop.
    ''' </summary>
    Private Sub WriteWorkflowTaskRows(ByVal currentWeb As SPWeb, ByVal currentList As SPList, ByRef workflowStatus As SPWorkflowStatus, ByVal workFlowColumns As Hashtable)
        On Error GoTo ErrorHandler
        Dim itemUrl As String = ""
        Dim webTitle As String = ""
        Dim baseTemplate As String = ""
        Dim listName As String = ""
        webTitle = ""
        baseTemplate = ""
        listName = ""
        ' itemUrl holds the web's URL and fills the "Web URL" column, not an item address.
        itemUrl = currentWeb.Url
        webTitle = currentWeb.Title
        baseTemplate = currentList.BaseTemplate.ToString()
        listName = currentList.Title
        Dim webUrl As String = ""
        Dim itemTitle As String = ""
        ' Both branches give the site collection's root web URL. It is used only as the prefix for
        ' server-relative paths in the progress text.
        If currentWeb.IsRootWeb Then
            webUrl = currentWeb.Url
        Else
            webUrl = currentWeb.Site.RootWeb.Url
        End If
        ' When IsLibrary2 returns True, the item URL and name are read from the item's file rather
        ' than its title.
        Dim isFileExtn As Boolean = IsLibrary2(currentList)
        Dim camlQuery As String = ""
        ' The where clause is built from the status column map collected by CollectStatusColumns,
        ' so it depends on that map being filled first.
        camlQuery = SharePointHelper.CamlQueryBuilder.BuildStatusWhereClause(workFlowColumns, workflowStatus)
        Dim workFlowQuery As New SPQuery
        workFlowQuery.Query = camlQuery
        ' Recursive scope makes the query also return items stored inside subfolders, not just the
        ' top level of the list.
        workFlowQuery.ViewAttributes = "Scope=""Recursive"""

        Dim listItemCollection As SPListItemCollection = currentList.GetItems(workFlowQuery)
        ' For this scope, progress is counted per item rather than per list, so the total becomes
        ' the number of matching items.
        If Me._reportScope = 3 Then
            Me._totalCount = listItemCollection.Count
        End If
        Dim currentListItem As SPListItem
        Dim currentWorkflow As SPWorkflow
        For Each currentListItem In listItemCollection
            ' Cancellation is checked before each item. Rows already added were saved by the
            ' Update calls, so stopping keeps them.
            If NeedToCancelReportDataCollection2() Then
                Exit For
            End If
            ' A zero total is raised to 1 so the progress division below cannot divide by zero.
            If Me._totalCount > 0 Then
                If Me._reportScope = 3 Then
                    Me._processedCount += 1
                End If
            Else
                Me._totalCount = 1
            End If

            ' itemTitle feeds only the progress message below. It is not stored in the report.
            If isFileExtn Then
                itemTitle = String.Concat(webUrl, currentListItem.File.ServerRelativeUrl)
            Else
                itemTitle = String.Concat(webUrl, currentList.RootFolder.ServerRelativeUrl, "/", currentListItem.Title)
            End If

            Me.ReportProgress("Retrieving " & Me._reportName & " information for '" & itemTitle & "' in '" & Me._currentWeb.Title & "'", CInt((Me._processedCount / Me._totalCount) * 100))
            If currentListItem.Workflows.Count > 0 Then
                Dim listItemWorkFlowCollection As SPWorkflowCollection = currentListItem.Workflows
                For Each currentWorkflow In listItemWorkFlowCollection
                    ' The CAML query filters items, not workflow instances. An item can carry
                    ' several workflows, so each one is checked against the status again here.
                    If Me.GetWorkflowStatus2(workflowStatus, currentListItem, currentWorkflow) Then
                        Dim workflowTasks As SPWorkflowTaskCollection = currentWorkflow.Tasks
                        If workflowTasks.Count > 0 Then
                            Dim workflowTask As SPWorkflowTask
                            Dim workflowRow As DataRow
                            ' One report row is written per task, repeating the web, list, item
                            ' and workflow columns on each row.
                            For Each workflowTask In workflowTasks
                                workflowRow = Me._reportTable.NewRow()
                                workflowRow("Web URL") = itemUrl
                                workflowRow("Web Title") = webTitle
                                workflowRow("Base Template") = baseTemplate
                                workflowRow("List Name") = listName
                                If isFileExtn Then
                                    workflowRow("Item URL") = currentListItem.File.Url
                                    workflowRow("Item Name") = currentListItem.Name
                                Else
                                    ' Outside libraries, the Item URL is the list title plus "/"
                                    ' plus the item title, a relative path. Files take their Title
                                    ' and folders their Name. Any other object type leaves Item
                                    ' Name empty.
                                    workflowRow("Item URL") = String.Concat(listName, "/", currentListItem.Title)
                                    If currentListItem.FileSystemObjectType = SPFileSystemObjectType.File Then
                                        workflowRow("Item Name") = currentListItem.Title
                                    ElseIf currentListItem.FileSystemObjectType = SPFileSystemObjectType.Folder Then
                                        workflowRow("Item Name") = currentListItem.Name
                                    End If
                                End If
                                workflowRow("Workflow Name") = currentWorkflow.ParentAssociation.Name
                                ' Keeps the text after the first "#", so a value like "5;#Some
                                ' User" becomes "Some User". If there is no "#", InStr returns 0
                                ' and Mid from position 1 keeps the whole string.
                                workflowRow("Initiator") = Mid(currentWorkflow.AuthorUser.ToString, InStr(currentWorkflow.AuthorUser.ToString, "#") + 1)
                                ' Created and Modified are stored in UTC and are converted to the
                                ' web's regional time zone for display.
                                workflowRow("Started On") = currentWeb.RegionalSettings.TimeZone.UTCToLocalTime(currentWorkflow.Created)
                                workflowRow("Last Run") = currentWeb.RegionalSettings.TimeZone.UTCToLocalTime(currentWorkflow.Modified)
                                ' Task fields are read by position. A field that is Nothing leaves
                                ' its column as DBNull instead of failing the row.
                                If Not workflowTask.Item(7) Is Nothing Then
                                    workflowRow("Task Assigned To") = Mid(workflowTask.Item(7).ToString(), InStr(workflowTask.Item(7).ToString(), "#") + 1)
                                End If
                                If Not workflowTask.Item(1) Is Nothing Then
                                    workflowRow("Task Title") = workflowTask.Item(1).ToString
                                End If
                                If Not workflowTask.Item(11) Is Nothing Then
                                    ' The due date is passed as a string and is converted
                                    ' implicitly to a Date before the time zone conversion.
                                    workflowRow("Due Date") = currentWeb.RegionalSettings.TimeZone.UTCToLocalTime(workflowTask.Item(11).ToString)
                                End If
                                If Not workflowTask.Item(5) Is Nothing Then
                                    workflowRow("Task Status") = workflowTask.Item(5).ToString
                                End If
                                If Not workflowTask.Item(15) Is Nothing Then
                                    workflowRow("Outcome") = workflowTask.Item(15).ToString
                                End If
                                Me._reportTable.Rows.Add(workflowRow)
                                If Not workflowRow Is Nothing Then
                                    workflowRow = Nothing
                                End If
                                ' The adapter is updated after every added row, so each task row
                                ' reaches the database right away.
                                Me._reportAdapter.Update(Me._reportTable)
                            Next workflowTask
                        Else
                            ' The workflow has no tasks, so it still gets one row with the same
                            ' item and workflow columns. The task columns stay empty.
                            Dim workflowRow As DataRow = Me._reportTable.NewRow()
                            workflowRow("Web URL") = itemUrl
                            workflowRow("Web Title") = webTitle
                            workflowRow("Base Template") = baseTemplate
                            workflowRow("List Name") = listName
                            If IsLibrary2(currentList) Then
                                workflowRow("Item URL") = currentListItem.File.Url
                                workflowRow("Item Name") = currentListItem.Name
                            Else
                                workflowRow("Item URL") = String.Concat(listName, "/", currentListItem.Title)
                                If currentListItem.FileSystemObjectType = SPFileSystemObjectType.File Then
                                    workflowRow("Item Name") = currentListItem.Title
                                ElseIf currentListItem.FileSystemObjectType = SPFileSystemObjectType.Folder Then
                                    workflowRow("Item Name") = currentListItem.Name
                                End If
                            End If
                            workflowRow("Workflow Name") = currentWorkflow.ParentAssociation.Name
                            workflowRow("Initiator") = Mid(currentWorkflow.AuthorUser.ToString, InStr(currentWorkflow.AuthorUser.ToString, "#") + 1)
                            workflowRow("Started On") = currentWeb.RegionalSettings.TimeZone.UTCToLocalTime(currentWorkflow.Created)
                            workflowRow("Last Run") = currentWeb.RegionalSettings.TimeZone.UTCToLocalTime(currentWorkflow.Modified)
                            Me._reportTable.Rows.Add(workflowRow)
                            If Not workflowRow Is Nothing Then
                                workflowRow = Nothing
                            End If
                            Me._reportAdapter.Update(Me._reportTable)
                        End If
                    End If
                Next
            End If
            ' Counts the item toward per-item progress after all its workflows are written.
            If Me._reportScope = 3 Then
                Me._processedCount += 1
            End If
        Next
        Exit Sub
' Logs the error number, the description and the web URL. Resume Next then continues with the
' statement after the one that failed.
ErrorHandler:
        ErrorLog.ActiveErrorLogWriter.WriteToLog( _
        "ListReportCategory", _
        "WriteListWorkflowStatusInfoIntoDB()", _
        Err.Number & vbTab & Err.Description & vbTab & currentWeb.Url)
        Resume Next
    End Sub

    ''' <summary>
    ''' Maps each WorkflowStatus field's display title to its internal name. Hashtable.Add throws on
    ''' a duplicate title; the handler logs it and Resume Next skips that field, so the first field
    ''' with a given title is kept.
    ''' </summary>
    Private Sub CollectStatusColumns(ByVal currentList As SPList, ByRef workFlowColumnsHashTable As Hashtable)
        On Error GoTo ErrorHandler
        Dim currentListField As SPField
        For Each currentListField In currentList.Fields
            If Not currentListField Is Nothing Then
                If currentListField.Type = SPFieldType.WorkflowStatus Then
                    workFlowColumnsHashTable.Add(currentListField.Title, currentListField.InternalName)
                End If
            End If
        Next
        Exit Sub
ErrorHandler:
        ErrorLog.ActiveErrorLogWriter.WriteToLog( _
        "ListReportCategory", _
        "GetWorkflowStatusColumns()", Err.Description)
        Resume Next
    End Sub

#End Region

#Region "Write List Hits Information into Database"

    ''' <summary>
    ''' Entry for the list hits report. It resets both counters first. Scope 3 writes hits for the
    ''' single current list with a total of 1. Other scopes size the total from GetAllListCount2 and
    ''' pass the web's lists to EnumerateLists2.
    ''' </summary>
    Private Sub ProcessWeb()
        On Error Resume Next
        Me._totalCount = 0
        Me._processedCount = 0
        If Me._reportScope = 3 Then
            Me._totalCount = 1
            Me.WriteListHits(Me._currentWeb, Me._currentList)

        Else
            If Me._totalCount > 0 Then
                Me._processedCount += 1
            Else
                Me._totalCount = 1
            End If
            Me.ReportProgress("Retrieving details for '" & Me._currentWeb.Title & "'", 0)
            Dim webList As SPListCollection = Me._currentWeb.Lists
            Me._totalCount = CInt(GetAllListCount2(Me._currentWeb, Me._listFilter))
            Me.EnumerateLists2(Me._currentWeb, webList)
        End If
    End Sub

    ''' <summary>
    ''' Reads the web's last-month URL usage table and sums hit columns over rows whose path lies
    ''' under the list's root folder. It writes one report row for the list only if a matching row's
    ''' date falls inside the configured window.
    ''' </summary>
    Private Sub WriteListHits(ByVal currentWeb As SPWeb, ByVal currentList As SPList)
        Dim lastAccessedMonthHits As Long
        Dim lastAccessedMonth As Date
        Dim totalHitsCurrentMonth As Long
        Dim totalHitsPastYear As Long
        On Error GoTo ErrorHandler
        Me._processedCount += 1
        Me.ReportProgress("Retrieving " & Me._reportName & " information for '" & currentList.Title & "' in '" & currentWeb.Title & "'", CInt((Me._processedCount / Me._totalCount) * 100))
        If Not String.IsNullOrEmpty(Me._taskName) Then
            Session.SetWorking(False)
        End If
        Dim webTitle As String = ""
        Dim isItemInHitsInfo As Boolean = False
        Dim usageTable As New DataTable("SiteUsage")
        Dim row As DataRow
        ' The empty DataTable created above is replaced by the one GetUsageData returns, which may
        ' be Nothing.
        usageTable = currentWeb.GetUsageData(SPUsageReportType.url, SPUsagePeriodType.lastMonth)
        If Not usageTable Is Nothing Then
            ' Select with no filter and no sort returns all current rows of the usage table.
            Dim listItemCollection() As DataRow = usageTable.Select(Nothing, Nothing, DataViewRowState.CurrentRows)
            Dim currentItem As DataRow
            For Each currentItem In listItemCollection
                ' Builds a path from column 1, "/" and column 0, then lowercases it for the prefix
                ' test below.
                webTitle = String.Concat(currentItem.Item(1).ToString, "/", currentItem.Item(0).ToString)
                webTitle = webTitle.ToLower()
                ' The prefix match is case-insensitive. Root folder "Lists/Tasks" matches
                ' "lists/tasks/allitems.aspx" but not "lists/tasks2/allitems.aspx".
                If webTitle.StartsWith(currentList.RootFolder.Url.ToLower() & "/") Then
                    Dim isRecentMonthItem As Boolean = False
                    ' There are two date-window modes: a count of recent days, or a fixed MINDATE
                    ' to MAXDATE range. The default day count is applied only when settings were
                    ' not loaded and the default flag is set.
                    If ReportSettings.ReportGlobals.ISRECENTMONTHS Then
                        If Not Me.SettingsLoaded Then
                            If ReportSettings.ReportGlobals.ISDEFAULTRECENTMONTHS Then
                                Me._daysBack = ReportSettings.ReportGlobals.DEFAULTRECENTMONTH
                            End If
                        End If
                        'checks the number of days from the current date
                        If DateDiff(DateInterval.Day, currentWeb.RegionalSettings.TimeZone.UTCToLocalTime(CType(currentItem.Item(4), DateTime)), Now) < Me._daysBack And currentWeb.RegionalSettings.TimeZone.UTCToLocalTime(CType(currentItem.Item(4), DateTime)) <= Now Then
                            isRecentMonthItem = True
                        End If
                    Else
                        'if the date is between min date and max date
                        If currentWeb.RegionalSettings.TimeZone.UTCToLocalTime(CType(currentItem.Item(4), DateTime)) >= ReportSettings.ReportGlobals.MINDATE And currentWeb.RegionalSettings.TimeZone.UTCToLocalTime(CType(currentItem.Item(4), DateTime)) <= ReportSettings.ReportGlobals.MAXDATE Then
                            isRecentMonthItem = True
                        End If
                    End If
                    ' Any matching URL inside the date window writes a report row for the list.
                    If isRecentMonthItem Then isItemInHitsInfo = True
                    ' The totals below add up every matching URL, including rows outside the date
                    ' window. The window only decides whether the list gets a row at all.
                    Dim i As Integer = 0
                    ' Walks the columns but acts only on positions 2, 3 and 4. Position 4 also
                    ' reads position 5.
                    While (i <= usageTable.Columns.Count - 1)
                        If i = 2 Then
                            totalHitsPastYear += currentItem.Item(i)
                        ElseIf i = 3 Then
                            totalHitsCurrentMonth += currentItem.Item(3)
                        ElseIf i = 4 Then
                            ' Tracks the latest date and the hits on it. Example: rows dated D1
                            ' with 5 hits, D2 with 3 and D2 with 4, where D2 is later than D1, end
                            ' as D2 with 7 hits. The comparison uses the raw column value, not
                            ' local time.
                            If lastAccessedMonth < CType(currentItem.Item(4), DateTime) Then
                                lastAccessedMonth = CType(currentItem.Item(4), DateTime)
                                lastAccessedMonthHits = currentItem.Item(i + 1)
                            ElseIf lastAccessedMonth = CType(currentItem.Item(4), DateTime) Then
                                lastAccessedMonth = CType(currentItem.Item(4), DateTime)
                                lastAccessedMonthHits += currentItem.Item(5)
                            End If
                        End If
                        i += 1
                    End While
                End If
            Next
            ' One row per list carries the accumulated totals.
            If isItemInHitsInfo Then
                row = Me._reportTable.NewRow()
                row("Web URL") = currentWeb.Url
                row("Web Title") = currentWeb.Title
                row("List Name") = currentList.Title
                row("Total Hits") = totalHitsPastYear
                row("Recent Month Hits") = totalHitsCurrentMonth
                row("Last Accessed Day") = lastAccessedMonth
                row("Last Accessed Day Hits") = lastAccessedMonthHits
                Me._reportTable.Rows.Add(row)
                If Not row Is Nothing Then
                    row = Nothing
                End If
                ' The row is saved at once, the same way as the workflow rows.
                Me._reportAdapter.Update(Me._reportTable)

            End If
        End If
        If Not usageTable Is Nothing Then
            usageTable = Nothing
        End If
        Exit Sub
' Logs and resumes after the failing statement, so one bad usage row does not stop the rest.
ErrorHandler:
        ErrorLog.ActiveErrorLogWriter.WriteToLog( _
        "ListReportCategory", _
        "WriteListHitsInfoIntoDB()", _
        Err.Number & vbTab & Err.Description & vbTab & currentWeb.Url)
        Resume Next
    End Sub
#End Region

    ''' <summary>
    ''' Fills the monthly hits data. Scope 1 sizes progress from the sub-webs and fills the monthly
    ''' table; other scopes report a fixed 75 percent. It then updates the monthly hits and drops
    ''' the working tables in scope 1. When the list filter is not "All", list-type hits are saved.
    ''' Last, a [Web Title] column is added to SiteMonthlyHitsTable and filled.
    ''' </summary>
    Private Sub WriteListHitsMonthly()
        Dim stringIndex As String
        Dim siteUrl As String
        Dim webTitle As String
        Try
            If Me._reportScope = 1 Then

                ' _totalCount is passed as an argument to CountSubWebs, which sizes the progress
                ' denominator for the site-wide run.
                Me.CountSubWebs(Me._currentWeb, Me._totalCount)
                Me._processedCount += 1
                If Me._totalCount > 0 Then
                    Me.ReportProgress("Retrieving " & Me._reportName & " information for '" & Me._currentWeb.Title & "'", CInt((Me._processedCount / Me._totalCount) * 100))
                End If
            Else
                If String.IsNullOrEmpty(Me._currentListTitle) Then
                    ReportProgress("Retrieving " & Me._reportName & " information for '" & Me._currentWeb.Title & "'", 75)
                Else
                    ReportProgress("Retrieving " & Me._reportName & " information for '" & Me._currentListTitle & "'", 75)
                End If
            End If
            ' Collects the page hits for the current web before any table is populated or updated.
            Me.ProcessMonthlyPageHits(Me._currentWeb, True)

            If Me._reportScope = 1 Then

                Me.PopulateMonthlyHitsTable()
                Me.ReportProgress("Retrieving " & Me._reportName & " information ...", 100)
            End If

            ' This runs in every scope, after the scope 1 table population.
            Me.UpdateMonthlyHits()
            If Me._reportScope = 1 Then
                'Loop to populate site url and item title
                For Each stringIndex In Me._resultsByUrl.Keys
                    ' Each value names a table that is dropped here. The keys stay in
                    ' _resultsByUrl because the title step below still walks them; the dictionary
                    ' is cleared only in Finally.
                    ReportSettings.DataUtilities.DropTable(Me._connection, CStr(Me._resultsByUrl.Item(stringIndex)))
                Next
                If Me._listFilter <> "All" Then
                    Me.SaveListTypeHits(Me._currentWeb, Me._currentWeb.Lists)
                End If
            Else
                If Me._listFilter <> "All" Then
                    ' In list scope, list-type hits are saved only when no single list title was
                    ' chosen.
                    If String.IsNullOrEmpty(Me._currentListTitle) Then
                        Me.SaveListTypeHits(Me._currentWeb, Me._currentWeb.Lists)
                    End If
                End If
                Me.ReportProgress("Retrieving " & Me._reportName & " information for '" & Me._currentWeb.Title & "'", 100)
            End If
            ' Titles are written only when the table exists. The column is added first so the
            ' updates below have a target.
            If ReportSettings.DatabaseHelper.CheckTableExistence(Me._connection, "SiteMonthlyHitsTable", "WriteListHitsMonthlyInfoIntoDB()") Then
                'Adding Web Title column
                ReportSettings.DatabaseHelper.ExecuteNonQuery("alter table SiteMonthlyHitsTable add [Web Title] nVarchar(1000)", Me._connection, "WriteListHitsMonthlyInfoIntoDB()-create Web Title column")
                If Me._reportScope = 1 Then
                    Try
                        ' Each key is a site URL from the monthly data. It is opened only to read
                        ' the web's title.
                        For Each siteUrl In Me._resultsByUrl.Keys
                            ' Each site is opened on its own and its errors are swallowed, so one
                            ' unreachable URL does not stop titles for the rest. Using disposes
                            ' the opened site and web.
                            Try
                                Using siteObj As New SPSite(siteUrl), siteWeb As SPWeb = siteObj.OpenWeb()
                                    webTitle = ""
                                    webTitle = siteWeb.Title
                                    ' Empty titles are skipped, so their rows keep a null [Web
                                    ' Title].
                                    If Not String.IsNullOrEmpty(webTitle) Then
                                        ' The title and URL are wrapped by the Quotes helper and
                                        ' concatenated into the SQL text.
                                        ReportSettings.DatabaseHelper.ExecuteNonQuery("Update SiteMonthlyHitsTable set [Web Title]=" & Pelvera.Office.Application.Text.StringFormat.Quotes(webTitle) & " where [Web URL]=" & Pelvera.Office.Application.Text.StringFormat.Quotes(siteUrl), Me._connection, "PopulateAllMonthlyHitsTableEntries()")
                                    End If
                                End Using
                            Catch ex As Exception
                            End Try
                        Next

                    Catch ex As Exception
                    End Try
                Else
                    Try
                        ' Without a list title, the current web's title is applied. With one, the
                        ' list's parent web provides both the title and the URL to match.
                        If String.IsNullOrEmpty(Me._currentListTitle) Then
                            ReportSettings.DatabaseHelper.ExecuteNonQuery("Update SiteMonthlyHitsTable set [Web Title]=" & Pelvera.Office.Application.Text.StringFormat.Quotes(Me._currentWeb.Title) & " where [Web URL]=" & Pelvera.Office.Application.Text.StringFormat.Quotes(Me._currentWeb.Url), Me._connection, "PopulateAllMonthlyHitsTableEntries()")
                        Else
                            ReportSettings.DatabaseHelper.ExecuteNonQuery("Update SiteMonthlyHitsTable set [Web Title]=" & Pelvera.Office.Application.Text.StringFormat.Quotes(Me._currentList.ParentWeb.Title) & " where [Web URL]=" & Pelvera.Office.Application.Text.StringFormat.Quotes(Me._currentList.ParentWeb.Url), Me._connection, "PopulateAllMonthlyHitsTableEntries()")
                        End If
                    Catch ex As Exception
                    End Try
                End If
            End If
        Catch ex As Exception
            ' Any failure outside the inner Try blocks ends the method here and is logged with the
            ' current web's URL.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteReportCategory", "WriteListHitsMonthlyInfoIntoDB()", ex.Message & vbTab & Me._currentWeb.Url)
        Finally
            ' Clearing _resultsByUrl in Finally means the next run starts without entries from
            ' this one, even after an error.
            If Not Me._resultsByUrl Is Nothing Then
                Me._resultsByUrl = Nothing
            End If
        End Try
    End Sub
End Class
