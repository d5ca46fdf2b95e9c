Imports System.Data.SqlClient
Imports System.Xml.Linq
Imports AdminReport
Imports ListReports

''' <summary>
''' The three collectors of part 008, created and driven the way the task runner does (scheduled
''' mode: the task name is set), against a copy of the SharePoint stand-in's sample farm and the SQL
''' Server stand-in.
''' </summary>
Public Class CollectorTests
    Implements IDisposable

    ''' <summary>
    ''' The loaded farm copy is kept so a test can edit it, save it back to the same file, and
    ''' derive its expected rows from it.
    ''' </summary>
    Private _farm As XDocument
    Private ReadOnly _farmBefore As String = Environment.GetEnvironmentVariable("SHAREPOINT_FARM_FILE")

    Public Sub Dispose() Implements IDisposable.Dispose
        Environment.SetEnvironmentVariable("SHAREPOINT_FARM_FILE", _farmBefore)
        ' Only the usage tests set this variable, so it is cleared to keep a log from leaking into
        ' later tests.
        Environment.SetEnvironmentVariable("STS_USAGE_LOG_DIR", Nothing)
    End Sub

    ''' <summary>Points the SharePoint stand-in at a fresh copy of the sample farm, run as the given user.</summary>
    Private Sub UseFarm(Optional ByVal user As String = Nothing)
        ' The stubs folder sits two levels above the test binaries' folder.
        Dim root As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", ".."))
        Dim copy As String = Path.Combine(Path.GetTempPath(), "farm-" & Guid.NewGuid().ToString("N") & ".xml")
        _farm = XDocument.Load(Path.Combine(root, "stubs", "SharePoint", "SampleFarm.xml"))
        ' CurrentUser sets the account the farm runs as; without a user, the sample's own value
        ' stays.
        If user IsNot Nothing Then _farm.Root.SetAttributeValue("CurrentUser", user)
        _farm.Save(copy)
        ' Each call writes a fresh file, so edits made by one test never reach another.
        Environment.SetEnvironmentVariable("SHAREPOINT_FARM_FILE", copy)
    End Sub

    ''' <summary>A new report database holding the common tables and the report's table, as 007 creates them.</summary>
    Private Shared Function NewDatabase(ByVal scope As String, ByVal report As String) As String
        SqlStandIn.EnsureStarted()
        Dim database As String = "ARKSPData-" & Guid.NewGuid().ToString("N")
        Call New ReportTableManager().CreateDatabaseAndCommonTables(database)
        ReportTableManager.CreateRequestedDatabaseTable2(database, report, scope)
        Return database
    End Function

    Private Shared Function Rows(ByVal database As String, ByVal scope As String, ByVal report As String) As DataTable
        ' GetTableName maps a scope and report to its table name; the result is converted with
        ' CStr before being spliced into the query.
        Return Query(database, "SELECT * FROM " & CStr(ReportTableManager.GetTableName(scope, report)))
    End Function

    ''' <summary>
    ''' The connection is disposed after the fill, and the returned DataTable stays usable because
    ''' it is disconnected.
    ''' </summary>
    Private Shared Function Query(ByVal database As String, ByVal sql As String) As DataTable
        Using connection As SqlConnection = DatabaseUtilities.OpenConnection2(database)
            Return DatabaseUtilities.QueryDataTable(sql, connection)
        End Using
    End Function

    Private Shared Function Pairs(ByVal table As DataTable, ByVal first As String, ByVal second As String) As String()
        ' Each row becomes "first/second" and the results are sorted, so comparisons ignore row
        ' order. For example, list "Tasks" with view "All Tasks" gives "Tasks/All Tasks".
        Return table.Rows.Cast(Of DataRow)().Select(Function(r) r(first).ToString() & "/" & r(second).ToString()).OrderBy(Function(s) s).ToArray()
    End Function

    ''' <summary>
    ''' SetTabName picks which report to build before GetReportDetails runs it. cancel is passed by
    ''' reference so the cancel test can read the flag afterwards.
    ''' </summary>
    Private Shared Sub Collect(ByVal collector As ReportBase, ByVal report As String, Optional ByRef cancel As Boolean = False)
        collector.SetTabName(report)
        collector.GetReportDetails(cancel, True)
    End Sub

    Private Function RootWeb() As XElement
        Return _farm.Descendants("Web").First(Function(w) CStr(w.Attribute("Url")) = "http://localhost")
    End Function

    ''' <summary>Points the usage-log reader at a log of these hits (time, web URL, page), in this order.</summary>
    Private Shared Sub UsageLog(ByVal ParamArray hits As Tuple(Of Date, String, String)())
        Dim logs As String = Path.Combine(Path.GetTempPath(), "usage-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(logs)
        ' Each line is tab-separated: timestamp as yyyy-MM-dd HH:mm:ss, web URL, page, and the
        ' same user for every hit, written in the order given.
        File.WriteAllLines(Path.Combine(logs, "usage.log"), hits.Select(Function(h) h.Item1.ToString("yyyy-MM-dd HH:mm:ss") & vbTab & h.Item2 & vbTab & h.Item3 & vbTab & "CONTOSO\jane"))
        Environment.SetEnvironmentVariable("STS_USAGE_LOG_DIR", logs)
    End Sub

    ''' <summary>The months in which a web of the monthly hits table has hits, as "Mon-yyyy=hits", newest first.</summary>
    Private Shared Function MonthHits(ByVal table As DataTable, ByVal web As String) As String()
        Dim row As DataRow = table.Rows.Cast(Of DataRow)().Single(Function(r) CStr(r("Web URL")) = web)
        ' Like "???-####" matches month columns such as "Dec-2026". Zero-hit months are dropped,
        ' and the order is the table's column order, which the tests expect to run newest first.
        Return table.Columns.Cast(Of DataColumn)().Where(Function(c) c.ColumnName Like "???-####" AndAlso CInt(row(c)) > 0).Select(Function(c) c.ColumnName & "=" & CInt(row(c))).ToArray()
    End Function

    ''' <summary>The hits counted by month, in the form of MonthHits.</summary>
    Private Shared Function Months(ByVal ParamArray hits As Date()) As String()
        ' Hits are grouped by the first day of their month and formatted in the invariant culture,
        ' so month names match on any machine. For example, two hits in June and one in May give
        ' {"Jun-yyyy=2", "May-yyyy=1"}.
        Return hits.GroupBy(Function(d) New Date(d.Year, d.Month, 1)).OrderByDescending(Function(g) g.Key).Select(Function(g) g.Key.ToString("MMM-yyyy", Globalization.CultureInfo.InvariantCulture) & "=" & g.Count()).ToArray()
    End Function

    <Fact>
    Public Sub ListCollectorWritesTheViewsOfEveryListInTheSite()
        UseFarm()
        Dim database As String = NewDatabase("LIST", "List Views")
        ' The "Task" name puts the collector in scheduled mode, so it runs without a progress
        ' window.
        Collect(New ListReport(database, "LIST", 2, "http://localhost", "All", 30, True, False, "Task"), "List Views")

        ' The expected rows come from the farm file itself, as each list's title paired with each
        ' of its view titles. The count of 4 keeps an emptied sample from passing trivially.
        Dim expected = RootWeb().Elements("List").SelectMany(Function(l) l.Elements("View").Select(Function(v) CStr(l.Attribute("Title")) & "/" & CStr(v.Attribute("Title")))).OrderBy(Function(s) s).ToArray()
        Assert.Equal(4, expected.Length)
        Assert.Equal(expected, Pairs(Rows(database, "LIST", "List Views"), "List Name", "View Name"))
    End Sub

    ' A list's hits are those under its own folder, not under a folder whose name extends it.
    <Fact>
    Public Sub ListHitsCountTheHitsUnderEachListsOwnFolder()
        UseFarm()
        ' The XElement constructor copies the Announcements list. A new ID, title and URL turn the
        ' copy into a second list whose folder name starts with "Announcements".
        Dim archive As New XElement(RootWeb().Elements("List").Single(Function(l) CStr(l.Attribute("Title")) = "Announcements"))
        archive.SetAttributeValue("ID", Guid.NewGuid().ToString())
        archive.SetAttributeValue("Title", "Announcements Archive")
        archive.SetAttributeValue("Url", "Lists/AnnouncementsArchive")
        RootWeb().Add(archive)
        For Each page As String In {"Lists/Announcements/AllItems.aspx", "Lists/AnnouncementsArchive/AllItems.aspx"}
            ' One hit goes under each folder, dated a day earlier in sortable UTC form.
            RootWeb().Add(New XElement("Hit", New XAttribute("Url", page), New XAttribute("User", "CONTOSO\jane"), New XAttribute("Time", DateTime.UtcNow.AddDays(-1).ToString("s") & "Z")))
        Next
        ' The edited farm is saved back to the file the environment variable names, so the
        ' collector sees the new list and hits.
        _farm.Save(Environment.GetEnvironmentVariable("SHAREPOINT_FARM_FILE"))
        Dim database As String = NewDatabase("LIST", "List Hits")
        Collect(New ListReport(database, "LIST", 2, "http://localhost", "All", 30, True, False, "Task"), "List Hits")

        Dim hits = Rows(database, "LIST", "List Hits").Rows.Cast(Of DataRow)().ToDictionary(Function(r) CStr(r("List Name")), Function(r) CInt(r("Total Hits")))
        ' Only URLs starting with "Lists/Announcements/", trailing slash included, count for
        ' Announcements. The archive's hit goes to the archive alone, which has exactly 1.
        Assert.Equal(RootWeb().Elements("Hit").Count(Function(h) CStr(h.Attribute("Url")).StartsWith("Lists/Announcements/")), hits("Announcements"))
        Assert.Equal(1, hits("Announcements Archive"))
    End Sub

    <Fact>
    Public Sub SiteCollectorWritesEachGroupMemberWithTheGroupsPermissionLevel()
        UseFarm()
        Dim database As String = NewDatabase("SITE", "Site Permissions")
        Dim collector As New SiteReport(database, "SITE", 3, "http://localhost", 30, True, False, "Task")
        Dim statuses As New List(Of String)
        ' Status texts are recorded to show that the collector reports progress while it works.
        AddHandler collector.GetReportCollectionProcess().StatusChanged, Sub(sender, e) statuses.Add(e.Text)
        Collect(collector, "Site Permissions")

        Dim groups = _farm.Descendants("Group").Where(Function(g) g.Parent.Attribute("Url").Value = "http://localhost")
        ' Each role assignment expands into one expected row per user of its group, paired with
        ' the Roles value as stored. For example, a group with users "a;b" and Roles "Read" gives
        ' "Read/a" and "Read/b".
        Dim expected = RootWeb().Elements("RoleAssignment").SelectMany(Function(a) groups.First(Function(g) CStr(g.Attribute("Name")) = CStr(a.Attribute("Member"))).Attribute("Users").Value.Split(";"c).Select(Function(u) CStr(a.Attribute("Roles")) & "/" & u)).OrderBy(Function(s) s).ToArray()
        Assert.Equal(4, expected.Length)
        Dim table As DataTable = Rows(database, "SITE", "Site Permissions")
        Assert.Equal(expected, Pairs(table, "Permission Levels", "Members"))
        Assert.Contains(statuses, Function(s) s.StartsWith("Retrieving"))
    End Sub

    <Fact>
    Public Sub SiteSummaryOfTheWebApplicationWritesEachWebOnce()
        UseFarm()
        Dim database As String = NewDatabase("SITE", "Site Summary")
        Collect(New SiteReport(database, "SITE", 1, "http://localhost", 30, True, False, "Task"), "Site Summary")

        Dim webs = Rows(database, "SITE", "Site Summary").Rows.Cast(Of DataRow)().Select(Function(r) CStr(r("Web URL"))).ToArray()
        Assert.Contains("http://localhost/hr", webs)
        ' At web-application scope a web could be reached more than once, so equal distinct and
        ' total counts show each web was written once.
        Assert.Equal(webs.Distinct().Count(), webs.Length)
    End Sub

    <Fact>
    Public Sub SitePermissionsListTheMembersOfADirectoryGroupFromTheDirectory()
        UseFarm()
        ' The directory holds the group Sales Team (Ann Lee, Bob Stone); the farm gives it two levels.
        Dim start As New Diagnostics.ProcessStartInfo("ldapadd", "-c -x -H ldap://127.0.0.1:389/ -D cn=admin,dc=arksp,dc=test -w admin -f """ & Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "directory.ldif") & """")
        start.UseShellExecute = False
        start.RedirectStandardError = True
        start.RedirectStandardOutput = True
        ' The test waits for ldapadd to exit so the directory entries exist before the collector
        ' queries them.
        Diagnostics.Process.Start(start).WaitForExit()
        Dim site As XElement = RootWeb().Parent
        ' The domain group is added to the root web's parent element and marked IsDomainGroup. Its
        ' members must therefore come from the directory, not from the farm file.
        site.Add(New XElement("User", New XAttribute("ID", "10"), New XAttribute("LoginName", "CONTOSO\sales team"), New XAttribute("Name", "CONTOSO\sales team"), New XAttribute("IsDomainGroup", "true"), New XAttribute("Sid", "S-1-5-21-1004336348-1177238915-682003330-2001")))
        RootWeb().Add(New XElement("RoleAssignment", New XAttribute("Member", "CONTOSO\sales team"), New XAttribute("Roles", "Contribute;Read")))
        _farm.Save(Environment.GetEnvironmentVariable("SHAREPOINT_FARM_FILE"))
        Dim database As String = NewDatabase("SITE", "Site Permissions")
        Dim settings As String = Path.Combine(AppCommon.AppDataPath, "ARKSPSettings", "ServerSettings.xml")
        ' The earlier settings file, or its absence, is remembered so the Finally block can put it
        ' back.
        Dim before As String = If(File.Exists(settings), File.ReadAllText(settings), Nothing)
        AppCommon.WriteServerSettingsToXml("", Nothing, 3, "", "", "", "", "", "", "127.0.0.1", "Use currently logged on user")
        Try
            Collect(New SiteReport(database, "SITE", 3, "http://localhost", 30, True, False, "Task"), "Site Permissions")

            ' Only the rows expanded from the directory group are selected.
            Dim table As DataTable = Query(database, "SELECT * FROM " & CStr(ReportTableManager.GetTableName("SITE", "Site Permissions")) & " WHERE [Account Type] = 'AD group'")
            Assert.Equal({"Contribute/Ann Lee", "Contribute/Bob Stone", "Read/Ann Lee", "Read/Bob Stone"}, Pairs(table, "Permission Levels", "Members"))
            ' Every such row names the group itself in Groups/Users, while Members holds the
            ' individual.
            Assert.All(table.Rows.Cast(Of DataRow)(), Sub(r) Assert.Equal("CONTOSO\sales team", r("Groups/Users")))
        Finally
            If before Is Nothing Then File.Delete(settings) Else File.WriteAllText(settings, before)
        End Try
    End Sub

    <Fact>
    Public Sub MonthlyUsageOfOneSiteCountsOnlyTheHitsOfThatWeb()
        UseFarm()
        ' No month has more than 31 days, so 31 days back always falls in an earlier calendar
        ' month.
        Dim old As Date = Date.Today.AddDays(-31)
        ' Two of the three hits belong to the /hr subsite. Only the root's single old hit may
        ' count, and the table may hold just one row.
        UsageLog(Tuple.Create(old, "http://localhost", "default.aspx"), Tuple.Create(old, "http://localhost/hr", "default.aspx"), Tuple.Create(Date.Today, "http://localhost/hr", "default.aspx"))
        Dim database As String = NewDatabase("SITE", "Site Hits Summary - Monthly Usage")
        Collect(New SiteReport(database, "SITE", 3, "http://localhost", 30, True, False, "Task"), "Site Hits Summary - Monthly Usage")

        Dim table As DataTable = Query(database, "SELECT * FROM SiteMonthlyHitsTable")
        Assert.Equal(1, table.Rows.Count)
        Assert.Equal(Months(old), MonthHits(table, "http://localhost"))
    End Sub

    <Fact>
    Public Sub MonthlyUsageOfASiteAndItsSubsitesAddsEachWebsHitsInTheirMonths()
        UseFarm()
        ' Hits a month before the daily window, at its start and today; /hr's first page in the
        ' log was last visited before its other page.
        Dim today As Date = Date.Today
        Dim old As Date = today.AddDays(-31)
        ' For a run on 15 June: old is 15 May and old.AddMonths(-1) is 15 April, so Months(root)
        ' gives Jun=2, May=2, Apr=1 and Months(hr) gives one hit for each month.
        Dim root As Date() = {old.AddMonths(-1), old, old.AddHours(1), today, today.AddSeconds(1)}
        Dim hr As Date() = {old.AddMonths(-1), old, today}
        UsageLog(Tuple.Create(hr(0), "http://localhost/hr", "old.aspx"), Tuple.Create(hr(1), "http://localhost/hr", "default.aspx"), Tuple.Create(hr(2), "http://localhost/hr", "default.aspx"),
                 Tuple.Create(root(0), "http://localhost", "old.aspx"), Tuple.Create(root(1), "http://localhost", "default.aspx"), Tuple.Create(root(2), "http://localhost", "default.aspx"),
                 Tuple.Create(root(3), "http://localhost", "default.aspx"), Tuple.Create(root(4), "http://localhost", "default.aspx"))
        Dim database As String = NewDatabase("SITE", "Site Hits Summary - Monthly Usage")
        ' Collected this way, the report must hold a row for both the root and /hr, each with its
        ' own hits in the right months.
        Collect(New SiteReport(database, "SITE", 2, "http://localhost", 30, True, False, "Task"), "Site Hits Summary - Monthly Usage")

        Dim table As DataTable = Query(database, "SELECT * FROM SiteMonthlyHitsTable")
        Assert.Equal(Months(root), MonthHits(table, "http://localhost"))
        Assert.Equal(Months(hr), MonthHits(table, "http://localhost/hr"))
    End Sub

    <Fact>
    Public Sub WebApplicationCollectorWritesTheBlockedFileTypesOfEveryWebApplication()
        UseFarm()
        Dim database As String = NewDatabase("WEBAPPLICATION", "Blocked File Types")
        Collect(New WebApplicationReport(database, "WEBAPPLICATION", 1, "http://localhost", 30, True, False, "Task"), "Blocked File Types")

        ' Each web application with BlockedFileExtensions contributes one row per ";"-separated
        ' extension, paired with its Name; applications without the attribute add nothing.
        Dim expected = _farm.Root.Elements("WebApplication").Where(Function(a) a.Attribute("BlockedFileExtensions") IsNot Nothing).SelectMany(Function(a) a.Attribute("BlockedFileExtensions").Value.Split(";"c).Select(Function(x) CStr(a.Attribute("Name")) & "/" & x)).OrderBy(Function(s) s).ToArray()
        Assert.Equal(6, expected.Length)
        Assert.Equal(expected, Pairs(Rows(database, "WEBAPPLICATION", "Blocked File Types"), "Web Application", "Blocked File Types"))
    End Sub

    <Fact>
    Public Sub PageVisitsComeFromTheIisLogsAndAMissingLogDirectoryIsReported()
        UseFarm()
        Dim database As String = NewDatabase("WEBAPPLICATION", "Page Visits")
        Dim logs As String = Path.Combine(Path.GetTempPath(), "iislogs-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Path.Combine(logs, "W3SVC1"))
        ' The #Fields line names the columns of the four requests. The spreadsheet download and
        ' the anonymous 401 request are the ones expected to leave no row.
        File.WriteAllLines(Path.Combine(logs, "W3SVC1", "ex261210.log"), {
            "#Software: Microsoft Internet Information Services 6.0",
            "#Fields: date time s-computername cs-method cs-uri-stem cs-uri-query cs-username c-ip sc-status",
            "2026-12-10 10:00:00 SPWEB01 GET /default.aspx - CONTOSO\jane 127.0.0.1 200",
            "2026-12-10 10:05:00 SPWEB01 GET /Shared+Documents/Forms/AllItems.aspx - CONTOSO\bob 127.0.0.1 200",
            "2026-12-10 10:06:00 SPWEB01 GET /Shared+Documents/Budget.xlsx - CONTOSO\bob 127.0.0.1 200",
            "2026-12-10 10:07:00 SPWEB01 GET /default.aspx - - 127.0.0.1 401"})
        ' This folder is never created, so the collector must report it as missing.
        Dim missing As String = logs & "-missing"
        ' The IIS log folders of each front-end server, as the settings screen stores them.
        Dim settings As New DataSet("IISLogFilesPath")
        Dim folders As DataTable = settings.Tables.Add("IISLogFilePathTable")
        folders.Columns.Add("Front-end Web Server")
        folders.Columns.Add("IIS log directory")
        folders.Rows.Add("SPWEB01", logs)
        ' Both folders belong to the same server, so a missing folder is reported without stopping
        ' the one that exists.
        folders.Rows.Add("SPWEB01", missing)
        settings.WriteXml(Path.Combine(AppCommon.AppDataPath, "ARKSPSettings", "IISLogFilesDirectory.xml"))
        Try
            Dim collector As New WebApplicationReport(database, "WEBAPPLICATION", 0, "http://localhost", 30, True, False, "Task")
            Collect(collector, "Page Visits")

            ' The "+" in the URL comes back as a space. The page keeps its leading "/", so Pairs
            ' joins user and page with "//".
            Assert.Equal({"CONTOSO\bob//Shared Documents/Forms/AllItems.aspx", "CONTOSO\jane//default.aspx"}, Pairs(Rows(database, "WEBAPPLICATION", "Page Visits"), "User", "Page URL"))
            Assert.True(collector.CheckDatabaseRecordExists())
            ' The missing folder is reported joined with the W3SVC1 site folder name found in the
            ' existing folder.
            Assert.Equal({Path.Combine(missing, "W3SVC1")}, collector.GetMissingDirectories().Cast(Of String)().ToArray())
            Assert.Empty(collector.GetAccessDeniedDirectories())
        Finally
            ' The settings file is deleted so later tests read no log folders.
            File.Delete(Path.Combine(AppCommon.AppDataPath, "ARKSPSettings", "IISLogFilesDirectory.xml"))
        End Try
    End Sub

    <Fact>
    Public Sub AListTheUserMayNotManageGivesAPermissionErrorRow()
        ' The farm runs as an account that may not manage the library being reported on.
        UseFarm("CONTOSO\sales")
        Dim database As String = NewDatabase("LIST", "List Summary")
        Collect(New ListReport(database, "LIST", 3, "http://localhost/Shared Documents", "All", 30, True, False, "Task"), "List Summary")

        Dim errors As DataTable = Query(database, "SELECT * FROM UserPermErrorTable")
        ' Instead of data, the collector writes exactly one row to UserPermErrorTable, and its
        ' resolution names the Manage Lists permission.
        Assert.Equal(1, errors.Rows.Count)
        Assert.Contains("Manage Lists", errors.Rows(0)("Resolution").ToString())
    End Sub

    <Fact>
    Public Sub ASiteOutsideTheFarmIsRejectedAndCollectsNothing()
        UseFarm()
        ' IsValidSite accepts a URL inside the farm and rejects one outside it.
        Assert.True(SharePointHelper.IsValidSite("http://localhost/hr"))
        Assert.False(SharePointHelper.IsValidSite("http://elsewhere.test"))
        Dim database As String = NewDatabase("SITE", "Site Permissions")
        Collect(New SiteReport(database, "SITE", 3, "http://elsewhere.test", 30, True, False, "Task"), "Site Permissions")

        ' The rejected site ends the run quietly, with the report table left empty.
        Assert.Equal(0, Rows(database, "SITE", "Site Permissions").Rows.Count)
    End Sub

    <Fact>
    Public Sub CancelInTheProgressWindowStopsTheCollection()
        UseFarm()
        Dim database As String = NewDatabase("WEBAPPLICATION", "Web Application Summary")
        ' Without a task name the collector runs behind its progress window; the first status
        ' update lets this timer press the window's Cancel button.
        Dim timer As New System.Windows.Forms.Timer With {.Interval = 1}
        AddHandler timer.Tick, Sub()
                                   For Each form As Form In Application.OpenForms
                                       For Each button As Button In form.Controls.OfType(Of Button)()
                                           ' The timer is stopped before the click, so Cancel is
                                           ' pressed only once.
                                           If button.Text = "Cancel" Then timer.Stop() : button.PerformClick()
                                       Next
                                   Next
                               End Sub
        timer.Start()
        Dim cancelled As Boolean
        ' The empty task name makes the collector show its progress window, and cancelled receives
        ' the outcome by reference.
        Collect(New WebApplicationReport(database, "WEBAPPLICATION", 1, "http://localhost", 30, True, False, ""), "Web Application Summary", cancelled)
        timer.Dispose()

        Assert.True(cancelled)
        ' Cancelling stops the collection before any row is written.
        Assert.Equal(0, Rows(database, "WEBAPPLICATION", "Web Application Summary").Rows.Count)
    End Sub

End Class
