<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ListForm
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ListForm))
        Me.PnlVSGrid = New System.Windows.Forms.Panel()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.CmdModifiyToolStrip = New System.Windows.Forms.ToolStripButton()
        Me.CmdGoToolStrip = New System.Windows.Forms.ToolStripButton()
        Me.CmdGo = New System.Windows.Forms.Button()
        Me.PanelInput = New System.Windows.Forms.Panel()
        Me.ReportAvailableSinceDatePanel = New System.Windows.Forms.Panel()
        Me.LblReportAvailableSinceDate = New System.Windows.Forms.Label()
        Me.LblChangeLogReportDataSince = New System.Windows.Forms.Label()
        Me.DaysPanel = New System.Windows.Forms.Panel()
        Me.LblDateRange = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.CmdModify = New System.Windows.Forms.Button()
        Me.LblLast = New System.Windows.Forms.Label()
        Me.GroupByPanel = New System.Windows.Forms.Panel()
        Me.CmbGrpBy = New System.Windows.Forms.ComboBox()
        Me.LblGroupBy = New System.Windows.Forms.Label()
        Me.TxtScope = New System.Windows.Forms.TextBox()
        Me.LblScope = New System.Windows.Forms.Label()
        Me.TxtURL = New System.Windows.Forms.TextBox()
        Me.TxtReportName = New System.Windows.Forms.TextBox()
        Me.LblReportName = New System.Windows.Forms.Label()
        Me.LblURL = New System.Windows.Forms.Label()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.ListGrid = New System.Windows.Forms.DataGridView()
        Me.PnlVSGrid.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.PanelInput.SuspendLayout()
        Me.ReportAvailableSinceDatePanel.SuspendLayout()
        Me.DaysPanel.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.GroupByPanel.SuspendLayout()
        CType(Me.ListGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PnlVSGrid
        '
        Me.PnlVSGrid.Controls.Add(Me.ToolStrip1)
        Me.PnlVSGrid.Controls.Add(Me.ListGrid)
        Me.PnlVSGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PnlVSGrid.Location = New System.Drawing.Point(0, 60)
        Me.PnlVSGrid.Name = "pnlVSGrid"
        Me.PnlVSGrid.Size = New System.Drawing.Size(804, 525)
        Me.PnlVSGrid.TabIndex = 28
        '
        'ToolStrip1
        '
        Me.ToolStrip1.AutoSize = False
        Me.ToolStrip1.BackColor = System.Drawing.SystemColors.Control
        Me.ToolStrip1.Dock = System.Windows.Forms.DockStyle.None
        Me.ToolStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CmdModifiyToolStrip, Me.CmdGoToolStrip})
        Me.ToolStrip1.Location = New System.Drawing.Point(406, 96)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Padding = New System.Windows.Forms.Padding(0)
        Me.ToolStrip1.Size = New System.Drawing.Size(58, 26)
        Me.ToolStrip1.TabIndex = 1
        Me.ToolStrip1.Visible = False
        '
        'CmdModifiyToolStrip
        '
        Me.CmdModifiyToolStrip.AutoSize = False
        Me.CmdModifiyToolStrip.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.CmdModifiyToolStrip.Image = CType(resources.GetObject("cmdModifiyToolStrip.Image"), System.Drawing.Image)
        Me.CmdModifiyToolStrip.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.CmdModifiyToolStrip.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.CmdModifiyToolStrip.Margin = New System.Windows.Forms.Padding(0)
        Me.CmdModifiyToolStrip.Name = "cmdModifiyToolStrip"
        Me.CmdModifiyToolStrip.Size = New System.Drawing.Size(28, 23)
        '
        'CmdGoToolStrip
        '
        Me.CmdGoToolStrip.AutoSize = False
        Me.CmdGoToolStrip.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.CmdGoToolStrip.Image = CType(resources.GetObject("cmdGoToolStrip.Image"), System.Drawing.Image)
        Me.CmdGoToolStrip.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.CmdGoToolStrip.Margin = New System.Windows.Forms.Padding(0)
        Me.CmdGoToolStrip.Name = "cmdGoToolStrip"
        Me.CmdGoToolStrip.Size = New System.Drawing.Size(28, 23)
        '
        'CmdGo
        '
        Me.CmdGo.AccessibleRole = System.Windows.Forms.AccessibleRole.None
        Me.CmdGo.BackgroundImage = CType(resources.GetObject("cmdGo.BackgroundImage"), System.Drawing.Image)
        Me.CmdGo.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.CmdGo.CausesValidation = False
        Me.CmdGo.Dock = System.Windows.Forms.DockStyle.Right
        Me.CmdGo.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.CmdGo.Location = New System.Drawing.Point(33, 0)
        Me.CmdGo.Name = "cmdGo"
        Me.CmdGo.Size = New System.Drawing.Size(27, 27)
        Me.CmdGo.TabIndex = 2
        Me.CmdGo.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.CmdGo.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.ToolTip1.SetToolTip(Me.CmdGo, "Go")
        Me.CmdGo.UseVisualStyleBackColor = True
        '
        'PanelInput
        '
        Me.PanelInput.BackColor = System.Drawing.SystemColors.Control
        Me.PanelInput.Controls.Add(Me.ReportAvailableSinceDatePanel)
        Me.PanelInput.Controls.Add(Me.DaysPanel)
        Me.PanelInput.Controls.Add(Me.GroupByPanel)
        Me.PanelInput.Controls.Add(Me.TxtScope)
        Me.PanelInput.Controls.Add(Me.LblScope)
        Me.PanelInput.Controls.Add(Me.TxtURL)
        Me.PanelInput.Controls.Add(Me.TxtReportName)
        Me.PanelInput.Controls.Add(Me.LblReportName)
        Me.PanelInput.Controls.Add(Me.LblURL)
        Me.PanelInput.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelInput.Location = New System.Drawing.Point(0, 0)
        Me.PanelInput.Name = "Panel_Input"
        Me.PanelInput.Size = New System.Drawing.Size(804, 60)
        Me.PanelInput.TabIndex = 0
        '
        'ReportAvailableSinceDatePanel
        '
        Me.ReportAvailableSinceDatePanel.Controls.Add(Me.LblReportAvailableSinceDate)
        Me.ReportAvailableSinceDatePanel.Controls.Add(Me.LblChangeLogReportDataSince)
        Me.ReportAvailableSinceDatePanel.Location = New System.Drawing.Point(558, 7)
        Me.ReportAvailableSinceDatePanel.Name = "ReportAvailableSinceDatePanel"
        Me.ReportAvailableSinceDatePanel.Size = New System.Drawing.Size(323, 21)
        Me.ReportAvailableSinceDatePanel.TabIndex = 29
        Me.ReportAvailableSinceDatePanel.Visible = False
        '
        'LblReportAvailableSinceDate
        '
        Me.LblReportAvailableSinceDate.AutoSize = True
        Me.LblReportAvailableSinceDate.Location = New System.Drawing.Point(127, 4)
        Me.LblReportAvailableSinceDate.Name = "lblReportAvailableSinceDate"
        Me.LblReportAvailableSinceDate.Size = New System.Drawing.Size(0, 13)
        Me.LblReportAvailableSinceDate.TabIndex = 30
        '
        'LblChangeLogReportDataSince
        '
        Me.LblChangeLogReportDataSince.AutoSize = True
        Me.LblChangeLogReportDataSince.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.LblChangeLogReportDataSince.Location = New System.Drawing.Point(-1, 4)
        Me.LblChangeLogReportDataSince.Name = "lblChangeLogReportDataSince"
        Me.LblChangeLogReportDataSince.Size = New System.Drawing.Size(127, 13)
        Me.LblChangeLogReportDataSince.TabIndex = 29
        Me.LblChangeLogReportDataSince.Text = "Data available since:"
        '
        'DaysPanel
        '
        Me.DaysPanel.Controls.Add(Me.LblDateRange)
        Me.DaysPanel.Controls.Add(Me.Panel1)
        Me.DaysPanel.Controls.Add(Me.LblLast)
        Me.DaysPanel.Location = New System.Drawing.Point(555, 30)
        Me.DaysPanel.Name = "DaysPanel"
        Me.DaysPanel.Size = New System.Drawing.Size(212, 27)
        Me.DaysPanel.TabIndex = 7
        Me.DaysPanel.Visible = False
        '
        'LblDateRange
        '
        Me.LblDateRange.AutoSize = True
        Me.LblDateRange.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblDateRange.Location = New System.Drawing.Point(-1, 7)
        Me.LblDateRange.Name = "lblDateRange"
        Me.LblDateRange.Size = New System.Drawing.Size(74, 13)
        Me.LblDateRange.TabIndex = 18
        Me.LblDateRange.Text = "Date range:"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.CmdModify)
        Me.Panel1.Controls.Add(Me.CmdGo)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel1.Location = New System.Drawing.Point(152, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(60, 27)
        Me.Panel1.TabIndex = 17
        '
        'CmdModify
        '
        Me.CmdModify.BackgroundImage = CType(resources.GetObject("cmdModify.BackgroundImage"), System.Drawing.Image)
        Me.CmdModify.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.CmdModify.Dock = System.Windows.Forms.DockStyle.Left
        Me.CmdModify.FlatAppearance.BorderSize = 0
        Me.CmdModify.Location = New System.Drawing.Point(0, 0)
        Me.CmdModify.Name = "cmdModify"
        Me.CmdModify.Size = New System.Drawing.Size(27, 27)
        Me.CmdModify.TabIndex = 1
        Me.ToolTip1.SetToolTip(Me.CmdModify, "Modify date range")
        Me.CmdModify.UseVisualStyleBackColor = True
        '
        'LblLast
        '
        Me.LblLast.AutoSize = True
        Me.LblLast.Location = New System.Drawing.Point(79, 7)
        Me.LblLast.Name = "lblLast"
        Me.LblLast.Size = New System.Drawing.Size(62, 13)
        Me.LblLast.TabIndex = 16
        Me.LblLast.Text = "Last 7 days"
        '
        'GroupByPanel
        '
        Me.GroupByPanel.Controls.Add(Me.CmbGrpBy)
        Me.GroupByPanel.Controls.Add(Me.LblGroupBy)
        Me.GroupByPanel.Location = New System.Drawing.Point(262, 31)
        Me.GroupByPanel.Name = "GroupByPanel"
        Me.GroupByPanel.Size = New System.Drawing.Size(292, 26)
        Me.GroupByPanel.TabIndex = 6
        Me.GroupByPanel.Visible = False
        '
        'CmbGrpBy
        '
        Me.CmbGrpBy.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbGrpBy.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmbGrpBy.Items.AddRange(New Object() {"Virtual Server", "Page URL", "User", "Visited Date"})
        Me.CmbGrpBy.Location = New System.Drawing.Point(65, 3)
        Me.CmbGrpBy.Name = "CmbGrpBy"
        Me.CmbGrpBy.Size = New System.Drawing.Size(227, 21)
        Me.CmbGrpBy.TabIndex = 1
        '
        'LblGroupBy
        '
        Me.LblGroupBy.AutoSize = True
        Me.LblGroupBy.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblGroupBy.Location = New System.Drawing.Point(1, 7)
        Me.LblGroupBy.Name = "lblGroupBy"
        Me.LblGroupBy.Size = New System.Drawing.Size(66, 13)
        Me.LblGroupBy.TabIndex = 0
        Me.LblGroupBy.Text = "&Group by: "
        '
        'TxtScope
        '
        Me.TxtScope.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TxtScope.Location = New System.Drawing.Point(60, 33)
        Me.TxtScope.Name = "txtScope"
        Me.TxtScope.ReadOnly = True
        Me.TxtScope.Size = New System.Drawing.Size(199, 21)
        Me.TxtScope.TabIndex = 5
        '
        'LblScope
        '
        Me.LblScope.AutoSize = True
        Me.LblScope.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblScope.Location = New System.Drawing.Point(7, 35)
        Me.LblScope.Name = "lblScope"
        Me.LblScope.Size = New System.Drawing.Size(47, 13)
        Me.LblScope.TabIndex = 4
        Me.LblScope.Text = "&Scope:"
        '
        'TxtURL
        '
        Me.TxtURL.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TxtURL.Location = New System.Drawing.Point(304, 7)
        Me.TxtURL.Name = "txtURL"
        Me.TxtURL.ReadOnly = True
        Me.TxtURL.Size = New System.Drawing.Size(250, 21)
        Me.TxtURL.TabIndex = 3
        '
        'TxtReportName
        '
        Me.TxtReportName.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TxtReportName.Location = New System.Drawing.Point(60, 7)
        Me.TxtReportName.Name = "txtReportName"
        Me.TxtReportName.ReadOnly = True
        Me.TxtReportName.Size = New System.Drawing.Size(199, 21)
        Me.TxtReportName.TabIndex = 1
        '
        'LblReportName
        '
        Me.LblReportName.AutoSize = True
        Me.LblReportName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblReportName.Location = New System.Drawing.Point(7, 9)
        Me.LblReportName.Name = "lblReportName"
        Me.LblReportName.Size = New System.Drawing.Size(49, 13)
        Me.LblReportName.TabIndex = 0
        Me.LblReportName.Text = "&Report:"
        '
        'LblURL
        '
        Me.LblURL.AutoSize = True
        Me.LblURL.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblURL.Location = New System.Drawing.Point(264, 9)
        Me.LblURL.Name = "lblURL"
        Me.LblURL.Size = New System.Drawing.Size(36, 13)
        Me.LblURL.TabIndex = 2
        Me.LblURL.Text = "&URL:"
        '
        'ListGrid
        '
        Me.ListGrid.AllowUserToAddRows = False
        Me.ListGrid.AllowUserToDeleteRows = False
        Me.ListGrid.AllowUserToResizeRows = False
        Me.ListGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.ListGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ListGrid.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.ListGrid.Location = New System.Drawing.Point(0, 0)
        Me.ListGrid.MultiSelect = False
        Me.ListGrid.Name = "ListGrid"
        Me.ListGrid.ReadOnly = True
        Me.ListGrid.RowHeadersVisible = False
        Me.ListGrid.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.ListGrid.ShowEditingIcon = False
        Me.ListGrid.Size = New System.Drawing.Size(804, 525)
        Me.ListGrid.TabIndex = 0
        '
        'ListForm
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.AutoValidate = System.Windows.Forms.AutoValidate.EnablePreventFocusChange
        Me.ClientSize = New System.Drawing.Size(804, 585)
        Me.Controls.Add(Me.PnlVSGrid)
        Me.Controls.Add(Me.PanelInput)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "ListForm"
        Me.ShowInTaskbar = False
        Me.Text = "List"
        Me.TransparencyKey = System.Drawing.Color.White
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.PnlVSGrid.ResumeLayout(False)
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.PanelInput.ResumeLayout(False)
        Me.PanelInput.PerformLayout()
        Me.ReportAvailableSinceDatePanel.ResumeLayout(False)
        Me.ReportAvailableSinceDatePanel.PerformLayout()
        Me.DaysPanel.ResumeLayout(False)
        Me.DaysPanel.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.GroupByPanel.ResumeLayout(False)
        Me.GroupByPanel.PerformLayout()
        CType(Me.ListGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PnlVSGrid As System.Windows.Forms.Panel
    Friend WithEvents PanelInput As System.Windows.Forms.Panel
    Friend WithEvents LblScope As System.Windows.Forms.Label
    Friend WithEvents TxtReportName As System.Windows.Forms.TextBox
    Friend WithEvents LblReportName As System.Windows.Forms.Label
    Friend WithEvents LblURL As System.Windows.Forms.Label
    Friend WithEvents GroupByPanel As System.Windows.Forms.Panel
    Public WithEvents CmbGrpBy As System.Windows.Forms.ComboBox
    Friend WithEvents LblGroupBy As System.Windows.Forms.Label
    Friend WithEvents DaysPanel As System.Windows.Forms.Panel
    Friend WithEvents CmdGo As System.Windows.Forms.Button
    Friend WithEvents LblLast As System.Windows.Forms.Label
    Public WithEvents TxtScope As System.Windows.Forms.TextBox
    Public WithEvents TxtURL As System.Windows.Forms.TextBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents LblReportAvailableSinceDate As System.Windows.Forms.Label
    Friend WithEvents LblChangeLogReportDataSince As System.Windows.Forms.Label
    Friend WithEvents ReportAvailableSinceDatePanel As System.Windows.Forms.Panel
    Friend WithEvents LblDateRange As System.Windows.Forms.Label
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents CmdModifiyToolStrip As System.Windows.Forms.ToolStripButton
    Friend WithEvents CmdGoToolStrip As System.Windows.Forms.ToolStripButton
    Friend WithEvents CmdModify As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents ListGrid As System.Windows.Forms.DataGridView
End Class
