<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MainForm2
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MainForm2))
        Me.FeaturesToolbar = New System.Windows.Forms.ToolStrip
        Me.QuickReportsButton = New System.Windows.Forms.ToolStripButton
        Me.PowerReportsButton = New System.Windows.Forms.ToolStripDropDownButton
        Me.TaskManagerToolButton = New System.Windows.Forms.ToolStripMenuItem
        Me.ShowActionsPaneStripItem = New System.Windows.Forms.ToolStripMenuItem
        Me.CustomReportsButton = New System.Windows.Forms.ToolStripButton
        Me.Separator1 = New System.Windows.Forms.ToolStripSeparator
        Me.FilterButton = New System.Windows.Forms.ToolStripButton
        Me.CustomizeButton = New System.Windows.Forms.ToolStripButton
        Me.FindButton = New System.Windows.Forms.ToolStripButton
        Me.Separator6 = New System.Windows.Forms.ToolStripSeparator
        Me.RefreshButton = New System.Windows.Forms.ToolStripButton
        Me.Separator2 = New System.Windows.Forms.ToolStripSeparator
        Me.PublishButton = New System.Windows.Forms.ToolStripButton
        Me.ExportButton = New System.Windows.Forms.ToolStripButton
        Me.EmailButton = New System.Windows.Forms.ToolStripButton
        Me.Separator3 = New System.Windows.Forms.ToolStripSeparator
        Me.ReportViewerButton = New System.Windows.Forms.ToolStripButton
        Me.ImgDesc = New System.Windows.Forms.PictureBox
        Me.ImgAsc = New System.Windows.Forms.PictureBox
        Me.ImageListIcons = New System.Windows.Forms.ImageList(Me.components)
        Me.MainMenu = New System.Windows.Forms.MainMenu(Me.components)
        Me.FileMenu = New System.Windows.Forms.MenuItem
        Me.RefreshMenuItem = New System.Windows.Forms.MenuItem
        Me.PublishMenuItem = New System.Windows.Forms.MenuItem
        Me.ExportMenuItem = New System.Windows.Forms.MenuItem
        Me.FindMenuItem = New System.Windows.Forms.MenuItem
        Me.PrintSeparatorMenu = New System.Windows.Forms.MenuItem
        Me.PrintPreviewMenuItem = New System.Windows.Forms.MenuItem
        Me.PrintPreviewSeparator = New System.Windows.Forms.MenuItem
        Me.ExitMenuItem = New System.Windows.Forms.MenuItem
        Me.ToolsMenu = New System.Windows.Forms.MenuItem
        Me.QuickReportsMenu = New System.Windows.Forms.MenuItem
        Me.PowerReportsMenu = New System.Windows.Forms.MenuItem
        Me.TaskManagerMenuItem = New System.Windows.Forms.MenuItem
        Me.ShowActionsPaneMenuItem = New System.Windows.Forms.MenuItem
        Me.CustomReportsMenuItem = New System.Windows.Forms.MenuItem
        Me.CustomViewMenuItem = New System.Windows.Forms.MenuItem
        Me.FilterMenuItem = New System.Windows.Forms.MenuItem
        Me.QuickFilterSeparator = New System.Windows.Forms.MenuItem
        Me.ShowErrorAlertMenuItem = New System.Windows.Forms.MenuItem
        Me.ShowTaskStatusMenuItem = New System.Windows.Forms.MenuItem
        Me.MenuSeparator3 = New System.Windows.Forms.MenuItem
        Me.ArkspErrorLogMenuItem = New System.Windows.Forms.MenuItem
        Me.MenuSeparator1 = New System.Windows.Forms.MenuItem
        Me.ArkspSettingsMenuItem = New System.Windows.Forms.MenuItem
        Me.DatabaseTruncationMenuItem = New System.Windows.Forms.MenuItem
        Me.DatabaseCleanupMenuItem = New System.Windows.Forms.MenuItem
        Me.HelpMenu = New System.Windows.Forms.MenuItem
        Me.ContentsMenuItem = New System.Windows.Forms.MenuItem
        Me.HelpSeparator = New System.Windows.Forms.MenuItem
        Me.AboutMenuItem = New System.Windows.Forms.MenuItem
        Me.ErrorButton = New System.Windows.Forms.ToolStripButton
        Me.FilterStatusButton = New System.Windows.Forms.ToolStripButton
        Me.CustomViewStatusButton = New System.Windows.Forms.ToolStripButton
        Me.StatusStrip = New System.Windows.Forms.StatusStrip
        Me.RowCountLabel = New System.Windows.Forms.ToolStripStatusLabel
        Me.LogoPictureBox = New System.Windows.Forms.PictureBox
        Me.FeaturesToolbar.SuspendLayout()
        CType(Me.ImgDesc, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ImgAsc, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.StatusStrip.SuspendLayout()
        CType(Me.LogoPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'FeaturesToolbar
        '
        Me.FeaturesToolbar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.QuickReportsButton, Me.PowerReportsButton, Me.CustomReportsButton, Me.Separator1, Me.FilterButton, Me.CustomizeButton, Me.FindButton, Me.Separator6, Me.RefreshButton, Me.Separator2, Me.PublishButton, Me.ExportButton, Me.EmailButton, Me.Separator3, Me.ReportViewerButton})
        Me.FeaturesToolbar.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.Flow
        Me.FeaturesToolbar.Location = New System.Drawing.Point(0, 0)
        Me.FeaturesToolbar.Name = "FeaturesToolbar"
        Me.FeaturesToolbar.Size = New System.Drawing.Size(704, 78)
        Me.FeaturesToolbar.TabIndex = 10
        Me.FeaturesToolbar.Text = "ToolStrip1"
        '
        'QuickReportsButton
        '
        Me.QuickReportsButton.Image = CType(resources.GetObject("QuickReportsButton.Image"), System.Drawing.Image)
        Me.QuickReportsButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.QuickReportsButton.Name = "QuickReportsButton"
        Me.QuickReportsButton.Size = New System.Drawing.Size(91, 36)
        Me.QuickReportsButton.Text = "Quick Reports"
        Me.QuickReportsButton.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.QuickReportsButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.QuickReportsButton.ToolTipText = "Quick Reports (Ctrl+Q)"
        '
        'PowerReportsButton
        '
        Me.PowerReportsButton.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TaskManagerToolButton, Me.ShowActionsPaneStripItem})
        Me.PowerReportsButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.PowerReportsButton.Name = "PowerReportsButton"
        Me.PowerReportsButton.Size = New System.Drawing.Size(105, 20)
        Me.PowerReportsButton.Text = "Power Reports"
        Me.PowerReportsButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.PowerReportsButton.ToolTipText = "Power Reports "
        '
        'TaskManagerToolButton
        '
        Me.TaskManagerToolButton.Name = "TaskManagerToolButton"
        Me.TaskManagerToolButton.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.M), System.Windows.Forms.Keys)
        Me.TaskManagerToolButton.Size = New System.Drawing.Size(242, 22)
        Me.TaskManagerToolButton.Text = "Task Manager"
        '
        'ShowActionsPaneStripItem
        '
        Me.ShowActionsPaneStripItem.Enabled = False
        Me.ShowActionsPaneStripItem.Name = "ShowActionsPaneToolStripMenuItem"
        Me.ShowActionsPaneStripItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.H), System.Windows.Forms.Keys)
        Me.ShowActionsPaneStripItem.Size = New System.Drawing.Size(242, 22)
        Me.ShowActionsPaneStripItem.Text = "Show Actions Pane"
        '
        'CustomReportsButton
        '
        Me.CustomReportsButton.Image = CType(resources.GetObject("CustomReportsButton.Image"), System.Drawing.Image)
        Me.CustomReportsButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.CustomReportsButton.Name = "CustomReportsButton"
        Me.CustomReportsButton.Size = New System.Drawing.Size(103, 36)
        Me.CustomReportsButton.Text = "Custom Reports"
        Me.CustomReportsButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.CustomReportsButton.ToolTipText = "Custom Reports (CTRL + U)"
        '
        'Separator1
        '
        Me.Separator1.Name = "ToolStripSeparator1"
        Me.Separator1.Size = New System.Drawing.Size(6, 23)
        '
        'FilterButton
        '
        Me.FilterButton.Enabled = False
        Me.FilterButton.Image = CType(resources.GetObject("FilterButton.Image"), System.Drawing.Image)
        Me.FilterButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.FilterButton.Name = "FilterButton"
        Me.FilterButton.Size = New System.Drawing.Size(76, 36)
        Me.FilterButton.Text = "Quick Filter"
        Me.FilterButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.FilterButton.ToolTipText = "Quick Filter (Ctrl+F)"
        '
        'CustomizeButton
        '
        Me.CustomizeButton.Enabled = False
        Me.CustomizeButton.Image = CType(resources.GetObject("CustomizeButton.Image"), System.Drawing.Image)
        Me.CustomizeButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.CustomizeButton.Name = "CustomizeButton"
        Me.CustomizeButton.Size = New System.Drawing.Size(87, 36)
        Me.CustomizeButton.Text = "Custom View"
        Me.CustomizeButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.CustomizeButton.ToolTipText = "Custom View (Ctrl+O)"
        '
        'FindButton
        '
        Me.FindButton.Enabled = False
        Me.FindButton.Image = CType(resources.GetObject("FindButton.Image"), System.Drawing.Image)
        Me.FindButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.FindButton.Name = "FindButton"
        Me.FindButton.Size = New System.Drawing.Size(36, 36)
        Me.FindButton.Text = "Find"
        Me.FindButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.FindButton.ToolTipText = "Find (F8)"
        '
        'Separator6
        '
        Me.Separator6.Name = "ToolStripSeparator6"
        Me.Separator6.Size = New System.Drawing.Size(6, 23)
        '
        'RefreshButton
        '
        Me.RefreshButton.Enabled = False
        Me.RefreshButton.Image = CType(resources.GetObject("RefreshButton.Image"), System.Drawing.Image)
        Me.RefreshButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.RefreshButton.Name = "RefreshButton"
        Me.RefreshButton.Size = New System.Drawing.Size(56, 36)
        Me.RefreshButton.Text = "Refresh"
        Me.RefreshButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.RefreshButton.ToolTipText = "Refresh (F5)"
        '
        'Separator2
        '
        Me.Separator2.Name = "ToolStripSeparator2"
        Me.Separator2.Size = New System.Drawing.Size(6, 23)
        '
        'PublishButton
        '
        Me.PublishButton.Enabled = False
        Me.PublishButton.Image = CType(resources.GetObject("PublishButton.Image"), System.Drawing.Image)
        Me.PublishButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.PublishButton.Name = "PublishButton"
        Me.PublishButton.Size = New System.Drawing.Size(52, 36)
        Me.PublishButton.Text = "Publish"
        Me.PublishButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.PublishButton.ToolTipText = "Publish (F6)"
        '
        'ExportButton
        '
        Me.ExportButton.Enabled = False
        Me.ExportButton.Image = CType(resources.GetObject("ExportButton.Image"), System.Drawing.Image)
        Me.ExportButton.ImageTransparentColor = System.Drawing.Color.White
        Me.ExportButton.Name = "ExportButton"
        Me.ExportButton.Size = New System.Drawing.Size(48, 36)
        Me.ExportButton.Text = "Export"
        Me.ExportButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.ExportButton.ToolTipText = "Export (F7)"
        '
        'EmailButton
        '
        Me.EmailButton.Enabled = False
        Me.EmailButton.Image = My.Resources.Resources.Send_Mail
        Me.EmailButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.EmailButton.Name = "EmailButton"
        Me.EmailButton.Size = New System.Drawing.Size(48, 36)
        Me.EmailButton.Text = "E-mail"
        Me.EmailButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'Separator3
        '
        Me.Separator3.Name = "ToolStripSeparator3"
        Me.Separator3.Size = New System.Drawing.Size(6, 23)
        '
        'ReportViewerButton
        '
        Me.ReportViewerButton.Enabled = False
        Me.ReportViewerButton.Image = CType(resources.GetObject("ReportViewerButton.Image"), System.Drawing.Image)
        Me.ReportViewerButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ReportViewerButton.Name = "ReportViewerButton"
        Me.ReportViewerButton.Size = New System.Drawing.Size(87, 36)
        Me.ReportViewerButton.Text = "Print Preview"
        Me.ReportViewerButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.ReportViewerButton.ToolTipText = "Print Preview (Ctrl+G)"
        '
        'ImgDesc
        '
        Me.ImgDesc.Image = CType(resources.GetObject("ImgDesc.Image"), System.Drawing.Image)
        Me.ImgDesc.Location = New System.Drawing.Point(346, 108)
        Me.ImgDesc.Name = "ImgDesc"
        Me.ImgDesc.Size = New System.Drawing.Size(12, 13)
        Me.ImgDesc.TabIndex = 15
        Me.ImgDesc.TabStop = False
        Me.ImgDesc.Visible = False
        '
        'ImgAsc
        '
        Me.ImgAsc.Image = CType(resources.GetObject("ImgAsc.Image"), System.Drawing.Image)
        Me.ImgAsc.Location = New System.Drawing.Point(360, 107)
        Me.ImgAsc.Name = "ImgAsc"
        Me.ImgAsc.Size = New System.Drawing.Size(12, 13)
        Me.ImgAsc.TabIndex = 14
        Me.ImgAsc.TabStop = False
        Me.ImgAsc.Visible = False
        '
        'ImageListIcons
        '
        Me.ImageListIcons.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageListIcons.TransparentColor = System.Drawing.Color.Magenta
        Me.ImageListIcons.Images.SetKeyName(0, "")
        Me.ImageListIcons.Images.SetKeyName(1, "")
        Me.ImageListIcons.Images.SetKeyName(2, "")
        Me.ImageListIcons.Images.SetKeyName(3, "")
        Me.ImageListIcons.Images.SetKeyName(4, "")
        Me.ImageListIcons.Images.SetKeyName(5, "")
        Me.ImageListIcons.Images.SetKeyName(6, "")
        Me.ImageListIcons.Images.SetKeyName(7, "")
        Me.ImageListIcons.Images.SetKeyName(8, "")
        Me.ImageListIcons.Images.SetKeyName(9, "")
        Me.ImageListIcons.Images.SetKeyName(10, "")
        Me.ImageListIcons.Images.SetKeyName(11, "")
        Me.ImageListIcons.Images.SetKeyName(12, "")
        Me.ImageListIcons.Images.SetKeyName(13, "")
        Me.ImageListIcons.Images.SetKeyName(14, "")
        Me.ImageListIcons.Images.SetKeyName(15, "")
        Me.ImageListIcons.Images.SetKeyName(16, "")
        Me.ImageListIcons.Images.SetKeyName(17, "")
        Me.ImageListIcons.Images.SetKeyName(18, "")
        Me.ImageListIcons.Images.SetKeyName(19, "")
        Me.ImageListIcons.Images.SetKeyName(20, "")
        Me.ImageListIcons.Images.SetKeyName(21, "")
        Me.ImageListIcons.Images.SetKeyName(22, "")
        Me.ImageListIcons.Images.SetKeyName(23, "")
        Me.ImageListIcons.Images.SetKeyName(24, "")
        Me.ImageListIcons.Images.SetKeyName(25, "Ascending.bmp")
        Me.ImageListIcons.Images.SetKeyName(26, "Descending.bmp")
        '
        'MainMenu
        '
        Me.MainMenu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.FileMenu, Me.ToolsMenu, Me.HelpMenu})
        '
        'FileMenu
        '
        Me.FileMenu.Index = 0
        Me.FileMenu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.RefreshMenuItem, Me.PublishMenuItem, Me.ExportMenuItem, Me.FindMenuItem, Me.PrintSeparatorMenu, Me.PrintPreviewMenuItem, Me.PrintPreviewSeparator, Me.ExitMenuItem})
        Me.FileMenu.Text = "&File"
        '
        'RefreshMenuItem
        '
        Me.RefreshMenuItem.Index = 0
        Me.RefreshMenuItem.Shortcut = System.Windows.Forms.Shortcut.F5
        Me.RefreshMenuItem.Text = "&Refresh"
        '
        'PublishMenuItem
        '
        Me.PublishMenuItem.Index = 1
        Me.PublishMenuItem.Shortcut = System.Windows.Forms.Shortcut.F6
        Me.PublishMenuItem.Text = "&Publish"
        '
        'ExportMenuItem
        '
        Me.ExportMenuItem.Index = 2
        Me.ExportMenuItem.Shortcut = System.Windows.Forms.Shortcut.F7
        Me.ExportMenuItem.Text = "&Export"
        '
        'FindMenuItem
        '
        Me.FindMenuItem.Index = 3
        Me.FindMenuItem.Shortcut = System.Windows.Forms.Shortcut.F8
        Me.FindMenuItem.Text = "&Find"
        '
        'PrintSeparatorMenu
        '
        Me.PrintSeparatorMenu.Index = 4
        Me.PrintSeparatorMenu.Text = "-"
        '
        'PrintPreviewMenuItem
        '
        Me.PrintPreviewMenuItem.Index = 5
        Me.PrintPreviewMenuItem.Shortcut = System.Windows.Forms.Shortcut.CtrlG
        Me.PrintPreviewMenuItem.Text = "Print Pre&view"
        '
        'PrintPreviewSeparator
        '
        Me.PrintPreviewSeparator.Index = 6
        Me.PrintPreviewSeparator.Text = "-"
        '
        'ExitMenuItem
        '
        Me.ExitMenuItem.Index = 7
        Me.ExitMenuItem.Shortcut = System.Windows.Forms.Shortcut.AltF4
        Me.ExitMenuItem.Text = "E&xit"
        '
        'ToolsMenu
        '
        Me.ToolsMenu.Index = 1
        Me.ToolsMenu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.QuickReportsMenu, Me.PowerReportsMenu, Me.CustomReportsMenuItem, Me.CustomViewMenuItem, Me.FilterMenuItem, Me.QuickFilterSeparator, Me.ShowErrorAlertMenuItem, Me.ShowTaskStatusMenuItem, Me.MenuSeparator3, Me.ArkspErrorLogMenuItem, Me.MenuSeparator1, Me.ArkspSettingsMenuItem, Me.DatabaseTruncationMenuItem, Me.DatabaseCleanupMenuItem})
        Me.ToolsMenu.Text = "&Tools"
        '
        'QuickReportsMenu
        '
        Me.QuickReportsMenu.Index = 0
        Me.QuickReportsMenu.Shortcut = System.Windows.Forms.Shortcut.CtrlQ
        Me.QuickReportsMenu.Text = "&Quick Reports"
        '
        'PowerReportsMenu
        '
        Me.PowerReportsMenu.Index = 1
        Me.PowerReportsMenu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.TaskManagerMenuItem, Me.ShowActionsPaneMenuItem})
        Me.PowerReportsMenu.Text = "Po&wer Reports"
        '
        'TaskManagerMenuItem
        '
        Me.TaskManagerMenuItem.Index = 0
        Me.TaskManagerMenuItem.Shortcut = System.Windows.Forms.Shortcut.CtrlM
        Me.TaskManagerMenuItem.Text = "Task &Manager"
        '
        'ShowActionsPaneMenuItem
        '
        Me.ShowActionsPaneMenuItem.Enabled = False
        Me.ShowActionsPaneMenuItem.Index = 1
        Me.ShowActionsPaneMenuItem.Shortcut = System.Windows.Forms.Shortcut.CtrlH
        Me.ShowActionsPaneMenuItem.Text = "S&how Actions Pane"
        '
        'CustomReportsMenuItem
        '
        Me.CustomReportsMenuItem.Index = 2
        Me.CustomReportsMenuItem.Shortcut = System.Windows.Forms.Shortcut.CtrlU
        Me.CustomReportsMenuItem.Text = "C&ustom Reports"
        '
        'CustomViewMenuItem
        '
        Me.CustomViewMenuItem.Index = 3
        Me.CustomViewMenuItem.Shortcut = System.Windows.Forms.Shortcut.CtrlO
        Me.CustomViewMenuItem.Text = "&Custom View"
        '
        'FilterMenuItem
        '
        Me.FilterMenuItem.Index = 4
        Me.FilterMenuItem.Shortcut = System.Windows.Forms.Shortcut.CtrlF
        Me.FilterMenuItem.Text = "Quick &Filter"
        '
        'QuickFilterSeparator
        '
        Me.QuickFilterSeparator.Index = 5
        Me.QuickFilterSeparator.Text = "-"
        '
        'ShowErrorAlertMenuItem
        '
        Me.ShowErrorAlertMenuItem.Checked = True
        Me.ShowErrorAlertMenuItem.Index = 6
        Me.ShowErrorAlertMenuItem.Shortcut = System.Windows.Forms.Shortcut.F2
        Me.ShowErrorAlertMenuItem.Text = "&Show Error Alert"
        '
        'ShowTaskStatusMenuItem
        '
        Me.ShowTaskStatusMenuItem.Index = 7
        Me.ShowTaskStatusMenuItem.Shortcut = System.Windows.Forms.Shortcut.CtrlK
        Me.ShowTaskStatusMenuItem.Text = "Sh&ow Task Status"
        '
        'MenuSeparator3
        '
        Me.MenuSeparator3.Index = 8
        Me.MenuSeparator3.Text = "-"
        '
        'ArkspErrorLogMenuItem
        '
        Me.ArkspErrorLogMenuItem.Index = 9
        Me.ArkspErrorLogMenuItem.Shortcut = System.Windows.Forms.Shortcut.CtrlL
        Me.ArkspErrorLogMenuItem.Text = "View ARKSP Error &Log File"
        '
        'MenuSeparator1
        '
        Me.MenuSeparator1.Index = 10
        Me.MenuSeparator1.Text = "-"
        '
        'ArkspSettingsMenuItem
        '
        Me.ArkspSettingsMenuItem.Index = 11
        Me.ArkspSettingsMenuItem.Shortcut = System.Windows.Forms.Shortcut.CtrlA
        Me.ArkspSettingsMenuItem.Text = "&ARKSP Settings"
        '
        'DatabaseTruncationMenuItem
        '
        Me.DatabaseTruncationMenuItem.Index = 12
        Me.DatabaseTruncationMenuItem.Shortcut = System.Windows.Forms.Shortcut.CtrlT
        Me.DatabaseTruncationMenuItem.Text = "Application Database &Truncation Settings"
        '
        'DatabaseCleanupMenuItem
        '
        Me.DatabaseCleanupMenuItem.Index = 13
        Me.DatabaseCleanupMenuItem.Shortcut = System.Windows.Forms.Shortcut.CtrlN
        Me.DatabaseCleanupMenuItem.Text = "Application Database Clea&nup"
        Me.DatabaseCleanupMenuItem.Visible = False
        '
        'HelpMenu
        '
        Me.HelpMenu.Index = 2
        Me.HelpMenu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.ContentsMenuItem, Me.HelpSeparator, Me.AboutMenuItem})
        Me.HelpMenu.Text = "&Help"
        '
        'ContentsMenuItem
        '
        Me.ContentsMenuItem.Index = 0
        Me.ContentsMenuItem.Shortcut = System.Windows.Forms.Shortcut.F1
        Me.ContentsMenuItem.Text = "&Contents"
        '
        'HelpSeparator
        '
        Me.HelpSeparator.Index = 1
        Me.HelpSeparator.Text = "-"
        '
        'AboutMenuItem
        '
        Me.AboutMenuItem.Index = 2
        Me.AboutMenuItem.Shortcut = System.Windows.Forms.Shortcut.ShiftF1
        Me.AboutMenuItem.Text = "&About ..."
        '
        'ErrorButton
        '
        Me.ErrorButton.Image = CType(resources.GetObject("ErrorButton.Image"), System.Drawing.Image)
        Me.ErrorButton.Name = "ErrorButton"
        Me.ErrorButton.Size = New System.Drawing.Size(57, 20)
        Me.ErrorButton.Text = "Error"
        Me.ErrorButton.Visible = False
        '
        'FilterStatusButton
        '
        Me.FilterStatusButton.Image = CType(resources.GetObject("FilterStatusButton.Image"), System.Drawing.Image)
        Me.FilterStatusButton.Name = "FilterStatusButton"
        Me.FilterStatusButton.Size = New System.Drawing.Size(71, 20)
        Me.FilterStatusButton.Text = "Filtered"
        Me.FilterStatusButton.Visible = False
        '
        'CustomViewStatusButton
        '
        Me.CustomViewStatusButton.Image = CType(resources.GetObject("CustomViewStatusButton.Image"), System.Drawing.Image)
        Me.CustomViewStatusButton.Name = "CustomViewStatusButton"
        Me.CustomViewStatusButton.Size = New System.Drawing.Size(94, 20)
        Me.CustomViewStatusButton.Text = "Customized"
        Me.CustomViewStatusButton.Visible = False
        '
        'StatusStrip
        '
        Me.StatusStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ErrorButton, Me.FilterStatusButton, Me.CustomViewStatusButton, Me.RowCountLabel})
        Me.StatusStrip.Location = New System.Drawing.Point(0, 324)
        Me.StatusStrip.Name = "StatusStrip"
        Me.StatusStrip.Size = New System.Drawing.Size(704, 22)
        Me.StatusStrip.TabIndex = 12
        Me.StatusStrip.Text = "StatusStrip1"
        '
        'RowCountLabel
        '
        Me.RowCountLabel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.RowCountLabel.Name = "lblQuickReportsRowCount"
        Me.RowCountLabel.Size = New System.Drawing.Size(0, 17)
        '
        'LogoPictureBox
        '
        Me.LogoPictureBox.BackColor = System.Drawing.Color.Transparent
        Me.LogoPictureBox.Image = CType(resources.GetObject("pbLogo.Image"), System.Drawing.Image)
        Me.LogoPictureBox.Location = New System.Drawing.Point(322, 143)
        Me.LogoPictureBox.Name = "pbLogo"
        Me.LogoPictureBox.Size = New System.Drawing.Size(60, 60)
        Me.LogoPictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.LogoPictureBox.TabIndex = 18
        Me.LogoPictureBox.TabStop = False
        Me.LogoPictureBox.Visible = False
        '
        'MainForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(704, 346)
        Me.Controls.Add(Me.LogoPictureBox)
        Me.Controls.Add(Me.ImgDesc)
        Me.Controls.Add(Me.ImgAsc)
        Me.Controls.Add(Me.StatusStrip)
        Me.Controls.Add(Me.FeaturesToolbar)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.IsMdiContainer = True
        Me.Menu = Me.MainMenu
        Me.Name = "MainForm"
        Me.Text = "Admin Report Kit for SharePoint 2007 (ARKSP)"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.FeaturesToolbar.ResumeLayout(False)
        Me.FeaturesToolbar.PerformLayout()
        CType(Me.ImgDesc, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ImgAsc, System.ComponentModel.ISupportInitialize).EndInit()
        Me.StatusStrip.ResumeLayout(False)
        Me.StatusStrip.PerformLayout()
        CType(Me.LogoPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents QuickReportsStripItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FeaturesToolbar As System.Windows.Forms.ToolStrip
    Friend WithEvents QuickReportsButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents FilterButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents Separator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Separator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents PublishButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents Separator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ReportViewerButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents Separator6 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents RefreshButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents FindButton As System.Windows.Forms.ToolStripButton
    Public WithEvents ImgDesc As System.Windows.Forms.PictureBox
    Public WithEvents ImgAsc As System.Windows.Forms.PictureBox
    Friend WithEvents PrintStripItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExportButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ImageListIcons As System.Windows.Forms.ImageList
    Friend WithEvents MainMenu As System.Windows.Forms.MainMenu
    Friend WithEvents FileMenu As System.Windows.Forms.MenuItem
    Friend WithEvents RefreshMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents PublishMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents ExportMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents FindMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents PrintSeparatorMenu As System.Windows.Forms.MenuItem
    Friend WithEvents PrintPreviewMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents PrintPreviewSeparator As System.Windows.Forms.MenuItem
    Friend WithEvents ExitMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents ToolsMenu As System.Windows.Forms.MenuItem
    Friend WithEvents QuickReportsMenu As System.Windows.Forms.MenuItem
    Friend WithEvents QuickFilterSeparator As System.Windows.Forms.MenuItem
    Friend WithEvents FilterMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents ShowErrorAlertMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents HelpMenu As System.Windows.Forms.MenuItem
    Friend WithEvents ContentsMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents HelpSeparator As System.Windows.Forms.MenuItem
    Friend WithEvents AboutMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents CustomizeButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents CustomViewMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents PowerReportsButton As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents ShowActionsPaneStripItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PowerReportsMenu As System.Windows.Forms.MenuItem
    Friend WithEvents ShowActionsPaneMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents TaskManagerMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents TaskManagerToolButton As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ShowTaskStatusMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents CustomReportsMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents CustomReportsButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ErrorButton As System.Windows.Forms.ToolStripButton
    Public WithEvents FilterStatusButton As System.Windows.Forms.ToolStripButton
    Public WithEvents CustomViewStatusButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents StatusStrip As System.Windows.Forms.StatusStrip
    Friend WithEvents RowCountLabel As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents EmailButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents MenuSeparator1 As System.Windows.Forms.MenuItem
    Friend WithEvents ArkspSettingsMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents MenuSeparator3 As System.Windows.Forms.MenuItem
    Friend WithEvents ArkspErrorLogMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents DatabaseTruncationMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents DatabaseCleanupMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents LogoPictureBox As System.Windows.Forms.PictureBox
End Class
