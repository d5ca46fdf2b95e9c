' Builds rows of a SharePoint site report: logon rows for request URLs that fall under a list of a
' web, one first-and-last-activity row per web taken from the change log, and audit entries
' filtered by event type and date range. CollectSiteActivities walks the webs recursively and
' updates progress, calling LoadSiteActivities for each web. That method builds user lookup tables
' and passes them to GetFirstAndLastActivity2, which gets its change query from
' GetStartAndEndTokens2. Each finished row is added to the shared _reportTable and written out at
' once with _dataAdapter.Update. GetSiteAuditDetails2 opens the root web of _siteUrl and hands it
' to GetAuditInformationFromWeb2. Most methods log failures through ErrorLog and carry on instead
' of throwing.
Imports Microsoft.SharePoint
Imports Pelvera.Office.Application.Logging
Partial Public Class SiteReportGenerator
    Inherits ReportBase

    ''' <summary>
    ''' Progress percentage shared between CollectSiteActivities, which computes it, and
    ''' GetFirstAndLastActivity2, which reports it; e.g. 5 webs processed of 20 gives CInt(0.25 *
    ''' 100) = 25.
    ''' </summary>
    Private iPercentageCompleted As Integer

    ''' <summary>
    ''' Adds one row when the request URL falls under a list of this web. For scope 2 it repeats
    ''' the check for each accessible subsite.
    ''' </summary>
    Private Sub WriteSiteLogonUsers(ByVal oWeb As SPWeb, ByVal sServerName As String, ByVal sClientIP As String, ByVal sRequestUrl As String, ByVal sUsername As String, ByVal dtLogonDate As Date, ByVal dtLogonTime As Date, ByVal str_Event As String)
        ' With Resume Next in the handler, a failing statement is logged and execution continues
        ' at the following statement, so a row can still be added with some columns left empty.
        On Error GoTo ErrorHandler
        If Not oWeb Is Nothing Then
            ' A web, and with it all of its subsites, is skipped unless
            ' SharePointHelper.ValidateSiteUrl accepts its URL for the current _includeSubsites
            ' setting.
            If SharePointHelper.ValidateSiteUrl(oWeb.Url, _includeSubsites, False) Then
                Dim webCollection As SPWebCollection
                Dim subWeb As SPWeb
                Dim dr As Data.DataRow
                Dim bListFiltered As Boolean
                Dim list As SPList
                bListFiltered = False
                For Each list In oWeb.Lists
                    ' The URL is decoded before a case-sensitive prefix match against each list's
                    ' root folder; e.g. "/sites/a/Shared%20Documents/x.docx" becomes
                    ' "/sites/a/Shared Documents/x.docx" and matches the list at "/sites/a/Shared
                    ' Documents". The first match is enough, so the loop stops there.
                    If System.Web.HttpUtility.UrlDecode(CStr(SharePointHelper.ReplaceDbNullWithValue(sRequestUrl, True))).ToString().StartsWith(list.RootFolder.ServerRelativeUrl) Then
                        bListFiltered = True
                        Exit For
                    End If
                Next
                If bListFiltered = True Then
                    dr = Nothing
                    dr = _reportTable.NewRow
                    dr("Web URL") = oWeb.Url
                    dr("Web Title") = oWeb.Title
                    If Not IsDBNull(sUsername) Then
                        dr("User name") = sUsername
                    End If
                    If Not IsDBNull(dtLogonDate) Then
                        ' Date and time come from separate parameters and are formatted with the
                        ' current culture's short date and long time patterns.
                        dr("Logon Date") = dtLogonDate.ToShortDateString()
                    End If
                    If Not IsDBNull(dtLogonTime) Then
                        dr("Logon Time") = dtLogonTime.ToLongTimeString()
                    End If
                    If Not IsDBNull(sServerName) Then
                        dr("Front-end Web Server") = sServerName
                    End If

                    If Not IsDBNull(sClientIP) Then
                        dr("Client IP") = sClientIP
                    End If

                    _reportTable.Rows.Add(dr)
                    ' Each row is pushed to the data source as soon as it is added, so rows
                    ' written before a later failure are kept.
                    _dataAdapter.Update(_reportTable)
                    If Not dr Is Nothing Then
                        dr = Nothing
                    End If
                End If
                ' Scope 2 walks into subsites. Scope 1 does not, as ScanSiteLogons already
                ' passes every web of each site collection; any other value reports this web
                ' only.
                If _reportScope = 2 Then
                    webCollection = oWeb.GetSubwebsForCurrentUser
                    For Each subWeb In webCollection
                        ' Every subsite returned for the current user goes through
                        ' CheckSitePermission2 before the same request is checked against its
                        ' lists.
                        CheckSitePermission2(subWeb)
                        WriteSiteLogonUsers(subWeb, sServerName, sClientIP, sRequestUrl, sUsername, dtLogonDate, dtLogonTime, str_Event)
                        ' Each subweb is disposed after its recursive call returns, because SPWeb
                        ' objects hold resources that the collection does not release.
                        subWeb.Dispose()
                    Next
                End If
            End If
        End If
        Exit Sub
ErrorHandler:
        ' Logs the error number, description and web URL; Resume Next then continues after the
        ' failing statement.
        ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteReportCategory", "WriteSiteLogonUsersInformationIntoDB()", CInt(Err.Number) & vbTab & Err.Description & vbTab & oWeb.Url)
        Resume Next
    End Sub

    ''' <summary>
    ''' Opens the site collection at _siteUrl and fills a local table with the list root folders of
    ''' its root web and every web below it.
    ''' </summary>
    Private Sub LoadAllLists()
        Dim oWeb As SPWeb = Nothing
        Dim ht_list As New Collections.Hashtable
        Try
            Using oSite As New SPSite(_siteUrl)
                ' The web from OpenWeb is disposed explicitly; the SPSite itself is disposed by
                ' the Using block.
                oWeb = oSite.OpenWeb
                EnumerateLists3(oWeb, ht_list)
                oWeb.Dispose()
            End Using
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteReportCategory", "GetAllLists()", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Records, for each web that has lists, a pipe-separated string of its list root folder URLs
    ''' keyed by web URL, then recurses through all child webs, not only those the current user can
    ''' reach.
    ''' </summary>
    Private Sub EnumerateLists3(ByVal web As SPWeb, ByRef ht As Collections.Hashtable)
        Dim str As String = ""
        Try
            If web.Lists.Count > 0 Then
                For Each item As SPList In web.Lists
                    ' Each URL is put in front of the string, so the order is reversed; lists
                    ' "/a/L1" then "/a/L2" give "/a/L2|/a/L1|", and the trailing pipe is removed
                    ' next.
                    str = item.RootFolder.ServerRelativeUrl & "|" & str
                Next
                If str.EndsWith("|") Then
                    str = str.Remove(str.LastIndexOf("|"), 1)
                End If
                If Not ht Is Nothing Then
                    ' Hashtable.Add throws on a duplicate key; the Catch then logs it, and the
                    ' child webs of this web are not enumerated.
                    ht.Add(web.Url, str)
                End If
            End If
            ' A web with no lists gets no entry, but its child webs are still visited.
            If web.Webs.Count > 0 Then
                For Each subWeb As SPWeb In web.Webs
                    EnumerateLists3(subWeb, ht)
                    subWeb.Dispose()
                Next
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteReportCategory", "EnumerateLists()", ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Writes the activity row for this web first, then for scope 1 or 2 recurses into each subsite
    ''' the current user can reach, so every level writes its own row before its children.
    ''' </summary>
    Private Sub CollectSiteActivities(ByVal rootWeb As SPWeb)
        On Error GoTo ErrorHandler
        If Not rootWeb Is Nothing Then
            If SharePointHelper.ValidateSiteUrl(rootWeb.Url, _includeSubsites, False) Then
                Dim webCollection As SPWebCollection
                Dim subWeb As SPWeb
                LoadSiteActivities(rootWeb, ReportScope.FirstAndLastActivity)

                If _reportScope = 2 Or _reportScope = 1 Then
                    webCollection = rootWeb.GetSubwebsForCurrentUser
                    For Each subWeb In webCollection
                        ' On cancel the current subweb is disposed and this level returns; each
                        ' caller also checks ShouldCancel before its next subweb, so the whole
                        ' recursion unwinds.
                        If ShouldCancel() Then
                            subWeb.Dispose()
                            Return
                        End If
                        CheckSitePermission2(subWeb)
                        ' A zero total would mean dividing by zero, so the percentage is kept at 0
                        ' and the count is left unchanged.
                        If _totalCount > 0 Then
                            _processedCount = _processedCount + 1
                            iPercentageCompleted = CInt((_processedCount / _totalCount) * 100)
                        Else
                            _processedCount = _processedCount + 0
                            iPercentageCompleted = 0
                        End If
                        If Not String.IsNullOrEmpty(_taskName) Then
                            Progress.SetWorking(False)
                        End If
                        ' The status shows the subsite title, or its URL when the title is empty.
                        Call UpdateProgressStatus2("Retrieving " & ReportName & " information for '" & IIf(CStr(subWeb.Title.ToString()) <> "", subWeb.Title, subWeb.Url) & "'", iPercentageCompleted)
                        CollectSiteActivities(subWeb)
                        subWeb.Dispose()
                    Next
                End If
            End If
        End If
        Exit Sub
