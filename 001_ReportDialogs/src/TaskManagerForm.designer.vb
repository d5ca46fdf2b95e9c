Partial Class TaskManagerForm
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
     Private Sub InitializeComponent()

        Me._components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TaskManagerForm))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.ActionsPaneLabel = New System.Windows.Forms.ToolStripLabel()
        Me.CloseButton = New System.Windows.Forms.ToolStripButton()
        Me.IconList = New System.Windows.Forms.ImageList(Me._components)
        Me.BottomPanel = New System.Windows.Forms.Panel()
        Me.ActionsPanel = New System.Windows.Forms.Panel()
        Me.HistoryActionsPanel = New System.Windows.Forms.Panel()
        Me.lblHistoryActions = New System.Windows.Forms.Label()
        Me.TaskActionsPanel = New System.Windows.Forms.Panel()
        Me.lblTaskActions = New System.Windows.Forms.Label()
        Me.HistoryActionsToolStrip = New System.Windows.Forms.ToolStrip()
        Me.TaskActivityViewButton = New System.Windows.Forms.ToolStripButton()
        Me.RefreshButton = New System.Windows.Forms.ToolStripButton()
        Me.RemoveButton = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.cmdRecentTasks = New System.Windows.Forms.ToolStripButton()
        Me.TaskActionsToolStrip = New System.Windows.Forms.ToolStrip()
        Me.NewTaskButton = New System.Windows.Forms.ToolStripButton()
        Me.EditTaskButton = New System.Windows.Forms.ToolStripButton()
        Me.CopyTaskButton = New System.Windows.Forms.ToolStripButton()
        Me.DeleteTaskButton = New System.Windows.Forms.ToolStripButton()
        Me.CleanUpHistoryButton = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.RunNowButton = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.CreateWindowsTaskButton = New System.Windows.Forms.ToolStripButton()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.TasksMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AddToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EditToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DeleteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RunNowToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HSplitter = New System.Windows.Forms.SplitContainer()
        Me.VSplitter1 = New System.Windows.Forms.SplitContainer()
        Me.TasksPanel = New System.Windows.Forms.Panel()
        Me.lblTasks = New System.Windows.Forms.Label()
        Me.TasksTree = New System.Windows.Forms.TreeView()
        Me.RTextBox = New System.Windows.Forms.RichTextBox()
        Me.SchedulePanel = New System.Windows.Forms.Panel()
        Me.lblTaskProperties = New System.Windows.Forms.Label()
        Me.VSplitter2 = New System.Windows.Forms.SplitContainer()
        Me.ReportsPanel = New System.Windows.Forms.Panel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.SettingsGrid = New System.Windows.Forms.DataGridView()
        Me.Column5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.HistoryPanel = New System.Windows.Forms.Panel()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.HistoryGrid = New System.Windows.Forms.DataGridView()
        Me.StartTimeColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.EndTimeColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.StatusColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column3 = New System.Windows.Forms.DataGridViewLinkColumn()
        Me.BottomToolStripPanel = New System.Windows.Forms.ToolStripPanel()
        Me.TopToolStripPanel = New System.Windows.Forms.ToolStripPanel()
        Me.RightToolStripPanel = New System.Windows.Forms.ToolStripPanel()
        Me.LeftToolStripPanel = New System.Windows.Forms.ToolStripPanel()
        Me.ContentToolPanel = New System.Windows.Forms.ToolStripContentPanel()
        Dim ToolStrip1 As System.Windows.Forms.ToolStrip = New System.Windows.Forms.ToolStrip()
        ToolStrip1.SuspendLayout()
        Me.BottomPanel.SuspendLayout()
        Me.ActionsPanel.SuspendLayout()
        Me.HistoryActionsPanel.SuspendLayout()
        Me.TaskActionsPanel.SuspendLayout()
        Me.HistoryActionsToolStrip.SuspendLayout()
        Me.TaskActionsToolStrip.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        Me.HSplitter.Panel1.SuspendLayout()
        Me.HSplitter.Panel2.SuspendLayout()
        Me.HSplitter.SuspendLayout()
        Me.VSplitter1.Panel1.SuspendLayout()
        Me.VSplitter1.Panel2.SuspendLayout()
        Me.VSplitter1.SuspendLayout()
        Me.TasksPanel.SuspendLayout()
        Me.SchedulePanel.SuspendLayout()
        Me.VSplitter2.Panel1.SuspendLayout()
        Me.VSplitter2.Panel2.SuspendLayout()
        Me.VSplitter2.SuspendLayout()
        Me.ReportsPanel.SuspendLayout()
        CType(Me.SettingsGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.HistoryPanel.SuspendLayout()
        CType(Me.HistoryGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ToolStrip1
        '
        ToolStrip1.AutoSize = False
        ToolStrip1.BackColor = System.Drawing.SystemColors.MenuBar
        ToolStrip1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        ToolStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ActionsPaneLabel, Me.CloseButton})
        ToolStrip1.Location = New System.Drawing.Point(0, 0)
        ToolStrip1.Name = "ToolStrip1"
        ToolStrip1.Size = New System.Drawing.Size(149, 22)
        ToolStrip1.TabIndex = 0
        '
        'ActionsPaneLabel
        '
        Me.ActionsPaneLabel.BackColor = System.Drawing.SystemColors.Menu
        Me.ActionsPaneLabel.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        Me.ActionsPaneLabel.ForeColor = System.Drawing.SystemColors.MenuText
        Me.ActionsPaneLabel.Name = "ActionsPaneLabel"
        Me.ActionsPaneLabel.Size = New System.Drawing.Size(123, 19)
        Me.ActionsPaneLabel.Text = "Actions Pane         "
        '
        'CloseButton
        '
        Me.CloseButton.BackColor = System.Drawing.SystemColors.MenuBar
        Me.CloseButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.CloseButton.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.CloseButton.ForeColor = System.Drawing.SystemColors.MenuText
        Me.CloseButton.Image = CType(resources.GetObject("CloseButton.Image"), System.Drawing.Image)
        Me.CloseButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.CloseButton.Name = "CloseButton"
        Me.CloseButton.Size = New System.Drawing.Size(23, 19)
        Me.CloseButton.Text = "X"
        Me.CloseButton.ToolTipText = "Close "
        '
        'IconList
        '
        Me.IconList.ImageStream = CType(resources.GetObject("ImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.IconList.TransparentColor = System.Drawing.Color.Transparent
        Me.IconList.Images.SetKeyName(0, "")
        Me.IconList.Images.SetKeyName(1, "")
        Me.IconList.Images.SetKeyName(2, "")
        Me.IconList.Images.SetKeyName(3, "")
        Me.IconList.Images.SetKeyName(4, "")
        Me.IconList.Images.SetKeyName(5, "")
        Me.IconList.Images.SetKeyName(6, "")
        Me.IconList.Images.SetKeyName(7, "")
        Me.IconList.Images.SetKeyName(8, "")
        Me.IconList.Images.SetKeyName(9, "")
        Me.IconList.Images.SetKeyName(10, "")
        Me.IconList.Images.SetKeyName(11, "")
        Me.IconList.Images.SetKeyName(12, "")
        Me.IconList.Images.SetKeyName(13, "")
        Me.IconList.Images.SetKeyName(14, "wmseditor_105.ico")
        Me.IconList.Images.SetKeyName(15, "insight.ico")
        Me.IconList.Images.SetKeyName(16, "TitleImage.bmp")
        '
        'BottomPanel
        '
        Me.BottomPanel.Controls.Add(Me.ActionsPanel)
        Me.BottomPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BottomPanel.Location = New System.Drawing.Point(0, 0)
        Me.BottomPanel.Name = "BottomPanel"
        Me.BottomPanel.Size = New System.Drawing.Size(1046, 721)
        Me.BottomPanel.TabIndex = 15
        '
        'ActionsPanel
        '
        Me.ActionsPanel.BackColor = System.Drawing.SystemColors.Window
        Me.ActionsPanel.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.ActionsPanel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.ActionsPanel.Controls.Add(Me.HistoryActionsPanel)
        Me.ActionsPanel.Controls.Add(Me.TaskActionsPanel)
        Me.ActionsPanel.Controls.Add(ToolStrip1)
        Me.ActionsPanel.Controls.Add(Me.HistoryActionsToolStrip)
        Me.ActionsPanel.Controls.Add(Me.TaskActionsToolStrip)
        Me.ActionsPanel.Dock = System.Windows.Forms.DockStyle.Right
        Me.ActionsPanel.Location = New System.Drawing.Point(893, 0)
        Me.ActionsPanel.Name = "ActionsPanel"
        Me.ActionsPanel.Size = New System.Drawing.Size(153, 721)
        Me.ActionsPanel.TabIndex = 3
        Me.ActionsPanel.TabStop = True
        '
        'HistoryActionsPanel
        '
        Me.HistoryActionsPanel.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.HistoryActionsPanel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.HistoryActionsPanel.Controls.Add(Me.lblHistoryActions)
        Me.HistoryActionsPanel.Location = New System.Drawing.Point(0, 239)
        Me.HistoryActionsPanel.Name = "HistoryActionsPanel"
        Me.HistoryActionsPanel.Size = New System.Drawing.Size(155, 22)
        Me.HistoryActionsPanel.TabIndex = 7
        '
        'lblHistoryActions
        '
        Me.lblHistoryActions.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.lblHistoryActions.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHistoryActions.Location = New System.Drawing.Point(0, 2)
        Me.lblHistoryActions.Name = "lblHistoryActions"
        Me.lblHistoryActions.Size = New System.Drawing.Size(101, 13)
        Me.lblHistoryActions.TabIndex = 2
        Me.lblHistoryActions.Text = "History Actions"
        '
        'TaskActionsPanel
        '
        Me.TaskActionsPanel.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.TaskActionsPanel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TaskActionsPanel.Controls.Add(Me.lblTaskActions)
        Me.TaskActionsPanel.Location = New System.Drawing.Point(0, 23)
        Me.TaskActionsPanel.Name = "TaskActionsPanel"
        Me.TaskActionsPanel.Size = New System.Drawing.Size(155, 22)
        Me.TaskActionsPanel.TabIndex = 6
        '
        'lblTaskActions
        '
        Me.lblTaskActions.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.lblTaskActions.Font = New System.Drawing.Font("Tahoma", 8.5!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTaskActions.Location = New System.Drawing.Point(-2, 0)
        Me.lblTaskActions.Name = "lblTaskActions"
        Me.lblTaskActions.Size = New System.Drawing.Size(84, 14)
        Me.lblTaskActions.TabIndex = 5
        Me.lblTaskActions.Text = "Task Actions"
        '
        'HistoryActionsToolStrip
        '
        Me.HistoryActionsToolStrip.AutoSize = False
        Me.HistoryActionsToolStrip.BackColor = System.Drawing.SystemColors.Window
        Me.HistoryActionsToolStrip.Dock = System.Windows.Forms.DockStyle.None
        Me.HistoryActionsToolStrip.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.HistoryActionsToolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TaskActivityViewButton, Me.RefreshButton, Me.RemoveButton, Me.ToolStripSeparator2, Me.cmdRecentTasks})
        Me.HistoryActionsToolStrip.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.VerticalStackWithOverflow
        Me.HistoryActionsToolStrip.Location = New System.Drawing.Point(7, 272)
        Me.HistoryActionsToolStrip.Name = "HistoryActionsToolStrip"
        Me.HistoryActionsToolStrip.Size = New System.Drawing.Size(142, 123)
        Me.HistoryActionsToolStrip.TabIndex = 4
        '
        'TaskActivityViewButton
        '
        Me.TaskActivityViewButton.Image = CType(resources.GetObject("TaskActivityViewButton.Image"), System.Drawing.Image)
        Me.TaskActivityViewButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TaskActivityViewButton.Name = "TaskActivityViewButton"
        Me.TaskActivityViewButton.Size = New System.Drawing.Size(140, 20)
        Me.TaskActivityViewButton.Text = "Task &Activity View "
        Me.TaskActivityViewButton.ToolTipText = "Task Activity View"
        '
        'RefreshButton
        '
        Me.RefreshButton.Image = CType(resources.GetObject("RefreshButton.Image"), System.Drawing.Image)
        Me.RefreshButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.RefreshButton.Name = "RefreshButton"
        Me.RefreshButton.Size = New System.Drawing.Size(140, 20)
        Me.RefreshButton.Text = "Refre&sh                "
        Me.RefreshButton.ToolTipText = "Refresh "
        '
        'RemoveButton
        '
        Me.RemoveButton.Image = CType(resources.GetObject("RemoveButton.Image"), System.Drawing.Image)
        Me.RemoveButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.RemoveButton.Name = "RemoveButton"
        Me.RemoveButton.Size = New System.Drawing.Size(140, 20)
        Me.RemoveButton.Text = "Re&move               "
        Me.RemoveButton.ToolTipText = "Remove"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(140, 6)
        '
        'cmdRecentTasks
        '
        Me.cmdRecentTasks.Image = CType(resources.GetObject("cmdRecentTasks.Image"), System.Drawing.Image)
        Me.cmdRecentTasks.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdRecentTasks.Name = "cmdRecentTasks"
        Me.cmdRecentTasks.Size = New System.Drawing.Size(140, 20)
        Me.cmdRecentTasks.Text = "Tas&k Status         "
        '
        'TaskActionsToolStrip
        '
        Me.TaskActionsToolStrip.AutoSize = False
        Me.TaskActionsToolStrip.BackColor = System.Drawing.SystemColors.Window
        Me.TaskActionsToolStrip.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.TaskActionsToolStrip.Dock = System.Windows.Forms.DockStyle.None
        Me.TaskActionsToolStrip.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.TaskActionsToolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NewTaskButton, Me.EditTaskButton, Me.CopyTaskButton, Me.DeleteTaskButton, Me.CleanUpHistoryButton, Me.ToolStripSeparator4, Me.RunNowButton, Me.ToolStripSeparator1, Me.CreateWindowsTaskButton})
        Me.TaskActionsToolStrip.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.VerticalStackWithOverflow
        Me.TaskActionsToolStrip.Location = New System.Drawing.Point(7, 48)
        Me.TaskActionsToolStrip.Name = "TaskActionsToolStrip"
        Me.TaskActionsToolStrip.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional
        Me.TaskActionsToolStrip.Size = New System.Drawing.Size(143, 190)
        Me.TaskActionsToolStrip.TabIndex = 3
        '
        'NewTaskButton
        '
        Me.NewTaskButton.Image = CType(resources.GetObject("NewTaskButton.Image"), System.Drawing.Image)
        Me.NewTaskButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.NewTaskButton.Name = "NewTaskButton"
        Me.NewTaskButton.Size = New System.Drawing.Size(141, 20)
        Me.NewTaskButton.Text = "&New                  "
        Me.NewTaskButton.ToolTipText = "New Task"
        '
        'EditTaskButton
        '
        Me.EditTaskButton.Image = CType(resources.GetObject("EditTaskButton.Image"), System.Drawing.Image)
        Me.EditTaskButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.EditTaskButton.Name = "EditTaskButton"
        Me.EditTaskButton.Size = New System.Drawing.Size(141, 20)
        Me.EditTaskButton.Text = "Ed&it                  "
        Me.EditTaskButton.ToolTipText = "Edit Task"
        '
        'CopyTaskButton
        '
        Me.CopyTaskButton.Image = CType(resources.GetObject("CopyTaskButton.Image"), System.Drawing.Image)
        Me.CopyTaskButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.CopyTaskButton.Name = "CopyTaskButton"
        Me.CopyTaskButton.Size = New System.Drawing.Size(141, 20)
        Me.CopyTaskButton.Text = "&Copy                "
        Me.CopyTaskButton.ToolTipText = "Copy Task"
        '
        'DeleteTaskButton
        '
        Me.DeleteTaskButton.Image = CType(resources.GetObject("DeleteTaskButton.Image"), System.Drawing.Image)
        Me.DeleteTaskButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.DeleteTaskButton.Name = "DeleteTaskButton"
        Me.DeleteTaskButton.Size = New System.Drawing.Size(141, 20)
        Me.DeleteTaskButton.Text = "&Delete               "
        Me.DeleteTaskButton.ToolTipText = "Delete Task"
        '
        'CleanUpHistoryButton
        '
        Me.CleanUpHistoryButton.Image = CType(resources.GetObject("CleanUpHistoryButton.Image"), System.Drawing.Image)
        Me.CleanUpHistoryButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.CleanUpHistoryButton.Name = "CleanUpHistoryButton"
        Me.CleanUpHistoryButton.Size = New System.Drawing.Size(141, 20)
        Me.CleanUpHistoryButton.Text = "Clean&Up History"
        Me.CleanUpHistoryButton.ToolTipText = "CleanUp The Task History"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(141, 6)
        '
        'RunNowButton
        '
        Me.RunNowButton.Image = CType(resources.GetObject("RunNowButton.Image"), System.Drawing.Image)
        Me.RunNowButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.RunNowButton.Name = "RunNowButton"
        Me.RunNowButton.Size = New System.Drawing.Size(141, 20)
        Me.RunNowButton.Text = "&Run Now             "
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(141, 6)
        '
        'CreateWindowsTaskButton
        '
        Me.CreateWindowsTaskButton.AutoSize = False
        Me.CreateWindowsTaskButton.Image = CType(resources.GetObject("CreateWindowsTaskButton.Image"), System.Drawing.Image)
        Me.CreateWindowsTaskButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.CreateWindowsTaskButton.Name = "CreateWindowsTaskButton"
        Me.CreateWindowsTaskButton.Size = New System.Drawing.Size(145, 20)
        Me.CreateWindowsTaskButton.Text = "Create &Windows Task..."
        Me.CreateWindowsTaskButton.ToolTipText = "Create Windows Task"
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TasksMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(1046, 24)
        Me.MenuStrip1.TabIndex = 17
        Me.MenuStrip1.Text = "MenuStrip1"
        Me.MenuStrip1.Visible = False
        '
        'TasksMenuItem
        '
        Me.TasksMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AddToolStripMenuItem, Me.EditToolStripMenuItem, Me.DeleteToolStripMenuItem, Me.RunNowToolStripMenuItem})
        Me.TasksMenuItem.Name = "TasksMenuItem"
        Me.TasksMenuItem.Size = New System.Drawing.Size(53, 20)
        Me.TasksMenuItem.Text = "Tasks"
        Me.TasksMenuItem.Visible = False
        '
        'AddToolStripMenuItem
        '
        Me.AddToolStripMenuItem.Name = "AddToolStripMenuItem"
        Me.AddToolStripMenuItem.Size = New System.Drawing.Size(140, 22)
        Me.AddToolStripMenuItem.Text = "Add"
        '
        'EditToolStripMenuItem
        '
        Me.EditToolStripMenuItem.Name = "EditToolStripMenuItem"
        Me.EditToolStripMenuItem.Size = New System.Drawing.Size(140, 22)
        Me.EditToolStripMenuItem.Text = "Edit"
        '
        'DeleteToolStripMenuItem
        '
        Me.DeleteToolStripMenuItem.Name = "DeleteToolStripMenuItem"
        Me.DeleteToolStripMenuItem.Size = New System.Drawing.Size(140, 22)
        Me.DeleteToolStripMenuItem.Text = "Delete"
        '
        'RunNowToolStripMenuItem
        '
        Me.RunNowToolStripMenuItem.Name = "RunNowToolStripMenuItem"
        Me.RunNowToolStripMenuItem.Size = New System.Drawing.Size(140, 22)
        Me.RunNowToolStripMenuItem.Text = "Run Now"
        '
        'HSplitter
        '
        Me.HSplitter.Dock = System.Windows.Forms.DockStyle.Left
        Me.HSplitter.Location = New System.Drawing.Point(0, 0)
        Me.HSplitter.Name = "HSplitter"
        '
        'HSplitter.Panel1
        '
        Me.HSplitter.Panel1.Controls.Add(Me.VSplitter1)
        '
        'HSplitter.Panel2
        '
        Me.HSplitter.Panel2.Controls.Add(Me.VSplitter2)
        Me.HSplitter.Size = New System.Drawing.Size(891, 721)
        Me.HSplitter.SplitterDistance = 159
        Me.HSplitter.SplitterWidth = 1
        Me.HSplitter.TabIndex = 3
        '
        'VSplitter1
        '
        Me.VSplitter1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.VSplitter1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.VSplitter1.Location = New System.Drawing.Point(0, 0)
        Me.VSplitter1.Name = "VSplitter1"
        Me.VSplitter1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'VSplitter1.Panel1
        '
        Me.VSplitter1.Panel1.Controls.Add(Me.TasksPanel)
        Me.VSplitter1.Panel1.Controls.Add(Me.TasksTree)
        '
        'VSplitter1.Panel2
        '
        Me.VSplitter1.Panel2.Controls.Add(Me.RTextBox)
        Me.VSplitter1.Panel2.Controls.Add(Me.SchedulePanel)
        Me.VSplitter1.Size = New System.Drawing.Size(159, 721)
        Me.VSplitter1.SplitterDistance = 285
        Me.VSplitter1.SplitterWidth = 1
        Me.VSplitter1.TabIndex = 0
        '
        'TasksPanel
        '
        Me.TasksPanel.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.TasksPanel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TasksPanel.Controls.Add(Me.lblTasks)
        Me.TasksPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.TasksPanel.Location = New System.Drawing.Point(0, 0)
        Me.TasksPanel.Name = "TasksPanel"
        Me.TasksPanel.Size = New System.Drawing.Size(155, 22)
        Me.TasksPanel.TabIndex = 0
        '
        'lblTasks
        '
        Me.lblTasks.AutoSize = True
        Me.lblTasks.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.lblTasks.Font = New System.Drawing.Font("Tahoma", 8.5!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTasks.Location = New System.Drawing.Point(10, 3)
        Me.lblTasks.Name = "lblTasks"
        Me.lblTasks.Size = New System.Drawing.Size(40, 14)
        Me.lblTasks.TabIndex = 0
        Me.lblTasks.Text = "Tasks"
        '
        'TasksTree
        '
        Me.TasksTree.BackColor = System.Drawing.Color.White
        Me.TasksTree.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TasksTree.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.TasksTree.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TasksTree.HideSelection = False
        Me.TasksTree.ImageIndex = 0
        Me.TasksTree.ImageList = Me.IconList
        Me.TasksTree.Indent = 19
        Me.TasksTree.ItemHeight = 21
        Me.TasksTree.Location = New System.Drawing.Point(0, 4)
        Me.TasksTree.Name = "TasksTree"
        Me.TasksTree.SelectedImageIndex = 0
        Me.TasksTree.ShowLines = False
        Me.TasksTree.ShowPlusMinus = False
        Me.TasksTree.ShowRootLines = False
        Me.TasksTree.Size = New System.Drawing.Size(155, 277)
        Me.TasksTree.TabIndex = 1
        '
        'RTextBox
        '
        Me.RTextBox.BackColor = System.Drawing.Color.White
        Me.RTextBox.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.RTextBox.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.RTextBox.Location = New System.Drawing.Point(0, 23)
        Me.RTextBox.Name = "RTextBox"
        Me.RTextBox.ReadOnly = True
        Me.RTextBox.Size = New System.Drawing.Size(155, 408)
        Me.RTextBox.TabIndex = 0
        Me.RTextBox.TabStop = False
        Me.RTextBox.Text = ""
        '
        'SchedulePanel
        '
        Me.SchedulePanel.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.SchedulePanel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.SchedulePanel.Controls.Add(Me.lblTaskProperties)
        Me.SchedulePanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.SchedulePanel.Location = New System.Drawing.Point(0, 0)
        Me.SchedulePanel.Name = "SchedulePanel"
        Me.SchedulePanel.Size = New System.Drawing.Size(155, 22)
        Me.SchedulePanel.TabIndex = 0
        '
        'lblTaskProperties
        '
        Me.lblTaskProperties.AutoSize = True
        Me.lblTaskProperties.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.lblTaskProperties.Font = New System.Drawing.Font("Tahoma", 8.5!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTaskProperties.Location = New System.Drawing.Point(10, 3)
        Me.lblTaskProperties.Name = "lblTaskProperties"
        Me.lblTaskProperties.Size = New System.Drawing.Size(129, 14)
        Me.lblTaskProperties.TabIndex = 0
        Me.lblTaskProperties.Text = "Schedule Properties"
        '
        'VSplitter2
        '
        Me.VSplitter2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.VSplitter2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.VSplitter2.Location = New System.Drawing.Point(0, 0)
        Me.VSplitter2.Name = "VSplitter2"
        Me.VSplitter2.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'VSplitter2.Panel1
        '
        Me.VSplitter2.Panel1.Controls.Add(Me.ReportsPanel)
        Me.VSplitter2.Panel1.Controls.Add(Me.SettingsGrid)
        '
        'VSplitter2.Panel2
        '
        Me.VSplitter2.Panel2.Controls.Add(Me.HistoryPanel)
        Me.VSplitter2.Panel2.Controls.Add(Me.HistoryGrid)
        Me.VSplitter2.Size = New System.Drawing.Size(731, 721)
        Me.VSplitter2.SplitterDistance = 286
        Me.VSplitter2.SplitterWidth = 1
        Me.VSplitter2.TabIndex = 0
        '
        'ReportsPanel
        '
        Me.ReportsPanel.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.ReportsPanel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ReportsPanel.Controls.Add(Me.Label1)
        Me.ReportsPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.ReportsPanel.Location = New System.Drawing.Point(0, 0)
        Me.ReportsPanel.Name = "ReportsPanel"
        Me.ReportsPanel.Size = New System.Drawing.Size(727, 22)
        Me.ReportsPanel.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.5!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(10, 3)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(56, 14)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Reports"
        '
        'SettingsGrid
        '
        Me.SettingsGrid.AllowUserToAddRows = False
        Me.SettingsGrid.AllowUserToDeleteRows = False
        Me.SettingsGrid.AllowUserToResizeColumns = False
        Me.SettingsGrid.AllowUserToResizeRows = False
        Me.SettingsGrid.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        Me.SettingsGrid.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCells
        Me.SettingsGrid.BackgroundColor = System.Drawing.Color.White
        Me.SettingsGrid.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.SettingsGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.SettingsGrid.ColumnHeadersVisible = False
        Me.SettingsGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column5, Me.Column6})
        Me.SettingsGrid.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.SettingsGrid.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.SettingsGrid.Location = New System.Drawing.Point(0, -260)
        Me.SettingsGrid.MultiSelect = False
        Me.SettingsGrid.Name = "SettingsGrid"
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.GradientInactiveCaption
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.SettingsGrid.RowHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.SettingsGrid.RowHeadersVisible = False
        Me.SettingsGrid.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.SettingsGrid.ShowCellErrors = False
        Me.SettingsGrid.Size = New System.Drawing.Size(727, 542)
        Me.SettingsGrid.TabIndex = 0
        Me.SettingsGrid.TabStop = False
        '
        'Column5
        '
        Me.Column5.HeaderText = ""
        Me.Column5.Name = "Column5"
        Me.Column5.Width = 5
        '
        'Column6
        '
        Me.Column6.HeaderText = ""
        Me.Column6.Name = "Column6"
        Me.Column6.Width = 5
        '
        'HistoryPanel
        '
        Me.HistoryPanel.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.HistoryPanel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.HistoryPanel.Controls.Add(Me.Label2)
        Me.HistoryPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.HistoryPanel.Location = New System.Drawing.Point(0, 0)
        Me.HistoryPanel.Name = "HistoryPanel"
        Me.HistoryPanel.Size = New System.Drawing.Size(727, 22)
        Me.HistoryPanel.TabIndex = 0
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 8.5!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(10, 3)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(96, 14)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "History Details"
        '
        'HistoryGrid
        '
        Me.HistoryGrid.AllowUserToAddRows = False
        Me.HistoryGrid.AllowUserToDeleteRows = False
        Me.HistoryGrid.AllowUserToResizeRows = False
        Me.HistoryGrid.BackgroundColor = System.Drawing.Color.White
        Me.HistoryGrid.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.HistoryGrid.ColumnHeadersHeight = 20
        Me.HistoryGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.HistoryGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.StartTimeColumn, Me.EndTimeColumn, Me.StatusColumn, Me.Column3})
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.HistoryGrid.DefaultCellStyle = DataGridViewCellStyle2
        Me.HistoryGrid.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.HistoryGrid.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.HistoryGrid.Location = New System.Drawing.Point(0, 21)
        Me.HistoryGrid.MultiSelect = False
        Me.HistoryGrid.Name = "HistoryGrid"
        Me.HistoryGrid.RowHeadersVisible = False
        Me.HistoryGrid.RowHeadersWidth = 40
        Me.HistoryGrid.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.HistoryGrid.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.HistoryGrid.ShowCellErrors = False
        Me.HistoryGrid.Size = New System.Drawing.Size(727, 409)
        Me.HistoryGrid.TabIndex = 2
        '
        'StartTimeColumn
        '
        Me.StartTimeColumn.HeaderText = "Start Time"
        Me.StartTimeColumn.Name = "StartTimeColumn"
        Me.StartTimeColumn.ReadOnly = True
        Me.StartTimeColumn.Width = 150
        '
        'EndTimeColumn
        '
        Me.EndTimeColumn.HeaderText = "End Time"
        Me.EndTimeColumn.Name = "EndTimeColumn"
        Me.EndTimeColumn.ReadOnly = True
        Me.EndTimeColumn.Width = 150
        '
        'StatusColumn
        '
        Me.StatusColumn.HeaderText = "Status"
        Me.StatusColumn.Name = "StatusColumn"
        Me.StatusColumn.Width = 190
        '
        'Column3
        '
        Me.Column3.HeaderText = "View Log"
        Me.Column3.Name = "Column3"
        Me.Column3.ReadOnly = True
        Me.Column3.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.Column3.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.Column3.Width = 237
        '
        'BottomToolStripPanel
        '
        Me.BottomToolStripPanel.Location = New System.Drawing.Point(0, 0)
        Me.BottomToolStripPanel.Name = "BottomToolStripPanel"
        Me.BottomToolStripPanel.Orientation = System.Windows.Forms.Orientation.Horizontal
        Me.BottomToolStripPanel.RowMargin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.BottomToolStripPanel.Size = New System.Drawing.Size(0, 0)
        '
        'TopToolStripPanel
        '
        Me.TopToolStripPanel.Location = New System.Drawing.Point(0, 0)
        Me.TopToolStripPanel.Name = "TopToolStripPanel"
        Me.TopToolStripPanel.Orientation = System.Windows.Forms.Orientation.Horizontal
        Me.TopToolStripPanel.RowMargin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.TopToolStripPanel.Size = New System.Drawing.Size(0, 0)
        '
        'RightToolStripPanel
        '
        Me.RightToolStripPanel.Location = New System.Drawing.Point(0, 0)
        Me.RightToolStripPanel.Name = "RightToolStripPanel"
        Me.RightToolStripPanel.Orientation = System.Windows.Forms.Orientation.Horizontal
        Me.RightToolStripPanel.RowMargin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.RightToolStripPanel.Size = New System.Drawing.Size(0, 0)
        '
        'LeftToolStripPanel
        '
        Me.LeftToolStripPanel.Location = New System.Drawing.Point(0, 0)
        Me.LeftToolStripPanel.Name = "LeftToolStripPanel"
        Me.LeftToolStripPanel.Orientation = System.Windows.Forms.Orientation.Horizontal
        Me.LeftToolStripPanel.RowMargin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.LeftToolStripPanel.Size = New System.Drawing.Size(0, 0)
        '
        'ContentToolPanel
        '
        Me.ContentToolPanel.Size = New System.Drawing.Size(150, 150)
        '
        'TaskManagerForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1046, 721)
        Me.Controls.Add(Me.HSplitter)
        Me.Controls.Add(Me.BottomPanel)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "PRTaskManager"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Power Reports - Task Manager"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        ToolStrip1.ResumeLayout(False)
        ToolStrip1.PerformLayout()
        Me.BottomPanel.ResumeLayout(False)
        Me.ActionsPanel.ResumeLayout(False)
        Me.HistoryActionsPanel.ResumeLayout(False)
        Me.TaskActionsPanel.ResumeLayout(False)
        Me.HistoryActionsToolStrip.ResumeLayout(False)
        Me.HistoryActionsToolStrip.PerformLayout()
        Me.TaskActionsToolStrip.ResumeLayout(False)
        Me.TaskActionsToolStrip.PerformLayout()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.HSplitter.Panel1.ResumeLayout(False)
        Me.HSplitter.Panel2.ResumeLayout(False)
        Me.HSplitter.ResumeLayout(False)
        Me.VSplitter1.Panel1.ResumeLayout(False)
        Me.VSplitter1.Panel2.ResumeLayout(False)
        Me.VSplitter1.ResumeLayout(False)
        Me.TasksPanel.ResumeLayout(False)
        Me.TasksPanel.PerformLayout()
        Me.SchedulePanel.ResumeLayout(False)
        Me.SchedulePanel.PerformLayout()
        Me.VSplitter2.Panel1.ResumeLayout(False)
        Me.VSplitter2.Panel2.ResumeLayout(False)
        Me.VSplitter2.ResumeLayout(False)
        Me.ReportsPanel.ResumeLayout(False)
        Me.ReportsPanel.PerformLayout()
        CType(Me.SettingsGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.HistoryPanel.ResumeLayout(False)
        Me.HistoryPanel.PerformLayout()
        CType(Me.HistoryGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
