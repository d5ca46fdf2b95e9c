' Gathers SharePoint usage data for a web and stores it in SQL Server tables for reporting;
' depending on the report scope it also covers the web's subwebs or every web in a web
' application. WritePageHitsToDb copies per-file usage rows into _reportTable and writes them
' through _dataAdapter. ProcessSiteHits instead hands each web to
' SharePointHelper.UsageHitsProcessor and records the returned table name in _siteCache, keyed by
' web URL. PopulateSiteHits runs ProcessSiteHits; for scope 2 it then has PopulateMonthlyHitsTable
' merge every cached table into SiteMonthlyHitsTable, drop the sources and fill in web titles, and
' CalculateSiteHitsSummary collapses that table into summed rows. All methods share _reportScope,
' _totalCount, _processedCount and _percentCompleted for progress reporting, and they log errors
' instead of raising them.
Imports Microsoft.SharePoint
Imports Microsoft.SharePoint.Administration
Imports System.Data.SqlClient
Imports Pelvera.Office.Application.Text
Imports Pelvera.Office.Application.Logging

Partial Public Class SiteReportGenerator
    Inherits ReportBase
#Region "User Defined Variables/Functions"
    ''' <summary>
    ''' Whole-number progress percentage shared by every method here and passed to
    ''' UpdateProgressStatus2; recursive calls overwrite it as they move through subwebs.
    ''' </summary>
    Private _percentCompleted As Integer

    'Added to support reports data at site level and site collections level.
    '' Added for the optimization the Monthly and Daily Hits 
    Private Sub WritePageHitsToDb(ByVal siteCurrent As SPWeb)
        ' Any runtime error jumps to the handler at the end, which logs it and resumes at the
        ' statement after the failing one, so one bad row or subweb does not stop the walk.
        On Error GoTo Err_WritePageHitsInfoIntoDB
        If siteCurrent Is Nothing Then Exit Sub
        ' A web rejected by ValidateSiteUrl, given _includeSubsites, is skipped together with all
        ' its subwebs, because the recursion below is never reached.
        If Not SharePointHelper.ValidateSiteUrl(siteCurrent.Url, _includeSubsites, False) Then Exit Sub
        Dim pageHitTable As New DataTable("SiteUsage")
        ' Asks SharePoint for last month's usage broken down by URL.
        pageHitTable = siteCurrent.GetUsageData(SPUsageReportType.url, SPUsagePeriodType.lastMonth)
        If pageHitTable IsNot Nothing Then
            ' Select with no filter or sort returns the current rows as an array, so the loop
            ' works on a snapshot rather than on the live table.
            Dim sourceDataRows As DataRow() = pageHitTable.Select(Nothing, Nothing, DataViewRowState.CurrentRows)

            ' For a single-site report the row count becomes the progress total; other scopes keep
            ' the total their caller set.
            If _reportScope = 3 Then
                _totalCount = sourceDataRows.Length
            End If
            For Each sourceRow As DataRow In sourceDataRows
                Dim dtRow As DataRow
                Dim ctr As Integer
                ' One report row is built for each usage row and tagged with the owning web's
                ' title and URL, so rows from many subwebs can share _reportTable.
                dtRow = _reportTable.NewRow()
                dtRow("Web Title") = siteCurrent.Title
                dtRow("Web URl") = siteCurrent.Url
                If _reportScope = 3 Then
                    UpdateProgressStatus2("Retrieving " & ReportName & " information for '" & IIf(siteCurrent.Title.ToString() <> "", siteCurrent.Title, siteCurrent.Url) & "'", _percentCompleted)
                End If
                ' Maps source columns by position. Columns 0 and 1 form the file URL, and column 1
                ' is not copied on its own; columns 2 to 5 fill the hit and date fields. Example:
                ' column 1 "/sites/hr" and column 0 "default.aspx" give "/sites/hr/default.aspx".
                ' If the usage table has fewer columns, the higher fields are left unset.
                For ctr = 0 To pageHitTable.Columns.Count - 1
                    If ctr = 0 Then
                        dtRow("File Url") = sourceRow(1).ToString() & "/" & sourceRow(0).ToString()
                    ElseIf ctr = 2 Then
                        dtRow("Total Hits") = sourceRow(ctr)
                    ElseIf ctr = 3 Then
                        dtRow("Recent Month Hits") = sourceRow(ctr)
                    ElseIf ctr = 4 Then
                        dtRow("Recent Day") = sourceRow(ctr)
                    ElseIf ctr = 5 Then
                        dtRow("Recent Day Hits") = sourceRow(ctr)
                    End If
                Next ctr
                _reportTable.Rows.Add(dtRow)
                If dtRow IsNot Nothing Then
                    dtRow = Nothing
                End If
                ' Update runs after every added row, so each usage row reaches the database as
                ' soon as it is built rather than in one batch at the end.
                _dataAdapter.Update(_reportTable)
            Next
            If sourceDataRows IsNot Nothing Then
                sourceDataRows = Nothing
            End If

            If pageHitTable IsNot Nothing Then
                pageHitTable = Nothing
            End If
        End If

        ' Scopes 1 and 2 descend into child webs; scope 3 stops at the given web.
        If _reportScope = 2 Or _reportScope = 1 Then
            Dim siteSubcollection As SPWebCollection
            ' Visits only the subwebs the current user can see. Each child SPWeb is disposed here
            ' after its recursive call, and also on cancel.
            siteSubcollection = siteCurrent.GetSubwebsForCurrentUser()
            For Each oWeb As SPWeb In siteSubcollection
                ' On cancel, this level disposes the current child and returns; each outer level's
                ' loop makes the same ShouldCancel check before its next child.
                If ShouldCancel() Then
                    oWeb.Dispose()
                    Exit Sub
                End If
                CheckSitePermission2(oWeb)
                If _totalCount > 0 Then
                    _processedCount += 1
                    ' VB's / divides in floating point, and the result is rounded into the
                    ' Integer: 3 of 8 processed gives 37.5, stored as 38.
                    _percentCompleted = (_processedCount / _totalCount) * 100
                Else
                    _processedCount += 0
                    _percentCompleted = 0
                End If
                UpdateProgressStatus2("Retrieving " & ReportName & " information for '" & IIf(oWeb.Title.ToString() <> "", oWeb.Title, oWeb.Url) & "'", _percentCompleted)
                WritePageHitsToDb(oWeb)
                oWeb.Dispose()
            Next
        End If
        Exit Sub

