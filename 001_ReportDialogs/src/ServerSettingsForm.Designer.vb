<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ServerSettingsForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ServerSettingsForm))
        Me.ServerNameLabel = New System.Windows.Forms.Label
        Me.AuthenticationModeLabel = New System.Windows.Forms.Label
        Me.WindowsAuthRadio = New System.Windows.Forms.RadioButton
        Me.SqlAuthRadio = New System.Windows.Forms.RadioButton
        Me.ServerNameTextBox = New System.Windows.Forms.TextBox
        Me.UserNameTextBox = New System.Windows.Forms.TextBox
        Me.PasswordTextBox = New System.Windows.Forms.TextBox
        Me.UserNameLabel = New System.Windows.Forms.Label
        Me.PasswordLabel = New System.Windows.Forms.Label
        Me.AuthGroupBox = New System.Windows.Forms.GroupBox
        Me.SeparatorGroupBox = New System.Windows.Forms.GroupBox
        Me.OkButton = New System.Windows.Forms.Button
        Me.CancelCommandButton = New System.Windows.Forms.Button
        Me.HeaderLabel = New System.Windows.Forms.Label
        Me.HeaderSeparatorGroupBox = New System.Windows.Forms.GroupBox
        Me.ServerExampleLabel = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'ServerNameLabel
        '
        Me.ServerNameLabel.AutoSize = True
        Me.ServerNameLabel.Location = New System.Drawing.Point(7, 78)
        Me.ServerNameLabel.Name = "lblSQLServerName"
        Me.ServerNameLabel.Size = New System.Drawing.Size(65, 13)
        Me.ServerNameLabel.TabIndex = 0
        Me.ServerNameLabel.Text = "SQL Server:"
        '
        'AuthenticationModeLabel
        '
        Me.AuthenticationModeLabel.AutoSize = True
        Me.AuthenticationModeLabel.Location = New System.Drawing.Point(7, 132)
        Me.AuthenticationModeLabel.Name = "lblSQLAuthenticationMode"
        Me.AuthenticationModeLabel.Size = New System.Drawing.Size(107, 13)
        Me.AuthenticationModeLabel.TabIndex = 3
        Me.AuthenticationModeLabel.Text = "Authentication mode:"
        '
        'WindowsAuthRadio
        '
        Me.WindowsAuthRadio.AutoSize = True
        Me.WindowsAuthRadio.Checked = True
        Me.WindowsAuthRadio.Location = New System.Drawing.Point(120, 132)
        Me.WindowsAuthRadio.Name = "optWindowsAuthentication"
        Me.WindowsAuthRadio.Size = New System.Drawing.Size(287, 17)
        Me.WindowsAuthRadio.TabIndex = 4
        Me.WindowsAuthRadio.TabStop = True
        Me.WindowsAuthRadio.Text = "&Windows Authentication (uses currently logged on user)"
        Me.WindowsAuthRadio.UseVisualStyleBackColor = True
        '
        'SqlAuthRadio
        '
        Me.SqlAuthRadio.AutoSize = True
        Me.SqlAuthRadio.Location = New System.Drawing.Point(120, 155)
        Me.SqlAuthRadio.Name = "optSQLAuthentication"
        Me.SqlAuthRadio.Size = New System.Drawing.Size(151, 17)
        Me.SqlAuthRadio.TabIndex = 5
        Me.SqlAuthRadio.Text = "S&QL Server Authentication"
        Me.SqlAuthRadio.UseVisualStyleBackColor = True
        '
        'ServerNameTextBox
        '
        Me.ServerNameTextBox.Location = New System.Drawing.Point(83, 79)
        Me.ServerNameTextBox.Name = "txtSQLServerName"
        Me.ServerNameTextBox.Size = New System.Drawing.Size(348, 20)
        Me.ServerNameTextBox.TabIndex = 1
        '
        'UserNameTextBox
        '
        Me.UserNameTextBox.Location = New System.Drawing.Point(203, 178)
        Me.UserNameTextBox.Name = "txtSQLUserName"
        Me.UserNameTextBox.Size = New System.Drawing.Size(228, 20)
        Me.UserNameTextBox.TabIndex = 7
        '
        'PasswordTextBox
        '
        Me.PasswordTextBox.Location = New System.Drawing.Point(203, 205)
        Me.PasswordTextBox.Name = "txtSQLPassword"
        Me.PasswordTextBox.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.PasswordTextBox.Size = New System.Drawing.Size(228, 20)
        Me.PasswordTextBox.TabIndex = 9
        '
        'UserNameLabel
        '
        Me.UserNameLabel.AutoSize = True
        Me.UserNameLabel.Location = New System.Drawing.Point(136, 178)
        Me.UserNameLabel.Name = "lblSQLUserName"
        Me.UserNameLabel.Size = New System.Drawing.Size(61, 13)
        Me.UserNameLabel.TabIndex = 6
        Me.UserNameLabel.Text = "User name:"
        '
        'PasswordLabel
        '
        Me.PasswordLabel.AutoSize = True
        Me.PasswordLabel.Location = New System.Drawing.Point(137, 205)
        Me.PasswordLabel.Name = "lblSQLPassword"
        Me.PasswordLabel.Size = New System.Drawing.Size(56, 13)
        Me.PasswordLabel.TabIndex = 8
        Me.PasswordLabel.Text = "Password:"
        '
        'AuthGroupBox
        '
        Me.AuthGroupBox.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.AuthGroupBox.Location = New System.Drawing.Point(0, 118)
        Me.AuthGroupBox.Name = "GroupBox1"
        Me.AuthGroupBox.Size = New System.Drawing.Size(443, 8)
        Me.AuthGroupBox.TabIndex = 14
        Me.AuthGroupBox.TabStop = False
        '
        'SeparatorGroupBox
        '
        Me.SeparatorGroupBox.Location = New System.Drawing.Point(-1, 229)
        Me.SeparatorGroupBox.Name = "GroupBox3"
        Me.SeparatorGroupBox.Size = New System.Drawing.Size(443, 8)
        Me.SeparatorGroupBox.TabIndex = 16
        Me.SeparatorGroupBox.TabStop = False
        '
        'OkButton
        '
        Me.OkButton.Location = New System.Drawing.Point(275, 250)
        Me.OkButton.Name = "cmdOK"
        Me.OkButton.Size = New System.Drawing.Size(75, 23)
        Me.OkButton.TabIndex = 10
        Me.OkButton.Text = "&OK"
        Me.OkButton.UseVisualStyleBackColor = True
        '
        'CancelCommandButton
        '
        Me.CancelCommandButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelCommandButton.Location = New System.Drawing.Point(356, 250)
        Me.CancelCommandButton.Name = "cmdCancel"
        Me.CancelCommandButton.Size = New System.Drawing.Size(75, 23)
        Me.CancelCommandButton.TabIndex = 11
        Me.CancelCommandButton.Text = "&Cancel"
        Me.CancelCommandButton.UseVisualStyleBackColor = True
        '
        'HeaderLabel
        '
        Me.HeaderLabel.BackColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.HeaderLabel.Dock = System.Windows.Forms.DockStyle.Top
        Me.HeaderLabel.Location = New System.Drawing.Point(0, 0)
        Me.HeaderLabel.Name = "Label3"
        Me.HeaderLabel.Size = New System.Drawing.Size(438, 66)
        Me.HeaderLabel.TabIndex = 21
        Me.HeaderLabel.Text = resources.GetString("Label3.Text")
        Me.HeaderLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'HeaderSeparatorGroupBox
        '
        Me.HeaderSeparatorGroupBox.BackColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.HeaderSeparatorGroupBox.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.HeaderSeparatorGroupBox.Location = New System.Drawing.Point(-1, 58)
        Me.HeaderSeparatorGroupBox.Name = "GroupBox4"
        Me.HeaderSeparatorGroupBox.Size = New System.Drawing.Size(443, 8)
        Me.HeaderSeparatorGroupBox.TabIndex = 0
        Me.HeaderSeparatorGroupBox.TabStop = False
        '
        'ServerExampleLabel
        '
        Me.ServerExampleLabel.AutoSize = True
        Me.ServerExampleLabel.Location = New System.Drawing.Point(80, 102)
        Me.ServerExampleLabel.Name = "lblSQLServerExample"
        Me.ServerExampleLabel.Size = New System.Drawing.Size(285, 13)
        Me.ServerExampleLabel.TabIndex = 2
        Me.ServerExampleLabel.Text = "example: RD60, LOCALHOST\SQLExpress, .\SQLExpress"
        '
        'ServerSettingsForm
        '
        Me.AcceptButton = Me.OkButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.CancelCommandButton
        Me.ClientSize = New System.Drawing.Size(438, 280)
        Me.Controls.Add(Me.ServerExampleLabel)
        Me.Controls.Add(Me.HeaderSeparatorGroupBox)
        Me.Controls.Add(Me.HeaderLabel)
        Me.Controls.Add(Me.CancelCommandButton)
        Me.Controls.Add(Me.OkButton)
        Me.Controls.Add(Me.SeparatorGroupBox)
        Me.Controls.Add(Me.AuthGroupBox)
        Me.Controls.Add(Me.PasswordLabel)
        Me.Controls.Add(Me.UserNameLabel)
        Me.Controls.Add(Me.PasswordTextBox)
        Me.Controls.Add(Me.UserNameTextBox)
        Me.Controls.Add(Me.ServerNameTextBox)
        Me.Controls.Add(Me.SqlAuthRadio)
        Me.Controls.Add(Me.WindowsAuthRadio)
        Me.Controls.Add(Me.AuthenticationModeLabel)
        Me.Controls.Add(Me.ServerNameLabel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SQLServerSettings"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "SQL Server Settings"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ServerNameLabel As System.Windows.Forms.Label
    Friend WithEvents AuthenticationModeLabel As System.Windows.Forms.Label
    Friend WithEvents WindowsAuthRadio As System.Windows.Forms.RadioButton
    Friend WithEvents SqlAuthRadio As System.Windows.Forms.RadioButton
    Friend WithEvents ServerNameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents UserNameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents PasswordTextBox As System.Windows.Forms.TextBox
    Friend WithEvents UserNameLabel As System.Windows.Forms.Label
    Friend WithEvents PasswordLabel As System.Windows.Forms.Label
    Friend WithEvents AuthGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents SeparatorGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents OkButton As System.Windows.Forms.Button
    Friend WithEvents CancelCommandButton As System.Windows.Forms.Button
    Friend WithEvents HeaderLabel As System.Windows.Forms.Label
    Friend WithEvents HeaderSeparatorGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents ServerExampleLabel As System.Windows.Forms.Label
End Class
