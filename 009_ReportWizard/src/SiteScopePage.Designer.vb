<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SiteScopePage
    Inherits UiFramework.WizardPageBase

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.Container

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.ScopePanel = New System.Windows.Forms.Panel
        Me.SiteUrlBox = New System.Windows.Forms.ComboBox
        Me.ReportNameValue = New System.Windows.Forms.Label
        Me.ReportNameLabel = New System.Windows.Forms.Label
        Me.ConnectedAndSubSitesOption = New System.Windows.Forms.RadioButton
        Me.ConnectedSiteOnlyOption = New System.Windows.Forms.RadioButton
        Me.ScopeLabel = New System.Windows.Forms.Label
        Me.SiteExampleLabel = New System.Windows.Forms.Label
        Me.AllSitesOption = New System.Windows.Forms.RadioButton
        Me.BrowseSiteButton = New System.Windows.Forms.Button
        Me.SiteUrlLabel = New System.Windows.Forms.Label
        Me.ScopePanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'ScopePanel
        '
        Me.ScopePanel.Controls.Add(Me.SiteUrlBox)
        Me.ScopePanel.Controls.Add(Me.ReportNameValue)
        Me.ScopePanel.Controls.Add(Me.ReportNameLabel)
        Me.ScopePanel.Controls.Add(Me.ConnectedAndSubSitesOption)
        Me.ScopePanel.Controls.Add(Me.ConnectedSiteOnlyOption)
        Me.ScopePanel.Controls.Add(Me.ScopeLabel)
        Me.ScopePanel.Controls.Add(Me.SiteExampleLabel)
        Me.ScopePanel.Controls.Add(Me.AllSitesOption)
        Me.ScopePanel.Controls.Add(Me.BrowseSiteButton)
        Me.ScopePanel.Controls.Add(Me.SiteUrlLabel)
        Me.ScopePanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ScopePanel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ScopePanel.Location = New System.Drawing.Point(0, 0)
        Me.ScopePanel.Name = "pnlSiteScope"
        Me.ScopePanel.Size = New System.Drawing.Size(534, 214)
        Me.ScopePanel.TabIndex = 0
        '
        'SiteUrlBox
        '
        Me.SiteUrlBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.SiteUrlBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.RecentlyUsedList
        Me.SiteUrlBox.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SiteUrlBox.Location = New System.Drawing.Point(95, 133)
        Me.SiteUrlBox.Name = "cmbSiteURL"
        Me.SiteUrlBox.Size = New System.Drawing.Size(362, 21)
        Me.SiteUrlBox.TabIndex = 8
        '
        'ReportNameValue
        '
        Me.ReportNameValue.AutoSize = True
        Me.ReportNameValue.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ReportNameValue.Location = New System.Drawing.Point(97, 15)
        Me.ReportNameValue.Name = "lblSiteReportName"
        Me.ReportNameValue.Size = New System.Drawing.Size(0, 13)
        Me.ReportNameValue.TabIndex = 2
        '
        'ReportNameLabel
        '
        Me.ReportNameLabel.AutoSize = True
        Me.ReportNameLabel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ReportNameLabel.Location = New System.Drawing.Point(23, 15)
        Me.ReportNameLabel.Name = "lblSiteReport"
        Me.ReportNameLabel.Size = New System.Drawing.Size(74, 13)
        Me.ReportNameLabel.TabIndex = 1
        Me.ReportNameLabel.Text = "Report Name:"
        '
        'ConnectedAndSubSitesOption
        '
        Me.ConnectedAndSubSitesOption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ConnectedAndSubSitesOption.Location = New System.Drawing.Point(95, 70)
        Me.ConnectedAndSubSitesOption.Name = "optConnectedandSubSites"
        Me.ConnectedAndSubSitesOption.Size = New System.Drawing.Size(188, 17)
        Me.ConnectedAndSubSitesOption.TabIndex = 5
        Me.ConnectedAndSubSitesOption.Text = "Co&nnected site and its sub-sites"
        '
        'ConnectedSiteOnlyOption
        '
        Me.ConnectedSiteOnlyOption.Checked = True
        Me.ConnectedSiteOnlyOption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ConnectedSiteOnlyOption.Location = New System.Drawing.Point(95, 45)
        Me.ConnectedSiteOnlyOption.Name = "optConnectedSiteOnly"
        Me.ConnectedSiteOnlyOption.Size = New System.Drawing.Size(123, 17)
        Me.ConnectedSiteOnlyOption.TabIndex = 4
        Me.ConnectedSiteOnlyOption.TabStop = True
        Me.ConnectedSiteOnlyOption.Text = "Connected site &only"
        '
        'ScopeLabel
        '
        Me.ScopeLabel.AutoSize = True
        Me.ScopeLabel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ScopeLabel.Location = New System.Drawing.Point(55, 45)
        Me.ScopeLabel.Name = "lblSiteScope"
        Me.ScopeLabel.Size = New System.Drawing.Size(40, 13)
        Me.ScopeLabel.TabIndex = 3
        Me.ScopeLabel.Text = "&Scope:"
        '
        'SiteExampleLabel
        '
        Me.SiteExampleLabel.AutoSize = True
        Me.SiteExampleLabel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SiteExampleLabel.Location = New System.Drawing.Point(96, 157)
        Me.SiteExampleLabel.Name = "lblSiteEx"
        Me.SiteExampleLabel.Size = New System.Drawing.Size(176, 13)
        Me.SiteExampleLabel.TabIndex = 0
        Me.SiteExampleLabel.Text = "e.g. http://Server Name/Site Name"
        '
        'AllSitesOption
        '
        Me.AllSitesOption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AllSitesOption.Location = New System.Drawing.Point(95, 93)
        Me.AllSitesOption.Name = "optAllSitesinWebApplication"
        Me.AllSitesOption.Size = New System.Drawing.Size(151, 18)
        Me.AllSitesOption.TabIndex = 6
        Me.AllSitesOption.Text = "&All sites in web application"
        '
        'BrowseSiteButton
        '
        Me.BrowseSiteButton.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BrowseSiteButton.Location = New System.Drawing.Point(463, 133)
        Me.BrowseSiteButton.Name = "cmdBrowseSite"
        Me.BrowseSiteButton.Size = New System.Drawing.Size(27, 22)
        Me.BrowseSiteButton.TabIndex = 9
        Me.BrowseSiteButton.Text = "..."
        Me.BrowseSiteButton.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'SiteUrlLabel
        '
        Me.SiteUrlLabel.AutoSize = True
        Me.SiteUrlLabel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SiteUrlLabel.Location = New System.Drawing.Point(12, 136)
        Me.SiteUrlLabel.Name = "lblSiteURL"
        Me.SiteUrlLabel.Size = New System.Drawing.Size(85, 13)
        Me.SiteUrlLabel.TabIndex = 7
        Me.SiteUrlLabel.Text = "SharePoint &URL:"
        '
        'SiteScopePage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.Controls.Add(Me.ScopePanel)
        Me.HelpText = "Select a scope. Enter a valid URL or click '...' to choose a URL. Click 'Finish' " & _
            "button."
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "SiteAreaScopeURLPage"
        Me.PageHeaderTitle = "Specify Scope and URL"
        Me.ScopePanel.ResumeLayout(False)
        Me.ScopePanel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents ScopePanel As System.Windows.Forms.Panel
    Friend WithEvents SiteUrlBox As System.Windows.Forms.ComboBox
    Friend WithEvents ReportNameValue As System.Windows.Forms.Label
    Friend WithEvents ReportNameLabel As System.Windows.Forms.Label
    Friend WithEvents ConnectedAndSubSitesOption As System.Windows.Forms.RadioButton
    Friend WithEvents ConnectedSiteOnlyOption As System.Windows.Forms.RadioButton
    Friend WithEvents ScopeLabel As System.Windows.Forms.Label
    Friend WithEvents SiteExampleLabel As System.Windows.Forms.Label
    Friend WithEvents AllSitesOption As System.Windows.Forms.RadioButton
    Friend WithEvents BrowseSiteButton As System.Windows.Forms.Button
    Friend WithEvents SiteUrlLabel As System.Windows.Forms.Label
End Class