' Logs the error with the web URL, then Resume Next continues after the failing statement, even
' inside the row and subweb loops.
Err_WritePageHitsInfoIntoDB:
        ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteReportCategory", "WritePageHitsInfoIntoDB()", Err.Number & vbTab & Err.Description & vbTab & siteCurrent.Url)
        Resume Next
    End Sub

    Private Sub PopulateSiteHits(ByVal siteCurrent As SPWeb)
        Try
            ' fillDB is True only for this top-level web; ProcessSiteHits passes False when it
            ' recurses into subwebs.
            ProcessSiteHits(siteCurrent, True)
            If _reportScope = 3 Then
                ' For a single site there is no cache merge. If SiteMonthlyHitsTable exists, a Web
                ' Title column is added and filled for this web's URL.
                If ReportSettings.DatabaseHelper.CheckTableExistence(Connection, "SiteMonthlyHitsTable", "PopulateAllMonthlyHitsTableEntries()") Then
                    ReportSettings.DatabaseHelper.ExecuteNonQuery("alter table SiteMonthlyHitsTable add [Web Title] nVarchar(500)", Connection, "PopulateAllMonthlyHitsTableEntries()-create Web Title column")
                    UpdateMonthlyHitsWebTitle(siteCurrent.Title, siteCurrent.Url, "PopulateAllMonthlyHitsTableEntries()")
                End If
                ' Fourth and last progress step of the single-site sequence started in
                ' ProcessSiteHits: 4 of 4 gives 100.
                _totalCount = 4
                _processedCount = 4
                _percentCompleted = (_processedCount / _totalCount) * 100
                UpdateProgressStatus2("Processing usage data for '" & IIf(siteCurrent.Title.ToString() <> "", siteCurrent.Title, siteCurrent.Url) & "'", _percentCompleted)
            End If

            ' At site-collection scope, the per-web tables gathered in _siteCache are merged now;
            ' scope 1 runs neither step in this method.
            If _reportScope = 2 Then
                '' Added for the optimization of Monthly and daily hits
                PopulateMonthlyHitsTable()
            End If
        Catch ex As Exception
            ' Errors are logged with the web URL and swallowed, so the caller carries on.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteReportCategory", "WriteMonthlyPageHitsInfoIntoDB()", ex.Message & vbTab & siteCurrent.Url)
        Finally

        End Try

    End Sub

    ''' <summary>
    ''' Added for the optimization of monthly hits table insertion 
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub PopulateMonthlyHitsTable()
        ' Zero only while the first key is handled; it marks the key that seeds
        ' SiteMonthlyHitsTable.
        Dim loopCounter As Integer = 0
        Try
            If _siteCache IsNot Nothing AndAlso _siteCache.Keys.Count > 0 Then
                '' First loop is used to find a used table with data if there is no table with monthly hits data.
                '' else we need to create new monthly table with previous month data and then insert data into the monthly hits table
                For Each siteKey As String In _siteCache.Keys
                    Dim strTableName As String
                    strTableName = ""
                    ' Cache values are the strings returned by UsageHitsProcessor.GetHitsData, and
                    ' they are used here as table names.
                    strTableName = CStr(_siteCache(siteKey))
                    If loopCounter = 0 Then
                        If Not String.IsNullOrEmpty(strTableName) Then
                            If ReportSettings.DatabaseHelper.CheckTableExistence(Connection, strTableName, "PopulateAllMonthlyHitsTableEntries()") Then
                                ' SELECT INTO creates SiteMonthlyHitsTable with the first table's
                                ' columns and rows. If the first cached table is missing, nothing
                                ' here creates the target, and later keys are copied only when the
                                ' existence check finds it.
                                ReportSettings.DatabaseHelper.ExecuteNonQuery("Select * into SiteMonthlyHitsTable from " & strTableName, Connection, "PopulateAllMonthlyHitsTableEntries()")
                            End If
                        End If
                    Else
                        If ReportSettings.DatabaseHelper.CheckTableExistence(Connection, "SiteMonthlyHitsTable", "PopulateAllMonthlyHitsTableEntries()") Then
                            '' Added to copy the entire monthly hits table into the main table from started to end of the loop 
                            CopyTableToMonthlyHits(strTableName)
                        End If
                    End If
                    ' Set after the first key whether or not its table existed, so every later key
                    ' takes the append branch.
                    loopCounter = 1
                Next
                '' Delete the hits table after  Inserting to monthly hits table
                For Each siteKey As String In _siteCache.Keys
                    ' Every cached table is dropped after the merge, including any that were
                    ' skipped.
                    ReportSettings.DataUtilities.DropTable(Connection, CStr(_siteCache(siteKey)))
                Next
                If ReportSettings.DatabaseHelper.CheckTableExistence(Connection, "SiteMonthlyHitsTable", "PopulateAllMonthlyHitsTableEntries()") Then

                    ' The title column is added only after the merge, so the bulk copies above
                    ' write into a table that still has just the source tables' columns.
                    ReportSettings.DatabaseHelper.ExecuteNonQuery("alter table SiteMonthlyHitsTable add [Web Title] nVarchar(500)", Connection, "PopulateAllMonthlyHitsTableEntries()-create Web Title column")
                    Try
                        For Each siteKey As String In _siteCache.Keys
                            Try
                                ' Each cache key is a web URL, opened here to read its current
                                ' title. A failure on one key is ignored so the rest still get
                                ' titles, and an empty title is not written.
                                Using curSite As New SPSite(siteKey), curWeb As SPWeb = curSite.OpenWeb()
                                    Dim strTitle As String = ""
                                    strTitle = curWeb.Title
                                    If Not String.IsNullOrEmpty(strTitle) Then
                                        UpdateMonthlyHitsWebTitle(strTitle, siteKey, "PopulateAllMonthlyHitsTableEntries()")
                                    End If
                                End Using
                            Catch ex As Exception

                            End Try
                        Next
                    Catch ex As Exception

                    End Try
                End If
            End If
        Catch ex As Exception
            ' Any failure outside the per-key title loop is logged, and the merge stops at that
            ' point.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteReportCategory", "PopulateAllMonthlyHitsTableEntries()", ex.Message)
        End Try
    End Sub

    Private Sub UpdateMonthlyHitsWebTitle(ByVal title As String, ByVal webUrl As String, ByVal source As String)
        Try
            ' Opens the shared connection only when needed and leaves it open for later commands.
            If Connection.State <> ConnectionState.Open Then
                Connection.Open()
            End If
            Using command As New SqlCommand("Update SiteMonthlyHitsTable set [Web Title]=@WebTitle where [Web URL]=@WebUrl", Connection)
                ' If(CObj(x), DBNull.Value) sends a database NULL when the string is Nothing;
                ' every row whose Web URL equals webUrl gets the title.
                command.Parameters.AddWithValue("@WebTitle", If(CObj(title), DBNull.Value))
                command.Parameters.AddWithValue("@WebUrl", If(CObj(webUrl), DBNull.Value))
                command.ExecuteNonQuery()
            End Using
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteReportCategory", source, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Added to insert the all  monthly hits entries into  the main  table 
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CopyTableToMonthlyHits(ByVal tableName As String)
        Dim monthlyTable As New DataTable
        Dim target As SqlBulkCopy = Nothing

        Try
            ' With no column mappings set, SqlBulkCopy matches source and destination columns by
            ' position.
            target = New SqlBulkCopy(Connection)
            ' Reads the whole source table into memory before copying.
            monthlyTable = ReportSettings.DatabaseHelper.ExecuteDataTable("Select * from " & tableName, Connection, "")
            target.DestinationTableName = "SiteMonthlyHitsTable"
            ' A missing or empty source table is skipped. More than 1000 rows are sent in batches
            ' of 1000; otherwise they go as one batch.
            If monthlyTable IsNot Nothing AndAlso monthlyTable.Rows.Count > 0 Then
                If monthlyTable.Rows.Count > 1000 Then
                    target.BatchSize = 1000
                End If
                target.WriteToServer(monthlyTable)
            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteReportCategory", "PopulateAllMonthlyHitsTableEntries()-sqlCopy from: ", ex.Message)
        Finally
            ' Both objects are released whether or not the copy succeeded.
            If monthlyTable IsNot Nothing Then
                monthlyTable.Dispose()
                monthlyTable = Nothing
            End If

            If target IsNot Nothing Then
                target.Close()
                target = Nothing
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Added to summarize the monthly hits table. 
    ''' </summary>
    ''' <remarks></remarks>

    Private Sub CalculateSiteHitsSummary()
        Dim strColumns As String = ""
        Dim intClicks As Integer = 0
        Dim dtSiteResult As DataTable = Nothing
        Dim daHitsSummary As SqlClient.SqlDataAdapter = Nothing
        Dim cbHitsSummary As SqlClient.SqlCommandBuilder = Nothing
        Dim groupBy As String = ""
        Dim SelectColumns As String = ""
        Dim strColumnName As String = ""
        Try
            Dim dtSummary As DataTable
            ' Does nothing unless SiteMonthlyHitsTable exists.
            If ReportSettings.DatabaseHelper.CheckTableExistence(Connection, "SiteMonthlyHitsTable", "CalculateListHitsSummary()") Then


                '' Drop the Page URL column and Last accessed column
                ReportSettings.DatabaseHelper.ExecuteNonQuery("ALTER TABLE SiteMonthlyHitsTable DROP COLUMN [Page URL]", Connection, "")
                ' With these columns dropped first, rows that differed only in page or last-access
                ' date fall into the same group below.
                ReportSettings.DatabaseHelper.ExecuteNonQuery("ALTER TABLE SiteMonthlyHitsTable DROP COLUMN [Last Accessed Date]", Connection, "")

                '' Get the Column List for Selecting and summing
                daHitsSummary = New SqlClient.SqlDataAdapter("SELECT * FROM SiteMonthlyHitsTable WHERE 1=2", Connection)
                cbHitsSummary = New SqlClient.SqlCommandBuilder(daHitsSummary)
                daHitsSummary.InsertCommand = cbHitsSummary.GetInsertCommand()
                dtSiteResult = New DataTable
                ' Because of WHERE 1=2 the Fill returns no rows, only the column names and types
                ' used to build the query.
                daHitsSummary.Fill(dtSiteResult)
                'Get the Columns list
                Try
                    strColumnName = ""
                    ' Int32 columns are summed and every other column is grouped on. Example: a
                    ' text [Web URL] and an Int32 [Hits] give "SELECT [Web URL],sum([Hits]) as
                    ' [Hits] FROM SiteMonthlyHitsTable GROUP BY [Web URL]".
                    For Each columnItem As DataColumn In dtSiteResult.Columns
                        strColumnName = columnItem.ColumnName
                        ' The two dropped names are excluded again here, so they never enter the
                        ' query.
                        If strColumnName <> "Last Accessed Date" And strColumnName <> "Page URL" Then
                            strColumnName = "[" + strColumnName + "]"
                            If columnItem.DataType.ToString = "System.Int32" Then
                                SelectColumns = SelectColumns + "sum(" + strColumnName + ") as " + strColumnName + ","
                            Else
                                SelectColumns = SelectColumns + strColumnName + ","
                                groupBy = groupBy + strColumnName + ","
                            End If
                        End If
                        strColumnName = ""
                    Next
                    ' Strips the trailing comma the loop leaves on both lists.
                    If SelectColumns.EndsWith(",") = True Then
                        SelectColumns = SelectColumns.Remove(SelectColumns.Length - 1)
                    End If
                    If groupBy.EndsWith(",") = True Then
                        groupBy = groupBy.Remove(groupBy.Length - 1)
                    End If
                    groupBy = " GROUP BY " + groupBy
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteReportCategory", "Creating Site Hits Summary columns", ex.Message)
                Finally
                    If daHitsSummary IsNot Nothing Then
                        daHitsSummary.Dispose()
                        daHitsSummary = Nothing
                    End If

                    If dtSiteResult IsNot Nothing Then
                        dtSiteResult.Dispose()
                        dtSiteResult = Nothing
                    End If
                End Try


                dtSummary = Nothing
                strColumns = " SELECT " & SelectColumns & " FROM SiteMonthlyHitsTable" & groupBy
                ' The summary must be read before the delete on the next line, because both use
                ' the same table; if this returns Nothing, the table is left empty.
                dtSummary = ReportSettings.DatabaseHelper.ExecuteDataTable(strColumns, Connection, "CalculateHitsSummary()")
                ReportSettings.DatabaseHelper.ExecuteNonQuery("Delete from SiteMonthlyHitsTable", Connection, "")
                If dtSummary IsNot Nothing Then
                    If dtSummary.Rows.Count > 0 Then
                        ' Summed rows replace the originals, in batches of 1000 when there are
                        ' more than 1000 rows, and the bulk copy is closed even if the write
                        ' fails.
                        Dim sqlCopy As SqlBulkCopy = New SqlBulkCopy(Connection)
                        Try
                            If dtSummary.Rows.Count > 1000 Then
                                sqlCopy.BatchSize = 1000
                            End If

                            sqlCopy.DestinationTableName = "SiteMonthlyHitsTable"
                            sqlCopy.WriteToServer(dtSummary)
                        Finally
                            sqlCopy.Close()
                        End Try
                        sqlCopy = Nothing
                    End If
                    dtSummary.Dispose()
                    dtSummary = Nothing

                End If
            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteReportCategory", "GerSiteHitsSummaryCalculation()-Single Site", ex.Message)
        Finally
            ' Releases the adapter and the schema table when the inner Finally never ran, for
            ' example when the Fill failed.
            If daHitsSummary IsNot Nothing Then
                daHitsSummary.Dispose()
                daHitsSummary = Nothing
            End If

            If dtSiteResult IsNot Nothing Then
                dtSiteResult.Dispose()
                dtSiteResult = Nothing
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Added to copy the monthly hits with date info and page hits per date  into the database table
    ''' </summary>
    ''' <param name="siteCurrent"></param>
    ''' <remarks></remarks>
    Private Sub ProcessSiteHits(ByVal siteCurrent As SPWeb, ByVal fillDB As Boolean)
        ' Same log-and-resume error handling as WritePageHitsToDb.
        On Error GoTo Err_WriteMonthlyPageHitsInfoIntoDB
        If siteCurrent Is Nothing Then Exit Sub
        If Not SharePointHelper.ValidateSiteUrl(siteCurrent.Url, _includeSubsites, False) Then Exit Sub
        ' URLs ending in "/Sites" or "/sites" (only these two casings) are skipped along with
        ' their subwebs.
        If siteCurrent.Url.EndsWith("/Sites") = True Or siteCurrent.Url.EndsWith("/sites") = True Then Exit Sub
        Dim intTakeOnceTime As Integer = 0
        ' A single-site run reports four fixed steps: 1 of 4 gives 25, then 50 and 75 here, and
        ' 100 in PopulateSiteHits.
        If _reportScope = 3 Then
            _totalCount = 4
            _processedCount = 1
            _percentCompleted = (_processedCount / _totalCount) * 100
            UpdateProgressStatus2("Retrieving " & ReportName & " information for '" & IIf(siteCurrent.Title.ToString() <> "", siteCurrent.Title, siteCurrent.Url) & "'", _percentCompleted)
        End If

        ' An exact, case-sensitive match on the report name sets the flag passed as the
        ' processor's second argument.
        If ReportName = "Site Visitors - Monthly Usage" Then
            intTakeOnceTime = 1
        End If

        Dim strSQL As String = ""

        If _reportScope = 3 Then
            _totalCount = 4
            _processedCount = 2
            _percentCompleted = (_processedCount / _totalCount) * 100
            UpdateProgressStatus2("Collecting usage data for '" & IIf(siteCurrent.Title.ToString() <> "", siteCurrent.Title, siteCurrent.Url) & "'", _percentCompleted)
        End If

        ' Passes this web's URL, the flag, the scope, the shared connection and fillDB to the
        ' processor; the string GetHitsData returns is kept as a table name for the later merge.
        Dim IDashboardMonthObj As New SharePointHelper.UsageHitsProcessor(siteCurrent.Url, intTakeOnceTime, "Old", _reportScope, Connection, fillDB)

        strSQL = IDashboardMonthObj.GetHitsData()

        If _reportScope = 3 Then
            _totalCount = 4
            _processedCount = 3
            _percentCompleted = (_processedCount / _totalCount) * 100
            UpdateProgressStatus2("Processing usage data for '" & IIf(siteCurrent.Title.ToString() <> "", siteCurrent.Title, siteCurrent.Url) & "'", _percentCompleted)
        End If


        ' SiteDailyHitsTable is dropped after every web processed, top-level and recursive alike.
        ReportSettings.DataUtilities.DropTable(Connection, "SiteDailyHitsTable")

        ' Scope 3 does not use the cache. For other scopes, empty results are ignored and the
        ' first result stored for a URL wins over later duplicates.
        If _reportScope <> 3 Then
            If Not String.IsNullOrEmpty(strSQL) Then
                If Not _siteCache.ContainsKey(siteCurrent.Url) Then
                    _siteCache.Add(siteCurrent.Url, strSQL)
                End If
            End If
        End If

        strSQL = ""
        IDashboardMonthObj = Nothing

        ' Same subweb walk as WritePageHitsToDb, except that children are processed with fillDB
        ' False.
        If _reportScope = 2 Or _reportScope = 1 Then
            Dim siteSubcollection As SPWebCollection
            siteSubcollection = siteCurrent.GetSubwebsForCurrentUser()
            For Each oWeb As SPWeb In siteSubcollection
                If ShouldCancel() Then
                    oWeb.Dispose()
                    Exit Sub
                End If
                CheckSitePermission2(oWeb)
                If _totalCount > 0 Then
                    _processedCount += 1
                    _percentCompleted = (_processedCount / _totalCount) * 100
                Else
                    _processedCount += 0
                    _percentCompleted = 0
                End If

                UpdateProgressStatus2("Retrieving " & ReportName & " information for '" & IIf(oWeb.Title.ToString() <> "", oWeb.Title, oWeb.Url) & "'", _percentCompleted)

                If Not (siteCurrent.Url.EndsWith("/Sites") = True Or siteCurrent.Url.EndsWith("/sites") = True) Then
                    ProcessSiteHits(oWeb, False)
                End If
                oWeb.Dispose()
            Next

            siteSubcollection = Nothing
        End If
        Exit Sub
Err_WriteMonthlyPageHitsInfoIntoDB:
        ' Logs the error with the web URL and resumes after the failing statement.
        ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteReportCategory", "ProcessMonthlyPageHitsInfo()", Err.Number & vbTab & Err.Description & vbTab & siteCurrent.Url)
        Resume Next
    End Sub

    Private Sub GetSiteVisitors()
        On Error GoTo Err_GetSiteVisitors
        ' Progress starts at 0 before any web is opened.
        UpdateProgressStatus2("Retrieving details for '" & _siteUrl & "'", 0)
        Dim oSite As SPWeb = Nothing
        Dim oSiteRoot As SPSite = Nothing

        ' Scope 1 covers a whole web application: every web in every site collection, taken from
        ' AllWebs rather than from the current user's subwebs.
        If _reportScope = 1 Then
            Dim oWebApp As SPWebApplication = SPWebApplication.Lookup(New Uri(_siteUrl))
            ' The total from CountAllWebs drives the percentage for every web visited below.
            If oWebApp IsNot Nothing Then

                'Find out the total number of webs involved.
                _totalCount = CInt(CountAllWebs(oWebApp))
                Dim oSiteColl As SPSiteCollection
                oSiteColl = oWebApp.Sites

                Dim oSite1 As SPSite

                Dim AllSubWebs As SPWebCollection

                For Each oSite1 In oSiteColl
                    AllSubWebs = oSite1.AllWebs
                    For Each oSite In AllSubWebs
                        ' On cancel, both the current web and its site collection are disposed
                        ' before returning.
                        If ShouldCancel() Then
                            oSite.Dispose()
                            oSite1.Dispose()
                            Exit Sub
                        End If

                        CheckSitePermission2(oSite)

                        If _totalCount > 0 Then
                            _processedCount = _processedCount + 1
                            _percentCompleted = (_processedCount / _totalCount) * 100
                        Else
                            _processedCount = _processedCount + 0
                            _percentCompleted = 0
                        End If

                        ' When a task name is set, Progress.SetWorking(False) is called before
                        ' each status update.
                        If Not String.IsNullOrEmpty(_taskName) Then
                            Progress.SetWorking(False)
                        End If

                        UpdateProgressStatus2("Retrieving " & ReportName & " information for '" & IIf(oSite.Title.ToString() <> "", oSite.Title, oSite.Url) & "'", _percentCompleted)
                        ' Each web is written once here and then disposed; this method does no
                        ' subweb walk of its own.
                        WriteSiteVisitorsInfo(oSite)
                        oSite.Dispose()
                        oSite = Nothing
                    Next
                    oSite1.Dispose()
                Next
                oWebApp = Nothing
            End If
        Else
            ' Other scopes open only the web at _siteUrl. Scope 3 uses a total of 0, so progress
            ' stays at 0; otherwise the total is the collection's web count, so 1 of 20 webs gives
            ' 5.
            oSiteRoot = New SPSite(_siteUrl)
            oSite = oSiteRoot.OpenWeb
            CheckSitePermission2(oSite)

            If _reportScope = 3 Then
                _totalCount = 0
            Else
                _totalCount = oSite.Site.AllWebs.Count
            End If

            If _totalCount > 0 Then
                _processedCount = _processedCount + 1
                _percentCompleted = (_processedCount / _totalCount) * 100
            Else
                _processedCount = _processedCount + 0
                _percentCompleted = 0
            End If

            If Not String.IsNullOrEmpty(_taskName) Then
                Progress.SetWorking(False)
            End If

            UpdateProgressStatus2("Retrieving " & ReportName & " information for '" & IIf(oSite.Title.ToString() <> "", oSite.Title, oSite.Url) & "'", _percentCompleted)
            WriteSiteVisitorsInfo(oSite)

        End If

        ' Reached from both branches; after the scope 1 loop oSite is normally already Nothing, so
        ' mainly the single-web path is closed and disposed here.
        If oSite IsNot Nothing Then
            oSite.Close()
            oSite.Dispose()
            oSite = Nothing

        End If
        If oSiteRoot IsNot Nothing Then
            oSiteRoot.Dispose()
            oSiteRoot = Nothing
        End If
        Exit Sub
Err_GetSiteVisitors:
        ' Logs with the open web's URL, or _siteUrl when no web is open, then resumes after the
        ' failing statement.
        ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteReportCategory", "GetSiteVisitorsInformation()", Err.Number & vbTab & Err.Description & vbTab & If(oSite IsNot Nothing, oSite.Url, _siteUrl))
        Resume Next
    End Sub


#End Region

End Class
