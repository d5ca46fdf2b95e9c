<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FileSettingsPage
    Inherits UiFramework.WizardPageBase

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Clean up any resources being used.
    ''' </summary>
    ''' <remarks></remarks>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Overloads Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso Not (components Is Nothing) Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FileSettingsPage))
        Me.ReportNameLabel = New System.Windows.Forms.Label
        Me.ReportNameCaption = New System.Windows.Forms.Label
        Me.HeaderLabel = New System.Windows.Forms.Label
        Me.DescriptionLabel = New System.Windows.Forms.Label
        Me.TopPanel = New System.Windows.Forms.Panel
        Me.PageIcon = New System.Windows.Forms.PictureBox
        Me.Banner = New System.Windows.Forms.PictureBox
        Me.SeparatorGroup = New System.Windows.Forms.GroupBox
        Me.ApplyToButton = New System.Windows.Forms.Button
        Me.FileOptionLabel = New System.Windows.Forms.Label
        Me.SeparateFileRadio = New System.Windows.Forms.RadioButton
        Me.FileNameMaskPanel = New System.Windows.Forms.Panel
        Me.FileNameExampleLabel = New System.Windows.Forms.Label
        Me.FileNameComboBox = New System.Windows.Forms.ComboBox
        Me.FileNamingMaskLabel = New System.Windows.Forms.Label
        Me.HeaderPanel = New System.Windows.Forms.Panel
        Me.HeaderMaskList = New System.Windows.Forms.ListView
        Me.HeaderNameColumn = New System.Windows.Forms.ColumnHeader
        Me.HeaderValueColumn = New System.Windows.Forms.ColumnHeader
        Me.FileNameMaskTextBox = New System.Windows.Forms.TextBox
        Me.FileNameMaskLabel = New System.Windows.Forms.Label
        Me.SeparateFileLabel = New System.Windows.Forms.Label
        Me.ReportHeadersLabel = New System.Windows.Forms.Label
        Me.ModifyFileNameMaskButton = New System.Windows.Forms.Button
        Me.ModifyReportHeaderButton = New System.Windows.Forms.Button
        Me.RemoveButton = New System.Windows.Forms.Button
        Me.TopPanel.SuspendLayout()
        CType(Me.PageIcon, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Banner, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.FileNameMaskPanel.SuspendLayout()
        Me.HeaderPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblReportName
        '
        Me.ReportNameLabel.AutoSize = True
        Me.ReportNameLabel.Location = New System.Drawing.Point(140, 78)
        Me.ReportNameLabel.Name = "lblReportName"
        Me.ReportNameLabel.Size = New System.Drawing.Size(72, 13)
        Me.ReportNameLabel.TabIndex = 3
        Me.ReportNameLabel.Text = "Site Summary"
        '
        'lblDispReportNAme
        '
        Me.ReportNameCaption.AutoSize = True
        Me.ReportNameCaption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ReportNameCaption.Location = New System.Drawing.Point(53, 78)
        Me.ReportNameCaption.Name = "lblDispReportNAme"
        Me.ReportNameCaption.Size = New System.Drawing.Size(84, 13)
        Me.ReportNameCaption.TabIndex = 2
        Me.ReportNameCaption.Text = "Report Name:"
        '
        'lblHeader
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
        'lblDescription
        '
        Me.DescriptionLabel.AutoSize = True
        Me.DescriptionLabel.BackColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.DescriptionLabel.Location = New System.Drawing.Point(56, 27)
        Me.DescriptionLabel.Name = "lblDescription"
        Me.DescriptionLabel.Size = New System.Drawing.Size(328, 13)
        Me.DescriptionLabel.TabIndex = 1
        Me.DescriptionLabel.Text = "Select the file name mask and report headers to export the report."
        '
        'TopPanel
        '
        Me.TopPanel.Controls.Add(Me.DescriptionLabel)
        Me.TopPanel.Controls.Add(Me.HeaderLabel)
        Me.TopPanel.Controls.Add(Me.PageIcon)
        Me.TopPanel.Controls.Add(Me.Banner)
        Me.TopPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.TopPanel.Location = New System.Drawing.Point(0, 0)
        Me.TopPanel.Name = "TopPanel"
        Me.TopPanel.Size = New System.Drawing.Size(637, 47)
        Me.TopPanel.TabIndex = 0
        '
        'PageIcon
        '
        Me.PageIcon.Image = CType(resources.GetObject("PageIcon.Image"), System.Drawing.Image)
        Me.PageIcon.Location = New System.Drawing.Point(9, 9)
        Me.PageIcon.Name = "PageIcon"
        Me.PageIcon.Size = New System.Drawing.Size(32, 32)
        Me.PageIcon.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PageIcon.TabIndex = 3
        Me.PageIcon.TabStop = False
        '
        'Banner
        '
        Me.Banner.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Banner.Image = CType(resources.GetObject("Banner.Image"), System.Drawing.Image)
        Me.Banner.Location = New System.Drawing.Point(0, 0)
        Me.Banner.Name = "Banner"
        Me.Banner.Size = New System.Drawing.Size(637, 47)
        Me.Banner.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.Banner.TabIndex = 1
        Me.Banner.TabStop = False
        '
        'grpSep
        '
        Me.SeparatorGroup.Location = New System.Drawing.Point(-1, 42)
        Me.SeparatorGroup.Name = "grpSep"
        Me.SeparatorGroup.Size = New System.Drawing.Size(641, 8)
        Me.SeparatorGroup.TabIndex = 1
        Me.SeparatorGroup.TabStop = False
        '
        'cmdApplyTo
        '
        Me.ApplyToButton.Location = New System.Drawing.Point(9, 343)
        Me.ApplyToButton.Name = "cmdApplyTo"
        Me.ApplyToButton.Size = New System.Drawing.Size(75, 23)
        Me.ApplyToButton.TabIndex = 5
        Me.ApplyToButton.Text = "Apply &to..."
        '
        'lblCreate
        '
        Me.FileOptionLabel.AutoSize = True
        Me.FileOptionLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FileOptionLabel.Location = New System.Drawing.Point(67, 101)
        Me.FileOptionLabel.Name = "lblCreate"
        Me.FileOptionLabel.Size = New System.Drawing.Size(70, 13)
        Me.FileOptionLabel.TabIndex = 4
        Me.FileOptionLabel.Text = "File option:"
        '
        'optSeperate
        '
        Me.SeparateFileRadio.AutoSize = True
        Me.SeparateFileRadio.Checked = True
        Me.SeparateFileRadio.Location = New System.Drawing.Point(431, 62)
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
        Me.FileNameMaskPanel.Controls.Add(Me.FileNameComboBox)
        Me.FileNameMaskPanel.Enabled = False
        Me.FileNameMaskPanel.Location = New System.Drawing.Point(602, 85)
        Me.FileNameMaskPanel.Name = "FileNameMaskPanel"
        Me.FileNameMaskPanel.Size = New System.Drawing.Size(10, 22)
        Me.FileNameMaskPanel.TabIndex = 12
        Me.FileNameMaskPanel.Visible = False
        '
        'lblfilenameEx
        '
        Me.FileNameExampleLabel.AutoSize = True
        Me.FileNameExampleLabel.Location = New System.Drawing.Point(91, 27)
        Me.FileNameExampleLabel.Name = "lblfilenameEx"
        Me.FileNameExampleLabel.Size = New System.Drawing.Size(197, 13)
        Me.FileNameExampleLabel.TabIndex = 13
        Me.FileNameExampleLabel.Text = "e.g. 'List Summary - 20070230_024556'"
        '
        'cmbFileNames
        '
        Me.FileNameComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FileNameComboBox.Items.AddRange(New Object() {"Report Name - Date and Time Stamp", "Report Name - Numerical Order", "Report Name - Alphabetical Order"})
        Me.FileNameComboBox.Location = New System.Drawing.Point(93, 1)
        Me.FileNameComboBox.Name = "cmbFileNames"
        Me.FileNameComboBox.Size = New System.Drawing.Size(214, 21)
        Me.FileNameComboBox.TabIndex = 4
        '
        'lblFilenamemasking
        '
        Me.FileNamingMaskLabel.AutoSize = True
        Me.FileNamingMaskLabel.Location = New System.Drawing.Point(505, 86)
        Me.FileNamingMaskLabel.Name = "lblFilenamemasking"
        Me.FileNamingMaskLabel.Size = New System.Drawing.Size(91, 13)
        Me.FileNamingMaskLabel.TabIndex = 3
        Me.FileNamingMaskLabel.Text = "&File naming mask:"
        Me.FileNamingMaskLabel.Visible = False
        '
        'Panel1
        '
        Me.HeaderPanel.Controls.Add(Me.HeaderMaskList)
        Me.HeaderPanel.Location = New System.Drawing.Point(136, 149)
        Me.HeaderPanel.Name = "Panel1"
        Me.HeaderPanel.Size = New System.Drawing.Size(423, 207)
        Me.HeaderPanel.TabIndex = 14
        '
        'lstviewHeaderMask
        '
        Me.HeaderMaskList.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.HeaderNameColumn, Me.HeaderValueColumn})
        Me.HeaderMaskList.HideSelection = False
        Me.HeaderMaskList.Location = New System.Drawing.Point(7, 3)
        Me.HeaderMaskList.Name = "lstviewHeaderMask"
        Me.HeaderMaskList.Size = New System.Drawing.Size(413, 189)
        Me.HeaderMaskList.TabIndex = 7
        Me.HeaderMaskList.UseCompatibleStateImageBehavior = False
        Me.HeaderMaskList.View = System.Windows.Forms.View.Details
        '
        'HeaderNameColumn
        '
        Me.HeaderNameColumn.Text = "Header Name"
        Me.HeaderNameColumn.Width = 182
        '
        'HeaderValueColumn
        '
        Me.HeaderValueColumn.Text = "Header Value"
        Me.HeaderValueColumn.Width = 218
        '
        'txtResultFileName
        '
        Me.FileNameMaskTextBox.Location = New System.Drawing.Point(143, 118)
        Me.FileNameMaskTextBox.Name = "txtResultFileName"
        Me.FileNameMaskTextBox.Size = New System.Drawing.Size(413, 21)
        Me.FileNameMaskTextBox.TabIndex = 5
        Me.FileNameMaskTextBox.Text = "<ReportName><DateandTimeStamp>"
        '
        'lblFileNameMask
        '
        Me.FileNameMaskLabel.AutoSize = True
        Me.FileNameMaskLabel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FileNameMaskLabel.Location = New System.Drawing.Point(39, 121)
        Me.FileNameMaskLabel.Name = "lblFileNameMask"
        Me.FileNameMaskLabel.Size = New System.Drawing.Size(98, 13)
        Me.FileNameMaskLabel.TabIndex = 15
        Me.FileNameMaskLabel.Text = "File name mask:"
        '
        'lblFileOption
        '
        Me.SeparateFileLabel.AutoSize = True
        Me.SeparateFileLabel.Location = New System.Drawing.Point(140, 101)
        Me.SeparateFileLabel.Name = "lblFileOption"
        Me.SeparateFileLabel.Size = New System.Drawing.Size(176, 13)
        Me.SeparateFileLabel.TabIndex = 16
        Me.SeparateFileLabel.Text = "S&eparate file for each selected URL"
        '
        'lblReportheader
        '
        Me.ReportHeadersLabel.AutoSize = True
        Me.ReportHeadersLabel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ReportHeadersLabel.Location = New System.Drawing.Point(39, 152)
        Me.ReportHeadersLabel.Name = "lblReportheader"
        Me.ReportHeadersLabel.Size = New System.Drawing.Size(98, 13)
        Me.ReportHeadersLabel.TabIndex = 17
        Me.ReportHeadersLabel.Text = "Report headers:"
        '
        'ModifyFileNameMask
        '
        Me.ModifyFileNameMaskButton.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ModifyFileNameMaskButton.Location = New System.Drawing.Point(565, 116)
        Me.ModifyFileNameMaskButton.Name = "ModifyFileNameMask"
        Me.ModifyFileNameMaskButton.Size = New System.Drawing.Size(47, 23)
        Me.ModifyFileNameMaskButton.TabIndex = 18
        Me.ModifyFileNameMaskButton.Text = "..."
        Me.ModifyFileNameMaskButton.UseVisualStyleBackColor = True
        '
        'ModifyReportHeader
        '
        Me.ModifyReportHeaderButton.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ModifyReportHeaderButton.Location = New System.Drawing.Point(565, 276)
        Me.ModifyReportHeaderButton.Name = "ModifyReportHeader"
        Me.ModifyReportHeaderButton.Size = New System.Drawing.Size(47, 23)
        Me.ModifyReportHeaderButton.TabIndex = 19
        Me.ModifyReportHeaderButton.Text = "..."
        Me.ModifyReportHeaderButton.UseVisualStyleBackColor = True
        '
        'btnRemove
        '
        Me.RemoveButton.Location = New System.Drawing.Point(565, 318)
        Me.RemoveButton.Name = "btnRemove"
        Me.RemoveButton.Size = New System.Drawing.Size(60, 23)
        Me.RemoveButton.TabIndex = 20
        Me.RemoveButton.Text = "&Remove"
        Me.RemoveButton.UseVisualStyleBackColor = True
        '
        'PRFileSettingsPage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.RemoveButton)
        Me.Controls.Add(Me.ModifyReportHeaderButton)
        Me.Controls.Add(Me.FileNameMaskTextBox)
        Me.Controls.Add(Me.ModifyFileNameMaskButton)
        Me.Controls.Add(Me.ReportHeadersLabel)
        Me.Controls.Add(Me.SeparateFileLabel)
        Me.Controls.Add(Me.FileNameMaskLabel)
        Me.Controls.Add(Me.HeaderPanel)
        Me.Controls.Add(Me.FileNamingMaskLabel)
        Me.Controls.Add(Me.FileOptionLabel)
        Me.Controls.Add(Me.SeparateFileRadio)
        Me.Controls.Add(Me.ApplyToButton)
        Me.Controls.Add(Me.ReportNameLabel)
        Me.Controls.Add(Me.ReportNameCaption)
        Me.Controls.Add(Me.TopPanel)
        Me.Controls.Add(Me.SeparatorGroup)
        Me.Controls.Add(Me.FileNameMaskPanel)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "PRFileSettingsPage"
        Me.Size = New System.Drawing.Size(637, 369)
        Me.TopPanel.ResumeLayout(False)
        Me.TopPanel.PerformLayout()
        CType(Me.PageIcon, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Banner, System.ComponentModel.ISupportInitialize).EndInit()
        Me.FileNameMaskPanel.ResumeLayout(False)
        Me.FileNameMaskPanel.PerformLayout()
        Me.HeaderPanel.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ReportNameLabel As System.Windows.Forms.Label
    Friend WithEvents ReportNameCaption As System.Windows.Forms.Label
    Friend WithEvents HeaderLabel As System.Windows.Forms.Label
    Friend WithEvents DescriptionLabel As System.Windows.Forms.Label
    Friend WithEvents TopPanel As System.Windows.Forms.Panel
    Friend WithEvents PageIcon As System.Windows.Forms.PictureBox
    Friend WithEvents Banner As System.Windows.Forms.PictureBox
    Friend WithEvents SeparatorGroup As System.Windows.Forms.GroupBox
    Friend WithEvents ApplyToButton As System.Windows.Forms.Button
    Friend WithEvents FileOptionLabel As System.Windows.Forms.Label
    Friend WithEvents SeparateFileRadio As System.Windows.Forms.RadioButton
    Friend WithEvents FileNameMaskPanel As System.Windows.Forms.Panel
    Friend WithEvents FileNameExampleLabel As System.Windows.Forms.Label
    Friend WithEvents FileNameComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents FileNamingMaskLabel As System.Windows.Forms.Label
    Friend WithEvents HeaderPanel As System.Windows.Forms.Panel
    Friend WithEvents HeaderMaskList As System.Windows.Forms.ListView
    Friend WithEvents HeaderNameColumn As System.Windows.Forms.ColumnHeader
    Friend WithEvents HeaderValueColumn As System.Windows.Forms.ColumnHeader
    Friend WithEvents FileNameMaskTextBox As System.Windows.Forms.TextBox
    Friend WithEvents FileNameMaskLabel As System.Windows.Forms.Label
    Friend WithEvents SeparateFileLabel As System.Windows.Forms.Label
    Friend WithEvents ReportHeadersLabel As System.Windows.Forms.Label
    Friend WithEvents ModifyFileNameMaskButton As System.Windows.Forms.Button
    Friend WithEvents ModifyReportHeaderButton As System.Windows.Forms.Button
    Friend WithEvents RemoveButton As System.Windows.Forms.Button

End Class
