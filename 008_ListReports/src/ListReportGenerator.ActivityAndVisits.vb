' Collects list-level report data from SharePoint into _reportTable and saves each new row through
' _reportAdapter as soon as it is added. For activity reports, ProcessWebLists builds user lookups
' from the web's site users and picks either _currentList or every list that passes the template
' filter. For each chosen list, WriteListActivity gets a list-scoped change query from
' BuildChangeQueryFromDays, pages through the change log and records the first and last change in
' the date window. WriteListVisitInfo turns the request held in RequestRecord into one visit row
' for _currentWeb and _currentList. GenerateReport drives visit collection and finishes with
' UpdateVisitCounts. Most methods log an error and resume at the next statement, so a failing step
' can leave a row only partly filled instead of stopping the run.
Imports System.Data.SqlClient
Imports Microsoft.SharePoint
Imports Microsoft.SharePoint.Administration
Imports System.Web
Imports System.IO
Imports Pelvera.Office.Application.Logging


Partial Public Class ListReportGenerator

    Inherits ReportBase

#Region "ProcessWebLists"

    ''' <summary>
    ''' Builds two lookups from web.SiteUsers, display name to login name and user ID to login name.
    ''' It then writes activity for _currentList when _reportScope is 3, or for each list of the web
    ''' otherwise.
    ''' </summary>
    Private Sub ProcessWebLists(ByVal web As SPWeb, ByVal kind As ChangeKind)
        ' With Resume Next, a failure is logged together with the web URL and the loop goes on, so
        ' one bad list does not stop the others.
        On Error GoTo ErrorHandler
        Dim hshUserNames As New Hashtable()
        Dim hshUserIds As New Hashtable()

        For Each objSpUser As SPUser In web.SiteUsers
            ' Hashtable.Add throws on a duplicate key, so the Contains checks keep the first user
            ' seen for each name or ID.
            If Not hshUserNames.Contains(objSpUser.Name) Then
                hshUserNames.Add(objSpUser.Name, objSpUser.LoginName)
            End If
            If Not hshUserIds.Contains(objSpUser.ID) Then
                hshUserIds.Add(objSpUser.ID, objSpUser.LoginName)
            End If
        Next

        If _reportScope = 3 Then
            ' For example, with BaseProgress 2 and TotalWork 10, Progress is (3 * 100) / 10 = 30.
            Progress = CInt(((BaseProgress + 1) * 100) / TotalWork)
            WriteListActivity(_currentList, hshUserNames, hshUserIds)
        Else
            Dim iCount As Integer = 0
            Dim lstCount As Integer = web.Lists.Count
            For Each objSPList As SPList In web.Lists
                Dim bCheckList As Boolean = True
                ' Cancellation is checked before each list; returning here skips the remaining
                ' lists.
                If NeedToCancelReportDataCollection2() Then
                    Return
                End If
                iCount += 1
                ' "/" is floating-point division, so progress moves within the current unit of
                ' work. For example, BaseProgress 1, list 5 of 20 and TotalWork 4 give (1.25 *
                ' 100) / 4 = 31.25, which CInt turns into 31.
                Progress = CInt(((BaseProgress + (iCount / lstCount)) * 100) / TotalWork)
                ' "All" turns template filtering off; any other value must name list templates,
                ' which IsTrackedListTemplate checks.
                If Not _listFilter = "All" Then
                    bCheckList = IsTrackedListTemplate(web, objSPList)
                End If
                If bCheckList Then
                    WriteListActivity(objSPList, hshUserNames, hshUserIds)
                End If
            Next
        End If
        hshUserNames = Nothing
        hshUserIds = Nothing

        Exit Sub
ErrorHandler:
        ErrorLog.ActiveErrorLogWriter.WriteToLog("ListReportCategory", "GetListActivityInformation()", Err.Number & vbTab & Err.Description & vbTab & web.Url)
        Resume Next
    End Sub

#End Region

#Region "WriteListActivity"

    ''' <summary>
    ''' Adds exactly one row per list: web and list identity plus the dates and details of the first
    ''' and last change in the window. If no changes are found, the row is still added with only the
    ''' four identity columns filled.
    ''' </summary>
    Private Sub WriteListActivity(ByVal objList As SPList, ByVal hshUserNames As Hashtable, ByVal hshUserIds As Hashtable)
        Dim spchqStartToken As SPChangeToken = Nothing
        Dim spchqEndToken As SPChangeToken = Nothing
        Dim spchgcollFirstChange As SPChangeCollection = Nothing
        Dim spchqQuery As SPChangeQuery = Nothing
        Dim objFirstChange As SPChange
        Dim objLastChange As SPChange
        Dim strTransactionName As String = ""
        Dim strItemName As String = ""
        Dim dtTable As New DataTable()
        Dim strChangedBy As String = ""
        Dim strItemUrl As String = ""
        Dim strEmail As String = ""
        Dim iLoopCount As Integer = 0
        On Error GoTo ErrorHandler
        objFirstChange = Nothing
        objLastChange = Nothing

        Dim dr As Data.DataRow
        iLoopCount = 0
        If _reportScope = 3 Then
            ReportProgress("Retrieving " & _reportName & " information for '" & _currentList.Title & "'", Progress)
        Else
            ReportProgress("Retrieving " & _reportName & " information for '" & objList.ParentWeb.Title & "'", Progress)
        End If

        ' Session.SetWorking(False) is called only when the run has a task name.
        If Not String.IsNullOrEmpty(_taskName) Then
            Session.SetWorking(False)
        End If

        ' The tokens and the query are filled ByRef. With AnyModification the query is scoped to
        ' this list, or to _currentList when _reportScope is 3.
        BuildChangeQueryFromDays(objList.ParentWeb, ChangeKind.AnyModification, spchqStartToken, spchqEndToken, spchqQuery, objList)

        dr = _reportTable.NewRow
        dr("web URL") = objList.ParentWeb.Url
        dr("web Title") = objList.ParentWeb.Title
        dr("list URL") = objList.RootFolder.ServerRelativeUrl
        dr("list name") = objList.Title

        ' GetChanges returns one batch of changes in change-log order, so item 0 of the first
        ' batch is the earliest change in the window.
        spchgcollFirstChange = objList.GetChanges(spchqQuery)

        ' "And" does not short-circuit, so Count is read even if the collection is Nothing; an
        ' error there goes to the handler, which resumes.
        If Not spchgcollFirstChange Is Nothing And spchgcollFirstChange.Count > 0 Then
            iLoopCount += spchgcollFirstChange.Count
            objFirstChange = spchgcollFirstChange.Item(0)
            ' A single change is both the first and the last activity.
            If spchgcollFirstChange.Count = 1 Then
                objLastChange = objFirstChange
            Else
                ' A batch of 1000 or more is treated as possibly cut short: ChangeTokenStart moves
                ' to the batch's LastChangeToken and the query runs again until a smaller batch
                ' comes back. For example, 2500 changes arrive as 1000, 1000 and 500, and the last
                ' change is item 499 of the third batch. If the final fetch returns none,
                ' objLastChange keeps the last item of the previous batch.
                While spchgcollFirstChange.Count >= 1000
                    objLastChange = spchgcollFirstChange.Item(spchgcollFirstChange.Count - 1)
                    spchqQuery.ChangeTokenStart = spchgcollFirstChange.LastChangeToken
                    spchgcollFirstChange = Nothing
                    iLoopCount = 0
                    spchgcollFirstChange = objList.GetChanges(spchqQuery)
                    iLoopCount = spchgcollFirstChange.Count
                End While
                If iLoopCount > 0 Then
                    objLastChange = spchgcollFirstChange.Item(iLoopCount - 1)
                End If
            End If
            If Not objFirstChange Is Nothing Then
                dr("First Activity Date") = objFirstChange.Time.ToLocalTime()
                ' A deleted item can no longer be resolved, so for a Delete change only the date
                ' is recorded.
                If Not objFirstChange.ChangeType = SPChangeType.Delete Then
                    ' GetChangeDetails fills the four strings ByRef. Each is written below only
                    ' when it is non-empty, so its column otherwise keeps the new row's default.
                    SharePointHelper.GetChangeDetails(objList.ParentWeb, objFirstChange, objList, strTransactionName, strItemUrl, strChangedBy, strItemName)
                    If Not String.IsNullOrEmpty(strItemName) Then
                        dr("First Activity - Transaction") = strItemName
                    End If
                    If Not String.IsNullOrEmpty(strTransactionName) Then
                        dr("First Activity - Item Name") = strTransactionName
                    End If
                    If Not String.IsNullOrEmpty(strItemUrl) Then
                        dr("First Activity - Item Url") = strItemUrl
                    End If
                    If Not String.IsNullOrEmpty(strChangedBy) Then
                        ' When the changed-by value matches a site user's display name, it is
                        ' replaced by that user's login name; otherwise it is kept as is.
                        If hshUserNames.ContainsKey(strChangedBy) Then
                            strChangedBy = hshUserNames(strChangedBy)
                        End If
                        dr("First Activity - User Name") = strChangedBy
                    End If
                End If

            End If

            ' When the last change is the first change, the strings looked up for it are kept,
            ' so the last-activity columns repeat the first-activity values without a second
            ' lookup.
            If Not objLastChange Is objFirstChange Then
                ' The strings are cleared so that values from the first change cannot appear in
                ' the last-activity columns when the last change is a delete or yields nothing.
                strTransactionName = ""
                strItemUrl = ""
                strChangedBy = ""
                strItemName = ""
                If Not objLastChange Is Nothing Then
                    If Not objLastChange.ChangeType = SPChangeType.Delete Then
                        SharePointHelper.GetChangeDetails(objList.ParentWeb, objLastChange, objList, strTransactionName, strItemUrl, strChangedBy, strItemName)
                    End If
                End If
            End If
            ' The date is recorded for the last change even when it is a Delete.
            dr("Last Activity Date") = objLastChange.Time.ToLocalTime()
            If Not String.IsNullOrEmpty(strItemName) Then
                dr("Last Activity - Transaction") = strItemName
            End If
            If Not String.IsNullOrEmpty(strTransactionName) Then
                dr("Last Activity - Item Name") = strTransactionName
            End If
            If Not String.IsNullOrEmpty(strItemUrl) Then
                dr("Last Activity - Item Url") = strItemUrl
            End If
            If Not String.IsNullOrEmpty(strChangedBy) Then
                If hshUserNames.ContainsKey(strChangedBy) Then
                    strChangedBy = hshUserNames(strChangedBy)
                End If
                dr("Last Activity - User Name") = strChangedBy
            End If
            objFirstChange = Nothing
            objLastChange = Nothing
            spchgcollFirstChange = Nothing
        End If
        ' Adding and then updating for each list saves rows one at a time as the run goes on, not
        ' in one batch at the end.
        _reportTable.Rows.Add(dr)
        _reportAdapter.Update(_reportTable)
        dr = Nothing
        Exit Sub
