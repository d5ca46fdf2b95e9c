<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CriteriaPage2
    Inherits UiFramework.WizardPageBase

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CriteriaPage2))
        Me.SiteSummaryLabel = New System.Windows.Forms.Label
        Me.ReportNameCaptionLabel = New System.Windows.Forms.Label
        Me.HeaderLabel = New System.Windows.Forms.Label
        Me.DescriptionLabel = New System.Windows.Forms.Label
        Me.TopPanel = New System.Windows.Forms.Panel
        Me.PageIconPicture = New System.Windows.Forms.PictureBox
        Me.BannerPicture = New System.Windows.Forms.PictureBox
        Me.SeparatorGroup = New System.Windows.Forms.GroupBox
        Me.EditButton = New System.Windows.Forms.Button
        Me.CriteriaTextBox = New System.Windows.Forms.RichTextBox
        Me.CriteriaLabel = New System.Windows.Forms.Label
        Me.TopPanel.SuspendLayout()
        CType(Me.PageIconPicture, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BannerPicture, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'SiteSummaryLabel
        '
        Me.SiteSummaryLabel.AutoSize = True
        Me.SiteSummaryLabel.Location = New System.Drawing.Point(84, 60)
        Me.SiteSummaryLabel.Name = "lblReportName"
        Me.SiteSummaryLabel.Size = New System.Drawing.Size(71, 13)
        Me.SiteSummaryLabel.TabIndex = 3
        Me.SiteSummaryLabel.Text = "Site Summary"
        '
        'ReportNameCaptionLabel
        '
        Me.ReportNameCaptionLabel.AutoSize = True
        Me.ReportNameCaptionLabel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ReportNameCaptionLabel.Location = New System.Drawing.Point(6, 60)
        Me.ReportNameCaptionLabel.Name = "lblDispReportName"
        Me.ReportNameCaptionLabel.Size = New System.Drawing.Size(84, 13)
        Me.ReportNameCaptionLabel.TabIndex = 2
        Me.ReportNameCaptionLabel.Text = "Report Name:"
        '
        'HeaderLabel
        '
        Me.HeaderLabel.AutoSize = True
        Me.HeaderLabel.BackColor = System.Drawing.Color.WhiteSmoke
        Me.HeaderLabel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.HeaderLabel.Location = New System.Drawing.Point(45, 6)
        Me.HeaderLabel.Name = "lblHeader"
        Me.HeaderLabel.Size = New System.Drawing.Size(135, 13)
        Me.HeaderLabel.TabIndex = 0
        Me.HeaderLabel.Text = "Specify Report Criteria"
        '
        'DescriptionLabel
        '
        Me.DescriptionLabel.BackColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.DescriptionLabel.Location = New System.Drawing.Point(56, 19)
        Me.DescriptionLabel.Name = "lblDescription"
        Me.DescriptionLabel.Size = New System.Drawing.Size(576, 26)
        Me.DescriptionLabel.TabIndex = 1
        Me.DescriptionLabel.Text = "The following list shows the criteria for the custom report. Click Edit to speci" & _
            "fy the criteria to filter report data (Optional). Click Next to proceed."
        '
        'TopPanel
        '
        Me.TopPanel.Controls.Add(Me.DescriptionLabel)
        Me.TopPanel.Controls.Add(Me.HeaderLabel)
        Me.TopPanel.Controls.Add(Me.PageIconPicture)
        Me.TopPanel.Controls.Add(Me.BannerPicture)
        Me.TopPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.TopPanel.Location = New System.Drawing.Point(0, 0)
        Me.TopPanel.Name = "TopPanel"
        Me.TopPanel.Size = New System.Drawing.Size(637, 47)
        Me.TopPanel.TabIndex = 0
        '
        'PageIconPicture
        '
        Me.PageIconPicture.Image = CType(resources.GetObject("PicPageIcon.Image"), System.Drawing.Image)
        Me.PageIconPicture.Location = New System.Drawing.Point(9, 9)
        Me.PageIconPicture.Name = "PicPageIcon"
        Me.PageIconPicture.Size = New System.Drawing.Size(31, 31)
        Me.PageIconPicture.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PageIconPicture.TabIndex = 3
        Me.PageIconPicture.TabStop = False
        '
        'BannerPicture
        '
        Me.BannerPicture.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BannerPicture.Image = CType(resources.GetObject("Banner.Image"), System.Drawing.Image)
        Me.BannerPicture.Location = New System.Drawing.Point(0, 0)
        Me.BannerPicture.Name = "Banner"
        Me.BannerPicture.Size = New System.Drawing.Size(637, 47)
        Me.BannerPicture.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.BannerPicture.TabIndex = 1
        Me.BannerPicture.TabStop = False
        '
        'SeparatorGroup
        '
        Me.SeparatorGroup.Location = New System.Drawing.Point(-1, 42)
        Me.SeparatorGroup.Name = "grpSep"
        Me.SeparatorGroup.Size = New System.Drawing.Size(639, 8)
        Me.SeparatorGroup.TabIndex = 1
        Me.SeparatorGroup.TabStop = False
        '
        'EditButton
        '
        Me.EditButton.Location = New System.Drawing.Point(568, 331)
        Me.EditButton.Name = "cmdEdit"
        Me.EditButton.Size = New System.Drawing.Size(59, 24)
        Me.EditButton.TabIndex = 3
        Me.EditButton.Text = "&Edit..."
        Me.EditButton.UseVisualStyleBackColor = True
        '
        'CriteriaTextBox
        '
        Me.CriteriaTextBox.BackColor = System.Drawing.Color.WhiteSmoke
        Me.CriteriaTextBox.Location = New System.Drawing.Point(18, 114)
        Me.CriteriaTextBox.Name = "rtxtCriteria"
        Me.CriteriaTextBox.ReadOnly = True
        Me.CriteriaTextBox.Size = New System.Drawing.Size(609, 203)
        Me.CriteriaTextBox.TabIndex = 2
        Me.CriteriaTextBox.TabStop = False
        Me.CriteriaTextBox.Text = ""
        '
        'CriteriaLabel
        '
        Me.CriteriaLabel.AutoSize = True
        Me.CriteriaLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CriteriaLabel.Location = New System.Drawing.Point(6, 91)
        Me.CriteriaLabel.Name = "lblCriteria"
        Me.CriteriaLabel.Size = New System.Drawing.Size(51, 13)
        Me.CriteriaLabel.TabIndex = 1
        Me.CriteriaLabel.Text = "C&riteria:"
        '
        'CriteriaPage2
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.CriteriaLabel)
        Me.Controls.Add(Me.CriteriaTextBox)
        Me.Controls.Add(Me.EditButton)
        Me.Controls.Add(Me.SiteSummaryLabel)
        Me.Controls.Add(Me.ReportNameCaptionLabel)
        Me.Controls.Add(Me.TopPanel)
        Me.Controls.Add(Me.SeparatorGroup)
        Me.Name = "CRCriteriaPage"
        Me.Size = New System.Drawing.Size(637, 369)
        Me.TopPanel.ResumeLayout(False)
        Me.TopPanel.PerformLayout()
        CType(Me.PageIconPicture, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BannerPicture, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents SiteSummaryLabel As System.Windows.Forms.Label
    Friend WithEvents ReportNameCaptionLabel As System.Windows.Forms.Label
    Friend WithEvents HeaderLabel As System.Windows.Forms.Label
    Friend WithEvents DescriptionLabel As System.Windows.Forms.Label
    Friend WithEvents TopPanel As System.Windows.Forms.Panel
    Friend WithEvents PageIconPicture As System.Windows.Forms.PictureBox
    Friend WithEvents BannerPicture As System.Windows.Forms.PictureBox
    Friend WithEvents SeparatorGroup As System.Windows.Forms.GroupBox
    Friend WithEvents EditButton As System.Windows.Forms.Button
    Friend WithEvents CriteriaTextBox As System.Windows.Forms.RichTextBox
    Friend WithEvents CriteriaLabel As System.Windows.Forms.Label

End Class
