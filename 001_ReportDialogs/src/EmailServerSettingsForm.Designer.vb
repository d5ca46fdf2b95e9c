<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EmailServerSettingsForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(EmailServerSettingsForm))
        Me.OkButton = New System.Windows.Forms.Button
        Me.SmtpServerTextBox = New System.Windows.Forms.TextBox
        Me.SmtpServerLabel = New System.Windows.Forms.Label
        Me.HeaderDescLabel = New System.Windows.Forms.Label
        Me.OptionsGroupBox = New System.Windows.Forms.GroupBox
        Me.CancelButton = New System.Windows.Forms.Button
        Me.FromAddressLabel = New System.Windows.Forms.Label
        Me.txtEmailFromAddress = New System.Windows.Forms.TextBox
        Me.SmtpExampleLabel = New System.Windows.Forms.Label
        Me.FromCheckNameButton = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'OkButton
        '
        Me.OkButton.Location = New System.Drawing.Point(200, 117)
        Me.OkButton.Name = "cmdOK"
        Me.OkButton.Size = New System.Drawing.Size(75, 23)
        Me.OkButton.TabIndex = 5
        Me.OkButton.Text = "&OK"
        Me.OkButton.UseVisualStyleBackColor = True
        '
        'SmtpServerTextBox
        '
        Me.SmtpServerTextBox.Location = New System.Drawing.Point(84, 47)
        Me.SmtpServerTextBox.Name = "txtSMTPServerName"
        Me.SmtpServerTextBox.Size = New System.Drawing.Size(312, 20)
        Me.SmtpServerTextBox.TabIndex = 2
        '
        'SmtpServerLabel
        '
        Me.SmtpServerLabel.AutoSize = True
        Me.SmtpServerLabel.Location = New System.Drawing.Point(7, 47)
        Me.SmtpServerLabel.Name = "lblSMTPServerName"
        Me.SmtpServerLabel.Size = New System.Drawing.Size(74, 13)
        Me.SmtpServerLabel.TabIndex = 1
        Me.SmtpServerLabel.Text = "SMTP Server:"
        '
        'HeaderDescLabel
        '
        Me.HeaderDescLabel.BackColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.HeaderDescLabel.Dock = System.Windows.Forms.DockStyle.Top
        Me.HeaderDescLabel.Location = New System.Drawing.Point(0, 0)
        Me.HeaderDescLabel.Name = "lblHeaderDesc"
        Me.HeaderDescLabel.Size = New System.Drawing.Size(402, 28)
        Me.HeaderDescLabel.TabIndex = 0
        Me.HeaderDescLabel.Text = "  Specify the SMTP Server name and Sender (From) e-mail address to send the" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "  generated reports to users through e-mai" & _
            "l. " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        Me.HeaderDescLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'OptionsGroupBox
        '
        Me.OptionsGroupBox.BackColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.OptionsGroupBox.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.OptionsGroupBox.Location = New System.Drawing.Point(-3, 27)
        Me.OptionsGroupBox.Name = "GroupBox1"
        Me.OptionsGroupBox.Size = New System.Drawing.Size(413, 8)
        Me.OptionsGroupBox.TabIndex = 4
        Me.OptionsGroupBox.TabStop = False
        '
        'CancelButton
        '
        Me.CancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelButton.Location = New System.Drawing.Point(281, 117)
        Me.CancelButton.Name = "cmdCancel"
        Me.CancelButton.Size = New System.Drawing.Size(75, 23)
        Me.CancelButton.TabIndex = 6
        Me.CancelButton.Text = "&Cancel"
        Me.CancelButton.UseVisualStyleBackColor = True
        '
        'FromAddressLabel
        '
        Me.FromAddressLabel.AutoSize = True
        Me.FromAddressLabel.Location = New System.Drawing.Point(7, 73)
        Me.FromAddressLabel.Name = "lblEmailFromAddress"
        Me.FromAddressLabel.Size = New System.Drawing.Size(74, 13)
        Me.FromAddressLabel.TabIndex = 3
        Me.FromAddressLabel.Text = "From Address:"
        '
        'txtEmailFromAddress
        '
        Me.txtEmailFromAddress.Location = New System.Drawing.Point(84, 73)
        Me.txtEmailFromAddress.Name = "txtEmailFromAddress"
        Me.txtEmailFromAddress.Size = New System.Drawing.Size(312, 20)
        Me.txtEmailFromAddress.TabIndex = 4
        '
        'SmtpExampleLabel
        '
        Me.SmtpExampleLabel.AutoSize = True
        Me.SmtpExampleLabel.Location = New System.Drawing.Point(86, 101)
        Me.SmtpExampleLabel.Name = "lblSMTPServerExample"
        Me.SmtpExampleLabel.Size = New System.Drawing.Size(140, 13)
        Me.SmtpExampleLabel.TabIndex = 23
        Me.SmtpExampleLabel.Text = "ex: someone@example.com"
        '
        'FromCheckNameButton
        '
        Me.FromCheckNameButton.Image = CType(resources.GetObject("FromCheckNameButton.Image"), System.Drawing.Image)
        Me.FromCheckNameButton.Location = New System.Drawing.Point(369, 106)
        Me.FromCheckNameButton.Name = "FromCheckNameButton"
        Me.FromCheckNameButton.Size = New System.Drawing.Size(27, 23)
        Me.FromCheckNameButton.TabIndex = 24
        Me.FromCheckNameButton.UseVisualStyleBackColor = True
        Me.FromCheckNameButton.Visible = False
        '
        'EmailServerSettingsForm
        '
        Me.AcceptButton = Me.OkButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        MyBase.CancelButton = Me.CancelButton
        Me.ClientSize = New System.Drawing.Size(402, 148)
        Me.Controls.Add(Me.FromCheckNameButton)
        Me.Controls.Add(Me.SmtpExampleLabel)
        Me.Controls.Add(Me.txtEmailFromAddress)
        Me.Controls.Add(Me.FromAddressLabel)
        Me.Controls.Add(Me.CancelButton)
        Me.Controls.Add(Me.OptionsGroupBox)
        Me.Controls.Add(Me.HeaderDescLabel)
        Me.Controls.Add(Me.SmtpServerLabel)
        Me.Controls.Add(Me.SmtpServerTextBox)
        Me.Controls.Add(Me.OkButton)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "EmailServerSettings"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "E-mail Settings"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents OkButton As System.Windows.Forms.Button
    Friend WithEvents SmtpServerTextBox As System.Windows.Forms.TextBox
    Friend WithEvents SmtpServerLabel As System.Windows.Forms.Label
    Friend WithEvents HeaderDescLabel As System.Windows.Forms.Label
    Friend WithEvents OptionsGroupBox As System.Windows.Forms.GroupBox
    Friend Shadows WithEvents CancelButton As System.Windows.Forms.Button
    Friend WithEvents FromAddressLabel As System.Windows.Forms.Label
    Friend WithEvents txtEmailFromAddress As System.Windows.Forms.TextBox
    Friend WithEvents SmtpExampleLabel As System.Windows.Forms.Label
    Friend WithEvents FromCheckNameButton As System.Windows.Forms.Button

End Class