ErrorHandler:
        ' Logs with the web URL and resumes after the failing statement, so one failing subsite
        ' does not stop its siblings.
        ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteReportCategory", "WriteSiteActivityInformationIntoDB()", CInt(Err.Number) & vbTab & Err.Description & vbTab & rootWeb.Url)
        Resume Next
    End Sub

    ''' <summary>
    ''' Builds two lookups from the site users, display name to login name and user ID to login
    ''' name, then writes the activity row for the web.
    ''' </summary>
    Private Sub LoadSiteActivities(ByVal web As SPWeb, ByVal activityReportType As ReportScope)
        On Error GoTo ErrorHandler
        Dim htGroups As New Collections.Hashtable
        Dim htUsers As New Collections.Hashtable
        Dim ic As SPUser
        For Each ic In web.SiteUsers
            ' The Contains checks keep Hashtable.Add from throwing when two users share a name;
            ' the first user with that name wins.
            If Not htGroups.Contains(ic.Name) Then
                htGroups.Add(ic.Name, ic.LoginName)
            End If
            If Not htUsers.Contains(ic.ID) Then
                htUsers.Add(ic.ID, ic.LoginName)
            End If
        Next
        ' Inside GetFirstAndLastActivity2, a group id from the change details that equals a user's
        ' display name is replaced by that user's login name; any other value is written
        ' unchanged.
        GetFirstAndLastActivity2(web, htGroups, htUsers)
        htGroups = Nothing
        htUsers = Nothing
        Exit Sub
