<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RunAsForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(RunAsForm))
        Me.BannerLabel = New System.Windows.Forms.Label
        Me.UserNameLabel = New System.Windows.Forms.Label
        Me.SharePointPasswordLabel = New System.Windows.Forms.Label
        Me.SharePointUserNameBox = New System.Windows.Forms.TextBox
        Me.SharePointPasswordBox = New System.Windows.Forms.TextBox
        Me.OkButton = New System.Windows.Forms.Button
        Me.TaskNameLabel = New System.Windows.Forms.Label
        Me.CancelButton = New System.Windows.Forms.Button
        Me.TopSeparator = New System.Windows.Forms.GroupBox
        Me.SqlCredentialLabel = New System.Windows.Forms.Label
        Me.SqlUserNameBox = New System.Windows.Forms.TextBox
        Me.SqlPasswordBox = New System.Windows.Forms.TextBox
        Me.WindowsAuthRadio = New System.Windows.Forms.RadioButton
        Me.SqlUserNameLabel = New System.Windows.Forms.Label
        Me.SqlPasswordLabel = New System.Windows.Forms.Label
        Me.BottomSeparator = New System.Windows.Forms.GroupBox
        Me.SharePointCredentialLabel = New System.Windows.Forms.Label
        Me.EmptyLabel = New System.Windows.Forms.Label
        Me.SqlAuthRadio = New System.Windows.Forms.RadioButton
        Me.SqlServerNameLabel = New System.Windows.Forms.Label
        Me.SqlServerNameBox = New System.Windows.Forms.TextBox
        Me.AuthenticationModeLabel = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'BannerLabel
        '
        Me.BannerLabel.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.BannerLabel.Dock = System.Windows.Forms.DockStyle.Top
        Me.BannerLabel.Location = New System.Drawing.Point(0, 0)
        Me.BannerLabel.Name = "lblBanner"
        Me.BannerLabel.Size = New System.Drawing.Size(431, 41)
        Me.BannerLabel.TabIndex = 0
        Me.BannerLabel.Text = " Specify the user credential to run the selected task and the SQL authentication m" & _
            "ode, " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & " user context to connect to the SQL Server used by ARKSP. " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        Me.BannerLabel.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'UserNameLabel
        '
        Me.UserNameLabel.AutoSize = True
        Me.UserNameLabel.Location = New System.Drawing.Point(25, 99)
        Me.UserNameLabel.Name = "lblSPUserName"
        Me.UserNameLabel.Size = New System.Drawing.Size(63, 13)
        Me.UserNameLabel.TabIndex = 3
        Me.UserNameLabel.Text = "User Name:"
        '
        'SharePointPasswordLabel
        '
        Me.SharePointPasswordLabel.AutoSize = True
        Me.SharePointPasswordLabel.Location = New System.Drawing.Point(25, 122)
        Me.SharePointPasswordLabel.Name = "lblSPPassword"
        Me.SharePointPasswordLabel.Size = New System.Drawing.Size(56, 13)
        Me.SharePointPasswordLabel.TabIndex = 5
        Me.SharePointPasswordLabel.Text = "Password:"
        '
        'SharePointUserNameBox
        '
        Me.SharePointUserNameBox.Location = New System.Drawing.Point(102, 99)
        Me.SharePointUserNameBox.Name = "txtSPUserName"
        Me.SharePointUserNameBox.Size = New System.Drawing.Size(272, 20)
        Me.SharePointUserNameBox.TabIndex = 4
        '
        'SharePointPasswordBox
        '
        Me.SharePointPasswordBox.Location = New System.Drawing.Point(102, 122)
        Me.SharePointPasswordBox.Name = "txtSPPassword"
        Me.SharePointPasswordBox.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.SharePointPasswordBox.Size = New System.Drawing.Size(272, 20)
        Me.SharePointPasswordBox.TabIndex = 6
        '
        'OkButton
        '
        Me.OkButton.Location = New System.Drawing.Point(262, 315)
        Me.OkButton.Name = "cmdOK"
        Me.OkButton.Size = New System.Drawing.Size(75, 23)
        Me.OkButton.TabIndex = 16
        Me.OkButton.Text = "&OK"
        Me.OkButton.UseVisualStyleBackColor = True
        '
        'TaskNameLabel
        '
        Me.TaskNameLabel.AutoSize = True
        Me.TaskNameLabel.Location = New System.Drawing.Point(25, 70)
        Me.TaskNameLabel.Name = "lblTaskName"
        Me.TaskNameLabel.Size = New System.Drawing.Size(68, 13)
        Me.TaskNameLabel.TabIndex = 2
        Me.TaskNameLabel.Text = "Task Name: "
        '
        'CancelButton
        '
        Me.CancelButton.Location = New System.Drawing.Point(350, 315)
        Me.CancelButton.Name = "cmdCancel"
        Me.CancelButton.Size = New System.Drawing.Size(75, 23)
        Me.CancelButton.TabIndex = 17
        Me.CancelButton.Text = "&Cancel"
        Me.CancelButton.UseVisualStyleBackColor = True
        '
        'TopSeparator
        '
        Me.TopSeparator.BackColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.TopSeparator.Location = New System.Drawing.Point(-8, 33)
        Me.TopSeparator.Name = "GroupBox1"
        Me.TopSeparator.Size = New System.Drawing.Size(447, 8)
        Me.TopSeparator.TabIndex = 8
        Me.TopSeparator.TabStop = False
        '
        'SqlCredentialLabel
        '
        Me.SqlCredentialLabel.AutoSize = True
        Me.SqlCredentialLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SqlCredentialLabel.Location = New System.Drawing.Point(2, 154)
        Me.SqlCredentialLabel.Name = "Label1"
        Me.SqlCredentialLabel.Size = New System.Drawing.Size(132, 13)
        Me.SqlCredentialLabel.TabIndex = 9
        Me.SqlCredentialLabel.Text = "SQL Server credential"
        '
        'SqlUserNameBox
        '
        Me.SqlUserNameBox.Location = New System.Drawing.Point(222, 253)
        Me.SqlUserNameBox.Name = "txtSQLUserName"
        Me.SqlUserNameBox.Size = New System.Drawing.Size(203, 20)
        Me.SqlUserNameBox.TabIndex = 13
        '
        'SqlPasswordBox
        '
        Me.SqlPasswordBox.Location = New System.Drawing.Point(222, 279)
        Me.SqlPasswordBox.Name = "txtSQLPassword"
        Me.SqlPasswordBox.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.SqlPasswordBox.Size = New System.Drawing.Size(203, 20)
        Me.SqlPasswordBox.TabIndex = 15
        '
        'WindowsAuthRadio
        '
        Me.WindowsAuthRadio.AutoSize = True
        Me.WindowsAuthRadio.Checked = True
        Me.WindowsAuthRadio.Location = New System.Drawing.Point(138, 205)
        Me.WindowsAuthRadio.Name = "optWindowsAuthentication"
        Me.WindowsAuthRadio.Size = New System.Drawing.Size(287, 17)
        Me.WindowsAuthRadio.TabIndex = 10
        Me.WindowsAuthRadio.TabStop = True
        Me.WindowsAuthRadio.Text = "&Windows Authentication (uses currently logged on user)"
        Me.WindowsAuthRadio.UseVisualStyleBackColor = True
        '
        'SqlUserNameLabel
        '
        Me.SqlUserNameLabel.AutoSize = True
        Me.SqlUserNameLabel.Location = New System.Drawing.Point(156, 253)
        Me.SqlUserNameLabel.Name = "lblSQLUserName"
        Me.SqlUserNameLabel.Size = New System.Drawing.Size(63, 13)
        Me.SqlUserNameLabel.TabIndex = 12
        Me.SqlUserNameLabel.Text = "User Name:"
        '
        'SqlPasswordLabel
        '
        Me.SqlPasswordLabel.AutoSize = True
        Me.SqlPasswordLabel.Location = New System.Drawing.Point(156, 279)
        Me.SqlPasswordLabel.Name = "lblSQLPassword"
        Me.SqlPasswordLabel.Size = New System.Drawing.Size(56, 13)
        Me.SqlPasswordLabel.TabIndex = 14
        Me.SqlPasswordLabel.Text = "Password:"
        '
        'BottomSeparator
        '
        Me.BottomSeparator.Location = New System.Drawing.Point(-8, 301)
        Me.BottomSeparator.Name = "GroupBox2"
        Me.BottomSeparator.Size = New System.Drawing.Size(466, 8)
        Me.BottomSeparator.TabIndex = 20
        Me.BottomSeparator.TabStop = False
        '
        'SharePointCredentialLabel
        '
        Me.SharePointCredentialLabel.AutoSize = True
        Me.SharePointCredentialLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SharePointCredentialLabel.Location = New System.Drawing.Point(2, 48)
        Me.SharePointCredentialLabel.Name = "Label4"
        Me.SharePointCredentialLabel.Size = New System.Drawing.Size(129, 13)
        Me.SharePointCredentialLabel.TabIndex = 1
        Me.SharePointCredentialLabel.Text = "SharePoint credential"
        '
        'EmptyLabel
        '
        Me.EmptyLabel.AutoSize = True
        Me.EmptyLabel.Location = New System.Drawing.Point(16, 174)
        Me.EmptyLabel.Name = "Label2"
        Me.EmptyLabel.Size = New System.Drawing.Size(0, 13)
        Me.EmptyLabel.TabIndex = 22
        '
        'SqlAuthRadio
        '
        Me.SqlAuthRadio.AutoSize = True
        Me.SqlAuthRadio.Location = New System.Drawing.Point(138, 227)
        Me.SqlAuthRadio.Name = "optSQLAuthentication"
        Me.SqlAuthRadio.Size = New System.Drawing.Size(151, 17)
        Me.SqlAuthRadio.TabIndex = 11
        Me.SqlAuthRadio.Text = "S&QL Server Authentication"
        Me.SqlAuthRadio.UseVisualStyleBackColor = True
        '
        'SqlServerNameLabel
        '
        Me.SqlServerNameLabel.AutoSize = True
        Me.SqlServerNameLabel.Location = New System.Drawing.Point(25, 177)
        Me.SqlServerNameLabel.Name = "lblSQLServerName"
        Me.SqlServerNameLabel.Size = New System.Drawing.Size(65, 13)
        Me.SqlServerNameLabel.TabIndex = 7
        Me.SqlServerNameLabel.Text = "SQL Server:"
        '
        'SqlServerNameBox
        '
        Me.SqlServerNameBox.Location = New System.Drawing.Point(101, 177)
        Me.SqlServerNameBox.Name = "txtSQLServerName"
        Me.SqlServerNameBox.ReadOnly = True
        Me.SqlServerNameBox.Size = New System.Drawing.Size(273, 20)
        Me.SqlServerNameBox.TabIndex = 8
        Me.SqlServerNameBox.TabStop = False
        '
        'AuthenticationModeLabel
        '
        Me.AuthenticationModeLabel.AutoSize = True
        Me.AuthenticationModeLabel.Location = New System.Drawing.Point(25, 204)
        Me.AuthenticationModeLabel.Name = "lblAuthenticationMode"
        Me.AuthenticationModeLabel.Size = New System.Drawing.Size(107, 13)
        Me.AuthenticationModeLabel.TabIndex = 9
        Me.AuthenticationModeLabel.Text = "Authentication mode:"
        '
        'RunAsForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(431, 344)
        Me.Controls.Add(Me.AuthenticationModeLabel)
        Me.Controls.Add(Me.SqlServerNameBox)
        Me.Controls.Add(Me.SqlServerNameLabel)
        Me.Controls.Add(Me.SqlUserNameBox)
        Me.Controls.Add(Me.SqlPasswordBox)
        Me.Controls.Add(Me.SqlAuthRadio)
        Me.Controls.Add(Me.SqlPasswordLabel)
        Me.Controls.Add(Me.EmptyLabel)
        Me.Controls.Add(Me.SqlUserNameLabel)
        Me.Controls.Add(Me.SharePointCredentialLabel)
        Me.Controls.Add(Me.BottomSeparator)
        Me.Controls.Add(Me.WindowsAuthRadio)
        Me.Controls.Add(Me.SqlCredentialLabel)
        Me.Controls.Add(Me.TopSeparator)
        Me.Controls.Add(Me.CancelButton)
        Me.Controls.Add(Me.TaskNameLabel)
        Me.Controls.Add(Me.OkButton)
        Me.Controls.Add(Me.SharePointPasswordBox)
        Me.Controls.Add(Me.SharePointUserNameBox)
        Me.Controls.Add(Me.SharePointPasswordLabel)
        Me.Controls.Add(Me.UserNameLabel)
        Me.Controls.Add(Me.BannerLabel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "PRRunAs"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Run Now"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents BannerLabel As System.Windows.Forms.Label
    Friend WithEvents UserNameLabel As System.Windows.Forms.Label
    Friend WithEvents SharePointPasswordLabel As System.Windows.Forms.Label
    Friend WithEvents SharePointUserNameBox As System.Windows.Forms.TextBox
    Friend WithEvents SharePointPasswordBox As System.Windows.Forms.TextBox
    Friend WithEvents OkButton As System.Windows.Forms.Button
    Friend WithEvents TaskNameLabel As System.Windows.Forms.Label
    Friend WithEvents CancelButton As System.Windows.Forms.Button
    Friend WithEvents TopSeparator As System.Windows.Forms.GroupBox
    Friend WithEvents SqlCredentialLabel As System.Windows.Forms.Label
    Friend WithEvents SqlUserNameBox As System.Windows.Forms.TextBox
    Friend WithEvents SqlPasswordBox As System.Windows.Forms.TextBox
    Friend WithEvents WindowsAuthRadio As System.Windows.Forms.RadioButton
    Friend WithEvents SqlUserNameLabel As System.Windows.Forms.Label
    Friend WithEvents SqlPasswordLabel As System.Windows.Forms.Label
    Friend WithEvents BottomSeparator As System.Windows.Forms.GroupBox
    Friend WithEvents SharePointCredentialLabel As System.Windows.Forms.Label
    Friend WithEvents EmptyLabel As System.Windows.Forms.Label
    Friend WithEvents SqlAuthRadio As System.Windows.Forms.RadioButton
    Friend WithEvents SqlServerNameLabel As System.Windows.Forms.Label
    Friend WithEvents SqlServerNameBox As System.Windows.Forms.TextBox
    Friend WithEvents AuthenticationModeLabel As System.Windows.Forms.Label
End Class
