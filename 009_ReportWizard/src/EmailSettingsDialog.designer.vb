<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EmailSettingsDialog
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(EmailSettingsDialog))
        Me.OkButton = New System.Windows.Forms.Button
        Me.SubjectLabel = New System.Windows.Forms.Label
        Me.HeaderDescLabel = New System.Windows.Forms.Label
        Me.RecipientsGroupBox = New System.Windows.Forms.GroupBox
        Me.CancelButton = New System.Windows.Forms.Button
        Me.BodyTextBox = New System.Windows.Forms.TextBox
        Me.ZipCheckBox = New System.Windows.Forms.CheckBox
        Me.FromLabel = New System.Windows.Forms.Label
        Me.FromAddressLabel = New System.Windows.Forms.Label
        Me.ToLabel = New System.Windows.Forms.Label
        Me.ToAddressBox = New System.Windows.Forms.RichTextBox
        Me.CheckNamesButton = New System.Windows.Forms.Button
        Me.SubjectTextBox = New System.Windows.Forms.TextBox
        Me.SuspendLayout()
        '
        'OkButton
        '
        Me.OkButton.Location = New System.Drawing.Point(228, 282)
        Me.OkButton.Name = "cmdOK"
        Me.OkButton.Size = New System.Drawing.Size(75, 23)
        Me.OkButton.TabIndex = 10
        Me.OkButton.Text = "&OK"
        Me.OkButton.UseVisualStyleBackColor = True
        '
        'SubjectLabel
        '
        Me.SubjectLabel.AutoSize = True
        Me.SubjectLabel.Location = New System.Drawing.Point(7, 107)
        Me.SubjectLabel.Name = "lblEmaiSubject"
        Me.SubjectLabel.Size = New System.Drawing.Size(46, 13)
        Me.SubjectLabel.TabIndex = 5
        Me.SubjectLabel.Text = "Subject:"
        '
        'HeaderDescLabel
        '
        Me.HeaderDescLabel.BackColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.HeaderDescLabel.Dock = System.Windows.Forms.DockStyle.Top
        Me.HeaderDescLabel.Location = New System.Drawing.Point(0, 0)
        Me.HeaderDescLabel.Name = "lblHeaderDesc"
        Me.HeaderDescLabel.Size = New System.Drawing.Size(395, 31)
        Me.HeaderDescLabel.TabIndex = 0
        Me.HeaderDescLabel.Text = "  Specify To addresses, subject and body of the e-mail message, option to zip" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "  the report as attachment." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        Me.HeaderDescLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'RecipientsGroupBox
        '
        Me.RecipientsGroupBox.BackColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.RecipientsGroupBox.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.RecipientsGroupBox.Location = New System.Drawing.Point(-3, 28)
        Me.RecipientsGroupBox.Name = "GroupBox1"
        Me.RecipientsGroupBox.Size = New System.Drawing.Size(474, 8)
        Me.RecipientsGroupBox.TabIndex = 4
        Me.RecipientsGroupBox.TabStop = False
        '
        'CancelButton
        '
        Me.CancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelButton.Location = New System.Drawing.Point(309, 282)
        Me.CancelButton.Name = "cmdCancel"
        Me.CancelButton.Size = New System.Drawing.Size(75, 23)
        Me.CancelButton.TabIndex = 11
        Me.CancelButton.Text = "&Cancel"
        Me.CancelButton.UseVisualStyleBackColor = True
        '
        'BodyTextBox
        '
        Me.BodyTextBox.Location = New System.Drawing.Point(53, 135)
        Me.BodyTextBox.Multiline = True
        Me.BodyTextBox.Name = "txtEmailBodyText"
        Me.BodyTextBox.Size = New System.Drawing.Size(331, 98)
        Me.BodyTextBox.TabIndex = 8
        '
        'ZipCheckBox
        '
        Me.ZipCheckBox.AutoSize = True
        Me.ZipCheckBox.Location = New System.Drawing.Point(10, 248)
        Me.ZipCheckBox.Name = "chkZip"
        Me.ZipCheckBox.Size = New System.Drawing.Size(118, 17)
        Me.ZipCheckBox.TabIndex = 9
        Me.ZipCheckBox.Text = "Zip the attachment "
        Me.ZipCheckBox.UseVisualStyleBackColor = True
        '
        'FromLabel
        '
        Me.FromLabel.AutoSize = True
        Me.FromLabel.Location = New System.Drawing.Point(7, 43)
        Me.FromLabel.Name = "lblFrom"
        Me.FromLabel.Size = New System.Drawing.Size(33, 13)
        Me.FromLabel.TabIndex = 1
        Me.FromLabel.Text = "From:"
        '
        'FromAddressLabel
        '
        Me.FromAddressLabel.AutoSize = True
        Me.FromAddressLabel.Location = New System.Drawing.Point(50, 43)
        Me.FromAddressLabel.Name = "lblFromAddress"
        Me.FromAddressLabel.Size = New System.Drawing.Size(0, 13)
        Me.FromAddressLabel.TabIndex = 2
        '
        'ToLabel
        '
        Me.ToLabel.AutoSize = True
        Me.ToLabel.Location = New System.Drawing.Point(7, 69)
        Me.ToLabel.Name = "lblTo"
        Me.ToLabel.Size = New System.Drawing.Size(23, 13)
        Me.ToLabel.TabIndex = 3
        Me.ToLabel.Text = "To:"
        '
        'ToAddressBox
        '
        Me.ToAddressBox.Location = New System.Drawing.Point(53, 71)
        Me.ToAddressBox.Name = "rtbToAddress"
        Me.ToAddressBox.Size = New System.Drawing.Size(302, 22)
        Me.ToAddressBox.TabIndex = 21
        Me.ToAddressBox.Text = ""
        '
        'CheckNamesButton
        '
        Me.CheckNamesButton.Image = CType(resources.GetObject("ToCheckNamesButton.Image"), System.Drawing.Image)
        Me.CheckNamesButton.Location = New System.Drawing.Point(361, 70)
        Me.CheckNamesButton.Name = "ToCheckNamesButton"
        Me.CheckNamesButton.Size = New System.Drawing.Size(25, 23)
        Me.CheckNamesButton.TabIndex = 20
        Me.CheckNamesButton.UseVisualStyleBackColor = True
        '
        'SubjectTextBox
        '
        Me.SubjectTextBox.Location = New System.Drawing.Point(53, 106)
        Me.SubjectTextBox.Name = "txtEmailSubject"
        Me.SubjectTextBox.Size = New System.Drawing.Size(331, 20)
        Me.SubjectTextBox.TabIndex = 6
        '
        'EmailSettingsDialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(395, 313)
        Me.Controls.Add(Me.ToAddressBox)
        Me.Controls.Add(Me.CheckNamesButton)
        Me.Controls.Add(Me.ToLabel)
        Me.Controls.Add(Me.FromAddressLabel)
        Me.Controls.Add(Me.FromLabel)
        Me.Controls.Add(Me.ZipCheckBox)
        Me.Controls.Add(Me.BodyTextBox)
        Me.Controls.Add(Me.CancelButton)
        Me.Controls.Add(Me.RecipientsGroupBox)
        Me.Controls.Add(Me.HeaderDescLabel)
        Me.Controls.Add(Me.SubjectLabel)
        Me.Controls.Add(Me.SubjectTextBox)
        Me.Controls.Add(Me.OkButton)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "EmailSettings"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = " Customize E-mail Settings "
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents OkButton As System.Windows.Forms.Button
    Friend WithEvents SubjectLabel As System.Windows.Forms.Label
    Friend WithEvents HeaderDescLabel As System.Windows.Forms.Label
    Friend WithEvents RecipientsGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents CancelButton As System.Windows.Forms.Button
    Friend WithEvents BodyTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ZipCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents FromLabel As System.Windows.Forms.Label
    Friend WithEvents FromAddressLabel As System.Windows.Forms.Label
    Friend WithEvents ToLabel As System.Windows.Forms.Label
    Friend WithEvents ToAddressBox As System.Windows.Forms.RichTextBox
    Friend WithEvents CheckNamesButton As System.Windows.Forms.Button
    Friend WithEvents SubjectTextBox As System.Windows.Forms.TextBox
End Class