ErrorHandler:
        ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteReportCategory", "GetSiteActivities()", CInt(Err.Number) & vbTab & Err.Description & vbTab & web.Url)
        Resume Next
    End Sub

    ''' <summary>
    ''' Adds exactly one row per web: URL and title always, and the first and last activity columns
    ''' only when the change query returns changes.
    ''' </summary>
    Private Sub GetFirstAndLastActivity2(ByVal web As SPWeb, ByVal htGroups As Collections.Hashtable, ByVal htUsers As Collections.Hashtable)
        Dim FirstChange As SPChange
        Dim LastChange As SPChange
        Dim changeCount As Integer
        Dim StartToken As SPChangeToken
        Dim EndToken As SPChangeToken
        Dim changeQuery As SPChangeQuery = Nothing
        Dim changeColl As SPChangeCollection = Nothing
        Dim dr As Data.DataRow
        Dim user As String = ""
        Dim group As String = ""
        Dim dt_web As New Data.DataTable
        Dim activity As String = ""
        Dim userId As String = ""
        Dim embeddedUserId As String = ""
        Dim displayTransactionInfo As String = ""
        Dim groupId As String = ""
        On Error GoTo ErrorHandler
        FirstChange = Nothing
        LastChange = Nothing
        changeCount = 0
        StartToken = Nothing
        EndToken = Nothing
        dr = Nothing
        changeCount = 0
        UpdateProgressStatus2("Retrieving " & ReportName & " information for '" & web.Title & "'", iPercentageCompleted)
        GetStartAndEndTokens2(web, ReportScope.FirstAndLastActivity, StartToken, EndToken, changeQuery)
        dr = _reportTable.NewRow()
        dr("web URL") = web.Url
        dr("web Title") = web.Title
        changeColl = web.GetChanges(changeQuery)
        If Not changeColl Is Nothing Then
            If changeColl.Count > 0 Then
                changeCount = changeCount + changeColl.Count
                ' The first change of the first batch is the earliest change in the range.
                FirstChange = changeColl(0)
                If changeColl.Count = 1 Then
                    LastChange = FirstChange
                Else
                    ' The loop treats a batch of exactly 1000 changes as possibly incomplete
                    ' and resumes from that batch's last token. The first batch with fewer
                    ' than 1000 holds the last change, or, when it is empty, the full batch
                    ' before it does.
                    While True
                        If changeColl.Count < 1000 Then
                            If changeCount > 0 Then
                                ' changeCount equals the size of the current batch, so this takes
                                ' its last item; e.g. batches of 1000 then 250 give item 249 of
                                ' the second batch, while 1000 then 0 keep item 999 of the first.
                                LastChange = changeColl(changeCount - 1)
                            End If
                            Exit While
                        End If
                        LastChange = changeColl(changeColl.Count - 1)
                        ' Resuming from the batch's last token returns the changes after it, and
                        ' the end token of the query still bounds the range.
                        changeQuery.ChangeTokenStart = changeColl.LastChangeToken
                        changeColl = Nothing
                        changeCount = 0
                        changeColl = web.GetChanges(changeQuery)
                        changeCount = changeColl.Count
                    End While
                End If
                If Not FirstChange Is Nothing Then
                    ' The change time is UTC and is shown in local time.
                    dr("First Activity Date") = FirstChange.Time.ToLocalTime()
                    ' For a deleted object only the date is written; its user and transaction
                    ' columns stay empty.
                    If FirstChange.ChangeType <> Microsoft.SharePoint.SPChangeType.Delete Then
                        ' The groupId and displayTransactionInfo values are read back after this
                        ' call and used for the row.
                        SharePointHelper.GetChangeDetails(web, FirstChange, Nothing, userId, embeddedUserId, groupId, displayTransactionInfo)
                        If Not String.IsNullOrEmpty(displayTransactionInfo) Then

                            dr("First Activity - Transaction") = displayTransactionInfo
                        End If
                        If Not String.IsNullOrEmpty(groupId) Then
                            If htGroups.ContainsKey(groupId) Then
                                ' The value stored under a display name is the login name, so a
                                ' match shows the login instead.
                                groupId = htGroups.Item(groupId)
                            End If
                            dr("First Activity - User Name") = groupId
                        End If
                    End If
                End If
                ' When the only change is also the last one, the values read for the first change
                ' are reused for the last columns. Otherwise they are cleared first so nothing
                ' from the first change reaches the last columns.
                If Not LastChange Is FirstChange Then
                    userId = ""
                    embeddedUserId = ""
                    groupId = ""
                    displayTransactionInfo = ""
                    If Not LastChange Is Nothing Then
                        SharePointHelper.GetChangeDetails(web, LastChange, Nothing, userId, embeddedUserId, groupId, displayTransactionInfo)
                    End If
                End If
                dr("Last Activity Date") = LastChange.Time.ToLocalTime()
                If Not String.IsNullOrEmpty(displayTransactionInfo) Then
                    dr("Last Activity - Transaction") = displayTransactionInfo
                End If
                If Not String.IsNullOrEmpty(groupId) Then
                    If htGroups.ContainsKey(groupId) Then
                        groupId = htGroups.Item(groupId)
                    End If
                    dr("Last Activity - User Name") = groupId
                End If
                FirstChange = Nothing
                LastChange = Nothing
                changeColl = Nothing
            End If
        End If
        ' The row is added even when no changes were found, so the web still appears with just its
        ' URL and title.
        _reportTable.Rows.Add(dr)
        _dataAdapter.Update(_reportTable)
        dr = Nothing
        Exit Sub
