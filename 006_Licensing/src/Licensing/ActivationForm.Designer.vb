Namespace Licensing
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class ActivationForm
	Inherits System.Windows.Forms.Form
	#Region "Windows Form Designer generated code "
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> _
	Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public HelpToolTip As System.Windows.Forms.ToolTip
	Public WithEvents ActivationIdTextBox As System.Windows.Forms.TextBox
	Public WithEvents LicenseButton As System.Windows.Forms.Button
	Public WithEvents ActivateFullVersionButton As System.Windows.Forms.Button
	Public WithEvents PurchaseButton As System.Windows.Forms.Button
	Public WithEvents LicenseAgreementLabel As System.Windows.Forms.Label
	Public WithEvents InfoGroupBox As System.Windows.Forms.GroupBox
	Public WithEvents LogoPictureBox As System.Windows.Forms.PictureBox
	Public WithEvents BradalorPictureBox As System.Windows.Forms.PictureBox
	Public WithEvents CancelCommandButton As System.Windows.Forms.Button
	Public WithEvents OkButton As System.Windows.Forms.Button
	Public WithEvents ActivationIdLabel As System.Windows.Forms.Label
	Public WithEvents ContentsLabel As System.Windows.Forms.Label
	Public WithEvents TitleOneLabel As System.Windows.Forms.Label
	Public WithEvents CopyrightLabel As System.Windows.Forms.Label
	Public WithEvents TitleTwoLabel As System.Windows.Forms.Label
	Public WithEvents TitleThreeLabel As System.Windows.Forms.Label
	Public WithEvents ShapeLabel As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(ActivationForm))
		Me.components = New System.ComponentModel.Container
		Me.HelpToolTip = New System.Windows.Forms.ToolTip(components)
		Me.ActivationIdTextBox = New System.Windows.Forms.TextBox
		Me.InfoGroupBox = New System.Windows.Forms.GroupBox
		Me.LicenseButton = New System.Windows.Forms.Button
		Me.ActivateFullVersionButton = New System.Windows.Forms.Button
		Me.PurchaseButton = New System.Windows.Forms.Button
		Me.LicenseAgreementLabel = New System.Windows.Forms.Label
		Me.LogoPictureBox = New System.Windows.Forms.PictureBox
		Me.BradalorPictureBox = New System.Windows.Forms.PictureBox
		Me.CancelCommandButton = New System.Windows.Forms.Button
		Me.OkButton = New System.Windows.Forms.Button
		Me.ActivationIdLabel = New System.Windows.Forms.Label
		Me.ContentsLabel = New System.Windows.Forms.Label
		Me.TitleOneLabel = New System.Windows.Forms.Label
		Me.CopyrightLabel = New System.Windows.Forms.Label
		Me.TitleTwoLabel = New System.Windows.Forms.Label
		Me.TitleThreeLabel = New System.Windows.Forms.Label
		Me.ShapeLabel = New System.Windows.Forms.Label
		Me.InfoGroupBox.SuspendLayout()
		Me.SuspendLayout()
		Me.HelpToolTip.Active = True
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
		Me.Text = PackedStringTable.LoadString1458Len14()
		Me.ClientSize = New System.Drawing.Size(427, 370)
		Me.Location = New System.Drawing.Point(3, 22)
		Me.ControlBox = False
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Font = New System.Drawing.Font(PackedStringTable.LoadString4700Len10(), 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.Enabled = True
		Me.KeyPreview = False
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ShowInTaskbar = True
		Me.HelpButton = False
		Me.WindowState = System.Windows.Forms.FormWindowState.Normal
		Me.Name = PackedStringTable.LoadString4650Len26()
		Me.ActivationIdTextBox.AutoSize = False
		Me.ActivationIdTextBox.BackColor = System.Drawing.SystemColors.Control
		Me.ActivationIdTextBox.Font = New System.Drawing.Font(PackedStringTable.LoadString4700Len10(), 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.ActivationIdTextBox.Size = New System.Drawing.Size(97, 19)
		Me.ActivationIdTextBox.Location = New System.Drawing.Point(88, 78)
		Me.ActivationIdTextBox.ReadOnly = True
		Me.ActivationIdTextBox.TabIndex = 2
		Me.ActivationIdTextBox.AcceptsReturn = True
		Me.ActivationIdTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
		Me.ActivationIdTextBox.CausesValidation = True
		Me.ActivationIdTextBox.Enabled = True
		Me.ActivationIdTextBox.ForeColor = System.Drawing.SystemColors.WindowText
		Me.ActivationIdTextBox.HideSelection = True
		Me.ActivationIdTextBox.MaxLength = 0
		Me.ActivationIdTextBox.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.ActivationIdTextBox.MultiLine = False
		Me.ActivationIdTextBox.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ActivationIdTextBox.ScrollBars = System.Windows.Forms.ScrollBars.None
		Me.ActivationIdTextBox.TabStop = True
		Me.ActivationIdTextBox.Visible = True
		Me.ActivationIdTextBox.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.ActivationIdTextBox.Name = PackedStringTable.LoadString4132Len30()
		Me.InfoGroupBox.Size = New System.Drawing.Size(417, 193)
		Me.InfoGroupBox.Location = New System.Drawing.Point(6, 120)
		Me.InfoGroupBox.TabIndex = 14
		Me.InfoGroupBox.Font = New System.Drawing.Font(PackedStringTable.LoadString4700Len10(), 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.InfoGroupBox.BackColor = System.Drawing.SystemColors.Control
		Me.InfoGroupBox.Enabled = True
		Me.InfoGroupBox.ForeColor = System.Drawing.SystemColors.ControlText
		Me.InfoGroupBox.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.InfoGroupBox.Visible = True
		Me.InfoGroupBox.Name = PackedStringTable.LoadString3924Len12()
		Me.LicenseButton.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		Me.LicenseButton.Text = PackedStringTable.LoadString8308Len42()
		Me.LicenseButton.Size = New System.Drawing.Size(113, 24)
		Me.LicenseButton.Location = New System.Drawing.Point(8, 160)
		Me.LicenseButton.TabIndex = 3
		Me.LicenseButton.Font = New System.Drawing.Font(PackedStringTable.LoadString4700Len10(), 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.LicenseButton.BackColor = System.Drawing.SystemColors.Control
		Me.LicenseButton.CausesValidation = True
		Me.LicenseButton.Enabled = True
		Me.LicenseButton.ForeColor = System.Drawing.SystemColors.ControlText
		Me.LicenseButton.Cursor = System.Windows.Forms.Cursors.Default
		Me.LicenseButton.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.LicenseButton.TabStop = True
		Me.LicenseButton.Name = PackedStringTable.LoadString3678Len20()
		Me.ActivateFullVersionButton.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		Me.ActivateFullVersionButton.BackColor = System.Drawing.SystemColors.Control
		Me.ActivateFullVersionButton.Text = PackedStringTable.LoadString3242Len24()
		Me.ActivateFullVersionButton.Size = New System.Drawing.Size(113, 24)
		Me.ActivateFullVersionButton.Location = New System.Drawing.Point(296, 160)
		Me.ActivateFullVersionButton.TabIndex = 5
		Me.ActivateFullVersionButton.Font = New System.Drawing.Font(PackedStringTable.LoadString4700Len10(), 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.ActivateFullVersionButton.CausesValidation = True
		Me.ActivateFullVersionButton.Enabled = True
		Me.ActivateFullVersionButton.ForeColor = System.Drawing.SystemColors.ControlText
		Me.ActivateFullVersionButton.Cursor = System.Windows.Forms.Cursors.Default
		Me.ActivateFullVersionButton.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ActivateFullVersionButton.TabStop = True
		Me.ActivateFullVersionButton.Name = PackedStringTable.LoadString3024Len44()
		Me.PurchaseButton.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		Me.PurchaseButton.Text = PackedStringTable.LoadString5358Len24()
		Me.PurchaseButton.Size = New System.Drawing.Size(113, 24)
		Me.PurchaseButton.Location = New System.Drawing.Point(152, 160)
		Me.PurchaseButton.TabIndex = 4
		Me.PurchaseButton.Font = New System.Drawing.Font(PackedStringTable.LoadString4700Len10(), 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.PurchaseButton.BackColor = System.Drawing.SystemColors.Control
		Me.PurchaseButton.CausesValidation = True
		Me.PurchaseButton.Enabled = True
		Me.PurchaseButton.ForeColor = System.Drawing.SystemColors.ControlText
		Me.PurchaseButton.Cursor = System.Windows.Forms.Cursors.Default
		Me.PurchaseButton.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.PurchaseButton.TabStop = True
		Me.PurchaseButton.Name = PackedStringTable.LoadString2612Len22()
		Me.LicenseAgreementLabel.Text = PackedStringTable.LoadString1956Len38()
		Me.LicenseAgreementLabel.Size = New System.Drawing.Size(401, 137)
		Me.LicenseAgreementLabel.Location = New System.Drawing.Point(8, 16)
		Me.LicenseAgreementLabel.TabIndex = 15
		Me.LicenseAgreementLabel.Font = New System.Drawing.Font(PackedStringTable.LoadString4700Len10(), 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.LicenseAgreementLabel.TextAlign = System.Drawing.ContentAlignment.TopLeft
		Me.LicenseAgreementLabel.BackColor = System.Drawing.Color.Transparent
		Me.LicenseAgreementLabel.Enabled = True
		Me.LicenseAgreementLabel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.LicenseAgreementLabel.Cursor = System.Windows.Forms.Cursors.Default
		Me.LicenseAgreementLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.LicenseAgreementLabel.UseMnemonic = True
		Me.LicenseAgreementLabel.Visible = True
		Me.LicenseAgreementLabel.AutoSize = False
		Me.LicenseAgreementLabel.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.LicenseAgreementLabel.Name = PackedStringTable.LoadString1956Len38()
		Me.LogoPictureBox.ForeColor = System.Drawing.SystemColors.WindowText
		Me.LogoPictureBox.Size = New System.Drawing.Size(67, 67)
		Me.LogoPictureBox.Location = New System.Drawing.Point(8, 8)
		Me.LogoPictureBox.Image = CType(resources.GetObject(PackedStringTable.LoadString1524Len24()), System.Drawing.Image)
		Me.LogoPictureBox.TabIndex = 13
		Me.LogoPictureBox.Font = New System.Drawing.Font(PackedStringTable.LoadString4700Len10(), 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.LogoPictureBox.Dock = System.Windows.Forms.DockStyle.None
		Me.LogoPictureBox.BackColor = System.Drawing.SystemColors.Control
		Me.LogoPictureBox.CausesValidation = True
		Me.LogoPictureBox.Enabled = True
		Me.LogoPictureBox.Cursor = System.Windows.Forms.Cursors.Default
		Me.LogoPictureBox.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.LogoPictureBox.TabStop = True
		Me.LogoPictureBox.Visible = True
		Me.LogoPictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Normal
		Me.LogoPictureBox.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.LogoPictureBox.Name = PackedStringTable.LoadString1524Len12()
		Me.BradalorPictureBox.Size = New System.Drawing.Size(419, 249)
		Me.BradalorPictureBox.Location = New System.Drawing.Point(449, 273)
		Me.BradalorPictureBox.TabIndex = 10
		Me.BradalorPictureBox.Font = New System.Drawing.Font(PackedStringTable.LoadString4700Len10(), 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.BradalorPictureBox.Dock = System.Windows.Forms.DockStyle.None
		Me.BradalorPictureBox.BackColor = System.Drawing.SystemColors.Control
		Me.BradalorPictureBox.CausesValidation = True
		Me.BradalorPictureBox.Enabled = True
		Me.BradalorPictureBox.ForeColor = System.Drawing.SystemColors.ControlText
		Me.BradalorPictureBox.Cursor = System.Windows.Forms.Cursors.Default
		Me.BradalorPictureBox.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.BradalorPictureBox.TabStop = True
		Me.BradalorPictureBox.Visible = True
		Me.BradalorPictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Normal
		Me.BradalorPictureBox.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.BradalorPictureBox.Name = PackedStringTable.LoadString1252Len16()
		Me.CancelCommandButton.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		Me.CancelCommandButton.BackColor = System.Drawing.SystemColors.Control
		Me.CancelButton = Me.CancelCommandButton
		Me.CancelCommandButton.Text = PackedStringTable.LoadString78Len12()
		Me.CancelCommandButton.Size = New System.Drawing.Size(100, 29)
		Me.CancelCommandButton.Location = New System.Drawing.Point(328, 336)
		Me.CancelCommandButton.TabIndex = 1
		Me.CancelCommandButton.Font = New System.Drawing.Font(PackedStringTable.LoadString4700Len10(), 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.CancelCommandButton.CausesValidation = True
		Me.CancelCommandButton.Enabled = True
		Me.CancelCommandButton.ForeColor = System.Drawing.SystemColors.ControlText
		Me.CancelCommandButton.Cursor = System.Windows.Forms.Cursors.Default
		Me.CancelCommandButton.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.CancelCommandButton.TabStop = True
		Me.CancelCommandButton.Name = PackedStringTable.LoadString1064Len18()
		Me.OkButton.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		Me.OkButton.BackColor = System.Drawing.SystemColors.Control
		Me.OkButton.Text = PackedStringTable.LoadString718Len4()
		Me.OkButton.Size = New System.Drawing.Size(52, 30)
		Me.OkButton.Location = New System.Drawing.Point(272, 336)
		Me.OkButton.TabIndex = 0
		Me.OkButton.Font = New System.Drawing.Font(PackedStringTable.LoadString4700Len10(), 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.OkButton.CausesValidation = True
		Me.OkButton.Enabled = True
		Me.OkButton.ForeColor = System.Drawing.SystemColors.ControlText
		Me.OkButton.Cursor = System.Windows.Forms.Cursors.Default
		Me.OkButton.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.OkButton.TabStop = True
		Me.OkButton.Name = PackedStringTable.LoadOkButtonName()
		Me.ActivationIdLabel.Text = PackedStringTable.LoadActivationIdText()
		Me.ActivationIdLabel.Font = New System.Drawing.Font(PackedStringTable.LoadString4700Len10(), 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.ActivationIdLabel.Size = New System.Drawing.Size(83, 13)
		Me.ActivationIdLabel.Location = New System.Drawing.Point(8, 80)
		Me.ActivationIdLabel.TabIndex = 11
		Me.ActivationIdLabel.TextAlign = System.Drawing.ContentAlignment.TopLeft
		Me.ActivationIdLabel.BackColor = System.Drawing.Color.Transparent
		Me.ActivationIdLabel.Enabled = True
		Me.ActivationIdLabel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.ActivationIdLabel.Cursor = System.Windows.Forms.Cursors.Default
		Me.ActivationIdLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ActivationIdLabel.UseMnemonic = True
		Me.ActivationIdLabel.Visible = True
		Me.ActivationIdLabel.AutoSize = True
		Me.ActivationIdLabel.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.ActivationIdLabel.Name = PackedStringTable.LoadActivationIdLabelName()
		Me.ContentsLabel.Text = PackedStringTable.LoadContentsText()
		Me.ContentsLabel.Size = New System.Drawing.Size(413, 52)
		Me.ContentsLabel.Location = New System.Drawing.Point(8, 128)
		Me.ContentsLabel.TabIndex = 8
		Me.ContentsLabel.Visible = False
		Me.ContentsLabel.Font = New System.Drawing.Font(PackedStringTable.LoadString4700Len10(), 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.ContentsLabel.TextAlign = System.Drawing.ContentAlignment.TopLeft
		Me.ContentsLabel.BackColor = System.Drawing.Color.Transparent
		Me.ContentsLabel.Enabled = True
		Me.ContentsLabel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.ContentsLabel.Cursor = System.Windows.Forms.Cursors.Default
		Me.ContentsLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ContentsLabel.UseMnemonic = True
		Me.ContentsLabel.AutoSize = False
		Me.ContentsLabel.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.ContentsLabel.Name = PackedStringTable.LoadContentsLabelName()
		Me.TitleOneLabel.Text = PackedStringTable.LoadTitleText()
		Me.TitleOneLabel.Font = New System.Drawing.Font(PackedStringTable.LoadString4700Len10(), 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.TitleOneLabel.ForeColor = System.Drawing.Color.Black
		Me.TitleOneLabel.Size = New System.Drawing.Size(39, 18)
		Me.TitleOneLabel.Location = New System.Drawing.Point(176, 32)
		Me.TitleOneLabel.TabIndex = 7
		Me.TitleOneLabel.TextAlign = System.Drawing.ContentAlignment.TopLeft
		Me.TitleOneLabel.BackColor = System.Drawing.Color.Transparent
		Me.TitleOneLabel.Enabled = True
		Me.TitleOneLabel.Cursor = System.Windows.Forms.Cursors.Default
		Me.TitleOneLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.TitleOneLabel.UseMnemonic = True
		Me.TitleOneLabel.Visible = True
		Me.TitleOneLabel.AutoSize = True
		Me.TitleOneLabel.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.TitleOneLabel.Name = PackedStringTable.LoadTitleOneLabelName()
		Me.CopyrightLabel.Text = PackedStringTable.LoadCopyrightText()
		Me.CopyrightLabel.Size = New System.Drawing.Size(205, 13)
		Me.CopyrightLabel.Location = New System.Drawing.Point(16, 328)
		Me.CopyrightLabel.TabIndex = 6
		Me.CopyrightLabel.Font = New System.Drawing.Font(PackedStringTable.LoadString4700Len10(), 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.CopyrightLabel.TextAlign = System.Drawing.ContentAlignment.TopLeft
		Me.CopyrightLabel.BackColor = System.Drawing.Color.Transparent
		Me.CopyrightLabel.Enabled = True
		Me.CopyrightLabel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.CopyrightLabel.Cursor = System.Windows.Forms.Cursors.Default
		Me.CopyrightLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.CopyrightLabel.UseMnemonic = True
		Me.CopyrightLabel.Visible = True
		Me.CopyrightLabel.AutoSize = True
		Me.CopyrightLabel.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.CopyrightLabel.Name = PackedStringTable.LoadCopyrightLabelName()
		Me.TitleTwoLabel.TextAlign = System.Drawing.ContentAlignment.TopCenter
		Me.TitleTwoLabel.Text = PackedStringTable.LoadTitleText()
		Me.TitleTwoLabel.Font = New System.Drawing.Font(PackedStringTable.LoadTitleFontName(), 18!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.TitleTwoLabel.ForeColor = System.Drawing.Color.FromARGB(128, 128, 128)
		Me.TitleTwoLabel.Size = New System.Drawing.Size(67, 26)
		Me.TitleTwoLabel.Location = New System.Drawing.Point(177, 47)
		Me.TitleTwoLabel.TabIndex = 9
		Me.TitleTwoLabel.Visible = False
		Me.TitleTwoLabel.BackColor = System.Drawing.Color.Transparent
		Me.TitleTwoLabel.Enabled = True
		Me.TitleTwoLabel.Cursor = System.Windows.Forms.Cursors.Default
		Me.TitleTwoLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.TitleTwoLabel.UseMnemonic = True
		Me.TitleTwoLabel.AutoSize = True
		Me.TitleTwoLabel.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.TitleTwoLabel.Name = PackedStringTable.LoadTitleTwoLabelName()
		Me.TitleThreeLabel.TextAlign = System.Drawing.ContentAlignment.TopCenter
		Me.TitleThreeLabel.Text = PackedStringTable.LoadTitleText()
		Me.TitleThreeLabel.Font = New System.Drawing.Font(PackedStringTable.LoadTitleFontName(), 18!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.TitleThreeLabel.ForeColor = System.Drawing.Color.White
		Me.TitleThreeLabel.Size = New System.Drawing.Size(67, 26)
		Me.TitleThreeLabel.Location = New System.Drawing.Point(181, 75)
		Me.TitleThreeLabel.TabIndex = 12
		Me.TitleThreeLabel.Visible = False
		Me.TitleThreeLabel.BackColor = System.Drawing.Color.Transparent
		Me.TitleThreeLabel.Enabled = True
		Me.TitleThreeLabel.Cursor = System.Windows.Forms.Cursors.Default
		Me.TitleThreeLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.TitleThreeLabel.UseMnemonic = True
		Me.TitleThreeLabel.AutoSize = True
		Me.TitleThreeLabel.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.TitleThreeLabel.Name = PackedStringTable.LoadTitleThreeLabelName()
		Me.ShapeLabel.Size = New System.Drawing.Size(346, 82)
		Me.ShapeLabel.Location = New System.Drawing.Point(304, 24)
		Me.ShapeLabel.Visible = False
		Me.ShapeLabel.BackColor = System.Drawing.Color.Transparent
		Me.ShapeLabel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.ShapeLabel.Name = PackedStringTable.LoadShapeLabelName()
		Me.Controls.Add(ActivationIdTextBox)
		Me.Controls.Add(InfoGroupBox)
		Me.Controls.Add(LogoPictureBox)
		Me.Controls.Add(BradalorPictureBox)
		Me.Controls.Add(CancelCommandButton)
		Me.Controls.Add(OkButton)
		Me.Controls.Add(ActivationIdLabel)
		Me.Controls.Add(ContentsLabel)
		Me.Controls.Add(TitleOneLabel)
		Me.Controls.Add(CopyrightLabel)
		Me.Controls.Add(TitleTwoLabel)
		Me.Controls.Add(TitleThreeLabel)
		Me.Controls.Add(ShapeLabel)
		Me.InfoGroupBox.Controls.Add(LicenseButton)
		Me.InfoGroupBox.Controls.Add(ActivateFullVersionButton)
		Me.InfoGroupBox.Controls.Add(PurchaseButton)
		Me.InfoGroupBox.Controls.Add(LicenseAgreementLabel)
		Me.InfoGroupBox.ResumeLayout(False)
		Me.ResumeLayout(False)
		Me.PerformLayout()
	End Sub
#End Region 
End Class
End Namespace
