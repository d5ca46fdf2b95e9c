<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CopyReportForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CopyReportForm))
        Me.SourceNameLabel = New System.Windows.Forms.Label
        Me.SaveAsLabel = New System.Windows.Forms.Label
        Me.CancelButton = New System.Windows.Forms.Button
        Me.OkButton = New System.Windows.Forms.Button
        Me.TitleLabel = New System.Windows.Forms.Label
        Me.HeaderPanel = New System.Windows.Forms.Panel
        Me.SourceTextBox = New System.Windows.Forms.TextBox
        Me.SaveAsTextBox = New System.Windows.Forms.TextBox
        Me.DescriptionTextBox = New System.Windows.Forms.TextBox
        Me.DescriptionLabel = New System.Windows.Forms.Label
        Me.HeaderPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblSourceName
        '
        Me.SourceNameLabel.AutoSize = True
        Me.SourceNameLabel.Location = New System.Drawing.Point(4, 52)
        Me.SourceNameLabel.Name = "lblSourceName"
        Me.SourceNameLabel.Size = New System.Drawing.Size(73, 13)
        Me.SourceNameLabel.TabIndex = 0
        Me.SourceNameLabel.Text = "&Report Name:"
        '
        'Label3
        '
        Me.SaveAsLabel.AutoSize = True
        Me.SaveAsLabel.Location = New System.Drawing.Point(4, 85)
        Me.SaveAsLabel.Name = "Label3"
        Me.SaveAsLabel.Size = New System.Drawing.Size(50, 13)
        Me.SaveAsLabel.TabIndex = 1
        Me.SaveAsLabel.Text = "&Save As:"
        '
        'cmdCancel
        '
        Me.CancelButton.Location = New System.Drawing.Point(292, 143)
        Me.CancelButton.Name = "cmdCancel"
        Me.CancelButton.Size = New System.Drawing.Size(75, 23)
        Me.CancelButton.TabIndex = 6
        Me.CancelButton.Text = "&Cancel"
        Me.CancelButton.UseVisualStyleBackColor = True
        '
        'cmdCopy
        '
        Me.OkButton.Location = New System.Drawing.Point(211, 143)
        Me.OkButton.Name = "cmdCopy"
        Me.OkButton.Size = New System.Drawing.Size(75, 23)
        Me.OkButton.TabIndex = 5
        Me.OkButton.Text = "&OK"
        Me.OkButton.UseVisualStyleBackColor = True
        '
        'lblTitle
        '
        Me.TitleLabel.BackColor = System.Drawing.Color.WhiteSmoke
        Me.TitleLabel.Location = New System.Drawing.Point(3, 4)
        Me.TitleLabel.Name = "lblTitle"
        Me.TitleLabel.Size = New System.Drawing.Size(370, 27)
        Me.TitleLabel.TabIndex = 0
        Me.TitleLabel.Text = "Specify a report name and description to copy an existing report to a new report." & _
            " This action will copy report fields and criteria of an existing report."
        '
        'Panel1
        '
        Me.HeaderPanel.BackgroundImage = CType(resources.GetObject("Panel1.BackgroundImage"), System.Drawing.Image)
        Me.HeaderPanel.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.HeaderPanel.Controls.Add(Me.TitleLabel)
        Me.HeaderPanel.Location = New System.Drawing.Point(0, 0)
        Me.HeaderPanel.Name = "Panel1"
        Me.HeaderPanel.Size = New System.Drawing.Size(376, 34)
        Me.HeaderPanel.TabIndex = 5
        '
        'txtSource
        '
        Me.SourceTextBox.Location = New System.Drawing.Point(80, 49)
        Me.SourceTextBox.Name = "txtSource"
        Me.SourceTextBox.ReadOnly = True
        Me.SourceTextBox.Size = New System.Drawing.Size(287, 20)
        Me.SourceTextBox.TabIndex = 0
        Me.SourceTextBox.TabStop = False
        '
        'txtSaveAs
        '
        Me.SaveAsTextBox.Location = New System.Drawing.Point(80, 81)
        Me.SaveAsTextBox.MaxLength = 255
        Me.SaveAsTextBox.Name = "txtSaveAs"
        Me.SaveAsTextBox.Size = New System.Drawing.Size(287, 20)
        Me.SaveAsTextBox.TabIndex = 2
        '
        'txtDescription
        '
        Me.DescriptionTextBox.Location = New System.Drawing.Point(80, 113)
        Me.DescriptionTextBox.Name = "txtDescription"
        Me.DescriptionTextBox.Size = New System.Drawing.Size(287, 20)
        Me.DescriptionTextBox.TabIndex = 4
        '
        'lblDescription
        '
        Me.DescriptionLabel.AutoSize = True
        Me.DescriptionLabel.Location = New System.Drawing.Point(4, 116)
        Me.DescriptionLabel.Name = "lblDescription"
        Me.DescriptionLabel.Size = New System.Drawing.Size(63, 13)
        Me.DescriptionLabel.TabIndex = 3
        Me.DescriptionLabel.Text = "&Description:"
        '
        'CRCopyReport
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(376, 174)
        Me.Controls.Add(Me.DescriptionLabel)
        Me.Controls.Add(Me.DescriptionTextBox)
        Me.Controls.Add(Me.SaveAsTextBox)
        Me.Controls.Add(Me.SourceTextBox)
        Me.Controls.Add(Me.HeaderPanel)
        Me.Controls.Add(Me.OkButton)
        Me.Controls.Add(Me.CancelButton)
        Me.Controls.Add(Me.SaveAsLabel)
        Me.Controls.Add(Me.SourceNameLabel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "CRCopyReport"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Copy Custom Report"
        Me.HeaderPanel.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents SourceNameLabel As System.Windows.Forms.Label
    Friend WithEvents SaveAsLabel As System.Windows.Forms.Label
    Friend WithEvents CancelButton As System.Windows.Forms.Button
    Friend WithEvents OkButton As System.Windows.Forms.Button
    Friend WithEvents TitleLabel As System.Windows.Forms.Label
    Friend WithEvents HeaderPanel As System.Windows.Forms.Panel
    Friend WithEvents SourceTextBox As System.Windows.Forms.TextBox
    Friend WithEvents SaveAsTextBox As System.Windows.Forms.TextBox
    Friend WithEvents DescriptionTextBox As System.Windows.Forms.TextBox
    Friend WithEvents DescriptionLabel As System.Windows.Forms.Label
End Class
