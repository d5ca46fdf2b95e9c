' Builds the task manager's detail views for the task whose name is held in
' AppGlobals.AppInfo.interim_report_name. LoadTaskDetails fills SettingsGrid. It has a form load
' the task's settings, then hands the report settings grid to LoadReportRows, which calls
' AddReportOptionRows once per report. RetrieveScheduleProperties fills a TaskInfo. It reads a
' late-bound COM scheduler object, merges in values from an XML file through
' LoadTaskPropertiesFromDatabase, and records the results in the form fields
' _isSchedulerAvailable, _runAsAccount and _hasUserPermission. ShowTaskProperties renders a
' TaskInfo as bold labels and regular values. Most failures are written to the error log rather
' than thrown.
Imports System.ComponentModel
Imports System.IO
Imports Pelvera.Office.Application.Logging

Partial Public Class TaskManagerForm
    Inherits System.Windows.Forms.Form

#Region " Windows tasks related"

    ''' <summary>
    ''' Appends label and value pairs to SettingsGrid. Each pair grows RowCount by one and then writes
    ''' to the new last row. Export, publish, email and printer rows appear only when their value is
    ''' non-empty. File Settings is always added.
    ''' </summary>
    Public Sub AddReportOptionRows(ByVal row As System.Windows.Forms.DataGridViewRow)
        Try
            ' VB's Len returns 0 for Nothing, so an unset cell skips the block as well as an empty
            ' string.
            If Len(row.Cells("ExportPath").Value) > 0 Then
                SettingsGrid.RowCount = SettingsGrid.RowCount + 1
                SettingsGrid.Item(0, SettingsGrid.RowCount - 1).Value = "Export Path"
                SettingsGrid.Item(1, SettingsGrid.RowCount - 1).Value = row.Cells("ExportPath").Value
                SettingsGrid.RowCount = SettingsGrid.RowCount + 1
                SettingsGrid.Item(0, SettingsGrid.RowCount - 1).Value = "Export Type"
                SettingsGrid.Item(1, SettingsGrid.RowCount - 1).Value = row.Cells("ExportFormat").Value
            End If
            If Len(row.Cells("PublishPath").Value) > 0 Then
                SettingsGrid.RowCount = SettingsGrid.RowCount + 1
                SettingsGrid.Item(0, SettingsGrid.RowCount - 1).Value = "Publish Path"
                SettingsGrid.Item(1, SettingsGrid.RowCount - 1).Value = row.Cells("PublishPath").Value
                SettingsGrid.RowCount = SettingsGrid.RowCount + 1
                SettingsGrid.Item(0, SettingsGrid.RowCount - 1).Value = "Publish Type"
                SettingsGrid.Item(1, SettingsGrid.RowCount - 1).Value = row.Cells("PublishFormat").Value
                SettingsGrid.RowCount = SettingsGrid.RowCount + 1
                SettingsGrid.Item(0, SettingsGrid.RowCount - 1).Value = "Publish Option"
                SettingsGrid.Item(1, SettingsGrid.RowCount - 1).Value = row.Cells("PublishOption").Value
            End If
            SettingsGrid.RowCount = SettingsGrid.RowCount + 1
            SettingsGrid.Item(0, SettingsGrid.RowCount - 1).Value = "File Settings"
            ' ToString on a Nothing cell value throws here, and the Catch then drops the
            ' separate-file, email and printer rows that would follow.
            Dim fileSettings As String = row.Cells("FileSettings").Value.ToString()
            SettingsGrid.Item(1, SettingsGrid.RowCount - 1).Value = fileSettings
            ' Mask rows are shown only for this exact setting text; any other value shows File
            ' Settings alone.
            If fileSettings = "Separate File" Then
                SettingsGrid.RowCount = SettingsGrid.RowCount + 1
                SettingsGrid.Item(0, SettingsGrid.RowCount - 1).Value = "File Name Mask"
                SettingsGrid.Item(1, SettingsGrid.RowCount - 1).Value = row.Cells("FileNameMask").Value
                SettingsGrid.RowCount = SettingsGrid.RowCount + 1
                SettingsGrid.Item(0, SettingsGrid.RowCount - 1).Value = "Header Name Masks"
                SettingsGrid.Item(1, SettingsGrid.RowCount - 1).Value = row.Cells("HeaderNameMasks").Value
                ' The header masks value can be long, so only this value cell wraps; the row then
                ' grows only if the grid's row sizing allows it.
                SettingsGrid.Item(1, SettingsGrid.RowCount - 1).Style.WrapMode = DataGridViewTriState.True
            End If
            If Len(row.Cells("EmailOutboundAddress").Value) > 0 Then
                SettingsGrid.RowCount = SettingsGrid.RowCount + 1
                SettingsGrid.Item(0, SettingsGrid.RowCount - 1).Value = "Email Outbound Address"
                SettingsGrid.Item(1, SettingsGrid.RowCount - 1).Value = row.Cells("EmailOutboundAddress").Value
                SettingsGrid.RowCount = SettingsGrid.RowCount + 1
                SettingsGrid.Item(0, SettingsGrid.RowCount - 1).Value = "Email Attachment Format"
                SettingsGrid.Item(1, SettingsGrid.RowCount - 1).Value = row.Cells("EmailAttachmentFormat").Value
            End If
            ' With late binding, a Nothing cell compares equal to "", so both empty and unset
            ' printer values skip this row.
            If row.Cells("Print").Value <> "" Then
                SettingsGrid.RowCount = SettingsGrid.RowCount + 1
                SettingsGrid.Item(0, SettingsGrid.RowCount - 1).Value = "Printer Name"
                SettingsGrid.Item(1, SettingsGrid.RowCount - 1).Value = row.Cells("Print").Value
            End If

        Catch ex As Exception
            ' Logged under the label LoadReportOptions(), which is the text to search for in the
            ' log.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskManager", "LoadReportOptions()", ex.Message)
        End Try
    End Sub

#End Region

#Region " MOSS tasks related"
    ''' <summary>
    ''' Rebuilds SettingsGrid from reportsGrid, where column 0 holds the report name and several
    ''' rows can share one name. Each distinct name gets one silver bold header row, then a
    ''' Scope/URL/Criteria block for every row with that name, then one set of option rows. For
    ''' example, rows A, A, B give header A, two blocks, options, then header B, one block, options.
    ''' </summary>
    Public Sub LoadReportRows(ByVal reportsGrid As DataGridView)
        Dim reportName As String = ""

        ' Sorting puts rows with the same name next to each other, so the name-change test below
        ' emits one header per name. Sorting also reorders the caller's grid in place.
        reportsGrid.Sort(reportsGrid.Columns(0), ListSortDirection.Ascending)
        ' Clearing first makes every call a full rebuild rather than an append.
        SettingsGrid.Rows.Clear()

        Try
            For rowIndex As Integer = 0 To reportsGrid.RowCount - 1
                ' reportName starts as "", so a leading row whose name is empty matches it and
                ' gets no header or blocks.
                If reportsGrid.Item(0, rowIndex).Value <> reportName Then
                    reportName = reportsGrid.Item(0, rowIndex).Value
                    SettingsGrid.RowCount = SettingsGrid.RowCount + 1
                    SettingsGrid.Item(0, SettingsGrid.RowCount - 1).Value = "Report Name"
                    SettingsGrid.Item(0, SettingsGrid.RowCount - 1).Style.Font = New Font(SettingsGrid.Font, FontStyle.Bold)
                    SettingsGrid.Item(0, SettingsGrid.RowCount - 1).Style.BackColor = Color.Silver
                    SettingsGrid.Item(1, SettingsGrid.RowCount - 1).Value = reportName
                    SettingsGrid.Item(1, SettingsGrid.RowCount - 1).Style.Font = New Font(SettingsGrid.Font, FontStyle.Bold)
                    SettingsGrid.Item(1, SettingsGrid.RowCount - 1).Style.BackColor = Color.Silver
                    ' This scans the whole grid for matches, not just the adjacent run, so each
                    ' group costs a full pass.
                    For Each reportRow As DataGridViewRow In reportsGrid.Rows
                        If reportRow.Cells(0).Value = reportName Then
                            SettingsGrid.RowCount = SettingsGrid.RowCount + 1
                            SettingsGrid.Item(0, SettingsGrid.RowCount - 1).Value = "Scope"
                            SettingsGrid.Item(1, SettingsGrid.RowCount - 1).Value = reportRow.Cells("Scope").Value
                            SettingsGrid.RowCount = SettingsGrid.RowCount + 1
                            SettingsGrid.Item(0, SettingsGrid.RowCount - 1).Value = "URL"
                            SettingsGrid.Item(1, SettingsGrid.RowCount - 1).Value = reportRow.Cells("URL").Value
                            SettingsGrid.RowCount = SettingsGrid.RowCount + 1
                            SettingsGrid.Item(0, SettingsGrid.RowCount - 1).Value = "Criteria"
                            SettingsGrid.Item(1, SettingsGrid.RowCount - 1).Value = reportRow.Cells("Criteria").Value
                            SettingsGrid.Rows(SettingsGrid.RowCount - 1).Cells(1).Style.WrapMode = DataGridViewTriState.True
                            ' The List Template row depends on the report's type, looked up by
                            ' name for each matching row.
                            If AppGlobals.AppState.GetReportType(reportName) = "List" Then
                                SettingsGrid.RowCount = SettingsGrid.RowCount + 1
                                SettingsGrid.Item(0, SettingsGrid.RowCount - 1).Value = "List Template"
                                SettingsGrid.Item(1, SettingsGrid.RowCount - 1).Value = reportRow.Cells("ListTemplate").Value
                            End If
                        End If
                    Next
                    ' Options come from the group's first row (rowIndex), not from the other rows
                    ' that share the name.
                    AddReportOptionRows(reportsGrid.Rows(rowIndex))
                End If
            Next
            ' These are set after filling, so labels size to their content and values take the
            ' remaining width.
            SettingsGrid.Columns(0).AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
            SettingsGrid.Columns(1).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            SettingsGrid.ClearSelection()
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskManager", "LoadTaskReportsInTaskManager()", ex.Message)
        End Try
        ' Runs outside the Try, so the grid repaints even when filling stopped part-way.
        SettingsGrid.Refresh()
    End Sub
#End Region

    ''' <summary>
    ''' Shows progress, loads the current task's saved settings and rebuilds SettingsGrid from them.
    ''' Load errors are shown in a message box instead of the log.
    ''' </summary>
    Public Sub LoadTaskDetails()
        Dim scheduleForm As New TaskScheduleForm
        ' This runs before the Try, so an exception here reaches the caller, and the form is not
        ' disposed.
        scheduleForm.CreateReportObjectFromTaskname()

        Try
            ProgressUpdater.OnProcessStatusUpdate("Loading details for '" & AppGlobals.AppInfo.interim_report_name & "'...")
            ' Takes the form's TaskGrid as input. Afterwards LoadReportRows reads
            ' AppGlobals.AppState.ReportSettingsGrid rather than that TaskGrid.
            AppGlobals.AppInfo.LoadExistingReportSettings(scheduleForm.TaskGrid)
            LoadReportRows(AppGlobals.AppState.ReportSettingsGrid)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, AppGlobals.AppInfo.ApplicationTitle)
        Finally
            ' The form is used only for its grid, so it is disposed whether or not loading
            ' succeeded.
            scheduleForm.Dispose()
            scheduleForm = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Builds a TaskInfo for the current task from the scheduler object, then from the XML file.
    ''' Fields are reused as follows: TaskName holds the run-as account, EndTime the next run,
    ''' StartTime the last run, Arguments the status, and TaskPath the first schedule text. With
    ''' runNow true, the job name gets RunNowSuffix appended.
    ''' </summary>
    Public Function RetrieveScheduleProperties(Optional ByVal runNow As Boolean = False) As TaskInfo
        ' Every COM call below is late bound and may fail. Each step clears Err first and checks
        ' Err.Number afterwards, so a failure is logged for that field and the later steps still
        ' run.
        On Error Resume Next
        Dim details As New TaskInfo
        Dim hasAccount As Boolean, xlJob As Object = Nothing, xlSchedule As Object = Nothing
        Dim xlTrigger As Object = Nothing, schedules As Object = Nothing, scheduleList As Object = Nothing
        hasAccount = False
        details.Command = AppGlobals.AppInfo.interim_report_name
        ProgressUpdater.OnProcessStatusUpdate("Retrieving schedule details for '" & AppGlobals.AppInfo.interim_report_name & "'...")

        Err.Clear()

        ' If creating the object or setting its handle fails, nothing below is read, and
        ' _isSchedulerAvailable keeps its previous value.
        xlSchedule = CreateObject("VSSSCHEDULEMGR.JobScheduler")
        xlSchedule.ScheduleHandle = "VSSSCHEDULEMGRLIB_1286"

        If Err.Number <> 0 Then
            ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskManager", "GetTaskProperties() - creation of object to the scheduler component", Err.Description)
        Else
            Err.Clear()

            If runNow = False Then
                xlJob = xlSchedule.Job(AppGlobals.AppInfo.interim_report_name)
            Else
                xlJob = xlSchedule.Job(AppGlobals.AppInfo.interim_report_name & RunNowSuffix)
            End If

            ' Availability depends only on whether the job lookup raised an error. It decides
            ' whether any job fields are read and whether placeholders replace them at the end.
            If Err.Number <> 0 Then
                _isSchedulerAvailable = False
            Else
                _isSchedulerAvailable = True
            End If

            If _isSchedulerAvailable = True Then
                Err.Clear()

                ' If the account cannot be read, hasAccount stays False. That later blanks
                ' _runAsAccount and denies _hasUserPermission.
                details.TaskName = xlJob.account

                If Err.Number <> 0 Then
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskManager", "GetTaskProperties() - " & AppGlobals.AppInfo.interim_report_name, Err.Description)
                    hasAccount = False
                Else
                    hasAccount = True
                End If

                Err.Clear()

                ' A next-run text of "0/0/0 0:00" means there is no timed next run. The label then
                ' comes from the first trigger's ScheduleType: 7, 6 and 5 map to the texts below,
                ' and any other value gives "Never".
                If xlJob.NextRunTime.ToString().Trim.Replace(vbTab, " ") = "0/0/0 0:00" Then
                    Err.Clear()
                    xlTrigger = xlJob.EditSchedule(1)

                    If xlTrigger.ScheduleType = 7 Then
                        details.EndTime = "When idle"
                    ElseIf xlTrigger.ScheduleType = 6 Then
                        details.EndTime = "At Logon"
                    ElseIf xlTrigger.ScheduleType = 5 Then
                        details.EndTime = "At System startup"
                    Else
                        details.EndTime = "Never"
                    End If

                    xlTrigger = Nothing
                Else
                    details.EndTime = xlJob.NextRunTime.ToString().Trim.Replace(vbTab, " ")
                End If


                If Err.Number <> 0 Then
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskManager", "GetTaskProperties() - NextRunTime - " & AppGlobals.AppInfo.interim_report_name, Err.Description)
                End If

                Err.Clear()
                ' An empty last-run stamp of the same form is shown as "Never".
                details.StartTime = xlJob.LastRunTime.ToString().Trim.Replace(vbTab, " ")

                If details.StartTime = "0/0/0 0:00" Then
                    details.StartTime = "Never"
                End If

                If Err.Number <> 0 Then
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskManager", "GetTaskProperties() - LastRunTime - " & AppGlobals.AppInfo.interim_report_name, Err.Description)
                End If

                Err.Clear()
                ' Only the prefix is stripped from the status. For example, "SCHED_S_TASK_READY"
                ' becomes "READY".
                details.Arguments = xlJob.Status.ToString().Replace("SCHED_S_TASK_", "").Trim

                If Err.Number <> 0 Then
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskManager", "GetTaskProperties() - Status - " & AppGlobals.AppInfo.interim_report_name, Err.Description)
                    ' On error the status is set to "", so an error is not shown as a partial
                    ' value.
                    details.Arguments = ""
                End If

                Err.Clear()
                ' scheduleList is passed only as an argument; the first element of the returned
                ' value becomes the schedule text.
                schedules = xlJob.GetSchedules(scheduleList)

                details.TaskPath = schedules(0).ToString()

                If Err.Number <> 0 Then
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskManager", "GetTaskProperties() - ScheduleDescription - " & AppGlobals.AppInfo.interim_report_name, Err.Description)
                End If
            End If
        End If

        If xlJob Is Nothing = False Then
            xlJob = Nothing
        End If

        If xlSchedule Is Nothing = False Then
            xlSchedule = Nothing
        End If

        ' The file values are merged even when the scheduler was unavailable, because the
        ' placeholders below do not touch those fields.
        LoadTaskPropertiesFromDatabase(details)
        ' This is captured before the placeholders overwrite TaskName, so it keeps the real
        ' account trimmed of spaces.
        _runAsAccount = Trim(details.TaskName)

        ' Leading spaces indent the placeholder under its bold label in RTextBox.
        If _isSchedulerAvailable = False Then
            details.StartTime = "   [Not available]"
            details.EndTime = "   [Not available]"
            details.TaskName = "   [Not available]"
            details.TaskPath = "   [Not available]"
            details.Arguments = "   [Not available]"
        Else
            If hasAccount = False Then
                details.TaskName = "   [Not available]"
                _runAsAccount = ""
            End If
        End If

        ' Permission follows account access. It is False whenever the scheduler was unavailable,
        ' because hasAccount is then never set to True.
        _hasUserPermission = hasAccount
        Return details
    End Function

    ''' <summary>
    ''' Reads TaskProperties.xml under the application path and copies the created date into
    ''' Schedule2, the last-modified date into Account and the source into Description for the
    ''' current task name. A missing file, or no matching row, leaves those fields as they were.
    ''' </summary>
    Public Sub LoadTaskPropertiesFromDatabase(ByRef details As TaskInfo)
        Dim ds As New DataSet, getModifiedData As DataTable = New DataTable("TaskProperties")
        Dim rows As DataRow()
        ds.Tables.Add(getModifiedData)
        ' The schema is applied before ReadXml, so the loaded rows use the column names and types
        ' the Select below expects.
        AppPaths.DataTableSchemas.CreateTaskPropertiesSchema(getModifiedData)

        Try
            If File.Exists(AppPaths.AppPaths.ApplicationPath & "\ARKSPSettings\TaskProperties.xml") = True Then
                ds.ReadXml(AppPaths.AppPaths.ApplicationPath & "\ARKSPSettings\TaskProperties.xml")
                getModifiedData = ds.Tables("TaskProperties")
                If getModifiedData Is Nothing = False Then
                    ' Single quotes are doubled for the DataTable filter syntax. For example, Q1's
                    ' Sales becomes [Task Name]='Q1''s Sales'.
                    rows = getModifiedData.Select("[Task Name]='" & AppGlobals.AppInfo.interim_report_name.Replace("'", "''") & "'")
                    If rows Is Nothing = False Then
                        If rows.Length > 0 Then
                            ' Every matching row overwrites the same fields, so when names repeat
                            ' the last match wins.
                            For Each dr In rows
                                details.Schedule2 = dr("Created Date")
                                details.Account = dr("Last Modified Date")
                                With dr
                                    ' A DBNull source becomes "", which leads to the "New" branch
                                    ' below.
                                    details.Description = IIf(dr("Source") Is DBNull.Value, "", dr("Source").ToString())
                                End With
                            Next
                        End If
                        rows = Nothing
                    End If
                    getModifiedData = Nothing
                End If
            End If
        Catch thisException As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskManager", "GetTaskPropertiesFromDB()", thisException.Message)
        End Try

        ' Runs even after a read error. If Description is still empty, it reads New; otherwise the
        ' source is wrapped, so Report1 becomes Copy of 'Report1'.
        If details.Description = "" Then
            details.Description = "New"
        Else
            details.Description = "Copy of '" & details.Description & "'"
        End If
    End Sub


    ''' <summary>
    ''' Writes nine label/value pairs into RTextBox, with bold labels and regular values, replacing
    ''' any earlier text. It then loads the history grid.
    ''' </summary>
    Public Sub ShowTaskProperties(ByRef details As TaskInfo)
        Dim boldFont As New Font(RTextBox.Font, FontStyle.Bold)
        Dim regularFont As New Font(RTextBox.Font, FontStyle.Regular)

        Try
            ' Setting Text replaces the whole box; SelectAll then bolds this first label.
            RTextBox.Text = "Task Name:"
            RTextBox.SelectAll()
            RTextBox.SelectionFont = boldFont
            RTextBox.AppendText(vbCrLf & details.Command)
            ' After AppendText the caret sits at the end, so SelectionStart minus the value's
            ' length is the value's start. For example, "Task Name:" (10) + CrLf (2) + "Report1"
            ' (7) ends at 19, and 19 − 7 = 12. The length argument reaches past the end and is
            ' clipped to it.
            RTextBox.Select(RTextBox.SelectionStart - Len(details.Command), RTextBox.SelectionStart)
            RTextBox.SelectionFont = regularFont

            RTextBox.AppendText(vbCrLf & vbCrLf & "Run As:")
            ' Each label is re-selected the same way, so the value's regular font does not carry
            ' onto it.
            RTextBox.Select(RTextBox.SelectionStart - Len("Run As:"), RTextBox.SelectionStart)
            RTextBox.SelectionFont = boldFont
            RTextBox.AppendText(vbCrLf & details.TaskName)
            RTextBox.Select(RTextBox.SelectionStart - Len(details.TaskName), RTextBox.SelectionStart)
            RTextBox.SelectionFont = regularFont

            RTextBox.AppendText(vbCrLf & vbCrLf & "Source:")
            RTextBox.Select(RTextBox.SelectionStart - Len("Source:"), RTextBox.SelectionStart)
            RTextBox.SelectionFont = boldFont
            RTextBox.AppendText(vbCrLf & details.Description)
            RTextBox.Select(RTextBox.SelectionStart - Len(details.Description), RTextBox.SelectionStart)
            RTextBox.SelectionFont = regularFont

            RTextBox.AppendText(vbCrLf & vbCrLf & "Created Date:")
            RTextBox.Select(RTextBox.SelectionStart - Len("Created Date:"), RTextBox.SelectionStart)
            RTextBox.SelectionFont = boldFont
            RTextBox.AppendText(vbCrLf & details.Schedule2)
            RTextBox.Select(RTextBox.SelectionStart - Len(details.Schedule2), RTextBox.SelectionStart)
            RTextBox.SelectionFont = regularFont

            RTextBox.AppendText(vbCrLf & vbCrLf & "Last Modified date:")
            RTextBox.Select(RTextBox.SelectionStart - Len("Last Modified date:"), RTextBox.SelectionStart)
            RTextBox.SelectionFont = boldFont
            RTextBox.AppendText(vbCrLf & details.Account)
            RTextBox.Select(RTextBox.SelectionStart - Len(details.Account), RTextBox.SelectionStart)
            RTextBox.SelectionFont = regularFont

            RTextBox.AppendText(vbCrLf & vbCrLf & "Schedule:")
            RTextBox.Select(RTextBox.SelectionStart - Len("Schedule:"), RTextBox.SelectionStart)
            RTextBox.SelectionFont = boldFont
            RTextBox.AppendText(vbCrLf & details.TaskPath)
            RTextBox.Select(RTextBox.SelectionStart - Len(details.TaskPath), RTextBox.SelectionStart)
            RTextBox.SelectionFont = regularFont

            RTextBox.AppendText(vbCrLf & vbCrLf & "Last Run:")
            RTextBox.Select(RTextBox.SelectionStart - Len("Last Run:"), RTextBox.SelectionStart)
            RTextBox.SelectionFont = boldFont
            RTextBox.AppendText(vbCrLf & details.StartTime)
            RTextBox.Select(RTextBox.SelectionStart - Len(details.StartTime), RTextBox.SelectionStart)
            RTextBox.SelectionFont = regularFont

            RTextBox.AppendText(vbCrLf & vbCrLf & "Next Run:")
            RTextBox.Select(RTextBox.SelectionStart - Len("Next Run:"), RTextBox.SelectionStart)
            RTextBox.SelectionFont = boldFont
            RTextBox.AppendText(vbCrLf & details.EndTime)
            RTextBox.Select(RTextBox.SelectionStart - Len(details.EndTime), RTextBox.SelectionStart)
            RTextBox.SelectionFont = regularFont

            RTextBox.AppendText(vbCrLf & vbCrLf & "Status:")
            RTextBox.Select(RTextBox.SelectionStart - Len("Status:"), RTextBox.SelectionStart)
            RTextBox.SelectionFont = boldFont
            RTextBox.AppendText(vbCrLf & details.Arguments)
            RTextBox.Select(RTextBox.SelectionStart - Len(details.Arguments), RTextBox.SelectionStart)
            RTextBox.SelectionFont = regularFont


        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskManager", "AddTaskPropertiesintoPanel()", ex.Message)
        End Try

        ' Runs outside the Try, so history loads and its columns are sized even if the text panel
        ' failed.
        LoadTaskHistoryDetails2()

        HistoryGrid.Columns(2).AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
        HistoryGrid.Columns(3).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        HistoryGrid.Columns(2).DefaultCellStyle.ForeColor = Color.Black
    End Sub

    ''' <summary>
    ''' Makes taskName the current task. It then resets the button state, clears the current server,
    ''' site and object, and reloads the task's data before enabling the controls.
    ''' </summary>
    Private Sub SelectTask(ByVal taskName As String)
        AppGlobals.AppInfo.interim_report_name = taskName
        ' The name must be stored first, because the job check reads it from AppGlobals.
        UpdateWindowsTaskEnabled()
        ' Clearing these before ShowTaskData2 stops any earlier selection's context from carrying
        ' into the new task.
        AppGlobals.AppState.curr_server_name = ""
        AppGlobals.AppState.curr_site_url = ""
        AppGlobals.AppState.curr_object_name = ""
        ShowTaskData2()
        SetControlsEnabled(True)
    End Sub

    Private Sub UpdateWindowsTaskEnabled()
        Try
            ' The create button is offered only when no job with the current name exists. If the
            ' check throws, the button keeps its previous state and the error is logged.
            If TaskScheduleForm.JobExists(AppGlobals.AppInfo.interim_report_name) Then
                CreateWindowsTaskButton.Enabled = False
            Else
                CreateWindowsTaskButton.Enabled = True
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskManager", "CreateUnavailableWindowsTask()", ex.Message)
        End Try

    End Sub

End Class
