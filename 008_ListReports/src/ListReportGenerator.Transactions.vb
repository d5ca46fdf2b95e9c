' Fills the report table with SharePoint change-log activity. It produces either one row per
' change (FillChangeLogItems) or one row per list showing its first and last change
' (FillListActivity). Both get change rows from GetContentDatabaseData, using a condition built by
' BuildHitsQuery. Both build rows with _reportTable.NewRow and push each added row through
' _reportAdapter.Update. _reportScope steers the walk: 1 descends into subwebs, 3 targets only
' _currentList, and any other value stays on _currentWeb. The list walk shares TotalWork,
' BaseProgress and Progress with ProcessStatus, so CountLists must set TotalWork before
' EnumerateListIds advances BaseProgress.
Imports Microsoft.SharePoint
Imports Pelvera.Office.Application
Imports Pelvera.Office.Application.Logging
Imports System.Data.SqlClient

Partial Public Class ListReportGenerator
    Inherits ReportBase

    ''' <summary>
    ''' Adds one report row per change-log row matching strMode. Each row gets web, item and size
    ''' columns plus the creator, modifier, deleter or performer columns for that mode. Under On
    ''' Error Resume Next a failing statement is skipped and execution carries on, so a row can
    ''' still be added with some columns unset.
    ''' </summary>
    Private Sub FillChangeLogItems(ByVal strMode As ChangeKind)

        On Error Resume Next

        'Variable declaration
        Dim intProgress As Integer
        Dim strEventTimeCondition As String = ""
        Dim dbTable As New DataTable()
        ' Cache filled by ResolveWebUrlAndTitle, keyed by web GUID string with "url|title" values,
        ' so a web resolved once is not opened again during this call.
        Dim oLst_TimeLine As New Hashtable()
        Dim intTotalItems As Integer
        Dim oSPUserCollection As Hashtable
        Dim strWebURL As String
        Dim strWebName As String
        Dim oNewRow As DataRow
        Dim strModifiedBy As String
        Dim strModifiedUserName As String
        Dim intCount As Integer
        Dim strWebid As String
        Dim objProperty As String
        Dim decSize As Decimal
        Dim decSizeTemp As Decimal
        Dim strTransaction As String

        strWebURL = ""
        strWebName = ""
        objProperty = ""
        strWebid = ""
        oSPUserCollection = New Hashtable()
        strModifiedBy = ""
        strModifiedUserName = ""
        intProgress = 0
        intTotalItems = 0
        intCount = 0

        ' Progress stays indeterminate until the query returns and the row count is known; it is
        ' switched back to a percentage after the count is taken.
        ProcessStatus.MarqueeStyle = True

        If strMode = ChangeKind.Created Then
            ProcessStatus.OnProcessStatusUpdate("Retrieving " + _reportName + " information...")
        ElseIf strMode = ChangeKind.ItemUpdated Then
            ProcessStatus.OnProcessStatusUpdate("Retrieving " + _reportName + " information...")
        ElseIf strMode = ChangeKind.ItemDeleted Then
            ProcessStatus.OnProcessStatusUpdate("Retrieving " + _reportName + " information...")
        End If
        ' Maps each site user's display name to their login name. Hashtable.Add raises on a
        ' repeated display name, which Resume Next skips, so the first user with that name wins.
        For Each oResultedSPuser As SPUser In _currentWeb.SiteUsers
            oSPUserCollection.Add(oResultedSPuser.Name, oResultedSPuser.LoginName)
        Next
        ' Only these four modes produce a condition; any other ChangeKind passes an empty
        ' condition to GetContentDatabaseData.
        If strMode = ChangeKind.Created Then
            strEventTimeCondition = BuildHitsQuery(ChangeKind.Created, False)
        ElseIf strMode = ChangeKind.ItemUpdated Then
            strEventTimeCondition = BuildHitsQuery(ChangeKind.ItemUpdated, False)
        ElseIf strMode = ChangeKind.ItemDeleted Then
            strEventTimeCondition = BuildHitsQuery(ChangeKind.ItemDeleted, False)
        ElseIf strMode = ChangeKind.AnyModification Then
            strEventTimeCondition = BuildHitsQuery(ChangeKind.AnyModification, False)
        End If

        ' The number of rows returned drives both the progress denominator and the choice between
        ' filling rows and setting the no-transactions message.
        dbTable = GetContentDatabaseData(_currentWeb, strEventTimeCondition, "")
        intTotalItems = dbTable.Rows.Count
        ProcessStatus.MarqueeStyle = False
        If intTotalItems > 0 Then
            ReportSettings.ReportGlobals.StatusMessage = ""

            For Each oRow As DataRow In dbTable.Rows
                intCount = intCount + 1
                ' Checked before each row, so rows already added and saved stay in the table when
                ' the loop stops.
                If ProcessStatus.IsCancelRequested Then
                    ProcessStatus.CancelProcess()
                    Exit For
                End If

                ' Percentage of rows handled so far: with 8 rows the 3rd gives 37.5, which CType
                ' rounds to the nearest even integer, 38.
                intProgress = CType((intCount * 100) / intTotalItems, Integer)
                ProcessStatus.OnProcessStatusUpdate("Retrieving " + _reportName + " information...", intProgress)

                oNewRow = _reportTable.NewRow()

                ' Scope 1 rows can come from any web, so the URL and title are looked up per row
                ' from SiteId and WebId. A row with an empty WebId keeps the URL and title of the
                ' previous row, because those variables are not reset between rows.
                If _reportScope = 1 Then
                    strWebid = oRow("SiteId").ToString()
                    objProperty = oRow("WebId").ToString()
                    If Not String.IsNullOrEmpty(objProperty) Then
                        'Getting Web Url And Web Title From GUID
                        ResolveWebUrlAndTitle(strWebid, objProperty, oLst_TimeLine, strWebURL, strWebName)
                        objProperty = ""
                        strWebid = ""
                    End If
                Else
                    strWebURL = _currentWeb.Url
                    strWebName = _currentWeb.Title
                End If


                oNewRow("Web URL") = strWebURL
                oNewRow("Web TitLe") = strWebName
                oNewRow("Item URL") = oRow("ItemFullUrl")
                oNewRow("Item Name") = oRow("LeafName")

                ' ModifiedBy holds a display name. When it matches a site user, that user's login
                ' fills the User Name column; otherwise the raw value fills both columns.
                strModifiedBy = CStr(oRow("ModifiedBy"))

                If oSPUserCollection.ContainsKey(strModifiedBy) Then
                    strModifiedUserName = CStr(oSPUserCollection(strModifiedBy))
                Else
                    strModifiedUserName = strModifiedBy
                End If

                ' Each mode writes only its own three columns; ToLocalTime treats the stored
                ' EventTime as UTC.
                If strMode = ChangeKind.Created Then
                    oNewRow("Created By - User Name") = strModifiedUserName
                    oNewRow("Created By - Display Name") = strModifiedBy
                    oNewRow("Created Date") = CDate(oRow("EventTime")).ToLocalTime

                ElseIf strMode = ChangeKind.ItemUpdated Then

                    oNewRow("Modified By - User Name") = strModifiedUserName
                    oNewRow("Modified By - Display Name") = strModifiedBy
                    oNewRow("Modified Date") = CDate(oRow("EventTime")).ToLocalTime
                ElseIf strMode = ChangeKind.ItemDeleted Then
                    oNewRow("Deleted By - User Name") = strModifiedUserName
                    oNewRow("Deleted By - Display Name") = strModifiedBy
                    oNewRow("Deleted Date") = CDate(oRow("EventTime")).ToLocalTime
                ElseIf strMode = ChangeKind.AnyModification Then
                    strTransaction = ""
                    ' Uses the same code-to-label table as GetTransactionName, but an unrecognised
                    ' code is also logged with the item URL before being labelled "Other Events".
                    If oRow("EventType") = "4097" Then
                        strTransaction = "Item Added"
                    ElseIf oRow("EventType") = "8194" Then
                        strTransaction = "Item Modified"
                    ElseIf oRow("EventType") = "16388" Then
                        strTransaction = "Item Deleted"
                    ElseIf oRow("EventType") = "131081" Then
                        strTransaction = "Item Restored"
                    ElseIf oRow("EventType") = "32768" Then
                        strTransaction = "Item Renamed"
                    Else
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("ListReportCategory", "()", New Object() {"ItemFullUrl: " & oRow("ItemFullUrl"), "   EventType: " & oRow("EventType")})
                        strTransaction = "Other Events"
                    End If
                    If Not String.IsNullOrEmpty(strTransaction) Then
                        oNewRow("Transaction") = strTransaction
                    End If
                    oNewRow("Transaction Date") = CDate(oRow("EventTime")).ToLocalTime
                    oNewRow("Performed By - User Name") = strModifiedUserName
                    oNewRow("Performed By - Display Name") = strModifiedBy
                End If
                ' The stored size is divided by 1024*1024 to give megabytes; a missing, zero or
                ' negative size leaves the column empty. Values below 0.0005 would round to 0 at
                ' three places, so they are rounded to four instead: 0.0003 stays 0.0003, while
                ' 0.00004 still becomes 0.
                If Not IsDBNull(oRow("size")) Then
                    decSize = CDec(oRow("size") / (1024 * 1024))
                    If decSize > 0 Then
                        decSizeTemp = decSize
                        decSize = Decimal.Round(decSize, 3)
                        If (decSize = 0) Then
                            decSize = Decimal.Round(decSizeTemp, 4)
                        End If
                        oNewRow("Size (in MB)") = decSize
                    End If
                End If
                _reportTable.Rows.Add(oNewRow)
                ' Update runs after every added row, so rows are pushed one at a time rather than
                ' once after the loop.
                _reportAdapter.Update(_reportTable)

                strModifiedBy = ""
                strModifiedUserName = ""
                oNewRow = Nothing
            Next

        Else

            ' Set only when the query returned no rows; the non-empty path clears it before
            ' filling.
            ReportSettings.ReportGlobals.StatusMessage = "No Transactions were performed for the given days or date range."

        End If

        ' The web cache lives only for this call, so each report run resolves webs afresh.
        oLst_TimeLine.Clear()
        oLst_TimeLine = Nothing

        Exit Sub

