<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SqlServerSettingsPage
    Inherits Pelvera.Office.Application.UI.FormView

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing Then
                If (Not components Is Nothing) Then
                    components.Dispose()
                End If
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer. 
    'Do not modify it using the code editor.
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SqlServerSettingsPage))
        Me.AuthenticationGroup = New System.Windows.Forms.GroupBox
        Me.ServerNameLabel = New System.Windows.Forms.Label
        Me.ServerExampleLabel = New System.Windows.Forms.Label
        Me.ServerNameTextBox = New System.Windows.Forms.TextBox
        Me.UserNameLabel = New System.Windows.Forms.Label
        Me.WindowsAuthRadio = New System.Windows.Forms.RadioButton
        Me.SqlAuthRadio = New System.Windows.Forms.RadioButton
        Me.PasswordLabel = New System.Windows.Forms.Label
        Me.PasswordTextBox = New System.Windows.Forms.TextBox
        Me.HeaderLabel = New System.Windows.Forms.Label
        Me.AuthModeLabel = New System.Windows.Forms.Label
        Me.ProfilesComboBox = New System.Windows.Forms.ComboBox
        Me.SuspendLayout()
        '
        'GroupBox5
        '
        Me.AuthenticationGroup.BackColor = System.Drawing.Color.Transparent
        Me.AuthenticationGroup.Location = New System.Drawing.Point(16, 68)
        Me.AuthenticationGroup.Name = "GroupBox5"
        Me.AuthenticationGroup.Size = New System.Drawing.Size(490, 3)
        Me.AuthenticationGroup.TabIndex = 1
        Me.AuthenticationGroup.TabStop = False
        '
        'lblSQLServerName
        '
        Me.ServerNameLabel.AutoSize = True
        Me.ServerNameLabel.Location = New System.Drawing.Point(14, 79)
        Me.ServerNameLabel.Name = "lblSQLServerName"
        Me.ServerNameLabel.Size = New System.Drawing.Size(65, 13)
        Me.ServerNameLabel.TabIndex = 2
        Me.ServerNameLabel.Text = "SQ&L Server:"
        '
        'lblSQLServerExample
        '
        Me.ServerExampleLabel.AutoSize = True
        Me.ServerExampleLabel.Location = New System.Drawing.Point(89, 104)
        Me.ServerExampleLabel.Name = "lblSQLServerExample"
        Me.ServerExampleLabel.Size = New System.Drawing.Size(279, 13)
        Me.ServerExampleLabel.TabIndex = 4
        Me.ServerExampleLabel.Text = "example: RD60, LOCALHOST\SQLExpress, .\SQLExpress"
        '
        'txtSQLServerName
        '
        Me.ServerNameTextBox.Location = New System.Drawing.Point(91, 79)
        Me.ServerNameTextBox.Name = "txtSQLServerName"
        Me.ServerNameTextBox.Size = New System.Drawing.Size(293, 21)
        Me.ServerNameTextBox.TabIndex = 3
        '
        'lblSQLUserName
        '
        Me.UserNameLabel.AutoSize = True
        Me.UserNameLabel.Location = New System.Drawing.Point(156, 185)
        Me.UserNameLabel.Name = "lblSQLUserName"
        Me.UserNameLabel.Size = New System.Drawing.Size(62, 13)
        Me.UserNameLabel.TabIndex = 8
        Me.UserNameLabel.Text = "&User name:"
        '
        'optWindowsAuthentication
        '
        Me.WindowsAuthRadio.AutoSize = True
        Me.WindowsAuthRadio.Checked = True
        Me.WindowsAuthRadio.Location = New System.Drawing.Point(131, 135)
        Me.WindowsAuthRadio.Name = "optWindowsAuthentication"
        Me.WindowsAuthRadio.Size = New System.Drawing.Size(294, 17)
        Me.WindowsAuthRadio.TabIndex = 6
        Me.WindowsAuthRadio.TabStop = True
        Me.WindowsAuthRadio.Text = "&Windows Authentication (uses currently logged on user)"
        Me.WindowsAuthRadio.UseVisualStyleBackColor = True
        '
        'optSQLAuthentication
        '
        Me.SqlAuthRadio.AutoSize = True
        Me.SqlAuthRadio.Location = New System.Drawing.Point(131, 158)
        Me.SqlAuthRadio.Name = "optSQLAuthentication"
        Me.SqlAuthRadio.Size = New System.Drawing.Size(152, 17)
        Me.SqlAuthRadio.TabIndex = 7
        Me.SqlAuthRadio.Text = "S&QL Server Authentication"
        Me.SqlAuthRadio.UseVisualStyleBackColor = True
        '
        'lblSQLPassword
        '
        Me.PasswordLabel.AutoSize = True
        Me.PasswordLabel.Location = New System.Drawing.Point(156, 212)
        Me.PasswordLabel.Name = "lblSQLPassword"
        Me.PasswordLabel.Size = New System.Drawing.Size(57, 13)
        Me.PasswordLabel.TabIndex = 10
        Me.PasswordLabel.Text = "&Password:"
        '
        'txtSQLPassword
        '
        Me.PasswordTextBox.Location = New System.Drawing.Point(224, 212)
        Me.PasswordTextBox.Name = "txtSQLPassword"
        Me.PasswordTextBox.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.PasswordTextBox.Size = New System.Drawing.Size(209, 21)
        Me.PasswordTextBox.TabIndex = 11
        '
        'Label3
        '
        Me.HeaderLabel.BackColor = System.Drawing.Color.Transparent
        Me.HeaderLabel.Location = New System.Drawing.Point(12, 6)
        Me.HeaderLabel.Name = "Label3"
        Me.HeaderLabel.Size = New System.Drawing.Size(497, 57)
        Me.HeaderLabel.TabIndex = 0
        Me.HeaderLabel.Text = resources.GetString("Label3.Text")
        Me.HeaderLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label1
        '
        Me.AuthModeLabel.AutoSize = True
        Me.AuthModeLabel.Location = New System.Drawing.Point(14, 135)
        Me.AuthModeLabel.Name = "Label1"
        Me.AuthModeLabel.Size = New System.Drawing.Size(110, 13)
        Me.AuthModeLabel.TabIndex = 5
        Me.AuthModeLabel.Text = "Authentication mode:"
        '
        'cmbProfiles
        '
        Me.ProfilesComboBox.FormattingEnabled = True
        Me.ProfilesComboBox.Location = New System.Drawing.Point(224, 185)
        Me.ProfilesComboBox.Name = "cmbProfiles"
        Me.ProfilesComboBox.Size = New System.Drawing.Size(209, 21)
        Me.ProfilesComboBox.TabIndex = 9
        '
        'SQLServerSettingsView
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.ProfilesComboBox)
        Me.Controls.Add(Me.AuthModeLabel)
        Me.Controls.Add(Me.UserNameLabel)
        Me.Controls.Add(Me.WindowsAuthRadio)
        Me.Controls.Add(Me.AuthenticationGroup)
        Me.Controls.Add(Me.SqlAuthRadio)
        Me.Controls.Add(Me.PasswordLabel)
        Me.Controls.Add(Me.ServerNameLabel)
        Me.Controls.Add(Me.ServerExampleLabel)
        Me.Controls.Add(Me.PasswordTextBox)
        Me.Controls.Add(Me.ServerNameTextBox)
        Me.Controls.Add(Me.HeaderLabel)
        Me.Name = "SQLServerSettingsView"
        Me.Size = New System.Drawing.Size(524, 270)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents AuthenticationGroup As System.Windows.Forms.GroupBox
    Friend WithEvents ServerNameLabel As System.Windows.Forms.Label
    Friend WithEvents ServerExampleLabel As System.Windows.Forms.Label
    Friend WithEvents ServerNameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents UserNameLabel As System.Windows.Forms.Label
    Friend WithEvents WindowsAuthRadio As System.Windows.Forms.RadioButton
    Friend WithEvents SqlAuthRadio As System.Windows.Forms.RadioButton
    Friend WithEvents PasswordLabel As System.Windows.Forms.Label
    Friend WithEvents PasswordTextBox As System.Windows.Forms.TextBox
    Friend WithEvents HeaderLabel As System.Windows.Forms.Label
    Friend WithEvents AuthModeLabel As System.Windows.Forms.Label
    Friend WithEvents ProfilesComboBox As System.Windows.Forms.ComboBox
End Class
