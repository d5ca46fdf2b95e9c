<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ReportSummaryPage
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ReportSummaryPage))
        Me.DescriptionLabel = New System.Windows.Forms.Label
        Me.ReportHeaderLabel = New System.Windows.Forms.Label
        Me.FilterColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.SeparatorGroup = New System.Windows.Forms.GroupBox
        Me.UrlColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.ScopeColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.TopPanel = New System.Windows.Forms.Panel
        Me.ViewPicture = New System.Windows.Forms.PictureBox
        Me.SummaryPicture = New System.Windows.Forms.PictureBox
        Me.HeaderPicture = New System.Windows.Forms.PictureBox
        Me.TemplateNameLabel = New System.Windows.Forms.Label
        Me.TemplateNameTextBox = New System.Windows.Forms.TextBox
        Me.DescriptionTextBox = New System.Windows.Forms.TextBox
        Me.ReportDescriptionLabel = New System.Windows.Forms.Label
        Me.DetailsLabel = New System.Windows.Forms.Label
        Me.SettingsGrid = New System.Windows.Forms.DataGridView
        Me.TopPanel.SuspendLayout()
        CType(Me.ViewPicture, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SummaryPicture, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.HeaderPicture, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SettingsGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'DescriptionLabel
        '
        Me.DescriptionLabel.AutoSize = True
        Me.DescriptionLabel.BackColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.DescriptionLabel.Location = New System.Drawing.Point(56, 25)
        Me.DescriptionLabel.Name = "lbldescription"
        Me.DescriptionLabel.Size = New System.Drawing.Size(508, 13)
        Me.DescriptionLabel.TabIndex = 7
        Me.DescriptionLabel.Text = "The following table shows the summary details of the custom report. Click Finish " & _
            "to save the report settings."
        '
        'ReportHeaderLabel
        '
        Me.ReportHeaderLabel.AutoSize = True
        Me.ReportHeaderLabel.BackColor = System.Drawing.Color.WhiteSmoke
        Me.ReportHeaderLabel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ReportHeaderLabel.Location = New System.Drawing.Point(45, 7)
        Me.ReportHeaderLabel.Name = "lblReportHeader"
        Me.ReportHeaderLabel.Size = New System.Drawing.Size(104, 13)
        Me.ReportHeaderLabel.TabIndex = 6
        Me.ReportHeaderLabel.Text = "Report Summary"
        '
        'FilterColumn
        '
        Me.FilterColumn.HeaderText = "Filter"
        Me.FilterColumn.Name = "FilterColumn"
        Me.FilterColumn.ReadOnly = True
        '
        'SeparatorGroup
        '
        Me.SeparatorGroup.Location = New System.Drawing.Point(-1, 43)
        Me.SeparatorGroup.Name = "grpSep"
        Me.SeparatorGroup.Size = New System.Drawing.Size(645, 8)
        Me.SeparatorGroup.TabIndex = 22
        Me.SeparatorGroup.TabStop = False
        '
        'UrlColumn
        '
        Me.UrlColumn.HeaderText = "URL"
        Me.UrlColumn.Name = "URLColumn"
        Me.UrlColumn.ReadOnly = True
        '
        'ScopeColumn
        '
        Me.ScopeColumn.HeaderText = "Scope"
        Me.ScopeColumn.Name = "ScopeColumn"
        Me.ScopeColumn.ReadOnly = True
        '
        'TopPanel
        '
        Me.TopPanel.Controls.Add(Me.ViewPicture)
        Me.TopPanel.Controls.Add(Me.DescriptionLabel)
        Me.TopPanel.Controls.Add(Me.ReportHeaderLabel)
        Me.TopPanel.Controls.Add(Me.SummaryPicture)
        Me.TopPanel.Controls.Add(Me.HeaderPicture)
        Me.TopPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.TopPanel.Location = New System.Drawing.Point(0, 0)
        Me.TopPanel.Name = "TopPanel"
        Me.TopPanel.Size = New System.Drawing.Size(637, 47)
        Me.TopPanel.TabIndex = 21
        '
        'ViewPicture
        '
        Me.ViewPicture.BackColor = System.Drawing.SystemColors.Window
        Me.ViewPicture.Image = CType(resources.GetObject("picView.Image"), System.Drawing.Image)
        Me.ViewPicture.Location = New System.Drawing.Point(9, 15)
        Me.ViewPicture.Name = "picView"
        Me.ViewPicture.Size = New System.Drawing.Size(24, 24)
        Me.ViewPicture.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.ViewPicture.TabIndex = 8
        Me.ViewPicture.TabStop = False
        Me.ViewPicture.Visible = False
        '
        'SummaryPicture
        '
        Me.SummaryPicture.BackColor = System.Drawing.SystemColors.Window
        Me.SummaryPicture.Image = CType(resources.GetObject("picSummary.Image"), System.Drawing.Image)
        Me.SummaryPicture.Location = New System.Drawing.Point(9, 9)
        Me.SummaryPicture.Name = "picSummary"
        Me.SummaryPicture.Size = New System.Drawing.Size(32, 32)
        Me.SummaryPicture.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.SummaryPicture.TabIndex = 3
        Me.SummaryPicture.TabStop = False
        '
        'HeaderPicture
        '
        Me.HeaderPicture.Dock = System.Windows.Forms.DockStyle.Fill
        Me.HeaderPicture.Image = CType(resources.GetObject("picHeader.Image"), System.Drawing.Image)
        Me.HeaderPicture.Location = New System.Drawing.Point(0, 0)
        Me.HeaderPicture.Name = "picHeader"
        Me.HeaderPicture.Size = New System.Drawing.Size(637, 47)
        Me.HeaderPicture.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.HeaderPicture.TabIndex = 1
        Me.HeaderPicture.TabStop = False
        '
        'TemplateNameLabel
        '
        Me.TemplateNameLabel.AutoSize = True
        Me.TemplateNameLabel.Location = New System.Drawing.Point(13, 66)
        Me.TemplateNameLabel.Name = "lblTemplateName"
        Me.TemplateNameLabel.Size = New System.Drawing.Size(111, 13)
        Me.TemplateNameLabel.TabIndex = 1
        Me.TemplateNameLabel.Text = "Custom Report &Name:"
        '
        'TemplateNameTextBox
        '
        Me.TemplateNameTextBox.Location = New System.Drawing.Point(137, 62)
        Me.TemplateNameTextBox.MaxLength = 255
        Me.TemplateNameTextBox.Name = "txtTemplateName"
        Me.TemplateNameTextBox.Size = New System.Drawing.Size(482, 20)
        Me.TemplateNameTextBox.TabIndex = 2
        '
        'DescriptionTextBox
        '
        Me.DescriptionTextBox.Location = New System.Drawing.Point(137, 93)
        Me.DescriptionTextBox.Name = "txtDescription"
        Me.DescriptionTextBox.Size = New System.Drawing.Size(482, 20)
        Me.DescriptionTextBox.TabIndex = 4
        '
        'ReportDescriptionLabel
        '
        Me.ReportDescriptionLabel.AutoSize = True
        Me.ReportDescriptionLabel.Location = New System.Drawing.Point(13, 100)
        Me.ReportDescriptionLabel.Name = "lblReportDescription"
        Me.ReportDescriptionLabel.Size = New System.Drawing.Size(98, 13)
        Me.ReportDescriptionLabel.TabIndex = 3
        Me.ReportDescriptionLabel.Text = "Report &Description:"
        '
        'DetailsLabel
        '
        Me.DetailsLabel.AutoSize = True
        Me.DetailsLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DetailsLabel.Location = New System.Drawing.Point(13, 134)
        Me.DetailsLabel.Name = "lblDetails"
        Me.DetailsLabel.Size = New System.Drawing.Size(45, 13)
        Me.DetailsLabel.TabIndex = 5
        Me.DetailsLabel.Text = "&Details: "
        '
        'SettingsGrid
        '
        Me.SettingsGrid.AllowUserToAddRows = False
        Me.SettingsGrid.AllowUserToDeleteRows = False
        Me.SettingsGrid.AllowUserToOrderColumns = True
        Me.SettingsGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.SettingsGrid.ColumnHeadersVisible = False
        Me.SettingsGrid.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.SettingsGrid.Location = New System.Drawing.Point(25, 152)
        Me.SettingsGrid.Name = "dbgReportSettings"
        Me.SettingsGrid.RowHeadersVisible = False
        Me.SettingsGrid.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.SettingsGrid.Size = New System.Drawing.Size(594, 205)
        Me.SettingsGrid.TabIndex = 23
        '
        'ReportSummaryPage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.SettingsGrid)
        Me.Controls.Add(Me.DetailsLabel)
        Me.Controls.Add(Me.DescriptionTextBox)
        Me.Controls.Add(Me.ReportDescriptionLabel)
        Me.Controls.Add(Me.TemplateNameTextBox)
        Me.Controls.Add(Me.TemplateNameLabel)
        Me.Controls.Add(Me.TopPanel)
        Me.Controls.Add(Me.SeparatorGroup)
        Me.Name = "CRReportSummaryPage"
        Me.Size = New System.Drawing.Size(637, 369)
        Me.TopPanel.ResumeLayout(False)
        Me.TopPanel.PerformLayout()
        CType(Me.ViewPicture, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SummaryPicture, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.HeaderPicture, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SettingsGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents DescriptionLabel As System.Windows.Forms.Label
    Friend WithEvents ReportHeaderLabel As System.Windows.Forms.Label
    Friend WithEvents SummaryPicture As System.Windows.Forms.PictureBox
    Friend WithEvents HeaderPicture As System.Windows.Forms.PictureBox
    Friend WithEvents FilterColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SeparatorGroup As System.Windows.Forms.GroupBox
    Friend WithEvents UrlColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ScopeColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TopPanel As System.Windows.Forms.Panel
    Friend WithEvents ViewPicture As System.Windows.Forms.PictureBox
    Friend WithEvents TemplateNameLabel As System.Windows.Forms.Label
    Friend WithEvents TemplateNameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents DescriptionTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ReportDescriptionLabel As System.Windows.Forms.Label
    Friend WithEvents DetailsLabel As System.Windows.Forms.Label
    Friend WithEvents SettingsGrid As System.Windows.Forms.DataGridView

End Class