L0:
        ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteReportCategory", "GetSPChangeLogItemsInformation", Err.Number & vbTab & Err.Description)
        Resume Next
    End Sub
    ''' <summary>
    ''' Builds the per-list activity report. The change log is read once for all lists, then each
    ''' list's rows are picked out by list ID. Scope 3 produces a single row for _currentList. Other
    ''' scopes first count the lists so per-list progress has a denominator, then let
    ''' EnumerateListIds add one row per list. Errors are skipped silently under On Error Resume
    ''' Next.
    ''' </summary>
    Private Sub FillListActivity(ByVal strMode As ChangeKind)
        On Error Resume Next
        'Variable declaration
        Dim intProgress As Integer
        Dim strCondition As String
        Dim dtFilterDatLoad As DataTable

        strCondition = ""
        dtFilterDatLoad = New DataTable()

        intProgress = 0
        Dim intCount As Integer = 0
        ' These shared counters are also advanced inside EnumerateListIds, so they are reset
        ' before any list is counted.
        TotalWork = 0
        Progress = 0
        BaseProgress = 0
        ProcessStatus.MarqueeStyle = True
        If _reportScope = 3 Then
            ProcessStatus.OnProcessStatusUpdate("Retrieving " + _reportName + " information for " + _currentList.RootFolder.Url)
        Else
            ProcessStatus.OnProcessStatusUpdate("Retrieving " + _reportName + " information for " + _currentWeb.Url)
        End If
        'Setting the condition to retrieve the details from the SharePoint Change Log
        strCondition = BuildHitsQuery(ChangeKind.AnyModification, True)
        dtFilterDatLoad = GetContentDatabaseData(_currentWeb, strCondition, "")

        ' Select is called without a sort order here, so AddListActivityDetails sees the rows in
        ' the order Select returns them. AddListEventTimeRange, by contrast, sorts them by
        ' eventtime.
        If _reportScope = 3 Then
            Dim oNewRow As DataRow
            oNewRow = _reportTable.NewRow()
            oNewRow("web URL") = _currentWeb.Url
            oNewRow("web Title") = _currentWeb.Title
            oNewRow("list URL") = _currentList.RootFolder.Url
            oNewRow("list name") = _currentList.Title.ToString
            Dim drList() As DataRow
            ' The list GUID is quoted in the filter expression. A list with no matching rows still
            ' gets a row holding only its web and list columns.
            drList = dtFilterDatLoad.Select("listid='" & _currentList.ID.ToString & "'")
            Dim intRowCount As Integer = drList.Length
            If intRowCount > 0 Then
                AddListActivityDetails(oNewRow, drList)
            End If
            _reportTable.Rows.Add(oNewRow)
            _reportAdapter.Update(_reportTable)
            oNewRow = Nothing
            drList = Nothing
            ProcessStatus.MarqueeStyle = False
        Else
            Dim intListCount As Integer = 0
            ' Walks the same webs and list filter that the later EnumerateListIds call will visit,
            ' adding into intListCount by reference.
            CountLists(_currentWeb, intListCount)
            ProcessStatus.MarqueeStyle = False


            ' TotalWork must equal the number of lists EnumerateListIds visits with the same
            ' filter and scope, or the percentage drifts. With 4 lists the first update shows 0.
            TotalWork = intListCount
            BaseProgress = 0
            Progress = CInt((BaseProgress * 100) / TotalWork)
            ProcessStatus.OnProcessStatusUpdate("Retrieving " + _reportName + " information for " + _currentWeb.Url, Progress)
            ' bIteratePermission = True selects the row-adding mode, and bList = False keeps
            ' EnumerateListIds from counting.
            EnumerateListIds(_currentWeb, _currentWeb.Lists, "", True, dtFilterDatLoad, False, 0)
        End If


        dtFilterDatLoad = Nothing
        'clear all the variables before process close
        Exit Sub

L0:
        ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteReportCategory", "GetListActivityInformation1", Err.Number & vbTab & Err.Description)
        Resume Next
    End Sub
    ''' <summary>
    ''' Maps a change event-type code string to a label for the Transaction columns. Any other
    ''' value, including an empty string or Nothing, returns "Other Events".
    ''' </summary>
    Private Function GetTransactionName(ByVal strEventType As String) As String
        'enable Error Hnadling
        On Error GoTo L0

        'Variable declaration
        Dim strTypeOfTransaction As String

        strTypeOfTransaction = ""
        If strEventType = "4097" Then
            strTypeOfTransaction = "Item Added"
        ElseIf strEventType = "8194" Then
            strTypeOfTransaction = "Item Modified"
        ElseIf strEventType = "16388" Then
            strTypeOfTransaction = "Item Deleted"
        ElseIf strEventType = "131081" Then
            strTypeOfTransaction = "Item Restored"
        ElseIf strEventType = "32768" Then
            strTypeOfTransaction = "Item Renamed"
        Else
            strTypeOfTransaction = "Other Events"
        End If
        GetTransactionName = strTypeOfTransaction
        Exit Function
' After logging, Resume Next continues at the statement after the failing one.
L0:
        ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteReportCategory", "GetTypeOfTransaction()", Err.Number & vbTab & Err.Description)
        Resume Next
    End Function
    ''' <summary>
    ''' Adds one report row for List, taking its earliest and latest change from dtFilterDatLoad.
    ''' Rows are sorted by eventtime ascending, so AddListActivityDetails finds the earliest at
    ''' index 0 and the latest at the end. Returns without adding a row when cancellation is
    ''' requested.
    ''' </summary>
    Private Sub AddListEventTimeRange(ByVal Web As SPWeb, ByVal List As SPList, ByVal dtFilterDatLoad As DataTable)
        'enable Error Hnadling
        On Error GoTo L0

        'Variable declaration
        Dim intRowCount As Integer = 0
        ' In the unfiltered loop of EnumerateListIds this is the only cancel check. After a cancel
        ' that loop keeps calling here, and each call returns at once.
        If ProcessStatus.IsCancelRequested Then
            ProcessStatus.CancelProcess()
            Exit Sub
        End If

        Dim drList() As DataRow
        drList = dtFilterDatLoad.Select("listid='" & List.ID.ToString & "'", "eventtime asc")
        If Not drList Is Nothing Then
            intRowCount = drList.Length
            Dim oNewRow As DataRow
            oNewRow = _reportTable.NewRow()
            oNewRow("web URL") = Web.Url
            oNewRow("web Title") = Web.Title
            oNewRow("list URL") = List.RootFolder.Url
            oNewRow("list name") = List.Title
            If intRowCount > 0 Then
                AddListActivityDetails(oNewRow, drList)
                ' StatusMessage is overwritten for every list, so after the walk it reflects only
                ' the last list visited.
                ReportSettings.ReportGlobals.StatusMessage = ""
            Else

                ReportSettings.ReportGlobals.StatusMessage = "No Transactions were performed for the given days or date range."
            End If
            _reportTable.Rows.Add(oNewRow)
            _reportAdapter.Update(_reportTable)
            oNewRow = Nothing
            drList = Nothing
            intRowCount = 0
        End If
        Exit Sub
L0:
        ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteReportCategory", "GetMaxAndMinEventTimeOfList", Err.Number & vbTab & Err.Description)
        Resume Next
    End Sub
    ''' <summary>
    ''' Copies item name, URL, time, user and transaction label from the first and last elements of
    ''' drArray into drNewRow. The array order decides which change counts as first and which as
    ''' last. With one element both sets come from it; with none, nothing is written.
    ''' </summary>
    Private Sub AddListActivityDetails(ByRef drNewRow As DataRow, ByRef drArray() As DataRow)
        'enable Error Hnadling
        On Error GoTo L0

        'Variable declaration
        Dim intResultsCount As Integer = 0
        intResultsCount = drArray.Length
        If intResultsCount > 0 Then
            Dim dtTime As DateTime
            Dim strItemName As String = ""
            Dim strItemUrl As String = ""
            Dim strEventType As String = ""
            Dim strModifiedName As String = ""
            Dim strTypeofTranaction As String = ""
            strItemName = CType(drArray(0).Item("ItemName"), String)
            strItemUrl = CType(drArray(0).Item("ItemFullUrl"), String)
            strModifiedName = CType(drArray(0).Item("modifiedby"), String)
            dtTime = CType(drArray(0).Item("eventtime"), DateTime)
            strEventType = CType(drArray(0).Item("eventtype"), String)
            drNewRow("First Activity - Item Name") = strItemName
            drNewRow("First Activity - Item Url") = strItemUrl
            drNewRow("First Activity Date") = dtTime.ToLocalTime
            ' In the first activity, and in the single-element last activity, the user column is
            ' left unset when modifiedby is empty.
            If Not String.IsNullOrEmpty(strModifiedName) Then
                drNewRow("First Activity - User Name") = strModifiedName
            End If
            strTypeofTranaction = GetTransactionName(strEventType)
            drNewRow("First Activity - Transaction") = strTypeofTranaction
            ' With a single change the last activity repeats the first, reusing the values already
            ' converted.
            If intResultsCount = 1 Then
                drNewRow("Last Activity - Item Name") = strItemName
                drNewRow("Last Activity - Item Url") = strItemUrl
                drNewRow("Last Activity Date") = dtTime.ToLocalTime
                If Not String.IsNullOrEmpty(strModifiedName) Then
                    drNewRow("Last Activity - User Name") = strModifiedName
                End If
                drNewRow("Last Activity - Transaction") = strTypeofTranaction
            Else
                Dim strEventTypeTemp As String = ""
                'Last Activity
                drNewRow("Last Activity - Item Name") = drArray(intResultsCount - 1).Item("ItemName")
                drNewRow("Last Activity - Item Url") = drArray(intResultsCount - 1).Item("ItemFullUrl")
                drNewRow("Last Activity Date") = CDate(drArray(intResultsCount - 1).Item("eventtime")).ToLocalTime
                ' Copied without the empty check used for the first activity, so an empty or
                ' DBNull value is written as it stands.
                drNewRow("Last Activity - User Name") = drArray(intResultsCount - 1).Item("modifiedby")
                strEventTypeTemp = CType(drArray(intResultsCount - 1).Item("eventtype"), String)
                strTypeofTranaction = ""
                strTypeofTranaction = GetTransactionName(strEventTypeTemp)
                If Not String.IsNullOrEmpty(strTypeofTranaction) Then
                    drNewRow("Last Activity - Transaction") = strTypeofTranaction
                End If
            End If
        End If
        Exit Sub
