Imports System.Data
Imports System.Reflection
Imports AdminReport
Imports CleanupWizard

''' <summary>
''' Runs the clean-up wizard (002) as its user does: Next to the options, the options ticked,
''' Next, Finish, and waits until the worker has closed the form. The data root holds the
''' ServerSettings.xml that 007 wrote for the SQL Server stand-in, the task list, settings files,
''' Log/Export/PowerReports; the scheduler holds the two tasks and one job of another program.
''' </summary>
Public Class CleanupWizardTests
    Implements IDisposable

    ''' <summary>
    ''' Two separate temporary roots are used. _data becomes the configuration path holding settings
    ''' and output folders; _common becomes the shared app-data folder and also the scheduler's job
    ''' folder.
    ''' </summary>
    Private ReadOnly _data As String = Path.Combine(Path.GetTempPath(), "cleanup-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly _common As String = Path.Combine(Path.GetTempPath(), "cleanup-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly _otherDatabase As String = "ARKSPData-" & Guid.NewGuid().ToString("N")
    Private ReadOnly _settings As String = Path.Combine(_data, "ARKSPSettings")
    ''' <summary>
    ''' The variable's prior value is kept so Dispose can restore it for the other tests in the
    ''' process.
    ''' </summary>
    Private ReadOnly _schedulerFolder As String = Environment.GetEnvironmentVariable("ARKSP_SCHEDULER_DIR")

    Public Sub New()
        Dim server As String = SqlStandIn.EnsureStarted()
        ' The wizard ends in the Desktop folder, which Windows always has.
        Directory.CreateDirectory(Environment.GetFolderPath(Environment.SpecialFolder.Desktop))
        Directory.CreateDirectory(_settings)
        ' The copied server settings let the wizard reach the same databases the tests create and
        ' check. The last test deletes this copy to cut that link.
        File.Copy(Path.Combine(server, "ARKSPSettings", "ServerSettings.xml"), Path.Combine(_settings, "ServerSettings.xml"))
        Dim tasks As New DataTable("TaskProperties")
        ' Each row's values fill the columns AddTaskScheduleColumns adds, in order. The first
        ' value is the task name, and two of the three scheduler jobs below share these names.
        ReportTableManager.AddTaskScheduleColumns(tasks)
        tasks.Rows.Add("Weekly sites", Now, Now, "", "admin")
        tasks.Rows.Add("Daily lists", Now, Now, "", "admin")
        tasks.WriteXml(Path.Combine(_settings, "TaskProperties.xml"))
        For Each name As String In {"ReportSettings.xml", "IISLogFilesDirectory.xml", "ApplicationLaunchSettings.xml"}
            ' A bare empty DataSet is enough because the tests only check whether each file
            ' survives.
            File.WriteAllText(Path.Combine(_settings, name), "<NewDataSet />")
        Next
        For Each folder As String In {"Log", "Export", "PowerReports"}
            Directory.CreateDirectory(Path.Combine(_data, folder))
            File.WriteAllText(Path.Combine(_data, folder, "a.txt"), "x")
        Next
        Directory.CreateDirectory(_common)
        File.WriteAllText(Path.Combine(_common, "ARKSP2007Configuration.xml"), "<ReportWriter />")
        ' SharedState points the wizard at the temporary folders instead of the real ones.
        Global.[Shared].SharedState.ConfigurationPath = _data
        Global.[Shared].SharedState.AppDataFolder = _common

        ' The variable is set before the scheduler object is created, so the jobs are saved under
        ' _common. The third job matches no task and must survive every run.
        Environment.SetEnvironmentVariable("ARKSP_SCHEDULER_DIR", _common)
        Dim scheduler As Object = CreateObject("VSSSCHEDULEMGR.JobScheduler")
        For Each job As String In {"Weekly sites", "Daily lists", "Other program"}
            scheduler.AddTask(job)
            scheduler.SaveTask()
        Next
        ' "ARKSP" is the database that clean-up drops. The GUID-named report database is dropped
        ' only when uninstall is ticked.
        DatabaseUtilities.CreateDatabase2("ARKSP")
        DatabaseUtilities.CreateDatabase2(_otherDatabase)
        ' The flag lives on the process-wide application object, so it is reset in case an earlier
        ' test set it.
        UninstallRequested = False
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Environment.SetEnvironmentVariable("ARKSP_SCHEDULER_DIR", _schedulerFolder)
        For Each folder As String In {_data, _common}
            If Directory.Exists(folder) Then Directory.Delete(folder, True)
        Next
    End Sub

    Private Property UninstallRequested As Boolean
        Get
            ' The private _uninstallRequested field is read by reflection. This lets a test see
            ' that the wizard asked for an uninstall without one actually running.
            Return CBool(MyApplication.GetType().GetField("_uninstallRequested", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(MyApplication))
        End Get
        Set(ByVal value As Boolean)
            MyApplication.GetType().GetField("_uninstallRequested", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(MyApplication, value)
        End Set
    End Property

    Private ReadOnly Property MyApplication As Object
        Get
            ' The static, non-public Application property of My.MyProject in the wizard's assembly
            ' returns the application object that owns the field.
            Return GetType(UninstallWizardForm).Assembly.GetType("My.MyProject").GetProperty("Application", BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing)
        End Get
    End Property

    Private Function ScheduledJobs() As String()
        Dim status As Object = Nothing
        ' GetTasks fills status by reference and returns the saved job file names, for example
        ' "Other program.job".
        Return CType(CreateObject("VSSSCHEDULEMGR.JobScheduler").GetTasks(status), String())
    End Function

    ''' <summary>Walks the wizard with the given option boxes ticked and waits for it to close.</summary>
    Private Sub RunWizard(ByVal ParamArray options() As String)
        Dim form As New UninstallWizardForm()
        form.Show()
        ' The first control with the name is taken and cast, so a missing name fails with an
        ' exception.
        Dim click = Sub(name As String) CType(form.Controls.Find(name, True)(0), Button).PerformClick()
        ' The first Next leads to the options page. The boxes are ticked there, and the second
        ' Next followed by Finish starts the worker.
        click("NextButton")
        For Each name As String In options
            CType(form.Controls.Find(name, True)(0), CheckBox).Checked = True
        Next
        click("NextButton")
        click("FinishButton")
        ' DoEvents pumps messages so the form closing from the worker is processed on this thread.
        ' The short sleep stops the loop from spinning; after 60 seconds the assert reports the
        ' hang.
        Dim deadline As Date = Now.AddSeconds(60)
        While form.Visible AndAlso Now < deadline
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
        Assert.False(form.Visible, "the wizard did not close after the clean-up")
    End Sub

    <Fact>
    Public Sub CleanupRemovesTasksFilesAndTheSharedDatabaseAndKeepsTheRest()
        RunWizard("CleanupCheckBox")

        ' Clean-up removes only the jobs named in TaskProperties.xml.
        Assert.Equal({"Other program.job"}, ScheduledJobs())
        Assert.False(Directory.Exists(Path.Combine(_data, "Log")))
        Assert.False(Directory.Exists(Path.Combine(_data, "PowerReports")))
        ' Without the export option, the Export folder and its file are kept.
        Assert.True(File.Exists(Path.Combine(_data, "Export", "a.txt")))
        ' Of the five settings files, clean-up deletes TaskProperties.xml and ReportSettings.xml
        ' and keeps these three. Sorting makes the comparison independent of file-system order.
        Assert.Equal({"ApplicationLaunchSettings.xml", "IISLogFilesDirectory.xml", "ServerSettings.xml"}, Directory.GetFiles(_settings).Select(Function(f) Path.GetFileName(f)).OrderBy(Function(f) f).ToArray())
        Assert.False(File.Exists(Path.Combine(_common, "ARKSP2007Configuration.xml")))
        Assert.False(DatabaseUtilities.DoesDatabaseExist("ARKSP"))
        ' Clean-up drops only the shared database, not the report databases.
        Assert.True(DatabaseUtilities.DoesDatabaseExist(_otherDatabase))
        Assert.False(UninstallRequested)
    End Sub

    <Fact>
    Public Sub AllOptionsRemoveEverythingAndAskForTheUninstall()
        RunWizard("ExportCheckBox", "CleanupCheckBox", "UninstallCheckBox")

        ' Adding the export option removes the whole data root, Export folder included.
        Assert.False(Directory.Exists(_data))
        Assert.Equal({"Other program.job"}, ScheduledJobs())
        Assert.False(DatabaseUtilities.DoesDatabaseExist("ARKSP"))
        ' The uninstall option also drops the report databases.
        Assert.False(DatabaseUtilities.DoesDatabaseExist(_otherDatabase))
        Assert.True(UninstallRequested)
    End Sub

    <Fact>
    Public Sub UninstallAloneDropsEveryDatabaseAndLeavesFilesAndTasks()
        RunWizard("UninstallCheckBox")

        Assert.False(DatabaseUtilities.DoesDatabaseExist("ARKSP"))
        Assert.False(DatabaseUtilities.DoesDatabaseExist(_otherDatabase))
        ' Uninstall alone leaves all three jobs, the task list and the output folders in place.
        Assert.Equal(3, ScheduledJobs().Length)
        Assert.True(File.Exists(Path.Combine(_settings, "TaskProperties.xml")))
        Assert.True(Directory.Exists(Path.Combine(_data, "Log")))
        Assert.True(UninstallRequested)
    End Sub

    <Fact>
    Public Sub WithoutServerSettingsTheFilesGoAndTheDatabasesStay()
        ' Without server settings the wizard has no database to reach. The files and jobs are
        ' still removed, but ARKSP survives.
        File.Delete(Path.Combine(_settings, "ServerSettings.xml"))
        RunWizard("CleanupCheckBox")

        Assert.Equal({"Other program.job"}, ScheduledJobs())
        Assert.False(File.Exists(Path.Combine(_settings, "TaskProperties.xml")))
        Assert.True(DatabaseUtilities.DoesDatabaseExist("ARKSP"))
    End Sub

End Class
