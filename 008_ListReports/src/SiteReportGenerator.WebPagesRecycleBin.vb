' Builds two SharePoint reports row by row into the shared _reportTable: web pages with their web
' parts, and a per-web recycle bin summary. Page data comes from SQL run against every content
' database of the web application (AllDocs for one web's .aspx files, Webparts for stored sizes);
' each page is then opened through the limited web part manager to emit one row per web part. Both
' reports walk subwebs according to _reportScope, advance the shared _processedCount and
' _percentComplete against _totalCount, stop when ShouldCancel returns True and push every added
' row through _dataAdapter.Update at once. Runtime errors are logged and execution resumes at the
' following statement rather than aborting the walk.
Imports Microsoft.SharePoint
Imports System.Data.SqlClient
Imports Pelvera.Office.Application.Logging
Imports Microsoft.SharePoint.Administration
Imports System.Web.UI.WebControls.WebParts

Partial Public Class SiteReportGenerator
    Inherits ReportBase

#Region "Private Methods"

    Private Sub WriteWebPagesInfo(ByVal oWeb As SPWeb)
        ' With Resume Next in the handler, a failure on one page or web part is logged and the
        ' loop carries on with the statement after the one that failed.
        On Error GoTo LogToErrorLog
        '---------------------------------------------------------------
        'function/sub name: WriteSiteWebPagesInfoIntoDB()
        'Objective        :Deals with Populating the DB File information of Items
        '---------------------------------------------------------------
        If oWeb Is Nothing Then
            Exit Sub
        End If

        ' Both checks must pass; a web that fails either is skipped, and so are its subwebs,
        ' because the recursion further down is never reached.
        If Not (SharePointHelper.IsValidWeb2(oWeb.Url) And SharePointHelper.ValidateSiteUrl(oWeb.Url, _includeSubsites, False)) Then
            Exit Sub
        End If

        ' Each visited web counts once, so with _totalCount = 8 the third web gives 3 / 8 * 100 =
        ' 37.5, which CInt rounds to 38; a zero total leaves the percentage at 0 instead of
        ' dividing by zero.
        If _totalCount > 0 Then
            _processedCount = _processedCount + 1
            _percentComplete = CInt(_processedCount / _totalCount * 100)
        Else
            _processedCount = _processedCount + 0
            _percentComplete = 0
        End If

        If Not String.IsNullOrEmpty(_taskName) Then
            Progress.SetWorking(False)
        End If

        UpdateProgressStatus2("Retrieving Web Pages information for '" & IIf(oWeb.Title.ToString <> "", oWeb.Title, oWeb.Url) & "'", _percentComplete)
        Dim oList As SPList = Nothing
        Dim sWpFileName As String = ""
        Dim dsFiles As New DataSet
        Dim dsWebParts As New DataSet
        Dim dtAllWebParts As New DataTable
        Dim sWebURL As String = ""
        Dim sWebPageTitle As String = ""
        ' The page query and the web part query each return one table per content database that
        ' produced rows, so the web part tables are merged into one before lookups by storage key.
        dsFiles = QueryContentDatabases(oWeb, False)
        dsWebParts = QueryContentDatabases(oWeb, True)
        If Not dsWebParts Is Nothing Then
            For Each dtTable As DataTable In dsWebParts.Tables
                dtAllWebParts.Merge(dtTable)
            Next
        End If
        If Not dsFiles Is Nothing = True _
        And dsFiles.Tables.Count > 0 Then
            For Each tblMain As DataTable In dsFiles.Tables
                If Not tblMain Is Nothing = True _
                And tblMain.Rows.Count > 0 Then
                    For Each rwMain As DataRow In tblMain.Rows

                        Dim sWebDirName As String = rwMain("DirName")
                        Dim sWebName As String = ""
                        Dim arrWeb() As String
                        Dim iLoop As Integer
                        Dim drRowInner As DataRow
                        sWebURL = oWeb.Url.Replace("http://", "").Replace("https://", "")
                        Dim arrStringSep As Char() = New Char(0) {}
                        arrStringSep(0) = "/"
                        arrWeb = swebUrl.Split(arrStringSep)
                        sWebURL = ""
                        sWebPageTitle = ""

                        If arrWeb.Length > 1 Then
                            For iLoop = 1 To arrWeb.Length - 1
                                sWebName = sWebName & arrWeb(iLoop) & "/"
                            Next
                            sWebURL = rwMain("DirName") & "/" & rwMain("LeafName")
                            If sWebURL.Contains(sWebName) Then
                                sWebURL = Trim(sWebURL.Replace(sWebName, ""))
                            End If
                        Else
                            ' A root web has no path segments after the host, so the stored
                            ' directory and leaf name are used as they are.
                            sWebURL = rwMain("DirName") & "/" & rwMain("LeafName")
                        End If

                        sWebPageTitle = Trim(rwMain("LeafName").ToString)
                        ' The query keeps only rows whose Extension is 'aspx', so dropping the
                        ' last five characters removes ".aspx" and leaves the page name, e.g.
                        ' "home.aspx" becomes "home".
                        sWebPageTitle = sWebPageTitle.Remove(sWebPageTitle.Length - 5, 5)
                        UpdateProgressStatus2("Retrieving Web Pages information for page '" & sWebURL & "' from '" & IIf(oWeb.Title.ToString <> "", oWeb.Title, oWeb.Url) & "'", _percentComplete)

                        Dim oWpManager As Microsoft.SharePoint.WebPartPages.SPLimitedWebPartManager = Nothing
                        ' Opening the page in shared scope lists the web parts every user sees;
                        ' the relative URL built above is what is passed here.
                        oWpManager = oWeb.GetLimitedWebPartManager(sWebURL, PersonalizationScope.Shared)
                        ' A page without web parts still gets exactly one row, with the web part
                        ' title left as the empty sWpFileName and the total size equal to the page
                        ' size.
                        If oWpManager.WebParts.Count = 0 Then

                            If ShouldCancel() Then Exit Sub

                            drRowInner = _reportTable.NewRow()
                            drRowInner.Item("Web URL") = oWeb.Url
                            drRowInner.Item("Web Title") = oWeb.Title
                            drRowInner.Item("Web Page Title") = sWebPageTitle
                            drRowInner.Item("Web Page Url") = sWebURL
                            drRowInner.Item("Author") = rwMain("SetupPathUser")
                            drRowInner.Item("Created On") = oWeb.RegionalSettings.TimeZone.UTCToLocalTime(rwMain("TimeCreated"))
                            drRowInner.Item("Last Modified") = oWeb.RegionalSettings.TimeZone.UTCToLocalTime(rwMain("TimeLastModified"))
                            ' Bytes become kilobytes rounded to two places and pass through a
                            ' "#.00" string before CDbl, so a Size of 2560 gives 2.5 and 1000
                            ' gives 0.98.
                            drRowInner.Item("Page Size (in KB)") = CDbl(Format(Math.Round((rwMain("Size") / 1024), 2), "#.00"))
                            'label for no webpart
                            drRowInner.Item("Total Size (in KB)") = CDbl(Format(Math.Round((rwMain("Size") / 1024), 2), "#.00"))
                            drRowInner.Item("Web Part Title") = sWpFileName

                            _reportTable.Rows.Add(drRowInner)

                            If Not drRowInner Is Nothing Then
                                drRowInner = Nothing
                            End If
                            ' Each row is written back through the adapter as soon as it is added,
                            ' so rows collected before a cancel or an error are already saved.
                            _dataAdapter.Update(_reportTable)
                        Else

                            ' Pages with web parts produce one row per web part, each repeating
                            ' the page's columns.
                            For Each collWp As Microsoft.SharePoint.WebPartPages.WebPart In oWpManager.WebParts

                                If ShouldCancel() Then Exit Sub

                                drRowInner = _reportTable.NewRow()
                                drRowInner.Item("Web URL") = oWeb.Url
                                drRowInner.Item("Web Title") = oWeb.Title
                                drRowInner.Item("Web Page Title") = sWebPageTitle
                                drRowInner.Item("Web Page Url") = sWebURL
                                drRowInner.Item("Author") = rwMain("SetupPathUser")
                                drRowInner.Item("Created On") = oWeb.RegionalSettings.TimeZone.UTCToLocalTime(rwMain("TimeCreated"))
                                drRowInner.Item("Last Modified") = oWeb.RegionalSettings.TimeZone.UTCToLocalTime(rwMain("TimeLastModified"))
                                drRowInner.Item("Page Size (in KB)") = CDbl(Format(Math.Round((rwMain("Size") / 1024), 2), "#.00"))
                                If Not collWp Is Nothing Then
                                    Dim oStorageKey As Guid
                                    Dim dtSize As DataRow()
                                    Dim nSize As Integer
                                    oStorageKey = collWp.StorageKey
                                    ' The web part's storage key is matched against tp_id in the
                                    ' merged Webparts rows to find its stored size.
                                    dtSize = dtAllWebParts.Select("[tp_id] = '" & oStorageKey.ToString & "'")
                                    nSize = 0
                                    If Not dtSize Is Nothing And dtSize.Length > 0 Then
                                        nSize = dtSize(0)("tp_size")
                                        ' The total is the page bytes plus the first matching web
                                        ' part's tp_size, so 2048 + 1024 bytes gives 3 KB.
                                        drRowInner.Item("Total Size (in KB)") = CDbl(Format(Math.Round((rwMain("Size") + nSize) / 1024, 2), "#.00"))
                                        nSize = 0
                                        dtSize = Nothing
                                    Else
                                        ' Without a match in the content databases the total falls
                                        ' back to the page size alone.
                                        drRowInner.Item("Total Size (in KB)") = CDbl(Format(Math.Round((rwMain("Size") / 1024), 2), "#.00"))
                                    End If
                                    drRowInner.Item("Web Part Title") = collWp.Title.ToString

                                Else
                                    'label for no webpart
                                    drRowInner.Item("Total Size (in KB)") = CDbl(Format(Math.Round((rwMain("Size") / 1024), 2), "#.00"))
                                    drRowInner.Item("Web Part Title") = sWpFileName

                                End If

                                _reportTable.Rows.Add(drRowInner)

                                If Not drRowInner Is Nothing Then
                                    drRowInner = Nothing
                                End If
                                _dataAdapter.Update(_reportTable)
                                collWp.Dispose()
                            Next
                        End If
                        ' Releases the SPWeb the manager holds together with the manager, once per
                        ' page, before the next page row opens a new manager.
                        If Not oWpManager Is Nothing Then
                            oWpManager.Web.Dispose()
                            oWpManager.Dispose()
                        End If

                    Next
                End If
            Next
            dsFiles = Nothing
        End If

        ' The Web Parts Utilization report covers only the web passed in; other reports walking
        ' this path recurse under scope 1 or 2.
        If Not ReportName = "Web Parts Utilization" Then
            If _reportScope = 2 Or _reportScope = 1 Then
                Dim subweb As Microsoft.SharePoint.SPWebCollection
                ' Only subwebs the current user can see are visited; each is permission-checked,
                ' processed by the same method, which also advances progress for it, and disposed
                ' right after.
                subweb = oWeb.GetSubwebsForCurrentUser
                For Each oSubWeb As SPWeb In subweb
                    If ShouldCancel() Then Exit Sub
                    CheckSitePermission2(oSubWeb)
                    WriteWebPagesInfo(oSubWeb)
                    oSubWeb.Dispose()
                Next
                subweb = Nothing
            End If
        End If
        Exit Sub
