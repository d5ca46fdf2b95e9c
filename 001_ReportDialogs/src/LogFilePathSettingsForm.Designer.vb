<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LogFilePathSettingsForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(LogFilePathSettingsForm))
        Me.IisLogFilesPathBox = New System.Windows.Forms.TextBox
        Me.BrowseButton = New System.Windows.Forms.Button
        Me.AddButton = New System.Windows.Forms.Button
        Me.DescriptionPanel = New System.Windows.Forms.Panel
        Me.DescriptionLabel = New System.Windows.Forms.Label
        Me.SeparatorTopGroupBox = New System.Windows.Forms.GroupBox
        Me.LogPathsGrid = New System.Windows.Forms.DataGridView
        Me.IisLogDirectoryLabel = New System.Windows.Forms.Label
        Me.GridPanel = New System.Windows.Forms.Panel
        Me.ServersCountLabel = New System.Windows.Forms.Label
        Me.GridRowsCountLabel = New System.Windows.Forms.Label
        Me.ServerNamesLabel = New System.Windows.Forms.Label
        Me.ServerNamesCombo = New System.Windows.Forms.ComboBox
        Me.RemoveButton = New System.Windows.Forms.Button
        Me.CancelButton = New System.Windows.Forms.Button
        Me.OkButton = New System.Windows.Forms.Button
        Me.SeparatorBottomGroupBox = New System.Windows.Forms.GroupBox
        Me.LogFolderDialog = New System.Windows.Forms.FolderBrowserDialog
        Me.DescriptionPanel.SuspendLayout()
        CType(Me.LogPathsGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GridPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'IisLogFilesPathBox
        '
        Me.IisLogFilesPathBox.Location = New System.Drawing.Point(119, 35)
        Me.IisLogFilesPathBox.Name = "txtIISLogFilesPath"
        Me.IisLogFilesPathBox.Size = New System.Drawing.Size(232, 20)
        Me.IisLogFilesPathBox.TabIndex = 5
        '
        'BrowseButton
        '
        Me.BrowseButton.Location = New System.Drawing.Point(359, 34)
        Me.BrowseButton.Name = "cmdBrowse"
        Me.BrowseButton.Size = New System.Drawing.Size(26, 23)
        Me.BrowseButton.TabIndex = 6
        Me.BrowseButton.Text = "..."
        Me.BrowseButton.UseVisualStyleBackColor = True
        '
        'AddButton
        '
        Me.AddButton.Location = New System.Drawing.Point(388, 34)
        Me.AddButton.Name = "cmdAdd"
        Me.AddButton.Size = New System.Drawing.Size(62, 23)
        Me.AddButton.TabIndex = 7
        Me.AddButton.Text = "&Add"
        Me.AddButton.UseVisualStyleBackColor = True
        '
        'DescriptionPanel
        '
        Me.DescriptionPanel.Controls.Add(Me.DescriptionLabel)
        Me.DescriptionPanel.Controls.Add(Me.SeparatorTopGroupBox)
        Me.DescriptionPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.DescriptionPanel.Location = New System.Drawing.Point(0, 0)
        Me.DescriptionPanel.Name = "DescriptionPanel"
        Me.DescriptionPanel.Size = New System.Drawing.Size(459, 64)
        Me.DescriptionPanel.TabIndex = 2
        '
        'DescriptionLabel
        '
        Me.DescriptionLabel.Location = New System.Drawing.Point(3, 3)
        Me.DescriptionLabel.Name = "Label1"
        Me.DescriptionLabel.Size = New System.Drawing.Size(453, 58)
        Me.DescriptionLabel.TabIndex = 0
        Me.DescriptionLabel.Text = resources.GetString("Label1.Text")
        '
        'SeparatorTopGroupBox
        '
        Me.SeparatorTopGroupBox.Location = New System.Drawing.Point(-4, 61)
        Me.SeparatorTopGroupBox.Name = "GroupBox1"
        Me.SeparatorTopGroupBox.Size = New System.Drawing.Size(480, 3)
        Me.SeparatorTopGroupBox.TabIndex = 1
        Me.SeparatorTopGroupBox.TabStop = False
        '
        'LogPathsGrid
        '
        Me.LogPathsGrid.AllowUserToAddRows = False
        Me.LogPathsGrid.AllowUserToDeleteRows = False
        Me.LogPathsGrid.AllowUserToResizeRows = False
        Me.LogPathsGrid.BackgroundColor = System.Drawing.SystemColors.Control
        Me.LogPathsGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.LogPathsGrid.Location = New System.Drawing.Point(10, 84)
        Me.LogPathsGrid.MultiSelect = False
        Me.LogPathsGrid.Name = "IISLogFilesPathGrid"
        Me.LogPathsGrid.ReadOnly = True
        Me.LogPathsGrid.RowHeadersVisible = False
        Me.LogPathsGrid.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.LogPathsGrid.Size = New System.Drawing.Size(440, 102)
        Me.LogPathsGrid.TabIndex = 9
        '
        'IisLogDirectoryLabel
        '
        Me.IisLogDirectoryLabel.AutoSize = True
        Me.IisLogDirectoryLabel.Location = New System.Drawing.Point(34, 38)
        Me.IisLogDirectoryLabel.Name = "lblIISLogFilesPath"
        Me.IisLogDirectoryLabel.Size = New System.Drawing.Size(83, 13)
        Me.IisLogDirectoryLabel.TabIndex = 4
        Me.IisLogDirectoryLabel.Text = "IIS log directory:"
        '
        'GridPanel
        '
        Me.GridPanel.Controls.Add(Me.ServersCountLabel)
        Me.GridPanel.Controls.Add(Me.GridRowsCountLabel)
        Me.GridPanel.Controls.Add(Me.ServerNamesLabel)
        Me.GridPanel.Controls.Add(Me.ServerNamesCombo)
        Me.GridPanel.Controls.Add(Me.RemoveButton)
        Me.GridPanel.Controls.Add(Me.LogPathsGrid)
        Me.GridPanel.Controls.Add(Me.IisLogFilesPathBox)
        Me.GridPanel.Controls.Add(Me.IisLogDirectoryLabel)
        Me.GridPanel.Controls.Add(Me.BrowseButton)
        Me.GridPanel.Controls.Add(Me.AddButton)
        Me.GridPanel.Location = New System.Drawing.Point(0, 65)
        Me.GridPanel.Name = "Panel2"
        Me.GridPanel.Size = New System.Drawing.Size(459, 219)
        Me.GridPanel.TabIndex = 9
        '
        'ServersCountLabel
        '
        Me.ServersCountLabel.AutoSize = True
        Me.ServersCountLabel.Location = New System.Drawing.Point(3, 68)
        Me.ServersCountLabel.Name = "Label2"
        Me.ServersCountLabel.Size = New System.Drawing.Size(132, 13)
        Me.ServersCountLabel.TabIndex = 8
        Me.ServersCountLabel.Text = "Log directories configured:"
        '
        'GridRowsCountLabel
        '
        Me.GridRowsCountLabel.AutoSize = True
        Me.GridRowsCountLabel.Location = New System.Drawing.Point(3, 185)
        Me.GridRowsCountLabel.Name = "lblGridRowsCount"
        Me.GridRowsCountLabel.Size = New System.Drawing.Size(0, 13)
        Me.GridRowsCountLabel.TabIndex = 16
        '
        'ServerNamesLabel
        '
        Me.ServerNamesLabel.AutoSize = True
        Me.ServerNamesLabel.Location = New System.Drawing.Point(3, 12)
        Me.ServerNamesLabel.Name = "lblServerNames"
        Me.ServerNamesLabel.Size = New System.Drawing.Size(115, 13)
        Me.ServerNamesLabel.TabIndex = 2
        Me.ServerNamesLabel.Text = "Front-end Web Server:"
        '
        'ServerNamesCombo
        '
        Me.ServerNamesCombo.FormattingEnabled = True
        Me.ServerNamesCombo.Location = New System.Drawing.Point(119, 8)
        Me.ServerNamesCombo.Name = "cmbServerNames"
        Me.ServerNamesCombo.Size = New System.Drawing.Size(232, 21)
        Me.ServerNamesCombo.TabIndex = 3
        '
        'RemoveButton
        '
        Me.RemoveButton.Location = New System.Drawing.Point(388, 192)
        Me.RemoveButton.Name = "cmdRemove"
        Me.RemoveButton.Size = New System.Drawing.Size(62, 23)
        Me.RemoveButton.TabIndex = 10
        Me.RemoveButton.Text = "&Remove"
        Me.RemoveButton.UseVisualStyleBackColor = True
        '
        'CancelButton
        '
        Me.CancelButton.Location = New System.Drawing.Point(388, 290)
        Me.CancelButton.Name = "cmdCancel"
        Me.CancelButton.Size = New System.Drawing.Size(62, 23)
        Me.CancelButton.TabIndex = 13
        Me.CancelButton.Text = "&Cancel"
        Me.CancelButton.UseVisualStyleBackColor = True
        '
        'OkButton
        '
        Me.OkButton.Location = New System.Drawing.Point(323, 290)
        Me.OkButton.Name = "cmdOK"
        Me.OkButton.Size = New System.Drawing.Size(62, 23)
        Me.OkButton.TabIndex = 12
        Me.OkButton.Text = "&OK"
        Me.OkButton.UseVisualStyleBackColor = True
        '
        'SeparatorBottomGroupBox
        '
        Me.SeparatorBottomGroupBox.Location = New System.Drawing.Point(6, 285)
        Me.SeparatorBottomGroupBox.Name = "GroupBox2"
        Me.SeparatorBottomGroupBox.Size = New System.Drawing.Size(480, 3)
        Me.SeparatorBottomGroupBox.TabIndex = 11
        Me.SeparatorBottomGroupBox.TabStop = False
        '
        'LogFolderDialog
        '
        Me.LogFolderDialog.Description = "Select a folder path where IIS log file resides."
        Me.LogFolderDialog.ShowNewFolderButton = False
        '
        'LogFilePathSettingsForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(459, 320)
        Me.Controls.Add(Me.GridPanel)
        Me.Controls.Add(Me.DescriptionPanel)
        Me.Controls.Add(Me.OkButton)
        Me.Controls.Add(Me.CancelButton)
        Me.Controls.Add(Me.SeparatorBottomGroupBox)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "IISLogFilePathSettings"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "IIS Log Files Directory"
        Me.DescriptionPanel.ResumeLayout(False)
        CType(Me.LogPathsGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GridPanel.ResumeLayout(False)
        Me.GridPanel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents IisLogFilesPathBox As System.Windows.Forms.TextBox
    Friend WithEvents BrowseButton As System.Windows.Forms.Button
    Friend WithEvents AddButton As System.Windows.Forms.Button
    Friend WithEvents DescriptionPanel As System.Windows.Forms.Panel
    Friend WithEvents DescriptionLabel As System.Windows.Forms.Label
    Friend WithEvents SeparatorTopGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents LogPathsGrid As System.Windows.Forms.DataGridView
    Friend WithEvents IisLogDirectoryLabel As System.Windows.Forms.Label
    Friend WithEvents GridPanel As System.Windows.Forms.Panel
    Friend WithEvents SeparatorBottomGroupBox As System.Windows.Forms.GroupBox
    Friend Shadows WithEvents CancelButton As System.Windows.Forms.Button
    Friend WithEvents OkButton As System.Windows.Forms.Button
    Friend WithEvents RemoveButton As System.Windows.Forms.Button
    Friend WithEvents ServerNamesCombo As System.Windows.Forms.ComboBox
    Friend WithEvents ServerNamesLabel As System.Windows.Forms.Label
    Friend WithEvents LogFolderDialog As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents GridRowsCountLabel As System.Windows.Forms.Label
    Friend WithEvents ServersCountLabel As System.Windows.Forms.Label
End Class
