' Provides SQL Server and SharePoint helpers for the admin reporting code. OpenConnection2 reads a
' server name, authentication mode and user name from an XML settings file and opens a connection;
' the database create, drop and existence checks open their own connection through it and close it
' when they finish. The query helpers ExecuteQuery2, QueryDataTable, ExecuteScalarQuery,
' TableExists and DeleteSqlTablesByPattern instead use a connection the caller has already opened
' and leave it open. Failures are written to the shared error log and returned as False, Nothing
' or an empty result rather than thrown. The SharePoint methods read the change log expiration
' timer job and the retention period of a web application.
Imports Pelvera.Office.Application.Logging
Imports System.Data.SqlClient
Imports Microsoft.SharePoint
Imports Microsoft.SharePoint.Administration

Namespace AdminReport
''' <summary>
''' Apart from Zap, every member is Shared, so callers use these helpers without creating an
''' instance.
''' </summary>
Public Class DatabaseUtilities
#Region "Variables Private"
    Private IsLastAdminTaskExecutionCompleted As Boolean = False
    Private LastAdminSiteExecutedForList As String = ""
#End Region
#Region "Variables Public"
    Public Shared ScratchText As String = ""
    Public Shared PlaceholderText As String = ""
#End Region
#Region "Methods Public Shared"

    ''' <summary>
    ''' Returns True only when the CREATE DATABASE statement ran on an open connection to master.
    ''' Any failure, including a missing settings file or no connection, is logged and returns
    ''' False.
    ''' </summary>
    Public Shared Function CreateDatabase2(ByVal DatabaseName As String, Optional ByVal AdminTask As Boolean = False, Optional _
    ByVal ProcessID As String = "") As Boolean
        Dim flag As Boolean = False
        Dim cmd As New SqlCommand
        Dim sqlCreateDB As String = ""
        Dim sqlCon As SqlConnection = Nothing
        Try
            ' Keeps at most 122 characters, so a 130-character name is cut to its first 122 before
            ' validation and quoting.
            If DatabaseName.Length > 122 Then
                DatabaseName = DatabaseName.Substring(0, 122)
            End If
            AppCommon.ValidateFileNameCharacters(DatabaseName, True)

            ' Connects to master because the database being created does not exist yet.
            sqlCon = OpenConnection2("master", AdminTask, ProcessID, "CreateDatabase-OpenCn-master")
            sqlCreateDB = "CREATE DATABASE [" & DatabaseName & "] ON PRIMARY (NAME = " & DatabaseName & ", FILENAME = 'G:\Program Files\Microsoft SQL Server\MSSQL.1\MSSQL\DATA\" & DatabaseName & ".mdf ', SIZE = 2MB, MAXSIZE = 10MB, FILEGROWTH = 10%) LOG ON (NAME = " & DatabaseName & "_Log, FILENAME = 'G:\Program Files\Microsoft SQL Server\MSSQL.1\MSSQL\DATA\" & DatabaseName & "_Log.ldf ', SIZE = 1MB, MAXSIZE = 5MB, FILEGROWTH = 10%)"
            If Not (sqlCon Is Nothing) AndAlso sqlCon.State = ConnectionState.Open Then
                cmd.Connection = sqlCon
                ' Doubling every "]" keeps a name such as a]b inside the brackets as [a]]b], so it
                ' stays one identifier.
                cmd.CommandText = "Create Database [" & Replace(DatabaseName, "]", "]]") & "]"
                cmd.ExecuteNonQuery()
                flag = True
            End If

        Catch ex As Exception
            flag = False
            ' cmd.CommandText is logged so the failing statement can be identified, and it is
            ' still empty if the failure happened before the command was built.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Data", "CreateDatabase()", ex.Message, cmd.CommandText)
        Finally
            cmd = Nothing

            ' The connection is closed only when it reached the Open state; a connection that
            ' failed to open is simply dropped.
            If (Not (sqlCon Is Nothing)) AndAlso sqlCon.State = ConnectionState.Open Then
                sqlCon.Close()
                sqlCon = Nothing
            End If
        End Try

        Return flag
    End Function

    ''' <summary>
    ''' Returns True only when the drop statement ran; errors are logged and leave the result False.
    ''' </summary>
    Public Shared Function DeleteDatabase(ByVal DBName As String, Optional ByVal AdminTask As Boolean = False, Optional _
    ByVal ProcessID As String = "") As Boolean

        Dim cmd As New SqlCommand

        DeleteDatabase = False
        Dim sqlCon As SqlConnection = Nothing
        Try
            ' Connects to the database being dropped itself, so the batch first switches to master
            ' and then issues DROP DATABASE, because a session cannot drop the database it is
            ' using.
            sqlCon = OpenConnection2(DBName, AdminTask, ProcessID)

            If Not (sqlCon Is Nothing) AndAlso sqlCon.State = ConnectionState.Open Then
                cmd.Connection = sqlCon
                cmd.CommandText = "Use master Drop Database [" & Replace(DBName, "]", "]]") & "]"
                cmd.ExecuteNonQuery()
                DeleteDatabase = True
            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Schedule", "DeleteDB()", ex.Message)
        Finally
            cmd = Nothing
            If sqlCon IsNot Nothing Then
                sqlCon.Close()
            End If
            sqlCon = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Chooses the settings file from the arguments. With AdminTask set and a non-empty ProcessID
    ''' it uses that process's RUNNOW file; with AdminTask set and an empty ProcessID it reads no
    ''' file, so the table stays empty and Nothing is returned; otherwise it uses the general
    ''' ServerSettings file. Callers must check both for Nothing and for State = Open.
    ''' </summary>
    Public Shared Function OpenConnection2(ByVal DBName As String, Optional ByVal AdminTask As Boolean = False, Optional _
     ByVal ProcessID As String = "", Optional ByVal CallingFunction As String = "") As SqlConnection

        Dim Server As String
        Dim authMode As String
        Dim username As String
        Dim commandSql As New SqlCommand
        Dim retSqlConn As SqlConnection = Nothing
        Dim ServerSettingsXMLFile As String
        Dim dsConnectionSettings As New DataSet
        Dim dtConnectionSettings As New DataTable("ServerParameters")
        username = ""
        Server = ""
        authMode = ""
        ServerSettingsXMLFile = ""
        Try
            ' The table is given the expected columns and its name before ReadXml, so
            ' ServerParameters elements in the file load into these three columns.
            dtConnectionSettings.Columns.Add("Server Name")
            dtConnectionSettings.Columns.Add("Authentication Mode")
            dtConnectionSettings.Columns.Add("Username")
            dsConnectionSettings.Tables.Add(dtConnectionSettings)
            If AdminTask Then
                If ProcessID <> "" Then
                    ServerSettingsXMLFile = AppCommon.AppDataPath & "\ARKSPSettings\ARKSP-" & ProcessID & "-RUNNOW.xml"
                    If IO.File.Exists(ServerSettingsXMLFile) Then
                        dsConnectionSettings.ReadXml(ServerSettingsXMLFile)
                        dtConnectionSettings = dsConnectionSettings.Tables("ServerParameters")
                    Else
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("Data", "OpenConnection()", "XML file " & ServerSettingsXMLFile & " is not available and Database connection cannot be established.")
                    End If

                End If
            Else
                ServerSettingsXMLFile = AppCommon.AppDataPath & "\ARKSPSettings\ServerSettings" & ".xml"

                If IO.File.Exists(ServerSettingsXMLFile) Then
                    dsConnectionSettings.ReadXml(ServerSettingsXMLFile)
                    dtConnectionSettings = dsConnectionSettings.Tables("ServerParameters")
                Else
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("Data", "OpenConnection()", "XML file " & ServerSettingsXMLFile & " is not available and Database connection cannot be established.")
                End If
            End If
            ' Only the first row is used; an empty or missing table leaves retSqlConn as Nothing.
            If dtConnectionSettings IsNot Nothing AndAlso dtConnectionSettings.Rows.Count > 0 Then
                Server = CStr(dtConnectionSettings.Rows(0)("Server Name"))
                authMode = CStr(dtConnectionSettings.Rows(0)("Authentication Mode"))
                username = CStr(dtConnectionSettings.Rows(0)("Username"))

                If authMode = "SQL Authentication" Then
                    ' In SQL Authentication mode the user name only identifies a stored
                    ' credential; the user ID and password in the connection string come from
                    ' CredentialStore. If no credential is stored, the failure is logged and
                    ' Nothing is returned.
                    If CredentialStore.LoadCredentials(username) Then
                        Dim credential As System.Net.NetworkCredential = CType(CredentialStore.GetCredentials(username), System.Net.NetworkCredential)
                        Dim credentialUserName As String = credential.UserName
                        Dim credentialPassword As String = credential.Password
                        retSqlConn = New SqlConnection(("Data Source=" & (Server & (";Initial catalog=" & (DBName & (";uid=" & (credentialUserName & (";pwd=" & credentialPassword))))))))
                        retSqlConn.Open()
                    Else
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("Data", "OpenConnection()", "Stored profile for the username '" & username & "' not available.")
                    End If

                ElseIf authMode = "Windows Authentication" Then
                    ' Any authentication mode text other than the two exact strings opens nothing
                    ' and returns Nothing.
                    retSqlConn = New SqlConnection(("Data Source=" & (Server & (";Initial catalog=" & (DBName & ";Integrated Security=True")))))
                    retSqlConn.Open()
                End If
            End If
        Catch ex As Exception
            ' If Open throws, retSqlConn has already been assigned, so a closed, non-null
            ' connection is returned; this is why callers test the State.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Data", "OpenConnection()", ex.Message, "Calling Function-" & CallingFunction)
        End Try

        Return retSqlConn

    End Function

    ''' <summary>
    ''' Always connects with Windows integrated security to the bdc instance on the local machine.
    ''' The result is never Nothing, but it is closed when Open failed, so callers must check the
    ''' State.
    ''' </summary>
    Public Shared Function OpenLocalConnection(ByVal DBName As String) As SqlConnection
        Dim OpenConnection As New SqlConnection
        Dim commandSql As New SqlCommand
        Try
            OpenConnection = New SqlConnection(("Data Source=" & ("localhost\bdc" & (";Initial catalog=" & (DBName & ";Integrated Security=true")))))
            OpenConnection.Open()
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Data", "OpenConnection66()", ex.Message)
        End Try

        Return OpenConnection

    End Function

    ''' <summary>
    ''' Runs a statement that returns no rows on the caller's open connection. It returns True only
    ''' when the statement ran without an exception, and logs the SQL text with CallingFunction on
    ''' failure. The connection is left open for the caller to close.
    ''' </summary>
    Public Shared Function ExecuteQuery2(ByVal SqlText As String, ByRef SqlConnection As SqlConnection, Optional ByVal CallingFunction As String = "") As Boolean

        Dim Command As SqlCommand
        ExecuteQuery2 = False
        Command = New SqlCommand
        Try
            If Not (SqlConnection Is Nothing) AndAlso SqlConnection.State = ConnectionState.Open Then
                Command.CommandText = SqlText
                Command.Connection = SqlConnection
                Command.ExecuteNonQuery()
                ExecuteQuery2 = True
                Command.CommandText = ""
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Data", "ExecuteQuery()", ex.Message & "-" & SqlText, "Calling Function-" & CallingFunction)
        Finally
            If Not (Command Is Nothing) Then
                Command.Dispose()
                Command = Nothing
            End If
        End Try
    End Function

    ''' <summary>
    ''' Always returns a DataTable. If the connection is not open or the query fails, the table is
    ''' empty, so an empty result and an error look the same to the caller; the error is written
    ''' only to the log.
    ''' </summary>
    Public Shared Function QueryDataTable(ByVal SqlText As String, ByRef SqlConnection As SqlConnection, Optional ByVal CallingFunction As String = "") As DataTable
        Dim retVal As New DataTable
        Dim sqlDataAdapter As SqlDataAdapter = Nothing
        Try
            If Not (SqlConnection Is Nothing) AndAlso SqlConnection.State = ConnectionState.Open Then

                sqlDataAdapter = New SqlDataAdapter(SqlText, SqlConnection)
                sqlDataAdapter.Fill(retVal)
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Data", "OpenQuery()", ex.Message & " - " & SqlText)
        Finally
            If Not (sqlDataAdapter Is Nothing) Then
                sqlDataAdapter.Dispose()
                sqlDataAdapter = Nothing
            End If
        End Try
        Return retVal
    End Function

    ''' <summary>
    ''' Returns the first column of the first row, Nothing when the statement did not run or failed,
    ''' and whatever ExecuteScalar gives for no rows or a NULL value.
    ''' </summary>
    Public Shared Function ExecuteScalarQuery(ByVal SqlText As String, ByRef SqlConnection As SqlConnection, Optional ByVal CallingFunction As String = "") As Object
        Dim command As SqlCommand
        ExecuteScalarQuery = Nothing
        command = New SqlCommand
        Try
            If Not (SqlConnection Is Nothing) AndAlso SqlConnection.State = ConnectionState.Open Then
                command.CommandText = SqlText
                command.Connection = SqlConnection

                ExecuteScalarQuery = command.ExecuteScalar()
                command.CommandText = ""

            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Data", "ExecuteScalar()", ex.Message & "-" & SqlText, "Calling Function-" & CallingFunction)
        Finally
            If Not (command Is Nothing) Then
                command.Dispose()
                command = Nothing
            End If
        End Try
    End Function

    'Zap()
    'Function will delete the database and folder for the given Task instance id.

    Function Zap(ByVal strTaskHistoryId As String, ByVal ProcessName As String, Optional ByVal DateFolderName As String = "", Optional ByVal AdminTask As Boolean = False) As Boolean
        ' Zap is the only instance method, so it needs a DatabaseUtilities object. It returns True
        ' only when TaskHistory.xml was read into a table, whether or not a database was found or
        ' dropped.
        Dim dtTaskHistory As DataTable
        Dim TaskHistoryFilePath As String = ""
        Dim dbName As String = ""
        Dim ApplicationFolderName As String = ""
        Dim ProcessFolderPath As String = ""
        Dim ProcessSettingsFile As String = ""
        Dim DL As DataRow = Nothing
        Zap = False
        Try
            Using dsTaskHistory As New DataSet

                ' The history ID is parsed as a date and formatted as 14 digits to name the
                ' folder; "hh" is the 12-hour clock, so morning and evening runs at the same clock
                ' time give the same folder name.
                ProcessFolderPath = IO.Path.Combine(AppCommon.AppDataPath, "ARKSPSettings\TaskHistory\" & DateFolderName & "\" & CDate(strTaskHistoryId).ToString("yyyyMMddhhmmss"))
                ProcessSettingsFile = IO.Path.Combine(ProcessFolderPath, "TaskHistory.xml")

                If IO.File.Exists(ProcessSettingsFile) Then

                    dtTaskHistory = New DataTable("TaskHistory")
                    dsTaskHistory.Tables.Add(dtTaskHistory)
                    ' The task-log columns are added before ReadXml so the file loads into a known
                    ' schema, and "Database Name" can be read even when the file has no value for
                    ' it.
                    ReportTableManager.AddTaskLogColumns(dtTaskHistory)
                    dsTaskHistory.ReadXml(ProcessSettingsFile)
                    dtTaskHistory = dsTaskHistory.Tables("TaskHistory")
                    If Not dtTaskHistory Is Nothing Then

                        ' With no rows this throws; the outer Catch logs it, Zap stays False and
                        ' the folder deletion below is skipped.
                        DL = dtTaskHistory.Rows(0)

                        If Not IsDBNull(DL("Database Name")) Then
                            dbName = CStr(DL("Database Name"))
                        End If

                        If dbName <> "" Then
                            ' Both calls use their default arguments, so the existence check and
                            ' the drop connect with the general server settings file and not Zap's
                            ' AdminTask flag.
                            If DoesDatabaseExist(dbName) Then
                                If DeleteDatabase(dbName) Then
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog("Data", "Zap()", "Database " & dbName & " deleted ")
                                End If
                            End If
                        End If

                        DL = Nothing

                        Zap = True

                        dtTaskHistory.Dispose()
                        dtTaskHistory = Nothing

                    End If
                Else
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("Data", "Zap()", "TaskHistory.xml file is not available.")
                End If

                'Delete the folder
                If IO.Directory.Exists(ProcessFolderPath) Then
                    ' The folder is deleted recursively even when TaskHistory.xml was missing. A
                    ' deletion error is logged here and does not change the result.
                    Try
                        If IO.Directory.Exists(ProcessFolderPath) Then
                            IO.Directory.Delete(ProcessFolderPath, True)
                        End If
                    Catch ex As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("Data", "Zap()-Delete Task instance folder", ex.Message & "-" & ProcessFolderPath)
                    End Try
                End If
            End Using

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Data", "Zap()", ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Wraps the value in single quotes and doubles each quote inside it, so it's becomes 'it''s'
    ''' for use as a SQL string literal.
    ''' </summary>
    Public Shared Function QuoteSqlValue(ByVal o As Object) As String
        Dim s As String
        s = "'" & Replace(CStr(o), "'", "''") & "'"
        Return s
    End Function

    ''' <summary>
    ''' Looks the name up in sys.tables with a parameter, then confirms the returned name with a
    ''' case-insensitive comparison. Returns False when the connection is not open or the query
    ''' fails. The caller's connection stays open; only the reader and command are released.
    ''' </summary>
    Public Shared Function TableExists(ByRef SqlConnection As SqlConnection, ByVal CompleteTableName As String, Optional ByVal CallingFunction As String = "") As Boolean

        Dim SqlCmd As SqlCommand = Nothing
        Dim TableReader As SqlDataReader = Nothing
        Dim retValue As Boolean = False
        Dim CurrentTable As String = ""

        Try
            If Not SqlConnection Is Nothing AndAlso SqlConnection.State = ConnectionState.Open Then

                SqlCmd = New SqlCommand
                SqlCmd.CommandText = "SELECT * FROM SYS.TABLES where name=@TableName"
                ' A Nothing name is sent as an empty string, which matches no table.
                SqlCmd.Parameters.AddWithValue("@TableName", If(CompleteTableName, ""))
                SqlCmd.Connection = SqlConnection
                TableReader = SqlCmd.ExecuteReader

                If TableReader IsNot Nothing Then
                    Do While TableReader.Read
                        ' Item(0) is the name column, the first column that sys.tables returns.
                        CurrentTable = TableReader.Item(0).ToString
                        If UCase(CurrentTable) = UCase(CompleteTableName) Then
                            retValue = True
                            Exit Do
                        End If
                        CurrentTable = ""
                    Loop
                End If

            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Data", "DoesTableExistsInDatabase()", ex.Message, "CallingFunction: " & CallingFunction)
        Finally
            If Not TableReader Is Nothing Then
                TableReader.Close()
                TableReader = Nothing
            End If

            If Not SqlCmd Is Nothing Then
                SqlCmd.Dispose()
                SqlCmd = Nothing
            End If
        End Try


        Return retValue

    End Function

    ''' <summary>
    ''' Opens its own connection to master and closes it in Finally, so callers need no connection.
    ''' Returns False on any failure as well as when the name is not found; the match ignores case.
    ''' </summary>
    Public Shared Function DoesDatabaseExist(ByVal DName As String, Optional ByVal AdminTask As Boolean = False, _
    Optional ByVal ProcessID As String = "") As Boolean
        Dim retBoolean As Boolean = False
        Dim comdSql As SqlCommand
        Dim sTemp As String
        Dim SqlCon As SqlConnection = Nothing
        Dim sqlreader As SqlDataReader = Nothing
        Try
            SqlCon = OpenConnection2("master", AdminTask, ProcessID, "DoesDatabaseExists-OpenCn")
            If Not SqlCon Is Nothing AndAlso SqlCon.State = ConnectionState.Open Then

                comdSql = New SqlCommand("SELECT NAME from SYS.DATABASES where Name=@DatabaseName", SqlCon)
                comdSql.Parameters.AddWithValue("@DatabaseName", If(DName, ""))
                sqlreader = comdSql.ExecuteReader()
                If Not sqlreader Is Nothing Then
                    sTemp = ""
                    Do While sqlreader.Read
                        sTemp = sqlreader.Item(0).ToString
                        If UCase(sTemp) = UCase(DName) Then
                            retBoolean = True
                            Exit Do
                        End If
                        sTemp = ""
                    Loop
                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Data", "DoesDatabaseExists()", ex.Message)
        Finally

            If Not (sqlreader Is Nothing) Then
                sqlreader.Close()
                sqlreader = Nothing
            End If

            If Not (SqlCon Is Nothing) Then
                SqlCon.Close()
                SqlCon.Dispose()
                SqlCon = Nothing

            End If
        End Try
        Return retBoolean
    End Function

    'This function returns a table which shows the name of the application databases and the date at which they were created

    Public Shared Function GetApplicationDatabaseList() As DataTable
        ' Returns the name and creation date of each database whose name starts with the ARKSPData
        ' prefix, or an empty table when master cannot be reached.
        Dim blnResult As Boolean = False
        Dim SqlCon As SqlConnection = Nothing
        Dim strQuery As String = ""
        Dim DtAllApplicationDatabases As DataTable = New DataTable
        Try
            SqlCon = OpenConnection2("master")

            If Not (SqlCon Is Nothing) AndAlso SqlCon.State = ConnectionState.Open Then

                ' QueryDataTable logs its own errors and returns an empty table, so this Catch
                ' sees only connection failures.
                DtAllApplicationDatabases = QueryDataTable("SELECT [name],[create_date] from SYS.DATABASES where name like 'ARKSPData%'", SqlCon)
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("CleanUpProcessView", "DeleteAllApplicationDatabases()", ex.Message)
        Finally

            If Not (SqlCon Is Nothing) Then
                SqlCon.Dispose()
                SqlCon.Close()
                SqlCon = Nothing
            End If
        End Try
        Return DtAllApplicationDatabases
    End Function

    ''' <summary>
    ''' TableNamePattern is a SQL LIKE pattern, so "Temp%" drops every table whose name starts with
    ''' Temp. Errors from individual drops are logged by ExecuteQuery2 and the loop goes on.
    ''' </summary>
    Public Shared Sub DeleteSqlTablesByPattern(ByRef SqlConnection As SqlConnection, ByVal TableNamePattern As String, Optional ByVal CallingFunction As String = "")

        Dim SqlCmd As SqlCommand = Nothing
        Dim TableReader As SqlDataReader = Nothing
        Dim retValue As Boolean = False
        Dim CurrentTable As String = ""

        Try
            ' Names are collected first and the reader is closed before any DROP runs, because the
            ' connection cannot run another command while a data reader is still open on it.
            Dim alTables As New ArrayList
            If Not SqlConnection Is Nothing AndAlso SqlConnection.State = ConnectionState.Open Then

                SqlCmd = New SqlCommand
                SqlCmd.CommandText = "SELECT * FROM SYS.TABLES where name like @TableNamePattern"
                SqlCmd.Parameters.AddWithValue("@TableNamePattern", If(TableNamePattern, ""))
                SqlCmd.Connection = SqlConnection
                TableReader = SqlCmd.ExecuteReader

                If TableReader IsNot Nothing Then
                    Do While TableReader.Read
                        CurrentTable = TableReader.Item(0).ToString
                        alTables.Add(CurrentTable)
                        CurrentTable = ""

                    Loop

                    If Not TableReader Is Nothing Then
                        TableReader.Close()
                        TableReader = Nothing
                    End If

                    For Each TableName As String In alTables
                        ExecuteQuery2("Drop table [" & Replace(TableName, "]", "]]") & "]", SqlConnection, "DeleteSQLTablesForTheGivenPattern()")
                    Next

                    alTables = Nothing
                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Data", "DeleteSQLTablesForTheGivenPattern()", ex.Message, CallingFunction)
        Finally
        End Try

    End Sub

    'Returns the last updated time of the change log expiration job, read from the SharePoint configuration database
    Public Shared Function GetLastUpdateTimeOfChangeLogJob(ByVal ListViewSiteUrl As String, ByVal WebApplicationUrl As String, ByVal UseWindowsAuthentication As Boolean) As DateTime
        ' On Error with Resume Next logs any failing statement and continues with the next one, so
        ' the method always reaches Return. ReturnDate stays at the DateTime default unless the
        ' m_LastUpdatedTime property is found.
        Dim ReturnDate As DateTime
        On Error GoTo HandleErr

        Dim SPDBName As String = ""
        Dim strSqlQry As String = ""
        Dim ChangeLogJobId As String = ""
        Dim sqlCon As SqlConnection = Nothing
        Dim sqlCmd As SqlCommand = Nothing
        Dim pSites As Microsoft.SharePoint.SPWeb = Nothing

        Dim spJobDefColl As SPJobDefinitionCollection = Nothing
        Dim spJobDef As SPJobDefinition
        Dim strPropertiesFromSPDB As String = ""
        ' The local farm's name is used as the name of the database that holds the Objects table.
        SPDBName = SPFarm.Local.Name

        ' Opening a web from a new SPSite allocates SharePoint objects; both the web and its Site
        ' are disposed near the end.
        pSites = New SPSite(ListViewSiteUrl).OpenWeb()

        spJobDefColl = pSites.Site.WebApplication.JobDefinitions
        If Not spJobDefColl Is Nothing Then
            ' The job is matched by its exact internal name. If it is not found, ChangeLogJobId
            ' stays empty and the query below returns no row.
            For Each spJobDef In spJobDefColl
                If spJobDef.Name = "job-change-log-expiration" Then
                    ChangeLogJobId = spJobDef.Id.ToString
                    Exit For
                End If
            Next
            spJobDef = Nothing
            ' Calculate the Last update time of row which is stored in Properties column of database objects
            If Not String.IsNullOrEmpty(SPDBName) Then
                ' UseWindowsAuthentication is passed as the AdminTask flag and WebApplicationUrl
                ' as the process ID, so the settings file is the ServerSettings file when the flag
                ' is False, the per-process RUNNOW file built from the URL when it is True and the
                ' URL is non-empty, and no file at all when it is True and the URL is empty.
                sqlCon = OpenConnection2(SPDBName, UseWindowsAuthentication, WebApplicationUrl)
                strSqlQry = "Select Properties from Objects where Id='" & ChangeLogJobId & "'"
                If Not sqlCon Is Nothing AndAlso sqlCon.State = ConnectionState.Open Then
                    sqlCmd = New SqlCommand(strSqlQry, sqlCon)
                    If Not sqlCmd Is Nothing Then
                        strPropertiesFromSPDB = CStr(sqlCmd.ExecuteScalar())
                        sqlCmd = Nothing
                    End If
                    sqlCon.Close()
                    sqlCon = Nothing
                End If
            End If

            ' Calculate the change log job last updated date
            Dim propertiesDoc As Xml.XmlDocument = New Xml.XmlDocument
            ' With no resolver, loading the XML does not fetch any external DTD or entity it
            ' references.
            propertiesDoc.XmlResolver = Nothing
            propertiesDoc.LoadXml(strPropertiesFromSPDB)
            Dim rootNode As Xml.XmlNode = propertiesDoc.ChildNodes(0)
            Dim allNodes As Xml.XmlNodeList = rootNode.ChildNodes
            ' Only the last child of the root element is inspected, and it must carry an attribute
            ' whose value is m_LastUpdatedTime. Its inner text is parsed as a date and converted
            ' to local time.
            Dim propertyNode As Xml.XmlNode = allNodes(allNodes.Count - 1)
            For Each itm As Xml.XmlAttribute In propertyNode.Attributes
                If itm.Value = "m_LastUpdatedTime" Then
                    Dim LastUpdatedDateTime As DateTime = DateTime.Parse(propertyNode.InnerXml)

                    ReturnDate = LastUpdatedDateTime.ToLocalTime
                End If
            Next

            allNodes = Nothing
            propertyNode = Nothing
            spJobDefColl = Nothing
        End If
        If Not pSites Is Nothing Then
            pSites.Site.Dispose()
            pSites.Dispose()
        End If
        Return ReturnDate
