' Turns SharePoint usage hits into a per-list monthly hit summary in the SQL table
' SiteMonthlyHitsTable, and builds EventCache change queries. ProcessMonthlyPageHits walks webs
' and records, per web URL, the name of the hits table its reader produced in _resultsByUrl.
' PopulateMonthlyHitsTable merges those tables into SiteMonthlyHitsTable. UpdateMonthlyHits
' derives a [List Name] column and collapses rows into sums, and SaveListTypeHits removes rows of
' lists outside the template filter. All share _connection, _reportScope, _listFilter and
' _currentWeb, and most failures are written to ErrorLog and then passed over rather than
' rethrown.
Imports System.Data.SqlClient
Imports Microsoft.SharePoint
Imports Pelvera.Office.Application.Logging
Imports Pelvera.Office.Application.Text

Partial Public Class ListReportGenerator
    Inherits ReportBase

#Region "Private Functions"

    ''' <summary>
    ''' For each list template named in the filter, this deletes the hit rows of every list in
    ''' listColl whose base template matches none of the selected templates' types. At scope 1 it
    ''' repeats for every sub-web.
    ''' </summary>
    Private Sub SaveListTypeHits(ByVal web As SPWeb, ByVal listColl As SPListCollection)
        Try


            Dim listTempCollection As SPListTemplateCollection
            listTempCollection = web.ListTemplates
            Dim whereQuery As String = ""
            Dim selectedTemplates() As String
            Dim tempStr As String

            Dim listTemp As SPListTemplate
            Dim i As Integer
            Dim splist As SPList

            ' _listFilter holds one template name or several joined by "|", for example
            ' "Tasks|Calendar" gives two names to match against template names.
            If _listFilter.Contains("|") Then
                selectedTemplates = _listFilter.Split("|"c)
            Else
                selectedTemplates = New String(1) {}
                selectedTemplates(0) = _listFilter
            End If
            ' Deletion only happens inside a template whose name appears in the filter, so a
            ' filter naming no existing template deletes nothing.
            For Each listTemp In listTempCollection

                ' The cancel check runs before each template and again before each list, so a
                ' cancelled report stops mid-pass and also skips the sub-web recursion below.
                If NeedToCancelReportDataCollection2() Then Exit Sub
                Try
                    For i = 0 To selectedTemplates.Length - 1
                        If listTemp.Name = selectedTemplates(i) Then
                            whereQuery = listTemp.Type
                            For Each splist In listColl
                                If NeedToCancelReportDataCollection2() Then Exit Sub
                                Try

                                    ' The test covers every selected template, not just listTemp.
                                    ' Each later matching template repeats the same deletes, which
                                    ' then find no rows left.
                                    If Not IsSelectedListType(listTempCollection, selectedTemplates, splist.BaseTemplate) Then
                                        ' Rows are matched on [List Name] equal to the list title
                                        ' and [Web URL] equal to this web, so the table must
                                        ' already have the [List Name] column added by
                                        ' AddListNameColumn.
                                        tempStr = "Delete from SiteMonthlyHitsTable where [List Name]=@listName and [Web URL]=@webUrl"
                                        ' A failed delete is logged by ExecuteHitsTableCommand and
                                        ' the loop moves on to the next list.
                                        ExecuteHitsTableCommand(tempStr, "GetListMonthlyHitsForSelectedListType()", New SqlParameter("@listName", CStr(splist.Title)), New SqlParameter("@webUrl", CStr(web.Url)))
                                    End If
                                Catch ex As Exception
                                End Try
                            Next
                            whereQuery = ""
                        End If
                    Next
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteReportCategory", "GetListMonthlyHitsForSelectedListType()-1", ex.Message)
                End Try
            Next
            ' At scope 1 the same filtering recurses through every sub-web, each with its own list
            ' collection, and each sub-web is disposed after its pass.
            If _reportScope = 1 Then
                Dim webColl As SPWebCollection
                Dim subWeb As SPWeb
                webColl = web.Webs
                For Each subWeb In webColl
                    Try
                        SaveListTypeHits(subWeb, subWeb.Lists)
                        subWeb.Dispose()
                    Catch ex As Exception
                    End Try
                Next

            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteReportCategory", "GetListMonthlyHitsForSelectedListType()", ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Returns True when some template in the collection has the list's base template type and its
    ''' name is among the selected names. A list whose type belongs to no selected template gives
    ''' False and is deleted by the caller.
    ''' </summary>
    Private Function IsSelectedListType(ByVal templates As SPListTemplateCollection, ByVal names() As String, ByVal baseTemplate As SPListTemplateType) As Boolean
        For Each t As SPListTemplate In templates
            If t.Type = baseTemplate AndAlso Array.IndexOf(names, t.Name) >= 0 Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' Adds and fills the [List Name] column that grouping and list-type filtering rely on, taking
    ''' it from the first path segment of [Page URL] and, for paths under "lists/", from the second.
    ''' </summary>
    Private Sub AddListNameColumn()
        Dim query As String = ""
        Dim qryListName As String = ""

        Dim dtSiteChanges As DataTable
        Dim dr As DataRow
        Dim PageUrl, listName, webUrl As String
        Try
            query = "ALTER TABLE SiteMonthlyHitsTable ADD [List Name] nVarchar(300)"
            ' charindex gives the 1-based slash position and substring from 0 keeps one fewer
            ' character. So 'lists/Tasks/AllItems.aspx' gives charindex 6 and [List Name] 'lists',
            ' and 'Shared Documents/a.docx' gives 'Shared Documents'.
            qryListName = "UPDATE SiteMonthlyHitsTable SET [List Name] =substring([Page URL],0,(SELECT charindex('/',[Page URL])))"
            ' Both statements run only when the table exists. The ALTER fails if the column is
            ' already there, and the whole method then goes to the outer Catch.
            If ReportSettings.DatabaseHelper.CheckTableExistence(_connection, "SiteMonthlyHitsTable", "ConstructQueryToCreateListNameField()") Then
                ReportSettings.DatabaseHelper.ExecuteNonQuery(query, _connection, "WriteListHitsMonthlyInfoIntoDB()")

                ReportSettings.DatabaseHelper.ExecuteNonQuery(qryListName, _connection, "WriteListHitsMonthlyInfoIntoDB()")

                dtSiteChanges = Nothing

                ' Rows whose first segment is literally 'lists' hold generic list pages, so their
                ' real list name is the next segment and is fixed row by row.
                dtSiteChanges = ReportSettings.DatabaseHelper.ExecuteDataTable("SELECT * from SiteMonthlyHitsTable where [List Name]='lists'", _connection, "ConstructQueryToCreateListNameField()")

                If Not (dtSiteChanges Is Nothing) Then
                    If dtSiteChanges.Rows.Count > 0 Then
                        For Each dr In dtSiteChanges.Rows
                            Try

                                PageUrl = dr("Page URL")


                                listName = dr("List Name")
                                webUrl = ""
                                If Not String.IsNullOrEmpty(PageUrl) Then
                                    ' Substring(6) drops the six characters of "lists/".
                                    ' 'lists/Tasks/AllItems.aspx' becomes 'Tasks/AllItems.aspx'
                                    ' and then 'Tasks'. If no later slash exists, IndexOf returns
                                    ' -1, the call throws inside the per-row Try and that row
                                    ' keeps 'lists'.
                                    webUrl = PageUrl.Substring(6)
                                    webUrl = webUrl.Substring(0, webUrl.IndexOf("/"))
                                    ' Updates every row with the same [Page URL], so duplicate
                                    ' page rows all receive the same list name.
                                    ExecuteHitsTableCommand("Update SiteMonthlyHitsTable set [List Name]=@listName where [Page URL]=@pageUrl", "ConstructQueryToCreateListNameField()", New SqlParameter("@listName", webUrl), New SqlParameter("@pageUrl", PageUrl))
                                End If
                            Catch ex As Exception
                            End Try
                        Next
                    End If
                End If
            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteReportCategory", "WriteListHitsMonthlyInfoIntoDB()-creating ListName column ", ex.Message & vbTab & _currentWeb.Url)
        End Try

    End Sub

    ''' <summary>
    ''' Builds SiteMonthlyHitsTable from the per-web hits tables gathered in _resultsByUrl, which
    ''' ProcessMonthlyPageHits must have filled first.
    ''' </summary>
    Private Sub PopulateMonthlyHitsTable()

        Dim query As String = ""
        Dim queryListName As String = ""
        Dim i As Integer
        Dim finalQuery As String = ""

        Try


            If _resultsByUrl IsNot Nothing Then
                If _resultsByUrl.Keys.Count > 0 Then

                    For Each webUrl As String In _resultsByUrl.Keys
                        query = ""
                        query = _resultsByUrl(webUrl)
                        ' i is 0 only for the first key. That table is copied with SELECT INTO,
                        ' which creates SiteMonthlyHitsTable with the same columns, and every
                        ' later table is appended to it.
                        If i = 0 Then
                            If Not String.IsNullOrEmpty(query) Then
                                ' query holds a table name here, so existence is checked on it. If
                                ' the first source table is missing, SiteMonthlyHitsTable is not
                                ' created and later entries are skipped unless the table already
                                ' exists.
                                If ReportSettings.DatabaseHelper.CheckTableExistence(_connection, query, "PopulateAllMonthlyHitsTableEntries()") Then
                                    ReportSettings.DatabaseHelper.ExecuteNonQuery("Select * into SiteMonthlyHitsTable from " & query, _connection, "PopulateAllMonthlyHitsTableEntries()")
                                End If
                            End If
                        Else
                            If ReportSettings.DatabaseHelper.CheckTableExistence(_connection, "SiteMonthlyHitsTable", "PopulateAllMonthlyHitsTableEntries()") Then
                                BulkCopyHitsTable(query)
                            End If

                        End If

                        i = 1
                    Next

                    If Not String.IsNullOrEmpty(queryListName) Then
                        queryListName = queryListName.Trim()

                        If queryListName.EndsWith("UNION") Then

                            queryListName = queryListName.Remove(queryListName.Length - 5, 5)
                        End If
                        finalQuery &= queryListName
                        ReportSettings.DatabaseHelper.ExecuteNonQuery(finalQuery, _connection, "PopulateAllMonthlyHitsTableEntries()")
                    End If
                End If


            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ListReportCategory", "PopulateAllMonthlyHitsTableEntries()", ex.Message)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Appends all rows of the named source table to SiteMonthlyHitsTable. Columns are matched by
    ''' position, so the source must have the same column order as the table that SELECT INTO
    ''' created from the first source.
    ''' </summary>
    Private Sub BulkCopyHitsTable(ByVal sourceTbl As String)
        Dim dt As New DataTable
        Dim sqlCopy As SqlBulkCopy = Nothing
        Try
            sqlCopy = New SqlBulkCopy(_connection)
            dt = ReportSettings.DatabaseHelper.ExecuteDataTable("Select * from " & sourceTbl, _connection, "")
            sqlCopy.DestinationTableName = "SiteMonthlyHitsTable"
            If dt IsNot Nothing Then
                If dt.Rows.Count > 0 Then
                    ' Above 1000 rows the copy is sent in batches of 1000. Otherwise the default
                    ' batch size of 0 sends everything in one batch.
                    If dt.Rows.Count > 1000 Then
                        sqlCopy.BatchSize = 1000
                    End If
                    sqlCopy.WriteToServer(dt)
                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ListReportCategory", "PopulateAllMonthlyHitsTableEntries()-sqlCopy from: ", ex.Message)
        Finally


            ' Runs whether or not the copy failed, releasing the loaded rows and closing the bulk
            ' copier. Failures are only logged, so the caller continues with the next source
            ' table.
            If dt IsNot Nothing Then
                dt.Dispose()
                dt = Nothing
            End If
            If sqlCopy IsNot Nothing Then
                sqlCopy.Close()
                sqlCopy = Nothing
            End If
        End Try
    End Sub


    ''' <summary>
    ''' Runs one parameterized statement on the shared connection. Any error is logged under
    ''' location and not rethrown, so callers in loops keep going.
    ''' </summary>
    Private Sub ExecuteHitsTableCommand(ByVal commandText As String, ByVal location As String, ByVal ParamArray parameters() As SqlParameter)
        Try
            Using cmd As New SqlCommand(commandText, _connection)
                ' Values go in as parameters rather than into the text, so list titles and URLs
                ' containing quotes do not change the SQL.
                cmd.Parameters.AddRange(parameters)
                cmd.ExecuteNonQuery()
            End Using
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ListReportCategory", location, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The order matters: AddListNameColumn reads [Page URL] to fill [List Name], and
    ''' CalculateListHitsSummary2 then drops [Page URL] and groups on [List Name].
    ''' </summary>
    Private Sub UpdateMonthlyHits()
        AddListNameColumn()
        CalculateListHitsSummary2()

    End Sub

    ''' <summary>
    ''' Collapses SiteMonthlyHitsTable into one row per distinct combination of its non-integer
    ''' columns, summing the integer columns, and writes the result back into the same table.
    ''' </summary>
    Private Sub CalculateListHitsSummary2()
        Dim cb As SqlCommandBuilder = Nothing
        Dim da As SqlDataAdapter = Nothing
        Dim ds As DataTable = Nothing
        Dim selectQuery As String = ""
        Dim count As Integer = 0

        Dim columns As String = ""
        Dim whereQuery As String = ""

        Dim query As String = ""


        Try
            Dim siteHitsSummary As DataTable
            If ReportSettings.DatabaseHelper.CheckTableExistence(_connection, "SiteMonthlyHitsTable", "CalculateListHitsSummary()") Then
                ' Dropping these two columns before reading the schema keeps per-page and per-date
                ' values out of the grouping, so pages of the same list merge into one row.
                ReportSettings.DatabaseHelper.ExecuteNonQuery("ALTER TABLE SiteMonthlyHitsTable DROP COLUMN [Page URL]", _connection, "")
                ReportSettings.DatabaseHelper.ExecuteNonQuery("ALTER TABLE SiteMonthlyHitsTable DROP COLUMN [Last Accessed Date]", _connection, "")

                ' WHERE 1=2 returns no rows, so Fill loads only the column names and types used to
                ' build the aggregate query.
                da = New SqlDataAdapter("SELECT * FROM SiteMonthlyHitsTable WHERE 1=2", _connection)
                cb = New SqlCommandBuilder(da)
                da.InsertCommand = cb.GetInsertCommand()
                ds = New DataTable()
                da.Fill(ds)
                Try

                    Dim columnName As String = ""
                    ' Columns keep table order, so the summary's columns come out in that same
                    ' order and the later bulk copy, which matches by position, lines them up with
                    ' the table.
                    For Each column As DataColumn In ds.Columns
                        columnName = column.ColumnName
                        If columnName = "Last Accessed Date" Or columnName = "Page URL" Then
                            GoTo TryNext
                        Else
                            columnName = "[" & columnName & "]"
                            ' Int32 columns are summed and every other column goes into both
                            ' SELECT and GROUP BY. For example, rows (Tasks, 3) and (Tasks, 5)
                            ' with one integer column become (Tasks, 8).
                            If column.DataType.ToString = "System.Int32" Then
                                columns &= "sum(" & columnName & ") as " & columnName & ","
                            Else
                                columns &= columnName & ","
                                whereQuery &= columnName & ","
                            End If


                        End If
TryNext:
                        columnName = ""
                    Next

                    If columns.EndsWith(",") Then
                        columns = columns.Remove(columns.Length - 1)
                    End If
                    If whereQuery.EndsWith(",") Then
                        whereQuery = whereQuery.Remove(whereQuery.Length - 1)
                    End If
                    ' Drop the trailing comma first, so "[List Name],[Web URL]," becomes " GROUP
                    ' BY [List Name],[Web URL]".
                    whereQuery = " GROUP BY " & whereQuery
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteReportCategory", "Creating listHitsSummary columns", ex.Message)
                Finally
                    If da IsNot Nothing Then
                        da.Dispose()
                        da = Nothing
                    End If


                    If ds IsNot Nothing Then
                        ds.Dispose()
                        ds = Nothing

                    End If
                End Try


                siteHitsSummary = Nothing
                ' Rows with an empty [List Name] or one equal to '_vti_bin' are left out of the
                ' summary and so are gone once the table is refilled.
                selectQuery = " SELECT " & columns & " FROM SiteMonthlyHitsTable" & " WHERE [List Name]<>''" & " and [List Name]<>'_vti_bin' " & whereQuery
                siteHitsSummary = ReportSettings.DatabaseHelper.ExecuteDataTable(selectQuery, _connection, "CalculateHitsSummary()")

                ' The table is emptied before the summary rows are checked. Afterwards it holds
                ' only the grouped rows, or nothing if the summary returned none.
                ReportSettings.DatabaseHelper.ExecuteNonQuery("Delete from SiteMonthlyHitsTable", _connection, "")
                If Not siteHitsSummary Is Nothing Then
                    If siteHitsSummary.Rows.Count > 0 Then
                        Dim sqlCopy As SqlBulkCopy
                        sqlCopy = New SqlBulkCopy(_connection)
                        If siteHitsSummary.Rows.Count > 1000 Then
                            sqlCopy.BatchSize = 1000
                        End If
                        sqlCopy.DestinationTableName = "SiteMonthlyHitsTable"
                        ' The summary is written back into the same table it was read from, so its
                        ' column count and order must match the table after the two columns were
                        ' dropped.
                        sqlCopy.WriteToServer(siteHitsSummary)
                        sqlCopy.Close()
                        sqlCopy = Nothing
                    End If
                    siteHitsSummary.Dispose()
                    siteHitsSummary = Nothing
                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteReportCategory", "GerSiteHitsSummaryCalculation()-Single Site", ex.Message)
        Finally


            If da IsNot Nothing Then
                da.Dispose()
                da = Nothing
            End If


            If ds IsNot Nothing Then
                ds.Dispose()
                ds = Nothing

            End If
        End Try

    End Sub


    ''' <summary>
    ''' Asks a UsageHitsProcessor for this web's hits data and, at scope 1, recurses through every
    ''' sub-web. Results go to _resultsByUrl for PopulateMonthlyHitsTable, or at scope 3 only to
    ''' progress reports.
    ''' </summary>
    Private Sub ProcessMonthlyPageHits(ByVal web As SPWeb, ByVal isProductionOn As Boolean)
        ' Any failing statement is logged with the web URL and execution resumes at the next
        ' statement, so one bad web or sub-web does not stop the walk.
        On Error GoTo Handler
        Dim dayId As Integer
        Dim reader As SharePointHelper.UsageHitsProcessor
        If Not web Is Nothing Then

            If SharePointHelper.ValidateSiteUrl(web.Url, SettingsLoaded, False) Then
                dayId = 0
                Dim htable As String = ""
                ' Scope 3 passes the current list title to the reader. Scope 2 is rewritten to 3
                ' in the shared field, so this call and any later ones behave as scope 3,
                ' including the branch at the storing step.
                If _reportScope = 3 Or _reportScope = 2 Then
                    If _reportScope = 3 Then
                        ReportProgress("Retrieving " & _reportName & " information for '" & _currentListTitle & "'", 50)
                        reader = New SharePointHelper.UsageHitsProcessor(web.Url, dayId, "Old", _reportScope, _connection, isProductionOn, _currentListTitle)
                    Else
                        _reportScope = 3
                        ReportProgress("Retrieving " & _reportName & " information for '" & _currentWeb.Title & "'", 50)
                        reader = New SharePointHelper.UsageHitsProcessor(web.Url, dayId, "Old", _reportScope, _connection, isProductionOn)
                    End If
                Else
                    reader = New SharePointHelper.UsageHitsProcessor(web.Url, dayId, "Old", _reportScope, _connection, isProductionOn)
                End If
                ' GetHitsData returns the name of the hits table the reader produced. An empty
                ' name means there is nothing to record.
                htable = reader.GetHitsData()
                ' SiteDailyHitsTable is dropped after every web, so nothing from it carries over
                ' to the next web.
                ReportSettings.DataUtilities.DropTable(_connection, "SiteDailyHitsTable")

                ' Only scopes other than 3 store results. The first table name per URL is kept and
                ' a repeated URL is ignored.
                If _reportScope <> 3 Then
                    If Not String.IsNullOrEmpty(htable) Then
                        If Not _resultsByUrl.ContainsKey(web.Url) Then
                            _resultsByUrl.Add(web.Url, htable)
                        End If
                    End If
                Else
                    'progress 75
                    If String.IsNullOrEmpty(_currentListTitle) Then
                        ReportProgress("Retrieving " & _reportName & " information for '" & _currentWeb.Title & "'", 75)
                    Else
                        ReportProgress("Retrieving " & _reportName & " information for '" & _currentListTitle & "'", 75)
                    End If
                End If
                htable = ""
                reader = Nothing
            End If
            If _reportScope = 1 Then
                If web.Webs.Count > 0 Then
                    For Each subWeb As SPWeb In web.Webs
                        _processedCount += 1
                        If _totalCount >= _processedCount Then
                            ' Progress is the share of sub-webs processed, capped below 97 so the
                            ' final steps can report the end. With 30 of 40 done it reports 75,
                            ' and with 39 of 40 (97.5) it reports nothing.
                            If (_processedCount / _totalCount * 100) < 97 Then
                                ReportProgress("Retrieving " & _reportName & " information for '" & subWeb.Title & "'", CInt(_processedCount / _totalCount * 100))
                            End If
                        End If
                        ' Sub-webs are always processed with isProductionOn False, whatever value
                        ' the top-level call received.
                        ProcessMonthlyPageHits(subWeb, False)
                        subWeb.Dispose()
                    Next
                End If
            End If
        End If
        Exit Sub
