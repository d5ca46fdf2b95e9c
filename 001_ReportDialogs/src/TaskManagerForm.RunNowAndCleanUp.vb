' Handles the task manager's history cleanup, immediate runs and history-grid interaction, along
' with splitter layout and menu state. Run Now first checks whether the current task is running.
' It then removes an idle run-now job named with RunNowSuffix and builds a one-off schedule
' through a hidden TaskScheduleForm after the RunAsForm dialog. Finally it starts that job through
' a late-bound JobScheduler COM object. History cleanup deletes the task's PowerReports folder and
' the whole TaskHistoryPath tree, then reloads the selected task. Grid events enable
' TaskActivityViewButton and the activity viewer based on the row's StatusColumn text, and many
' caught exceptions are written to ErrorLog instead of being raised.
Imports System.IO
Imports Pelvera.Office.Application.Logging

Partial Public Class TaskManagerForm
    Inherits System.Windows.Forms.Form



#Region " Delete All the Session Folders "
    ''' <summary>
    ''' Asks for confirmation with No as the default button, and only a Yes answer touches the disk.
    ''' The order of deletion matters: the task's PowerReports folder goes first. Then folder
    ''' attributes under TaskHistoryPath are reset, because the recursive Directory.Delete throws on
    ''' read-only entries, and only then is the whole history tree removed.
    ''' </summary>
    Private Sub OnCleanupHistoryClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles CleanUpHistoryButton.Click
        ' Auto refresh is switched off before the dialog appears and is not switched back on
        ' anywhere in this method.
        AppGlobals.AppState.AutoRefreshEnabled = False
        Dim bCleanUp As Boolean
        If MessageBox.Show("Are you sure you want to clean up the history details?", _
        AppGlobals.AppInfo.ProductTitle, MessageBoxButtons.YesNo, MessageBoxIcon.Question, _
        MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
            Try
                If Directory.Exists(TaskHistoryPath) Then
                    DeleteTaskFolders(AppGlobals.AppInfo.CurrentTaskName)
                    AppGlobals.AppInfo.ResetFolderAttributes(TaskHistoryPath)

                    Directory.Delete(TaskHistoryPath, True)
                    ' The success message depends on this flag, so a missing history folder
                    ' reloads the task without showing any message.
                    bCleanUp = True
                End If

                ' Reselecting the current tree node reloads its details, so the history grid no
                ' longer lists the deleted runs.
                If TasksTree.Nodes.Count > 0 Then
                    SelectTask(TasksTree.SelectedNode.Text)
                End If
                If bCleanUp Then
                    MsgBox("History details has been cleaned up completely.", MsgBoxStyle.Information, AppGlobals.AppInfo.ProductTitle)
                End If
            Catch ex As Exception
                ' Any failure, including one partway through the delete, is only logged, and the
                ' user sees no message.
                ErrorLog.ActiveErrorLogWriter.WriteToLog("Task Manager", "CleanupHistoryButton_Click()", ex.Message)
            End Try
        End If
    End Sub

#End Region
    ''' <summary>
    ''' Merges every run's TaskHistory.xml under TaskHistoryPath into one DataSet. It then removes
    ''' the selected rows from the resulting TaskHistory table and drops each named database that
    ''' DatabaseHelper reports as existing. Rows are removed only from the in-memory table; nothing
    ''' is written back to the XML files.
    ''' </summary>
    Private Sub ClearHistoryData()
        Try
            If Not String.IsNullOrEmpty(TaskHistoryPath) Then

                Dim XMLDataSet As New DataSet
                Dim XMLDocTable As New DataTable("TaskHistory")
                Dim dbname As String = ""

                ' Each immediate subfolder holds one run, and folders without a TaskHistory.xml
                ' are skipped.
                For Each sd As String In Directory.GetDirectories(TaskHistoryPath)
                    Dim taskHistoryPath As String
                    taskHistoryPath = Path.Combine(sd, "TaskHistory.xml")
                    ' Each run's rows are added to the same table, so every run is cleared.
                    If File.Exists(taskHistoryPath) Then XMLDataSet.ReadXml(taskHistoryPath)

                Next

                AppPaths.DataTableSchemas.CreateTaskHistorySchema(XMLDocTable)


                ' Replaces the schema-prepared table with the table ReadXml built from the files.
                ' The result is Nothing when no file was read, and the next check handles that
                ' case.
                XMLDocTable = XMLDataSet.Tables("TaskHistory")

                If XMLDocTable IsNot Nothing Then
                    Dim taskname As String = ""

                    ' Select returns an array rather than a live view, so rows can be removed from
                    ' the table inside this loop without breaking the enumeration.
                    For Each Rec As DataRow In XMLDocTable.Select(taskname)
                        If Not IsDBNull(Rec("Database Name")) Then
                            dbname = Rec("Database Name")
                        End If

                        XMLDocTable.Rows.Remove(Rec)
                        If dbname <> "" Then
                            ' AndAlso makes DropDatabase run only for a database that
                            ' DatabaseExists reports present, and only a successful drop is
                            ' logged.
                            If AppPaths.DatabaseHelper.DatabaseExists(dbname, False, "") AndAlso AppPaths.DatabaseHelper.DropDatabase(dbname, False, "") Then
                                ErrorLog.ActiveErrorLogWriter.WriteToLog("Data", "Zap()", "Database " & dbname & " deleted ")
                            End If
                        End If
                    Next
                End If
            Else
                ErrorLog.ActiveErrorLogWriter.WriteToLog("Data", "Zap()", "TaskHistory.xml file is not available.")
            End If
        Catch e As Exception
            ' Any failure here is logged with the same text as the empty-path case, so the
            ' exception's own message is not recorded. One example is GetDirectories throwing
            ' because TaskHistoryPath does not exist.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Data", "Zap()", "TaskHistory.xml file is not available.")
        End Try


    End Sub

    ''' <summary>
    ''' IsTaskRunning is consulted twice. The False form gates the whole run. Once a run-now job
    ''' exists, the True form decides whether that job is busy or can be deleted and recreated.
    ''' bCreated starts True, so a new job is created when no run-now job exists; it turns False
    ''' only when the existing run-now job is reported running.
    ''' </summary>
    Private Sub OnRunNowClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles RunNowButton.Click
        Dim bCreated As Boolean = True
        AppGlobals.AppState.AutoRefreshEnabled = False
        If IsTaskRunning(False) = False Then
            If TaskScheduleForm.JobExists(AppGlobals.AppInfo.CurrentTaskName & RunNowSuffix) = True Then
                If IsTaskRunning(True) = True Then
                    MsgBox("Task is already running.", MsgBoxStyle.Information, "ARKSP")
                    bCreated = False
                Else
                    If DeleteTask2(AppGlobals.AppInfo.CurrentTaskName & RunNowSuffix, True) Then bCreated = True
                End If
            End If
            If bCreated Then
                If CreateTemporaryTask2() = True Then
                    ' The job started is the temporary one whose name ends in RunNowSuffix, not
                    ' the task's regular schedule.
                    _isHistoryVisible = True
                    RunTaskByName(AppGlobals.AppInfo.CurrentTaskName & RunNowSuffix, _isHistoryVisible)
                End If
            End If
        Else
            MsgBox("Task is already running.", MsgBoxStyle.Information, "ARKSP")
        End If
    End Sub
#Region "   History Grid Events   "

    Private Sub OnHistoryGridCellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles HistoryGrid.CellClick

        ' Clicking a header gives a RowIndex of -1, which makes the grid lookup throw.
        ' UpdateRunButtonState swallows that exception and leaves the button unchanged.
        UpdateRunButtonState(e.RowIndex)
    End Sub

    Private Sub OnHistoryCellContentClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles HistoryGrid.CellContentClick
        Try
            If e.RowIndex >= 0 Then
                ' Column 3 holds the path of the run's error log. The text is trimmed, so a blank
                ' cell opens nothing, and a cell with no value throws on ToString and is logged.
                If e.ColumnIndex = 3 Then

                    Dim txt As String = Trim(HistoryGrid(e.ColumnIndex, e.RowIndex).Value.ToString())
                    If txt.Length > 0 Then
                        OpenErrorLog(txt)
                    End If

                End If
            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskManager", "HistoryGrid_CellContentClick()", ex.Message)
        End Try
    End Sub

#End Region
#Region "   Create Temporary Task  "


    ''' <summary>
    ''' Builds a one-off schedule for the current task without showing TaskScheduleForm. The
    ''' RunAsForm dialog collects the account, the hidden form's controls are filled in as a user
    ''' would fill them, and CreateSchedule2(True) registers the schedule. Returns False when the
    ''' dialog is cancelled or anything throws, and the Finally block disposes both forms.
    ''' </summary>
    Private Function CreateTemporaryTask2() As Boolean
        Dim res As Boolean = False



        Dim t As New TaskScheduleForm("", "")
        Dim odt As New RunAsForm(_runAsAccount)
        Try
            If _isSchedulerAvailable Then
                ' When the scheduler is available, the schedule properties are reloaded first. A
                ' false _hasUserPermission only produces a warning, and the run-as dialog still
                ' opens afterwards.
                RetrieveScheduleProperties(False)
                If Not _hasUserPermission Then
                    MsgBox("Unable to run the task with specified user due to insufficient permission. Ensure the specified user is valid.", MsgBoxStyle.Exclamation, AppGlobals.AppInfo.ProductTitle)
                End If
            End If
            If odt.ShowDialog() = DialogResult.OK Then
                AppGlobals.AppInfo.InitializeTaskGrid(t.TaskGrid)
                t.RunAsTextBox.Text = odt.SharePointUserName
                t.TaskNameTextBox.Text = AppGlobals.AppInfo.CurrentTaskName
                t.RunAsCredentials.Password = odt.SharePointPassword
                ' The frequency is set to Once and the start picker to the current time, so the
                ' schedule describes a single run starting now.
                t.FrequencyComboBox.Text = "Once"
                t.FrequencyComboBox.SelectedIndex = 3
                t.StartDatePicker.Value = Now
                res = t.CreateSchedule2(True)
            End If
        Catch ex As Exception
            res = False
            ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskManager", "CreateTemporaryTask() - " & AppGlobals.AppInfo.CurrentTaskName, ex.Message)
        Finally
            t.Dispose()
            t = Nothing
            odt.Dispose()
        End Try


        Return res
    End Function

#End Region

    ''' <summary>
    ''' Disables TaskActivityViewButton only when the row's StatusColumn shows the
    ''' evaluation-expired message; any other status enables it. A bad row index or a missing column
    ''' throws, and the empty Catch leaves the button as it was.
    ''' </summary>
    Private Sub UpdateRunButtonState(ByVal rowIndex As Integer)
        Try
            If HistoryGrid("StatusColumn", rowIndex).Value = "Evaluation period expired." Then
                TaskActivityViewButton.Enabled = False
            Else
                TaskActivityViewButton.Enabled = True
            End If
        Catch ex As Exception
        End Try
    End Sub
#Region "Delete Session Folder "

    ''' <summary>
    ''' Deletes the PowerReports folder of the task.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub DeleteTaskFolders(ByVal taskName As String)
        Dim opFolder As String
        Dim stFiles1() As String = Nothing
        Dim stFiles2() As String = Nothing

        Try
            ' An empty taskName would make this the PowerReports folder itself, so it is left alone.
            opFolder = AppPaths.AppPaths.DataFolder & "\PowerReports\" & taskName
            ' Deletes the task's folder with everything inside it. A folder that does not exist is
            ' not treated as an error.
            If taskName <> "" AndAlso Directory.Exists(opFolder) Then
                Directory.Delete(opFolder, True)
            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskManager", "DeleteAllTaskFolders()", ex.Message)
        End Try


        If Not stFiles1 Is Nothing Then stFiles1 = Nothing
        If Not stFiles2 Is Nothing Then stFiles2 = Nothing
    End Sub
#End Region


    ''' <summary>
    ''' On Error Resume Next makes any error here be ignored. The result of RunTaskNow2 is not
    ''' returned to the caller, and an empty name does nothing.
    ''' </summary>
    Private Sub RunTaskByName(ByVal taskName As String, Optional ByVal isRunNow As Boolean = False)
        Dim bres As Boolean
        On Error Resume Next
        If taskName <> "" Then
            bres = RunTaskNow2(taskName)
        End If

    End Sub

    ''' <summary>
    ''' Creates the JobScheduler COM object late-bound by ProgID, so each member call is resolved at
    ''' run time. A component that is not registered ends up in the Catch block. A job already
    ''' reported RUNNING is not restarted; otherwise the result of StartTask is returned. Errors are
    ''' shown to the user and logged with the task name.
    ''' </summary>
    Private Function RunTaskNow2(ByVal taskName As String) As Boolean
        Dim res As Object = Nothing
        Dim Result As Boolean = False
        Dim MgrVssScheduleMgr As Object
        Dim xStatus As String
        Try
            MgrVssScheduleMgr = CreateObject("VSSSCHEDULEMGR.JobScheduler")
            MgrVssScheduleMgr.ScheduleHandle = "VSSSCHEDULEMGRLIB_1286"

            res = MgrVssScheduleMgr.job(taskName)
            ' Strips the scheduler's status prefix. For example, SCHED_S_TASK_RUNNING becomes
            ' RUNNING and triggers the warning, while SCHED_S_TASK_READY becomes READY and goes on
            ' to StartTask.
            xStatus = res.Status.ToString.Replace("SCHED_S_TASK_", "").Trim()
            If xStatus = "RUNNING" Then
                MessageBox.Show("The task '" & taskName & "' is already running.", AppGlobals.AppInfo.ProductTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Else
                Result = MgrVssScheduleMgr.StartTask(taskName)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, AppPaths.AppPaths.GetAppIdentity().Title, MessageBoxButtons.OK, MessageBoxIcon.Information)
            ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskManager", "RunTaskNow()", ex.Message, taskName)


        End Try


        res = Nothing
        MgrVssScheduleMgr = Nothing

        Return Result
    End Function


    ''' <summary>
    ''' The run's history file is found by its start time, as the history grid finds it. Both times
    ''' are written in the sortable form for the filter's date literals. A blank end time falls back
    ''' to LastRun. Text that does not parse as a date throws, is logged, and returns False.
    ''' </summary>
    Private Function IsTaskActivityDetailsAvailable2(ByVal startTime As String, ByVal endTime As String) As Boolean
        Dim ds As DataSet = New DataSet()
        Dim TempTableHistory As DataTable = New DataTable("TaskHistory")
        Dim Res As Boolean = False
        Try
            ' Converting the text implicitly uses the current culture, so startTime must be a date
            ' string that culture can parse.
            Dim parsedTime As Date = startTime
            Dim historyFile As String = TaskHistoryPath & "\" & parsedTime.ToString("yyyyMMddhhmmss") & "\TaskHistory.xml"
            startTime = parsedTime.ToString("s")
            If Trim(endTime) = "" Then
                parsedTime = LastRun
            Else
                parsedTime = endTime
            End If
            endTime = parsedTime.ToString("s")
            ' The table is added to the DataSet before ReadXml, so the file's TaskHistory rows
            ' load into this pre-shaped table instead of one inferred from the file.
            ds.Tables.Add(TempTableHistory)
            If File.Exists(historyFile) Then
                AppPaths.DataTableSchemas.CreateTaskHistorySchema(TempTableHistory)
                ds.ReadXml(historyFile)
                TempTableHistory = ds.Tables("TaskHistory")
                ' Single quotes in the task name are doubled, so Q1's report becomes Q1''s report
                ' inside the filter literal. Dates sit between # signs as DataTable filter syntax
                ' requires. A row counts only when its Report Name is set, and the first such row
                ' ends the search.
                For Each Rec As DataRow In TempTableHistory.Select("[Task Name] = '" & Replace(AppGlobals.AppInfo.CurrentTaskName, "'", "''") & "' AND [Start Time] = #" & startTime & "# AND [End Time] = #" & endTime & "#")
                    If Not IsDBNull(Rec("Report Name")) Then
                        Res = True
                        Exit For
                    End If
                Next

            End If


        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskManager", "IsTaskActivityDetailsAvailable()", ex.Message)
        Finally
            ds = Nothing
            TempTableHistory = Nothing
        End Try

        Return Res
    End Function

    ''' <summary>
    ''' Returns True only when both texts exactly equal the dates written in 24-hour yyyyMMddHHmmss
    ''' form. For example, a start at 14:05:09 must end in 140509 in startText, not 020509.
    ''' </summary>
    Private Function IsRespectiveRecord3(ByVal startText As String, ByVal endText As String, ByVal startDate As Date, ByVal endDate As Date) As Boolean
        Dim DateFrom As String
        Dim DateTo As String
        Dim res As Boolean = False
        Try
            DateFrom = startDate.ToString("yyyyMMddHHmmss")
            DateTo = endDate.ToString("yyyyMMddHHmmss")
            If startText = DateFrom And endText = DateTo Then
                res = True
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskManager", "IsRespectiveRecord()", ex.Message)
        End Try
        Return res
    End Function

    ''' <summary>
    ''' Title	: Open Log File
    ''' Summary	: Used to Open the log file.
    ''' </summary>
    ''' <param name="logFileName">path of the log file</param>
    ''' <remarks></remarks>
    Private Sub OpenErrorLog(ByVal logFileName As String)
        ' Process.Start with a file path opens the file in the program associated with its
        ' extension. A missing file produces a message box instead of an exception.
        If File.Exists(logFileName) Then

            Try
                Process.Start(logFileName)

            Catch ex As Exception
                MessageBox.Show(ex.Message, "Task Activity View - '" & logFileName & "'", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
        Else
            MessageBox.Show("Unable to find the error log file. It may edited or deleted by the user.", "Task History", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End If
    End Sub

    ''' <summary>
    ''' Runs on a cell double-click. It acts on the first selected row rather than on the row in e,
    ''' and opens the activity viewer unless that row shows the evaluation-expired status.
    ''' </summary>
    Private Sub OnGridSelectionChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles HistoryGrid.CellDoubleClick

        If HistoryGrid.SelectedRows.Count > 0 Then
            If HistoryGrid.SelectedRows(0).Index >= 0 Then
                If Not CType(HistoryGrid.SelectedRows(0).Cells("StatusColumn").Value, String) = "Evaluation period expired." Then
                    ShowActivityViewer2()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Any added row re-enables TaskActivityViewButton and records that the history has rows.
    ''' </summary>
    Private Sub OnHistoryRowsAdded(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowsAddedEventArgs) Handles HistoryGrid.RowsAdded
        Dim RowOrCount As Integer
        If TaskActivityViewButton.Enabled = False Then
            TaskActivityViewButton.Enabled = True
        End If
        RowOrCount = 0
        _historyHasRows = True
    End Sub

    ''' <summary>
    ''' Fires on every row state change, selection included. The selected row's column 3 text is
    ''' recoloured, and the button state is refreshed only when the row's first cell has text.
    ''' </summary>
    Private Sub OnRowStateChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowStateChangedEventArgs) Handles HistoryGrid.RowStateChanged
        If HistoryGrid.SelectedRows.Count > 0 Then

            If HistoryGrid.SelectedRows(0).Index >= 0 Then
                HistoryGrid.SelectedRows(0).Cells(3).Style.ForeColor = Color.AliceBlue

                If CType(HistoryGrid.SelectedRows(0).Cells(0).Value, String) <> "" Then
                    UpdateRunButtonState(HistoryGrid.SelectedRows(0).Index)
                End If
            End If
        End If
    End Sub

#Region "   Splitcontainer  "

    Private Sub OnTopSplitterMoved(ByVal sender As Object, ByVal e As System.Windows.Forms.SplitterEventArgs) Handles VSplitter2.SplitterMoved

        ' Grids sit 3 pixels below their header panels. For example, Panel2 height 400 with
        ' HistoryPanel height 30 gives the history grid a height of 367.
        HistoryGrid.Top = HistoryPanel.Bottom + 3
        HistoryGrid.Height = VSplitter2.Panel2.Height - (HistoryPanel.Height + 3)

        SettingsGrid.Top = ReportsPanel.Bottom + 3
        SettingsGrid.Height = VSplitter2.Panel1.Height - (ReportsPanel.Height + 3)
    End Sub

    Private Sub OnBottomSplitterMoved(ByVal sender As Object, ByVal e As System.Windows.Forms.SplitterEventArgs) Handles VSplitter1.SplitterMoved
        ' For example, Panel2 height 300 with SchedulePanel height 40 gives RTextBox a height of
        ' 257.
        RTextBox.Top = SchedulePanel.Bottom + 5
        RTextBox.Height = VSplitter1.Panel2.Height - (SchedulePanel.Height + 3)
        TasksTree.Top = TasksPanel.Bottom + 3

        TasksTree.Height = VSplitter1.Panel1.Height - (TasksPanel.Height + 3)

    End Sub
#End Region


    Private Sub OnMiddleSplitterMoved(ByVal sender As Object, ByVal e As System.Windows.Forms.SplitterEventArgs) Handles HSplitter.SplitterMoved

    End Sub

    ''' <summary>
    ''' Screen updates are frozen with LockWindowUpdate while the task reloads and released by
    ''' passing zero. CurrentTaskName is read before SelectTask, so an idle run-now job belonging to
    ''' the task that was current at click time is deleted before switching.
    ''' </summary>
    Private Sub OnTaskTreeNodeClick(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles TasksTree.NodeMouseClick


        SettingsGrid.ClearSelection()
        GridDisplayFunctions2.LockWindowUpdate(Me.Handle.ToInt32)
        If TaskScheduleForm.JobExists(AppGlobals.AppInfo.CurrentTaskName & RunNowSuffix) = True Then
            If IsTaskRunning(True) = False Then
                DeleteTask2(AppGlobals.AppInfo.CurrentTaskName & RunNowSuffix, True)
            End If
        End If
        SelectTask(e.Node.Text)
        GridDisplayFunctions2.LockWindowUpdate(0)
        SettingsGrid.ClearSelection()
        RunNowButton.Enabled = True

    End Sub
#Region "   Dropdown menu handle events"
    ''' <summary>
    ''' Hides the actions panel, lets the splitter fill the form, and re-enables the main form's
    ''' menu item and strip item that show the pane again.
    ''' </summary>
    Private Sub OnShowMainPanel(ByVal sender As Object, ByVal e As System.EventArgs) Handles CloseButton.Click
        ActionsPanel.Visible = False
        HSplitter.Dock = DockStyle.Fill
        AppLauncher.AppServices.Forms.MainForm2.ShowActionsPaneMenuItem.Enabled = True
        AppLauncher.AppServices.Forms.MainForm2.ShowActionsPaneStripItem.Enabled = True

    End Sub

#End Region

#Region "   Menu enable and disable once lost focus   "
    ''' <summary>
    ''' When this form loses activation, the main form's task commands are disabled. Save, Stop
    ''' Loading and Cancel Run are shown and enabled only while their flags are set, and this method
    ''' never hides them.
    ''' </summary>
    Private Sub OnDisableMenus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Deactivate
        AppLauncher.AppServices.Forms.MainForm2.RunNowMenuItem.Enabled = False
        AppLauncher.AppServices.Forms.MainForm2.DeleteTaskMenuItem.Enabled = False
        AppLauncher.AppServices.Forms.MainForm2.PropertiesMenuItem.Enabled = False
        AppLauncher.AppServices.Forms.MainForm2.RefreshMenuItem.Enabled = False
        AppLauncher.AppServices.Forms.MainForm2.ExportMenuItem.Enabled = False
        AppLauncher.AppServices.Forms.MainForm2.PrintMenuItem.Enabled = False
        AppLauncher.AppServices.Forms.MainForm2.CopyMenuItem.Enabled = False
        AppLauncher.AppServices.Forms.MainForm2.ViewHistoryMenuItem.Enabled = False
        If _isDirty Then
            AppLauncher.AppServices.Forms.MainForm2.SaveMenuItem.Visible = True
            AppLauncher.AppServices.Forms.MainForm2.SaveMenuItem.Enabled = True
        End If
        If _isLoading Then
            AppLauncher.AppServices.Forms.MainForm2.StopLoadingMenuItem.Visible = True
            AppLauncher.AppServices.Forms.MainForm2.StopLoadingMenuItem.Enabled = True

        End If
        If _isRunNowRequested = True Then
            AppLauncher.AppServices.Forms.MainForm2.CancelRunMenuItem.Visible = True
            AppLauncher.AppServices.Forms.MainForm2.CancelRunMenuItem.Enabled = True
        End If

    End Sub

#End Region


    ''' <summary>
    ''' Shows recent tasks through a temporary TaskStatusForm, which is disposed as soon as
    ''' ShowRecentTasks returns.
    ''' </summary>
    Private Sub OnShowAboutDialog(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdRecentTasks.Click
        Dim tg As New TaskStatusForm
        tg.ShowRecentTasks(True)
        tg.Dispose()
        tg = Nothing


    End Sub

    ''' <summary>
    ''' Recreates the Windows scheduled task for the current task and reloads it, so the view
    ''' reflects the new schedule.
    ''' </summary>
    Private Sub OnRunTaskAction(ByVal sender As Object, ByVal e As System.EventArgs) Handles CreateWindowsTaskButton.Click
        ScheduleTaskManager.RecreateWindowsTask2(AppGlobals.AppInfo.CurrentTaskName, True, False, "")
        SelectTask(AppGlobals.AppInfo.CurrentTaskName)
    End Sub

    Private Sub OnGridCellClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles SettingsGrid.CellContentClick

    End Sub

    ''' <summary>
    ''' Holds one task's scheduler details as plain text: its name, path, times, schedule, account,
    ''' description, command and arguments. The constructor copies each parameter into the field of
    ''' the same role.
    ''' </summary>
    Public Structure TaskInfo
        Dim TaskName As String
        Dim TaskPath As String
        Dim StartTime As String
        Dim EndTime As String
        Dim Schedule2 As String
        Dim Account As String
        Dim Description As String
        Dim Command As String
        Dim Arguments As String
        Public Sub New(ByVal pTaskName As String, ByVal pTaskPath As String, ByVal pStartTime As String, ByVal pEndTime As String, ByVal pSchedule As String, _
        ByVal pAccount As String, ByVal pDescription As String, ByVal pCommand As String, ByVal pArguments As String)
            TaskName = pTaskName
            TaskPath = pTaskPath
            StartTime = pStartTime
            EndTime = pEndTime
            Schedule2 = pSchedule
            Account = pAccount
            Description = pDescription
            Command = pCommand
            Arguments = pArguments
        End Sub
    End Structure

    ''' <summary>
    ''' TaskInfo is passed ByRef, so a method matching this delegate works on the caller's structure
    ''' rather than a copy.
    ''' </summary>
    Private Delegate Sub LoadTaskPropertiesCallback(ByRef taskinfo As TaskInfo)
    Private Delegate Sub LoadReportsCallback()

End Class