' Resume Next returns to the statement after the failing one, so one bad column still leaves the
' rest of the row filled.
L0:
        ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteReportCategory", "AddListActivityDetailsToDataRow", Err.Number & vbTab & Err.Description)
        Resume Next
    End Sub
    ''' <summary>
    ''' Adds to intListCount the number of lists the report will visit. With a filter,
    ''' EnumerateListIds in counting mode supplies the count and handles subwebs itself. With "All",
    ''' each web's Lists.Count is added and, for scope 1, subwebs are counted recursively, each
    ''' disposed after its subtree. For example, a root with 5 lists and subwebs with 3 and 2 gives
    ''' 10.
    ''' </summary>
    Private Sub CountLists(ByVal objWeb As SPWeb, ByRef intListCount As Integer)
        'enable Error Hnadling
        On Error GoTo L0


        If _listFilter <> "All" Then
            EnumerateListIds(objWeb, objWeb.Lists, "", False, Nothing, True, intListCount)
        Else

            intListCount = intListCount + objWeb.Lists.Count
            If _reportScope = 1 Then
                If objWeb.Webs.Count > 0 Then
                    For Each subWeb As SPWeb In objWeb.Webs
                        CountLists(subWeb, intListCount)
                        subWeb.Dispose()
                    Next
                End If
            End If
        End If

        Exit Sub
L0:
        ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteReportCategory", "GetListCount", Err.Number & vbTab & Err.Description)
        Resume Next
    End Sub
    ''' <summary>
    ''' Sets strURL and strName for the web strWebGUID in site strsiteID. It caches "url|title" in
    ''' oLst_WebIDS so later rows for the same web skip opening SPSite and SPWeb. If the web cannot
    ''' be opened, nothing is cached and the outputs keep their previous values.
    ''' </summary>
    Private Sub ResolveWebUrlAndTitle(ByVal strsiteID As String, ByVal strWebGUID As String, ByRef oLst_WebIDS As Hashtable, ByRef strURL As String, ByRef strName As String)
        'enable Error Hnadling
        On Error GoTo L0

        'Variable declaration
        Dim strTemp As String = ""
        Dim arrTemp() As String = Nothing
        Dim objWebId As New Guid()
        Dim objSiteId As New Guid()
        Dim webFromGUID As SPWeb = Nothing
        Dim siteFromGUID As SPSite = Nothing
        If Not String.IsNullOrEmpty(strWebGUID) Then
            If Not oLst_WebIDS.ContainsKey(strWebGUID) Then
                objWebId = New Guid(strWebGUID)
                objSiteId = New Guid(strsiteID)
                siteFromGUID = New SPSite(objSiteId)
                webFromGUID = siteFromGUID.OpenWeb(objWebId)
                If Not webFromGUID Is Nothing Then
                    strURL = webFromGUID.Url
                    strName = webFromGUID.Title
                    strTemp = strURL + "|" + strName
                    oLst_WebIDS.Add(strWebGUID, strTemp)
                End If
                strTemp = ""
                objWebId = Nothing
                objSiteId = Nothing
                ' Only the URL and title strings are kept, so both the web and the SPSite created
                ' here are disposed as soon as those are copied.
                If Not webFromGUID Is Nothing Then
                    webFromGUID.Dispose()
                End If
                If Not siteFromGUID Is Nothing Then
                    siteFromGUID.Dispose()
                End If
                webFromGUID = Nothing
                siteFromGUID = Nothing
            Else
                strTemp = CType(oLst_WebIDS(strWebGUID), String)
                ' A limit of 2 splits only at the first "|", so a title containing "|" survives:
                ' "url|A|B" yields URL "url" and title "A|B".
                arrTemp = strTemp.Split(New Char() {CType("|", Char)}, 2)
                If Not arrTemp Is Nothing AndAlso arrTemp.Length > 0 Then
                    strURL = arrTemp(0)
                    strName = arrTemp(1)
                    arrTemp = Nothing
                End If
                strTemp = ""
            End If
            strWebGUID = ""
            strsiteID = ""
        End If
        Exit Sub