Handler:
        ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteReportCategory", "ProcessMonthlyPageHitsInfo()", Err.Number & vbTab & Err.Description & vbTab & web.Url)
        Resume Next
    End Sub

    ''' <summary>
    ''' Runs the same SQL query against every content database of the web's web application and
    ''' returns all rows merged into one table.
    ''' </summary>
    Private Function GetContentDatabaseData(ByVal web As SPWeb, ByVal query As String, Optional ByVal containsFeatureLibs As String = "") As DataTable
        Dim connectionString As String = ""
        Dim da As SqlDataAdapter = Nothing
        Dim contentDbConnection As SqlConnection = Nothing
        Dim resultTable As DataTable
        Dim fillTable As DataTable
        Dim webApplication As Microsoft.SharePoint.Administration.SPWebApplication = Nothing


        resultTable = New DataTable()
        fillTable = New DataTable()
        ' From here on a failing statement is logged with the query and execution resumes at the
        ' next statement. A database that cannot be opened is therefore skipped and the others are
        ' still queried.
        On Error GoTo Handler

        webApplication = web.Site.WebApplication

        If Not webApplication Is Nothing Then
            If webApplication.ContentDatabases.Count > 0 Then

                For Each db As Microsoft.SharePoint.Administration.SPContentDatabase In webApplication.ContentDatabases

                    ' Each content database is opened with its own connection string on a new
                    ' connection rather than the report's _connection.
                    connectionString = DirectCast(db, Microsoft.SharePoint.Administration.SPDatabase).DatabaseConnectionString
                    contentDbConnection = New SqlConnection(connectionString)

                    contentDbConnection.Open()
                    If Not contentDbConnection Is Nothing And (contentDbConnection.State = ConnectionState.Open) Then
                        da = New SqlDataAdapter(query, contentDbConnection)

                        If Not da Is Nothing Then
                            da.Fill(fillTable)
                            If Not fillTable Is Nothing Then

                                ' A table filled this way has no primary key, so Merge appends the
                                ' rows instead of matching them. Rows from each database are added
                                ' after the earlier ones.
                                resultTable.Merge(fillTable, True)
                                ' A fresh table for each database keeps rows already merged from
                                ' being merged a second time.
                                fillTable = New DataTable()
                            End If


                            da = Nothing
                            contentDbConnection.Close()
                            contentDbConnection = Nothing
                        End If
                    End If

                    connectionString = ""
                Next


            End If
        End If
        Return resultTable
