' Keeps the reporting database's schema and the report catalog together. Three scope maps pair
' each table name with the column-definition text that goes between the parentheses of a CREATE
' TABLE, and the create, clear, drop and type-lookup methods all read from those maps. A report is
' named by a scope ("Web Application", "Site", "List" or the upper-case key) plus a display name;
' GetTableName turns that pair into a table name, and CreateRequestedDatabaseTable2 looks that
' name up in the scope's map and creates the table if it is missing. Parallel Select Case blocks
' give each report its pipe-separated headers and description, so adding a report means using the
' identical name in GetReportNames, GetTableName, GetReportColumnList, GetReportDescription and a
' map entry. The Add…Columns helpers at the end only add columns to a DataTable the caller passes
' in and touch no database.
Imports System.Data.SqlClient
Imports Pelvera.Office.Application.Logging

Namespace AdminReport

    ''' <summary>
    ''' The class holds no fields, so every call works only from its arguments and the fixed text in
    ''' the maps. All members except CreateDatabaseAndCommonTables are Shared; that one method needs
    ''' a ReportTableManager instance, while everything else is called on the class.
    ''' </summary>
    Public Class ReportTableManager

#Region "Database Tables - General"
#Region "Database Tables"
        ''' <summary>
        ''' Makes sure the named database exists and holds the three tables that every report
        ''' category shares, creating whatever is missing. Failures anywhere are written to the
        ''' error log rather than thrown, so a caller cannot tell from the call alone whether the
        ''' tables now exist. Each table is guarded by an existence check, so a second run after a
        ''' partial failure creates only the tables still missing and leaves existing rows as they
        ''' are.
        ''' </summary>
        Public Sub CreateDatabaseAndCommonTables(ByVal _dbName As String, Optional ByVal _useWindowsAuth As Boolean = False, Optional ByVal _sqlPassWord As String = "")
            ' Starts as Nothing so the Finally block can tell whether a connection was ever
            ' obtained before deciding to close it.
            Dim _sqlConnection As SqlConnection = Nothing
            ' One command object serves all three CREATE TABLE statements. Only its CommandText
            ' changes between them, and it is bound to the connection once that connection is
            ' known to be open.
            Dim _sqlCommand As SqlCommand = New SqlCommand
            ' _createNew records that this call created the database. Database-level options are
            ' applied to a fresh database only, never to one that already existed.
            Dim _createNew As Boolean = False
            Try
                ' When DoesDatabaseExist reports the database missing, it is created first, so the
                ' OpenConnection2 call below targets a database that this call either found or
                ' made. If either call throws, control goes straight to the Catch, _sqlConnection
                ' is still Nothing, and the Finally has nothing to close.
                If (DatabaseUtilities.DoesDatabaseExist(_dbName, _useWindowsAuth, _sqlPassWord) = False) Then
                    DatabaseUtilities.CreateDatabase2(_dbName, _useWindowsAuth, _sqlPassWord)
                    ' The flag is set only when the database was just created and no SQL password
                    ' was passed. With a password the database is still created, but AUTO_SHRINK
                    ' is not switched on. For example, CreateDatabaseAndCommonTables("Reports") on
                    ' a new database sets AUTO_SHRINK, while the same call with a non-empty
                    ' password does not.
                    If String.IsNullOrEmpty(_sqlPassWord) Then
                        _createNew = True
                    End If
                End If
                ' Opening may yield Nothing or a connection that is not open, and the test below
                ' covers both. In either case no table work is attempted, and this method writes
                ' nothing to the log for it.
                _sqlConnection = DatabaseUtilities.OpenConnection2(_dbName, _useWindowsAuth, _sqlPassWord, "CheckAndCreateTable-OpenCn")
                If _sqlConnection IsNot Nothing AndAlso _sqlConnection.State = ConnectionState.Open Then
                    If _createNew Then
                        Try
                            ' The database name goes inside square brackets, and each ']' in it is
                            ' doubled so the whole name stays one bracketed identifier: a name a]b
                            ' becomes [a]]b]. This statement has its own Try, so a failure to set
                            ' the option is logged and table creation still goes ahead.
                            DatabaseUtilities.ExecuteQuery2("ALTER DATABASE [" & Replace(_dbName, "]", "]]") & "] SET AUTO_SHRINK ON", _sqlConnection, "CheckAndCreateTable-AUTO_SHRINK ON")
                        Catch exp As Exception
                            ErrorLog.ActiveErrorLogWriter.WriteToLog("DataTableOperations", "CheckAndCreateTable()-AUTO_SHRINK ON", exp.Message, _dbName)
                        End Try
                    End If
                    ' The command is bound only after the connection is confirmed open, so each
                    ' ExecuteNonQuery below runs on that same connection.
                    _sqlCommand.Connection = _sqlConnection

                    ' Each table is created only if TableExists reports it absent, which lets the
                    ' method run again without error and leaves existing rows alone. Nothing here
                    ' alters an existing table, so a column added to one of these definitions
                    ' reaches only databases where the table does not exist yet.
                    If Not DatabaseUtilities.TableExists(_sqlConnection, "UserPermErrorTable", "1-CheckAndCreateDatabaseAndCommonTables()") Then
                        _sqlCommand.CommandText = "CREATE TABLE UserPermErrorTable ([Web Application] nVarchar(500), [Web URL] nvarchar(2500), [Resolution] nvarchar(2500))"
                        _sqlCommand.ExecuteNonQuery()
                    End If
                    ' FilterTable holds rows of report category, report name, field name, operator
                    ' and value, all as text. ClearListTables2 empties this table.
                    If Not DatabaseUtilities.TableExists(_sqlConnection, "FilterTable", "2-CheckAndCreateDatabaseAndCommonTables()") Then
                        _sqlCommand.CommandText = "CREATE TABLE FilterTable ([Report Category] nVarchar(255), [Report Name] nVarchar(255), [Field Name] nVarchar(255), [Operator] nVarchar(25), [Value] nVarchar(255))"
                        _sqlCommand.ExecuteNonQuery()
                    End If
                    ' ReportCustomizeTable pairs a report name of up to 255 characters with a
                    ' field-name text of up to 2500 characters.
                    If Not DatabaseUtilities.TableExists(_sqlConnection, "ReportCustomizeTable", "3-CheckAndCreateDatabaseAndCommonTables()") Then
                        _sqlCommand.CommandText = "CREATE TABLE ReportCustomizeTable ([Report Name] nVarchar(255), [Field Name] nvarchar(2500))"
                        _sqlCommand.ExecuteNonQuery()
                    End If
                End If
            Catch exp As Exception
                ' An exception from the existence check, database creation, opening or any CREATE
                ' TABLE ends the remaining steps and is logged with the database name. Tables
                ' created before the failure stay in place.
                ErrorLog.ActiveErrorLogWriter.WriteToLog("DataTableOperations", "CheckAndCreateTable()", exp.Message, _dbName)
            Finally
                ' The connection is closed only if it reached the open state. It is then set to
                ' Nothing, which affects only this local variable.
                If _sqlConnection IsNot Nothing AndAlso _sqlConnection.State = ConnectionState.Open Then
                    _sqlConnection.Close()
                    _sqlConnection = Nothing
                End If
            End Try
        End Sub

        ''' <summary>
        ''' Creates one table, by its table name, on a connection the caller has already opened and
        ''' still owns: the connection is neither opened nor closed here. Unlike
        ''' CreateRequestedDatabaseTable2, it takes the table name directly instead of deriving it
        ''' from the report name, yet the report name still decides whether helper tables are added.
        ''' ByRef lets the caller's variable be passed through, but the method never assigns it.
        ''' </summary>
        Public Shared Sub CreateRequestedDatabaseTable3(ByRef _sqlConnection As SqlConnection, ByVal _reportName As String, ByVal _scope As String, ByVal tableName As String)
            Dim tableProperties As New Hashtable
            Dim tableFields As String = String.Empty
            Try
                ' A Nothing or closed connection makes the whole method do nothing: no table is
                ' created and nothing is logged.
                If _sqlConnection IsNot Nothing AndAlso _sqlConnection.State = ConnectionState.Open Then
                    ' Scope matching is exact and case-sensitive. "Site" and "SITE" match, but
                    ' "site" matches no Case, tableProperties stays the empty Hashtable made at
                    ' its declaration, and the method then does nothing and logs nothing.
                    Select Case _scope
                        Case "Web Application", "WEBAPPLICATION"
                            tableProperties = New Hashtable
                            tableProperties = WebApplicationTablesAndQueries()
                        Case "Site", "SITE"
                            tableProperties = New Hashtable
                            tableProperties = SiteTablesAndQueries()
                        Case "List", "LIST"
                            tableProperties = New Hashtable
                            tableProperties = ListTablesAndQueries()
                    End Select
                    ' Only names that are keys in the scope's map are created. Passing
                    ' "SiteSummaryTable" with scope "Site" creates it from the
                    ' SiteTablesAndQueries entry; the same name with scope "List" finds no key and
                    ' creates nothing.
                    If tableProperties.Contains(tableName) Then
                        tableFields = tableProperties(tableName).ToString
                        If Not DatabaseUtilities.TableExists(_sqlConnection, tableName, "1-CreateRequestedDatabaseTable()") Then
                            ' The statement is CREATE TABLE, then the name, then the map's column
                            ' text in parentheses, for example CREATE TABLE PageHitsTable  ([Web
                            ' URL] nVarchar(2500), ...). The table name is not bracketed, so it
                            ' must be a plain identifier, which every key in the three maps is.
                            DatabaseUtilities.ExecuteQuery2("CREATE TABLE " & tableName & "  (" & tableFields & ")", _sqlConnection, _scope & " tables Creation")
                        End If
                        ' These two reports need helper tables besides their own. The check sits
                        ' inside the Contains test, so helpers are made only when the main table
                        ' name was recognised for the scope. Or evaluates both comparisons, which
                        ' has no effect here because neither one has side effects.
                        If _reportName = "Site Hits Summary" Or _reportName = "Web Parts Utilization" Then
                            CreateTempraryTables(_sqlConnection, _reportName, _scope)
                        End If
                    End If
                End If
            Catch exp As Exception
                ' The log entry carries both the table name and the column text, which together
                ' give the exact CREATE TABLE that failed.
                ErrorLog.ActiveErrorLogWriter.WriteToLog("DataTableOperations", "CreateRequestedDatabaseTable()", exp.Message, "tableName:" & tableName, "Query: " & tableFields)
            Finally
                tableName = ""
                tableFields = ""
                tableProperties = Nothing
            End Try
        End Sub

        ''' <summary>
        ''' Opens its own connection, works out the table for a report, creates the table if it is
        ''' absent, adds any helper tables, then closes and disposes the connection in Finally. Use
        ''' this path when the caller holds only a database name. CreateRequestedDatabaseTable3 runs
        ''' the same steps on a connection the caller supplies, with a table name the caller already
        ''' knows.
        ''' </summary>
        Public Shared Sub CreateRequestedDatabaseTable2(ByVal _dbName As String, ByVal _reportName As String, ByVal _scope As String, Optional ByVal _useWindowsAuth As Boolean = False, Optional ByVal _sqlPassWord As String = "")
            Dim tableProperties As New Hashtable
            Dim _sqlConnection As SqlConnection = Nothing
            Dim tableFields As String = String.Empty
            Dim tableName As String = String.Empty
            Try
                _sqlConnection = DatabaseUtilities.OpenConnection2(_dbName, _useWindowsAuth, _sqlPassWord, "CreateRequestedDatabaseTable-OpenCn")

                If _sqlConnection IsNot Nothing AndAlso _sqlConnection.State = ConnectionState.Open Then
                    Select Case _scope
                        Case "Web Application", "WEBAPPLICATION"
                            tableProperties = New Hashtable
                            tableProperties = WebApplicationTablesAndQueries()
                        Case "Site", "SITE"
                            tableProperties = New Hashtable
                            tableProperties = SiteTablesAndQueries()
                        Case "List", "LIST"
                            tableProperties = New Hashtable
                            tableProperties = ListTablesAndQueries()
                    End Select

                    ' GetTableName returns Object, hence the CStr. An unknown report name gives
                    ' "", which is never a map key, so nothing is created. Some report names
                    ' resolve to tables that no map lists: "Site User Logon" gives
                    ' SiteLogonUsersTable and "List Transaction" gives ListTransactionTable. For
                    ' those names this method creates nothing.
                    tableName = CStr(GetTableName(_scope, _reportName))

                    ' Worked case: for scope "Site" and report "Web Parts Utilization" the name is
                    ' WebPartsUtilizationTable, which is a key in the Site map. Its CREATE TABLE
                    ' runs if TableExists says it is missing, and CreateTempraryTables then adds
                    ' WebPagesTable and WebPartsTable.
                    If tableProperties.Contains(tableName) Then
                        tableFields = tableProperties(tableName).ToString
                        If Not DatabaseUtilities.TableExists(_sqlConnection, tableName, "2-CreateRequestedDatabaseTable()") Then
                            DatabaseUtilities.ExecuteQuery2("CREATE TABLE " & tableName & "  (" & tableFields & ")", _sqlConnection, _scope & " tables Creation")
                        End If
                        If _reportName = "Site Hits Summary" Or _reportName = "Web Parts Utilization" Then
                            CreateTempraryTables(_sqlConnection, _reportName, _scope)
                        End If
                    End If
                End If
            Catch exp As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("DataTableOperations", "CreateRequestedDatabaseTable()", exp.Message, "tableName:" & tableName, "Query: " & tableFields)
            Finally
                tableName = ""
                tableFields = ""
                tableProperties = Nothing
                ' As well as closing, this Finally disposes the connection. Both steps run only
                ' when the connection is open. The connection was created inside this method and
                ' is held only in a local variable, so nothing outside can still be using it.
                If _sqlConnection IsNot Nothing AndAlso _sqlConnection.State = ConnectionState.Open Then
                    _sqlConnection.Close()
                    _sqlConnection.Dispose()
                    _sqlConnection = Nothing
                End If
            End Try
        End Sub

        ''' <summary>
        ''' Creates the extra tables two reports need: SiteUsageTempTable for "Site Hits Summary",
        ''' and WebPagesTable plus WebPartsTable for "Web Parts Utilization". Any other report name
        ''' does nothing, and _scope is used only in the log label. The column text here repeats
        ''' word for word the entries for the same three tables in SiteTablesAndQueries. A change to
        ''' one must be made to the other, or the tables will come out in different shapes depending
        ''' on which path creates them first.
        ''' </summary>
        Private Shared Sub CreateTempraryTables(ByRef _sqlConnection As SqlConnection, ByVal _reportName As String, ByVal _scope As String)
            Dim createTableQuery As String = String.Empty
            Try
                ' Report names are compared exactly and case-sensitively, so "site hits summary"
                ' creates no helper table.
                If _reportName = "Site Hits Summary" Then
                    ' Each helper table has its own existence check. One that already exists is
                    ' left as it is, while a missing sibling is still created.
                    If Not DatabaseUtilities.TableExists(_sqlConnection, "SiteUsageTempTable", "1-CreateTempraryTables()") Then
                        createTableQuery = "[Web URL] nVarchar(2500), [Web Title] nVarchar(255), [Total Hits] Int, [Recent Month Hits] Int, [Recent Day] DateTime, [Recent Day Hits] Int"
                        DatabaseUtilities.ExecuteQuery2("CREATE TABLE SiteUsageTempTable (" & createTableQuery & ")", _sqlConnection, _scope & " tables Creation")
                    End If
                ElseIf _reportName = "Web Parts Utilization" Then
                    If Not DatabaseUtilities.TableExists(_sqlConnection, "WebPagesTable", "2-CreateTempraryTables()") Then
                        createTableQuery = "[Web URL] nVarchar(2500), [Web Title] nVarchar(255), [Web Page Title] nVarchar(255), [Web Page URL] nVarchar(2500), [Author] nVarchar(255), [Created On] DateTime, [Last Modified] DateTime, [Page Size (in KB)] Float, [Total Size (in KB)] Float, [Web Part Title] nVarchar(2500)"
                        DatabaseUtilities.ExecuteQuery2("CREATE TABLE WebPagesTable (" & createTableQuery & ")", _sqlConnection, _scope & " tables Creation")
                    End If
                    ' If creating WebPagesTable throws, control jumps to the Catch and
                    ' WebPartsTable is not attempted on this call. The next call skips the table
                    ' that now exists and creates the missing one.
                    If Not DatabaseUtilities.TableExists(_sqlConnection, "WebPartsTable", "3-CreateTempraryTables()") Then
                        createTableQuery = "[Web URL] nVarchar(2500), [Web Title] nVarchar(255), [Web Part Title] nVarchar(255), [Web Part Name] nVarchar(255), [Parent Folder] nVarchar(2500), [Author] nVarchar(255), [Created Date] DateTime, [Last Modified By] nVarchar(255), [Last Modified Date] DateTime, [Size (in KB)] Float"
                        DatabaseUtilities.ExecuteQuery2("CREATE TABLE WebPartsTable (" & createTableQuery & ")", _sqlConnection, _scope & " tables Creation")
                    End If
                End If
            Catch exp As Exception
                ' createTableQuery holds the column text last assigned before the exception, which
                ' points to the table whose creation failed.
                ErrorLog.ActiveErrorLogWriter.WriteToLog("DataTableOperations", "CreateTempraryTables()", exp.Message, "Query: " & createTableQuery)
                createTableQuery = ""
            End Try
        End Sub

        ''' <summary>
        ''' Empties a report table, plus its helper tables for the two reports that have them, and
        ''' keeps all the table definitions. A Nothing connection returns True at once without
        ''' touching the database. A connection that exists but is not open reaches the end without
        ''' a Return, which in Visual Basic yields False. There is no Try here, so an exception from
        ''' a DELETE reaches the caller.
        ''' </summary>
        Public Shared Function ClearRequestedTable2(ByRef _sqlConnection As SqlConnection, ByVal tableName As String) As Boolean
            If _sqlConnection Is Nothing Then
                Return True
            End If
            ' And evaluates both operands. Reading State cannot hit a Nothing reference here,
            ' because the Nothing case has already returned above.
            If _sqlConnection IsNot Nothing And _sqlConnection.State = ConnectionState.Open Then
                If DatabaseUtilities.TableExists(_sqlConnection, tableName, "ClearRequestedTable()") Then
                    ' DELETE keeps the table and its columns, so a later
                    ' CreateRequestedDatabaseTable call finds the table and leaves it alone. A
                    ' table shared by several reports is emptied for all of them at once; for
                    ' example, ListWorkflowStatusTable serves all six workflow-status reports.
                    DatabaseUtilities.ExecuteQuery2("Delete From " & tableName, _sqlConnection, "")
                End If
                ' The helper names follow CreateTempraryTables. Clearing SiteHitsSummaryTable also
                ' clears SiteUsageTempTable, and clearing WebPartsUtilizationTable also clears
                ' WebPagesTable and WebPartsTable. GetTableName returns those last two for the
                ' "Web Pages" and "Web Parts" reports, so clearing Web Parts Utilization empties
                ' the data of those two reports as well.
                If tableName = "SiteHitsSummaryTable" Then
                    DatabaseUtilities.ExecuteQuery2("Delete From SiteUsageTempTable", _sqlConnection, "")
                ElseIf tableName = "WebPartsUtilizationTable" Then
                    DatabaseUtilities.ExecuteQuery2("Delete From WebPagesTable", _sqlConnection, "")
                    DatabaseUtilities.ExecuteQuery2("Delete From WebPartsTable", _sqlConnection, "")
                End If
                Return True
            End If
        End Function

        ''' <summary>
        ''' Drops a single table if it exists. Helper tables are not dropped with their report
        ''' table, whereas ClearRequestedTable2 does clear them. Results follow the same pattern as
        ''' ClearRequestedTable2: True for a Nothing connection or after the open-connection branch,
        ''' False for a connection that is not open, and exceptions reach the caller.
        ''' </summary>
        Public Shared Function DropRequestedTable2(ByRef _sqlConnection As SqlConnection, ByVal tableName As String) As Boolean
            If _sqlConnection Is Nothing Then
                Return True
            End If
            If (_sqlConnection IsNot Nothing) And (_sqlConnection.State = ConnectionState.Open) Then
                ' An absent table is skipped, so no DROP is sent for it, and the function still
                ' returns True.
                If DatabaseUtilities.TableExists(_sqlConnection, tableName, "DropRequestedTable()") Then
                    ' Dropping removes the definition as well as the rows. The next
                    ' CreateRequestedDatabaseTable call for the report finds the table missing and
                    ' recreates it empty from the map, with any column change made there since.
                    DatabaseUtilities.ExecuteQuery2("Drop table " & tableName, _sqlConnection, "")
                End If
                Return True
            End If
        End Function

        ''' <summary>
        ''' Removes every row of FilterTable, for all report categories and names at once, since the
        ''' DELETE has no WHERE clause. No other table is touched. The connection parameter is typed
        ''' Object and is handed to ExecuteQuery2 as it is. Any exception is logged rather than
        ''' thrown.
        ''' </summary>
        Public Shared Sub ClearListTables2(ByRef _sqlConnection As Object)
            Dim _query As String
            Try
                _query = "DELETE FROM FilterTable"
                DatabaseUtilities.ExecuteQuery2(_query, _sqlConnection, "")
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("DataTableOperations", "ClearListTables()", ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Builds a fresh map on every call, from each Site-scope table name to its
        ''' column-definition text. The text is used two ways: placed between the parentheses of
        ''' CREATE TABLE, and split on commas by GetFieldDataType2 to find a column's type. Because
        ''' of that split, a definition must not carry a comma inside a type: decimal(18,2) would be
        ''' cut into "decimal(18" and "2)", and that column would resolve to no type.
        ''' </summary>
        Private Shared Function SiteTablesAndQueries() As Hashtable
            Dim _htSiteTables As New Hashtable
            Try
                ' Hashtable.Add throws on a duplicate key. Adding a table name twice would send
                ' control to the Catch, and the map returned would hold only the entries added
                ' before the duplicate.
                _htSiteTables.Add("SiteSummaryTable", "[Web URL] nVarchar(2500), [Web Title] nVarchar(255), [Author] nVarchar(255), [Created Date] DateTime, [Last Item Modified Date] DateTime,[Web Size (in MB)] Float,[Number of Subwebs] Int, [Number of Users] Int, [Number of Groups] Int, [Number of Lists] Int, [Number of Alerts] Int, [Number of Content Types] Int, [Number of Site Columns] Int")
                _htSiteTables.Add("SiteSettingsTable", "[Web URL] nVarchar(2500), [Web Title] nVarchar(255), [Description] nVarchar(2500), [Time Zone] nVarchar(2500), [Theme] nVarchar(255), [Template] nVarchar(255), [Quick Launch Enabled] nVarchar(5), [Tree View Enabled] nVarchar(5), [RSS Enabled] nVarchar(5)")
                _htSiteTables.Add("SiteSecurityTable", "[Web URL] nVarchar(2500), [Web Title] nVarchar(255), [Allow Anonymous Access] nVarchar(5), [Anonymous State] nVarchar(255), [Allow Unsafe Updates] nVarchar(5), [Authentication Mode] nVarchar(255), [Has External Security Provider] nVarchar(5), [Inherits Role Assignments] nVarchar(5), [Inherits Role Definitions] nVarchar(5), [Request Access Enabled] nVarchar(5), [Request Access E-Mail] nVarchar(255)")
                _htSiteTables.Add("PageHitsTable", "[Web URL] nVarchar(2500), [Web Title] nVarchar(255), [File URL] nVarchar(2500), [Total Hits] Int, [Recent Month Hits] Int, [Recent Day] DateTime, [Recent Day Hits] Int")
                _htSiteTables.Add("SiteVisitorsTable", "[Web URL] nVarchar(2500), [Web Title] nVarchar(255), [User] nVarchar(255), [Total Hits] Int, [Recent Month Hits] Int, [Recent Day] DateTime, [Recent Day Hits] Int")
                ' SiteUsageTempTable, WebPartsTable and WebPagesTable are the helper tables that
                ' CreateTempraryTables builds from the same column text. Being keys here also lets
                ' CreateRequestedDatabaseTable3 create them by name and lets GetFieldDataType2
                ' type their columns.
                _htSiteTables.Add("SiteUsageTempTable", "[Web URL] nVarchar(2500), [Web Title] nVarchar(255), [Total Hits] Int, [Recent Month Hits] Int, [Recent Day] DateTime, [Recent Day Hits] Int")
                _htSiteTables.Add("SiteHitsSummaryTable", "[Web URL] nVarchar(2500), [Web Title] nVarchar(255), [Total Hits] Int, [Recent Month Hits] Int, [Recent Day] DateTime, [Recent Day Hits] Int")
                _htSiteTables.Add("SiteContentTypesTable", "[Web URL] nVarchar(2500), [Web Title] nVarchar(255), [Content Type] nVarchar(255), [Description] nVarchar(2500), [Group] nVarchar(255), [Document Template] nVarchar(255), [Document Template URL] nVarchar(255), [Read Only] nVarchar(5), [Column References] nVarchar(2500), [Version] int")
                _htSiteTables.Add("SitePermissionLevelsTable", "[Web URL] nVarchar(2500), [Web Title] nVarchar(255), [Permission Level] nVarchar(255), [Description] nVarchar(2500), [Permissions] nVarchar(2500)")
                _htSiteTables.Add("SitePermissionsTable", "[Web URL] nVarchar(2500), [Web Title] nVarchar(255), [Groups/Users] nVarchar(255), [Account Type] nVarchar(20), [Description] nVarchar(2500), [Group Owner] nVarchar(255), [Permission Levels] nVarchar(2500), [Members] nVarchar(2500)")
                _htSiteTables.Add("InvitedUsersFeatureStatusTable", "[Web URL] nVarchar(2500), [Web Title] nVarchar(255), [Account Display Name] nVarchar(255), [Account Name] nVarchar(255), [Account Type] nVarchar(20), [Permission Levels] nVarchar(2500), [Enterprise Site Collection Features] nVarchar(5), [Enterprise Site Features] nVarchar(5)")
                ' [Alert Frequency] is written as nVarchar (255), with a space before the
                ' parenthesis. GetFieldDataType2 still resolves it to System.String, because it
                ' searches the lower-cased text for "varchar". [Alert Time] is sql_variant, which
                ' GetFieldDataType2 reports as System.Object.
                _htSiteTables.Add("SiteAlertsTable", "[Web URL] nVarchar(2500), [Web Title] nVarchar(455),[List URL] nVarchar(2500), [Alert Title] nVarchar(455), [Alert Type] nVarchar(455), [Alert Frequency] nVarchar (255),[Alert Filter] nVarchar(2500),[Alert Day] nVarchar(250),[Alert Time] sql_variant,[Owner] nVarchar(455),[Set for] nVarchar(255),[List Name] nVarchar(455),[Item Name] nVarchar(455),[Email Recipient] nVarchar(1500),[Alert Status] nVarchar(255)")
                _htSiteTables.Add("ListTemplatesTable", "[Web URL] nVarchar(2500), [Web Title] nVarchar(255), [List Template] nVarchar(255), [Internal Name] nVarchar(255), [Description] nVarchar(2500), [Document Template] nVarchar(255), [Type] nVarchar(255), [Base Type] nVarchar(255), [Category Type] nVarchar(255), [On Quick Launch] nVarchar(5), [Is Custom Template] nVarchar(255)")
                _htSiteTables.Add("WebPartsTable", "[Web URL] nVarchar(2500), [Web Title] nVarchar(255), [Web Part Title] nVarchar(255), [Web Part Name] nVarchar(255), [Parent Folder] nVarchar(2500), [Author] nVarchar(255), [Created Date] DateTime, [Last Modified By] nVarchar(255), [Last Modified Date] DateTime, [Size (in KB)] Float")
                _htSiteTables.Add("WebPagesTable", "[Web URL] nVarchar(2500), [Web Title] nVarchar(255), [Web Page Title] nVarchar(255), [Web Page URL] nVarchar(2500), [Author] nVarchar(255), [Created On] DateTime, [Last Modified] DateTime, [Page Size (in KB)] Float, [Total Size (in KB)] Float, [Web Part Title] nVarchar(2500)")
                _htSiteTables.Add("RecycleBinSummaryTable", "[Web URL] nVarchar(2500), [Web Title] nVarchar(255), [Number of Items] Int, [Last Item Deleted Date] DateTime, [Last Item Deleted By] nVarchar(255), [Total Size (in MB)] Float")
                ' WebPartsUtilizationTable is the table for the "Web Parts Utilization" report.
                ' Creating or clearing it by that report name also creates or clears WebPartsTable
                ' and WebPagesTable.
                _htSiteTables.Add("WebPartsUtilizationTable", "[Web URL] nVarchar(2500), [Web Title] nVarchar(255), [Web Part Title] nVarchar(255), [Web Part Name] nVarchar(255),[Size (in KB)] Float, [Web Page Title] nVarchar(255), [Web Page URL] nVarchar(2500)")
                _htSiteTables.Add("SiteGroupsandUsersTable", "[Web URL] nVarchar(2500), [Web Title] nVarchar(255), [Group Name] nVarchar(255), [Account Type] nVarchar(20), [Inherits Permission] nVarchar(10), [View Membership] nVarchar(20), [Edit Membership] nVarchar(20), [Join/Leave Group] nVarchar(5), [Auto Accept] nVarchar(5), [Permission Levels] nVarchar(2500)")
                _htSiteTables.Add("SiteColumnsTable", "[Web URL] nVarchar(2500), [Web Title] nVarchar(255), [Column Name] nVarchar(255), [Type Internal Name] nVarchar(255), [Type Display Name] nVarchar(255), [Group] nVarchar(255), [Description] nVarchar(2500), [Required] nVarchar(255), [Default Value] nVarchar(100), [Push Changes To Lists] nVarchar(5), [ReadOnly Field] nVarchar(5), [Used In Web Content Types] nVarchar(5), [Version] int")
                _htSiteTables.Add("SiteAuditPageVisitsTable", "[Web URL] nVarchar(2500), [Web Title] nVarchar(255), [Page URL] nVarchar(2500), [Occurred] DateTime, [Performed By] nVarchar(255)")
                _htSiteTables.Add("SiteAuditDeletedSitesTable", "[Web URL] nVarchar(2500), [Web Title] nVarchar(255), [Deleted Site] nVarchar(2500), [Occurred] DateTime, [Performed By] nVarchar(255)")
                _htSiteTables.Add("SiteAuditDeletedListsTable", "[Web URL] nVarchar(2500), [Web Title] nVarchar(255), [Deleted List] nVarchar(2500), [Occurred] DateTime, [Performed By] nVarchar(255)")
                _htSiteTables.Add("SiteAuditSearchTable", "[Web URL] nVarchar(2500), [Web Title] nVarchar(255), [Query] nVarchar(2500), [Search Scope] nVarchar(2500), [Occurred] DateTime, [Performed By] nVarchar(255)")
                _htSiteTables.Add("SiteAuditGroupCreatedTable", "[Web URL] nVarchar(2500), [Web Title] nVarchar(255), [Group Name] nVarchar(255), [Occurred] DateTime, [Performed By] nVarchar(255)")
                _htSiteTables.Add("SiteAuditGroupDeletedTable", "[Web URL] nVarchar(2500), [Web Title] nVarchar(255), [Group ID] nVarchar(255), [Occurred] DateTime, [Performed By] nVarchar(255)")
                _htSiteTables.Add("SiteAuditGroupMemberAddedTable", "[Web URL] nVarchar(2500), [Web Title] nVarchar(255), [User Name] nVarchar(255),[Group Name] nVarchar(255), [Occurred] DateTime, [Performed By] nVarchar(255)")
                _htSiteTables.Add("SiteAuditGroupMemberDeletedTable", "[Web URL] nVarchar(2500), [Web Title] nVarchar(255), [User Name] nVarchar(255),[Group Name] nVarchar(255), [Occurred] DateTime, [Performed By] nVarchar(255)")
                _htSiteTables.Add("SiteAuditPermissionInheritanceChangedTable", "[Web URL] nVarchar(2500), [Web Title] nVarchar(255), [Event Name] nVarchar(255),[URL] nVarchar(2500), [Occurred] DateTime, [Performed By] nVarchar(255)")
                _htSiteTables.Add("SiteAuditPermissionsChangedTable", "[Web URL] nVarchar(2500), [Web Title] nVarchar(255), [URL] nVarchar(2500), [Groups/Users] nVarchar(255), [Occurred] DateTime, [Performed By] nVarchar(255)")
                _htSiteTables.Add("SiteAuditPermissionLevelAddedTable", "[Web URL] nVarchar(2500), [Web Title] nVarchar(255), [URL] nVarchar(2500), [Permission Level] nVarchar(255), [Occurred] DateTime, [Performed By] nVarchar(255)")
                _htSiteTables.Add("SiteAuditPermissionLevelModifiedTable", "[Web URL] nVarchar(2500), [Web Title] nVarchar(255), [URL] nVarchar(2500), [Permission Level] nVarchar(255), [Occurred] DateTime, [Performed By] nVarchar(255)")
                _htSiteTables.Add("SiteAuditPermissionLevelDeletedTable", "[Web URL] nVarchar(2500), [Web Title] nVarchar(255), [URL] nVarchar(2500), [Permission Level ID] nVarchar(255), [Occurred] DateTime, [Performed By] nVarchar(255)")
                _htSiteTables.Add("SiteFeaturesTable", "[Web URL] nVarchar(2500), [Web Title] nVarchar(255), [Feature Name] nVarchar(255), [Feature Folder Name] nVarchar(255), [Description] nVarchar(2500), [Action Dependency Feature] nVarchar(255), [Hidden] nVarchar(5)")
                ' SiteActivityTable has no space after most of its commas. GetFieldDataType2 finds
                ' each column by its bracketed name, so the spacing does not affect the lookup.
                _htSiteTables.Add("SiteActivityTable", "[Web URL] nVarchar(2500),[Web Title] nVarchar(1250),[First Activity Date] DateTime,[First Activity - User Name] nVarchar(1250),[First Activity - Transaction] nVarchar(1250), [Last Activity Date] DateTime, [Last Activity - User Name] nVarchar(1250), [Last Activity - Transaction] nVarchar(1250)")
                _htSiteTables.Add("SiteRegionalSettingsTable", "[Web URL] nVarchar(2500), [Web Title] nVarchar(255), [Locale] nVarchar(100), [Time Zone]  nVarchar(100), [Calendar]  nVarchar(100), [Alternate Calendar]  nVarchar(100), [Work Days]  nVarchar(80), [First Day of Week]  nVarchar(50), [First Week of Year] nVarchar(100), [Start Time] nVarchar(40), [End Time] nVarchar(40), [Time Format] nVarchar(40)")
            Catch ex As Exception
                ' On failure the map is still returned, holding whatever entries were added before
                ' the error, so callers never receive Nothing from this function.
                ErrorLog.ActiveErrorLogWriter.WriteToLog("DataTableOperations", "SiteTablesAndQueries()", Err.Description)
            End Try
            Return _htSiteTables
        End Function
        ''' <summary>
        ''' Same shape as SiteTablesAndQueries, for List scope. Several keys here carry a Site
        ''' prefix, such as SiteLevelNewlyAddedItemsTable, but they belong to List scope because
        ''' GetTableName returns them for List-scope report names and CreateRequestedDatabaseTable2
        ''' looks them up in this map.
        ''' </summary>
        Private Shared Function ListTablesAndQueries() As Hashtable
            Dim _htListTables As New Hashtable
            Try
                _htListTables.Add("ListSummaryTable", "[Web URL] nVarchar(2500), [Web Title] nVarchar(255), [Base Template] nVarchar(255), [List Name] nVarchar(255), [Number of Folders] Int, [Number of Items] Int, [List Size (in MB)] Float, [Number of Users] Int, [Number of Columns] Int, [Author] nVarchar(255), [Created Date] DateTime, [Last Modified Date] DateTime, [Last Item Deleted Date] DateTime")
                _htListTables.Add("ListGeneralSettingsTable", "[Web URL] nVarchar(2500), [Web Title] nVarchar(255), [Base Template] nVarchar(255), [List Name] nVarchar(255), [Description] nVarchar(2500), [Attachments Enabled] nVarchar(5), [On Quick Launch Bar] nVarchar(5), [Permission Inheritance] nVarchar(5), [Versioning Enabled] nVarchar(5), [Minor Versions Enabled] nVarchar(5), [Folder Creation Enabled] nVarchar(5), [RSS Enabled] nVarchar(5), [Major Version Limit] Int, [Major With Minor Version Limit] Int, [Unique Role Assignments] nVarchar(5), [Force Check Out] nVarchar(5), [Allow Content Types] nVarchar(5), [Allow Everyone To View Items] nVarchar(5)")
                _htListTables.Add("ListViewsTable", "[Web URL] nVarchar(2500), [Web Title] nVarchar(255), [Base Template] nVarchar(255), [List Name] nVarchar(255), [View Name] nVarchar(255), [View Type] nVarchar(255), [Default View] nVarchar(5), [Display items in batches] nVarchar(10), [Number of items to display] int")
                _htListTables.Add("ListColumnsTable", "[Web URL] nVarchar(2500), [Web Title] nVarchar(255), [Base Template] nVarchar(255), [List Name] nVarchar(255), [Column Name] nVarchar(255), [Type] nVarchar(255), [Description] nVarchar(2500), [Required] nVarchar(5), [Default Value] nVarchar(100), [ReadOnly Field] nVarchar(5), [Version] int")
                _htListTables.Add("ListFileTypesTable", "[Web URL] nVarchar(2500), [Web Title] nVarchar(255), [Base Template] nVarchar(255), [List Name] nVarchar(255), [File Type] nVarchar(255), [Count] Int, [Total Size (in MB)] Float")
                _htListTables.Add("ListPermissionsTable", "[Web URL] nVarchar(2500), [Web Title] nVarchar(255), [Base Template] nVarchar(255), [List Name] nVarchar(255),[Account Type] nVarchar(25), [Groups/Users] nVarchar(255),[Display Name] nVarchar(255),[Full Name] nVarchar(255),[Designation] nVarchar(255),[Company Name] nVarchar(255), [Description] nVarchar(1500), [Group Owner] nVarchar(300),[Permission Levels] nVarchar(2500),[Group Members] nVarchar(700)") 'Increased varchar lenth of [Group Owner] and [Group Members] column due to, when FBA is enabled group owner value exceed(more than 100) in SPListPermission report
                _htListTables.Add("ListItemsSummaryTable", "[Web URL] nVarchar(2500), [Web Title] nVarchar(255), [Base Template] nVarchar(255), [List Name] nVarchar(255), [Item URL] nVarchar(255), [Item Name] nVarchar(455), [Created By] nVarchar(255), [Created Date] DateTime, [Modified By] nVarchar(255), [Modified Date] DateTime,[Has Published Version] nVArchar(10), [Content Type] nVArchar(255), [Number of Attachments] int, [Attachments] nVarchar(1000), [Size (in MB)] Float")
                _htListTables.Add("ListItemsSecurityTable", "[Web URL] nVarchar(2500), [Web Title] nVarchar(255), [Base Template] nVarchar(255), [List Name] nVarchar(255), [Item URL] nVarchar(255), [Item Name] nVarchar(455), [Groups/Users] nVarchar(255), [Permission Levels] nVarchar(2500)")
                _htListTables.Add("ListCheckedOutDocumentsTable", "[Web URL] nVarchar(2500), [Web Title] nVarchar(255), [Item URL] nVarchar(2500), [Created By] nVarchar(255), [Created Date] DateTime, [Size (in MB)] Float, [Checked Out By] nVarchar(255), [Checked Out Date] DateTime, [Check Out Status] nVarchar(255)")
                ' ListVersionHistoryTable is the one List table with no [Web URL] column. Its URL
                ' column is [Document URL], which GetUrlColumnName returns for it.
                _htListTables.Add("ListVersionHistoryTable", "[Document URL] nVarchar(2500), [Latest Version] Float, [Number of Versions] Int, [Version ID] Float, [Created By] nVarchar(255), [Created Date] DateTime, [Modified By] nVarchar(255), [Modified Date] DateTime, [Size (in MB)] Float")
                _htListTables.Add("ListWorkflowTable", "[Web URL] nVarchar(2500), [Web Title] nVarchar(255), [Base Template] nVarchar(255), [List Name] nVarchar(255), [Workflow Template] nVarchar(255), [Workflow Name] nVarchar(255), [Description] nVarchar(2500), [Created Date] DateTime, [Modified Date] DateTime, [Task List] nVarchar(255), [History List] nVarchar(255), [Allow Manual Start] nVarchar(5), [Auto Start Workflow On Item Creation] nVarchar(5), [Auto Start Workflow On Item Change] nVarchar(5), [Permissions] nVarchar(2500)")
                _htListTables.Add("ListWorkflowStatusTable", "[Web URL] nVarchar(2500), [Web Title] nVarchar(255), [Base Template] nVarchar(255), [List Name] nVarchar(255), [Item URL] nVarchar(255), [Item Name] nVarchar(455), [Workflow Name] nVarchar(255), [Initiator] nVarchar(255), [Started On] DateTime,[Last Run] DateTime, [Task Title] nVarchar(2500),[Task Assigned To] nVarchar(255),[Due Date] DateTime, [Task Status] nVarchar(255), [Outcome] nVarchar(2500)")
                _htListTables.Add("ListHitsTable", "[Web URL] nVarchar(2500), [Web Title] nVarchar(255), [List Name] nVarchar(255), [Total Hits] Int, [Recent Month Hits] Int, [Last Accessed Day] DateTime, [Last Accessed Day Hits] Int")
                ' ListVisitsTable stores [Visited Date] and [Visited Time] as sql_variant, so
                ' GetFieldDataType2 returns System.Object for them. [Item ID] and both visit
                ' counts are Int.
                _htListTables.Add("ListVisitsTable", "[Front-end Web Server] nVarchar(700), [Web URL] nVarchar(2500), [Web Title] nVarchar(255), [List Name] nVarchar(255),[Item URL] nVarchar(2500),[Total Visit Count] Int,[Item Name] nVarchar(255),[Item ID] Int,[Visit Count] Int,[Action] nVarchar(100),[Item Visit URL] nVarchar(2500), [Visited By] nVarchar(255), [Visited Date] sql_variant,[Visited Time] sql_variant")
                _htListTables.Add("ListFoldersSecurityTable", "[Web URL] nVarchar(2500), [Web Title] nVarchar(255), [Base Template] nVarchar(255),[List Name] nVarchar(255), [Folder Name] nVarchar(255), [Folder URL] nVarchar(2500), [Groups/Users] nVarchar(255), [Permission Levels] nVarchar(2500)")
                _htListTables.Add("ListAuditVisitedItemsTable", "[Web URL] nVarchar(2500), [Web Title] nVarchar(255),[List Name] nVarchar(255), [Item URL] nVarchar(2500),[Item Type] nVarchar(800),[Item Name] nVarchar(800), [Occurred] DateTime, [Performed By] nVarchar(255),[Display Name] nVarchar(255),[Full Name] nVarchar(255),[Designation] nVarchar(255),[Company Name] nVarchar(255)")
                _htListTables.Add("ListAuditUpdatedItemsTable", "[Web URL] nVarchar(2500), [Web Title] nVarchar(255),[List Name] nVarchar(255), [Item URL] nVarchar(2500),[Item Type] nVarchar(800),[Item Name] nVarchar(800), [Occurred] DateTime, [Performed By] nVarchar(255)")
                _htListTables.Add("ListAuditCheckedInItemsTable", "[Web URL] nVarchar(2500), [Web Title] nVarchar(255),[List Name] nVarchar(255), [Item URL] nVarchar(2500),[Item Type] nVarchar(800),[Item Name] nVarchar(800), [Occurred] DateTime, [Performed By] nVarchar(255)")
                _htListTables.Add("ListAuditCheckedOutItemsTable", "[Web URL] nVarchar(2500), [Web Title] nVarchar(255),[List Name] nVarchar(255), [Item URL] nVarchar(2500),[Item Type] nVarchar(800),[Item Name] nVarchar(800), [Occurred] DateTime, [Performed By] nVarchar(255)")
                _htListTables.Add("ListAuditDeletedItemsTable", "[Web URL] nVarchar(2500), [Web Title] nVarchar(255),[List Name] nVarchar(255), [Item URL] nVarchar(2500),[Item Type] nVarchar(800), [Occurred] DateTime, [Performed By] nVarchar(255)")
                _htListTables.Add("ListAuditRestoredItemsTable", "[Web URL] nVarchar(2500), [Web Title] nVarchar(255),[List Name] nVarchar(255), [Item URL] nVarchar(2500),[Item Type] nVarchar(800),[Item Name] nVarchar(800), [Occurred] DateTime, [Performed By] nVarchar(255)")
                _htListTables.Add("ListAuditCopiedItemsTable", "[Web URL] nVarchar(2500), [Web Title] nVarchar(255),[List Name] nVarchar(255), [Source URL] nVarchar(255), [Destination URL] nVarchar(255),[Item Type] nVarchar(800),[Item Name] nVarchar(800), [Occurred] DateTime, [Performed By] nVarchar(255)")
                _htListTables.Add("ListAuditRenamedItemsTable", "[Web URL] nVarchar(2500), [Web Title] nVarchar(255),[List Name] nVarchar(255), [Old Name] nVarchar(255), [New Name] nVarchar(255),[Item Type] nVarchar(800),[Item Name] nVarchar(800), [Occurred] DateTime, [Performed By] nVarchar(255)")
                _htListTables.Add("ListAuditContentTypesAddedTable", "[Web URL] nVarchar(2500), [Web Title] nVarchar(255),[List Name] nVarchar(255), [Content Type Name] nVarchar(255), [Group Name] nVarchar(255), [Occurred] DateTime, [Performed By] nVarchar(255)")
                _htListTables.Add("SiteLevelNewlyAddedItemsTable", "[Web URL] nVarchar(2500), [Web Title] nVarchar(255), [Item URL] nVarchar(2500), [Item Name] nVarchar(800), [Created By - User Name] nVarchar(255), [Created By - Display Name] nVarchar(255), [Created Date] DateTime, [Size (in MB)] Float")
                _htListTables.Add("SiteLevelModifiedItemsTable", "[Web URL] nVarchar(2500), [Web Title] nVarchar(255), [Item URL] nVarchar(2500), [Item Name] nVarchar(800), [Modified By - User Name] nVarchar(255), [Modified By - Display Name] nVarchar(255), [Modified Date] DateTime, [Size (in MB)] Float")
                _htListTables.Add("SiteLevelDeletedItemsTable", "[Web URL] nVarchar(2500), [Web Title] nVarchar(255), [Item URL] nVarchar(2500), [Item Name] nVarchar(800), [Deleted By - User Name] nVarchar(255), [Deleted By - Display Name] nVarchar(255), [Deleted Date] DateTime,[Created By - User Name] nVarchar(255),[Created date] DateTime,[Last Modified By - User Name] nVarchar(255),[Last Modified Date] DateTime,[Size (in MB)] Float")
                ' This definition starts with a space before [Web URL]. The space does not matter
                ' inside CREATE TABLE, and GetFieldDataType2 cuts each segment from its first '[',
                ' so the type lookup is unaffected.
                _htListTables.Add("ListActivityTable", " [Web URL] nVarchar(2500), [Web Title] nVarchar(1250), [List URL] nVarchar(2500), [List Name] nVarchar(1250), [First Activity Date] DateTime, [First Activity - User Name] nVarchar(1250), [First Activity - Item Name] nVarchar(1250),[First Activity - Item URL] nVarchar(1250),[First Activity - Transaction] nVarchar(1250), [Last Activity Date] DateTime, [Last Activity - User Name] nVarchar(1250), [Last Activity - Item Name] nVarchar(1250),[Last Activity - Item URL] nVarchar(1250),[Last Activity - Transaction] nVarchar(1250)")
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("DataTableOperations", "ListTablesAndQueries()", ex.Message)
            End Try
            Return _htListTables
        End Function
        ''' <summary>
        ''' Same shape, for Web Application scope. Every definition begins with a [Web Application]
        ''' column except WebApplicationPageVisitsTable, where that column comes second, after
        ''' [Front-end Web Server].
        ''' </summary>
        Private Shared Function WebApplicationTablesAndQueries() As Hashtable
            Dim _htWebApplicationTables As New Hashtable
            Try
                ' WebApplicationSummaryTable stores [Version] and [Port Number] as Int, so
                ' GetFieldDataType2 returns System.Int32 for them. [Zone] and [Authentication
                ' Provider] are limited to 10 characters.
                _htWebApplicationTables.Add("WebApplicationSummaryTable", "[Web Application] nVarchar(255), [Version] Int, [Host Name] nVarchar(255), [Port Number] Int, [Zone] nVarchar(10), [Allow Anonymous] nVarchar(5), [Authentication Mode] nVarchar(255), [Authentication Provider] nVarchar(10), [Use Secure Sockets Layer] nVarchar(5), [Application Pool Name] nVarchar(255), [Application Pool Status] nVarchar(255), [Identity Type] nVarchar(255), [User Name] nVarchar(255), [Number of Content Databases] Int, [Content Databases] nVarchar(2500)")
                _htWebApplicationTables.Add("WebApplicationSiteCollectionSummaryTable", "[Web Application] nVarchar(255), [Site Collection URL] nVarchar(2500), [Created Date] DateTime, [Last Item Modified Date] DateTime, [Last Content Modified Date] DateTime, [Last Security Modified Date] DateTime, [Primary Owner Name] nVarchar(255), [Primary Owner Display Name] nVarchar(255), [Primary Owner E-Mail] nVarchar(255), [Secondary Owner Name] nVarchar(255), [Secondary Owner Display Name] nVarchar(255), [Secondary Owner E-Mail] nVarchar(255), [Number of Subwebs] Int, [Number of Users] Int, [Number of Groups] Int, [Number of Alerts] Int")
                _htWebApplicationTables.Add("WebApplicationSiteCollectionQuotaAndLocksTable", "[Web Application] nVarchar(255), [Site URL] nVarchar(2500), [Owner Login Name] nVarchar(255), [Quota Template] nVarchar(255), [Storage Maximum Level (in MB)] Float, [Current Storage Used (in MB)] Float, [Storage Warning Level (in MB)] Float, [Read Locked] nVarchar(5), [Write Locked] nVarchar(5)")
                _htWebApplicationTables.Add("WebApplicationUseConfirmationAndDeletionTable", "[Web Application] nVarchar(255), [Send Unused Site Collection E-Mail Notification] nVarchar(5), [Send Notifications After (in days)] Int, [Unconfirmed Site Collection Deletion Enabled] nVarchar(5), [Number of Notifications Before Deletion] Int")
                _htWebApplicationTables.Add("WebApplicationSelfServiceSiteManagementTable", "[Web Application] nVarchar(255), [Self Service Site Creation Enabled] nVarchar(5), [Require Secondary Contact] nVarchar(5)")
                ' The largest definition in this map, with 22 columns. The settings named Enabled
                ' or Limited are nVarchar(5) text rather than a bit type, periods, limits and the
                ' quota percentage are Int, and the upload size is Float.
                _htWebApplicationTables.Add("WebApplicationGeneralSettingsTable", "[Web Application] nVarchar(255), [Default Time Zone] nVarchar(2500), [Default Quota Template] nVarchar(255), [Presence Enabled] nVarchar(5), [Maximum Upload Size (in MB)] Float, [Alerts Enabled] nVarchar(5), [Alerts Limited] nVarchar(5), [Maximum Alerts] Int, [RSS Feeds Enabled] nVarchar(5), [Blog API Enabled] nVarchar(5), [Blog API Authentication Enabled] nVarchar(5), [Security Validation Enabled] nVarchar(5), [Security Validation Expires] nVarchar(5), [Security Validation Timeout (in mins)] Int, [Send Login Credentials By E-Mail] nVarchar(5), [Event Handlers Enabled] nVarchar(5), [Delete Log Entries] nVarchar(5), [Log Retention Period (in days)] Int, [Recycle Bin Enabled] nVarchar(5), [Recycle Bin Cleanup Enabled] nVarchar(5), [Recycle Bin Retention Period (in days)] Int, [Second Stage Recycle Bin Quota (in percentage)] Int")
                _htWebApplicationTables.Add("WebApplicationEmailSettingsTable", "[Web Application] nVarchar(255), [From Address] nVarchar(255), [Reply To Address] nVarchar(255), [Outbound SMTP Server] nVarchar(255)")
                _htWebApplicationTables.Add("WebApplicationContentDatabaseTable", "[Web Application] nVarchar(255), [Database Name] nVarchar(255), [Database Status] nVarchar(25), [Database Server] nVarchar(255), [Current Number of Sites] Int, [Site Level Warning] Int, [Maximum Number of Sites] Int, [Disk Size Required For Backup (in MB)] Float")
                _htWebApplicationTables.Add("WebApplicationDataRetrievalSettingsTable", "[Web Application] nVarchar(255), [Inherit Central Administration Application Settings] nVarchar(5), [Data Retrieval Services] nVarchar(2500), [Limit Response Size (in KB)] Float, [Data Source Time-out (in secs)] Int, [Services Enabled] nVarchar(5), [Update Support Enabled] nVarchar(5)")
                _htWebApplicationTables.Add("WebApplicationWebPartPagesSecurityTable", "[Web Application] nVarchar(255), [Allow Web Parts To Communicate] nVarchar(5), [Allow Access To Web Part Catalog] nVarchar(5)")
                _htWebApplicationTables.Add("WebApplicationUserPermissionsTable", "[Web Application] nVarchar(255), [User Permissions] nVarchar(2500)")
                _htWebApplicationTables.Add("WebApplicationPageVisitsTable", "[Front-end Web Server] nVarchar(700), [Web Application] nVarchar(255), [Site URL] nVarchar(2500), [Page URL] nVarchar(2500), [User] nVarchar(255), [Client IP Address] nVarchar(255), [Visited Date] DateTime")
                _htWebApplicationTables.Add("WebApplicationSiteCollectionWorkflowTemplatesTable", "[Web Application] nVarchar(255), [Site URL] nVarchar(2500), [Workflow Template Name] nVarchar(255), [Description] nVarchar(2500), [Associations] Int,[In Progress] Int")
                _htWebApplicationTables.Add("WebApplicationSiteCollectionAdministratorsTable", "[Web Application] nVarchar(255), [Site Collection URL] nVarchar(2500), [Created Date] DateTime, [Admin Type] nVarchar(10), [Admin Name] nVarchar(255), [Admin Login Name] nVarchar(255), [Admin E-Mail] nVarchar(255)")
                _htWebApplicationTables.Add("WebApplicationFeaturesTable", "[Web Application] nVarchar(255), [Feature Name] nVarchar(255), [Feature Folder Name] nVarchar(255), [Description] nVarchar(2500), [Action Dependency Feature] nVarchar(255), [Hidden] nVarchar(5)")
                _htWebApplicationTables.Add("WebApplicationSiteCollectionFeaturesTable", "[Web Application] nVarchar(255), [Site URL] nVarchar(2500), [Feature Name] nVarchar(255), [Feature Folder Name] nVarchar(255), [Description] nVarchar(2500), [Action Dependency Feature] nVarchar(255), [Hidden] nVarchar(5)")
                ' WebApplicationBlockedFileTypesTable gives [Web Application] 500 characters,
                ' while every other table in this map gives it 255.
                _htWebApplicationTables.Add("WebApplicationBlockedFileTypesTable", "[Web Application] nVarchar(500), [Blocked File Types] nVarchar(50)")
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("DataTableOperations", "WebApplicationTablesAndQueries()", Err.Description)
            End Try
            Return _htWebApplicationTables
        End Function

        ''' <summary>
        ''' Returns the report's column headers as one pipe-separated string, matched on exact scope
        ''' and report name; an unknown pair gives "". These are header texts in display order, not
        ''' the CREATE TABLE text. For example, "List Summary" lists List Name before Base Template,
        ''' while ListSummaryTable defines Base Template first. showVersionInfoColumn affects only
        ''' "List Visits".
        ''' </summary>
        Public Shared Function GetReportColumnList(ByVal scope As String, ByVal reportName As String, Optional ByVal showVersionInfoColumn As Boolean = True) As String
            Dim _displayHeaders As String = scope
            Select Case _displayHeaders
                Case "Web Application", "WEBAPPLICATION"
                    Select Case reportName
                        Case "Web Application Summary"
                            Return "Web Application|Version|Host Name|Port Number|Zone|Allow Anonymous|Authentication Mode|Authentication Provider|Use Secure Sockets Layer|Application Pool Name|Application Pool Status|Identity Type|User Name|Number of Content Databases|Content Databases"
                        Case "Site Collection Summary"
                            Return "Web Application|Site Collection URL|Created Date|Last Item Modified Date|Last Content Modified Date|Last Security Modified Date|Primary Owner Name|Primary Owner Display Name|Primary Owner E-Mail|Secondary Owner Name|Secondary Owner Display Name|Secondary Owner E-Mail|Number of Subwebs|Number of Users|Number of Groups|Number of Alerts"
                        Case "Site Collection Quotas and Locks"
                            Return "Web Application|Site URL|Owner Login Name|Quota Template|Storage Maximum Level (in MB)|Current Storage Used (in MB)|Storage Warning Level (in MB)|Read Locked|Write Locked"
                        Case "Web Application Use Confirmation and Deletion"
                            Return "Web Application|Send Unused Site Collection E-Mail Notification|Send Notifications After (in days)|Unconfirmed Site Collection Deletion Enabled|Number of Notifications Before Deletion"
                        Case "Self Service Site Management"
                            Return "Web Application|Self Service Site Creation Enabled|Require Secondary Contact"
                        Case "Web Application General Settings"
                            Return "Web Application|Default Time Zone|Default Quota Template|Presence Enabled|Maximum Upload Size (in MB)|Alerts Enabled|Alerts Limited|Maximum Alerts|RSS Feeds Enabled|Blog API Enabled|Blog API Authentication Enabled|Security Validation Enabled|Security Validation Expires|Security Validation Timeout (in mins)|Send Login Credentials By E-Mail|Event Handlers Enabled|Delete Log Entries|Log Retention Period (in days)|Recycle Bin Enabled|Recycle Bin Cleanup Enabled|Recycle Bin Retention Period (in days)|Second Stage Recycle Bin Quota (in percentage)"
                        Case "Web Application E-Mail Settings"
                            Return "Web Application|From Address|Reply To Address|Outbound SMTP Server"
                        Case "Content Databases"
                            Return "Web Application|Database Name|Database Status|Database Server|Current Number of Sites|Site Level Warning|Maximum Number of Sites|Disk Size Required For Backup (in MB)"
                        Case "Data Retrieval Settings"
                            Return "Web Application|Inherit Central Administration Application Settings|Data Retrieval Services|Limit Response Size (in KB)|Data Source Time-out (in secs)|Services Enabled|Update Support Enabled"
                        Case "Web Part Pages Security"
                            Return "Web Application|Allow Web Parts To Communicate|Allow Access To Web Part Catalog"
                        Case "Web Application User Permissions"
                            Return "Web Application|User Permissions"
                        Case "Page Visits"
                            Return "Front-end Web Server|Web Application|Site URL|Page URL|User|Client IP Address|Visited Date"
                        Case "Site Collection Workflow Templates"
                            Return "Web Application|Site URL|Workflow Template Name|Description|Associations|In Progress"
                        Case "Site Collection Administrators"
                            Return "Web Application|Site Collection URL|Created Date|Admin Type|Admin Name|Admin Login Name|Admin E-Mail"
                        Case "Web Application Features"
                            Return "Web Application|Feature Name|Feature Folder Name|Description|Action Dependency Feature|Hidden"
                        Case "Site Collection Features"
                            Return "Web Application|Site URL|Feature Name|Feature Folder Name|Description|Action Dependency Feature|Hidden"
                        Case "Blocked File Types"
                            Return "Web Application|Blocked File Types"
                        Case Else
                            Return ""
                    End Select
                Case "Site", "SITE"
                    Select Case reportName
                        Case "Site Summary"
                            Return "Web URL|Web Title|Author|Created Date|Last Item Modified Date|Web Size (in MB)|Number of Subwebs|Number of Users|Number of Groups|Number of Lists|Number of Alerts|Number of Content Types|Number of Site Columns"
                        Case "Site Settings"
                            Return "Web URL|Web Title|Description|Time Zone|Theme|Template|Quick Launch Enabled|Tree View Enabled|RSS Enabled"
                        Case "Site Security"
                            Return "Web URL|Web Title|Allow Anonymous Access|Anonymous State|Allow Unsafe Updates|Authentication Mode|Has External Security Provider|Inherits Role Assignments|Inherits Role Definitions|Request Access Enabled|Request Access E-Mail"
                        Case "Page Hits"
                            Return "Web URL|Web Title|File URL|Total Hits|Recent Month Hits|Recent Day|Recent Day Hits"
                        Case "Page Hits - Monthly Usage"
                            ' The monthly-usage entries contain literal "." placeholders between
                            ' Month2 and Month31. Splitting "Page Hits - Monthly Usage" on '|'
                            ' gives 11 entries, three of which are ".", not 31 separate month
                            ' columns.
                            Return "Web URL|Web Title|Page URL|Last Accessed Date|Total Hits|Month1 (Current Month)|Month2|.|.|.|Month31"
                        Case "Site Visitors - Monthly Usage"
                            Return "Web URL|Web Title|User|Last Accessed Date|Total Hits|Month1 (Current Month)|Month2|.|.|.|Month31"
                        Case "Site Hits Summary - Monthly Usage"
                            Return "Web URL|Web Title|Total Hits|Month1 (Current Month)|Month2|.|.|.|Month31"
                        Case "Site Visitors"
                            Return "Web URL|Web Title|User|Total Hits|Recent Month Hits|Recent Day|Recent Day Hits"
                        Case "Site Hits Summary"
                            Return "Web URL|Web Title|Total Hits|Recent Month Hits|Recent Day|Recent Day Hits"
                        Case "Site Content Types"
                            Return "Web URL|Web Title|Content Type|Description|Group|Document Template|Document Template URL|Read Only|Version|Column References"
                        Case "Site Permission Levels"
                            Return "Web URL|Web Title|Permission Level|Description|Permissions"
                        Case "Site Permissions"
                            Return "Web URL|Web Title|Groups/Users|Account Type|Description|Group Owner|Permission Levels|Members"
                        Case "Invited Users - Feature Status"
                            Return "Web URL|Web Title|Enterprise Site Collection Features|Enterprise Site Features|Account Display Name|Account Name|Account Type|Permission Levels"
                        Case "Alerts"
                            Return "Web URL|Web Title|List URL|List Name|Item Name|Alert Title|Owner|Set for|Alert Type|Alert Filter|Alert Frequency|Alert Status|Email Recipient|Alert Day|Alert Time"
                        Case "List Templates"
                            Return "Web URL|Web Title|List Template|Internal Name|Description|Document Template|Type|Base Type|Category Type|On Quick Launch|Is Custom Template"
                        Case "Web Parts"
                            Return "Web URL|Web Title|Web Part Title|Web Part Name|Parent Folder|Author|Created Date|Last Modified By|Last Modified Date|Size (in KB)"
                        Case "Web Pages"
                            Return "Web URL|Web Title|Web Page Title|Web Page Url|Author|Web Part Title|Created On|Last Modified|Page Size (in KB)|Total Size (in KB)"
                        Case "Recycle Bin Summary"
                            Return "Web URL|Web Title|Number of Items|Last Item Deleted Date|Last Item Deleted By|Total Size (in MB)"
                        Case "Web Parts Utilization"
                            Return "Web URL|Web Title|Web Part Title|Web Part Name|Web Page Title|Web Page Url|Size (in KB)"
                        Case "Site Group Settings"
                            Return "Web URL|Web Title|Group Name|Account Type|Inherits Permission|View Membership|Edit Membership|Join/Leave Group|Auto Accept|Permission Levels"
                        Case "Site Columns"
                            Return "Web URL|Web Title|Column Name|Type Internal Name|Type Display Name|Group|Description|Required|Default Value|Push Changes To Lists|ReadOnly Field|Used In Web Content Types|Version"
                        Case "Audit - Page Visits"
                            Return "Web URL|Web Title|Page URL|Occurred|Performed By"
                        Case "Audit - Deleted Sites"
                            Return "Web URL|Web Title|Deleted Site|Occurred|Performed By"
                        Case "Audit - Deleted Lists"
                            Return "Web URL|Web Title|Deleted List|Occurred|Performed By"
                        Case "Audit - Search"
                            Return "Web URL|Web Title|Query|Search Scope|Occurred|Performed By"
                        Case "Audit - Group Created"
                            Return "Web URL|Web Title|Group Name|Occurred|Performed By"
                        Case "Audit - Group Deleted"
                            Return "Web URL|Web Title|Group ID|Occurred|Performed By"
                        Case "Audit - Group Member Added"
                            Return "Web URL|Web Title|User Name|Group Name|Occurred|Performed By"
                        Case "Audit - Group Member Deleted"
                            Return "Web URL|Web Title|User Name|Group Name|Occurred|Performed By"
                        Case "Audit - Permissions Changed"
                            Return "Web URL|Web Title|URL|Groups/Users|Occurred|Performed By"
                        Case "Audit - Permission Inheritance Changed"
                            Return "Web URL|Web Title|Event Name|URL|Occurred|Performed By"
                        Case "Audit - Permission Level Added"
                            Return "Web URL|Web Title|URL|Permission Level|Occurred|Performed By"
                        Case "Audit - Permission Level Modified"
                            Return "Web URL|Web Title|URL|Permission Level|Occurred|Performed By"
                        Case "Audit - Permission Level Deleted"
                            Return "Web URL|Web Title|URL|Permission Level ID|Occurred|Performed By"
                        Case "Site Features"
                            Return "Web URL|Web Title|Feature Name|Feature Folder Name|Description|Action Dependency Feature|Hidden"
                        Case "Site User Logon"
                            Return "Web URL|Web Title|Front-end Web Server|Client IP|User Name|Logon Date|Logon Time"
                        Case "Site Activity"
                            Return "Web URL|Web Title|First Activity Date|First Activity - User Name|First Activity - Transaction|Last Activity Date|Last Activity - User Name|Last Activity - Transaction"
                        Case "Regional Settings"
                            Return "Web URL|Web Title|Locale|Time Zone|Calendar|Alternate Calendar|Work Days|First Day of Week|First Week of Year|Start Time|End Time|Time Format"
                        Case Else
                            Return ""
                    End Select
                Case "List", "LIST"
                    Select Case reportName
                        Case "List Summary"
                            Return "Web URL|Web Title|List Name|Base Template|Number of Columns|Number of Users|Number of Folders|Number of Items|List Size (in MB)|Author|Created Date|Last Modified Date|Last Item Deleted Date"
                        Case "List General Settings"
                            Return "Web URL|Web Title|Base Template|List Name|Description|Attachments Enabled|On Quick Launch Bar|Permission Inheritance|Versioning Enabled|Minor Versions Enabled|Folder Creation Enabled|RSS Enabled|Major Version Limit|Major With Minor Version Limit|Unique Role Assignments|Force Check Out|Allow Content Types|Allow Everyone To View Items"
                        Case "List Views"
                            Return "Web URL|Web Title|Base Template|List Name|View Name|View Type|Default View|Display Items in Batches|Number of Items to Display"
                        Case "List Columns"
                            Return "Web URL|Web Title|Base Template|List Name|Column Name|Type|Description|Required|Default Value|ReadOnly Field|Version"
                        Case "File Types"
                            Return "Web URL|Web Title|Base Template|List Name|File Type|Count|Total Size (in MB)"
                        Case "List Permissions"
                            Return "Web URL|Web Title|Base Template|List Name|Account Type|Groups/Users|Display Name|Full Name|Designation|Company Name|Description|Group Owner|Permission Levels|Group Members"
                        Case "List Item Summary"
                            Return "Web URL|Web Title|Base Template|List Name|Item URL|Item Name|Created By|Created Date|Modified By|Modified Date|Has Published Version|Content Type|Number of Attachments|Attachments|Size (in MB)"
                        Case "List Item Security"
                            Return "Web URL|Web Title|Base Template|List Name|Item URL|Item Name|Groups/Users|Permission Levels"
                        Case "Checked Out Documents", "Checked Out Documents (Library only)"
                            Return "Web URL|Web Title|Item URL|Created By|Created Date|Size (in MB)|Checked Out By|Checked Out Date|Check Out Status"
                        Case "Version History", "Version History (Library only)"
                            Return "Document URL|Latest Version|Number of Versions|Version ID|Created By|Created Date|Modified By|Modified Date|Size (in MB)"
                        Case "List Hits"
                            Return "Web URL|Web Title|List Name|Total Hits|Recent Month Hits|Last Accessed Day|Last Accessed Day Hits"
                        Case "List Hits - Monthly Usage"
                            Return "Web URL|Web Title|List Name|Total Hits|Month1 (Current Month)|Month2|.|.|.|Month31"
                        Case "List Visits"
                            ' With showVersionInfoColumn True the list has 14 headers. False drops
                            ' Web URL, Web Title and List Name and leaves 11, starting with
                            ' Front-end Web Server|Item URL.
                            If showVersionInfoColumn Then
                                Return "Front-end Web Server|Web URL|Web Title|List Name|Item URL|Item ID|Total Visit Count|Item Name|Item Visit URL|Visit Count|Action|Visited By|Visited Date|Visited Time"
                            Else
                                Return "Front-end Web Server|Item URL|Item ID|Total Visit Count|Item Name|Item Visit URL|Visit Count|Action|Visited By|Visited Date|Visited Time"
                            End If
                        Case "List Workflow Settings"
                            Return "Web URL|Web Title|Base Template|List Name|Workflow Template|Workflow Name|Description|Created Date|Modified Date|Task List|History List|Allow Manual Start|Auto Start Workflow On Item Creation|Auto Start Workflow On Item Change|Permissions"
                        ' All six workflow-status reports share one header list, just as
                        ' GetTableName sends them all to ListWorkflowStatusTable.
                        Case "List Workflow Status - Completed", "List Workflow Status - In Progress", "List Workflow Status - Not Started", "List Workflow Status - Failed", "List Workflow Status - Error Occurred", "List Workflow Status - Canceled"
                            Return "Web URL|Web Title|Base Template|List Name|Item URL|Item Name|Workflow Name|Initiator|Started On|Last Run|Task Title|Task Assigned To|Due Date|Task Status|Outcome"
                        Case "List Folders Security"
                            Return "Web URL|Web Title|Base Template|List Name|Folder Name|Folder URL|Groups/Users|Permission Levels"
                        ' The List-scope audit names use an en dash ("Audit – ...") while the
                        ' Site-scope ones use a hyphen ("Audit - ..."). Matching is exact, so
                        ' "Audit - Visited Items" typed with a hyphen falls to Case Else and
                        ' returns "". GetReportNames, GetTableName and GetReportDescription use
                        ' the same en-dash strings, and all four must stay identical.
                        Case "Audit – Visited Items"
                            Return "Web URL|Web Title|List Name|Item URL|Item Type|Item Name|Occurred|Performed By|Display Name|Full Name|Designation|Company Name"
                        Case "Audit – Updated Items"
                            Return "Web URL|Web Title|List Name|Item URL|Item Type|Item Name|Occurred|Performed By"
                        Case "Audit – Copied Items"
                            Return "Web URL|Web Title|List Name|Source URL|Destination URL|Item Type|Item Name|Occurred|Performed By"
                        Case "Audit – Renamed Items"
                            Return "Web URL|Web Title|List Name|Old Name|New Name|Item Type|Item Name|Occurred|Performed By"
                        Case "Audit – Checked-In Items"
                            Return "Web URL|Web Title|List Name|Item URL|Item Type|Item Name|Occurred|Performed By"
                        Case "Audit – Checked-Out Items"
                            Return "Web URL|Web Title|List Name|Item URL|Item Type|Item Name|Occurred|Performed By"
                        Case "Audit – Deleted Items"
                            Return "Web URL|Web Title|List Name|Item URL|Item Type|Occurred|Performed By"
                        Case "Audit – Restored Items"
                            Return "Web URL|Web Title|List Name|Item URL|Item Type|Item Name|Occurred|Performed By"
                        Case "Audit – Profile Changed"
                            Return "Web URL|Web Title|List Name|Content Type Name|Group Name|Occurred|Performed By"
                        Case "Newly Added Items"
                            Return "Web URL|Web Title|Item URL|Item Name|Created By - User Name|Created By - Display Name|Created Date|Size (in MB)"
                        Case "Last Modified Items"
                            Return "Web URL|Web Title|Item URL|Item Name|Modified By - User Name|Modified By - Display Name|Modified Date|Size (in MB)"
                        Case "Last Deleted Items"
                            Return "Web URL|Web Title|Item URL|Item Name|Deleted By - User Name|Deleted By - Display Name|Deleted Date|Created By - User Name|Created Date|Last Modified By - User Name|Last Modified Date|Size (in MB)"
                        Case "List Activity"
                            Return "Web URL|Web Title|List URL|List Name|First Activity - Item Name|First Activity - Item URL|First Activity Date|First Activity - User Name|First Activity - Transaction|Last Activity - Item URL|Last Activity - Item Name|Last Activity Date|Last Activity - User Name|Last Activity - Transaction"
                        Case "List Transaction"
                            Return "Web URL|Web Title|Item URL|Item Name|Transaction|Transaction Date|Performed By - User Name|Performed By - Display Name|Size (in MB)"
                        Case Else
                            Return ""
                    End Select
            End Select
            ' Reached only when the scope matches none of the three outer Cases, because every
            ' inner Select returns on its own.
            Return ""
        End Function

        ''' <summary>
        ''' Finds the .NET type name of one column by parsing the column text in the scope's map
        ''' instead of querying the database. The answer therefore reflects the definitions in this
        ''' class, whatever shape the table has in the database. The result is "" when the scope,
        ''' table or column is unknown.
        ''' </summary>
        Public Shared Function GetFieldDataType2(ByVal scope As String, ByVal tableName As String, ByVal fieldName As String) As String
            Dim fieldType As String = ""
            Dim TablInf As Hashtable = New Hashtable
            Dim TablData As String()
            Dim field As String = ""
            Dim param As String
            Try
                ' An unmatched scope leaves TablInf as the empty Hashtable from its declaration,
                ' so ContainsKey fails and the result is "".
                Select Case scope
                    Case "Web Application", "WEBAPPLICATION"
                        ' Each call builds the whole map afresh, so looking up many columns in a
                        ' loop rebuilds the map once per column.
                        TablInf = WebApplicationTablesAndQueries()
                    Case "Site", "SITE"
                        TablInf = SiteTablesAndQueries()
                    Case "List", "LIST"
                        TablInf = ListTablesAndQueries()
                End Select

                ' tableName is matched against the keys of the map, and those keys are table
                ' names such as "SiteSummaryTable", not report titles such as "Site Summary".
                ' Passing a report title finds no key and returns an empty string. Hashtable keys
                ' compare case-sensitively.
                If TablInf.ContainsKey(tableName) Then
                    param = ""
                    field = ""
                    ' Wrapping the name in brackets makes the search match whole column names.
                    ' "Date" becomes "[Date]", which is not a substring of "[Created Date]", so
                    ' only a column named exactly Date would match.
                    fieldName = "[" & fieldName & "]"
                    param = CStr(TablInf(tableName))
                    ' Splitting on commas gives one segment per column, because no type used in
                    ' the maps has a comma of its own. SiteSummaryTable, for example, splits into
                    ' 13 segments.
                    TablData = param.Split(CChar(","))
                    Dim intField As Integer = 0
                    Dim data As String
                    For intField = 0 To TablData.Length - 1
                        If TablData(intField).Contains(fieldName) Then
                            ' Worked through for "Web Size (in MB)" in SiteSummaryTable. The
                            ' segment is "[Web Size (in MB)] Float". Cutting from the first '['
                            ' keeps it whole, cutting from the first ']' gives "] Float", and
                            ' removing the ']' and trimming leaves "Float", which maps to
                            ' System.Double. The first segment that contains the bracketed name
                            ' wins, because of the Exit For.
                            data = TablData(intField).Substring(TablData(intField).IndexOf("["))
                            field = data.Substring(data.IndexOf("]"))
                            field = field.Remove(0, 1).Trim()
                            Exit For
                        End If
                    Next intField
                    ' Varchar in any case gives System.String, Int or int gives System.Int32,
                    ' Float gives System.Double, DateTime gives
                    ' System.DateTime and sql_variant gives System.Object. Any other spelling
                    ' leaves the result empty, and so does a column that
                    ' was not found.
                    If field.ToLowerInvariant().Contains("varchar") Then
                        fieldType = "System.String"
                    ElseIf field.Contains("Int") Or field.Contains("int") Then
                        fieldType = "System.Int32"
                    ElseIf field.Contains("Float") Then
                        fieldType = "System.Double"
                    ElseIf field.Contains("DateTime") Then
                        fieldType = "System.DateTime"
                    ElseIf field.Contains("sql_variant") Then
                        fieldType = "System.Object"
                    End If
                End If
            Catch ex As Exception
                ' An exception is logged and the function returns whatever fieldType held,
                ' normally "". It does not throw to the caller.
                ErrorLog.ActiveErrorLogWriter.WriteToLog("DataTableOperations", "GetFieldDataType()", ex.Message)
            Finally
                TablInf = Nothing
            End Try
            Return fieldType
        End Function

        ''' <summary>
        ''' Returns the three scopes as one string. Entries are separated by ';', and each holds
        ''' three '|'-separated fields: the display name, a number, and the upper-case key.
        ''' Splitting on ';' and then on '|' gives "Web Application", "2" and "WEBAPPLICATION" for
        ''' the first entry. The display names and keys are the two spellings that every scope
        ''' Select Case in this class accepts.
        ''' </summary>
        Public Shared Function GetReportScopes() As String
            Dim _scope As String
            _scope = "Web Application|2|WEBAPPLICATION;Site|3|SITE;List|4|LIST"
            Return _scope
        End Function

        ''' <summary>
        ''' Turns a display category into the upper-case scope key. It also accepts "Site/Area",
        ''' which no other method here matches. It does not accept the keys themselves:
        ''' GetScopeKey("SITE") returns "".
        ''' </summary>
        Public Shared Function GetScopeKey(ByVal _category As String) As String
            Dim _scope As String
            Select Case _category
                Case "Web Application"
                    _scope = "WEBAPPLICATION"
                Case "Site/Area", "Site"
                    _scope = "SITE"
                Case "List"
                    _scope = "LIST"
                Case Else
                    _scope = ""
            End Select
            Return _scope
        End Function

        ''' <summary>
        ''' Lists the reports offered for a scope, separated by ';', in the order written. Each name
        ''' must match the Case labels in GetTableName, GetReportColumnList and GetReportDescription
        ''' character for character. That includes the en dash in the List audit names and the
        ''' "(Library only)" suffix, which those methods accept beside the plain "Checked Out
        ''' Documents" and "Version History". An unknown category returns "".
        ''' </summary>
        Public Shared Function GetReportNames(ByVal _reportCategory As String) As String
            Select Case _reportCategory
                Case "Web Application", "WEBAPPLICATION"
                    ' Seventeen Web Application names. Each has a Case in GetTableName whose table
                    ' is a key in WebApplicationTablesAndQueries, so CreateRequestedDatabaseTable2
                    ' can create the table for every one of them.
                    Return "Web Application Summary;Site Collection Summary;Site Collection Administrators;Site Collection Quotas and Locks;Site Collection Workflow Templates;Web Application Use Confirmation and Deletion;Self Service Site Management;Web Application General Settings;Web Application E-Mail Settings;Content Databases;Data Retrieval Settings;Web Part Pages Security;Web Application User Permissions;Page Visits;Web Application Features;Site Collection Features;Blocked File Types"
                Case "Site", "SITE"
                    Return "Site Summary;Site Settings;Site Security;Page Hits;Site Visitors;Site Hits Summary;Site Content Types;Site Columns;Site Permission Levels;Site Permissions;Site Group Settings;Alerts;List Templates;Web Parts;Web Pages;Web Parts Utilization;Recycle Bin Summary;Audit - Page Visits;Audit - Deleted Sites;Audit - Deleted Lists;Audit - Search;Audit - Group Created;Audit - Group Deleted;Audit - Group Member Added;Audit - Group Member Deleted;Audit - Permissions Changed;Audit - Permission Inheritance Changed;Audit - Permission Level Added;Audit - Permission Level Modified;Audit - Permission Level Deleted;Site Features;Site Activity;Regional Settings;Page Hits - Monthly Usage;Site Visitors - Monthly Usage;Site Hits Summary - Monthly Usage;Invited Users - Feature Status"
                Case "List", "LIST"
                    Return "List Summary;List General Settings;List Columns;List Views;File Types;List Permissions;List Workflow Settings;List Workflow Status - Completed;List Workflow Status - In Progress;List Workflow Status - Not Started;List Workflow Status - Failed;List Workflow Status - Error Occurred;List Workflow Status - Canceled;List Hits;List Visits;List Item Summary;List Folders Security;List Item Security;Newly Added Items;Last Modified Items;Last Deleted Items;Checked Out Documents (Library only);Version History (Library only);Audit – Visited Items;Audit – Updated Items;Audit – Copied Items;Audit – Renamed Items;Audit – Checked-In Items;Audit – Checked-Out Items;Audit – Deleted Items;Audit – Restored Items;Audit – Profile Changed;List Activity;List Hits - Monthly Usage"
            End Select
            Return ""
        End Function

        ''' <summary>
        ''' Returns a one-line blurb for a scope, matched exactly on the display name or the
        ''' upper-case key, and "" for anything else.
        ''' </summary>
        Public Shared Function GetScopeDescription(ByVal _reportCategory As String) As String
            Select Case _reportCategory
                Case "Web Application", "WEBAPPLICATION"
                    Return "Displays web application related reports like web application summary, disk quotas and locks, user rights etc."
                Case "Site", "SITE"
                    Return "Displays site related reports like site summary, site settings, user alerts, groups etc."
                Case "List", "LIST"
                    Return "Displays list related reports like list summary, general settings, list users etc."
            End Select
            Return ""
        End Function

        ''' <summary>
        ''' Returns one sentence describing a report, matched exactly on scope and report name, or
        ''' "" when either is unknown. The List section also answers "Added Items", "Modified Items"
        ''' and "Deleted Items" with the same text as "Newly Added Items", "Last Modified Items" and
        ''' "Last Deleted Items", although GetTableName maps the two groups to different tables.
        ''' </summary>
        Public Shared Function GetReportDescription(ByVal Scope As String, ByVal reportName As String) As String
            Select Case Scope
                Case "Web Application", "WEBAPPLICATION"
                    Select Case reportName
                        Case "Web Application Summary"
                            Return "Displays web application information such as application pool name, content database, version etc."
                        Case "Site Collection Summary"
                            Return "Displays site collection information such as site collection URL, owner name, email etc."
                        Case "Site Collection Quotas and Locks"
                            Return "Displays information about the site collection storage settings and lock settings"
                        Case "Web Application Use Confirmation and Deletion"
                            Return "Displays information about the confirmation and deletion settings for unused web site collections"
                        Case "Self Service Site Management"
                            Return "Displays information about self service site creation settings for each web application"
                        Case "Web Application General Settings"
                            Return "Displays web application general settings information such as default time zone, default quota template, maximum number of alerts etc."
                        Case "Web Application E-Mail Settings"
                            Return "Displays information about the e-mail settings for the web application"
                        Case "Content Databases"
                            Return "Displays properties of the content databases in each web application"
                        Case "Data Retrieval Settings"
                            Return "Displays information about data retrieval settings such as data retrieval services, limit response size, data source timeout etc."
                        Case "Web Part Pages Security"
                            Return "Displays security information for web parts and web part pages in each web application"
                        Case "Web Application User Permissions"
                            Return "Displays user permissions defined for each web application"
                        Case "Page Visits"
                            Return "Displays information about all the pages that are visited in the web application"
                        Case "Site Collection Workflow Templates"
                            Return "Displays information about the workflow templates configured in each site collection"
                        Case "Site Collection Administrators"
                            Return "Displays information about the site collection administrators configured for the site collections"
                        Case "Web Application Features"
                            Return "Displays web application's activated features and its dependency details"
                        Case "Site Collection Features"
                            Return "Displays site collection's activated features and its dependency details"
                        Case "Blocked File Types"
                            Return "Displays the list of file types that cannot be uploaded or downloaded from sites in the web application."
                        Case Else
                            Return ""
                    End Select
                Case "Site", "SITE"
                    Select Case reportName
                        Case "Site Summary"
                            Return "Displays site summary information like author, created date, number of subwebs etc."
                        Case "Site Settings"
                            Return "Displays site settings information like time zone, theme, template etc."
                        Case "Site Security"
                            Return "Displays site security information like allow anonymous access, authentication mode etc."
                        Case "Page Hits"
                            Return "Displays the number of times a page has been visited in each site"
                        Case "Page Hits - Monthly Usage"
                            ' The "31 months" in these texts matches the Month1 to Month31 range
                            ' in the headers that GetReportColumnList returns for the same
                            ' reports.
                            Return "Displays the summary of total hits and month-wise hits performed on each page in each site for the last 31 months"
                        Case "Site Visitors - Monthly Usage"
                            Return "Displays the summary of total hits and month-wise hits performed by each user on each site for the last 31 months"
                        Case "Site Hits Summary - Monthly Usage"
                            Return "Displays the summary of total hits and month-wise hits performed on each site for the last 31 months"
                        Case "Site Visitors"
                            Return "Displays the number of times a user has visited each site"
                        Case "Site Hits Summary"
                            Return "Displays the number of times a site has been visited."
                        Case "Site Content Types"
                            Return "Displays all the site content types that are available in the site"
                        Case "Site Permission Levels"
                            Return "Displays information about all permission levels defined in each site"
                        Case "Site Permissions"
                            Return "Displays information about site permissions (groups and users) defined in each site"
                        Case "Invited Users - Feature Status"
                            Return "Displays information about users and groups assigned in each site and the Enterprise feature activation status"
                        Case "Alerts"
                            Return "Displays information about all the alerts created for notifying the changes"
                        Case "List Templates"
                            Return "Displays information about all the list templates available in the site"
                        Case "Web Parts"
                            Return "Displays information all the web parts available in each site, user who created the web part etc."
                        Case "Web Pages"
                            Return "Displays information about all the web pages that are available in each site"
                        Case "Recycle Bin Summary"
                            Return "Displays recycle bin summary information like total number of items, last deleted date, total size of deleted item etc."
                        Case "Web Parts Utilization"
                            Return "Displays information about utilization (size, used web pages, etc) of all the web parts in the site's webpart gallery"
                        Case "Site Group Settings"
                            Return "Displays information about groups available in each site"
                        Case "Site Columns"
                            Return "Displays all the site columns that are available in the site"
                        Case "Audit - Page Visits"
                            Return "Displays the web pages visited in each site in the last 'N' days"
                        Case "Audit - Deleted Sites"
                            Return "Displays the deleted sites in the last 'N days"
                        Case "Audit - Deleted Lists"
                            Return "Displays the deleted lists in each site in the last 'N' days"
                        Case "Audit - Search"
                            Return "Displays the search queries and scope used in each site in the last 'N' days"
                        Case "Audit - Group Created"
                            Return "Displays the groups created in each site in the last 'N' days"
                        Case "Audit - Group Deleted"
                            Return "Displays the group deleted in each site in the last 'N' days"
                        Case "Audit - Group Member Added"
                            Return "Displays the list of newly added members in a Group in the last 'N' days"
                        Case "Audit - Group Member Deleted"
                            Return "Displays the list of deleted members from a Group in the last 'N' days"
                        Case "Audit - Permissions Changed"
                            Return "Displays the permission changes performed in Groups/Users in each site in the last 'N' days"
                        Case "Audit - Permission Inheritance Changed"
                            Return "Displays permissions inheritance changes in sites, lists, folders and items in each site in the last 'N' days"
                        Case "Audit - Permission Level Added"
                            Return "Displays permission levels added or created details in each site in the last 'N' days"
                        Case "Audit - Permission Level Modified"
                            Return "Displays permission levels modified in each site in the last 'N' days"
                        Case "Audit - Permission Level Deleted"
                            Return "Displays permission levels that are deleted in each site in the last 'N' days"
                        Case "Site Features"
                            Return "Displays site activated features and its dependency details"
                        Case "Site User Logon"
                            Return "Displays logon users in a site."
                        Case "Site Activity"
                            Return "Displays the first and last activity performed on the SharePoint website."
                        Case "Regional Settings"
                            Return "Retrieves the Regional Settings such as locale, time zone, calendar format, and work week for the site"
                        Case Else
                            Return ""
                    End Select
                Case "List", "LIST"
                    Select Case reportName
                        Case "List Summary"
                            Return "Displays summary information about the list such as size, number of users, number of columns, etc."
                        Case "List General Settings"
                            Return "Displays general settings information about the list such as versioning enabled, version limit, etc."
                        Case "List Views"
                            Return "Displays all the views available for the list"
                        Case "List Columns"
                            Return "Displays all the columns available in the list"
                        Case "File Types"
                            Return "Displays the file types available in the document library"
                        Case "List Permissions"
                            Return "Displays information about the permissions defined for the list"
                        Case "List Item Summary"
                            Return "Displays summary information about the list item such as created by, created date, etc."
                        Case "List Item Security"
                            Return "Displays information about the users and their permissions assigned to each list item"
                        Case "Newly Added Items"
                            Return "Displays the list of items that are created in last 'N' days"
                        Case "Added Items"
                            Return "Displays the list of items that are created in last 'N' days"
                        Case "Last Modified Items"
                            Return "Displays the list of items that are modified in last 'N' days"
                        Case "Modified Items"
                            Return "Displays the list of items that are modified in last 'N' days"
                        Case "Last Deleted Items"
                            Return "Displays the list of items that are deleted in last 'N' days"
                        Case "Deleted Items"
                            Return "Displays the list of items that are deleted in last 'N' days"
                        Case "Checked Out Documents", "Checked Out Documents (Library only)"
                            Return "Displays the list of documents that are checked out in a library"
                        Case "Version History", "Version History (Library only)"
                            Return "Displays information about all the versions available for each files in document library"
                        Case "List Hits"
                            Return "Displays the information about number of times a list has been visited in the last 'N' days"
                        Case "List Hits - Monthly Usage"
                            Return "Displays the summary of total hits and month-wise hits performed on each list for the last 31 months"
                        Case "List Visits"
                            Return "Displays information about the list items that are accessed in last 'N' days"
                        Case "List Workflow Settings"
                            Return "Displays information about workflow details in the list"
                        Case "List Workflow Status - Completed"
                            Return "Displays workflow task details for each list item in the list, whose workflow status is 'Completed'"
                        Case "List Workflow Status - In Progress"
                            Return "Displays workflow task details for each list item in the list, whose workflow status is 'In Progress'"
                        Case "List Workflow Status - Not Started"
                            Return "Displays workflow task details for each list item in the list, whose workflow status is 'Not Started'"
                        Case "List Workflow Status - Failed"
                            Return "Displays workflow task details for each list item in the list, whose workflow status is 'Failed'"
                        Case "List Workflow Status - Error Occurred"
                            Return "Displays workflow task details for each list item in the list, whose workflow status is 'Error Occurred'"
                        Case "List Workflow Status - Canceled"
                            Return "Displays workflow task details for each list item in the list, whose workflow status is 'Canceled'"
                        Case "List Folders Security"
                            Return "Displays information about the Groups/Users and their permissions assigned to each folder and its sub-folders in the connected list."
                        Case "Audit – Visited Items"
                            Return "Displays the list items visited in the last 'N' days"
                        Case "Audit – Updated Items"
                            Return "Displays the list items added or modified in the last 'N' days"
                        Case "Audit – Copied Items"
                            Return "Displays the list items that are copied to other another location in the last 'N' days"
                        Case "Audit – Renamed Items"
                            Return "Displays the list items that are renamed in the last 'N' days"
                        Case "Audit – Checked-In Items"
                            Return "Displays the list items checked-in in the last 'N' days"
                        Case "Audit – Checked-Out Items"
                            Return "Displays the list items checked-out in the last 'N' days"
                        Case "Audit – Deleted Items"
                            Return "Displays the list items deleted in the last 'N' days"
                        Case "Audit – Restored Items"
                            Return "Displays the list of items that are restored from the Recycle Bin in the last 'N' days"
                        Case "Audit – Profile Changed"
                            Return "Displays the changes details about the content types in the connected list in the last 'N' days"
                        Case "List Activity"
                            Return "Displays the first and last activity performed on the list."
                        Case "List Transaction"
                            Return "Displays all the transactions performed in the list for last 'N' days."
                        Case Else
                            Return ""
                    End Select
            End Select
            Return ""
        End Function

        ''' <summary>
        ''' Maps a scope and report name to the database table that holds the report's rows. The
        ''' value comes back as an Object holding a String, so callers apply CStr; unknown names
        ''' give "". Several reports share a table, so clearing or dropping that table through
        ''' ClearRequestedTable2 or DropRequestedTable2 affects every report that reads it.
        ''' </summary>
        Public Shared Function GetTableName(ByVal _scope As String, ByVal _reportName As String) As Object
            Select Case _scope
                Case "Web Application", "WEBAPPLICATION"
                    Select Case _reportName
                        Case "Web Application Summary"
                            Return "WebApplicationSummaryTable"
                        Case "Site Collection Summary"
                            Return "WebApplicationSiteCollectionSummaryTable"
                        Case "Site Collection Quotas and Locks"
                            Return "WebApplicationSiteCollectionQuotaAndLocksTable"
                        Case "Web Application Use Confirmation and Deletion"
                            Return "WebApplicationUseConfirmationAndDeletionTable"
                        Case "Self Service Site Management"
                            Return "WebApplicationSelfServiceSiteManagementTable"
                        Case "Web Application General Settings"
                            Return "WebApplicationGeneralSettingsTable"
                        Case "Web Application E-Mail Settings"
                            Return "WebApplicationEmailSettingsTable"
                        Case "Content Databases"
                            Return "WebApplicationContentDatabaseTable"
                        Case "Data Retrieval Settings"
                            Return "WebApplicationDataRetrievalSettingsTable"
                        Case "Web Part Pages Security"
                            Return "WebApplicationWebPartPagesSecurityTable"
                        Case "Web Application User Permissions"
                            Return "WebApplicationUserPermissionsTable"
                        Case "Page Visits"
                            Return "WebApplicationPageVisitsTable"
                        Case "Site Collection Workflow Templates"
                            Return "WebApplicationSiteCollectionWorkflowTemplatesTable"
                        Case "Site Collection Administrators"
                            Return "WebApplicationSiteCollectionAdministratorsTable"
                        Case "Web Application Features"
                            Return "WebApplicationFeaturesTable"
                        Case "Site Collection Features"
                            Return "WebApplicationSiteCollectionFeaturesTable"
                        Case "Blocked File Types"
                            Return "WebApplicationBlockedFileTypesTable"
                        Case Else
                            Return ""
                    End Select
                Case "Site", "SITE"
                    Select Case _reportName
                        Case "Site Summary"
                            Return "SiteSummaryTable"
                        Case "Site Settings"
                            Return "SiteSettingsTable"
                        Case "Site Security"
                            Return "SiteSecurityTable"
                        Case "Page Hits"
                            Return "PageHitsTable"
                        ' The three Site monthly-usage reports share SiteMonthlyHitsTable, and the
                        ' List-scope "List Hits - Monthly Usage" returns the same name, so all
                        ' four read and clear one table. No map in this class defines
                        ' SiteMonthlyHitsTable, so CreateRequestedDatabaseTable2 creates nothing
                        ' for these reports.
                        Case "Page Hits - Monthly Usage", "Site Visitors - Monthly Usage", "Site Hits Summary - Monthly Usage"
                            Return "SiteMonthlyHitsTable"
                        Case "Site Visitors"
                            Return "SiteVisitorsTable"
                        Case "Site Hits Summary"
                            Return "SiteHitsSummaryTable"
                        Case "Site Content Types"
                            Return "SiteContentTypesTable"
                        Case "Site Permission Levels"
                            Return "SitePermissionLevelsTable"
                        Case "Site Permissions"
                            Return "SitePermissionsTable"
                        Case "Invited Users - Feature Status"
                            Return "InvitedUsersFeatureStatusTable"
                        Case "Alerts"
                            Return "SiteAlertsTable"
                        Case "List Templates"
                            Return "ListTemplatesTable"
                        Case "Web Parts"
                            Return "WebPartsTable"
                        Case "Web Pages"
                            Return "WebPagesTable"
                        Case "Web Parts Utilization"
                            Return "WebPartsUtilizationTable"
                        Case "Recycle Bin Summary"
                            Return "RecycleBinSummaryTable"
                        Case "Site Group Settings"
                            Return "SiteGroupsandUsersTable"
                        Case "Site Columns"
                            Return "SiteColumnsTable"
                        Case "Audit - Page Visits"
                            Return "SiteAuditPageVisitsTable"
                        Case "Audit - Deleted Sites"
                            Return "SiteAuditDeletedSitesTable"
                        Case "Audit - Deleted Lists"
                            Return "SiteAuditDeletedListsTable"
                        Case "Audit - Search"
                            Return "SiteAuditSearchTable"
                        Case "Audit - Group Created"
                            Return "SiteAuditGroupCreatedTable"
                        Case "Audit - Group Deleted"
                            Return "SiteAuditGroupDeletedTable"
                        Case "Audit - Group Member Added"
                            Return "SiteAuditGroupMemberAddedTable"
                        Case "Audit - Group Member Deleted"
                            Return "SiteAuditGroupMemberDeletedTable"
                        Case "Audit - Permissions Changed"
                            Return "SiteAuditPermissionsChangedTable"
                        Case "Audit - Permission Inheritance Changed"
                            Return "SiteAuditPermissionInheritanceChangedTable"
                        Case "Audit - Permission Level Added"
                            Return "SiteAuditPermissionLevelAddedTable"
                        Case "Audit - Permission Level Modified"
                            Return "SiteAuditPermissionLevelModifiedTable"
                        Case "Audit - Permission Level Deleted"
                            Return "SiteAuditPermissionLevelDeletedTable"
                        Case "Site Features"
                            Return "SiteFeaturesTable"
                        Case "Site User Logon"
                            Return "SiteLogonUsersTable"
                        Case "Site Activity"
                            Return "SiteActivityTable"
                        Case "Regional Settings"
                            Return "SiteRegionalSettingsTable"
                        Case Else
                            Return ""
                    End Select
                Case "List", "LIST"
                    Select Case _reportName
                        Case "List Summary"
                            Return "ListSummaryTable"
                        Case "List General Settings"
                            Return "ListGeneralSettingsTable"
                        Case "List Columns"
                            Return "ListColumnsTable"
                        Case "List Views"
                            Return "ListViewsTable"
                        Case "File Types"
                            Return "ListFileTypesTable"
                        Case "List Permissions"
                            Return "ListPermissionsTable"
                        Case "List Item Summary"
                            Return "ListItemsSummaryTable"
                        Case "List Item Security"
                            Return "ListItemsSecurityTable"
                        ' Both spellings of each library-only report map to the same table, so the
                        ' "(Library only)" form from GetReportNames and the plain form both
                        ' resolve.
                        Case "Checked Out Documents", "Checked Out Documents (Library only)"
                            Return "ListCheckedOutDocumentsTable"
                        Case "Version History", "Version History (Library only)"
                            Return "ListVersionHistoryTable"
                        Case "List Hits"
                            Return "ListHitsTable"
                        Case "List Hits - Monthly Usage"
                            Return "SiteMonthlyHitsTable"
                        Case "List Visits"
                            Return "ListVisitsTable"
                        Case "List Workflow Settings"
                            Return "ListWorkflowTable"
                        Case "List Workflow Status - Completed", "List Workflow Status - In Progress", "List Workflow Status - Not Started", "List Workflow Status - Failed", "List Workflow Status - Error Occurred", "List Workflow Status - Canceled"
                            Return "ListWorkflowStatusTable"
                        Case "List Folders Security"
                            Return "ListFoldersSecurityTable"
                        Case "Audit – Visited Items"
                            Return "ListAuditVisitedItemsTable"
                        Case "Audit – Updated Items"
                            Return "ListAuditUpdatedItemsTable"
                        Case "Audit – Copied Items"
                            Return "ListAuditCopiedItemsTable"
                        Case "Audit – Renamed Items"
                            Return "ListAuditRenamedItemsTable"
                        Case "Audit – Checked-In Items"
                            Return "ListAuditCheckedInItemsTable"
                        Case "Audit – Checked-Out Items"
                            Return "ListAuditCheckedOutItemsTable"
                        Case "Audit – Deleted Items"
                            Return "ListAuditDeletedItemsTable"
                        Case "Audit – Restored Items"
                            Return "ListAuditRestoredItemsTable"
                        ' The report name and the table name differ here: "Audit – Profile
                        ' Changed" reads ListAuditContentTypesAddedTable, whose columns are the
                        ' content-type name and group.
                        Case "Audit – Profile Changed"
                            Return "ListAuditContentTypesAddedTable"
                        ' Newly Added, Last Modified and Last Deleted Items resolve to
                        ' Site-prefixed tables that are defined in ListTablesAndQueries. The
                        ' shorter "Added Items", "Modified Items" and "Deleted Items" resolve to
                        ' AddedItemsTable, ModifiedItemsTable and DeletedItemsTable, which no map
                        ' here defines.
                        Case "Newly Added Items"
                            Return "SiteLevelNewlyAddedItemsTable"
                        Case "Last Modified Items"
                            Return "SiteLevelModifiedItemsTable"
                        Case "Last Deleted Items"
                            Return "SiteLevelDeletedItemsTable"
                        Case "Added Items"
                            Return "AddedItemsTable"
                        Case "Modified Items"
                            Return "ModifiedItemsTable"
                        Case "Deleted Items"
                            Return "DeletedItemsTable"
                        Case "List Activity"
                            Return "ListActivityTable"
                        Case "List Transaction"
                            Return "ListTransactionTable"
                        Case Else
                            Return ""
                    End Select
            End Select
            ' Reached only when the scope is none of the six accepted spellings.
            Return ""
        End Function

        'Function for finding the URL field name of each report based on scope.
        Public Shared Function GetUrlColumnName(ByVal _scope As String, ByVal tableName As String) As String

            ' tableName matters only for ListVersionHistoryTable; otherwise the result depends
            ' on scope alone. The name comes back
            ' already bracketed, ready to place in SQL text. Every table in
            ' WebApplicationTablesAndQueries has a [Web Application] column, which is why that
            ' scope does not use [Web URL]. An unknown scope returns "".
            Select Case _scope
                Case "Web Application", "WEBAPPLICATION"
                    Return "[Web Application]"
                Case "Site", "SITE"
                    Return "[Web URL]"
                Case "List", "LIST"
                    If tableName = "ListVersionHistoryTable" Then
                        Return "[Document URL]"
                    End If
                    Return "[Web URL]"
                Case Else
                    Return ""
            End Select
        End Function
        ''' <summary>
        ''' Adds the five string columns of the custom-report layout to the caller's table and marks
        ''' Custom Report Name unique, which adds a unique constraint. Adding a row whose name is
        ''' already present then throws a ConstraintException. Each helper here assumes its columns
        ''' are not present yet; calling one twice on the same table makes Columns.Add throw
        ''' DuplicateNameException.
        ''' </summary>
        Public Shared Function AddCustomReportColumns(ByRef dataTable As DataTable) As Boolean
            ' System.Type.GetType resolves core type names such as "System.String" and
            ' "System.Int32" from the runtime library, and returns Nothing for a name it cannot
            ' find.
            dataTable.Columns.Add("Custom Report Name", System.Type.GetType("System.String"))
            dataTable.Columns.Add("Description", System.Type.GetType("System.String"))
            dataTable.Columns.Add("Report Name", System.Type.GetType("System.String"))
            dataTable.Columns.Add("Selected Fields", System.Type.GetType("System.String"))
            dataTable.Columns.Add("Criteria", System.Type.GetType("System.String"))
            dataTable.Columns("Custom Report Name").Unique = True
        End Function

#Region "Scheduling:"
        ''' <summary>
        ''' Adds the five columns of the schedule layout: the task name, the created and
        ''' last-modified dates typed as DateTime, and the source and owner as text. Task Name is
        ''' the first column in all four scheduling layouts in this region.
        ''' </summary>
        Public Shared Function AddTaskScheduleColumns(ByRef dataTable As DataTable) As Boolean
            dataTable.Columns.Add("Task Name", System.Type.GetType("System.String"))
            dataTable.Columns.Add("Created Date", System.Type.GetType("System.DateTime"))
            dataTable.Columns.Add("Last Modified Date", System.Type.GetType("System.DateTime"))
            dataTable.Columns.Add("Source", System.Type.GetType("System.String"))
            dataTable.Columns.Add("Owner User", System.Type.GetType("System.String"))
        End Function
        ''' <summary>
        ''' Adds eight string columns describing what a scheduled task reports on. Days is a String
        ''' here but an Int32 in AddTaskLogColumns, so copying a value between the two tables needs
        ''' a conversion, for example "30" to 30.
        ''' </summary>
        Public Shared Function AddReportTaskColumns(ByRef dataTable As DataTable) As Boolean
            dataTable.Columns.Add("Task Name", System.Type.GetType("System.String"))
            dataTable.Columns.Add("Report Name", System.Type.GetType("System.String"))
            dataTable.Columns.Add("URL", System.Type.GetType("System.String"))
            dataTable.Columns.Add("Scope", System.Type.GetType("System.String"))
            dataTable.Columns.Add("List Template", System.Type.GetType("System.String"))
            dataTable.Columns.Add("Criteria", System.Type.GetType("System.String"))
            dataTable.Columns.Add("Group By", System.Type.GetType("System.String"))
            dataTable.Columns.Add("Days", System.Type.GetType("System.String"))
            ' Criteria is explicitly set to accept DBNull, so a row may be added with no criteria
            ' value.
            dataTable.Columns("Criteria").AllowDBNull = True
        End Function
        ''' <summary>
        ''' Adds 27 delivery columns. Page width, height and the four margins are Decimal, Page Raw
        ''' Kind is Int32, and everything else is String, including IsLandscape Mode, which
        ''' therefore holds text rather than a Boolean.
        ''' </summary>
        Public Shared Function AddDeliveryOptionColumns(ByRef dataTable As DataTable) As Boolean
            dataTable.Columns.Add("Task Name", System.Type.GetType("System.String"))
            dataTable.Columns.Add("Report Name", System.Type.GetType("System.String"))
            dataTable.Columns.Add("Delivery Options", System.Type.GetType("System.String"))
            dataTable.Columns.Add("Export Path", System.Type.GetType("System.String"))
            dataTable.Columns.Add("Export Format", System.Type.GetType("System.String"))
            dataTable.Columns.Add("Publish Path", System.Type.GetType("System.String"))
            dataTable.Columns.Add("Publish Format", System.Type.GetType("System.String"))
            dataTable.Columns.Add("Publish Option", System.Type.GetType("System.String"))
            dataTable.Columns.Add("Print Settings", System.Type.GetType("System.String"))
            dataTable.Columns.Add("File Options", System.Type.GetType("System.String"))
            dataTable.Columns.Add("File Name Mask", System.Type.GetType("System.String"))
            dataTable.Columns.Add("Header Name Masks", System.Type.GetType("System.String"))
            dataTable.Columns.Add("IsLandscape Mode", System.Type.GetType("System.String"))
            dataTable.Columns.Add("Page Raw Kind", System.Type.GetType("System.Int32"))
            dataTable.Columns.Add("Page Width", System.Type.GetType("System.Decimal"))
            dataTable.Columns.Add("Page Height", System.Type.GetType("System.Decimal"))
            dataTable.Columns.Add("Page Right Margin", System.Type.GetType("System.Decimal"))
            dataTable.Columns.Add("Page Left Margin", System.Type.GetType("System.Decimal"))
            dataTable.Columns.Add("Page Top Margin", System.Type.GetType("System.Decimal"))
            dataTable.Columns.Add("Page Bottom Margin", System.Type.GetType("System.Decimal"))
            dataTable.Columns.Add("SMTP Server Name", System.Type.GetType("System.String"))
            dataTable.Columns.Add("Email Sender Address", System.Type.GetType("System.String"))
            dataTable.Columns.Add("Email Outbound Address", System.Type.GetType("System.String"))
            dataTable.Columns.Add("Email Subject", System.Type.GetType("System.String"))
            dataTable.Columns.Add("Email Body Text", System.Type.GetType("System.String"))
            dataTable.Columns.Add("Email Attachment Format", System.Type.GetType("System.String"))
            dataTable.Columns.Add("Zip Status", System.Type.GetType("System.String"))
        End Function
        ''' <summary>
        ''' Adds the 23 columns of a task run record: Start Time and End Time as DateTime, Days as
        ''' Int32, and the rest as String. Some names here are in past tense (Exported Path,
        ''' Published Format, Published Option) where AddDeliveryOptionColumns has Export Path,
        ''' Publish Format and Publish Option, so code moving values between the two layouts must
        ''' map the names.
        ''' </summary>
        Public Shared Function AddTaskLogColumns(ByRef dataTable As DataTable) As Boolean
            dataTable.Columns.Add("Task Name", System.Type.GetType("System.String"))
            dataTable.Columns.Add("Start Time", System.Type.GetType("System.DateTime"))
            dataTable.Columns.Add("End Time", System.Type.GetType("System.DateTime"))
            dataTable.Columns.Add("Log File Path", System.Type.GetType("System.String"))
            dataTable.Columns.Add("Report Name", System.Type.GetType("System.String"))
            dataTable.Columns.Add("URL", System.Type.GetType("System.String"))
            dataTable.Columns.Add("Scope", System.Type.GetType("System.String"))
            dataTable.Columns.Add("Exported Path", System.Type.GetType("System.String"))
            dataTable.Columns.Add("Exported Format", System.Type.GetType("System.String"))
            dataTable.Columns.Add("Published Path", System.Type.GetType("System.String"))
            dataTable.Columns.Add("Published Format", System.Type.GetType("System.String"))
            dataTable.Columns.Add("Email Outbound Address", System.Type.GetType("System.String"))
            dataTable.Columns.Add("Email Attachment Format", System.Type.GetType("System.String"))
            dataTable.Columns.Add("Printer Name", System.Type.GetType("System.String"))
            dataTable.Columns.Add("Published Option", System.Type.GetType("System.String"))
            dataTable.Columns.Add("List Template", System.Type.GetType("System.String"))
            dataTable.Columns.Add("Criteria", System.Type.GetType("System.String"))
            dataTable.Columns.Add("Group By", System.Type.GetType("System.String"))
            dataTable.Columns.Add("Days", System.Type.GetType("System.Int32"))
            dataTable.Columns.Add("Report Status", System.Type.GetType("System.String"))
            dataTable.Columns.Add("Task Status", System.Type.GetType("System.String"))
            dataTable.Columns.Add("Run As User", System.Type.GetType("System.String"))
            dataTable.Columns.Add("Database Name", System.Type.GetType("System.String"))
        End Function
#End Region
        ''' <summary>
        ''' Adds a single Int32 column named Show Recent Tasks to the caller's table.
        ''' </summary>
        Public Shared Function AddRecentTasksColumn(ByRef dataTable As DataTable) As Boolean
            dataTable.Columns.Add("Show Recent Tasks", System.Type.GetType("System.Int32"))
        End Function

        ''' <summary>
        ''' Adds a single String column named Url to the caller's table.
        ''' </summary>
        Public Shared Function AddUrlColumn(ByRef dataTable As DataTable) As Boolean
            dataTable.Columns.Add("Url", System.Type.GetType("System.String"))
        End Function

#End Region
#End Region
    End Class

End Namespace
