Option Strict Off
Option Explicit On
Namespace Licensing
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Friend Class LicenseViewForm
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
	Public HelpToolTip As System.Windows.Forms.ToolTip
	Public WithEvents CloseButton As System.Windows.Forms.Button
	Public WithEvents LicenseTextBox As System.Windows.Forms.TextBox
	Public WithEvents SampleLicenseImage As System.Windows.Forms.PictureBox
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(LicenseViewForm))
		Me.components = New System.ComponentModel.Container
		Me.HelpToolTip = New System.Windows.Forms.ToolTip(components)
		Me.CloseButton = New System.Windows.Forms.Button
		Me.LicenseTextBox = New System.Windows.Forms.TextBox
		Me.SampleLicenseImage = New System.Windows.Forms.PictureBox
		Me.SuspendLayout()
		Me.HelpToolTip.Active = True
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.Text = "License Information"
		Me.ClientSize = New System.Drawing.Size(493, 311)
		Me.Location = New System.Drawing.Point(3, 22)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.ControlBox = True
		Me.Enabled = True
		Me.KeyPreview = False
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.HelpButton = False
		Me.WindowState = System.Windows.Forms.FormWindowState.Normal
		Me.Name = "frmLicenseInfo"
		Me.CloseButton.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		Me.CancelButton = Me.CloseButton
		Me.CloseButton.Text = "Close"
		Me.CloseButton.Size = New System.Drawing.Size(74, 24)
		Me.CloseButton.Location = New System.Drawing.Point(415, 283)
		Me.CloseButton.TabIndex = 1
		Me.CloseButton.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.CloseButton.BackColor = System.Drawing.SystemColors.Control
		Me.CloseButton.CausesValidation = True
		Me.CloseButton.Enabled = True
		Me.CloseButton.ForeColor = System.Drawing.SystemColors.ControlText
		Me.CloseButton.Cursor = System.Windows.Forms.Cursors.Default
		Me.CloseButton.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.CloseButton.TabStop = True
		Me.CloseButton.Name = "cmdClose"
		Me.LicenseTextBox.AutoSize = False
		Me.LicenseTextBox.BackColor = System.Drawing.Color.White
		Me.LicenseTextBox.Size = New System.Drawing.Size(487, 273)
		Me.LicenseTextBox.Location = New System.Drawing.Point(4, 4)
		Me.LicenseTextBox.Multiline = True
		Me.LicenseTextBox.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
		Me.LicenseTextBox.TabIndex = 0
		Me.LicenseTextBox.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.LicenseTextBox.AcceptsReturn = True
		Me.LicenseTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
		Me.LicenseTextBox.CausesValidation = True
		Me.LicenseTextBox.Enabled = True
		Me.LicenseTextBox.ForeColor = System.Drawing.SystemColors.WindowText
		Me.LicenseTextBox.HideSelection = True
		Me.LicenseTextBox.ReadOnly = False
		Me.LicenseTextBox.MaxLength = 0
		Me.LicenseTextBox.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.LicenseTextBox.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.LicenseTextBox.TabStop = True
		Me.LicenseTextBox.Visible = True
		Me.LicenseTextBox.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.LicenseTextBox.Name = "tbLicense"
		Me.SampleLicenseImage.Size = New System.Drawing.Size(394, 198)
		Me.SampleLicenseImage.Location = New System.Drawing.Point(8, 280)
		Me.SampleLicenseImage.Image = CType(resources.GetObject("imgSampleLicenseKey.Image"), System.Drawing.Image)
		Me.SampleLicenseImage.Visible = False
		Me.SampleLicenseImage.Enabled = True
		Me.SampleLicenseImage.Cursor = System.Windows.Forms.Cursors.Default
		Me.SampleLicenseImage.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Normal
		Me.SampleLicenseImage.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.SampleLicenseImage.Name = "imgSampleLicenseKey"
		Me.Controls.Add(CloseButton)
		Me.Controls.Add(LicenseTextBox)
		Me.Controls.Add(SampleLicenseImage)
		Me.ResumeLayout(False)
		Me.PerformLayout()
	End Sub
#End Region 
End Class
End Namespace
