<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LicenseForm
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
        Me.LicenseText = New System.Windows.Forms.RichTextBox
        Me.SeparatorBox = New System.Windows.Forms.GroupBox
        Me.CloseButton = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'LicenseText
        '
        Me.LicenseText.Location = New System.Drawing.Point(0, 0)
        Me.LicenseText.Name = "RichTextBox"
        Me.LicenseText.ReadOnly = True
        Me.LicenseText.Size = New System.Drawing.Size(492, 272)
        Me.LicenseText.TabIndex = 0
        Me.LicenseText.Text = ""
        '
        'SeparatorBox
        '
        Me.SeparatorBox.Location = New System.Drawing.Point(-8, 272)
        Me.SeparatorBox.Name = "SepGrpBox1"
        Me.SeparatorBox.Size = New System.Drawing.Size(509, 7)
        Me.SeparatorBox.TabIndex = 1
        Me.SeparatorBox.TabStop = False
        '
        'CloseButton
        '
        Me.CloseButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CloseButton.Location = New System.Drawing.Point(430, 285)
        Me.CloseButton.Name = "cmdClose"
        Me.CloseButton.Size = New System.Drawing.Size(62, 23)
        Me.CloseButton.TabIndex = 2
        Me.CloseButton.Text = "Close"
        Me.CloseButton.UseVisualStyleBackColor = True
        '
        'LicenseForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(493, 311)
        Me.Controls.Add(Me.CloseButton)
        Me.Controls.Add(Me.LicenseText)
        Me.Controls.Add(Me.SeparatorBox)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "License"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "License Agreement"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents LicenseText As System.Windows.Forms.RichTextBox
    Friend WithEvents SeparatorBox As System.Windows.Forms.GroupBox
    Friend WithEvents CloseButton As System.Windows.Forms.Button
End Class