ErrorHandler:
        ' After an error, Resume Next carries on, so the row can still be added with only some
        ' columns filled.
        ErrorLog.ActiveErrorLogWriter.WriteToLog("ListReportCategory", "GetFirstAndLastActivity()", Err.Number & vbTab & Err.Description)
        Resume Next
    End Sub

#End Region

#Region "BuildChangeQuery"

    ''' <summary>
    ''' Works like BuildChangeQueryFromDays except for the earliest boundary dtTo, which here is one
    ''' day after spFirstDateTime with that value's time of day kept.
    ''' </summary>
    Private Sub BuildChangeQuery(ByVal objWeb As SPWeb, ByVal iOption As ChangeKind, ByRef spStartToken As SPChangeToken, ByRef spEndToken As SPChangeToken, ByRef spQuery As SPChangeQuery, Optional ByVal objSPList As SPList = Nothing)
        Dim dtFirstSevenDaysSiteActivityDate As DateTime
        Dim spFirstDateTime As DateTime
        On Error GoTo ErrorHandler
        ' This writes the shared flag: when the default end is not in use, the rolling "days back"
        ' mode below is forced.
        If Not ReportSettings.ReportGlobals.IsDefaultEnd Then
            ReportSettings.ReportGlobals.IsSelectedDate = True
        End If
        Dim bIsSite As Boolean = False

        ' The three local values read below get their values from this call, which is keyed by the
        ' web URL.
        ReportSettings.DatabaseHelper.GetLastRunTimeOfChangeLogJob(objWeb.Url, dtFirstSevenDaysSiteActivityDate, bIsSite, True, spFirstDateTime)

        Dim dTimeDiff As Integer = 0
        ' Days() counts only whole days; for example, 10 days and 20 hours gives 10.
        dTimeDiff = (Now.Subtract(spFirstDateTime)).Days()
        Dim dtTempPreviousSelDate As DateTime

        Dim dateStartToken As New DateTime
        Dim dateEndToken As New DateTime
        ' dtTo is the earliest allowed start, and it is also published as ReportStartDate and
        ' ExportStartDate.
        Dim dtTo As DateTime = spFirstDateTime.AddDays(1)
        ReportStartDate = dtTo
        ReportSettings.ReportGlobals.ExportStartDate = dtTo
        ' Two modes follow. In the rolling mode the window runs from some days back until now;
        ' otherwise it uses the fixed default start and end dates.
        If (ReportSettings.ReportGlobals.IsSelectedDate) Then
            ' _daysBack is refreshed from DaysToSubtract only when settings were not loaded and
            ' the default end is in use.
            If Not SettingsLoaded Then
                If (ReportSettings.ReportGlobals.IsDefaultEnd) Then
                    _daysBack = ReportSettings.ReportGlobals.DaysToSubtract
                End If
            End If
            If bIsSite Then
                dateStartToken = objWeb.Created
            Else
                ' Asking for more days than exist is clamped to dtTo. For example, _daysBack 30
                ' with dTimeDiff 10 starts at dtTo, while _daysBack 7 starts at midnight seven
                ' days ago plus the time of day of dtFirstSevenDaysSiteActivityDate.
                If _daysBack > dTimeDiff Then
                    dateStartToken = dtTo
                Else
                    dtTempPreviousSelDate = Now().Date().AddDays(-_daysBack)
                    dateStartToken = dtTempPreviousSelDate.Add(dtFirstSevenDaysSiteActivityDate.TimeOfDay)
                End If
            End If
            dateEndToken = Now
        Else
            If bIsSite Then
                dateStartToken = spFirstDateTime
            Else
                ' In both branches the start is the later of DefaultStartDate and dtTo. When the
                ' dates coincide and DefaultStartDate is not earlier, the time of day of
                ' dtFirstSevenDaysSiteActivityDate is added to it.
                If (dtTo.Date) = (ReportSettings.ReportGlobals.DefaultStartDate) Then
                    If ReportSettings.ReportGlobals.DefaultStartDate < dtTo Then
                        dateStartToken = dtTo
                    Else
                        dateStartToken = ReportSettings.ReportGlobals.DefaultStartDate.Add(dtFirstSevenDaysSiteActivityDate.TimeOfDay)

                    End If
                Else
                    If ReportSettings.ReportGlobals.DefaultStartDate < dtTo Then
                        dateStartToken = dtTo

                    Else
                        dateStartToken = ReportSettings.ReportGlobals.DefaultStartDate

                    End If
                End If
            End If
            dateEndToken = ReportSettings.ReportGlobals.DefaultEndDate
            ' The end is set to 23:59:59 local time on DefaultEndDate, so the whole last day falls
            ' inside the window.
            dateEndToken = New DateTime(dateEndToken.Year, dateEndToken.Month, dateEndToken.Day, 23, 59, 59, DateTimeKind.Local)
        End If


        ' At scope 3 the tokens always target _currentList. Otherwise AnyModification needs
        ' objSPList, and every other kind targets the whole web.
        If _reportScope = 3 Then
            spStartToken = New SPChangeToken(SPChangeCollection.CollectionScope.List, _currentList.ID, dateStartToken)
            spStartToken = New SPChangeToken(SPChangeCollection.CollectionScope.List, _currentList.ID, dateStartToken)
            spEndToken = New SPChangeToken(SPChangeCollection.CollectionScope.List, _currentList.ID, dateEndToken)

        Else
            If iOption = ChangeKind.AnyModification Then
                spStartToken = New SPChangeToken(SPChangeCollection.CollectionScope.List, objSPList.ID, dateStartToken)
                spEndToken = New SPChangeToken(SPChangeCollection.CollectionScope.List, objSPList.ID, dateEndToken)
            Else
                spStartToken = New SPChangeToken(SPChangeCollection.CollectionScope.Web, objWeb.ID, dateStartToken)
                spEndToken = New SPChangeToken(SPChangeCollection.CollectionScope.Web, objWeb.ID, dateEndToken)
            End If
        End If

        ' SPChangeQuery(False, True) accepts all change types but only the object types enabled
        ' next. SPChangeQuery(False, False) accepts only items and the one change type that
        ' matches iOption.
        If iOption = ChangeKind.AnyModification Then
            spQuery = New SPChangeQuery(False, True)
            spQuery.List = True
            spQuery.Item = True
            spQuery.Field = True
            spQuery.ContentType = True
            spQuery.Alert = True
            spQuery.File = True
            spQuery.Folder = True
            spQuery.Group = True
            spQuery.User = True
            spQuery.View = True
            spQuery.ChangeTokenStart = spStartToken
            spQuery.ChangeTokenEnd = spEndToken
        Else
            spQuery = New SPChangeQuery(False, False)
            spQuery.ChangeTokenStart = spStartToken
            spQuery.ChangeTokenEnd = spEndToken
            spQuery.Item = True
            ' A ChangeKind other than these three leaves no change type enabled.
            If iOption = ChangeKind.Created Then
                spQuery.Add = True
            ElseIf iOption = ChangeKind.ItemUpdated Then
                spQuery.Update = True
            ElseIf iOption = ChangeKind.ItemDeleted Then
                spQuery.Delete = True
            End If
        End If
        Exit Sub
