<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PRReportSummaryPage
    Inherits UiFramework.WizardPageBase

    Friend WithEvents DescriptionLabel As System.Windows.Forms.Label
    Friend WithEvents HeaderLabel As System.Windows.Forms.Label
    Friend WithEvents SummaryPicture As System.Windows.Forms.PictureBox
    Friend WithEvents HeaderPicture As System.Windows.Forms.PictureBox
    Friend WithEvents FilterColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SeparatorGroup As System.Windows.Forms.GroupBox
    Friend WithEvents UrlColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ScopeColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TopPanel As System.Windows.Forms.Panel
    Friend WithEvents SummaryGrid As System.Windows.Forms.DataGridView
    Friend WithEvents ViewPicture As System.Windows.Forms.PictureBox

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PRReportSummaryPage))
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Me.DescriptionLabel = New System.Windows.Forms.Label
        Me.HeaderLabel = New System.Windows.Forms.Label
        Me.SummaryPicture = New System.Windows.Forms.PictureBox
        Me.HeaderPicture = New System.Windows.Forms.PictureBox
        Me.FilterColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.SeparatorGroup = New System.Windows.Forms.GroupBox
        Me.UrlColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.ScopeColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.TopPanel = New System.Windows.Forms.Panel
        Me.ViewPicture = New System.Windows.Forms.PictureBox
        Me.SummaryGrid = New System.Windows.Forms.DataGridView
        CType(Me.SummaryPicture, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.HeaderPicture, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TopPanel.SuspendLayout()
        CType(Me.ViewPicture, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SummaryGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'DescriptionLabel
        '
        Me.DescriptionLabel.AutoSize = True
        Me.DescriptionLabel.BackColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.DescriptionLabel.Location = New System.Drawing.Point(56, 26)
        Me.DescriptionLabel.Name = "lbldescription"
        Me.DescriptionLabel.Size = New System.Drawing.Size(514, 13)
        Me.DescriptionLabel.TabIndex = 7
        Me.DescriptionLabel.Text = "The following table shows the summary details of the selected report. Click Finis" & _
            "h to save the report settings."
        '
        'HeaderLabel
        '
        Me.HeaderLabel.AutoSize = True
        Me.HeaderLabel.BackColor = System.Drawing.Color.WhiteSmoke
        Me.HeaderLabel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.HeaderLabel.Location = New System.Drawing.Point(45, 11)
        Me.HeaderLabel.Name = "lblReportHeader"
        Me.HeaderLabel.Size = New System.Drawing.Size(104, 13)
        Me.HeaderLabel.TabIndex = 6
        Me.HeaderLabel.Text = "Report Summary"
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
        Me.TopPanel.Controls.Add(Me.HeaderLabel)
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
        'SummaryGrid
        '
        Me.SummaryGrid.AllowUserToAddRows = False
        Me.SummaryGrid.AllowUserToDeleteRows = False
        Me.SummaryGrid.BackgroundColor = System.Drawing.SystemColors.Window
        Me.SummaryGrid.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle4.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle4.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle4.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle4.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        Me.SummaryGrid.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle4
        Me.SummaryGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.SummaryGrid.ColumnHeadersVisible = False
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle5.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle5.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle5.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle5.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle5.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.SummaryGrid.DefaultCellStyle = DataGridViewCellStyle5
        Me.SummaryGrid.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.SummaryGrid.Location = New System.Drawing.Point(4, 56)
        Me.SummaryGrid.Name = "SummaryGrid"
        Me.SummaryGrid.ReadOnly = True
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle6.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle6.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle6.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle6.SelectionBackColor = System.Drawing.SystemColors.GradientInactiveCaption
        DataGridViewCellStyle6.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle6.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.SummaryGrid.RowHeadersDefaultCellStyle = DataGridViewCellStyle6
        Me.SummaryGrid.RowHeadersVisible = False
        DataGridViewCellStyle7.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.SummaryGrid.RowsDefaultCellStyle = DataGridViewCellStyle7
        Me.SummaryGrid.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.SummaryGrid.ShowCellErrors = False
        Me.SummaryGrid.Size = New System.Drawing.Size(628, 305)
        Me.SummaryGrid.TabIndex = 34
        '
        'PRReportSummaryPage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.SummaryGrid)
        Me.Controls.Add(Me.TopPanel)
        Me.Controls.Add(Me.SeparatorGroup)
        Me.Name = "PRReportSummaryPage"
        Me.Size = New System.Drawing.Size(637, 369)
        CType(Me.SummaryPicture, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.HeaderPicture, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TopPanel.ResumeLayout(False)
        Me.TopPanel.PerformLayout()
        CType(Me.ViewPicture, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SummaryGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
End Class
