Partial Class TaskScheduleForm
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
   Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TaskScheduleForm))
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Me.MainPanel = New System.Windows.Forms.Panel
        Me.NoteLabel = New System.Windows.Forms.Label
        Me.StartDatePicker = New System.Windows.Forms.DateTimePicker
        Me.StartLabel = New System.Windows.Forms.Label
        Me.FrequencyComboBox = New System.Windows.Forms.ComboBox
        Me.ScheduleTaskLabel = New System.Windows.Forms.Label
        Me.AdvancedButton = New System.Windows.Forms.Button
        Me.TimeGroup = New System.Windows.Forms.GroupBox
        Me.ReportSettingsLabel = New System.Windows.Forms.Label
        Me.FrequencyGroup = New System.Windows.Forms.GroupBox
        Me.RunAsLabel = New System.Windows.Forms.Label
        Me.TaskNameTextBox = New System.Windows.Forms.TextBox
        Me.TaskNameLabel = New System.Windows.Forms.Label
        Me.RunAsTextBox = New System.Windows.Forms.TextBox
        Me.SetPasswordButton = New System.Windows.Forms.Button
        Me.RunAsExampleLabel = New System.Windows.Forms.Label
        Me.WhenIdleGroup = New System.Windows.Forms.GroupBox
        Me.IdleMinutesUpDown = New System.Windows.Forms.NumericUpDown
        Me.IdleLabel = New System.Windows.Forms.Label
        Me.MinutesLabel = New System.Windows.Forms.Label
        Me.OnceGroup = New System.Windows.Forms.GroupBox
        Me.OnceLabel = New System.Windows.Forms.Label
        Me.OnceDatePicker = New System.Windows.Forms.DateTimePicker
        Me.WeeklyGroup = New System.Windows.Forms.GroupBox
        Me.WeeksUpDown = New System.Windows.Forms.NumericUpDown
        Me.TuesdayCheckBox = New System.Windows.Forms.CheckBox
        Me.WednesdayCheckBox = New System.Windows.Forms.CheckBox
        Me.ThursdayCheckBox = New System.Windows.Forms.CheckBox
        Me.FridayCheckBox = New System.Windows.Forms.CheckBox
        Me.SaturdayCheckBox = New System.Windows.Forms.CheckBox
        Me.SundayCheckBox = New System.Windows.Forms.CheckBox
        Me.MondayCheckBox = New System.Windows.Forms.CheckBox
        Me.WeekdayLabel = New System.Windows.Forms.Label
        Me.DayOfMonthLabel = New System.Windows.Forms.Label
        Me.MonthlyGroup = New System.Windows.Forms.GroupBox
        Me.MonthsButton = New System.Windows.Forms.Button
        Me.DayOfMonthRadio = New System.Windows.Forms.RadioButton
        Me.WeekdayRadio = New System.Windows.Forms.RadioButton
        Me.PeriodComboBox = New System.Windows.Forms.ComboBox
        Me.PeriodLabel = New System.Windows.Forms.Label
        Me.TimeLabel = New System.Windows.Forms.Label
        Me.DayNumberUpDown = New System.Windows.Forms.NumericUpDown
        Me.OccurrenceComboBox = New System.Windows.Forms.ComboBox
        Me.DailyGroup = New System.Windows.Forms.GroupBox
        Me.DailyIntervalUpDown = New System.Windows.Forms.NumericUpDown
        Me.IntervalLabel = New System.Windows.Forms.Label
        Me.DaysLabel = New System.Windows.Forms.Label
        Me.ContentPanel = New System.Windows.Forms.Panel
        Me.DescriptionLabel = New System.Windows.Forms.Label
        Me.InfoIcon = New System.Windows.Forms.PictureBox
        Me.WarningIcon = New System.Windows.Forms.PictureBox
        Me.ButtonPanel = New System.Windows.Forms.Panel
        Me.SettingsGroup = New System.Windows.Forms.GroupBox
        Me.CancelTaskButton = New System.Windows.Forms.Button
        Me.OkButton = New System.Windows.Forms.Button
        Me.TaskGrid = New System.Windows.Forms.DataGridView
        Me.AddButton = New System.Windows.Forms.Button
        Me.EditButton = New System.Windows.Forms.Button
        Me.RemoveButton = New System.Windows.Forms.Button
        Me.ViewReportButton = New System.Windows.Forms.Button
        Me.MainPanel.SuspendLayout()
        Me.WhenIdleGroup.SuspendLayout()
        CType(Me.IdleMinutesUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.OnceGroup.SuspendLayout()
        Me.WeeklyGroup.SuspendLayout()
        CType(Me.WeeksUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MonthlyGroup.SuspendLayout()
        CType(Me.DayNumberUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.DailyGroup.SuspendLayout()
        CType(Me.DailyIntervalUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContentPanel.SuspendLayout()
        CType(Me.InfoIcon, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.WarningIcon, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ButtonPanel.SuspendLayout()
        CType(Me.TaskGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'MainPanel
        '
        Me.MainPanel.Controls.Add(Me.NoteLabel)
        Me.MainPanel.Controls.Add(Me.StartDatePicker)
        Me.MainPanel.Controls.Add(Me.StartLabel)
        Me.MainPanel.Controls.Add(Me.FrequencyComboBox)
        Me.MainPanel.Controls.Add(Me.ScheduleTaskLabel)
        Me.MainPanel.Controls.Add(Me.AdvancedButton)
        Me.MainPanel.Controls.Add(Me.TimeGroup)
        Me.MainPanel.Controls.Add(Me.ReportSettingsLabel)
        Me.MainPanel.Controls.Add(Me.FrequencyGroup)
        Me.MainPanel.Controls.Add(Me.RunAsLabel)
        Me.MainPanel.Controls.Add(Me.TaskNameTextBox)
        Me.MainPanel.Controls.Add(Me.TaskNameLabel)
        Me.MainPanel.Controls.Add(Me.RunAsTextBox)
        Me.MainPanel.Controls.Add(Me.SetPasswordButton)
        Me.MainPanel.Controls.Add(Me.RunAsExampleLabel)
        Me.MainPanel.Controls.Add(Me.WhenIdleGroup)
        Me.MainPanel.Controls.Add(Me.OnceGroup)
        Me.MainPanel.Controls.Add(Me.WeeklyGroup)
        Me.MainPanel.Controls.Add(Me.MonthlyGroup)
        Me.MainPanel.Controls.Add(Me.DailyGroup)
        Me.MainPanel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MainPanel.Location = New System.Drawing.Point(2, 43)
        Me.MainPanel.Name = "PnlScheduleSettings"
        Me.MainPanel.Size = New System.Drawing.Size(652, 228)
        Me.MainPanel.TabIndex = 1
        '
        'NoteLabel
        '
        Me.NoteLabel.AutoSize = True
        Me.NoteLabel.Location = New System.Drawing.Point(424, 114)
        Me.NoteLabel.Name = "lblTaskDescription"
        Me.NoteLabel.Size = New System.Drawing.Size(0, 13)
        Me.NoteLabel.TabIndex = 87
        '
        'StartDatePicker
        '
        Me.StartDatePicker.CalendarFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.StartDatePicker.CustomFormat = "hh:mm tt"
        Me.StartDatePicker.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.StartDatePicker.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.StartDatePicker.Location = New System.Drawing.Point(334, 77)
        Me.StartDatePicker.Name = "dtpStartTime"
        Me.StartDatePicker.ShowUpDown = True
        Me.StartDatePicker.Size = New System.Drawing.Size(88, 20)
        Me.StartDatePicker.TabIndex = 9
        Me.StartDatePicker.Value = New Date(1999, 1, 13, 0, 0, 0, 0)
        '
        'StartLabel
        '
        Me.StartLabel.AutoSize = True
        Me.StartLabel.BackColor = System.Drawing.Color.Transparent
        Me.StartLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.StartLabel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.StartLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.StartLabel.Location = New System.Drawing.Point(276, 79)
        Me.StartLabel.Name = "lblStartTime"
        Me.StartLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartLabel.Size = New System.Drawing.Size(55, 14)
        Me.StartLabel.TabIndex = 8
        Me.StartLabel.Text = "S&tart time:"
        '
        'FrequencyComboBox
        '
        Me.FrequencyComboBox.BackColor = System.Drawing.SystemColors.Window
        Me.FrequencyComboBox.Cursor = System.Windows.Forms.Cursors.Default
        Me.FrequencyComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FrequencyComboBox.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FrequencyComboBox.ForeColor = System.Drawing.SystemColors.WindowText
        Me.FrequencyComboBox.ItemHeight = 14
        Me.FrequencyComboBox.Items.AddRange(New Object() {"Daily", "Weekly", "Monthly", "Once", "At System startup", "At Logon", "When idle"})
        Me.FrequencyComboBox.Location = New System.Drawing.Point(103, 77)
        Me.FrequencyComboBox.Name = "cboScheduleTask"
        Me.FrequencyComboBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FrequencyComboBox.Size = New System.Drawing.Size(162, 22)
        Me.FrequencyComboBox.TabIndex = 7
        '
        'ScheduleTaskLabel
        '
        Me.ScheduleTaskLabel.AutoSize = True
        Me.ScheduleTaskLabel.BackColor = System.Drawing.Color.Transparent
        Me.ScheduleTaskLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.ScheduleTaskLabel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ScheduleTaskLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ScheduleTaskLabel.Location = New System.Drawing.Point(15, 79)
        Me.ScheduleTaskLabel.Name = "Label9"
        Me.ScheduleTaskLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ScheduleTaskLabel.Size = New System.Drawing.Size(78, 14)
        Me.ScheduleTaskLabel.TabIndex = 6
        Me.ScheduleTaskLabel.Text = "&Schedule task:"
        '
        'AdvancedButton
        '
        Me.AdvancedButton.BackColor = System.Drawing.SystemColors.Control
        Me.AdvancedButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.AdvancedButton.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AdvancedButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.AdvancedButton.Location = New System.Drawing.Point(427, 75)
        Me.AdvancedButton.Name = "cmdAdvanced"
        Me.AdvancedButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.AdvancedButton.Size = New System.Drawing.Size(99, 24)
        Me.AdvancedButton.TabIndex = 10
        Me.AdvancedButton.Text = "Ad&vanced..."
        Me.AdvancedButton.UseVisualStyleBackColor = False
        '
        'TimeGroup
        '
        Me.TimeGroup.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TimeGroup.Location = New System.Drawing.Point(-9, -5)
        Me.TimeGroup.Name = "GroupBox1"
        Me.TimeGroup.Size = New System.Drawing.Size(667, 8)
        Me.TimeGroup.TabIndex = 0
        Me.TimeGroup.TabStop = False
        '
        'ReportSettingsLabel
        '
        Me.ReportSettingsLabel.AutoSize = True
        Me.ReportSettingsLabel.BackColor = System.Drawing.Color.Transparent
        Me.ReportSettingsLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.ReportSettingsLabel.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ReportSettingsLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ReportSettingsLabel.Location = New System.Drawing.Point(11, 207)
        Me.ReportSettingsLabel.Name = "lblReportSettings"
        Me.ReportSettingsLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ReportSettingsLabel.Size = New System.Drawing.Size(96, 14)
        Me.ReportSettingsLabel.TabIndex = 14
        Me.ReportSettingsLabel.Text = "Report Settings:"
        '
        'FrequencyGroup
        '
        Me.FrequencyGroup.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FrequencyGroup.Location = New System.Drawing.Point(0, 66)
        Me.FrequencyGroup.Name = "GrpSeperator1"
        Me.FrequencyGroup.Size = New System.Drawing.Size(660, 7)
        Me.FrequencyGroup.TabIndex = 7
        Me.FrequencyGroup.TabStop = False
        '
        'RunAsLabel
        '
        Me.RunAsLabel.AutoSize = True
        Me.RunAsLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RunAsLabel.Location = New System.Drawing.Point(15, 32)
        Me.RunAsLabel.Name = "lblRunAs"
        Me.RunAsLabel.Size = New System.Drawing.Size(44, 13)
        Me.RunAsLabel.TabIndex = 3
        Me.RunAsLabel.Text = "&Run as:"
        '
        'TaskNameTextBox
        '
        Me.TaskNameTextBox.AcceptsReturn = True
        Me.TaskNameTextBox.BackColor = System.Drawing.SystemColors.Window
        Me.TaskNameTextBox.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TaskNameTextBox.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TaskNameTextBox.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TaskNameTextBox.Location = New System.Drawing.Point(88, 6)
        Me.TaskNameTextBox.MaxLength = 100
        Me.TaskNameTextBox.Name = "txtTaskName"
        Me.TaskNameTextBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TaskNameTextBox.Size = New System.Drawing.Size(332, 20)
        Me.TaskNameTextBox.TabIndex = 2
        '
        'TaskNameLabel
        '
        Me.TaskNameLabel.AutoSize = True
        Me.TaskNameLabel.BackColor = System.Drawing.Color.Transparent
        Me.TaskNameLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.TaskNameLabel.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TaskNameLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.TaskNameLabel.Location = New System.Drawing.Point(14, 9)
        Me.TaskNameLabel.Name = "LblTaskName"
        Me.TaskNameLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TaskNameLabel.Size = New System.Drawing.Size(74, 14)
        Me.TaskNameLabel.TabIndex = 1
        Me.TaskNameLabel.Text = "Tas&k name: "
        '
        'RunAsTextBox
        '
        Me.RunAsTextBox.AcceptsReturn = True
        Me.RunAsTextBox.BackColor = System.Drawing.SystemColors.Window
        Me.RunAsTextBox.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.RunAsTextBox.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RunAsTextBox.ForeColor = System.Drawing.SystemColors.WindowText
        Me.RunAsTextBox.Location = New System.Drawing.Point(88, 30)
        Me.RunAsTextBox.MaxLength = 0
        Me.RunAsTextBox.Name = "txtRunas"
        Me.RunAsTextBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RunAsTextBox.Size = New System.Drawing.Size(332, 20)
        Me.RunAsTextBox.TabIndex = 4
        Me.RunAsTextBox.Text = "EXAMPLE\Administrator"
        '
        'SetPasswordButton
        '
        Me.SetPasswordButton.BackColor = System.Drawing.SystemColors.Control
        Me.SetPasswordButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.SetPasswordButton.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SetPasswordButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.SetPasswordButton.Location = New System.Drawing.Point(426, 30)
        Me.SetPasswordButton.Name = "cmdSetpassword"
        Me.SetPasswordButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SetPasswordButton.Size = New System.Drawing.Size(99, 24)
        Me.SetPasswordButton.TabIndex = 5
        Me.SetPasswordButton.Text = "Set &Password..."
        Me.SetPasswordButton.UseVisualStyleBackColor = False
        '
        'RunAsExampleLabel
        '
        Me.RunAsExampleLabel.AutoSize = True
        Me.RunAsExampleLabel.BackColor = System.Drawing.SystemColors.Control
        Me.RunAsExampleLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.RunAsExampleLabel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RunAsExampleLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.RunAsExampleLabel.Location = New System.Drawing.Point(82, 52)
        Me.RunAsExampleLabel.Name = "Label17"
        Me.RunAsExampleLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RunAsExampleLabel.Size = New System.Drawing.Size(139, 14)
        Me.RunAsExampleLabel.TabIndex = 6
        Me.RunAsExampleLabel.Text = "(Domain Name\ User Name)"
        '
        'WhenIdleGroup
        '
        Me.WhenIdleGroup.BackColor = System.Drawing.SystemColors.Control
        Me.WhenIdleGroup.Controls.Add(Me.IdleMinutesUpDown)
        Me.WhenIdleGroup.Controls.Add(Me.IdleLabel)
        Me.WhenIdleGroup.Controls.Add(Me.MinutesLabel)
        Me.WhenIdleGroup.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.WhenIdleGroup.ForeColor = System.Drawing.SystemColors.ControlText
        Me.WhenIdleGroup.Location = New System.Drawing.Point(17, 105)
        Me.WhenIdleGroup.Name = "grpScheduleInfoIdle"
        Me.WhenIdleGroup.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.WhenIdleGroup.Size = New System.Drawing.Size(401, 91)
        Me.WhenIdleGroup.TabIndex = 84
        Me.WhenIdleGroup.TabStop = False
        Me.WhenIdleGroup.Text = "Schedule Task When Idle"
        Me.WhenIdleGroup.Visible = False
        '
        'IdleMinutesUpDown
        '
        Me.IdleMinutesUpDown.Location = New System.Drawing.Point(208, 19)
        Me.IdleMinutesUpDown.Maximum = New Decimal(New Integer() {999, 0, 0, 0})
        Me.IdleMinutesUpDown.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.IdleMinutesUpDown.Name = "UDMin"
        Me.IdleMinutesUpDown.Size = New System.Drawing.Size(47, 20)
        Me.IdleMinutesUpDown.TabIndex = 14
        Me.IdleMinutesUpDown.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'IdleLabel
        '
        Me.IdleLabel.AutoSize = True
        Me.IdleLabel.BackColor = System.Drawing.Color.Transparent
        Me.IdleLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.IdleLabel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.IdleLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.IdleLabel.Location = New System.Drawing.Point(22, 20)
        Me.IdleLabel.Name = "Label12"
        Me.IdleLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.IdleLabel.Size = New System.Drawing.Size(188, 14)
        Me.IdleLabel.TabIndex = 13
        Me.IdleLabel.Text = "&When the computer has been idle for:"
        '
        'MinutesLabel
        '
        Me.MinutesLabel.AutoSize = True
        Me.MinutesLabel.BackColor = System.Drawing.Color.Transparent
        Me.MinutesLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.MinutesLabel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MinutesLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.MinutesLabel.Location = New System.Drawing.Point(272, 21)
        Me.MinutesLabel.Name = "Label13"
        Me.MinutesLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.MinutesLabel.Size = New System.Drawing.Size(52, 14)
        Me.MinutesLabel.TabIndex = 35
        Me.MinutesLabel.Text = "minute(s)"
        '
        'OnceGroup
        '
        Me.OnceGroup.BackColor = System.Drawing.SystemColors.Control
        Me.OnceGroup.Controls.Add(Me.OnceLabel)
        Me.OnceGroup.Controls.Add(Me.OnceDatePicker)
        Me.OnceGroup.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OnceGroup.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OnceGroup.Location = New System.Drawing.Point(17, 105)
        Me.OnceGroup.Name = "grpScheduleInfoOnce"
        Me.OnceGroup.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OnceGroup.Size = New System.Drawing.Size(398, 91)
        Me.OnceGroup.TabIndex = 83
        Me.OnceGroup.TabStop = False
        Me.OnceGroup.Text = "Schedule Task Once"
        Me.OnceGroup.Visible = False
        '
        'OnceLabel
        '
        Me.OnceLabel.AutoSize = True
        Me.OnceLabel.BackColor = System.Drawing.Color.Transparent
        Me.OnceLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.OnceLabel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OnceLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OnceLabel.Location = New System.Drawing.Point(22, 20)
        Me.OnceLabel.Name = "Label15"
        Me.OnceLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OnceLabel.Size = New System.Drawing.Size(44, 14)
        Me.OnceLabel.TabIndex = 15
        Me.OnceLabel.Text = "Run &on:"
        '
        'OnceDatePicker
        '
        Me.OnceDatePicker.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OnceDatePicker.Location = New System.Drawing.Point(72, 19)
        Me.OnceDatePicker.Name = "DtpOnce"
        Me.OnceDatePicker.Size = New System.Drawing.Size(224, 20)
        Me.OnceDatePicker.TabIndex = 16
        Me.OnceDatePicker.Value = New Date(2006, 8, 31, 16, 48, 0, 234)
        '
        'WeeklyGroup
        '
        Me.WeeklyGroup.BackColor = System.Drawing.SystemColors.Control
        Me.WeeklyGroup.Controls.Add(Me.WeeksUpDown)
        Me.WeeklyGroup.Controls.Add(Me.TuesdayCheckBox)
        Me.WeeklyGroup.Controls.Add(Me.WednesdayCheckBox)
        Me.WeeklyGroup.Controls.Add(Me.ThursdayCheckBox)
        Me.WeeklyGroup.Controls.Add(Me.FridayCheckBox)
        Me.WeeklyGroup.Controls.Add(Me.SaturdayCheckBox)
        Me.WeeklyGroup.Controls.Add(Me.SundayCheckBox)
        Me.WeeklyGroup.Controls.Add(Me.MondayCheckBox)
        Me.WeeklyGroup.Controls.Add(Me.WeekdayLabel)
        Me.WeeklyGroup.Controls.Add(Me.DayOfMonthLabel)
        Me.WeeklyGroup.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.WeeklyGroup.ForeColor = System.Drawing.SystemColors.ControlText
        Me.WeeklyGroup.Location = New System.Drawing.Point(17, 105)
        Me.WeeklyGroup.Name = "grpScheduleInfoWeekly"
        Me.WeeklyGroup.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.WeeklyGroup.Size = New System.Drawing.Size(398, 91)
        Me.WeeklyGroup.TabIndex = 82
        Me.WeeklyGroup.TabStop = False
        Me.WeeklyGroup.Text = "Schedule Task Weekly"
        Me.WeeklyGroup.Visible = False
        '
        'WeeksUpDown
        '
        Me.WeeksUpDown.Location = New System.Drawing.Point(62, 19)
        Me.WeeksUpDown.Maximum = New Decimal(New Integer() {9999, 0, 0, 0})
        Me.WeeksUpDown.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.WeeksUpDown.Name = "UDWeek"
        Me.WeeksUpDown.Size = New System.Drawing.Size(53, 20)
        Me.WeeksUpDown.TabIndex = 18
        Me.WeeksUpDown.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'TuesdayCheckBox
        '
        Me.TuesdayCheckBox.BackColor = System.Drawing.SystemColors.Control
        Me.TuesdayCheckBox.Cursor = System.Windows.Forms.Cursors.Default
        Me.TuesdayCheckBox.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TuesdayCheckBox.ForeColor = System.Drawing.SystemColors.ControlText
        Me.TuesdayCheckBox.Location = New System.Drawing.Point(189, 40)
        Me.TuesdayCheckBox.Name = "chkTuesday"
        Me.TuesdayCheckBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TuesdayCheckBox.Size = New System.Drawing.Size(51, 16)
        Me.TuesdayCheckBox.TabIndex = 20
        Me.TuesdayCheckBox.Text = "Tue"
        Me.TuesdayCheckBox.UseVisualStyleBackColor = False
        '
        'WednesdayCheckBox
        '
        Me.WednesdayCheckBox.BackColor = System.Drawing.SystemColors.Control
        Me.WednesdayCheckBox.Cursor = System.Windows.Forms.Cursors.Default
        Me.WednesdayCheckBox.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.WednesdayCheckBox.ForeColor = System.Drawing.SystemColors.ControlText
        Me.WednesdayCheckBox.Location = New System.Drawing.Point(189, 58)
        Me.WednesdayCheckBox.Name = "chkWednessday"
        Me.WednesdayCheckBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.WednesdayCheckBox.Size = New System.Drawing.Size(51, 15)
        Me.WednesdayCheckBox.TabIndex = 21
        Me.WednesdayCheckBox.Text = "Wed"
        Me.WednesdayCheckBox.UseVisualStyleBackColor = False
        '
        'ThursdayCheckBox
        '
        Me.ThursdayCheckBox.BackColor = System.Drawing.SystemColors.Control
        Me.ThursdayCheckBox.Cursor = System.Windows.Forms.Cursors.Default
        Me.ThursdayCheckBox.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ThursdayCheckBox.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ThursdayCheckBox.Location = New System.Drawing.Point(253, 22)
        Me.ThursdayCheckBox.Name = "chkThursday"
        Me.ThursdayCheckBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ThursdayCheckBox.Size = New System.Drawing.Size(51, 16)
        Me.ThursdayCheckBox.TabIndex = 22
        Me.ThursdayCheckBox.Text = "Thu"
        Me.ThursdayCheckBox.UseVisualStyleBackColor = False
        '
        'FridayCheckBox
        '
        Me.FridayCheckBox.BackColor = System.Drawing.SystemColors.Control
        Me.FridayCheckBox.Cursor = System.Windows.Forms.Cursors.Default
        Me.FridayCheckBox.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FridayCheckBox.ForeColor = System.Drawing.SystemColors.ControlText
        Me.FridayCheckBox.Location = New System.Drawing.Point(253, 40)
        Me.FridayCheckBox.Name = "chkFriday"
        Me.FridayCheckBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FridayCheckBox.Size = New System.Drawing.Size(51, 16)
        Me.FridayCheckBox.TabIndex = 23
        Me.FridayCheckBox.Text = "Fri"
        Me.FridayCheckBox.UseVisualStyleBackColor = False
        '
        'SaturdayCheckBox
        '
        Me.SaturdayCheckBox.BackColor = System.Drawing.SystemColors.Control
        Me.SaturdayCheckBox.Cursor = System.Windows.Forms.Cursors.Default
        Me.SaturdayCheckBox.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SaturdayCheckBox.ForeColor = System.Drawing.SystemColors.ControlText
        Me.SaturdayCheckBox.Location = New System.Drawing.Point(253, 58)
        Me.SaturdayCheckBox.Name = "chkSaturday"
        Me.SaturdayCheckBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SaturdayCheckBox.Size = New System.Drawing.Size(51, 15)
        Me.SaturdayCheckBox.TabIndex = 24
        Me.SaturdayCheckBox.Text = "Sat"
        Me.SaturdayCheckBox.UseVisualStyleBackColor = False
        '
        'SundayCheckBox
        '
        Me.SundayCheckBox.BackColor = System.Drawing.SystemColors.Control
        Me.SundayCheckBox.Cursor = System.Windows.Forms.Cursors.Default
        Me.SundayCheckBox.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SundayCheckBox.ForeColor = System.Drawing.SystemColors.ControlText
        Me.SundayCheckBox.Location = New System.Drawing.Point(317, 23)
        Me.SundayCheckBox.Name = "chkSunday"
        Me.SundayCheckBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SundayCheckBox.Size = New System.Drawing.Size(51, 16)
        Me.SundayCheckBox.TabIndex = 25
        Me.SundayCheckBox.Text = "Sun"
        Me.SundayCheckBox.UseVisualStyleBackColor = False
        '
        'MondayCheckBox
        '
        Me.MondayCheckBox.BackColor = System.Drawing.SystemColors.Control
        Me.MondayCheckBox.Checked = True
        Me.MondayCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.MondayCheckBox.Cursor = System.Windows.Forms.Cursors.Default
        Me.MondayCheckBox.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MondayCheckBox.ForeColor = System.Drawing.SystemColors.ControlText
        Me.MondayCheckBox.Location = New System.Drawing.Point(189, 22)
        Me.MondayCheckBox.Name = "chkMonday"
        Me.MondayCheckBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.MondayCheckBox.Size = New System.Drawing.Size(51, 16)
        Me.MondayCheckBox.TabIndex = 19
        Me.MondayCheckBox.Text = "Mon"
        Me.MondayCheckBox.UseVisualStyleBackColor = False
        '
        'WeekdayLabel
        '
        Me.WeekdayLabel.AutoSize = True
        Me.WeekdayLabel.BackColor = System.Drawing.Color.Transparent
        Me.WeekdayLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.WeekdayLabel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.WeekdayLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.WeekdayLabel.Location = New System.Drawing.Point(117, 21)
        Me.WeekdayLabel.Name = "Label6"
        Me.WeekdayLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.WeekdayLabel.Size = New System.Drawing.Size(69, 14)
        Me.WeekdayLabel.TabIndex = 48
        Me.WeekdayLabel.Text = "week(s) on: "
        '
        'DayOfMonthLabel
        '
        Me.DayOfMonthLabel.AutoSize = True
        Me.DayOfMonthLabel.BackColor = System.Drawing.Color.Transparent
        Me.DayOfMonthLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.DayOfMonthLabel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DayOfMonthLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.DayOfMonthLabel.Location = New System.Drawing.Point(22, 20)
        Me.DayOfMonthLabel.Name = "Label11"
        Me.DayOfMonthLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DayOfMonthLabel.Size = New System.Drawing.Size(35, 14)
        Me.DayOfMonthLabel.TabIndex = 17
        Me.DayOfMonthLabel.Text = "&Every"
        '
        'MonthlyGroup
        '
        Me.MonthlyGroup.BackColor = System.Drawing.SystemColors.Control
        Me.MonthlyGroup.Controls.Add(Me.MonthsButton)
        Me.MonthlyGroup.Controls.Add(Me.DayOfMonthRadio)
        Me.MonthlyGroup.Controls.Add(Me.WeekdayRadio)
        Me.MonthlyGroup.Controls.Add(Me.PeriodComboBox)
        Me.MonthlyGroup.Controls.Add(Me.PeriodLabel)
        Me.MonthlyGroup.Controls.Add(Me.TimeLabel)
        Me.MonthlyGroup.Controls.Add(Me.DayNumberUpDown)
        Me.MonthlyGroup.Controls.Add(Me.OccurrenceComboBox)
        Me.MonthlyGroup.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MonthlyGroup.ForeColor = System.Drawing.SystemColors.ControlText
        Me.MonthlyGroup.Location = New System.Drawing.Point(17, 105)
        Me.MonthlyGroup.Name = "grpScheduleInfoMonthly"
        Me.MonthlyGroup.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.MonthlyGroup.Size = New System.Drawing.Size(398, 91)
        Me.MonthlyGroup.TabIndex = 81
        Me.MonthlyGroup.TabStop = False
        Me.MonthlyGroup.Text = "Schedule Task Monthly"
        Me.MonthlyGroup.Visible = False
        '
        'MonthsButton
        '
        Me.MonthsButton.BackColor = System.Drawing.SystemColors.Control
        Me.MonthsButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.MonthsButton.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MonthsButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.MonthsButton.Location = New System.Drawing.Point(286, 63)
        Me.MonthsButton.Name = "cmdMonths"
        Me.MonthsButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.MonthsButton.Size = New System.Drawing.Size(104, 22)
        Me.MonthsButton.TabIndex = 31
        Me.MonthsButton.Text = "Select &Months..."
        Me.MonthsButton.UseVisualStyleBackColor = False
        '
        'DayOfMonthRadio
        '
        Me.DayOfMonthRadio.BackColor = System.Drawing.SystemColors.Control
        Me.DayOfMonthRadio.Checked = True
        Me.DayOfMonthRadio.Cursor = System.Windows.Forms.Cursors.Default
        Me.DayOfMonthRadio.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DayOfMonthRadio.ForeColor = System.Drawing.SystemColors.ControlText
        Me.DayOfMonthRadio.Location = New System.Drawing.Point(24, 20)
        Me.DayOfMonthRadio.Name = "OptDay"
        Me.DayOfMonthRadio.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DayOfMonthRadio.Size = New System.Drawing.Size(45, 18)
        Me.DayOfMonthRadio.TabIndex = 26
        Me.DayOfMonthRadio.TabStop = True
        Me.DayOfMonthRadio.Text = "Da&y"
        Me.DayOfMonthRadio.UseVisualStyleBackColor = False
        '
        'WeekdayRadio
        '
        Me.WeekdayRadio.BackColor = System.Drawing.SystemColors.Control
        Me.WeekdayRadio.Cursor = System.Windows.Forms.Cursors.Default
        Me.WeekdayRadio.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.WeekdayRadio.ForeColor = System.Drawing.SystemColors.ControlText
        Me.WeekdayRadio.Location = New System.Drawing.Point(24, 42)
        Me.WeekdayRadio.Name = "OptThe"
        Me.WeekdayRadio.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.WeekdayRadio.Size = New System.Drawing.Size(45, 17)
        Me.WeekdayRadio.TabIndex = 28
        Me.WeekdayRadio.Text = "Th&e"
        Me.WeekdayRadio.UseVisualStyleBackColor = False
        '
        'PeriodComboBox
        '
        Me.PeriodComboBox.BackColor = System.Drawing.SystemColors.Window
        Me.PeriodComboBox.Cursor = System.Windows.Forms.Cursors.Default
        Me.PeriodComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.PeriodComboBox.Enabled = False
        Me.PeriodComboBox.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PeriodComboBox.ForeColor = System.Drawing.SystemColors.WindowText
        Me.PeriodComboBox.ItemHeight = 14
        Me.PeriodComboBox.Items.AddRange(New Object() {"first", "second", "third", "fourth", "last"})
        Me.PeriodComboBox.Location = New System.Drawing.Point(72, 42)
        Me.PeriodComboBox.Name = "cboWeek"
        Me.PeriodComboBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.PeriodComboBox.Size = New System.Drawing.Size(77, 22)
        Me.PeriodComboBox.TabIndex = 29
        '
        'PeriodLabel
        '
        Me.PeriodLabel.AutoSize = True
        Me.PeriodLabel.BackColor = System.Drawing.Color.Transparent
        Me.PeriodLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.PeriodLabel.Enabled = False
        Me.PeriodLabel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PeriodLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.PeriodLabel.Location = New System.Drawing.Point(296, 45)
        Me.PeriodLabel.Name = "Label2"
        Me.PeriodLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.PeriodLabel.Size = New System.Drawing.Size(81, 14)
        Me.PeriodLabel.TabIndex = 44
        Me.PeriodLabel.Text = "of the month(s)"
        '
        'TimeLabel
        '
        Me.TimeLabel.AutoSize = True
        Me.TimeLabel.BackColor = System.Drawing.Color.Transparent
        Me.TimeLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.TimeLabel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TimeLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.TimeLabel.Location = New System.Drawing.Point(120, 23)
        Me.TimeLabel.Name = "Label3"
        Me.TimeLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TimeLabel.Size = New System.Drawing.Size(81, 14)
        Me.TimeLabel.TabIndex = 40
        Me.TimeLabel.Text = "of the month(s)"
        '
        'DayNumberUpDown
        '
        Me.DayNumberUpDown.Location = New System.Drawing.Point(72, 20)
        Me.DayNumberUpDown.Maximum = New Decimal(New Integer() {31, 0, 0, 0})
        Me.DayNumberUpDown.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.DayNumberUpDown.Name = "UDMonthDay"
        Me.DayNumberUpDown.Size = New System.Drawing.Size(40, 20)
        Me.DayNumberUpDown.TabIndex = 27
        Me.DayNumberUpDown.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'OccurrenceComboBox
        '
        Me.OccurrenceComboBox.BackColor = System.Drawing.SystemColors.Window
        Me.OccurrenceComboBox.Cursor = System.Windows.Forms.Cursors.Default
        Me.OccurrenceComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.OccurrenceComboBox.Enabled = False
        Me.OccurrenceComboBox.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OccurrenceComboBox.ForeColor = System.Drawing.SystemColors.WindowText
        Me.OccurrenceComboBox.ItemHeight = 14
        Me.OccurrenceComboBox.Items.AddRange(New Object() {"Monday", "Tuesday", "Wednesday", "Thursday", "Friday", "Saturday", "Sunday"})
        Me.OccurrenceComboBox.Location = New System.Drawing.Point(152, 42)
        Me.OccurrenceComboBox.Name = "cboday"
        Me.OccurrenceComboBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OccurrenceComboBox.Size = New System.Drawing.Size(133, 22)
        Me.OccurrenceComboBox.TabIndex = 30
        '
        'DailyGroup
        '
        Me.DailyGroup.BackColor = System.Drawing.SystemColors.Control
        Me.DailyGroup.Controls.Add(Me.DailyIntervalUpDown)
        Me.DailyGroup.Controls.Add(Me.IntervalLabel)
        Me.DailyGroup.Controls.Add(Me.DaysLabel)
        Me.DailyGroup.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DailyGroup.ForeColor = System.Drawing.SystemColors.ControlText
        Me.DailyGroup.Location = New System.Drawing.Point(17, 105)
        Me.DailyGroup.Name = "grpScheduleInfoDaily"
        Me.DailyGroup.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DailyGroup.Size = New System.Drawing.Size(400, 91)
        Me.DailyGroup.TabIndex = 85
        Me.DailyGroup.TabStop = False
        Me.DailyGroup.Text = "Schedule Task Daily"
        '
        'DailyIntervalUpDown
        '
        Me.DailyIntervalUpDown.Location = New System.Drawing.Point(64, 19)
        Me.DailyIntervalUpDown.Maximum = New Decimal(New Integer() {9999, 0, 0, 0})
        Me.DailyIntervalUpDown.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.DailyIntervalUpDown.Name = "UdDay"
        Me.DailyIntervalUpDown.Size = New System.Drawing.Size(54, 20)
        Me.DailyIntervalUpDown.TabIndex = 12
        Me.DailyIntervalUpDown.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'IntervalLabel
        '
        Me.IntervalLabel.AutoSize = True
        Me.IntervalLabel.BackColor = System.Drawing.Color.Transparent
        Me.IntervalLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.IntervalLabel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.IntervalLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.IntervalLabel.Location = New System.Drawing.Point(22, 20)
        Me.IntervalLabel.Name = "lblEvery"
        Me.IntervalLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.IntervalLabel.Size = New System.Drawing.Size(35, 14)
        Me.IntervalLabel.TabIndex = 11
        Me.IntervalLabel.Text = "&Every"
        '
        'DaysLabel
        '
        Me.DaysLabel.AutoSize = True
        Me.DaysLabel.BackColor = System.Drawing.Color.Transparent
        Me.DaysLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.DaysLabel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DaysLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.DaysLabel.Location = New System.Drawing.Point(124, 22)
        Me.DaysLabel.Name = "lblDays"
        Me.DaysLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DaysLabel.Size = New System.Drawing.Size(39, 14)
        Me.DaysLabel.TabIndex = 32
        Me.DaysLabel.Text = "day(s)"
        '
        'ContentPanel
        '
        Me.ContentPanel.Controls.Add(Me.DescriptionLabel)
        Me.ContentPanel.Controls.Add(Me.InfoIcon)
        Me.ContentPanel.Controls.Add(Me.WarningIcon)
        Me.ContentPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.ContentPanel.Location = New System.Drawing.Point(0, 0)
        Me.ContentPanel.Name = "TopPanel"
        Me.ContentPanel.Size = New System.Drawing.Size(654, 42)
        Me.ContentPanel.TabIndex = 0
        '
        'DescriptionLabel
        '
        Me.DescriptionLabel.BackColor = System.Drawing.Color.White
        Me.DescriptionLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DescriptionLabel.Location = New System.Drawing.Point(51, 7)
        Me.DescriptionLabel.Name = "lblDescription"
        Me.DescriptionLabel.Size = New System.Drawing.Size(581, 30)
        Me.DescriptionLabel.TabIndex = 0
        Me.DescriptionLabel.Text = resources.GetString("lblDescription.Text")
        '
        'InfoIcon
        '
        Me.InfoIcon.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or (System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right)), System.Windows.Forms.AnchorStyles)
        Me.InfoIcon.BackColor = System.Drawing.Color.WhiteSmoke
        Me.InfoIcon.Image = CType(resources.GetObject("PictSchedule.Image"), System.Drawing.Image)
        Me.InfoIcon.Location = New System.Drawing.Point(9, 9)
        Me.InfoIcon.Name = "PictSchedule"
        Me.InfoIcon.Size = New System.Drawing.Size(35, 32)
        Me.InfoIcon.TabIndex = 66
        Me.InfoIcon.TabStop = False
        '
        'WarningIcon
        '
        Me.WarningIcon.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WarningIcon.Image = CType(resources.GetObject("PageIcon.Image"), System.Drawing.Image)
        Me.WarningIcon.Location = New System.Drawing.Point(0, 0)
        Me.WarningIcon.Name = "PageIcon"
        Me.WarningIcon.Size = New System.Drawing.Size(654, 42)
        Me.WarningIcon.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.WarningIcon.TabIndex = 0
        Me.WarningIcon.TabStop = False
        '
        'ButtonPanel
        '
        Me.ButtonPanel.Controls.Add(Me.SettingsGroup)
        Me.ButtonPanel.Controls.Add(Me.CancelTaskButton)
        Me.ButtonPanel.Controls.Add(Me.OkButton)
        Me.ButtonPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ButtonPanel.Location = New System.Drawing.Point(0, 460)
        Me.ButtonPanel.Name = "BottonPanel"
        Me.ButtonPanel.Size = New System.Drawing.Size(654, 37)
        Me.ButtonPanel.TabIndex = 99
        '
        'SettingsGroup
        '
        Me.SettingsGroup.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SettingsGroup.Location = New System.Drawing.Point(-5, -5)
        Me.SettingsGroup.Name = "GrpSeperator2"
        Me.SettingsGroup.Size = New System.Drawing.Size(664, 8)
        Me.SettingsGroup.TabIndex = 0
        Me.SettingsGroup.TabStop = False
        '
        'CancelTaskButton
        '
        Me.CancelTaskButton.Location = New System.Drawing.Point(574, 9)
        Me.CancelTaskButton.Name = "cmdCancel"
        Me.CancelTaskButton.Size = New System.Drawing.Size(75, 23)
        Me.CancelTaskButton.TabIndex = 101
        Me.CancelTaskButton.Text = "&Cancel"
        Me.CancelTaskButton.UseVisualStyleBackColor = True
        '
        'OkButton
        '
        Me.OkButton.Location = New System.Drawing.Point(493, 9)
        Me.OkButton.Name = "cmdOK"
        Me.OkButton.Size = New System.Drawing.Size(75, 23)
        Me.OkButton.TabIndex = 100
        Me.OkButton.Text = "&OK"
        Me.OkButton.UseVisualStyleBackColor = True
        '
        'TaskGrid
        '
        Me.TaskGrid.AllowUserToAddRows = False
        Me.TaskGrid.AllowUserToDeleteRows = False
        Me.TaskGrid.AllowUserToResizeColumns = False
        Me.TaskGrid.AllowUserToResizeRows = False
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle4.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle4.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle4.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle4.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.TaskGrid.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle4
        Me.TaskGrid.ColumnHeadersHeight = 18
        Me.TaskGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle5.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle5.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle5.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle5.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle5.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.TaskGrid.DefaultCellStyle = DataGridViewCellStyle5
        Me.TaskGrid.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.TaskGrid.Location = New System.Drawing.Point(16, 267)
        Me.TaskGrid.MultiSelect = False
        Me.TaskGrid.Name = "TaskGrid"
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle6.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle6.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle6.Padding = New System.Windows.Forms.Padding(4)
        DataGridViewCellStyle6.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle6.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle6.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.TaskGrid.RowHeadersDefaultCellStyle = DataGridViewCellStyle6
        Me.TaskGrid.RowHeadersVisible = False
        Me.TaskGrid.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.TaskGrid.RowTemplate.ReadOnly = True
        Me.TaskGrid.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.TaskGrid.Size = New System.Drawing.Size(619, 159)
        Me.TaskGrid.TabIndex = 32
        '
        'AddButton
        '
        Me.AddButton.Image = CType(resources.GetObject("cmdAdd.Image"), System.Drawing.Image)
        Me.AddButton.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.AddButton.Location = New System.Drawing.Point(430, 431)
        Me.AddButton.Name = "cmdAdd"
        Me.AddButton.Size = New System.Drawing.Size(66, 23)
        Me.AddButton.TabIndex = 34
        Me.AddButton.Text = " &Add"
        Me.AddButton.UseVisualStyleBackColor = True
        '
        'EditButton
        '
        Me.EditButton.Enabled = False
        Me.EditButton.Image = CType(resources.GetObject("CmdEdit.Image"), System.Drawing.Image)
        Me.EditButton.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.EditButton.Location = New System.Drawing.Point(500, 431)
        Me.EditButton.Name = "CmdEdit"
        Me.EditButton.Size = New System.Drawing.Size(66, 23)
        Me.EditButton.TabIndex = 35
        Me.EditButton.Text = " &Edit"
        Me.EditButton.UseVisualStyleBackColor = True
        '
        'RemoveButton
        '
        Me.RemoveButton.Enabled = False
        Me.RemoveButton.Image = CType(resources.GetObject("CmdDelete.Image"), System.Drawing.Image)
        Me.RemoveButton.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.RemoveButton.Location = New System.Drawing.Point(569, 431)
        Me.RemoveButton.Name = "CmdDelete"
        Me.RemoveButton.Size = New System.Drawing.Size(66, 23)
        Me.RemoveButton.TabIndex = 36
        Me.RemoveButton.Text = "  &Delete"
        Me.RemoveButton.UseVisualStyleBackColor = True
        '
        'ViewReportButton
        '
        Me.ViewReportButton.Enabled = False
        Me.ViewReportButton.Image = CType(resources.GetObject("cmdViewReport.Image"), System.Drawing.Image)
        Me.ViewReportButton.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ViewReportButton.Location = New System.Drawing.Point(16, 431)
        Me.ViewReportButton.Name = "cmdViewReport"
        Me.ViewReportButton.Size = New System.Drawing.Size(135, 23)
        Me.ViewReportButton.TabIndex = 33
        Me.ViewReportButton.Text = "Vie&w Report Settings"
        Me.ViewReportButton.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ViewReportButton.UseVisualStyleBackColor = True
        '
        'TaskScheduleForm
        '
        Me.AcceptButton = Me.OkButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(654, 497)
        Me.Controls.Add(Me.ViewReportButton)
        Me.Controls.Add(Me.RemoveButton)
        Me.Controls.Add(Me.EditButton)
        Me.Controls.Add(Me.AddButton)
        Me.Controls.Add(Me.TaskGrid)
        Me.Controls.Add(Me.ButtonPanel)
        Me.Controls.Add(Me.ContentPanel)
        Me.Controls.Add(Me.MainPanel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "PRTask"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "New Task"
        Me.MainPanel.ResumeLayout(False)
        Me.MainPanel.PerformLayout()
        Me.WhenIdleGroup.ResumeLayout(False)
        Me.WhenIdleGroup.PerformLayout()
        CType(Me.IdleMinutesUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        Me.OnceGroup.ResumeLayout(False)
        Me.OnceGroup.PerformLayout()
        Me.WeeklyGroup.ResumeLayout(False)
        Me.WeeklyGroup.PerformLayout()
        CType(Me.WeeksUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MonthlyGroup.ResumeLayout(False)
        Me.MonthlyGroup.PerformLayout()
        CType(Me.DayNumberUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        Me.DailyGroup.ResumeLayout(False)
        Me.DailyGroup.PerformLayout()
        CType(Me.DailyIntervalUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContentPanel.ResumeLayout(False)
        CType(Me.InfoIcon, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.WarningIcon, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ButtonPanel.ResumeLayout(False)
        CType(Me.TaskGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
