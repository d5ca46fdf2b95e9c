<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ReportSelectionPage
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ReportSelectionPage))
        Me.ReportIcons = New System.Windows.Forms.ImageList(Me.components)
        Me.TopPanel = New System.Windows.Forms.Panel
        Me.HeaderDescriptionLabel = New System.Windows.Forms.Label
        Me.HeaderLabel = New System.Windows.Forms.Label
        Me.PicHeaderIcon = New System.Windows.Forms.PictureBox
        Me.PicHeader = New System.Windows.Forms.PictureBox
        Me.MainPanel = New System.Windows.Forms.Panel
        Me.ReportMenuPanel = New System.Windows.Forms.Panel
        Me.PanelTv = New System.Windows.Forms.Panel
        Me.ReportTree = New System.Windows.Forms.TreeView
        Me.PropertiesPanel = New System.Windows.Forms.Panel
        Me.FieldsPanel = New System.Windows.Forms.Panel
        Me.FieldsTree = New System.Windows.Forms.TreeView
        Me.FieldsLabel = New System.Windows.Forms.Label
        Me.SeparatorPanel = New System.Windows.Forms.Panel
        Me.DescriptionPanel = New System.Windows.Forms.Panel
        Me.DescriptionBox = New System.Windows.Forms.TextBox
        Me.DescriptionLabel = New System.Windows.Forms.Label
        Me.SeparatorGroup = New System.Windows.Forms.GroupBox
        Me.TopPanel.SuspendLayout()
        CType(Me.PicHeaderIcon, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicHeader, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MainPanel.SuspendLayout()
        Me.ReportMenuPanel.SuspendLayout()
        Me.PanelTv.SuspendLayout()
        Me.PropertiesPanel.SuspendLayout()
        Me.FieldsPanel.SuspendLayout()
        Me.DescriptionPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'ReportIcons
        '
        Me.ReportIcons.ImageStream = CType(resources.GetObject("ImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ReportIcons.TransparentColor = System.Drawing.Color.Magenta
        Me.ReportIcons.Images.SetKeyName(0, "web_server.ico")
        Me.ReportIcons.Images.SetKeyName(1, "")
        Me.ReportIcons.Images.SetKeyName(2, "wi0064-48.ico")
        Me.ReportIcons.Images.SetKeyName(3, "url.ico")
        Me.ReportIcons.Images.SetKeyName(4, "files.ico")
        Me.ReportIcons.Images.SetKeyName(5, "")
        Me.ReportIcons.Images.SetKeyName(6, "Tabelle.ico")
        Me.ReportIcons.Images.SetKeyName(7, "")
        Me.ReportIcons.Images.SetKeyName(8, "0100.ico")
        '
        'TopPanel
        '
        Me.TopPanel.Controls.Add(Me.HeaderDescriptionLabel)
        Me.TopPanel.Controls.Add(Me.HeaderLabel)
        Me.TopPanel.Controls.Add(Me.PicHeaderIcon)
        Me.TopPanel.Controls.Add(Me.PicHeader)
        Me.TopPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.TopPanel.Location = New System.Drawing.Point(0, 0)
        Me.TopPanel.Name = "TopPanel"
        Me.TopPanel.Size = New System.Drawing.Size(637, 47)
        Me.TopPanel.TabIndex = 1
        '
        'HeaderDescriptionLabel
        '
        Me.HeaderDescriptionLabel.AutoSize = True
        Me.HeaderDescriptionLabel.BackColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.HeaderDescriptionLabel.Location = New System.Drawing.Point(74, 26)
        Me.HeaderDescriptionLabel.Name = "lblHeaderDescription"
        Me.HeaderDescriptionLabel.Size = New System.Drawing.Size(409, 13)
        Me.HeaderDescriptionLabel.TabIndex = 5
        Me.HeaderDescriptionLabel.Text = "Select a report to be used as template to create custom report. Click Next to pro" & _
            "ceed."
        '
        'HeaderLabel
        '
        Me.HeaderLabel.AutoSize = True
        Me.HeaderLabel.BackColor = System.Drawing.Color.WhiteSmoke
        Me.HeaderLabel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.HeaderLabel.Location = New System.Drawing.Point(42, 8)
        Me.HeaderLabel.Name = "lblHeader"
        Me.HeaderLabel.Size = New System.Drawing.Size(84, 13)
        Me.HeaderLabel.TabIndex = 4
        Me.HeaderLabel.Text = "Select Report"
        '
        'PicHeaderIcon
        '
        Me.PicHeaderIcon.Image = CType(resources.GetObject("picHeaderIcon.Image"), System.Drawing.Image)
        Me.PicHeaderIcon.Location = New System.Drawing.Point(8, 10)
        Me.PicHeaderIcon.Name = "picHeaderIcon"
        Me.PicHeaderIcon.Size = New System.Drawing.Size(28, 31)
        Me.PicHeaderIcon.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PicHeaderIcon.TabIndex = 3
        Me.PicHeaderIcon.TabStop = False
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
        'MainPanel
        '
        Me.MainPanel.Controls.Add(Me.ReportMenuPanel)
        Me.MainPanel.Location = New System.Drawing.Point(0, 52)
        Me.MainPanel.Name = "MainPanel"
        Me.MainPanel.Size = New System.Drawing.Size(637, 314)
        Me.MainPanel.TabIndex = 3
        '
        'ReportMenuPanel
        '
        Me.ReportMenuPanel.Controls.Add(Me.PanelTv)
        Me.ReportMenuPanel.Controls.Add(Me.PropertiesPanel)
        Me.ReportMenuPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ReportMenuPanel.Location = New System.Drawing.Point(0, 0)
        Me.ReportMenuPanel.Name = "pnlReportMenu"
        Me.ReportMenuPanel.Size = New System.Drawing.Size(637, 314)
        Me.ReportMenuPanel.TabIndex = 5
        '
        'PanelTv
        '
        Me.PanelTv.BackColor = System.Drawing.SystemColors.Window
        Me.PanelTv.Controls.Add(Me.ReportTree)
        Me.PanelTv.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelTv.Location = New System.Drawing.Point(0, 0)
        Me.PanelTv.Name = "PanelTv"
        Me.PanelTv.Padding = New System.Windows.Forms.Padding(1)
        Me.PanelTv.Size = New System.Drawing.Size(379, 314)
        Me.PanelTv.TabIndex = 0
        '
        'ReportTree
        '
        Me.ReportTree.BackColor = System.Drawing.Color.WhiteSmoke
        Me.ReportTree.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ReportTree.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ReportTree.FullRowSelect = True
        Me.ReportTree.HideSelection = False
        Me.ReportTree.ImageIndex = 0
        Me.ReportTree.ImageList = Me.ReportIcons
        Me.ReportTree.ImeMode = System.Windows.Forms.ImeMode.[On]
        Me.ReportTree.Indent = 19
        Me.ReportTree.ItemHeight = 18
        Me.ReportTree.Location = New System.Drawing.Point(1, 1)
        Me.ReportTree.Name = "tvwReports"
        Me.ReportTree.SelectedImageIndex = 0
        Me.ReportTree.Size = New System.Drawing.Size(377, 312)
        Me.ReportTree.TabIndex = 1
        '
        'PropertiesPanel
        '
        Me.PropertiesPanel.BackColor = System.Drawing.SystemColors.Window
        Me.PropertiesPanel.Controls.Add(Me.FieldsPanel)
        Me.PropertiesPanel.Controls.Add(Me.SeparatorPanel)
        Me.PropertiesPanel.Controls.Add(Me.DescriptionPanel)
        Me.PropertiesPanel.Dock = System.Windows.Forms.DockStyle.Right
        Me.PropertiesPanel.Location = New System.Drawing.Point(379, 0)
        Me.PropertiesPanel.Name = "PanelProperties"
        Me.PropertiesPanel.Padding = New System.Windows.Forms.Padding(1)
        Me.PropertiesPanel.Size = New System.Drawing.Size(258, 314)
        Me.PropertiesPanel.TabIndex = 2
        '
        'FieldsPanel
        '
        Me.FieldsPanel.BackColor = System.Drawing.SystemColors.Control
        Me.FieldsPanel.Controls.Add(Me.FieldsTree)
        Me.FieldsPanel.Controls.Add(Me.FieldsLabel)
        Me.FieldsPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FieldsPanel.Location = New System.Drawing.Point(1, 92)
        Me.FieldsPanel.Name = "PanelFields"
        Me.FieldsPanel.Padding = New System.Windows.Forms.Padding(1)
        Me.FieldsPanel.Size = New System.Drawing.Size(256, 221)
        Me.FieldsPanel.TabIndex = 7
        '
        'FieldsTree
        '
        Me.FieldsTree.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.FieldsTree.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FieldsTree.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FieldsTree.ForeColor = System.Drawing.SystemColors.ControlText
        Me.FieldsTree.FullRowSelect = True
        Me.FieldsTree.Indent = 19
        Me.FieldsTree.ItemHeight = 16
        Me.FieldsTree.Location = New System.Drawing.Point(1, 16)
        Me.FieldsTree.Name = "TvFields"
        Me.FieldsTree.ShowLines = False
        Me.FieldsTree.ShowPlusMinus = False
        Me.FieldsTree.ShowRootLines = False
        Me.FieldsTree.Size = New System.Drawing.Size(254, 204)
        Me.FieldsTree.TabIndex = 3
        Me.FieldsTree.TabStop = False
        '
        'FieldsLabel
        '
        Me.FieldsLabel.BackColor = System.Drawing.SystemColors.Control
        Me.FieldsLabel.Dock = System.Windows.Forms.DockStyle.Top
        Me.FieldsLabel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FieldsLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.FieldsLabel.Image = CType(resources.GetObject("lblField.Image"), System.Drawing.Image)
        Me.FieldsLabel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.FieldsLabel.Location = New System.Drawing.Point(1, 1)
        Me.FieldsLabel.Name = "lblField"
        Me.FieldsLabel.Size = New System.Drawing.Size(254, 15)
        Me.FieldsLabel.TabIndex = 0
        Me.FieldsLabel.Text = "Fields: "
        '
        'SeparatorPanel
        '
        Me.SeparatorPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.SeparatorPanel.Location = New System.Drawing.Point(1, 86)
        Me.SeparatorPanel.Name = "PanelSeperater"
        Me.SeparatorPanel.Size = New System.Drawing.Size(256, 6)
        Me.SeparatorPanel.TabIndex = 10
        '
        'DescriptionPanel
        '
        Me.DescriptionPanel.BackColor = System.Drawing.SystemColors.Control
        Me.DescriptionPanel.Controls.Add(Me.DescriptionBox)
        Me.DescriptionPanel.Controls.Add(Me.DescriptionLabel)
        Me.DescriptionPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.DescriptionPanel.Location = New System.Drawing.Point(1, 1)
        Me.DescriptionPanel.Name = "PanelDescription"
        Me.DescriptionPanel.Padding = New System.Windows.Forms.Padding(1)
        Me.DescriptionPanel.Size = New System.Drawing.Size(256, 85)
        Me.DescriptionPanel.TabIndex = 6
        '
        'DescriptionBox
        '
        Me.DescriptionBox.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.DescriptionBox.Location = New System.Drawing.Point(1, 19)
        Me.DescriptionBox.Multiline = True
        Me.DescriptionBox.Name = "txtDescription"
        Me.DescriptionBox.ReadOnly = True
        Me.DescriptionBox.Size = New System.Drawing.Size(253, 66)
        Me.DescriptionBox.TabIndex = 2
        '
        'DescriptionLabel
        '
        Me.DescriptionLabel.BackColor = System.Drawing.SystemColors.Control
        Me.DescriptionLabel.Dock = System.Windows.Forms.DockStyle.Top
        Me.DescriptionLabel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DescriptionLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.DescriptionLabel.Image = CType(resources.GetObject("lblReportDesc.Image"), System.Drawing.Image)
        Me.DescriptionLabel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.DescriptionLabel.Location = New System.Drawing.Point(1, 1)
        Me.DescriptionLabel.Name = "lblReportDesc"
        Me.DescriptionLabel.Size = New System.Drawing.Size(254, 15)
        Me.DescriptionLabel.TabIndex = 1
        Me.DescriptionLabel.Text = "Description: "
        '
        'SeparatorGroup
        '
        Me.SeparatorGroup.Location = New System.Drawing.Point(0, 43)
        Me.SeparatorGroup.Name = "grpSep"
        Me.SeparatorGroup.Size = New System.Drawing.Size(640, 8)
        Me.SeparatorGroup.TabIndex = 3
        Me.SeparatorGroup.TabStop = False
        '
        'ReportSelectionPage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.MainPanel)
        Me.Controls.Add(Me.TopPanel)
        Me.Controls.Add(Me.SeparatorGroup)
        Me.Name = "CRReportSelectionPage"
        Me.Size = New System.Drawing.Size(637, 369)
        Me.TopPanel.ResumeLayout(False)
        Me.TopPanel.PerformLayout()
        CType(Me.PicHeaderIcon, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicHeader, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MainPanel.ResumeLayout(False)
        Me.ReportMenuPanel.ResumeLayout(False)
        Me.PanelTv.ResumeLayout(False)
        Me.PropertiesPanel.ResumeLayout(False)
        Me.FieldsPanel.ResumeLayout(False)
        Me.DescriptionPanel.ResumeLayout(False)
        Me.DescriptionPanel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ReportIcons As System.Windows.Forms.ImageList
    Friend WithEvents TopPanel As System.Windows.Forms.Panel
    Friend WithEvents PicHeader As System.Windows.Forms.PictureBox
    Friend WithEvents PicHeaderIcon As System.Windows.Forms.PictureBox
    Friend WithEvents MainPanel As System.Windows.Forms.Panel
    Friend WithEvents HeaderDescriptionLabel As System.Windows.Forms.Label
    Friend WithEvents HeaderLabel As System.Windows.Forms.Label
    Friend WithEvents SeparatorGroup As System.Windows.Forms.GroupBox
    Friend WithEvents ReportMenuPanel As System.Windows.Forms.Panel
    Friend WithEvents PanelTv As System.Windows.Forms.Panel
    Friend WithEvents ReportTree As System.Windows.Forms.TreeView
    Friend WithEvents PropertiesPanel As System.Windows.Forms.Panel
    Friend WithEvents FieldsPanel As System.Windows.Forms.Panel
    Friend WithEvents FieldsTree As System.Windows.Forms.TreeView
    Friend WithEvents FieldsLabel As System.Windows.Forms.Label
    Friend WithEvents SeparatorPanel As System.Windows.Forms.Panel
    Friend WithEvents DescriptionPanel As System.Windows.Forms.Panel
    Friend WithEvents DescriptionLabel As System.Windows.Forms.Label
    Friend WithEvents DescriptionBox As System.Windows.Forms.TextBox
End Class
