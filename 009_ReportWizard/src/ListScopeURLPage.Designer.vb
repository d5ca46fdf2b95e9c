<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ListScopeUrlPage
    Inherits UiFramework.WizardPageBase

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.LibraryPanel = New System.Windows.Forms.Panel
        Me.AllSubSitesOption = New System.Windows.Forms.RadioButton
        Me.AllSiteListsOption = New System.Windows.Forms.RadioButton
        Me.ListTypePanel = New System.Windows.Forms.Panel
        Me.ListTypesButton = New System.Windows.Forms.Button
        Me.ListTypeBox = New System.Windows.Forms.ComboBox
        Me.ListTypeLabel = New System.Windows.Forms.Label
        Me.ListUrlBox = New System.Windows.Forms.ComboBox
        Me.ReportNameLabel = New System.Windows.Forms.Label
        Me.ReportLabel = New System.Windows.Forms.Label
        Me.ScopeLabel = New System.Windows.Forms.Label
        Me.UrlExampleLabel = New System.Windows.Forms.Label
        Me.ConnectedListOnlyOption = New System.Windows.Forms.RadioButton
        Me.BrowseListButton = New System.Windows.Forms.Button
        Me.ListUrlLabel = New System.Windows.Forms.Label
        Me.LibraryPanel.SuspendLayout()
        Me.ListTypePanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'LibraryPanel
        '
        Me.LibraryPanel.Controls.Add(Me.AllSubSitesOption)
        Me.LibraryPanel.Controls.Add(Me.AllSiteListsOption)
        Me.LibraryPanel.Controls.Add(Me.ListTypePanel)
        Me.LibraryPanel.Controls.Add(Me.ListUrlBox)
        Me.LibraryPanel.Controls.Add(Me.ReportNameLabel)
        Me.LibraryPanel.Controls.Add(Me.ReportLabel)
        Me.LibraryPanel.Controls.Add(Me.ScopeLabel)
        Me.LibraryPanel.Controls.Add(Me.UrlExampleLabel)
        Me.LibraryPanel.Controls.Add(Me.ConnectedListOnlyOption)
        Me.LibraryPanel.Controls.Add(Me.BrowseListButton)
        Me.LibraryPanel.Controls.Add(Me.ListUrlLabel)
        Me.LibraryPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LibraryPanel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LibraryPanel.Location = New System.Drawing.Point(0, 0)
        Me.LibraryPanel.Name = "pnlLibrary"
        Me.LibraryPanel.Size = New System.Drawing.Size(534, 214)
        Me.LibraryPanel.TabIndex = 0
        '
        'AllSubSitesOption
        '
        Me.AllSubSitesOption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AllSubSitesOption.Location = New System.Drawing.Point(97, 99)
        Me.AllSubSitesOption.Name = "optAllListsinConnectedandSubSites"
        Me.AllSubSitesOption.Size = New System.Drawing.Size(260, 17)
        Me.AllSubSitesOption.TabIndex = 5
        Me.AllSubSitesOption.Text = "&All lists in the connected site and its sub-sites"
        '
        'AllSiteListsOption
        '
        Me.AllSiteListsOption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AllSiteListsOption.Location = New System.Drawing.Point(97, 72)
        Me.AllSiteListsOption.Name = "optAllListsintheConnectedSite"
        Me.AllSiteListsOption.Size = New System.Drawing.Size(174, 17)
        Me.AllSiteListsOption.TabIndex = 4
        Me.AllSiteListsOption.Text = "All lists in the co&nnected site"
        '
        'ListTypePanel
        '
        Me.ListTypePanel.Controls.Add(Me.ListTypesButton)
        Me.ListTypePanel.Controls.Add(Me.ListTypeBox)
        Me.ListTypePanel.Controls.Add(Me.ListTypeLabel)
        Me.ListTypePanel.Location = New System.Drawing.Point(37, 178)
        Me.ListTypePanel.Name = "ListTypePanel"
        Me.ListTypePanel.Size = New System.Drawing.Size(401, 30)
        Me.ListTypePanel.TabIndex = 6
        '
        'ListTypesButton
        '
        Me.ListTypesButton.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ListTypesButton.Location = New System.Drawing.Point(268, 3)
        Me.ListTypesButton.Name = "cmdListTypes"
        Me.ListTypesButton.Size = New System.Drawing.Size(110, 24)
        Me.ListTypesButton.TabIndex = 2
        Me.ListTypesButton.Text = "&Get List Types"
        '
        'ListTypeBox
        '
        Me.ListTypeBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ListTypeBox.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ListTypeBox.Items.AddRange(New Object() {"All"})
        Me.ListTypeBox.Location = New System.Drawing.Point(58, 3)
        Me.ListTypeBox.Name = "cmbListTypes"
        Me.ListTypeBox.Size = New System.Drawing.Size(204, 21)
        Me.ListTypeBox.TabIndex = 1
        '
        'ListTypeLabel
        '
        Me.ListTypeLabel.AutoSize = True
        Me.ListTypeLabel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ListTypeLabel.Location = New System.Drawing.Point(7, 5)
        Me.ListTypeLabel.Name = "lblListType"
        Me.ListTypeLabel.Size = New System.Drawing.Size(52, 13)
        Me.ListTypeLabel.TabIndex = 0
        Me.ListTypeLabel.Text = "&List type:"
        '
        'ListUrlBox
        '
        Me.ListUrlBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.ListUrlBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.RecentlyUsedList
        Me.ListUrlBox.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ListUrlBox.Location = New System.Drawing.Point(97, 133)
        Me.ListUrlBox.Name = "cmbListURL"
        Me.ListUrlBox.Size = New System.Drawing.Size(341, 21)
        Me.ListUrlBox.TabIndex = 7
        '
        'ReportNameLabel
        '
        Me.ReportNameLabel.AutoSize = True
        Me.ReportNameLabel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ReportNameLabel.Location = New System.Drawing.Point(95, 15)
        Me.ReportNameLabel.Name = "lblListReportName"
        Me.ReportNameLabel.Size = New System.Drawing.Size(0, 13)
        Me.ReportNameLabel.TabIndex = 1
        '
        'ReportLabel
        '
        Me.ReportLabel.AutoSize = True
        Me.ReportLabel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ReportLabel.Location = New System.Drawing.Point(23, 15)
        Me.ReportLabel.Name = "lblListReport"
        Me.ReportLabel.Size = New System.Drawing.Size(74, 13)
        Me.ReportLabel.TabIndex = 0
        Me.ReportLabel.Text = "Report Name:"
        '
        'ScopeLabel
        '
        Me.ScopeLabel.AutoSize = True
        Me.ScopeLabel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ScopeLabel.Location = New System.Drawing.Point(55, 45)
        Me.ScopeLabel.Name = "lblListScope"
        Me.ScopeLabel.Size = New System.Drawing.Size(40, 13)
        Me.ScopeLabel.TabIndex = 2
        Me.ScopeLabel.Text = "&Scope:"
        '
        'UrlExampleLabel
        '
        Me.UrlExampleLabel.AutoSize = True
        Me.UrlExampleLabel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UrlExampleLabel.Location = New System.Drawing.Point(96, 157)
        Me.UrlExampleLabel.Name = "lblListEx"
        Me.UrlExampleLabel.Size = New System.Drawing.Size(226, 13)
        Me.UrlExampleLabel.TabIndex = 9
        Me.UrlExampleLabel.Text = "e.g. http://Server Name/Site Name/List Name"
        '
        'ConnectedListOnlyOption
        '
        Me.ConnectedListOnlyOption.Checked = True
        Me.ConnectedListOnlyOption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ConnectedListOnlyOption.Location = New System.Drawing.Point(97, 45)
        Me.ConnectedListOnlyOption.Name = "optConnectedListOnly"
        Me.ConnectedListOnlyOption.Size = New System.Drawing.Size(118, 18)
        Me.ConnectedListOnlyOption.TabIndex = 3
        Me.ConnectedListOnlyOption.TabStop = True
        Me.ConnectedListOnlyOption.Text = "Connected list &only"
        '
        'BrowseListButton
        '
        Me.BrowseListButton.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BrowseListButton.Location = New System.Drawing.Point(444, 132)
        Me.BrowseListButton.Name = "cmdBrowseList"
        Me.BrowseListButton.Size = New System.Drawing.Size(27, 22)
        Me.BrowseListButton.TabIndex = 8
        Me.BrowseListButton.Text = "..."
        Me.BrowseListButton.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ListUrlLabel
        '
        Me.ListUrlLabel.AutoSize = True
        Me.ListUrlLabel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ListUrlLabel.Location = New System.Drawing.Point(12, 136)
        Me.ListUrlLabel.Name = "lblListURL"
        Me.ListUrlLabel.Size = New System.Drawing.Size(85, 13)
        Me.ListUrlLabel.TabIndex = 6
        Me.ListUrlLabel.Text = "SharePoint &URL:"
        '
        'ListScopeUrlPage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.Controls.Add(Me.LibraryPanel)
        Me.Description = "Select a scope. Enter a valid URL or click '...' to choose a URL. Click 'Finish' " & _
        "button."
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "ListScopeURLPage"
        Me.Title = "Specify Scope and URL"
        Me.LibraryPanel.ResumeLayout(False)
        Me.LibraryPanel.PerformLayout()
        Me.ListTypePanel.ResumeLayout(False)
        Me.ListTypePanel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents LibraryPanel As System.Windows.Forms.Panel
    Friend WithEvents ListUrlBox As System.Windows.Forms.ComboBox
    Friend WithEvents ReportNameLabel As System.Windows.Forms.Label
    Friend WithEvents ReportLabel As System.Windows.Forms.Label
    Friend WithEvents ScopeLabel As System.Windows.Forms.Label
    Friend WithEvents UrlExampleLabel As System.Windows.Forms.Label
    Friend WithEvents ConnectedListOnlyOption As System.Windows.Forms.RadioButton
    Friend WithEvents BrowseListButton As System.Windows.Forms.Button
    Friend WithEvents ListUrlLabel As System.Windows.Forms.Label
    Friend WithEvents ListTypePanel As System.Windows.Forms.Panel
    Friend WithEvents ListTypesButton As System.Windows.Forms.Button
    Friend WithEvents ListTypeLabel As System.Windows.Forms.Label
    Public WithEvents ListTypeBox As System.Windows.Forms.ComboBox
    Friend WithEvents AllSubSitesOption As System.Windows.Forms.RadioButton
    Friend WithEvents AllSiteListsOption As System.Windows.Forms.RadioButton
End Class
