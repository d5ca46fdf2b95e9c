' Builds report rows for three SharePoint reports: site visitors, site hits summary and web parts.
' It also walks webs for a web-pages report and collects list catalogs by number. Each Write
' method checks a web against the include-subsites setting, reads its data, adds one row per
' record to a DataTable and saves that row to the database straight away. When _reportScope is 1
' or 2, it then calls itself on each subweb the current user can open and disposes that subweb
' afterwards. _processedCount, _totalCount and _percentage are shared by every method here to
' report progress. WriteSiteHitsSummaryInfo fills SiteUsageTempTable, and
' TransferDataToSiteHitsSummaryTable2 reads that table, so the transfer gives results only after
' the staging pass.
Imports Microsoft.SharePoint
Imports Microsoft.SharePoint.Administration
Imports System.Data.SqlClient
Imports Pelvera.Office.Application.Logging

Partial Public Class SiteReportGenerator
    Inherits ReportBase

    ''' <summary>
    ''' Progress percentage passed to UpdateProgressStatus2. It is an Integer, so the Double from
    ''' the division is rounded on assignment: 1 of 3 gives 33.33, stored as 33, and 2 of 3 gives
    ''' 66.67, stored as 67.
    ''' </summary>
    Dim _percentage As Integer

#Region "Private Methods"

    ''' <summary>
    ''' Copies last month's per-user usage rows for objWeb into _reportTable, one report row per
    ''' usage row, then goes down into subwebs when the scope is 1 or 2. Only the first Visitors
    ''' pass sets _totalCount; the caller must set it for scopes 1 and 2.
    ''' </summary>
    Private Sub WriteSiteVisitorsInfo(ByVal objWeb As SPWeb)

        Dim iRptSiteVisitorsInfo As Integer
        Dim rcSiteVisitorsInfo As DataRowCollection
        Dim rwLoop As DataRow

        Try
            iRptSiteVisitorsInfo = 0

            'if give webname and want only current web info only means, dont get subwebs info
            If objWeb IsNot Nothing AndAlso SharePointHelper.ValidateSiteUrl(objWeb.Url, _includeSubsites, False) Then

                ' Stays Nothing or empty when the web has no usage data; the method then goes
                ' straight on to the subweb pass.
                Dim dtUsageSiteVisitorsInfo As DataTable

                rcSiteVisitorsInfo = Nothing
                dtUsageSiteVisitorsInfo = New DataTable
                ' The user report for the last month is the same query WriteSiteHitsSummaryInfo
                ' uses, so both reports start from the same rows.
                dtUsageSiteVisitorsInfo = objWeb.GetUsageData(SPUsageReportType.user, SPUsagePeriodType.lastMonth)

                If dtUsageSiteVisitorsInfo IsNot Nothing AndAlso dtUsageSiteVisitorsInfo.Rows.Count > 0 Then
                    rcSiteVisitorsInfo = dtUsageSiteVisitorsInfo.Rows

                    ' Scope 3 never goes down into subwebs, so here progress counts usage rows
                    ' rather than webs. For 40 rows, _percentage after the 10th row is 10 / 40 *
                    ' 100 = 25.
                    If _reportScope = 3 Then
                        _totalCount = rcSiteVisitorsInfo.Count
                    End If


                    For Each rwLoop In rcSiteVisitorsInfo
                        iRptSiteVisitorsInfo = iRptSiteVisitorsInfo + 1
                        If _reportScope = 3 Then
                            ' Guards the division: with _totalCount at 0, the Double result is
                            ' infinite or NaN, and converting it to the Integer _percentage throws
                            ' OverflowException.
                            If _totalCount > 0 Then
                                _processedCount = _processedCount + 1
                                _percentage = _processedCount / _totalCount * 100
                            Else
                                _processedCount = _processedCount + 0
                                _percentage = 0
                            End If
                            ' IIf evaluates both arms; the title is shown when it is not empty,
                            ' otherwise the URL.
                            UpdateProgressStatus2("Retrieving " & ReportName & " information for '" & IIf(objWeb.Title.ToString <> "", objWeb.Title, objWeb.Url) & "'", _percentage)
                        End If

                        If Not rwLoop Is Nothing Then
                            Try
                                Dim i As Integer
                                Dim rwArkTable As DataRow
                                ' The first two report columns hold the web; the usage columns
                                ' follow in order.
                                rwArkTable = _reportTable.NewRow
                                rwArkTable.Item("Web Title") = objWeb.Title
                                rwArkTable.Item("Web URl") = objWeb.Url
                                ' Copies by position: usage column i goes to report column 2 + i.
                                ' A usage table with 5 columns fills report columns 2 to 6. If the
                                ' report table has too few columns, Item throws and the inner
                                ' Catch rejects the row.
                                For i = 0 To dtUsageSiteVisitorsInfo.Columns.Count - 1
                                    ' DBNull.ToString returns an empty string, so empty usage
                                    ' cells are stored as "" either way.
                                    If rwLoop(i).ToString <> "" Then
                                        rwArkTable.Item(2 + i) = rwLoop(i).ToString
                                    Else
                                        rwArkTable.Item(2 + i) = ""
                                    End If
                                Next
                                _reportTable.Rows.Add(rwArkTable)
                                If rwArkTable IsNot Nothing Then rwArkTable = Nothing
                                ' Each row is sent to the database as soon as it is added. A row
                                ' whose save fails is dropped from _reportTable, so the next
                                ' Update does not send it again. A failure is logged and the loop goes on
                                ' with the next row.
                                _dataAdapter.Update(_reportTable)
                            Catch ex As Exception
                                _reportTable.RejectChanges()
                                ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteReportCategory", "WriteSiteVisitorsInfoIntoDB()", ex.Message & vbTab & objWeb.Url)
                            End Try
                        End If
                    Next
                End If

                If rcSiteVisitorsInfo IsNot Nothing Then rcSiteVisitorsInfo = Nothing
                If dtUsageSiteVisitorsInfo IsNot Nothing Then dtUsageSiteVisitorsInfo = Nothing


                ' Scope 1 and scope 2 walk subwebs; scope 3 stops at the current web.
                If _reportScope = 2 Or _reportScope = 1 Then
                    Dim swcSubwebs As SPWebCollection
                    Dim swSubweb As SPWeb

                    ' Only subwebs the current user has access to are returned. Each is checked
                    ' and walked depth first by the recursive call.
                    swcSubwebs = objWeb.GetSubwebsForCurrentUser

                    For Each swSubweb In swcSubwebs
                        ' On cancel, the open subweb is disposed before leaving. Parent levels
                        ' check ShouldCancel again before opening their next subweb.
                        If ShouldCancel() Then swSubweb.Dispose() : Exit Sub
                        CheckSitePermission2(swSubweb)
                        ' In scopes 1 and 2, one progress step is counted per subweb against the
                        ' total the caller set. The per-row counting above runs only in scope 3.
                        If _totalCount > 0 Then
                            _processedCount = _processedCount + 1
                            _percentage = _processedCount / _totalCount * 100
                        Else
                            _processedCount = _processedCount + 0
                            _percentage = 0
                        End If
                        UpdateProgressStatus2("Retrieving " & ReportName & " information for '" & IIf(swSubweb.Title.ToString <> "", swSubweb.Title, swSubweb.Url) & "'", _percentage)
                        ' The recursive call does not dispose its argument, so this level disposes
                        ' the subweb once the call returns.
                        WriteSiteVisitorsInfo(swSubweb)
                        swSubweb.Dispose()
                    Next

                End If
            End If
        Catch ex As Exception
            ' Any exception outside the per-row Try ends this level after logging; subwebs not yet
            ' visited here are skipped.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteReportCategory", "WriteSiteVisitorsInfoIntoDB()", ex.Message & vbTab & objWeb.Url)
        End Try

        ' Runs at every level of the recursion, so it runs once per web visited.
        System.GC.Collect()
    End Sub
    ''' <summary>
    ''' Stages the same user usage data in SiteUsageTempTable, one row per usage record, for the
    ''' later aggregation. With On Error GoTo and Resume Next, a failing statement is logged and
    ''' execution goes on with the statement after it.
    ''' </summary>
    Private Sub WriteSiteHitsSummaryInfo(ByVal objWeb As SPWeb)

        On Error GoTo L0

        Dim sqlCmdInsert As SqlCommandBuilder
        Dim rcSiteHitsSummaryInfo As DataRowCollection
        Dim dadSiteHitsSummary As SqlDataAdapter
        Dim tblSiteHitsSummaryInfo As DataTable
        Dim rwLoop As DataRow
        Dim dtUsageSiteHitsSummaryInfo As DataTable
        Dim rw As DataRow
        Dim swcSubwebs As SPWebCollection
        Dim swSubweb As SPWeb

        If objWeb IsNot Nothing Then
            'if give webname and want only current web info only means, dont get subwebs info
            If SharePointHelper.ValidateSiteUrl(objWeb.Url, _includeSubsites, False) Then

                ' When the result is Nothing, the method returns at once: no subweb pass and no
                ' GC.Collect. An empty table still goes on to the subweb pass.
                dtUsageSiteHitsSummaryInfo = objWeb.GetUsageData(SPUsageReportType.user, SPUsagePeriodType.lastMonth)

                If dtUsageSiteHitsSummaryInfo Is Nothing Then
                    Exit Sub
                Else
                    rcSiteHitsSummaryInfo = dtUsageSiteHitsSummaryInfo.Rows
                End If

                ' WHERE 1=2 matches no rows, so Fill gives an empty table with the temp table's
                ' schema, and the command builder can generate an INSERT for it.
                dadSiteHitsSummary = New SqlDataAdapter("SELECT * FROM  SiteUsageTempTable WHERE 1=2", Connection)
                sqlCmdInsert = New SqlCommandBuilder(dadSiteHitsSummary)
                dadSiteHitsSummary.InsertCommand = sqlCmdInsert.GetInsertCommand()
                tblSiteHitsSummaryInfo = New DataTable
                dadSiteHitsSummary.Fill(tblSiteHitsSummaryInfo)

                If _reportScope = 3 Then
                    ' Scope 3 counts usage rows, as in WriteSiteVisitorsInfo.
                    _totalCount = rcSiteHitsSummaryInfo.Count
                End If

                If Not tblSiteHitsSummaryInfo Is Nothing Then
                    For Each rwLoop In rcSiteHitsSummaryInfo
                        rw = tblSiteHitsSummaryInfo.NewRow
                        If _reportScope = 3 Then
                            If _totalCount > 0 Then
                                _processedCount = _processedCount + 1
                                _percentage = _processedCount / _totalCount * 100
                            Else
                                _processedCount = _processedCount + 0
                                _percentage = 0
                            End If
                            UpdateProgressStatus2("Retrieving " & ReportName & " information for '" & IIf(objWeb.Title.ToString <> "", objWeb.Title, objWeb.Url) & "'", _percentage)
                        End If
                        rw.Item("Web URL") = objWeb.Url
                        rw.Item("Web Title") = objWeb.Title
                        ' Usage columns 1 to 4 map by position; column 0 of the usage row is not
                        ' copied.
                        rw.Item("Total Hits") = rwLoop(1)
                        rw.Item("Recent Month Hits") = rwLoop(2)
                        rw.Item("Recent Day") = rwLoop(3)
                        rw.Item("Recent Day Hits") = rwLoop(4)
                        tblSiteHitsSummaryInfo.Rows.Add(rw)
                        If Not rw Is Nothing Then rw = Nothing
                        ' Update after each Add; rows already saved are Unchanged after their
                        ' Update, so each call inserts only the new row.
                        dadSiteHitsSummary.Update(tblSiteHitsSummaryInfo)
                    Next
                    tblSiteHitsSummaryInfo.Dispose()
                    tblSiteHitsSummaryInfo = Nothing
                End If
                If Not dadSiteHitsSummary Is Nothing Then
                    dadSiteHitsSummary.Dispose()
                    dadSiteHitsSummary = Nothing
                End If

                If Not rcSiteHitsSummaryInfo Is Nothing Then rcSiteHitsSummaryInfo = Nothing
                If Not dtUsageSiteHitsSummaryInfo Is Nothing Then dtUsageSiteHitsSummaryInfo = Nothing


                'Avoid the sub-webs details in the current web report
                If _reportScope = 2 Or _reportScope = 1 Then

                    ' The subweb walk, cancel check and per-subweb progress follow the same
                    ' pattern as WriteSiteVisitorsInfo.
                    swcSubwebs = objWeb.GetSubwebsForCurrentUser
                    For Each swSubweb In swcSubwebs

                        If ShouldCancel() Then Exit Sub
                        CheckSitePermission2(swSubweb)
                        If _totalCount > 0 Then
                            _processedCount = _processedCount + 1
                            _percentage = _processedCount / _totalCount * 100
                        Else
                            _processedCount = _processedCount + 0
                            _percentage = 0
                        End If
                        UpdateProgressStatus2("Retrieving " & ReportName & " information for '" & IIf(swSubweb.Title.ToString <> "", swSubweb.Title, swSubweb.Url) & "'", _percentage)
                        WriteSiteHitsSummaryInfo(swSubweb)
                        ' Disposed after the recursive call returns, because the callee does not
                        ' dispose it.
                        swSubweb.Dispose()
                    Next
                    swcSubwebs = Nothing
                End If
                If Not dtUsageSiteHitsSummaryInfo Is Nothing Then
                    dtUsageSiteHitsSummaryInfo.Dispose()
                    dtUsageSiteHitsSummaryInfo = Nothing
                End If
            End If
        End If

        System.GC.Collect()
        ' Keeps normal flow from falling into the error handler below.
        Exit Sub
L0:
        ' The message carries the error number, the description and the web URL, separated by
        ' tabs.
        ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteReportCategory", "WriteSiteHitsSummaryInfoIntoDB()", Err.Number & vbTab & Err.Description & vbTab & objWeb.Url)
        ' Goes on with the statement after the one that failed, so one bad row or subweb does not
        ' stop the rest.
        Resume Next
    End Sub
    ''' <summary>
    ''' Sums the staged hits per web and copies one row per web into _reportTable, saving each row
    ''' as it is added.
    ''' </summary>
    Private Sub TransferDataToSiteHitsSummaryTable2()

        On Error GoTo L0

        ' A totals the hits per URL and title and takes the latest Recent Day. In B, Recent Day is
        ' a grouping column, so the HAVING test always holds, and B is every day's summed hits per
        ' web. The join on A.[Recent Day] picks the latest day. Example: a web staged with day1
        ' hits 5, day2 hits 3 and day2 hits 4 gives A = latest day2; B = day1 5 and day2 7; the
        ' join keeps day2 with 7.
        Dim tblSiteHitsSummaryInfo As DataTable = ReportSettings.DatabaseHelper.ExecuteDataTable("SELECT  A.[Web URL], A.[Web Title], A.[Total Hits], A.[Recent Month Hits],   A.[Recent Day], B.[Recent Day Hits] " & _
                                 " FROM " & _
                                     "( " & _
                                         " SELECT  " & _
                                            " [Web URL], [Web Title], Sum([Total Hits]) As [Total Hits],  " & _
                                            " Sum([Recent Month Hits]) as [Recent Month Hits], Max([Recent Day]) as [Recent Day] " & _
                                            " FROM SiteUsageTempTable " & _
                                            " GROUP BY [Web URL], [Web Title] " & _
                                     " ) A, " & _
                                     "( " & _
                                         " SELECT  " & _
                                             " [Web URL], [Web Title], [Recent Day], Sum([Recent Day Hits]) As [Recent Day Hits] " & _
                                         " FROM SiteUsageTempTable " & _
                                         " GROUP BY [Web URL], [Web Title], [Recent Day] " & _
                                         " HAVING [Recent Day] = Max([Recent Day]) " & _
                                     " ) B " & _
                                     " WHERE A.[Web URL] = B.[Web URL] " & _
                                     " AND A.[Web Title] = B.[Web Title] " & _
                                     " AND A.[Recent Day] = B.[Recent Day]", Connection, "TransferDataToSiteHitsSummaryTable()")
        ' When the query yields no table, nothing is added and the method ends quietly.
        If Not tblSiteHitsSummaryInfo Is Nothing Then
            Dim rw As DataRow

            Dim rc As DataRowCollection = tblSiteHitsSummaryInfo.Rows
            Dim rwf As DataRow
            For Each rwf In rc
                ' Copies each column by name from the aggregated row into a new report row.
                rw = _reportTable.NewRow
                rw.Item("Web Title") = rwf.Item("Web Title")
                rw.Item("Web URl") = rwf.Item("Web URL")
                rw.Item("Total Hits") = rwf.Item("Total Hits")
                rw.Item("Recent Month Hits") = rwf.Item("Recent Month Hits")
                rw.Item("Recent Day") = rwf.Item("Recent Day")
                rw.Item("Recent Day Hits") = rwf.Item("Recent Day Hits")
                _reportTable.Rows.Add(rw)
                If Not rw Is Nothing Then rw = Nothing
                ' Saves each row as it is added, so the earlier rows are not sent again.
                _dataAdapter.Update(_reportTable)
            Next rwf
            tblSiteHitsSummaryInfo.Dispose()
            tblSiteHitsSummaryInfo = Nothing
        End If
        Exit Sub
L0:
        ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteReportCategory", "TransferDataToSiteHitsSummaryTable()", Err.Number & vbTab & Err.Description)
        Resume Next
    End Sub
    ''' <summary>
    ''' Reports .dwp and .webpart items from the web part gallery of the site collection that holds
    ''' objWeb. Each subweb visited lists the same gallery again under its own URL and title.
    ''' </summary>
    Private Sub WriteSiteWebPartsInfo(ByVal objWeb As Microsoft.SharePoint.SPWeb)

        ''''
        ' Summary : Web parts information of the web part catalog is got and stored in the report table

        On Error GoTo L0

        Dim splWPLibrary As SPList
        Dim iItemCount As Integer
        Dim spsSite As SPSite
        Dim rwWPInfo As DataRow
        Dim swSubweb As SPWeb
        Dim swcSubwebs As SPWebCollection

        If Not objWeb Is Nothing Then
            'if give webname and want only current web info only means, dont get subwebs info
            If SharePointHelper.ValidateSiteUrl(objWeb.Url, _includeSubsites, False) Then

                ' One progress step per web is counted in every scope; scope 3 also counts one
                ' step per gallery item below.
                If _totalCount > 0 Then
                    _processedCount = _processedCount + 1
                    _percentage = _processedCount / _totalCount * 100
                Else
                    _processedCount = _processedCount + 0
                    _percentage = 0
                End If


                If Not String.IsNullOrEmpty(_taskName) Then
                    Progress.SetWorking(False)
                End If

                UpdateProgressStatus2("Retrieving Web Parts information for '" & IIf(objWeb.Title.ToString <> "", objWeb.Title, objWeb.Url) & "'", _percentage)
                ' An SPSite opened from a subweb URL is its containing site collection, so
                ' GetCatalog below reads the collection-wide gallery. It is disposed after the
                ' item loop and on cancel.
                spsSite = New SPSite(objWeb.Url.ToString)

                'Set web part folder name
                splWPLibrary = spsSite.GetCatalog(SPListTemplateType.WebPartCatalog)

                ' Walks the items by index from 0 to ItemCount - 1; an empty gallery skips the
                ' loop.
                For iItemCount = 0 To splWPLibrary.ItemCount - 1
                    If _reportScope = 3 Then
                        If _totalCount > 0 Then
                            _processedCount = _processedCount + 1
                            _percentage = _processedCount / _totalCount * 100
                        Else
                            _processedCount = _processedCount + 0
                            _percentage = 0
                        End If
                    End If
                    If _reportScope = 3 Then
                        UpdateProgressStatus2("Retrieving Web Parts information for '" & IIf(objWeb.Title.ToString <> "", objWeb.Title, objWeb.Url) & "'", _percentage)
                    End If
                    ' On cancel, the site collection opened above is disposed before leaving.
                    If ShouldCancel() Then spsSite.Dispose() : Exit Sub
                    UpdateProgressStatus2("Retrieving Web Parts information for '" & splWPLibrary.Items(iItemCount).File.Name & "' in '" & objWeb.Title & "'", _percentage)
                    ' EndsWith is case-sensitive here, so a name ending in ".DWP" is not reported.
                    If splWPLibrary.Items(iItemCount).File.Name.EndsWith(".dwp") Or splWPLibrary.Items(iItemCount).File.Name.EndsWith(".webpart") Then

                        rwWPInfo = _reportTable.NewRow
                        rwWPInfo("Web URL") = objWeb.Url
                        rwWPInfo("Web Title") = objWeb.Title
                        rwWPInfo.Item("Parent Folder") = splWPLibrary.Items(iItemCount).File.ParentFolder.ToString
                        rwWPInfo.Item("Web Part Title") = splWPLibrary.Items(iItemCount).File.Title
                        rwWPInfo.Item("Web Part Name") = splWPLibrary.Items(iItemCount).File.Name
                        ' The field text has the form "id;#name"; Mid starts after the first '#'.
                        ' For "7;#Admin" it gives "Admin". With no '#', InStr returns 0 and Mid
                        ' from 1 keeps the whole text.
                        rwWPInfo.Item("Author") = Mid(splWPLibrary.Items(iItemCount).Item("Created By").ToString, InStr(splWPLibrary.Items(iItemCount).Item("Created By").ToString, "#") + 1)

                        ' The stored UTC time is shown in the web's regional time zone.
                        rwWPInfo.Item("Created Date") = objWeb.RegionalSettings.TimeZone.UTCToLocalTime(splWPLibrary.Items(iItemCount).File.TimeCreated)
                        rwWPInfo.Item("Last Modified By") = Mid(splWPLibrary.Items(iItemCount).Item("Modified By").ToString, InStr(splWPLibrary.Items(iItemCount).Item("Modified By").ToString, "#") + 1)

                        rwWPInfo.Item("Last Modified Date") = objWeb.RegionalSettings.TimeZone.UTCToLocalTime(splWPLibrary.Items(iItemCount).File.TimeLastModified)

                        ' Bytes to KB, rounded to two places. 2560 bytes gives 2.5, formatted as
                        ' "2.50", then stored as the Double 2.5.
                        rwWPInfo.Item("Size (in KB)") = CDbl(Format(Math.Round(splWPLibrary.Items(iItemCount).File.Length / 1024, 2), "#.00"))

                        _reportTable.Rows.Add(rwWPInfo)
                        If Not rwWPInfo Is Nothing Then rwWPInfo = Nothing
                        _dataAdapter.Update(_reportTable)

                    End If


                Next


                If Not spsSite Is Nothing Then spsSite.Dispose()
                spsSite = Nothing


                ' The "Web Parts Utilization" report stays on the given web; other reports with
                ' scope 1 or 2 go down into subwebs, and each recursive call counts its own
                ' progress step.
                If ReportName <> "Web Parts Utilization" Then

                    If _reportScope = 2 Or _reportScope = 1 Then

                        swcSubwebs = objWeb.GetSubwebsForCurrentUser
                        For Each swSubweb In swcSubwebs

                            If ShouldCancel() Then swSubweb.Dispose() : Exit Sub
                            CheckSitePermission2(swSubweb)

                            WriteSiteWebPartsInfo(swSubweb)
                            swSubweb.Dispose()

                        Next

                    End If
                End If
            End If
        End If

        System.GC.Collect()
        Exit Sub
