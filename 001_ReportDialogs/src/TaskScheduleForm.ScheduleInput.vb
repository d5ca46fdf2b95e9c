' Manages the schedule input controls of the task scheduling form. Radio buttons switch on only
' the controls for the chosen mode, and key-press handlers limit numeric fields to digits and
' backspace, with a length cap for each field. BuildSelectedDays turns the checked weekday boxes
' into a pipe-separated string of day names. JobExists asks a late-bound COM scheduler object for
' its task names and compares them with a given ID. SetDefaultSchedule2 fills the controls with
' starting values and logs any exception instead of raising it.
Imports Pelvera.Office.Application.Logging

Partial Public Class TaskScheduleForm
    Inherits Form

#Region "Control Events"

    ''' <summary>
    ''' Runs on every check change, so the day number input and its label are disabled again when
    ''' the day-of-month option is cleared.
    ''' </summary>
    Private Sub ToggleDailyControls(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DayOfMonthRadio.CheckedChanged
        DayNumberUpDown.Enabled = DayOfMonthRadio.Checked
        TimeLabel.Enabled = DayOfMonthRadio.Checked
    End Sub

    ''' <summary>
    ''' The period and occurrence lists follow the weekday option in the same way.
    ''' </summary>
    Private Sub ToggleWeeklyControls(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WeekdayRadio.CheckedChanged
        PeriodComboBox.Enabled = WeekdayRadio.Checked
        OccurrenceComboBox.Enabled = WeekdayRadio.Checked
        PeriodLabel.Enabled = WeekdayRadio.Checked
    End Sub

    ''' <summary>
    ''' Character code 8 is backspace, so deleting still works while every other non-digit is
    ''' swallowed; once the text holds four characters, more digits are swallowed too, so "2024"
    ''' blocks a fifth digit.
    ''' </summary>
    Private Sub FilterFourDigitYearKeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DailyIntervalUpDown.KeyPress
        If Not Char.IsNumber(e.KeyChar) And Asc(e.KeyChar) <> 8 Then
            e.Handled = True
        ElseIf Len(DailyIntervalUpDown.Text) = 4 And Char.IsNumber(e.KeyChar) Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Same filter as the handler above, with a cap of three characters.
    ''' </summary>
    Private Sub FilterThreeDigitKeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles IdleMinutesUpDown.KeyPress
        If Not Char.IsNumber(e.KeyChar) And Asc(e.KeyChar) <> 8 Then
            e.Handled = True
        ElseIf Len(IdleMinutesUpDown.Text) = 3 And Char.IsNumber(e.KeyChar) Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Same filter, with a cap of two characters.
    ''' </summary>
    Private Sub FilterTwoDigitKeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DayNumberUpDown.KeyPress
        If Not Char.IsNumber(e.KeyChar) And Asc(e.KeyChar) <> 8 Then
            e.Handled = True
        ElseIf Len(DayNumberUpDown.Text) = 2 And Char.IsNumber(e.KeyChar) Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Same filter, with a cap of four characters.
    ''' </summary>
    Private Sub FilterFourDigitKeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles WeeksUpDown.KeyPress
        If Not Char.IsNumber(e.KeyChar) And Asc(e.KeyChar) <> 8 Then
            e.Handled = True
        ElseIf Len(WeeksUpDown.Text) = 4 And Char.IsNumber(e.KeyChar) Then
            e.Handled = True
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Specifies on which days scheduling should be done.
    ''' </summary>
    Private Function BuildSelectedDays() As String
        ' Days are appended in Sunday-to-Saturday order, each followed by " | ".
        Dim lDayString As String
        lDayString = ""

        If SundayCheckBox.Checked Then
            lDayString &= "SUNDAY | "
        End If
        If MondayCheckBox.Checked Then
            lDayString &= "MONDAY | "
        End If
        If TuesdayCheckBox.Checked Then
            lDayString &= "TUESDAY | "
        End If
        If WednesdayCheckBox.Checked Then
            lDayString &= "WEDNESDAY | "
        End If
        If ThursdayCheckBox.Checked Then
            lDayString &= "THURSDAY | "
        End If
        If FridayCheckBox.Checked Then
            lDayString &= "FRIDAY | "
        End If
        If SaturdayCheckBox.Checked Then
            lDayString &= "SATURDAY | "
        End If
        ' Drops the trailing separator: with Monday and Friday checked, "MONDAY | FRIDAY | " loses
        ' three characters and becomes "MONDAY | FRIDAY"; with no boxes checked the result stays
        ' empty.
        If lDayString.EndsWith(" | ") Then
            lDayString = Mid$(lDayString, 1, Len(lDayString) - 3)
        End If

        lDayString = UCase(lDayString)

        Return lDayString
    End Function

    Public Shared Function JobExists(ByVal SchedulerID As String) As Boolean
        ' With On Error Resume Next, a failing COM call falls through to the next Err.Number
        ' check, which shows the error and leaves the result False.
        On Error Resume Next
        Dim Obj As Object
        Dim Scheduled As Object = Nothing
        Dim Schedules As Object = Nothing
        Obj = Nothing
        JobExists = False

        'Create the job scheduler object.
        Err.Clear()
        Scheduled = CreateObject("VSSSCHEDULEMGR.JobScheduler")
        If Err.Number <> 0 Then
            MsgBox(Err.Description, MsgBoxStyle.Exclamation, AppGlobals.AppInfo.MessageBoxTitle)
            Exit Function
        End If

        'Set the schedule handle on the JobScheduler object.
        Scheduled.ScheduleHandle = "VSSSCHEDULEMGRLIB_1286"
        If Err.Number <> 0 Then
            MsgBox(Err.Description, MsgBoxStyle.Exclamation, AppGlobals.AppInfo.MessageBoxTitle)
            Exit Function
        End If

        'Connect to the schedule and get the task names.
        Err.Clear()
        ' GetTasks is late-bound, and the code below indexes its result as an array of task names.
        Schedules = Scheduled.GetTasks(Obj)
        If Err.Number <> 0 Then
            MsgBox(Err.Description, MsgBoxStyle.Exclamation, AppGlobals.AppInfo.MessageBoxTitle)
            Exit Function
        End If

        ' The suffix is added so that "Nightly" and "Nightly.job" both compare against the stored
        ' task name "nightly.job".
        If SchedulerID.EndsWith(".job") = False Then
            SchedulerID &= ".job"
        End If

        If Schedules Is Nothing = False Then
            Dim LoopC As Integer = 0
            ' LCase makes the comparison case-insensitive, and the first match returns True at
            ' once.
            For LoopC = 0 To UBound(Schedules)
                If LCase(Schedules(LoopC)) = LCase(SchedulerID) Then
                    Return True
                End If
            Next
        End If


        ' This is reached only when no task matched, and it releases the COM references.
        If Schedules Is Nothing = False Then
            Schedules = Nothing
        End If
        If Scheduled Is Nothing = False Then
            Scheduled = Nothing
        End If
        If Obj Is Nothing = False Then
            Obj = Nothing
        End If
    End Function

    Private Sub SetDefaultSchedule2()
        Try
            RunAsTextBox.Text = Environ("USERDOMAIN") & "\" & Environ("USERNAME")
            ' The start time is set five minutes after the current time.
            StartDatePicker.Value = Now.AddMinutes(5)
            FrequencyComboBox.SelectedIndex = 0
            DailyIntervalUpDown.Value = 1
            WeeksUpDown.Value = 1
            MondayCheckBox.CheckState = CheckState.Checked
            DayOfMonthRadio.Checked = True
            DayNumberUpDown.Value = 1
            PeriodComboBox.SelectedIndex = 0
            OccurrenceComboBox.SelectedIndex = 0
            OnceDatePicker.Value = Now
            IdleMinutesUpDown.Value = 10

        Catch exp As Exception
            ' Because of this catch, any failure while setting defaults is written to the error
            ' log and swallowed, and the remaining controls are left as they were.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Task", "SetDefaultSchedule()", exp.Message)
        End Try
    End Sub


End Class
