<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AdvancedScheduleForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.StopTaskCheckBox = New System.Windows.Forms.CheckBox()
        Me.RepeatTaskCheckBox = New System.Windows.Forms.CheckBox()
        Me.EveryComboBox = New System.Windows.Forms.ComboBox()
        Me.UntilLabel = New System.Windows.Forms.Label()
        Me.EveryLabel = New System.Windows.Forms.Label()
        Me.HoursLabel = New System.Windows.Forms.Label()
        Me.MinutesLabel = New System.Windows.Forms.Label()
        Me.EndDateCheckBox = New System.Windows.Forms.CheckBox()
        Me.StartDateLabel = New System.Windows.Forms.Label()
        Me.StartDatePicker = New System.Windows.Forms.DateTimePicker()
        Me.EndDatePicker = New System.Windows.Forms.DateTimePicker()
        Me.MinuteUpDown = New System.Windows.Forms.NumericUpDown()
        Me.HourUpDown = New System.Windows.Forms.NumericUpDown()
        Me.EveryUpDown = New System.Windows.Forms.NumericUpDown()
        Me.CancelButton = New System.Windows.Forms.Button()
        Me.OkButton = New System.Windows.Forms.Button()
        Me.frmRepeatTask = New System.Windows.Forms.GroupBox()
        Me.DurationLabel = New System.Windows.Forms.Label()
        CType(Me.MinuteUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.HourUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EveryUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.frmRepeatTask.SuspendLayout()
        Me.SuspendLayout()
        '
        'StopTaskCheckBox
        '
        Me.StopTaskCheckBox.BackColor = System.Drawing.SystemColors.Control
        Me.StopTaskCheckBox.Cursor = System.Windows.Forms.Cursors.Default
        Me.StopTaskCheckBox.Enabled = False
        Me.StopTaskCheckBox.Location = New System.Drawing.Point(54, 94)
        Me.StopTaskCheckBox.Name = "chkTask"
        Me.StopTaskCheckBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StopTaskCheckBox.Size = New System.Drawing.Size(250, 17)
        Me.StopTaskCheckBox.TabIndex = 13
        Me.StopTaskCheckBox.Text = "If the task is &still running, stop it at this time."
        Me.StopTaskCheckBox.UseVisualStyleBackColor = False
        '
        'RepeatTaskCheckBox
        '
        Me.RepeatTaskCheckBox.BackColor = System.Drawing.SystemColors.Control
        Me.RepeatTaskCheckBox.Cursor = System.Windows.Forms.Cursors.Default
        Me.RepeatTaskCheckBox.Location = New System.Drawing.Point(9, 0)
        Me.RepeatTaskCheckBox.Name = "ChkRepeatTask"
        Me.RepeatTaskCheckBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RepeatTaskCheckBox.Size = New System.Drawing.Size(87, 17)
        Me.RepeatTaskCheckBox.TabIndex = 5
        Me.RepeatTaskCheckBox.Text = "Re&peat task"
        Me.RepeatTaskCheckBox.UseVisualStyleBackColor = False
        '
        'EveryComboBox
        '
        Me.EveryComboBox.BackColor = System.Drawing.SystemColors.Window
        Me.EveryComboBox.Cursor = System.Windows.Forms.Cursors.Default
        Me.EveryComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.EveryComboBox.Enabled = False
        Me.EveryComboBox.Items.AddRange(New Object() {"Minutes", "Hours"})
        Me.EveryComboBox.Location = New System.Drawing.Point(108, 24)
        Me.EveryComboBox.Name = "cboEvery"
        Me.EveryComboBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.EveryComboBox.Size = New System.Drawing.Size(97, 21)
        Me.EveryComboBox.TabIndex = 8
        '
        'UntilLabel
        '
        Me.UntilLabel.AutoSize = True
        Me.UntilLabel.BackColor = System.Drawing.SystemColors.Control
        Me.UntilLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.UntilLabel.Location = New System.Drawing.Point(12, 64)
        Me.UntilLabel.Name = "lblUntil"
        Me.UntilLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.UntilLabel.Size = New System.Drawing.Size(31, 13)
        Me.UntilLabel.TabIndex = 9
        Me.UntilLabel.Text = "&Until:"
        '
        'EveryLabel
        '
        Me.EveryLabel.BackColor = System.Drawing.SystemColors.Control
        Me.EveryLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.EveryLabel.Enabled = False
        Me.EveryLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.EveryLabel.Location = New System.Drawing.Point(7, 27)
        Me.EveryLabel.Name = "lblEvery"
        Me.EveryLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.EveryLabel.Size = New System.Drawing.Size(41, 17)
        Me.EveryLabel.TabIndex = 6
        Me.EveryLabel.Text = "E&very:"
        '
        'HoursLabel
        '
        Me.HoursLabel.BackColor = System.Drawing.SystemColors.Control
        Me.HoursLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.HoursLabel.Enabled = False
        Me.HoursLabel.Location = New System.Drawing.Point(162, 64)
        Me.HoursLabel.Name = "lblHours"
        Me.HoursLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.HoursLabel.Size = New System.Drawing.Size(42, 17)
        Me.HoursLabel.TabIndex = 9
        Me.HoursLabel.Text = "h&our(s)"
        '
        'MinutesLabel
        '
        Me.MinutesLabel.AutoSize = True
        Me.MinutesLabel.BackColor = System.Drawing.SystemColors.Control
        Me.MinutesLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.MinutesLabel.Enabled = False
        Me.MinutesLabel.Location = New System.Drawing.Point(263, 64)
        Me.MinutesLabel.Name = "lblMinutes"
        Me.MinutesLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.MinutesLabel.Size = New System.Drawing.Size(49, 13)
        Me.MinutesLabel.TabIndex = 11
        Me.MinutesLabel.Text = "m&inute(s)"
        '
        'EndDateCheckBox
        '
        Me.EndDateCheckBox.BackColor = System.Drawing.SystemColors.Control
        Me.EndDateCheckBox.Cursor = System.Windows.Forms.Cursors.Default
        Me.EndDateCheckBox.Location = New System.Drawing.Point(11, 29)
        Me.EndDateCheckBox.Name = "ChkEndDate"
        Me.EndDateCheckBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.EndDateCheckBox.Size = New System.Drawing.Size(74, 17)
        Me.EndDateCheckBox.TabIndex = 3
        Me.EndDateCheckBox.Text = "&End Date"
        Me.EndDateCheckBox.UseVisualStyleBackColor = False
        '
        'StartDateLabel
        '
        Me.StartDateLabel.BackColor = System.Drawing.SystemColors.Control
        Me.StartDateLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.StartDateLabel.Location = New System.Drawing.Point(27, 5)
        Me.StartDateLabel.Name = "lblStartDate"
        Me.StartDateLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartDateLabel.Size = New System.Drawing.Size(66, 17)
        Me.StartDateLabel.TabIndex = 1
        Me.StartDateLabel.Text = "St&art Date"
        '
        'StartDatePicker
        '
        Me.StartDatePicker.Location = New System.Drawing.Point(123, 5)
        Me.StartDatePicker.Name = "DtpStartDate"
        Me.StartDatePicker.Size = New System.Drawing.Size(185, 20)
        Me.StartDatePicker.TabIndex = 2
        '
        'EndDatePicker
        '
        Me.EndDatePicker.Location = New System.Drawing.Point(123, 29)
        Me.EndDatePicker.Name = "dtpEndDate"
        Me.EndDatePicker.Size = New System.Drawing.Size(185, 20)
        Me.EndDatePicker.TabIndex = 4
        '
        'MinuteUpDown
        '
        Me.MinuteUpDown.Location = New System.Drawing.Point(211, 62)
        Me.MinuteUpDown.Maximum = New Decimal(New Integer() {59, 0, 0, 0})
        Me.MinuteUpDown.Name = "UpDownMinute"
        Me.MinuteUpDown.Size = New System.Drawing.Size(48, 20)
        Me.MinuteUpDown.TabIndex = 12
        Me.MinuteUpDown.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'HourUpDown
        '
        Me.HourUpDown.Location = New System.Drawing.Point(107, 62)
        Me.HourUpDown.Maximum = New Decimal(New Integer() {9999, 0, 0, 0})
        Me.HourUpDown.Name = "UpDownHour"
        Me.HourUpDown.Size = New System.Drawing.Size(53, 20)
        Me.HourUpDown.TabIndex = 10
        Me.HourUpDown.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'EveryUpDown
        '
        Me.EveryUpDown.Location = New System.Drawing.Point(54, 25)
        Me.EveryUpDown.Name = "UpDownEvery"
        Me.EveryUpDown.Size = New System.Drawing.Size(48, 20)
        Me.EveryUpDown.TabIndex = 7
        Me.EveryUpDown.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'CancelButton
        '
        Me.CancelButton.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.CancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelButton.Location = New System.Drawing.Point(262, 193)
        Me.CancelButton.Name = "cmdCancel"
        Me.CancelButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CancelButton.Size = New System.Drawing.Size(73, 24)
        Me.CancelButton.TabIndex = 15
        Me.CancelButton.Text = "&Cancel"
        Me.CancelButton.UseVisualStyleBackColor = False
        '
        'OkButton
        '
        Me.OkButton.BackColor = System.Drawing.SystemColors.Control
        Me.OkButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.OkButton.Location = New System.Drawing.Point(185, 192)
        Me.OkButton.Name = "cmdOk"
        Me.OkButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OkButton.Size = New System.Drawing.Size(73, 24)
        Me.OkButton.TabIndex = 14
        Me.OkButton.Text = "&OK"
        Me.OkButton.UseVisualStyleBackColor = False
        '
        'frmRepeatTask
        '
        Me.frmRepeatTask.Controls.Add(Me.DurationLabel)
        Me.frmRepeatTask.Controls.Add(Me.MinuteUpDown)
        Me.frmRepeatTask.Controls.Add(Me.HourUpDown)
        Me.frmRepeatTask.Controls.Add(Me.EveryUpDown)
        Me.frmRepeatTask.Controls.Add(Me.StopTaskCheckBox)
        Me.frmRepeatTask.Controls.Add(Me.RepeatTaskCheckBox)
        Me.frmRepeatTask.Controls.Add(Me.EveryComboBox)
        Me.frmRepeatTask.Controls.Add(Me.UntilLabel)
        Me.frmRepeatTask.Controls.Add(Me.EveryLabel)
        Me.frmRepeatTask.Controls.Add(Me.HoursLabel)
        Me.frmRepeatTask.Controls.Add(Me.MinutesLabel)
        Me.frmRepeatTask.Location = New System.Drawing.Point(3, 57)
        Me.frmRepeatTask.Name = "frmRepeatTask"
        Me.frmRepeatTask.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.frmRepeatTask.Size = New System.Drawing.Size(334, 129)
        Me.frmRepeatTask.TabIndex = 11
        Me.frmRepeatTask.TabStop = False
        '
        'DurationLabel
        '
        Me.DurationLabel.Location = New System.Drawing.Point(51, 63)
        Me.DurationLabel.Name = "lblDuration"
        Me.DurationLabel.Size = New System.Drawing.Size(56, 14)
        Me.DurationLabel.TabIndex = 11
        Me.DurationLabel.Text = "Duration:"
        '
        'AdvancedScheduleForm
        '
        Me.AcceptButton = Me.OkButton
        MyBase.CancelButton = Me.CancelButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(341, 220)
        Me.Controls.Add(Me.EndDateCheckBox)
        Me.Controls.Add(Me.StartDateLabel)
        Me.Controls.Add(Me.StartDatePicker)
        Me.Controls.Add(Me.EndDatePicker)
        Me.Controls.Add(Me.CancelButton)
        Me.Controls.Add(Me.OkButton)
        Me.Controls.Add(Me.frmRepeatTask)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "AdvancedSchedule"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Advanced Schedule Options"
        CType(Me.MinuteUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.HourUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EveryUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        Me.frmRepeatTask.ResumeLayout(False)
        Me.frmRepeatTask.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents StopTaskCheckBox As System.Windows.Forms.CheckBox
    Public WithEvents RepeatTaskCheckBox As System.Windows.Forms.CheckBox
    Public WithEvents EveryComboBox As System.Windows.Forms.ComboBox
    Public WithEvents UntilLabel As System.Windows.Forms.Label
    Public WithEvents EveryLabel As System.Windows.Forms.Label
    Public WithEvents HoursLabel As System.Windows.Forms.Label
    Public WithEvents MinutesLabel As System.Windows.Forms.Label
    Public WithEvents EndDateCheckBox As System.Windows.Forms.CheckBox
    Public WithEvents StartDateLabel As System.Windows.Forms.Label
    Friend WithEvents StartDatePicker As System.Windows.Forms.DateTimePicker
    Friend WithEvents EndDatePicker As System.Windows.Forms.DateTimePicker
    Friend WithEvents MinuteUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents HourUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents EveryUpDown As System.Windows.Forms.NumericUpDown
    Public WithEvents CancelButton As System.Windows.Forms.Button
    Public WithEvents OkButton As System.Windows.Forms.Button
    Private WithEvents frmRepeatTask As System.Windows.Forms.GroupBox
    Friend WithEvents DurationLabel As System.Windows.Forms.Label
End Class
