<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EmailSettingsForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(EmailSettingsForm))
        Me.SendButton = New System.Windows.Forms.Button
        Me.SubjectTextBox = New System.Windows.Forms.TextBox
        Me.SubjectLabel = New System.Windows.Forms.Label
        Me.HeaderLabel = New System.Windows.Forms.Label
        Me.HeaderGroupBox = New System.Windows.Forms.GroupBox
        Me.CancelButton = New System.Windows.Forms.Button
        Me.BodyTextBox = New System.Windows.Forms.TextBox
        Me.ZipCheckBox = New System.Windows.Forms.CheckBox
        Me.FromLabel = New System.Windows.Forms.Label
        Me.ToLabel = New System.Windows.Forms.Label
        Me.SmtpServerLabel = New System.Windows.Forms.Label
        Me.SmtpServerTextBox = New System.Windows.Forms.TextBox
        Me.FromAddressTextBox = New System.Windows.Forms.TextBox
        Me.ExportFormatComboBox = New System.Windows.Forms.ComboBox
        Me.FormatLabel = New System.Windows.Forms.Label
        Me.FooterGroupBox = New System.Windows.Forms.GroupBox
        Me.ToCheckNamesButton = New System.Windows.Forms.Button
        Me.ToAddressTextBox = New System.Windows.Forms.RichTextBox
        Me.FromCheckNameButton = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'SendButton
        '
        Me.SendButton.Location = New System.Drawing.Point(253, 373)
        Me.SendButton.Name = "cmdSend"
        Me.SendButton.Size = New System.Drawing.Size(75, 23)
        Me.SendButton.TabIndex = 15
        Me.SendButton.Text = "&Send"
        Me.SendButton.UseVisualStyleBackColor = True
        '
        'SubjectTextBox
        '
        Me.SubjectTextBox.Location = New System.Drawing.Point(81, 145)
        Me.SubjectTextBox.Name = "txtEmailSubject"
        Me.SubjectTextBox.Size = New System.Drawing.Size(329, 20)
        Me.SubjectTextBox.TabIndex = 10
        '
        'SubjectLabel
        '
        Me.SubjectLabel.AutoSize = True
        Me.SubjectLabel.Location = New System.Drawing.Point(6, 145)
        Me.SubjectLabel.Name = "lblEmaiSubject"
        Me.SubjectLabel.Size = New System.Drawing.Size(46, 13)
        Me.SubjectLabel.TabIndex = 9
        Me.SubjectLabel.Text = "S&ubject:"
        '
        'HeaderLabel
        '
        Me.HeaderLabel.BackColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.HeaderLabel.Location = New System.Drawing.Point(0, 0)
        Me.HeaderLabel.Name = "lblHeaderDesc"
        Me.HeaderLabel.Size = New System.Drawing.Size(423, 40)
        Me.HeaderLabel.TabIndex = 0
        Me.HeaderLabel.Text = "  Specify SMTP Server name, From address, To addresses, Subject, Body of the e-m" & _
            "ail" & Global.Microsoft.VisualBasic.vbCr & Global.Microsoft.VisualBasic.vbLf & "  message, attachment format and option to attach the report as zip file format" & _
            "." & Global.Microsoft.VisualBasic.vbCr & Global.Microsoft.VisualBasic.vbLf & Global.Microsoft.VisualBasic.vbCr & Global.Microsoft.VisualBasic.vbLf
        Me.HeaderLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'HeaderGroupBox
        '
        Me.HeaderGroupBox.BackColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.HeaderGroupBox.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.HeaderGroupBox.Location = New System.Drawing.Point(-6, 38)
        Me.HeaderGroupBox.Name = "GroupBox1"
        Me.HeaderGroupBox.Size = New System.Drawing.Size(435, 3)
        Me.HeaderGroupBox.TabIndex = 1
        Me.HeaderGroupBox.TabStop = False
        '
        'CancelButton
        '
        Me.CancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelButton.Location = New System.Drawing.Point(335, 373)
        Me.CancelButton.Name = "cmdCancel"
        Me.CancelButton.Size = New System.Drawing.Size(75, 23)
        Me.CancelButton.TabIndex = 16
        Me.CancelButton.Text = "&Cancel"
        Me.CancelButton.UseVisualStyleBackColor = True
        '
        'BodyTextBox
        '
        Me.BodyTextBox.Location = New System.Drawing.Point(81, 171)
        Me.BodyTextBox.Multiline = True
        Me.BodyTextBox.Name = "txtEmailBodyText"
        Me.BodyTextBox.Size = New System.Drawing.Size(329, 98)
        Me.BodyTextBox.TabIndex = 11
        '
        'ZipCheckBox
        '
        Me.ZipCheckBox.AutoSize = True
        Me.ZipCheckBox.Location = New System.Drawing.Point(9, 329)
        Me.ZipCheckBox.Name = "chkZip"
        Me.ZipCheckBox.Size = New System.Drawing.Size(115, 17)
        Me.ZipCheckBox.TabIndex = 14
        Me.ZipCheckBox.Text = "&Zip the attachment"
        Me.ZipCheckBox.UseVisualStyleBackColor = True
        '
        'FromLabel
        '
        Me.FromLabel.AutoSize = True
        Me.FromLabel.Location = New System.Drawing.Point(6, 75)
        Me.FromLabel.Name = "lblFrom"
        Me.FromLabel.Size = New System.Drawing.Size(33, 13)
        Me.FromLabel.TabIndex = 4
        Me.FromLabel.Text = "&From:"
        '
        'ToLabel
        '
        Me.ToLabel.AutoSize = True
        Me.ToLabel.Location = New System.Drawing.Point(6, 103)
        Me.ToLabel.Name = "lblTo"
        Me.ToLabel.Size = New System.Drawing.Size(23, 13)
        Me.ToLabel.TabIndex = 6
        Me.ToLabel.Text = "&To:"
        '
        'SmtpServerLabel
        '
        Me.SmtpServerLabel.AutoSize = True
        Me.SmtpServerLabel.Location = New System.Drawing.Point(6, 52)
        Me.SmtpServerLabel.Name = "lblSMTPServerName"
        Me.SmtpServerLabel.Size = New System.Drawing.Size(74, 13)
        Me.SmtpServerLabel.TabIndex = 2
        Me.SmtpServerLabel.Text = "S&MTP Server:"
        '
        'SmtpServerTextBox
        '
        Me.SmtpServerTextBox.Location = New System.Drawing.Point(81, 52)
        Me.SmtpServerTextBox.Name = "txtSMTPServerName"
        Me.SmtpServerTextBox.Size = New System.Drawing.Size(329, 20)
        Me.SmtpServerTextBox.TabIndex = 3
        '
        'FromAddressTextBox
        '
        Me.FromAddressTextBox.Location = New System.Drawing.Point(81, 77)
        Me.FromAddressTextBox.Name = "txtFromAddress"
        Me.FromAddressTextBox.Size = New System.Drawing.Size(329, 20)
        Me.FromAddressTextBox.TabIndex = 5
        '
        'ExportFormatComboBox
        '
        Me.ExportFormatComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ExportFormatComboBox.Items.AddRange(New Object() {"HTML", "CSV", "MDB", "PDF", "XLS", "TIFF"})
        Me.ExportFormatComboBox.Location = New System.Drawing.Point(111, 282)
        Me.ExportFormatComboBox.Name = "cmbExportFormat"
        Me.ExportFormatComboBox.Size = New System.Drawing.Size(79, 21)
        Me.ExportFormatComboBox.TabIndex = 13
        '
        'FormatLabel
        '
        Me.FormatLabel.AutoSize = True
        Me.FormatLabel.Location = New System.Drawing.Point(6, 282)
        Me.FormatLabel.Name = "lblFormat"
        Me.FormatLabel.Size = New System.Drawing.Size(99, 13)
        Me.FormatLabel.TabIndex = 12
        Me.FormatLabel.Text = "&Attachment Format:"
        '
        'FooterGroupBox
        '
        Me.FooterGroupBox.Location = New System.Drawing.Point(-3, 362)
        Me.FooterGroupBox.Name = "GroupBox2"
        Me.FooterGroupBox.Size = New System.Drawing.Size(424, 3)
        Me.FooterGroupBox.TabIndex = 17
        Me.FooterGroupBox.TabStop = False
        '
        'ToCheckNamesButton
        '
        Me.ToCheckNamesButton.Image = CType(resources.GetObject("ToCheckNamesButton.Image"), System.Drawing.Image)
        Me.ToCheckNamesButton.Location = New System.Drawing.Point(385, 103)
        Me.ToCheckNamesButton.Name = "ToCheckNamesButton"
        Me.ToCheckNamesButton.Size = New System.Drawing.Size(25, 23)
        Me.ToCheckNamesButton.TabIndex = 8
        Me.ToCheckNamesButton.UseVisualStyleBackColor = True
        '
        'ToAddressTextBox
        '
        Me.ToAddressTextBox.Location = New System.Drawing.Point(81, 102)
        Me.ToAddressTextBox.Name = "rtbToAddress"
        Me.ToAddressTextBox.Size = New System.Drawing.Size(298, 37)
        Me.ToAddressTextBox.TabIndex = 7
        Me.ToAddressTextBox.Text = ""
        '
        'FromCheckNameButton
        '
        Me.FromCheckNameButton.Image = CType(resources.GetObject("FromCheckNameButton.Image"), System.Drawing.Image)
        Me.FromCheckNameButton.Location = New System.Drawing.Point(354, 282)
        Me.FromCheckNameButton.Name = "FromCheckNameButton"
        Me.FromCheckNameButton.Size = New System.Drawing.Size(25, 23)
        Me.FromCheckNameButton.TabIndex = 18
        Me.FromCheckNameButton.UseVisualStyleBackColor = True
        Me.FromCheckNameButton.Visible = False
        '
        'EmailSettingsForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(419, 402)
        Me.Controls.Add(Me.ToAddressTextBox)
        Me.Controls.Add(Me.FromCheckNameButton)
        Me.Controls.Add(Me.ToCheckNamesButton)
        Me.Controls.Add(Me.FooterGroupBox)
        Me.Controls.Add(Me.FormatLabel)
        Me.Controls.Add(Me.ExportFormatComboBox)
        Me.Controls.Add(Me.FromAddressTextBox)
        Me.Controls.Add(Me.SmtpServerTextBox)
        Me.Controls.Add(Me.SmtpServerLabel)
        Me.Controls.Add(Me.ToLabel)
        Me.Controls.Add(Me.FromLabel)
        Me.Controls.Add(Me.ZipCheckBox)
        Me.Controls.Add(Me.BodyTextBox)
        Me.Controls.Add(Me.CancelButton)
        Me.Controls.Add(Me.HeaderGroupBox)
        Me.Controls.Add(Me.HeaderLabel)
        Me.Controls.Add(Me.SubjectLabel)
        Me.Controls.Add(Me.SubjectTextBox)
        Me.Controls.Add(Me.SendButton)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "EmailSettings"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "E-mail Report"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents SendButton As System.Windows.Forms.Button
    Friend WithEvents SubjectTextBox As System.Windows.Forms.TextBox
    Friend WithEvents SubjectLabel As System.Windows.Forms.Label
    Friend WithEvents HeaderLabel As System.Windows.Forms.Label
    Friend WithEvents HeaderGroupBox As System.Windows.Forms.GroupBox
    Friend Shadows WithEvents CancelButton As System.Windows.Forms.Button
    Friend WithEvents BodyTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ZipCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents FromLabel As System.Windows.Forms.Label
    Friend WithEvents ToLabel As System.Windows.Forms.Label
    Friend WithEvents SmtpServerLabel As System.Windows.Forms.Label
    Friend WithEvents SmtpServerTextBox As System.Windows.Forms.TextBox
    Friend WithEvents FromAddressTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ExportFormatComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents FormatLabel As System.Windows.Forms.Label
    Friend WithEvents FooterGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents ToCheckNamesButton As System.Windows.Forms.Button
    Friend WithEvents ToAddressTextBox As System.Windows.Forms.RichTextBox
    Friend WithEvents FromCheckNameButton As System.Windows.Forms.Button
End Class
