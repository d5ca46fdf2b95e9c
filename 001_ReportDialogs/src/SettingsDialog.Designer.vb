<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SettingsDialog

    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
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
    Friend WithEvents DescriptionPanel As System.Windows.Forms.Panel
    Friend WithEvents ContainerPanel As System.Windows.Forms.Panel
    Friend WithEvents SettingsTree As System.Windows.Forms.TreeView
    Friend WithEvents ContainerView As System.Windows.Forms.Panel
    Friend WithEvents LogoPictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents DescriptionLabel As System.Windows.Forms.Label
    Friend WithEvents ActionPanel As System.Windows.Forms.Panel
    Friend WithEvents ApplyButton As System.Windows.Forms.Button
    Friend Shadows WithEvents CancelButton As System.Windows.Forms.Button
    Friend WithEvents OkButton As System.Windows.Forms.Button
    Friend WithEvents ActionPanelGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents SeparatorGroupBox As System.Windows.Forms.GroupBox

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()

        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SettingsDialog))
        Dim treeNode As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("SQL Server Settings")
        Dim treeNode2 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Directory Server Settings")
        Dim treeNode3 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Email Settings")
        Dim treeNode4 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("IIS Log Files Directory")
        Dim treeNode5 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Audit Settings")
        Dim treeNode6 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Profile Manager")
        Me.DescriptionPanel = New System.Windows.Forms.Panel
        Me.SeparatorGroupBox = New System.Windows.Forms.GroupBox
        Me.LogoPictureBox = New System.Windows.Forms.PictureBox
        Me.DescriptionLabel = New System.Windows.Forms.Label
        Me.ContainerPanel = New System.Windows.Forms.Panel
        Me.SettingsTree = New System.Windows.Forms.TreeView
        Me.ContainerView = New System.Windows.Forms.Panel
        Me.ActionPanel = New System.Windows.Forms.Panel
        Me.ActionPanelGroupBox = New System.Windows.Forms.GroupBox
        Me.ApplyButton = New System.Windows.Forms.Button
        Me.CancelButton = New System.Windows.Forms.Button
        Me.OkButton = New System.Windows.Forms.Button
        Me.DescriptionPanel.SuspendLayout()
        CType(Me.LogoPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContainerPanel.SuspendLayout()
        Me.ActionPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'DescriptionPanel
        '
        Me.DescriptionPanel.BackColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.DescriptionPanel.Controls.Add(Me.SeparatorGroupBox)
        Me.DescriptionPanel.Controls.Add(Me.LogoPictureBox)
        Me.DescriptionPanel.Controls.Add(Me.DescriptionLabel)
        Me.DescriptionPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.DescriptionPanel.Location = New System.Drawing.Point(0, 0)
        Me.DescriptionPanel.Name = "DescriptionPanel"
        Me.DescriptionPanel.Size = New System.Drawing.Size(685, 53)
        Me.DescriptionPanel.TabIndex = 0
        '
        'SeparatorGroupBox
        '
        Me.SeparatorGroupBox.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.SeparatorGroupBox.Location = New System.Drawing.Point(0, 50)
        Me.SeparatorGroupBox.Name = "GroupBox1"
        Me.SeparatorGroupBox.Size = New System.Drawing.Size(685, 3)
        Me.SeparatorGroupBox.TabIndex = 2
        Me.SeparatorGroupBox.TabStop = False
        '
        'LogoPictureBox
        '
        Me.LogoPictureBox.BackColor = System.Drawing.Color.Transparent
        Me.LogoPictureBox.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.LogoPictureBox.Location = New System.Drawing.Point(10, 9)
        Me.LogoPictureBox.Name = "PictureBox1"
        Me.LogoPictureBox.Size = New System.Drawing.Size(32, 32)
        Me.LogoPictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.LogoPictureBox.TabIndex = 58
        Me.LogoPictureBox.TabStop = False
        '
        'DescriptionLabel
        '
        Me.DescriptionLabel.AutoSize = True
        Me.DescriptionLabel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DescriptionLabel.Location = New System.Drawing.Point(43, 19)
        Me.DescriptionLabel.Name = "lblARKSPSettingsDescription"
        Me.DescriptionLabel.Size = New System.Drawing.Size(296, 13)
        Me.DescriptionLabel.TabIndex = 1
        Me.DescriptionLabel.Text = "Configure the following settings to generate ARKSP reports." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'ContainerPanel
        '
        Me.ContainerPanel.Controls.Add(Me.SettingsTree)
        Me.ContainerPanel.Controls.Add(Me.ContainerView)
        Me.ContainerPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ContainerPanel.Location = New System.Drawing.Point(0, 53)
        Me.ContainerPanel.Name = "ContainerPanel"
        Me.ContainerPanel.Size = New System.Drawing.Size(685, 376)
        Me.ContainerPanel.TabIndex = 0
        '
        'SettingsTree
        '
        Me.SettingsTree.BackColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.SettingsTree.Dock = System.Windows.Forms.DockStyle.Left
        Me.SettingsTree.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SettingsTree.HideSelection = False
        Me.SettingsTree.Indent = 20
        Me.SettingsTree.ItemHeight = 25
        Me.SettingsTree.Location = New System.Drawing.Point(0, 0)
        Me.SettingsTree.Name = "SettingsTree"
        treeNode.Name = "viewSQLServerSettings"
        treeNode.Text = "SQL Server Settings"
        treeNode2.Name = "viewDirectoryServerSettings"
        treeNode2.Text = "Directory Server Settings"
        treeNode3.Name = "viewEmailSettings"
        treeNode3.Text = "Email Settings"
        treeNode4.Name = "viewIISLogFileDirectory"
        treeNode4.Text = "IIS Log Files Directory"
        treeNode5.Name = "viewAuditManager"
        treeNode5.Text = "Audit Settings"
        treeNode6.Name = "viewProfileManager"
        treeNode6.Text = "Profile Manager"
        Me.SettingsTree.Nodes.AddRange(New System.Windows.Forms.TreeNode() {treeNode, treeNode2, treeNode3, treeNode4, treeNode5, treeNode6})
        Me.SettingsTree.ShowLines = False
        Me.SettingsTree.ShowPlusMinus = False
        Me.SettingsTree.ShowRootLines = False
        Me.SettingsTree.Size = New System.Drawing.Size(158, 376)
        Me.SettingsTree.TabIndex = 3
        '
        'ContainerView
        '
        Me.ContainerView.Location = New System.Drawing.Point(161, 0)
        Me.ContainerView.Name = "containerView"
        Me.ContainerView.Size = New System.Drawing.Size(524, 373)
        Me.ContainerView.TabIndex = 4
        '
        'ActionPanel
        '
        Me.ActionPanel.Controls.Add(Me.ActionPanelGroupBox)
        Me.ActionPanel.Controls.Add(Me.ApplyButton)
        Me.ActionPanel.Controls.Add(Me.CancelButton)
        Me.ActionPanel.Controls.Add(Me.OkButton)
        Me.ActionPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ActionPanel.Location = New System.Drawing.Point(0, 429)
        Me.ActionPanel.Name = "ActionPanel"
        Me.ActionPanel.Size = New System.Drawing.Size(685, 39)
        Me.ActionPanel.TabIndex = 0
        '
        'ActionPanelGroupBox
        '
        Me.ActionPanelGroupBox.Dock = System.Windows.Forms.DockStyle.Top
        Me.ActionPanelGroupBox.Location = New System.Drawing.Point(0, 0)
        Me.ActionPanelGroupBox.Name = "ActionPanelGBox"
        Me.ActionPanelGroupBox.Size = New System.Drawing.Size(685, 3)
        Me.ActionPanelGroupBox.TabIndex = 0
        Me.ActionPanelGroupBox.TabStop = False
        '
        'ApplyButton
        '
        Me.ApplyButton.Enabled = False
        Me.ApplyButton.Location = New System.Drawing.Point(598, 9)
        Me.ApplyButton.Name = "cmdApply"
        Me.ApplyButton.Size = New System.Drawing.Size(75, 23)
        Me.ApplyButton.TabIndex = 7
        Me.ApplyButton.Text = "&Apply"
        Me.ApplyButton.UseVisualStyleBackColor = True
        '
        'CancelButton
        '
        Me.CancelButton.Location = New System.Drawing.Point(517, 9)
        Me.CancelButton.Name = "cmdCancel"
        Me.CancelButton.Size = New System.Drawing.Size(75, 23)
        Me.CancelButton.TabIndex = 6
        Me.CancelButton.Text = "&Cancel"
        Me.CancelButton.UseVisualStyleBackColor = True
        '
        'OkButton
        '
        Me.OkButton.Location = New System.Drawing.Point(436, 9)
        Me.OkButton.Name = "cmdOK"
        Me.OkButton.Size = New System.Drawing.Size(75, 23)
        Me.OkButton.TabIndex = 5
        Me.OkButton.Text = "&OK"
        Me.OkButton.UseVisualStyleBackColor = True
        '
        'SettingsDialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(685, 468)
        Me.Controls.Add(Me.ContainerPanel)
        Me.Controls.Add(Me.ActionPanel)
        Me.Controls.Add(Me.DescriptionPanel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.IsMdiContainer = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ARKSPSettingsDialog"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "ARKSP Settings "
        Me.DescriptionPanel.ResumeLayout(False)
        Me.DescriptionPanel.PerformLayout()
        CType(Me.LogoPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContainerPanel.ResumeLayout(False)
        Me.ActionPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
