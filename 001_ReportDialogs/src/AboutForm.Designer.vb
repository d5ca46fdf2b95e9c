<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AboutForm
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer


    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AboutForm))
        Me.ProductLabel = New System.Windows.Forms.Label
        Me.Separator1 = New System.Windows.Forms.GroupBox
        Me.CmdButtonsPanel = New System.Windows.Forms.Panel
        Me.StartButton = New System.Windows.Forms.Button
        Me.ActivateButton = New System.Windows.Forms.Button
        Me.CloseButton = New System.Windows.Forms.Button
        Me.Separator2 = New System.Windows.Forms.GroupBox
        Me.UpgradeButton = New System.Windows.Forms.Button
        Me.ImagePanel = New System.Windows.Forms.Panel
        Me.LogoPictureBox = New System.Windows.Forms.PictureBox
        Me.LicensePanel = New System.Windows.Forms.Panel
        Me.LicenseTextBox = New System.Windows.Forms.RichTextBox
        Me.CopyRightPanel = New System.Windows.Forms.Panel
        Me.CopyRightLabel = New System.Windows.Forms.Label
        Me.LicenseAgreementPanel = New System.Windows.Forms.Panel
        Me.LicenseButton = New System.Windows.Forms.Button
        Me.FolderPanel = New System.Windows.Forms.Panel
        Me.ProgramFolderLabel = New System.Windows.Forms.Label
        Me.ApplicationDataLabel = New System.Windows.Forms.Label
        Me.ProgramDataTextBox = New System.Windows.Forms.TextBox
        Me.ProgramFilesTextBox = New System.Windows.Forms.TextBox
        Me.CmdButtonsPanel.SuspendLayout()
        Me.ImagePanel.SuspendLayout()
        CType(Me.LogoPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.LicensePanel.SuspendLayout()
        Me.CopyRightPanel.SuspendLayout()
        Me.LicenseAgreementPanel.SuspendLayout()
        Me.FolderPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'ProductLabel
        '
        Me.ProductLabel.Dock = System.Windows.Forms.DockStyle.Top
        Me.ProductLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ProductLabel.Location = New System.Drawing.Point(0, 0)
        Me.ProductLabel.Name = "LblProduct"
        Me.ProductLabel.Size = New System.Drawing.Size(473, 44)
        Me.ProductLabel.TabIndex = 1
        Me.ProductLabel.Text = "Admin Report Kit for SharePoint 2007 (ARKSP)" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        Me.ProductLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Separator1
        '
        Me.Separator1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Separator1.Location = New System.Drawing.Point(0, 44)
        Me.Separator1.Name = "Sep1"
        Me.Separator1.Size = New System.Drawing.Size(473, 3)
        Me.Separator1.TabIndex = 2
        Me.Separator1.TabStop = False
        '
        'CmdButtonsPanel
        '
        Me.CmdButtonsPanel.Controls.Add(Me.StartButton)
        Me.CmdButtonsPanel.Controls.Add(Me.ActivateButton)
        Me.CmdButtonsPanel.Controls.Add(Me.CloseButton)
        Me.CmdButtonsPanel.Controls.Add(Me.Separator2)
        Me.CmdButtonsPanel.Controls.Add(Me.UpgradeButton)
        Me.CmdButtonsPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.CmdButtonsPanel.Location = New System.Drawing.Point(0, 282)
        Me.CmdButtonsPanel.Name = "PanCmdButtons"
        Me.CmdButtonsPanel.Size = New System.Drawing.Size(473, 34)
        Me.CmdButtonsPanel.TabIndex = 5
        '
        'StartButton
        '
        Me.StartButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.StartButton.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.StartButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.StartButton.Location = New System.Drawing.Point(391, 7)
        Me.StartButton.Name = "cmdStart"
        Me.StartButton.Size = New System.Drawing.Size(75, 23)
        Me.StartButton.TabIndex = 1
        Me.StartButton.Text = "&Start"
        '
        'ActivateButton
        '
        Me.ActivateButton.Location = New System.Drawing.Point(79, 8)
        Me.ActivateButton.Name = "CmdRegister"
        Me.ActivateButton.Size = New System.Drawing.Size(75, 23)
        Me.ActivateButton.TabIndex = 2
        Me.ActivateButton.Tag = "http://www.pelvera.example"
        Me.ActivateButton.Text = "&Activate..."
        '
        'CloseButton
        '
        Me.CloseButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CloseButton.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.CloseButton.Location = New System.Drawing.Point(391, 8)
        Me.CloseButton.Name = "CmdClose"
        Me.CloseButton.Size = New System.Drawing.Size(75, 23)
        Me.CloseButton.TabIndex = 3
        Me.CloseButton.Text = "&Close"
        '
        'Separator2
        '
        Me.Separator2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Separator2.Location = New System.Drawing.Point(0, 0)
        Me.Separator2.Name = "Sep2"
        Me.Separator2.Size = New System.Drawing.Size(473, 3)
        Me.Separator2.TabIndex = 0
        Me.Separator2.TabStop = False
        '
        'UpgradeButton
        '
        Me.UpgradeButton.Location = New System.Drawing.Point(2, 8)
        Me.UpgradeButton.Name = "CmdUpgrade"
        Me.UpgradeButton.Size = New System.Drawing.Size(75, 23)
        Me.UpgradeButton.TabIndex = 3
        Me.UpgradeButton.Tag = "http://www.pelvera.example"
        Me.UpgradeButton.Text = "&Upgrade..."
        '
        'ImagePanel
        '
        Me.ImagePanel.Controls.Add(Me.LogoPictureBox)
        Me.ImagePanel.Dock = System.Windows.Forms.DockStyle.Left
        Me.ImagePanel.Location = New System.Drawing.Point(3, 3)
        Me.ImagePanel.Name = "PanImg"
        Me.ImagePanel.Size = New System.Drawing.Size(70, 181)
        Me.ImagePanel.TabIndex = 8
        '
        'LogoPictureBox
        '
        Me.LogoPictureBox.BackColor = System.Drawing.Color.Transparent
        Me.LogoPictureBox.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.LogoPictureBox.Location = New System.Drawing.Point(4, 2)
        Me.LogoPictureBox.Name = "PictureBox1"
        Me.LogoPictureBox.Size = New System.Drawing.Size(60, 60)
        Me.LogoPictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.LogoPictureBox.TabIndex = 0
        Me.LogoPictureBox.TabStop = False
        '
        'LicensePanel
        '
        Me.LicensePanel.Controls.Add(Me.ImagePanel)
        Me.LicensePanel.Controls.Add(Me.LicenseTextBox)
        Me.LicensePanel.Controls.Add(Me.CopyRightPanel)
        Me.LicensePanel.Controls.Add(Me.LicenseAgreementPanel)
        Me.LicensePanel.Location = New System.Drawing.Point(3, 99)
        Me.LicensePanel.Name = "PanLicense"
        Me.LicensePanel.Padding = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.LicensePanel.Size = New System.Drawing.Size(470, 184)
        Me.LicensePanel.TabIndex = 6
        '
        'LicenseTextBox
        '
        Me.LicenseTextBox.BackColor = System.Drawing.SystemColors.Control
        Me.LicenseTextBox.Location = New System.Drawing.Point(79, 49)
        Me.LicenseTextBox.Name = "txtLicense"
        Me.LicenseTextBox.ReadOnly = True
        Me.LicenseTextBox.Size = New System.Drawing.Size(385, 100)
        Me.LicenseTextBox.TabIndex = 3
        Me.LicenseTextBox.Text = ""
        '
        'CopyRightPanel
        '
        Me.CopyRightPanel.Controls.Add(Me.CopyRightLabel)
        Me.CopyRightPanel.Location = New System.Drawing.Point(74, 6)
        Me.CopyRightPanel.Name = "PanCopyRight"
        Me.CopyRightPanel.Size = New System.Drawing.Size(381, 37)
        Me.CopyRightPanel.TabIndex = 0
        '
        'CopyRightLabel
        '
        Me.CopyRightLabel.Location = New System.Drawing.Point(5, 3)
        Me.CopyRightLabel.Name = "LblCopyRight"
        Me.CopyRightLabel.Size = New System.Drawing.Size(385, 37)
        Me.CopyRightLabel.TabIndex = 0
        Me.CopyRightLabel.Text = "Copyright © 2004-2010  Pelvera Software Systems. All rights reserved."
        '
        'LicenseAgreementPanel
        '
        Me.LicenseAgreementPanel.Controls.Add(Me.LicenseButton)
        Me.LicenseAgreementPanel.Location = New System.Drawing.Point(82, 150)
        Me.LicenseAgreementPanel.Name = "PanLicenseAgreement"
        Me.LicenseAgreementPanel.Size = New System.Drawing.Size(385, 31)
        Me.LicenseAgreementPanel.TabIndex = 2
        '
        'LicenseButton
        '
        Me.LicenseButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LicenseButton.Location = New System.Drawing.Point(260, 4)
        Me.LicenseButton.Name = "CmdLicence"
        Me.LicenseButton.Size = New System.Drawing.Size(124, 23)
        Me.LicenseButton.TabIndex = 0
        Me.LicenseButton.Text = "&License Agreement..."
        '
        'FolderPanel
        '
        Me.FolderPanel.Controls.Add(Me.ProgramFolderLabel)
        Me.FolderPanel.Controls.Add(Me.ApplicationDataLabel)
        Me.FolderPanel.Controls.Add(Me.ProgramDataTextBox)
        Me.FolderPanel.Controls.Add(Me.ProgramFilesTextBox)
        Me.FolderPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.FolderPanel.Location = New System.Drawing.Point(0, 47)
        Me.FolderPanel.Name = "Panel1"
        Me.FolderPanel.Size = New System.Drawing.Size(473, 53)
        Me.FolderPanel.TabIndex = 9
        '
        'ProgramFolderLabel
        '
        Me.ProgramFolderLabel.AutoSize = True
        Me.ProgramFolderLabel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ProgramFolderLabel.Location = New System.Drawing.Point(4, 8)
        Me.ProgramFolderLabel.Name = "Label1"
        Me.ProgramFolderLabel.Size = New System.Drawing.Size(97, 13)
        Me.ProgramFolderLabel.TabIndex = 26
        Me.ProgramFolderLabel.Text = "Program Folder:"
        '
        'ApplicationDataLabel
        '
        Me.ApplicationDataLabel.AutoSize = True
        Me.ApplicationDataLabel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ApplicationDataLabel.Location = New System.Drawing.Point(4, 28)
        Me.ApplicationDataLabel.Name = "Label2"
        Me.ApplicationDataLabel.Size = New System.Drawing.Size(103, 13)
        Me.ApplicationDataLabel.TabIndex = 25
        Me.ApplicationDataLabel.Text = "Application Data:"
        '
        'ProgramDataTextBox
        '
        Me.ProgramDataTextBox.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ProgramDataTextBox.Location = New System.Drawing.Point(113, 28)
        Me.ProgramDataTextBox.Name = "ProgramDataTextBox"
        Me.ProgramDataTextBox.ReadOnly = True
        Me.ProgramDataTextBox.Size = New System.Drawing.Size(336, 13)
        Me.ProgramDataTextBox.TabIndex = 3
        '
        'ProgramFilesTextBox
        '
        Me.ProgramFilesTextBox.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ProgramFilesTextBox.Location = New System.Drawing.Point(113, 9)
        Me.ProgramFilesTextBox.Name = "ProgramFilesTextBox"
        Me.ProgramFilesTextBox.ReadOnly = True
        Me.ProgramFilesTextBox.Size = New System.Drawing.Size(342, 13)
        Me.ProgramFilesTextBox.TabIndex = 2
        '
        'AboutForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(473, 316)
        Me.Controls.Add(Me.FolderPanel)
        Me.Controls.Add(Me.LicensePanel)
        Me.Controls.Add(Me.CmdButtonsPanel)
        Me.Controls.Add(Me.Separator1)
        Me.Controls.Add(Me.ProductLabel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "About"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "About ARKSP"
        Me.CmdButtonsPanel.ResumeLayout(False)
        Me.ImagePanel.ResumeLayout(False)
        Me.ImagePanel.PerformLayout()
        CType(Me.LogoPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.LicensePanel.ResumeLayout(False)
        Me.CopyRightPanel.ResumeLayout(False)
        Me.LicenseAgreementPanel.ResumeLayout(False)
        Me.FolderPanel.ResumeLayout(False)
        Me.FolderPanel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ProductLabel As System.Windows.Forms.Label
    Friend WithEvents Separator1 As System.Windows.Forms.GroupBox
    Friend WithEvents CmdButtonsPanel As System.Windows.Forms.Panel
    Friend WithEvents ActivateButton As System.Windows.Forms.Button
    Friend WithEvents CloseButton As System.Windows.Forms.Button
    Friend WithEvents Separator2 As System.Windows.Forms.GroupBox
    Friend WithEvents UpgradeButton As System.Windows.Forms.Button
    Friend WithEvents LicensePanel As System.Windows.Forms.Panel
    Friend WithEvents LicenseTextBox As System.Windows.Forms.RichTextBox
    Friend WithEvents CopyRightPanel As System.Windows.Forms.Panel
    Friend WithEvents CopyRightLabel As System.Windows.Forms.Label
    Friend WithEvents LicenseAgreementPanel As System.Windows.Forms.Panel
    Friend WithEvents LicenseButton As System.Windows.Forms.Button
    Friend WithEvents ImagePanel As System.Windows.Forms.Panel
    Friend WithEvents LogoPictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents StartButton As System.Windows.Forms.Button
    Friend WithEvents FolderPanel As System.Windows.Forms.Panel
    Friend WithEvents ProgramDataTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ProgramFilesTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ApplicationDataLabel As System.Windows.Forms.Label
    Friend WithEvents ProgramFolderLabel As System.Windows.Forms.Label
End Class
