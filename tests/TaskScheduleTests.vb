Imports ReportDialogs

' The task editor's schedule options (start and end date, repeat, start time) as the scheduler
' stand-in's job keeps them, and the task manager's Schedule Properties panel and Copy account.
Partial Public Class TaskManagerTests

    ' Edit on the task, Advanced first where asked, then OK.
    Private Sub EditAndSave(name As String, throughAdvanced As Boolean)
        ' The handler is registered before Edit is pressed, because the schedule editor opens
        ' during that click.
        Using manager As TaskManagerForm = OpenManager(name)
            handlers(GetType(TaskScheduleForm)) = Function(f As Form)
                                                      Dim editor As TaskScheduleForm = CType(f, TaskScheduleForm)
                                                      editor.RunAsCredentials.Password = "secret"
                                                      Later(editor, Sub()
                                                                        If throughAdvanced Then editor.AdvancedButton.PerformClick()
                                                                        editor.OkButton.PerformClick()
                                                                        ' If OK leaves the editor open with another result,
                                                                        ' setting Cancel closes it, so the edit click
                                                                        ' returns instead of waiting on an open editor.
                                                                        If editor.DialogResult <> DialogResult.OK Then editor.DialogResult = DialogResult.Cancel
                                                                    End Sub)
                                                      Return True
                                                  End Function
            manager.EditTaskButton.PerformClick()
        End Using
    End Sub

    <Fact>
    Public Sub AdvancedStartEndAndRepeatReachTheJob()
        ' The new task and its scheduled job are created, and the manager it returns is disposed
        ' at once.
        NewTask("Advanced", "Site Summary").Dispose()
        handlers(GetType(AppGlobals.AdvancedOptionsForm)) = Function(f As Form)
                                                                Dim advanced As AppGlobals.AdvancedOptionsForm = CType(f, AppGlobals.AdvancedOptionsForm)
                                                                advanced.StartDatePicker.Value = #1/4/2027#
                                                                advanced.EndDateCheckBox.Checked = True
                                                                advanced.EndDatePicker.Value = #6/30/2027#
                                                                advanced.RepeatTaskCheckBox.Checked = True
                                                                ' Every 30 on the first unit choice and a run length
                                                                ' of 2 hours 0 minutes come back from the job as
                                                                ' interval 30 and duration 120, which is 2 × 60.
                                                                advanced.EveryUpDown.Value = 30
                                                                advanced.EveryComboBox.SelectedIndex = 0
                                                                advanced.HourUpDown.Value = 2
                                                                advanced.MinuteUpDown.Value = 0
                                                                ' OK is pressed through Later, after the fields
                                                                ' above are set.
                                                                Later(advanced, Sub() advanced.OkButton.PerformClick())
                                                                Return True
                                                            End Function
        EditAndSave("Advanced", True)
        ' The job's first schedule is read late-bound, so its members are resolved at run time.
        Dim schedule As Object = Job("Advanced").Schedule(1)
        Dim interval As Object = Nothing, duration As Object = Nothing, mode As Object = Nothing
        schedule.GetRepeatTask(interval, duration, mode)
        Assert.Equal(#1/4/2027#, CDate(schedule.StartDate))
        Assert.Equal(#6/30/2027#, CDate(schedule.EndDate))
        ' The repeat mode is not checked here, only interval and duration.
        Assert.Equal({30, 120}, {CInt(interval), CInt(duration)})
    End Sub

    <Fact>
    Public Sub EditKeepsTheJobsDatesRepeatAndStartTime()
        NewTask("Kept", "Site Summary").Dispose()
        ' The scheduler is created by ProgID and the job written directly, so the edit below shows
        ' whether saving without Advanced keeps values it did not set.
        Dim scheduler As Object = CreateObject("VSSSCHEDULEMGR.JobScheduler")
        Dim schedule As Object = scheduler.EditTask("Kept").Schedule(1)
        schedule.StartDate = #1/4/2027#
        ' EndDate and StartTime are given as text and read back as text, so the job has to keep
        ' each string exactly as written.
        schedule.EndDate = "6/30/2027"
        schedule.StartTime = "07:45"
        schedule.SetRepeatTask(30, 120, 1)
        scheduler.SaveTask()
        ' No Advanced this time: only the editor's own OK touches the job.
        EditAndSave("Kept", False)
        schedule = Job("Kept").Schedule(1)
        Dim interval As Object = Nothing, duration As Object = Nothing, mode As Object = Nothing
        schedule.GetRepeatTask(interval, duration, mode)
        Assert.Equal(#1/4/2027#, CDate(schedule.StartDate))
        Assert.Equal("6/30/2027", CStr(schedule.EndDate))
        Assert.Equal("07:45", CStr(schedule.StartTime))
        Assert.Equal({30, 120, 1}, {CInt(interval), CInt(duration), CInt(mode)})
    End Sub

    <Fact>
    Public Sub PropertiesPanelShowsWhenTheTaskWasCreatedAndModified()
        NewTask("Dated", "Site Summary").Dispose()
        Using manager As TaskManagerForm = OpenManager("Dated")
            ' Carriage returns are removed before splitting on LF, so CRLF and LF text give the
            ' same lines; each value sits on the line after its label.
            Dim lines As String() = manager.RTextBox.Text.Replace(vbCr, "").Split(CChar(vbLf))
            Assert.Equal(Date.Today, CDate(lines(Array.IndexOf(lines, "Created Date:") + 1)).Date)
            Assert.Equal(Date.Today, CDate(lines(Array.IndexOf(lines, "Last Modified date:") + 1)).Date)
        End Using
    End Sub
End Class
