<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MonthRangeDialog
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
        Me.StartMonthCombo = New System.Windows.Forms.ComboBox
        Me.EndMonthCombo = New System.Windows.Forms.ComboBox
        Me.OkButton = New System.Windows.Forms.Button
        Me.DismissButton = New System.Windows.Forms.Button
        Me.StartMonthLabel = New System.Windows.Forms.Label
        Me.EndMonthLabel = New System.Windows.Forms.Label
        Me.RangeGroupBox = New System.Windows.Forms.GroupBox
        Me.SuspendLayout()
        '
        'StartMonthCombo
        '
        Me.StartMonthCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.StartMonthCombo.FormattingEnabled = True
        Me.StartMonthCombo.Location = New System.Drawing.Point(90, 21)
        Me.StartMonthCombo.Name = "ComboBox1"
        Me.StartMonthCombo.Size = New System.Drawing.Size(94, 21)
        Me.StartMonthCombo.TabIndex = 1
        '
        'EndMonthCombo
        '
        Me.EndMonthCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.EndMonthCombo.FormattingEnabled = True
        Me.EndMonthCombo.Location = New System.Drawing.Point(90, 51)
        Me.EndMonthCombo.Name = "ComboBox2"
        Me.EndMonthCombo.Size = New System.Drawing.Size(94, 21)
        Me.EndMonthCombo.TabIndex = 3
        '
        'OkButton
        '
        Me.OkButton.Location = New System.Drawing.Point(27, 86)
        Me.OkButton.Name = "cmdOK"
        Me.OkButton.Size = New System.Drawing.Size(75, 23)
        Me.OkButton.TabIndex = 5
        Me.OkButton.Text = "&OK"
        Me.OkButton.UseVisualStyleBackColor = True
        '
        'DismissButton
        '
        Me.DismissButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.DismissButton.Location = New System.Drawing.Point(109, 87)
        Me.DismissButton.Name = "cmdCancel"
        Me.DismissButton.Size = New System.Drawing.Size(75, 23)
        Me.DismissButton.TabIndex = 6
        Me.DismissButton.Text = "&Cancel"
        Me.DismissButton.UseVisualStyleBackColor = True
        '
        'StartMonthLabel
        '
        Me.StartMonthLabel.AutoSize = True
        Me.StartMonthLabel.Location = New System.Drawing.Point(6, 21)
        Me.StartMonthLabel.Name = "lblStartMonth"
        Me.StartMonthLabel.Size = New System.Drawing.Size(61, 13)
        Me.StartMonthLabel.TabIndex = 0
        Me.StartMonthLabel.Text = "&Start month"
        '
        'EndMonthLabel
        '
        Me.EndMonthLabel.AutoSize = True
        Me.EndMonthLabel.Location = New System.Drawing.Point(6, 51)
        Me.EndMonthLabel.Name = "lblEndMonth"
        Me.EndMonthLabel.Size = New System.Drawing.Size(58, 13)
        Me.EndMonthLabel.TabIndex = 2
        Me.EndMonthLabel.Text = "&End month"
        '
        'RangeGroupBox
        '
        Me.RangeGroupBox.Location = New System.Drawing.Point(1, 74)
        Me.RangeGroupBox.Name = "GroupBox2"
        Me.RangeGroupBox.Size = New System.Drawing.Size(196, 7)
        Me.RangeGroupBox.TabIndex = 4
        Me.RangeGroupBox.TabStop = False
        '
        'MonthRangeDialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.DismissButton
        Me.ClientSize = New System.Drawing.Size(193, 118)
        Me.Controls.Add(Me.StartMonthCombo)
        Me.Controls.Add(Me.RangeGroupBox)
        Me.Controls.Add(Me.EndMonthLabel)
        Me.Controls.Add(Me.StartMonthLabel)
        Me.Controls.Add(Me.DismissButton)
        Me.Controls.Add(Me.OkButton)
        Me.Controls.Add(Me.EndMonthCombo)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "STSReportMonthSelectionDialog"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Select Month Range"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents StartMonthCombo As System.Windows.Forms.ComboBox
    Friend WithEvents EndMonthCombo As System.Windows.Forms.ComboBox
    Friend WithEvents OkButton As System.Windows.Forms.Button
    Friend WithEvents DismissButton As System.Windows.Forms.Button
    Friend WithEvents StartMonthLabel As System.Windows.Forms.Label
    Friend WithEvents EndMonthLabel As System.Windows.Forms.Label
    Friend WithEvents RangeGroupBox As System.Windows.Forms.GroupBox
End Class
