Imports ReportWizard
Namespace Global.Pages
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FileSettingsPage
    Inherits WizardPage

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

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FileSettingsPage))
        Me.ReportSummaryLabel = New System.Windows.Forms.Label()
        Me.ReportNameLabel = New System.Windows.Forms.Label()
        Me.HeaderLabel = New System.Windows.Forms.Label()
        Me.DescriptionLabel = New System.Windows.Forms.Label()
        Me.TopPanel = New System.Windows.Forms.Panel()
        Me.PageIconBox = New System.Windows.Forms.PictureBox()
        Me.BannerPictureBox = New System.Windows.Forms.PictureBox()
        Me.SeparatorGroupBox = New System.Windows.Forms.GroupBox()
        Me.ApplyToButton = New System.Windows.Forms.Button()
        Me.CreateLabel = New System.Windows.Forms.Label()
        Me.SeparateFileRadio = New System.Windows.Forms.RadioButton()
        Me.FileNameMaskPanel = New System.Windows.Forms.Panel()
        Me.FileNameExampleLabel = New System.Windows.Forms.Label()
        Me.FileNamesCombo = New System.Windows.Forms.ComboBox()
        Me.FileNamingMaskLabel = New System.Windows.Forms.Label()
        Me.FileNameListPanel = New System.Windows.Forms.Panel()
        Me.FileNameMaskList = New System.Windows.Forms.ListView()
        Me.FileNameColumn = New System.Windows.Forms.ColumnHeader()
        Me.ExampleColumn = New System.Windows.Forms.ColumnHeader()
        Me.ResultFileNameBox = New System.Windows.Forms.TextBox()
        Me.ResultLabel = New System.Windows.Forms.Label()
        Me.InsertButton = New System.Windows.Forms.Button()
        Me.FileOptionLabel = New System.Windows.Forms.Label()
        Me.FileOptionValueLabel = New System.Windows.Forms.Label()
        Me.FileNameMaskLabel = New System.Windows.Forms.Label()
        Me.TopPanel.SuspendLayout()
        CType(Me.PageIconBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BannerPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.FileNameMaskPanel.SuspendLayout()
        Me.FileNameListPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'ReportSummaryLabel
        '
        Me.ReportSummaryLabel.AutoSize = True
        Me.ReportSummaryLabel.Location = New System.Drawing.Point(120, 71)
        Me.ReportSummaryLabel.Name = "lblReportName"
        Me.ReportSummaryLabel.Size = New System.Drawing.Size(72, 13)
        Me.ReportSummaryLabel.TabIndex = 3
        Me.ReportSummaryLabel.Text = "Site Summary"
        '
        'ReportNameLabel
        '
        Me.ReportNameLabel.AutoSize = True
        Me.ReportNameLabel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ReportNameLabel.Location = New System.Drawing.Point(30, 71)
        Me.ReportNameLabel.Name = "lblDispReportNAme"
        Me.ReportNameLabel.Size = New System.Drawing.Size(84, 13)
        Me.ReportNameLabel.TabIndex = 2
        Me.ReportNameLabel.Text = "Report Name:"
        '
        'HeaderLabel
        '
        Me.HeaderLabel.AutoSize = True
        Me.HeaderLabel.BackColor = System.Drawing.Color.WhiteSmoke
        Me.HeaderLabel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.HeaderLabel.Location = New System.Drawing.Point(45, 11)
        Me.HeaderLabel.Name = "lblHeader"
        Me.HeaderLabel.Size = New System.Drawing.Size(120, 13)
        Me.HeaderLabel.TabIndex = 0
        Me.HeaderLabel.Text = "Specify File Settings"
        '
        'DescriptionLabel
        '
        Me.DescriptionLabel.AutoSize = True
        Me.DescriptionLabel.BackColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.DescriptionLabel.Location = New System.Drawing.Point(56, 27)
        Me.DescriptionLabel.Name = "lblDescription"
        Me.DescriptionLabel.Size = New System.Drawing.Size(303, 13)
        Me.DescriptionLabel.TabIndex = 1
        Me.DescriptionLabel.Text = "Select the file option and file name mask to export the report."
        '
        'TopPanel
        '
        Me.TopPanel.Controls.Add(Me.DescriptionLabel)
        Me.TopPanel.Controls.Add(Me.HeaderLabel)
        Me.TopPanel.Controls.Add(Me.PageIconBox)
        Me.TopPanel.Controls.Add(Me.BannerPictureBox)
        Me.TopPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.TopPanel.Location = New System.Drawing.Point(0, 0)
        Me.TopPanel.Name = "TopPanel"
        Me.TopPanel.Size = New System.Drawing.Size(637, 47)
        Me.TopPanel.TabIndex = 0
        '
        'PageIconBox
        '
        Me.PageIconBox.Image = CType(resources.GetObject("PageIcon.Image"), System.Drawing.Image)
        Me.PageIconBox.Location = New System.Drawing.Point(9, 9)
        Me.PageIconBox.Name = "PageIcon"
        Me.PageIconBox.Size = New System.Drawing.Size(32, 32)
        Me.PageIconBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PageIconBox.TabIndex = 3
        Me.PageIconBox.TabStop = False
        '
        'BannerPictureBox
        '
        Me.BannerPictureBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BannerPictureBox.Image = CType(resources.GetObject("Banner.Image"), System.Drawing.Image)
        Me.BannerPictureBox.Location = New System.Drawing.Point(0, 0)
        Me.BannerPictureBox.Name = "Banner"
        Me.BannerPictureBox.Size = New System.Drawing.Size(637, 47)
        Me.BannerPictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.BannerPictureBox.TabIndex = 1
        Me.BannerPictureBox.TabStop = False
        '
        'SeparatorGroupBox
        '
        Me.SeparatorGroupBox.Location = New System.Drawing.Point(-1, 42)
        Me.SeparatorGroupBox.Name = "grpSep"
        Me.SeparatorGroupBox.Size = New System.Drawing.Size(641, 8)
        Me.SeparatorGroupBox.TabIndex = 1
        Me.SeparatorGroupBox.TabStop = False
        '
        'ApplyToButton
        '
        Me.ApplyToButton.Location = New System.Drawing.Point(9, 343)
        Me.ApplyToButton.Name = "cmdApplyTo"
        Me.ApplyToButton.Size = New System.Drawing.Size(75, 23)
        Me.ApplyToButton.TabIndex = 5
        Me.ApplyToButton.Text = "Apply &to..."
        '
        'CreateLabel
        '
        Me.CreateLabel.AutoSize = True
        Me.CreateLabel.Enabled = False
        Me.CreateLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CreateLabel.Location = New System.Drawing.Point(46, 93)
        Me.CreateLabel.Name = "lblCreate"
        Me.CreateLabel.Size = New System.Drawing.Size(48, 13)
        Me.CreateLabel.TabIndex = 4
        Me.CreateLabel.Text = "Create:"
        Me.CreateLabel.Visible = False
        '
        'SeparateFileRadio
        '
        Me.SeparateFileRadio.AutoSize = True
        Me.SeparateFileRadio.Checked = True
        Me.SeparateFileRadio.Location = New System.Drawing.Point(427, 67)
        Me.SeparateFileRadio.Name = "optSeperate"
        Me.SeparateFileRadio.Size = New System.Drawing.Size(194, 17)
        Me.SeparateFileRadio.TabIndex = 2
        Me.SeparateFileRadio.TabStop = True
        Me.SeparateFileRadio.Text = "S&eparate file for each selected URL"
        Me.SeparateFileRadio.Visible = False
        '
        'FileNameMaskPanel
        '
        Me.FileNameMaskPanel.Controls.Add(Me.FileNameExampleLabel)
        Me.FileNameMaskPanel.Controls.Add(Me.FileNamesCombo)
        Me.FileNameMaskPanel.Controls.Add(Me.FileNamingMaskLabel)
        Me.FileNameMaskPanel.Enabled = False
        Me.FileNameMaskPanel.Location = New System.Drawing.Point(116, 117)
        Me.FileNameMaskPanel.Name = "FileNameMaskPanel"
        Me.FileNameMaskPanel.Size = New System.Drawing.Size(310, 51)
        Me.FileNameMaskPanel.TabIndex = 12
        Me.FileNameMaskPanel.Visible = False
        '
        'FileNameExampleLabel
        '
        Me.FileNameExampleLabel.AutoSize = True
        Me.FileNameExampleLabel.Location = New System.Drawing.Point(91, 27)
        Me.FileNameExampleLabel.Name = "lblfilenameEx"
        Me.FileNameExampleLabel.Size = New System.Drawing.Size(197, 13)
        Me.FileNameExampleLabel.TabIndex = 13
        Me.FileNameExampleLabel.Text = "e.g. 'List Summary - 20070230_024556'"
        '
        'FileNamesCombo
        '
        Me.FileNamesCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FileNamesCombo.Items.AddRange(New Object() {"Report Name - Date and Time Stamp", "Report Name - Numerical Order", "Report Name - Alphabetical Order"})
        Me.FileNamesCombo.Location = New System.Drawing.Point(93, 1)
        Me.FileNamesCombo.Name = "cmbFileNames"
        Me.FileNamesCombo.Size = New System.Drawing.Size(214, 21)
        Me.FileNamesCombo.TabIndex = 4
        Me.FileNamesCombo.Visible = False
        '
        'FileNamingMaskLabel
        '
        Me.FileNamingMaskLabel.AutoSize = True
        Me.FileNamingMaskLabel.Location = New System.Drawing.Point(1, 1)
        Me.FileNamingMaskLabel.Name = "lblFilenamemasking"
        Me.FileNamingMaskLabel.Size = New System.Drawing.Size(91, 13)
        Me.FileNamingMaskLabel.TabIndex = 3
        Me.FileNamingMaskLabel.Text = "&File naming mask:"
        '
        'FileNameListPanel
        '
        Me.FileNameListPanel.Controls.Add(Me.FileNameMaskList)
        Me.FileNameListPanel.Controls.Add(Me.ResultFileNameBox)
        Me.FileNameListPanel.Controls.Add(Me.ResultLabel)
        Me.FileNameListPanel.Controls.Add(Me.InsertButton)
        Me.FileNameListPanel.Location = New System.Drawing.Point(116, 117)
        Me.FileNameListPanel.Name = "Panel1"
        Me.FileNameListPanel.Size = New System.Drawing.Size(423, 190)
        Me.FileNameListPanel.TabIndex = 15
        '
        'FileNameMaskList
        '
        Me.FileNameMaskList.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.FileNameColumn, Me.ExampleColumn})
        Me.FileNameMaskList.HideSelection = False
        Me.FileNameMaskList.Location = New System.Drawing.Point(7, 3)
        Me.FileNameMaskList.Name = "lstviewFileNameMask"
        Me.FileNameMaskList.Size = New System.Drawing.Size(413, 124)
        Me.FileNameMaskList.TabIndex = 7
        Me.FileNameMaskList.UseCompatibleStateImageBehavior = False
        Me.FileNameMaskList.View = System.Windows.Forms.View.Details
        '
        'FileNameColumn
        '
        Me.FileNameColumn.Text = "File Name"
        Me.FileNameColumn.Width = 182
        '
        'ExampleColumn
        '
        Me.ExampleColumn.Text = "Example"
        Me.ExampleColumn.Width = 218
        '
        'ResultFileNameBox
        '
        Me.ResultFileNameBox.Location = New System.Drawing.Point(7, 159)
        Me.ResultFileNameBox.Name = "txtResultFileName"
        Me.ResultFileNameBox.Size = New System.Drawing.Size(413, 21)
        Me.ResultFileNameBox.TabIndex = 5
        Me.ResultFileNameBox.Text = "<ReportName><DateandTimeStamp>"
        '
        'ResultLabel
        '
        Me.ResultLabel.AutoSize = True
        Me.ResultLabel.Location = New System.Drawing.Point(4, 143)
        Me.ResultLabel.Name = "Label2"
        Me.ResultLabel.Size = New System.Drawing.Size(37, 13)
        Me.ResultLabel.TabIndex = 4
        Me.ResultLabel.Text = "&Result"
        '
        'InsertButton
        '
        Me.InsertButton.Location = New System.Drawing.Point(349, 132)
        Me.InsertButton.Name = "btnInsertFileName"
        Me.InsertButton.Size = New System.Drawing.Size(71, 23)
        Me.InsertButton.TabIndex = 3
        Me.InsertButton.Text = "&Insert"
        Me.InsertButton.UseVisualStyleBackColor = True
        '
        'FileOptionLabel
        '
        Me.FileOptionLabel.AutoSize = True
        Me.FileOptionLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FileOptionLabel.Location = New System.Drawing.Point(44, 93)
        Me.FileOptionLabel.Name = "Label1"
        Me.FileOptionLabel.Size = New System.Drawing.Size(70, 13)
        Me.FileOptionLabel.TabIndex = 16
        Me.FileOptionLabel.Text = "File option:"
        '
        'FileOptionValueLabel
        '
        Me.FileOptionValueLabel.AutoSize = True
        Me.FileOptionValueLabel.Location = New System.Drawing.Point(120, 93)
        Me.FileOptionValueLabel.Name = "lblFileOption"
        Me.FileOptionValueLabel.Size = New System.Drawing.Size(176, 13)
        Me.FileOptionValueLabel.TabIndex = 17
        Me.FileOptionValueLabel.Text = "S&eparate file for each selected URL"
        '
        'FileNameMaskLabel
        '
        Me.FileNameMaskLabel.AutoSize = True
        Me.FileNameMaskLabel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FileNameMaskLabel.Location = New System.Drawing.Point(13, 117)
        Me.FileNameMaskLabel.Name = "lblFileNameMask"
        Me.FileNameMaskLabel.Size = New System.Drawing.Size(98, 13)
        Me.FileNameMaskLabel.TabIndex = 18
        Me.FileNameMaskLabel.Text = "File name mask:"
        '
        'FileSettingsPage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.FileNameMaskLabel)
        Me.Controls.Add(Me.FileOptionValueLabel)
        Me.Controls.Add(Me.FileOptionLabel)
        Me.Controls.Add(Me.FileNameListPanel)
        Me.Controls.Add(Me.FileNameMaskPanel)
        Me.Controls.Add(Me.CreateLabel)
        Me.Controls.Add(Me.SeparateFileRadio)
        Me.Controls.Add(Me.ApplyToButton)
        Me.Controls.Add(Me.ReportSummaryLabel)
        Me.Controls.Add(Me.ReportNameLabel)
        Me.Controls.Add(Me.TopPanel)
        Me.Controls.Add(Me.SeparatorGroupBox)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "PRFileSettingsPage"
        Me.Size = New System.Drawing.Size(637, 369)
        Me.TopPanel.ResumeLayout(False)
        Me.TopPanel.PerformLayout()
        CType(Me.PageIconBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BannerPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.FileNameMaskPanel.ResumeLayout(False)
        Me.FileNameMaskPanel.PerformLayout()
        Me.FileNameListPanel.ResumeLayout(False)
        Me.FileNameListPanel.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents ReportSummaryLabel As System.Windows.Forms.Label
    Friend WithEvents ReportNameLabel As System.Windows.Forms.Label
    Friend WithEvents HeaderLabel As System.Windows.Forms.Label
    Friend WithEvents DescriptionLabel As System.Windows.Forms.Label
    Friend WithEvents TopPanel As System.Windows.Forms.Panel
    Friend WithEvents PageIconBox As System.Windows.Forms.PictureBox
    Friend WithEvents BannerPictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents SeparatorGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents ApplyToButton As System.Windows.Forms.Button
    Friend WithEvents CreateLabel As System.Windows.Forms.Label
    Friend WithEvents SeparateFileRadio As System.Windows.Forms.RadioButton
    Friend WithEvents FileNameMaskPanel As System.Windows.Forms.Panel
    Friend WithEvents FileNameExampleLabel As System.Windows.Forms.Label
    Friend WithEvents FileNamesCombo As System.Windows.Forms.ComboBox
    Friend WithEvents FileNamingMaskLabel As System.Windows.Forms.Label
    Friend WithEvents FileNameListPanel As System.Windows.Forms.Panel
    Friend WithEvents FileNameMaskList As System.Windows.Forms.ListView
    Friend WithEvents FileNameColumn As System.Windows.Forms.ColumnHeader
    Friend WithEvents ExampleColumn As System.Windows.Forms.ColumnHeader
    Friend WithEvents ResultFileNameBox As System.Windows.Forms.TextBox
    Friend WithEvents ResultLabel As System.Windows.Forms.Label
    Friend WithEvents InsertButton As System.Windows.Forms.Button
    Friend WithEvents FileOptionLabel As System.Windows.Forms.Label
    Friend WithEvents FileOptionValueLabel As System.Windows.Forms.Label
    Friend WithEvents FileNameMaskLabel As System.Windows.Forms.Label
End Class
End Namespace