HandleErr:
        ErrorLog.ActiveErrorLogWriter.WriteToLog("ListReportCategory", "GetLastUpdateTimeOfChangeLogJobFromSPConfigDb()", Err.Number & vbTab & Err.Description & vbTab & ListViewSiteUrl)
        Resume Next
    End Function

    'This method returns lastrunDateTime and whether the lastrun time is null or not

    Public Shared Sub GetLastRunTimeOfChangeLogJob2(ByVal WebApplicationUrl As String, ByRef lastRunDateTime As DateTime, ByRef blnNeverRun As Boolean, Optional ByVal UseActualValueOfExpirationTime As Boolean = False, Optional ByRef GetExpirationTime As DateTime = Nothing)

        ' Results come back through the ByRef arguments. If the job is not found, lastRunDateTime,
        ' blnNeverRun and GetExpirationTime keep whatever the caller passed in.
        On Error GoTo HandleErr
        Dim JobFound As Boolean
        Dim spJobDefColl As SPJobDefinitionCollection = Nothing
        Dim pSites As Microsoft.SharePoint.SPSite = Nothing
        Dim spWeb As Microsoft.SharePoint.SPWeb
        Dim ws As SPWebApplication = Nothing
        Dim spJobDef As SPJobDefinition
        spJobDefColl = Nothing
        spWeb = Nothing
        JobFound = False

        pSites = New SPSite(WebApplicationUrl)

        If Not pSites Is Nothing Then
            ws = pSites.WebApplication
            If Not ws Is Nothing Then
                spJobDefColl = ws.JobDefinitions
                If Not spJobDefColl Is Nothing Then
                    For Each spJobDef In spJobDefColl
                        If spJobDef.Name = "job-change-log-expiration" Then
                            lastRunDateTime = spJobDef.LastRunTime.ToLocalTime

                            ' A job that has never run reports DateTime.MinValue. Comparing only
                            ' the date part keeps a local-time shift of a few hours from hiding
                            ' that case.
                            If lastRunDateTime.Date = Date.MinValue Then
                                blnNeverRun = True
                                ' With no run to count back from, the expiration time becomes the
                                ' creation time of the web at the web application URL.
                                spWeb = New SPSite(WebApplicationUrl).OpenWeb()
                                If Not spWeb Is Nothing Then
                                    GetExpirationTime = spWeb.Created
                                End If
                            Else

                                blnNeverRun = False
                                ' When the flag is set, the expiration time is the last run minus
                                ' the retention period; for example, a 60-day retention gives a
                                ' moment exactly 60 days before the last run.
                                If UseActualValueOfExpirationTime Then
                                    If IsDate(lastRunDateTime.Subtract(ws.ChangeLogRetentionPeriod)) Then
                                        GetExpirationTime = lastRunDateTime.Subtract(ws.ChangeLogRetentionPeriod)
                                    End If

                                End If
                            End If
                            Exit For
                        End If
                    Next
                End If
            End If
        End If
        ' The web opened in the never-run branch owns a second SPSite, so that Site is disposed
        ' along with the web before pSites.
        If Not spWeb Is Nothing Then
            spWeb.Site.Dispose()
            spWeb.Dispose()
        End If
        If Not pSites Is Nothing Then
            pSites.Dispose()
        End If
        Exit Sub
