Imports Licensing.SetupHelpers

Namespace LicenseDialogs
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LicenseForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.LicenseInfoBox = New System.Windows.Forms.TextBox()
        Me.AgreementButton = New System.Windows.Forms.Button()
        Me.CopyrightLabel = New System.Windows.Forms.Label()
        Me.HeaderGroupBox = New System.Windows.Forms.GroupBox()
        Me.BannerLabel = New System.Windows.Forms.Label()
        Me.RegisterButton = New System.Windows.Forms.Button()
        Me.CloseButton = New System.Windows.Forms.Button()
        Me.ActionPanel = New System.Windows.Forms.Panel()
        Me.SeparatorGroupBox = New System.Windows.Forms.GroupBox()
        Me.UpgradeButton = New System.Windows.Forms.Button()
        Me.LogoPictureBox = New System.Windows.Forms.PictureBox()
        Me.LicenseInfoRichBox = New System.Windows.Forms.RichTextBox()
        Me.ProgramFilesLabel = New System.Windows.Forms.Label()
        Me.ProgramDataLabel = New System.Windows.Forms.Label()
        Me.ProgramFilesBox = New System.Windows.Forms.TextBox()
        Me.ProgramDataBox = New System.Windows.Forms.TextBox()
        Me.ChangeAppDataFolderButton = New System.Windows.Forms.Button()
        Me.AppDataFolderDialog = New System.Windows.Forms.FolderBrowserDialog()
        Me.AppDataToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.ActionPanel.SuspendLayout()
        CType(Me.LogoPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'LicenseInfoBox
        '
        Me.LicenseInfoBox.Location = New System.Drawing.Point(75, 130)
        Me.LicenseInfoBox.Multiline = True
        Me.LicenseInfoBox.Name = "txtLicenseInfo1"
        Me.LicenseInfoBox.ReadOnly = True
        Me.LicenseInfoBox.Size = New System.Drawing.Size(387, 113)
        Me.LicenseInfoBox.TabIndex = 8
        Me.LicenseInfoBox.TabStop = False
        '
        'AgreementButton
        '
        Me.AgreementButton.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.AgreementButton.Location = New System.Drawing.Point(322, 248)
        Me.AgreementButton.Name = "cmdLicenseAgreement"
        Me.AgreementButton.Size = New System.Drawing.Size(140, 23)
        Me.AgreementButton.TabIndex = 10
        Me.AgreementButton.Text = "I&nstall License Info File"
        '
        'CopyrightLabel
        '
        Me.CopyrightLabel.Location = New System.Drawing.Point(73, 96)
        Me.CopyrightLabel.Name = "lblCopyRight"
        Me.CopyrightLabel.Size = New System.Drawing.Size(397, 29)
        Me.CopyrightLabel.TabIndex = 7
        '
        'HeaderGroupBox
        '
        Me.HeaderGroupBox.Location = New System.Drawing.Point(-3, 46)
        Me.HeaderGroupBox.Name = "GroupBox1"
        Me.HeaderGroupBox.Size = New System.Drawing.Size(476, 3)
        Me.HeaderGroupBox.TabIndex = 2
        Me.HeaderGroupBox.TabStop = False
        Me.HeaderGroupBox.Text = "GroupBox1"
        '
        'BannerLabel
        '
        Me.BannerLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BannerLabel.Location = New System.Drawing.Point(1, 2)
        Me.BannerLabel.Name = "lblProductBanner"
        Me.BannerLabel.Size = New System.Drawing.Size(447, 44)
        Me.BannerLabel.TabIndex = 0
        '
        'RegisterButton
        '
        Me.RegisterButton.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.RegisterButton.Location = New System.Drawing.Point(84, 8)
        Me.RegisterButton.Name = "cmdRegister"
        Me.RegisterButton.Size = New System.Drawing.Size(75, 23)
        Me.RegisterButton.TabIndex = 2
        Me.RegisterButton.Tag = InfUserRnleg
        Me.RegisterButton.Text = "&Register"
        '
        'CloseButton
        '
        Me.CloseButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CloseButton.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.CloseButton.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CloseButton.Location = New System.Drawing.Point(389, 8)
        Me.CloseButton.Name = "cmdClose"
        Me.CloseButton.Size = New System.Drawing.Size(75, 23)
        Me.CloseButton.TabIndex = 3
        Me.CloseButton.Text = "Close"
        '
        'ActionPanel
        '
        Me.ActionPanel.Controls.Add(Me.RegisterButton)
        Me.ActionPanel.Controls.Add(Me.CloseButton)
        Me.ActionPanel.Controls.Add(Me.SeparatorGroupBox)
        Me.ActionPanel.Controls.Add(Me.UpgradeButton)
        Me.ActionPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ActionPanel.Location = New System.Drawing.Point(0, 274)
        Me.ActionPanel.Name = "ActionPanel"
        Me.ActionPanel.Size = New System.Drawing.Size(470, 36)
        Me.ActionPanel.TabIndex = 0
        '
        'SeparatorGroupBox
        '
        Me.SeparatorGroupBox.Dock = System.Windows.Forms.DockStyle.Top
        Me.SeparatorGroupBox.Location = New System.Drawing.Point(0, 0)
        Me.SeparatorGroupBox.Name = "Sep2"
        Me.SeparatorGroupBox.Size = New System.Drawing.Size(470, 3)
        Me.SeparatorGroupBox.TabIndex = 0
        Me.SeparatorGroupBox.TabStop = False
        Me.SeparatorGroupBox.Text = "GroupBox1"
        '
        'UpgradeButton
        '
        Me.UpgradeButton.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.UpgradeButton.Location = New System.Drawing.Point(5, 8)
        Me.UpgradeButton.Name = "cmdUpgrade"
        Me.UpgradeButton.Size = New System.Drawing.Size(75, 23)
        Me.UpgradeButton.TabIndex = 1
        Me.UpgradeButton.Tag = InfUserRnleg
        Me.UpgradeButton.Text = "Upgrade"
        '
        'LogoPictureBox
        '
        Me.LogoPictureBox.BackColor = System.Drawing.Color.Transparent
        Me.LogoPictureBox.Location = New System.Drawing.Point(5, 96)
        Me.LogoPictureBox.Name = "PictureBox1"
        Me.LogoPictureBox.Size = New System.Drawing.Size(62, 61)
        Me.LogoPictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.LogoPictureBox.TabIndex = 17
        Me.LogoPictureBox.TabStop = False
        '
        'LicenseInfoRichBox
        '
        Me.LicenseInfoRichBox.BackColor = System.Drawing.SystemColors.Control
        Me.LicenseInfoRichBox.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.LicenseInfoRichBox.Location = New System.Drawing.Point(79, 133)
        Me.LicenseInfoRichBox.Name = "txtLicenseInfo"
        Me.LicenseInfoRichBox.ReadOnly = True
        Me.LicenseInfoRichBox.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.Vertical
        Me.LicenseInfoRichBox.Size = New System.Drawing.Size(379, 106)
        Me.LicenseInfoRichBox.TabIndex = 9
        Me.LicenseInfoRichBox.Text = ""
        '
        'ProgramFilesLabel
        '
        Me.ProgramFilesLabel.AutoSize = True
        Me.ProgramFilesLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ProgramFilesLabel.Location = New System.Drawing.Point(2, 53)
        Me.ProgramFilesLabel.Name = "Label1"
        Me.ProgramFilesLabel.Size = New System.Drawing.Size(97, 13)
        Me.ProgramFilesLabel.TabIndex = 3
        Me.ProgramFilesLabel.Text = "Program Folder:"
        '
        'ProgramDataLabel
        '
        Me.ProgramDataLabel.AutoSize = True
        Me.ProgramDataLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ProgramDataLabel.Location = New System.Drawing.Point(2, 75)
        Me.ProgramDataLabel.Name = "Label2"
        Me.ProgramDataLabel.Size = New System.Drawing.Size(103, 13)
        Me.ProgramDataLabel.TabIndex = 5
        Me.ProgramDataLabel.Text = "Program Data:"
        '
        'ProgramFilesBox
        '
        Me.ProgramFilesBox.BackColor = System.Drawing.SystemColors.Control
        Me.ProgramFilesBox.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ProgramFilesBox.Location = New System.Drawing.Point(111, 52)
        Me.ProgramFilesBox.Name = "ProgramFilesBox"
        Me.ProgramFilesBox.ReadOnly = True
        Me.ProgramFilesBox.Size = New System.Drawing.Size(351, 14)
        Me.ProgramFilesBox.TabIndex = 4
        '
        'ProgramDataBox
        '
        Me.ProgramDataBox.BackColor = System.Drawing.SystemColors.Control
        Me.ProgramDataBox.Location = New System.Drawing.Point(111, 72)
        Me.ProgramDataBox.Name = "ProgramDataTextBox"
        Me.ProgramDataBox.ReadOnly = True
        Me.ProgramDataBox.Size = New System.Drawing.Size(272, 21)
        Me.ProgramDataBox.TabIndex = 6
        '
        'ChangeAppDataFolderButton
        '
        Me.ChangeAppDataFolderButton.Location = New System.Drawing.Point(389, 70)
        Me.ChangeAppDataFolderButton.Name = "cmdChangeAppDataFolder"
        Me.ChangeAppDataFolderButton.Size = New System.Drawing.Size(73, 23)
        Me.ChangeAppDataFolderButton.TabIndex = 7
        Me.ChangeAppDataFolderButton.Text = "Modify..."
        Me.ChangeAppDataFolderButton.UseVisualStyleBackColor = True
        '
        'AppDataToolTip
        '
        Me.AppDataToolTip.IsBalloon = True
        '
        'LicenseForm
        '
        Me.AcceptButton = Me.CloseButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.CloseButton
        Me.ClientSize = New System.Drawing.Size(470, 310)
        Me.Controls.Add(Me.ChangeAppDataFolderButton)
        Me.Controls.Add(Me.ProgramDataBox)
        Me.Controls.Add(Me.ProgramFilesBox)
        Me.Controls.Add(Me.ProgramDataLabel)
        Me.Controls.Add(Me.ProgramFilesLabel)
        Me.Controls.Add(Me.LicenseInfoRichBox)
        Me.Controls.Add(Me.LicenseInfoBox)
        Me.Controls.Add(Me.AgreementButton)
        Me.Controls.Add(Me.CopyrightLabel)
        Me.Controls.Add(Me.LogoPictureBox)
        Me.Controls.Add(Me.HeaderGroupBox)
        Me.Controls.Add(Me.BannerLabel)
        Me.Controls.Add(Me.ActionPanel)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "LicenseForm"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "LicenseForm"
        Me.ActionPanel.ResumeLayout(False)
        CType(Me.LogoPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents LicenseInfoBox As System.Windows.Forms.TextBox
    Friend WithEvents AgreementButton As System.Windows.Forms.Button
    Friend WithEvents CopyrightLabel As System.Windows.Forms.Label
    Friend WithEvents LogoPictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents HeaderGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents BannerLabel As System.Windows.Forms.Label
    Friend WithEvents RegisterButton As System.Windows.Forms.Button
    Friend WithEvents CloseButton As System.Windows.Forms.Button
    Friend WithEvents ActionPanel As System.Windows.Forms.Panel
    Friend WithEvents SeparatorGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents UpgradeButton As System.Windows.Forms.Button
    Friend WithEvents LicenseInfoRichBox As System.Windows.Forms.RichTextBox
    Friend WithEvents ProgramFilesLabel As System.Windows.Forms.Label
    Friend WithEvents ProgramDataLabel As System.Windows.Forms.Label
    Friend WithEvents ProgramFilesBox As System.Windows.Forms.TextBox
    Friend WithEvents ProgramDataBox As System.Windows.Forms.TextBox
    Friend WithEvents ChangeAppDataFolderButton As System.Windows.Forms.Button
    Friend WithEvents AppDataFolderDialog As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents AppDataToolTip As System.Windows.Forms.ToolTip
End Class
End Namespace
