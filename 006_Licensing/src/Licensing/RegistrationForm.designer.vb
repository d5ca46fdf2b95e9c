Namespace Licensing
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class RegistrationForm
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public HintToolTip As System.Windows.Forms.ToolTip
	Public Shadows WithEvents CancelButton As System.Windows.Forms.Button
	Public WithEvents SecondTextBox As System.Windows.Forms.TextBox
	Public WithEvents ActivateInfoTextBox As System.Windows.Forms.TextBox
	Public WithEvents PurchaseButton As System.Windows.Forms.Button
	Public WithEvents FilePathTextBox As System.Windows.Forms.TextBox
	Public WithEvents OkButton As System.Windows.Forms.Button
	Public WithEvents BrowseFilePathButton As System.Windows.Forms.Button
	Public WithEvents PidTextBox As System.Windows.Forms.TextBox
	Public WithEvents FirstTextBox As System.Windows.Forms.TextBox
	Public WithEvents CursorIcon As System.Windows.Forms.PictureBox
	Public WithEvents PasswordLabel As System.Windows.Forms.Label
	Public WithEvents PidLabel As System.Windows.Forms.Label
	Public WithEvents RegisterDescLabel As System.Windows.Forms.Label
	Public WithEvents FilePathLabel As System.Windows.Forms.Label
	Public WithEvents LicenseTypeLabel As System.Windows.Forms.Label
	Public WithEvents ProductIdLabel As System.Windows.Forms.Label
	Public WithEvents SampleKeyLabel As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(RegistrationForm))
		Me.HintToolTip = New System.Windows.Forms.ToolTip(components)
		Me.CancelButton = New System.Windows.Forms.Button
		Me.SecondTextBox = New System.Windows.Forms.TextBox
		Me.ActivateInfoTextBox = New System.Windows.Forms.TextBox
		Me.PurchaseButton = New System.Windows.Forms.Button
		Me.FilePathTextBox = New System.Windows.Forms.TextBox
		Me.OkButton = New System.Windows.Forms.Button
		Me.BrowseFilePathButton = New System.Windows.Forms.Button
		Me.PidTextBox = New System.Windows.Forms.TextBox
		Me.FirstTextBox = New System.Windows.Forms.TextBox
		Me.CursorIcon = New System.Windows.Forms.PictureBox
		Me.PasswordLabel = New System.Windows.Forms.Label
		Me.PidLabel = New System.Windows.Forms.Label
		Me.RegisterDescLabel = New System.Windows.Forms.Label
		Me.FilePathLabel = New System.Windows.Forms.Label
		Me.LicenseTypeLabel = New System.Windows.Forms.Label
		Me.ProductIdLabel = New System.Windows.Forms.Label
		Me.SampleKeyLabel = New System.Windows.Forms.Label
		CType(Me.CursorIcon, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		Me.CancelButton.BackColor = System.Drawing.SystemColors.Control
		Me.CancelButton.Cursor = System.Windows.Forms.Cursors.Default
		Me.CancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.CancelButton.Font = New System.Drawing.Font(PackedStringTable.LoadString4700Len10, 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.CancelButton.ForeColor = System.Drawing.SystemColors.ControlText
		Me.CancelButton.Location = New System.Drawing.Point(347, 209)
		Me.CancelButton.Name = PackedStringTable.LoadString1064Len18
		Me.CancelButton.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.CancelButton.Size = New System.Drawing.Size(67, 24)
		Me.CancelButton.TabIndex = 4
		Me.CancelButton.Text = PackedStringTable.LoadString76Len14
		Me.CancelButton.UseVisualStyleBackColor = false
		Me.SecondTextBox.AcceptsReturn = true
		Me.SecondTextBox.BackColor = System.Drawing.SystemColors.Window
		Me.SecondTextBox.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.SecondTextBox.Font = New System.Drawing.Font(PackedStringTable.LoadString4700Len10, 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.SecondTextBox.ForeColor = System.Drawing.SystemColors.WindowText
		Me.SecondTextBox.Location = New System.Drawing.Point(131, 136)
		Me.SecondTextBox.MaxLength = 6
		Me.SecondTextBox.Name = PackedStringTable.LoadString11598Len18
		Me.SecondTextBox.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.SecondTextBox.Size = New System.Drawing.Size(99, 24)
		Me.SecondTextBox.TabIndex = 9
		Me.SecondTextBox.Visible = false
		Me.ActivateInfoTextBox.AcceptsReturn = true
		Me.ActivateInfoTextBox.BackColor = System.Drawing.SystemColors.ScrollBar
		Me.ActivateInfoTextBox.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.ActivateInfoTextBox.Font = New System.Drawing.Font(PackedStringTable.LoadString4700Len10, 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.ActivateInfoTextBox.ForeColor = System.Drawing.SystemColors.WindowText
		Me.ActivateInfoTextBox.Location = New System.Drawing.Point(123, 176)
		Me.ActivateInfoTextBox.MaxLength = 0
		Me.ActivateInfoTextBox.Multiline = true
		Me.ActivateInfoTextBox.Name = PackedStringTable.LoadString10598Len30
		Me.ActivateInfoTextBox.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ActivateInfoTextBox.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
		Me.ActivateInfoTextBox.Size = New System.Drawing.Size(443, 19)
		Me.ActivateInfoTextBox.TabIndex = 8
		Me.ActivateInfoTextBox.TabStop = false
		Me.ActivateInfoTextBox.Visible = false
		Me.PurchaseButton.BackColor = System.Drawing.SystemColors.Control
		Me.PurchaseButton.Cursor = System.Windows.Forms.Cursors.Default
		Me.PurchaseButton.Font = New System.Drawing.Font(PackedStringTable.LoadString4700Len10, 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.PurchaseButton.ForeColor = System.Drawing.SystemColors.ControlText
		Me.PurchaseButton.Location = New System.Drawing.Point(355, 200)
		Me.PurchaseButton.Name = PackedStringTable.LoadString2612Len22
		Me.PurchaseButton.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.PurchaseButton.Size = New System.Drawing.Size(65, 24)
		Me.PurchaseButton.TabIndex = 7
		Me.PurchaseButton.Text = PackedStringTable.LoadString2618Len16
		Me.PurchaseButton.UseVisualStyleBackColor = false
		Me.PurchaseButton.Visible = false
		Me.FilePathTextBox.AcceptsReturn = true
		Me.FilePathTextBox.BackColor = System.Drawing.SystemColors.Window
		Me.FilePathTextBox.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.FilePathTextBox.Font = New System.Drawing.Font(PackedStringTable.LoadString4700Len10, 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.FilePathTextBox.ForeColor = System.Drawing.SystemColors.WindowText
		Me.FilePathTextBox.Location = New System.Drawing.Point(27, 94)
		Me.FilePathTextBox.MaxLength = 0
		Me.FilePathTextBox.Name = PackedStringTable.LoadString7260Len22
		Me.FilePathTextBox.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.FilePathTextBox.Size = New System.Drawing.Size(293, 21)
		Me.FilePathTextBox.TabIndex = 6
		Me.FilePathTextBox.Visible = false
		Me.OkButton.BackColor = System.Drawing.SystemColors.Control
		Me.OkButton.Cursor = System.Windows.Forms.Cursors.Default
		Me.OkButton.DialogResult = System.Windows.Forms.DialogResult.OK
		Me.OkButton.Font = New System.Drawing.Font(PackedStringTable.LoadString4700Len10, 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.OkButton.ForeColor = System.Drawing.SystemColors.ControlText
		Me.OkButton.Location = New System.Drawing.Point(275, 209)
		Me.OkButton.Name = PackedStringTable.LoadString10024Len10
		Me.OkButton.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.OkButton.Size = New System.Drawing.Size(67, 24)
		Me.OkButton.TabIndex = 5
		Me.OkButton.Text = PackedStringTable.LoadString3242Len18
		Me.OkButton.UseVisualStyleBackColor = false
		Me.BrowseFilePathButton.BackColor = System.Drawing.SystemColors.Control
		Me.BrowseFilePathButton.Cursor = System.Windows.Forms.Cursors.Default
		Me.BrowseFilePathButton.Font = New System.Drawing.Font(PackedStringTable.LoadString4700Len10, 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.BrowseFilePathButton.ForeColor = System.Drawing.SystemColors.ControlText
		Me.BrowseFilePathButton.Location = New System.Drawing.Point(251, 88)
		Me.BrowseFilePathButton.Name = PackedStringTable.LoadString9738Len34
		Me.BrowseFilePathButton.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.BrowseFilePathButton.Size = New System.Drawing.Size(67, 25)
		Me.BrowseFilePathButton.TabIndex = 3
		Me.BrowseFilePathButton.Text = PackedStringTable.LoadString8880Len20
		Me.BrowseFilePathButton.UseVisualStyleBackColor = false
		Me.BrowseFilePathButton.Visible = false
		Me.PidTextBox.AcceptsReturn = true
		Me.PidTextBox.BackColor = System.Drawing.SystemColors.Control
		Me.PidTextBox.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.PidTextBox.Font = New System.Drawing.Font(PackedStringTable.LoadString4700Len10, 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.PidTextBox.ForeColor = System.Drawing.SystemColors.WindowText
		Me.PidTextBox.Location = New System.Drawing.Point(75, 184)
		Me.PidTextBox.MaxLength = 0
		Me.PidTextBox.Name = PackedStringTable.LoadString1388Len12
		Me.PidTextBox.ReadOnly = true
		Me.PidTextBox.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.PidTextBox.Size = New System.Drawing.Size(97, 19)
		Me.PidTextBox.TabIndex = 2
		Me.PidTextBox.Visible = false
		Me.FirstTextBox.AcceptsReturn = true
		Me.FirstTextBox.BackColor = System.Drawing.SystemColors.Window
		Me.FirstTextBox.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.FirstTextBox.Font = New System.Drawing.Font(PackedStringTable.LoadString4700Len10, 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.FirstTextBox.ForeColor = System.Drawing.SystemColors.WindowText
		Me.FirstTextBox.Location = New System.Drawing.Point(67, 56)
		Me.FirstTextBox.MaxLength = 0
		Me.FirstTextBox.Multiline = true
		Me.FirstTextBox.Name = PackedStringTable.LoadString8414Len16
		Me.FirstTextBox.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.FirstTextBox.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
		Me.FirstTextBox.Size = New System.Drawing.Size(349, 145)
		Me.FirstTextBox.TabIndex = 1
		Me.CursorIcon.BackColor = System.Drawing.SystemColors.Control
		Me.CursorIcon.Cursor = System.Windows.Forms.Cursors.Default
		Me.CursorIcon.Font = New System.Drawing.Font(PackedStringTable.LoadString4700Len10, 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.CursorIcon.ForeColor = System.Drawing.SystemColors.WindowText
		Me.CursorIcon.Image = CType(resources.GetObject(PackedStringTable.LoadString1198Len36), System.Drawing.Image)
		Me.CursorIcon.Location = New System.Drawing.Point(3, 144)
		Me.CursorIcon.Name = PackedStringTable.LoadString1198Len24
		Me.CursorIcon.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.CursorIcon.Size = New System.Drawing.Size(27, 33)
		Me.CursorIcon.TabIndex = 0
		Me.CursorIcon.Visible = false
		Me.PasswordLabel.AutoSize = true
		Me.PasswordLabel.BackColor = System.Drawing.Color.Transparent
		Me.PasswordLabel.Cursor = System.Windows.Forms.Cursors.Default
		Me.PasswordLabel.Font = New System.Drawing.Font(PackedStringTable.LoadString4700Len10, 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.PasswordLabel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.PasswordLabel.Location = New System.Drawing.Point(3, 56)
		Me.PasswordLabel.Name = PackedStringTable.LoadString7714Len22
		Me.PasswordLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.PasswordLabel.Size = New System.Drawing.Size(73, 14)
		Me.PasswordLabel.TabIndex = 16
		Me.PasswordLabel.Text = PackedStringTable.LoadString7546Len26
		Me.PasswordLabel.TextAlign = System.Drawing.ContentAlignment.TopRight
		Me.PidLabel.AutoSize = true
		Me.PidLabel.BackColor = System.Drawing.Color.Transparent
		Me.PidLabel.Cursor = System.Windows.Forms.Cursors.Default
		Me.PidLabel.Font = New System.Drawing.Font(PackedStringTable.LoadString4700Len10, 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.PidLabel.ForeColor = System.Drawing.SystemColors.WindowText
		Me.PidLabel.Location = New System.Drawing.Point(67, 256)
		Me.PidLabel.Name = PackedStringTable.LoadString7228Len12
		Me.PidLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.PidLabel.Size = New System.Drawing.Size(0, 14)
		Me.PidLabel.TabIndex = 15
		Me.RegisterDescLabel.BackColor = System.Drawing.Color.Transparent
		Me.RegisterDescLabel.Cursor = System.Windows.Forms.Cursors.Default
		Me.RegisterDescLabel.Font = New System.Drawing.Font(PackedStringTable.LoadString4700Len10, 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.RegisterDescLabel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.RegisterDescLabel.Location = New System.Drawing.Point(3, 19)
		Me.RegisterDescLabel.Name = PackedStringTable.LoadString10568Len30
		Me.RegisterDescLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.RegisterDescLabel.Size = New System.Drawing.Size(545, 17)
		Me.RegisterDescLabel.TabIndex = 14
		Me.RegisterDescLabel.Text = PackedStringTable.LoadString6252Len172
		Me.FilePathLabel.BackColor = System.Drawing.Color.Transparent
		Me.FilePathLabel.Cursor = System.Windows.Forms.Cursors.Default
		Me.FilePathLabel.Font = New System.Drawing.Font(PackedStringTable.LoadString4700Len10, 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.FilePathLabel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.FilePathLabel.Location = New System.Drawing.Point(-56, 96)
		Me.FilePathLabel.Name = PackedStringTable.LoadString834Len22
		Me.FilePathLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.FilePathLabel.Size = New System.Drawing.Size(81, 17)
		Me.FilePathLabel.TabIndex = 13
		Me.FilePathLabel.Text = PackedStringTable.LoadString3982Len38
		Me.FilePathLabel.Visible = false
		Me.LicenseTypeLabel.BackColor = System.Drawing.Color.Transparent
		Me.LicenseTypeLabel.Cursor = System.Windows.Forms.Cursors.Default
		Me.LicenseTypeLabel.Font = New System.Drawing.Font(PackedStringTable.LoadString4700Len10, 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.LicenseTypeLabel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.LicenseTypeLabel.Location = New System.Drawing.Point(3, 0)
		Me.LicenseTypeLabel.Name = PackedStringTable.LoadString3572Len28
		Me.LicenseTypeLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.LicenseTypeLabel.Size = New System.Drawing.Size(441, 17)
		Me.LicenseTypeLabel.TabIndex = 12
		Me.LicenseTypeLabel.Text = PackedStringTable.LoadLicenseTypeText
		Me.ProductIdLabel.AutoSize = true
		Me.ProductIdLabel.BackColor = System.Drawing.Color.Transparent
		Me.ProductIdLabel.Cursor = System.Windows.Forms.Cursors.Default
		Me.ProductIdLabel.Font = New System.Drawing.Font(PackedStringTable.LoadString4700Len10, 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.ProductIdLabel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.ProductIdLabel.Location = New System.Drawing.Point(-5, 184)
		Me.ProductIdLabel.Name = PackedStringTable.LoadString10628Len24
		Me.ProductIdLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ProductIdLabel.Size = New System.Drawing.Size(70, 14)
		Me.ProductIdLabel.TabIndex = 11
		Me.ProductIdLabel.Text = PackedStringTable.LoadString642Len28
		Me.ProductIdLabel.TextAlign = System.Drawing.ContentAlignment.TopRight
		Me.ProductIdLabel.Visible = false
		Me.SampleKeyLabel.AutoSize = true
		Me.SampleKeyLabel.BackColor = System.Drawing.Color.Transparent
		Me.SampleKeyLabel.Cursor = System.Windows.Forms.Cursors.Default
		Me.SampleKeyLabel.Font = New System.Drawing.Font(PackedStringTable.LoadString4700Len10, 8.25!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.SampleKeyLabel.ForeColor = System.Drawing.SystemColors.ActiveCaption
		Me.SampleKeyLabel.Location = New System.Drawing.Point(3, 35)
		Me.SampleKeyLabel.Name = PackedStringTable.LoadString2572Len38
		Me.SampleKeyLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.SampleKeyLabel.Size = New System.Drawing.Size(277, 14)
		Me.SampleKeyLabel.TabIndex = 10
		Me.SampleKeyLabel.Text = PackedStringTable.LoadString1564Len110
		Me.SampleKeyLabel.TextAlign = System.Drawing.ContentAlignment.TopRight
		Me.AcceptButton = Me.OkButton
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.SystemColors.Control
		MyBase.CancelButton = Me.CancelButton
		Me.ClientSize = New System.Drawing.Size(428, 243)
		Me.ControlBox = false
		Me.Controls.Add(Me.CancelButton)
		Me.Controls.Add(Me.SecondTextBox)
		Me.Controls.Add(Me.ActivateInfoTextBox)
		Me.Controls.Add(Me.PurchaseButton)
		Me.Controls.Add(Me.FilePathTextBox)
		Me.Controls.Add(Me.OkButton)
		Me.Controls.Add(Me.BrowseFilePathButton)
		Me.Controls.Add(Me.PidTextBox)
		Me.Controls.Add(Me.FirstTextBox)
		Me.Controls.Add(Me.CursorIcon)
		Me.Controls.Add(Me.PasswordLabel)
		Me.Controls.Add(Me.PidLabel)
		Me.Controls.Add(Me.RegisterDescLabel)
		Me.Controls.Add(Me.FilePathLabel)
		Me.Controls.Add(Me.LicenseTypeLabel)
		Me.Controls.Add(Me.ProductIdLabel)
		Me.Controls.Add(Me.SampleKeyLabel)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Font = New System.Drawing.Font(PackedStringTable.LoadString4700Len10, 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.Icon = CType(resources.GetObject(PackedStringTable.LoadString4326Len20), System.Drawing.Icon)
		Me.Location = New System.Drawing.Point(3, 22)
		Me.MaximizeBox = false
		Me.MinimizeBox = false
		Me.Name = PackedStringTable.LoadString530Len22
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ShowInTaskbar = false
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = PackedStringTable.LoadString90Len42
		CType(Me.CursorIcon, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(false)
		Me.PerformLayout
	End Sub
#End Region 
End Class
End Namespace
