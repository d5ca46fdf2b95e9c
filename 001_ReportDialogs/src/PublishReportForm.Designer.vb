<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PublishReportForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PublishReportForm))
        Me.OptionsGroupBox = New System.Windows.Forms.GroupBox
        Me.OverwriteRadio = New System.Windows.Forms.RadioButton
        Me.DontOverwriteRadio = New System.Windows.Forms.RadioButton
        Me.PublishToComboBox = New System.Windows.Forms.ComboBox
        Me.TableNamePanel = New System.Windows.Forms.Panel
        Me.TableNameTextBox = New System.Windows.Forms.TextBox
        Me.TableNameLabel = New System.Windows.Forms.Label
        Me.FileTypeLabel = New System.Windows.Forms.Label
        Me.FileTypeComboBox = New System.Windows.Forms.ComboBox
        Me.LibraryOnlyLabel = New System.Windows.Forms.Label
        Me.FileAlreadyExistsLabel = New System.Windows.Forms.Label
        Me.PublishToLabel = New System.Windows.Forms.Label
        Me.FileNameLabel = New System.Windows.Forms.Label
        Me.ExportFileNameTextBox = New System.Windows.Forms.TextBox
        Me.CreateNewVersionRadio = New System.Windows.Forms.RadioButton
        Me.BrowseButton = New System.Windows.Forms.Button
        Me.HeaderPanel = New System.Windows.Forms.Panel
        Me.HeaderPictureBox = New System.Windows.Forms.PictureBox
        Me.DescriptionLabel = New System.Windows.Forms.Label
        Me.PublishButton = New System.Windows.Forms.Button
        Me.CloseButton = New System.Windows.Forms.Button
        Me.OptionsGroupBox.SuspendLayout()
        Me.TableNamePanel.SuspendLayout()
        Me.HeaderPanel.SuspendLayout()
        CType(Me.HeaderPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBox
        '
        Me.OptionsGroupBox.Controls.Add(Me.OverwriteRadio)
        Me.OptionsGroupBox.Controls.Add(Me.DontOverwriteRadio)
        Me.OptionsGroupBox.Controls.Add(Me.PublishToComboBox)
        Me.OptionsGroupBox.Controls.Add(Me.TableNamePanel)
        Me.OptionsGroupBox.Controls.Add(Me.FileTypeLabel)
        Me.OptionsGroupBox.Controls.Add(Me.FileTypeComboBox)
        Me.OptionsGroupBox.Controls.Add(Me.LibraryOnlyLabel)
        Me.OptionsGroupBox.Controls.Add(Me.FileAlreadyExistsLabel)
        Me.OptionsGroupBox.Controls.Add(Me.PublishToLabel)
        Me.OptionsGroupBox.Controls.Add(Me.FileNameLabel)
        Me.OptionsGroupBox.Controls.Add(Me.ExportFileNameTextBox)
        Me.OptionsGroupBox.Controls.Add(Me.CreateNewVersionRadio)
        Me.OptionsGroupBox.Controls.Add(Me.BrowseButton)
        Me.OptionsGroupBox.Location = New System.Drawing.Point(-4, 29)
        Me.OptionsGroupBox.Name = "GroupBox"
        Me.OptionsGroupBox.Size = New System.Drawing.Size(431, 172)
        Me.OptionsGroupBox.TabIndex = 0
        Me.OptionsGroupBox.TabStop = False
        '
        'optOverwrite
        '
        Me.OverwriteRadio.AutoSize = True
        Me.OverwriteRadio.Location = New System.Drawing.Point(152, 147)
        Me.OverwriteRadio.Name = "optOverwrite"
        Me.OverwriteRadio.Size = New System.Drawing.Size(70, 17)
        Me.OverwriteRadio.TabIndex = 10
        Me.OverwriteRadio.Text = "&Overwrite"
        Me.OverwriteRadio.UseVisualStyleBackColor = True
        '
        'optDontOverwrite
        '
        Me.DontOverwriteRadio.AutoSize = True
        Me.DontOverwriteRadio.Checked = True
        Me.DontOverwriteRadio.Location = New System.Drawing.Point(16, 147)
        Me.DontOverwriteRadio.Name = "optDontOverwrite"
        Me.DontOverwriteRadio.Size = New System.Drawing.Size(103, 17)
        Me.DontOverwriteRadio.TabIndex = 9
        Me.DontOverwriteRadio.TabStop = True
        Me.DontOverwriteRadio.Text = "&Do not overwrite"
        Me.DontOverwriteRadio.UseVisualStyleBackColor = True
        '
        'cmbPublishTo
        '
        Me.PublishToComboBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.PublishToComboBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.RecentlyUsedList
        Me.PublishToComboBox.FormattingEnabled = True
        Me.PublishToComboBox.Location = New System.Drawing.Point(68, 37)
        Me.PublishToComboBox.Name = "cmbPublishTo"
        Me.PublishToComboBox.Size = New System.Drawing.Size(314, 21)
        Me.PublishToComboBox.TabIndex = 3
        '
        'PanelTableName
        '
        Me.TableNamePanel.Controls.Add(Me.TableNameTextBox)
        Me.TableNamePanel.Controls.Add(Me.TableNameLabel)
        Me.TableNamePanel.Enabled = False
        Me.TableNamePanel.Location = New System.Drawing.Point(7, 102)
        Me.TableNamePanel.Name = "PanelTableName"
        Me.TableNamePanel.Size = New System.Drawing.Size(407, 25)
        Me.TableNamePanel.TabIndex = 0
        '
        'txtTableName
        '
        Me.TableNameTextBox.Location = New System.Drawing.Point(62, 3)
        Me.TableNameTextBox.MaxLength = 60
        Me.TableNameTextBox.Name = "txtTableName"
        Me.TableNameTextBox.Size = New System.Drawing.Size(313, 20)
        Me.TableNameTextBox.TabIndex = 1
        '
        'lblTableName
        '
        Me.TableNameLabel.AutoSize = True
        Me.TableNameLabel.Location = New System.Drawing.Point(-3, 3)
        Me.TableNameLabel.Name = "lblTableName"
        Me.TableNameLabel.Size = New System.Drawing.Size(69, 13)
        Me.TableNameLabel.TabIndex = 0
        Me.TableNameLabel.Text = "&Table name: "
        '
        'lblFiletype
        '
        Me.FileTypeLabel.AutoSize = True
        Me.FileTypeLabel.Location = New System.Drawing.Point(4, 80)
        Me.FileTypeLabel.Name = "lblFiletype"
        Me.FileTypeLabel.Size = New System.Drawing.Size(61, 13)
        Me.FileTypeLabel.TabIndex = 6
        Me.FileTypeLabel.Text = "File for&mat: "
        '
        'cmbFileType
        '
        Me.FileTypeComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FileTypeComboBox.Items.AddRange(New Object() {"HTML", "PDF", "XLS", "CSV", "MDB", "TIFF"})
        Me.FileTypeComboBox.Location = New System.Drawing.Point(69, 78)
        Me.FileTypeComboBox.Name = "cmbFileType"
        Me.FileTypeComboBox.Size = New System.Drawing.Size(81, 21)
        Me.FileTypeComboBox.TabIndex = 7
        '
        'lblLibraryonly
        '
        Me.LibraryOnlyLabel.AutoSize = True
        Me.LibraryOnlyLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LibraryOnlyLabel.Location = New System.Drawing.Point(66, 59)
        Me.LibraryOnlyLabel.Name = "lblLibraryonly"
        Me.LibraryOnlyLabel.Size = New System.Drawing.Size(249, 13)
        Me.LibraryOnlyLabel.TabIndex = 5
        Me.LibraryOnlyLabel.Text = "(e.g. http://server.example:7777/Shared Documents/Folder1)"
        '
        'lblFileAlreadyExists
        '
        Me.FileAlreadyExistsLabel.AutoSize = True
        Me.FileAlreadyExistsLabel.Location = New System.Drawing.Point(7, 130)
        Me.FileAlreadyExistsLabel.Name = "lblFileAlreadyExists"
        Me.FileAlreadyExistsLabel.Size = New System.Drawing.Size(218, 13)
        Me.FileAlreadyExistsLabel.TabIndex = 8
        Me.FileAlreadyExistsLabel.Text = "If a report with the same name already exists:"
        '
        'lblPublishTo
        '
        Me.PublishToLabel.AutoSize = True
        Me.PublishToLabel.Location = New System.Drawing.Point(4, 37)
        Me.PublishToLabel.Name = "lblPublishTo"
        Me.PublishToLabel.Size = New System.Drawing.Size(56, 13)
        Me.PublishToLabel.TabIndex = 2
        Me.PublishToLabel.Text = "Publis&h to:"
        '
        'lblPublishFileName
        '
        Me.FileNameLabel.AutoSize = True
        Me.FileNameLabel.Location = New System.Drawing.Point(4, 13)
        Me.FileNameLabel.Name = "lblPublishFileName"
        Me.FileNameLabel.Size = New System.Drawing.Size(55, 13)
        Me.FileNameLabel.TabIndex = 0
        Me.FileNameLabel.Text = "File &name:"
        '
        'txtExportFileName
        '
        Me.ExportFileNameTextBox.Location = New System.Drawing.Point(68, 13)
        Me.ExportFileNameTextBox.Name = "txtExportFileName"
        Me.ExportFileNameTextBox.Size = New System.Drawing.Size(347, 20)
        Me.ExportFileNameTextBox.TabIndex = 1
        '
        'optCreateNewVersion
        '
        Me.CreateNewVersionRadio.Location = New System.Drawing.Point(266, 150)
        Me.CreateNewVersionRadio.Name = "optCreateNewVersion"
        Me.CreateNewVersionRadio.Size = New System.Drawing.Size(132, 17)
        Me.CreateNewVersionRadio.TabIndex = 11
        Me.CreateNewVersionRadio.Text = "Create a &new version"
        '
        'cmdBrowse
        '
        Me.BrowseButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BrowseButton.Location = New System.Drawing.Point(388, 36)
        Me.BrowseButton.Name = "cmdBrowse"
        Me.BrowseButton.Size = New System.Drawing.Size(27, 22)
        Me.BrowseButton.TabIndex = 4
        Me.BrowseButton.Text = "..."
        Me.BrowseButton.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'HeaderPanel
        '
        Me.HeaderPanel.BackgroundImage = CType(resources.GetObject("HeaderPanel.BackgroundImage"), System.Drawing.Image)
        Me.HeaderPanel.Controls.Add(Me.HeaderPictureBox)
        Me.HeaderPanel.Controls.Add(Me.DescriptionLabel)
        Me.HeaderPanel.Location = New System.Drawing.Point(0, -1)
        Me.HeaderPanel.Name = "HeaderPanel"
        Me.HeaderPanel.Size = New System.Drawing.Size(413, 35)
        Me.HeaderPanel.TabIndex = 3
        '
        'PictureBox1
        '
        Me.HeaderPictureBox.BackColor = System.Drawing.Color.Transparent
        Me.HeaderPictureBox.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.HeaderPictureBox.Location = New System.Drawing.Point(6, 4)
        Me.HeaderPictureBox.Name = "PictureBox1"
        Me.HeaderPictureBox.Size = New System.Drawing.Size(28, 26)
        Me.HeaderPictureBox.TabIndex = 5
        Me.HeaderPictureBox.TabStop = False
        '
        'lblDescription
        '
        Me.DescriptionLabel.BackColor = System.Drawing.Color.Transparent
        Me.DescriptionLabel.Location = New System.Drawing.Point(36, 4)
        Me.DescriptionLabel.Name = "lblDescription"
        Me.DescriptionLabel.Size = New System.Drawing.Size(371, 26)
        Me.DescriptionLabel.TabIndex = 0
        Me.DescriptionLabel.Text = "Specify a file name and a library URL to publish this report. Click '...' button " & _
            "to specify the library URL"
        '
        'cmdPublish
        '
        Me.PublishButton.Location = New System.Drawing.Point(274, 208)
        Me.PublishButton.Name = "cmdPublish"
        Me.PublishButton.Size = New System.Drawing.Size(66, 23)
        Me.PublishButton.TabIndex = 1
        Me.PublishButton.Text = "&Publish"
        '
        'cmdClose
        '
        Me.CloseButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CloseButton.Location = New System.Drawing.Point(342, 208)
        Me.CloseButton.Name = "cmdClose"
        Me.CloseButton.Size = New System.Drawing.Size(66, 23)
        Me.CloseButton.TabIndex = 2
        Me.CloseButton.Text = "&Cancel"
        '
        'PublishReport
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(413, 235)
        Me.Controls.Add(Me.PublishButton)
        Me.Controls.Add(Me.CloseButton)
        Me.Controls.Add(Me.HeaderPanel)
        Me.Controls.Add(Me.OptionsGroupBox)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "PublishReport"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Publish"
        Me.OptionsGroupBox.ResumeLayout(False)
        Me.OptionsGroupBox.PerformLayout()
        Me.TableNamePanel.ResumeLayout(False)
        Me.TableNamePanel.PerformLayout()
        Me.HeaderPanel.ResumeLayout(False)
        CType(Me.HeaderPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents OptionsGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents HeaderPanel As System.Windows.Forms.Panel
    Friend WithEvents DescriptionLabel As System.Windows.Forms.Label
    Friend WithEvents PublishButton As System.Windows.Forms.Button
    Friend WithEvents CloseButton As System.Windows.Forms.Button
    Friend WithEvents FileTypeLabel As System.Windows.Forms.Label
    Friend WithEvents FileTypeComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents LibraryOnlyLabel As System.Windows.Forms.Label
    Friend WithEvents FileAlreadyExistsLabel As System.Windows.Forms.Label
    Friend WithEvents PublishToLabel As System.Windows.Forms.Label
    Friend WithEvents FileNameLabel As System.Windows.Forms.Label
    Friend WithEvents ExportFileNameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents CreateNewVersionRadio As System.Windows.Forms.RadioButton
    Friend WithEvents BrowseButton As System.Windows.Forms.Button
    Friend WithEvents HeaderPictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents TableNamePanel As System.Windows.Forms.Panel
    Friend WithEvents TableNameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents TableNameLabel As System.Windows.Forms.Label
    Friend WithEvents PublishToComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents DontOverwriteRadio As System.Windows.Forms.RadioButton
    Friend WithEvents OverwriteRadio As System.Windows.Forms.RadioButton
End Class
