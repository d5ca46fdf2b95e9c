<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DeliveryOptionsPage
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DeliveryOptionsPage))
        Me.ReportNameLabel = New System.Windows.Forms.Label()
        Me.ReportLabel = New System.Windows.Forms.Label()
        Me.HeaderLabel = New System.Windows.Forms.Label()
        Me.HeaderDescriptionLabel = New System.Windows.Forms.Label()
        Me.TopPanel = New System.Windows.Forms.Panel()
        Me.PageIconPictureBox = New System.Windows.Forms.PictureBox()
        Me.HeaderPictureBox = New System.Windows.Forms.PictureBox()
        Me.SeparatorGroupBox = New System.Windows.Forms.GroupBox()
        Me.ApplyToButton = New System.Windows.Forms.Button()
        Me.PublishCheckBox = New System.Windows.Forms.CheckBox()
        Me.ExportCheckBox = New System.Windows.Forms.CheckBox()
        Me.ExportPanel = New System.Windows.Forms.Panel()
        Me.ExportFileTypeComboBox = New System.Windows.Forms.ComboBox()
        Me.ExportFormatLabel = New System.Windows.Forms.Label()
        Me.ExportPathLabel = New System.Windows.Forms.Label()
        Me.ExportBrowseButton = New System.Windows.Forms.Button()
        Me.ExportPathTextBox = New System.Windows.Forms.TextBox()
        Me.PublishPanel = New System.Windows.Forms.Panel()
        Me.PublishFileTypeComboBox = New System.Windows.Forms.ComboBox()
        Me.PublishFormatLabel = New System.Windows.Forms.Label()
        Me.FileOptionsPanel = New System.Windows.Forms.Panel()
        Me.OverwriteRadioButton = New System.Windows.Forms.RadioButton()
        Me.DoNotOverwriteRadioButton = New System.Windows.Forms.RadioButton()
        Me.FileExistsLabel = New System.Windows.Forms.Label()
        Me.CreateNewVersionRadioButton = New System.Windows.Forms.RadioButton()
        Me.UrlBrowseButton = New System.Windows.Forms.Button()
        Me.PublishUrlTextBox = New System.Windows.Forms.TextBox()
        Me.PublishUrlLabel = New System.Windows.Forms.Label()
        Me.PrinterPanel = New System.Windows.Forms.Panel()
        Me.PageSetupButton = New System.Windows.Forms.Button()
        Me.PrinterComboBox = New System.Windows.Forms.ComboBox()
        Me.PrinterNameLabel = New System.Windows.Forms.Label()
        Me.PrintCheckBox = New System.Windows.Forms.CheckBox()
        Me.ExportFolderDialog = New System.Windows.Forms.FolderBrowserDialog()
        Me.PrinterPageSetup = New System.Windows.Forms.PageSetupDialog()
        Me.EmailCheckBox = New System.Windows.Forms.CheckBox()
        Me.EmailFormatComboBox = New System.Windows.Forms.ComboBox()
        Me.EmailFormatLabel = New System.Windows.Forms.Label()
        Me.EmailToLabel = New System.Windows.Forms.Label()
        Me.EmailPanel = New System.Windows.Forms.Panel()
        Me.ToAddressTextBox = New System.Windows.Forms.RichTextBox()
        Me.CheckNamesButton = New System.Windows.Forms.Button()
        Me.CustomizeButton = New System.Windows.Forms.Button()
        Me.TopPanel.SuspendLayout()
        CType(Me.PageIconPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.HeaderPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ExportPanel.SuspendLayout()
        Me.PublishPanel.SuspendLayout()
        Me.FileOptionsPanel.SuspendLayout()
        Me.PrinterPanel.SuspendLayout()
        Me.EmailPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'ReportNameLabel
        '
        Me.ReportNameLabel.AutoSize = True
        Me.ReportNameLabel.Location = New System.Drawing.Point(86, 58)
        Me.ReportNameLabel.Name = "lblReportName"
        Me.ReportNameLabel.Size = New System.Drawing.Size(72, 13)
        Me.ReportNameLabel.TabIndex = 3
        Me.ReportNameLabel.Text = "Site Summary"
        '
        'ReportLabel
        '
        Me.ReportLabel.AutoSize = True
        Me.ReportLabel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ReportLabel.Location = New System.Drawing.Point(6, 58)
        Me.ReportLabel.Name = "lblReport"
        Me.ReportLabel.Size = New System.Drawing.Size(84, 13)
        Me.ReportLabel.TabIndex = 2
        Me.ReportLabel.Text = "Report Name:"
        '
        'HeaderLabel
        '
        Me.HeaderLabel.AutoSize = True
        Me.HeaderLabel.BackColor = System.Drawing.Color.WhiteSmoke
        Me.HeaderLabel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.HeaderLabel.Location = New System.Drawing.Point(45, 11)
        Me.HeaderLabel.Name = "lblHeader"
        Me.HeaderLabel.Size = New System.Drawing.Size(144, 13)
        Me.HeaderLabel.TabIndex = 0
        Me.HeaderLabel.Text = "Specify Delivery Options"
        '
        'HeaderDescriptionLabel
        '
        Me.HeaderDescriptionLabel.AutoSize = True
        Me.HeaderDescriptionLabel.BackColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.HeaderDescriptionLabel.Location = New System.Drawing.Point(56, 28)
        Me.HeaderDescriptionLabel.Name = "lblHeaderDec"
        Me.HeaderDescriptionLabel.Size = New System.Drawing.Size(522, 13)
        Me.HeaderDescriptionLabel.TabIndex = 1
        Me.HeaderDescriptionLabel.Text = "Select any delivery option - Export report to a file, Publish to a SharePoint lib" & _
            "rary, E-mail to users and Print."
        '
        'TopPanel
        '
        Me.TopPanel.Controls.Add(Me.HeaderDescriptionLabel)
        Me.TopPanel.Controls.Add(Me.HeaderLabel)
        Me.TopPanel.Controls.Add(Me.PageIconPictureBox)
        Me.TopPanel.Controls.Add(Me.HeaderPictureBox)
        Me.TopPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.TopPanel.Location = New System.Drawing.Point(0, 0)
        Me.TopPanel.Name = "TopPanel"
        Me.TopPanel.Size = New System.Drawing.Size(637, 47)
        Me.TopPanel.TabIndex = 0
        '
        'PageIconPictureBox
        '
        Me.PageIconPictureBox.Image = CType(resources.GetObject("PicPageIcon.Image"), System.Drawing.Image)
        Me.PageIconPictureBox.Location = New System.Drawing.Point(9, 9)
        Me.PageIconPictureBox.Name = "PicPageIcon"
        Me.PageIconPictureBox.Size = New System.Drawing.Size(27, 28)
        Me.PageIconPictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PageIconPictureBox.TabIndex = 3
        Me.PageIconPictureBox.TabStop = False
        '
        'HeaderPictureBox
        '
        Me.HeaderPictureBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.HeaderPictureBox.Image = CType(resources.GetObject("PicHeader.Image"), System.Drawing.Image)
        Me.HeaderPictureBox.Location = New System.Drawing.Point(0, 0)
        Me.HeaderPictureBox.Name = "PicHeader"
        Me.HeaderPictureBox.Size = New System.Drawing.Size(637, 47)
        Me.HeaderPictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.HeaderPictureBox.TabIndex = 1
        Me.HeaderPictureBox.TabStop = False
        '
        'SeparatorGroupBox
        '
        Me.SeparatorGroupBox.Location = New System.Drawing.Point(-1, 42)
        Me.SeparatorGroupBox.Name = "grpSep"
        Me.SeparatorGroupBox.Size = New System.Drawing.Size(642, 8)
        Me.SeparatorGroupBox.TabIndex = 1
        Me.SeparatorGroupBox.TabStop = False
        '
        'ApplyToButton
        '
        Me.ApplyToButton.Enabled = False
        Me.ApplyToButton.Location = New System.Drawing.Point(9, 343)
        Me.ApplyToButton.Name = "cmdApplyTo"
        Me.ApplyToButton.Size = New System.Drawing.Size(75, 23)
        Me.ApplyToButton.TabIndex = 36
        Me.ApplyToButton.Text = "Apply &to..."
        '
        'PublishCheckBox
        '
        Me.PublishCheckBox.AutoSize = True
        Me.PublishCheckBox.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PublishCheckBox.Location = New System.Drawing.Point(27, 145)
        Me.PublishCheckBox.Name = "chkPublish"
        Me.PublishCheckBox.Size = New System.Drawing.Size(66, 17)
        Me.PublishCheckBox.TabIndex = 11
        Me.PublishCheckBox.Text = "&Publish"
        Me.PublishCheckBox.UseVisualStyleBackColor = True
        '
        'ExportCheckBox
        '
        Me.ExportCheckBox.AutoSize = True
        Me.ExportCheckBox.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ExportCheckBox.Location = New System.Drawing.Point(27, 79)
        Me.ExportCheckBox.Name = "chkExport"
        Me.ExportCheckBox.Size = New System.Drawing.Size(63, 17)
        Me.ExportCheckBox.TabIndex = 4
        Me.ExportCheckBox.Text = "E&xport"
        Me.ExportCheckBox.UseVisualStyleBackColor = True
        '
        'ExportPanel
        '
        Me.ExportPanel.Controls.Add(Me.ExportFileTypeComboBox)
        Me.ExportPanel.Controls.Add(Me.ExportFormatLabel)
        Me.ExportPanel.Controls.Add(Me.ExportPathLabel)
        Me.ExportPanel.Controls.Add(Me.ExportBrowseButton)
        Me.ExportPanel.Controls.Add(Me.ExportPathTextBox)
        Me.ExportPanel.Enabled = False
        Me.ExportPanel.Location = New System.Drawing.Point(85, 84)
        Me.ExportPanel.Name = "ExportPanel"
        Me.ExportPanel.Size = New System.Drawing.Size(535, 57)
        Me.ExportPanel.TabIndex = 5
        '
        'ExportFileTypeComboBox
        '
        Me.ExportFileTypeComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ExportFileTypeComboBox.Items.AddRange(New Object() {"Web Page (*.htm, *.html)", "Microsoft Excel (*.xls)", "Microsoft Access (*.mdb)", "CSV (Comma Delimited) (*.csv)", "PDF - Portable Document Format (*.pdf)", "TIFF - (*.TIF, *.TIFF)"})
        Me.ExportFileTypeComboBox.Location = New System.Drawing.Point(89, 35)
        Me.ExportFileTypeComboBox.Name = "cmbExportFileType"
        Me.ExportFileTypeComboBox.Size = New System.Drawing.Size(215, 21)
        Me.ExportFileTypeComboBox.TabIndex = 10
        '
        'ExportFormatLabel
        '
        Me.ExportFormatLabel.AutoSize = True
        Me.ExportFormatLabel.Location = New System.Drawing.Point(10, 35)
        Me.ExportFormatLabel.Name = "lblExportFormat"
        Me.ExportFormatLabel.Size = New System.Drawing.Size(62, 13)
        Me.ExportFormatLabel.TabIndex = 9
        Me.ExportFormatLabel.Text = "&File format:"
        '
        'ExportPathLabel
        '
        Me.ExportPathLabel.AutoSize = True
        Me.ExportPathLabel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ExportPathLabel.Location = New System.Drawing.Point(10, 8)
        Me.ExportPathLabel.Name = "lblExport"
        Me.ExportPathLabel.Size = New System.Drawing.Size(68, 13)
        Me.ExportPathLabel.TabIndex = 6
        Me.ExportPathLabel.Text = "&Export Path:"
        '
        'ExportBrowseButton
        '
        Me.ExportBrowseButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ExportBrowseButton.Location = New System.Drawing.Point(501, 8)
        Me.ExportBrowseButton.Name = "cmdExportBrowse"
        Me.ExportBrowseButton.Size = New System.Drawing.Size(28, 21)
        Me.ExportBrowseButton.TabIndex = 8
        Me.ExportBrowseButton.Text = "..."
        Me.ExportBrowseButton.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ExportPathTextBox
        '
        Me.ExportPathTextBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.ExportPathTextBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.FileSystemDirectories
        Me.ExportPathTextBox.BackColor = System.Drawing.Color.White
        Me.ExportPathTextBox.Location = New System.Drawing.Point(88, 8)
        Me.ExportPathTextBox.Name = "txtExportPath"
        Me.ExportPathTextBox.Size = New System.Drawing.Size(407, 21)
        Me.ExportPathTextBox.TabIndex = 7
        '
        'PublishPanel
        '
        Me.PublishPanel.Controls.Add(Me.PublishFileTypeComboBox)
        Me.PublishPanel.Controls.Add(Me.PublishFormatLabel)
        Me.PublishPanel.Controls.Add(Me.FileOptionsPanel)
        Me.PublishPanel.Controls.Add(Me.UrlBrowseButton)
        Me.PublishPanel.Controls.Add(Me.PublishUrlTextBox)
        Me.PublishPanel.Controls.Add(Me.PublishUrlLabel)
        Me.PublishPanel.Enabled = False
        Me.PublishPanel.Location = New System.Drawing.Point(87, 154)
        Me.PublishPanel.Name = "PublishPanel"
        Me.PublishPanel.Size = New System.Drawing.Size(530, 86)
        Me.PublishPanel.TabIndex = 12
        '
        'PublishFileTypeComboBox
        '
        Me.PublishFileTypeComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.PublishFileTypeComboBox.Items.AddRange(New Object() {"Web Page (*.htm, *.html)", "Microsoft Excel (*.xls)", "Microsoft Access (*.mdb)", "CSV (Comma Delimited) (*.csv)", "PDF - Portable Document Format (*.pdf)", "TIFF - (*.TIF, *.TIFF)"})
        Me.PublishFileTypeComboBox.Location = New System.Drawing.Point(87, 29)
        Me.PublishFileTypeComboBox.Name = "cmbPublishFileType"
        Me.PublishFileTypeComboBox.Size = New System.Drawing.Size(214, 21)
        Me.PublishFileTypeComboBox.TabIndex = 17
        '
        'PublishFormatLabel
        '
        Me.PublishFormatLabel.AutoSize = True
        Me.PublishFormatLabel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PublishFormatLabel.Location = New System.Drawing.Point(12, 29)
        Me.PublishFormatLabel.Name = "lblPublishAs"
        Me.PublishFormatLabel.Size = New System.Drawing.Size(62, 13)
        Me.PublishFormatLabel.TabIndex = 16
        Me.PublishFormatLabel.Text = "File f&ormat:"
        '
        'FileOptionsPanel
        '
        Me.FileOptionsPanel.Controls.Add(Me.OverwriteRadioButton)
        Me.FileOptionsPanel.Controls.Add(Me.DoNotOverwriteRadioButton)
        Me.FileOptionsPanel.Controls.Add(Me.FileExistsLabel)
        Me.FileOptionsPanel.Controls.Add(Me.CreateNewVersionRadioButton)
        Me.FileOptionsPanel.Location = New System.Drawing.Point(48, 51)
        Me.FileOptionsPanel.Name = "pnlFile"
        Me.FileOptionsPanel.Size = New System.Drawing.Size(470, 32)
        Me.FileOptionsPanel.TabIndex = 18
        '
        'OverwriteRadioButton
        '
        Me.OverwriteRadioButton.Location = New System.Drawing.Point(251, 4)
        Me.OverwriteRadioButton.Name = "optOverwrite"
        Me.OverwriteRadioButton.Size = New System.Drawing.Size(80, 19)
        Me.OverwriteRadioButton.TabIndex = 21
        Me.OverwriteRadioButton.Text = "O&verwrite"
        '
        'DoNotOverwriteRadioButton
        '
        Me.DoNotOverwriteRadioButton.Checked = True
        Me.DoNotOverwriteRadioButton.Location = New System.Drawing.Point(137, 4)
        Me.DoNotOverwriteRadioButton.Name = "optDontoverwrite"
        Me.DoNotOverwriteRadioButton.Size = New System.Drawing.Size(108, 19)
        Me.DoNotOverwriteRadioButton.TabIndex = 20
        Me.DoNotOverwriteRadioButton.TabStop = True
        Me.DoNotOverwriteRadioButton.Text = "&Do not overwrite"
        '
        'FileExistsLabel
        '
        Me.FileExistsLabel.AutoSize = True
        Me.FileExistsLabel.Location = New System.Drawing.Point(22, 6)
        Me.FileExistsLabel.Name = "lblQuestion"
        Me.FileExistsLabel.Size = New System.Drawing.Size(106, 13)
        Me.FileExistsLabel.TabIndex = 19
        Me.FileExistsLabel.Text = "If file already exists:"
        '
        'CreateNewVersionRadioButton
        '
        Me.CreateNewVersionRadioButton.Location = New System.Drawing.Point(337, 4)
        Me.CreateNewVersionRadioButton.Name = "optCreatenewversion"
        Me.CreateNewVersionRadioButton.Size = New System.Drawing.Size(130, 19)
        Me.CreateNewVersionRadioButton.TabIndex = 22
        Me.CreateNewVersionRadioButton.Text = "Crea&te a new version"
        '
        'UrlBrowseButton
        '
        Me.UrlBrowseButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UrlBrowseButton.Location = New System.Drawing.Point(499, 4)
        Me.UrlBrowseButton.Name = "cmdURLBrowse"
        Me.UrlBrowseButton.Size = New System.Drawing.Size(28, 21)
        Me.UrlBrowseButton.TabIndex = 15
        Me.UrlBrowseButton.Text = "..."
        Me.UrlBrowseButton.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'PublishUrlTextBox
        '
        Me.PublishUrlTextBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.PublishUrlTextBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.RecentlyUsedList
        Me.PublishUrlTextBox.BackColor = System.Drawing.Color.White
        Me.PublishUrlTextBox.Location = New System.Drawing.Point(87, 4)
        Me.PublishUrlTextBox.Name = "txtPublishURL"
        Me.PublishUrlTextBox.Size = New System.Drawing.Size(406, 21)
        Me.PublishUrlTextBox.TabIndex = 14
        '
        'PublishUrlLabel
        '
        Me.PublishUrlLabel.AutoSize = True
        Me.PublishUrlLabel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PublishUrlLabel.Location = New System.Drawing.Point(8, 7)
        Me.PublishUrlLabel.Name = "lblPublishURL"
        Me.PublishUrlLabel.Size = New System.Drawing.Size(66, 13)
        Me.PublishUrlLabel.TabIndex = 13
        Me.PublishUrlLabel.Text = "Publish &URL:"
        '
        'PrinterPanel
        '
        Me.PrinterPanel.Controls.Add(Me.PageSetupButton)
        Me.PrinterPanel.Controls.Add(Me.PrinterComboBox)
        Me.PrinterPanel.Controls.Add(Me.PrinterNameLabel)
        Me.PrinterPanel.Enabled = False
        Me.PrinterPanel.Location = New System.Drawing.Point(83, 309)
        Me.PrinterPanel.Name = "PrinterPanel"
        Me.PrinterPanel.Size = New System.Drawing.Size(537, 31)
        Me.PrinterPanel.TabIndex = 32
        '
        'PageSetupButton
        '
        Me.PageSetupButton.Location = New System.Drawing.Point(456, 2)
        Me.PageSetupButton.Name = "cmdPageSetup"
        Me.PageSetupButton.Size = New System.Drawing.Size(76, 23)
        Me.PageSetupButton.TabIndex = 35
        Me.PageSetupButton.Text = "P&age Setup"
        Me.PageSetupButton.UseVisualStyleBackColor = True
        '
        'PrinterComboBox
        '
        Me.PrinterComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.PrinterComboBox.Location = New System.Drawing.Point(89, 4)
        Me.PrinterComboBox.MaxDropDownItems = 10
        Me.PrinterComboBox.Name = "cmbPrinter"
        Me.PrinterComboBox.Size = New System.Drawing.Size(361, 21)
        Me.PrinterComboBox.TabIndex = 34
        '
        'PrinterNameLabel
        '
        Me.PrinterNameLabel.AutoSize = True
        Me.PrinterNameLabel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PrinterNameLabel.Location = New System.Drawing.Point(13, 4)
        Me.PrinterNameLabel.Name = "lblPrinterName"
        Me.PrinterNameLabel.Size = New System.Drawing.Size(73, 13)
        Me.PrinterNameLabel.TabIndex = 33
        Me.PrinterNameLabel.Text = "Printer Na&me:"
        '
        'PrintCheckBox
        '
        Me.PrintCheckBox.AutoSize = True
        Me.PrintCheckBox.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PrintCheckBox.Location = New System.Drawing.Point(27, 299)
        Me.PrintCheckBox.Name = "chkPrint"
        Me.PrintCheckBox.Size = New System.Drawing.Size(53, 17)
        Me.PrintCheckBox.TabIndex = 31
        Me.PrintCheckBox.Text = "P&rint"
        Me.PrintCheckBox.UseVisualStyleBackColor = True
        '
        'EmailCheckBox
        '
        Me.EmailCheckBox.AutoSize = True
        Me.EmailCheckBox.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.EmailCheckBox.Location = New System.Drawing.Point(27, 228)
        Me.EmailCheckBox.Name = "chkEmail"
        Me.EmailCheckBox.Size = New System.Drawing.Size(61, 17)
        Me.EmailCheckBox.TabIndex = 23
        Me.EmailCheckBox.Text = "&E-mail"
        Me.EmailCheckBox.UseVisualStyleBackColor = True
        '
        'EmailFormatComboBox
        '
        Me.EmailFormatComboBox.AccessibleName = ""
        Me.EmailFormatComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.EmailFormatComboBox.Items.AddRange(New Object() {"Web Page (*.htm, *.html)", "Microsoft Excel (*.xls)", "Microsoft Access (*.mdb)", "CSV (Comma Delimited) (*.csv)", "PDF - Portable Document Format (*.pdf)", "TIFF - (*.TIF, *.TIFF)"})
        Me.EmailFormatComboBox.Location = New System.Drawing.Point(86, 33)
        Me.EmailFormatComboBox.Name = "cmbEmailFormat"
        Me.EmailFormatComboBox.Size = New System.Drawing.Size(216, 21)
        Me.EmailFormatComboBox.TabIndex = 29
        '
        'EmailFormatLabel
        '
        Me.EmailFormatLabel.AccessibleName = ""
        Me.EmailFormatLabel.AutoSize = True
        Me.EmailFormatLabel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.EmailFormatLabel.Location = New System.Drawing.Point(10, 32)
        Me.EmailFormatLabel.Name = "lblEmailFileFormat"
        Me.EmailFormatLabel.Size = New System.Drawing.Size(62, 13)
        Me.EmailFormatLabel.TabIndex = 28
        Me.EmailFormatLabel.Text = "File format:"
        '
        'EmailToLabel
        '
        Me.EmailToLabel.AutoSize = True
        Me.EmailToLabel.Location = New System.Drawing.Point(10, 5)
        Me.EmailToLabel.Name = "lblEmailToAddress"
        Me.EmailToLabel.Size = New System.Drawing.Size(65, 13)
        Me.EmailToLabel.TabIndex = 25
        Me.EmailToLabel.Text = "To Address:"
        '
        'EmailPanel
        '
        Me.EmailPanel.Controls.Add(Me.ToAddressTextBox)
        Me.EmailPanel.Controls.Add(Me.CheckNamesButton)
        Me.EmailPanel.Controls.Add(Me.CustomizeButton)
        Me.EmailPanel.Controls.Add(Me.EmailToLabel)
        Me.EmailPanel.Controls.Add(Me.EmailFormatComboBox)
        Me.EmailPanel.Controls.Add(Me.EmailFormatLabel)
        Me.EmailPanel.Enabled = False
        Me.EmailPanel.Location = New System.Drawing.Point(86, 240)
        Me.EmailPanel.Name = "EmailPanel"
        Me.EmailPanel.Size = New System.Drawing.Size(534, 58)
        Me.EmailPanel.TabIndex = 24
        '
        'ToAddressTextBox
        '
        Me.ToAddressTextBox.Location = New System.Drawing.Point(86, 4)
        Me.ToAddressTextBox.Name = "rtbToAddress"
        Me.ToAddressTextBox.Size = New System.Drawing.Size(330, 21)
        Me.ToAddressTextBox.TabIndex = 32
        Me.ToAddressTextBox.Text = ""
        '
        'CheckNamesButton
        '
        Me.CheckNamesButton.Image = CType(resources.GetObject("ToCheckNamesButton.Image"), System.Drawing.Image)
        Me.CheckNamesButton.Location = New System.Drawing.Point(423, 4)
        Me.CheckNamesButton.Name = "ToCheckNamesButton"
        Me.CheckNamesButton.Size = New System.Drawing.Size(25, 23)
        Me.CheckNamesButton.TabIndex = 31
        Me.CheckNamesButton.UseVisualStyleBackColor = True
        '
        'CustomizeButton
        '
        Me.CustomizeButton.Location = New System.Drawing.Point(453, 3)
        Me.CustomizeButton.Name = "cmdSettings"
        Me.CustomizeButton.Size = New System.Drawing.Size(75, 23)
        Me.CustomizeButton.TabIndex = 27
        Me.CustomizeButton.Text = "Customi&ze.."
        Me.CustomizeButton.UseVisualStyleBackColor = True
        '
        'DeliveryOptionsPage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.EmailPanel)
        Me.Controls.Add(Me.EmailCheckBox)
        Me.Controls.Add(Me.PrintCheckBox)
        Me.Controls.Add(Me.PublishPanel)
        Me.Controls.Add(Me.ExportPanel)
        Me.Controls.Add(Me.PublishCheckBox)
        Me.Controls.Add(Me.ExportCheckBox)
        Me.Controls.Add(Me.ApplyToButton)
        Me.Controls.Add(Me.ReportNameLabel)
        Me.Controls.Add(Me.ReportLabel)
        Me.Controls.Add(Me.TopPanel)
        Me.Controls.Add(Me.SeparatorGroupBox)
        Me.Controls.Add(Me.PrinterPanel)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "PRDeliveryOptionsPage"
        Me.Size = New System.Drawing.Size(637, 369)
        Me.TopPanel.ResumeLayout(False)
        Me.TopPanel.PerformLayout()
        CType(Me.PageIconPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.HeaderPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ExportPanel.ResumeLayout(False)
        Me.ExportPanel.PerformLayout()
        Me.PublishPanel.ResumeLayout(False)
        Me.PublishPanel.PerformLayout()
        Me.FileOptionsPanel.ResumeLayout(False)
        Me.FileOptionsPanel.PerformLayout()
        Me.PrinterPanel.ResumeLayout(False)
        Me.PrinterPanel.PerformLayout()
        Me.EmailPanel.ResumeLayout(False)
        Me.EmailPanel.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ReportNameLabel As System.Windows.Forms.Label
    Friend WithEvents ReportLabel As System.Windows.Forms.Label
    Friend WithEvents HeaderLabel As System.Windows.Forms.Label
    Friend WithEvents HeaderDescriptionLabel As System.Windows.Forms.Label
    Friend WithEvents TopPanel As System.Windows.Forms.Panel
    Friend WithEvents PageIconPictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents HeaderPictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents SeparatorGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents ApplyToButton As System.Windows.Forms.Button
    Friend WithEvents PublishCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents ExportCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents ExportPanel As System.Windows.Forms.Panel
    Friend WithEvents ExportPathLabel As System.Windows.Forms.Label
    Friend WithEvents ExportBrowseButton As System.Windows.Forms.Button
    Friend WithEvents ExportPathTextBox As System.Windows.Forms.TextBox
    Friend WithEvents PublishPanel As System.Windows.Forms.Panel
    Friend WithEvents PublishFormatLabel As System.Windows.Forms.Label
    Friend WithEvents CreateNewVersionRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents DoNotOverwriteRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents OverwriteRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents FileExistsLabel As System.Windows.Forms.Label
    Friend WithEvents UrlBrowseButton As System.Windows.Forms.Button
    Friend WithEvents PublishUrlTextBox As System.Windows.Forms.TextBox
    Friend WithEvents PublishUrlLabel As System.Windows.Forms.Label
    Friend WithEvents ExportFormatLabel As System.Windows.Forms.Label
    Friend WithEvents ExportFolderDialog As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents ExportFileTypeComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents PublishFileTypeComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents PageSetupButton As System.Windows.Forms.Button
    Friend WithEvents EmailCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents EmailFormatComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents EmailToLabel As System.Windows.Forms.Label
    Friend WithEvents EmailPanel As System.Windows.Forms.Panel
    Friend WithEvents CustomizeButton As System.Windows.Forms.Button
    Friend WithEvents EmailFormatLabel As System.Windows.Forms.Label
    Friend WithEvents PrinterPanel As System.Windows.Forms.Panel
    Friend WithEvents PrinterPageSetup As System.Windows.Forms.PageSetupDialog
    Friend WithEvents PrintCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents PrinterComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents PrinterNameLabel As System.Windows.Forms.Label
    Friend WithEvents FileOptionsPanel As System.Windows.Forms.Panel
    Friend WithEvents ToAddressTextBox As System.Windows.Forms.RichTextBox
    Friend WithEvents CheckNamesButton As System.Windows.Forms.Button
End Class
