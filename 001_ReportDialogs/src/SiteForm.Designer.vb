<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SiteForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SiteForm))
        Me.ReportNameBox = New System.Windows.Forms.TextBox
        Me.ReportNameLabel = New System.Windows.Forms.Label
        Me.UrlLabel = New System.Windows.Forms.Label
        Me.GridPanel = New System.Windows.Forms.Panel
        Me.Days1Panel = New System.Windows.Forms.Panel
        Me.GoButton1 = New System.Windows.Forms.Button
        Me.Days1Label = New System.Windows.Forms.Label
        Me.Days1UpDown = New System.Windows.Forms.NumericUpDown
        Me.Last1Label = New System.Windows.Forms.Label
        Me.SiteGrid = New System.Windows.Forms.DataGridView
        Me.DateRangePanel = New System.Windows.Forms.Panel
        Me.DateRangeLabel = New System.Windows.Forms.Label
        Me.GoPanel = New System.Windows.Forms.Panel
        Me.GoButton = New System.Windows.Forms.Button
        Me.ModifyButton = New System.Windows.Forms.Button
        Me.LastLabel = New System.Windows.Forms.Label
        Me.UrlTextBox = New System.Windows.Forms.TextBox
        Me.InputPanel = New System.Windows.Forms.Panel
        Me.ReportDatePanel = New System.Windows.Forms.Panel
        Me.ReportDateValueLabel = New System.Windows.Forms.Label
        Me.ReportDateLabel = New System.Windows.Forms.Label
        Me.GroupByPanel = New System.Windows.Forms.Panel
        Me.GroupByCombo = New System.Windows.Forms.ComboBox
        Me.GroupByLabel = New System.Windows.Forms.Label
        Me.ScopeTextBox = New System.Windows.Forms.TextBox
        Me.ScopeLabel = New System.Windows.Forms.Label
        Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.GridPanel.SuspendLayout()
        Me.Days1Panel.SuspendLayout()
        CType(Me.Days1UpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SiteGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.DateRangePanel.SuspendLayout()
        Me.GoPanel.SuspendLayout()
        Me.InputPanel.SuspendLayout()
        Me.ReportDatePanel.SuspendLayout()
        Me.GroupByPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'ReportNameBox
        '
        Me.ReportNameBox.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ReportNameBox.Location = New System.Drawing.Point(60, 7)
        Me.ReportNameBox.Name = "txtReportName"
        Me.ReportNameBox.ReadOnly = True
        Me.ReportNameBox.Size = New System.Drawing.Size(199, 21)
        Me.ReportNameBox.TabIndex = 1
        '
        'ReportNameLabel
        '
        Me.ReportNameLabel.AutoSize = True
        Me.ReportNameLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ReportNameLabel.Location = New System.Drawing.Point(7, 9)
        Me.ReportNameLabel.Name = "lblReportName"
        Me.ReportNameLabel.Size = New System.Drawing.Size(49, 13)
        Me.ReportNameLabel.TabIndex = 0
        Me.ReportNameLabel.Text = "&Report:"
        '
        'UrlLabel
        '
        Me.UrlLabel.AutoSize = True
        Me.UrlLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UrlLabel.Location = New System.Drawing.Point(272, 9)
        Me.UrlLabel.Name = "lblURL"
        Me.UrlLabel.Size = New System.Drawing.Size(36, 13)
        Me.UrlLabel.TabIndex = 2
        Me.UrlLabel.Text = "&URL:"
        '
        'GridPanel
        '
        Me.GridPanel.Controls.Add(Me.Days1Panel)
        Me.GridPanel.Controls.Add(Me.SiteGrid)
        Me.GridPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GridPanel.Location = New System.Drawing.Point(0, 60)
        Me.GridPanel.Name = "pnlVSGrid"
        Me.GridPanel.Size = New System.Drawing.Size(759, 525)
        Me.GridPanel.TabIndex = 28
        '
        'Days1Panel
        '
        Me.Days1Panel.Controls.Add(Me.GoButton1)
        Me.Days1Panel.Controls.Add(Me.Days1Label)
        Me.Days1Panel.Controls.Add(Me.Days1UpDown)
        Me.Days1Panel.Controls.Add(Me.Last1Label)
        Me.Days1Panel.Location = New System.Drawing.Point(227, 173)
        Me.Days1Panel.Name = "DaysPanel1"
        Me.Days1Panel.Size = New System.Drawing.Size(152, 27)
        Me.Days1Panel.TabIndex = 30
        Me.Days1Panel.Visible = False
        '
        'GoButton1
        '
        Me.GoButton1.AccessibleRole = System.Windows.Forms.AccessibleRole.None
        Me.GoButton1.BackgroundImage = CType(resources.GetObject("cmdGo1.BackgroundImage"), System.Drawing.Image)
        Me.GoButton1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.GoButton1.ImageAlign = System.Drawing.ContentAlignment.BottomRight
        Me.GoButton1.Location = New System.Drawing.Point(108, 1)
        Me.GoButton1.Name = "cmdGo1"
        Me.GoButton1.Size = New System.Drawing.Size(26, 24)
        Me.GoButton1.TabIndex = 2
        Me.GoButton1.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.GoButton1.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.GoButton1.UseVisualStyleBackColor = True
        '
        'Days1Label
        '
        Me.Days1Label.AutoSize = True
        Me.Days1Label.Location = New System.Drawing.Point(77, 8)
        Me.Days1Label.Name = "lblDays1"
        Me.Days1Label.Size = New System.Drawing.Size(31, 13)
        Me.Days1Label.TabIndex = 1
        Me.Days1Label.Text = "Days"
        '
        'Days1UpDown
        '
        Me.Days1UpDown.Location = New System.Drawing.Point(34, 4)
        Me.Days1UpDown.Maximum = New Decimal(New Integer() {90, 0, 0, 0})
        Me.Days1UpDown.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.Days1UpDown.Name = "DaysUpDown1"
        Me.Days1UpDown.Size = New System.Drawing.Size(38, 21)
        Me.Days1UpDown.TabIndex = 0
        Me.Days1UpDown.Value = New Decimal(New Integer() {7, 0, 0, 0})
        '
        'Last1Label
        '
        Me.Last1Label.AutoSize = True
        Me.Last1Label.Location = New System.Drawing.Point(1, 8)
        Me.Last1Label.Name = "lblLast1"
        Me.Last1Label.Size = New System.Drawing.Size(27, 13)
        Me.Last1Label.TabIndex = 16
        Me.Last1Label.Text = "&Last"
        '
        'SiteGrid
        '
        Me.SiteGrid.AllowUserToAddRows = False
        Me.SiteGrid.AllowUserToDeleteRows = False
        Me.SiteGrid.AllowUserToResizeRows = False
        Me.SiteGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.SiteGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SiteGrid.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.SiteGrid.Location = New System.Drawing.Point(0, 0)
        Me.SiteGrid.MultiSelect = False
        Me.SiteGrid.Name = "siteGrid"
        Me.SiteGrid.ReadOnly = True
        Me.SiteGrid.RowHeadersVisible = False
        Me.SiteGrid.ShowEditingIcon = False
        Me.SiteGrid.Size = New System.Drawing.Size(759, 525)
        Me.SiteGrid.TabIndex = 0
        '
        'DateRangePanel
        '
        Me.DateRangePanel.Controls.Add(Me.DateRangeLabel)
        Me.DateRangePanel.Controls.Add(Me.GoPanel)
        Me.DateRangePanel.Controls.Add(Me.LastLabel)
        Me.DateRangePanel.Location = New System.Drawing.Point(564, 31)
        Me.DateRangePanel.Name = "DaysPanel"
        Me.DateRangePanel.Size = New System.Drawing.Size(212, 27)
        Me.DateRangePanel.TabIndex = 8
        Me.DateRangePanel.Visible = False
        '
        'DateRangeLabel
        '
        Me.DateRangeLabel.AutoSize = True
        Me.DateRangeLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DateRangeLabel.Location = New System.Drawing.Point(0, 7)
        Me.DateRangeLabel.Name = "lblDateRange"
        Me.DateRangeLabel.Size = New System.Drawing.Size(74, 13)
        Me.DateRangeLabel.TabIndex = 19
        Me.DateRangeLabel.Text = "Date range:"
        '
        'GoPanel
        '
        Me.GoPanel.Controls.Add(Me.GoButton)
        Me.GoPanel.Controls.Add(Me.ModifyButton)
        Me.GoPanel.Dock = System.Windows.Forms.DockStyle.Right
        Me.GoPanel.Location = New System.Drawing.Point(152, 0)
        Me.GoPanel.Name = "Panel2"
        Me.GoPanel.Size = New System.Drawing.Size(60, 27)
        Me.GoPanel.TabIndex = 17
        '
        'GoButton
        '
        Me.GoButton.AccessibleRole = System.Windows.Forms.AccessibleRole.None
        Me.GoButton.BackgroundImage = My.Resources.Resources.Go
        Me.GoButton.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.GoButton.Dock = System.Windows.Forms.DockStyle.Right
        Me.GoButton.ImageAlign = System.Drawing.ContentAlignment.BottomRight
        Me.GoButton.Location = New System.Drawing.Point(34, 0)
        Me.GoButton.Name = "cmdGo"
        Me.GoButton.Size = New System.Drawing.Size(26, 27)
        Me.GoButton.TabIndex = 2
        Me.GoButton.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.GoButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.ToolTip.SetToolTip(Me.GoButton, "Go")
        Me.GoButton.UseVisualStyleBackColor = True
        '
        'ModifyButton
        '
        Me.ModifyButton.BackgroundImage = My.Resources.Resources.edit_01
        Me.ModifyButton.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.ModifyButton.Dock = System.Windows.Forms.DockStyle.Left
        Me.ModifyButton.Location = New System.Drawing.Point(0, 0)
        Me.ModifyButton.Name = "cmdModify"
        Me.ModifyButton.Size = New System.Drawing.Size(27, 27)
        Me.ModifyButton.TabIndex = 1
        Me.ToolTip.SetToolTip(Me.ModifyButton, "Modify date range")
        Me.ModifyButton.UseVisualStyleBackColor = True
        '
        'LastLabel
        '
        Me.LastLabel.AutoSize = True
        Me.LastLabel.Location = New System.Drawing.Point(79, 7)
        Me.LastLabel.Name = "lblLast"
        Me.LastLabel.Size = New System.Drawing.Size(62, 13)
        Me.LastLabel.TabIndex = 16
        Me.LastLabel.Text = "Last 7 days"
        '
        'UrlTextBox
        '
        Me.UrlTextBox.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.UrlTextBox.Location = New System.Drawing.Point(312, 7)
        Me.UrlTextBox.Name = "txtURL"
        Me.UrlTextBox.ReadOnly = True
        Me.UrlTextBox.Size = New System.Drawing.Size(250, 21)
        Me.UrlTextBox.TabIndex = 3
        '
        'InputPanel
        '
        Me.InputPanel.BackColor = System.Drawing.SystemColors.Control
        Me.InputPanel.Controls.Add(Me.ReportDatePanel)
        Me.InputPanel.Controls.Add(Me.GroupByPanel)
        Me.InputPanel.Controls.Add(Me.DateRangePanel)
        Me.InputPanel.Controls.Add(Me.ScopeTextBox)
        Me.InputPanel.Controls.Add(Me.ScopeLabel)
        Me.InputPanel.Controls.Add(Me.UrlTextBox)
        Me.InputPanel.Controls.Add(Me.ReportNameBox)
        Me.InputPanel.Controls.Add(Me.ReportNameLabel)
        Me.InputPanel.Controls.Add(Me.UrlLabel)
        Me.InputPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.InputPanel.Location = New System.Drawing.Point(0, 0)
        Me.InputPanel.Name = "Panel_Input"
        Me.InputPanel.Size = New System.Drawing.Size(759, 60)
        Me.InputPanel.TabIndex = 0
        '
        'ReportDatePanel
        '
        Me.ReportDatePanel.Controls.Add(Me.ReportDateValueLabel)
        Me.ReportDatePanel.Controls.Add(Me.ReportDateLabel)
        Me.ReportDatePanel.Location = New System.Drawing.Point(568, 7)
        Me.ReportDatePanel.Name = "ReportAvailableSinceDatePanel"
        Me.ReportDatePanel.Size = New System.Drawing.Size(323, 21)
        Me.ReportDatePanel.TabIndex = 30
        Me.ReportDatePanel.Visible = False
        '
        'ReportDateValueLabel
        '
        Me.ReportDateValueLabel.AutoSize = True
        Me.ReportDateValueLabel.Location = New System.Drawing.Point(127, 4)
        Me.ReportDateValueLabel.Name = "lblReportAvailableSinceDate"
        Me.ReportDateValueLabel.Size = New System.Drawing.Size(0, 13)
        Me.ReportDateValueLabel.TabIndex = 30
        '
        'ReportDateLabel
        '
        Me.ReportDateLabel.AutoSize = True
        Me.ReportDateLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.ReportDateLabel.Location = New System.Drawing.Point(-1, 4)
        Me.ReportDateLabel.Name = "lblChangeLogReportDataSince"
        Me.ReportDateLabel.Size = New System.Drawing.Size(127, 13)
        Me.ReportDateLabel.TabIndex = 29
        Me.ReportDateLabel.Text = "Data available since:"
        '
        'GroupByPanel
        '
        Me.GroupByPanel.Controls.Add(Me.GroupByCombo)
        Me.GroupByPanel.Controls.Add(Me.GroupByLabel)
        Me.GroupByPanel.Location = New System.Drawing.Point(262, 31)
        Me.GroupByPanel.Name = "PanelGroupBy"
        Me.GroupByPanel.Size = New System.Drawing.Size(300, 27)
        Me.GroupByPanel.TabIndex = 6
        Me.GroupByPanel.Visible = False
        '
        'GroupByCombo
        '
        Me.GroupByCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.GroupByCombo.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupByCombo.Location = New System.Drawing.Point(72, 3)
        Me.GroupByCombo.Name = "CmbGrpBy"
        Me.GroupByCombo.Size = New System.Drawing.Size(228, 21)
        Me.GroupByCombo.TabIndex = 1
        '
        'GroupByLabel
        '
        Me.GroupByLabel.AutoSize = True
        Me.GroupByLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupByLabel.Location = New System.Drawing.Point(8, 5)
        Me.GroupByLabel.Name = "lblGroupBy"
        Me.GroupByLabel.Size = New System.Drawing.Size(66, 13)
        Me.GroupByLabel.TabIndex = 0
        Me.GroupByLabel.Text = "&Group by: "
        '
        'ScopeTextBox
        '
        Me.ScopeTextBox.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ScopeTextBox.Location = New System.Drawing.Point(60, 33)
        Me.ScopeTextBox.Name = "txtScope"
        Me.ScopeTextBox.ReadOnly = True
        Me.ScopeTextBox.Size = New System.Drawing.Size(199, 21)
        Me.ScopeTextBox.TabIndex = 5
        '
        'ScopeLabel
        '
        Me.ScopeLabel.AutoSize = True
        Me.ScopeLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ScopeLabel.Location = New System.Drawing.Point(7, 35)
        Me.ScopeLabel.Name = "lblScope"
        Me.ScopeLabel.Size = New System.Drawing.Size(47, 13)
        Me.ScopeLabel.TabIndex = 4
        Me.ScopeLabel.Text = "&Scope:"
        '
        'SiteForm
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.ClientSize = New System.Drawing.Size(759, 585)
        Me.Controls.Add(Me.GridPanel)
        Me.Controls.Add(Me.InputPanel)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Name = "SiteForm"
        Me.ShowInTaskbar = False
        Me.Text = "Site"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.GridPanel.ResumeLayout(False)
        Me.Days1Panel.ResumeLayout(False)
        Me.Days1Panel.PerformLayout()
        CType(Me.Days1UpDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SiteGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.DateRangePanel.ResumeLayout(False)
        Me.DateRangePanel.PerformLayout()
        Me.GoPanel.ResumeLayout(False)
        Me.InputPanel.ResumeLayout(False)
        Me.InputPanel.PerformLayout()
        Me.ReportDatePanel.ResumeLayout(False)
        Me.ReportDatePanel.PerformLayout()
        Me.GroupByPanel.ResumeLayout(False)
        Me.GroupByPanel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ReportNameBox As System.Windows.Forms.TextBox
    Friend WithEvents ReportNameLabel As System.Windows.Forms.Label
    Friend WithEvents UrlLabel As System.Windows.Forms.Label
    Friend WithEvents GridPanel As System.Windows.Forms.Panel
    Friend WithEvents InputPanel As System.Windows.Forms.Panel
    Friend WithEvents ScopeLabel As System.Windows.Forms.Label
    Friend WithEvents GroupByPanel As System.Windows.Forms.Panel
    Public WithEvents GroupByCombo As System.Windows.Forms.ComboBox
    Friend WithEvents GroupByLabel As System.Windows.Forms.Label
    Public WithEvents UrlTextBox As System.Windows.Forms.TextBox
    Public WithEvents ScopeTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Days1Panel As System.Windows.Forms.Panel
    Friend WithEvents GoButton1 As System.Windows.Forms.Button
    Friend WithEvents Days1Label As System.Windows.Forms.Label
    Friend WithEvents Days1UpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents Last1Label As System.Windows.Forms.Label
    Friend WithEvents SiteGrid As System.Windows.Forms.DataGridView
    Friend WithEvents DateRangePanel As System.Windows.Forms.Panel
    Friend WithEvents GoPanel As System.Windows.Forms.Panel
    Friend WithEvents GoButton As System.Windows.Forms.Button
    Friend WithEvents ModifyButton As System.Windows.Forms.Button
    Friend WithEvents LastLabel As System.Windows.Forms.Label
    Friend WithEvents DateRangeLabel As System.Windows.Forms.Label
    Friend WithEvents ToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents ReportDatePanel As System.Windows.Forms.Panel
    Friend WithEvents ReportDateValueLabel As System.Windows.Forms.Label
    Friend WithEvents ReportDateLabel As System.Windows.Forms.Label
End Class
