Imports System.Data
Imports System.Diagnostics
Imports System.Reflection
Imports System.Threading
Imports AdminReport
Imports App.Ui
Imports ReportWizard

' Part 003: the task runner. Started as the scheduler starts it, it stops at the licence check.
' Behind the check, its window runs a task saved by 009's code, in an application domain set up
' with the runner's own configuration file (its mail server), against the SQL, SharePoint and
' mail stand-ins.
Public Class TaskRunnerTests
    Implements IDisposable

    ''' <summary>
    ''' Mail files land in the folder named by SMTP_SINK_DIR, or in the fixed fallback when it is
    ''' unset; every run writes there, so a test finds its own message by the unique subject below.
    ''' </summary>
    Private Shared ReadOnly MailFolder As String = If(Environment.GetEnvironmentVariable("SMTP_SINK_DIR"), "/tmp/arksp-mail")
    Private ReadOnly bin As String = AppDomain.CurrentDomain.BaseDirectory
    ''' <summary>
    ''' Each test instance gets its own temporary root, so settings, exports, logs and task history
    ''' from one test never reach another; Dispose deletes the whole tree.
    ''' </summary>
    Private ReadOnly root As String = Path.Combine(Path.GetTempPath(), "TaskRunner-" & Guid.NewGuid().ToString("N"))
    ''' <summary>
    ''' A fresh GUID in the subject lets the test pick the one .eml this instance's run wrote out of
    ''' everything already in the shared mail folder.
    ''' </summary>
    Private ReadOnly subject As String = "Sites " & Guid.NewGuid().ToString("N")
    ''' <summary>
    ''' Field initializers run before the constructor body, so these two capture the values in force
    ''' before the constructor overwrites them, and Dispose restores exactly these.
    ''' </summary>
    Private ReadOnly savedDataPath As String = AppCommon.AppDataPath
    Private ReadOnly savedFarm As String = Environment.GetEnvironmentVariable("SHAREPOINT_FARM_FILE")

    Public Sub New()
        ' EnsureStarted returns a folder holding ARKSPSettings/ServerSettings.xml; copying it into
        ' the root lets the code under test find its server settings once the data path points at
        ' root.
        Dim sql As String = SqlStandIn.EnsureStarted()
        Directory.CreateDirectory(Path.Combine(root, "ARKSPSettings"))
        Directory.CreateDirectory(Path.Combine(root, "Out"))
        File.Copy(Path.Combine(sql, "ARKSPSettings", "ServerSettings.xml"), Path.Combine(root, "ARKSPSettings", "ServerSettings.xml"))
        ' The sample farm is copied into the root, not used in place, so whatever the run writes
        ' to farm.xml stays inside this test's folder.
        File.Copy(Path.Combine(bin, "..", "..", "stubs", "SharePoint", "SampleFarm.xml"), Path.Combine(root, "farm.xml"))
        Environment.SetEnvironmentVariable("SHAREPOINT_FARM_FILE", Path.Combine(root, "farm.xml"))
        ' AppDataPath is shared static state; it is set last, after the files it points at exist,
        ' and every later call in this process reads settings from root until Dispose puts the
        ' saved value back.
        AppCommon.AppDataPath = root
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The static path and the environment variable are restored before the folder is deleted,
        ' so no later code in the process points at a removed directory.
        AppCommon.AppDataPath = savedDataPath
        Environment.SetEnvironmentVariable("SHAREPOINT_FARM_FILE", savedFarm)
        Directory.Delete(root, True)
    End Sub

    ' List Summary of the top site's lists, exported to csv.
    Private Function ListSummary(ByVal criteria As String, ByVal folder As String) As Object()
        ' The 32 values follow SaveTask's column order from ReportName to ZipStatus: criteria
        ' fills Criteria, the folder under root fills ExportPath, the seven zeros fill the
        ' margins, raw kind, height and width, the six empty strings fill the mail columns, and
        ' the closing "0" fills ZipStatus.
        Return {"List Summary", "All lists in the connected site", "http://localhost", criteria, "All", "", "0", "Export", Path.Combine(root, folder), "CSV (Comma Delimited) (*.csv)",
            "", "", "", "", "<ReportName>", "", "", "False", 0, 0, 0, 0, 0, 0, 0, "", "", "", "", "", "", "0"}
    End Function

    ' The task as the task editor saves it through 009's code: by default Site Summary of the top
    ' site, exported to html and mailed, and List Summary of its lists, exported to csv.
    Private Sub SaveTask(ByVal task As String, ParamArray reports As Object()())
        ' The grid is built with the same 32 columns the task editor uses, so
        ' WriteTaskDetailsToDatabase reads it as it would read the editor's grid.
        Dim grid As New DataGridView()
        For Each name As String In {"ReportName", "Scope", "URL", "Criteria", "ListTemplate", "GroupBy", "Days", "DeliveryOption", "ExportPath", "ExportFormat",
                "PublishPath", "PublishFormat", "PublishOption", "FileSettings", "FileNameMask", "HeaderNameMasks", "Print", "IsLandscapeMode", "PageRightMargin",
                "PageLeftMargin", "PageTopMargin", "PageBottomMargin", "PageRawKind", "PageHeight", "PageWidth", "SMTPServerName", "EmailSenderAddress",
                "EmailOutboundAddress", "EmailSubject", "EmailBodyText", "EmailAttachmentFormat", "ZipStatus"}
            grid.Columns.Add(name, name)
        Next
        ' Without the new-row placeholder, the grid holds exactly the reports passed in and no
        ' empty extra row is written.
        grid.AllowUserToAddRows = False
        If reports.Length = 0 Then
            ' Only this default Site Summary mails: it exports a web page but names CSV as the
            ' attachment format, which is why the run test expects an attachment called "Site
            ' Summary.csv"; its HeaderNameMasks value supplies the "Records" text the html check
            ' looks for.
            reports = {New Object() {"Site Summary", "Connected site only", "http://localhost", "", "", "", "0", "Export,Email", Path.Combine(root, "Out"), "Web Page (*.htm, *.html)",
                "", "", "", "", "<ReportName>", "Records: <Number of records>", "", "False", 0, 0, 0, 0, 0, 0, 0, "localhost", "reports@localhost",
                "jane@contoso.test", subject, "The sites of the week.", "CSV (Comma Delimited) (*.csv)", "0"}, ListSummary("", "Out")}
        End If
        For Each report As Object() In reports
            grid.Rows.Add(report)
        Next
        ' WriteTaskDetailsToDatabase takes the grid and title from ReportManager's shared fields,
        ' so both are set first; TaskDetailsWritten is shared too and is reset so a flag left by
        ' an earlier test does not change this write.
        ReportManager.ReportGrid = grid
        ReportManager.ReportTitle = task
        ReportManager.TaskDetailsWritten = False
        Assert.True(ReportManager.WriteTaskDetailsToDatabase(1))
    End Sub

    ' Runs the runner's window in an application domain configured as the runner is, and returns
    ' the task history the run wrote. The domain stays: Mono's windows do not survive unloading it.
    Private Shared runnerDomain As AppDomain

    Private Function Run(ByVal task As String, Optional ByVal cancelDuringFirstReport As Boolean = False) As DataTable
        ' The domain is created at most once per process; its base and configuration file are the
        ' runner's, so code inside reads the runner's settings, among them its mail server.
        If runnerDomain Is Nothing Then
            runnerDomain = AppDomain.CreateDomain("TaskRunner", Nothing, New AppDomainSetup With {.ApplicationBase = bin, .ConfigurationFile = Path.Combine(bin, "ARKSPTaskRunner.exe.config")})
        End If
        ' RunWindow is Shared and runs in the other domain, so the per-run values travel through
        ' the domain's data slots; because the domain is reused, all three are set again on each
        ' run, root included, as each test has a new root.
        runnerDomain.SetData("root", root)
        runnerDomain.SetData("task", task)
        runnerDomain.SetData("cancel", cancelDuringFirstReport)
        ' DoCallBack returns only after RunWindow ends in the runner's domain, so the history file
        ' is complete by the time it is read.
        runnerDomain.DoCallBack(AddressOf RunWindow)
        Dim history As New DataSet()
        ' The history is looked up at any depth under the task's own folder; Single requires
        ' exactly one TaskHistory.xml, which holds because each test's root starts empty and each
        ' run here uses its own task name.
        history.ReadXml(Directory.GetFiles(Path.Combine(root, "ARKSPSettings", "TaskHistory", task), "TaskHistory.xml", SearchOption.AllDirectories).Single())
        Return history.Tables("TaskHistory")
    End Function

    ' What the runner's start leaves behind a passed licence check (a fresh process's state), then
    ' its window until the worker ends.
    Private Shared Sub RunWindow()
        Dim domain As AppDomain = AppDomain.CurrentDomain
        Dim started As Date = Now
        ' The root comes from the slot Run filled; the log file is then created under it, ahead of
        ' the other settings.
        AppCommon.AppDataPath = CStr(domain.GetData("root"))
        ScheduleJobs.CreateErrorLogFile2(AppCommon.AppDataPath & "\Log")
        ScheduleJobs.TaskName = CStr(domain.GetData("task"))
        ' These static lists and flags would otherwise keep the previous run's contents, since the
        ' domain outlives each run.
        ScheduleJobs.ScheduledTasks = New List(Of ScheduleJobs.ScheduledTask)
        ScheduleJobs.ExportedReportRecords = New List(Of ScheduleJobs.ExportedReport)
        ScheduleJobs.ExportedReportNames = New List(Of String)
        ScheduleJobs.ExportedReportCounts = New List(Of Integer)
        ScheduleJobs.IsInitialized = False
        ' The start time is cut to whole seconds so RunStartTime and the run id formatted from it
        ' describe the same moment.
        ScheduleJobs.RunStartTime = New Date(started.Year, started.Month, started.Day, started.Hour, started.Minute, started.Second)
        ScheduleJobs.CurrentRunId = ScheduleJobs.RunStartTime.ToString("yyyyMMddhhmmss")
        ' SiteUrl joins the configured prefix, the task name and the run id with hyphens.
        ScheduleJobs.SiteUrl = RuntimeConfig.WorkFlowTaskPrefix & "-" & ScheduleJobs.TaskName & "-" & ScheduleJobs.CurrentRunId
        ScheduleJobs.IsBusy = True
        ' The worker repaints the window from its own thread, and Mono's GDI+ now and then fails such
        ' a paint; unhandled, Mono shows a modal error dialog on that thread, which no one closes.
        RemoveHandler Application.ThreadException, AddressOf GoOnAfterAPaintError
        ' Application.ThreadException is a static event and the domain is reused, so the handler
        ' is removed before it is added to keep exactly one subscription.
        AddHandler Application.ThreadException, AddressOf GoOnAfterAPaintError
        Using window As New TaskRunnerForm()
            ' Only a cancel run swaps in a progress dialog, and it does so before Show, so the run
            ' reports its progress through it.
            If CBool(domain.GetData("cancel")) Then
                Dim progress As New ProgressDialog()
                AddHandler progress.StatusUpdate, Sub(sender As Object, e As StatusUpdateEventArgs)
                                                      ' When the first report's status appears, the Cancel
                                                      ' button is clicked; Invoke moves the click onto the
                                                      ' window's thread in case the event is raised from
                                                      ' the worker, so the second report is the one left
                                                      ' canceled.
                                                      If e.GetReportName() = "Report Name : Site Summary" Then window.Invoke(New MethodInvoker(AddressOf window.CancelButton.PerformClick))
                                                  End Sub
                window.ProgressDialogSetter = progress
            End If
            window.Show()
            ' The worker thread is read from the form's private td field by reflection; without
            ' it, the wait below would have nothing to watch.
            Dim worker As Thread = CType(GetType(TaskRunnerForm).GetField("td", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(window), Thread)
            Dim limit As Date = Now.AddMinutes(3)
            ' Unstarted covers a worker the window has not started yet when Show returns; DoEvents
            ' keeps paints and Invoke calls flowing, and the three-minute limit ends a hung run so
            ' Run fails on the history instead of blocking.
            Do While (worker.IsAlive OrElse worker.ThreadState = Threading.ThreadState.Unstarted) AndAlso Now < limit
                Application.DoEvents()
                Thread.Sleep(10)
            Loop
        End Using
    End Sub

    ' As the user would press Continue in that dialog.
    Private Shared Sub GoOnAfterAPaintError(ByVal sender As Object, ByVal e As ThreadExceptionEventArgs)
    End Sub

    Private Function Logs() As String
        ' Every *ErrorLog.xml anywhere under root is read and joined with LF, so a test can search
        ' all logs as one string.
        Return String.Join(vbLf, Directory.GetFiles(root, "*ErrorLog.xml", SearchOption.AllDirectories).Select(Function(f) File.ReadAllText(f)))
    End Function

    <Fact>
    Public Sub StartedByTheSchedulerWithNoLicenceTheRunnerStopsAtTheCheck()
        ' The task is saved in this process under root; the child process below has its own data
        ' path and does not see it.
        SaveTask("Weekly")
        Dim home As String = Path.Combine(root, "home")
        Directory.CreateDirectory(home)
        ' The real executable is started under mono with the task name and "1" as its arguments,
        ' as the scheduler would start it.
        Dim start As New ProcessStartInfo("mono", """" & Path.Combine(bin, "ARKSPTaskRunner.exe") & """ ""Weekly"" ""1""")
        start.UseShellExecute = False
        ' Pointing HOME at a folder under root keeps the child's files there, which is where the
        ' log and any history folder are searched for afterwards.
        start.EnvironmentVariables("HOME") = home
        ' MONO_IOMAP=all lets Mono match paths written with backslashes or different letter case.
        start.EnvironmentVariables("MONO_IOMAP") = "all"
        Using runner As Process = Process.Start(start)
            ' WaitForExit(60000) is false if the process is still running after 60 seconds, which
            ' fails the test.
            Assert.True(runner.WaitForExit(60000))
        End Using
        Dim log As String = File.ReadAllText(Directory.GetFiles(home, "ARKSPErrorLog.xml", SearchOption.AllDirectories).Single())
        Assert.Contains("ARKSP-Weekly-RUNNOW-", log)
        Assert.Contains("Evaluation period has expired. Please activate the product to proceed.", log)
        ' No "started." in the log and no TaskHistory folder anywhere under home show the task
        ' never began.
        Assert.DoesNotContain("started.", log)
        Assert.Empty(Directory.GetDirectories(home, "TaskHistory", SearchOption.AllDirectories))
    End Sub

    <Fact>
    Public Sub ARunCollectsBothReportsExportsAndMailsThemAndWritesTheHistory()
        SaveTask("Weekly")
        Dim history As DataTable = Run("Weekly")

        ' History rows come in the task's report order: Site Summary first, then List Summary.
        Assert.Equal({"Site Summary", "List Summary"}, history.Rows.Cast(Of DataRow).Select(Function(r) CStr(r("Report Name"))).ToArray())
        Assert.All(history.Rows.Cast(Of DataRow), Sub(r)
                                                       Assert.Equal("Completed Successfully.", r("Report Status"))
                                                       Assert.Equal("Completed Successfully.", r("Task Status"))
                                                   End Sub)
        Dim html As String = File.ReadAllText(CStr(history.Rows(0)("Exported Path")))
        Assert.Contains("<td>http://localhost</td>", html)
        Assert.Contains("Records", html)
        Dim csv As String() = File.ReadAllLines(CStr(history.Rows(1)("Exported Path")))
        Assert.Contains("Announcements", String.Join(vbLf, csv))
        ' More than two lines means the csv carries more than a single row of lists.
        Assert.True(csv.Length > 2)
        Assert.Equal("jane@contoso.test", history.Rows(0)("Email Outbound Address"))
        ' Single throws unless exactly one .eml in the shared folder contains this instance's
        ' subject.
        Dim mail As String = Directory.GetFiles(MailFolder, "*.eml").Select(Function(f) File.ReadAllText(f)).Single(Function(m) m.Contains(subject))
        Assert.Contains("jane@contoso.test", mail)
        ' The rows go along as an attachment named after the exported report.
        Assert.Contains("filename=""Site Summary.csv""", mail)
    End Sub

    <Fact>
    Public Sub TheCriteriaFilterTheExportedRows()
        ' 'nounce' occurs in Announcements but not in Shared Documents, so only matching rows may
        ' reach the csv.
        SaveTask("Filtered", ListSummary("[List Name] contains 'nounce'", "Out"))
        Dim history As DataTable = Run("Filtered")
        Dim csv As String = File.ReadAllText(CStr(history.Rows(0)("Exported Path")))
        Assert.Contains("Announcements", csv)
        Assert.DoesNotContain("Shared Documents", csv)
        ' A line in parentheses, then one with nothing after its value.
        SaveTask("Grouped", ListSummary("([List Name] contains 'nounce')" & vbCrLf & "AND [List Name] contains 'Announce'", "Out"))
        csv = File.ReadAllText(CStr(Run("Grouped").Rows(0)("Exported Path")))
        Assert.Contains("Announcements", csv)
        Assert.DoesNotContain("Shared Documents", csv)
    End Sub

    ' A good report first: its run must not carry over to the report after it.
    <Fact>
    Public Sub AnExportFolderThatIsMissingLeavesTheReportUncollectedAndTheTaskIncomplete()
        ' The first report exports to Out, which exists; the second to Gone, which was never
        ' created.
        SaveTask("Missing", ListSummary("", "Out"), ListSummary("", "Gone"))
        Dim history As DataTable = Run("Missing")
        Assert.Equal("Completed Successfully.", history.Rows(0)("Report Status"))
        Dim report As DataRow = history.Rows(1)
        Assert.Contains("Unable to create file on export path", CStr(report("Report Status")))
        Assert.Contains("Invalid input", CStr(report("Report Status")))
        Assert.Equal("Incomplete.", report("Task Status"))
        ' The runner reports the failure and does not create the missing folder.
        Assert.False(Directory.Exists(Path.Combine(root, "Gone")))
    End Sub

    <Fact>
    Public Sub ATaskWithNoSettingsEndsWithTheCodesOwnLogMessage()
        ' No task was saved under this name, yet the run still writes a history with one row.
        Dim history As DataTable = Run("Unknown")
        Assert.Contains("Reports Count is 0", Logs())
        Assert.Equal("Terminated with errors.", history.Rows.Cast(Of DataRow).Single()("Task Status"))
    End Sub

    <Fact>
    Public Sub CancelDuringTheFirstReportLeavesTheSecondCanceledInTheHistory()
        SaveTask("Weekly")
        Dim history As DataTable = Run("Weekly", True)
        Dim second As DataRow = history.Select("[Report Name] = 'List Summary'").Single()
        ' The status is compared in full, including its leading " -> ".
        Assert.Equal(" -> Canceled by the user.", second("Report Status"))
        Assert.Contains("Data collection has been canceled", Logs())
        ' In the default task only List Summary exports csv, so no csv anywhere under root shows
        ' it never ran.
        Assert.Empty(Directory.GetFiles(root, "*.csv", SearchOption.AllDirectories))
    End Sub

End Class
