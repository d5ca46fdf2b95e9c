' Builds a dialog for defining when a scheduled task runs. It offers a name, a run-as account and
' a frequency whose detail panel changes with the choice. The constructor decides between editing
' an existing task and creating a new one, and that choice shapes the month picker later on. On
' load the first frequency is selected, which raises the change handler that shows the matching
' panel. The month and advanced buttons open modal dialogs. They share the form's stored month
' list and repeat settings with those dialogs, and any exception they raise is written to the
' error log instead of being shown.
Imports Microsoft.SharePoint
Imports Pelvera.ARKSP.UIManagement
Imports Pelvera.Office.Application.Logging

Partial Public Class TaskScheduleForm
    Inherits System.Windows.Forms.Form

    Friend WithEvents MainPanel As System.Windows.Forms.Panel
    Friend WithEvents FrequencyGroup As System.Windows.Forms.GroupBox
    Friend WithEvents RunAsLabel As System.Windows.Forms.Label
    Friend WithEvents TaskNameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents TaskNameLabel As System.Windows.Forms.Label
    Friend WithEvents RunAsTextBox As System.Windows.Forms.TextBox
    Friend WithEvents SetPasswordButton As System.Windows.Forms.Button
    Friend WithEvents RunAsExampleLabel As System.Windows.Forms.Label
    Friend WithEvents ContentPanel As System.Windows.Forms.Panel
    Friend WithEvents InfoIcon As System.Windows.Forms.PictureBox
    Friend WithEvents WarningIcon As System.Windows.Forms.PictureBox
    Friend WithEvents ButtonPanel As System.Windows.Forms.Panel
    Private Sub IgnoreClick(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub
    Friend WithEvents AddButton As System.Windows.Forms.Button
    Friend WithEvents EditButton As System.Windows.Forms.Button
    Friend WithEvents RemoveButton As System.Windows.Forms.Button
    Friend WithEvents CancelTaskButton As System.Windows.Forms.Button
    Friend WithEvents OkButton As System.Windows.Forms.Button
    Friend WithEvents DescriptionLabel As System.Windows.Forms.Label
    Friend WithEvents ReportSettingsLabel As System.Windows.Forms.Label
    Friend WithEvents SettingsGroup As System.Windows.Forms.GroupBox
    Friend WithEvents TimeGroup As System.Windows.Forms.GroupBox
    Public WithEvents TaskGrid As System.Windows.Forms.DataGridView
    Friend WithEvents ViewReportButton As System.Windows.Forms.Button
    Friend WithEvents DailyGroup As System.Windows.Forms.GroupBox
    Friend WithEvents DailyIntervalUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents IntervalLabel As System.Windows.Forms.Label
    Friend WithEvents DaysLabel As System.Windows.Forms.Label
    Friend WithEvents WhenIdleGroup As System.Windows.Forms.GroupBox
    Friend WithEvents IdleMinutesUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents IdleLabel As System.Windows.Forms.Label
    Friend WithEvents MinutesLabel As System.Windows.Forms.Label
    Friend WithEvents OnceGroup As System.Windows.Forms.GroupBox
    Friend WithEvents OnceLabel As System.Windows.Forms.Label
    Friend WithEvents OnceDatePicker As System.Windows.Forms.DateTimePicker
    Friend WithEvents WeeklyGroup As System.Windows.Forms.GroupBox
    Friend WithEvents WeeksUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents TuesdayCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents WednesdayCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents ThursdayCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents FridayCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents SaturdayCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents SundayCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents MondayCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents WeekdayLabel As System.Windows.Forms.Label
    Friend WithEvents DayOfMonthLabel As System.Windows.Forms.Label
    Friend WithEvents MonthlyGroup As System.Windows.Forms.GroupBox
    Friend WithEvents MonthsButton As System.Windows.Forms.Button
    Friend WithEvents DayOfMonthRadio As System.Windows.Forms.RadioButton
    Friend WithEvents WeekdayRadio As System.Windows.Forms.RadioButton
    Friend WithEvents PeriodComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents PeriodLabel As System.Windows.Forms.Label
    Friend WithEvents TimeLabel As System.Windows.Forms.Label
    Friend WithEvents DayNumberUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents OccurrenceComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents StartDatePicker As System.Windows.Forms.DateTimePicker
    Friend WithEvents StartLabel As System.Windows.Forms.Label
    Friend WithEvents FrequencyComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents ScheduleTaskLabel As System.Windows.Forms.Label
    Friend WithEvents AdvancedButton As System.Windows.Forms.Button
    Friend WithEvents NoteLabel As System.Windows.Forms.Label

    ''' <summary>
    ''' Repeat settings created once per form and handed to the advanced options dialog on every
    ''' click, so each opening starts from the same object.
    ''' </summary>
    Dim _repeatSettings As New AppGlobals.RepeatSettings
    ''' <summary>
    ''' Pipe-separated list of month names, starting with all twelve. The month dialog receives it
    ''' and it is replaced only when that dialog returns OK.
    ''' </summary>
    Public _currentTaskName As String = "JANUARY | FEBRUARY | MARCH | APRIL | MAY | JUNE | JULY | AUGUST | SEPTEMBER | OCTOBER | NOVEMBER | DECEMBER"
    ''' <summary>
    ''' True only when the constructor received a task name. It is passed to the month dialog as its
    ''' first argument.
    ''' </summary>
    Dim _isEditing As Boolean = False

    ''' <summary>
    ''' Both arguments default to empty strings, so an empty taskName means a new task.
    ''' </summary>
    Public Sub New(Optional ByVal caption As String = "", Optional ByVal taskName As String = "")

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        If (caption <> "") And taskName <> "" Then
            Me.Text = caption & " - " & taskName
        Else
            If caption <> "" Then
                Me.Text = caption
            End If
        End If
        If taskName <> "" Then
            ' An existing task's name is shown but locked, so editing cannot rename it.
            TaskNameTextBox.Text = taskName
            TaskNameTextBox.Enabled = False
            _isEditing = True '  Condition for Edit and New Task
        Else
            _isEditing = False ' Condition for Edit and New Task
        End If
        ' Runs after the task name and mode are set, and before the form loads.
        InitializeColumns()
    End Sub
    Private Sub OnKeyDownClose(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        If (e.KeyValue = Keys.Escape) Then
            ' Close raises the form's normal closing events, so Escape behaves like closing the
            ' window.
            Me.Close()
        End If

    End Sub

    Private Sub OnFormLoad(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Assigning index 0 raises SelectedIndexChanged, so OnFrequencyChanged shows the first
        ' frequency's panel before the form first appears. This throws if the combo box has no
        ' items.
        FrequencyComboBox.SelectedIndex = 0

        TaskNameTextBox.Focus()
        SetDefaultSchedule2()
    End Sub
    Private Sub OnFrequencyChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles FrequencyComboBox.SelectedIndexChanged
        ' All five panels are hidden first, so at most one stays visible. A frequency text outside
        ' the five cases leaves every panel hidden.
        DailyGroup.Visible = False
        WeeklyGroup.Visible = False
        MonthlyGroup.Visible = False
        OnceGroup.Visible = False
        WhenIdleGroup.Visible = False
        ' Panels are chosen by the displayed text, but the enabled state below is chosen by index.
        ' Both lists must be kept in step with the combo box's items.
        Select Case FrequencyComboBox.Text
            Case "Daily"
                DailyGroup.Visible = True
                DailyGroup.BringToFront()
            Case "Weekly"
                WeeklyGroup.Visible = True
                WeeklyGroup.BringToFront()
            Case "Monthly"
                MonthlyGroup.Visible = True
                MonthlyGroup.BringToFront()
            Case "Once"
                OnceGroup.Visible = True
                OnceGroup.BringToFront()
            Case "When idle"
                WhenIdleGroup.Visible = True
                WhenIdleGroup.BringToFront()
        End Select
        ' For indexes 4 to 6, the start date and advanced options are disabled. An index outside 0
        ' to 6 leaves their previous state unchanged.
        Select Case FrequencyComboBox.SelectedIndex
            Case 0, 1, 2, 3
                StartDatePicker.Enabled = True
                AdvancedButton.Enabled = True
            Case 4, 5, 6
                StartDatePicker.Enabled = False
                AdvancedButton.Enabled = False
        End Select

        ' Forces an immediate repaint so the panel swap appears at once.
        Me.Refresh()
    End Sub

    Private Sub OnMonthsClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles MonthsButton.Click
        Try

            Dim monthForm As AppGlobals.MonthSelectionForm

            ' Only the edit flag differs between the two constructions. Both pass the current
            ' month list.
            If _isEditing <> False Then
                monthForm = New AppGlobals.MonthSelectionForm(True, _currentTaskName)
            Else
                monthForm = New AppGlobals.MonthSelectionForm(False, _currentTaskName)
            End If
            Using monthForm
                monthForm.ShowDialog()
                ' Cancelling keeps the earlier month list. The Using block disposes the dialog
                ' either way.
                If monthForm.DialogResult = Windows.Forms.DialogResult.OK Then
                    _currentTaskName = monthForm.SelectedMonths
                End If

            End Using
        Catch exp As Exception
            ' Only the exception message is logged, under "Task" and the handler's label, and the
            ' dialog stays open.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Task", "cmdMonths_Click()", exp.Message)
        End Try

    End Sub

    Private Sub OnAdvancedClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles AdvancedButton.Click

        Try

            ' The frequency combo box's index is copied into the settings just before the dialog
            ' opens, so the dialog sees the current frequency choice.
            _repeatSettings.ScheduleType = FrequencyComboBox.SelectedIndex
            Dim advancedForm As New AppGlobals.AdvancedOptionsForm(_repeatSettings)
            Using advancedForm
                ' The dialog result is not checked here.
                advancedForm.ShowDialog()
            End Using

        Catch exp As Exception
            ' Failures are logged like the month dialog's, with only the message and no stack
            ' trace.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Task", "cmdAdvanced_Click()", exp.Message)
        End Try

    End Sub
End Class
