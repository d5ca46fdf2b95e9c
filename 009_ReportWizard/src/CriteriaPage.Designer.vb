<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CriteriaPage
    Inherits UiFramework.WizardPageBase

    'UserControl overrides dispose to clean up the component list.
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
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CriteriaPage))
        Me.SiteSummaryLabel = New System.Windows.Forms.Label
        Me.ReportNameLabel = New System.Windows.Forms.Label
        Me.CriteriaGrid = New System.Windows.Forms.DataGridView
        Me.HeaderLabel = New System.Windows.Forms.Label
        Me.DescriptionLabel = New System.Windows.Forms.Label
        Me.TopPanel = New System.Windows.Forms.Panel
        Me.PageIconPicture = New System.Windows.Forms.PictureBox
        Me.BannerPicture = New System.Windows.Forms.PictureBox
        Me.SeparatorGroup = New System.Windows.Forms.GroupBox
        Me.EditButton = New System.Windows.Forms.Button
        Me.ApplyToButton = New System.Windows.Forms.Button
        Me.LoadFromTaskButton = New System.Windows.Forms.Button
        Me.LoadFromCustomReportButton = New System.Windows.Forms.Button
        CType(Me.CriteriaGrid, System.ComponentModel.ISupportInitialize).BeginInit()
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
        'ReportNameLabel
        '
        Me.ReportNameLabel.AutoSize = True
        Me.ReportNameLabel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ReportNameLabel.Location = New System.Drawing.Point(6, 60)
        Me.ReportNameLabel.Name = "lblDispReportName"
        Me.ReportNameLabel.Size = New System.Drawing.Size(84, 13)
        Me.ReportNameLabel.TabIndex = 2
        Me.ReportNameLabel.Text = "Report Name:"
        '
        'CriteriaGrid
        '
        Me.CriteriaGrid.AllowUserToAddRows = False
        Me.CriteriaGrid.AllowUserToDeleteRows = False
        Me.CriteriaGrid.AllowUserToResizeColumns = False
        Me.CriteriaGrid.AllowUserToResizeRows = False
        Me.CriteriaGrid.BackgroundColor = System.Drawing.SystemColors.Window
        Me.CriteriaGrid.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.CriteriaGrid.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle3
        Me.CriteriaGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle4.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle4.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle4.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle4.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.CriteriaGrid.DefaultCellStyle = DataGridViewCellStyle4
        Me.CriteriaGrid.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.CriteriaGrid.Location = New System.Drawing.Point(9, 86)
        Me.CriteriaGrid.MultiSelect = False
        Me.CriteriaGrid.Name = "CriteriaGrid"
        Me.CriteriaGrid.ReadOnly = True
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle5.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle5.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle5.NullValue = "vbnewline"
        DataGridViewCellStyle5.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle5.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle5.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.CriteriaGrid.RowHeadersDefaultCellStyle = DataGridViewCellStyle5
        Me.CriteriaGrid.RowHeadersVisible = False
        Me.CriteriaGrid.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.CriteriaGrid.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.CriteriaGrid.Size = New System.Drawing.Size(618, 250)
        Me.CriteriaGrid.TabIndex = 4
        '
        'HeaderLabel
        '
        Me.HeaderLabel.AutoSize = True
        Me.HeaderLabel.BackColor = System.Drawing.Color.WhiteSmoke
        Me.HeaderLabel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.HeaderLabel.Location = New System.Drawing.Point(45, 11)
        Me.HeaderLabel.Name = "lblHeader"
        Me.HeaderLabel.Size = New System.Drawing.Size(135, 13)
        Me.HeaderLabel.TabIndex = 0
        Me.HeaderLabel.Text = "Specify Report Criteria"
        '
        'DescriptionLabel
        '
        Me.DescriptionLabel.AutoSize = True
        Me.DescriptionLabel.BackColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.DescriptionLabel.Location = New System.Drawing.Point(56, 26)
        Me.DescriptionLabel.Name = "lblDescription"
        Me.DescriptionLabel.Size = New System.Drawing.Size(391, 13)
        Me.DescriptionLabel.TabIndex = 1
        Me.DescriptionLabel.Text = "Click Edit or double click a row to specify the criteria to filter report data (" & _
            "Optional)."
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
        Me.EditButton.Location = New System.Drawing.Point(568, 342)
        Me.EditButton.Name = "cmdEdit"
        Me.EditButton.Size = New System.Drawing.Size(59, 24)
        Me.EditButton.TabIndex = 6
        Me.EditButton.Text = "&Edit..."
        Me.EditButton.UseVisualStyleBackColor = True
        '
        'ApplyToButton
        '
        Me.ApplyToButton.Location = New System.Drawing.Point(9, 342)
        Me.ApplyToButton.Name = "cmdApplyTo"
        Me.ApplyToButton.Size = New System.Drawing.Size(75, 23)
        Me.ApplyToButton.TabIndex = 5
        Me.ApplyToButton.Text = "&Apply to..."
        '
        'LoadFromTaskButton
        '
        Me.LoadFromTaskButton.Location = New System.Drawing.Point(90, 342)
        Me.LoadFromTaskButton.Name = "cmdLoadFromTask"
        Me.LoadFromTaskButton.Size = New System.Drawing.Size(121, 23)
        Me.LoadFromTaskButton.TabIndex = 10
        Me.LoadFromTaskButton.Text = "Reset to &task settings"
        Me.LoadFromTaskButton.UseVisualStyleBackColor = True
        '
        'LoadFromCustomReportButton
        '
        Me.LoadFromCustomReportButton.Location = New System.Drawing.Point(217, 342)
        Me.LoadFromCustomReportButton.Name = "cmdLoadFromCustomReportMGR"
        Me.LoadFromCustomReportButton.Size = New System.Drawing.Size(165, 23)
        Me.LoadFromCustomReportButton.TabIndex = 9
        Me.LoadFromCustomReportButton.Text = "Reset to c&ustom report settings"
        Me.LoadFromCustomReportButton.UseVisualStyleBackColor = True
        '
        'CriteriaPage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.LoadFromTaskButton)
        Me.Controls.Add(Me.LoadFromCustomReportButton)
        Me.Controls.Add(Me.ApplyToButton)
        Me.Controls.Add(Me.EditButton)
        Me.Controls.Add(Me.SiteSummaryLabel)
        Me.Controls.Add(Me.ReportNameLabel)
        Me.Controls.Add(Me.CriteriaGrid)
        Me.Controls.Add(Me.TopPanel)
        Me.Controls.Add(Me.SeparatorGroup)
        Me.Name = "PRCriteriaPage"
        Me.Size = New System.Drawing.Size(637, 369)
        CType(Me.CriteriaGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TopPanel.ResumeLayout(False)
        Me.TopPanel.PerformLayout()
        CType(Me.PageIconPicture, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BannerPicture, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents SiteSummaryLabel As System.Windows.Forms.Label
    Friend WithEvents ReportNameLabel As System.Windows.Forms.Label
    Friend WithEvents CriteriaGrid As System.Windows.Forms.DataGridView
    Friend WithEvents HeaderLabel As System.Windows.Forms.Label
    Friend WithEvents DescriptionLabel As System.Windows.Forms.Label
    Friend WithEvents TopPanel As System.Windows.Forms.Panel
    Friend WithEvents PageIconPicture As System.Windows.Forms.PictureBox
    Friend WithEvents BannerPicture As System.Windows.Forms.PictureBox
    Friend WithEvents SeparatorGroup As System.Windows.Forms.GroupBox
    Friend WithEvents EditButton As System.Windows.Forms.Button
    Friend WithEvents ApplyToButton As System.Windows.Forms.Button
    Friend WithEvents LoadFromTaskButton As System.Windows.Forms.Button
    Friend WithEvents LoadFromCustomReportButton As System.Windows.Forms.Button

End Class
