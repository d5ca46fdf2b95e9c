' Shows the task list and the run history for the selected task, and keeps each run's recorded
' status in line with what the scheduler reports. LoadTaskHistoryDetails2 copies the history rows
' into HistoryGrid and sorts them newest first. Any run still marked "Running" that the scheduler
' no longer reports is changed to "Terminated abnormally.", both in the grid and, through
' UpdateTaskStatus2, in that run's own TaskHistory.xml. The task list, report settings and
' schedule properties are filled through ProgressUpdater's ProcessStart event, keyed by the
' process name passed to StartProcess. An end time equal to LastRun is shown as a blank cell, and
' UpdateTaskStatus2 turns a blank end time back into LastRun so its row filter still matches.
Imports System.IO
Imports Pelvera.Office.Application
Imports Pelvera.Office.Application.UI

Partial Public Class TaskManagerForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs in three guarded stages: it copies the rows, fills and reconciles the grid, then sizes
    ''' the columns and sets the buttons. Each stage catches and logs its own errors, so a failure
    ''' in one stage does not stop the later stages. Rows are kept for the current task only. A row
    ''' is added to the grid only when IsAlreadyExistingRecord2 finds no row with the same start and
    ''' end text.
    ''' </summary>
    Private Sub LoadTaskHistoryDetails2()
        HistoryGrid.Rows.Clear()
        Dim dt As New DataTable("TaskHistory")
        Dim dataTaskHistoryEndDate As String = ""
        Dim dataTaskHistoryStartDate As String = ""
        Try
            Dim dtTaskHistoryDetails As DataTable = New DataTable("TaskHistory")
            AppPaths.DataTableSchemas.ClearTable(dtTaskHistoryDetails)
            ' The table that is read replaces the empty one created just above. When it comes back
            ' as Nothing, dt stays empty, and nothing is added to the grid later.
            dtTaskHistoryDetails = ReadTaskHistoryFromXml()
            If Not dtTaskHistoryDetails Is Nothing Then
                AppPaths.DataTableSchemas.ClearTable(dt)
                Dim dr As DataTableReader
                dr = dtTaskHistoryDetails.CreateDataReader()
                ' Loading through a reader copies the rows into dt, so later work does not depend
                ' on the table that was read from the file.
                dt.Load(dr, LoadOption.OverwriteChanges)
                dt.AcceptChanges()
                dr.Close()
                dr = Nothing
                dtTaskHistoryDetails = Nothing
            End If 'End Check for DataTable existance
        Catch ex As Exception
            Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskManager", "LoadTaskHistoryDetails()" & "Copying history entries" & "-" & AppGlobals.AppInfo.TaskName, ex.Message)
        Finally
        End Try
        Try
            If Not dt Is Nothing Then
                If dt.Rows.Count >= 1 Then
                    ' Doubling each single quote keeps a task name such as O'Neil a valid string
                    ' literal inside the Select filter.
                    Dim rowToSelect() As DataRow = dt.Select("[Task Name] = '" & Replace(AppGlobals.AppInfo.TaskName, "'", "''") & "'")
                    For Each r As DataRow In rowToSelect
                        ' An end time equal to LastRun is treated as no end time. It is stored as
                        ' an empty string here, so the duplicate check compares it with a blank
                        ' end cell.
                        If Not IsDBNull(r("End Time")) AndAlso r("End Time") = LastRun Then
                            dataTaskHistoryEndDate = ""
                        Else
                            If Not IsDBNull(r("End Time")) Then
                                dataTaskHistoryEndDate = r("End Time").ToString
                            End If
                        End If
                        If Not IsDBNull(r("Start Time")) Then
                            dataTaskHistoryStartDate = r("Start Time")
                        End If
                        If IsAlreadyExistingRecord2(dataTaskHistoryStartDate, dataTaskHistoryEndDate) = False Then
                            ' Setting RowCount one higher appends a blank row to the unbound grid.
                            ' The cells of that new row are then filled by index at RowCount - 1.
                            HistoryGrid.RowCount = HistoryGrid.RowCount + 1
                            If Not IsDBNull(r("Start Time")) Then
                                HistoryGrid.Item(0, HistoryGrid.RowCount - 1).Value = CStr(r("Start Time"))
                            End If
                            If Not IsDBNull(r("End Time")) Then
                                If r("End Time") = LastRun Then
                                Else
                                    HistoryGrid.Item(1, HistoryGrid.RowCount - 1).Value = CStr(r("End Time"))
                                End If
                            End If
                            If Not IsDBNull(r("Log File Path")) Then
                                HistoryGrid.Item(3, HistoryGrid.RowCount - 1).Value = r("Log File Path")
                            End If
                        End If

                        ' The status goes onto the last grid row. A missing status is shown as
                        ' "Terminated abnormally." straight away.
                        If Not IsDBNull(r("Task Status")) Then

                            If r("Task Status").ToString() <> "Running" Then
                                HistoryGrid.Item("StatusColumn", HistoryGrid.RowCount - 1).Value = r("Task Status").ToString()
                            Else
                                ' A "Running" status is kept if the scheduler reports the task as
                                ' running, checked first with prompts allowed and then silently.
                                ' If neither check reports it, the run is marked terminated on
                                ' screen and in its history file.
                                If IsTaskRunning(False) Then
                                    HistoryGrid.Item("StatusColumn", HistoryGrid.RowCount - 1).Value = r("Task Status").ToString()
                                ElseIf IsTaskRunning(True) Then
                                    HistoryGrid.Item("StatusColumn", HistoryGrid.RowCount - 1).Value = r("Task Status").ToString()

                                Else
                                    HistoryGrid.Item("StatusColumn", HistoryGrid.RowCount - 1).Value = "Terminated abnormally."
                                    ' The end cell passed here is blank when the end time equalled
                                    ' LastRun. UpdateTaskStatus2 maps a blank end time back to
                                    ' LastRun, so its filter finds the same row.
                                    UpdateTaskStatus2("Terminated abnormally.", CDate(HistoryGrid.Item(0, HistoryGrid.RowCount - 1).Value), HistoryGrid.Item(1, HistoryGrid.RowCount - 1).Value)
                                End If
                            End If
                        Else
                            HistoryGrid.Item("StatusColumn", HistoryGrid.RowCount - 1).Value = "Terminated abnormally."
                        End If
                    Next
                    ' Sorting by an IComparer works on this unbound grid and puts the latest start
                    ' time at row 0.
                    HistoryGrid.Sort(New HistoryStartTimeComparer())
                    ' Any later row still showing "Running" is marked as terminated. When
                    ' _historyHasRows is set, row 0 (the newest run) is left alone. Each such run
                    ' is also marked in its own history file, as above.
                    If _historyHasRows Then
                        For i As Integer = 1 To HistoryGrid.Rows.Count - 1
                            If HistoryGrid.Rows(i).Cells(2).Value = "Running" Then
                                UpdateTaskStatus2("Terminated abnormally.", CDate(HistoryGrid.Rows(i).Cells(0).Value), CStr(HistoryGrid.Rows(i).Cells(1).Value))
                                HistoryGrid.Rows(i).Cells(2).Value = "Terminated abnormally."
                            End If
                        Next
                    Else
                        For i As Integer = 0 To HistoryGrid.Rows.Count - 1
                            If HistoryGrid.Rows(i).Cells(2).Value = "Running" Then
                                UpdateTaskStatus2("Terminated abnormally.", CDate(HistoryGrid.Rows(i).Cells(0).Value), CStr(HistoryGrid.Rows(i).Cells(1).Value))
                                HistoryGrid.Rows(i).Cells(2).Value = "Terminated abnormally."
                            End If
                        Next
                    End If
                End If
            End If

            If Not dt Is Nothing Then
                If HistoryGrid.Rows.Count > 0 Then
                    ' After the sort, row 0 is the newest run, and it becomes the selection that
                    ' UpdateRunButtonState works from.
                    HistoryGrid.Rows(0).Selected = True
                    UpdateRunButtonState(0)
                End If
            End If

        Catch ex As Exception
            Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskManager", "LoadTaskHistoryDetails()" & " - " & AppGlobals.AppInfo.TaskName, ex.Message)
        End Try
        Try
            If Not dt Is Nothing Then
                If HistoryGrid.RowCount > 0 Then
                    ' The date and status columns size to their content, and the log path column
                    ' takes up the remaining width.
                    HistoryGrid.Columns(0).AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
                    HistoryGrid.Columns(1).AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
                    HistoryGrid.Columns(2).AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
                    HistoryGrid.Columns(3).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
                    CleanUpHistoryButton.Enabled = True
                    RefreshButton.Enabled = True
                    RemoveButton.Enabled = True
                Else
                    TaskActivityViewButton.Enabled = False
                    RemoveButton.Enabled = False
                    CleanUpHistoryButton.Enabled = False
                End If
            End If
        Catch ex As Exception
            Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskManager", "LoadTaskHistoryDetails()-set column size", ex.Message)
        Finally
            dt = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Each run keeps its own TaskHistory.xml in a folder under TaskHistoryPath. The folder name is
    ''' the start time formatted as yyyyMMddhhmmss. If that file does not exist, nothing happens.
    ''' Otherwise, every row matching the task name, start time and end time gets the new status,
    ''' and the table is written back over the file. Errors are logged and not raised.
    ''' </summary>
    Public Sub UpdateTaskStatus2(ByVal StrStatus As String, ByVal StartTime As Date, ByVal EndTime As String)
        Dim ds As New DataSet()
        Dim dt As New DataTable("TaskHistory")
        Try
            Dim dataTaskHistoryEndDate As Date
            ' An empty end time stands for a run whose end was recorded as LastRun, which the
            ' history grid shows as blank.
            If EndTime = "" Then
                dataTaskHistoryEndDate = LastRun
            Else
                dataTaskHistoryEndDate = CDate(EndTime)
            End If
            ds.Tables.Add(dt)
            Dim strHistoryFilePath As String = ""

            strHistoryFilePath = TaskHistoryPath & "\" & StartTime.ToString("yyyyMMddhhmmss") & "\TaskHistory.xml"
            If File.Exists(strHistoryFilePath) Then
                AppPaths.DataTableSchemas.ClearTable(dt)
                ds.ReadXml(strHistoryFilePath)
                dt = ds.Tables("TaskHistory")
                ' StartTime and the end date are joined into the filter text, so they are turned
                ' into strings in the current culture's date format. The match therefore depends
                ' on the file's values comparing equal to that text.
                Dim WSTaskHistoryDataRowView() As DataRow = dt.Select("[Task Name] = '" & Replace(AppGlobals.AppInfo.TaskName, "'", "''") & "'" & " AND [Start Time]='" & StartTime & "'" & " AND [End Time]='" & dataTaskHistoryEndDate & "'")
                For Each r As DataRow In WSTaskHistoryDataRowView
                    r("Task Status") = StrStatus
                Next
                ' Only the TaskHistory table is written, and it replaces the whole file content.
                ds.Tables("TaskHistory").WriteXml(strHistoryFilePath)
            End If
        Catch ex As Exception
            Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskManager", "UpdateTaskStatus()", ex.Message)
        Finally
            ds = Nothing
            dt = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' This handler runs on RefreshButton.Click. It reloads the history and then removes a leftover
    ''' run-now job, but only if the scheduler does not report the task as running.
    ''' </summary>
    Private Sub OnFormLoad(ByVal sender As Object, ByVal e As System.EventArgs) Handles RefreshButton.Click
        Me.Cursor = Cursors.WaitCursor
        LoadTaskHistoryDetails2()
        If TaskScheduleForm.JobExists(AppGlobals.AppInfo.TaskName & RunNowSuffix) = True Then
            If IsTaskRunning(True) = False Then
                ' Silent mode skips the confirmation prompt and the "still running" message. A
                ' leftover run-now job is therefore removed without asking the user.
                DeleteTask2(AppGlobals.AppInfo.TaskName & RunNowSuffix, True)
            End If
        End If
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Reads the schedule properties and treats the task as running only when their Arguments text,
    ''' trimmed and compared without case, is "RUNNING". blnSilent is passed through to
    ''' RetrieveScheduleProperties.
    ''' </summary>
    Public Function IsTaskRunning(Optional ByVal blnSilent As Boolean = False) As Boolean
        Dim strtemp As TaskInfo
        strtemp = Nothing
        IsTaskRunning = False
        strtemp = RetrieveScheduleProperties(blnSilent)
        If UCase(Trim(strtemp.Arguments)) = "RUNNING" Then
            IsTaskRunning = True
        Else
            IsTaskRunning = False
        End If
    End Function

    ''' <summary>
    ''' Returns True when the job does not exist or is deleted. It returns False when any scheduler
    ''' call fails, when the job is running, or when the user declines the prompt. With On Error
    ''' Resume Next in force, each late-bound call is preceded by Err.Clear and followed by an
    ''' Err.Number check. The first failure shows its description, and the steps after it are
    ''' skipped.
    ''' </summary>
    Public Function DeleteTask2(ByRef strTaskName As String, Optional ByVal SilentDelete As Boolean = False) As Boolean
        On Error Resume Next
        Dim objNewScheduleManager As Object = Nothing
        Dim objManualTask As Object = Nothing
        Dim bRes As Boolean = True
        Dim blnTaskRunning As Boolean = True
        DeleteTask2 = True
        If TaskScheduleForm.JobExists(strTaskName) Then
            Err.Clear()
            objNewScheduleManager = CreateObject("VSSSCHEDULEMGR.JobScheduler")
            If Err.Number Then
                MsgBox(Err.Description, MsgBoxStyle.Exclamation, AppGlobals.AppInfo.ProjectName)
                DeleteTask2 = False
            Else
                Err.Clear()
                ' The handle has to be set before Job is read. If the assignment raises an error,
                ' the lookup and the delete are both skipped.
                objNewScheduleManager.ScheduleHandle = "VSSSCHEDULEMGRLIB_1286"
                If Err.Number Then
                    MsgBox(Err.Description, MsgBoxStyle.Exclamation, AppGlobals.AppInfo.ProjectName)
                    DeleteTask2 = False
                Else
                    Err.Clear()
                    objManualTask = objNewScheduleManager.Job(strTaskName)
                    If Err.Number Then
                        MsgBox(Err.Description, MsgBoxStyle.Exclamation, AppGlobals.AppInfo.ProjectName)
                        DeleteTask2 = False
                    Else
                        ' The status text has its "SCHED_S_TASK_" prefix removed, so a running job
                        ' compares equal to "RUNNING".
                        Dim strtaskStatus As String = Trim(objManualTask.Status.ToString.Replace("SCHED_S_TASK_", ""))
                        If strtaskStatus = "RUNNING" Then
                            If SilentDelete = False Then
                                MsgBox("Unable to delete the task '" & strTaskName & "'. Ensure the task is not running.", MsgBoxStyle.Exclamation, AppGlobals.AppInfo.ProjectName)
                            End If
                            ' blnTaskRunning starts as True and is set to False only for a running
                            ' job. The flag decides whether the delete step is reached.
                            blnTaskRunning = False
                            DeleteTask2 = False
                        End If
                        If blnTaskRunning = True Then
                            If SilentDelete = False Then
                                ' Button2 is the default button, so pressing Enter answers No, and
                                ' the function then returns False without deleting.
                                If MessageBox.Show("This operation will permanently delete the task '" & strTaskName & "' from ARKSP and Windows Scheduled Tasks folder. Are you sure you want to continue?", AppGlobals.AppInfo.ProjectName, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = System.Windows.Forms.DialogResult.Yes Then
                                    Err.Clear()
                                    objNewScheduleManager.DeleteTask(strTaskName)
                                    If Err.Number Then
                                        MsgBox(Err.Description, MsgBoxStyle.Exclamation, AppGlobals.AppInfo.ProjectName)
                                        DeleteTask2 = False
                                    End If
                                Else
                                    DeleteTask2 = False
                                End If
                            Else
                                Err.Clear()
                                objNewScheduleManager.DeleteTask(strTaskName)
                                If Err.Number Then
                                    MsgBox(Err.Description, MsgBoxStyle.Exclamation, AppGlobals.AppInfo.ProjectName)
                                    DeleteTask2 = False
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If
        If Not objNewScheduleManager Is Nothing Then
            objNewScheduleManager = Nothing
        End If
        If Not objManualTask Is Nothing Then
            objManualTask = Nothing
        End If
    End Function

    ''' <summary>
    ''' Dispatches on the process name passed to ProgressUpdater.StartProcess. "Load Reports" and
    ''' "Load Task Properties" come from ShowTaskData2, and "GetTaskList" comes from LoadTaskList.
    ''' An unknown name does nothing.
    ''' </summary>
    Private Sub OnProcessStart(ByVal sender As Object, ByVal e As Pelvera.Office.Application.UI.ProcessStartEventArgs) Handles ProgressUpdater.ProcessStart
        Try
            Select Case e.ProcessName
                Case "Load Reports"
                    ' Invoke runs LoadTaskDetails on SettingsGrid's UI thread and returns when it has finished.
                    Dim del As New LoadReportsCallback(AddressOf LoadTaskDetails)
                    SettingsGrid.Invoke(del)
                    del = Nothing
                Case "Load Task Properties"
                    Dim propertiesCallback As LoadTaskPropertiesCallback = New LoadTaskPropertiesCallback(AddressOf ShowTaskProperties)
                    ' The properties are read on the calling thread, and only the display call is
                    ' posted to RTextBox. Nothing waits for that display to finish.
                    Dim taskProperties As TaskInfo = RetrieveScheduleProperties(False)
                    RTextBox.BeginInvoke(propertiesCallback, taskProperties)
                    propertiesCallback = Nothing
                Case "GetTaskList"
                    ' The names are stored as one pipe-separated string, which LoadTaskList splits
                    ' after StartProcess returns.
                    _pendingTaskName = AppGlobals.AppInfo.GetTaskNames()
            End Select

        Catch ex As Exception
            Pelvera.Office.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskManager", "_processStatusUpdater_ProcessStart() - " & AppGlobals.AppInfo.TaskName, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Turns down every cancel request: cancelling is switched off on the updater and e.Cancel is
    ''' set to False.
    ''' </summary>
    Private Sub OnProcessCancel(ByVal sender As Object, ByVal e As Pelvera.Office.Application.UI.ProcessCancelEventArgs) Handles ProgressUpdater.ProcessCancel
        ProgressUpdater.CanCancel = False
        e.Cancel = False
    End Sub

    Private Sub ReleaseProcessStatus()
        ' ProgressUpdater is declared WithEvents, because its events are bound with Handles.
        ' Setting it to Nothing detaches OnProcessStart and OnProcessCancel.
        ProgressUpdater = Nothing
    End Sub

    Private Sub ShowTaskData2()
        Me.Cursor = Cursors.WaitCursor

        Try
            ProgressUpdater.MarqueeStyle = True
            ' Report settings are requested first and the schedule properties second, each routed
            ' through OnProcessStart. An exception from either call is logged, and the second call
            ' is skipped if the first one fails.
            ProgressUpdater.StartProcess(Me, "Load Reports", "")
            ProgressUpdater.StartProcess(Me, "Load Task Properties", "")
        Catch ex As Exception
            Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskManager", "ShowTaskData()", ex.Message)
            Me.Cursor = Cursors.Default
        End Try
        Me.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Relies on OnProcessStart having set _pendingTaskName by the time StartProcess returns. New
    ''' nodes are added after the ones TasksTree already holds. When no names come back and the tree
    ''' is empty, the task buttons are disabled and the user is told to create a task. Whenever the
    ''' tree has any node, the first node is selected and the edit, delete and copy buttons are
    ''' enabled.
    ''' </summary>
    Public Sub LoadTaskList()

        Dim tree As New TreeNode
        Try

            ProgressUpdater.MarqueeStyle = True
            ProgressUpdater.StartProcess(Me, "GetTaskList", Nothing)
            ProgressUpdater.MarqueeStyle = False
            If _pendingTaskName <> "" Then
                Dim arr() As String
                ' Empty entries are skipped, so "A||B|" gives two nodes, A and B.
                arr = Split(_pendingTaskName, "|")

                For i As Integer = 0 To UBound(arr)
                    If arr(i).ToString <> "" Then
                        tree = New TreeNode(arr(i).ToString())
                        ' Image indexes 9 and 10 match the ones AddTaskNode uses, so every task
                        ' node looks the same.
                        tree.ImageIndex = 9
                        tree.SelectedImageIndex = 10
                        TasksTree.Nodes.Add(tree)
                        tree = Nothing
                    End If
                Next
            Else
                If TasksTree.Nodes.Count = 0 Then
                    SetControlsEnabled(False)
                    CleanUpHistoryButton.Enabled = False
                    TaskActivityViewButton.Enabled = False
                    RemoveButton.Enabled = False
                    RunNowButton.Enabled = False
                    MessageBox.Show("There is no Power Report task found. Click New button to Create task.", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End If
        Catch ex As Exception
            Pelvera.Office.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskManager", "GetTaskList()", ex.Message)
        End Try
        If TasksTree.Nodes.Count > 0 Then
            TasksTree.SelectedNode = TasksTree.Nodes(0)
            SetControlsEnabled(True)
        End If
    End Sub

    Private Sub SetButtonImages()
        TaskActivityViewButton.Image = IconList.Images.Item(15)
        RefreshButton.Image = App.AppServices.Forms.MainForm2.ImageList1.Images(4)
        ' Image 16 in IconList is used as the background for every header panel.
        TasksPanel.BackgroundImage = IconList.Images.Item(16)
        ReportsPanel.BackgroundImage = IconList.Images.Item(16)
        SchedulePanel.BackgroundImage = IconList.Images.Item(16)
        HistoryPanel.BackgroundImage = IconList.Images.Item(16)
        ActionsPanel.BackgroundImage = IconList.Images.Item(16)
        TaskActionsPanel.BackgroundImage = IconList.Images.Item(16)
        HistoryActionsPanel.BackgroundImage = IconList.Images.Item(16)
        lblTaskActions.BackColor = lblTasks.BackColor
        lblTaskProperties.BackColor = lblTasks.BackColor
    End Sub

    ''' <summary>
    ''' Only the edit, delete and copy buttons follow Flag. Callers set the other buttons
    ''' themselves.
    ''' </summary>
    Private Sub SetControlsEnabled(ByVal Flag As Boolean)
        EditTaskButton.Enabled = Flag
        DeleteTaskButton.Enabled = Flag
        CopyTaskButton.Enabled = Flag
    End Sub

    ''' <summary>
    ''' Compares the start and end cells as text. CStr of an unset cell gives an empty string, so a
    ''' blank end time matches a row whose end cell was never filled. The scan checks every row and
    ''' returns True if any row matches. An empty grid gives False.
    ''' </summary>
    Private Function IsAlreadyExistingRecord2(ByVal dStartDate As String, ByVal dEndDate As String) As Boolean
        Dim IsAlreadyExisting As Boolean = False
        Dim Introws As Integer
        Try
            For Introws = 0 To HistoryGrid.RowCount - 1
                If CStr(HistoryGrid.Item(0, Introws).Value) = dStartDate And CStr(HistoryGrid.Item(1, Introws).Value) = dEndDate Then
                    IsAlreadyExisting = True
                End If
            Next
        Catch ex As Exception
            Pelvera.Office.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskManager", "IsAlreadyExistingRecord()", ex.Message)

        End Try
        Return IsAlreadyExisting

    End Function

    ''' <summary>
    ''' Sorts rows in descending start time by passing y before x to Date.Compare. For example, if x
    ''' starts at 10:00 and y starts at 11:00, the result is 1, so x is placed after y.
    ''' </summary>
    Private Class HistoryStartTimeComparer
        Implements System.Collections.IComparer

        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
            Dim rowX As DataGridViewRow = CType(x, DataGridViewRow)
            Dim rowY As DataGridViewRow = CType(y, DataGridViewRow)
            Return Date.Compare(CDate(rowY.Cells(0).Value), CDate(rowX.Cells(0).Value))
        End Function
    End Class

    ''' <summary>
    ''' Adds a task node and selects it, using the same images as LoadTaskList.
    ''' </summary>
    Public Sub AddTaskNode(ByRef Tasknm As String)
        Dim tree As New TreeNode(Tasknm)
        tree.ImageIndex = 9
        tree.SelectedImageIndex = 10
        TasksTree.Nodes.Add(tree)
        TasksTree.SelectedNode = tree
        tree = Nothing
    End Sub

    Public Sub SetToolBarButtonsImage2()
        ' An image index missing from IconList raises an exception, which is logged. Any button
        ' images not yet set keep their previous image.
        Try

            NewTaskButton.Image = IconList.Images.Item(0)
            EditTaskButton.Image = IconList.Images.Item(1)
            RunNowButton.Image = IconList.Images.Item(6)
            DeleteTaskButton.Image = IconList.Images.Item(3)
            CopyTaskButton.Image = IconList.Images.Item(2)
            CleanUpHistoryButton.Image = IconList.Images.Item(7)
        Catch ex As Exception
            Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskManager", "SetToolBarButtonsImage()", ex.Message)
        End Try
    End Sub

    Public Sub LayoutControls()
        ' Each list sits 3 pixels below its header panel and fills the rest of its splitter panel.
        ' For example, a Panel2 height of 400 with a 30-pixel HistoryPanel gives HistoryGrid a height
        ' of 367.
        HSplitter.Height = BottomPanel.Height
        HistoryGrid.Top = HistoryPanel.Bottom + 3
        HistoryGrid.Height = VSplitter2.Panel2.Height - (HistoryPanel.Height + 3)
        SettingsGrid.Top = ReportsPanel.Bottom + 3
        SettingsGrid.Height = VSplitter2.Panel1.Height - (ReportsPanel.Height + 3)
        RTextBox.Top = SchedulePanel.Bottom + 3
        RTextBox.Height = VSplitter1.Panel2.Height - (SchedulePanel.Height + 3)
        TasksTree.Top = ReportsPanel.Bottom + 3
        TasksTree.Height = VSplitter1.Panel1.Height - (ReportsPanel.Height + 3)
        ' The bottom splitter is given the width that remains after ActionsPanel and one splitter
        ' bar.
        HSplitter.Width = BottomPanel.Width - ActionsPanel.Width - HSplitter.SplitterWidth
    End Sub
End Class
