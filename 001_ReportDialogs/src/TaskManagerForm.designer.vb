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
        Me.ToolbarLabel = New System.Windows.Forms.ToolStripLabel()
        Me.CloseButton = New System.Windows.Forms.ToolStripButton()
        Me.IconList = New System.Windows.Forms.ImageList(Me._components)
        Me.MainPanel = New System.Windows.Forms.Panel()
        Me.SearchPanel = New System.Windows.Forms.Panel()
        Me.ProgressPanel = New System.Windows.Forms.Panel()
        Me.lblHistoryActions = New System.Windows.Forms.Label()
        Me.FilterPanel = New System.Windows.Forms.Panel()
        Me.FilterLabel = New System.Windows.Forms.Label()
        Me.SecondaryToolStrip = New System.Windows.Forms.ToolStrip()
        Me.TaskActivityViewButton = New System.Windows.Forms.ToolStripButton()
        Me.RefreshButton = New System.Windows.Forms.ToolStripButton()
        Me.RemoveButton = New System.Windows.Forms.ToolStripButton()
        Me.SecondSeparator = New System.Windows.Forms.ToolStripSeparator()
        Me.cmdRecentTasks = New System.Windows.Forms.ToolStripButton()
        Me.MainToolStrip = New System.Windows.Forms.ToolStrip()
        Me.NewTaskButton = New System.Windows.Forms.ToolStripButton()
        Me.EditTaskButton = New System.Windows.Forms.ToolStripButton()
        Me.CopyTaskButton = New System.Windows.Forms.ToolStripButton()
        Me.DeleteTaskButton = New System.Windows.Forms.ToolStripButton()
        Me.CleanUpHistoryButton = New System.Windows.Forms.ToolStripButton()
        Me.ThirdSeparator = New System.Windows.Forms.ToolStripSeparator()
        Me.RunNowButton = New System.Windows.Forms.ToolStripButton()
        Me.FirstSeparator = New System.Windows.Forms.ToolStripSeparator()
        Me.CreateWindowsTaskButton = New System.Windows.Forms.ToolStripButton()
        Me.MainMenu = New System.Windows.Forms.MenuStrip()
        Me.FileMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EditMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ViewMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HelpMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolsMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OuterSplitter = New System.Windows.Forms.SplitContainer()
        Me.InnerSplitter = New System.Windows.Forms.SplitContainer()
        Me.FooterPanel = New System.Windows.Forms.Panel()
        Me.StatusLabel = New System.Windows.Forms.Label()
        Me.TaskTree = New System.Windows.Forms.TreeView()
        Me.DetailsBox = New System.Windows.Forms.RichTextBox()
        Me.StatusPanel = New System.Windows.Forms.Panel()
        Me.TitleLabel = New System.Windows.Forms.Label()
        Me.ListSplitter = New System.Windows.Forms.SplitContainer()
        Me.DetailPanel = New System.Windows.Forms.Panel()
        Me.DetailLabel = New System.Windows.Forms.Label()
        Me.TaskGrid = New System.Windows.Forms.DataGridView()
        Me.TitleColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DateColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ListPanel = New System.Windows.Forms.Panel()
        Me.CountLabel = New System.Windows.Forms.Label()
        Me.HistoryGrid = New System.Windows.Forms.DataGridView()
        Me.NameColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.StatusColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ModifiedColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.LinkColumn = New System.Windows.Forms.DataGridViewLinkColumn()
        Me.TopToolPanel = New System.Windows.Forms.ToolStripPanel()
        Me.LeftToolPanel = New System.Windows.Forms.ToolStripPanel()
        Me.RightToolPanel = New System.Windows.Forms.ToolStripPanel()
        Me.BottomToolPanel = New System.Windows.Forms.ToolStripPanel()
        Me.ContentToolPanel = New System.Windows.Forms.ToolStripContentPanel()
        Dim ToolStrip1 As System.Windows.Forms.ToolStrip = New System.Windows.Forms.ToolStrip()
        ToolStrip1.SuspendLayout()
        Me.MainPanel.SuspendLayout()
        Me.SearchPanel.SuspendLayout()
        Me.ProgressPanel.SuspendLayout()
        Me.FilterPanel.SuspendLayout()
        Me.SecondaryToolStrip.SuspendLayout()
        Me.MainToolStrip.SuspendLayout()
        Me.MainMenu.SuspendLayout()
        Me.OuterSplitter.Panel1.SuspendLayout()
        Me.OuterSplitter.Panel2.SuspendLayout()
        Me.OuterSplitter.SuspendLayout()
        Me.InnerSplitter.Panel1.SuspendLayout()
        Me.InnerSplitter.Panel2.SuspendLayout()
        Me.InnerSplitter.SuspendLayout()
        Me.FooterPanel.SuspendLayout()
        Me.StatusPanel.SuspendLayout()
        Me.ListSplitter.Panel1.SuspendLayout()
        Me.ListSplitter.Panel2.SuspendLayout()
        Me.ListSplitter.SuspendLayout()
        Me.DetailPanel.SuspendLayout()
        CType(Me.TaskGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ListPanel.SuspendLayout()
        CType(Me.HistoryGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ToolStrip1
        '
        ToolStrip1.AutoSize = False
        ToolStrip1.BackColor = System.Drawing.SystemColors.MenuBar
        ToolStrip1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        ToolStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolbarLabel, Me.CloseButton})
        ToolStrip1.Location = New System.Drawing.Point(0, 0)
        ToolStrip1.Name = "ToolStrip1"
        ToolStrip1.Size = New System.Drawing.Size(149, 22)
        ToolStrip1.TabIndex = 0
        '
        'ToolbarLabel
        '
        Me.ToolbarLabel.BackColor = System.Drawing.SystemColors.Menu
        Me.ToolbarLabel.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        Me.ToolbarLabel.ForeColor = System.Drawing.SystemColors.MenuText
        Me.ToolbarLabel.Name = "ActionsPaneLabel"
        Me.ToolbarLabel.Size = New System.Drawing.Size(123, 19)
        Me.ToolbarLabel.Text = "Actions Pane         "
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
        'MainPanel
        '
        Me.MainPanel.Controls.Add(Me.SearchPanel)
        Me.MainPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MainPanel.Location = New System.Drawing.Point(0, 0)
        Me.MainPanel.Name = "BottomPanel"
        Me.MainPanel.Size = New System.Drawing.Size(1046, 721)
        Me.MainPanel.TabIndex = 15
        '
        'SearchPanel
        '
        Me.SearchPanel.BackColor = System.Drawing.SystemColors.Window
        Me.SearchPanel.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.SearchPanel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.SearchPanel.Controls.Add(Me.ProgressPanel)
        Me.SearchPanel.Controls.Add(Me.FilterPanel)
        Me.SearchPanel.Controls.Add(ToolStrip1)
        Me.SearchPanel.Controls.Add(Me.SecondaryToolStrip)
        Me.SearchPanel.Controls.Add(Me.MainToolStrip)
        Me.SearchPanel.Dock = System.Windows.Forms.DockStyle.Right
        Me.SearchPanel.Location = New System.Drawing.Point(893, 0)
        Me.SearchPanel.Name = "ActionsPanel"
        Me.SearchPanel.Size = New System.Drawing.Size(153, 721)
        Me.SearchPanel.TabIndex = 3
        Me.SearchPanel.TabStop = True
        '
        'ProgressPanel
        '
        Me.ProgressPanel.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.ProgressPanel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ProgressPanel.Controls.Add(Me.lblHistoryActions)
        Me.ProgressPanel.Location = New System.Drawing.Point(0, 239)
        Me.ProgressPanel.Name = "HistoryActionsPanel"
        Me.ProgressPanel.Size = New System.Drawing.Size(155, 22)
        Me.ProgressPanel.TabIndex = 7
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
        'FilterPanel
        '
        Me.FilterPanel.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.FilterPanel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.FilterPanel.Controls.Add(Me.FilterLabel)
        Me.FilterPanel.Location = New System.Drawing.Point(0, 23)
        Me.FilterPanel.Name = "TaskActionsPanel"
        Me.FilterPanel.Size = New System.Drawing.Size(155, 22)
        Me.FilterPanel.TabIndex = 6
        '
        'FilterLabel
        '
        Me.FilterLabel.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.FilterLabel.Font = New System.Drawing.Font("Tahoma", 8.5!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FilterLabel.Location = New System.Drawing.Point(-2, 0)
        Me.FilterLabel.Name = "lblTaskActions"
        Me.FilterLabel.Size = New System.Drawing.Size(84, 14)
        Me.FilterLabel.TabIndex = 5
        Me.FilterLabel.Text = "Task Actions"
        '
        'SecondaryToolStrip
        '
        Me.SecondaryToolStrip.AutoSize = False
        Me.SecondaryToolStrip.BackColor = System.Drawing.SystemColors.Window
        Me.SecondaryToolStrip.Dock = System.Windows.Forms.DockStyle.None
        Me.SecondaryToolStrip.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.SecondaryToolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TaskActivityViewButton, Me.RefreshButton, Me.RemoveButton, Me.SecondSeparator, Me.cmdRecentTasks})
        Me.SecondaryToolStrip.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.VerticalStackWithOverflow
        Me.SecondaryToolStrip.Location = New System.Drawing.Point(7, 272)
        Me.SecondaryToolStrip.Name = "HistoryActionsToolStrip"
        Me.SecondaryToolStrip.Size = New System.Drawing.Size(142, 123)
        Me.SecondaryToolStrip.TabIndex = 4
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
        'SecondSeparator
        '
        Me.SecondSeparator.Name = "ToolStripSeparator2"
        Me.SecondSeparator.Size = New System.Drawing.Size(140, 6)
        '
        'cmdRecentTasks
        '
        Me.cmdRecentTasks.Image = CType(resources.GetObject("cmdRecentTasks.Image"), System.Drawing.Image)
        Me.cmdRecentTasks.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdRecentTasks.Name = "cmdRecentTasks"
        Me.cmdRecentTasks.Size = New System.Drawing.Size(140, 20)
        Me.cmdRecentTasks.Text = "Tas&k Status         "
        '
        'MainToolStrip
        '
        Me.MainToolStrip.AutoSize = False
        Me.MainToolStrip.BackColor = System.Drawing.SystemColors.Window
        Me.MainToolStrip.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.MainToolStrip.Dock = System.Windows.Forms.DockStyle.None
        Me.MainToolStrip.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.MainToolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NewTaskButton, Me.EditTaskButton, Me.CopyTaskButton, Me.DeleteTaskButton, Me.CleanUpHistoryButton, Me.ThirdSeparator, Me.RunNowButton, Me.FirstSeparator, Me.CreateWindowsTaskButton})
        Me.MainToolStrip.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.VerticalStackWithOverflow
        Me.MainToolStrip.Location = New System.Drawing.Point(7, 48)
        Me.MainToolStrip.Name = "TaskActionsToolStrip"
        Me.MainToolStrip.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional
        Me.MainToolStrip.Size = New System.Drawing.Size(143, 190)
        Me.MainToolStrip.TabIndex = 3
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
        'ThirdSeparator
        '
        Me.ThirdSeparator.Name = "ToolStripSeparator4"
        Me.ThirdSeparator.Size = New System.Drawing.Size(141, 6)
        '
        'RunNowButton
        '
        Me.RunNowButton.Image = CType(resources.GetObject("RunNowButton.Image"), System.Drawing.Image)
        Me.RunNowButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.RunNowButton.Name = "RunNowButton"
        Me.RunNowButton.Size = New System.Drawing.Size(141, 20)
        Me.RunNowButton.Text = "&Run Now             "
        '
        'FirstSeparator
        '
        Me.FirstSeparator.Name = "ToolStripSeparator1"
        Me.FirstSeparator.Size = New System.Drawing.Size(141, 6)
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
        'MainMenu
        '
        Me.MainMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileMenuItem})
        Me.MainMenu.Location = New System.Drawing.Point(0, 0)
        Me.MainMenu.Name = "MenuStrip1"
        Me.MainMenu.Size = New System.Drawing.Size(1046, 24)
        Me.MainMenu.TabIndex = 17
        Me.MainMenu.Text = "MenuStrip1"
        Me.MainMenu.Visible = False
        '
        'FileMenuItem
        '
        Me.FileMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.EditMenuItem, Me.ViewMenuItem, Me.HelpMenuItem, Me.ToolsMenuItem})
        Me.FileMenuItem.Name = "TasksMenuItem"
        Me.FileMenuItem.Size = New System.Drawing.Size(53, 20)
        Me.FileMenuItem.Text = "Tasks"
        Me.FileMenuItem.Visible = False
        '
        'EditMenuItem
        '
        Me.EditMenuItem.Name = "AddToolStripMenuItem"
        Me.EditMenuItem.Size = New System.Drawing.Size(140, 22)
        Me.EditMenuItem.Text = "Add"
        '
        'ViewMenuItem
        '
        Me.ViewMenuItem.Name = "EditToolStripMenuItem"
        Me.ViewMenuItem.Size = New System.Drawing.Size(140, 22)
        Me.ViewMenuItem.Text = "Edit"
        '
        'HelpMenuItem
        '
        Me.HelpMenuItem.Name = "DeleteToolStripMenuItem"
        Me.HelpMenuItem.Size = New System.Drawing.Size(140, 22)
        Me.HelpMenuItem.Text = "Delete"
        '
        'ToolsMenuItem
        '
        Me.ToolsMenuItem.Name = "RunNowToolStripMenuItem"
        Me.ToolsMenuItem.Size = New System.Drawing.Size(140, 22)
        Me.ToolsMenuItem.Text = "Run Now"
        '
        'OuterSplitter
        '
        Me.OuterSplitter.Dock = System.Windows.Forms.DockStyle.Left
        Me.OuterSplitter.Location = New System.Drawing.Point(0, 0)
        Me.OuterSplitter.Name = "HSplitter"
        '
        'OuterSplitter.Panel1
        '
        Me.OuterSplitter.Panel1.Controls.Add(Me.InnerSplitter)
        '
        'OuterSplitter.Panel2
        '
        Me.OuterSplitter.Panel2.Controls.Add(Me.ListSplitter)
        Me.OuterSplitter.Size = New System.Drawing.Size(891, 721)
        Me.OuterSplitter.SplitterDistance = 159
        Me.OuterSplitter.SplitterWidth = 1
        Me.OuterSplitter.TabIndex = 3
        '
        'InnerSplitter
        '
        Me.InnerSplitter.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.InnerSplitter.Dock = System.Windows.Forms.DockStyle.Fill
        Me.InnerSplitter.Location = New System.Drawing.Point(0, 0)
        Me.InnerSplitter.Name = "VSplitter1"
        Me.InnerSplitter.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'InnerSplitter.Panel1
        '
        Me.InnerSplitter.Panel1.Controls.Add(Me.FooterPanel)
        Me.InnerSplitter.Panel1.Controls.Add(Me.TaskTree)
        '
        'InnerSplitter.Panel2
        '
        Me.InnerSplitter.Panel2.Controls.Add(Me.DetailsBox)
        Me.InnerSplitter.Panel2.Controls.Add(Me.StatusPanel)
        Me.InnerSplitter.Size = New System.Drawing.Size(159, 721)
        Me.InnerSplitter.SplitterDistance = 285
        Me.InnerSplitter.SplitterWidth = 1
        Me.InnerSplitter.TabIndex = 0
        '
        'FooterPanel
        '
        Me.FooterPanel.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.FooterPanel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.FooterPanel.Controls.Add(Me.StatusLabel)
        Me.FooterPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.FooterPanel.Location = New System.Drawing.Point(0, 0)
        Me.FooterPanel.Name = "TasksPanel"
        Me.FooterPanel.Size = New System.Drawing.Size(155, 22)
        Me.FooterPanel.TabIndex = 0
        '
        'StatusLabel
        '
        Me.StatusLabel.AutoSize = True
        Me.StatusLabel.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.StatusLabel.Font = New System.Drawing.Font("Tahoma", 8.5!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.StatusLabel.Location = New System.Drawing.Point(10, 3)
        Me.StatusLabel.Name = "lblTasks"
        Me.StatusLabel.Size = New System.Drawing.Size(40, 14)
        Me.StatusLabel.TabIndex = 0
        Me.StatusLabel.Text = "Tasks"
        '
        'TaskTree
        '
        Me.TaskTree.BackColor = System.Drawing.Color.White
        Me.TaskTree.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TaskTree.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.TaskTree.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TaskTree.HideSelection = False
        Me.TaskTree.ImageIndex = 0
        Me.TaskTree.ImageList = Me.IconList
        Me.TaskTree.Indent = 19
        Me.TaskTree.ItemHeight = 21
        Me.TaskTree.Location = New System.Drawing.Point(0, 4)
        Me.TaskTree.Name = "TasksTree"
        Me.TaskTree.SelectedImageIndex = 0
        Me.TaskTree.ShowLines = False
        Me.TaskTree.ShowPlusMinus = False
        Me.TaskTree.ShowRootLines = False
        Me.TaskTree.Size = New System.Drawing.Size(155, 277)
        Me.TaskTree.TabIndex = 1
        '
        'DetailsBox
        '
        Me.DetailsBox.BackColor = System.Drawing.Color.White
        Me.DetailsBox.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.DetailsBox.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.DetailsBox.Location = New System.Drawing.Point(0, 23)
        Me.DetailsBox.Name = "RTextBox"
        Me.DetailsBox.ReadOnly = True
        Me.DetailsBox.Size = New System.Drawing.Size(155, 408)
        Me.DetailsBox.TabIndex = 0
        Me.DetailsBox.TabStop = False
        Me.DetailsBox.Text = ""
        '
        'StatusPanel
        '
        Me.StatusPanel.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.StatusPanel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.StatusPanel.Controls.Add(Me.TitleLabel)
        Me.StatusPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.StatusPanel.Location = New System.Drawing.Point(0, 0)
        Me.StatusPanel.Name = "SchedulePanel"
        Me.StatusPanel.Size = New System.Drawing.Size(155, 22)
        Me.StatusPanel.TabIndex = 0
        '
        'TitleLabel
        '
        Me.TitleLabel.AutoSize = True
        Me.TitleLabel.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.TitleLabel.Font = New System.Drawing.Font("Tahoma", 8.5!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TitleLabel.Location = New System.Drawing.Point(10, 3)
        Me.TitleLabel.Name = "lblTaskProperties"
        Me.TitleLabel.Size = New System.Drawing.Size(129, 14)
        Me.TitleLabel.TabIndex = 0
        Me.TitleLabel.Text = "Schedule Properties"
        '
        'ListSplitter
        '
        Me.ListSplitter.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.ListSplitter.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ListSplitter.Location = New System.Drawing.Point(0, 0)
        Me.ListSplitter.Name = "VSplitter2"
        Me.ListSplitter.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'ListSplitter.Panel1
        '
        Me.ListSplitter.Panel1.Controls.Add(Me.DetailPanel)
        Me.ListSplitter.Panel1.Controls.Add(Me.TaskGrid)
        '
        'ListSplitter.Panel2
        '
        Me.ListSplitter.Panel2.Controls.Add(Me.ListPanel)
        Me.ListSplitter.Panel2.Controls.Add(Me.HistoryGrid)
        Me.ListSplitter.Size = New System.Drawing.Size(731, 721)
        Me.ListSplitter.SplitterDistance = 286
        Me.ListSplitter.SplitterWidth = 1
        Me.ListSplitter.TabIndex = 0
        '
        'DetailPanel
        '
        Me.DetailPanel.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.DetailPanel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.DetailPanel.Controls.Add(Me.DetailLabel)
        Me.DetailPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.DetailPanel.Location = New System.Drawing.Point(0, 0)
        Me.DetailPanel.Name = "ReportsPanel"
        Me.DetailPanel.Size = New System.Drawing.Size(727, 22)
        Me.DetailPanel.TabIndex = 0
        '
        'DetailLabel
        '
        Me.DetailLabel.AutoSize = True
        Me.DetailLabel.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.DetailLabel.Font = New System.Drawing.Font("Tahoma", 8.5!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DetailLabel.Location = New System.Drawing.Point(10, 3)
        Me.DetailLabel.Name = "Label1"
        Me.DetailLabel.Size = New System.Drawing.Size(56, 14)
        Me.DetailLabel.TabIndex = 0
        Me.DetailLabel.Text = "Reports"
        '
        'TaskGrid
        '
        Me.TaskGrid.AllowUserToAddRows = False
        Me.TaskGrid.AllowUserToDeleteRows = False
        Me.TaskGrid.AllowUserToResizeColumns = False
        Me.TaskGrid.AllowUserToResizeRows = False
        Me.TaskGrid.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        Me.TaskGrid.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCells
        Me.TaskGrid.BackgroundColor = System.Drawing.Color.White
        Me.TaskGrid.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TaskGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.TaskGrid.ColumnHeadersVisible = False
        Me.TaskGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.TitleColumn, Me.DateColumn})
        Me.TaskGrid.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.TaskGrid.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.TaskGrid.Location = New System.Drawing.Point(0, -260)
        Me.TaskGrid.MultiSelect = False
        Me.TaskGrid.Name = "SettingsGrid"
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.GradientInactiveCaption
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.TaskGrid.RowHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.TaskGrid.RowHeadersVisible = False
        Me.TaskGrid.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.TaskGrid.ShowCellErrors = False
        Me.TaskGrid.Size = New System.Drawing.Size(727, 542)
        Me.TaskGrid.TabIndex = 0
        Me.TaskGrid.TabStop = False
        '
        'TitleColumn
        '
        Me.TitleColumn.HeaderText = ""
        Me.TitleColumn.Name = "Column5"
        Me.TitleColumn.Width = 5
        '
        'DateColumn
        '
        Me.DateColumn.HeaderText = ""
        Me.DateColumn.Name = "Column6"
        Me.DateColumn.Width = 5
        '
        'ListPanel
        '
        Me.ListPanel.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.ListPanel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ListPanel.Controls.Add(Me.CountLabel)
        Me.ListPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.ListPanel.Location = New System.Drawing.Point(0, 0)
        Me.ListPanel.Name = "HistoryPanel"
        Me.ListPanel.Size = New System.Drawing.Size(727, 22)
        Me.ListPanel.TabIndex = 0
        '
        'CountLabel
        '
        Me.CountLabel.AutoSize = True
        Me.CountLabel.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.CountLabel.Font = New System.Drawing.Font("Tahoma", 8.5!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CountLabel.Location = New System.Drawing.Point(10, 3)
        Me.CountLabel.Name = "Label2"
        Me.CountLabel.Size = New System.Drawing.Size(96, 14)
        Me.CountLabel.TabIndex = 0
        Me.CountLabel.Text = "History Details"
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
        Me.HistoryGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.NameColumn, Me.StatusColumn, Me.ModifiedColumn, Me.LinkColumn})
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
        'NameColumn
        '
        Me.NameColumn.HeaderText = "Start Time"
        Me.NameColumn.Name = "StartTimeColumn"
        Me.NameColumn.ReadOnly = True
        Me.NameColumn.Width = 150
        '
        'StatusColumn
        '
        Me.StatusColumn.HeaderText = "End Time"
        Me.StatusColumn.Name = "EndTimeColumn"
        Me.StatusColumn.ReadOnly = True
        Me.StatusColumn.Width = 150
        '
        'ModifiedColumn
        '
        Me.ModifiedColumn.HeaderText = "Status"
        Me.ModifiedColumn.Name = "StatusColumn"
        Me.ModifiedColumn.Width = 190
        '
        'LinkColumn
        '
        Me.LinkColumn.HeaderText = "View Log"
        Me.LinkColumn.Name = "Column3"
        Me.LinkColumn.ReadOnly = True
        Me.LinkColumn.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.LinkColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.LinkColumn.Width = 237
        '
        'TopToolPanel
        '
        Me.TopToolPanel.Location = New System.Drawing.Point(0, 0)
        Me.TopToolPanel.Name = "BottomToolStripPanel"
        Me.TopToolPanel.Orientation = System.Windows.Forms.Orientation.Horizontal
        Me.TopToolPanel.RowMargin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.TopToolPanel.Size = New System.Drawing.Size(0, 0)
        '
        'LeftToolPanel
        '
        Me.LeftToolPanel.Location = New System.Drawing.Point(0, 0)
        Me.LeftToolPanel.Name = "TopToolStripPanel"
        Me.LeftToolPanel.Orientation = System.Windows.Forms.Orientation.Horizontal
        Me.LeftToolPanel.RowMargin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.LeftToolPanel.Size = New System.Drawing.Size(0, 0)
        '
        'RightToolPanel
        '
        Me.RightToolPanel.Location = New System.Drawing.Point(0, 0)
        Me.RightToolPanel.Name = "RightToolStripPanel"
        Me.RightToolPanel.Orientation = System.Windows.Forms.Orientation.Horizontal
        Me.RightToolPanel.RowMargin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.RightToolPanel.Size = New System.Drawing.Size(0, 0)
        '
        'BottomToolPanel
        '
        Me.BottomToolPanel.Location = New System.Drawing.Point(0, 0)
        Me.BottomToolPanel.Name = "LeftToolStripPanel"
        Me.BottomToolPanel.Orientation = System.Windows.Forms.Orientation.Horizontal
        Me.BottomToolPanel.RowMargin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.BottomToolPanel.Size = New System.Drawing.Size(0, 0)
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
        Me.Controls.Add(Me.OuterSplitter)
        Me.Controls.Add(Me.MainPanel)
        Me.Controls.Add(Me.MainMenu)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MainMenu
        Me.Name = "PRTaskManager"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Power Reports - Task Manager"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        ToolStrip1.ResumeLayout(False)
        ToolStrip1.PerformLayout()
        Me.MainPanel.ResumeLayout(False)
        Me.SearchPanel.ResumeLayout(False)
        Me.ProgressPanel.ResumeLayout(False)
        Me.FilterPanel.ResumeLayout(False)
        Me.SecondaryToolStrip.ResumeLayout(False)
        Me.SecondaryToolStrip.PerformLayout()
        Me.MainToolStrip.ResumeLayout(False)
        Me.MainToolStrip.PerformLayout()
        Me.MainMenu.ResumeLayout(False)
        Me.MainMenu.PerformLayout()
        Me.OuterSplitter.Panel1.ResumeLayout(False)
        Me.OuterSplitter.Panel2.ResumeLayout(False)
        Me.OuterSplitter.ResumeLayout(False)
        Me.InnerSplitter.Panel1.ResumeLayout(False)
        Me.InnerSplitter.Panel2.ResumeLayout(False)
        Me.InnerSplitter.ResumeLayout(False)
        Me.FooterPanel.ResumeLayout(False)
        Me.FooterPanel.PerformLayout()
        Me.StatusPanel.ResumeLayout(False)
        Me.StatusPanel.PerformLayout()
        Me.ListSplitter.Panel1.ResumeLayout(False)
        Me.ListSplitter.Panel2.ResumeLayout(False)
        Me.ListSplitter.ResumeLayout(False)
        Me.DetailPanel.ResumeLayout(False)
        Me.DetailPanel.PerformLayout()
        CType(Me.TaskGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ListPanel.ResumeLayout(False)
        Me.ListPanel.PerformLayout()
        CType(Me.HistoryGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
