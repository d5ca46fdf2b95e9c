' Fills and drives a task-scheduling dialog. It reads an existing scheduled job through a
' late-bound COM scheduler object and copies the job's account, frequency, recurrence, start/end
' and repeat settings into the form's controls and into ScheduleSettings. The Shown handler copies
' the shared AppState.CriteriaGrid into TaskGrid and then loads the schedule for the name already
' in TaskNameTextBox, so that text box must be set before the form is shown. The Add and View
' Report handlers exchange criteria with child dialogs through AppState, copying rows between
' TaskGrid and AppState.CriteriaGrid and setting FriendlyFilterCriteriaDetails before each dialog
' opens.
Imports Pelvera.Office.Application.Logging
Imports AppGlobals

Partial Public Class TaskScheduleForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Description:     load the details of the given task name
    ''' Input Param:     ByVal taskName As String - task name to be load the details
    ''' Return Value:    none
    ''' Exceptions:      if error occurs exception message is logged in the log file and message boxed dispayed
    ''' </summary>
    '''  
    Private Sub LoadTaskScheduleDetails2(ByVal taskName As String)
        ' Errors never throw here; each block clears Err beforehand and checks Err.Number
        ' afterwards, so a failing statement is skipped and the next one still runs.
        On Error Resume Next
        Dim getACCOUNT_NAME As String
        Dim job_obj As Object = Nothing
        Dim ScheduleReg As Object = Nothing
        Dim rsData As Object = Nothing
        Dim intInterval As Object = Nothing
        Dim intDuration As Object = Nothing
        Dim intWeekDay As Object = Nothing
        Dim intMonth As Object = Nothing
        Dim TaskIdleTime As Object = Nothing
        Dim sDaysOfWeek As Object = Nothing
        Dim MonthlyDate As Object = Nothing


        RunAsTextBox.Text = ""
        ' The name is locked because an existing job is being shown rather than a new one created.
        TaskNameTextBox.ReadOnly = True
        TaskNameTextBox.BackColor = System.Drawing.Color.FromKnownColor(System.Drawing.KnownColor.Control)
        Err.Clear()
        ScheduleReg = CreateObject("VSSSCHEDULEMGR.JobScheduler")
        ScheduleReg.ScheduleHandle = "VSSSCHEDULEMGRLIB_1286"

        ' If the scheduler object cannot be created, the error is only logged, and every control
        ' keeps whatever value it already had.
        If Err.Number Then
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Task", "LoadTaskScheduleDetails() - object creation for scheduler component", Err.Description)
        Else
            ' For an unknown name, defaults are applied first, but the lookup below still runs,
            ' and its failure is logged and shown to the user.
            If Not JobExists(taskName) Then
                TaskNameTextBox.Text = taskName
                SetDefaultSchedule2()
            End If
            Err.Clear()
            job_obj = ScheduleReg.Job(taskName)
            If Err.Number Then
                ErrorLog.ActiveErrorLogWriter.WriteToLog("Task", "LoadTaskScheduleDetails()", "Unable to find the scheduled task '" & AppInfo.SelectedTaskName & "'. It may renamed or deleted by the user.")
                MessageBox.Show("Unable to find the scheduled task '" & AppInfo.SelectedTaskName & "'. It may renamed or deleted by the user.", AppInfo.AppName)
            Else
                rsData = job_obj.Schedule(1)
                If Not rsData Is Nothing Then
                    TaskNameTextBox.Text = taskName
                    Dim boolDif As Boolean = False
                    Err.Clear()
                    'retrive first available account name
                    getACCOUNT_NAME = job_obj.account
                    If Err.Number Then
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("Task", "LoadTaskScheduleDetails() - " & AppInfo.SelectedTaskName, Err.Description)
                        MessageBox.Show("Unable to get the account information for the task '" & AppInfo.SelectedTaskName & "'. ", AppInfo.AppName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                    RunAsTextBox.Text = getACCOUNT_NAME
                    _accountName = getACCOUNT_NAME
                    ' The fallback is the current Windows user, written as DOMAIN\USER from the
                    ' environment.
                    If RunAsTextBox.Text = "" Then RunAsTextBox.Text = Environ("USERDOMAIN") & "\" & Environ("USERNAME")
                    ' Schedule types below 3 map straight to combo indices, and higher types shift
                    ' down by one, so types 2 and 3 both select index 2 (the Monthly branch tells
                    ' them apart below), and type 5 selects index 4.
                    FrequencyComboBox.SelectedIndex = IIf(rsData.ScheduleType < 3, rsData.ScheduleType, rsData.ScheduleType - 1)
                    Err.Clear()
                    ' The branch is chosen by the combo's displayed text, so it depends on the
                    ' item texts matching these literals exactly.
                    Select Case FrequencyComboBox.Text
                        Case "Daily"
                            rsData.GetDaysInterval(intInterval)
                            DailyIntervalUpDown.Value = CDec(intInterval)
                        Case "Weekly"
                            rsData.GetWeekInfo(intInterval, sDaysOfWeek)
                            WeeksUpDown.Value = CDec(intInterval)
                            CheckWeekdays(sDaysOfWeek)
                        Case "Monthly"
                            ' Type 2 is a fixed day of the month; the other type that maps here
                            ' (3) is a weekday-of-month pattern.
                            If rsData.ScheduleType = 2 Then
                                DayOfMonthRadio.Checked = True
                                ' The toggle handler is called directly because setting Checked in
                                ' code alone does not update the dependent controls here.
                                ToggleDailyControls(DayOfMonthRadio, New System.EventArgs())
                                rsData.GetMonthlyDateInfo(intInterval, MonthlyDate)
                                If MonthlyDate.ToString.Trim <> "" Then _currentTaskName = MonthlyDate.ToString
                                DayNumberUpDown.Value = CDec(intInterval)
                            Else
                                WeekdayRadio.Checked = True
                                ToggleWeeklyControls(WeekdayRadio, New System.EventArgs())
                                rsData.GetMonthlyDOWInfo(intMonth, intWeekDay, MonthlyDate)
                                If MonthlyDate.ToString.Trim <> "" Then _currentTaskName = MonthlyDate.ToString
                                ' The interval values are used directly as combo indices, so they
                                ' must fall within the combos' item ranges.
                                PeriodComboBox.SelectedIndex = intMonth
                                OccurrenceComboBox.SelectedIndex = intWeekDay
                            End If
                        Case "Once"
                            OnceDatePicker.Value = rsData.StartDate
                            ' Only the time of day is kept and joined to today's date; a stored
                            ' start time of 14:30 becomes today at 14:30.
                            StartDatePicker.Value = Today.Add(CDate(rsData.StartTime).TimeOfDay)
                        Case "At System startup"
                        Case "At Logon"
                        Case "When idle"
                            job_obj.GetTaskIdleTime(intInterval, TaskIdleTime)
                            IdleMinutesUpDown.Value = CDec(intInterval)
                    End Select
                    If Err.Number Then
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("Task", "LoadTaskScheduleDetails() - Schedule Details - " & AppInfo.SelectedTaskName, Err.Description)
                    End If
                    Err.Clear()
                    ' Indices 0 to 3 carry start/end dates, a start time and repeat settings, and
                    ' index 3 never has an end date; every other index turns off both the end date
                    ' and repeat.
                    Select Case FrequencyComboBox.SelectedIndex
                        Case Is = 0, Is = 1, Is = 2, Is = 3
                            If FrequencyComboBox.SelectedIndex <> 3 Then
                                ScheduleSettings.StartDate = rsData.StartDate
                                ScheduleSettings.EndDate = rsData.EndDate
                                ' An empty end-date string from the job means the schedule has no
                                ' end date.
                                ScheduleSettings.HasEndDate = rsData.EndDate <> ""
                            Else
                                ScheduleSettings.HasEndDate = False
                            End If
                            StartDatePicker.Value = Today.Add(CDate(rsData.StartTime).TimeOfDay)
                            ' RepeatInterval and RepeatMode are passed by reference so the COM
                            ' call can fill the ScheduleSettings fields in place.
                            rsData.GetRepeatTask(ScheduleSettings.RepeatInterval, intDuration, ScheduleSettings.RepeatMode)
                            ' Repeat counts as on only when both the duration and the interval
                            ' are non-zero.
                            ScheduleSettings.RepeatTask = (intDuration <> 0 And ScheduleSettings.RepeatInterval <> 0)
                            ' RepeatDuration is overwritten only when the call returned a
                            ' duration.
                            If Not intDuration Is Nothing Then ScheduleSettings.RepeatDuration = intDuration
                        Case Else
                            ScheduleSettings.HasEndDate = False
                            ScheduleSettings.RepeatTask = False
                    End Select
                    If Err.Number Then
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("Task", "LoadTaskScheduleDetails() - Advanced Schedule - " & AppInfo.SelectedTaskName, Err.Description)
                    End If
                    If Not rsData Is Nothing Then rsData = Nothing
                Else
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("Task", "LoadTaskScheduleDetails() - " & AppInfo.SelectedTaskName, "Unable to retrieve the schedule data")
                End If
            End If
        End If
        ' Dropping the references and forcing a collection lets the late-bound COM wrappers become
        ' eligible for release now instead of at some later collection.
        If Not job_obj Is Nothing Then job_obj = Nothing
        If Not ScheduleReg Is Nothing Then ScheduleReg = Nothing
        If Not intInterval Is Nothing Then intInterval = Nothing
        If Not TaskIdleTime Is Nothing Then TaskIdleTime = Nothing
        If Not sDaysOfWeek Is Nothing Then sDaysOfWeek = Nothing
        If Not intWeekDay Is Nothing Then intWeekDay = Nothing
        If Not intMonth Is Nothing Then intMonth = Nothing
        GC.Collect()
    End Sub

    Private Sub PlaceholderStep()

    End Sub

    ''' <summary>
    ''' Description:      To update the weekdays select in the week control in the week schedule type
    ''' Input Params:    e -  String - week days eg:  " | SUNDAY | MONDAY | WEDNESDAY | TUESDAY | FRIDAY | SATURDAY 
    '''  TheReturn Value:    none
    ''' </summary>
    '''  
    Private Sub CheckWeekdays(ByVal e As String)
        ' All seven boxes are cleared first, so any day missing from the string ends up unchecked.
        SundayCheckBox.Checked = False
        MondayCheckBox.Checked = False
        TuesdayCheckBox.Checked = False
        WednesdayCheckBox.Checked = False
        ThursdayCheckBox.Checked = False
        FridayCheckBox.Checked = False
        SaturdayCheckBox.Checked = False
        ' Only one trailing space is removed before splitting.
        If e.EndsWith(" ") Then e = Mid(e, 1, Len(e) - 1)
        ' The split uses a binary (case-sensitive) comparison on " | ", so "SUNDAY | FRIDAY "
        ' gives "SUNDAY" and "FRIDAY", while a leading " | " gives an empty first token, which
        ' matches nothing and is ignored.
        Dim splitarr() As String = Split(e, " | ", , CompareMethod.Binary)
        Dim SplitItem As String
        For index As Integer = 0 To UBound(splitarr)
            SplitItem = splitarr(index).ToString
            ' Only exact uppercase day names match; lowercase or unknown tokens leave the boxes
            ' unchecked.
            If SplitItem = "SUNDAY" Then
                SundayCheckBox.Checked = True
            ElseIf SplitItem = "MONDAY" Then
                MondayCheckBox.Checked = True
            ElseIf SplitItem = "TUESDAY" Then
                TuesdayCheckBox.Checked = True
            ElseIf SplitItem = "WEDNESDAY" Then
                WednesdayCheckBox.Checked = True
            ElseIf SplitItem = "THURSDAY" Then
                ThursdayCheckBox.Checked = True
            ElseIf SplitItem = "FRIDAY" Then
                FridayCheckBox.Checked = True
            ElseIf SplitItem = "SATURDAY" Then
                SaturdayCheckBox.Checked = True
            End If
        Next
    End Sub

    ''' <summary>
    ''' Description:     verify data onclosing of the form and prompt user to save on close if not yest saved
    ''' Input Params:    sender =  form instance sending the current event on closing
    '''                  e = FormClosing event argument to discard closing by user
    ''' Return Value:    none
    ''' Exceptions:      none
    ''' </summary>
    ''' 
    Private Sub HandleFormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' The confirmation appears only when the dialog is closing with a Cancel result, which the
        ' Cancel button sets.
        If Me.DialogResult = Windows.Forms.DialogResult.Cancel Then
            ' An empty dialog, with no rows and no name, closes without asking.
            If TaskGrid.RowCount > 0 Or Not (TaskNameTextBox.Text = "") Then
                ' The default button is No, so pressing Enter keeps the form open.
                If MessageBox.Show("Are you sure you want to cancel from task dialog?", AppInfo.AppName, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                    e.Cancel = False
                Else
                    e.Cancel = True
                End If
            End If
            ' This runs on every cancel close attempt, including one the user declined, so the
            ' shared criteria are emptied even though the form stays open.
            AppInfo.CriteriaData.Clear()
        End If
    End Sub


    ''' <summary>
    ''' Description:     load the task details in the Tasks editor form
    ''' Input Params:    sender =  form instance which is raised the shown event and is currently shown
    '''                  e = Shown event arguments
    ''' </summary>
    Private Sub HandleFormLoad(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        ' The form is painted first so it is visible while the schedule loads.
        Me.Refresh()
        ' A temporary instance of this form is created only so its TaskGrid can be passed to
        ' ClearFilterCollection; it is disposed at the end of this handler.
        Dim dlgCriteriaSelection As New TaskScheduleForm("", "")
        If AppState.IsLoadTask Then
            AppInfo.ClearFilterCollection(dlgCriteriaSelection.TaskGrid)
            ' The rows must be copied before the schedule is loaded, because
            ' LoadTaskScheduleDetails2 reads the name already in TaskNameTextBox.
            AppState.CopyGridRows(AppState.CriteriaGrid, TaskGrid)
            LoadTaskScheduleDetails2(TaskNameTextBox.Text)
            FormatGrid()
        End If
        ' The action buttons are enabled only when the grid holds at least one row after loading.
        If TaskGrid.Rows.Count > 0 Then
            SetButtonsEnabled(True)
        Else
            SetButtonsEnabled(False)
        End If
        dlgCriteriaSelection.Dispose()
        dlgCriteriaSelection = Nothing

    End Sub

    ''' <summary>
    ''' Description:     cancel button click event logged here
    ''' Input Params:    sender =  button that rasied onclick the button click event
    '''                  e = evntargs for onclick
    ''' Return Value:    none
    ''' Exceptions:      none
    ''' </summary>
    Private Sub HandleCancelClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelTaskButton.Click
        ' Setting DialogResult closes the modal form, which raises FormClosing, where the user is
        ' asked to confirm.
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub HandleAddClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddButton.Click
        ' AppState.Result is reset so that only the criteria dialog opened below can set it, and
        ' only then are its rows copied back.
        AppState.Result = False
        Dim ObjCriteriaView As ArsCriteriaProperties
        If TaskGrid.Rows.Count > 0 Then
            ' The friendly criteria are built from the last grid row, and the whole grid is copied
            ' into the shared AppState.CriteriaGrid that the criteria dialog works on.
            AppState.FriendlyFilterCriteriaDetails = AppState.GetFriendlyFilterCriteria(TaskGrid, TaskGrid.Rows.Count - 1, False)
            AppState.CopyGridRows(TaskGrid, AppState.CriteriaGrid)
        Else
            ' With no rows, the shared grid and criteria are reset so the dialog starts empty.
            AppState.CriteriaGrid.Rows.Clear()
            AppState.FriendlyFilterCriteriaDetails = New ReportSelection
        End If
        Try
            ObjCriteriaView = New ArsCriteriaProperties(TaskGrid, False, _isEditing)

            Using ObjCriteriaView
                ObjCriteriaView.ShowDialog()
                If ObjCriteriaView.DialogResult = Windows.Forms.DialogResult.OK Then
                    ' Rows are copied back only if the grid already had rows and the criteria
                    ' dialog set AppState.Result.
                    If TaskGrid.Rows.Count > 0 AndAlso AppState.Result Then
                        AppState.CopyGridRows(AppState.CriteriaGrid, TaskGrid)
                    End If
                    ' Existing rows with the same friendly text are removed before the new
                    ' criteria are added, which avoids duplicates; the text format depends on
                    ' whether the parent application view is active.
                    If Not AppInfo.ParentApplicationView Then
                        RemoveRowsByName(AppState.FriendlyFilterCriteriaDetails.GetFriendlyFilterText)
                    Else
                        RemoveRowsByName(AppState.FriendlyFilterCriteriaDetails.GetFriendlyFilterTextReportView)
                    End If
                    AppState.FillFilterCriteriaDetails(AppState.FriendlyFilterCriteriaDetails, TaskGrid)
                    ' The last row, which holds the criteria just added, is selected; if the grid
                    ' were empty, the exception would be logged by the Catch below.
                    TaskGrid.Rows(TaskGrid.RowCount - 1).Selected = True
                End If
            End Using
            FormatGrid()
            TaskGrid.AutoResizeColumns()
            TaskGrid.AutoResizeRows()
            TaskGrid.Columns("Criteria").DefaultCellStyle.WrapMode = DataGridViewTriState.True
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Task", "cmdAdd_Click()", ex.Message)
        End Try
        ' The buttons are only ever enabled here, never disabled, even when the grid is left
        ' empty.
        If TaskGrid.Rows.Count > 0 Then
            EditButton.Enabled = True
            RemoveButton.Enabled = True
            ViewReportButton.Enabled = True
        End If

    End Sub

    Private Sub HandleToggleEnabled(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditButton.Click
        ' The Edit button reopens the task dialog logic with True passed to ShowTaskDialog2.
        ShowTaskDialog2(True)
    End Sub


    ''' <summary>
    ''' Description:    This methid is used to prepare report in the task editor and jump to the reporting editor to view the report
    ''' </summary>
    Private Sub HandleViewReportClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ViewReportButton.Click
        Try
            Dim obj_criteria_view As New TaskReportForm

            Using obj_criteria_view

                ' The report uses the first selected row with True passed in; if no row is
                ' selected, SelectedRows(0) throws and the Catch only logs it, so no report opens.
                AppState.FriendlyFilterCriteriaDetails = AppState.GetFriendlyFilterCriteria(TaskGrid, TaskGrid.SelectedRows(0).Index, True)
                obj_criteria_view.ShowDialog()

            End Using

        Catch ex As Exception
            ' Failures are written to the log only, and the user sees no message.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Task", "cmdViewReport_Click()", ex.Message)
        End Try
    End Sub

End Class
