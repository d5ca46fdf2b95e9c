<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DirectoryServerSettingsForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DirectoryServerSettingsForm))
        Me.DirectoryServerNameLabel = New System.Windows.Forms.Label
        Me.ConnectOptionLabel = New System.Windows.Forms.Label
        Me.UseLoggedOnUserOption = New System.Windows.Forms.RadioButton
        Me.SpecifyUserOption = New System.Windows.Forms.RadioButton
        Me.DirectoryServerNameBox = New System.Windows.Forms.TextBox
        Me.UserNameBox = New System.Windows.Forms.TextBox
        Me.PasswordBox = New System.Windows.Forms.TextBox
        Me.UserNameLabel = New System.Windows.Forms.Label
        Me.PasswordLabel = New System.Windows.Forms.Label
        Me.CredentialsGroup = New System.Windows.Forms.GroupBox
        Me.OkButton = New System.Windows.Forms.Button
        Me.CancelButton = New System.Windows.Forms.Button
        Me.DescriptionLabel = New System.Windows.Forms.Label
        Me.DirectoryGroup = New System.Windows.Forms.GroupBox
        Me.ExampleLabel = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'DirectoryServerNameLabel
        '
        Me.DirectoryServerNameLabel.AutoSize = True
        Me.DirectoryServerNameLabel.Location = New System.Drawing.Point(3, 59)
        Me.DirectoryServerNameLabel.Name = "lblDirectoryServerName"
        Me.DirectoryServerNameLabel.Size = New System.Drawing.Size(86, 13)
        Me.DirectoryServerNameLabel.TabIndex = 0
        Me.DirectoryServerNameLabel.Text = "Directory &Server:"
        '
        'ConnectOptionLabel
        '
        Me.ConnectOptionLabel.AutoSize = True
        Me.ConnectOptionLabel.Location = New System.Drawing.Point(3, 103)
        Me.ConnectOptionLabel.Name = "lblConnectOption"
        Me.ConnectOptionLabel.Size = New System.Drawing.Size(81, 13)
        Me.ConnectOptionLabel.TabIndex = 3
        Me.ConnectOptionLabel.Text = "Connect usin&g: "
        '
        'UseLoggedOnUserOption
        '
        Me.UseLoggedOnUserOption.AutoSize = True
        Me.UseLoggedOnUserOption.Checked = True
        Me.UseLoggedOnUserOption.Location = New System.Drawing.Point(90, 103)
        Me.UseLoggedOnUserOption.Name = "optConnectOptionCLOU"
        Me.UseLoggedOnUserOption.Size = New System.Drawing.Size(160, 17)
        Me.UseLoggedOnUserOption.TabIndex = 4
        Me.UseLoggedOnUserOption.TabStop = True
        Me.UseLoggedOnUserOption.Text = "Use currently &logged on user"
        Me.UseLoggedOnUserOption.UseVisualStyleBackColor = True
        '
        'SpecifyUserOption
        '
        Me.SpecifyUserOption.AutoSize = True
        Me.SpecifyUserOption.Location = New System.Drawing.Point(90, 126)
        Me.SpecifyUserOption.Name = "optConnectOptionSU"
        Me.SpecifyUserOption.Size = New System.Drawing.Size(125, 17)
        Me.SpecifyUserOption.TabIndex = 5
        Me.SpecifyUserOption.Text = "Spec&ify user account"
        Me.SpecifyUserOption.UseVisualStyleBackColor = True
        '
        'DirectoryServerNameBox
        '
        Me.DirectoryServerNameBox.Location = New System.Drawing.Point(90, 57)
        Me.DirectoryServerNameBox.Name = "txtDirectoryServerName"
        Me.DirectoryServerNameBox.Size = New System.Drawing.Size(326, 20)
        Me.DirectoryServerNameBox.TabIndex = 1
        '
        'UserNameBox
        '
        Me.UserNameBox.Location = New System.Drawing.Point(173, 149)
        Me.UserNameBox.Name = "txtUserName"
        Me.UserNameBox.Size = New System.Drawing.Size(243, 20)
        Me.UserNameBox.TabIndex = 7
        '
        'PasswordBox
        '
        Me.PasswordBox.Location = New System.Drawing.Point(173, 176)
        Me.PasswordBox.Name = "txtPassword"
        Me.PasswordBox.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.PasswordBox.Size = New System.Drawing.Size(243, 20)
        Me.PasswordBox.TabIndex = 9
        '
        'UserNameLabel
        '
        Me.UserNameLabel.AutoSize = True
        Me.UserNameLabel.Location = New System.Drawing.Point(107, 149)
        Me.UserNameLabel.Name = "lblUsername"
        Me.UserNameLabel.Size = New System.Drawing.Size(61, 13)
        Me.UserNameLabel.TabIndex = 6
        Me.UserNameLabel.Text = "&User name:"
        '
        'PasswordLabel
        '
        Me.PasswordLabel.AutoSize = True
        Me.PasswordLabel.Location = New System.Drawing.Point(107, 176)
        Me.PasswordLabel.Name = "lblPassword"
        Me.PasswordLabel.Size = New System.Drawing.Size(56, 13)
        Me.PasswordLabel.TabIndex = 8
        Me.PasswordLabel.Text = "Pass&word:"
        '
        'CredentialsGroup
        '
        Me.CredentialsGroup.Location = New System.Drawing.Point(-1, 203)
        Me.CredentialsGroup.Name = "GroupBox3"
        Me.CredentialsGroup.Size = New System.Drawing.Size(427, 8)
        Me.CredentialsGroup.TabIndex = 16
        Me.CredentialsGroup.TabStop = False
        '
        'OkButton
        '
        Me.OkButton.Location = New System.Drawing.Point(260, 217)
        Me.OkButton.Name = "cmdOK"
        Me.OkButton.Size = New System.Drawing.Size(75, 23)
        Me.OkButton.TabIndex = 10
        Me.OkButton.Text = "&OK"
        Me.OkButton.UseVisualStyleBackColor = True
        '
        'CancelButton
        '
        Me.CancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelButton.Location = New System.Drawing.Point(341, 217)
        Me.CancelButton.Name = "cmdClose"
        Me.CancelButton.Size = New System.Drawing.Size(75, 23)
        Me.CancelButton.TabIndex = 11
        Me.CancelButton.Text = "&Cancel"
        Me.CancelButton.UseVisualStyleBackColor = True
        '
        'DescriptionLabel
        '
        Me.DescriptionLabel.BackColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.DescriptionLabel.Location = New System.Drawing.Point(-3, 2)
        Me.DescriptionLabel.Name = "lblDesc"
        Me.DescriptionLabel.Size = New System.Drawing.Size(429, 40)
        Me.DescriptionLabel.TabIndex = 21
        Me.DescriptionLabel.Text = resources.GetString("lblDesc.Text")
        Me.DescriptionLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'DirectoryGroup
        '
        Me.DirectoryGroup.BackColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.DirectoryGroup.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.DirectoryGroup.Location = New System.Drawing.Point(0, 43)
        Me.DirectoryGroup.Name = "GroupBox4"
        Me.DirectoryGroup.Size = New System.Drawing.Size(426, 8)
        Me.DirectoryGroup.TabIndex = 0
        Me.DirectoryGroup.TabStop = False
        '
        'ExampleLabel
        '
        Me.ExampleLabel.AutoSize = True
        Me.ExampleLabel.Location = New System.Drawing.Point(87, 83)
        Me.ExampleLabel.Name = "lblDirServerExample"
        Me.ExampleLabel.Size = New System.Drawing.Size(339, 13)
        Me.ExampleLabel.TabIndex = 2
        Me.ExampleLabel.Text = "Global Catalog Server name where Active Directory information resides"
        '
        'DirectoryServerSettings
        '
        Me.AcceptButton = Me.OkButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        MyBase.CancelButton = Me.CancelButton
        Me.ClientSize = New System.Drawing.Size(428, 244)
        Me.Controls.Add(Me.ExampleLabel)
        Me.Controls.Add(Me.DirectoryGroup)
        Me.Controls.Add(Me.DescriptionLabel)
        Me.Controls.Add(Me.CancelButton)
        Me.Controls.Add(Me.OkButton)
        Me.Controls.Add(Me.CredentialsGroup)
        Me.Controls.Add(Me.PasswordLabel)
        Me.Controls.Add(Me.UserNameLabel)
        Me.Controls.Add(Me.PasswordBox)
        Me.Controls.Add(Me.UserNameBox)
        Me.Controls.Add(Me.DirectoryServerNameBox)
        Me.Controls.Add(Me.SpecifyUserOption)
        Me.Controls.Add(Me.UseLoggedOnUserOption)
        Me.Controls.Add(Me.ConnectOptionLabel)
        Me.Controls.Add(Me.DirectoryServerNameLabel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DirectoryServerSettings"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Directory Server Settings"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents DirectoryServerNameLabel As System.Windows.Forms.Label
    Friend WithEvents ConnectOptionLabel As System.Windows.Forms.Label
    Friend WithEvents UseLoggedOnUserOption As System.Windows.Forms.RadioButton
    Friend WithEvents SpecifyUserOption As System.Windows.Forms.RadioButton
    Friend WithEvents DirectoryServerNameBox As System.Windows.Forms.TextBox
    Friend WithEvents UserNameBox As System.Windows.Forms.TextBox
    Friend WithEvents PasswordBox As System.Windows.Forms.TextBox
    Friend WithEvents UserNameLabel As System.Windows.Forms.Label
    Friend WithEvents PasswordLabel As System.Windows.Forms.Label
    Friend WithEvents CredentialsGroup As System.Windows.Forms.GroupBox
    Friend WithEvents OkButton As System.Windows.Forms.Button
    Friend Shadows WithEvents CancelButton As System.Windows.Forms.Button
    Friend WithEvents DescriptionLabel As System.Windows.Forms.Label
    Friend WithEvents DirectoryGroup As System.Windows.Forms.GroupBox
    Friend WithEvents ExampleLabel As System.Windows.Forms.Label
End Class
