<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ReportsManagerForm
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ReportsManagerForm))
        Me.CustomReportsTree = New System.Windows.Forms.TreeView
        Me.Icons = New System.Windows.Forms.ImageList(Me.components)
        Me.ToolBar = New System.Windows.Forms.ToolStrip
        Me.CreateButton = New System.Windows.Forms.ToolStripButton
        Me.EditButton = New System.Windows.Forms.ToolStripButton
        Me.CopyButton = New System.Windows.Forms.ToolStripButton
        Me.DeleteButton = New System.Windows.Forms.ToolStripButton
        Me.CloseButton = New System.Windows.Forms.Button
        Me.LabelPanel = New System.Windows.Forms.Panel
        Me.TitleLabel = New System.Windows.Forms.Label
        Me.ReportSettingsGrid = New System.Windows.Forms.DataGridView
        Me.ToolBar.SuspendLayout()
        Me.LabelPanel.SuspendLayout()
        CType(Me.ReportSettingsGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'CustomReportsTree
        '
        Me.CustomReportsTree.BackColor = System.Drawing.Color.WhiteSmoke
        Me.CustomReportsTree.HideSelection = False
        Me.CustomReportsTree.ImageIndex = 9
        Me.CustomReportsTree.ImageList = Me.Icons
        Me.CustomReportsTree.ItemHeight = 21
        Me.CustomReportsTree.Location = New System.Drawing.Point(7, 76)
        Me.CustomReportsTree.Name = "tvwCustomReports"
        Me.CustomReportsTree.SelectedImageIndex = 10
        Me.CustomReportsTree.ShowLines = False
        Me.CustomReportsTree.ShowPlusMinus = False
        Me.CustomReportsTree.ShowRootLines = False
        Me.CustomReportsTree.Size = New System.Drawing.Size(265, 317)
        Me.CustomReportsTree.TabIndex = 1
        '
        'Icons
        '
        Me.Icons.ImageStream = CType(resources.GetObject("ImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.Icons.TransparentColor = System.Drawing.Color.Transparent
        Me.Icons.Images.SetKeyName(0, "")
        Me.Icons.Images.SetKeyName(1, "")
        Me.Icons.Images.SetKeyName(2, "")
        Me.Icons.Images.SetKeyName(3, "")
        Me.Icons.Images.SetKeyName(4, "")
        Me.Icons.Images.SetKeyName(5, "")
        Me.Icons.Images.SetKeyName(6, "")
        Me.Icons.Images.SetKeyName(7, "")
        Me.Icons.Images.SetKeyName(8, "")
        Me.Icons.Images.SetKeyName(9, "")
        Me.Icons.Images.SetKeyName(10, "")
        Me.Icons.Images.SetKeyName(11, "")
        Me.Icons.Images.SetKeyName(12, "")
        Me.Icons.Images.SetKeyName(13, "")
        Me.Icons.Images.SetKeyName(14, "wmseditor_105.ico")
        Me.Icons.Images.SetKeyName(15, "insight.ico")
        Me.Icons.Images.SetKeyName(16, "TitleImage.bmp")
        '
        'ToolBar
        '
        Me.ToolBar.AutoSize = False
        Me.ToolBar.BackgroundImage = CType(resources.GetObject("ToolStrip1.BackgroundImage"), System.Drawing.Image)
        Me.ToolBar.Dock = System.Windows.Forms.DockStyle.None
        Me.ToolBar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CreateButton, Me.EditButton, Me.CopyButton, Me.DeleteButton})
        Me.ToolBar.Location = New System.Drawing.Point(3, 49)
        Me.ToolBar.Name = "ToolStrip1"
        Me.ToolBar.Size = New System.Drawing.Size(649, 25)
        Me.ToolBar.TabIndex = 4
        Me.ToolBar.Text = "ToolStrip1"
        '
        'CreateButton
        '
        Me.CreateButton.Image = CType(resources.GetObject("CreateCustomReport.Image"), System.Drawing.Image)
        Me.CreateButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.CreateButton.Name = "CreateCustomReport"
        Me.CreateButton.Size = New System.Drawing.Size(48, 22)
        Me.CreateButton.Text = "&New"
        Me.CreateButton.ToolTipText = "New"
        '
        'EditButton
        '
        Me.EditButton.Image = CType(resources.GetObject("EditCustomReport.Image"), System.Drawing.Image)
        Me.EditButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.EditButton.Name = "EditCustomReport"
        Me.EditButton.Size = New System.Drawing.Size(45, 22)
        Me.EditButton.Text = "&Edit"
        '
        'CopyButton
        '
        Me.CopyButton.Image = CType(resources.GetObject("CopyCustomReport.Image"), System.Drawing.Image)
        Me.CopyButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.CopyButton.Name = "CopyCustomReport"
        Me.CopyButton.Size = New System.Drawing.Size(52, 22)
        Me.CopyButton.Text = "C&opy"
        '
        'DeleteButton
        '
        Me.DeleteButton.Image = CType(resources.GetObject("DeleteCustomReport.Image"), System.Drawing.Image)
        Me.DeleteButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.DeleteButton.Name = "DeleteCustomReport"
        Me.DeleteButton.Size = New System.Drawing.Size(58, 22)
        Me.DeleteButton.Text = "&Delete"
        '
        'CloseButton
        '
        Me.CloseButton.Location = New System.Drawing.Point(569, 401)
        Me.CloseButton.Name = "cmdClose"
        Me.CloseButton.Size = New System.Drawing.Size(75, 23)
        Me.CloseButton.TabIndex = 3
        Me.CloseButton.Text = "&Close"
        Me.CloseButton.UseVisualStyleBackColor = True
        '
        'LabelPanel
        '
        Me.LabelPanel.BackColor = System.Drawing.Color.WhiteSmoke
        Me.LabelPanel.Controls.Add(Me.TitleLabel)
        Me.LabelPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.LabelPanel.Location = New System.Drawing.Point(0, 0)
        Me.LabelPanel.Name = "labelPanel"
        Me.LabelPanel.Size = New System.Drawing.Size(652, 47)
        Me.LabelPanel.TabIndex = 5
        '
        'TitleLabel
        '
        Me.TitleLabel.BackColor = System.Drawing.Color.WhiteSmoke
        Me.TitleLabel.Location = New System.Drawing.Point(4, 4)
        Me.TitleLabel.Name = "lblTitle"
        Me.TitleLabel.Size = New System.Drawing.Size(645, 41)
        Me.TitleLabel.TabIndex = 0
        Me.TitleLabel.Text = resources.GetString("lblTitle.Text")
        '
        'ReportSettingsGrid
        '
        Me.ReportSettingsGrid.AllowUserToAddRows = False
        Me.ReportSettingsGrid.AllowUserToDeleteRows = False
        Me.ReportSettingsGrid.AllowUserToOrderColumns = True
        Me.ReportSettingsGrid.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        Me.ReportSettingsGrid.BackgroundColor = System.Drawing.SystemColors.Window
        Me.ReportSettingsGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.ReportSettingsGrid.ColumnHeadersVisible = False
        Me.ReportSettingsGrid.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.ReportSettingsGrid.Location = New System.Drawing.Point(278, 77)
        Me.ReportSettingsGrid.MultiSelect = False
        Me.ReportSettingsGrid.Name = "dbgReportSettings"
        Me.ReportSettingsGrid.RowHeadersVisible = False
        Me.ReportSettingsGrid.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.ReportSettingsGrid.Size = New System.Drawing.Size(366, 316)
        Me.ReportSettingsGrid.TabIndex = 6
        '
        'ReportsManagerForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(652, 430)
        Me.Controls.Add(Me.ReportSettingsGrid)
        Me.Controls.Add(Me.LabelPanel)
        Me.Controls.Add(Me.CloseButton)
        Me.Controls.Add(Me.ToolBar)
        Me.Controls.Add(Me.CustomReportsTree)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "CRCustomReportsManager"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Custom Reports Manager"
        Me.ToolBar.ResumeLayout(False)
        Me.ToolBar.PerformLayout()
        Me.LabelPanel.ResumeLayout(False)
        CType(Me.ReportSettingsGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents CustomReportsTree As System.Windows.Forms.TreeView
    Friend WithEvents ToolBar As System.Windows.Forms.ToolStrip
    Friend WithEvents CreateButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents EditButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents DeleteButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents CloseButton As System.Windows.Forms.Button
    Friend WithEvents Icons As System.Windows.Forms.ImageList
    Friend WithEvents LabelPanel As System.Windows.Forms.Panel
    Friend WithEvents TitleLabel As System.Windows.Forms.Label
    Friend WithEvents ReportSettingsGrid As System.Windows.Forms.DataGridView
    Friend WithEvents CopyButton As System.Windows.Forms.ToolStripButton
End Class
