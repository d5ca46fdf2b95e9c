' Pulls SharePoint audit entries for a web and turns each one into a row of a report table, which
' the data adapter pushes to the database right after the row is added.
' GetPermissionChangedAuditDetails2 works out a date window and runs two audit queries, one for
' each direction of a permission inheritance change, passing each result to the inheritance
' writer. WriteAuditByCategory takes an entry collection that was fetched elsewhere and hands it
' to the writer picked by the report name. Every writer shares _processedCount and _totalCount for
' progress and checks ShouldCancel before each entry. Each writer converts the UTC time to the
' web's regional time zone and looks up the user by ID. Failures are logged and the loop goes on.
Imports System.Data.SqlClient

Imports Microsoft.SharePoint
Imports Microsoft.SharePoint.Utilities

Imports Pelvera.Office.Application.Logging


Partial Public Class SiteReportGenerator
    Inherits ReportBase

    ''' <summary>
    ''' Runs two separate audit queries over the same date window: first for inheritance being
    ''' restored (SecRoleBindInherit), then for inheritance being broken (SecRoleBindBreakInherit).
    ''' Both result sets go to the same writer, so one report holds both kinds of change. With
    ''' UseRecentDays the window runs back LogRetentionDays from now; for example, 30 gives now
    ''' minus 30 days up to now. Otherwise it runs from StartDate to one day after EndDate, so a
    ''' midnight EndDate of the 10th ends the range at midnight on the 11th and keeps that whole
    ''' day.
    ''' </summary>
    Public Sub GetPermissionChangedAuditDetails2(ByVal web As SPWeb, ByVal audit As SPAudit)
        ' With On Error Resume Next, a failing statement is skipped and its error stays in Err.
        ' Each Err.Clear therefore limits the following Err.Number check to the steps between
        ' them.
        On Error Resume Next

        Dim auditEntries As SPAuditEntryCollection

        auditEntries = Nothing

        Err.Clear()

        Dim auditQuery As SPAuditQuery
        Dim endDate As Date
        Dim startDate As Date
        Dim currentDate As Date

        If ReportSettings.ReportGlobals.UseRecentDays Then
            ' RetentionDays replaces LogRetentionDays only for a single-web run that has
            ' UseRetentionDays set. The value is stored on the member, so later calls on this
            ' instance keep it.
            If Not _includeSubsites Then
                If ReportSettings.ReportGlobals.UseRetentionDays Then
                    LogRetentionDays = ReportSettings.ReportGlobals.RetentionDays
                End If
            End If

            currentDate = Now
            startDate = currentDate.AddDays(-LogRetentionDays)
            endDate = Now
        Else
            startDate = ReportSettings.ReportGlobals.StartDate
            endDate = ReportSettings.ReportGlobals.EndDate.AddDays(1)
        End If

        ' A failure while setting dates is only logged, and the queries still run with whatever
        ' values the date variables hold.
        If Err.Number <> 0 Then
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteReportCategory", "GetPermissionChangedAuditDetails() - Set Start Date", Err.Number & vbTab & Err.Description & vbTab & web.Url)
        End If

        Err.Clear()

        auditQuery = New SPAuditQuery(web.Site)

        ' If the first query object cannot be built for the site collection, the method stops and
        ' skips both passes.
        If Err.Number <> 0 Then
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteReportCategory", "GetPermissionChangedAuditDetails()- Get Audit Query ", Err.Number & vbTab & Err.Description & vbTab & web.Url)
            Exit Sub
        End If

        If auditQuery IsNot Nothing Then

            auditQuery.AddEventRestriction(SPAuditEventType.SecRoleBindInherit)

            ' Note: You can use any two dates in the past as the boundaries
            auditQuery.SetRangeStart(startDate)
            auditQuery.SetRangeEnd(endDate)

            Err.Clear()

            auditEntries = audit.GetEntries(auditQuery)

            If Err.Number <> 0 Then
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteReportCategory", "GetPermissionChangedAuditDetails()- Get Audit Entries 'SecRoleBindInherit' ", Err.Number & vbTab & Err.Description & vbTab & web.Url)
            Else

                If auditEntries IsNot Nothing Then
                    ' _totalCount is set to the size of this batch before writing, so the writer's
                    ' progress percentage uses this result set as its denominator.
                    _totalCount = auditEntries.Count
                    Me.WriteSitePermissionInheritanceChangedAuditInfo(web, auditEntries)
                    auditEntries = Nothing
                    _totalCount = 0
                Else
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteReportCategory", "GetPermissionChangedAuditDetails()- Audit Entries is nothing 'SecRoleBindInherit'", Err.Number & vbTab & Err.Description & vbTab & web.Url)
                End If
            End If
        Else
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteReportCategory", "GetPermissionChangedAuditDetails()- Audit Query is nothing 'SecRoleBindInherit' ", Err.Number & vbTab & Err.Description & vbTab & web.Url)
        End If

        ' Second pass: the same window, but for events where inheritance was broken.
        Err.Clear()

        auditQuery = Nothing
        ' A new query object is built so that the first pass's event restriction is not added to
        ' this one.
        auditQuery = New SPAuditQuery(web.Site)

        If auditQuery IsNot Nothing Then

            auditQuery.AddEventRestriction(SPAuditEventType.SecRoleBindBreakInherit)

            ' Note: You can use any two dates in the past as the boundaries
            auditQuery.SetRangeStart(startDate)
            auditQuery.SetRangeEnd(endDate)

            Err.Clear()

            auditEntries = audit.GetEntries(auditQuery)

            If Err.Number <> 0 Then
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteReportCategory", "GetPermissionChangedAuditDetails()- Get Audit Entries 'SecRoleBindBreakInherit'", Err.Number & vbTab & Err.Description & vbTab & web.Url)

            Else
                If auditEntries IsNot Nothing Then
                    _totalCount = auditEntries.Count
                    Me.WriteSitePermissionInheritanceChangedAuditInfo(web, auditEntries)
                    auditEntries = Nothing
                    auditQuery = Nothing
                Else
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteReportCategory", "GetPermissionChangedAuditDetails()- Audit Entries is nothing 'SecRoleBindBreakInherit' ", Err.Number & vbTab & Err.Description & vbTab & web.Url)
                End If
            End If
        Else
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteReportCategory", "GetPermissionChangedAuditDetails()-Audit Query is nothing 'SecRoleBindBreakInherit'", Err.Number & vbTab & Err.Description & vbTab & web.Url)
        End If
    End Sub

    ''' <summary>
    ''' Picks one writer by matching ReportName exactly against the literal report names. Several
    ''' names share a writer; for example, both group created and group deleted go to the group
    ''' writer. A name that matches no case writes nothing. When a task name is set, cancelling
    ''' through the progress UI is turned off before any writing starts.
    ''' </summary>
    Public Sub WriteAuditByCategory(ByVal web As SPWeb, ByVal auditEntries As SPAuditEntryCollection)

        If Not String.IsNullOrEmpty(_taskName) Then
            Progress.SetCancelEnabled(False)
        End If

        Dim reportType As String

        reportType = ReportName

        Select Case reportType
            Case "Audit - Page Visits"
                Me.WriteSiteVisitedAuditInfoIntoDB2(web, auditEntries)
            Case "Audit - Deleted Sites"
                Me.WriteSiteDeletedSitesAuditInfoIntoDB2(web, auditEntries)
            Case "Audit - Deleted Lists"
                Me.WriteSiteDeletedListsAuditInfoIntoDB2(web, auditEntries)
            Case "Audit - Search"
                Me.WriteSiteSearchAuditInfoIntoDB2(web, auditEntries)
            Case "Audit - Group Created", "Audit - Group Deleted"
                Me.WriteSiteGroupCreatedAndDeletedAuditInfo(web, auditEntries)
            Case "Audit - Group Member Added", "Audit - Group Member Deleted"
                Me.WriteSiteGroupMemberAddedAndDeletedAuditInfo(web, auditEntries)
            Case "Audit - Permissions Changed"
                Me.WriteSitePermissionChangedAuditInfo(web, auditEntries)
            Case "Audit - Permission Inheritance Changed"
                Me.WriteSitePermissionInheritanceChangedAuditInfo(web, auditEntries)
            Case "Audit - Permission Level Added", "Audit - Permission Level Modified", "Audit - Permission Level Deleted"
                Me.WriteSitePermissionLevelAuditInfo(web, auditEntries)
        End Select

    End Sub

    ''' <summary>
    ''' Uses structured Try blocks rather than On Error Resume Next. The Try inside the loop logs a
    ''' failed entry and moves on to the next one. The outer Try catches failures in enumerating the
    ''' collection itself. Cancelling exits at once, and the rows already saved stay in the
    ''' database.
    ''' </summary>
    Public Sub WriteSiteVisitedAuditInfoIntoDB2(ByVal web As SPWeb, ByVal auditEntries As SPAuditEntryCollection)
        Dim userName As String
        Dim siteUsers As SPUserCollection = Nothing

        Try
            ' If the site users cannot be read, the failure is logged and siteUsers stays Nothing,
            ' but it is still passed to the user lookup for each row.
            siteUsers = web.SiteUsers
        Catch userEx As Exception
            Pelvera.Office.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteReportCategory", "WriteSiteVisitedAuditInfoIntoDB() - Get User Name", userEx.Message & vbTab & web.Url)
        End Try

        Dim auditEntry As SPAuditEntry

        Try

            If web IsNot Nothing Then

                For Each auditEntry In auditEntries

                    If ShouldCancel() Then
                        Exit Sub
                    End If

                    Try
                        ' _processedCount is not reset here, so it keeps counting across calls.
                        ' The percentage is processed divided by total, times 100; for example, 5
                        ' of 20 gives 25.
                        _processedCount = _processedCount + 1
                        Me.UpdateProgressStatus2("Retrieving audit details for '" & auditEntry.DocLocation & "' in '" & web.Title & "'", CInt((_processedCount / _totalCount) * 100))

                        Dim reportRow As DataRow

                        reportRow = _reportTable.NewRow

                        reportRow("Web URL") = web.Url
                        reportRow("Web Title") = web.Title
                        reportRow("Page URL") = auditEntry.DocLocation

                        Err.Clear()

                        ' The audit time is stored in UTC and is converted to the web's regional
                        ' time zone before it goes into the report.
                        reportRow("Occurred") = web.RegionalSettings.TimeZone.UTCToLocalTime(auditEntry.Occurred)

                        If Err.Number <> 0 Then
                            ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteReportCategory", "WriteSiteVisitedAuditInfoIntoDB() - Get Time", Err.Number & vbTab & Err.Description & vbTab & web.Url)
                        End If

                        Dim userId As String

                        userId = CStr(auditEntry.UserId)
                        ' The numeric user ID of the entry is passed as a string and resolved
                        ' against the site users collection for the Performed By column.
                        userName = SharePointHelper.GetUserById(siteUsers, userId)
                        reportRow("Performed By") = userName

                        Err.Clear()

                        _reportTable.Rows.Add(reportRow)

                        If reportRow IsNot Nothing Then
                            reportRow = Nothing
                        End If

                        ' Calling Update after each row sends the new row to the database at once,
                        ' so rows written earlier survive a later failure or a cancel.
                        _dataAdapter.Update(_reportTable)

                    Catch updateEx As Exception
                        Pelvera.Office.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteReportCategory", "WriteSiteVisitedAuditInfoIntoDB() - Update Recordset", updateEx.Message & vbTab & web.Url)
                    End Try
                Next

                siteUsers = Nothing
            End If
        Catch ex As Exception
            Pelvera.Office.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteReportCategory", "WriteSiteVisitedAuditInfoIntoDB()", ex.Message & vbTab & web.Url)
        End Try

    End Sub

    ''' <summary>
    ''' Counts every entry in _processedCount, but adds a row and updates progress only for entries
    ''' whose item type is Site or Web. Under On Error Resume Next, a failing column step is skipped
    ''' and the row is still added with the columns that did succeed.
    ''' </summary>
    Public Sub WriteSiteDeletedSitesAuditInfoIntoDB2(ByVal web As SPWeb, ByVal auditEntries As SPAuditEntryCollection)
        On Error Resume Next

        Dim auditEntry As SPAuditEntry
        Dim userName As String

        Err.Clear()

        Dim siteUsers As SPUserCollection = web.SiteUsers

        If Err.Number <> 0 Then
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteReportCategory", "WriteSiteDeletedSitesAuditInfoIntoDB() - Get User Name", Err.Number & vbTab & Err.Description & vbTab & web.Url)
        End If

        If web IsNot Nothing Then

            For Each auditEntry In auditEntries

                If ShouldCancel() Then
                    Exit Sub
                End If

                _processedCount = _processedCount + 1

                ' Only whole site collection or web deletions qualify; any other item type is
                ' counted and then skipped.
                If auditEntry.ItemType = SPAuditItemType.Site Or auditEntry.ItemType = SPAuditItemType.Web Then

                    Me.UpdateProgressStatus2("Retrieving audit details for '" & auditEntry.DocLocation & "' in '" & web.Title & "'", CInt((_processedCount / _totalCount) * 100))

                    Dim reportRow As DataRow

                    reportRow = _reportTable.NewRow

                    reportRow("Web URL") = web.Url
                    reportRow("Web Title") = web.Title
                    reportRow("Deleted Site") = auditEntry.DocLocation

                    ' Clearing here means the check below logs only a failure of the time
                    ' conversion.
                    Err.Clear()

                    reportRow("Occurred") = web.RegionalSettings.TimeZone.UTCToLocalTime(auditEntry.Occurred)

                    If Err.Number <> 0 Then
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteReportCategory", "WriteSiteDeletedSitesAuditInfoIntoDB() - Get Time", Err.Number & vbTab & Err.Description & vbTab & web.Url)
                    End If

                    Dim userId As String

                    userId = CStr(auditEntry.UserId)
                    userName = SharePointHelper.GetUserById(siteUsers, userId)
                    reportRow("Performed By") = userName

                    ' Cleared before adding the row, so the check after Update reports only an add
                    ' or save failure.
                    Err.Clear()

                    _reportTable.Rows.Add(reportRow)

                    If reportRow IsNot Nothing Then
                        reportRow = Nothing
                    End If

                    _dataAdapter.Update(_reportTable)

                    If Err.Number <> 0 Then
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteReportCategory", "WriteSiteDeletedSitesAuditInfoIntoDB() - Update Recordset", Err.Number & vbTab & Err.Description & vbTab & web.Url)
                    End If
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Works like the deleted sites writer, but keeps only entries whose item type is List and
    ''' writes the location into the Deleted List column. Skipped entries still count toward
    ''' progress.
    ''' </summary>
    Public Sub WriteSiteDeletedListsAuditInfoIntoDB2(ByVal web As SPWeb, ByVal auditEntries As SPAuditEntryCollection)
        On Error Resume Next

        Dim auditEntry As SPAuditEntry
        Dim userName As String

        Err.Clear()

        Dim siteUsers As SPUserCollection = web.SiteUsers

        If Err.Number <> 0 Then
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteReportCategory", "WriteSiteDeletedListsAuditInfoIntoDB() - Get User Name", Err.Number & vbTab & Err.Description & vbTab & web.Url)
        End If

        If web IsNot Nothing Then

            For Each auditEntry In auditEntries

                If ShouldCancel() Then
                    Exit Sub
                End If

                _processedCount = _processedCount + 1

                ' Entries with any other item type are counted but produce no row.
                If auditEntry.ItemType = SPAuditItemType.List Then

                    Me.UpdateProgressStatus2("Retrieving audit details for '" & auditEntry.DocLocation & "' in '" & web.Title & "'", CInt((_processedCount / _totalCount) * 100))

                    Dim reportRow As DataRow

                    reportRow = _reportTable.NewRow

                    reportRow("Web URL") = web.Url
                    reportRow("Web Title") = web.Title
                    reportRow("Deleted List") = auditEntry.DocLocation

                    Err.Clear()

                    reportRow("Occurred") = web.RegionalSettings.TimeZone.UTCToLocalTime(auditEntry.Occurred)

                    If Err.Number <> 0 Then
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteReportCategory", "WriteSiteDeletedListsAuditInfoIntoDB() - Get Time", Err.Number & vbTab & Err.Description & vbTab & web.Url)
                    End If

                    Dim userId As String

                    userId = CStr(auditEntry.UserId)
                    userName = SharePointHelper.GetUserById(siteUsers, userId)
                    reportRow("Performed By") = userName

                    Err.Clear()

                    _reportTable.Rows.Add(reportRow)

                    If reportRow IsNot Nothing Then
                        reportRow = Nothing
                    End If

                    _dataAdapter.Update(_reportTable)

                    If Err.Number <> 0 Then
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteReportCategory", "WriteSiteDeletedListsAuditInfoIntoDB() - Update Recordset", Err.Number & vbTab & Err.Description & vbTab & web.Url)
                    End If
                End If
            Next

        End If

    End Sub

    ''' <summary>
    ''' Parses each entry's EventData by splitting on ';'. The first part, with its "query=" prefix
    ''' and double quotes removed, becomes Query. The second part, with its "constraint=" prefix and
    ''' single quotes removed, becomes Search Scope. For example, query="budget";constraint='All
    ''' Sites' gives Query budget and Search Scope All Sites.
    ''' </summary>
    Public Sub WriteSiteSearchAuditInfoIntoDB2(ByVal web As SPWeb, ByVal auditEntries As SPAuditEntryCollection)
        On Error Resume Next

        Dim auditEntry As SPAuditEntry
        Dim searchQuery As String
        Dim eventParts() As String = Nothing
        searchQuery = ""
        Dim searchScope As String = ""

        Err.Clear()

        Dim userName As String
        Dim siteUsers As SPUserCollection = web.SiteUsers

        If Err.Number <> 0 Then
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteReportCategory", "WriteSiteSearchAuditInfoIntoDB() - Get User Name", Err.Number & vbTab & Err.Description & vbTab & web.Url)
        End If

        If web IsNot Nothing Then

            For Each auditEntry In auditEntries

                If ShouldCancel() Then
                    Exit Sub
                End If

                _processedCount = _processedCount + 1

                ' Unlike the deleted sites and deleted lists writers, progress is updated for
                ' every entry, before the EventData check.
                Me.UpdateProgressStatus2("Retrieving search audit details in '" & web.Title & "'", CInt((_processedCount / _totalCount) * 100))

                ' An entry with no EventData produces no row, but it still counts toward progress.
                If auditEntry.EventData IsNot Nothing Then

                    eventParts = Split(auditEntry.EventData, ";")

                    If eventParts IsNot Nothing Then

                        searchQuery = eventParts(0).Replace("query=", "")
                        searchQuery = searchQuery.Replace("""", "")

                        searchScope = eventParts(1).Replace("constraint=", "")
                        searchScope = searchScope.Replace("'", "")

                    End If

                    Dim reportRow As DataRow

                    reportRow = _reportTable.NewRow


                    reportRow("Web URL") = web.Url
                    reportRow("Web Title") = web.Title
                    reportRow("Query") = searchQuery
                    reportRow("Search Scope") = searchScope

                    Err.Clear()


                    reportRow("Occurred") = web.RegionalSettings.TimeZone.UTCToLocalTime(auditEntry.Occurred)

                    If Err.Number <> 0 Then
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteReportCategory", "WriteSiteSearchAuditInfoIntoDB() - Get Time", Err.Number & vbTab & Err.Description & vbTab & web.Url)
                    End If

                    Dim userId As String

                    userId = CStr(auditEntry.UserId)
                    userName = SharePointHelper.GetUserById(siteUsers, userId)
                    reportRow("Performed By") = userName

                    ' Cleared before adding the row, so the check after Update logs only a failure
                    ' to add or save the row.
                    Err.Clear()

                    _reportTable.Rows.Add(reportRow)

                    If reportRow IsNot Nothing Then
                        reportRow = Nothing
                    End If

                    _dataAdapter.Update(_reportTable)

                    If Err.Number <> 0 Then
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteReportCategory", "WriteSiteSearchAuditInfoIntoDB() - Update Recordset", Err.Number & vbTab & Err.Description & vbTab & web.Url)
                    End If

                    ' Resetting these values for each entry keeps one entry's query and scope from
                    ' carrying into the next row if parsing that row's data is skipped.
                    eventParts = Nothing
                    searchQuery = ""
                    searchScope = ""

                End If

            Next

        End If


    End Sub

End Class
