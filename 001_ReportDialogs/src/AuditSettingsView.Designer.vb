<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AuditSettingsView
    Inherits Pelvera.Office.Application.UI.FormView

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AuditSettingsView))
        Me.BrowseButton = New System.Windows.Forms.Button
        Me.UrlGroupBox = New System.Windows.Forms.GroupBox
        Me.ItemsScopeLabel = New System.Windows.Forms.Label
        Me.OverwriteRadio = New System.Windows.Forms.RadioButton
        Me.DoNotOverwriteRadio = New System.Windows.Forms.RadioButton
        Me.UrlsTab = New System.Windows.Forms.TabControl
        Me.ConfigureTab = New System.Windows.Forms.TabPage
        Me.LeftPanel = New System.Windows.Forms.Panel
        Me.AddUrlButton = New System.Windows.Forms.Button
        Me.UrlTextBox = New System.Windows.Forms.TextBox
        Me.VirtualServerUrlLabel = New System.Windows.Forms.Label
        Me.UrlList = New System.Windows.Forms.ListBox
        Me.ConfiguredTab = New System.Windows.Forms.TabPage
        Me.ConfiguredUrlList = New System.Windows.Forms.ListBox
        Me.GetAuditInfoButton = New System.Windows.Forms.Button
        Me.RemoveUrlButton = New System.Windows.Forms.Button
        Me.IntroLabel = New System.Windows.Forms.Label
        Me.EditItemCheckBox = New System.Windows.Forms.CheckBox
        Me.ListsLabel = New System.Windows.Forms.Label
        Me.PermissionsCheckBox = New System.Windows.Forms.CheckBox
        Me.SearchCheckBox = New System.Windows.Forms.CheckBox
        Me.ContentTypeCheckBox = New System.Windows.Forms.CheckBox
        Me.DeleteRestoreCheckBox = New System.Windows.Forms.CheckBox
        Me.CopyMoveCheckBox = New System.Windows.Forms.CheckBox
        Me.CheckInOutCheckBox = New System.Windows.Forms.CheckBox
        Me.ViewCheckBox = New System.Windows.Forms.CheckBox
        Me.ViewLabel = New System.Windows.Forms.Label
        Me.ScopeGroupBox = New System.Windows.Forms.GroupBox
        Me.HelpToolTips = New System.Windows.Forms.ToolTip(Me.components)
        Me.UrlsTab.SuspendLayout()
        Me.ConfigureTab.SuspendLayout()
        Me.LeftPanel.SuspendLayout()
        Me.ConfiguredTab.SuspendLayout()
        Me.SuspendLayout()
        '
        'BrowseButton
        '
        Me.BrowseButton.Location = New System.Drawing.Point(427, 6)
        Me.BrowseButton.Name = "cmdBrowse"
        Me.BrowseButton.Size = New System.Drawing.Size(27, 24)
        Me.BrowseButton.TabIndex = 5
        Me.BrowseButton.Text = "..."
        Me.HelpToolTips.SetToolTip(Me.BrowseButton, "Browse SharePoint Url")
        Me.BrowseButton.UseVisualStyleBackColor = True
        '
        'UrlGroupBox
        '
        Me.UrlGroupBox.Location = New System.Drawing.Point(16, 54)
        Me.UrlGroupBox.Name = "GroupBox10"
        Me.UrlGroupBox.Size = New System.Drawing.Size(500, 3)
        Me.UrlGroupBox.TabIndex = 1
        Me.UrlGroupBox.TabStop = False
        '
        'ItemsScopeLabel
        '
        Me.ItemsScopeLabel.AutoSize = True
        Me.ItemsScopeLabel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ItemsScopeLabel.Location = New System.Drawing.Point(14, 255)
        Me.ItemsScopeLabel.Name = "Label5"
        Me.ItemsScopeLabel.Size = New System.Drawing.Size(135, 13)
        Me.ItemsScopeLabel.TabIndex = 14
        Me.ItemsScopeLabel.Text = "Documents and Items "
        '
        'OverwriteRadio
        '
        Me.OverwriteRadio.AutoSize = True
        Me.OverwriteRadio.Location = New System.Drawing.Point(256, 226)
        Me.OverwriteRadio.Name = "optOverwrite"
        Me.OverwriteRadio.Size = New System.Drawing.Size(152, 17)
        Me.OverwriteRadio.TabIndex = 12
        Me.OverwriteRadio.Text = "O&verwrite current settings"
        Me.OverwriteRadio.UseVisualStyleBackColor = True
        '
        'DoNotOverwriteRadio
        '
        Me.DoNotOverwriteRadio.AutoSize = True
        Me.DoNotOverwriteRadio.Checked = True
        Me.DoNotOverwriteRadio.Location = New System.Drawing.Point(19, 226)
        Me.DoNotOverwriteRadio.Name = "optDoNotOverwrite"
        Me.DoNotOverwriteRadio.Size = New System.Drawing.Size(185, 17)
        Me.DoNotOverwriteRadio.TabIndex = 11
        Me.DoNotOverwriteRadio.TabStop = True
        Me.DoNotOverwriteRadio.Text = "&Do not overwrite current settings"
        Me.DoNotOverwriteRadio.UseVisualStyleBackColor = True
        '
        'UrlsTab
        '
        Me.UrlsTab.Controls.Add(Me.ConfigureTab)
        Me.UrlsTab.Controls.Add(Me.ConfiguredTab)
        Me.UrlsTab.Location = New System.Drawing.Point(15, 60)
        Me.UrlsTab.Name = "URLsTab"
        Me.UrlsTab.SelectedIndex = 0
        Me.UrlsTab.Size = New System.Drawing.Size(468, 162)
        Me.UrlsTab.TabIndex = 6
        '
        'ConfigureTab
        '
        Me.ConfigureTab.Controls.Add(Me.LeftPanel)
        Me.ConfigureTab.Controls.Add(Me.UrlList)
        Me.ConfigureTab.Location = New System.Drawing.Point(4, 22)
        Me.ConfigureTab.Name = "TabPage1"
        Me.ConfigureTab.Padding = New System.Windows.Forms.Padding(3)
        Me.ConfigureTab.Size = New System.Drawing.Size(460, 136)
        Me.ConfigureTab.TabIndex = 1
        Me.ConfigureTab.Text = "URLs to configure"
        Me.ConfigureTab.UseVisualStyleBackColor = True
        '
        'LeftPanel
        '
        Me.LeftPanel.Controls.Add(Me.AddUrlButton)
        Me.LeftPanel.Controls.Add(Me.UrlTextBox)
        Me.LeftPanel.Controls.Add(Me.BrowseButton)
        Me.LeftPanel.Controls.Add(Me.VirtualServerUrlLabel)
        Me.LeftPanel.Dock = System.Windows.Forms.DockStyle.Left
        Me.LeftPanel.Location = New System.Drawing.Point(3, 3)
        Me.LeftPanel.Name = "Panel1"
        Me.LeftPanel.Size = New System.Drawing.Size(454, 35)
        Me.LeftPanel.TabIndex = 8
        '
        'AddUrlButton
        '
        Me.AddUrlButton.BackgroundImage = CType(resources.GetObject("cmdAdd.BackgroundImage"), System.Drawing.Image)
        Me.AddUrlButton.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.AddUrlButton.Location = New System.Drawing.Point(394, 6)
        Me.AddUrlButton.Name = "cmdAdd"
        Me.AddUrlButton.Size = New System.Drawing.Size(27, 24)
        Me.AddUrlButton.TabIndex = 4
        Me.HelpToolTips.SetToolTip(Me.AddUrlButton, "Add SharePoint Url")
        Me.AddUrlButton.UseVisualStyleBackColor = True
        '
        'UrlTextBox
        '
        Me.UrlTextBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.UrlTextBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.RecentlyUsedList
        Me.UrlTextBox.Location = New System.Drawing.Point(89, 7)
        Me.UrlTextBox.Name = "txtURL"
        Me.UrlTextBox.Size = New System.Drawing.Size(298, 21)
        Me.UrlTextBox.TabIndex = 3
        '
        'VirtualServerUrlLabel
        '
        Me.VirtualServerUrlLabel.AutoSize = True
        Me.VirtualServerUrlLabel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.VirtualServerUrlLabel.Location = New System.Drawing.Point(0, 7)
        Me.VirtualServerUrlLabel.Name = "lblVirtualServerURL"
        Me.VirtualServerUrlLabel.Size = New System.Drawing.Size(85, 13)
        Me.VirtualServerUrlLabel.TabIndex = 2
        Me.VirtualServerUrlLabel.Text = "SharePoint &URL:"
        '
        'UrlList
        '
        Me.UrlList.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.UrlList.FormattingEnabled = True
        Me.UrlList.HorizontalScrollbar = True
        Me.UrlList.Location = New System.Drawing.Point(3, 38)
        Me.UrlList.Name = "URLList"
        Me.UrlList.Size = New System.Drawing.Size(454, 95)
        Me.UrlList.TabIndex = 7
        '
        'ConfiguredTab
        '
        Me.ConfiguredTab.Controls.Add(Me.ConfiguredUrlList)
        Me.ConfiguredTab.Location = New System.Drawing.Point(4, 22)
        Me.ConfiguredTab.Name = "TabPage2"
        Me.ConfiguredTab.Padding = New System.Windows.Forms.Padding(3)
        Me.ConfiguredTab.Size = New System.Drawing.Size(460, 136)
        Me.ConfiguredTab.TabIndex = 0
        Me.ConfiguredTab.Text = "Configured URLs"
        Me.ConfiguredTab.UseVisualStyleBackColor = True
        '
        'ConfiguredUrlList
        '
        Me.ConfiguredUrlList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ConfiguredUrlList.FormattingEnabled = True
        Me.ConfiguredUrlList.Location = New System.Drawing.Point(3, 3)
        Me.ConfiguredUrlList.Name = "ConfiguredURLlist"
        Me.ConfiguredUrlList.Size = New System.Drawing.Size(454, 121)
        Me.ConfiguredUrlList.TabIndex = 8
        '
        'GetAuditInfoButton
        '
        Me.GetAuditInfoButton.BackgroundImage = CType(resources.GetObject("cmdGetAuditInfo.BackgroundImage"), System.Drawing.Image)
        Me.GetAuditInfoButton.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.GetAuditInfoButton.Enabled = False
        Me.GetAuditInfoButton.Location = New System.Drawing.Point(489, 170)
        Me.GetAuditInfoButton.Name = "cmdGetAuditInfo"
        Me.GetAuditInfoButton.Size = New System.Drawing.Size(24, 24)
        Me.GetAuditInfoButton.TabIndex = 9
        Me.HelpToolTips.SetToolTip(Me.GetAuditInfoButton, "Get Audit Information")
        Me.GetAuditInfoButton.UseVisualStyleBackColor = True
        '
        'RemoveUrlButton
        '
        Me.RemoveUrlButton.BackgroundImage = CType(resources.GetObject("cmdRemove.BackgroundImage"), System.Drawing.Image)
        Me.RemoveUrlButton.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.RemoveUrlButton.Enabled = False
        Me.RemoveUrlButton.Location = New System.Drawing.Point(489, 197)
        Me.RemoveUrlButton.Name = "cmdRemove"
        Me.RemoveUrlButton.Size = New System.Drawing.Size(24, 24)
        Me.RemoveUrlButton.TabIndex = 10
        Me.HelpToolTips.SetToolTip(Me.RemoveUrlButton, "Remove selected SharePoint Url from the list")
        Me.RemoveUrlButton.UseVisualStyleBackColor = True
        '
        'IntroLabel
        '
        Me.IntroLabel.BackColor = System.Drawing.Color.Transparent
        Me.IntroLabel.Location = New System.Drawing.Point(12, 10)
        Me.IntroLabel.Name = "Label6"
        Me.IntroLabel.Size = New System.Drawing.Size(499, 41)
        Me.IntroLabel.TabIndex = 0
        Me.IntroLabel.Text = resources.GetString("Label6.Text")
        '
        'EditItemCheckBox
        '
        Me.EditItemCheckBox.AutoSize = True
        Me.EditItemCheckBox.Location = New System.Drawing.Point(17, 306)
        Me.EditItemCheckBox.Name = "chkEditItem"
        Me.EditItemCheckBox.Size = New System.Drawing.Size(89, 17)
        Me.EditItemCheckBox.TabIndex = 17
        Me.EditItemCheckBox.Text = "Editing items "
        Me.EditItemCheckBox.UseVisualStyleBackColor = True
        '
        'ListsLabel
        '
        Me.ListsLabel.AutoSize = True
        Me.ListsLabel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ListsLabel.Location = New System.Drawing.Point(318, 255)
        Me.ListsLabel.Name = "Label4"
        Me.ListsLabel.Size = New System.Drawing.Size(149, 13)
        Me.ListsLabel.TabIndex = 21
        Me.ListsLabel.Text = "Lists, Libraries, and Sites "
        '
        'PermissionsCheckBox
        '
        Me.PermissionsCheckBox.AutoSize = True
        Me.PermissionsCheckBox.Location = New System.Drawing.Point(320, 310)
        Me.PermissionsCheckBox.Name = "chkPermissions"
        Me.PermissionsCheckBox.Size = New System.Drawing.Size(169, 17)
        Me.PermissionsCheckBox.TabIndex = 24
        Me.PermissionsCheckBox.Text = "Editing users and permissions "
        Me.PermissionsCheckBox.UseVisualStyleBackColor = True
        '
        'SearchCheckBox
        '
        Me.SearchCheckBox.AutoSize = True
        Me.SearchCheckBox.Location = New System.Drawing.Point(320, 292)
        Me.SearchCheckBox.Name = "chkSearch"
        Me.SearchCheckBox.Size = New System.Drawing.Size(133, 17)
        Me.SearchCheckBox.TabIndex = 23
        Me.SearchCheckBox.Text = "Searching site content"
        Me.SearchCheckBox.UseVisualStyleBackColor = True
        '
        'ContentTypeCheckBox
        '
        Me.ContentTypeCheckBox.AutoSize = True
        Me.ContentTypeCheckBox.Location = New System.Drawing.Point(320, 274)
        Me.ContentTypeCheckBox.Name = "chkEditContentType"
        Me.ContentTypeCheckBox.Size = New System.Drawing.Size(190, 17)
        Me.ContentTypeCheckBox.TabIndex = 22
        Me.ContentTypeCheckBox.Text = "Editing content types and columns"
        Me.ContentTypeCheckBox.UseVisualStyleBackColor = True
        '
        'DeleteRestoreCheckBox
        '
        Me.DeleteRestoreCheckBox.AutoSize = True
        Me.DeleteRestoreCheckBox.Location = New System.Drawing.Point(17, 360)
        Me.DeleteRestoreCheckBox.Name = "chkDeleteandRestore"
        Me.DeleteRestoreCheckBox.Size = New System.Drawing.Size(155, 17)
        Me.DeleteRestoreCheckBox.TabIndex = 20
        Me.DeleteRestoreCheckBox.Text = "Deleting or restoring items "
        Me.DeleteRestoreCheckBox.UseVisualStyleBackColor = True
        '
        'CopyMoveCheckBox
        '
        Me.CopyMoveCheckBox.AutoSize = True
        Me.CopyMoveCheckBox.Location = New System.Drawing.Point(17, 342)
        Me.CopyMoveCheckBox.Name = "chkCopyandMove"
        Me.CopyMoveCheckBox.Size = New System.Drawing.Size(288, 17)
        Me.CopyMoveCheckBox.TabIndex = 19
        Me.CopyMoveCheckBox.Text = "Moving or copying items to another location in the site "
        Me.CopyMoveCheckBox.UseVisualStyleBackColor = True
        '
        'CheckInOutCheckBox
        '
        Me.CheckInOutCheckBox.AutoSize = True
        Me.CheckInOutCheckBox.Location = New System.Drawing.Point(17, 324)
        Me.CheckInOutCheckBox.Name = "chkCheckInandOut"
        Me.CheckInOutCheckBox.Size = New System.Drawing.Size(187, 17)
        Me.CheckInOutCheckBox.TabIndex = 18
        Me.CheckInOutCheckBox.Text = "Checking out or checking in items "
        Me.CheckInOutCheckBox.UseVisualStyleBackColor = True
        '
        'ViewCheckBox
        '
        Me.ViewCheckBox.AutoSize = True
        Me.ViewCheckBox.Location = New System.Drawing.Point(17, 272)
        Me.ViewCheckBox.Name = "chkView"
        Me.ViewCheckBox.Size = New System.Drawing.Size(268, 17)
        Me.ViewCheckBox.TabIndex = 16
        Me.ViewCheckBox.Text = "Opening or downloading documents, viewing items"
        Me.ViewCheckBox.UseVisualStyleBackColor = True
        '
        'ViewLabel
        '
        Me.ViewLabel.AutoSize = True
        Me.ViewLabel.Location = New System.Drawing.Point(33, 290)
        Me.ViewLabel.Name = "ChkViewLabel"
        Me.ViewLabel.Size = New System.Drawing.Size(166, 13)
        Me.ViewLabel.TabIndex = 16
        Me.ViewLabel.Text = " in lists or viewing item properties"
        '
        'ScopeGroupBox
        '
        Me.ScopeGroupBox.Location = New System.Drawing.Point(15, 247)
        Me.ScopeGroupBox.Name = "GroupBox1"
        Me.ScopeGroupBox.Size = New System.Drawing.Size(500, 3)
        Me.ScopeGroupBox.TabIndex = 13
        Me.ScopeGroupBox.TabStop = False
        '
        'AuditSettingsView
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.ScopeGroupBox)
        Me.Controls.Add(Me.ViewLabel)
        Me.Controls.Add(Me.EditItemCheckBox)
        Me.Controls.Add(Me.ListsLabel)
        Me.Controls.Add(Me.PermissionsCheckBox)
        Me.Controls.Add(Me.SearchCheckBox)
        Me.Controls.Add(Me.ContentTypeCheckBox)
        Me.Controls.Add(Me.DeleteRestoreCheckBox)
        Me.Controls.Add(Me.CopyMoveCheckBox)
        Me.Controls.Add(Me.CheckInOutCheckBox)
        Me.Controls.Add(Me.ViewCheckBox)
        Me.Controls.Add(Me.UrlGroupBox)
        Me.Controls.Add(Me.IntroLabel)
        Me.Controls.Add(Me.ItemsScopeLabel)
        Me.Controls.Add(Me.OverwriteRadio)
        Me.Controls.Add(Me.DoNotOverwriteRadio)
        Me.Controls.Add(Me.UrlsTab)
        Me.Controls.Add(Me.GetAuditInfoButton)
        Me.Controls.Add(Me.RemoveUrlButton)
        Me.Name = "AuditSettingsView"
        Me.Size = New System.Drawing.Size(524, 387)
        Me.UrlsTab.ResumeLayout(False)
        Me.ConfigureTab.ResumeLayout(False)
        Me.LeftPanel.ResumeLayout(False)
        Me.LeftPanel.PerformLayout()
        Me.ConfiguredTab.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents BrowseButton As System.Windows.Forms.Button
    Friend WithEvents UrlGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents ItemsScopeLabel As System.Windows.Forms.Label
    Friend WithEvents OverwriteRadio As System.Windows.Forms.RadioButton
    Friend WithEvents DoNotOverwriteRadio As System.Windows.Forms.RadioButton
    Friend WithEvents UrlsTab As System.Windows.Forms.TabControl
    Friend WithEvents ConfigureTab As System.Windows.Forms.TabPage
    Friend WithEvents UrlList As System.Windows.Forms.ListBox
    Friend WithEvents ConfiguredTab As System.Windows.Forms.TabPage
    Friend WithEvents ConfiguredUrlList As System.Windows.Forms.ListBox
    Friend WithEvents GetAuditInfoButton As System.Windows.Forms.Button
    Friend WithEvents RemoveUrlButton As System.Windows.Forms.Button
    Friend WithEvents UrlTextBox As System.Windows.Forms.TextBox
    Friend WithEvents AddUrlButton As System.Windows.Forms.Button
    Friend WithEvents VirtualServerUrlLabel As System.Windows.Forms.Label
    Friend WithEvents IntroLabel As System.Windows.Forms.Label
    Friend WithEvents EditItemCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents ListsLabel As System.Windows.Forms.Label
    Friend WithEvents PermissionsCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents SearchCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents ContentTypeCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents DeleteRestoreCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents CopyMoveCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents CheckInOutCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents ViewCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents ViewLabel As System.Windows.Forms.Label
    Friend WithEvents ScopeGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents HelpToolTips As System.Windows.Forms.ToolTip
    Friend WithEvents LeftPanel As System.Windows.Forms.Panel
End Class
