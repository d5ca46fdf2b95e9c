<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AuditSettingsForm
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
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AuditSettingsForm))
        Me.PanelBottom = New System.Windows.Forms.Panel
        Me.GroupSeparator = New System.Windows.Forms.GroupBox
        Me.CloseButton = New System.Windows.Forms.Button
        Me.ApplyButton = New System.Windows.Forms.Button
        Me.ListsLabel = New System.Windows.Forms.Label
        Me.DocumentsLabel = New System.Windows.Forms.Label
        Me.PermissionsCheckBox = New System.Windows.Forms.CheckBox
        Me.SearchCheckBox = New System.Windows.Forms.CheckBox
        Me.ContentTypeCheckBox = New System.Windows.Forms.CheckBox
        Me.DeleteRestoreCheckBox = New System.Windows.Forms.CheckBox
        Me.CopyMoveCheckBox = New System.Windows.Forms.CheckBox
        Me.CheckInOutCheckBox = New System.Windows.Forms.CheckBox
        Me.EditItemCheckBox = New System.Windows.Forms.CheckBox
        Me.ViewCheckBox = New System.Windows.Forms.CheckBox
        Me.TopPanel = New System.Windows.Forms.Panel
        Me.HeaderLabel = New System.Windows.Forms.Label
        Me.HeaderDescriptionLabel = New System.Windows.Forms.Label
        Me.PageIconPictureBox = New System.Windows.Forms.PictureBox
        Me.HeaderPictureBox = New System.Windows.Forms.PictureBox
        Me.TopSeparator = New System.Windows.Forms.GroupBox
        Me.BrowseButton = New System.Windows.Forms.Button
        Me.UrlLabel = New System.Windows.Forms.Label
        Me.MiddleSeparator = New System.Windows.Forms.GroupBox
        Me.BottomSeparator = New System.Windows.Forms.GroupBox
        Me.UrlListBox = New System.Windows.Forms.ListBox
        Me.AddButton = New System.Windows.Forms.Button
        Me.UrlTextBox = New System.Windows.Forms.TextBox
        Me.RemoveButton = New System.Windows.Forms.Button
        Me.DoNotOverwriteRadioButton = New System.Windows.Forms.RadioButton
        Me.OverwriteRadioButton = New System.Windows.Forms.RadioButton
        Me.GetAuditInfoButton = New System.Windows.Forms.Button
        Me.ViewLabel = New System.Windows.Forms.Label
        Me.UrlsTabControl = New System.Windows.Forms.TabControl
        Me.AddedUrlsTab = New System.Windows.Forms.TabPage
        Me.ConfiguredUrlsTab = New System.Windows.Forms.TabPage
        Me.ConfiguredUrlList = New System.Windows.Forms.ListBox
        Me.PanelBottom.SuspendLayout()
        Me.TopPanel.SuspendLayout()
        CType(Me.PageIconPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.HeaderPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UrlsTabControl.SuspendLayout()
        Me.AddedUrlsTab.SuspendLayout()
        Me.ConfiguredUrlsTab.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelBottom
        '
        Me.PanelBottom.Controls.Add(Me.GroupSeparator)
        Me.PanelBottom.Controls.Add(Me.CloseButton)
        Me.PanelBottom.Controls.Add(Me.ApplyButton)
        Me.PanelBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PanelBottom.Location = New System.Drawing.Point(0, 479)
        Me.PanelBottom.Name = "PanelBottom"
        Me.PanelBottom.Size = New System.Drawing.Size(600, 45)
        Me.PanelBottom.TabIndex = 20
        '
        'GroupSeparator
        '
        Me.GroupSeparator.Location = New System.Drawing.Point(-1, -2)
        Me.GroupSeparator.Name = "grpSep"
        Me.GroupSeparator.Size = New System.Drawing.Size(641, 8)
        Me.GroupSeparator.TabIndex = 0
        Me.GroupSeparator.TabStop = False
        '
        'CloseButton
        '
        Me.CloseButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CloseButton.Location = New System.Drawing.Point(508, 11)
        Me.CloseButton.Name = "cmdClose"
        Me.CloseButton.Size = New System.Drawing.Size(75, 24)
        Me.CloseButton.TabIndex = 2
        Me.CloseButton.Text = "&Close"
        Me.CloseButton.UseVisualStyleBackColor = True
        '
        'ApplyButton
        '
        Me.ApplyButton.Location = New System.Drawing.Point(427, 11)
        Me.ApplyButton.Name = "cmdOK"
        Me.ApplyButton.Size = New System.Drawing.Size(75, 24)
        Me.ApplyButton.TabIndex = 1
        Me.ApplyButton.Text = "A&pply"
        Me.ApplyButton.UseVisualStyleBackColor = True
        '
        'ListsLabel
        '
        Me.ListsLabel.AutoSize = True
        Me.ListsLabel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ListsLabel.Location = New System.Drawing.Point(378, 328)
        Me.ListsLabel.Name = "Label2"
        Me.ListsLabel.Size = New System.Drawing.Size(149, 13)
        Me.ListsLabel.TabIndex = 16
        Me.ListsLabel.Text = "Lists, Libraries, and Sites "
        '
        'DocumentsLabel
        '
        Me.DocumentsLabel.AutoSize = True
        Me.DocumentsLabel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DocumentsLabel.Location = New System.Drawing.Point(6, 326)
        Me.DocumentsLabel.Name = "Label1"
        Me.DocumentsLabel.Size = New System.Drawing.Size(135, 13)
        Me.DocumentsLabel.TabIndex = 10
        Me.DocumentsLabel.Text = "Documents and Items "
        '
        'PermissionsCheckBox
        '
        Me.PermissionsCheckBox.AutoSize = True
        Me.PermissionsCheckBox.Location = New System.Drawing.Point(381, 395)
        Me.PermissionsCheckBox.Name = "chkPermissions"
        Me.PermissionsCheckBox.Size = New System.Drawing.Size(167, 17)
        Me.PermissionsCheckBox.TabIndex = 19
        Me.PermissionsCheckBox.Text = "Editing users and permissions "
        Me.PermissionsCheckBox.UseVisualStyleBackColor = True
        '
        'SearchCheckBox
        '
        Me.SearchCheckBox.AutoSize = True
        Me.SearchCheckBox.Location = New System.Drawing.Point(381, 372)
        Me.SearchCheckBox.Name = "chkSearch"
        Me.SearchCheckBox.Size = New System.Drawing.Size(132, 17)
        Me.SearchCheckBox.TabIndex = 18
        Me.SearchCheckBox.Text = "Searching site content"
        Me.SearchCheckBox.UseVisualStyleBackColor = True
        '
        'ContentTypeCheckBox
        '
        Me.ContentTypeCheckBox.AutoSize = True
        Me.ContentTypeCheckBox.Location = New System.Drawing.Point(381, 349)
        Me.ContentTypeCheckBox.Name = "chkEditContentType"
        Me.ContentTypeCheckBox.Size = New System.Drawing.Size(188, 17)
        Me.ContentTypeCheckBox.TabIndex = 17
        Me.ContentTypeCheckBox.Text = "Editing content types and columns"
        Me.ContentTypeCheckBox.UseVisualStyleBackColor = True
        '
        'DeleteRestoreCheckBox
        '
        Me.DeleteRestoreCheckBox.AutoSize = True
        Me.DeleteRestoreCheckBox.Location = New System.Drawing.Point(9, 453)
        Me.DeleteRestoreCheckBox.Name = "chkDeleteandRestore"
        Me.DeleteRestoreCheckBox.Size = New System.Drawing.Size(150, 17)
        Me.DeleteRestoreCheckBox.TabIndex = 15
        Me.DeleteRestoreCheckBox.Text = "Deleting or restoring items "
        Me.DeleteRestoreCheckBox.UseVisualStyleBackColor = True
        '
        'CopyMoveCheckBox
        '
        Me.CopyMoveCheckBox.AutoSize = True
        Me.CopyMoveCheckBox.Location = New System.Drawing.Point(9, 430)
        Me.CopyMoveCheckBox.Name = "chkCopyandMove"
        Me.CopyMoveCheckBox.Size = New System.Drawing.Size(282, 17)
        Me.CopyMoveCheckBox.TabIndex = 14
        Me.CopyMoveCheckBox.Text = "Moving or copying items to another location in the site "
        Me.CopyMoveCheckBox.UseVisualStyleBackColor = True
        '
        'CheckInOutCheckBox
        '
        Me.CheckInOutCheckBox.AutoSize = True
        Me.CheckInOutCheckBox.Location = New System.Drawing.Point(9, 407)
        Me.CheckInOutCheckBox.Name = "chkCheckInandOut"
        Me.CheckInOutCheckBox.Size = New System.Drawing.Size(189, 17)
        Me.CheckInOutCheckBox.TabIndex = 13
        Me.CheckInOutCheckBox.Text = "Checking out or checking in items "
        Me.CheckInOutCheckBox.UseVisualStyleBackColor = True
        '
        'EditItemCheckBox
        '
        Me.EditItemCheckBox.AutoSize = True
        Me.EditItemCheckBox.Location = New System.Drawing.Point(9, 384)
        Me.EditItemCheckBox.Name = "chkEditItem"
        Me.EditItemCheckBox.Size = New System.Drawing.Size(88, 17)
        Me.EditItemCheckBox.TabIndex = 12
        Me.EditItemCheckBox.Text = "Editing items "
        Me.EditItemCheckBox.UseVisualStyleBackColor = True
        '
        'ViewCheckBox
        '
        Me.ViewCheckBox.AutoSize = True
        Me.ViewCheckBox.Location = New System.Drawing.Point(9, 349)
        Me.ViewCheckBox.Name = "chkView"
        Me.ViewCheckBox.Size = New System.Drawing.Size(302, 17)
        Me.ViewCheckBox.TabIndex = 11
        Me.ViewCheckBox.Text = "Opening or downloading documents, viewing items in lists, "
        Me.ViewCheckBox.UseVisualStyleBackColor = True
        '
        'TopPanel
        '
        Me.TopPanel.Controls.Add(Me.HeaderLabel)
        Me.TopPanel.Controls.Add(Me.HeaderDescriptionLabel)
        Me.TopPanel.Controls.Add(Me.PageIconPictureBox)
        Me.TopPanel.Controls.Add(Me.HeaderPictureBox)
        Me.TopPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.TopPanel.Location = New System.Drawing.Point(0, 0)
        Me.TopPanel.Name = "TopPanel"
        Me.TopPanel.Size = New System.Drawing.Size(600, 47)
        Me.TopPanel.TabIndex = 0
        '
        'HeaderLabel
        '
        Me.HeaderLabel.AutoSize = True
        Me.HeaderLabel.BackColor = System.Drawing.Color.WhiteSmoke
        Me.HeaderLabel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.HeaderLabel.Location = New System.Drawing.Point(45, 11)
        Me.HeaderLabel.Name = "lblHeader"
        Me.HeaderLabel.Size = New System.Drawing.Size(174, 13)
        Me.HeaderLabel.TabIndex = 0
        Me.HeaderLabel.Text = "Specify URL and Audit Events "
        '
        'HeaderDescriptionLabel
        '
        Me.HeaderDescriptionLabel.BackColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.HeaderDescriptionLabel.Location = New System.Drawing.Point(44, 26)
        Me.HeaderDescriptionLabel.Name = "lblHeaderDesc"
        Me.HeaderDescriptionLabel.Size = New System.Drawing.Size(534, 15)
        Me.HeaderDescriptionLabel.TabIndex = 1
        Me.HeaderDescriptionLabel.Text = "Specify the events that should be audited for documents, Items, lists, libraries," & _
            " and sites within the site collection. "
        '
        'PageIconPictureBox
        '
        Me.PageIconPictureBox.BackColor = System.Drawing.Color.WhiteSmoke
        Me.PageIconPictureBox.Image = CType(resources.GetObject("PicPageIcon.Image"), System.Drawing.Image)
        Me.PageIconPictureBox.Location = New System.Drawing.Point(9, 9)
        Me.PageIconPictureBox.Name = "PicPageIcon"
        Me.PageIconPictureBox.Size = New System.Drawing.Size(32, 32)
        Me.PageIconPictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PageIconPictureBox.TabIndex = 3
        Me.PageIconPictureBox.TabStop = False
        '
        'HeaderPictureBox
        '
        Me.HeaderPictureBox.Image = CType(resources.GetObject("PicHeader.Image"), System.Drawing.Image)
        Me.HeaderPictureBox.Location = New System.Drawing.Point(0, 0)
        Me.HeaderPictureBox.Name = "PicHeader"
        Me.HeaderPictureBox.Size = New System.Drawing.Size(600, 47)
        Me.HeaderPictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.HeaderPictureBox.TabIndex = 1
        Me.HeaderPictureBox.TabStop = False
        '
        'TopSeparator
        '
        Me.TopSeparator.Location = New System.Drawing.Point(-40, 44)
        Me.TopSeparator.Name = "GroupBox1"
        Me.TopSeparator.Size = New System.Drawing.Size(641, 8)
        Me.TopSeparator.TabIndex = 30
        Me.TopSeparator.TabStop = False
        '
        'BrowseButton
        '
        Me.BrowseButton.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BrowseButton.Location = New System.Drawing.Point(508, 69)
        Me.BrowseButton.Name = "cmdBrowse"
        Me.BrowseButton.Size = New System.Drawing.Size(81, 24)
        Me.BrowseButton.TabIndex = 4
        Me.BrowseButton.Text = "&Browse..."
        '
        'UrlLabel
        '
        Me.UrlLabel.AutoSize = True
        Me.UrlLabel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UrlLabel.Location = New System.Drawing.Point(9, 72)
        Me.UrlLabel.Name = "lblVirtualServerURL"
        Me.UrlLabel.Size = New System.Drawing.Size(85, 13)
        Me.UrlLabel.TabIndex = 1
        Me.UrlLabel.Text = "SharePoint &URL:"
        '
        'MiddleSeparator
        '
        Me.MiddleSeparator.Location = New System.Drawing.Point(-37, 93)
        Me.MiddleSeparator.Name = "GroupBox2"
        Me.MiddleSeparator.Size = New System.Drawing.Size(641, 8)
        Me.MiddleSeparator.TabIndex = 37
        Me.MiddleSeparator.TabStop = False
        '
        'BottomSeparator
        '
        Me.BottomSeparator.Location = New System.Drawing.Point(-36, 307)
        Me.BottomSeparator.Name = "GroupBox3"
        Me.BottomSeparator.Size = New System.Drawing.Size(641, 8)
        Me.BottomSeparator.TabIndex = 38
        Me.BottomSeparator.TabStop = False
        '
        'UrlListBox
        '
        Me.UrlListBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UrlListBox.FormattingEnabled = True
        Me.UrlListBox.HorizontalScrollbar = True
        Me.UrlListBox.Location = New System.Drawing.Point(3, 3)
        Me.UrlListBox.Name = "URLList"
        Me.UrlListBox.Size = New System.Drawing.Size(476, 134)
        Me.UrlListBox.TabIndex = 5
        '
        'AddButton
        '
        Me.AddButton.Location = New System.Drawing.Point(427, 69)
        Me.AddButton.Name = "cmdAdd"
        Me.AddButton.Size = New System.Drawing.Size(75, 24)
        Me.AddButton.TabIndex = 3
        Me.AddButton.Text = "&Add"
        Me.AddButton.UseVisualStyleBackColor = True
        '
        'UrlTextBox
        '
        Me.UrlTextBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.UrlTextBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.RecentlyUsedList
        Me.UrlTextBox.Location = New System.Drawing.Point(97, 69)
        Me.UrlTextBox.Name = "txtURL"
        Me.UrlTextBox.Size = New System.Drawing.Size(324, 20)
        Me.UrlTextBox.TabIndex = 2
        '
        'RemoveButton
        '
        Me.RemoveButton.Enabled = False
        Me.RemoveButton.Location = New System.Drawing.Point(508, 255)
        Me.RemoveButton.Name = "cmdRemove"
        Me.RemoveButton.Size = New System.Drawing.Size(82, 23)
        Me.RemoveButton.TabIndex = 9
        Me.RemoveButton.Text = "&Remove"
        Me.RemoveButton.UseVisualStyleBackColor = True
        '
        'DoNotOverwriteRadioButton
        '
        Me.DoNotOverwriteRadioButton.AutoSize = True
        Me.DoNotOverwriteRadioButton.Checked = True
        Me.DoNotOverwriteRadioButton.Location = New System.Drawing.Point(12, 284)
        Me.DoNotOverwriteRadioButton.Name = "optDoNotOverwrite"
        Me.DoNotOverwriteRadioButton.Size = New System.Drawing.Size(178, 17)
        Me.DoNotOverwriteRadioButton.TabIndex = 6
        Me.DoNotOverwriteRadioButton.TabStop = True
        Me.DoNotOverwriteRadioButton.Text = "&Do not overwrite current settings"
        Me.DoNotOverwriteRadioButton.UseVisualStyleBackColor = True
        '
        'OverwriteRadioButton
        '
        Me.OverwriteRadioButton.AutoSize = True
        Me.OverwriteRadioButton.Location = New System.Drawing.Point(233, 284)
        Me.OverwriteRadioButton.Name = "optOverwrite"
        Me.OverwriteRadioButton.Size = New System.Drawing.Size(145, 17)
        Me.OverwriteRadioButton.TabIndex = 7
        Me.OverwriteRadioButton.Text = "O&verwrite current settings"
        Me.OverwriteRadioButton.UseVisualStyleBackColor = True
        '
        'GetAuditInfoButton
        '
        Me.GetAuditInfoButton.Enabled = False
        Me.GetAuditInfoButton.Location = New System.Drawing.Point(508, 226)
        Me.GetAuditInfoButton.Name = "cmdGetAuditInfo"
        Me.GetAuditInfoButton.Size = New System.Drawing.Size(82, 23)
        Me.GetAuditInfoButton.TabIndex = 8
        Me.GetAuditInfoButton.Text = "&Get Audit Info"
        Me.GetAuditInfoButton.UseVisualStyleBackColor = True
        '
        'ViewLabel
        '
        Me.ViewLabel.AutoSize = True
        Me.ViewLabel.Location = New System.Drawing.Point(23, 365)
        Me.ViewLabel.Name = "ChkViewLabel"
        Me.ViewLabel.Size = New System.Drawing.Size(129, 13)
        Me.ViewLabel.TabIndex = 41
        Me.ViewLabel.Text = " or viewing item properties"
        '
        'UrlsTabControl
        '
        Me.UrlsTabControl.Controls.Add(Me.AddedUrlsTab)
        Me.UrlsTabControl.Controls.Add(Me.ConfiguredUrlsTab)
        Me.UrlsTabControl.Location = New System.Drawing.Point(12, 107)
        Me.UrlsTabControl.Name = "URLsTab"
        Me.UrlsTabControl.SelectedIndex = 0
        Me.UrlsTabControl.Size = New System.Drawing.Size(490, 171)
        Me.UrlsTabControl.TabIndex = 5
        '
        'AddedUrlsTab
        '
        Me.AddedUrlsTab.Controls.Add(Me.UrlListBox)
        Me.AddedUrlsTab.Location = New System.Drawing.Point(4, 22)
        Me.AddedUrlsTab.Name = "AddedURLs"
        Me.AddedUrlsTab.Padding = New System.Windows.Forms.Padding(3)
        Me.AddedUrlsTab.Size = New System.Drawing.Size(482, 145)
        Me.AddedUrlsTab.TabIndex = 1
        Me.AddedUrlsTab.Text = "Added URLs"
        Me.AddedUrlsTab.UseVisualStyleBackColor = True
        '
        'ConfiguredUrlsTab
        '
        Me.ConfiguredUrlsTab.Controls.Add(Me.ConfiguredUrlList)
        Me.ConfiguredUrlsTab.Location = New System.Drawing.Point(4, 22)
        Me.ConfiguredUrlsTab.Name = "GetConfiguredURLs"
        Me.ConfiguredUrlsTab.Padding = New System.Windows.Forms.Padding(3)
        Me.ConfiguredUrlsTab.Size = New System.Drawing.Size(482, 145)
        Me.ConfiguredUrlsTab.TabIndex = 0
        Me.ConfiguredUrlsTab.Text = "Configured URLs"
        Me.ConfiguredUrlsTab.UseVisualStyleBackColor = True
        '
        'ConfiguredUrlList
        '
        Me.ConfiguredUrlList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ConfiguredUrlList.FormattingEnabled = True
        Me.ConfiguredUrlList.Location = New System.Drawing.Point(3, 3)
        Me.ConfiguredUrlList.Name = "ConfiguredURLlist"
        Me.ConfiguredUrlList.Size = New System.Drawing.Size(476, 134)
        Me.ConfiguredUrlList.TabIndex = 42
        '
        'AuditSettingsForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(600, 524)
        Me.Controls.Add(Me.UrlsTabControl)
        Me.Controls.Add(Me.ViewLabel)
        Me.Controls.Add(Me.GetAuditInfoButton)
        Me.Controls.Add(Me.OverwriteRadioButton)
        Me.Controls.Add(Me.DoNotOverwriteRadioButton)
        Me.Controls.Add(Me.RemoveButton)
        Me.Controls.Add(Me.UrlTextBox)
        Me.Controls.Add(Me.AddButton)
        Me.Controls.Add(Me.BottomSeparator)
        Me.Controls.Add(Me.MiddleSeparator)
        Me.Controls.Add(Me.BrowseButton)
        Me.Controls.Add(Me.UrlLabel)
        Me.Controls.Add(Me.TopPanel)
        Me.Controls.Add(Me.TopSeparator)
        Me.Controls.Add(Me.ListsLabel)
        Me.Controls.Add(Me.DocumentsLabel)
        Me.Controls.Add(Me.PermissionsCheckBox)
        Me.Controls.Add(Me.SearchCheckBox)
        Me.Controls.Add(Me.ContentTypeCheckBox)
        Me.Controls.Add(Me.DeleteRestoreCheckBox)
        Me.Controls.Add(Me.CopyMoveCheckBox)
        Me.Controls.Add(Me.CheckInOutCheckBox)
        Me.Controls.Add(Me.EditItemCheckBox)
        Me.Controls.Add(Me.ViewCheckBox)
        Me.Controls.Add(Me.PanelBottom)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "AuditSettings"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Audit Settings Manager"
        Me.PanelBottom.ResumeLayout(False)
        Me.TopPanel.ResumeLayout(False)
        Me.TopPanel.PerformLayout()
        CType(Me.PageIconPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.HeaderPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UrlsTabControl.ResumeLayout(False)
        Me.AddedUrlsTab.ResumeLayout(False)
        Me.ConfiguredUrlsTab.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents PanelBottom As System.Windows.Forms.Panel
    Friend WithEvents GroupSeparator As System.Windows.Forms.GroupBox
    Friend WithEvents CloseButton As System.Windows.Forms.Button
    Friend WithEvents ApplyButton As System.Windows.Forms.Button
    Friend WithEvents ListsLabel As System.Windows.Forms.Label
    Friend WithEvents DocumentsLabel As System.Windows.Forms.Label
    Friend WithEvents PermissionsCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents SearchCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents ContentTypeCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents DeleteRestoreCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents CopyMoveCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents CheckInOutCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents EditItemCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents ViewCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents TopPanel As System.Windows.Forms.Panel
    Friend WithEvents HeaderLabel As System.Windows.Forms.Label
    Friend WithEvents HeaderDescriptionLabel As System.Windows.Forms.Label
    Friend WithEvents PageIconPictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents HeaderPictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents TopSeparator As System.Windows.Forms.GroupBox
    Friend WithEvents BrowseButton As System.Windows.Forms.Button
    Friend WithEvents UrlLabel As System.Windows.Forms.Label
    Friend WithEvents MiddleSeparator As System.Windows.Forms.GroupBox
    Friend WithEvents BottomSeparator As System.Windows.Forms.GroupBox
    Friend WithEvents UrlListBox As System.Windows.Forms.ListBox
    Friend WithEvents AddButton As System.Windows.Forms.Button
    Friend WithEvents UrlTextBox As System.Windows.Forms.TextBox
    Friend WithEvents RemoveButton As System.Windows.Forms.Button
    Friend WithEvents DoNotOverwriteRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents OverwriteRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents GetAuditInfoButton As System.Windows.Forms.Button
    Friend WithEvents ViewLabel As System.Windows.Forms.Label
    Friend WithEvents UrlsTabControl As System.Windows.Forms.TabControl
    Friend WithEvents ConfiguredUrlsTab As System.Windows.Forms.TabPage
    Friend WithEvents AddedUrlsTab As System.Windows.Forms.TabPage
    Friend WithEvents ConfiguredUrlList As System.Windows.Forms.ListBox
End Class
