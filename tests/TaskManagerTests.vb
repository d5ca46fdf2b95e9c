Imports System.Data
Imports System.Reflection
Imports AdminReport
Imports Pelvera.Office.Application.Schedule
Imports Pelvera.Office.Application.WindowsManagement
Imports ReportDialogs
Imports ReportWizard

' Part 001's Power Reports task manager and task editor, driven through their buttons against the
' scheduler stand-in (jobs in ARKSP_SCHEDULER_DIR) and 009's task settings files.
Public Class TaskManagerTests
    Inherits FormTests

    Private ReadOnly savedJobs As String = Environment.GetEnvironmentVariable("ARKSP_SCHEDULER_DIR")

    Public Sub New()
        MyBase.New("TaskManager", False)
        ' Scheduler jobs go under this test's root, so Jobs() sees only the jobs that this test
        ' made.
        Environment.SetEnvironmentVariable("ARKSP_SCHEDULER_DIR", Path.Combine(root, "jobs"))
        ' These flags are shared state that keeps its value between tests, so each test resets
        ' them before opening any form.
        DatabaseManager.IsExistingReport = False
        AppGlobals.AppState.boolIsNotCreateTaskDialog = False
        ' This default answer gives two matching passwords, so NewTask's OK gets past the password
        ' step. The mismatch test replaces it.
        handlers(GetType(PasswordDialog)) = Password("secret", "secret")
    End Sub

    Public Overrides Sub Dispose()
        MyBase.Dispose()
        Environment.SetEnvironmentVariable("ARKSP_SCHEDULER_DIR", savedJobs)
    End Sub

    ' Runs a dialog's button after the driver's tick, so that the boxes it opens are answered.
    Private Shared Sub Later(f As Form, action As Action)
        ' BeginInvoke queues the action on the form's message loop, so the handler returns first.
        ' Any message box that the click opens is then shown while the driver can still answer it.
        f.BeginInvoke(New MethodInvoker(Sub() action()))
    End Sub

    Private Shared Function Password(first As String, confirm As String) As Func(Of Form, Boolean)
        Return Function(f As Form)
                   Dim dialog As SetPasswordForm = CType(f, SetPasswordForm)
                   dialog.PasswordBox.Text = first
                   dialog.ConfirmPasswordBox.Text = confirm
                   Later(dialog, Sub()
                                     dialog.OkButton.PerformClick()
                                     ' OK leaves the result short of OK when the dialog refuses
                                     ' the input. Setting Cancel then closes the modal dialog, so
                                     ' the caller's click returns instead of waiting.
                                     If dialog.DialogResult <> DialogResult.OK Then dialog.DialogResult = DialogResult.Cancel
                                 End Sub)
                   Return True
               End Function
    End Function

    ' Copy Task: the copy's name, the account if given and the run-as password, then OK.
    Private Shared Function CopyAs(name As String, Optional account As String = Nothing) As Func(Of Form, Boolean)
        Return Function(f As Form)
                   Dim copy As CopyTaskForm = CType(f, CopyTaskForm)
                   copy.TxtSaveAs.Text = name
                   ' The run-as account is changed only when one is given; otherwise the copy
                   ' keeps whatever the form filled in. The password is always "secret".
                   If account IsNot Nothing Then copy.TxtRunAs.Text = account
                   copy.TxtPassword.Text = "secret"
                   Later(copy, Sub() copy.CmdOk.PerformClick())
                   Return True
               End Function
    End Function

    ' Run Now's account dialog: the SharePoint account, its password, the SQL login and password, then OK.
    Private Shared Function RunAs(account As String, login As String, loginPassword As String) As Func(Of Form, Boolean)
        Return Function(f As Form)
                   Dim dialog As RunAsForm = CType(f, RunAsForm)
                   dialog.SharePointUserNameBox.Text = account
                   ' The first account's password is fixed; the tests only check the SQL login and
                   ' password.
                   dialog.SharePointPasswordBox.Text = "pw"
                   dialog.SqlUserNameBox.Text = login
                   dialog.SqlPasswordBox.Text = loginPassword
                   Later(dialog, Sub() dialog.OkButton.PerformClick())
                   Return True
               End Function
    End Function

    ' The report that 009's Reports Wizard leaves when the user finishes it.
    Private Shared Function Report(name As String, url As String) As ReportSettings
        ' ReportPath holds the report's name. The "<ReportName>" watermark is kept as a literal
        ' token.
        Dim settings As New ReportSettings() With {.ReportPath = name, .FieldNames = New String() {}, .Header = "Separate File", .Watermark = "<ReportName>", .ReportData = New DataTable("Report")}
        ' The table needs its columns before the row is added. The six values that follow must
        ' keep that column order: scope, URL, two blanks, "7", blank.
        ReportManager.SetReportTableProperties2(settings.ReportData)
        settings.ReportData.Rows.Add(ReportManager.GetReportScope(name), url, "", "", "7", "")
        Return settings
    End Function

    ' New Task: name, weekly schedule, the reports added through Add, OK (password asked and given).
    Private Function NewTask(name As String, ParamArray reports As String()) As TaskScheduleForm
        ' The editor is shown non-modally so the test can set its controls directly. Pump lets its
        ' Load handling finish first.
        Dim editor As New TaskScheduleForm("New Task", "")
        editor.Show()
        Pump()
        editor.TaskNameTextBox.Text = name
        ' Index 1 is the weekly choice. The saved job then reports schedule type 1.
        editor.FrequencyComboBox.SelectedIndex = 1
        For Each reportName As String In reports
            ' Each handler is used during the Add click on the same pass of the loop, so it always
            ' sees the current report name.
            handlers(GetType(ArsCriteriaProperties)) = Function(f As Form)
                                                           ' The Add path takes the report from CurrentReport
                                                           ' once the wizard returns OK.
                                                           ReportManager.CurrentReport = Report(reportName, "http://localhost")
                                                           f.DialogResult = DialogResult.OK
                                                           Return True
                                                       End Function
            editor.AddButton.PerformClick()
        Next
        ' OK runs validation, asks for the password and saves the task. The editor is returned
        ' even when the task is refused, so callers check its DialogResult and the messages.
        editor.OkButton.PerformClick()
        Return editor
    End Function

    Private Function Settings(file As String, table As String) As DataTable
        Dim data As New DataSet()
        ' The settings are read from root's ARKSPSettings folder, where the task editor saves them
        ' in these tests.
        data.ReadXml(Path.Combine(root, "ARKSPSettings", file))
        Return data.Tables(table)
    End Function

    Private Function Rows(taskName As String) As Integer
        ' DataTable.Select counts one settings row per report in the task. The name is placed in
        ' quotes unescaped, so the names used here contain no apostrophe.
        Return Settings("ReportSettings.xml", "ReportSettings").Select("[Task Name] = '" & taskName & "'").Length
    End Function

    Private Shared Function Jobs() As String()
        Dim status As Object = Nothing
        ' The scheduler is reached late-bound through its ProgID. GetTasks fills status by
        ' reference and returns job file names such as "Weekly.job".
        Return CType(CreateObject("VSSSCHEDULEMGR.JobScheduler").GetTasks(status), String())
    End Function

    Private Shared Function Job(name As String) As Object
        ' Jobs are looked up by the bare task name, without ".job".
        Return CreateObject("VSSSCHEDULEMGR.JobScheduler").Job(name)
    End Function

    Private Function OpenManager(selected As String) As TaskManagerForm
        Dim manager As New TaskManagerForm()
        manager.Show()
        Pump()
        ' Selecting the node loads that task's details into the grids, and the second Pump lets
        ' that handling run. First throws if no node has the name.
        manager.TasksTree.SelectedNode = manager.TasksTree.Nodes.Cast(Of TreeNode).First(Function(n) n.Text = selected)
        Pump()
        Return manager
    End Function

    <Fact>
    Public Sub NewWeeklyTaskWithTwoReportsIsSavedScheduledAndListed()
        Using editor As TaskScheduleForm = NewTask("Weekly", "Site Summary", "List Summary")
            Assert.Equal(DialogResult.OK, editor.DialogResult)
        End Using
        ' Two reports give two settings rows under the task's name.
        Assert.Equal(2, Rows("Weekly"))
        Assert.Contains("Weekly.job", Jobs())
        Dim weekly As Object = Job("Weekly")
        Assert.Equal(1, CInt(weekly.Schedule(1).ScheduleType))
        ' A scheduled job carries the quoted task name and "0". The run-now job carries "1"
        ' instead.
        Assert.Equal("""Weekly"" ""0""", CStr(weekly.Parameters))
        Assert.EndsWith("ARKSPTaskRunner.exe""", CStr(weekly.ApplicationName))
        ' The schedule settings that ScheduleTaskManager saved read back equal.
        Dim saved As ScheduleTaskSettings = XmlSerializationManager(Of ScheduleTaskSettings).Deserialize(Path.Combine(root, "ARKSPSettings", "Scheduled Tasks Details", "Weekly", "ScheduleDetails.XML"))
        Assert.Equal("Weekly", saved.ScheduleTaskName)
        Assert.Equal("""Weekly"" ""0""", saved.ScheduleParameter)

        Using manager As TaskManagerForm = OpenManager("Weekly")
            ' The settings grid holds name/value pairs. The Report Name values come in this order,
            ' which is not the order in which the reports were added.
            Assert.Equal({"List Summary", "Site Summary"}, manager.SettingsGrid.Rows.Cast(Of DataGridViewRow).Where(Function(r) CStr(r.Cells(0).Value) = "Report Name").Select(Function(r) CStr(r.Cells(1).Value)).ToArray())
            ' Only the list report has a list template.
            Assert.Equal(1, manager.SettingsGrid.Rows.Cast(Of DataGridViewRow).Count(Function(r) CStr(r.Cells(0).Value) = "List Template"))
            Assert.Contains("Weekly", AppGlobals.AppInfo.GetTaskNames())
        End Using
    End Sub

    <Fact>
    Public Sub EditingTheScheduleChangesTheJob()
        ' The task starts weekly, as confirmed just below, so the later daily type shows that the
        ' edit took effect.
        NewTask("Edited", "Site Summary").Dispose()
        Assert.Equal(1, CInt(Job("Edited").Schedule(1).ScheduleType))
        Using manager As TaskManagerForm = OpenManager("Edited")
            ' The editor that Edit opens modally is switched to the first frequency with an
            ' interval of 3, and its password is set. OK is deferred, with Cancel as the fallback,
            ' so the Edit click always returns.
            handlers(GetType(TaskScheduleForm)) = Function(f As Form)
                                                      Dim editor As TaskScheduleForm = CType(f, TaskScheduleForm)
                                                      editor.FrequencyComboBox.SelectedIndex = 0
                                                      editor.DailyIntervalUpDown.Value = 3
                                                      editor.RunAsCredentials.Password = "secret"
                                                      Later(editor, Sub()
                                                                        editor.OkButton.PerformClick()
                                                                        If editor.DialogResult <> DialogResult.OK Then editor.DialogResult = DialogResult.Cancel
                                                                    End Sub)
                                                      Return True
                                                  End Function
            manager.EditTaskButton.PerformClick()
        End Using
        Dim interval As Object = Nothing
        ' GetDaysInterval returns the interval through its by-reference argument.
        Job("Edited").Schedule(1).GetDaysInterval(interval)
        Assert.Equal(0, CInt(Job("Edited").Schedule(1).ScheduleType))
        Assert.Equal(3, CInt(interval))
        ' Saving the edit leaves a single settings row, not a second copy.
        Assert.Equal(1, Rows("Edited"))
    End Sub

    <Fact>
    Public Sub CopyMakesASecondTaskWithTheSameReportsAndDeleteRemovesTaskSettingsAndJob()
        NewTask("Source", "Site Summary", "List Summary").Dispose()
        ' Run when idle: 10 idle minutes, waiting up to 20, as the scheduler can set them.
        Dim scheduler As Object = CreateObject("VSSSCHEDULEMGR.JobScheduler")
        ' Idle settings are set straight on the scheduler and committed by SaveTask. This checks
        ' that Copy carries over settings that the program itself did not write.
        scheduler.EditTask("Source").EditSchedule(1).ScheduleType = 7
        scheduler.EditTask("Source").SetTaskIdleTime(10, 20)
        scheduler.SaveTask()
        Using manager As TaskManagerForm = OpenManager("Source")
            handlers(GetType(CopyTaskForm)) = CopyAs("Source copy", "CONTOSO\copier")
            ' The button that shows "Copy".
            manager.CopyTaskButton.PerformClick()
            Assert.Contains(manager.TasksTree.Nodes.Cast(Of TreeNode), Function(n) n.Text = "Source copy")
            Assert.Equal(2, Rows("Source copy"))
            Assert.Contains("Source copy.job", Jobs())
            ' The copy gets the account given in the copy dialog, and the source job's idle
            ' minutes and deadline, 10 and 20.
            Assert.Equal("CONTOSO\copier", CStr(Job("Source copy").Account))
            Dim minutes As Object = Nothing, deadline As Object = Nothing
            Job("Source copy").GetTaskIdleTime(minutes, deadline)
            Assert.Equal({10, 20}, {CInt(minutes), CInt(deadline)})

            ' The button that shows "Delete", on the selected task.
            manager.TasksTree.SelectedNode = manager.TasksTree.Nodes.Cast(Of TreeNode).First(Function(n) n.Text = "Source")
            Pump()
            manager.DeleteTaskButton.PerformClick()
            Assert.DoesNotContain(manager.TasksTree.Nodes.Cast(Of TreeNode), Function(n) n.Text = "Source")
        End Using
        ' Deleting removes the job, the settings rows and the details folder of "Source" only; the
        ' copy keeps its job and both its rows.
        Assert.DoesNotContain("Source.job", Jobs())
        Assert.Contains("Source copy.job", Jobs())
        Assert.Equal(0, Rows("Source"))
        Assert.Equal(2, Rows("Source copy"))
        Assert.False(Directory.Exists(Path.Combine(root, "ARKSPSettings", "Scheduled Tasks Details", "Source")))
    End Sub

    <Fact>
    Public Sub NamelessSpecialCharacterDuplicateAndMismatchedPasswordTasksAreRefused()
        ' messages collects the text of each message box shown, so every refusal is checked by its
        ' exact wording.
        Using editor As TaskScheduleForm = NewTask("", "Site Summary")
            Assert.NotEqual(DialogResult.OK, editor.DialogResult)
        End Using
        Assert.Contains("Task name should not be empty.", messages)
        ' A slash counts as a special character, so this name is refused.
        Using editor As TaskScheduleForm = NewTask("Weekly/Monthly", "Site Summary")
            Assert.NotEqual(DialogResult.OK, editor.DialogResult)
        End Using
        Assert.Contains("Task name should not contain special characters" & vbNewLine & "eg. / \ : * ? "" > < |. etc,", messages)
        NewTask("Twice", "Site Summary").Dispose()
        ' The second "Twice" is refused because its job already exists. Rows staying at 1 shows
        ' that the refused editor wrote no settings.
        Using editor As TaskScheduleForm = NewTask("Twice", "List Summary")
            Assert.NotEqual(DialogResult.OK, editor.DialogResult)
        End Using
        Assert.Contains("Task name 'Twice' already exists in Windows scheduler.", messages)
        Assert.Equal(1, Rows("Twice"))
        ' A mismatched pair makes the password dialog fall back to Cancel. The task is then
        ' refused and no job is created.
        handlers(GetType(PasswordDialog)) = Password("secret", "other")
        Using editor As TaskScheduleForm = NewTask("Mismatch", "Site Summary")
            Assert.NotEqual(DialogResult.OK, editor.DialogResult)
        End Using
        Assert.Contains("Password and confirm password must be same", messages)
        Assert.DoesNotContain("Mismatch.job", Jobs())
    End Sub

    <Fact>
    Public Sub RunNowRemembersTheRunAsSettingsAndStartsTheRunnerForTheTask()
        Dim data As String = SqlStandIn.EnsureStarted()
        Try
            NewTask("Nightly", "Site Summary").Dispose()
            Using manager As TaskManagerForm = OpenManager("Nightly")
                handlers(GetType(RunAsForm)) = RunAs("CONTOSO\svc", SqlStandIn.Login, "secret")
                manager.RunNowButton.PerformClick()
            End Using
            ' The run-now job is named after the task with "-ARKSP-RUNNOW" appended, and passes
            ' "1" where the scheduled job passes "0".
            Dim runNow As Object = Job("Nightly-ARKSP-RUNNOW")
            Assert.Equal("""Nightly"" ""1""", CStr(runNow.Parameters))
            Assert.EndsWith("ARKSPTaskRunner.exe""", CStr(runNow.ApplicationName))
            ' A LastRunTime other than "Never" shows that Run Now actually started the job.
            Assert.NotEqual("Never", CStr(runNow.LastRunTime))
            Assert.True(File.Exists(Path.Combine(data, "ARKSPSettings", "ARKSP-Nightly-RUNNOW.xml")))
            ' The next Run As dialog of the task reads the remembered settings back.
            AppGlobals.AppInfo.TaskName = "Nightly"
            ' With the general server settings file moved away, the server name and authentication
            ' checked below come from the remembered run-now file.
            File.Move(Path.Combine(data, "ARKSPSettings", "ServerSettings.xml"), Path.Combine(root, "ServerSettings.xml"))
            Using runAs As New RunAsForm("Nightly")
                runAs.Show()
                Pump()
                Assert.Equal("127.0.0.1," & SqlStandIn.Port, runAs.SqlServerNameBox.Text)
                Assert.True(runAs.SqlAuthRadio.Checked)
            End Using
        Finally
            ' The settings file is moved back only if the test got as far as moving it.
            ' AppDataPath is reset because EnsureStarted changed shared state that outlives this
            ' test.
            If File.Exists(Path.Combine(root, "ServerSettings.xml")) Then File.Move(Path.Combine(root, "ServerSettings.xml"), Path.Combine(data, "ARKSPSettings", "ServerSettings.xml"))
            DatabaseManager.DeleteTaskSettings("Nightly")
            AppCommon.AppDataPath = root
        End Try
    End Sub
    ' A run of one report that finished five minutes after its start, as the task runner writes its history; gives the run's folder.
    Private Function WriteRun(task As String, started As Date, database As String, logFile As String) As String
        ' The columns come from the same helper that the history table uses, so the viewers can
        ' read the rows.
        Dim history As New DataTable("TaskHistory")
        ReportTableManager.AddTaskLogColumns(history)
        Dim run As DataRow = history.NewRow()
        run("Task Name") = task
        run("Start Time") = started
        run("End Time") = started.AddMinutes(5)
        run("Task Status") = "Completed"
        run("Report Name") = "Site Summary"
        run("URL") = "http://localhost"
        run("Report Status") = TaskActivityViewerForm.CompletedStatus
        run("Log File Path") = logFile
        run("Database Name") = database
        history.Rows.Add(run)
        ' The folder name comes from the start time, e.g. 10:00 on 31 Dec 2025 gives
        ' "20251231100000". "hh" is the 12-hour hour; the runs here are at 9, 10 and 11 o'clock
        ' only.
        Dim folder As String = Path.Combine(root, "ARKSPSettings", "TaskHistory", task, started.ToString("yyyyMMddhhmmss"))
        Directory.CreateDirectory(folder)
        Dim data As New DataSet()
        data.Tables.Add(history)
        data.WriteXml(Path.Combine(folder, "TaskHistory.xml"))
        ' An empty log path or database name means that none is made for the run.
        If logFile <> "" Then
            Directory.CreateDirectory(Path.GetDirectoryName(logFile))
            File.WriteAllText(logFile, "run log")
        End If
        If database <> "" Then DatabaseUtilities.CreateDatabase2(database)
        ' The parent of the returned folder is the task's history folder, which the cleanup test
        ' expects to be gone.
        Return folder
    End Function

    <Fact>
    Public Sub HistoryOfAFinishedRunShowsInTheGridTaskStatusAndActivityViewAndItsExportAndIsCleanedUp()
        NewTask("Audited", "Site Summary").Dispose()
        Dim folder As String = WriteRun("Audited", Date.Today.AddHours(10), "", "")
        Dim shown As New List(Of String)
        Dim html As String = Path.Combine(root, "activity.html")
        ' The viewer handler records the task name and each report with its status, exports the
        ' view as HTML and closes it, so both viewer paths can be compared line by line.
        handlers(GetType(TaskActivityViewerForm)) = Function(f As Form)
                                                        Dim viewer As TaskActivityViewerForm = CType(f, TaskActivityViewerForm)
                                                        shown.Add(viewer.TaskNameBox.Text & ": " & String.Join(", ", viewer.ReportGrid.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells("Report Name").Value) & " " & CStr(r.Cells("Report Status").Value))))
                                                        viewer.ExportAsHtml2(html)
                                                        viewer.Close()
                                                        Return True
                                                    End Function
        Dim expected As String = "Audited: Site Summary " & TaskActivityViewerForm.CompletedStatus
        Using manager As TaskManagerForm = OpenManager("Audited")
            Assert.Equal({"Completed"}, manager.HistoryGrid.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells("StatusColumn").Value)).ToArray())
            manager.HistoryGrid.Rows(0).Selected = True
            ' The private method opens the activity viewer for the selected history row.
            manager.GetType().GetMethod("ShowActivityViewer2", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(manager, Nothing)
        End Using
        Assert.Equal({expected}, shown.ToArray())
        Dim text As String = File.ReadAllText(html)
        Assert.Contains("Audited", text)
        Assert.Contains("Site Summary", text)
        Assert.Contains(TaskActivityViewerForm.CompletedStatus, text)
        handled.Clear()
        Using status As New TaskStatusForm()
            status.Show()
            Pump()
            ' The Task Status grid lists runs across all tasks; its first cell holds the task
            ' name.
            Assert.Equal({"Audited Completed"}, status.TaskStatusGrid.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells(0).Value) & " " & CStr(r.Cells("StatusColumn").Value)).ToArray())
            status.TaskStatusGrid.Rows(0).Selected = True
            status.GetType().GetMethod("ShowActivityViewer", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(status, Nothing)
        End Using
        ' Opening the viewer from Task Status must record the same line as opening it from the
        ' task manager.
        Assert.Equal({expected, expected}, shown.ToArray())
        ' Clean up history deletes the task's run history, read-only files too.
        File.SetAttributes(Path.Combine(folder, "TaskHistory.xml"), FileAttributes.ReadOnly)
        Using manager As TaskManagerForm = OpenManager("Audited")
            manager.CleanUpHistoryButton.PerformClick()
            Assert.Empty(manager.HistoryGrid.Rows)
        End Using
        ' The task's whole history folder, the run folder's parent, must be gone, not just the
        ' run.
        Assert.False(Directory.Exists(Path.GetDirectoryName(folder)))
        Assert.Contains("History details has been cleaned up completely.", messages)
    End Sub

    ' The SQL Server stand-in, with the server settings in this test's data folder.
    Private Sub UseSqlServer()
        SqlStandIn.EnsureStarted()
        AppCommon.AppDataPath = root
        ' EnsureStarted moved AppDataPath. Resetting it to root and writing the settings again
        ' puts the server settings in this test's own data folder.
        AppCommon.WriteServerSettingsToXml("", Nothing, 1, "127.0.0.1," & SqlStandIn.Port, "SQL Authentication", SqlStandIn.Login, "secret")
    End Sub

    ' Cancel (answered Yes) closes the task editor, New and Edit; Edit then shows the task's own reports.
    <Fact>
    Public Sub CancelClosesTheEditorAndEditAfterACancelledNewShowsTheTasksReports()
        NewTask("Kept", "Site Summary", "List Summary").Dispose()
        ' An editor seen for the first time is cancelled. A later call for the same editor means
        ' it was still open.
        Dim cancelled As New HashSet(Of Form)
        Dim stayedOpen As Integer = 0
        Dim reports As New List(Of String)
        ' Cancel on the first call; an editor still open once the question is answered stayed open, and is hidden.
        handlers(GetType(TaskScheduleForm)) = Function(f As Form)
                                                  Dim editor As TaskScheduleForm = CType(f, TaskScheduleForm)
                                                  If cancelled.Add(f) Then
                                                      ' A New editor starts with an empty name and is
                                                      ' given one before Cancel; its empty grid is
                                                      ' recorded as "".
                                                      If editor.TaskNameTextBox.Text = "" Then editor.TaskNameTextBox.Text = "Dropped"
                                                      reports.Add(String.Join(", ", editor.TaskGrid.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells("ReportName").Value))))
                                                      Later(editor, Sub() editor.CancelTaskButton.PerformClick())
                                                      Return False
                                                  End If
                                                  ' While the cancel question is still showing, the
                                                  ' editor is left alone so that the box can be
                                                  ' answered.
                                                  If Application.OpenForms.Cast(Of Form).Any(Function(o) o.GetType().Name = "MessageBoxForm") Then Return False
                                                  stayedOpen += 1
                                                  editor.Hide()
                                                  Return True
                                              End Function
        Using manager As TaskManagerForm = OpenManager("Kept")
            manager.NewTaskButton.PerformClick()
            manager.EditTaskButton.PerformClick()
        End Using
        Assert.Equal(0, stayedOpen)
        ' New shows an empty grid. Edit shows Kept's two reports in the order they were added,
        ' with nothing left over from New.
        Assert.Equal({"", "Site Summary, List Summary"}, reports.ToArray())
        ' The cancel question is asked once per editor, twice in all.
        Assert.Equal(2, messages.FindAll(Function(m) m = "Are you sure you want to cancel from task dialog?").Count)
    End Sub

    ' Run Now after an Edit and a Copy starts the copy's own run-now job; Run As for the current user stores the new login's profile.
    <Fact>
    Public Sub RunNowAfterEditAndCopyStartsTheCopysRunNowJobAndStoresTheLoginsProfile()
        UseSqlServer()
        NewTask("Origin", "Site Summary").Dispose()
        ' Edit is simply cancelled, so the Copy and Run Now that follow run after an editor has
        ' been opened and closed.
        handlers(GetType(TaskScheduleForm)) = Function(f As Form)
                                                  Later(f, Sub() CType(f, TaskScheduleForm).CancelTaskButton.PerformClick())
                                                  Return True
                                              End Function
        handlers(GetType(CopyTaskForm)) = CopyAs("Origin copy")
        ' The account is the current user's name, which is the case where Run As stores the login
        ' in the credential store.
        handlers(GetType(RunAsForm)) = RunAs(Environment.UserName, "runas-login", "runas-secret")
        Using manager As TaskManagerForm = OpenManager("Origin")
            manager.EditTaskButton.PerformClick()
            manager.CopyTaskButton.PerformClick()
            manager.TasksTree.SelectedNode = manager.TasksTree.Nodes.Cast(Of TreeNode).First(Function(n) n.Text = "Origin copy")
            Pump()
            manager.RunNowButton.PerformClick()
        End Using
        Assert.DoesNotContain(messages, Function(m) m.Contains("does not exist"))
        Assert.NotEqual("Never", CStr(Job("Origin copy-ARKSP-RUNNOW").LastRunTime))
        Assert.Equal("runas-secret", CredentialStore.GetCredentials("runas-login").Password)
        ' The stored credential outlives the test, so it is deleted here.
        StoredCredential.Delete("runas-login", StoredCredentialType.Generic)
    End Sub

    ' Removing a run from the history (task manager, Task Status, Remove All) deletes its history folder, database and log folder, and no other run's.
    <Fact>
    Public Sub RemovingARunDeletesItsHistoryDatabaseAndLogAndLeavesTheOthers()
        UseSqlServer()
        NewTask("Pruned", "Site Summary").Dispose()
        Dim folders As New List(Of String)
        For i As Integer = 0 To 2
            ' Runs 0 to 2 start at 9, 10 and 11 o'clock today, each with its own database and log
            ' folder.
            folders.Add(WriteRun("Pruned", Date.Today.AddHours(9 + i), "PrunedRun" & i, Path.Combine(root, "PowerReports", "Pruned", CStr(i), "log.txt")))
        Next
        ' gone(i) is true only when run i's history folder, database and log folder have all been
        ' removed.
        Dim gone = Function(i As Integer) Not Directory.Exists(folders(i)) AndAlso Not DatabaseUtilities.DoesDatabaseExist("PrunedRun" & i) AndAlso Not Directory.Exists(Path.Combine(root, "PowerReports", "Pruned", CStr(i)))
        Using manager As TaskManagerForm = OpenManager("Pruned")
            ' The selection is cleared first so that Remove acts on exactly one row.
            manager.HistoryGrid.ClearSelection()
            ' The 9 o'clock row is run 0.
            manager.HistoryGrid.Rows.Cast(Of DataGridViewRow).First(Function(r) CDate(r.Cells("StartTimeColumn").Value).Hour = 9).Selected = True
            ' The button that shows "Delete" in the history.
            manager.RemoveButton.PerformClick()
            Assert.Equal(2, manager.HistoryGrid.RowCount)
        End Using
        Assert.True(gone(0))
        Using status As New TaskStatusForm()
            status.Show()
            Pump()
            status.TaskStatusGrid.ClearSelection()
            ' The 10 o'clock row is run 1. This Remove goes through the Task Status form instead
            ' of the task manager.
            status.TaskStatusGrid.Rows.Cast(Of DataGridViewRow).First(Function(r) CDate(r.Cells("StartTimeColumn").Value).Hour = 10).Selected = True
            status.RemoveButton.PerformClick()
            Assert.Equal(1, status.TaskStatusGrid.RowCount)
            Assert.True(gone(1))
            ' Run 2 must still have its history folder, database and log after the other two runs
            ' are removed.
            Assert.True(Directory.Exists(folders(2)) AndAlso DatabaseUtilities.DoesDatabaseExist("PrunedRun2") AndAlso File.Exists(Path.Combine(root, "PowerReports", "Pruned", "2", "log.txt")))
            status.RemoveAllButton.PerformClick()
            Assert.Equal(0, status.TaskStatusGrid.RowCount)
        End Using
        Assert.True(gone(2))
    End Sub

    ' The newest run comes first, by its time and not by the text of its time.
    <Fact>
    Public Sub HistoryListsTheNewestRunFirstAcrossAYearsEnd()
        NewTask("Yearly", "Site Summary").Dispose()
        ' A text sort that begins with the month would put 12/31/2025 ahead of 01/01/2026, so the
        ' first row being from 2026 shows that the sort uses the date.
        WriteRun("Yearly", New Date(2025, 12, 31, 10, 0, 0), "", "")
        WriteRun("Yearly", New Date(2026, 1, 1, 10, 0, 0), "", "")
        Using manager As TaskManagerForm = OpenManager("Yearly")
            Assert.Equal(2026, CDate(manager.HistoryGrid.Rows(0).Cells("StartTimeColumn").Value).Year)
        End Using
    End Sub

    ' The actions pane that the task manager hides is shown again from the main window.
    <Fact>
    Public Sub ActionsPaneHiddenInTheTaskManagerIsShownAgainFromTheMainWindow()
        ' My.Forms is a non-public shared property of the dialogs assembly, so reflection is used
        ' to reach its default form instances.
        Dim my = GetType(MainForm2).Assembly.GetType("ReportDialogs.My.MyProject")
        Dim forms = my.GetProperty("Forms", BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing)
        Dim main = CType(forms.GetType().GetProperty("MainForm2").GetValue(forms), MainForm2)
        ' This is the default TaskRunState instance, the one the main window's menu handler works
        ' on, so the toggle reaches the same form.
        Using manager = CType(forms.GetType().GetProperty("TaskRunState").GetValue(forms), TaskManagerForm)
            manager.Show()
            Pump()
            manager.CloseButton.PerformClick()
            Assert.False(manager.ActionsPanel.Visible)
            Assert.True(main.ShowActionsPaneStripItem.Enabled)
            ' The private click handler is invoked directly with the main window as sender.
            GetType(MainForm2).GetMethod("ShowActionsPane_Click", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(main, {main, EventArgs.Empty})
            Assert.True(manager.ActionsPanel.Visible)
            Assert.False(main.ShowActionsPaneStripItem.Enabled)
        End Using
    End Sub

    ' Edit in the task editor opens the Reports Wizard on the selected report and puts the edited report in its place.
    <Fact>
    Public Sub EditReplacesTheSelectedReportWithTheEditedOne()
        ' The editor is driven on its own, without NewTask, and never pressed OK, so no task is
        ' saved.
        Using editor As New TaskScheduleForm("New Task", "")
            editor.Show()
            Pump()
            handlers(GetType(ArsCriteriaProperties)) = Function(f As Form)
                                                           ReportManager.CurrentReport = Report("Site Summary", "http://localhost")
                                                           f.DialogResult = DialogResult.OK
                                                           Return True
                                                       End Function
            editor.AddButton.PerformClick()
            Dim edited As String = ""
            ' The handler records which report Edit opened, then swaps in a copy of it with a
            ' different URL.
            handlers(GetType(ReportPropertiesDialog)) = Function(f As Form)
                                                            edited = ReportManager.CurrentReport.ReportPath
                                                            ReportManager.CurrentReport = Report("Site Summary", "http://edited")
                                                            f.DialogResult = DialogResult.OK
                                                            Return True
                                                        End Function
            editor.TaskGrid.Rows(0).Selected = True
            ' PerformClick does nothing on a disabled button, so the button is enabled directly
            ' whatever the selection did.
            editor.EditButton.Enabled = True
            editor.EditButton.PerformClick()
            Assert.Equal("Site Summary", edited)
            Dim cells As String() = editor.TaskGrid.Rows.Cast(Of DataGridViewRow).SelectMany(Function(r) r.Cells.Cast(Of DataGridViewCell)).Select(Function(c) CStr(c.Value)).ToArray()
            Assert.Contains("http://edited", cells)
            Assert.DoesNotContain("http://localhost", cells)
            ' Exactly one "Site Summary" cell shows that the edited report replaced the old one
            ' instead of being added next to it.
            Assert.Equal(1, cells.Count(Function(c) c = "Site Summary"))
        End Using
    End Sub

    ' View Report Settings shows the selected report's summary.
    <Fact>
    Public Sub ViewReportSettingsShowsTheSelectedReport()
        Using editor As TaskScheduleForm = NewTask("Viewed", "Site Summary")
            Dim summary As New List(Of String)
            handlers(GetType(TaskReportForm)) = Function(f As Form)
                                                    Dim grids As New List(Of DataGridView)
                                                    ' The walk recurses through every child control, so
                                                    ' grids at any depth are collected.
                                                    Dim walk As Action(Of Control) = Sub(c)
                                                                                         If TypeOf c Is DataGridView Then grids.Add(CType(c, DataGridView))
                                                                                         For Each child As Control In c.Controls
                                                                                             walk(child)
                                                                                         Next
                                                                                     End Sub
                                                    walk(f)
                                                    ' Every cell of every grid is flattened into one
                                                    ' list of strings, and the report's name and URL are
                                                    ' checked in that list.
                                                    summary.AddRange(grids.SelectMany(Function(g) g.Rows.Cast(Of DataGridViewRow)).SelectMany(Function(r) r.Cells.Cast(Of DataGridViewCell)).Select(Function(c) CStr(c.Value)))
                                                    f.Close()
                                                    Return True
                                                End Function
            editor.TaskGrid.Rows(0).Selected = True
            editor.ViewReportButton.Enabled = True
            editor.ViewReportButton.PerformClick()
            Assert.Contains("Site Summary", summary)
            Assert.Contains("http://localhost", summary)
        End Using
    End Sub
End Class
