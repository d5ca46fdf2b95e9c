<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ReportSelectionPage3
    Inherits UiFramework.WizardPageBase

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <Global.System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As New System.ComponentModel.ComponentResourceManager(GetType(ReportSelectionPage3))
        Me.ReportsTree = New System.Windows.Forms.TreeView()
        Me.TreePanel = New System.Windows.Forms.Panel()
        Me.ReportMenuPanel = New System.Windows.Forms.Panel()
        Me.PropertiesPanel = New System.Windows.Forms.Panel()
        Me.FieldsPanel = New System.Windows.Forms.Panel()
        Me.FieldsTree = New System.Windows.Forms.TreeView()
        Me.FieldsLabel = New System.Windows.Forms.Label()
        Me.SeparatorPanel = New System.Windows.Forms.Panel()
        Me.DescriptionPanel = New System.Windows.Forms.Panel()
        Me.DescriptionLabel = New System.Windows.Forms.Label()
        Me.ReportDescriptionLabel = New System.Windows.Forms.Label()
        Me.ReportIcons = New System.Windows.Forms.ImageList(Me.components)
        Me.TreePanel.SuspendLayout()
        Me.ReportMenuPanel.SuspendLayout()
        Me.PropertiesPanel.SuspendLayout()
        Me.FieldsPanel.SuspendLayout()
        Me.DescriptionPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'Tvw_Reports
        '
        Me.ReportsTree.BackColor = System.Drawing.Color.WhiteSmoke
        Me.ReportsTree.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ReportsTree.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ReportsTree.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ReportsTree.FullRowSelect = True
        Me.ReportsTree.HideSelection = False
        Me.ReportsTree.ImeMode = System.Windows.Forms.ImeMode.[On]
        Me.ReportsTree.Indent = 19
        Me.ReportsTree.ItemHeight = 18
        Me.ReportsTree.Location = New System.Drawing.Point(1, 1)
        Me.ReportsTree.Name = "Tvw_Reports"
        Me.ReportsTree.ShowRootLines = False
        Me.ReportsTree.Size = New System.Drawing.Size(237, 293)
        Me.ReportsTree.TabIndex = 0
        '
        'PanelTv
        '
        Me.TreePanel.BackColor = System.Drawing.SystemColors.Window
        Me.TreePanel.Controls.Add(Me.ReportsTree)
        Me.TreePanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreePanel.Location = New System.Drawing.Point(0, 0)
        Me.TreePanel.Name = "PanelTv"
        Me.TreePanel.Padding = New System.Windows.Forms.Padding(1)
        Me.TreePanel.Size = New System.Drawing.Size(239, 295)
        Me.TreePanel.TabIndex = 0
        '
        'pnlReportMenu
        '
        Me.ReportMenuPanel.Controls.Add(Me.TreePanel)
        Me.ReportMenuPanel.Controls.Add(Me.PropertiesPanel)
        Me.ReportMenuPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ReportMenuPanel.Location = New System.Drawing.Point(0, 0)
        Me.ReportMenuPanel.Name = "pnlReportMenu"
        Me.ReportMenuPanel.Size = New System.Drawing.Size(497, 295)
        Me.ReportMenuPanel.TabIndex = 4
        '
        'PanelProperties
        '
        Me.PropertiesPanel.BackColor = System.Drawing.SystemColors.Window
        Me.PropertiesPanel.Controls.Add(Me.FieldsPanel)
        Me.PropertiesPanel.Controls.Add(Me.SeparatorPanel)
        Me.PropertiesPanel.Controls.Add(Me.DescriptionPanel)
        Me.PropertiesPanel.Dock = System.Windows.Forms.DockStyle.Right
        Me.PropertiesPanel.Location = New System.Drawing.Point(239, 0)
        Me.PropertiesPanel.Name = "PanelProperties"
        Me.PropertiesPanel.Padding = New System.Windows.Forms.Padding(1)
        Me.PropertiesPanel.Size = New System.Drawing.Size(258, 295)
        Me.PropertiesPanel.TabIndex = 2
        '
        'PanelFields
        '
        Me.FieldsPanel.BackColor = System.Drawing.SystemColors.Control
        Me.FieldsPanel.Controls.Add(Me.FieldsTree)
        Me.FieldsPanel.Controls.Add(Me.FieldsLabel)
        Me.FieldsPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FieldsPanel.Location = New System.Drawing.Point(1, 92)
        Me.FieldsPanel.Name = "PanelFields"
        Me.FieldsPanel.Padding = New System.Windows.Forms.Padding(1)
        Me.FieldsPanel.Size = New System.Drawing.Size(256, 202)
        Me.FieldsPanel.TabIndex = 7
        '
        'TvFields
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
        Me.FieldsTree.Size = New System.Drawing.Size(254, 185)
        Me.FieldsTree.TabIndex = 1
        Me.FieldsTree.TabStop = False
        '
        'lblField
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
        'PanelSeperater
        '
        Me.SeparatorPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.SeparatorPanel.Location = New System.Drawing.Point(1, 86)
        Me.SeparatorPanel.Name = "PanelSeperater"
        Me.SeparatorPanel.Size = New System.Drawing.Size(256, 6)
        Me.SeparatorPanel.TabIndex = 10
        '
        'PanelDescription
        '
        Me.DescriptionPanel.BackColor = System.Drawing.SystemColors.Control
        Me.DescriptionPanel.Controls.Add(Me.DescriptionLabel)
        Me.DescriptionPanel.Controls.Add(Me.ReportDescriptionLabel)
        Me.DescriptionPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.DescriptionPanel.Location = New System.Drawing.Point(1, 1)
        Me.DescriptionPanel.Name = "PanelDescription"
        Me.DescriptionPanel.Padding = New System.Windows.Forms.Padding(1)
        Me.DescriptionPanel.Size = New System.Drawing.Size(256, 85)
        Me.DescriptionPanel.TabIndex = 6
        '
        'lblDescription
        '
        Me.DescriptionLabel.BackColor = System.Drawing.SystemColors.Window
        Me.DescriptionLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DescriptionLabel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DescriptionLabel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.DescriptionLabel.Location = New System.Drawing.Point(1, 16)
        Me.DescriptionLabel.Name = "lblDescription"
        Me.DescriptionLabel.Size = New System.Drawing.Size(254, 68)
        Me.DescriptionLabel.TabIndex = 0
        '
        'lblReportDesc
        '
        Me.ReportDescriptionLabel.BackColor = System.Drawing.SystemColors.Control
        Me.ReportDescriptionLabel.Dock = System.Windows.Forms.DockStyle.Top
        Me.ReportDescriptionLabel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ReportDescriptionLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ReportDescriptionLabel.Image = CType(resources.GetObject("lblReportDesc.Image"), System.Drawing.Image)
        Me.ReportDescriptionLabel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.ReportDescriptionLabel.Location = New System.Drawing.Point(1, 1)
        Me.ReportDescriptionLabel.Name = "lblReportDesc"
        Me.ReportDescriptionLabel.Size = New System.Drawing.Size(254, 15)
        Me.ReportDescriptionLabel.TabIndex = 1
        Me.ReportDescriptionLabel.Text = "Description: "
        '
        'ImageList1
        '
        Me.ReportIcons.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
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
        'ReportSelectionPage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.Controls.Add(Me.ReportMenuPanel)
        Me.SetDescription("Select a report for which you want to collect data.")
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "ReportSelectionPage"
        Me.Size = New System.Drawing.Size(497, 295)
        Me.SetTitle("Select a report")
        Me.TreePanel.ResumeLayout(False)
        Me.ReportMenuPanel.ResumeLayout(False)
        Me.PropertiesPanel.ResumeLayout(False)
        Me.FieldsPanel.ResumeLayout(False)
        Me.DescriptionPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ReportsTree As System.Windows.Forms.TreeView
    Friend WithEvents TreePanel As System.Windows.Forms.Panel
    Friend WithEvents ReportMenuPanel As System.Windows.Forms.Panel
    Friend WithEvents PropertiesPanel As System.Windows.Forms.Panel
    Friend WithEvents FieldsPanel As System.Windows.Forms.Panel
    Friend WithEvents FieldsTree As System.Windows.Forms.TreeView
    Friend WithEvents FieldsLabel As System.Windows.Forms.Label
    Friend WithEvents SeparatorPanel As System.Windows.Forms.Panel
    Friend WithEvents DescriptionPanel As System.Windows.Forms.Panel
    Friend WithEvents DescriptionLabel As System.Windows.Forms.Label
    Friend WithEvents ReportDescriptionLabel As System.Windows.Forms.Label
    Friend WithEvents ReportIcons As System.Windows.Forms.ImageList
End Class
