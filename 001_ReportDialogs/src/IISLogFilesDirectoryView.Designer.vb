<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class IisLogFilesDirectoryView
    Inherits Pelvera.Office.Application.UI.FormView

    'UserControl overrides dispose to clean up the component list.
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
    Friend WithEvents PathGroup As System.Windows.Forms.GroupBox
    Friend WithEvents HeaderLabel As System.Windows.Forms.Label
    Friend WithEvents SettingsPanel As System.Windows.Forms.Panel
    Friend WithEvents DirectoriesLabel As System.Windows.Forms.Label
    Friend WithEvents GridRowsCountLabel As System.Windows.Forms.Label
    Friend WithEvents ServerNameLabel As System.Windows.Forms.Label
    Friend WithEvents ServerNameComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents RemoveButton As System.Windows.Forms.Button
    Friend WithEvents LogDirectoriesGrid As System.Windows.Forms.DataGridView
    Friend WithEvents PathTextBox As System.Windows.Forms.TextBox
    Friend WithEvents PathLabel As System.Windows.Forms.Label
    Friend WithEvents BrowseButton As System.Windows.Forms.Button
    Friend WithEvents AddButton As System.Windows.Forms.Button
    Friend WithEvents LogFolderBrowser As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents HintProvider As System.Windows.Forms.ToolTip

    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(IisLogFilesDirectoryView))
        Me.PathGroup = New System.Windows.Forms.GroupBox()
        Me.HeaderLabel = New System.Windows.Forms.Label()
        Me.SettingsPanel = New System.Windows.Forms.Panel()
        Me.DirectoriesLabel = New System.Windows.Forms.Label()
        Me.GridRowsCountLabel = New System.Windows.Forms.Label()
        Me.ServerNameLabel = New System.Windows.Forms.Label()
        Me.ServerNameComboBox = New System.Windows.Forms.ComboBox()
        Me.RemoveButton = New System.Windows.Forms.Button()
        Me.LogDirectoriesGrid = New System.Windows.Forms.DataGridView()
        Me.PathTextBox = New System.Windows.Forms.TextBox()
        Me.PathLabel = New System.Windows.Forms.Label()
        Me.BrowseButton = New System.Windows.Forms.Button()
        Me.AddButton = New System.Windows.Forms.Button()
        Me.LogFolderBrowser = New System.Windows.Forms.FolderBrowserDialog()
        Me.HintProvider = New System.Windows.Forms.ToolTip(Me.components)
        Me.SettingsPanel.SuspendLayout()
        CType(Me.LogDirectoriesGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PathGroup
        '
        Me.PathGroup.BackColor = System.Drawing.Color.Transparent
        Me.PathGroup.Location = New System.Drawing.Point(14, 45)
        Me.PathGroup.Name = "GroupBox1"
        Me.PathGroup.Size = New System.Drawing.Size(500, 3)
        Me.PathGroup.TabIndex = 1
        Me.PathGroup.TabStop = False
        '
        'HeaderLabel
        '
        Me.HeaderLabel.Location = New System.Drawing.Point(12, 11)
        Me.HeaderLabel.Name = "Label1"
        Me.HeaderLabel.Size = New System.Drawing.Size(499, 36)
        Me.HeaderLabel.TabIndex = 0
        Me.HeaderLabel.Text = "ARKSP uses IIS log files for generating a few reports. Specify the IIS Log Files " & _
            "Directory for each front-end web server in the  SharePoint farm to run such repor" & _
            "ts."
        '
        'SettingsPanel
        '
        Me.SettingsPanel.AutoScroll = True
        Me.SettingsPanel.Controls.Add(Me.DirectoriesLabel)
        Me.SettingsPanel.Controls.Add(Me.GridRowsCountLabel)
        Me.SettingsPanel.Controls.Add(Me.ServerNameLabel)
        Me.SettingsPanel.Controls.Add(Me.ServerNameComboBox)
        Me.SettingsPanel.Controls.Add(Me.RemoveButton)
        Me.SettingsPanel.Controls.Add(Me.LogDirectoriesGrid)
        Me.SettingsPanel.Controls.Add(Me.PathTextBox)
        Me.SettingsPanel.Controls.Add(Me.PathLabel)
        Me.SettingsPanel.Controls.Add(Me.BrowseButton)
        Me.SettingsPanel.Controls.Add(Me.AddButton)
        Me.SettingsPanel.Location = New System.Drawing.Point(13, 50)
        Me.SettingsPanel.Name = "Panel2"
        Me.SettingsPanel.Size = New System.Drawing.Size(498, 228)
        Me.SettingsPanel.TabIndex = 2
        '
        'DirectoriesLabel
        '
        Me.DirectoriesLabel.AutoSize = True
        Me.DirectoriesLabel.Location = New System.Drawing.Point(1, 68)
        Me.DirectoriesLabel.Name = "Label2"
        Me.DirectoriesLabel.Size = New System.Drawing.Size(135, 13)
        Me.DirectoriesLabel.TabIndex = 9
        Me.DirectoriesLabel.Text = "Log directories configured:"
        '
        'GridRowsCountLabel
        '
        Me.GridRowsCountLabel.AutoSize = True
        Me.GridRowsCountLabel.Location = New System.Drawing.Point(3, 185)
        Me.GridRowsCountLabel.Name = "lblGridRowsCount"
        Me.GridRowsCountLabel.Size = New System.Drawing.Size(0, 13)
        Me.GridRowsCountLabel.TabIndex = 16
        '
        'ServerNameLabel
        '
        Me.ServerNameLabel.AutoSize = True
        Me.ServerNameLabel.Location = New System.Drawing.Point(1, 11)
        Me.ServerNameLabel.Name = "lblServerNames"
        Me.ServerNameLabel.Size = New System.Drawing.Size(119, 13)
        Me.ServerNameLabel.TabIndex = 3
        Me.ServerNameLabel.Text = "Front-end &Web Server:"
        '
        'ServerNameComboBox
        '
        Me.ServerNameComboBox.FormattingEnabled = True
        Me.ServerNameComboBox.Location = New System.Drawing.Point(123, 8)
        Me.ServerNameComboBox.Name = "cmbServerNames"
        Me.ServerNameComboBox.Size = New System.Drawing.Size(301, 21)
        Me.ServerNameComboBox.TabIndex = 4
        '
        'RemoveButton
        '
        Me.RemoveButton.BackgroundImage = CType(resources.GetObject("cmdRemove.BackgroundImage"), System.Drawing.Image)
        Me.RemoveButton.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.RemoveButton.Location = New System.Drawing.Point(463, 197)
        Me.RemoveButton.Name = "cmdRemove"
        Me.RemoveButton.Size = New System.Drawing.Size(24, 24)
        Me.RemoveButton.TabIndex = 11
        Me.HintProvider.SetToolTip(Me.RemoveButton, "Remove IIS log directory")
        Me.RemoveButton.UseVisualStyleBackColor = True
        '
        'LogDirectoriesGrid
        '
        Me.LogDirectoriesGrid.AllowUserToAddRows = False
        Me.LogDirectoriesGrid.AllowUserToDeleteRows = False
        Me.LogDirectoriesGrid.AllowUserToResizeRows = False
        Me.LogDirectoriesGrid.BackgroundColor = System.Drawing.SystemColors.Window
        Me.LogDirectoriesGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.LogDirectoriesGrid.Location = New System.Drawing.Point(4, 84)
        Me.LogDirectoriesGrid.MultiSelect = False
        Me.LogDirectoriesGrid.Name = "IISLogFilesPathGrid"
        Me.LogDirectoriesGrid.ReadOnly = True
        Me.LogDirectoriesGrid.RowHeadersVisible = False
        Me.LogDirectoriesGrid.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.LogDirectoriesGrid.Size = New System.Drawing.Size(453, 136)
        Me.LogDirectoriesGrid.TabIndex = 10
        '
        'PathTextBox
        '
        Me.PathTextBox.Location = New System.Drawing.Point(123, 35)
        Me.PathTextBox.Name = "txtIISLogFilesPath"
        Me.PathTextBox.Size = New System.Drawing.Size(301, 21)
        Me.PathTextBox.TabIndex = 6
        '
        'PathLabel
        '
        Me.PathLabel.AutoSize = True
        Me.PathLabel.Location = New System.Drawing.Point(1, 38)
        Me.PathLabel.Name = "lblIISLogFilesPath"
        Me.PathLabel.Size = New System.Drawing.Size(88, 13)
        Me.PathLabel.TabIndex = 5
        Me.PathLabel.Text = "IIS log &directory:"
        '
        'BrowseButton
        '
        Me.BrowseButton.Location = New System.Drawing.Point(430, 34)
        Me.BrowseButton.Name = "cmdBrowse"
        Me.BrowseButton.Size = New System.Drawing.Size(27, 24)
        Me.BrowseButton.TabIndex = 7
        Me.BrowseButton.Text = "..."
        Me.HintProvider.SetToolTip(Me.BrowseButton, "Browse IIS log directory")
        Me.BrowseButton.UseVisualStyleBackColor = True
        '
        'AddButton
        '
        Me.AddButton.BackgroundImage = CType(resources.GetObject("cmdAdd.BackgroundImage"), System.Drawing.Image)
        Me.AddButton.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.AddButton.Location = New System.Drawing.Point(463, 34)
        Me.AddButton.Name = "cmdAdd"
        Me.AddButton.Size = New System.Drawing.Size(24, 24)
        Me.AddButton.TabIndex = 8
        Me.HintProvider.SetToolTip(Me.AddButton, "Add IIS log directory")
        Me.AddButton.UseVisualStyleBackColor = True
        '
        'LogFolderBrowser
        '
        Me.LogFolderBrowser.ShowNewFolderButton = False
        '
        'IisLogFilesDirectoryView
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.PathGroup)
        Me.Controls.Add(Me.HeaderLabel)
        Me.Controls.Add(Me.SettingsPanel)
        Me.Name = "IISLogFilesDirectoryView"
        Me.Size = New System.Drawing.Size(524, 313)
        Me.SettingsPanel.ResumeLayout(False)
        Me.SettingsPanel.PerformLayout()
        CType(Me.LogDirectoriesGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
End Class