LogToErrorLog:

        ' The web URL is appended so the log line shows which web failed; Resume Next then
        ' continues after the failing statement.
        ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteReportCategory", "WriteSiteWebPagesInfoIntoDB()", Err.Number & "" & vbTab & "" & Err.Description & "" & vbTab & "" & oWeb.Url & "")
        Resume Next
    End Sub
    ''' <summary>
    ''' Runs one SQL query against every content database of the web's web application and returns a
    ''' DataSet holding one table per database that returned rows; bWebPart chooses between all
    ''' stored web part sizes and the distinct .aspx documents of this web.
    ''' </summary>
    Private Function QueryContentDatabases(ByVal clientContext As SPWeb, Optional ByVal bWebPart As Boolean = False) As DataSet
        Dim sWebGUID As String = ""
        Dim sQuery As String = ""
        Dim dsRecords As New DataSet
        Dim dtRecords As New DataTable
        Dim adptr As SqlDataAdapter = Nothing
        Dim oConnection As SqlConnection = Nothing
        Dim caWebApp As Microsoft.SharePoint.Administration.SPWebApplication = Nothing
        Dim sIterateSelConDirny As String = ""
        Try

            ' The web application is taken from the web's site collection, so every content
            ' database attached to it is queried, not only the one holding this web.
            caWebApp = clientContext.Site.WebApplication

            If bWebPart Then

                ' This query has no filter, so every stored web part row in each database is
                ' returned and matched later by storage key.
                sQuery = "Select tp_size,tp_id from Webparts "
            Else
                sWebGUID = GetWebIdFilter(clientContext)
                ' The WebID filter keeps other webs stored in the same database out of the result.
                sQuery = "Select distinct DirName,LeafName,TimeCreated,TimeLastModified,Size,SetupPathUser from AllDocs where Extension='aspx' and (" & sWebGUID & ")"
            End If

            If caWebApp.ContentDatabases.Count > 0 Then
                For Each contentDB As SPContentDatabase In caWebApp.ContentDatabases


                    ' Each content database supplies its own connection string, so a connection is
                    ' opened and closed per database.
                    sIterateSelConDirny = contentDB.DatabaseConnectionString
                    oConnection = New SqlConnection(sIterateSelConDirny)
                    oConnection.Open()

                    If Not oConnection Is Nothing And oConnection.State = ConnectionState.Open Then
                        Dim bContinue As Boolean = False

                        If bWebPart Then
                            bContinue = True
                        Else
                            ' An empty web filter would make the WHERE clause invalid, so the page
                            ' query runs only when GetWebIdFilter produced one.
                            bContinue = Not String.IsNullOrEmpty(sWebGUID)
                        End If

                        If bContinue Then
                            adptr = New SqlDataAdapter(sQuery, oConnection)
                            dtRecords = New DataTable
                            ' Empty results are not added, so a database holding no matching rows
                            ' adds no table and the caller's loops simply skip it.
                            adptr.Fill(dtRecords)
                            If Not dtRecords Is Nothing = True _
                            And dtRecords.Rows.Count > 0 Then
                                dsRecords.Tables.Add(dtRecords)
                            End If
                        End If

                    End If
                    ' The connection is closed at the end of each iteration before the next
                    ' database is opened.
                    If oConnection.State = ConnectionState.Open Then
                        oConnection.Close()
                        oConnection = Nothing
                    End If
                    If Not dtRecords Is Nothing Then
                        dtRecords = Nothing
                    End If
                    If Not adptr Is Nothing Then
                        adptr = Nothing
                    End If
                    sIterateSelConDirny = ""
                Next

            End If

            sQuery = ""
            sWebGUID = ""

        Catch ex As Exception
            ' On any failure the open connection is closed, the error is logged and the tables
            ' gathered so far are still returned.
            If Not oConnection Is Nothing Then
                oConnection.Close()
            End If
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteReportCategory", "PopulateContentDBRecords()", Err.Number & "" & vbTab & "" & Err.Description)
        End Try
        ' The DataSet is created at declaration, so callers get an empty one, not Nothing, when no
        ' database returns rows.
        Return dsRecords
    End Function

    Private Function GetWebIdFilter(ByVal oWeb As SPWeb) As String
        ' Starts empty, so a Nothing web yields an empty filter, which QueryContentDatabases
        ' treats as a reason to skip the page query.
        GetWebIdFilter = ""

        On Error GoTo LogToErrorLog
        If Not oWeb Is Nothing Then
            ' Produces a fragment like "WebID='<guid>'" that is placed inside the parentheses of
            ' the AllDocs WHERE clause; Trim removes the leading space.
            GetWebIdFilter = " WebID='" & oWeb.ID.ToString & "'"
            GetWebIdFilter = Trim(GetWebIdFilter)
        End If
        Exit Function
LogToErrorLog:
        ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteReportCategory", "GetSiteGUID()", "" & Err.Number & "" & vbTab & "" & Err.Description & "")
        Resume Next
    End Function

    ''' <summary>
    ''' Entry point for the recycle bin report: scope 1 walks every web of every site collection in
    ''' the web application of _siteUrl, while other scopes start from the single web at _siteUrl
    ''' and leave deeper recursion to WriteRecycleBinSummary.
    ''' </summary>
    Private Sub GetRecycleBinSummaryInformation2()
        On Error GoTo LogToErrorLog
        '---------------------------------------------------------------
        'function/sub name: GetRecycleBinSummaryInformation()
        'Objective        : Returns the Recycle Bin summary for a URL provided
        '---------------------------------------------------------------'

        UpdateProgressStatus2("Retrieving details for '" & _siteUrl & "'", 0)
        Dim oWeb As SPWeb = Nothing
        Dim caWebApp As Microsoft.SharePoint.Administration.SPWebApplication
        Dim subweb As Microsoft.SharePoint.SPWebCollection
        Dim oSite As SPSite = Nothing
        Dim collSiteCollections As Microsoft.SharePoint.Administration.SPSiteCollection

        If _reportScope = 1 Then
            ' Finds the web application that hosts _siteUrl; if none is found no rows are written.
            caWebApp = SPWebApplication.Lookup(New System.Uri(_siteUrl))
            If Not caWebApp Is Nothing Then
                ' The total covers all webs in the web application so percentages stay in range
                ' while every AllWebs entry is visited.
                _totalCount = CInt(CountAllWebs(caWebApp))
                collSiteCollections = caWebApp.Sites
                ' Each web and each site collection is disposed as soon as it has been processed,
                ' keeping only one SPWeb open at a time.
                For Each oSite In collSiteCollections
                    subweb = oSite.AllWebs
                    For Each oWeb In subweb
                        If ShouldCancel() = True Then Exit Sub
                        CheckSitePermission2(oWeb)
                        If _totalCount > 0 Then
                            _processedCount = _processedCount + 1
                            _percentComplete = CInt(_processedCount / _totalCount * 100)
                        Else
                            _processedCount = _processedCount + 0
                            _percentComplete = 0
                        End If
                        If Not String.IsNullOrEmpty(_taskName) Then
                            Progress.SetWorking(False)
                        End If
                        ' The row is written before the status text is updated, so the message
                        ' reports the web that was just finished.
                        WriteRecycleBinSummary(oWeb)
                        UpdateProgressStatus2("Retrieving Recycle Bin Summary information for '" & IIf(oWeb.Title.ToString <> "", oWeb.Title, oWeb.Url) & "'", _percentComplete)
                        oWeb.Dispose()

                    Next
                    oSite.Dispose()
                Next
                caWebApp = Nothing

            End If
        Else
            ' OpenWeb opens the web addressed by _siteUrl inside its site collection.
            oSite = New SPSite(_siteUrl)
            oWeb = oSite.OpenWeb
            CheckSitePermission2(oWeb)
            ' Scope 3 reports only this web, so the total stays 0 and the percentage is held at 0;
            ' other scopes use the count of all webs in the site collection.
            If _reportScope = 3 Then
                _totalCount = 0
            Else
                _totalCount = oWeb.Site.AllWebs.Count
            End If
            If _totalCount > 0 Then
                _processedCount = _processedCount + 1
                _percentComplete = CInt(_processedCount / _totalCount * 100)
            Else
                _processedCount = _processedCount + 0
                _percentComplete = 0
            End If
            If Not String.IsNullOrEmpty(_taskName) Then
                Progress.SetWorking(False)
            End If
            WriteRecycleBinSummary(oWeb)
            UpdateProgressStatus2("Retrieving Recycle Bin Summary information for '" & IIf(oWeb.Title.ToString <> "", oWeb.Title, oWeb.Url) & "'", _percentComplete)
        End If

        ' Releases the web and site still held when the method ends, covering the single-web path,
        ' whose objects are not disposed earlier.
        If Not oWeb Is Nothing Then
            oWeb.Close()
            oWeb.Dispose()
            oWeb = Nothing
        End If
        If Not oSite Is Nothing Then
            oSite.Dispose()
        End If

        Exit Sub
