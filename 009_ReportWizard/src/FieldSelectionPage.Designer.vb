<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class FieldSelectionPage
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FieldSelectionPage))
        Me.TopPanel = New System.Windows.Forms.Panel()
        Me.HeaderLabel = New System.Windows.Forms.Label()
        Me.PicPageIcon = New System.Windows.Forms.PictureBox()
        Me.PicHeader = New System.Windows.Forms.PictureBox()
        Me.SeparatorGroup = New System.Windows.Forms.GroupBox()
        Me.ReportLabel = New System.Windows.Forms.Label()
        Me.ReportNameLabel = New System.Windows.Forms.Label()
        Me.AvailableFieldsLabel = New System.Windows.Forms.Label()
        Me.SelectedFieldsLabel = New System.Windows.Forms.Label()
        Me.MoveLastButton = New System.Windows.Forms.Button()
        Me.MoveUpButton = New System.Windows.Forms.Button()
        Me.MoveFirstButton = New System.Windows.Forms.Button()
        Me.MoveDownButton = New System.Windows.Forms.Button()
        Me.RemoveFieldButton = New System.Windows.Forms.Button()
        Me.AddFieldButton = New System.Windows.Forms.Button()
        Me.FieldImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.SelectedFieldsList = New System.Windows.Forms.ListBox()
        Me.AvailableFieldsList = New System.Windows.Forms.ListBox()
        Me.HeaderDescriptionLabel = New System.Windows.Forms.Label()
        Me.TopPanel.SuspendLayout()
        CType(Me.PicPageIcon, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicHeader, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TopPanel
        '
        Me.TopPanel.Controls.Add(Me.HeaderDescriptionLabel)
        Me.TopPanel.Controls.Add(Me.HeaderLabel)
        Me.TopPanel.Controls.Add(Me.PicPageIcon)
        Me.TopPanel.Controls.Add(Me.PicHeader)
        Me.TopPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.TopPanel.Location = New System.Drawing.Point(0, 0)
        Me.TopPanel.Name = "TopPanel"
        Me.TopPanel.Size = New System.Drawing.Size(637, 47)
        Me.TopPanel.TabIndex = 0
        '
        'HeaderLabel
        '
        Me.HeaderLabel.AutoSize = True
        Me.HeaderLabel.BackColor = System.Drawing.Color.WhiteSmoke
        Me.HeaderLabel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.HeaderLabel.Location = New System.Drawing.Point(45, 5)
        Me.HeaderLabel.Name = "lblHeader"
        Me.HeaderLabel.Size = New System.Drawing.Size(126, 13)
        Me.HeaderLabel.TabIndex = 0
        Me.HeaderLabel.Text = "Select required fields"
        '
        'PicPageIcon
        '
        Me.PicPageIcon.Image = CType(resources.GetObject("PicPageIcon.Image"), System.Drawing.Image)
        Me.PicPageIcon.Location = New System.Drawing.Point(9, 7)
        Me.PicPageIcon.Name = "PicPageIcon"
        Me.PicPageIcon.Size = New System.Drawing.Size(30, 33)
        Me.PicPageIcon.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PicPageIcon.TabIndex = 3
        Me.PicPageIcon.TabStop = False
        '
        'PicHeader
        '
        Me.PicHeader.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PicHeader.Image = CType(resources.GetObject("PicHeader.Image"), System.Drawing.Image)
        Me.PicHeader.Location = New System.Drawing.Point(0, 0)
        Me.PicHeader.Name = "PicHeader"
        Me.PicHeader.Size = New System.Drawing.Size(637, 47)
        Me.PicHeader.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PicHeader.TabIndex = 1
        Me.PicHeader.TabStop = False
        '
        'SeparatorGroup
        '
        Me.SeparatorGroup.Location = New System.Drawing.Point(0, 43)
        Me.SeparatorGroup.Name = "grpSep"
        Me.SeparatorGroup.Size = New System.Drawing.Size(641, 8)
        Me.SeparatorGroup.TabIndex = 1
        Me.SeparatorGroup.TabStop = False
        '
        'ReportLabel
        '
        Me.ReportLabel.AutoSize = True
        Me.ReportLabel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ReportLabel.Location = New System.Drawing.Point(19, 69)
        Me.ReportLabel.Name = "lblReport"
        Me.ReportLabel.Size = New System.Drawing.Size(84, 13)
        Me.ReportLabel.TabIndex = 0
        Me.ReportLabel.Text = "Report Name:"
        '
        'ReportNameLabel
        '
        Me.ReportNameLabel.AutoSize = True
        Me.ReportNameLabel.Location = New System.Drawing.Point(101, 69)
        Me.ReportNameLabel.Name = "lblReportName"
        Me.ReportNameLabel.Size = New System.Drawing.Size(71, 13)
        Me.ReportNameLabel.TabIndex = 0
        Me.ReportNameLabel.Text = "Site Summary"
        '
        'AvailableFieldsLabel
        '
        Me.AvailableFieldsLabel.AutoSize = True
        Me.AvailableFieldsLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AvailableFieldsLabel.Location = New System.Drawing.Point(19, 100)
        Me.AvailableFieldsLabel.Name = "lblFields"
        Me.AvailableFieldsLabel.Size = New System.Drawing.Size(100, 13)
        Me.AvailableFieldsLabel.TabIndex = 1
        Me.AvailableFieldsLabel.Text = "Available &Fields:"
        '
        'SelectedFieldsLabel
        '
        Me.SelectedFieldsLabel.AutoSize = True
        Me.SelectedFieldsLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SelectedFieldsLabel.Location = New System.Drawing.Point(325, 100)
        Me.SelectedFieldsLabel.Name = "lblSelectedFields"
        Me.SelectedFieldsLabel.Size = New System.Drawing.Size(98, 13)
        Me.SelectedFieldsLabel.TabIndex = 5
        Me.SelectedFieldsLabel.Text = "&Selected Fields:"
        '
        'MoveLastButton
        '
        Me.MoveLastButton.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.MoveLastButton.Image = CType(resources.GetObject("cmdMoveLast.Image"), System.Drawing.Image)
        Me.MoveLastButton.ImageAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.MoveLastButton.Location = New System.Drawing.Point(596, 259)
        Me.MoveLastButton.Name = "cmdMoveLast"
        Me.MoveLastButton.Size = New System.Drawing.Size(23, 23)
        Me.MoveLastButton.TabIndex = 10
        '
        'MoveUpButton
        '
        Me.MoveUpButton.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.MoveUpButton.Image = CType(resources.GetObject("cmdMoveUp.Image"), System.Drawing.Image)
        Me.MoveUpButton.Location = New System.Drawing.Point(596, 201)
        Me.MoveUpButton.Name = "cmdMoveUp"
        Me.MoveUpButton.Size = New System.Drawing.Size(23, 23)
        Me.MoveUpButton.TabIndex = 8
        '
        'MoveFirstButton
        '
        Me.MoveFirstButton.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.MoveFirstButton.Image = CType(resources.GetObject("cmdMoveFirst.Image"), System.Drawing.Image)
        Me.MoveFirstButton.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.MoveFirstButton.Location = New System.Drawing.Point(596, 172)
        Me.MoveFirstButton.Name = "cmdMoveFirst"
        Me.MoveFirstButton.Size = New System.Drawing.Size(23, 23)
        Me.MoveFirstButton.TabIndex = 7
        '
        'MoveDownButton
        '
        Me.MoveDownButton.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.MoveDownButton.Image = CType(resources.GetObject("cmdMoveDown.Image"), System.Drawing.Image)
        Me.MoveDownButton.Location = New System.Drawing.Point(596, 230)
        Me.MoveDownButton.Name = "cmdMoveDown"
        Me.MoveDownButton.Size = New System.Drawing.Size(23, 23)
        Me.MoveDownButton.TabIndex = 9
        '
        'RemoveFieldButton
        '
        Me.RemoveFieldButton.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.RemoveFieldButton.Image = CType(resources.GetObject("cmdRemoveField.Image"), System.Drawing.Image)
        Me.RemoveFieldButton.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.RemoveFieldButton.Location = New System.Drawing.Point(292, 230)
        Me.RemoveFieldButton.Name = "cmdRemoveField"
        Me.RemoveFieldButton.Size = New System.Drawing.Size(25, 23)
        Me.RemoveFieldButton.TabIndex = 4
        '
        'AddFieldButton
        '
        Me.AddFieldButton.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.AddFieldButton.Image = CType(resources.GetObject("cmdAddField.Image"), System.Drawing.Image)
        Me.AddFieldButton.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.AddFieldButton.Location = New System.Drawing.Point(292, 201)
        Me.AddFieldButton.Name = "cmdAddField"
        Me.AddFieldButton.Size = New System.Drawing.Size(25, 23)
        Me.AddFieldButton.TabIndex = 3
        '
        'FieldImageList
        '
        Me.FieldImageList.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.FieldImageList.TransparentColor = System.Drawing.Color.Transparent
        Me.FieldImageList.Images.SetKeyName(0, "")
        Me.FieldImageList.Images.SetKeyName(1, "")
        Me.FieldImageList.Images.SetKeyName(2, "")
        Me.FieldImageList.Images.SetKeyName(3, "")
        '
        'SelectedFieldsList
        '
        Me.SelectedFieldsList.FormattingEnabled = True
        Me.SelectedFieldsList.Location = New System.Drawing.Point(328, 122)
        Me.SelectedFieldsList.Name = "lstSelectedFields"
        Me.SelectedFieldsList.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.SelectedFieldsList.Size = New System.Drawing.Size(262, 225)
        Me.SelectedFieldsList.TabIndex = 6
        '
        'AvailableFieldsList
        '
        Me.AvailableFieldsList.FormattingEnabled = True
        Me.AvailableFieldsList.Location = New System.Drawing.Point(24, 122)
        Me.AvailableFieldsList.Name = "lstFields"
        Me.AvailableFieldsList.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.AvailableFieldsList.Size = New System.Drawing.Size(262, 225)
        Me.AvailableFieldsList.TabIndex = 2
        '
        'HeaderDescriptionLabel
        '
        Me.HeaderDescriptionLabel.BackColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.HeaderDescriptionLabel.Location = New System.Drawing.Point(56, 19)
        Me.HeaderDescriptionLabel.Name = "lblHeaderDesc"
        Me.HeaderDescriptionLabel.Size = New System.Drawing.Size(563, 26)
        Me.HeaderDescriptionLabel.TabIndex = 1
        Me.HeaderDescriptionLabel.Text = "Select required fields from the available fields. You can use the up-down buttons" & _
            " to order fields in the selected field list. Click Next to proceed."
        '
        'FieldSelectionPage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.AvailableFieldsList)
        Me.Controls.Add(Me.SelectedFieldsList)
        Me.Controls.Add(Me.MoveUpButton)
        Me.Controls.Add(Me.MoveFirstButton)
        Me.Controls.Add(Me.MoveDownButton)
        Me.Controls.Add(Me.MoveLastButton)
        Me.Controls.Add(Me.SelectedFieldsLabel)
        Me.Controls.Add(Me.AvailableFieldsLabel)
        Me.Controls.Add(Me.RemoveFieldButton)
        Me.Controls.Add(Me.AddFieldButton)
        Me.Controls.Add(Me.ReportNameLabel)
        Me.Controls.Add(Me.ReportLabel)
        Me.Controls.Add(Me.TopPanel)
        Me.Controls.Add(Me.SeparatorGroup)
        Me.Name = "CRFieldsSelectionPage"
        Me.Size = New System.Drawing.Size(637, 369)
        Me.TopPanel.ResumeLayout(False)
        Me.TopPanel.PerformLayout()
        CType(Me.PicPageIcon, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicHeader, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TopPanel As System.Windows.Forms.Panel

    Friend WithEvents PicPageIcon As System.Windows.Forms.PictureBox
    Friend WithEvents PicHeader As System.Windows.Forms.PictureBox
    Friend WithEvents SeparatorGroup As System.Windows.Forms.GroupBox
    Friend WithEvents HeaderLabel As System.Windows.Forms.Label
    Friend WithEvents ReportLabel As System.Windows.Forms.Label
    Friend WithEvents ReportNameLabel As System.Windows.Forms.Label
    Friend WithEvents AddFieldButton As System.Windows.Forms.Button
    Friend WithEvents RemoveFieldButton As System.Windows.Forms.Button
    Friend WithEvents AvailableFieldsLabel As System.Windows.Forms.Label
    Friend WithEvents SelectedFieldsLabel As System.Windows.Forms.Label
    Friend WithEvents MoveUpButton As System.Windows.Forms.Button
    Friend WithEvents MoveFirstButton As System.Windows.Forms.Button
    Friend WithEvents MoveDownButton As System.Windows.Forms.Button
    Friend WithEvents MoveLastButton As System.Windows.Forms.Button
    Friend WithEvents FieldImageList As System.Windows.Forms.ImageList
    Friend WithEvents SelectedFieldsList As System.Windows.Forms.ListBox
    Friend WithEvents AvailableFieldsList As System.Windows.Forms.ListBox
    Friend WithEvents HeaderDescriptionLabel As System.Windows.Forms.Label

End Class
