''' <summary>
''' Edits the advanced scheduling options held in the ScheduleSettings object given to the
''' constructor: a start date, an optional end date, optional repetition with an interval and a
''' duration, and a stop flag. On load, SetDefaultValuesIntoControls2 copies the stored values into
''' the controls. It then runs the repeat checkbox handler so that the dependent controls are
''' enabled correctly. The OK handler validates the input, writes the values back into Settings and
''' sets DialogResult to OK. IsPrompted and Description carry the end date, IsHidden, Tag and Owner
''' carry repetition in minutes, and RetryCount carries the stop flag.
''' </summary>
Public Class AdvancedScheduleForm

    ''' <summary>
    ''' Read on load and written on OK. If it is Nothing, each handler's With block throws, and the
    ''' error is only logged.
    ''' </summary>
    Public Settings As ScheduleSettings
    Private Const ClassName As String = "AdvancedSchedule"
    Public Sub New(ByVal taskSettings As ScheduleSettings)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.
        Me.Settings = taskSettings
    End Sub

#Region "Controls Event area"

    Private Sub cmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OkButton.Click
        ' DateDiff with a Day interval counts calendar-day boundaries from start to end, so it is
        ' negative when the end date comes first.
        Dim fDateDiff As Long
        Try
            With Settings
                'compares enddate less than startdate
                fDateDiff = DateDiff(DateInterval.Day, StartDatePicker.Value, EndDatePicker.Value)
                ' Settings is not written when a check rejects the input. The form
                ' stays open because DialogResult is not set. A same-day end date passes because
                ' both texts match, so only an earlier end date is rejected.
                If (fDateDiff <= 0 And StartDatePicker.Text <> EndDatePicker.Text And EndDateCheckBox.Checked = True) Then
                    MsgBox("The end date must be later than the start date.", MsgBoxStyle.Exclamation, DatabaseManager.ApplicationTitle)
                    Exit Sub
                End If
                'the duration must be greater than the repetition interval
                If (Val(HourUpDown.Text) * 60 + Val(MinuteUpDown.Text) <= Val(EveryUpDown.Text) * IIf(EveryComboBox.SelectedIndex = 1, 60, 1)) And RepeatTaskCheckBox.Checked Then
                    MsgBox("The duration must be greater than the repetition interval.", MsgBoxStyle.Exclamation, DatabaseManager.ApplicationTitle)
                    Exit Sub
                End If
                ' The start date is stored as month/day/year text and read back with the invariant
                ' culture when the form loads.
                .Arguments = CStr(StartDatePicker.Value.Month) & "/" & CStr(StartDatePicker.Value.Day) & "/" & CStr(StartDatePicker.Value.Year)
                If EndDateCheckBox.Checked Then 'end date is checked
                    Settings.IsPrompted = True
                    ' CStr formats the date with the current culture. The load step reads it back
                    ' with CDate, also culture-dependent, unlike the invariant start date.
                    Settings.Description = CStr(EndDatePicker.Value)
                Else 'end date check false
                    ' Description keeps its earlier text here. Load ignores it while IsPrompted is
                    ' False.
                    Settings.IsPrompted = False
                End If
                Settings.IsHidden = RepeatTaskCheckBox.Checked
                ' Tag and Owner are only overwritten when repeating. Otherwise their old values
                ' stay, and load shows defaults instead.
                If RepeatTaskCheckBox.Checked Then
                    Settings.Tag = Val(EveryUpDown.Text) * IIf(EveryComboBox.SelectedIndex = 1, 60, 1) 'interval in minutes
                    Settings.Owner = Val(HourUpDown.Text) * 60 + Val(MinuteUpDown.Text) 'duration in minutes
                End If
                If StopTaskCheckBox.Checked Then
                    ' Load treats any nonzero RetryCount as checked, so only 0 and 1 round-trip
                    ' exactly.
                    Settings.RetryCount = 1
                Else
                    Settings.RetryCount = 0
                End If
                Me.DialogResult = System.Windows.Forms.DialogResult.OK 'for sending the dialog result
            End With
        Catch ex As Exception
            Pelvera.Office.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ClassName, "CmdOk_Click()", ex.Message)
            ' Fields assigned before the exception keep their new values, and the dialog closes as
            ' Cancel.
            Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        End Try
    End Sub

    Private Sub AdvancedSchedule_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated

    End Sub

    Private Sub AdvancedSchedule_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        SetDefaultValuesIntoControls2()
    End Sub

    Private Sub ChkEndDate_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles EndDateCheckBox.CheckStateChanged
        ' The OK handler only stores the picker's value while this box is checked.
        EndDatePicker.Enabled = EndDateCheckBox.Checked
    End Sub

    Private Sub ChkRepeatTask_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles RepeatTaskCheckBox.CheckStateChanged
        Try
            ' The controls after this copy EveryLabel.Enabled rather than reading the checkbox
            ' again, so they all follow it together.
            EveryLabel.Enabled = RepeatTaskCheckBox.Checked
            DurationLabel.Enabled = RepeatTaskCheckBox.Checked
            EveryUpDown.Enabled = EveryLabel.Enabled
            EveryComboBox.Enabled = EveryLabel.Enabled
            EveryComboBox.BackColor = System.Drawing.ColorTranslator.FromOle(IIf(EveryLabel.Enabled, System.Drawing.ColorTranslator.ToOle(System.Drawing.SystemColors.Window), System.Drawing.ColorTranslator.ToOle(System.Drawing.SystemColors.Control)))
            ' Defaults the unit to minutes (index 0) when repetition is turned on with no unit
            ' chosen.
            If EveryLabel.Enabled = True And EveryComboBox.SelectedIndex = -1 Then
                EveryComboBox.SelectedIndex = 0
            End If
            UntilLabel.Enabled = EveryLabel.Enabled
            HoursLabel.Enabled = EveryLabel.Enabled
            HourUpDown.Enabled = EveryLabel.Enabled
            MinuteUpDown.Enabled = EveryLabel.Enabled
            MinutesLabel.Enabled = EveryLabel.Enabled
            StopTaskCheckBox.Enabled = EveryLabel.Enabled
            EveryComboBox.BackColor = System.Drawing.ColorTranslator.FromOle(IIf(EveryLabel.Enabled, System.Drawing.ColorTranslator.ToOle(System.Drawing.SystemColors.Window), System.Drawing.ColorTranslator.ToOle(System.Drawing.SystemColors.Control)))
        Catch ex As Exception
            Pelvera.Office.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ClassName, "ChkRepeatTask_CheckStateChanged()", ex.Message)
        End Try
    End Sub

    Private Sub UpDownEvery_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles EveryUpDown.KeyPress
        ' Backspace (code 8) passes, and every other non-digit key is suppressed. A digit is
        ' refused once the text already has four characters, capping typed input at 9999.
        If Char.IsNumber(eventArgs.KeyChar) = False And Asc(eventArgs.KeyChar) <> 8 Then    'only numbers allowed
            eventArgs.Handled = True
        ElseIf Len(EveryUpDown.Text) = 4 And Char.IsNumber(eventArgs.KeyChar) = True Then
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub UpDownHour_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles HourUpDown.KeyPress
        If Char.IsNumber(eventArgs.KeyChar) = False And Asc(eventArgs.KeyChar) <> 8 Then    'only numbers allowed
            eventArgs.Handled = True
        ElseIf Len(HourUpDown.Text) = 4 And Char.IsNumber(eventArgs.KeyChar) = True Then
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub UpDownMinute_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles MinuteUpDown.KeyPress
        If Char.IsNumber(eventArgs.KeyChar) = False And Asc(eventArgs.KeyChar) <> 8 Then    'only numbers allowed
            eventArgs.Handled = True
        ElseIf Len(MinuteUpDown.Text) = 2 And Char.IsNumber(eventArgs.KeyChar) = True Then
            eventArgs.Handled = True
        End If
    End Sub
#End Region

    'To set values from the schedule settings to the child controls
    Friend Sub SetDefaultValuesIntoControls2()
        ' Reverses the OK handler's encoding. The start date comes from Arguments, the end date
        ' from IsPrompted and Description, and the repeat fields from Tag and Owner.
        Try
            With Settings
                ' When StartTicks is 3, the stored dates are not loaded and the date controls are
                ' disabled. OK still writes the picker's current date into Arguments.
                If .StartTicks = 3 Then
                    EndDateCheckBox.Enabled = False
                    StartDateLabel.Enabled = False
                    StartDatePicker.Enabled = False
                    EndDatePicker.Enabled = False
                Else
                    If .Arguments <> "" Then
                        ' Parsed with the invariant culture to match the month/day/year text that
                        ' OK writes. An empty string leaves the picker at its designer value.
                        StartDatePicker.Value = Date.Parse(.Arguments, System.Globalization.CultureInfo.InvariantCulture)
                    End If
                    EndDateCheckBox.Checked = .IsPrompted
                    ' Setting Checked raises CheckStateChanged only when the value changes, so the
                    ' picker's enabled state is set directly as well.
                    EndDatePicker.Enabled = .IsPrompted
                    If .IsPrompted Then
                        EndDatePicker.Value = CDate(.Description)
                    End If
                End If
                RepeatTaskCheckBox.Checked = .IsHidden
                If Settings.RetryCount <> 0 Then
                    StopTaskCheckBox.Checked = True
                Else
                    StopTaskCheckBox.Checked = False
                End If
                If RepeatTaskCheckBox.Checked Then
                    ' An interval that divides evenly by 60 is shown in hours. Tag 120 shows "2"
                    ' with hours, while Tag 90 shows "90" with minutes.
                    If .Tag Mod 60 = 0 Then
                        EveryUpDown.Text = CStr(.Tag / 60)
                        EveryComboBox.SelectedIndex = 1
                    Else
                        EveryUpDown.Text = CStr(.Tag)
                        EveryComboBox.SelectedIndex = 0
                    End If
                    ' Integer division splits the duration. Owner 90 gives 1 hour and 30 minutes.
                    HourUpDown.Text = CStr(.Owner \ 60)
                    MinuteUpDown.Text = CStr(.Owner Mod 60)
                Else
                    ' The defaults, every 10 minutes for 1 hour, pass the OK check because 60 is
                    ' greater than 10.
                    EveryUpDown.Text = "10"
                    EveryComboBox.SelectedIndex = 0
                    HourUpDown.Text = "1"
                    MinuteUpDown.Text = "0"
                End If
                ' Called directly because changing Checked above may not raise the event when the
                ' value is unchanged. Without this call, the repeat controls could keep their
                ' designer enabled state.
                ChkRepeatTask_CheckStateChanged(RepeatTaskCheckBox, New System.EventArgs())
            End With
        Catch ex As Exception
            Pelvera.Office.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ClassName, "SetDefaultValuesIntoControls()", ex.Message)
        End Try
    End Sub

End Class
