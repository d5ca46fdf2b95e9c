Namespace AdminReport

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DatabaseTruncationDialog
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
        Me.DescriptionLabel = New System.Windows.Forms.Label
        Me.DaysDescriptionLabel = New System.Windows.Forms.Label
        Me.TruncationDaysUpDown = New System.Windows.Forms.NumericUpDown
        Me.OptionsGroupBox = New System.Windows.Forms.GroupBox
        Me.OkButton = New System.Windows.Forms.Button
        Me.CancelBtn = New System.Windows.Forms.Button
        Me.ActionsPanel = New System.Windows.Forms.Panel
        Me.DaysLabel = New System.Windows.Forms.Label
        Me.DisableTruncationCheckBox = New System.Windows.Forms.CheckBox
        CType(Me.TruncationDaysUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ActionsPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'DescriptionLabel
        '
        Me.DescriptionLabel.BackColor = System.Drawing.SystemColors.Control
        Me.DescriptionLabel.Location = New System.Drawing.Point(9, 3)
        Me.DescriptionLabel.Name = "lblDescription"
        Me.DescriptionLabel.Size = New System.Drawing.Size(342, 45)
        Me.DescriptionLabel.TabIndex = 0
        Me.DescriptionLabel.Text = "ARKSP uses the settings below to truncate the application database related files." & _
            " Specify the time interval (in days) to perform the truncation operation."
        Me.DescriptionLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'DaysDescriptionLabel
        '
        Me.DaysDescriptionLabel.AutoSize = True
        Me.DaysDescriptionLabel.Location = New System.Drawing.Point(28, 86)
        Me.DaysDescriptionLabel.Name = "lblDaysDesc"
        Me.DaysDescriptionLabel.Size = New System.Drawing.Size(172, 13)
        Me.DaysDescriptionLabel.TabIndex = 2
        Me.DaysDescriptionLabel.Text = "Perform database &truncation every "
        '
        'TruncationDaysUpDown
        '
        Me.TruncationDaysUpDown.AutoSize = True
        Me.TruncationDaysUpDown.Location = New System.Drawing.Point(202, 84)
        Me.TruncationDaysUpDown.Maximum = New Decimal(New Integer() {500, 0, 0, 0})
        Me.TruncationDaysUpDown.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.TruncationDaysUpDown.Name = "truncationDaysUpDown"
        Me.TruncationDaysUpDown.Size = New System.Drawing.Size(65, 20)
        Me.TruncationDaysUpDown.TabIndex = 3
        Me.TruncationDaysUpDown.Value = New Decimal(New Integer() {2, 0, 0, 0})
        '
        'OptionsGroupBox
        '
        Me.OptionsGroupBox.Dock = System.Windows.Forms.DockStyle.Top
        Me.OptionsGroupBox.Location = New System.Drawing.Point(0, 0)
        Me.OptionsGroupBox.Name = "GroupBox3"
        Me.OptionsGroupBox.Size = New System.Drawing.Size(356, 3)
        Me.OptionsGroupBox.TabIndex = 5
        Me.OptionsGroupBox.TabStop = False
        '
        'OkButton
        '
        Me.OkButton.Location = New System.Drawing.Point(185, 9)
        Me.OkButton.Name = "cmdOK"
        Me.OkButton.Size = New System.Drawing.Size(75, 23)
        Me.OkButton.TabIndex = 6
        Me.OkButton.Text = "&OK"
        Me.OkButton.UseVisualStyleBackColor = True
        '
        'CancelBtn
        '
        Me.CancelBtn.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelBtn.Location = New System.Drawing.Point(269, 9)
        Me.CancelBtn.Name = "cmdCancel"
        Me.CancelBtn.Size = New System.Drawing.Size(75, 23)
        Me.CancelBtn.TabIndex = 7
        Me.CancelBtn.Text = "&Cancel"
        Me.CancelBtn.UseVisualStyleBackColor = True
        '
        'ActionsPanel
        '
        Me.ActionsPanel.Controls.Add(Me.OkButton)
        Me.ActionsPanel.Controls.Add(Me.OptionsGroupBox)
        Me.ActionsPanel.Controls.Add(Me.CancelBtn)
        Me.ActionsPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ActionsPanel.Location = New System.Drawing.Point(0, 117)
        Me.ActionsPanel.Name = "ActionsPanel"
        Me.ActionsPanel.Size = New System.Drawing.Size(356, 40)
        Me.ActionsPanel.TabIndex = 5
        '
        'DaysLabel
        '
        Me.DaysLabel.AutoSize = True
        Me.DaysLabel.Location = New System.Drawing.Point(269, 86)
        Me.DaysLabel.Name = "daysLabel"
        Me.DaysLabel.Size = New System.Drawing.Size(29, 13)
        Me.DaysLabel.TabIndex = 4
        Me.DaysLabel.Text = "days"
        '
        'DisableTruncationCheckBox
        '
        Me.DisableTruncationCheckBox.AutoSize = True
        Me.DisableTruncationCheckBox.Location = New System.Drawing.Point(12, 57)
        Me.DisableTruncationCheckBox.Name = "chkDisableTruncation"
        Me.DisableTruncationCheckBox.Size = New System.Drawing.Size(158, 17)
        Me.DisableTruncationCheckBox.TabIndex = 1
        Me.DisableTruncationCheckBox.Text = "&Disable database truncation"
        Me.DisableTruncationCheckBox.UseVisualStyleBackColor = True
        '
        'DatabaseTruncationDialog
        '
        Me.AcceptButton = Me.OkButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.CancelBtn
        Me.ClientSize = New System.Drawing.Size(356, 157)
        Me.Controls.Add(Me.DisableTruncationCheckBox)
        Me.Controls.Add(Me.DaysLabel)
        Me.Controls.Add(Me.ActionsPanel)
        Me.Controls.Add(Me.TruncationDaysUpDown)
        Me.Controls.Add(Me.DaysDescriptionLabel)
        Me.Controls.Add(Me.DescriptionLabel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DatabaseTruncationDialog"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Application Database Truncation Settings"
        CType(Me.TruncationDaysUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ActionsPanel.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents DescriptionLabel As System.Windows.Forms.Label
    Friend WithEvents DaysDescriptionLabel As System.Windows.Forms.Label
    Friend WithEvents TruncationDaysUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents OptionsGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents OkButton As System.Windows.Forms.Button
    Friend WithEvents CancelBtn As System.Windows.Forms.Button
    Friend WithEvents ActionsPanel As System.Windows.Forms.Panel
    Friend WithEvents DaysLabel As System.Windows.Forms.Label
    Friend WithEvents DisableTruncationCheckBox As System.Windows.Forms.CheckBox
End Class

End Namespace
