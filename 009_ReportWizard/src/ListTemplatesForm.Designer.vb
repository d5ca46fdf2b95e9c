<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ListTemplatesForm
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
        Me.DescriptionSeparator = New System.Windows.Forms.GroupBox
        Me.OkButton = New System.Windows.Forms.Button
        Me.DescriptionLabel = New System.Windows.Forms.Label
        Me.TemplateList = New System.Windows.Forms.CheckedListBox
        Me.DescriptionPanel = New System.Windows.Forms.Panel
        Me.CancelButton = New System.Windows.Forms.Button
        Me.ButtonPanel = New System.Windows.Forms.Panel
        Me.ButtonPanelSeparator = New System.Windows.Forms.GroupBox
        Me.AllTemplatesRadio = New System.Windows.Forms.RadioButton
        Me.SelectedTemplatesRadio = New System.Windows.Forms.RadioButton
        Me.DescriptionPanel.SuspendLayout()
        Me.ButtonPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'DescriptionSeparator
        '
        Me.DescriptionSeparator.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.DescriptionSeparator.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DescriptionSeparator.Location = New System.Drawing.Point(0, 25)
        Me.DescriptionSeparator.Name = "grpSep2"
        Me.DescriptionSeparator.Size = New System.Drawing.Size(330, 3)
        Me.DescriptionSeparator.TabIndex = 2
        Me.DescriptionSeparator.TabStop = False
        Me.DescriptionSeparator.Text = "GroupBox1"
        '
        'OkButton
        '
        Me.OkButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OkButton.Location = New System.Drawing.Point(162, 7)
        Me.OkButton.Name = "cmdOK"
        Me.OkButton.Size = New System.Drawing.Size(75, 23)
        Me.OkButton.TabIndex = 2
        Me.OkButton.Text = "&OK"
        '
        'DescriptionLabel
        '
        Me.DescriptionLabel.Dock = System.Windows.Forms.DockStyle.Top
        Me.DescriptionLabel.Location = New System.Drawing.Point(0, 0)
        Me.DescriptionLabel.Name = "lblDescription"
        Me.DescriptionLabel.Size = New System.Drawing.Size(330, 20)
        Me.DescriptionLabel.TabIndex = 1
        Me.DescriptionLabel.Text = "Select a template for which you want to collect report. Click 'OK'."
        '
        'TemplateList
        '
        Me.TemplateList.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TemplateList.FormattingEnabled = True
        Me.TemplateList.Items.AddRange(New Object() {"Agenda", "Announcements", "Calendar", "Contacts", "Custom List", "Custom List in DataSheet View", "Custom Workflow Process", "Data Connection Library", "Discussion Board", "Document Library", "Events", "Form Library", "Workspace Pages", "Issue Tracking", "Links", "List Template gallery", "Master Page gallery", "Meeting Series", "Attendees", "Objectives", "Picture Library", "Project Tasks", "Survey", "Tasks", "Text Box", "Things To Bring", "User Information", "Wiki Page Library", "Web Part gallery", "Site template gallery", "Workflow History"})
        Me.TemplateList.Location = New System.Drawing.Point(12, 90)
        Me.TemplateList.Name = "lstListTemplates"
        Me.TemplateList.Size = New System.Drawing.Size(306, 244)
        Me.TemplateList.TabIndex = 2
        '
        'DescriptionPanel
        '
        Me.DescriptionPanel.Controls.Add(Me.DescriptionLabel)
        Me.DescriptionPanel.Controls.Add(Me.DescriptionSeparator)
        Me.DescriptionPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.DescriptionPanel.Location = New System.Drawing.Point(0, 0)
        Me.DescriptionPanel.Name = "pnlDescription"
        Me.DescriptionPanel.Size = New System.Drawing.Size(330, 28)
        Me.DescriptionPanel.TabIndex = 5
        '
        'CancelButton
        '
        Me.CancelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelButton.Location = New System.Drawing.Point(243, 7)
        Me.CancelButton.Name = "cmdCancel"
        Me.CancelButton.Size = New System.Drawing.Size(75, 23)
        Me.CancelButton.TabIndex = 3
        Me.CancelButton.Text = "Cancel"
        '
        'ButtonPanel
        '
        Me.ButtonPanel.Controls.Add(Me.ButtonPanelSeparator)
        Me.ButtonPanel.Controls.Add(Me.OkButton)
        Me.ButtonPanel.Controls.Add(Me.CancelButton)
        Me.ButtonPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ButtonPanel.Location = New System.Drawing.Point(0, 346)
        Me.ButtonPanel.Name = "pnlButtons"
        Me.ButtonPanel.Size = New System.Drawing.Size(330, 36)
        Me.ButtonPanel.TabIndex = 4
        '
        'ButtonPanelSeparator
        '
        Me.ButtonPanelSeparator.Dock = System.Windows.Forms.DockStyle.Top
        Me.ButtonPanelSeparator.Location = New System.Drawing.Point(0, 0)
        Me.ButtonPanelSeparator.Name = "GroupBox1"
        Me.ButtonPanelSeparator.Size = New System.Drawing.Size(330, 3)
        Me.ButtonPanelSeparator.TabIndex = 4
        Me.ButtonPanelSeparator.TabStop = False
        '
        'AllTemplatesRadio
        '
        Me.AllTemplatesRadio.AutoSize = True
        Me.AllTemplatesRadio.Checked = True
        Me.AllTemplatesRadio.Location = New System.Drawing.Point(12, 41)
        Me.AllTemplatesRadio.Name = "optAllListTemplates"
        Me.AllTemplatesRadio.Size = New System.Drawing.Size(99, 17)
        Me.AllTemplatesRadio.TabIndex = 6
        Me.AllTemplatesRadio.TabStop = True
        Me.AllTemplatesRadio.Text = "All list templates"
        Me.AllTemplatesRadio.UseVisualStyleBackColor = True
        '
        'SelectedTemplatesRadio
        '
        Me.SelectedTemplatesRadio.AutoSize = True
        Me.SelectedTemplatesRadio.Location = New System.Drawing.Point(12, 67)
        Me.SelectedTemplatesRadio.Name = "optSelectedListTemplates"
        Me.SelectedTemplatesRadio.Size = New System.Drawing.Size(152, 17)
        Me.SelectedTemplatesRadio.TabIndex = 7
        Me.SelectedTemplatesRadio.Text = "Selected list templates only"
        Me.SelectedTemplatesRadio.UseVisualStyleBackColor = True
        '
        'ListTemplatesForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(330, 382)
        Me.Controls.Add(Me.SelectedTemplatesRadio)
        Me.Controls.Add(Me.AllTemplatesRadio)
        Me.Controls.Add(Me.TemplateList)
        Me.Controls.Add(Me.DescriptionPanel)
        Me.Controls.Add(Me.ButtonPanel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "PRListTemplates"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "List Templates"
        Me.DescriptionPanel.ResumeLayout(False)
        Me.ButtonPanel.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents DescriptionSeparator As System.Windows.Forms.GroupBox
    Friend WithEvents OkButton As System.Windows.Forms.Button
    Friend WithEvents DescriptionLabel As System.Windows.Forms.Label
    Friend WithEvents DescriptionPanel As System.Windows.Forms.Panel
    Friend Shadows WithEvents CancelButton As System.Windows.Forms.Button
    Friend WithEvents TemplateList As System.Windows.Forms.CheckedListBox
    Friend WithEvents ButtonPanel As System.Windows.Forms.Panel
    Friend WithEvents ButtonPanelSeparator As System.Windows.Forms.GroupBox
    Friend WithEvents AllTemplatesRadio As System.Windows.Forms.RadioButton
    Friend WithEvents SelectedTemplatesRadio As System.Windows.Forms.RadioButton
End Class
