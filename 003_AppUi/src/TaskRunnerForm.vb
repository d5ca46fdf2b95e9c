' Runs one scheduled or run-now report task on a background thread while this form shows its
' progress. Load either prepares the run or closes the form, and OnShown starts the worker. The
' worker sets up a per-run log folder, checks the SharePoint version, loads the task's reports
' into ScheduleJobs.ScheduledTasks, collects each report through CollectData2, then writes the
' task history and ends the application. ScheduleJobs.IsInitialized acts as the shared cancel
' flag: the cancel button, the progress dialog and the closing prompt raise it, and CollectData2
' checks it before each report. The history is an XML file that each helper reads into a
' TaskHistory DataTable, edits and writes back whole; rows whose End Time is
' ScheduleJobs.PlaceholderDate are provisional and are deleted before the run's final rows are
' added.
Imports System.IO
Imports System.Threading
Imports System.Data.SqlClient
Imports Pelvera.Office.Application.Logging
Imports Pelvera.Office.Application.UI

''' <summary>
''' Form that presents a single task run. The real work runs on the td thread, and the form ends the
''' whole application once that thread finishes or throws.
''' </summary>
Public Class TaskRunnerForm
    ''' <summary>
    ''' Source name passed as the first argument of most log entries written by this form; the run
    ''' start and completion messages pass their own text in that position instead.
    ''' </summary>
    Private Const ModName As String = "TaskRunner"
    ''' <summary>
    ''' Declared WithEvents so that ProcessStatusUpdater_ProcessStart receives its ProcessStart
    ''' events; a CheckSharePoint request re-reads the SharePoint version and so resets
    ''' ScheduleJobs.IsRunInProgress.
    ''' </summary>
    Public WithEvents StatusUpdater As New Pelvera.Office.Application.UI.ProcessStatusUpdater(False)
    ''' <summary>
    ''' Set by CreatePowerReportsFolder to the chosen log folder joined with the active log file's
    ''' name, and used only to build errLog there.
    ''' </summary>
    Private mLogFilePath As String = ""
    ''' <summary>
    ''' Holds the ApplicationFileLogWriter made in CreatePowerReportsFolder; CollectData2 sets it
    ''' back to Nothing after each report whose delivery options were usable.
    ''' </summary>
    Private errLog As Object = Nothing

    ' Thread that does the process for the task.
    Private td As New Thread(AddressOf ARKSPSchedule_Shown)

    ''' <summary>
    ''' Marshals changes to CancelButton.Enabled onto the UI thread through Me.Invoke; used when the
    ''' closing prompt or the progress dialog's cancel event changes the button.
    ''' </summary>
    Private SetEnabled As New EnabledDelegate(AddressOf SetEnabledState)
    ''' <summary>
    ''' Becomes True when the progress dialog raises TaskRunnerCancel; the shared cancel flag
    ''' ScheduleJobs.IsInitialized is raised at the same moment.
    ''' </summary>
    Private mTaskRunnerCancel As Boolean = False
    ''' <summary>
    ''' Invoked in the worker's Finally, so the application ends whether the worker finished,
    ''' stopped early or threw.
    ''' </summary>
    Private StopProcess As New StopDelegate(AddressOf CloseForm)

    ''' <summary>
    ''' Because this field is WithEvents, each assignment moves the StatusUpdate,
    ''' ProgressStyleChanged and TaskRunnerCancel handlers to the new object, so the form always
    ''' follows the current dialog. Assignments come from lazy creation, from the per-report
    ''' GetReportCollectionProcess result in CollectData2 and from ProgressDialogSetter.
    ''' </summary>
    Private WithEvents mReportManager As ProgressDialog

    ''' <summary>
    ''' Runs on the UI thread before OnShown starts the worker. When ScheduleJobs.IsBusy is False,
    ''' nothing is prepared and the form closes and disposes itself, which OnShown then detects
    ''' through IsDisposed.
    ''' </summary>
    Private Sub TaskRunner_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Me.Refresh()
            If ScheduleJobs.IsBusy Then
                StartTimeLabel.Text = "Start Time : " & Now.ToLongDateString & " " & Now.ToLongTimeString
                Me.Text = "ARKSP - Task Runner for '" & ScheduleJobs.TaskName & "'"

                ' PrepareRun runs here on the UI thread and finishes before OnShown starts the
                ' worker thread.
                ScheduleJobs.PrepareRun()

                ' Setting Progress Bar property
                ReportProgressBar.Style = ProgressBarStyle.Marquee
                ' The report bar stays a moving marquee until the dialog's ProgressStyleChanged
                ' event switches it. The overall bar uses blocks because TaskRunnerStatusUpdate
                ' sets its Value from RuntimeConfig.OverallPercentage.
                ReportProgressBar.MarqueeAnimationSpeed = 60
                OverallProgressBar.Style = ProgressBarStyle.Blocks
            Else
                Me.Close()
                Me.Dispose()
            End If
        Catch Ex As Exception
            ' An exception here is only logged. The form stays open and OnShown still starts the
            ' worker.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ModName, "TaskRunner_Load()", Ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Starts the run once the form is visible. The thread starts before the stopwatch, and
    ''' ElapsedTimer_Tick only updates the time label while the stopwatch runs, so the label keeps
    ''' its designed text until this point.
    ''' </summary>
    Protected Overrides Sub OnShown(ByVal e As System.EventArgs)
        Try
            ' Mono raises Shown even for a form that closed itself in Load; that form runs nothing.
            If IsDisposed Then Return
            td.Name = "ARKSPTaskRunnerProcess"
            'set the priority of the thread to the above normal
            td.Priority = ThreadPriority.AboveNormal
            ' A Thread object can be started only once, so the form supports a single run. If
            ' starting fails, the error is logged and the form stays open with no worker to end
            ' it.
            td.Start()
            ScheduleJobs.RunStopwatch.Start()

        Catch Ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ModName, "OnShown", Ex.Message)
        Finally
            ' The Finally also runs after the early Return for a disposed form, so handlers
            ' receive the Shown event in every case.
            MyBase.OnShown(e)
        End Try
    End Sub

    ''' <summary>
    ''' While the worker is alive, closing is never silent: the worker is suspended during the
    ''' prompt so it does not move on while the user decides, and every branch resumes it. If the
    ''' worker has already ended, or closes the window itself, the close goes ahead unchanged.
    ''' </summary>
    Protected Overrides Sub OnClosing(ByVal e As System.ComponentModel.CancelEventArgs)
        ' The worker ends the run itself through Application.Exit; that close must not suspend it.
        If td.IsAlive AndAlso Thread.CurrentThread IsNot td Then
            td.Suspend()
            Dim bCancel As Boolean = False
            ' MessageBox.Show returns a DialogResult. The cast to MsgBoxResult still compares
            ' correctly because Yes has the value 6 in both enumerations.
            Dim SchedCancel As MsgBoxResult = CType(MessageBox.Show("This action will terminate the data collection process." + vbCrLf + vbCrLf + _
            "Are you sure you want to proceed?", "ARKSP Task Runner", MessageBoxButtons.YesNo, MessageBoxIcon.Question), MsgBoxResult)
            If (SchedCancel = MsgBoxResult.Yes) Then
                bCancel = True
            End If

            ' AndAlso calls CanCancel only after a Yes. CanCancel itself raises
            ' ScheduleJobs.IsInitialized and disables the dialog's cancel button, so once the user
            ' answers Yes, CollectData2 stops at its next check before a report, even if the
            ' window stays open.
            If bCancel = True AndAlso CanCancel() Then
                ScheduleJobs.IsInitialized = False

                td.Resume()
                td.Abort()
                td.Join()

                e.Cancel = False
                Me.Invoke(SetEnabled, False)

                Me.Invoke(New EventHandler(AddressOf CloseForm))
            Else
                ' Setting e.Cancel keeps the window open. The resumed thread carries on from where
                ' it was paused; the cancel flag is raised only if CanCancel ran.
                e.Cancel = True
                td.Resume()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Body of the worker thread, and the order of its steps matters. The log folder is set up
    ''' before anything else is logged, and ExportedReportRecords is emptied before any report runs.
    ''' The SharePoint version check gates the whole run, and CollectReportDetails fills
    ''' ScheduledTasks before CollectData2 walks it. FillCanceledReports must add the missing
    ''' reports before UpdateHistoryDatabase turns ExportedReportRecords into history rows. An empty
    ''' task name does nothing, and every path, including exceptions, ends in StopProcess.
    ''' </summary>
    Private Sub ARKSPSchedule_Shown()

        Try
            Me.Refresh()
            ' With no task name, nothing is created, collected or written; the Finally still exits
            ' the application.
            If ScheduleJobs.TaskName <> "" Then

                ' Creating Power Reports Folder in ErrorLog Folder
                CreatePowerReportsFolder()
                ' Emptied before any report is collected, so that FillCanceledReports and
                ' UpdateHistoryDatabase see only the records added during this run.
                ScheduleJobs.ExportedReportRecords.Clear()
                ' Kept for CollectData2, which passes IsScheduledRun to each report's
                ' GetReportDetails call.
                ScheduleJobs.IsScheduledRun = ScheduleJobs.DetermineScheduledRun()

                ' Get the SharePoint Version
                If Not ScheduleJobs.IsScheduledRun Then
                    GetSPVersion()
                Else
                    ' Only a scheduled run shows the cancel button. Both branches then read the
                    ' SharePoint version, which sets IsRunInProgress.
                    CancelButton.Visible = True
                    GetSPVersion()
                End If

                ' GetSPVersion set this just above. It is True only when a non-empty version
                ' string was read, and False when reading it threw or returned empty.
                If ScheduleJobs.IsRunInProgress Then

                    ' Get Task Name, Report Names and Report details
                    CollectReportDetails()

                    ' Check if the database and table are created and proceed
                    If SqlDatabase.CheckAndCreateSQLDBTables(ScheduleJobs.SiteUrl, ScheduleJobs.IsRunNow, ScheduleJobs.TaskName) Then

                        ' Runs only when the task database and its tables could be checked or
                        ' created. FinalizeTaskData follows once every report has been handled or
                        ' the loop has stopped on cancel.
                        CollectData2()
                        SqlDatabase.FinalizeTaskData(ScheduleJobs.SiteUrl, ScheduleJobs.IsRunNow, ScheduleJobs.TaskName)

                        ' Collects the reports which were canceled before completion.
                        FillCanceledReports(False, False)

                        ' Update the task history.
                        UpdateHistoryDatabase(False)

                        ' Dispose Global Collection
                        If ScheduleJobs.ScheduledTasks IsNot Nothing Then
                            ' The shared collections are released only on this path, and only
                            ' after UpdateHistoryDatabase has read ExportedReportRecords; the
                            ' failure branches below leave them set.
                            ScheduleJobs.ScheduledTasks = Nothing
                        End If

                        ' Dispose Global Collection
                        If ScheduleJobs.ExportedReportRecords IsNot Nothing Then
                            ScheduleJobs.ExportedReportRecords = Nothing
                        End If

                        ' Dispose Global Collection
                        If ScheduleJobs.ExportedReportCounts IsNot Nothing Then
                            ScheduleJobs.ExportedReportCounts = Nothing
                        End If

                        ' Dispose Global Collection
                        If ScheduleJobs.ExportedReportNames IsNot Nothing Then
                            ScheduleJobs.ExportedReportNames = Nothing
                        End If

                        ' Unlike most entries, the message goes in the first argument and the
                        ' other two are empty.
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("Scheduled task '" & ScheduleJobs.TaskName & "' completed.", "", "")

                    Else

                        ' No report was collected, so ExportedReportRecords normally has no
                        ' records here. UpdateHistoryDatabase then writes a single task row marked
                        ' Terminated with errors.
                        UpdateHistoryDatabase(False)
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ModName, "ARKSPSchedule_Shown()", "Unable to continue Sharepoint data collection as database cannot be created.")
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("Scheduled task '" & ScheduleJobs.TaskName & "' completed.", "", "")
                    End If

                Else
                    ' Reached when the SharePoint version could not be read. The history is still
                    ' updated, normally with the single task row used for a run without report
                    ' records.
                    UpdateHistoryDatabase(False)
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ModName, "ARKSPSchedule_Shown()", "Unable to get the SharePoint version. Ensure currently logged on user account is an Application Pool user account or a member of Administrators group in SharePoint Server and Database Server.")
                End If

            End If

        Catch Ex As Exception
            ' Any exception from the steps above is logged here and the remaining steps are
            ' skipped. History already written to the file stays there.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ModName, "ARKSPSchedule_Shown()", Ex.Message)
        Finally
            ' Calling Invoke on the delegate runs CloseForm synchronously on this worker thread;
            ' it does not marshal to the UI thread. The close it triggers therefore comes from td,
            ' which OnClosing checks for.
            StopProcess.Invoke()
        End Try

    End Sub

    ''' <summary>
    ''' Has the EventHandler signature, so it can be wrapped in an EventHandler and run on the UI
    ''' thread through Me.Invoke. Its body matches the parameterless overload.
    ''' </summary>
    Private Sub CloseForm(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ScheduleJobs.RunStopwatch.Stop()
        Application.Exit()
    End Sub

    ''' <summary>This procedure is to cancel
    ''' the collection of data and end the
    ''' process.</summary>
    Private Sub CloseForm()
        ' Stopping the stopwatch first freezes the elapsed time that ElapsedTimer_Tick shows at
        ' the end of the run.
        ScheduleJobs.RunStopwatch.Stop()
        ' Application.Exit closes the open forms and ends the message loops, which ends the run.
        Application.Exit()
    End Sub

    ' Updates the task history (removes the records added at the start of the run first).
    Public Sub UpdateHistoryDatabase(Optional ByVal addTask As Boolean = False)
        Dim strTodaysDate As String
        Dim objTaskHistoryDataTable As DataTable
        Dim sqlDts As New DataSet
        objTaskHistoryDataTable = New DataTable("TaskHistory")
        Dim breakDateTime As Date
        Dim DataCollectionStatus As String

        Try
            ' Runs in both modes. At the end of a run it removes this run's provisional rows so
            ' that the final rows replace them. When provisional rows are being added, it first
            ' removes any left by an earlier call with the same start time, so repeated calls do
            ' not pile up duplicates.
            DeleteInitiallyAddedRecords()
            ' TaskStatus starts empty and ends as "Completed Successfully." when no report left a
            ' message.
            ScheduleJobs.TaskStatus = ""
            'Collect and format the current date.
            strTodaysDate = Now.Day & "/" & Format(Now, "MMM") & "/" & Now.Year & " " & _
                            Now.Hour & ":" & Now.Minute & ":" & Now.Second
            DataCollectionStatus = Environment.UserDomainName & "\" & Environment.UserName
            'Convert the date so that is it a valid DateTime item.
            ScheduleJobs.RunEndTime = CDate(strTodaysDate)
            ' The table is added to the DataSet and given its schema before ReadXml. ReadXml
            ' therefore fills this same TaskHistory table with the file's rows, and the later
            ' reassignment from sqlDts.Tables returns that table.
            sqlDts.Tables.Add(objTaskHistoryDataTable)
            'Write the schema of the database.
            TaskDatabase.CreateTaskHistoryDatableSchema(objTaskHistoryDataTable)
            'Try to read the databast to see if it already exists.
            If File.Exists(ScheduleJobs.TaskHistoryFilePath) Then
                ' Without the file the table stays empty, and the WriteXml calls below create a
                ' file holding only this run's rows.
                sqlDts.ReadXml(ScheduleJobs.TaskHistoryFilePath)
                'If a new table is successfully filled, use that instead..
                objTaskHistoryDataTable = sqlDts.Tables("TaskHistory")
            End If

            'Check to see if the TaskHistory-table exists.
            If objTaskHistoryDataTable IsNot Nothing Then
                ' addTask False is the end-of-run write, with real End Time values and status
                ' handling. addTask True writes provisional Running rows whose End Time is
                ' PlaceholderDate, the marker the delete helpers look for.
                If Not addTask Then
                    ' Writes one row per export record when there is at least one; otherwise
                    ' writes a single task-level row without report columns.
                    If ScheduleJobs.ExportedReportRecords.Count > 0 Then
                        For CntRow As Integer = 0 To ScheduleJobs.ExportedReportRecords.Count - 1
                            ' Add task to collection.
                            Dim objRow As DataRow = objTaskHistoryDataTable.NewRow()
                            'Add the item to the collection.
                            objRow.Item("Task Name") = ScheduleJobs.TaskName
                            objRow.Item("Report Name") = ScheduleJobs.ExportedReportRecords(CntRow).ReportName
                            objRow.Item("Start Time") = ScheduleJobs.RunStartTime
                            objRow.Item("Exported Path") = ScheduleJobs.ExportedReportRecords(CntRow).ExportPath
                            objRow.Item("Exported Format") = ScheduleJobs.ExportedReportRecords(CntRow).ExportFormat
                            objRow.Item("End Time") = ScheduleJobs.RunEndTime
                            objRow.Item("Published Path") = ScheduleJobs.ExportedReportRecords(CntRow).PublishPath
                            objRow.Item("Published Format") = ScheduleJobs.ExportedReportRecords(CntRow).PublishFormat
                            objRow.Item("Published Option") = ScheduleJobs.ExportedReportRecords(CntRow).PublishOption
                            objRow.Item("Email Outbound Address") = ScheduleJobs.ExportedReportRecords(CntRow).EmailRecipients
                            objRow.Item("Email Attachment Format") = ScheduleJobs.ExportedReportRecords(CntRow).AttachmentFormat
                            objRow.Item("Log File Path") = ScheduleJobs.ExportedReportRecords(CntRow).LogFilePath
                            objRow.Item("URL") = ScheduleJobs.ExportedReportRecords(CntRow).ReportUrl
                            objRow.Item("Scope") = ScheduleJobs.ExportedReportRecords(CntRow).ReportScope
                            objRow.Item("Printer Name") = ScheduleJobs.ExportedReportRecords(CntRow).PrinterName
                            objRow.Item("List Template") = ScheduleJobs.ExportedReportRecords(CntRow).ListTemplate
                            objRow.Item("Criteria") = ScheduleJobs.ExportedReportRecords(CntRow).Criteria
                            objRow.Item("Group By") = ScheduleJobs.ExportedReportRecords(CntRow).GroupByColumn
                            objRow.Item("Days") = ScheduleJobs.ExportedReportRecords(CntRow).DaysRange
                            ' Run As User is filled only in these final rows; the provisional rows
                            ' and the no-report row leave it empty.
                            objRow.Item("Run As User") = DataCollectionStatus
                            objRow.Item("Database Name") = ScheduleJobs.SiteUrl

                            ' Any run message marks the task incomplete. Each row overwrites
                            ' TaskStatus, so the last report with a message decides between
                            ' "Incomplete." and "Evaluation period expired.".
                            If ScheduleJobs.ExportedReportRecords(CntRow).RunMessage <> "" Then
                                objRow.Item("Report Status") = ScheduleJobs.ExportedReportRecords(CntRow).RunMessage
                                If ScheduleJobs.ExportedReportRecords(CntRow).RunMessage = "Evaluation period expired." Then
                                    ScheduleJobs.TaskStatus = "Evaluation period expired."
                                Else
                                    ScheduleJobs.TaskStatus = "Incomplete."
                                End If
                            Else
                                ' A report without a message counts as successful and leaves
                                ' TaskStatus as earlier rows set it. Example: messages empty, X
                                ' and empty give rows "Completed Successfully.", X and "Completed
                                ' Successfully.", and TaskStatus "Incomplete.". TaskStatus was
                                ' reset to empty above, so any status RemovedCanceledDetails set
                                ' earlier is discarded; a canceled report's message makes the task
                                ' "Incomplete.".
                                objRow.Item("Report Status") = "Completed Successfully."
                            End If

                            'Write the row to the table.
                            objTaskHistoryDataTable.Rows.Add(objRow)

                            If objRow IsNot Nothing Then
                                objRow = Nothing
                            End If
                        Next
                        ' Tables(0) is the TaskHistory table added first. WriteXml rewrites the
                        ' whole file with the earlier rows plus this run's rows.
                        sqlDts.Tables(0).WriteXml(ScheduleJobs.TaskHistoryFilePath)
                        ' The final rows carry RunEndTime as End Time, so this value lets
                        ' UpdateTaskStatus2 at the end find exactly these rows.
                        breakDateTime = ScheduleJobs.RunEndTime
                    Else

                        ' Add task with no reports to the table.
                        Dim objRow As DataRow = objTaskHistoryDataTable.NewRow()
                        'Add the item to the collection.
                        objRow.Item("Task Name") = ScheduleJobs.TaskName
                        objRow.Item("Start Time") = ScheduleJobs.RunStartTime
                        objRow.Item("End Time") = ScheduleJobs.RunEndTime
                        ' With no report record, the log path comes from
                        ' ScheduleJobs.ErrorLogWriter instead of from a record.
                        objRow.Item("Log File Path") = ScheduleJobs.ErrorLogWriter.ErrorLogFile
                        objRow.Item("Database Name") = ScheduleJobs.SiteUrl

                        ' No record rows ran, so TaskStatus is normally still the empty value set
                        ' above. A run without report records is therefore marked "Terminated with
                        ' errors.".
                        If ScheduleJobs.TaskStatus = "" Then
                            ScheduleJobs.TaskStatus = "Terminated with errors."
                            objRow.Item("Task Status") = ScheduleJobs.TaskStatus
                            UpdateTaskStatus2(breakDateTime)
                        End If

                        'Write the row to the table.
                        objTaskHistoryDataTable.Rows.Add(objRow)

                        If objRow IsNot Nothing Then
                            objRow = Nothing
                        End If
                        sqlDts.Tables(0).WriteXml(ScheduleJobs.TaskHistoryFilePath)
                    End If
                Else

                    ' Writes provisional rows marked Running, one per current record. With no
                    ' records, nothing is added but the file is still rewritten.
                    For CntRow As Integer = 0 To ScheduleJobs.ExportedReportRecords.Count - 1

                        ' Add task to collection.
                        Dim objRow As DataRow = objTaskHistoryDataTable.NewRow()
                        'Add the item to the collection.
                        objRow.Item("Task Status") = "Running"
                        objRow.Item("Task Name") = ScheduleJobs.TaskName
                        objRow.Item("Report Name") = ScheduleJobs.ExportedReportRecords(CntRow).ReportName
                        objRow.Item("Start Time") = ScheduleJobs.RunStartTime
                        objRow.Item("Exported Path") = ScheduleJobs.ExportedReportRecords(CntRow).ExportPath
                        objRow.Item("Exported Format") = ScheduleJobs.ExportedReportRecords(CntRow).ExportFormat
                        ' PlaceholderDate as End Time marks these rows as provisional;
                        ' DeleteInitiallyAddedRecords and DeleteInitiallyAddedRecord select on
                        ' exactly this value.
                        objRow.Item("End Time") = ScheduleJobs.PlaceholderDate
                        objRow.Item("Published Path") = ScheduleJobs.ExportedReportRecords(CntRow).PublishPath
                        objRow.Item("Published Format") = ScheduleJobs.ExportedReportRecords(CntRow).PublishFormat
                        objRow.Item("Email Outbound Address") = ScheduleJobs.ExportedReportRecords(CntRow).EmailRecipients
                        objRow.Item("Email Attachment Format") = ScheduleJobs.ExportedReportRecords(CntRow).AttachmentFormat
                        objRow.Item("Published Option") = ScheduleJobs.ExportedReportRecords(CntRow).PublishOption
                        objRow.Item("Log File Path") = ScheduleJobs.ExportedReportRecords(CntRow).LogFilePath
                        objRow.Item("URL") = ScheduleJobs.ExportedReportRecords(CntRow).ReportUrl
                        objRow.Item("Scope") = ScheduleJobs.ExportedReportRecords(CntRow).ReportScope
                        objRow.Item("Printer Name") = ScheduleJobs.ExportedReportRecords(CntRow).PrinterName
                        objRow.Item("List Template") = ScheduleJobs.ExportedReportRecords(CntRow).ListTemplate
                        objRow.Item("Criteria") = ScheduleJobs.ExportedReportRecords(CntRow).Criteria
                        objRow.Item("Group By") = ScheduleJobs.ExportedReportRecords(CntRow).GroupByColumn
                        objRow.Item("Days") = ScheduleJobs.ExportedReportRecords(CntRow).DaysRange
                        objRow.Item("Database Name") = ScheduleJobs.SiteUrl

                        'Write the row to the table
                        objTaskHistoryDataTable.Rows.Add(objRow)

                        If objRow IsNot Nothing Then
                            objRow = Nothing
                        End If
                    Next
                    sqlDts.Tables(0).WriteXml(ScheduleJobs.TaskHistoryFilePath)
                    breakDateTime = ScheduleJobs.PlaceholderDate
                End If

            End If

            'Release all the reources.
            sqlDts = Nothing
            If objTaskHistoryDataTable IsNot Nothing Then
                objTaskHistoryDataTable = Nothing
            End If
            ' Only the end-of-run write sets a final task status. An empty TaskStatus, meaning no
            ' row carried a message, becomes "Completed Successfully.". UpdateTaskStatus2 then
            ' stamps that status on the rows of this task whose Start Time and End Time match.
            If Not addTask Then
                If ScheduleJobs.TaskStatus = "" Then
                    ScheduleJobs.TaskStatus = "Completed Successfully."
                End If
                UpdateTaskStatus2(breakDateTime)
            End If
        Catch Ex As Exception
            ' Any failure, such as an unreadable history file, is only logged and the caller
            ' carries on. TaskStatus may already have been reset to empty by that point.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ModName, "UpdateDatabaseWithTaskHistoryDetails()", Ex.Message)
        End Try
    End Sub

    ' Updates Database with Report Status.
    Public Sub UpdateReportStatus()
        Dim objTaskHistoryDataTable As DataTable
        Dim sqlDts As New DataSet
        objTaskHistoryDataTable = New DataTable("TaskHistory")
        Try
            ' Works only on the last entry of ExportedReportRecords, the one added most recently.
            ' Its provisional row is deleted first, and a row with its outcome is added in its
            ' place. An empty list or an empty report name leaves the file untouched.
            If ScheduleJobs.ExportedReportRecords IsNot Nothing AndAlso ScheduleJobs.ExportedReportRecords.Count > 0 Then
                Dim cnt As Integer = ScheduleJobs.ExportedReportRecords.Count - 1
                If ScheduleJobs.ExportedReportRecords(cnt).ReportName <> "" Then
                    DeleteInitiallyAddedRecord(ScheduleJobs.ExportedReportRecords(cnt).ReportName, ScheduleJobs.ExportedReportRecords(cnt).ReportUrl)
                End If
            End If

            'Add the new table to the collection.
            sqlDts.Tables.Add(objTaskHistoryDataTable)

            'Write the schema for the database.
            TaskDatabase.CreateTaskHistoryDatableSchema(objTaskHistoryDataTable)

            'If the table exists already, read it into the collection so that we can add to it.
            If File.Exists(ScheduleJobs.TaskHistoryFilePath) Then
                ' The delete above has already rewritten the file, so this read sees the history
                ' without the old provisional row.
                sqlDts.ReadXml(ScheduleJobs.TaskHistoryFilePath)
                objTaskHistoryDataTable = sqlDts.Tables("TaskHistory")
            End If

            'Add the row to the collectioin and write the collection to a file.
            If objTaskHistoryDataTable IsNot Nothing Then
                If ScheduleJobs.ExportedReportRecords IsNot Nothing AndAlso ScheduleJobs.ExportedReportRecords.Count > 0 Then
                    Dim cnt As Integer = ScheduleJobs.ExportedReportRecords.Count - 1
                    If ScheduleJobs.ExportedReportRecords(cnt).ReportName <> "" Then
                        'Assign the appropriate information.
                        Dim objRow As DataRow = objTaskHistoryDataTable.NewRow()
                        objRow.Item("Task Name") = ScheduleJobs.TaskName
                        objRow.Item("Report Name") = ScheduleJobs.ExportedReportRecords(cnt).ReportName
                        objRow.Item("Start Time") = ScheduleJobs.RunStartTime
                        objRow.Item("Exported Path") = ScheduleJobs.ExportedReportRecords(cnt).ExportPath
                        objRow.Item("Exported Format") = ScheduleJobs.ExportedReportRecords(cnt).ExportFormat
                        ' End Time stays PlaceholderDate and Task Status is Running, so this row
                        ' is itself still provisional. DeleteInitiallyAddedRecords removes it at
                        ' the end of the run, and UpdateHistoryDatabase then writes the final row.
                        objRow.Item("End Time") = ScheduleJobs.PlaceholderDate
                        objRow.Item("Published Path") = ScheduleJobs.ExportedReportRecords(cnt).PublishPath
                        objRow.Item("Published Format") = ScheduleJobs.ExportedReportRecords(cnt).PublishFormat
                        objRow.Item("Published Option") = ScheduleJobs.ExportedReportRecords(cnt).PublishOption
                        objRow.Item("Log File Path") = ScheduleJobs.ExportedReportRecords(cnt).LogFilePath
                        objRow.Item("URL") = ScheduleJobs.ExportedReportRecords(cnt).ReportUrl
                        objRow.Item("Scope") = ScheduleJobs.ExportedReportRecords(cnt).ReportScope
                        objRow.Item("Printer Name") = ScheduleJobs.ExportedReportRecords(cnt).PrinterName
                        objRow.Item("List Template") = ScheduleJobs.ExportedReportRecords(cnt).ListTemplate
                        objRow.Item("Criteria") = ScheduleJobs.ExportedReportRecords(cnt).Criteria
                        objRow.Item("Group By") = ScheduleJobs.ExportedReportRecords(cnt).GroupByColumn
                        objRow.Item("Days") = ScheduleJobs.ExportedReportRecords(cnt).DaysRange
                        ' The report's own message, when present, becomes its status; otherwise
                        ' the report is shown as completed.
                        If ScheduleJobs.ExportedReportRecords(cnt).RunMessage <> "" Then
                            objRow.Item("Report Status") = ScheduleJobs.ExportedReportRecords(cnt).RunMessage
                        Else
                            objRow.Item("Report Status") = "Completed Successfully."
                        End If
                        objRow.Item("Task Status") = "Running"

                        'Write the row to the table.
                        objTaskHistoryDataTable.Rows.Add(objRow)
                        If objRow IsNot Nothing Then
                            objRow = Nothing
                        End If
                        'Write the data to the xml.
                        sqlDts.Tables("TaskHistory").WriteXml(ScheduleJobs.TaskHistoryFilePath)
                    End If
                End If
            End If
        Catch Ex As Exception
            ' Failures are only logged. The file keeps whatever the delete step already wrote.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ModName, "UpdateDatabaseWithReportStatus()", Ex.Message)
        Finally
            sqlDts = Nothing
            objTaskHistoryDataTable = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Sets Task Status to TaskStatus on every row of this task whose Start Time and End Time
    ''' equal this run's values. The dates are compared as text, so the stored text must match CStr
    ''' of the same Date values.
    ''' </summary>
    Public Sub UpdateTaskStatus2(ByVal sdate As Date)
        Dim objTaskHistoryDataTable As DataTable
        Dim sqlDts As New DataSet
        objTaskHistoryDataTable = New DataTable("TaskHistory")
        Try
            sqlDts.Tables.Add(objTaskHistoryDataTable)
            'See if File exists with the db schema already 
            If File.Exists(ScheduleJobs.TaskHistoryFilePath) Then
                ' Nothing happens when the history file is missing. Otherwise the schema is
                ' applied before ReadXml, so the rows load into the defined columns.
                TaskDatabase.CreateTaskHistoryDatableSchema(objTaskHistoryDataTable)
                sqlDts.ReadXml(ScheduleJobs.TaskHistoryFilePath)
                objTaskHistoryDataTable = sqlDts.Tables("TaskHistory")
                Try
                    ' jj counts rows alongside the For Each, so Rows.Item(jj) is the same row as
                    ' row.
                    Dim jj As Int32 = 0
                    For Each row As DataRow In objTaskHistoryDataTable.Rows
                        If row.Item("Task Name") = ScheduleJobs.TaskName AndAlso row.Item("Start Time") = CStr(ScheduleJobs.RunStartTime) AndAlso row.Item("End Time") = CStr(sdate) Then
                            ' Changing a field value does not change the Rows collection, so the
                            ' For Each keeps enumerating after an update.
                            objTaskHistoryDataTable.Rows.Item(jj).Item("Task Status") = ScheduleJobs.TaskStatus
                        End If
                        jj = jj + 1
                    Next
                Catch Ex As Exception
                    ' A failure in the matching loop is logged with its own prefix. The file is
                    ' still written below, which keeps the rows updated before the failure.
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ModName, "UpdateTaskStatus()", "Status Checking--" & Ex.Message)
                End Try
                sqlDts.Tables(0).WriteXml(ScheduleJobs.TaskHistoryFilePath)
            End If
        Catch Ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ModName, "UpdateTaskStatus()", Ex.Message)
        Finally
            sqlDts = Nothing
            objTaskHistoryDataTable = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Removes the provisional row of one report. The report is matched on task, run start time,
    ''' placeholder end time, report name and URL. ExportedReport.ReportUrl holds the report URL,
    ''' as FillCanceledReports also assumes.
    ''' </summary>
    Private Sub DeleteInitiallyAddedRecord(ByVal strreportname As String, ByVal strreportUrl As String)
        Dim objTaskHistoryDataTable As DataTable
        Dim sqlDts As New DataSet
        objTaskHistoryDataTable = New DataTable("TaskHistory")

        Try
            sqlDts.Tables.Add(objTaskHistoryDataTable)
            If File.Exists(ScheduleJobs.TaskHistoryFilePath) Then
                ' Without the history file, nothing is read, deleted or written.
                TaskDatabase.CreateTaskHistoryDatableSchema(objTaskHistoryDataTable)
                sqlDts.ReadXml(ScheduleJobs.TaskHistoryFilePath)
                objTaskHistoryDataTable = sqlDts.Tables("TaskHistory")
                ' Task name, report name and URL go through EscapeFilterValue so an apostrophe
                ' cannot end the quoted literal early. For example, a report named Team's List is
                ' written as 'Team''s List' in the filter.
                Dim rows() As DataRow = objTaskHistoryDataTable.Select("[Task Name]='" & EscapeFilterValue(ScheduleJobs.TaskName) & "' AND [Start Time]='" & CStr(ScheduleJobs.RunStartTime) & _
                                            "' AND [End Time]='#" & ScheduleJobs.PlaceholderDate.ToString & "#' AND [Report Name]='" & EscapeFilterValue(strreportname) & "' AND [URL]='" & EscapeFilterValue(strreportUrl) & "'")
                ' Select returns an array, so removing rows while walking it does not disturb the
                ' loop, as removing from Rows inside a For Each over Rows would.
                For Each tRow As DataRow In rows
                    objTaskHistoryDataTable.Rows.Remove(tRow)
                Next
                ' The file is rewritten even when no row matched.
                sqlDts.Tables("TaskHistory").WriteXml(ScheduleJobs.TaskHistoryFilePath)
            End If
        Catch Ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ModName, "DeleteInitiallyAddedRecord()", Ex.Message)
        Finally
            sqlDts = Nothing
            objTaskHistoryDataTable = Nothing
        End Try
    End Sub

    ' Deletes the incomplete task records added at the start of the current run.
    Private Sub DeleteInitiallyAddedRecords()
        Dim objTaskHistoryDataTable As DataTable
        Dim sqlDts As New DataSet
        objTaskHistoryDataTable = New DataTable("TaskHistory")

        Try
            sqlDts.Tables.Add(objTaskHistoryDataTable)
            'if file exists with the db schema, read it and remove the rows from the table if started and ended time matches. 
            'After removing the row, write the table into the file
            If File.Exists(ScheduleJobs.TaskHistoryFilePath) Then
                TaskDatabase.CreateTaskHistoryDatableSchema(objTaskHistoryDataTable)
                sqlDts.ReadXml(ScheduleJobs.TaskHistoryFilePath)
                objTaskHistoryDataTable = sqlDts.Tables("TaskHistory")
                ' Same match as DeleteInitiallyAddedRecord but without report name and URL, so
                ' every provisional row of this task and start time is removed, whatever report it
                ' belongs to. Rows from other runs have a different Start Time and stay.
                Dim rows() As DataRow = objTaskHistoryDataTable.Select("[Task Name]='" & EscapeFilterValue(ScheduleJobs.TaskName) & "' AND [Start Time]='" & CStr(ScheduleJobs.RunStartTime) & _
                                            "' AND [End Time]='#" & ScheduleJobs.PlaceholderDate.ToString & "#'")
                For Each Trow As DataRow In rows
                    objTaskHistoryDataTable.Rows.Remove(Trow)
                Next
                sqlDts.Tables("TaskHistory").WriteXml(ScheduleJobs.TaskHistoryFilePath)
            End If
        Catch Ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ModName, "DeleteInitiallyAddedRecords()", Ex.Message)
        Finally
            sqlDts = Nothing
            objTaskHistoryDataTable = Nothing
        End Try
    End Sub

    ' Doubles the apostrophes of a value placed in a DataTable filter expression.
    Private Shared Function EscapeFilterValue(ByVal value As String) As String
        ' Nothing is returned unchanged; when joined into a filter with &, it then acts as an
        ' empty string.
        If value Is Nothing Then
            Return value
        End If
        ' Doubling is how a quote is written inside a single-quoted literal in a DataTable filter;
        ' Team's becomes Team''s.
        Return value.Replace("'", "''")
    End Function

    ' Report Collection starts from this procedure.
    Public Sub CollectReportDetails()

        Me.Refresh()
        ' Update Overall Status in Progress Bar
        If mReportManager Is Nothing Then
            ' Created on first use. CollectData2 makes the same check before each report and later
            ' replaces this object with each report's own progress process.
            mReportManager = New ProgressDialog
        End If
        mReportManager.Start("Collecting report details from database...", 0)

        ' Fetch Report details from the settings file
        LoadReportSettings()

    End Sub

    ''' <summary>
    ''' Chooses the per-run folder and points the active error log at it when it can be written.
    ''' Example: a task named Weekly with run id R gives PowerReports\Weekly\R under
    ''' ApplicationPath, or PowerReports\Weekly\Weekly-ARKSP-RUNNOW\R for a run-now task. When
    ''' PowerReports cannot be created or the permission check fails, the log keeps its current
    ''' path, and that path is used for the log file name and the copied settings.
    ''' </summary>
    Private Sub CreatePowerReportsFolder()
        Dim strErrorLogPath As String = ""

        Try
            If ScheduleJobs.TaskName <> "" Then
                If Not ScheduleJobs.IsRunNow Then
                    strErrorLogPath = RuntimeConfig.ApplicationPath & "\PowerReports\" & ScheduleJobs.TaskName & "\" & ScheduleJobs.CurrentRunId
                Else
                    strErrorLogPath = RuntimeConfig.ApplicationPath & "\PowerReports\" & ScheduleJobs.TaskName & "\" & ScheduleJobs.TaskName & "-ARKSP-RUNNOW\" & ScheduleJobs.CurrentRunId
                End If
                If CreatePowerReportsFolderTest() Then
                    ' Write permission is tested on the task folder when it already exists,
                    ' otherwise on the PowerReports folder; the per-run folder itself is not
                    ' tested.
                    If Directory.Exists(RuntimeConfig.ApplicationPath & "\PowerReports\" & ScheduleJobs.TaskName) Then
                        If ScheduleJobs.VerifyWritePermissionOnFolder2(RuntimeConfig.ApplicationPath & "\PowerReports\" & ScheduleJobs.TaskName) Then
                            ErrorLog.ActiveErrorLogWriter.ErrorLogPath = strErrorLogPath
                        Else
                            strErrorLogPath = ErrorLog.ActiveErrorLogWriter.ErrorLogPath
                        End If
                    ElseIf ScheduleJobs.VerifyWritePermissionOnFolder2(RuntimeConfig.ApplicationPath & "\PowerReports") Then
                        ErrorLog.ActiveErrorLogWriter.ErrorLogPath = strErrorLogPath
                    Else
                        strErrorLogPath = ErrorLog.ActiveErrorLogWriter.ErrorLogPath
                    End If
                Else
                    strErrorLogPath = ErrorLog.ActiveErrorLogWriter.ErrorLogPath
                End If

                ' Joins the chosen folder with the file name of the active log file. Only the name
                ' is taken, so the folder part of ErrorLogFile does not matter.
                mLogFilePath = strErrorLogPath & "\" & System.IO.Path.GetFileName(ErrorLog.ActiveErrorLogWriter.ErrorLogFile)
                errLog = New ApplicationFileLogWriter(mLogFilePath, "Admin Report Kit for SharePoint 2007", False)
                ' Written after ErrorLogPath may have changed, and before any report work starts.
                ErrorLog.ActiveErrorLogWriter.WriteToLog("Scheduled task '" & ScheduleJobs.TaskName & "' started.", "", "")

                ' Copy Server Settings file
                WriteServerSettingsFile(strErrorLogPath, ScheduleJobs.TaskName)
            End If

        Catch Ex As Exception
            ' A failure is logged and the worker continues with whatever log path is in effect.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ModName, "CreatePowerReportsFolder()", Ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Copies the settings file that matches the run mode into the run folder as
    ''' ServerSettings.xml. A run-now task named Weekly uses ARKSPSettings\ARKSP-Weekly-RUNNOW.xml;
    ''' other runs use ARKSPSettings\ServerSettings.xml. A missing source is skipped. File.Copy
    ''' without overwrite throws when the target already exists, and that exception is logged.
    ''' </summary>
    Public Sub WriteServerSettingsFile(ByVal strFolder As String, ByVal strTaskName As String)
        Try
            If ScheduleJobs.IsRunNow Then
                If System.IO.File.Exists(RuntimeConfig.ApplicationPath & "\ARKSPSettings\ARKSP-" & strTaskName & "-RUNNOW.xml") Then
                    File.Copy(RuntimeConfig.ApplicationPath & "\ARKSPSettings\ARKSP-" & strTaskName & "-RUNNOW.xml", strFolder & "\ServerSettings.xml")
                End If
            Else
                If System.IO.File.Exists(RuntimeConfig.ApplicationPath & "\ARKSPSettings\ServerSettings.xml") Then
                    File.Copy(RuntimeConfig.ApplicationPath & "\ARKSPSettings\ServerSettings.xml", strFolder & "\ServerSettings.xml")
                End If
            End If
        Catch Ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ModName, "WriteSQLServerSettingsInXMLFile()", Ex.Message)
        End Try
    End Sub

    ' Collects the Reports which are cancelled before completion
    Public Sub FillCanceledReports(Optional ByVal flgTaskExpired As Boolean = False, Optional ByVal taskRunnerCancelStatus As Boolean = False)

        ' A scheduled report counts as canceled when no export record has both its report name and
        ' its URL.
        Dim intCntReport As Integer
        Dim flgTaskReportExists As Boolean = False
        Dim intCntCanceledReport As Integer

        Try
            ' Check if the scheduled report is present in the exported reports
            ' If not present, they are cancelled reports
            For intCntCanceledReport = 0 To ScheduleJobs.ScheduledTasks.Count - 1
                ' The loop stops on the first match, so afterwards the flag says whether this
                ' scheduled report has a record. Example: scheduled A, B and C with a record for A
                ' only adds records for B and C.
                For intCntReport = 0 To ScheduleJobs.ExportedReportRecords.Count - 1
                    If ScheduleJobs.ExportedReportRecords(intCntReport).ReportName = ScheduleJobs.ScheduledTasks(intCntCanceledReport).ReportName And _
                       ScheduleJobs.ExportedReportRecords(intCntReport).ReportUrl = ScheduleJobs.ScheduledTasks(intCntCanceledReport).ReportUrl Then
                        flgTaskReportExists = True
                        Exit For
                    Else
                        flgTaskReportExists = False
                    End If
                Next
                ' Records added by RemovedCanceledDetails join ExportedReportRecords during this
                ' loop, and the inner bound is read again for each scheduled report. A second
                ' scheduled entry with the same name and URL therefore finds the first one's
                ' record and is not added twice.
                If Not flgTaskReportExists Then
                    RemovedCanceledDetails(intCntCanceledReport, flgTaskExpired, taskRunnerCancelStatus)
                End If
            Next
        Catch Ex As Exception
            ' A Nothing ScheduledTasks or ExportedReportRecords ends here with a logged error.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ModName, "FillCanceledReportsDetails()", Ex.Message)
        End Try
    End Sub

    ' Adds the canceled reports to the exported report records.
    Private Sub RemovedCanceledDetails(ByVal intCntCanceledReport As Integer, _
                                       ByVal flgTaskExpired As Boolean, _
                                       ByVal taskRunnerCancelStatus As Boolean)
        Try
            ' ScheduleJobs.CurrentSettings is read right after this call for the delivery values
            ' of the new record.
            RetrieveTaskDetailsFromDB(ScheduleJobs.ScheduledTasks(intCntCanceledReport).ReportName, intCntCanceledReport)
            ' Remove the report from the Task when the evaluation period is over
            If flgTaskExpired Then
                ' Evaluation expiry wins over the other flag: both the record's message and
                ' TaskStatus become "Evaluation period expired.".
                ScheduleJobs.ExportedReportRecords.Add(New ScheduleJobs.ExportedReport _
                            (ScheduleJobs.ScheduledTasks(intCntCanceledReport).ReportName, _
                             ScheduleJobs.ScheduledTasks(intCntCanceledReport).ReportUrl, _
                             ScheduleJobs.ScheduledTasks(intCntCanceledReport).ReportScope, _
                             ScheduleJobs.ScheduledTasks(intCntCanceledReport).ListTemplate, _
                             ScheduleJobs.ScheduledTasks(intCntCanceledReport).Criteria, _
                             ScheduleJobs.ScheduledTasks(intCntCanceledReport).GroupByColumn, _
                             ScheduleJobs.ScheduledTasks(intCntCanceledReport).DaysRange, _
                             ScheduleJobs.CurrentSettings.ExportFolder, _
                             ScheduleJobs.CurrentSettings.ExportFormatName, _
                             ScheduleJobs.CurrentSettings.PublishFolder, _
                             ScheduleJobs.CurrentSettings.PublishFormatName, _
                             ScheduleJobs.CurrentSettings.PublishOwner, _
                             ScheduleJobs.CurrentSettings.PrinterName, _
                             ErrorLog.ActiveErrorLogWriter.ErrorLogFile, _
                             "Evaluation period expired.", _
                             ScheduleJobs.CurrentSettings.EmailRecipients, _
                             ScheduleJobs.CurrentSettings.AttachmentFormatName))
                ' Assign Task Status as Evaluation period expired
                ScheduleJobs.TaskStatus = "Evaluation period expired."
            ElseIf taskRunnerCancelStatus Then
                ' A cancel from the task runner records the report as Running and leaves
                ' TaskStatus unchanged.
                ScheduleJobs.ExportedReportRecords.Add(New ScheduleJobs.ExportedReport _
                        (ScheduleJobs.ScheduledTasks(intCntCanceledReport).ReportName, _
                         ScheduleJobs.ScheduledTasks(intCntCanceledReport).ReportUrl, _
                         ScheduleJobs.ScheduledTasks(intCntCanceledReport).ReportScope, _
                         ScheduleJobs.ScheduledTasks(intCntCanceledReport).ListTemplate, _
                         ScheduleJobs.ScheduledTasks(intCntCanceledReport).Criteria, _
                         ScheduleJobs.ScheduledTasks(intCntCanceledReport).GroupByColumn, _
                         ScheduleJobs.ScheduledTasks(intCntCanceledReport).DaysRange, _
                         ScheduleJobs.CurrentSettings.ExportFolder, _
                         ScheduleJobs.CurrentSettings.ExportFormatName, _
                         ScheduleJobs.CurrentSettings.PublishFolder, _
                         ScheduleJobs.CurrentSettings.PublishFormatName, _
                         ScheduleJobs.CurrentSettings.PublishOwner, _
                         ScheduleJobs.CurrentSettings.PrinterName, _
                         ErrorLog.ActiveErrorLogWriter.ErrorLogFile, _
                         "Running", _
                         ScheduleJobs.CurrentSettings.EmailRecipients, _
                         ScheduleJobs.CurrentSettings.AttachmentFormatName))
            Else
                ' This is the branch the worker's own call reaches, since it passes both flags
                ' False. The report is recorded as canceled by the user, with the same leading
                ' arrow as the warning texts. TaskStatus says so until UpdateHistoryDatabase
                ' resets and recomputes it.
                ScheduleJobs.ExportedReportRecords.Add(New ScheduleJobs.ExportedReport _
                        (ScheduleJobs.ScheduledTasks(intCntCanceledReport).ReportName, _
                         ScheduleJobs.ScheduledTasks(intCntCanceledReport).ReportUrl, _
                         ScheduleJobs.ScheduledTasks(intCntCanceledReport).ReportScope, _
                         ScheduleJobs.ScheduledTasks(intCntCanceledReport).ListTemplate, _
                         ScheduleJobs.ScheduledTasks(intCntCanceledReport).Criteria, _
                         ScheduleJobs.ScheduledTasks(intCntCanceledReport).GroupByColumn, _
                         ScheduleJobs.ScheduledTasks(intCntCanceledReport).DaysRange, _
                         ScheduleJobs.CurrentSettings.ExportFolder, _
                         ScheduleJobs.CurrentSettings.ExportFormatName, _
                         ScheduleJobs.CurrentSettings.PublishFolder, _
                         ScheduleJobs.CurrentSettings.PublishFormatName, _
                         ScheduleJobs.CurrentSettings.PublishOwner, _
                         ScheduleJobs.CurrentSettings.PrinterName, _
                         ErrorLog.ActiveErrorLogWriter.ErrorLogFile, _
                         " -> Canceled by the user.", _
                         ScheduleJobs.CurrentSettings.EmailRecipients, _
                         ScheduleJobs.CurrentSettings.AttachmentFormatName))
                ' Assign Task Status as canceled by the user
                ScheduleJobs.TaskStatus = " -> Canceled by the user."
            End If

        Catch Ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ModName, "RetrieveTaskDetailsFromDB()", Ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Reads ARKSPSettings\ReportSettings.xml and appends one ScheduledTask to
    ''' ScheduleJobs.ScheduledTasks for each row whose Task Name equals the current task. A missing
    ''' file adds nothing and logs nothing. An exception, for example when ScheduledTasks is
    ''' Nothing, is logged and leaves the tasks added so far.
    ''' </summary>
    Public Sub LoadReportSettings()

        Dim TaskReports As New DataSet
        Dim TaskReportDetails As DataTable
        TaskReportDetails = New DataTable("ReportSettings")

        Dim strReportName As String = ""
        Dim strUrl As String = ""
        Dim strScope As String = ""
        Dim strCriteria As String = ""
        Dim strListTemplate As String = ""
        Dim intSelectedDays As Integer = 0
        Dim strGroupBy As String = ""

        Try
            TaskReports.Tables.Add(TaskReportDetails)

            Application.DoEvents()

            If File.Exists(RuntimeConfig.ApplicationPath & "\ARKSPSettings\ReportSettings.xml") Then
                TaskDatabase.CreateTaskReportsDatatableSchema(TaskReportDetails)
                TaskReports.ReadXml(RuntimeConfig.ApplicationPath & "\ARKSPSettings\ReportSettings.xml")
                TaskReportDetails = TaskReports.Tables("ReportSettings")
                ' The task name is escaped so that an apostrophe in it cannot break the filter
                ' expression.
                For Each tRow As DataRow In TaskReportDetails.Select("[Task Name] = '" & EscapeFilterValue(ScheduleJobs.TaskName) & "'")

                    If Not IsDBNull(tRow("Report Name")) Then
                        strReportName = CStr(tRow("Report Name"))
                    End If

                    If Not IsDBNull(tRow("URL")) Then
                        strUrl = CStr(tRow("URL"))
                    End If

                    If Not IsDBNull(tRow("Scope")) Then
                        strScope = CStr(tRow("Scope"))
                    End If

                    If Not IsDBNull(tRow("List Template")) Then
                        strListTemplate = CStr(tRow("List Template"))
                    End If

                    If Not IsDBNull(tRow("Criteria")) Then
                        strCriteria = CStr(tRow("Criteria"))
                    End If

                    If Not IsDBNull(tRow("Group By")) Then
                        strGroupBy = CStr(tRow("Group By"))
                    End If

                    If Not IsDBNull(tRow("Days")) Then
                        ' CInt throws for a Days value that is not numeric; the exception leaves
                        ' the loop and is logged below.
                        intSelectedDays = CInt(tRow("Days"))
                    End If

                    ScheduleJobs.ScheduledTasks.Add(New ScheduleJobs.ScheduledTask(strReportName, _
                                                      strUrl, _
                                                      strScope, _
                                                      strListTemplate, _
                                                      strCriteria, _
                                                      strGroupBy, _
                                                      intSelectedDays))
                    ' Resetting after each row means a DBNull column yields an empty string or 0
                    ' rather than the previous row's value; for example, a row with no Days gets 0
                    ' days.
                    strReportName = ""
                    strUrl = ""
                    strScope = ""
                    strListTemplate = ""
                    strCriteria = ""
                    strGroupBy = ""
                    intSelectedDays = 0

                Next tRow
            End If

            Application.DoEvents()

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ModName, "GetTaskReportsDetails()", ex.Message)
        End Try

        If TaskReportDetails IsNot Nothing Then
            TaskReportDetails = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Reads the version of the local farm's administration web application through the SharePoint
    ''' object model. Any exception, such as missing farm access, is logged with guidance and turns
    ''' into an empty string.
    ''' </summary>
    Private Function GetSharePointVersionNumber() As String
        Dim strVersion As String = ""

        Try
            strVersion = Microsoft.SharePoint.Administration.SPAdministrationWebApplication.Local.Version.ToString
            Return strVersion

        Catch Ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ModName, "GetSharePointVersionNumber()", "Unable to proceed. Ensure currently logged on user account is an Application Pool user account or a member of Administrators group in SharePoint Server and Database Server.")
            Return ""
        End Try

    End Function

    ''' <summary>
    ''' Stores the version text in ScheduleJobs.LogDetails and sets ScheduleJobs.IsRunInProgress,
    ''' which the worker checks before collecting anything. It is True for a non-empty version and
    ''' False for an empty one or on an exception.
    ''' </summary>
    Private Sub GetSPVersion()
        Try
            ScheduleJobs.LogDetails = GetSharePointVersionNumber()
            If ScheduleJobs.LogDetails.Length > 0 Then
                ScheduleJobs.IsRunInProgress = True
            Else
                ScheduleJobs.IsRunInProgress = False
            End If

        Catch Ex As Exception
            ScheduleJobs.IsRunInProgress = False
        End Try
    End Sub

    ''' <summary>
    ''' Appends the rows of UserPermErrorTable from the task's SQL database to
    ''' ScheduleJobs.RunWarnings. CollectData2 calls it only after a report's data was collected and
    ''' before ExportReport2 is called for that report; RunWarnings is cleared before the next
    ''' report.
    ''' </summary>
    Private Sub WritePermissionErrors()
        Dim dt As DataTable = Nothing
        Dim sqlConn As SqlConnection = Nothing
        Dim strWebApp As String = ""
        Dim strWebUrl As String = ""
        Dim strResolution As String = ""
        Try
            ' Connect to SQL DB 
            sqlConn = SqlDatabase.ConnectSQLServerDB(ScheduleJobs.SiteUrl, ScheduleJobs.IsRunNow, ScheduleJobs.TaskName, "")

            ' Nothing is added when the connection is not open, the query returns no table, or the
            ' table is empty.
            If sqlConn IsNot Nothing AndAlso _
                sqlConn.State = ConnectionState.Open Then

                dt = SqlDatabase.GetSelectedDBRecords("Select * from UserPermErrorTable", sqlConn, "")
                If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                    ' A header line starts the block. When earlier warnings exist, such as an
                    ' export path problem, the header follows them after a blank line.
                    If ScheduleJobs.RunWarnings = "" Then
                        ScheduleJobs.RunWarnings = " -> Permission issue."
                    Else
                        ScheduleJobs.RunWarnings = ScheduleJobs.RunWarnings + vbCr + vbLf + vbCr + vbLf + " -> Permission issue."
                    End If
                    For Each row As DataRow In dt.Rows
                        ' The three values are not reset between rows, so a DBNull column repeats
                        ' the previous row's value.
                        If Not IsDBNull(row("Web Application")) Then
                            strWebApp = CStr(row("Web Application"))
                        End If

                        If Not IsDBNull(row("Web URL")) Then
                            strWebUrl = CStr(row("Web URL"))
                        End If

                        If Not IsDBNull(row("Resolution")) Then
                            strResolution = CStr(row("Resolution"))
                        End If
                        ' Each row adds three lines separated by blank lines. Example for one row
                        ' with application W, URL U and resolution R: the header, then Application
                        ' : W, URL : 'U' and Resolution : R, each after a blank line.
                        ScheduleJobs.RunWarnings = ScheduleJobs.RunWarnings + vbCr + vbLf + vbCr + vbLf + "  Application : " + strWebApp + _
                                      vbCr + vbLf + vbCr + vbLf + "  URL : '" + strWebUrl + "'" + vbCr + vbLf + _
                                      vbCr + vbLf + "  Resolution : " + strResolution
                    Next
                End If
            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ModName, "WritePermissionErrors()", ex.Message)
        Finally
            If dt IsNot Nothing Then
                dt = Nothing
            End If
            ' close the SQL DB connection
            If sqlConn IsNot Nothing AndAlso sqlConn.State = ConnectionState.Open Then
                sqlConn.Close()
                sqlConn = Nothing
            End If
        End Try
    End Sub

    ''' <summary>This function gets the integer
    ''' equivalent of the string passed.</summary>
    Public Function GetScopeCode(ByRef strCategory As String, ByRef strScope As String) As Integer

        ' Unknown scope text, or a category other than the three handled, yields 0.
        Dim ReturnValue As Integer = 0
        ' Exact string matches on the display texts. Examples: Site with Connected site only gives
        ' 3, List with All lists in the connected site gives 2, and Web Application gives 1 with
        ' All web applications and 0 with any other text.
        Select Case strCategory
            Case "Web Application"
                ReturnValue = CInt(IIf(strScope = "All web applications", 1, 0))
            Case "Site"
                If strScope = "All sites in web application" Then
                    ReturnValue = 1
                ElseIf strScope = "Connected site and its sub-sites" Then
                    ReturnValue = 2
                ElseIf strScope = "Connected site only" Then
                    ReturnValue = 3
                Else
                    ReturnValue = 0
                End If
            Case "List"
                If strScope = "All lists in the connected site and its sub-sites" Then
                    ReturnValue = 1
                ElseIf strScope = "All lists in the connected site" Then
                    ReturnValue = 2
                ElseIf strScope = "Connected list only" Then
                    ReturnValue = 3
                Else
                    ReturnValue = 0
                End If
        End Select
        Return ReturnValue
    End Function


    ''' <summary>Collects information from the database
    ''' and fills in the data for each of the reports
    ''' scheduled in this task.</summary>
    Public Sub CollectData2()

        Dim iCntReport As Integer
        ' dblCnt counts reports handled so far and starts at 0; with dblRowCount it gives the
        ' overall percentage.
        Dim dblCnt As Long

        MyBase.Refresh()

        ' True only when the report's details were collected without an exception. It is passed to
        ' ExportReport2 and gates WritePermissionErrors.
        Dim sReportName As Boolean = False
        Dim objClass As TaskDatabase
        Dim isReportData As Boolean = False
        ' True once one delivery option is usable: a writable export folder, a valid publish
        ' library, or any email recipients or printer name.
        Dim flgLogPath As Boolean = False
        ' Category text returned by GetReportScope: Web Application, Site or List, which picks the
        ' collection branch. An empty result means the name is resolved through the alternate
        ' source instead.
        Dim permissionCheck As String = ""

        Application.DoEvents()

        objClass = New TaskDatabase
        Dim iScope As Integer
        Dim dblRowCount As Long

        Try
            ' GetReportDetailsFromDB runs once for the whole task, before the loop. If it throws,
            ' the error is logged and the loop still runs.
            objClass.GetReportDetailsFromDB(ScheduleJobs.SiteUrl, ScheduleJobs.IsRunNow, ScheduleJobs.TaskName)
        Catch Ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ModName, "CollectData()", Ex.Message)
        Finally
            objClass = Nothing
        End Try

        ' A Nothing ScheduledTasks skips everything without a log entry; an empty one logs Reports
        ' Count is 0.
        If ScheduleJobs.ScheduledTasks IsNot Nothing Then
            If ScheduleJobs.ScheduledTasks.Count > 0 Then
                ' Denominator of the overall percentage, fixed before the loop starts.
                dblRowCount = ScheduleJobs.ScheduledTasks.Count
                For iCntReport = 0 To ScheduleJobs.ScheduledTasks.Count - 1
                    ' Assign the status as empty
                    ScheduleJobs.RunWarnings = ""
                    sReportName = False
                    flgLogPath = False

                    ' ScheduleJobs.IsInitialized is the cancel flag raised by the cancel button,
                    ' CanCancel and the dialog's TaskRunnerCancel event. It is checked only here,
                    ' so a cancel takes effect before the next report. The loop then exits, the
                    ' remaining reports get no ExportReport2 call, and FillCanceledReports records
                    ' them later.
                    If Not ScheduleJobs.IsInitialized Then
                        ' Update Overall Status in Progress Bar
                        If mReportManager Is Nothing Then
                            mReportManager = New ProgressDialog
                        End If
                        mReportManager.Start("Report Name : " & ScheduleJobs.ScheduledTasks(iCntReport).ReportName, "Retrieving details from database..")

                        ' ScheduleJobs.CurrentSettings is read right after this call for the
                        ' report's delivery options.
                        RetrieveTaskDetailsFromDB(ScheduleJobs.ScheduledTasks(iCntReport).ReportName, iCntReport)
                        ' Proceed if any delivery option (export path, publish path, mail or printer) is given
                        If Not (ScheduleJobs.CurrentSettings.ExportFolder = "") Or _
                           Not (ScheduleJobs.CurrentSettings.PublishFolder = "") Or _
                           Not (ScheduleJobs.CurrentSettings.EmailRecipients = "") Or _
                           Not (ScheduleJobs.CurrentSettings.PrinterName = "") Then
                            ' Check if the export path has read/write permission
                            If ScheduleJobs.CurrentSettings.ExportFolder <> "" Then
                                ' A writable export folder is enough. Otherwise a warning is added
                                ' and the publish folder is tried.
                                If ScheduleJobs.VerifyWritePermissionOnFolder2(ScheduleJobs.CurrentSettings.ExportFolder) Then
                                    flgLogPath = True
                                Else
                                    ScheduleJobs.RunWarnings = ScheduleJobs.RunWarnings + vbCr + vbLf + vbCr + vbLf + " -> Unable to create file on export path. Ensure the path existence.Verify the edit permission on the export path."
                                    flgLogPath = False
                                End If
                            End If

                            ' If export path is not usable, check the publish url
                            If Not flgLogPath AndAlso ScheduleJobs.CurrentSettings.PublishFolder <> "" Then
                                ' The publish target is checked only when the export folder is
                                ' missing or not writable. Example: an unwritable export folder
                                ' plus a valid library gives flgLogPath True, with only the export
                                ' warning in RunWarnings.
                                If CBool(ScheduleJobs.IsValidLibraryToPublish2(ScheduleJobs.CurrentSettings.PublishFolder)) Then
                                    flgLogPath = True
                                Else
                                    ScheduleJobs.RunWarnings = ScheduleJobs.RunWarnings + vbCr + vbLf + vbCr + vbLf + " -> Unable to publish the report in the specified url. Refer the log file."
                                    flgLogPath = False
                                End If
                            End If

                            ' Email recipients and a printer name count as usable without any
                            ' check, so either one lets collection proceed.
                            If Not flgLogPath AndAlso ScheduleJobs.CurrentSettings.EmailRecipients <> "" Then
                                flgLogPath = True
                            End If

                            If Not flgLogPath AndAlso ScheduleJobs.CurrentSettings.PrinterName <> "" Then
                                flgLogPath = True
                            End If

                            ' Fill the Report data in DB depending on the Report Parameters
                            If flgLogPath Then

                                ' Update Overall Status in Progress Bar
                                mReportManager.Start("Collecting data..", 0)

                                ' An empty scope means GetReportScope does not know the report
                                ' name itself. The alternate source path below then uses
                                ' ScheduleJobs.AlternateSourceName for the category, the database
                                ' report name and the tab name.
                                permissionCheck = Trim(ScheduleJobs.GetReportScope(ScheduleJobs.ScheduledTasks(iCntReport).ReportName))

                                If permissionCheck = "" Then
                                    ScheduleJobs.IsAlternateSource = True
                                    ReportCatalog.RetrieveReportTypeInstance(ScheduleJobs.ScheduledTasks(iCntReport).ReportName, ScheduleJobs.AlternateSourceName, ScheduleJobs.SelectedFieldList, ScheduleJobs.ReportTitle)
                                    permissionCheck = ScheduleJobs.GetReportScope(ScheduleJobs.AlternateSourceName)
                                    ' Records in the task database which report name this
                                    ' collection runs under, together with its category.
                                    TaskDatabase.UpdateReportNameInSPReportsTable(ScheduleJobs.SiteUrl, ScheduleJobs.AlternateSourceName, permissionCheck, ScheduleJobs.IsRunNow, ScheduleJobs.TaskName)
                                Else
                                    ScheduleJobs.IsAlternateSource = False
                                    TaskDatabase.UpdateReportNameInSPReportsTable(ScheduleJobs.SiteUrl, ScheduleJobs.ScheduledTasks(iCntReport).ReportName, permissionCheck, ScheduleJobs.IsRunNow, ScheduleJobs.TaskName)
                                End If

                                ' A category other than these three collects nothing and leaves
                                ' sReportName False, but ExportReport2 is still called below.
                                Select Case permissionCheck
                                    Case "Web Application"
                                        Dim objReportWebApp As WebApplicationReport
                                        objReportWebApp = Nothing
                                        ' The scope text becomes 1 for all web applications and 0
                                        ' for anything else.
                                        iScope = GetScopeCode("Web Application", ScheduleJobs.ScheduledTasks(iCntReport).ReportScope)

                                        Try
                                            ' A failure to create or cast the report object is
                                            ' logged and leaves objReportWebApp Nothing, which the
                                            ' branch below logs again as unable to collect data.
                                            objReportWebApp = CType(ReportManager.GetReportCategoryInstance(ScheduleJobs.SiteUrl, "WEBAPPLICATION", iScope, ScheduleJobs.ScheduledTasks(iCntReport).ReportUrl, "", ScheduleJobs.ScheduledTasks(iCntReport).DaysRange, True, ScheduleJobs.IsRunNow, ScheduleJobs.TaskName), WebApplicationReport)
                                            Application.DoEvents()
                                        Catch Ex As Exception
                                            sReportName = False
                                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ModName, _
                                                                                      "CollectData()- " & _
                                                                                      "Web Application, " & _
                                                                                      "Reporting.ReportManager.GetReportCategoryInstance" & vbTab & _
                                                                                      ScheduleJobs.ScheduledTasks(iCntReport).ReportName & "-" & ScheduleJobs.TaskName, Ex.Message)
                                        End Try

                                        If objReportWebApp IsNot Nothing Then
                                            Try
                                                ' Update Overall Status in Progress Bar
                                                mReportManager = objReportWebApp.GetReportCollectionProcess()
                                                If Not ScheduleJobs.IsAlternateSource Then
                                                    ' With the alternate source, the tab is named after
                                                    ' the source report rather than the scheduled name.
                                                    objReportWebApp.SetTabName(ScheduleJobs.ScheduledTasks(iCntReport).ReportName)
                                                Else
                                                    objReportWebApp.SetTabName(ScheduleJobs.AlternateSourceName)
                                                End If

                                                Application.DoEvents()
                                            Catch Ex As Exception
                                                ErrorLog.ActiveErrorLogWriter.WriteToLog(ModName, _
                                                                                          "CollectData() - " & _
                                                                                          "Web Application, " & _
                                                                                          "SetTabName" & vbTab & _
                                                                                          ScheduleJobs.ScheduledTasks(iCntReport).ReportName & "-" & ScheduleJobs.TaskName, Ex.Message)
                                            End Try

                                            Try
                                                Dim flg As Boolean = True
                                                ' Page Visits needs the IIS log directories to be
                                                ' configured. Without them, it is logged and skipped
                                                ' with sReportName False; Site User Logon and List
                                                ' Visits are handled the same way in the other
                                                ' branches.
                                                If ScheduleJobs.ScheduledTasks(iCntReport).ReportName = "Page Visits" AndAlso Not RuntimeConfig.CheckIISDirPath() Then
                                                    flg = False
                                                    sReportName = False
                                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ModName, _
                                                                                      "CollectData()", _
                                                                                      "This Report [Report name: " & _
                                                                                      ScheduleJobs.ScheduledTasks(iCntReport).ReportName & _
                                                                                      "] requires IIS log file directories to be configured to collect data. IIS log file directories are not configured yet. " & _
                                                                                      "To configure, Go to Tools menu and click ARKSP Settings (IIS Log Files Directory).")
                                                End If
                                                If flg Then
                                                    ' Collect Report Detail
                                                    objReportWebApp.GetReportDetails(ScheduleJobs.IsInitialized, ScheduleJobs.IsScheduledRun)
                                                    ' The shared directory lists are replaced by this
                                                    ' report's lists only when collected records exist;
                                                    ' otherwise the lists from an earlier report stay as
                                                    ' they were.
                                                    If objReportWebApp.CheckDatabaseRecordExists() Then
                                                        If ScheduleJobs.AccessDeniedDirectories.Count > 0 Then
                                                            ScheduleJobs.AccessDeniedDirectories.Clear()
                                                        End If

                                                        If ScheduleJobs.MissingDirectories.Count > 0 Then
                                                            ScheduleJobs.MissingDirectories.Clear()
                                                        End If
                                                        ScheduleJobs.AccessDeniedDirectories = objReportWebApp.GetAccessDeniedDirectories()
                                                        ScheduleJobs.MissingDirectories = objReportWebApp.GetMissingDirectories()
                                                    End If
                                                    ' Success means GetReportDetails returned without
                                                    ' throwing, whether or not any database record
                                                    ' exists.
                                                    sReportName = True
                                                    Application.DoEvents()
                                                End If
                                            Catch Ex As Exception
                                                sReportName = False
                                                ErrorLog.ActiveErrorLogWriter.WriteToLog(ModName, _
                                                                                          "CollectData()- " & _
                                                                                          "Web Application, " & _
                                                                                          "GetDetails" & vbTab & _
                                                                                          ScheduleJobs.ScheduledTasks(iCntReport).ReportName & "-" & ScheduleJobs.TaskName, Ex.Message)
                                            End Try
                                        Else
                                            ' add the error information to the static error log.
                                            sReportName = False
                                            ' The report object could not be created, so this is
                                            ' logged and treated as a failed report.
                                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ModName, _
                                                                    "CollectData()" & vbTab & _
                                                                    ScheduleJobs.ScheduledTasks(iCntReport).ReportName & "-" & ScheduleJobs.ScheduledTasks(iCntReport).ReportUrl, _
                                                                    "Unable to collect data. Please verify the input.")
                                        End If

                                        If objReportWebApp IsNot Nothing Then
                                            objReportWebApp = Nothing
                                        End If

                                    Case "Site"
                                        ' An invalid site URL fails the report silently:
                                        ' sReportName stays False and nothing is logged.
                                        If SharePointHelper.IsValidSite(ScheduleJobs.ScheduledTasks(iCntReport).ReportUrl) Then
                                            Dim objReportSite As SiteReport
                                            objReportSite = Nothing
                                            ' Site scopes map to 1 for all sites in the web
                                            ' application, 2 for the site with its sub-sites, 3
                                            ' for the site only, and 0 otherwise.
                                            iScope = GetScopeCode("Site", ScheduleJobs.ScheduledTasks(iCntReport).ReportScope)

                                            Try
                                                objReportSite = CType(ReportManager.GetReportCategoryInstance(ScheduleJobs.SiteUrl, "SITE", iScope, ScheduleJobs.ScheduledTasks(iCntReport).ReportUrl, "", ScheduleJobs.ScheduledTasks(iCntReport).DaysRange, True, ScheduleJobs.IsRunNow, ScheduleJobs.TaskName), SiteReport)
                                                Application.DoEvents()
                                            Catch Ex As Exception
                                                sReportName = False
                                                ErrorLog.ActiveErrorLogWriter.WriteToLog(ModName, _
                                                                                          "CollectData()- " & _
                                                                                          "Site, " & _
                                                                                          "Reporting.ReportManager.GetReportCategoryInstance" & vbTab & _
                                                                                          ScheduleJobs.ScheduledTasks(iCntReport).ReportName & "-" & ScheduleJobs.TaskName, Ex.Message)
                                            End Try

                                            If objReportSite IsNot Nothing Then
                                                Try
                                                    ' Update Overall Status in Progress Bar
                                                    mReportManager = objReportSite.GetReportCollectionProcess()
                                                    If Not ScheduleJobs.IsAlternateSource Then
                                                        objReportSite.SetTabName(ScheduleJobs.ScheduledTasks(iCntReport).ReportName)
                                                    Else
                                                        objReportSite.SetTabName(ScheduleJobs.AlternateSourceName)
                                                    End If

                                                    Application.DoEvents()
                                                Catch Ex As Exception
                                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ModName, _
                                                                                              "CollectData()- " & _
                                                                                              "Site, " & _
                                                                                              "SetTabName" & vbTab & _
                                                                                              ScheduleJobs.ScheduledTasks(iCntReport).ReportName & "-" & ScheduleJobs.TaskName, Ex.Message)
                                                End Try

                                                Try
                                                    Dim flg As Boolean = True
                                                    ' Same IIS log check as for Page Visits, here for
                                                    ' Site User Logon.
                                                    If ScheduleJobs.ScheduledTasks(iCntReport).ReportName = "Site User Logon" AndAlso Not RuntimeConfig.CheckIISDirPath() Then
                                                        flg = False
                                                        sReportName = False
                                                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ModName, _
                                                                                          "CollectData()", _
                                                                                          "This Report [Report name: " & _
                                                                                          ScheduleJobs.ScheduledTasks(iCntReport).ReportName & _
                                                                                          "] requires IIS log file directories to be configured to collect data. IIS log file directories are not configured yet. " & _
                                                                                          "To configure, Go to Tools menu and click ARKSP Settings (IIS Log Files Directory).")
                                                    End If
                                                    If flg Then
                                                        ' Collect Report Detail
                                                        objReportSite.GetReportDetails(ScheduleJobs.IsInitialized, ScheduleJobs.IsScheduledRun)
                                                        If objReportSite.CheckDatabaseRecordExists() Then
                                                            If ScheduleJobs.AccessDeniedDirectories.Count > 0 Then
                                                                ScheduleJobs.AccessDeniedDirectories.Clear()
                                                            End If

                                                            If ScheduleJobs.MissingDirectories.Count > 0 Then
                                                                ScheduleJobs.MissingDirectories.Clear()
                                                            End If
                                                            ScheduleJobs.AccessDeniedDirectories = objReportSite.GetAccessDeniedDirectories()
                                                            ScheduleJobs.MissingDirectories = objReportSite.GetMissingDirectories()
                                                        End If
                                                        sReportName = True
                                                        Application.DoEvents()
                                                    End If
                                                Catch Ex As Exception
                                                    sReportName = False
                                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ModName, _
                                                                                              "CollectData()- " & _
                                                                                              "Site, " & _
                                                                                              "GetDetails" & vbTab & _
                                                                                              ScheduleJobs.ScheduledTasks(iCntReport).ReportName & "-" & ScheduleJobs.TaskName, Ex.Message)
                                                End Try
                                            Else
                                                ' add the error information to the static error log.
                                                sReportName = False
                                                ErrorLog.ActiveErrorLogWriter.WriteToLog(ModName, _
                                                                        "CollectData()" & vbTab & _
                                                                        ScheduleJobs.ScheduledTasks(iCntReport).ReportName & "-" & ScheduleJobs.ScheduledTasks(iCntReport).ReportUrl, _
                                                                        "Unable to collect data. Please verify the input.")
                                            End If

                                            If objReportSite IsNot Nothing Then
                                                objReportSite = Nothing
                                            End If
                                        Else
                                            sReportName = False
                                        End If

                                    Case "List"
                                        iScope = GetScopeCode("List", ScheduleJobs.ScheduledTasks(iCntReport).ReportScope)
                                        ' Scopes 1 and 2 cover all lists of a site, so the URL
                                        ' must be a valid site. Scope 3, Connected list only, and
                                        ' an unknown scope 0 require a valid list URL instead.
                                        If iScope = 1 Or iScope = 2 Then
                                            isReportData = SharePointHelper.IsValidSite(ScheduleJobs.ScheduledTasks(iCntReport).ReportUrl)
                                        Else
                                            isReportData = SharePointHelper.IsValidList(ScheduleJobs.ScheduledTasks(iCntReport).ReportUrl, True)
                                        End If

                                        If isReportData Then
                                            Dim objReportList As ListReport
                                            objReportList = Nothing

                                            Try
                                                ' Only list reports pass the list template; the
                                                ' other categories pass an empty string.
                                                objReportList = CType(ReportManager.GetReportCategoryInstance(ScheduleJobs.SiteUrl, "LIST", iScope, ScheduleJobs.ScheduledTasks(iCntReport).ReportUrl, ScheduleJobs.ScheduledTasks(iCntReport).ListTemplate, ScheduleJobs.ScheduledTasks(iCntReport).DaysRange, True, ScheduleJobs.IsRunNow, ScheduleJobs.TaskName), ListReport)
                                                Application.DoEvents()
                                            Catch Ex As Exception
                                                sReportName = False
                                                ErrorLog.ActiveErrorLogWriter.WriteToLog(ModName, _
                                                                                          "CollectData()- " & _
                                                                                          "List, " & _
                                                                                          "Reporting.ReportManager.GetReportCategoryInstance" & vbTab & _
                                                                                          ScheduleJobs.ScheduledTasks(iCntReport).ReportName & "-" & ScheduleJobs.TaskName, Ex.Message)
                                            End Try

                                            If objReportList IsNot Nothing Then
                                                Try
                                                    ' Update Overall Status in Progress Bar
                                                    mReportManager = objReportList.GetReportCollectionProcess()
                                                    If Not ScheduleJobs.IsAlternateSource Then
                                                        objReportList.SetTabName(ScheduleJobs.ScheduledTasks(iCntReport).ReportName)
                                                    Else
                                                        objReportList.SetTabName(ScheduleJobs.AlternateSourceName)
                                                    End If

                                                    Application.DoEvents()
                                                Catch Ex As Exception
                                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ModName, _
                                                                                              "CollectData()- " & _
                                                                                              "List, " & _
                                                                                              "SetTabName" & vbTab & _
                                                                                              ScheduleJobs.ScheduledTasks(iCntReport).ReportName & "-" & ScheduleJobs.TaskName, Ex.Message)
                                                End Try

                                                Try
                                                    Dim flg As Boolean = True
                                                    ' List Visits also depends on the IIS log
                                                    ' directories.
                                                    If ScheduleJobs.ScheduledTasks(iCntReport).ReportName = "List Visits" AndAlso Not RuntimeConfig.CheckIISDirPath() Then
                                                        flg = False
                                                        sReportName = False
                                                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ModName, _
                                                                                          "CollectData()", _
                                                                                          "This Report [Report name: " & _
                                                                                          ScheduleJobs.ScheduledTasks(iCntReport).ReportName & _
                                                                                          "] requires IIS log file directories to be configured to collect data. IIS log file directories are not configured yet. " & _
                                                                                          "To configure, Go to Tools menu and click ARKSP Settings (IIS Log Files Directory).")
                                                    End If
                                                    If flg Then
                                                        ' Collect Report Detail
                                                        objReportList.GetReportDetails(ScheduleJobs.IsInitialized, ScheduleJobs.IsScheduledRun)
                                                        If objReportList.CheckDatabaseRecordExists() Then
                                                            If ScheduleJobs.AccessDeniedDirectories.Count > 0 Then
                                                                ScheduleJobs.AccessDeniedDirectories.Clear()
                                                            End If

                                                            If ScheduleJobs.MissingDirectories.Count > 0 Then
                                                                ScheduleJobs.MissingDirectories.Clear()
                                                            End If
                                                            ScheduleJobs.AccessDeniedDirectories = objReportList.GetAccessDeniedDirectories()
                                                            ScheduleJobs.MissingDirectories = objReportList.GetMissingDirectories()
                                                        End If
                                                        sReportName = True
                                                        Application.DoEvents()
                                                    End If
                                                Catch Ex As Exception
                                                    sReportName = False
                                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ModName, _
                                                                                              "CollectData()- " & _
                                                                                              "List, " & _
                                                                                              "GetDetails" & vbTab & _
                                                                                              ScheduleJobs.ScheduledTasks(iCntReport).ReportName & "-" & ScheduleJobs.ScheduledTasks(iCntReport).ReportUrl, Ex.Message)
                                                End Try
                                            Else
                                                ' add the error information to the static error log.
                                                sReportName = False
                                                ErrorLog.ActiveErrorLogWriter.WriteToLog(ModName, _
                                                                        "CollectData()" & vbTab & _
                                                                        ScheduleJobs.ScheduledTasks(iCntReport).ReportName & "-" & ScheduleJobs.ScheduledTasks(iCntReport).ReportUrl, _
                                                                        "Unable to collect data. Please verify the input.")
                                            End If

                                            If objReportList IsNot Nothing Then
                                                objReportList = Nothing
                                            End If
                                        Else
                                            sReportName = False
                                        End If
                                End Select
                                ' Released after every report whose delivery options were usable,
                                ' whatever the category result.
                                errLog = Nothing
                            End If

                        Else
                            ' add the error information to the static error log.
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ModName, _
                                                                   "CollectData()- Export" & vbTab & _
                                                                   ScheduleJobs.ScheduledTasks(iCntReport).ReportName & "-" & ScheduleJobs.TaskName, _
                                                                   "Unable to find any delivery option.")
                        End If

                        ' Permission warnings are gathered only for a report that collected
                        ' successfully.
                        If sReportName Then
                            WritePermissionErrors()
                        End If

                        ' Called for every report the loop reaches, successful or not, with the
                        ' success flag and the current cancel flag; canceled reports never get
                        ' here.
                        ScheduleJobs.ExportReport2(iCntReport, sReportName, ScheduleJobs.IsInitialized)

                        ' The percentage counts handled reports, not successful ones. Example with
                        ' three reports: 100/3 gives 33, 200/3 rounds to 67, and 300/3 gives 100.
                        ' CInt rounds halves to even, so one report of eight gives 12.
                        dblCnt = dblCnt + 1
                        Try
                            'Calculate Progresss %
                            RuntimeConfig.OverallPercentage = CInt((dblCnt * 100) / dblRowCount)
                            'Update UI
                            mReportManager.Start(RuntimeConfig.OverallPercentage)
                        Catch Ex As Exception
                            ' A failure while updating progress, for example when no dialog is
                            ' set, is logged and the loop continues.
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ModName, "CollectData()" & vbTab & _
                            ScheduleJobs.ScheduledTasks(iCntReport).ReportName & "-" & ScheduleJobs.TaskName, Ex.Message)
                        End Try
                    Else
                        ' Logged once when the cancel flag is seen; the remaining reports are not
                        ' started.
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ModName, _
                                                        "CollectData()", _
                                                        "Data collection has been canceled")
                        Exit For
                    End If
                    Application.DoEvents()
                    ' Assign the status as empty
                    ScheduleJobs.RunWarnings = ""
                Next iCntReport
            Else
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ModName, "CollectData()" & vbTab & _
                            ScheduleJobs.TaskName, "Reports Count is 0")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Directory.CreateDirectory creates the PowerReports folder and any missing parent, and does
    ''' nothing when it already exists, so True means the folder is there. An exception, such as
    ''' denied access, is logged and returns False.
    ''' </summary>
    Private Function CreatePowerReportsFolderTest() As Boolean
        Dim blnValue As Boolean = False
        Dim ErrorFolder As String
        Try
            ErrorFolder = RuntimeConfig.ApplicationPath & "\PowerReports"

            System.IO.Directory.CreateDirectory(ErrorFolder)

            blnValue = True
        Catch ex As Exception
            blnValue = False
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ModName, "CheckAndCreatePowerReportsFolder()", ex.Message)
        End Try
        Return blnValue
    End Function


    ''' <summary>
    ''' Only the CheckSharePoint request is acted on; other process names are ignored.
    ''' </summary>
    Private Sub ProcessStatusUpdater_ProcessStart(ByVal sender As Object, ByVal e As ProcessStartEventArgs) Handles StatusUpdater.ProcessStart
        Try
            Select Case e.ProcessName
                Case "CheckSharePoint"
                    GetSPVersion()
            End Select
        Catch Ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ModName, "ProcessStatusUpdater_ProcessStart()", Ex.Message)
        End Try
    End Sub

    ''' <summary>This event is raised when the user
    ''' clicks the cancel button, and makes a request
    ''' to cancel the collection of data.</summary>
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelButton.Click
        ' Raises the shared cancel flag and nothing else. CollectData2 notices it before starting
        ' its next report, and the button itself stays enabled.
        ScheduleJobs.IsInitialized = True
    End Sub

    ''' <summary>
    ''' Field initializers, including the worker thread and the delegates, have already run by the
    ''' time InitializeComponent creates the controls.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Raises the cancel flag before anything else, so the flag is set even when mReportManager is
    ''' Nothing and disabling the dialog's cancel throws; that exception is only logged.
    ''' </summary>
    Private Function CanCancel() As Boolean
        Try
            ScheduleJobs.IsInitialized = True
            mReportManager.SetCancelEnabled(False)

        Catch Ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ModName, "CanCancel()", Ex.Message)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Runs on the UI thread when called through the SetEnabled delegate.
    ''' </summary>
    Private Sub SetEnabledState(ByVal mbEnabled As Boolean)
        CancelButton.Enabled = mbEnabled
    End Sub

    ''' <summary>
    ''' Target of ProgressStyleDelegate; it runs on the progress bar's thread through
    ''' Control.Invoke.
    ''' </summary>
    Private Sub SetProgressBarStyle(ByVal style As ProgressBarStyle)
        ReportProgressBar.Style = style
    End Sub

    ''' <summary>
    ''' Lets outside code supply the dialog before the run. Because the field is WithEvents, the
    ''' assignment also attaches this form's handlers to it, and CollectReportDetails then reuses it
    ''' instead of creating one.
    ''' </summary>
    Public WriteOnly Property ProgressDialogSetter() As ProgressDialog
        Set(ByVal pReportManager As ProgressDialog)
            mReportManager = pReportManager
        End Set
    End Property

    ''' <summary>
    ''' Handles a cancel request from the current dialog. It raises the cancel flag, shows the
    ''' finishing message, and sets CancelButton.Enabled through Invoke to the value the event
    ''' passes.
    ''' </summary>
    Private Sub eventSource_TaskRunnerCancel(ByVal sender As System.Object, ByVal bCancel As Boolean) Handles mReportManager.TaskRunnerCancel
        Try
            ScheduleJobs.IsInitialized = True
            mTaskRunnerCancel = True
            StatusLabel.Text = "Task canceled by the user. Finishing process... Please wait..."
            Me.Invoke(SetEnabled, bCancel)
        Catch Ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ModName, "eventSource_TaskRunnerCancel()", Ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The event may come from the worker thread, so ReportProgressBar.Invoke runs the style change
    ''' on the control's thread and waits for it. True gives a marquee and False gives plain blocks.
    ''' </summary>
    Private Sub SetReportProgressStyle(ByVal sender As Object, ByVal bMarquee As Boolean) Handles mReportManager.ProgressStyleChanged
        If bMarquee Then
            ReportProgressBar.Invoke(New ProgressStyleDelegate(AddressOf SetProgressBarStyle), ProgressBarStyle.Marquee)
        Else
            ReportProgressBar.Invoke(New ProgressStyleDelegate(AddressOf SetProgressBarStyle), ProgressBarStyle.Blocks)
        End If
    End Sub

    ''' <summary>
    ''' Labels change only for non-empty values, so an update that carries only a percentage keeps
    ''' the last report name and action text.
    ''' </summary>
    Private Sub TaskRunnerStatusUpdate(ByVal sender As System.Object, ByVal oArgs As StatusUpdateEventArgs) Handles mReportManager.StatusUpdate
        Try
            If Not String.IsNullOrEmpty(oArgs.GetReportName()) Then ReportLabel.Text = oArgs.GetReportName()

            If Not String.IsNullOrEmpty(oArgs.GetActionName()) Then StatusLabel.Text = oArgs.GetActionName()

            Try
                ' A value that is outside the bar's range or cannot be converted throws and is
                ' ignored. The report bar stays as it was while the overall bar still updates.
                ReportProgressBar.Value = CInt(oArgs.GetPercentage())
            Catch Ex As Exception
            End Try

            ' The overall bar shows the percentage CollectData2 stores after each report, not a
            ' value from the event.
            OverallProgressBar.Value = RuntimeConfig.OverallPercentage
        Catch Ex As Exception
            ' If an error occurs, just log it. 
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ModName, "TaskRunnerStatusUpdate()", "Percentage Completed: " & CStr(oArgs.GetPercentage()), Ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Shows the stopwatch's elapsed time as days.hours:minutes:seconds, each field at least two
    ''' digits. For example, 1 day 2 h 3 min 4 s shows 01.02:03:04 and 75 s shows 00.00:01:15; a run
    ''' longer than 99 days shows more day digits.
    ''' </summary>
    Private Sub ElapsedTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ElapsedTimer.Tick
        Dim ElapsedTime As TimeSpan
        Try
            ' Before OnShown starts the stopwatch and after CloseForm stops it, the label keeps
            ' its last text.
            If ScheduleJobs.RunStopwatch.IsRunning Then
                ElapsedTime = ScheduleJobs.RunStopwatch.Elapsed
                ' Update the labels.
                Me.TimeLabel.Text = String.Format("{0:00}.{1:00}:{2:00}:{3:00}", _
                                                  ElapsedTime.Days, _
                                                  ElapsedTime.Hours, _
                                                  ElapsedTime.Minutes, _
                                                  ElapsedTime.Seconds)
            End If

        Catch ex As Exception
            ' A formatting failure blanks the label instead of stopping the timer.
            TimeLabel.Text = String.Empty
        End Try
    End Sub

    ''' <summary>
    ''' Has no parameters, so the AddressOf in StopProcess binds to the CloseForm overload that
    ''' takes none.
    ''' </summary>
    Private Delegate Sub StopDelegate()

    ''' <summary>
    ''' Signature of SetProgressBarStyle, used with Control.Invoke in SetReportProgressStyle.
    ''' </summary>
    Private Delegate Sub ProgressStyleDelegate(ByVal style As ProgressBarStyle)

    ''' <summary>
    ''' Signature of SetEnabledState, used by the SetEnabled field.
    ''' </summary>
    Private Delegate Sub EnabledDelegate(ByVal bEnabled As Boolean)
End Class