ErrorHandler:
        ' The error is logged with the web URL and execution resumes, so the ByRef outputs can be
        ' left as they were.
        ErrorLog.ActiveErrorLogWriter.WriteToLog("ListReportCategory", "()", Err.Number & vbTab & Err.Description & vbTab & objWeb.Url)
        Resume Next
    End Sub

#End Region

#Region "BuildChangeQueryFromDays"

    ''' <summary>
    ''' Computes the date window, turns it into start and end change tokens, and builds the matching
    ''' SPChangeQuery, all returned ByRef.
    ''' </summary>
    Private Sub BuildChangeQueryFromDays(ByVal objWeb As SPWeb, ByVal iOption As ChangeKind, ByRef spStartToken As SPChangeToken, ByRef spEndToken As SPChangeToken, ByRef spQuery As SPChangeQuery, Optional ByVal objSPList As SPList = Nothing)
        Dim dtFirstSevenDaysSiteActivityDate As DateTime
        Dim spFirstDateTime As DateTime
        On Error GoTo ErrorHandler
        If Not ReportSettings.ReportGlobals.IsDefaultEnd Then
            ReportSettings.ReportGlobals.IsSelectedDate = True
        End If
        Dim bIsSite As Boolean = False

        ReportSettings.DatabaseHelper.GetLastRunTimeOfChangeLogJob(objWeb.Url, dtFirstSevenDaysSiteActivityDate, bIsSite, True, spFirstDateTime)

        Dim dTimeDiff As Integer = 0
        dTimeDiff = (Now.Subtract(spFirstDateTime)).Days()
        ' dtTo goes back the same whole number of days as spFirstDateTime, from today's midnight.
        ' For example, 10 days and 20 hours ago gives the date ten days back at the time of day of
        ' dtFirstSevenDaysSiteActivityDate.
        Dim dtTo As DateTime = Now.Date().AddDays(-dTimeDiff)
        dtTo = dtTo.Add(dtFirstSevenDaysSiteActivityDate.TimeOfDay)
        Dim dtTempPreviousSelDate As DateTime

        Dim dateStartToken As New DateTime
        Dim dateEndToken As New DateTime
        ReportStartDate = dtTo
        ReportSettings.ReportGlobals.ExportStartDate = dtTo
        If (ReportSettings.ReportGlobals.IsSelectedDate) Then
            If Not SettingsLoaded Then
                If (ReportSettings.ReportGlobals.IsDefaultEnd) Then
                    _daysBack = ReportSettings.ReportGlobals.DaysToSubtract
                End If
            End If
            If bIsSite Then
                dateStartToken = objWeb.Created
            Else
                If _daysBack > dTimeDiff Then
                    dateStartToken = dtTo
                Else
                    dtTempPreviousSelDate = Now().Date().AddDays(-_daysBack)
                    dateStartToken = dtTempPreviousSelDate.Add(dtFirstSevenDaysSiteActivityDate.TimeOfDay)
                End If
            End If
            dateEndToken = Now
        Else
            If bIsSite Then
                dateStartToken = spFirstDateTime
            Else
                ' The left side reduces to the date part of spFirstDateTime. As in
                ' BuildChangeQuery, the start ends up no earlier than dtTo.
                If (Now.Date().AddDays(-(Now.Date().Subtract(spFirstDateTime.Date).Days))) = ReportSettings.ReportGlobals.DefaultStartDate Then
                    If ReportSettings.ReportGlobals.DefaultStartDate < dtTo Then
                        dateStartToken = dtTo
                    Else
                        dateStartToken = ReportSettings.ReportGlobals.DefaultStartDate.Add(dtFirstSevenDaysSiteActivityDate.TimeOfDay)
                    End If
                Else
                    If ReportSettings.ReportGlobals.DefaultStartDate < dtTo Then
                        dateStartToken = dtTo
                    Else
                        dateStartToken = ReportSettings.ReportGlobals.DefaultStartDate
                    End If
                End If
            End If
            dateEndToken = ReportSettings.ReportGlobals.DefaultEndDate
            ' The end is set to 23:59:59 local time so that the final day is included.
            dateEndToken = New DateTime(dateEndToken.Year, dateEndToken.Month, dateEndToken.Day, 23, 59, 59, DateTimeKind.Local)
        End If

        If _reportScope = 3 Then
            spStartToken = New SPChangeToken(SPChangeCollection.CollectionScope.List, _currentList.ID, dateStartToken)
            spStartToken = New SPChangeToken(SPChangeCollection.CollectionScope.List, _currentList.ID, dateStartToken)
            spEndToken = New SPChangeToken(SPChangeCollection.CollectionScope.List, _currentList.ID, dateEndToken)

        Else
            If iOption = ChangeKind.AnyModification Then
                spStartToken = New SPChangeToken(SPChangeCollection.CollectionScope.List, objSPList.ID, dateStartToken)
                spEndToken = New SPChangeToken(SPChangeCollection.CollectionScope.List, objSPList.ID, dateEndToken)
            Else
                spStartToken = New SPChangeToken(SPChangeCollection.CollectionScope.Web, objWeb.ID, dateStartToken)
                spEndToken = New SPChangeToken(SPChangeCollection.CollectionScope.Web, objWeb.ID, dateEndToken)
            End If
        End If


        ' The object and change types here match BuildChangeQuery, so both methods produce the
        ' same kind of query and differ only in their window.
        If iOption = ChangeKind.AnyModification Then
            spQuery = New SPChangeQuery(False, True)
            spQuery.List = True
            spQuery.Item = True
            spQuery.Field = True
            spQuery.ContentType = True
            spQuery.Alert = True
            spQuery.File = True
            spQuery.Folder = True
            spQuery.Group = True
            spQuery.User = True
            spQuery.View = True
            spQuery.ChangeTokenStart = spStartToken
            spQuery.ChangeTokenEnd = spEndToken
        Else
            spQuery = New SPChangeQuery(False, False)
            spQuery.ChangeTokenStart = spStartToken
            spQuery.ChangeTokenEnd = spEndToken
            spQuery.Item = True
            If iOption = ChangeKind.Created Then
                spQuery.Add = True
            ElseIf iOption = ChangeKind.ItemUpdated Then
                spQuery.Update = True
            ElseIf iOption = ChangeKind.ItemDeleted Then
                spQuery.Delete = True
            End If
        End If
        Exit Sub