L0:
        ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteReportCategory", "GetWebUrlAndTitleFromGUID()", Err.Number & vbTab & Err.Description)
        Resume Next
    End Sub
    ''' <summary>
    ''' Builds an OR chain of ec.WebID comparisons for oSPweb and every web beneath it. For webs
    ''' with IDs A and B it gives "ec.WebID='A' OR ec.WebID='B'". The trailing "OR" left by the last
    ''' clause is removed, and a Nothing web returns an empty string.
    ''' </summary>
    Private Function BuildSiteWebFilter(ByVal oSPweb As SPWeb) As String
        'enable Error Hnadling
        On Error GoTo L0
        'Variable declaration
        Dim strGuid As String = ""
        If Not oSPweb Is Nothing Then
            strGuid = strGuid + " ec.WebID='" + oSPweb.ID.ToString() + "' OR "
            If oSPweb.Webs.Count > 0 Then
                strGuid = GetSubSitesGUID(oSPweb, strGuid)
            End If
            strGuid = Trim(strGuid)
            If strGuid.StartsWith(",") Then
                strGuid.Remove(0, 1)
            End If
            If strGuid.EndsWith("OR") Then
                strGuid = strGuid.Remove(strGuid.Length - 2, 2)
            End If
            oSPweb = Nothing
        End If
        Return strGuid
L0:
        ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteReportCategory", "GetSiteGUIDs()", Err.Number & vbTab & Err.Description)
        Resume Next
    End Function
    ''' <summary>
    ''' Appends an ec.WebID clause for each web below oSPweb in depth-first order, parent before
    ''' children, and returns the extended string. Each clause ends in "OR" with its trailing space
    ''' trimmed; the leading space of the next clause keeps them apart. Each subsite is disposed
    ''' once its subtree is done.
    ''' </summary>
    Private Function GetSubSitesGUID(ByVal oSPweb As SPWeb, ByVal strGuidTemp As String) As String
        'enable Error Hnadling
        Dim spwc As SPWebCollection = Nothing
        Dim subsite As SPWeb
        On Error GoTo L0
        spwc = oSPweb.Webs
        If (Not spwc Is Nothing) Then
            If (spwc.Count > 0) Then
                For Each subsite In spwc
                    If (Not subsite Is Nothing) Then
                        strGuidTemp = strGuidTemp + " ec.WebID='" + subsite.ID.ToString() + "' OR "
                        strGuidTemp = Trim(strGuidTemp)
                        If subsite.Webs.Count > 0 Then
                            strGuidTemp = GetSubSitesGUID(subsite, strGuidTemp)
                        End If
                        subsite.Dispose()
                    End If
                Next
            End If
            spwc = Nothing
        End If
        strGuidTemp = Trim(strGuidTemp)
        GetSubSitesGUID = strGuidTemp
        Exit Function
L0:
        ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteReportCategory", "GetSubSitesGUID()", Err.Number & vbTab & Err.Description)
        Resume Next
    End Function
    ''' <summary>
    ''' Walks the lists of Web, and with scope 1 those of every web below it, in one of three modes
    ''' set by the flags. bList counts matching lists into intTotalCount. bIteratePermission adds a
    ''' report row per list through AddListEventTimeRange while advancing progress. With neither
    ''' flag set, an ec.ListId OR clause is appended to strListId for each list. With "All" as the
    ''' filter, only the row-adding mode does anything.
    ''' </summary>
    Private Sub EnumerateListIds(ByVal Web As SPWeb, ByVal Lists As SPListCollection, ByRef strListId As String, Optional ByVal bIteratePermission As Boolean = False, Optional ByVal dtFilterDatLoad As DataTable = Nothing, Optional ByRef bList As Boolean = False, Optional ByRef intTotalCount As Integer = 0)
        'enable Error Hnadling
        On Error GoTo L0
        'Variable declaration
        Dim List As SPList
        Dim web2 As SPWeb
        Dim ListsColl2 As SPListCollection
        Dim arrSharePointModules() As String
        Dim i As Integer
        Dim oSPListTemplate As SPListTemplate
        Dim oSPListTemplateTypes As SPListTemplateCollection
        Dim strListtype As String

        If Not Web Is Nothing Then
            ' A web whose URL fails ValidateSiteUrl is skipped together with all its subwebs.
            If SharePointHelper.ValidateSiteUrl(Web.Url, SettingsLoaded, False) Then
                If _listFilter <> "All" Then
                    strListtype = ""
                    oSPListTemplateTypes = Web.ListTemplates
                    ' _listFilter holds template names separated by "|". A single name becomes a
                    ' two-element array whose second slot stays Nothing.
                    If _listFilter.Contains("|") Then
                        arrSharePointModules = _listFilter.Split(CType("|", Char))

                    Else
                        ReDim arrSharePointModules(1)
                        arrSharePointModules(0) = _listFilter

                    End If
                    ' Every template of the web is tested against every name, and each match
                    ' rescans all lists. A name repeated in the filter, or two matching templates
                    ' sharing a type, visits the same list again. This happens in counting and
                    ' row-adding alike, so the count and the rows stay in step.
                    For Each oSPListTemplate In oSPListTemplateTypes



                        For i = 0 To arrSharePointModules.Length - 1
                            If (oSPListTemplate.Name = arrSharePointModules(i)) Then
                                ' The template's type, converted to a string, is compared with
                                ' each list's BaseTemplate, so lists are matched by template type
                                ' rather than by name.
                                strListtype = CType(oSPListTemplate.Type, String)
                                For Each List In Lists
                                    ' Exit Sub leaves only this level of recursion; the caller's
                                    ' subweb loop sees the same request and exits in turn.
                                    If ProcessStatus.IsCancelRequested Or _cancelRequested Then
                                        ProcessStatus.CancelProcess()
                                        Exit Sub
                                    ElseIf List.BaseTemplate = strListtype Then

                                        If bList Then
                                            intTotalCount = intTotalCount + 1
                                        ElseIf bIteratePermission Then

                                            ' BaseProgress advances once per visited list against
                                            ' the TotalWork from CountLists; for example, the 3rd
                                            ' of 4 lists shows 75.
                                            BaseProgress = BaseProgress + 1
                                            Progress = CInt((BaseProgress * 100) / TotalWork)
                                            ProcessStatus.OnProcessStatusUpdate("Retrieving " + _reportName + " information ..." + vbCrLf + " Web URL: " + Web.Url + vbCrLf + " List Url: " + List.RootFolder.Url, Progress)
                                            AddListEventTimeRange(Web, List, dtFilterDatLoad)
                                        Else
                                            ' Clauses accumulate through the ByRef strListId, each
                                            ' ending in "OR" with its trailing space trimmed.
                                            strListId = strListId + " ec.ListId='" + List.ID.ToString + "' OR "
                                            strListId = Trim(strListId)
                                        End If

                                    End If
                                Next
                                strListtype = ""
                            End If

                        Next


                    Next
                Else


                    ' Unfiltered, each list is visited once, which matches the Lists.Count that
                    ' CountLists added for this web.
                    If bIteratePermission Then
                        For Each List In Lists

                            BaseProgress = BaseProgress + 1
                            Progress = CInt((BaseProgress * 100) / TotalWork)
                            ProcessStatus.OnProcessStatusUpdate("Retrieving " + _reportName + " information ..." + vbCrLf + " Web URL: " + Web.Url + vbCrLf + " List Url: " + List.RootFolder.Url, Progress)
                            AddListEventTimeRange(Web, List, dtFilterDatLoad)
                        Next
                    End If

                End If
                ' The same mode flags are passed down the recursion. intTotalCount and strListId
                ' are ByRef, so counts and clauses accumulate across the whole subtree.
                If _reportScope = 1 Then

                    For Each web2 In Web.Webs
                        If ProcessStatus.IsCancelRequested Or _cancelRequested Then
                            ProcessStatus.CancelProcess()
                            Exit Sub
                        Else
                            ListsColl2 = web2.Lists
                            If bList Then
                                EnumerateListIds(web2, ListsColl2, "", False, Nothing, True, intTotalCount)
                            ElseIf bIteratePermission Then
                                EnumerateListIds(web2, ListsColl2, "", True, dtFilterDatLoad, False)
                            Else
                                EnumerateListIds(web2, ListsColl2, strListId)
                            End If
                            ' Each subweb is closed and disposed after its subtree is done, and
                            ' GC.Collect runs once per subweb.
                            If Not web2 Is Nothing Then
                                web2.Close()
                                web2.Dispose()
                                web2 = Nothing
                            End If
                            GC.Collect()
                        End If
                    Next
                End If
            End If


        End If

        Exit Sub
L0:
        ' Web.Url is added to the log entry so the failing web can be identified.
        ErrorLog.ActiveErrorLogWriter.WriteToLog("ListReportCategory", "EnumerateListIDs()", Err.Number & vbTab & Err.Description & vbTab & Web.Url)
        Resume Next
    End Sub
End Class
