<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FileOptionForm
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
        Me.FileNamePanel = New System.Windows.Forms.Panel()
        Me.FileNameMaskList = New System.Windows.Forms.ListView()
        Me.FileNameColumn = New System.Windows.Forms.ColumnHeader()
        Me.ExampleColumn = New System.Windows.Forms.ColumnHeader()
        Me.ResultFileNameBox = New System.Windows.Forms.TextBox()
        Me.InsertFileNameButton = New System.Windows.Forms.Button()
        Me.OkButton = New System.Windows.Forms.Button()
        Me.CancelButton = New System.Windows.Forms.Button()
        Me.HeaderPanel = New System.Windows.Forms.Panel()
        Me.HeaderMaskList = New System.Windows.Forms.ListView()
        Me.HeaderValueColumn = New System.Windows.Forms.ColumnHeader()
        Me.HeaderExampleColumn = New System.Windows.Forms.ColumnHeader()
        Me.ResultHeaderValueBox = New System.Windows.Forms.TextBox()
        Me.InsertHeaderButton = New System.Windows.Forms.Button()
        Me.FileNameMasksLabel = New System.Windows.Forms.Label()
        Me.HeaderNameLabel = New System.Windows.Forms.Label()
        Me.HeaderNameBox = New System.Windows.Forms.TextBox()
        Me.MaskGroupBox = New System.Windows.Forms.GroupBox()
        Me.HeaderMasksLabel = New System.Windows.Forms.Label()
        Me.HeaderValueLabel = New System.Windows.Forms.Label()
        Me.FileNameMaskDescLabel = New System.Windows.Forms.Label()
        Me.HeaderDescLabel = New System.Windows.Forms.Label()
        Me.FileNameValueLabel = New System.Windows.Forms.Label()
        Me.FileNamePanel.SuspendLayout()
        Me.HeaderPanel.SuspendLayout()
        Me.MaskGroupBox.SuspendLayout()
        Me.SuspendLayout()
        '
        'FileNamePanel
        '
        Me.FileNamePanel.Controls.Add(Me.FileNameMaskList)
        Me.FileNamePanel.Controls.Add(Me.ResultFileNameBox)
        Me.FileNamePanel.Controls.Add(Me.InsertFileNameButton)
        Me.FileNamePanel.Location = New System.Drawing.Point(115, 19)
        Me.FileNamePanel.Name = "Panel1"
        Me.FileNamePanel.Size = New System.Drawing.Size(423, 210)
        Me.FileNamePanel.TabIndex = 15
        '
        'FileNameMaskList
        '
        Me.FileNameMaskList.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.FileNameColumn, Me.ExampleColumn})
        Me.FileNameMaskList.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FileNameMaskList.HideSelection = False
        Me.FileNameMaskList.Location = New System.Drawing.Point(7, 1)
        Me.FileNameMaskList.Name = "lstviewFileNameMask"
        Me.FileNameMaskList.Size = New System.Drawing.Size(413, 146)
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
        Me.ResultFileNameBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ResultFileNameBox.Location = New System.Drawing.Point(8, 185)
        Me.ResultFileNameBox.Name = "txtResultFileName"
        Me.ResultFileNameBox.Size = New System.Drawing.Size(413, 20)
        Me.ResultFileNameBox.TabIndex = 5
        Me.ResultFileNameBox.Text = "<ReportName><DateandTimeStamp>"
        '
        'InsertFileNameButton
        '
        Me.InsertFileNameButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.InsertFileNameButton.Location = New System.Drawing.Point(349, 155)
        Me.InsertFileNameButton.Name = "btnInsertFileName"
        Me.InsertFileNameButton.Size = New System.Drawing.Size(71, 23)
        Me.InsertFileNameButton.TabIndex = 3
        Me.InsertFileNameButton.Text = "&Insert"
        Me.InsertFileNameButton.UseVisualStyleBackColor = True
        '
        'OkButton
        '
        Me.OkButton.Location = New System.Drawing.Point(374, 307)
        Me.OkButton.Name = "btnOK"
        Me.OkButton.Size = New System.Drawing.Size(75, 23)
        Me.OkButton.TabIndex = 16
        Me.OkButton.Text = "&OK"
        Me.OkButton.UseVisualStyleBackColor = True
        '
        'CancelButton
        '
        Me.CancelButton.Location = New System.Drawing.Point(455, 307)
        Me.CancelButton.Name = "btnCancel"
        Me.CancelButton.Size = New System.Drawing.Size(75, 23)
        Me.CancelButton.TabIndex = 17
        Me.CancelButton.Text = "&Cancel"
        Me.CancelButton.UseVisualStyleBackColor = True
        '
        'HeaderPanel
        '
        Me.HeaderPanel.Controls.Add(Me.HeaderMaskList)
        Me.HeaderPanel.Controls.Add(Me.ResultHeaderValueBox)
        Me.HeaderPanel.Controls.Add(Me.InsertHeaderButton)
        Me.HeaderPanel.Location = New System.Drawing.Point(109, 12)
        Me.HeaderPanel.Name = "Panel2"
        Me.HeaderPanel.Size = New System.Drawing.Size(441, 217)
        Me.HeaderPanel.TabIndex = 16
        '
        'HeaderMaskList
        '
        Me.HeaderMaskList.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.HeaderValueColumn, Me.HeaderExampleColumn})
        Me.HeaderMaskList.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.HeaderMaskList.HideSelection = False
        Me.HeaderMaskList.Location = New System.Drawing.Point(7, 5)
        Me.HeaderMaskList.Name = "lstviewHeaderMask"
        Me.HeaderMaskList.Size = New System.Drawing.Size(418, 156)
        Me.HeaderMaskList.TabIndex = 7
        Me.HeaderMaskList.UseCompatibleStateImageBehavior = False
        Me.HeaderMaskList.View = System.Windows.Forms.View.Details
        '
        'HeaderValueColumn
        '
        Me.HeaderValueColumn.Text = "Header Value"
        Me.HeaderValueColumn.Width = 186
        '
        'HeaderExampleColumn
        '
        Me.HeaderExampleColumn.Text = "Example"
        Me.HeaderExampleColumn.Width = 219
        '
        'ResultHeaderValueBox
        '
        Me.ResultHeaderValueBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ResultHeaderValueBox.Location = New System.Drawing.Point(7, 194)
        Me.ResultHeaderValueBox.Name = "txtResultHeaderValue"
        Me.ResultHeaderValueBox.Size = New System.Drawing.Size(418, 20)
        Me.ResultHeaderValueBox.TabIndex = 5
        '
        'InsertHeaderButton
        '
        Me.InsertHeaderButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.InsertHeaderButton.Location = New System.Drawing.Point(354, 167)
        Me.InsertHeaderButton.Name = "btnheaderInsert"
        Me.InsertHeaderButton.Size = New System.Drawing.Size(71, 23)
        Me.InsertHeaderButton.TabIndex = 3
        Me.InsertHeaderButton.Text = "&Insert"
        Me.InsertHeaderButton.UseVisualStyleBackColor = True
        '
        'FileNameMasksLabel
        '
        Me.FileNameMasksLabel.AutoSize = True
        Me.FileNameMasksLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FileNameMasksLabel.Location = New System.Drawing.Point(15, 21)
        Me.FileNameMasksLabel.Name = "lblnamemask"
        Me.FileNameMasksLabel.Size = New System.Drawing.Size(104, 13)
        Me.FileNameMasksLabel.TabIndex = 18
        Me.FileNameMasksLabel.Text = "File name masks:"
        '
        'HeaderNameLabel
        '
        Me.HeaderNameLabel.AutoSize = True
        Me.HeaderNameLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.HeaderNameLabel.Location = New System.Drawing.Point(21, 36)
        Me.HeaderNameLabel.Name = "lblHeaderName"
        Me.HeaderNameLabel.Size = New System.Drawing.Size(86, 13)
        Me.HeaderNameLabel.TabIndex = 19
        Me.HeaderNameLabel.Text = "&Header name:"
        '
        'HeaderNameBox
        '
        Me.HeaderNameBox.Location = New System.Drawing.Point(112, 33)
        Me.HeaderNameBox.Name = "txtHeaderName"
        Me.HeaderNameBox.Size = New System.Drawing.Size(418, 20)
        Me.HeaderNameBox.TabIndex = 20
        '
        'MaskGroupBox
        '
        Me.MaskGroupBox.Controls.Add(Me.FileNameValueLabel)
        Me.MaskGroupBox.Controls.Add(Me.HeaderValueLabel)
        Me.MaskGroupBox.Controls.Add(Me.HeaderMasksLabel)
        Me.MaskGroupBox.Controls.Add(Me.FileNameMasksLabel)
        Me.MaskGroupBox.Controls.Add(Me.HeaderPanel)
        Me.MaskGroupBox.Controls.Add(Me.FileNamePanel)
        Me.MaskGroupBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MaskGroupBox.Location = New System.Drawing.Point(-5, 59)
        Me.MaskGroupBox.Name = "GroupBox1"
        Me.MaskGroupBox.Size = New System.Drawing.Size(566, 238)
        Me.MaskGroupBox.TabIndex = 21
        Me.MaskGroupBox.TabStop = False
        '
        'HeaderMasksLabel
        '
        Me.HeaderMasksLabel.AutoSize = True
        Me.HeaderMasksLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.HeaderMasksLabel.Location = New System.Drawing.Point(22, 21)
        Me.HeaderMasksLabel.Name = "lblFileheadermask"
        Me.HeaderMasksLabel.Size = New System.Drawing.Size(91, 13)
        Me.HeaderMasksLabel.TabIndex = 19
        Me.HeaderMasksLabel.Text = "Header masks:"
        '
        'HeaderValueLabel
        '
        Me.HeaderValueLabel.AutoSize = True
        Me.HeaderValueLabel.Location = New System.Drawing.Point(26, 209)
        Me.HeaderValueLabel.Name = "lblheadervalue"
        Me.HeaderValueLabel.Size = New System.Drawing.Size(87, 13)
        Me.HeaderValueLabel.TabIndex = 20
        Me.HeaderValueLabel.Text = "Header value:"
        '
        'FileNameMaskDescLabel
        '
        Me.FileNameMaskDescLabel.BackColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.FileNameMaskDescLabel.Location = New System.Drawing.Point(-1, 0)
        Me.FileNameMaskDescLabel.Name = "lblfilenamemaskdesc"
        Me.FileNameMaskDescLabel.Size = New System.Drawing.Size(556, 62)
        Me.FileNameMaskDescLabel.TabIndex = 23
        Me.FileNameMaskDescLabel.Text = " " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & " Select file name mask(s) to construct file name."
        '
        'HeaderDescLabel
        '
        Me.HeaderDescLabel.BackColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.HeaderDescLabel.Location = New System.Drawing.Point(1, 0)
        Me.HeaderDescLabel.Name = "lblheaderdesc"
        Me.HeaderDescLabel.Size = New System.Drawing.Size(556, 20)
        Me.HeaderDescLabel.TabIndex = 24
        Me.HeaderDescLabel.Text = "  Specify a report header name and select headers masks to construct the report h" & _
            "eader value." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'FileNameValueLabel
        '
        Me.FileNameValueLabel.AutoSize = True
        Me.FileNameValueLabel.Location = New System.Drawing.Point(19, 207)
        Me.FileNameValueLabel.Name = "lblfilemaskvalue"
        Me.FileNameValueLabel.Size = New System.Drawing.Size(100, 13)
        Me.FileNameValueLabel.TabIndex = 21
        Me.FileNameValueLabel.Text = "File name value:"
        '
        'FileOption
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(543, 338)
        Me.Controls.Add(Me.FileNameMaskDescLabel)
        Me.Controls.Add(Me.MaskGroupBox)
        Me.Controls.Add(Me.HeaderDescLabel)
        Me.Controls.Add(Me.HeaderNameBox)
        Me.Controls.Add(Me.HeaderNameLabel)
        Me.Controls.Add(Me.CancelButton)
        Me.Controls.Add(Me.OkButton)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FileOption"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "File Option"
        Me.FileNamePanel.ResumeLayout(False)
        Me.FileNamePanel.PerformLayout()
        Me.HeaderPanel.ResumeLayout(False)
        Me.HeaderPanel.PerformLayout()
        Me.MaskGroupBox.ResumeLayout(False)
        Me.MaskGroupBox.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents FileNamePanel As System.Windows.Forms.Panel
    Friend WithEvents FileNameMaskList As System.Windows.Forms.ListView
    Friend WithEvents FileNameColumn As System.Windows.Forms.ColumnHeader
    Friend WithEvents ExampleColumn As System.Windows.Forms.ColumnHeader
    Friend WithEvents ResultFileNameBox As System.Windows.Forms.TextBox
    Friend WithEvents InsertFileNameButton As System.Windows.Forms.Button
    Friend WithEvents OkButton As System.Windows.Forms.Button
    Friend WithEvents CancelButton As System.Windows.Forms.Button
    Friend WithEvents HeaderPanel As System.Windows.Forms.Panel
    Friend WithEvents HeaderMaskList As System.Windows.Forms.ListView
    Friend WithEvents HeaderValueColumn As System.Windows.Forms.ColumnHeader
    Friend WithEvents ResultHeaderValueBox As System.Windows.Forms.TextBox
    Friend WithEvents InsertHeaderButton As System.Windows.Forms.Button
    Friend WithEvents FileNameMasksLabel As System.Windows.Forms.Label
    Friend WithEvents HeaderNameLabel As System.Windows.Forms.Label
    Friend WithEvents HeaderNameBox As System.Windows.Forms.TextBox
    Friend WithEvents MaskGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents HeaderExampleColumn As System.Windows.Forms.ColumnHeader
    Friend WithEvents HeaderMasksLabel As System.Windows.Forms.Label
    Friend WithEvents HeaderValueLabel As System.Windows.Forms.Label
    Friend WithEvents FileNameMaskDescLabel As System.Windows.Forms.Label
    Friend WithEvents HeaderDescLabel As System.Windows.Forms.Label
    Friend WithEvents FileNameValueLabel As System.Windows.Forms.Label
End Class
