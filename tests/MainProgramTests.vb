Imports System.Data
Imports System.Data.SqlClient
Imports System.Reflection
Imports AdminReport
Imports ReportDialogs

' Part 001, the main program: the licence gate at start-up, the start-up and close jobs of the
' main window against the SQL Server stand-in, and the settings screens of the Tools menu.
Public Class MainProgramTests
    Inherits FormTests

    ''' <summary>
    ''' The field initializer runs before the constructor body changes the name, so this holds the
    ''' value from before the test, which Dispose restores.
    ''' </summary>
    Private ReadOnly savedDatabase As String = AppCommon.DataFolderName

    Public Sub New()
        ' False copies no server settings, so each test starts with none saved unless it writes
        ' them itself.
        MyBase.New("MainProgram", False)
        ' An 8-character random suffix gives every test its own database name, so tests cannot see
        ' each other's tables.
        AppCommon.DataFolderName = "ARKSPData-" & Guid.NewGuid().ToString("N").Substring(0, 8)
    End Sub

    ''' <summary>
    ''' The base cleanup closes the forms first. The database is dropped while DataFolderName still
    ''' holds this test's name, and the name is restored only after that.
    ''' </summary>
    Public Overrides Sub Dispose()
        MyBase.Dispose()
        If DatabaseUtilities.DoesDatabaseExist(AppCommon.DataFolderName) Then DatabaseUtilities.DeleteDatabase(AppCommon.DataFolderName)
        AppCommon.DataFolderName = savedDatabase
    End Sub

    Private Shared Function ServerName() As String
        ' "host,port" is the SQL Server client form for connecting to a given TCP port.
        Return "127.0.0.1," & SqlStandIn.Port
    End Function

    ' The main window's start-up or close work, run as Shown and FormClosed run it.
    Private Shared Sub RunMainWindowProcess(form As MainForm2, processName As String)
        ' The updater is private, so it is fetched by reflection. The assertions that follow
        ' expect StartProcess to have done its work by the time it returns.
        Find(Of Pelvera.Office.Application.UI.ProcessStatusUpdater)(form, "_processStatusUpdater").StartProcess(form, processName, Nothing)
    End Sub

    Private Shared Function TableNames(database As String) As List(Of String)
        Dim names As New List(Of String)
        Using connection = DatabaseUtilities.OpenConnection2(database, False, "", "test")
            ' sys.tables lists the user tables of the database the connection opened, one name per
            ' row.
            Using reader = New SqlCommand("SELECT name FROM sys.tables", connection).ExecuteReader()
                While reader.Read()
                    names.Add(reader.GetString(0))
                End While
            End Using
        End Using
        Return names
    End Function

    <Fact>
    Public Sub LicenceGateShowsTheUnlicensedDialogAndClosesTheProgram()
        ' The identity is reloaded so the licence type reflects this test's empty data folder and
        ' nothing cached earlier.
        AppPaths.AppPaths.RefreshAppIdentity()
        Assert.Equal("0", AppPaths.AppPaths.GetAppIdentity().LicenseType)
        Dim licenceText As String = Nothing
        ' The handler is stored directly so it runs once per dialog. It records the licence text
        ' and then presses Close.
        handlers(GetType(AboutForm)) = Function(f As Form)
                                           licenceText = Find(Of RichTextBox)(f, "LicenseTextBox").Text
                                           Find(Of Button)(f, "CloseButton").PerformClick()
                                           Return True
                                       End Function
        Dim main As New MainForm2()
        main.Show()
        ' Forty passes of DoEvents with 5 ms sleeps give the 50 ms driver timer several ticks to
        ' find and handle the dialog that Shown opens.
        Pump(40)
        Assert.Contains("Unable to retrieve license type", licenceText)
        ' Closing the program disposes the main window. The next assertion shows the gate acted
        ' before any settings screen appeared.
        Assert.True(main.IsDisposed)
        Assert.DoesNotContain(GetType(ServerSettingsForm), opened)
    End Sub

    <Fact>
    Public Sub FirstStartAsksForSqlSettingsAndTheNextStartCreatesTheDatabase()
        Dim database As String = AppPaths.AppPaths.DatabaseName
        ' With no saved settings, the first start opens this dialog. The handler fills in a SQL
        ' login and presses OK.
        handlers(GetType(ServerSettingsForm)) = Function(f As Form)
                                                    Find(Of TextBox)(f, "ServerNameTextBox").Text = ServerName()
                                                    Find(Of RadioButton)(f, "SqlAuthRadio").Checked = True
                                                    Find(Of TextBox)(f, "UserNameTextBox").Text = SqlStandIn.Login
                                                    Find(Of TextBox)(f, "PasswordTextBox").Text = "secret"
                                                    Find(Of Button)(f, "OkButton").PerformClick()
                                                    Return True
                                                End Function
        Using main As New MainForm2()
            RunMainWindowProcess(main, "Starting Events")
            Assert.Contains(GetType(ServerSettingsForm), opened)
            Dim server As String = "", mode As String = "", user As String = ""
            AppPaths.AppPaths.ReadServerSettings("", server, mode, user)
            Assert.Equal({ServerName(), "SQL Authentication", SqlStandIn.Login}, {server, mode, user})
            ' The first start only saves the settings, so the database must not exist yet.
            Assert.False(DatabaseUtilities.DoesDatabaseExist(database))
        End Using

        ' Clearing the record lets the second start prove that no dialog opened at all.
        opened.Clear()
        Using main As New MainForm2()
            RunMainWindowProcess(main, "Starting Events")
            Assert.Empty(opened)
            Assert.True(DatabaseUtilities.DoesDatabaseExist(database))
            ' Subset passes when all three required names are among the database's tables. Other
            ' tables may exist as well.
            Assert.Subset(New HashSet(Of String)(TableNames(database), StringComparer.OrdinalIgnoreCase), New HashSet(Of String)({"UserPermErrorTable", "FilterTable", "ReportCustomizeTable"}))
        End Using
    End Sub

    <Fact>
    Public Sub WithShowAtLaunchTheStartUpLeavesTheTaskStatusViewToShownSoItOpensOnce()
        ' Saved settings mean start-up finds a server and does not stop at the settings dialog,
        ' which has no handler in this test.
        AppCommon.WriteServerSettingsToXml("", Nothing, 1, ServerName(), "SQL Authentication", SqlStandIn.Login, "secret")
        AppGlobals.AppInfo.SetShowTaskHistoryAtLaunch(True)
        Dim views As Integer = 0
        handlers(GetType(TaskStatusForm)) = Function(f As Form)
                                                views += 1
                                                f.Close()
                                                Return True
                                            End Function
        Using main As New MainForm2()
            RunMainWindowProcess(main, "Starting Events")
            ' Start-up must not open the view itself. It only sets the pending flag, which is
            ' checked next.
            Assert.Equal(0, views)
            Assert.True(Find(Of Boolean)(main, "_showTaskStatusPending"))
            ' What Shown does after the licence gate.
            main.GetType().GetMethod("ShowRecentTaskStatus", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(main, Nothing)
        End Using
        ' The handler counts once per dialog, so 1 means only the call standing in for Shown
        ' opened the view.
        Assert.Equal(1, views)
    End Sub

    <Fact>
    Public Sub ClosingWithTruncationChosenDropsTheReportTablesAndRecordsTheTruncation()
        AppCommon.WriteServerSettingsToXml("", Nothing, 1, ServerName(), "SQL Authentication", SqlStandIn.Login, "secret")
        Dim database As String = AppPaths.AppPaths.DatabaseName
        ' The schema has to exist first, so the close work runs against a database that has the
        ' report tables.
        Call New AppPaths.DataTableSchemas().EnsureDatabaseSchema(database)
        Dim population As String = AppPaths.DataTableSchemas.GetPopulationTableName("SITE", "Site Hits Summary")
        Using connection = DatabaseUtilities.OpenConnection2(database, False, "", "test")
            DatabaseUtilities.ExecuteQuery2("CREATE TABLE " & population & " ([Web URL] nvarchar(255))", connection)
            DatabaseUtilities.ExecuteQuery2("CREATE TABLE SiteUsageTempTable ([Web URL] nvarchar(255))", connection)
        End Using
        Using main As New MainForm2()
            ' Sets the private field so the close work knows which population table belongs to the
            ' current report.
            GetType(MainForm2).GetField("_populationTableName", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(main, population)
            Find(Of AppGlobals.ReportContext)(main, "_reportContext").NameOfReport = "Site Hits Summary"
            RunMainWindowProcess(main, "Closing Events")
        End Using
        ' The base driver answers this question Yes, which is what selects truncation here.
        Assert.Contains(messages, Function(m) m.Contains("Do you want to truncate now?"))
        Dim tables = TableNames(database)
        Assert.DoesNotContain(population, tables)
        Assert.DoesNotContain("SiteUsageTempTable", tables)
        ' The date starts far in the past, so the assertion below can only pass if a new date is
        ' read back.
        Dim days As Integer = 0, last As Date = #1/1/1111#, disabled As Boolean = True
        ' Eleven placeholders skip the settings that come before the truncation ones. Days, last
        ' date and disabled flag are returned by reference.
        AppPaths.AppPaths.ReadServerSettings("", "", "", "", "", "", "", "", "", "", "", days, last, disabled)
        Assert.Equal(Today, last.Date)
    End Sub

    <Fact>
    Public Sub TruncationSettingsAreSavedAndShownAgain()
        AppCommon.WriteServerSettingsToXml("", Nothing, 1, ServerName(), "SQL Authentication", SqlStandIn.Login, "secret")
        Dim shownDays As Decimal = 0
        ' The handler records the value the dialog shows before changing it to 9. On the second
        ' opening, that recorded value proves the saved setting was loaded.
        handlers(GetType(AppPaths.TruncationSettingsDialog)) = Function(f As Form)
                                                                   Dim days = Find(Of NumericUpDown)(f, "TruncationDaysUpDown")
                                                                   shownDays = days.Value
                                                                   days.Value = 9
                                                                   Find(Of Button)(f, "OkButton").PerformClick()
                                                                   Return True
                                                               End Function
        Using main As New MainForm2()
            ' Clicking the menu item opens the dialog modally. The click returns only after the
            ' driver's handler has pressed OK.
            Find(Of MenuItem)(main, "DatabaseTruncationMenuItem").PerformClick()
            Dim read As Integer = 0
            AppPaths.AppPaths.ReadServerSettings("", "", "", "", "", "", "", "", "", "", "", read)
            Assert.Equal(9, read)
            ' Emptying the set lets the handler run again for the dialog that the second click
            ' opens.
            handled.Clear()
            Find(Of MenuItem)(main, "DatabaseTruncationMenuItem").PerformClick()
            ' shownDays now holds the value from the second opening, so 9 shows the saved days
            ' were read back into the dialog.
            Assert.Equal(9D, shownDays)
        End Using
    End Sub

    ' Opens Tools > ARKSP Settings on one page, lets the step fill it, then presses OK.
    Private Sub WithSettingsPage(caption As String, fill As Action(Of Control))
        ' The dialog is shown modelessly so that this code keeps control. Each Pump lets the
        ' pending selection, loading and closing messages run.
        Using dialog As New SettingsDialog("")
            dialog.Show()
            Pump()
            Dim tree = Find(Of TreeView)(dialog, "SettingsTree")
            tree.SelectedNode = tree.Nodes.Cast(Of TreeNode).First(Function(n) n.Text = caption)
            Pump()
            ' The selected page is the first control in the container panel, and the step fills it
            ' directly.
            fill(Find(Of Panel)(dialog, "ContainerView").Controls(0))
            Pump()
            ' OK saves every page's values. The Using block then disposes the dialog.
            Find(Of Button)(dialog, "OkButton").PerformClick()
            Pump()
        End Using
    End Sub

    <Fact>
    Public Sub SqlServerPageReportsAWrongServerNameAndKeepsTheSettings()
        AppCommon.WriteServerSettingsToXml("", Nothing, 1, ServerName(), "SQL Authentication", SqlStandIn.Login, "secret")
        WithSettingsPage("SQL Server Settings", Sub(page)
                                                   ' Only the server name is wrong. The password is
                                                   ' filled in again so that the connection attempt
                                                   ' fails on the name alone.
                                                   Find(Of TextBox)(page, "ServerNameTextBox").Text = "no-such-sql-server"
                                                   Find(Of TextBox)(page, "PasswordTextBox").Text = "secret"
                                               End Sub)
        Assert.Contains(messages, Function(m) m.StartsWith("Unable to connect to 'no-such-sql-server'."))
        Dim server As String = ""
        AppPaths.AppPaths.ReadServerSettings("", server)
        ' The failed check must leave the saved server unchanged.
        Assert.Equal(ServerName(), server)
    End Sub

    <Fact>
    Public Sub SettingsPagesSaveTheirValuesAndLoadThemAgain()
        ' Starts from different values (Windows authentication, another server) so that each saved
        ' value really changes.
        AppCommon.WriteServerSettingsToXml("", Nothing, 1, "old-server", "Windows Authentication", "", "")
        WithSettingsPage("SQL Server Settings", Sub(page)
                                                   Find(Of TextBox)(page, "ServerNameTextBox").Text = ServerName()
                                                   Find(Of RadioButton)(page, "SqlAuthRadio").Checked = True
                                                   ' On this page the login is entered through the
                                                   ' profiles combo box and not through a text box.
                                                   Find(Of ComboBox)(page, "ProfilesComboBox").Text = SqlStandIn.Login
                                                   Find(Of TextBox)(page, "PasswordTextBox").Text = "secret"
                                               End Sub)
        WithSettingsPage("Email Settings", Sub(page)
                                              Find(Of TextBox)(page, "SmtpServerTextBox").Text = "127.0.0.1"
                                              Find(Of TextBox)(page, "FromAddressTextBox").Text = "reports@example.org"
                                          End Sub)
        WithSettingsPage("Directory Server Settings", Sub(page)
                                                         Find(Of TextBox)(page, "DirectoryServerNameTextBox").Text = "ldap.example.org"
                                                     End Sub)
        Dim server As String = "", mode As String = "", user As String = "", smtp As String = "", sender As String = "", directory As String = ""
        ' The empty fourth argument skips a setting this test does not check.
        AppPaths.AppPaths.ReadServerSettings("", server, mode, user, "", smtp, sender, directory)
        Assert.Equal({ServerName(), "SQL Authentication", SqlStandIn.Login, "127.0.0.1", "reports@example.org", "ldap.example.org"}, {server, mode, user, smtp, sender, directory})

        ' Reopening each page checks that it loads back what was saved.
        WithSettingsPage("SQL Server Settings", Sub(page)
                                                   Assert.Equal(ServerName(), Find(Of TextBox)(page, "ServerNameTextBox").Text)
                                                   Assert.True(Find(Of RadioButton)(page, "SqlAuthRadio").Checked)
                                               End Sub)
        WithSettingsPage("Email Settings", Sub(page) Assert.Equal("reports@example.org", Find(Of TextBox)(page, "FromAddressTextBox").Text))
        WithSettingsPage("Directory Server Settings", Sub(page) Assert.Equal("ldap.example.org", Find(Of TextBox)(page, "DirectoryServerNameTextBox").Text))
    End Sub

    <Fact>
    Public Sub LogFolderAuditAndProfilePagesSaveTheirValuesAndLoadThemAgain()
        ' The repository root lies two folders above the test binaries. The sample farm file is
        ' copied into the test's own folder.
        Dim repo As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", ".."))
        File.Copy(Path.Combine(repo, "stubs", "SharePoint", "SampleFarm.xml"), Path.Combine(root, "farm.xml"))
        Dim savedFarm As String = Environment.GetEnvironmentVariable("SHAREPOINT_FARM_FILE")
        ' The farm variable is pointed at the copy and is restored in Finally, even if an
        ' assertion fails.
        Environment.SetEnvironmentVariable("SHAREPOINT_FARM_FILE", Path.Combine(root, "farm.xml"))
        ' A random suffix keeps the stored credential unique, and Finally deletes it.
        Dim profile As String = "ARKSPTEST\main" & Guid.NewGuid().ToString("N").Substring(0, 6)
        handlers(GetType(AppPaths.AddProfileDialog)) = Function(f As Form)
                                                           Find(Of TextBox)(f, "UserNameTextBox").Text = profile
                                                           Find(Of TextBox)(f, "PasswordTextBox").Text = "secret"
                                                           Find(Of TextBox)(f, "ConfirmTextBox").Text = "secret"
                                                           Find(Of Button)(f, "OkButton").PerformClick()
                                                           Return True
                                                       End Function
        Try
            WithSettingsPage("IIS Log Files Directory", Sub(page)
                                                           Find(Of ComboBox)(page, "ServerNameComboBox").Text = "SPWEB01"
                                                           Find(Of TextBox)(page, "PathTextBox").Text = "/var/log/iis/W3SVC1"
                                                           Find(Of Button)(page, "AddButton").PerformClick()
                                                       End Sub)
            WithSettingsPage("Audit Settings", Sub(page)
                                                  Find(Of TextBox)(page, "UrlTextBox").Text = "http://localhost"
                                                  Find(Of Button)(page, "AddUrlButton").PerformClick()
                                                  ' The newly added URL has to be selected before the
                                                  ' Search option applies to it.
                                                  Find(Of ListBox)(page, "UrlList").SelectedIndex = 0
                                                  Find(Of CheckBox)(page, "SearchCheckBox").Checked = True
                                              End Sub)
            WithSettingsPage("Profile Manager", Sub(page) Find(Of Button)(page, "AddButton").PerformClick())

            WithSettingsPage("IIS Log Files Directory", Sub(page)
                                                           Dim row = Find(Of DataGridView)(page, "LogDirectoriesGrid").Rows(0)
                                                           Assert.Equal({"SPWEB01", "/var/log/iis/W3SVC1"}, {CStr(row.Cells(0).Value), CStr(row.Cells(1).Value)})
                                                       End Sub)
            WithSettingsPage("Audit Settings", Sub(page)
                                                  ' Configured URLs are listed on the second tab. Pump
                                                  ' lets the tab fill its list.
                                                  Find(Of TabControl)(page, "UrlsTab").SelectedIndex = 1
                                                  Pump()
                                                  Assert.Contains("http://localhost", Find(Of ListBox)(page, "ConfiguredUrlList").Items.Cast(Of String)())
                                              End Sub)
            ' Reads the audit flags back through the SharePoint object model, which proves the
            ' page wrote them to the farm and not only to the form.
            Assert.Contains("Search", New Microsoft.SharePoint.SPSite("http://localhost").Audit.AuditFlags.ToString())
            WithSettingsPage("Profile Manager", Sub(page) Assert.Contains(profile, Find(Of ListBox)(page, "ProfileList").Items.Cast(Of String)()))
        Finally
            Environment.SetEnvironmentVariable("SHAREPOINT_FARM_FILE", savedFarm)
            Pelvera.Office.Application.WindowsManagement.StoredCredential.Delete(profile, Pelvera.Office.Application.WindowsManagement.StoredCredentialType.Generic)
        End Try
    End Sub

    <Fact>
    Public Sub ShowTaskStatusListsTheRecordedTaskRuns()
        ' The log columns come from the same helper the program uses, so the positional values in
        ' Rows.Add match its column order.
        Dim history As New DataTable("TaskHistory")
        ReportTableManager.AddTaskLogColumns(history)
        history.Rows.Add("Weekly audit", Now.AddHours(-2), Now.AddHours(-1), Path.Combine(root, "run.log"))
        history.Rows(0)("Task Status") = "Completed successfully."
        ' History sits under the data folder the base class set: one folder per task, then one per
        ' run.
        Dim runFolder As String = Path.Combine(root, "ARKSPSettings", "TaskHistory", "Weekly audit", "run1")
        Directory.CreateDirectory(runFolder)
        history.WriteXml(Path.Combine(runFolder, "TaskHistory.xml"))
        Dim listed As New List(Of String)
        handlers(GetType(TaskStatusForm)) = Function(f As Form)
                                                For Each row As DataGridViewRow In Find(Of DataGridView)(f, "TaskStatusGrid").Rows
                                                    listed.Add(CStr(row.Cells(0).Value))
                                                Next
                                                f.Close()
                                                Return True
                                            End Function
        Using main As New MainForm2()
            Find(Of MenuItem)(main, "ShowTaskStatusMenuItem").PerformClick()
        End Using
        ' Exactly one row is expected, and its first cell is the task name.
        Assert.Equal({"Weekly audit"}, listed)
    End Sub

End Class
