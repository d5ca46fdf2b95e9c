' Handles the task manager window's events: editing, copying and deleting scheduled tasks, viewing
' and removing run-history records, and locking parts of the main window while this one is active.
' Activation hides main-window controls and sets three flags, and FormClosing reads those flags to
' show again only what was hidden, then removes leftover run-now jobs listed by the COM scheduler.
' The shared AppGlobals state (current task name, dialog flag, call-source strings) links the
' dialogs opened here to this form. History records are deleted from the database first, and only
' on success from disk and from the grid. ReadTaskHistoryFromXml merges every TaskHistory file
' found one folder below TaskHistoryPath into a single table.
Imports System.IO
Imports System.Xml
Imports Pelvera.Office.Application.Logging


Partial Public Class TaskManagerForm
    Inherits Form


#Region "Private Variables"

#End Region

#Region "Event Handler"

    Private Sub OnEditTaskClicked(ByVal sender As Object, ByVal e As System.EventArgs) Handles EditTaskButton.Click
        ' The flag is raised before the edit dialog is built and lowered only inside the Using
        ' block after the dialog closes; if construction or ShowDialog throws, the catch only logs
        ' and the flag stays True.
        AppGlobals.AppState.boolIsNotCreateTaskDialog = True
        Try
            Dim editTask As TaskScheduleForm = New TaskScheduleForm("Edit Task", AppGlobals.AppInfo.TaskName)
            Using editTask
                editTask.ShowDialog()
                ' Only an OK result calls ShowTaskData2; a cancelled edit leaves the displayed
                ' task data as it was.
                If editTask.DialogResult = Windows.Forms.DialogResult.OK Then
                    ShowTaskData2()

                End If
                ' The three call-source strings are reset to empty after every edit dialog,
                ' whatever its result.
                AppGlobals.AppState.CallFromHistoryTab = ""
                AppGlobals.AppState.CallFromPublicFolderView = ""
                AppGlobals.AppState.CallFromReportHistoryView = ""
                AppGlobals.AppState.boolIsNotCreateTaskDialog = False
            End Using

        Catch ex As Exception
            ' Errors are logged with the current task name appended to the method label, and the
            ' user sees no message.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskManager", "EditTaskButton_Click() - " & AppGlobals.AppInfo.TaskName, ex.Message)
        End Try

    End Sub


    Private Sub OnCopyTaskClicked(ByVal sender As Object, ByVal e As System.EventArgs) Handles CopyTaskButton.Click

        Dim treeNewNode As New TreeNode

        Try
            ' The copy dialog receives the current task name as its source; the new name comes
            ' from its TxtSaveAs box.
            Dim CopyTask As CopyTaskForm = New CopyTaskForm(AppGlobals.AppInfo.TaskName)
            Using CopyTask
                CopyTask.ShowDialog()

                If CopyTask.DialogResult = Windows.Forms.DialogResult.OK Then
                    ' The trimmed name is scheduled, and the same trimmed name is added to the tree.
                    ScheduleTaskManager.CreateScheduleTask(Trim(CopyTask.TxtSaveAs.Text), False)
                    AddTaskNode(Trim(CopyTask.TxtSaveAs.Text))
                End If

            End Using
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskManager", "CopyTaskButton_Click() - " & AppGlobals.AppInfo.TaskName, ex.Message)
        End Try

    End Sub

    Private Sub OnDeleteTaskClicked(ByVal sender As Object, ByVal e As System.EventArgs) Handles DeleteTaskButton.Click
        ' The edit flag is reset here, and DeleteTask runs only when the tree has at least one
        ' node, so with an empty tree the click does nothing more.
        AppGlobals.AppState.boolIsNotCreateTaskDialog = False
        If Me.TasksTree.Nodes.Count > 0 Then
            Me.DeleteTask()
        End If
    End Sub

    ''' <summary>
    ''' Runs on every activation. Each flag records whether its main-window control was visible on
    ''' any activation and got hidden, so FormClosing shows again only what this method hid.
    ''' </summary>
    Private Sub HidePanelsAndDisableControls(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated

        If My.Forms.MainForm2.qtbTaskMgr.Visible Then
            My.Forms.MainForm2.qtbTaskMgr.Visible = False
            _isDirty = True
        End If
        If My.Forms.MainForm2.EventViewer.Visible Then
            My.Forms.MainForm2.EventViewer.Visible = False
            _isLoading = True
        End If

        If My.Forms.MainForm2.btnShowActivity.Visible Then
            My.Forms.MainForm2.btnShowActivity.Visible = False
            _isRunNowRequested = True
        End If


        ' These controls are disabled on every activation regardless of the three flags; the
        ' closing handler does not re-enable them.
        My.Forms.MainForm2.POLeftNavigator.Enabled = False
        My.Forms.MainForm2.btnDeleteHistory.Enabled = False
        My.Forms.MainForm2.staticLaunchTaskManager.Enabled = False
        My.Forms.MainForm2.btnTMLogOff.Enabled = False
        My.Forms.MainForm2.btnTMLogOn.Enabled = False
        My.Forms.MainForm2.btnTMNew.Enabled = False
        My.Forms.MainForm2.btnTMHelp.Enabled = False
        My.Forms.MainForm2.btnTMOptions.Enabled = False
        ' The main window's status text is cleared each time this window is activated.
        My.Forms.MainForm2.tbStatusLabel.Text = ""

    End Sub


    Private Sub RestorePanelsOnClose(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Each restored control is set both visible and enabled, so a control hidden while
        ' disabled comes back enabled.
        If _isDirty Then
            My.Forms.MainForm2.qtbTaskMgr.Visible = True
            My.Forms.MainForm2.qtbTaskMgr.Enabled = True
        End If
        If _isLoading Then
            My.Forms.MainForm2.EventViewer.Visible = True
            My.Forms.MainForm2.EventViewer.Enabled = True
        End If
        If _isRunNowRequested Then
            My.Forms.MainForm2.btnShowActivity.Visible = True
            My.Forms.MainForm2.btnShowActivity.Enabled = True
        End If

        ' These two buttons are enabled on close without any flag check; the activation handler
        ' does not touch them.
        My.Forms.MainForm2.btnNewPR.Enabled = True
        My.Forms.MainForm2.btnCompilePR.Enabled = True

        ' Order on close: restore main-window controls, remove temporary run-now jobs, set
        ' DialogResult to OK so a ShowDialog caller sees OK even when the window is closed from
        ' its close box, then call ReleaseProcessStatus.
        DeleteTemporaryTasks2()
        Me.DialogResult = Windows.Forms.DialogResult.OK
        ReleaseProcessStatus()
    End Sub


    Private Sub RefreshTaskList(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'To refresh authorization
        AppGlobals.AppInfo.OpenLicense()
        SetToolBarButtonsImage2()
        SetButtonImages()
    End Sub

    Private Sub ReloadTaskData(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        ' Layout and Refresh paint the arranged window first; LockWindowUpdate with the form
        ' handle then suspends redraw while LoadTaskList fills the controls, and passing 0 lifts
        ' the lock.
        LayoutControls()
        Me.Refresh()
        GridDisplayFunctions2.LockWindowUpdate(Me.Handle.ToInt32)
        LoadTaskList()
        GridDisplayFunctions2.LockWindowUpdate(0)
    End Sub

    Private Sub RefreshDisplay(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        LayoutControls()
    End Sub

    Private Sub OnTaskNodeSelected(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TasksTree.AfterSelect
        GridDisplayFunctions2.LockWindowUpdate(Me.Handle.ToInt32)
        AppGlobals.AppInfo.IsTreeViewClicked = False
        ' Before switching to the clicked node, a run-now job belonging to the task name held in
        ' AppGlobals before SelectTask is called is deleted, but only if no run is in progress;
        ' for task A this is the job named A & RunNowSuffix.
        If TaskScheduleForm.JobExists(AppGlobals.AppInfo.TaskName & RunNowSuffix) AndAlso (Not IsTaskRunning(True)) Then
            DeleteTask2(AppGlobals.AppInfo.TaskName & RunNowSuffix, True)
        End If
        ' The node's text is passed to SelectTask, and the redraw lock taken above is released
        ' right after.
        SelectTask(e.Node.Text)
        GridDisplayFunctions2.LockWindowUpdate(0)
        SettingsGrid.ClearSelection()
        RunNowButton.Enabled = True
    End Sub

    Private Sub OnTaskRowSelected(ByVal sender As Object, ByVal e As System.EventArgs) Handles TaskActivityViewButton.Click
        ' The viewer opens only when a row is selected and its StatusColumn text is not exactly
        ' "Evaluation period expired.".
        If HistoryGrid.SelectedRows.Count > 0 AndAlso CStr(HistoryGrid.SelectedRows(0).Cells("StatusColumn").Value) <> "Evaluation period expired." Then
            ShowActivityViewer2()
        End If
    End Sub

    Private Sub OnDeleteRecordClicked(ByVal sender As Object, ByVal e As System.EventArgs) Handles RemoveButton.Click
        ' Confirmation is asked before the selection is checked, so answering Yes with no row
        ' selected deletes nothing.
        If MessageBox.Show("Are you sure you want to delete the selected record from the database?", AppGlobals.AppInfo.MessageBoxTitle, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
            If HistoryGrid.RowCount > 0 AndAlso HistoryGrid.SelectedRows.Count > 0 Then
                ' Disk cleanup and grid removal happen only when the database delete returned
                ' True.
                If RemoveRecordFromDatabase(HistoryGrid.SelectedRows(0)) Then
                    Dim strTaskHistoryLogFilePath As String
                    ' The built path is AppDataPath\Log\ARKSPErrorLog.txt; when column 3 holds
                    ' exactly this path its folder is kept, because DeleteLogDirectory removes the
                    ' whole containing directory.
                    strTaskHistoryLogFilePath = System.IO.Path.Combine(AppPaths.AppPaths.AppDataPath, "Log")
                    strTaskHistoryLogFilePath = System.IO.Path.Combine(strTaskHistoryLogFilePath, "ARKSPErrorLog.txt")
                    Dim strCellValue As String
                    strCellValue = CStr(HistoryGrid.SelectedRows(0).Cells(3).Value)
                    If strTaskHistoryLogFilePath <> strCellValue Then
                        DeleteLogDirectory(CStr(HistoryGrid.SelectedRows(0).Cells(3).Value))
                    End If
                    HistoryGrid.Rows.Remove(HistoryGrid.SelectedRows(0))
                    ' With no rows left, both buttons are disabled; if rows remain but none is
                    ' selected after removal, the run button state is not updated.
                    If HistoryGrid.RowCount = 0 Then
                        RemoveButton.Enabled = False
                        TaskActivityViewButton.Enabled = False
                    ElseIf HistoryGrid.SelectedRows.Count > 0 Then
                        UpdateRunButtonState(HistoryGrid.SelectedRows(0).Index)
                    End If
                End If
            End If
        End If
    End Sub

#End Region


#Region "Private Methods"

    Private Sub ShowActivityViewer2()
        Dim clsHistory As AppGlobals.ActivityEntry = New AppGlobals.ActivityEntry(False)

        If HistoryGrid.Rows.Count > 0 AndAlso HistoryGrid.SelectedRows.Count > 0 Then
            ' For a one-row grid index 0 is also the last index, and the first branch wins: first
            ' is True, last is False.
            If HistoryGrid.SelectedRows(0).Index = 0 Then
                clsHistory.bIsFirstRowSelected(True)
                clsHistory.bIsLastRowSelected(False)
            ElseIf HistoryGrid.SelectedRows(0).Index = HistoryGrid.RowCount - 1 Then
                clsHistory.bIsFirstRowSelected(False)
                clsHistory.bIsLastRowSelected(True)
            Else
                clsHistory.bIsFirstRowSelected(False)
                clsHistory.bIsLastRowSelected(False)
            End If

            ' Column 0 holds the start time and column 1 the end time.
            clsHistory.SetTaskName(CStr(HistoryGrid.SelectedRows(0).Cells(0).Value))

            ' Cell 0 of the selected row goes to SetTaskName and cell 1 to SetLogID.
            clsHistory.SetLogID(CStr(HistoryGrid.SelectedRows(0).Cells(1).Value))

            Try
                Dim activity As TaskActivityViewerForm = New TaskActivityViewerForm(HistoryGrid, clsHistory, False)
                ' The shared ActivityList is pointed at this grid after the viewer is built and
                ' before it is shown.
                AppGlobals.ActivityEntry.ActivityList = HistoryGrid
                Using activity
                    activity.ShowDialog()
                End Using

            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskManager", "ShowActivityViewer() - " & AppGlobals.AppInfo.TaskName, ex.Message)
            End Try
        End If

    End Sub


    Private Sub DeleteTemporaryTasks2()
        Dim strInstantReportTasks() As String = Nothing
        Dim strLatestScheduledTasksAfterRunNow As String = ""

        ' An empty string, returned when no jobs exist or the scheduler can't be reached, skips
        ' the whole cleanup.
        strLatestScheduledTasksAfterRunNow = GetScheduledTasks2()

        If strLatestScheduledTasksAfterRunNow <> "" Then
            Try
                ' GetScheduledTasks2 puts "|" before every name, so for jobs A and B the text
                ' "|A|B" splits into "", "A" and "B"; the empty first element is skipped below.
                strInstantReportTasks = Split(strLatestScheduledTasksAfterRunNow, "|")

                If strInstantReportTasks IsNot Nothing Then
                    Dim i As Integer
                    For i = 0 To UBound(strInstantReportTasks)
                        If strInstantReportTasks(i).ToString <> "" Then
                            ' Contains, not EndsWith, is used, so any job whose name includes
                            ' RunNowSuffix anywhere is deleted.
                            If strInstantReportTasks(i).Contains(RunNowSuffix) Then
                                DeleteTask2(strInstantReportTasks(i).ToString, True)
                            End If
                        End If
                    Next
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskManager", "DeleteTemporaryTasks()", ex.Message)
            End Try
        End If

        If strInstantReportTasks IsNot Nothing Then
            strInstantReportTasks = Nothing
        End If
    End Sub

    Private Function GetScheduledTasks2() As String
        Dim objSchedulerOBJ As Object = Nothing
        Dim strLoopTasks As Object = Nothing
        Dim strScheduledTasks As String = ""
        Dim strScheduledTasksCollection As Object = Nothing


        Try
            'Create an object of the scheduler
            objSchedulerOBJ = CreateObject("VSSSCHEDULEMGR.JobScheduler")
            'check if Error occured while creating object of scheduler
            If Err.Number <> 0 Then
                MsgBox(Err.Description, vbExclamation, AppGlobals.AppInfo.MessageBoxTitle)
                Return strScheduledTasks
            End If
            'clear the error code first
            Err.Clear()

            ' The handle is assigned before any task query is made on the object.
            objSchedulerOBJ.ScheduleHandle = "VSSSCHEDULEMGRLIB_1286"


            'Get the Scheduled Task
            strScheduledTasksCollection = objSchedulerOBJ.GetTasks(strLoopTasks)
            ' Each name is appended with a leading "|"; tasks A and B give "|A|B", and no tasks
            ' give "".
            For Each strLoopTasks In strScheduledTasksCollection
                strScheduledTasks = strScheduledTasks & "|" & strLoopTasks
            Next
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskManager", "GetScheduledTasks()", ex.Message)
        End Try


        ' After an exception, whatever was collected before it is returned.
        Return strScheduledTasks

    End Function
    ''' <summary>
    ''' This function deletes the selected task
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub DeleteTask()
        Dim isDeleted As Boolean = False

        Try
            ' With no node selected SelectedNode is Nothing, and the resulting exception is caught
            ' and logged, so nothing is deleted.
            If TasksTree.SelectedNode.Text <> "" Then
                If IsTaskRunning(True) Then
                    MsgBox("Unable to delete a running task.", MsgBoxStyle.Information, AppGlobals.AppInfo.MessageBoxTitle)
                    'show  message
                    Return
                End If
                Dim varDeleteState As TaskInfo
                varDeleteState = RetrieveScheduleProperties(False)
                ' Without a scheduler the message box here is the only confirmation and no job is
                ' removed; otherwise DeleteTask2's result alone decides whether the files and the
                ' node are removed.
                If _isSchedulerAvailable = False Then
                    If MsgBox("Are you sure you want to delete the task '" & AppGlobals.AppInfo.TaskName & "'", MsgBoxStyle.YesNo Or MsgBoxStyle.Information, AppGlobals.AppInfo.MessageBoxTitle) = MsgBoxResult.Yes Then
                        isDeleted = True
                    Else
                        Return
                    End If
                Else
                    isDeleted = DeleteTask2(AppGlobals.AppInfo.TaskName, False)
                End If

                If isDeleted Then
                    Dim strFilePath As String = ""
                    ' The folder is AppDataPath\ARKSPSettings\Scheduled Tasks Details\<TaskName>;
                    ' the empty-name check keeps the recursive delete from removing the parent
                    ' Scheduled Tasks Details folder.
                    strFilePath = System.IO.Path.Combine(AppPaths.AppPaths.AppDataPath, "ARKSPSettings\Scheduled Tasks Details\" & AppGlobals.AppInfo.TaskName)
                    If AppGlobals.AppInfo.TaskName <> "" AndAlso System.IO.Directory.Exists(strFilePath) Then
                        System.IO.Directory.Delete(strFilePath, True)
                    End If

                    ' The task's run-now settings file ARKSP-<TaskName>-RUNNOW.xml is removed if
                    ' present.
                    If System.IO.File.Exists(AppPaths.AppPaths.AppDataPath & "\ARKSPSettings\ARKSP-" & AppGlobals.AppInfo.TaskName & "-RUNNOW.xml") Then
                        System.IO.File.Delete(AppPaths.AppPaths.AppDataPath & "\ARKSPSettings\ARKSP-" & AppGlobals.AppInfo.TaskName & "-RUNNOW.xml")
                    End If
                    AppGlobals.AppInfo.DeleteTaskMarkers(AppGlobals.AppInfo.TaskName)

                    DeleteTaskFolders(AppGlobals.AppInfo.TaskName)

                    'Remove nodes from tree
                    TasksTree.Nodes.Remove(TasksTree.SelectedNode)
                    ' When the last node is removed, all panes are cleared, controls disabled and
                    ' the user told to create a new task.
                    If TasksTree.Nodes.Count = 0 Then
                        SettingsGrid.Rows.Clear()
                        HistoryGrid.Rows.Clear()
                        RTextBox.Clear()
                        SetControlsEnabled(False)
                        RunNowButton.Enabled = False
                        TaskActivityViewButton.Enabled = False
                        RemoveButton.Enabled = False
                        MessageBox.Show("There is no Power Report Task found. Click New to create New Task.", AppPaths.AppPaths.GetAppIdentity().InfoMessageText, MessageBoxButtons.OK, MessageBoxIcon.Information)


                    End If
                    ' CleanUpHistoryButton is disabled when the history grid is empty, whether or
                    ' not other tasks remain.
                    If HistoryGrid.Rows.Count = 0 Then
                        CleanUpHistoryButton.Enabled = False
                    End If

                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskManager", "DeleteTask()", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' It deletes the folder of the log file
    ''' specified by the user
    ''' </summary>
    ''' <param name="ErrorLogPath"></param>
    ''' <remarks></remarks>
    Public Sub DeleteLogDirectory(ByVal ErrorLogPath As String)
        ' The file's whole containing directory is deleted recursively, not just the file; for
        ' ...\Run1\log.txt the folder Run1 and everything in it go. A path that isn't an existing
        ' file does nothing.
        If System.IO.File.Exists(ErrorLogPath) Then
            Try

                System.IO.Directory.Delete(System.IO.Path.GetDirectoryName(ErrorLogPath), True)
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskManager", "DeleteErrorLog()", ex.Message)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' This function deletes the record of the given row
    ''' </summary>
    ''' <param name="gHistoryRow"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function RemoveRecordFromDatabase(ByVal gHistoryRow As DataGridViewRow) As Boolean
        Dim strStartDateAndTime As String = ""
        Dim strEndDateAndTime As String = ""
        Dim boolIsRecordDeleted As Boolean = False
        Try
            strStartDateAndTime = CStr(gHistoryRow.Cells("StartTimeColumn").Value)
            strEndDateAndTime = CStr(gHistoryRow.Cells("EndTimeColumn").Value)
            ' A run with no end time gets the placeholder "1/1/1111", so DateChecker always
            ' receives a date string.
            If strEndDateAndTime = "" Then
                strEndDateAndTime = "1/1/1111"
            End If
            Dim dateTimeMatch As New AppPaths.DatabaseHelper()
            ' The record is matched by start time, end time and the current task name; its result
            ' is the return value.
            boolIsRecordDeleted = dateTimeMatch.DateChecker(strStartDateAndTime, strEndDateAndTime, AppGlobals.AppInfo.TaskName, False)

        Catch ex As Exception
            ' Any exception yields False, so the caller leaves the grid and the disk untouched.
            boolIsRecordDeleted = False 'Set return value of the function to False
            Pelvera.Office.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskManager", "RemoveSelectedRecordFromDatabase() - " & AppGlobals.AppInfo.TaskName, ex.Message)
        End Try
        Return boolIsRecordDeleted
    End Function

    ''' <summary>
    ''' It reads all the entries 
    ''' from the XML file
    ''' </summary>
    ''' <returns>It returns the Datatable containing 
    ''' entries in the Task History file</returns>
    ''' <remarks></remarks>
    Private Function ReadTaskHistoryFromXml() As DataTable
        Dim StrDirs() As String, StrFiles() As String
        Dim strDir As String, strFileName As String
        Dim ds As New DataSet
        Dim dtTempTable As DataTable
        dtTempTable = New DataTable("TaskHistory")
        Dim dsTaskHistoryView As DataTable = New DataTable("TaskHistory")
        Try
            ' The log columns are applied to the result table first, so with no history files an
            ' empty table with that schema is returned.
            AppPaths.DataTableSchemas.GetLogColumns(dtTempTable)

            ' Only the direct subfolders of TaskHistoryPath are searched; files in TaskHistoryPath
            ' itself or deeper are not read.
            If System.IO.Directory.Exists(TaskHistoryPath) Then
                StrDirs = System.IO.Directory.GetDirectories(TaskHistoryPath)

                For Each strDir In StrDirs

                    StrFiles = System.IO.Directory.GetFiles(strDir)
                    For Each strFileName In StrFiles
                        ' A file is read when its name without extension is exactly TaskHistory,
                        ' whatever its extension.
                        If System.IO.File.Exists(strFileName) AndAlso _
                            System.IO.Path.GetFileNameWithoutExtension(strFileName) = "TaskHistory" Then
                            ' Each file gets a fresh DataSet and table, given the schema before
                            ' ReadXml so its rows load into the typed columns.
                            ds = New DataSet
                            dsTaskHistoryView = New DataTable("TaskHistory")
                            '///########Add a table##########\\\\
                            ds.Tables.Add(dsTaskHistoryView)
                            AppPaths.DataTableSchemas.GetLogColumns(dsTaskHistoryView)
                            Dim readerSettings As New XmlReaderSettings()
                            ' DTDs are ignored and no resolver is set, so reading a file never
                            ' fetches external entities or references.
                            readerSettings.DtdProcessing = DtdProcessing.Ignore
                            readerSettings.XmlResolver = Nothing
                            Using xmlReader As XmlReader = XmlReader.Create(strFileName, readerSettings)
                                ds.ReadXml(xmlReader)
                            End Using
                            If ds IsNot Nothing Then
                                dsTaskHistoryView = ds.Tables("TaskHistory")
                                If dsTaskHistoryView IsNot Nothing Then
                                    Dim dr As DataTableReader = dsTaskHistoryView.CreateDataReader
                                    ' Rows from each file are added to dtTempTable; with
                                    ' OverwriteChanges, a row matching an existing primary key, if
                                    ' the schema defines one, replaces it.
                                    dtTempTable.Load(dr, LoadOption.OverwriteChanges)
                                    dtTempTable.AcceptChanges()
                                    dr.Close()
                                    dr = Nothing
                                    dsTaskHistoryView = Nothing
                                Else
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskManager", "ReadTaskHistoryEntriesFromXmlFiles()", "dTempTable is nothing")
                                End If
                                ds = Nothing
                            Else
                                ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskManager", "ReadTaskHistoryEntriesFromXmlFiles()", "ds is nothing")
                            End If
                        End If
                    Next
                    StrFiles = Nothing
                Next
            End If

        Catch ex As Exception
            ' An exception in one file stops reading the rest, but the rows loaded before it are
            ' still returned.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskManager", "ReadTaskHistoryEntriesFromXmlFiles()-set column size", ex.Message)
        Finally
            If ds IsNot Nothing Then
                ds = Nothing
            End If
            If dsTaskHistoryView IsNot Nothing Then
                dsTaskHistoryView = Nothing
            End If

        End Try

        Return dtTempTable
    End Function

#End Region

End Class
