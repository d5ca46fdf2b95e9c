<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DirectoryServerSettingsView
    Inherits Pelvera.Office.Application.UI.FormView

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DirectoryServerSettingsView))
        Me.DirServerExampleLabel = New System.Windows.Forms.Label
        Me.DescriptionLabel = New System.Windows.Forms.Label
        Me.DirectoryServerNameTextBox = New System.Windows.Forms.TextBox
        Me.DirectoryServerNameLabel = New System.Windows.Forms.Label
        Me.ConnectOptionGroupBox = New System.Windows.Forms.GroupBox
        Me.ConnectOptionLabel = New System.Windows.Forms.Label
        Me.CurrentUserOption = New System.Windows.Forms.RadioButton
        Me.SpecificUserOption = New System.Windows.Forms.RadioButton
        Me.UserNameTextBox = New System.Windows.Forms.TextBox
        Me.PasswordTextBox = New System.Windows.Forms.TextBox
        Me.UserNameLabel = New System.Windows.Forms.Label
        Me.PasswordLabel = New System.Windows.Forms.Label
        Me.ProfilesComboBox = New System.Windows.Forms.ComboBox
        Me.SuspendLayout()
        '
        'DirServerExampleLabel
        '
        Me.DirServerExampleLabel.AutoSize = True
        Me.DirServerExampleLabel.Location = New System.Drawing.Point(102, 101)
        Me.DirServerExampleLabel.Name = "lblDirServerExample"
        Me.DirServerExampleLabel.Size = New System.Drawing.Size(347, 13)
        Me.DirServerExampleLabel.TabIndex = 4
        Me.DirServerExampleLabel.Text = "Global Catalog Server name where Active Directory information resides"
        '
        'DescriptionLabel
        '
        Me.DescriptionLabel.BackColor = System.Drawing.Color.Transparent
        Me.DescriptionLabel.Location = New System.Drawing.Point(12, 11)
        Me.DescriptionLabel.Name = "lblDesc"
        Me.DescriptionLabel.Size = New System.Drawing.Size(497, 40)
        Me.DescriptionLabel.TabIndex = 0
        Me.DescriptionLabel.Text = resources.GetString("lblDesc.Text")
        Me.DescriptionLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'DirectoryServerNameTextBox
        '
        Me.DirectoryServerNameTextBox.Location = New System.Drawing.Point(105, 75)
        Me.DirectoryServerNameTextBox.Name = "txtDirectoryServerName"
        Me.DirectoryServerNameTextBox.Size = New System.Drawing.Size(297, 21)
        Me.DirectoryServerNameTextBox.TabIndex = 3
        '
        'DirectoryServerNameLabel
        '
        Me.DirectoryServerNameLabel.AutoSize = True
        Me.DirectoryServerNameLabel.Location = New System.Drawing.Point(12, 75)
        Me.DirectoryServerNameLabel.Name = "lblDirectoryServerName"
        Me.DirectoryServerNameLabel.Size = New System.Drawing.Size(90, 13)
        Me.DirectoryServerNameLabel.TabIndex = 2
        Me.DirectoryServerNameLabel.Text = "Directory &Server:"
        '
        'ConnectOptionGroupBox
        '
        Me.ConnectOptionGroupBox.BackColor = System.Drawing.Color.Transparent
        Me.ConnectOptionGroupBox.Location = New System.Drawing.Point(15, 59)
        Me.ConnectOptionGroupBox.Name = "GroupBox3"
        Me.ConnectOptionGroupBox.Size = New System.Drawing.Size(494, 3)
        Me.ConnectOptionGroupBox.TabIndex = 1
        Me.ConnectOptionGroupBox.TabStop = False
        '
        'ConnectOptionLabel
        '
        Me.ConnectOptionLabel.AutoSize = True
        Me.ConnectOptionLabel.Location = New System.Drawing.Point(12, 135)
        Me.ConnectOptionLabel.Name = "lblConnectOption"
        Me.ConnectOptionLabel.Size = New System.Drawing.Size(82, 13)
        Me.ConnectOptionLabel.TabIndex = 5
        Me.ConnectOptionLabel.Text = "Connect usin&g: "
        '
        'CurrentUserOption
        '
        Me.CurrentUserOption.AutoSize = True
        Me.CurrentUserOption.Checked = True
        Me.CurrentUserOption.Location = New System.Drawing.Point(101, 135)
        Me.CurrentUserOption.Name = "optConnectOptionCLOU"
        Me.CurrentUserOption.Size = New System.Drawing.Size(163, 17)
        Me.CurrentUserOption.TabIndex = 6
        Me.CurrentUserOption.TabStop = True
        Me.CurrentUserOption.Text = "Use currently &logged on user"
        Me.CurrentUserOption.UseVisualStyleBackColor = True
        '
        'SpecificUserOption
        '
        Me.SpecificUserOption.AutoSize = True
        Me.SpecificUserOption.Location = New System.Drawing.Point(101, 158)
        Me.SpecificUserOption.Name = "optConnectOptionSU"
        Me.SpecificUserOption.Size = New System.Drawing.Size(125, 17)
        Me.SpecificUserOption.TabIndex = 7
        Me.SpecificUserOption.Text = "Spec&ify user account"
        Me.SpecificUserOption.UseVisualStyleBackColor = True
        '
        'UserNameTextBox
        '
        Me.UserNameTextBox.Location = New System.Drawing.Point(22, 233)
        Me.UserNameTextBox.Name = "txtUserName"
        Me.UserNameTextBox.Size = New System.Drawing.Size(72, 21)
        Me.UserNameTextBox.TabIndex = 9
        Me.UserNameTextBox.Visible = False
        '
        'PasswordTextBox
        '
        Me.PasswordTextBox.Location = New System.Drawing.Point(194, 211)
        Me.PasswordTextBox.Name = "txtPassword"
        Me.PasswordTextBox.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.PasswordTextBox.Size = New System.Drawing.Size(208, 21)
        Me.PasswordTextBox.TabIndex = 11
        '
        'UserNameLabel
        '
        Me.UserNameLabel.AutoSize = True
        Me.UserNameLabel.Location = New System.Drawing.Point(124, 184)
        Me.UserNameLabel.Name = "lblUsername"
        Me.UserNameLabel.Size = New System.Drawing.Size(62, 13)
        Me.UserNameLabel.TabIndex = 8
        Me.UserNameLabel.Text = "&User name:"
        '
        'PasswordLabel
        '
        Me.PasswordLabel.AutoSize = True
        Me.PasswordLabel.Location = New System.Drawing.Point(124, 211)
        Me.PasswordLabel.Name = "lblPassword"
        Me.PasswordLabel.Size = New System.Drawing.Size(57, 13)
        Me.PasswordLabel.TabIndex = 10
        Me.PasswordLabel.Text = "Pass&word:"
        '
        'ProfilesComboBox
        '
        Me.ProfilesComboBox.FormattingEnabled = True
        Me.ProfilesComboBox.Location = New System.Drawing.Point(194, 184)
        Me.ProfilesComboBox.Name = "cmbProfiles"
        Me.ProfilesComboBox.Size = New System.Drawing.Size(208, 21)
        Me.ProfilesComboBox.TabIndex = 13
        '
        'DirectoryServerSettingsView
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.ProfilesComboBox)
        Me.Controls.Add(Me.ConnectOptionGroupBox)
        Me.Controls.Add(Me.DirServerExampleLabel)
        Me.Controls.Add(Me.DescriptionLabel)
        Me.Controls.Add(Me.PasswordLabel)
        Me.Controls.Add(Me.UserNameLabel)
        Me.Controls.Add(Me.PasswordTextBox)
        Me.Controls.Add(Me.UserNameTextBox)
        Me.Controls.Add(Me.DirectoryServerNameTextBox)
        Me.Controls.Add(Me.SpecificUserOption)
        Me.Controls.Add(Me.CurrentUserOption)
        Me.Controls.Add(Me.ConnectOptionLabel)
        Me.Controls.Add(Me.DirectoryServerNameLabel)
        Me.Name = "DirectoryServerSettignsView"
        Me.Size = New System.Drawing.Size(524, 259)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents DirServerExampleLabel As System.Windows.Forms.Label
    Friend WithEvents DescriptionLabel As System.Windows.Forms.Label
    Friend WithEvents DirectoryServerNameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents DirectoryServerNameLabel As System.Windows.Forms.Label
    Friend WithEvents ConnectOptionGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents ConnectOptionLabel As System.Windows.Forms.Label
    Friend WithEvents CurrentUserOption As System.Windows.Forms.RadioButton
    Friend WithEvents SpecificUserOption As System.Windows.Forms.RadioButton
    Friend WithEvents UserNameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents PasswordTextBox As System.Windows.Forms.TextBox
    Friend WithEvents UserNameLabel As System.Windows.Forms.Label
    Friend WithEvents PasswordLabel As System.Windows.Forms.Label
    Friend WithEvents ProfilesComboBox As System.Windows.Forms.ComboBox
End Class