ErrorHandler:
        ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteReportCategory", "GetFirstAndLastActivity()", CInt(Err.Number) & vbTab & Err.Description, web.Url)
        Resume Next
    End Sub

    ''' <summary>
    ''' Works out the time window for the change query and returns start and end tokens plus a query
    ''' covering field, content type, file, group, web and user changes.
    ''' </summary>
    Private Sub GetStartAndEndTokens2(ByVal web As SPWeb, ByVal activityReportType As ReportScope, ByRef startToken As SPChangeToken, ByRef endToken As SPChangeToken, ByRef changeQuery As SPChangeQuery)
        On Error GoTo ErrorHandler
        ' Turning LogFromDateTime on here means the explicit report date range below is used only
        ' when default logon days apply and LogFromDateTime was already off.
        If Not ReportSettings.ReportGlobals.UseDefaultLogonDays Then
            ReportSettings.ReportGlobals.LogFromDateTime = True
        End If
        Dim iDateTimeStart As DateTime
        Dim sServer As DateTime
        Dim bInherit As Boolean = False
        ' Supplies the time of day the change log starts (iDateTimeStart), whether this web
        ' inherits its settings (bInherit) and the reference time sServer.
        Call ReportSettings.DatabaseHelper.GetLastRunTimeOfChangeLogJob(web.Url, iDateTimeStart, bInherit, True, sServer)

        Dim subTract As Integer = 0
        subTract = Now.Subtract(sServer).Days

        ' The earliest log date is today minus the whole days since sServer, at iDateTimeStart's
        ' time of day; e.g. sServer 10 days and 3 hours ago with a 02:00 start gives ten days back
        ' at 02:00.
        Dim firstLogDate As DateTime = Now.Date.AddDays(-subTract)
        firstLogDate = firstLogDate.Add(iDateTimeStart.TimeOfDay)
        ReportSettings.ReportGlobals.FirstLogDate = firstLogDate
        Dim sDateStart As Date
        Dim sDateEnd As Date
        If ReportSettings.ReportGlobals.LogFromDateTime Then
            ' The default logon days replace LogRetentionDays only when subsites are not included.
            If _includeSubsites = False Then
                If ReportSettings.ReportGlobals.UseDefaultLogonDays Then
                    LogRetentionDays = ReportSettings.ReportGlobals.LogonDays
                End If
            End If
            ' An inheriting web is read from its creation; otherwise, e.g. retention 30 with 10
            ' days of log starts at firstLogDate, while retention 7 starts 7 days back at
            ' iDateTimeStart's time.
            If bInherit Then
                sDateStart = web.Created
            ElseIf (LogRetentionDays > subTract) Then
                sDateStart = firstLogDate
            Else
                sDateStart = Now.Date.AddDays(-LogRetentionDays)
                sDateStart = sDateStart.Add(iDateTimeStart.TimeOfDay)
            End If
            sDateEnd = Now
        Else
            If bInherit Then
                sDateStart = sServer
            Else
                ' Compares the report start with midnight of the day of sServer; when they are
                ' equal, that start takes iDateTimeStart's time of day unless it falls before
                ' firstLogDate.
                If Now.Date.AddDays(-Now.Date.Subtract(sServer.Date).Days) = ReportSettings.ReportGlobals.ReportFromDateTime Then
                    If Not ReportSettings.ReportGlobals.ReportFromDateTime < firstLogDate Then
                        sDateStart = ReportSettings.ReportGlobals.ReportFromDateTime.Add(iDateTimeStart.TimeOfDay)
                    Else
                        sDateStart = firstLogDate
                    End If

                Else
                    ' A report start earlier than the log covers is moved forward to firstLogDate.
                    If ReportSettings.ReportGlobals.ReportFromDateTime < firstLogDate Then
                        sDateStart = firstLogDate
                    Else
                        sDateStart = ReportSettings.ReportGlobals.ReportFromDateTime
                    End If
                End If
            End If
            sDateEnd = ReportSettings.ReportGlobals.ReportToDateTime
            ' The end is moved to 23:59:59 so changes during the whole last report day are
            ' included.
            sDateEnd = New Date(sDateEnd.Year, sDateEnd.Month, sDateEnd.Day, 23, 59, 59, DateTimeKind.Local)
        End If
        ' Both tokens are scoped to this web by its ID and carry only a point in time.
        startToken = New SPChangeToken(SPChangeCollection.CollectionScope.Web, web.ID, sDateStart)
        endToken = New SPChangeToken(SPChangeCollection.CollectionScope.Web, web.ID, sDateEnd)
        ' Starts with no object types and all change types, then turns on only the object types
        ' listed below.
        changeQuery = New SPChangeQuery(False, True)
        changeQuery.Field = True
        changeQuery.ContentType = True
        changeQuery.File = True
        changeQuery.Group = True
        changeQuery.Web = True
        changeQuery.User = True
        changeQuery.ChangeTokenStart = startToken
        changeQuery.ChangeTokenEnd = endToken
        Exit Sub
