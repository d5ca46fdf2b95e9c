<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ScopeAndUrlPage
    Inherits UiFramework.WizardPageBase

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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ScopeAndUrlPage))
        Me.TopPanel = New System.Windows.Forms.Panel()
        Me.HeaderDescLabel = New System.Windows.Forms.Label()
        Me.HeaderLabel = New System.Windows.Forms.Label()
        Me.PicPageIcon = New System.Windows.Forms.PictureBox()
        Me.PicHeader = New System.Windows.Forms.PictureBox()
        Me.SeparatorGroup = New System.Windows.Forms.GroupBox()
        Me.ReportNameTitleLabel = New System.Windows.Forms.Label()
        Me.ReportNameLabel = New System.Windows.Forms.Label()
        Me.ScopeLabel = New System.Windows.Forms.Label()
        Me.SiteUrlComboBox = New System.Windows.Forms.ComboBox()
        Me.SiteUrlLabel = New System.Windows.Forms.Label()
        Me.AddButton = New System.Windows.Forms.Button()
        Me.BrowseButton = New System.Windows.Forms.Button()
        Me.ApplyToButton = New System.Windows.Forms.Button()
        Me.EditButton = New System.Windows.Forms.Button()
        Me.RemoveButton = New System.Windows.Forms.Button()
        Me.WebApplicationPanel = New System.Windows.Forms.Panel()
        Me.AllWebApplicationsOption = New System.Windows.Forms.RadioButton()
        Me.ConnectedWebApplicationOption = New System.Windows.Forms.RadioButton()
        Me.SitePanel = New System.Windows.Forms.Panel()
        Me.ConnectedAndSubSitesOption = New System.Windows.Forms.RadioButton()
        Me.ConnectedSiteOnlyOption = New System.Windows.Forms.RadioButton()
        Me.AllSitesOption = New System.Windows.Forms.RadioButton()
        Me.ListPanel = New System.Windows.Forms.Panel()
        Me.AllListsInConnectedAndSubSitesOption = New System.Windows.Forms.RadioButton()
        Me.AllListsInConnectedSiteOption = New System.Windows.Forms.RadioButton()
        Me.ConnectedListOnlyOption = New System.Windows.Forms.RadioButton()
        Me.ListTemplateButton = New System.Windows.Forms.Button()
        Me.ScopeAndUrlGrid = New System.Windows.Forms.DataGridView()
        Me.TopPanel.SuspendLayout()
        CType(Me.PicPageIcon, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicHeader, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.WebApplicationPanel.SuspendLayout()
        Me.SitePanel.SuspendLayout()
        Me.ListPanel.SuspendLayout()
        CType(Me.ScopeAndUrlGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TopPanel
        '
        Me.TopPanel.Controls.Add(Me.HeaderDescLabel)
        Me.TopPanel.Controls.Add(Me.HeaderLabel)
        Me.TopPanel.Controls.Add(Me.PicPageIcon)
        Me.TopPanel.Controls.Add(Me.PicHeader)
        Me.TopPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.TopPanel.Location = New System.Drawing.Point(0, 0)
        Me.TopPanel.Name = "TopPanel"
        Me.TopPanel.Size = New System.Drawing.Size(637, 47)
        Me.TopPanel.TabIndex = 0
        '
        'HeaderDescLabel
        '
        Me.HeaderDescLabel.AutoSize = True
        Me.HeaderDescLabel.BackColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.HeaderDescLabel.Location = New System.Drawing.Point(56, 26)
        Me.HeaderDescLabel.Name = "lblHeaderDesc"
        Me.HeaderDescLabel.Size = New System.Drawing.Size(547, 13)
        Me.HeaderDescLabel.TabIndex = 1
        Me.HeaderDescLabel.Text = "Select a scope. Enter a valid URL and click 'Add' button to add the URL or click " & _
        "'Browse' button to select the URL"
        '
        'HeaderLabel
        '
        Me.HeaderLabel.AutoSize = True
        Me.HeaderLabel.BackColor = System.Drawing.Color.WhiteSmoke
        Me.HeaderLabel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.HeaderLabel.Location = New System.Drawing.Point(45, 11)
        Me.HeaderLabel.Name = "lblHeader"
        Me.HeaderLabel.Size = New System.Drawing.Size(127, 13)
        Me.HeaderLabel.TabIndex = 0
        Me.HeaderLabel.Text = "Select scope and URL"
        '
        'PicPageIcon
        '
        Me.PicPageIcon.Image = CType(resources.GetObject("PicPageIcon.Image"), System.Drawing.Image)
        Me.PicPageIcon.Location = New System.Drawing.Point(9, 8)
        Me.PicPageIcon.Name = "PicPageIcon"
        Me.PicPageIcon.Size = New System.Drawing.Size(30, 33)
        Me.PicPageIcon.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PicPageIcon.TabIndex = 3
        Me.PicPageIcon.TabStop = False
        '
        'PicHeader
        '
        Me.PicHeader.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PicHeader.Image = CType(resources.GetObject("PicHeader.Image"), System.Drawing.Image)
        Me.PicHeader.Location = New System.Drawing.Point(0, 0)
        Me.PicHeader.Name = "PicHeader"
        Me.PicHeader.Size = New System.Drawing.Size(637, 47)
        Me.PicHeader.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PicHeader.TabIndex = 1
        Me.PicHeader.TabStop = False
        '
        'SeparatorGroup
        '
        Me.SeparatorGroup.Location = New System.Drawing.Point(0, 43)
        Me.SeparatorGroup.Name = "grpSep"
        Me.SeparatorGroup.Size = New System.Drawing.Size(641, 8)
        Me.SeparatorGroup.TabIndex = 1
        Me.SeparatorGroup.TabStop = False
        '
        'ReportNameTitleLabel
        '
        Me.ReportNameTitleLabel.AutoSize = True
        Me.ReportNameTitleLabel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ReportNameTitleLabel.Location = New System.Drawing.Point(19, 69)
        Me.ReportNameTitleLabel.Name = "lblReport"
        Me.ReportNameTitleLabel.Size = New System.Drawing.Size(84, 13)
        Me.ReportNameTitleLabel.TabIndex = 22
        Me.ReportNameTitleLabel.Text = "Report Name:"
        '
        'ReportNameLabel
        '
        Me.ReportNameLabel.AutoSize = True
        Me.ReportNameLabel.Location = New System.Drawing.Point(101, 69)
        Me.ReportNameLabel.Name = "lblReportName"
        Me.ReportNameLabel.Size = New System.Drawing.Size(71, 13)
        Me.ReportNameLabel.TabIndex = 3
        Me.ReportNameLabel.Text = "Site Summary"
        '
        'ScopeLabel
        '
        Me.ScopeLabel.AutoSize = True
        Me.ScopeLabel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ScopeLabel.Location = New System.Drawing.Point(59, 93)
        Me.ScopeLabel.Name = "lblScope"
        Me.ScopeLabel.Size = New System.Drawing.Size(44, 13)
        Me.ScopeLabel.TabIndex = 23
        Me.ScopeLabel.Text = "Scope:"
        '
        'SiteUrlComboBox
        '
        Me.SiteUrlComboBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.SiteUrlComboBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.RecentlyUsedList
        Me.SiteUrlComboBox.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SiteUrlComboBox.Location = New System.Drawing.Point(104, 118)
        Me.SiteUrlComboBox.Name = "cmbSiteURL"
        Me.SiteUrlComboBox.Size = New System.Drawing.Size(369, 21)
        Me.SiteUrlComboBox.TabIndex = 5
        '
        'SiteUrlLabel
        '
        Me.SiteUrlLabel.AutoSize = True
        Me.SiteUrlLabel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SiteUrlLabel.Location = New System.Drawing.Point(6, 121)
        Me.SiteUrlLabel.Name = "lblSiteURL"
        Me.SiteUrlLabel.Size = New System.Drawing.Size(97, 13)
        Me.SiteUrlLabel.TabIndex = 4
        Me.SiteUrlLabel.Text = "SharePoint &URL:"
        '
        'AddButton
        '
        Me.AddButton.Location = New System.Drawing.Point(483, 118)
        Me.AddButton.Name = "cmdAdd"
        Me.AddButton.Size = New System.Drawing.Size(64, 23)
        Me.AddButton.TabIndex = 6
        Me.AddButton.Text = "&Add"
        Me.AddButton.UseVisualStyleBackColor = True
        '
        'BrowseButton
        '
        Me.BrowseButton.Location = New System.Drawing.Point(553, 118)
        Me.BrowseButton.Name = "cmdBrowse"
        Me.BrowseButton.Size = New System.Drawing.Size(75, 23)
        Me.BrowseButton.TabIndex = 7
        Me.BrowseButton.Text = "Brows&e..."
        Me.BrowseButton.UseVisualStyleBackColor = True
        '
        'ApplyToButton
        '
        Me.ApplyToButton.Enabled = False
        Me.ApplyToButton.Location = New System.Drawing.Point(104, 343)
        Me.ApplyToButton.Name = "cmdApplyTo"
        Me.ApplyToButton.Size = New System.Drawing.Size(75, 23)
        Me.ApplyToButton.TabIndex = 9
        Me.ApplyToButton.Text = "Apply &to..."
        '
        'EditButton
        '
        Me.EditButton.Enabled = False
        Me.EditButton.Location = New System.Drawing.Point(485, 343)
        Me.EditButton.Name = "cmdEdit"
        Me.EditButton.Size = New System.Drawing.Size(62, 23)
        Me.EditButton.TabIndex = 11
        Me.EditButton.Text = "&Edit"
        '
        'RemoveButton
        '
        Me.RemoveButton.Enabled = False
        Me.RemoveButton.Location = New System.Drawing.Point(553, 343)
        Me.RemoveButton.Name = "cmdRemove"
        Me.RemoveButton.Size = New System.Drawing.Size(75, 23)
        Me.RemoveButton.TabIndex = 12
        Me.RemoveButton.Text = "&Remove"
        '
        'WebApplicationPanel
        '
        Me.WebApplicationPanel.Controls.Add(Me.AllWebApplicationsOption)
        Me.WebApplicationPanel.Controls.Add(Me.ConnectedWebApplicationOption)
        Me.WebApplicationPanel.Location = New System.Drawing.Point(104, 88)
        Me.WebApplicationPanel.Name = "WebApplicationPanel"
        Me.WebApplicationPanel.Size = New System.Drawing.Size(309, 25)
        Me.WebApplicationPanel.TabIndex = 5
        Me.WebApplicationPanel.Visible = False
        '
        'AllWebApplicationsOption
        '
        Me.AllWebApplicationsOption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AllWebApplicationsOption.Location = New System.Drawing.Point(184, 3)
        Me.AllWebApplicationsOption.Name = "optAllWebApplications"
        Me.AllWebApplicationsOption.Size = New System.Drawing.Size(122, 20)
        Me.AllWebApplicationsOption.TabIndex = 1
        Me.AllWebApplicationsOption.Text = "All &web applications"
        '
        'ConnectedWebApplicationOption
        '
        Me.ConnectedWebApplicationOption.Checked = True
        Me.ConnectedWebApplicationOption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ConnectedWebApplicationOption.Location = New System.Drawing.Point(0, 3)
        Me.ConnectedWebApplicationOption.Name = "optConnectedWebApplication"
        Me.ConnectedWebApplicationOption.Size = New System.Drawing.Size(183, 20)
        Me.ConnectedWebApplicationOption.TabIndex = 0
        Me.ConnectedWebApplicationOption.TabStop = True
        Me.ConnectedWebApplicationOption.Text = "C&onnected web application only"
        '
        'SitePanel
        '
        Me.SitePanel.Controls.Add(Me.ConnectedAndSubSitesOption)
        Me.SitePanel.Controls.Add(Me.ConnectedSiteOnlyOption)
        Me.SitePanel.Controls.Add(Me.AllSitesOption)
        Me.SitePanel.Location = New System.Drawing.Point(104, 88)
        Me.SitePanel.Name = "SitePanel"
        Me.SitePanel.Size = New System.Drawing.Size(466, 24)
        Me.SitePanel.TabIndex = 6
        Me.SitePanel.Visible = False
        '
        'ConnectedAndSubSitesOption
        '
        Me.ConnectedAndSubSitesOption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ConnectedAndSubSitesOption.Location = New System.Drawing.Point(128, 3)
        Me.ConnectedAndSubSitesOption.Name = "optConnectedandSubSites"
        Me.ConnectedAndSubSitesOption.Size = New System.Drawing.Size(178, 18)
        Me.ConnectedAndSubSitesOption.TabIndex = 1
        Me.ConnectedAndSubSitesOption.Text = "Connected &site and its sub-sites"
        '
        'ConnectedSiteOnlyOption
        '
        Me.ConnectedSiteOnlyOption.Checked = True
        Me.ConnectedSiteOnlyOption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ConnectedSiteOnlyOption.Location = New System.Drawing.Point(0, 4)
        Me.ConnectedSiteOnlyOption.Name = "optConnectedSiteOnly"
        Me.ConnectedSiteOnlyOption.Size = New System.Drawing.Size(123, 17)
        Me.ConnectedSiteOnlyOption.TabIndex = 0
        Me.ConnectedSiteOnlyOption.TabStop = True
        Me.ConnectedSiteOnlyOption.Text = "Connected site &only"
        '
        'AllSitesOption
        '
        Me.AllSitesOption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AllSitesOption.Location = New System.Drawing.Point(316, 3)
        Me.AllSitesOption.Name = "optAllSitesinWebApplication"
        Me.AllSitesOption.Size = New System.Drawing.Size(151, 18)
        Me.AllSitesOption.TabIndex = 2
        Me.AllSitesOption.Text = "All sites in &web application"
        '
        'ListPanel
        '
        Me.ListPanel.Controls.Add(Me.AllListsInConnectedAndSubSitesOption)
        Me.ListPanel.Controls.Add(Me.AllListsInConnectedSiteOption)
        Me.ListPanel.Controls.Add(Me.ConnectedListOnlyOption)
        Me.ListPanel.Location = New System.Drawing.Point(104, 87)
        Me.ListPanel.Name = "ListPanel"
        Me.ListPanel.Size = New System.Drawing.Size(546, 29)
        Me.ListPanel.TabIndex = 7
        Me.ListPanel.Visible = False
        '
        'AllListsInConnectedAndSubSitesOption
        '
        Me.AllListsInConnectedAndSubSitesOption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AllListsInConnectedAndSubSitesOption.Location = New System.Drawing.Point(283, 6)
        Me.AllListsInConnectedAndSubSitesOption.Name = "optAllListsinConnectedandSubSites"
        Me.AllListsInConnectedAndSubSitesOption.Size = New System.Drawing.Size(244, 17)
        Me.AllListsInConnectedAndSubSitesOption.TabIndex = 3
        Me.AllListsInConnectedAndSubSitesOption.Text = "All list&s in the connected site and its sub-sites"
        '
        'AllListsInConnectedSiteOption
        '
        Me.AllListsInConnectedSiteOption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AllListsInConnectedSiteOption.Location = New System.Drawing.Point(119, 6)
        Me.AllListsInConnectedSiteOption.Name = "optAllListsintheConnectedSite"
        Me.AllListsInConnectedSiteOption.Size = New System.Drawing.Size(174, 17)
        Me.AllListsInConnectedSiteOption.TabIndex = 2
        Me.AllListsInConnectedSiteOption.Text = "All lists in the co&nnected site"
        '
        'ConnectedListOnlyOption
        '
        Me.ConnectedListOnlyOption.Checked = True
        Me.ConnectedListOnlyOption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ConnectedListOnlyOption.Location = New System.Drawing.Point(0, 5)
        Me.ConnectedListOnlyOption.Name = "optConnectedListOnly"
        Me.ConnectedListOnlyOption.Size = New System.Drawing.Size(118, 18)
        Me.ConnectedListOnlyOption.TabIndex = 1
        Me.ConnectedListOnlyOption.TabStop = True
        Me.ConnectedListOnlyOption.Text = "Connected list &only"
        '
        'ListTemplateButton
        '
        Me.ListTemplateButton.Enabled = False
        Me.ListTemplateButton.Location = New System.Drawing.Point(393, 343)
        Me.ListTemplateButton.Name = "cmdListTemplate"
        Me.ListTemplateButton.Size = New System.Drawing.Size(86, 23)
        Me.ListTemplateButton.TabIndex = 10
        Me.ListTemplateButton.Text = "List &Template"
        Me.ListTemplateButton.Visible = False
        '
        'ScopeAndUrlGrid
        '
        Me.ScopeAndUrlGrid.AllowUserToAddRows = False
        Me.ScopeAndUrlGrid.AllowUserToDeleteRows = False
        Me.ScopeAndUrlGrid.AllowUserToResizeColumns = False
        Me.ScopeAndUrlGrid.AllowUserToResizeRows = False
        Me.ScopeAndUrlGrid.BackgroundColor = System.Drawing.SystemColors.Window
        Me.ScopeAndUrlGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.ScopeAndUrlGrid.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.ScopeAndUrlGrid.Location = New System.Drawing.Point(104, 145)
        Me.ScopeAndUrlGrid.MultiSelect = False
        Me.ScopeAndUrlGrid.Name = "ScopeandURLGrid"
        Me.ScopeAndUrlGrid.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.ScopeAndUrlGrid.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.ScopeAndUrlGrid.Size = New System.Drawing.Size(524, 192)
        Me.ScopeAndUrlGrid.TabIndex = 8
        '
        'ScopeAndUrlPage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.ScopeAndUrlGrid)
        Me.Controls.Add(Me.ListTemplateButton)
        Me.Controls.Add(Me.ListPanel)
        Me.Controls.Add(Me.SitePanel)
        Me.Controls.Add(Me.WebApplicationPanel)
        Me.Controls.Add(Me.RemoveButton)
        Me.Controls.Add(Me.EditButton)
        Me.Controls.Add(Me.ApplyToButton)
        Me.Controls.Add(Me.BrowseButton)
        Me.Controls.Add(Me.AddButton)
        Me.Controls.Add(Me.SiteUrlComboBox)
        Me.Controls.Add(Me.SiteUrlLabel)
        Me.Controls.Add(Me.ScopeLabel)
        Me.Controls.Add(Me.ReportNameLabel)
        Me.Controls.Add(Me.ReportNameTitleLabel)
        Me.Controls.Add(Me.TopPanel)
        Me.Controls.Add(Me.SeparatorGroup)
        Me.Name = "PRScopeandURLPage"
        Me.Size = New System.Drawing.Size(637, 369)
        Me.TopPanel.ResumeLayout(False)
        Me.TopPanel.PerformLayout()
        CType(Me.PicPageIcon, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicHeader, System.ComponentModel.ISupportInitialize).EndInit()
        Me.WebApplicationPanel.ResumeLayout(False)
        Me.SitePanel.ResumeLayout(False)
        Me.ListPanel.ResumeLayout(False)
        CType(Me.ScopeAndUrlGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TopPanel As System.Windows.Forms.Panel
    Friend WithEvents PicPageIcon As System.Windows.Forms.PictureBox
    Friend WithEvents PicHeader As System.Windows.Forms.PictureBox
    Friend WithEvents SeparatorGroup As System.Windows.Forms.GroupBox
    Friend WithEvents HeaderDescLabel As System.Windows.Forms.Label
    Friend WithEvents HeaderLabel As System.Windows.Forms.Label
    Friend WithEvents ReportNameTitleLabel As System.Windows.Forms.Label
    Friend WithEvents ReportNameLabel As System.Windows.Forms.Label
    Friend WithEvents ScopeLabel As System.Windows.Forms.Label
    Friend WithEvents SiteUrlComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents SiteUrlLabel As System.Windows.Forms.Label
    Friend WithEvents AddButton As System.Windows.Forms.Button
    Friend WithEvents BrowseButton As System.Windows.Forms.Button
    Friend WithEvents ApplyToButton As System.Windows.Forms.Button
    Friend WithEvents EditButton As System.Windows.Forms.Button
    Friend WithEvents RemoveButton As System.Windows.Forms.Button
    Friend WithEvents WebApplicationPanel As System.Windows.Forms.Panel
    Friend WithEvents AllWebApplicationsOption As System.Windows.Forms.RadioButton
    Friend WithEvents ConnectedWebApplicationOption As System.Windows.Forms.RadioButton
    Friend WithEvents SitePanel As System.Windows.Forms.Panel
    Friend WithEvents ConnectedAndSubSitesOption As System.Windows.Forms.RadioButton
    Friend WithEvents ConnectedSiteOnlyOption As System.Windows.Forms.RadioButton
    Friend WithEvents AllSitesOption As System.Windows.Forms.RadioButton
    Friend WithEvents ListPanel As System.Windows.Forms.Panel
    Friend WithEvents AllListsInConnectedAndSubSitesOption As System.Windows.Forms.RadioButton
    Friend WithEvents AllListsInConnectedSiteOption As System.Windows.Forms.RadioButton
    Friend WithEvents ConnectedListOnlyOption As System.Windows.Forms.RadioButton
    Friend WithEvents ListTemplateButton As System.Windows.Forms.Button
    Friend WithEvents ScopeAndUrlGrid As System.Windows.Forms.DataGridView

End Class
