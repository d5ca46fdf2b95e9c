<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TaskActivityViewerForm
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
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TaskActivityViewerForm))
        DataGridViewCellStyle3 = New System.Windows.Forms.DataGridViewCellStyle
        DataGridViewCellStyle4 = New System.Windows.Forms.DataGridViewCellStyle
        Me.TopPanel = New System.Windows.Forms.Panel
        Me.DescriptionLabel = New System.Windows.Forms.Label
        Me.PageIcon = New System.Windows.Forms.PictureBox
        Me.Banner = New System.Windows.Forms.PictureBox
        Me.HeaderSeparator = New System.Windows.Forms.GroupBox
        Me.StatusInfoPanel = New System.Windows.Forms.Panel
        Me.ElapsedTimeBox = New System.Windows.Forms.TextBox
        Me.ElapsedTimeLabel = New System.Windows.Forms.Label
        Me.EndTimeBox = New System.Windows.Forms.TextBox
        Me.EndTimeLabel = New System.Windows.Forms.Label
        Me.StartTimeBox = New System.Windows.Forms.TextBox
        Me.TaskNameBox = New System.Windows.Forms.TextBox
        Me.StartTimeLabel = New System.Windows.Forms.Label
        Me.TaskNameLabel = New System.Windows.Forms.Label
        Me.FooterSeparator = New System.Windows.Forms.GroupBox
        Me.UpButton = New System.Windows.Forms.Button
        Me.DownButton = New System.Windows.Forms.Button
        Me.CloseButton = New System.Windows.Forms.Button
        Me.MainTabControl = New System.Windows.Forms.TabControl
        Me.FilesTabPage = New System.Windows.Forms.TabPage
        Me.ReportGrid = New System.Windows.Forms.DataGridView
        Me.SettingsTabPage = New System.Windows.Forms.TabPage
        Me.SettingsGrid = New System.Windows.Forms.DataGridView
        Me.ExportButton = New System.Windows.Forms.Button
        Me.TopPanel.SuspendLayout()
        CType(Me.PageIcon, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Banner, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.StatusInfoPanel.SuspendLayout()
        Me.MainTabControl.SuspendLayout()
        Me.FilesTabPage.SuspendLayout()
        CType(Me.ReportGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SettingsTabPage.SuspendLayout()
        CType(Me.SettingsGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TopPanel
        '
        Me.TopPanel.Controls.Add(Me.DescriptionLabel)
        Me.TopPanel.Controls.Add(Me.PageIcon)
        Me.TopPanel.Controls.Add(Me.Banner)
        Me.TopPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.TopPanel.Location = New System.Drawing.Point(0, 0)
        Me.TopPanel.Name = "TopPanel"
        Me.TopPanel.Size = New System.Drawing.Size(671, 47)
        Me.TopPanel.TabIndex = 0
        '
        'DescriptionLabel
        '
        Me.DescriptionLabel.BackColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.DescriptionLabel.Location = New System.Drawing.Point(47, 9)
        Me.DescriptionLabel.Name = "lblDescription"
        Me.DescriptionLabel.Size = New System.Drawing.Size(517, 30)
        Me.DescriptionLabel.TabIndex = 0
        Me.DescriptionLabel.Text = "The exported files details for all or a selected history event is shown below. Se" & _
            "lect a task from the top grid to view the reports and its corresponding settings" & _
            " in the bottom grid."
        '
        'PageIcon
        '
        Me.PageIcon.BackColor = System.Drawing.SystemColors.ButtonHighlight
        Me.PageIcon.Image = CType(resources.GetObject("PageIcon.Image"), System.Drawing.Image)
        Me.PageIcon.Location = New System.Drawing.Point(9, 9)
        Me.PageIcon.Name = "PageIcon"
        Me.PageIcon.Size = New System.Drawing.Size(32, 32)
        Me.PageIcon.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PageIcon.TabIndex = 3
        Me.PageIcon.TabStop = False
        '
        'Banner
        '
        Me.Banner.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Banner.Image = CType(resources.GetObject("Banner.Image"), System.Drawing.Image)
        Me.Banner.Location = New System.Drawing.Point(0, 0)
        Me.Banner.Name = "Banner"
        Me.Banner.Size = New System.Drawing.Size(671, 47)
        Me.Banner.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.Banner.TabIndex = 1
        Me.Banner.TabStop = False
        '
        'HeaderSeparator
        '
        Me.HeaderSeparator.Location = New System.Drawing.Point(0, 42)
        Me.HeaderSeparator.Name = "grpSep"
        Me.HeaderSeparator.Size = New System.Drawing.Size(746, 9)
        Me.HeaderSeparator.TabIndex = 1
        Me.HeaderSeparator.TabStop = False
        '
        'StatusInfoPanel
        '
        Me.StatusInfoPanel.Controls.Add(Me.ElapsedTimeBox)
        Me.StatusInfoPanel.Controls.Add(Me.ElapsedTimeLabel)
        Me.StatusInfoPanel.Controls.Add(Me.EndTimeBox)
        Me.StatusInfoPanel.Controls.Add(Me.EndTimeLabel)
        Me.StatusInfoPanel.Controls.Add(Me.StartTimeBox)
        Me.StatusInfoPanel.Controls.Add(Me.TaskNameBox)
        Me.StatusInfoPanel.Controls.Add(Me.StartTimeLabel)
        Me.StatusInfoPanel.Controls.Add(Me.TaskNameLabel)
        Me.StatusInfoPanel.Location = New System.Drawing.Point(5, 56)
        Me.StatusInfoPanel.Name = "StatusInfoPanel"
        Me.StatusInfoPanel.Size = New System.Drawing.Size(614, 66)
        Me.StatusInfoPanel.TabIndex = 2
        '
        'ElapsedTimeBox
        '
        Me.ElapsedTimeBox.Location = New System.Drawing.Point(513, 39)
        Me.ElapsedTimeBox.Name = "txtElapsedTime"
        Me.ElapsedTimeBox.ReadOnly = True
        Me.ElapsedTimeBox.Size = New System.Drawing.Size(85, 21)
        Me.ElapsedTimeBox.TabIndex = 0
        Me.ElapsedTimeBox.TabStop = False
        Me.ElapsedTimeBox.Text = "00:05:00"
        '
        'ElapsedTimeLabel
        '
        Me.ElapsedTimeLabel.AutoSize = True
        Me.ElapsedTimeLabel.Location = New System.Drawing.Point(434, 42)
        Me.ElapsedTimeLabel.Name = "lblElapsedTime"
        Me.ElapsedTimeLabel.Size = New System.Drawing.Size(73, 13)
        Me.ElapsedTimeLabel.TabIndex = 0
        Me.ElapsedTimeLabel.Text = "Elapsed Time:"
        '
        'EndTimeBox
        '
        Me.EndTimeBox.Location = New System.Drawing.Point(285, 39)
        Me.EndTimeBox.Name = "txtEndTime"
        Me.EndTimeBox.ReadOnly = True
        Me.EndTimeBox.Size = New System.Drawing.Size(143, 21)
        Me.EndTimeBox.TabIndex = 0
        Me.EndTimeBox.TabStop = False
        Me.EndTimeBox.Text = "10-07-2007 10:07:00 AM"
        '
        'EndTimeLabel
        '
        Me.EndTimeLabel.AutoSize = True
        Me.EndTimeLabel.Location = New System.Drawing.Point(225, 42)
        Me.EndTimeLabel.Name = "lblEndTime"
        Me.EndTimeLabel.Size = New System.Drawing.Size(54, 13)
        Me.EndTimeLabel.TabIndex = 0
        Me.EndTimeLabel.Text = "End Time:"
        '
        'StartTimeBox
        '
        Me.StartTimeBox.Location = New System.Drawing.Point(76, 39)
        Me.StartTimeBox.Name = "txtStartTime"
        Me.StartTimeBox.ReadOnly = True
        Me.StartTimeBox.Size = New System.Drawing.Size(143, 21)
        Me.StartTimeBox.TabIndex = 0
        Me.StartTimeBox.TabStop = False
        Me.StartTimeBox.Text = "10-07-2007 10:02:00 AM"
        '
        'TaskNameBox
        '
        Me.TaskNameBox.Location = New System.Drawing.Point(76, 8)
        Me.TaskNameBox.Name = "txtTaskName"
        Me.TaskNameBox.ReadOnly = True
        Me.TaskNameBox.Size = New System.Drawing.Size(522, 21)
        Me.TaskNameBox.TabIndex = 0
        Me.TaskNameBox.Text = "Task 1"
        '
        'StartTimeLabel
        '
        Me.StartTimeLabel.AutoSize = True
        Me.StartTimeLabel.Location = New System.Drawing.Point(16, 42)
        Me.StartTimeLabel.Name = "lblStartTime"
        Me.StartTimeLabel.Size = New System.Drawing.Size(60, 13)
        Me.StartTimeLabel.TabIndex = 0
        Me.StartTimeLabel.Text = "Start Time:"
        '
        'TaskNameLabel
        '
        Me.TaskNameLabel.AutoSize = True
        Me.TaskNameLabel.Location = New System.Drawing.Point(13, 11)
        Me.TaskNameLabel.Name = "lblTaskName"
        Me.TaskNameLabel.Size = New System.Drawing.Size(63, 13)
        Me.TaskNameLabel.TabIndex = 0
        Me.TaskNameLabel.Text = "Task Name:"
        '
        'FooterSeparator
        '
        Me.FooterSeparator.Location = New System.Drawing.Point(-11, 408)
        Me.FooterSeparator.Name = "grpSep1"
        Me.FooterSeparator.Size = New System.Drawing.Size(688, 9)
        Me.FooterSeparator.TabIndex = 6
        Me.FooterSeparator.TabStop = False
        '
        'UpButton
        '
        Me.UpButton.BackColor = System.Drawing.SystemColors.ActiveBorder
        Me.UpButton.Enabled = False
        Me.UpButton.Image = CType(resources.GetObject("UPButton.Image"), System.Drawing.Image)
        Me.UpButton.Location = New System.Drawing.Point(609, 62)
        Me.UpButton.Name = "UPButton"
        Me.UpButton.Size = New System.Drawing.Size(27, 24)
        Me.UpButton.TabIndex = 1
        Me.UpButton.UseVisualStyleBackColor = False
        '
        'DownButton
        '
        Me.DownButton.Image = CType(resources.GetObject("DownButton.Image"), System.Drawing.Image)
        Me.DownButton.Location = New System.Drawing.Point(609, 96)
        Me.DownButton.Name = "DownButton"
        Me.DownButton.Size = New System.Drawing.Size(27, 24)
        Me.DownButton.TabIndex = 2
        Me.DownButton.UseVisualStyleBackColor = True
        '
        'CloseButton
        '
        Me.CloseButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CloseButton.Location = New System.Drawing.Point(592, 423)
        Me.CloseButton.Name = "cmdClose"
        Me.CloseButton.Size = New System.Drawing.Size(74, 24)
        Me.CloseButton.TabIndex = 7
        Me.CloseButton.Text = "Close"
        Me.CloseButton.UseVisualStyleBackColor = True
        '
        'MainTabControl
        '
        Me.MainTabControl.Controls.Add(Me.FilesTabPage)
        Me.MainTabControl.Controls.Add(Me.SettingsTabPage)
        Me.MainTabControl.Location = New System.Drawing.Point(5, 122)
        Me.MainTabControl.Name = "TabControl"
        Me.MainTabControl.SelectedIndex = 0
        Me.MainTabControl.Size = New System.Drawing.Size(661, 288)
        Me.MainTabControl.TabIndex = 3
        '
        'FilesTabPage
        '
        Me.FilesTabPage.Controls.Add(Me.ReportGrid)
        Me.FilesTabPage.Location = New System.Drawing.Point(4, 22)
        Me.FilesTabPage.Name = "TabPage1"
        Me.FilesTabPage.Padding = New System.Windows.Forms.Padding(3)
        Me.FilesTabPage.Size = New System.Drawing.Size(653, 262)
        Me.FilesTabPage.TabIndex = 0
        Me.FilesTabPage.Text = "Files List"
        Me.FilesTabPage.UseVisualStyleBackColor = True
        '
        'ReportGrid
        '
        Me.ReportGrid.AllowUserToAddRows = False
        Me.ReportGrid.AllowUserToDeleteRows = False
        Me.ReportGrid.AllowUserToOrderColumns = True
        Me.ReportGrid.AllowUserToResizeColumns = False
        Me.ReportGrid.AllowUserToResizeRows = False
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.Color.Black
        Me.ReportGrid.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle3
        Me.ReportGrid.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.ReportGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle4.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle4.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle4.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle4.SelectionBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        DataGridViewCellStyle4.SelectionForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.ReportGrid.DefaultCellStyle = DataGridViewCellStyle4
        Me.ReportGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ReportGrid.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.ReportGrid.Location = New System.Drawing.Point(3, 3)
        Me.ReportGrid.MultiSelect = False
        Me.ReportGrid.Name = "Grid"
        Me.ReportGrid.RowHeadersVisible = False
        Me.ReportGrid.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.ReportGrid.ShowCellErrors = False
        Me.ReportGrid.ShowRowErrors = False
        Me.ReportGrid.Size = New System.Drawing.Size(647, 256)
        Me.ReportGrid.TabIndex = 4
        '
        'SettingsTabPage
        '
        Me.SettingsTabPage.Controls.Add(Me.SettingsGrid)
        Me.SettingsTabPage.Location = New System.Drawing.Point(4, 22)
        Me.SettingsTabPage.Name = "TabPage2"
        Me.SettingsTabPage.Padding = New System.Windows.Forms.Padding(3)
        Me.SettingsTabPage.Size = New System.Drawing.Size(653, 262)
        Me.SettingsTabPage.TabIndex = 1
        Me.SettingsTabPage.Text = "Settings"
        Me.SettingsTabPage.UseVisualStyleBackColor = True
        '
        'SettingsGrid
        '
        Me.SettingsGrid.AllowUserToAddRows = False
        Me.SettingsGrid.AllowUserToDeleteRows = False
        Me.SettingsGrid.AllowUserToOrderColumns = True
        Me.SettingsGrid.AllowUserToResizeColumns = False
        Me.SettingsGrid.AllowUserToResizeRows = False
        Me.SettingsGrid.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.SettingsGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.SettingsGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SettingsGrid.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.SettingsGrid.Location = New System.Drawing.Point(3, 3)
        Me.SettingsGrid.Name = "SettingsGrid"
        Me.SettingsGrid.RowHeadersVisible = False
        Me.SettingsGrid.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.SettingsGrid.ShowCellErrors = False
        Me.SettingsGrid.ShowRowErrors = False
        Me.SettingsGrid.Size = New System.Drawing.Size(647, 256)
        Me.SettingsGrid.TabIndex = 5
        '
        'ExportButton
        '
        Me.ExportButton.Location = New System.Drawing.Point(5, 424)
        Me.ExportButton.Name = "cmdExport"
        Me.ExportButton.Size = New System.Drawing.Size(75, 23)
        Me.ExportButton.TabIndex = 6
        Me.ExportButton.Text = "Export"
        Me.ExportButton.UseVisualStyleBackColor = True
        '
        'PRTaskActivityViewer
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(671, 454)
        Me.Controls.Add(Me.ExportButton)
        Me.Controls.Add(Me.MainTabControl)
        Me.Controls.Add(Me.CloseButton)
        Me.Controls.Add(Me.DownButton)
        Me.Controls.Add(Me.UpButton)
        Me.Controls.Add(Me.FooterSeparator)
        Me.Controls.Add(Me.StatusInfoPanel)
        Me.Controls.Add(Me.TopPanel)
        Me.Controls.Add(Me.HeaderSeparator)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "PRTaskActivityViewer"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Task Activity View"
        Me.TopPanel.ResumeLayout(False)
        Me.TopPanel.PerformLayout()
        CType(Me.PageIcon, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Banner, System.ComponentModel.ISupportInitialize).EndInit()
        Me.StatusInfoPanel.ResumeLayout(False)
        Me.StatusInfoPanel.PerformLayout()
        Me.MainTabControl.ResumeLayout(False)
        Me.FilesTabPage.ResumeLayout(False)
        CType(Me.ReportGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SettingsTabPage.ResumeLayout(False)
        CType(Me.SettingsGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TopPanel As System.Windows.Forms.Panel
    Friend WithEvents DescriptionLabel As System.Windows.Forms.Label
    Friend WithEvents PageIcon As System.Windows.Forms.PictureBox
    Friend WithEvents Banner As System.Windows.Forms.PictureBox
    Friend WithEvents HeaderSeparator As System.Windows.Forms.GroupBox
    Friend WithEvents StatusInfoPanel As System.Windows.Forms.Panel
    Friend WithEvents EndTimeBox As System.Windows.Forms.TextBox
    Friend WithEvents EndTimeLabel As System.Windows.Forms.Label
    Friend WithEvents StartTimeBox As System.Windows.Forms.TextBox
    Friend WithEvents TaskNameBox As System.Windows.Forms.TextBox
    Friend WithEvents StartTimeLabel As System.Windows.Forms.Label
    Friend WithEvents TaskNameLabel As System.Windows.Forms.Label
    Friend WithEvents ElapsedTimeBox As System.Windows.Forms.TextBox
    Friend WithEvents ElapsedTimeLabel As System.Windows.Forms.Label
    Friend WithEvents FooterSeparator As System.Windows.Forms.GroupBox
    Friend WithEvents UpButton As System.Windows.Forms.Button
    Friend WithEvents DownButton As System.Windows.Forms.Button
    Friend WithEvents CloseButton As System.Windows.Forms.Button
    Friend WithEvents MainTabControl As System.Windows.Forms.TabControl
    Friend WithEvents FilesTabPage As System.Windows.Forms.TabPage
    Friend WithEvents ReportGrid As System.Windows.Forms.DataGridView
    Friend WithEvents SettingsTabPage As System.Windows.Forms.TabPage
    Friend WithEvents SettingsGrid As System.Windows.Forms.DataGridView
    Friend WithEvents ExportButton As System.Windows.Forms.Button

End Class
