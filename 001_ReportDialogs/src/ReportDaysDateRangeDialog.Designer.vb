<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ReportDaysDateRangeDialog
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
        Me.StartDatePicker = New System.Windows.Forms.DateTimePicker
        Me.EndDatePicker = New System.Windows.Forms.DateTimePicker
        Me.DaysUpDown = New System.Windows.Forms.NumericUpDown
        Me.LastLabel = New System.Windows.Forms.Label
        Me.DaysLabel = New System.Windows.Forms.Label
        Me.StartDateLabel = New System.Windows.Forms.Label
        Me.EndDateLabel = New System.Windows.Forms.Label
        Me.OptDaysOption = New System.Windows.Forms.RadioButton
        Me.OptDateRange = New System.Windows.Forms.RadioButton
        Me.DaysPanel = New System.Windows.Forms.Panel
        Me.DateRangePanel = New System.Windows.Forms.Panel
        Me.DescriptionLabel = New System.Windows.Forms.Label
        Me.DescriptionPanel = New System.Windows.Forms.Panel
        Me.DescriptionGroupBox = New System.Windows.Forms.GroupBox
        Me.CmdOk = New System.Windows.Forms.Button
        Me.CmdCancel = New System.Windows.Forms.Button
        Me.SeparatorGroupBox = New System.Windows.Forms.GroupBox
        CType(Me.DaysUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.DaysPanel.SuspendLayout()
        Me.DateRangePanel.SuspendLayout()
        Me.DescriptionPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'StartDatePicker
        '
        Me.StartDatePicker.Location = New System.Drawing.Point(63, 7)
        Me.StartDatePicker.Name = "StartDateTimePicker"
        Me.StartDatePicker.Size = New System.Drawing.Size(185, 20)
        Me.StartDatePicker.TabIndex = 9
        '
        'EndDatePicker
        '
        Me.EndDatePicker.Location = New System.Drawing.Point(63, 33)
        Me.EndDatePicker.Name = "EndDateTimePicker"
        Me.EndDatePicker.Size = New System.Drawing.Size(185, 20)
        Me.EndDatePicker.TabIndex = 11
        '
        'DaysUpDown
        '
        Me.DaysUpDown.Location = New System.Drawing.Point(33, 7)
        Me.DaysUpDown.Maximum = New Decimal(New Integer() {90, 0, 0, 0})
        Me.DaysUpDown.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.DaysUpDown.Name = "daysUpDown"
        Me.DaysUpDown.Size = New System.Drawing.Size(47, 20)
        Me.DaysUpDown.TabIndex = 4
        Me.DaysUpDown.Value = New Decimal(New Integer() {7, 0, 0, 0})
        '
        'LastLabel
        '
        Me.LastLabel.AutoSize = True
        Me.LastLabel.Location = New System.Drawing.Point(3, 9)
        Me.LastLabel.Name = "lblLast"
        Me.LastLabel.Size = New System.Drawing.Size(27, 13)
        Me.LastLabel.TabIndex = 3
        Me.LastLabel.Text = "&Last"
        '
        'DaysLabel
        '
        Me.DaysLabel.AutoSize = True
        Me.DaysLabel.Location = New System.Drawing.Point(83, 9)
        Me.DaysLabel.Name = "lblDays"
        Me.DaysLabel.Size = New System.Drawing.Size(29, 13)
        Me.DaysLabel.TabIndex = 5
        Me.DaysLabel.Text = "days"
        '
        'StartDateLabel
        '
        Me.StartDateLabel.AutoSize = True
        Me.StartDateLabel.Location = New System.Drawing.Point(5, 7)
        Me.StartDateLabel.Name = "lblStartDate"
        Me.StartDateLabel.Size = New System.Drawing.Size(53, 13)
        Me.StartDateLabel.TabIndex = 8
        Me.StartDateLabel.Text = "&Start date"
        '
        'EndDateLabel
        '
        Me.EndDateLabel.AutoSize = True
        Me.EndDateLabel.Location = New System.Drawing.Point(5, 33)
        Me.EndDateLabel.Name = "lblEndDate"
        Me.EndDateLabel.Size = New System.Drawing.Size(50, 13)
        Me.EndDateLabel.TabIndex = 10
        Me.EndDateLabel.Text = "&End date"
        '
        'OptDaysOption
        '
        Me.OptDaysOption.AutoSize = True
        Me.OptDaysOption.Checked = True
        Me.OptDaysOption.Location = New System.Drawing.Point(12, 38)
        Me.OptDaysOption.Name = "OptDaysOption"
        Me.OptDaysOption.Size = New System.Drawing.Size(81, 17)
        Me.OptDaysOption.TabIndex = 1
        Me.OptDaysOption.TabStop = True
        Me.OptDaysOption.Text = "Last N &days"
        Me.OptDaysOption.UseVisualStyleBackColor = True
        '
        'OptDateRange
        '
        Me.OptDateRange.AutoSize = True
        Me.OptDateRange.Location = New System.Drawing.Point(12, 90)
        Me.OptDateRange.Name = "OptDateRange"
        Me.OptDateRange.Size = New System.Drawing.Size(83, 17)
        Me.OptDateRange.TabIndex = 6
        Me.OptDateRange.Text = "Date &Range"
        Me.OptDateRange.UseVisualStyleBackColor = True
        '
        'DaysPanel
        '
        Me.DaysPanel.Controls.Add(Me.DaysUpDown)
        Me.DaysPanel.Controls.Add(Me.LastLabel)
        Me.DaysPanel.Controls.Add(Me.DaysLabel)
        Me.DaysPanel.Location = New System.Drawing.Point(26, 54)
        Me.DaysPanel.Name = "daysPanel"
        Me.DaysPanel.Size = New System.Drawing.Size(120, 33)
        Me.DaysPanel.TabIndex = 2
        '
        'DateRangePanel
        '
        Me.DateRangePanel.Controls.Add(Me.EndDatePicker)
        Me.DateRangePanel.Controls.Add(Me.StartDatePicker)
        Me.DateRangePanel.Controls.Add(Me.StartDateLabel)
        Me.DateRangePanel.Controls.Add(Me.EndDateLabel)
        Me.DateRangePanel.Location = New System.Drawing.Point(23, 110)
        Me.DateRangePanel.Name = "dateRangePanel"
        Me.DateRangePanel.Size = New System.Drawing.Size(254, 58)
        Me.DateRangePanel.TabIndex = 7
        '
        'DescriptionLabel
        '
        Me.DescriptionLabel.BackColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.DescriptionLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DescriptionLabel.Location = New System.Drawing.Point(0, 0)
        Me.DescriptionLabel.Name = "lblDescription"
        Me.DescriptionLabel.Size = New System.Drawing.Size(278, 27)
        Me.DescriptionLabel.TabIndex = 0
        Me.DescriptionLabel.Text = "Choose any one option to generate report."
        '
        'DescriptionPanel
        '
        Me.DescriptionPanel.Controls.Add(Me.DescriptionLabel)
        Me.DescriptionPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.DescriptionPanel.Location = New System.Drawing.Point(0, 0)
        Me.DescriptionPanel.Name = "DescriptionPanel"
        Me.DescriptionPanel.Size = New System.Drawing.Size(278, 27)
        Me.DescriptionPanel.TabIndex = 1
        '
        'DescriptionGroupBox
        '
        Me.DescriptionGroupBox.Location = New System.Drawing.Point(-3, 26)
        Me.DescriptionGroupBox.Name = "DescriptionGbox"
        Me.DescriptionGroupBox.Size = New System.Drawing.Size(300, 3)
        Me.DescriptionGroupBox.TabIndex = 2
        Me.DescriptionGroupBox.TabStop = False
        '
        'CmdOk
        '
        Me.CmdOk.Location = New System.Drawing.Point(115, 181)
        Me.CmdOk.Name = "cmdOK"
        Me.CmdOk.Size = New System.Drawing.Size(75, 23)
        Me.CmdOk.TabIndex = 13
        Me.CmdOk.Text = "&OK"
        Me.CmdOk.UseVisualStyleBackColor = True
        '
        'CmdCancel
        '
        Me.CmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CmdCancel.Location = New System.Drawing.Point(198, 182)
        Me.CmdCancel.Name = "cmdCancel"
        Me.CmdCancel.Size = New System.Drawing.Size(75, 23)
        Me.CmdCancel.TabIndex = 14
        Me.CmdCancel.Text = "&Cancel"
        Me.CmdCancel.UseVisualStyleBackColor = True
        '
        'SeparatorGroupBox
        '
        Me.SeparatorGroupBox.Location = New System.Drawing.Point(-3, 174)
        Me.SeparatorGroupBox.Name = "GroupBox2"
        Me.SeparatorGroupBox.Size = New System.Drawing.Size(290, 3)
        Me.SeparatorGroupBox.TabIndex = 14
        Me.SeparatorGroupBox.TabStop = False
        '
        'ReportDaysDateRangeDialog
        '
        Me.AcceptButton = Me.CmdOk
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.CmdCancel
        Me.ClientSize = New System.Drawing.Size(278, 209)
        Me.Controls.Add(Me.SeparatorGroupBox)
        Me.Controls.Add(Me.DescriptionGroupBox)
        Me.Controls.Add(Me.CmdCancel)
        Me.Controls.Add(Me.CmdOk)
        Me.Controls.Add(Me.DescriptionPanel)
        Me.Controls.Add(Me.DateRangePanel)
        Me.Controls.Add(Me.DaysPanel)
        Me.Controls.Add(Me.OptDateRange)
        Me.Controls.Add(Me.OptDaysOption)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ReportDaysorDateRangeDialog"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Report Days or Date Range picker"
        CType(Me.DaysUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        Me.DaysPanel.ResumeLayout(False)
        Me.DaysPanel.PerformLayout()
        Me.DateRangePanel.ResumeLayout(False)
        Me.DateRangePanel.PerformLayout()
        Me.DescriptionPanel.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents StartDatePicker As System.Windows.Forms.DateTimePicker
    Friend WithEvents EndDatePicker As System.Windows.Forms.DateTimePicker
    Friend WithEvents DaysUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents LastLabel As System.Windows.Forms.Label
    Friend WithEvents DaysLabel As System.Windows.Forms.Label
    Friend WithEvents StartDateLabel As System.Windows.Forms.Label
    Friend WithEvents EndDateLabel As System.Windows.Forms.Label
    Friend WithEvents OptDaysOption As System.Windows.Forms.RadioButton
    Friend WithEvents OptDateRange As System.Windows.Forms.RadioButton
    Friend WithEvents DaysPanel As System.Windows.Forms.Panel
    Friend WithEvents DateRangePanel As System.Windows.Forms.Panel
    Friend WithEvents DescriptionLabel As System.Windows.Forms.Label
    Friend WithEvents DescriptionPanel As System.Windows.Forms.Panel
    Friend WithEvents DescriptionGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents CmdOk As System.Windows.Forms.Button
    Friend WithEvents CmdCancel As System.Windows.Forms.Button
    Friend WithEvents SeparatorGroupBox As System.Windows.Forms.GroupBox

End Class