ErrorHandler:
        ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteReportCategory", "GetStartAndEndTokens()", CInt(Err.Number) & vbTab & Err.Description & vbTab & web.Url)
        Resume Next
    End Sub

    ''' <summary>
    ''' Opens the site and its root web, both disposed by the Using block, checks permission and
    ''' collects the audit entries for that web.
    ''' </summary>
    Public Sub GetSiteAuditDetails2()
        UpdateProgressStatus2("Retrieving details for '" & _siteUrl & "'", 0)
        Err.Clear()
        Try
            Using oSite As New SPSite(_siteUrl), oWeb As SPWeb = oSite.OpenWeb
                If Not oWeb Is Nothing Then
                    CheckSitePermission2(oWeb)
                    Call GetAuditInformationFromWeb2(oWeb)
                End If
            End Using
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteReportCategory", "GetSiteAuditDetails() - Open Web", ex.Message, "web url: " & _siteUrl)
        End Try
    End Sub

    Public Sub GetAuditInformationFromWeb2(ByVal oWeb As SPWeb)
        ' Every statement continues after a failure, so each step checks Err.Number, and Err.Clear
        ' runs before the steps whose result must not be judged by an older error.
        On Error Resume Next
        Dim audits As SPAuditEntryCollection
        Dim audit As SPAudit = Nothing
        audits = Nothing
        Dim evtlog As SPAuditEventType = Nothing
        Dim query As SPAuditQuery = Nothing
        UpdateProgressStatus2("Retrieving audit details for '" & _siteUrl & "'", 0)
        Err.Clear()
        Dim sEndDate As Date
        Dim sStartDate As Date
        If ReportSettings.ReportGlobals.LogFromDateTime Then
            If _includeSubsites = False Then
                If ReportSettings.ReportGlobals.UseDefaultLogonDays Then
                    LogRetentionDays = ReportSettings.ReportGlobals.LogonDays
                End If
            End If

            ' The start is the current moment minus the retention days, not aligned to midnight.
            sStartDate = Now.AddDays(-LogRetentionDays)
            sEndDate = Now
        Else
            sStartDate = ReportSettings.ReportGlobals.ReportFromDateTime
            ' One day is added so the whole of the last report day is covered when
            ' ReportToDateTime holds that day at midnight.
            sEndDate = ReportSettings.ReportGlobals.ReportToDateTime.AddDays(1)
        End If
        If Err.Number <> 0 Then
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteReportCategory", "GetAuditInformationFromWeb() - Set Start Date " & LogRetentionDays, CInt(Err.Number) & vbTab & Err.Description & vbTab & _siteUrl)
        End If
        If Not oWeb Is Nothing Then
            If SharePointHelper.ValidateSiteUrl(oWeb.Url, _includeSubsites, False) Then
                Err.Clear()
                audit = oWeb.Audit
                If Err.Number <> 0 Then
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteReportCategory", "GetAuditInformationFromWeb() - Get Audit Info", CInt(Err.Number) & vbTab & Err.Description & vbTab & oWeb.Url)
                Else
                    If Not audit Is Nothing Then
                        ' The permission inheritance report has its own handling; every other
                        ' report name is mapped to an audit event type and queried by date range.
                        If ReportName = "Audit - Permission Inheritance Changed" Then
                            GetPermissionChangedAuditDetails2(oWeb, audit)
                        Else
                            ' The query is built on the site collection of the web.
                            query = New Microsoft.SharePoint.SPAuditQuery(oWeb.Site)
                            If Err.Number <> 0 Then
                                ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteReportCategory", "GetAuditInformationFromWeb() - Get Audit Query ", CInt(Err.Number) & vbTab & Err.Description & vbTab & oWeb.Url)
                            Else
                                If Not query Is Nothing Then
                                    evtlog = SharePointHelper.AuditNameToEventType(ReportName)
                                    query.AddEventRestriction(evtlog)
                                    query.SetRangeStart(sStartDate)
                                    query.SetRangeEnd(sEndDate)
                                    ' Err.Number is not cleared between the four previous
                                    ' statements, so a failure in any of them is caught here.
                                    If Err.Number <> 0 Then
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteReportCategory", "GetAuditInformationFromWeb() - Assign audit Query filter value", CInt(Err.Number) & vbTab & Err.Description & vbTab & oWeb.Url)
                                    Else
                                        Err.Clear()
                                        audits = audit.GetEntries(query)
                                        If Err.Number <> 0 Then
                                            ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteReportCategory", "GetAuditInformationFromWeb() - Get Audit entries", CInt(Err.Number) & vbTab & Err.Description & vbTab & oWeb.Url)
                                        Else
                                            If Not audits Is Nothing Then
                                                ' _totalCount holds the number of audit entries
                                                ' while WriteAuditByCategory writes them.
                                                _totalCount = audits.Count
                                                WriteAuditByCategory(oWeb, audits)
                                            Else
                                                ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteReportCategory", "GetAuditInformationFromWeb() - Audit entries is nothing", CInt(Err.Number) & vbTab & Err.Description & vbTab & oWeb.Url)
                                            End If
                                        End If
                                    End If
                                Else
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteReportCategory", "GetAuditInformationFromWeb() - Audit Query is nothing", CInt(Err.Number) & vbTab & Err.Description & vbTab & oWeb.Url)
                                End If
                            End If
                        End If
                    Else
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteReportCategory", "GetAuditInformationFromWeb() - Audit Info is nothing", CInt(Err.Number) & vbTab & Err.Description & vbTab & oWeb.Url)
                    End If
                End If
            End If
        End If
    End Sub
End Class
