Imports System.ComponentModel

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EditScopeForm
    Inherits System.Windows.Forms.Form

    Private components As System.ComponentModel.IContainer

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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(EditScopeForm))
        Me.DescriptionPanel = New System.Windows.Forms.Panel
        Me.DescriptionIcon = New System.Windows.Forms.PictureBox
        Me.DescriptionLabel = New System.Windows.Forms.Label
        Me.ScopeLabel = New System.Windows.Forms.Label
        Me.ScopeComboBox = New System.Windows.Forms.ComboBox
        Me.ButtonPanel = New System.Windows.Forms.Panel
        Me.ApplyToButton = New System.Windows.Forms.Button
        Me.OkButton = New System.Windows.Forms.Button
        Me.CancelButton = New System.Windows.Forms.Button
        Me.BottomSeparator = New System.Windows.Forms.GroupBox
        Me.SiteUrlLabel = New System.Windows.Forms.Label
        Me.UrlTextBox = New System.Windows.Forms.TextBox
        Me.TopSeparator = New System.Windows.Forms.GroupBox
        Me.DescriptionPanel.SuspendLayout()
        CType(Me.DescriptionIcon, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ButtonPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'DescriptionPanel
        '
        Me.DescriptionPanel.BackColor = System.Drawing.Color.White
        Me.DescriptionPanel.BackgroundImage = CType(resources.GetObject("pnlDescription.BackgroundImage"), System.Drawing.Image)
        Me.DescriptionPanel.Controls.Add(Me.DescriptionIcon)
        Me.DescriptionPanel.Controls.Add(Me.DescriptionLabel)
        Me.DescriptionPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.DescriptionPanel.Location = New System.Drawing.Point(0, 0)
        Me.DescriptionPanel.Name = "pnlDescription"
        Me.DescriptionPanel.Size = New System.Drawing.Size(369, 41)
        Me.DescriptionPanel.TabIndex = 4
        '
        'DescriptionIcon
        '
        Me.DescriptionIcon.Image = CType(resources.GetObject("PictureBox2.Image"), System.Drawing.Image)
        Me.DescriptionIcon.Location = New System.Drawing.Point(12, 5)
        Me.DescriptionIcon.Name = "PictureBox2"
        Me.DescriptionIcon.Size = New System.Drawing.Size(29, 32)
        Me.DescriptionIcon.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.DescriptionIcon.TabIndex = 51
        Me.DescriptionIcon.TabStop = False
        '
        'DescriptionLabel
        '
        Me.DescriptionLabel.Location = New System.Drawing.Point(47, 6)
        Me.DescriptionLabel.Name = "lblDescription"
        Me.DescriptionLabel.Size = New System.Drawing.Size(286, 29)
        Me.DescriptionLabel.TabIndex = 0
        Me.DescriptionLabel.Text = "Select the scope for the specified URL. Click 'Apply to' to apply the selected s" & _
            "cope for other URLs."
        '
        'ScopeLabel
        '
        Me.ScopeLabel.AutoSize = True
        Me.ScopeLabel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ScopeLabel.Location = New System.Drawing.Point(62, 84)
        Me.ScopeLabel.Name = "lblScope"
        Me.ScopeLabel.Size = New System.Drawing.Size(44, 13)
        Me.ScopeLabel.TabIndex = 3
        Me.ScopeLabel.Text = "&Scope:"
        '
        'ScopeComboBox
        '
        Me.ScopeComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ScopeComboBox.FormattingEnabled = True
        Me.ScopeComboBox.Location = New System.Drawing.Point(107, 82)
        Me.ScopeComboBox.Name = "cmbScope"
        Me.ScopeComboBox.Size = New System.Drawing.Size(254, 21)
        Me.ScopeComboBox.TabIndex = 4
        '
        'ButtonPanel
        '
        Me.ButtonPanel.Controls.Add(Me.ApplyToButton)
        Me.ButtonPanel.Controls.Add(Me.OkButton)
        Me.ButtonPanel.Controls.Add(Me.CancelButton)
        Me.ButtonPanel.Controls.Add(Me.BottomSeparator)
        Me.ButtonPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ButtonPanel.Location = New System.Drawing.Point(0, 111)
        Me.ButtonPanel.Name = "pnlButtons"
        Me.ButtonPanel.Size = New System.Drawing.Size(369, 33)
        Me.ButtonPanel.TabIndex = 18
        '
        'ApplyToButton
        '
        Me.ApplyToButton.Location = New System.Drawing.Point(4, 7)
        Me.ApplyToButton.Name = "cmdApplyTo"
        Me.ApplyToButton.Size = New System.Drawing.Size(75, 23)
        Me.ApplyToButton.TabIndex = 5
        Me.ApplyToButton.Text = "Apply &to..."
        '
        'OkButton
        '
        Me.OkButton.Location = New System.Drawing.Point(219, 7)
        Me.OkButton.Name = "cmdOk"
        Me.OkButton.Size = New System.Drawing.Size(68, 23)
        Me.OkButton.TabIndex = 6
        Me.OkButton.Text = " &OK"
        '
        'CancelButton
        '
        Me.CancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelButton.Location = New System.Drawing.Point(293, 7)
        Me.CancelButton.Name = "cmdCancel"
        Me.CancelButton.Size = New System.Drawing.Size(68, 23)
        Me.CancelButton.TabIndex = 7
        Me.CancelButton.Text = " &Cancel"
        '
        'BottomSeparator
        '
        Me.BottomSeparator.Dock = System.Windows.Forms.DockStyle.Top
        Me.BottomSeparator.Location = New System.Drawing.Point(0, 0)
        Me.BottomSeparator.Name = "grpSepbottom"
        Me.BottomSeparator.Size = New System.Drawing.Size(369, 3)
        Me.BottomSeparator.TabIndex = 3
        Me.BottomSeparator.TabStop = False
        Me.BottomSeparator.Text = "GroupBox1"
        '
        'SiteUrlLabel
        '
        Me.SiteUrlLabel.AutoSize = True
        Me.SiteUrlLabel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SiteUrlLabel.Location = New System.Drawing.Point(9, 54)
        Me.SiteUrlLabel.Name = "lblSiteURL"
        Me.SiteUrlLabel.Size = New System.Drawing.Size(97, 13)
        Me.SiteUrlLabel.TabIndex = 1
        Me.SiteUrlLabel.Text = "SharePoint &URL:"
        '
        'UrlTextBox
        '
        Me.UrlTextBox.Location = New System.Drawing.Point(107, 51)
        Me.UrlTextBox.Name = "txtUrl"
        Me.UrlTextBox.Size = New System.Drawing.Size(254, 20)
        Me.UrlTextBox.TabIndex = 2
        '
        'TopSeparator
        '
        Me.TopSeparator.Dock = System.Windows.Forms.DockStyle.Top
        Me.TopSeparator.Location = New System.Drawing.Point(0, 41)
        Me.TopSeparator.Name = "grpSep"
        Me.TopSeparator.Size = New System.Drawing.Size(369, 3)
        Me.TopSeparator.TabIndex = 21
        Me.TopSeparator.TabStop = False
        Me.TopSeparator.Text = "GroupBox1"
        '
        'EditScopeForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(369, 144)
        Me.Controls.Add(Me.TopSeparator)
        Me.Controls.Add(Me.UrlTextBox)
        Me.Controls.Add(Me.SiteUrlLabel)
        Me.Controls.Add(Me.ButtonPanel)
        Me.Controls.Add(Me.ScopeComboBox)
        Me.Controls.Add(Me.ScopeLabel)
        Me.Controls.Add(Me.DescriptionPanel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "EditScope"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Edit Scope and URL"
        Me.DescriptionPanel.ResumeLayout(False)
        Me.DescriptionPanel.PerformLayout()
        CType(Me.DescriptionIcon, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ButtonPanel.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents DescriptionPanel As System.Windows.Forms.Panel
    Friend WithEvents DescriptionIcon As System.Windows.Forms.PictureBox
    Friend WithEvents DescriptionLabel As System.Windows.Forms.Label
    Friend WithEvents ScopeLabel As System.Windows.Forms.Label
    Friend WithEvents ScopeComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents ButtonPanel As System.Windows.Forms.Panel
    Friend WithEvents ApplyToButton As System.Windows.Forms.Button
    Friend WithEvents OkButton As System.Windows.Forms.Button
    Friend Shadows WithEvents CancelButton As System.Windows.Forms.Button
    Friend WithEvents BottomSeparator As System.Windows.Forms.GroupBox
    Friend WithEvents SiteUrlLabel As System.Windows.Forms.Label
    Friend WithEvents UrlTextBox As System.Windows.Forms.TextBox
    Friend WithEvents TopSeparator As System.Windows.Forms.GroupBox
End Class