ErrorHandler:
        ErrorLog.ActiveErrorLogWriter.WriteToLog("ListReportCategory", "GetStartAndEndTokens()", Err.Number & vbTab & Err.Description & vbTab & objWeb.Url)
        Resume Next
    End Sub

#End Region

#Region "IsTrackedListTemplate"
    ''' <summary>
    ''' _listFilter holds template names separated by "|", for example "Tasks|Links". A list is
    ''' tracked when its BaseTemplate equals the Type of a web list template whose Name exactly
    ''' matches one of those entries.
    ''' </summary>
    Private Function IsTrackedListTemplate(ByVal objWeb As SPWeb, ByVal objList As SPList) As Boolean
        Dim bCheckList As Boolean = False
        Try

            Dim objSPListTemplate As SPListTemplate
            Dim objSPListTemplateCollection As SPListTemplateCollection
            Dim objTemplate As String = ""
            objSPListTemplateCollection = objWeb.ListTemplates
            Dim strTemplate() As String

            If _listFilter.Contains("|") Then
                strTemplate = _listFilter.Split(CType("|", Char))
            Else
                ReDim strTemplate(1)
                strTemplate(0) = _listFilter
            End If

            For Each objSPListTemplate In objSPListTemplateCollection
                For iTempCount As Integer = 0 To strTemplate.Length - 1
                    If objSPListTemplate.Name = strTemplate(iTempCount) Then
                        ' The template Type is stored as text and compared with BaseTemplate
                        ' through VB's implicit conversion.
                        objTemplate = objSPListTemplate.Type
                        If objList.BaseTemplate = objTemplate Then
                            bCheckList = True

                            ' The first match returns True at once; no match, or an exception,
                            ' gives False.
                            Return bCheckList
                        End If
                    End If
                Next
            Next
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ListReportCategory", "CheckListTemplate()", ex.Message & vbTab & objWeb.Url)
        End Try
        Return bCheckList
    End Function

#End Region

#Region "WriteListVisitInfo"

    ''' <summary>
    ''' Builds one visit row from RequestRecord, which must be set before the call, for _currentWeb
    ''' and _currentList.
    ''' </summary>
    Public Sub WriteListVisitInfo(ByVal webApp As SPWebApplication, ByVal dblInDateStart As Object, ByVal dblInDateEnd As Object)
        On Error GoTo ErrorHandler
        If NeedToCancelReportDataCollection2() Then
            Exit Sub
        End If
        Dim drTemp As Data.DataRow = Nothing
        drTemp = _reportTable.NewRow
        Dim sActionValue As String
        Dim strItemName As String = ""
        Dim strItemUrl As String = ""
        Dim dtVisited As DateTime

        ' strItemUrl holds the request path and strItemName the query string; they are joined with
        ' "?" further down.
        If RequestRecord.URIStem IsNot Nothing Then
            strItemUrl = RequestRecord.URIStem.ToString
        End If
        If Not RequestRecord.URIQuery Is Nothing Then
            strItemName = RequestRecord.URIQuery.ToString
        End If
        drTemp("Web URL") = _currentWeb.Url
        drTemp("Web Title") = _currentWeb.Title
        drTemp("List Name") = _currentList.Title
        drTemp("Front-end Web Server") = ReportSettings.ReportGlobals.ServerName

        Dim strItemNameWithoutQueryString As String = ""
        Dim iId As Integer

        Dim strItemUrlTemp As String = ""

        Dim bIsListView As Boolean = False
        ' Query strings that start with RootFolder=, View= or FolderCTID= are treated as list
        ' views and skip the item lookup below. A view without RootFolder is resolved through its
        ' GUID.
        If Not String.IsNullOrEmpty(strItemName) Then
            If strItemName.StartsWith("RootFolder=") Then
                TryResolveRootFolder(strItemName, strItemUrlTemp, strItemNameWithoutQueryString, iId)

                bIsListView = True
            ElseIf strItemName.StartsWith("View=") Or strItemName.StartsWith("FolderCTID=") Then
                If strItemName.Contains("RootFolder=") Then
                    TryResolveRootFolder(strItemName, strItemUrlTemp, strItemNameWithoutQueryString, iId)
                Else
                    Dim gView As Guid
                    Dim strInnerItem As String = ""
                    Dim strViewQuery As String = strItemName
                    ' For example, "FolderCTID=a&View=b&c=d" becomes "View=b&c=d" here, "View=b"
                    ' at the "&" cut, and "b" after Substring(5).
                    If strViewQuery.StartsWith("FolderCTID=") And strViewQuery.Contains("&View=") Then
                        strViewQuery = strViewQuery.Substring(strViewQuery.IndexOf("&View=") + 1)
                    End If
                    If strViewQuery.Contains("&") Then
                        strInnerItem = strViewQuery.Substring(0, strViewQuery.IndexOf("&"))
                    Else
                        strInnerItem = strViewQuery
                    End If
                    strInnerItem = strInnerItem.Substring(5)
                    ' Only lowercase escape forms are replaced, which turns an encoded braced GUID
                    ' into plain GUID text.
                    strInnerItem = strInnerItem.Replace("%7b", "")
                    strInnerItem = strInnerItem.Replace("%7d", "")
                    strInnerItem = strInnerItem.Replace("%2d", "-")

                    gView = New Guid(strInnerItem)
                    ' When the view exists, its Url becomes the item URL; otherwise the raw path
                    ' is used as the fallback below.
                    Dim varview As SPView = _currentList.Views(gView)
                    If varview IsNot Nothing Then
                        strItemUrlTemp = varview.Url
                    End If
                End If

                bIsListView = True
            End If
        End If
        If bIsListView = False Then

            ' Without a query, URL, ID and title are looked up from the decoded path. With a
            ' query, the ID comes from the query, and URL and title are fetched only when the ID
            ' is positive.
            If String.IsNullOrEmpty(strItemName) Then
                strItemUrlTemp = GetItemUrlByUrl(HttpUtility.UrlDecode(CType(SharePointHelper.ReplaceDbNullWithValue(strItemUrl, True), String)))
                iId = GetItemId("", HttpUtility.UrlDecode(CType(SharePointHelper.ReplaceDbNullWithValue(strItemUrl, True), String)))
                strItemNameWithoutQueryString = GetItemTitleByUrl(HttpUtility.UrlDecode(CType(SharePointHelper.ReplaceDbNullWithValue(strItemUrl, True), String)))
            Else
                iId = GetItemId(strItemName, "")
                If iId > 0 Then
                    strItemUrlTemp = GetItemUrlById(strItemName, iId)
                    strItemNameWithoutQueryString = GetItemTitleById(strItemName, iId)
                End If
            End If
        End If

        Dim strItem As String = ""
        ' strItem is the recorded visit URL: the decoded path, plus "?" and the decoded query when
        ' there is one.
        If String.IsNullOrEmpty(strItemName) Then
            strItem = HttpUtility.UrlDecode(CType(SharePointHelper.ReplaceDbNullWithValue(strItemUrl, True), String))
        Else
            strItem = HttpUtility.UrlDecode(CType(SharePointHelper.ReplaceDbNullWithValue(strItemUrl, True), String)) & "?" & HttpUtility.UrlDecode(CType(SharePointHelper.ReplaceDbNullWithValue(strItemName, True), String))
        End If

        ' For a plain AllItems.aspx visit, the first character is dropped here and the leading "/"
        ' is put back further down.
        If String.IsNullOrEmpty(strItemName) And strItem.EndsWith("AllItems.aspx") Then
            strItemUrlTemp = Trim(strItem.Substring(1))
        End If
        ' strItemName starts as "", so StartsWith is safe even without a query.
        If strItemName.StartsWith("SortField=") Then
            strItemUrlTemp = Trim(strItemUrl.Substring(1))
        End If
        If String.IsNullOrEmpty(strItemUrlTemp) Then
            strItemUrlTemp = Trim(strItemUrl)
        End If

        sActionValue = GetPageAction(strItem, strItemName)
        If Not String.IsNullOrEmpty(Trim(strItemUrlTemp)) Then
            ' "+" is turned into a space, a leading "/" is added unless the value is the "<Item
            ' deleted>" marker, and a trailing "/" is removed. For example, "Lists/Tasks/" becomes
            ' "/Lists/Tasks".
            strItemUrlTemp = strItemUrlTemp.Replace("+", " ")
            If Not strItemUrlTemp.StartsWith("/") And Not strItemUrlTemp = "<Item deleted>" Then
                strItemUrlTemp = "/" & strItemUrlTemp
            End If
            If strItemUrlTemp.EndsWith("/") Then
                strItemUrlTemp = strItemUrlTemp.Remove(strItemUrlTemp.Length - 1)
            End If

            drTemp("Item URL") = Trim(strItemUrlTemp)
        End If


        ' An empty name becomes "<Blank>", so the next check always passes and Item Name is always
        ' written.
        If String.IsNullOrEmpty(Trim(strItemNameWithoutQueryString)) Then
            strItemNameWithoutQueryString = "<Blank>"
        End If

        If Not String.IsNullOrEmpty(Trim(strItemNameWithoutQueryString)) Then
            drTemp("Item Name") = Trim(strItemNameWithoutQueryString)
        End If

        ' Item ID is written only for a positive ID on an item that is not marked deleted.
        If iId > 0 Then
            If strItemUrlTemp <> "<Item deleted>" Then
                drTemp("Item ID") = iId
            End If
        End If
        If strItem.EndsWith("/") Then
            strItem = strItem.Remove(strItem.Length - 1)
        End If

        drTemp("Item Visit URL") = strItem
        If Not String.IsNullOrEmpty(sActionValue) Then
            drTemp("Action") = sActionValue
        End If

        drTemp("Visited By") = SharePointHelper.ReplaceDbNullWithValue(RequestRecord.UserName, False)
        ' The visit time is converted to local time and stored as separate short-date and
        ' long-time strings in the current culture's format.
        dtVisited = CDate(SharePointHelper.ReplaceDbNullWithValue(RequestRecord.DateTime.ToLocalTime(), False))
        drTemp("Visited Date") = dtVisited.ToShortDateString()
        drTemp("Visited Time") = dtVisited.ToLongTimeString()
        _reportTable.Rows.Add(drTemp)
        If Not drTemp Is Nothing Then
            drTemp = Nothing
        End If
        ' Each visit row is saved right after it is added.
        _reportAdapter.Update(_reportTable)
        Exit Sub
ErrorHandler:
        ErrorLog.ActiveErrorLogWriter.WriteToLog("ListReportCategory", "WriteListVisitsInfoIntoDb()", Err.Number & vbTab & Err.Description)
        Resume Next
    End Sub

#End Region

#Region "GenerateReport"

    ''' <summary>
    ''' On Error Resume Next skips any failing statement without logging it. At scope 3, the current
    ''' list is handled only when the IIS log directory settings file exists under ConfigPath;
    ''' otherwise every list of _currentWeb is enumerated.
    ''' </summary>
    Public Sub GenerateReport()
        On Error Resume Next
        _totalCount = 0
        _processedCount = 0

        If _reportScope = 3 Then
            _totalCount = 1
            Dim strIISLogFilesDirectory As String = Path.Combine(Path.Combine(ReportSettings.ReportGlobals.ConfigPath, "ARKSPSettings"), ("IISLogFilesDirectory" + ".xml"))
            If System.IO.File.Exists(strIISLogFilesDirectory) Then
                ' These lookups exist only while CollectLastDeletedItems runs and are cleared
                ' straight afterwards.
                UserNames = New Hashtable()
                WebTitles = New Hashtable()
                ListTitles = New Hashtable
                CollectLastDeletedItems()
                UserNames = Nothing
                WebTitles = Nothing
                ListTitles = Nothing
                UpdateVisitCounts()
            End If
        Else
            If _totalCount > 0 Then
                _processedCount += 1
            Else
                _totalCount = 1
            End If
            ReportProgress("Retrieving details for '" & _currentWeb.Title & "'", 0)
            Dim lists As SPListCollection = _currentWeb.Lists
            ' _totalCount is overwritten with the number of lists that match _listFilter before
            ' the lists are enumerated.
            _totalCount = CInt(GetAllListCount2(_currentWeb, _listFilter))
            EnumerateLists2(_currentWeb, lists)
            UpdateVisitCounts()
        End If
    End Sub

#End Region


End Class