HandleErr:
        ErrorLog.ActiveErrorLogWriter.WriteToLog("ListReportCategory", "GetLastRunTimeOfChangeLogJob()", Err.Number & vbTab & Err.Description & vbTab & WebApplicationUrl)
        Resume Next
    End Sub


    ''' <summary>
    ''' Returns only the whole-day part of the retention TimeSpan, so 7 days and 12 hours gives 7.
    ''' It returns 0 when the web application is missing or an error is logged and skipped by Resume
    ''' Next.
    ''' </summary>
    Public Shared Function GetChangeLogRetentionDays(ByVal WebApplicationUrl As String) As Integer
        On Error GoTo HandleErr
        Dim pSites As Microsoft.SharePoint.SPSite
        Dim ws As SPWebApplication = Nothing
        pSites = New SPSite(WebApplicationUrl)
        If Not pSites Is Nothing Then
            ws = pSites.WebApplication
            If Not ws Is Nothing Then
                GetChangeLogRetentionDays = ws.ChangeLogRetentionPeriod.Days
            End If
            pSites.Dispose()
        End If
        Exit Function
HandleErr:
        ErrorLog.ActiveErrorLogWriter.WriteToLog("ListReportCategory", "GetMaximumDaysAllowedForChangeLogRetentionPeriodInDays()", Err.Number & vbTab & Err.Description & vbTab & WebApplicationUrl)
        Resume Next

    End Function
#End Region
End Class
End Namespace
