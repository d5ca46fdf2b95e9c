<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ApplyToForm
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


    Friend WithEvents ButtonPanel As System.Windows.Forms.Panel
    Friend WithEvents Separator2Group As System.Windows.Forms.GroupBox
    Friend WithEvents CancelButton As System.Windows.Forms.Button
    Friend WithEvents OkButton As System.Windows.Forms.Button
    Friend WithEvents ReportTree As System.Windows.Forms.TreeView
    Friend WithEvents SelectionPanel As System.Windows.Forms.Panel
    Friend WithEvents Separator1Group As System.Windows.Forms.GroupBox
    Friend WithEvents DescriptionPanel As System.Windows.Forms.Panel
    Friend WithEvents DescriptionLabel As System.Windows.Forms.Label
    Friend WithEvents DescriptionIcon As System.Windows.Forms.PictureBox
    Friend WithEvents SelectAllCheck As System.Windows.Forms.CheckBox

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ApplyToForm))
        Me.ButtonPanel = New System.Windows.Forms.Panel
        Me.SelectAllCheck = New System.Windows.Forms.CheckBox
        Me.Separator2Group = New System.Windows.Forms.GroupBox
        Me.CancelButton = New System.Windows.Forms.Button
        Me.OkButton = New System.Windows.Forms.Button
        Me.ReportTree = New System.Windows.Forms.TreeView
        Me.SelectionPanel = New System.Windows.Forms.Panel
        Me.Separator1Group = New System.Windows.Forms.GroupBox
        Me.DescriptionPanel = New System.Windows.Forms.Panel
        Me.DescriptionLabel = New System.Windows.Forms.Label
        Me.DescriptionIcon = New System.Windows.Forms.PictureBox
        Me.ButtonPanel.SuspendLayout()
        Me.SelectionPanel.SuspendLayout()
        Me.DescriptionPanel.SuspendLayout()
        CType(Me.DescriptionIcon, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pnlButtons
        '
        Me.ButtonPanel.Controls.Add(Me.SelectAllCheck)
        Me.ButtonPanel.Controls.Add(Me.Separator2Group)
        Me.ButtonPanel.Controls.Add(Me.CancelButton)
        Me.ButtonPanel.Controls.Add(Me.OkButton)
        Me.ButtonPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ButtonPanel.Location = New System.Drawing.Point(0, 242)
        Me.ButtonPanel.Name = "pnlButtons"
        Me.ButtonPanel.Size = New System.Drawing.Size(326, 40)
        Me.ButtonPanel.TabIndex = 5
        '
        'chkSelectAll
        '
        Me.SelectAllCheck.AutoSize = True
        Me.SelectAllCheck.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SelectAllCheck.Location = New System.Drawing.Point(8, 14)
        Me.SelectAllCheck.Name = "chkSelectAll"
        Me.SelectAllCheck.Size = New System.Drawing.Size(70, 17)
        Me.SelectAllCheck.TabIndex = 2
        Me.SelectAllCheck.Text = "Select &All"
        Me.SelectAllCheck.UseVisualStyleBackColor = True
        '
        'grpSep2
        '
        Me.Separator2Group.Dock = System.Windows.Forms.DockStyle.Top
        Me.Separator2Group.Location = New System.Drawing.Point(0, 0)
        Me.Separator2Group.Name = "grpSep2"
        Me.Separator2Group.Size = New System.Drawing.Size(326, 3)
        Me.Separator2Group.TabIndex = 3
        Me.Separator2Group.TabStop = False
        '
        'cmdApplytoCancel
        '
        Me.CancelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelButton.Location = New System.Drawing.Point(247, 10)
        Me.CancelButton.Name = "cmdApplytoCancel"
        Me.CancelButton.Size = New System.Drawing.Size(75, 23)
        Me.CancelButton.TabIndex = 4
        Me.CancelButton.Text = "&Cancel"
        '
        'cmdApplytoOK
        '
        Me.OkButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OkButton.Location = New System.Drawing.Point(168, 10)
        Me.OkButton.Name = "cmdApplytoOK"
        Me.OkButton.Size = New System.Drawing.Size(75, 23)
        Me.OkButton.TabIndex = 3
        Me.OkButton.Text = "&OK"
        '
        'tvReports
        '
        Me.ReportTree.CheckBoxes = True
        Me.ReportTree.Location = New System.Drawing.Point(0, 0)
        Me.ReportTree.Name = "tvReports"
        Me.ReportTree.ShowLines = False
        Me.ReportTree.ShowPlusMinus = False
        Me.ReportTree.ShowRootLines = False
        Me.ReportTree.Size = New System.Drawing.Size(325, 202)
        Me.ReportTree.TabIndex = 1
        '
        'pnlSelection
        '
        Me.SelectionPanel.Controls.Add(Me.ReportTree)
        Me.SelectionPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SelectionPanel.Location = New System.Drawing.Point(0, 43)
        Me.SelectionPanel.Name = "pnlSelection"
        Me.SelectionPanel.Size = New System.Drawing.Size(326, 239)
        Me.SelectionPanel.TabIndex = 6
        '
        'grpSep1
        '
        Me.Separator1Group.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Separator1Group.Location = New System.Drawing.Point(0, 40)
        Me.Separator1Group.Name = "grpSep1"
        Me.Separator1Group.Size = New System.Drawing.Size(326, 3)
        Me.Separator1Group.TabIndex = 0
        Me.Separator1Group.TabStop = False
        '
        'pnlDescription
        '
        Me.DescriptionPanel.BackColor = System.Drawing.SystemColors.Control
        Me.DescriptionPanel.BackgroundImage = CType(resources.GetObject("pnlDescription.BackgroundImage"), System.Drawing.Image)
        Me.DescriptionPanel.Controls.Add(Me.DescriptionLabel)
        Me.DescriptionPanel.Controls.Add(Me.DescriptionIcon)
        Me.DescriptionPanel.Controls.Add(Me.Separator1Group)
        Me.DescriptionPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.DescriptionPanel.Location = New System.Drawing.Point(0, 0)
        Me.DescriptionPanel.Name = "pnlDescription"
        Me.DescriptionPanel.Size = New System.Drawing.Size(326, 43)
        Me.DescriptionPanel.TabIndex = 0
        '
        'lbApplytolDescription
        '
        Me.DescriptionLabel.BackColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.DescriptionLabel.Location = New System.Drawing.Point(47, 8)
        Me.DescriptionLabel.Name = "lbApplytolDescription"
        Me.DescriptionLabel.Size = New System.Drawing.Size(281, 26)
        Me.DescriptionLabel.TabIndex = 2
        Me.DescriptionLabel.Text = "Select Reports for which you want to apply the current settings." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'PictureBox1
        '
        Me.DescriptionIcon.BackColor = System.Drawing.Color.White
        Me.DescriptionIcon.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.DescriptionIcon.Location = New System.Drawing.Point(8, 5)
        Me.DescriptionIcon.Name = "PictureBox1"
        Me.DescriptionIcon.Size = New System.Drawing.Size(29, 33)
        Me.DescriptionIcon.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.DescriptionIcon.TabIndex = 3
        Me.DescriptionIcon.TabStop = False
        '
        'ApplyTo
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(326, 282)
        Me.Controls.Add(Me.ButtonPanel)
        Me.Controls.Add(Me.SelectionPanel)
        Me.Controls.Add(Me.DescriptionPanel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ApplyTo"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Apply To"
        Me.ButtonPanel.ResumeLayout(False)
        Me.ButtonPanel.PerformLayout()
        Me.SelectionPanel.ResumeLayout(False)
        Me.DescriptionPanel.ResumeLayout(False)
        CType(Me.DescriptionIcon, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
End Class