L0:
        ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteReportCategory", "WriteSiteWebPartsInfoIntoDB()", Err.Number & vbTab & Err.Description & vbTab & objWeb.Url)
        Resume Next
    End Sub
    ''' <summary>
    ''' Scope 1 visits every web of every site collection in the web application that holds
    ''' _siteUrl. Other scopes open only the web at _siteUrl. _totalCount is set before
    ''' WriteWebPagesInfo runs, so progress has a total to divide by.
    ''' </summary>
    Private Sub GetWebPagesInformation2()

        On Error GoTo L0

        UpdateProgressStatus2("Retrieving details for '" & _siteUrl & "'", 0)
        Dim objSPWeb As SPWeb
        If _reportScope = 1 Then
            Dim clsColSPWebApp As SPWebApplication
            Dim clsColSPWebs As SPWebCollection
            Dim clsColSite As SPSite
            Dim oSites As SPSiteCollection

            ' Finds the web application from the URL; when the result is Nothing, no site is
            ' visited.
            clsColSPWebApp = SPWebApplication.Lookup(New System.Uri(_siteUrl))

            If Not clsColSPWebApp Is Nothing Then

                ' Sets the total to the web count from CountAllWebs, matching the flat walk over
                ' AllWebs below.
                _totalCount = CountAllWebs(clsColSPWebApp)

                oSites = clsColSPWebApp.Sites
                For Each clsColSite In oSites
                    clsColSPWebs = clsColSite.AllWebs
                    For Each objSPWeb In clsColSPWebs
                        ' On cancel, both the current web and its site collection are disposed
                        ' before leaving.
                        If ShouldCancel() Then objSPWeb.Dispose() : clsColSite.Dispose() : Exit Sub
                        CheckSitePermission2(objSPWeb)
                        WriteWebPagesInfo(objSPWeb)
                        objSPWeb.Dispose()
                    Next objSPWeb
                    ' Each site collection from the loop is disposed once all its webs are done.
                    clsColSite.Dispose()
                Next clsColSite
                clsColSPWebApp = Nothing
            End If
        Else
            ' Opens the web at _siteUrl and disposes both it and its site collection after the
            ' write.
            Dim spsRoot As SPSite = New SPSite(_siteUrl)
            objSPWeb = spsRoot.OpenWeb()
            CheckSitePermission2(objSPWeb)
            If _reportScope = 2 Then
                ' Webs.Count counts only direct subwebs; any other scope here reports a single
                ' web.
                _totalCount = objSPWeb.Webs.Count
            Else
                _totalCount = 1
            End If
            WriteWebPagesInfo(objSPWeb)
            If Not objSPWeb Is Nothing Then objSPWeb.Dispose()
            If Not spsRoot Is Nothing Then spsRoot.Dispose()
        End If

        Exit Sub
L0:
        ' If() stops early, unlike IIf, so objSPWeb.Url is read only when objSPWeb is not Nothing;
        ' otherwise _siteUrl is logged.
        ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteReportCategory", "GetWebPagesInformation()", Err.Number & vbTab & Err.Description & vbTab & If(objSPWeb Is Nothing, _siteUrl, objSPWeb.Url))
        Resume Next
    End Sub
    ''' <summary>
    ''' Returns the catalogs under fixed keys 1 to 37 in the order below. Callers find a list by its
    ''' number, so inserting a type renumbers every later one. obj is left as Nothing on return.
    ''' GetCatalog takes gallery types only; a type it refuses is held as Nothing under its key.
    ''' </summary>
    Private Function GetCatalogs(ByRef web As SPWeb, ByRef obj As SPList) As Hashtable
        Dim objtable As Hashtable
        ' A GetCatalog that throws is skipped, and obj then still holds the Nothing set before the
        ' call, so that key gets Nothing.
        On Error Resume Next

        objtable = New Hashtable

        'Choose your Catalog
        obj = web.GetCatalog(SPListTemplateType.AdminTasks)

        objtable.Add(1, obj)
        ' Resetting obj before each call keeps a failed call from leaving the previous catalog
        ' under the next key.
        obj = Nothing
        obj = web.GetCatalog(SPListTemplateType.Agenda)

        objtable.Add(2, obj)
        obj = Nothing
        obj = web.GetCatalog(SPListTemplateType.Announcements)

        objtable.Add(3, obj)
        obj = Nothing
        obj = web.GetCatalog(SPListTemplateType.Categories)

        objtable.Add(4, obj)
        obj = Nothing
        obj = web.GetCatalog(SPListTemplateType.Comments)

        objtable.Add(5, obj)
        obj = Nothing
        obj = web.GetCatalog(SPListTemplateType.Contacts)

        objtable.Add(6, obj)
        obj = Nothing
        obj = web.GetCatalog(SPListTemplateType.CustomGrid)

        objtable.Add(7, obj)
        obj = Nothing
        obj = web.GetCatalog(SPListTemplateType.DataConnectionLibrary)

        objtable.Add(8, obj)
        obj = Nothing
        obj = web.GetCatalog(SPListTemplateType.DataSources)

        objtable.Add(9, obj)
        obj = Nothing
        obj = web.GetCatalog(SPListTemplateType.Decision)

        objtable.Add(10, obj)
        obj = Nothing
        obj = web.GetCatalog(SPListTemplateType.DiscussionBoard)

        objtable.Add(11, obj)
        obj = Nothing
        obj = web.GetCatalog(SPListTemplateType.DocumentLibrary)

        objtable.Add(12, obj)
        obj = Nothing
        obj = web.GetCatalog(SPListTemplateType.Events)

        objtable.Add(13, obj)
        obj = Nothing
        obj = web.GetCatalog(SPListTemplateType.GanttTasks)

        objtable.Add(14, obj)
        obj = Nothing
        obj = web.GetCatalog(SPListTemplateType.GenericList)

        objtable.Add(15, obj)
        obj = Nothing
        obj = web.GetCatalog(SPListTemplateType.HomePageLibrary)

        objtable.Add(16, obj)
        obj = Nothing
        obj = web.GetCatalog(SPListTemplateType.InvalidType)

        objtable.Add(17, obj)
        obj = Nothing
        obj = web.GetCatalog(SPListTemplateType.IssueTracking)

        objtable.Add(18, obj)
        obj = Nothing
        obj = web.GetCatalog(SPListTemplateType.Links)

        objtable.Add(19, obj)
        obj = Nothing
        obj = web.GetCatalog(SPListTemplateType.ListTemplateCatalog)

        objtable.Add(20, obj)
        obj = Nothing
        obj = web.GetCatalog(SPListTemplateType.MasterPageCatalog)

        objtable.Add(21, obj)
        obj = Nothing
        obj = web.GetCatalog(SPListTemplateType.MeetingObjective)

        objtable.Add(22, obj)
        obj = Nothing
        obj = web.GetCatalog(SPListTemplateType.Meetings)

        objtable.Add(23, obj)
        obj = Nothing
        obj = web.GetCatalog(SPListTemplateType.MeetingUser)

        objtable.Add(24, obj)
        obj = Nothing
        obj = web.GetCatalog(SPListTemplateType.NoCodeWorkflows)

        objtable.Add(25, obj)
        obj = Nothing
        obj = web.GetCatalog(SPListTemplateType.PictureLibrary)

        objtable.Add(26, obj)
        obj = Nothing
        obj = web.GetCatalog(SPListTemplateType.Posts)

        objtable.Add(27, obj)
        obj = Nothing
        obj = web.GetCatalog(SPListTemplateType.Survey)

        objtable.Add(28, obj)
        obj = Nothing
        obj = web.GetCatalog(SPListTemplateType.Tasks)

        objtable.Add(29, obj)
        obj = Nothing
        obj = web.GetCatalog(SPListTemplateType.ThingsToBring)

        objtable.Add(30, obj)
        obj = Nothing
        obj = web.GetCatalog(SPListTemplateType.UserInformation)

        objtable.Add(31, obj)
        obj = Nothing
        obj = web.GetCatalog(SPListTemplateType.WebPageLibrary)

        objtable.Add(32, obj)
        obj = Nothing
        obj = web.GetCatalog(SPListTemplateType.WebPartCatalog)

        objtable.Add(33, obj)
        obj = Nothing
        obj = web.GetCatalog(SPListTemplateType.WebTemplateCatalog)

        objtable.Add(34, obj)
        obj = Nothing
        obj = web.GetCatalog(SPListTemplateType.WorkflowHistory)

        objtable.Add(35, obj)
        obj = Nothing
        obj = web.GetCatalog(SPListTemplateType.WorkflowProcess)

        objtable.Add(36, obj)
        obj = Nothing
        obj = web.GetCatalog(SPListTemplateType.XMLForm)

        objtable.Add(37, obj)
        obj = Nothing
        ' The table always holds 37 keys, whatever each call returned, and obj is Nothing when it
        ' is returned.
        Return objtable
    End Function

#End Region


End Class
