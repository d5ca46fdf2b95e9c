<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ApplyToUrlsDialog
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ApplyToUrlsDialog))
        Me.DescriptionLabel = New System.Windows.Forms.Label
        Me.UrlTreeView = New System.Windows.Forms.TreeView
        Me.LogoPictureBox = New System.Windows.Forms.PictureBox
        Me.Separator1 = New System.Windows.Forms.GroupBox
        Me.OkButton = New System.Windows.Forms.Button
        Me.Separator2 = New System.Windows.Forms.GroupBox
        Me.SelectAllCheckBox = New System.Windows.Forms.CheckBox
        Me.ButtonsPanel = New System.Windows.Forms.Panel
        Me.CancelButton = New System.Windows.Forms.Button
        Me.DescriptionPanel = New System.Windows.Forms.Panel
        Me.SelectionPanel = New System.Windows.Forms.Panel
        CType(Me.LogoPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ButtonsPanel.SuspendLayout()
        Me.DescriptionPanel.SuspendLayout()
        Me.SelectionPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'DescriptionLabel
        '
        Me.DescriptionLabel.BackColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.DescriptionLabel.Location = New System.Drawing.Point(47, 8)
        Me.DescriptionLabel.Name = "lbApplytolDescription"
        Me.DescriptionLabel.Size = New System.Drawing.Size(281, 26)
        Me.DescriptionLabel.TabIndex = 2
        Me.DescriptionLabel.Text = "Select URLs for which you want to apply the current settings." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'UrlTreeView
        '
        Me.UrlTreeView.CheckBoxes = True
        Me.UrlTreeView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UrlTreeView.Location = New System.Drawing.Point(0, 0)
        Me.UrlTreeView.Name = "tvwURLs"
        Me.UrlTreeView.ShowLines = False
        Me.UrlTreeView.ShowPlusMinus = False
        Me.UrlTreeView.ShowRootLines = False
        Me.UrlTreeView.Size = New System.Drawing.Size(338, 214)
        Me.UrlTreeView.TabIndex = 1
        '
        'LogoPictureBox
        '
        Me.LogoPictureBox.BackColor = System.Drawing.Color.White
        Me.LogoPictureBox.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.LogoPictureBox.Location = New System.Drawing.Point(8, 5)
        Me.LogoPictureBox.Name = "PictureBox1"
        Me.LogoPictureBox.Size = New System.Drawing.Size(29, 33)
        Me.LogoPictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.LogoPictureBox.TabIndex = 3
        Me.LogoPictureBox.TabStop = False
        '
        'Separator1
        '
        Me.Separator1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Separator1.Location = New System.Drawing.Point(0, 40)
        Me.Separator1.Name = "grpSep1"
        Me.Separator1.Size = New System.Drawing.Size(338, 3)
        Me.Separator1.TabIndex = 0
        Me.Separator1.TabStop = False
        '
        'OkButton
        '
        Me.OkButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OkButton.Location = New System.Drawing.Point(180, 10)
        Me.OkButton.Name = "cmdApplytoOK"
        Me.OkButton.Size = New System.Drawing.Size(75, 23)
        Me.OkButton.TabIndex = 3
        Me.OkButton.Text = "&OK"
        '
        'Separator2
        '
        Me.Separator2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Separator2.Location = New System.Drawing.Point(0, 0)
        Me.Separator2.Name = "grpSep2"
        Me.Separator2.Size = New System.Drawing.Size(338, 3)
        Me.Separator2.TabIndex = 3
        Me.Separator2.TabStop = False
        '
        'SelectAllCheckBox
        '
        Me.SelectAllCheckBox.AutoSize = True
        Me.SelectAllCheckBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SelectAllCheckBox.Location = New System.Drawing.Point(8, 14)
        Me.SelectAllCheckBox.Name = "chkSelectAll"
        Me.SelectAllCheckBox.Size = New System.Drawing.Size(70, 17)
        Me.SelectAllCheckBox.TabIndex = 2
        Me.SelectAllCheckBox.Text = "Select &All"
        Me.SelectAllCheckBox.UseVisualStyleBackColor = True
        '
        'ButtonsPanel
        '
        Me.ButtonsPanel.Controls.Add(Me.SelectAllCheckBox)
        Me.ButtonsPanel.Controls.Add(Me.Separator2)
        Me.ButtonsPanel.Controls.Add(Me.CancelButton)
        Me.ButtonsPanel.Controls.Add(Me.OkButton)
        Me.ButtonsPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ButtonsPanel.Location = New System.Drawing.Point(0, 217)
        Me.ButtonsPanel.Name = "pnlButtons"
        Me.ButtonsPanel.Size = New System.Drawing.Size(338, 40)
        Me.ButtonsPanel.TabIndex = 8
        '
        'CancelButton
        '
        Me.CancelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelButton.Location = New System.Drawing.Point(259, 10)
        Me.CancelButton.Name = "cmdApplytoCancel"
        Me.CancelButton.Size = New System.Drawing.Size(75, 23)
        Me.CancelButton.TabIndex = 4
        Me.CancelButton.Text = "&Cancel"
        '
        'DescriptionPanel
        '
        Me.DescriptionPanel.BackColor = System.Drawing.SystemColors.Control
        Me.DescriptionPanel.BackgroundImage = CType(resources.GetObject("pnlDescription.BackgroundImage"), System.Drawing.Image)
        Me.DescriptionPanel.Controls.Add(Me.DescriptionLabel)
        Me.DescriptionPanel.Controls.Add(Me.LogoPictureBox)
        Me.DescriptionPanel.Controls.Add(Me.Separator1)
        Me.DescriptionPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.DescriptionPanel.Location = New System.Drawing.Point(0, 0)
        Me.DescriptionPanel.Name = "pnlDescription"
        Me.DescriptionPanel.Size = New System.Drawing.Size(338, 43)
        Me.DescriptionPanel.TabIndex = 7
        '
        'SelectionPanel
        '
        Me.SelectionPanel.Controls.Add(Me.UrlTreeView)
        Me.SelectionPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SelectionPanel.Location = New System.Drawing.Point(0, 43)
        Me.SelectionPanel.Name = "pnlSelection"
        Me.SelectionPanel.Size = New System.Drawing.Size(338, 214)
        Me.SelectionPanel.TabIndex = 9
        '
        'ApplyToUrlsDialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(338, 257)
        Me.Controls.Add(Me.ButtonsPanel)
        Me.Controls.Add(Me.SelectionPanel)
        Me.Controls.Add(Me.DescriptionPanel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ApplyToURLs"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Select URL"
        CType(Me.LogoPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ButtonsPanel.ResumeLayout(False)
        Me.ButtonsPanel.PerformLayout()
        Me.DescriptionPanel.ResumeLayout(False)
        Me.SelectionPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents DescriptionLabel As System.Windows.Forms.Label
    Friend WithEvents UrlTreeView As System.Windows.Forms.TreeView
    Friend WithEvents LogoPictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents Separator1 As System.Windows.Forms.GroupBox
    Friend WithEvents OkButton As System.Windows.Forms.Button
    Friend WithEvents Separator2 As System.Windows.Forms.GroupBox
    Friend WithEvents SelectAllCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents ButtonsPanel As System.Windows.Forms.Panel
    Friend WithEvents CancelButton As System.Windows.Forms.Button
    Friend WithEvents DescriptionPanel As System.Windows.Forms.Panel
    Friend WithEvents SelectionPanel As System.Windows.Forms.Panel
End Class
