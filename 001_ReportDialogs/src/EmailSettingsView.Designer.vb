Imports Pelvera.Office.Application.UI

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EmailSettingsView
    Inherits FormView

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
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
    Friend WithEvents SeparatorGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents HeaderDescriptionLabel As System.Windows.Forms.Label
    Friend WithEvents SmtpServerExampleLabel As System.Windows.Forms.Label
    Friend WithEvents FromAddressTextBox As System.Windows.Forms.TextBox
    Friend WithEvents FromAddressLabel As System.Windows.Forms.Label
    Friend WithEvents SmtpServerLabel As System.Windows.Forms.Label
    Friend WithEvents SmtpServerTextBox As System.Windows.Forms.TextBox
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.SeparatorGroupBox = New System.Windows.Forms.GroupBox
        Me.HeaderDescriptionLabel = New System.Windows.Forms.Label
        Me.SmtpServerExampleLabel = New System.Windows.Forms.Label
        Me.FromAddressTextBox = New System.Windows.Forms.TextBox
        Me.FromAddressLabel = New System.Windows.Forms.Label
        Me.SmtpServerLabel = New System.Windows.Forms.Label
        Me.SmtpServerTextBox = New System.Windows.Forms.TextBox
        Me.SuspendLayout()
        '
        'SeparatorGroupBox
        '
        Me.SeparatorGroupBox.BackColor = System.Drawing.Color.Transparent
        Me.SeparatorGroupBox.Location = New System.Drawing.Point(17, 44)
        Me.SeparatorGroupBox.Name = "GroupBox7"
        Me.SeparatorGroupBox.Size = New System.Drawing.Size(490, 3)
        Me.SeparatorGroupBox.TabIndex = 1
        Me.SeparatorGroupBox.TabStop = False
        '
        'HeaderDescriptionLabel
        '
        Me.HeaderDescriptionLabel.BackColor = System.Drawing.Color.Transparent
        Me.HeaderDescriptionLabel.Location = New System.Drawing.Point(12, 11)
        Me.HeaderDescriptionLabel.Name = "lblHeaderDesc"
        Me.HeaderDescriptionLabel.Size = New System.Drawing.Size(496, 26)
        Me.HeaderDescriptionLabel.TabIndex = 0
        Me.HeaderDescriptionLabel.Text = "ARKSP will use the SMTP Server and From Address to e-mail the reports to the resp" & _
            "ective recipients."
        Me.HeaderDescriptionLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'SmtpServerExampleLabel
        '
        Me.SmtpServerExampleLabel.AutoSize = True
        Me.SmtpServerExampleLabel.Location = New System.Drawing.Point(95, 111)
        Me.SmtpServerExampleLabel.Name = "lblSMTPServerExample"
        Me.SmtpServerExampleLabel.Size = New System.Drawing.Size(142, 13)
        Me.SmtpServerExampleLabel.TabIndex = 6
        Me.SmtpServerExampleLabel.Text = "ex: someone@example.com"
        '
        'FromAddressTextBox
        '
        Me.FromAddressTextBox.Location = New System.Drawing.Point(98, 88)
        Me.FromAddressTextBox.Name = "txtEmailFromAddress"
        Me.FromAddressTextBox.Size = New System.Drawing.Size(285, 21)
        Me.FromAddressTextBox.TabIndex = 5
        '
        'FromAddressLabel
        '
        Me.FromAddressLabel.AutoSize = True
        Me.FromAddressLabel.Location = New System.Drawing.Point(15, 88)
        Me.FromAddressLabel.Name = "lblEmailFromAddress"
        Me.FromAddressLabel.Size = New System.Drawing.Size(77, 13)
        Me.FromAddressLabel.TabIndex = 4
        Me.FromAddressLabel.Text = "&From Address:"
        '
        'SmtpServerLabel
        '
        Me.SmtpServerLabel.AutoSize = True
        Me.SmtpServerLabel.Location = New System.Drawing.Point(15, 62)
        Me.SmtpServerLabel.Name = "lblSMTPServerName"
        Me.SmtpServerLabel.Size = New System.Drawing.Size(72, 13)
        Me.SmtpServerLabel.TabIndex = 2
        Me.SmtpServerLabel.Text = "S&MTP Server:"
        '
        'SmtpServerTextBox
        '
        Me.SmtpServerTextBox.Location = New System.Drawing.Point(98, 62)
        Me.SmtpServerTextBox.Name = "txtSMTPServerName"
        Me.SmtpServerTextBox.Size = New System.Drawing.Size(285, 21)
        Me.SmtpServerTextBox.TabIndex = 3
        '
        'EmailSettingsView
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.SeparatorGroupBox)
        Me.Controls.Add(Me.HeaderDescriptionLabel)
        Me.Controls.Add(Me.SmtpServerExampleLabel)
        Me.Controls.Add(Me.FromAddressTextBox)
        Me.Controls.Add(Me.FromAddressLabel)
        Me.Controls.Add(Me.SmtpServerLabel)
        Me.Controls.Add(Me.SmtpServerTextBox)
        Me.Name = "EmailSettingsView"
        Me.Size = New System.Drawing.Size(524, 224)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
