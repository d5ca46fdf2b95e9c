Imports System.Data.SqlClient
Imports AdminReport

Public Class AppLayerTests

    <Fact>
    Public Sub ServerSettingsReadBackAndOpenAConnection()
        ' EnsureStarted has to run before the settings are read, because it returns the data
        ' folder whose settings file points at the running database server and sets AppCommon up
        ' to use it.
        SqlStandIn.EnsureStarted()
        Dim server As String = "", mode As String = "", user As String = "", password As String = ""
        AppCommon.ReadServerSettingsFromXml("", server, mode, user, password)
        ' The server comes back as "host,port", the comma form SqlClient accepts for a port. The
        ' mode, login and password must match what the server was started with, and the arrays are
        ' compared element by element.
        Assert.Equal({"127.0.0.1," & SqlStandIn.Port, "SQL Authentication", SqlStandIn.Login, "secret"}, {server, mode, user, password})

        ' OpenConnection2 builds its connection from those stored settings, so an open state shows
        ' that the saved settings actually reach the server.
        Using connection As SqlConnection = DatabaseUtilities.OpenConnection2("master")
            Assert.Equal(ConnectionState.Open, connection.State)
        End Using
    End Sub

    <Fact>
    Public Sub ReportDatabaseWithTheTablesOfEachScopeIsCreatedFoundAndDropped()
        SqlStandIn.EnsureStarted()
        ' The "N" format gives 32 hex digits without dashes, so each run gets its own database
        ' name and repeated runs do not collide.
        Dim database As String = "ARKSPData-" & Guid.NewGuid().ToString("N")
        Call New ReportTableManager().CreateDatabaseAndCommonTables(database)
        Assert.True(DatabaseUtilities.DoesDatabaseExist(database))

        ' The key is the scope and the value is the report name. CreateRequestedDatabaseTable2
        ' takes them in the opposite order (database, report, scope), while GetTableName and
        ' GetReportColumnList take scope first.
        Dim reports As New Dictionary(Of String, String) From {{"WEBAPPLICATION", "Site Collection Summary"}, {"SITE", "Site Permissions"}, {"LIST", "Version History (Library only)"}}
        For Each report In reports
            ReportTableManager.CreateRequestedDatabaseTable2(database, report.Value, report.Key)
        Next
        Using connection As SqlConnection = DatabaseUtilities.OpenConnection2(database)
            ' These three tables come from CreateDatabaseAndCommonTables alone, whatever reports
            ' are requested.
            For Each table As String In {"UserPermErrorTable", "FilterTable", "ReportCustomizeTable"}
                Assert.True(DatabaseUtilities.TableExists(connection, table), table)
            Next
            For Each report In reports
                Dim table As String = CStr(ReportTableManager.GetTableName(report.Key, report.Value))
                Assert.True(DatabaseUtilities.TableExists(connection, table), table)
                Dim columns As DataTable = DatabaseUtilities.QueryDataTable("SELECT * FROM " & table, connection)
                ' GetReportColumnList joins the column names with "|", so its piece count must
                ' equal the created table's column count. A SELECT * on the empty table still
                ' returns the full schema.
                Assert.Equal(ReportTableManager.GetReportColumnList(report.Key, report.Value).Split("|"c).Length, columns.Columns.Count)
            Next
        End Using

        Assert.True(DatabaseUtilities.DeleteDatabase(database))
        Assert.False(DatabaseUtilities.DoesDatabaseExist(database))
    End Sub

    <Fact>
    Public Sub AnUnknownServerGivesNoConnection()
        ' The returned folder is kept so the Finally block can point AppCommon back at the working
        ' settings for the tests that follow.
        Dim folder As String = SqlStandIn.EnsureStarted()
        Dim badFolder As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
        ' The settings subfolder is created first so the server settings file has a folder to go
        ' into.
        Directory.CreateDirectory(Path.Combine(badFolder, "ARKSPSettings"))
        Try
            AppCommon.AppDataPath = badFolder
            ' Port 1 on the loopback address is where the test expects no server to answer, so the
            ' stored settings lead nowhere.
            AppCommon.WriteServerSettingsToXml("", Nothing, 1, "127.0.0.1,1", "SQL Authentication", SqlStandIn.Login, "secret")
            Dim connection As SqlConnection = DatabaseUtilities.OpenConnection2("master")
            ' OpenConnection2 hands back an unopened connection rather than throwing.
            ' DoesDatabaseExist likewise answers False when it cannot connect, even for master.
            Assert.NotEqual(ConnectionState.Open, connection.State)
            Assert.False(DatabaseUtilities.DoesDatabaseExist("master"))
        Finally
            AppCommon.AppDataPath = folder
        End Try
    End Sub

End Class
