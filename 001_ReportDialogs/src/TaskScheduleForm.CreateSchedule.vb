' Creates a Windows scheduled task from the form's settings through a late-bound COM job
' scheduler, and validates the form before that happens. CreateSchedule2 adds the task, opens it
' for editing, and sets its account and runner command line. It then builds one schedule from the
' frequency controls and saves, returning True only when the final save succeeds. ValidateInput
' checks the task name, the weekly days and the run-as account first. It may prompt for a password
' so that ScheduleOptions.Password is filled when the task is saved.
Imports System.Drawing.Drawing2D
Imports System.Runtime.InteropServices
Imports System.ComponentModel
Imports Pelvera.Office.Application.Logging
Partial Public Class TaskScheduleForm
    Inherits System.Windows.Forms.Form


    Public Function CreateSchedule2(Optional ByVal runNow As Boolean = False) As Boolean
        On Error GoTo ErrorHandler
        Dim created As Boolean = False
        Dim scheduler, task As Object
        Dim runnerPath As String
        Dim taskExists As Boolean
        Dim taskName As String
        Dim schedule As Object
        scheduler = Nothing
        task = Nothing
        schedule = Nothing
        taskExists = False
        ' The scheduled action always starts this runner executable from the application folder,
        ' never the application itself.
        runnerPath = System.Windows.Forms.Application.StartupPath & "\ARKSPTaskRunner.exe"
        ' With Resume Next, a failed CreateObject leaves scheduler as Nothing and sets Err, which
        ' is checked after the name is read.
        On Error Resume Next
        Err.Clear()
        'Returns new JobScheduler Object
        scheduler = CreateObject("VSSSCHEDULEMGR.JobScheduler")

        Dim selectedDays As String
        taskName = Trim(TaskNameTextBox.Text)
        If Err.Number Then
            MsgBox(Err.Description, MsgBoxStyle.Exclamation, AppGlobals.AppInfo.Title)
        Else
            Err.Clear()
            ' The scheduler must have this handle before any task call. If setting it fails, the
            ' user sees the error and nothing is created.
            scheduler.ScheduleHandle = "VSSSCHEDULEMGRLIB_1286"
            If Err.Number Then
                MsgBox(Err.Description, MsgBoxStyle.Exclamation, AppGlobals.AppInfo.Title)
            Else
                On Error GoTo ErrorHandler
                ' Temporary tasks skip the duplicate-name check, so Addtask is attempted even if
                ' the name is already registered.
                If AppGlobals.AppState.IsTempTask = False Then
                    If runNow Then
                        taskExists = JobExists(taskName & "-ARKSP-RUNNOW")
                    Else
                        taskExists = JobExists(taskName)
                    End If
                End If
                If taskExists = False Then
                    Err.Clear()
                    If AppGlobals.AppState.IsTempTask = False Then
                        If runNow Then
                            scheduler.Addtask(taskName & "-ARKSP-RUNNOW")
                        Else
                            scheduler.Addtask(taskName)
                        End If
                    Else
                        scheduler.Addtask(taskName)
                    End If
                    ' A failed Addtask is reported and logged, and the rest of the setup is
                    ' skipped.
                    If Err.Number Then
                        MsgBox("Unable to create task. Verify the task name.", MsgBoxStyle.Exclamation, AppGlobals.AppInfo.Title)
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("Task", "CreateSchedule()", Err.Description & vbTab & taskName)
                    Else

                        Err.Clear()
                        If runNow Then
                            task = scheduler.EditTask(taskName & "-ARKSP-RUNNOW")
                        Else
                            task = scheduler.EditTask(taskName)
                        End If
                        If Err.Number Then
                            ErrorLog.ActiveErrorLogWriter.WriteToLog("Task", "CreateSchedule()", Err.Description & vbTab & taskName)
                            ' Error codes 53 and 91 cause one more Addtask before the second
                            ' EditTask. Other codes go straight to the retry of EditTask.
                            If Err.Number = 53 Or Err.Number = 91 Then
                                If runNow Then
                                    scheduler.Addtask(taskName & "-ARKSP-RUNNOW")
                                Else
                                    scheduler.Addtask(taskName)
                                End If
                            End If

                            Err.Clear()
                            If runNow Then
                                task = scheduler.EditTask(taskName & "-ARKSP-RUNNOW")
                            Else
                                task = scheduler.EditTask(taskName)
                            End If

                            If Err.Number Then
                                MsgBox("Unable to edit the task. The following error occured : " & Err.Description, MsgBoxStyle.Exclamation, AppGlobals.AppInfo.Title)
                            End If
                        End If

                        ' Account settings are applied only when both the run-as name and the
                        ' password are non-empty. This first save stores them before the schedule
                        ' is built.
                        If RunAsTextBox.Text <> "" And ScheduleOptions.Password <> "" Then
                            task.account = RunAsTextBox.Text
                            task.Password = ScheduleOptions.Password
                            task.ApplicationName = """" & runnerPath & """"
                            If runNow = False Then
                                ' For example, task "Nightly" gives the parameters "Nightly" "0",
                                ' with the quoted name first and then the run-now flag.
                                task.Parameters = """" & taskName & """ """ & "0" & """"
                            Else
                                task.Parameters = """" & taskName & """ """ & "1" & """"
                            End If

                        End If
                        ' Errors from this save are reported as bad account information, but the
                        ' code still goes on to edit the schedule.
                        Err.Clear()
                        scheduler.SaveTask()
                        If Err.Number Then
                            MessageBox.Show("An error has occurred while attempting to set task account information." & vbCrLf & _
                             "The specific error is: " & _
                             Err.Description & vbCrLf & _
                             "Ensure the account information specified is valid.", AppGlobals.AppInfo.Title, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        End If
                        Err.Clear()
                        ' An error here shows its description and skips all schedule and
                        ' final-save steps, so created stays False.
                        schedule = task.EditSchedule(1)
                        If Err.Number Then
                            MessageBox.Show(Err.Description, AppGlobals.AppInfo.Title, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Else
                            ' The combo text chooses the numeric ScheduleType (0 to 7) and the
                            ' setter that goes with it. Text that matches no case leaves the
                            ' schedule type unchanged.
                            Select Case FrequencyComboBox.Text
                                Case "Daily"
                                    schedule.ScheduleType = 0
                                    ' Val turns the up-down's Decimal value into a Double for the
                                    ' late-bound call.
                                    schedule.SetDaysInterval(Val(DailyIntervalUpDown.Value))
                                Case "Weekly"
                                    ' The day string comes from the same helper that ValidateInput
                                    ' uses to reject a weekly task with no days checked.
                                    selectedDays = BuildSelectedDays()
                                    schedule.ScheduleType = 1
                                    schedule.SetWeekInfo(Val(WeeksUpDown.Value), selectedDays)
                                Case "Monthly"
                                    If DayOfMonthRadio.Checked = True Then
                                        schedule.ScheduleType = 2
                                        schedule.SetMonthlyDateInfo(Val(DayNumberUpDown.Value), _currentTaskName)
                                    Else
                                        schedule.ScheduleType = 3
                                        schedule.SetMonthlyDOWInfo(PeriodComboBox.SelectedIndex, OccurrenceComboBox.SelectedIndex, _currentTaskName)
                                    End If
                                Case "Once"
                                    schedule.ScheduleType = 4
                                    schedule.StartDate = OnceDatePicker.Value
                                Case "At System startup"
                                    schedule.ScheduleType = 5
                                Case "At Logon"
                                    schedule.ScheduleType = 6
                                Case "When idle"
                                    schedule.ScheduleType = 7
                                    ' Both idle arguments receive the same minutes value from the
                                    ' one up-down.
                                    task.SetTaskIdleTime(Val(IdleMinutesUpDown.Value), Val(IdleMinutesUpDown.Value))
                            End Select
                            ' This block uses the selected index, not the text. Indexes 0 to 3 get
                            ' a start time and repeat settings, and any other index skips them.
                            Select Case FrequencyComboBox.SelectedIndex
                                Case 0, 1, 2, 3
                                    ' Index 3 keeps its start and end dates, so only indexes 0 to
                                    ' 2 copy them from ScheduleOptions.
                                    If FrequencyComboBox.SelectedIndex <> 3 Then
                                        schedule.StartDate = ScheduleOptions.StartDate
                                        If ScheduleOptions.HasEndDate Then
                                            schedule.EndDate = ScheduleOptions.EndDate
                                        Else
                                            ' An empty string is written when ScheduleOptions has
                                            ' no end date, so no end date is set from the form.
                                            schedule.EndDate = ""
                                        End If

                                    End If
                                    If runNow = True Then
                                        ' A run-now task starts at the current time, converted to
                                        ' 24-hour form, instead of the time in StartDatePicker.
                                        schedule.StartTime = AppPaths.GroupByOptionsProvider.ConvertTo24Time(Now.ToShortTimeString)
                                    Else
                                        schedule.StartTime = AppPaths.GroupByOptionsProvider.ConvertTo24Time(StartDatePicker.Text)
                                    End If
                                    If ScheduleOptions.IsRepeat Then
                                        schedule.SetRepeatTask(ScheduleOptions.RepeatInterval, ScheduleOptions.RepeatDuration, ScheduleOptions.RepeatMode)
                                    Else
                                        ' Zero interval, duration and mode are written when repeat
                                        ' is off, so the schedule gets no repeat settings.
                                        schedule.SetRepeatTask(0, 0, 0)
                                    End If
                            End Select
                            ' The account and command line are applied again so that the final
                            ' save carries them along with the schedule.
                            If RunAsTextBox.Text <> "" And ScheduleOptions.Password <> "" Then
                                task.account = RunAsTextBox.Text
                                task.Password = ScheduleOptions.Password
                                task.ApplicationName = """" & runnerPath & """"
                                If runNow = False Then
                                    task.Parameters = """" & taskName & """ """ & "0" & """"
                                Else
                                    task.Parameters = """" & taskName & """ """ & "1" & """"
                                End If
                            End If
                            Err.Clear()
                            ' Resume Next is turned on around this save so that its failure can be
                            ' read from Err here, instead of jumping to ErrorHandler.
                            On Error Resume Next
                            scheduler.SaveTask()
                            ' An error during the save above is logged and the function returns
                            ' False; True means the save succeeded.
                            If Err.Number Then
                                ErrorLog.ActiveErrorLogWriter.WriteToLog("PRTask", "CreateSchedule()", Err.Description)
                            Else
                                created = True
                            End If
                            On Error GoTo ErrorHandler
                        End If
                    End If
                Else
                    MsgBox("Task name '" & taskName.Trim() & "' already exists in Windows scheduler.", MsgBoxStyle.Information, AppGlobals.AppInfo.Title)
                End If
            End If
        End If
        ' Setting the late-bound references to Nothing releases the COM objects before the result
        ' is returned.
        If Not scheduler Is Nothing Then
            scheduler = Nothing
        End If
        If Not task Is Nothing Then
            task = Nothing
        End If
        If Not schedule Is Nothing Then
            schedule = Nothing
        End If
        Return created
ErrorHandler:
        ' Any error raised under GoTo ErrorHandler is logged, then execution resumes at the
        ' statement after the one that failed. The function keeps going and still returns created.
        ErrorLog.ActiveErrorLogWriter.WriteToLog("PRTask", "CreateSchedule()", Err.Description)
        Resume Next
    End Function


    ''' <summary>
    ''' Returns False after showing at most one message. A password dialog is shown only when the
    ''' run-as name is filled in but ScheduleOptions.Password is empty.
    ''' </summary>
    Private Function ValidateInput() As Boolean
        Dim isValid = True
        Dim taskName As String
        Dim scheduleType As String

        taskName = Trim(TaskNameTextBox.Text)
        If taskName.Length > 0 Then
            ' The trimmed name is stored in the application state before the other checks, so it
            ' is stored even if validation fails later.
            AppGlobals.AppState.TaskName = taskName
            scheduleType = FrequencyComboBox.Text
            If scheduleType = "Weekly" AndAlso BuildSelectedDays() = "" Then
                MsgBox("Invalid weekly task. Ensure one or more days are checked.", MsgBoxStyle.Exclamation, AppGlobals.AppInfo.Title)
                isValid = False
            End If

            If isValid = True Then
                If RunAsTextBox.Text = "" Then
                    MsgBox("User Name should not be empty.", MsgBoxStyle.Information, AppGlobals.AppInfo.Title)
                    isValid = False
                ElseIf ScheduleOptions.Password = "" Then
                    ' When editing, the password prompt appears if the account name has changed.
                    ' If the name is unchanged, it appears only on Windows major version 6.
                    If _isEditing Then
                        If _accountName <> RunAsTextBox.Text Then
                            If ShowPasswordDialog() = DialogResult.Cancel Then
                                isValid = False
                            End If
                        Else
                            If Environment.OSVersion.Version.Major = 6 Then
                                If ShowPasswordDialog() = DialogResult.Cancel Then
                                    isValid = False
                                End If
                            End If
                        End If
                    Else
                        If ShowPasswordDialog() = DialogResult.Cancel Then
                            isValid = False
                        End If
                    End If
                End If
            End If
        Else
            isValid = False
            MessageBox.Show("Task name should not be empty.", AppGlobals.AppInfo.Title, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End If
        ' Cancelling any password dialog makes the input invalid.
        Return isValid
    End Function
End Class
