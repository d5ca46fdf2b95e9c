<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TaskStatusForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TaskStatusForm))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Me.DescriptionLabel = New System.Windows.Forms.Label
        Me.TaskStatusToolStrip = New System.Windows.Forms.ToolStrip
        Me.ShowStatusLabel = New System.Windows.Forms.ToolStripLabel
        Me.DaysTextBox = New System.Windows.Forms.ToolStripTextBox
        Me.DaysLabel = New System.Windows.Forms.ToolStripLabel
        Me.GoButton = New System.Windows.Forms.ToolStripButton
        Me.ToolbarSeparator = New System.Windows.Forms.ToolStripSeparator
        Me.RefreshButton = New System.Windows.Forms.ToolStripButton
        Me.ViewLogButton = New System.Windows.Forms.ToolStripButton
        Me.RemoveButton = New System.Windows.Forms.ToolStripButton
        Me.RemoveAllButton = New System.Windows.Forms.ToolStripButton
        Me.TaskStatusGrid = New System.Windows.Forms.DataGridView
        Me.TaskNameColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.StartTimeColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.EndTimeColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.ElapsedTimeColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.StatusColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.LogFileColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.chkShowAtLaunch = New System.Windows.Forms.CheckBox
        Me.CloseButton = New System.Windows.Forms.Button
        Me.RecordsLabel = New System.Windows.Forms.Label
        Me.TaskStatusToolStrip.SuspendLayout()
        CType(Me.TaskStatusGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'DescriptionLabel
        '
        Me.DescriptionLabel.BackColor = System.Drawing.SystemColors.Control
        Me.DescriptionLabel.Location = New System.Drawing.Point(5, 1)
        Me.DescriptionLabel.Name = "Label1"
        Me.DescriptionLabel.Size = New System.Drawing.Size(747, 18)
        Me.DescriptionLabel.TabIndex = 0
        Me.DescriptionLabel.Text = "    View task status for specified number of days."
        '
        'TaskStatusToolStrip
        '
        Me.TaskStatusToolStrip.AutoSize = False
        Me.TaskStatusToolStrip.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.TaskStatusToolStrip.BackgroundImage = CType(resources.GetObject("taskStatusToolStrip.BackgroundImage"), System.Drawing.Image)
        Me.TaskStatusToolStrip.Dock = System.Windows.Forms.DockStyle.None
        Me.TaskStatusToolStrip.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.TaskStatusToolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ShowStatusLabel, Me.DaysTextBox, Me.DaysLabel, Me.GoButton, Me.ToolbarSeparator, Me.RefreshButton, Me.ViewLogButton, Me.RemoveButton, Me.RemoveAllButton})
        Me.TaskStatusToolStrip.Location = New System.Drawing.Point(0, 19)
        Me.TaskStatusToolStrip.Name = "taskStatusToolStrip"
        Me.TaskStatusToolStrip.Size = New System.Drawing.Size(761, 25)
        Me.TaskStatusToolStrip.TabIndex = 1
        Me.TaskStatusToolStrip.TabStop = True
        '
        'ShowStatusLabel
        '
        Me.ShowStatusLabel.ForeColor = System.Drawing.Color.Black
        Me.ShowStatusLabel.Name = "lable1"
        Me.ShowStatusLabel.Size = New System.Drawing.Size(83, 22)
        Me.ShowStatusLabel.Text = "&Show status for"
        '
        'DaysTextBox
        '
        Me.DaysTextBox.BackColor = System.Drawing.SystemColors.Control
        Me.DaysTextBox.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.DaysTextBox.ForeColor = System.Drawing.Color.Black
        Me.DaysTextBox.Name = "NDays"
        Me.DaysTextBox.Size = New System.Drawing.Size(40, 25)
        '
        'DaysLabel
        '
        Me.DaysLabel.ForeColor = System.Drawing.Color.Black
        Me.DaysLabel.Name = "ToolStripLabel1"
        Me.DaysLabel.Size = New System.Drawing.Size(30, 22)
        Me.DaysLabel.Text = "days"
        '
        'GoButton
        '
        Me.GoButton.ForeColor = System.Drawing.Color.Black
        Me.GoButton.Image = CType(resources.GetObject("cmdGo.Image"), System.Drawing.Image)
        Me.GoButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.GoButton.Name = "cmdGo"
        Me.GoButton.Size = New System.Drawing.Size(40, 22)
        Me.GoButton.Text = "&Go"
        Me.GoButton.ToolTipText = "Go"
        '
        'ToolbarSeparator
        '
        Me.ToolbarSeparator.ForeColor = System.Drawing.Color.Black
        Me.ToolbarSeparator.Name = "ToolStripSeparator1"
        Me.ToolbarSeparator.Size = New System.Drawing.Size(6, 25)
        '
        'RefreshButton
        '
        Me.RefreshButton.ForeColor = System.Drawing.Color.Black
        Me.RefreshButton.Image = CType(resources.GetObject("cmdRefresh.Image"), System.Drawing.Image)
        Me.RefreshButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.RefreshButton.Name = "cmdRefresh"
        Me.RefreshButton.Size = New System.Drawing.Size(65, 22)
        Me.RefreshButton.Text = "&Refresh"
        '
        'ViewLogButton
        '
        Me.ViewLogButton.ForeColor = System.Drawing.Color.Black
        Me.ViewLogButton.Image = CType(resources.GetObject("cmdViewLog.Image"), System.Drawing.Image)
        Me.ViewLogButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ViewLogButton.Name = "cmdViewLog"
        Me.ViewLogButton.Size = New System.Drawing.Size(88, 22)
        Me.ViewLogButton.Text = "&View Log File"
        '
        'RemoveButton
        '
        Me.RemoveButton.ForeColor = System.Drawing.Color.Black
        Me.RemoveButton.Image = CType(resources.GetObject("cmdRemove.Image"), System.Drawing.Image)
        Me.RemoveButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.RemoveButton.Name = "cmdRemove"
        Me.RemoveButton.Size = New System.Drawing.Size(66, 22)
        Me.RemoveButton.Text = "R&emove"
        '
        'RemoveAllButton
        '
        Me.RemoveAllButton.ForeColor = System.Drawing.Color.Black
        Me.RemoveAllButton.Image = CType(resources.GetObject("cmdRemoveAll.Image"), System.Drawing.Image)
        Me.RemoveAllButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.RemoveAllButton.Name = "cmdRemoveAll"
        Me.RemoveAllButton.Size = New System.Drawing.Size(80, 22)
        Me.RemoveAllButton.Text = "Remove &All"
        '
        'TaskStatusGrid
        '
        Me.TaskStatusGrid.AllowUserToAddRows = False
        Me.TaskStatusGrid.AllowUserToDeleteRows = False
        Me.TaskStatusGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.TaskStatusGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.TaskNameColumn, Me.StartTimeColumn, Me.EndTimeColumn, Me.ElapsedTimeColumn, Me.StatusColumn, Me.LogFileColumn})
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.TaskStatusGrid.DefaultCellStyle = DataGridViewCellStyle1
        Me.TaskStatusGrid.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.TaskStatusGrid.Location = New System.Drawing.Point(8, 44)
        Me.TaskStatusGrid.MultiSelect = False
        Me.TaskStatusGrid.Name = "TaskStatusGrid"
        Me.TaskStatusGrid.RowHeadersVisible = False
        Me.TaskStatusGrid.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.TaskStatusGrid.Size = New System.Drawing.Size(744, 379)
        Me.TaskStatusGrid.TabIndex = 2
        '
        'TaskNameColumn
        '
        Me.TaskNameColumn.HeaderText = "Task Name"
        Me.TaskNameColumn.Name = "TaskNameColumn"
        '
        'StartTimeColumn
        '
        Me.StartTimeColumn.HeaderText = "Start time"
        Me.StartTimeColumn.Name = "StartTimeColumn"
        '
        'EndTimeColumn
        '
        Me.EndTimeColumn.HeaderText = "End Time"
        Me.EndTimeColumn.Name = "EndTimeColumn"
        '
        'ElapsedTimeColumn
        '
        Me.ElapsedTimeColumn.HeaderText = "Elapsed Time"
        Me.ElapsedTimeColumn.Name = "ElapsedTimeColumn"
        '
        'StatusColumn
        '
        Me.StatusColumn.HeaderText = "Status"
        Me.StatusColumn.Name = "StatusColumn"
        '
        'LogFileColumn
        '
        Me.LogFileColumn.HeaderText = "Log File"
        Me.LogFileColumn.Name = "LogFile"
        Me.LogFileColumn.Visible = False
        '
        'chkShowAtLaunch
        '
        Me.chkShowAtLaunch.AutoSize = True
        Me.chkShowAtLaunch.Location = New System.Drawing.Point(570, 433)
        Me.chkShowAtLaunch.Name = "chkShowAtLaunch"
        Me.chkShowAtLaunch.Size = New System.Drawing.Size(103, 17)
        Me.chkShowAtLaunch.TabIndex = 3
        Me.chkShowAtLaunch.Text = "S&how at start up"
        Me.chkShowAtLaunch.UseVisualStyleBackColor = True
        '
        'CloseButton
        '
        Me.CloseButton.Location = New System.Drawing.Point(677, 432)
        Me.CloseButton.Name = "cmdClose"
        Me.CloseButton.Size = New System.Drawing.Size(75, 23)
        Me.CloseButton.TabIndex = 4
        Me.CloseButton.Text = "&Close"
        Me.CloseButton.UseVisualStyleBackColor = True
        '
        'RecordsLabel
        '
        Me.RecordsLabel.AutoSize = True
        Me.RecordsLabel.Location = New System.Drawing.Point(5, 437)
        Me.RecordsLabel.Name = "lblRecords"
        Me.RecordsLabel.Size = New System.Drawing.Size(39, 13)
        Me.RecordsLabel.TabIndex = 5
        Me.RecordsLabel.Text = "Label2"
        '
        'TaskStatusForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(760, 462)
        Me.Controls.Add(Me.RecordsLabel)
        Me.Controls.Add(Me.CloseButton)
        Me.Controls.Add(Me.chkShowAtLaunch)
        Me.Controls.Add(Me.TaskStatusGrid)
        Me.Controls.Add(Me.TaskStatusToolStrip)
        Me.Controls.Add(Me.DescriptionLabel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "PRTaskStatus"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Task Status"
        Me.TaskStatusToolStrip.ResumeLayout(False)
        Me.TaskStatusToolStrip.PerformLayout()
        CType(Me.TaskStatusGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents DescriptionLabel As System.Windows.Forms.Label
    Friend WithEvents TaskStatusToolStrip As System.Windows.Forms.ToolStrip
    Friend WithEvents TaskStatusGrid As System.Windows.Forms.DataGridView
    Friend WithEvents ShowStatusLabel As System.Windows.Forms.ToolStripLabel
    Friend WithEvents DaysTextBox As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents DaysLabel As System.Windows.Forms.ToolStripLabel
    Friend WithEvents GoButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolbarSeparator As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents RefreshButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ViewLogButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents RemoveButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents RemoveAllButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents chkShowAtLaunch As System.Windows.Forms.CheckBox
    Friend WithEvents CloseButton As System.Windows.Forms.Button
    Friend WithEvents RecordsLabel As System.Windows.Forms.Label
    Friend WithEvents TaskNameColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents StartTimeColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents EndTimeColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ElapsedTimeColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents StatusColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents LogFileColumn As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