Handler:
        ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteReportCategory", "GetSPChangeDataFromContentDatabases", Err.Number & vbTab & Err.Description, web.Url, " query: " & query)
        Resume Next
    End Function

    ''' <summary>
    ''' Builds the EventCache query text for one change kind, limited to the current scope's list,
    ''' web, site or filtered lists and to a date window.
    ''' </summary>
    Private Function BuildHitsQuery(ByVal reportType As ChangeKind, Optional ByVal isRecycleBin As Boolean = False) As String
        ' Errors never leave this function. A failing step is skipped and whatever text has been
        ' built so far is returned.
        On Error Resume Next

        Dim query As String
        Dim queryWeb As String = ""

        Dim selectListQuery As String = ""

        query = ""
        If isRecycleBin Then
            ' The recycle-bin form reads EventCache alone and selects listId. The normal form
            ' joins alldocs for file name and size.
            query = "Select distinct ec.SiteId,ec.webId,ec.listId,ec.ItemName,ec.ItemFullUrl,ec.eventtime,ec.modifiedby,ec.EventType from eventcache ec where "
        Else
            ' The text ends in "and ", so the scope filter appended next becomes part of the
            ' join's ON condition.
            query = "Select distinct ec.EventTime,ec.SiteId,ec.WebId,ec.DocId,ec.ItemName,ec.ItemFullUrl,ec.ModifiedBy,d.LeafName,d.size,ec.EventType from EventCache ec inner join alldocs d on ec.DocId=d.Id and "
        End If
        Dim tillDate, fromDate As DateTime
        Dim temp As Boolean

        ' Scope 3 filters by the current list and ignores _listFilter. Otherwise "All" filters by
        ' web (scope 2) or by BuildSiteWebFilter (scope 1), and any other filter value uses the
        ' ids of the matching lists.
        If _reportScope = 3 Then
            query &= " ec.listId ='" & _currentList.ID.ToString() & "'"
        ElseIf _listFilter = "All" Then
            If _reportScope = 2 Then
                query &= " ec.WebId ='" & _currentWeb.ID.ToString() & "'"
            ElseIf _reportScope = 1 Then
                queryWeb = BuildSiteWebFilter(_currentWeb)
                query &= " (" & queryWeb & ") "
            End If
        Else
            ' EnumerateListIds fills selectListQuery with OR-joined conditions, and the trailing
            ' "OR" is removed so that "A OR B OR" becomes "A OR B ".
            EnumerateListIds(_currentWeb, _currentWeb.Lists, selectListQuery, False, Nothing, temp, 0)
            selectListQuery = selectListQuery.Trim()
            If selectListQuery.EndsWith("OR") Then
                selectListQuery = selectListQuery.Remove(selectListQuery.Length - 2, 2)
            End If
            query &= " (" & selectListQuery & ") "
        End If

        ' Each change kind adds its EventType value. AnyModification instead requires a non-null
        ' Modifiedby, and any other kind adds no event filter.
        If Not String.IsNullOrEmpty(query) Then
            If reportType = ChangeKind.Created Then
                query &= " and ec.EventType=4097 "
            ElseIf reportType = ChangeKind.ItemUpdated Then
                query &= " and ec.EventType=8194 "
            ElseIf reportType = ChangeKind.ItemDeleted Then
                query &= " and ec.EventType=16388 "
            ElseIf reportType = ChangeKind.AnyModification Then
                query &= " and ec.Modifiedby is not null "
            End If

            ' When no day count has been set, the days filter is forced on, so the relative window
            ' below is used with the current _daysBack.
            If Not ReportSettings.ReportGlobals.IsDaysFilterSet Then
                ReportSettings.ReportGlobals.UseDaysFilter = True
            End If

            If ReportSettings.ReportGlobals.UseDaysFilter Then

                ' The global day count replaces _daysBack only when settings have not been loaded.
                ' Otherwise the value already in _daysBack is kept.
                If Not SettingsLoaded Then
                    If ReportSettings.ReportGlobals.IsDaysFilterSet Then
                        _daysBack = ReportSettings.ReportGlobals.NumberOfDays
                    End If
                End If

                ' The window starts at UTC midnight _daysBack days before today. With _daysBack 7
                ' that is midnight seven days back, and it ends at the newest EventTime in the
                ' table.
                fromDate = DateTime.UtcNow.Date.AddDays(-_daysBack)
                ' The date is concatenated as text in an invariant ISO 8601 format.
                query &= " and ec.EventTime >='" & fromDate.ToString("yyyy-MM-ddTHH:mm:ss", System.Globalization.CultureInfo.InvariantCulture) & "' and ec.EventTime <=(select max(Eventtime) from EventCache)"
            Else
                fromDate = ReportSettings.ReportGlobals.FromDate
                tillDate = ReportSettings.ReportGlobals.ToDate
                ' The end date is moved to 23:59:59 of its day so that events during the whole
                ' final day fall inside the range.
                tillDate = New DateTime(tillDate.Year, tillDate.Month, tillDate.Day, 23, 59, 59, DateTimeKind.Local)
                query &= " and ec.EventTime >='" & fromDate.ToString("yyyy-MM-ddTHH:mm:ss", System.Globalization.CultureInfo.InvariantCulture) & "' and ec.EventTime <='" & tillDate.ToString("yyyy-MM-ddTHH:mm:ss", System.Globalization.CultureInfo.InvariantCulture) & "'"
            End If
        End If
        Return query
Handler:
        ErrorLog.ActiveErrorLogWriter.WriteToLog("ListReportCategory", "BuildQuery", Err.Number & vbTab & Err.Description & vbTab & _currentWeb.Url)
        Resume Next
    End Function
#End Region


End Class