LogToErrorLog:

        ' Falls back to _siteUrl in the log when no web has been opened yet.
        ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteReportCategory", "GetRecycleBinSummaryInformation()", "" & Err.Number & "" & vbTab & "" & Err.Description & "" & vbTab & "" & If(oWeb Is Nothing, _siteUrl, oWeb.Url) & "")
        Resume Next
    End Sub

    ''' <summary>
    ''' Writes one recycle bin row for the web and, for scope 2 or below a scope 1 root web, recurses
    ''' into the subwebs the current user can see; CollectWebDetails dispatches a root web's immediate
    ''' subwebs itself. A web failing ValidateSiteUrl is skipped together with its subwebs.
    ''' </summary>
    Private Sub WriteRecycleBinSummary(ByVal oWeb As SPWeb)
        ' Errors are logged with the web URL and execution resumes at the next statement.
        On Error GoTo LogToErrorLog
        '---------------------------------------------------------------
        'function/sub name: WriteRecycleBinSummaryInfoIntoDB()
        'Objective        :Deals with Populating the Recycle Bin summary of a web
        '---------------------------------------------------------------


        If Not oWeb Is Nothing Then

            If Not SharePointHelper.ValidateSiteUrl(oWeb.Url, _includeSubsites, False) Then
                Exit Sub
            End If

            Dim oRecyleBinItems As SPRecycleBinItemCollection
            Dim oRecyleBinItem As SPRecycleBinItem
            Dim dTotalSize As Double
            Dim drAllListInner As DataRow
            oRecyleBinItems = oWeb.RecycleBin
            dTotalSize = 0
            ' Item sizes are added up in bytes; an empty recycle bin leaves the total at 0.
            For Each oRecyleBinItem In oRecyleBinItems
                dTotalSize = dTotalSize + oRecyleBinItem.Size
            Next

            drAllListInner = _reportTable.NewRow
            drAllListInner.Item("Web URL") = oWeb.Url
            drAllListInner.Item("Web Title") = oWeb.Title
            ' The item count is always set, but the last-deleted columns are filled only when the
            ' bin holds items, from the first item in the collection.
            drAllListInner.Item("Number of Items") = oRecyleBinItems.Count
            If oRecyleBinItems.Count <> 0 Then
                drAllListInner.Item("Last Item Deleted Date") = IIf(oRecyleBinItems.Count > 0, oWeb.RegionalSettings.TimeZone.UTCToLocalTime(oRecyleBinItems(0).DeletedDate), "")
                drAllListInner.Item("Last Item Deleted By") = IIf(oRecyleBinItems.Count > 0, oRecyleBinItems(0).DeletedByName, "")
            End If
            ' Bytes become megabytes with three decimals, so 3,145,728 bytes gives 3.000, stored
            ' as 3.
            drAllListInner.Item("Total Size (in MB)") = CDbl(Format(dTotalSize / 1048576, "#.000"))
            _reportTable.Rows.Add(drAllListInner)

            If Not drAllListInner Is Nothing Then
                drAllListInner = Nothing
            End If
            ' The row is persisted immediately, before any subwebs are processed.
            _dataAdapter.Update(_reportTable)
            ' Under scope 1 only non-root webs recurse here; scope 3 never recurses.
            If _reportScope = 2 Or (_reportScope = 1 And Not oWeb.IsRootWeb) Then
                Dim subweb As Microsoft.SharePoint.SPWebCollection
                subweb = oWeb.GetSubwebsForCurrentUser
                For Each oSubWeb As SPWeb In subweb
                    If ShouldCancel() Then Exit Sub
                    CheckSitePermission2(oSubWeb)
                    ' Progress advances once per subweb before recursing, so _processedCount also
                    ' counts webs reached through recursion.
                    If _totalCount > 0 Then
                        _processedCount = _processedCount + 1
                        _percentComplete = CInt(_processedCount / _totalCount * 100)
                    Else
                        _processedCount = _processedCount + 0
                        _percentComplete = 0
                    End If
                    UpdateProgressStatus2("Retrieving Recycle Bin Summary information for '" & IIf(oSubWeb.Title.ToString <> "", oSubWeb.Title, oSubWeb.Url) & "'", _percentComplete)
                    WriteRecycleBinSummary(oSubWeb)
                    oSubWeb.Dispose()
                Next
            End If
        End If

        Exit Sub
LogToErrorLog:
        ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteReportCategory", "WriteRecycleBinSummaryInfoIntoDB()", Err.Number & "" & vbTab & "" & Err.Description & "" & vbTab & "" & oWeb.Url & "")
        Resume Next
    End Sub

#End Region


End Class
