<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class WebApplicationForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(WebApplicationForm))
        Me.PanelInput = New System.Windows.Forms.Panel
        Me.ComboGroupBy = New System.Windows.Forms.ComboBox
        Me.LabelGroupBy = New System.Windows.Forms.Label
        Me.TextScope = New System.Windows.Forms.TextBox
        Me.LabelScope = New System.Windows.Forms.Label
        Me.TextUrl = New System.Windows.Forms.TextBox
        Me.TextReportName = New System.Windows.Forms.TextBox
        Me.LabelReportName = New System.Windows.Forms.Label
        Me.LabelUrl = New System.Windows.Forms.Label
        Me.PanelVsGrid = New System.Windows.Forms.Panel
        Me.GridVirtualServer = New System.Windows.Forms.DataGridView
        Me.PanelDays = New System.Windows.Forms.Panel
        Me.LabelDateRange = New System.Windows.Forms.Label
        Me.PanelButtons = New System.Windows.Forms.Panel
        Me.ButtonModify = New System.Windows.Forms.Button
        Me.ButtonGo = New System.Windows.Forms.Button
        Me.LabelLast = New System.Windows.Forms.Label
        Me.PanelInput.SuspendLayout()
        Me.PanelVsGrid.SuspendLayout()
        CType(Me.GridVirtualServer, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelDays.SuspendLayout()
        Me.PanelButtons.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelInput
        '
        Me.PanelInput.AccessibleRole = System.Windows.Forms.AccessibleRole.None
        Me.PanelInput.BackColor = System.Drawing.SystemColors.Control
        Me.PanelInput.Controls.Add(Me.PanelDays)
        Me.PanelInput.Controls.Add(Me.ComboGroupBy)
        Me.PanelInput.Controls.Add(Me.LabelGroupBy)
        Me.PanelInput.Controls.Add(Me.TextScope)
        Me.PanelInput.Controls.Add(Me.LabelScope)
        Me.PanelInput.Controls.Add(Me.TextUrl)
        Me.PanelInput.Controls.Add(Me.TextReportName)
        Me.PanelInput.Controls.Add(Me.LabelReportName)
        Me.PanelInput.Controls.Add(Me.LabelUrl)
        Me.PanelInput.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelInput.Location = New System.Drawing.Point(0, 0)
        Me.PanelInput.Name = "Panel_Input"
        Me.PanelInput.Size = New System.Drawing.Size(804, 36)
        Me.PanelInput.TabIndex = 0
        '
        'ComboGroupBy
        '
        Me.ComboGroupBy.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboGroupBy.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ComboGroupBy.Location = New System.Drawing.Point(70, 39)
        Me.ComboGroupBy.Name = "CmbGrpBy"
        Me.ComboGroupBy.Size = New System.Drawing.Size(140, 21)
        Me.ComboGroupBy.TabIndex = 7
        '
        'LabelGroupBy
        '
        Me.LabelGroupBy.AutoSize = True
        Me.LabelGroupBy.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelGroupBy.Location = New System.Drawing.Point(7, 40)
        Me.LabelGroupBy.Name = "lblGroupBy"
        Me.LabelGroupBy.Size = New System.Drawing.Size(66, 13)
        Me.LabelGroupBy.TabIndex = 6
        Me.LabelGroupBy.Text = "&Group by: "
        '
        'TextScope
        '
        Me.TextScope.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TextScope.Location = New System.Drawing.Point(588, 7)
        Me.TextScope.Name = "txtScope"
        Me.TextScope.ReadOnly = True
        Me.TextScope.Size = New System.Drawing.Size(199, 21)
        Me.TextScope.TabIndex = 5
        '
        'LabelScope
        '
        Me.LabelScope.AutoSize = True
        Me.LabelScope.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelScope.Location = New System.Drawing.Point(537, 9)
        Me.LabelScope.Name = "lblScope"
        Me.LabelScope.Size = New System.Drawing.Size(47, 13)
        Me.LabelScope.TabIndex = 4
        Me.LabelScope.Text = "&Scope:"
        '
        'TextUrl
        '
        Me.TextUrl.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TextUrl.Location = New System.Drawing.Point(320, 7)
        Me.TextUrl.Name = "txtURL"
        Me.TextUrl.ReadOnly = True
        Me.TextUrl.Size = New System.Drawing.Size(199, 21)
        Me.TextUrl.TabIndex = 3
        '
        'TextReportName
        '
        Me.TextReportName.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TextReportName.Location = New System.Drawing.Point(62, 7)
        Me.TextReportName.Name = "txtReportName"
        Me.TextReportName.ReadOnly = True
        Me.TextReportName.Size = New System.Drawing.Size(199, 21)
        Me.TextReportName.TabIndex = 1
        '
        'LabelReportName
        '
        Me.LabelReportName.AutoSize = True
        Me.LabelReportName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelReportName.Location = New System.Drawing.Point(7, 9)
        Me.LabelReportName.Name = "lblReportName"
        Me.LabelReportName.Size = New System.Drawing.Size(49, 13)
        Me.LabelReportName.TabIndex = 0
        Me.LabelReportName.Text = "&Report:"
        '
        'LabelUrl
        '
        Me.LabelUrl.AutoSize = True
        Me.LabelUrl.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelUrl.Location = New System.Drawing.Point(278, 9)
        Me.LabelUrl.Name = "lblURL"
        Me.LabelUrl.Size = New System.Drawing.Size(36, 13)
        Me.LabelUrl.TabIndex = 2
        Me.LabelUrl.Text = "&URL:"
        '
        'PanelVsGrid
        '
        Me.PanelVsGrid.Controls.Add(Me.GridVirtualServer)
        Me.PanelVsGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelVsGrid.Location = New System.Drawing.Point(0, 36)
        Me.PanelVsGrid.Name = "pnlVSGrid"
        Me.PanelVsGrid.Size = New System.Drawing.Size(804, 549)
        Me.PanelVsGrid.TabIndex = 26
        '
        'GridVirtualServer
        '
        Me.GridVirtualServer.AllowUserToAddRows = False
        Me.GridVirtualServer.AllowUserToDeleteRows = False
        Me.GridVirtualServer.AllowUserToResizeRows = False
        Me.GridVirtualServer.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.GridVirtualServer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GridVirtualServer.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.GridVirtualServer.Location = New System.Drawing.Point(0, 0)
        Me.GridVirtualServer.MultiSelect = False
        Me.GridVirtualServer.Name = "virtualserverGrid"
        Me.GridVirtualServer.ReadOnly = True
        Me.GridVirtualServer.RowHeadersVisible = False
        Me.GridVirtualServer.ShowEditingIcon = False
        Me.GridVirtualServer.Size = New System.Drawing.Size(804, 549)
        Me.GridVirtualServer.TabIndex = 0
        '
        'PanelDays
        '
        Me.PanelDays.Controls.Add(Me.LabelDateRange)
        Me.PanelDays.Controls.Add(Me.PanelButtons)
        Me.PanelDays.Controls.Add(Me.LabelLast)
        Me.PanelDays.Location = New System.Drawing.Point(281, 36)
        Me.PanelDays.Name = "DaysPanel"
        Me.PanelDays.Size = New System.Drawing.Size(212, 27)
        Me.PanelDays.TabIndex = 9
        Me.PanelDays.Visible = False
        '
        'LabelDateRange
        '
        Me.LabelDateRange.AutoSize = True
        Me.LabelDateRange.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelDateRange.Location = New System.Drawing.Point(0, 7)
        Me.LabelDateRange.Name = "lblDateRange"
        Me.LabelDateRange.Size = New System.Drawing.Size(74, 13)
        Me.LabelDateRange.TabIndex = 18
        Me.LabelDateRange.Text = "Date range:"
        '
        'PanelButtons
        '
        Me.PanelButtons.Controls.Add(Me.ButtonModify)
        Me.PanelButtons.Controls.Add(Me.ButtonGo)
        Me.PanelButtons.Dock = System.Windows.Forms.DockStyle.Right
        Me.PanelButtons.Location = New System.Drawing.Point(152, 0)
        Me.PanelButtons.Name = "Panel1"
        Me.PanelButtons.Size = New System.Drawing.Size(60, 27)
        Me.PanelButtons.TabIndex = 17
        '
        'ButtonModify
        '
        Me.ButtonModify.BackgroundImage = CType(resources.GetObject("cmdModify.BackgroundImage"), System.Drawing.Image)
        Me.ButtonModify.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.ButtonModify.Dock = System.Windows.Forms.DockStyle.Left
        Me.ButtonModify.FlatAppearance.BorderSize = 0
        Me.ButtonModify.Location = New System.Drawing.Point(0, 0)
        Me.ButtonModify.Name = "cmdModify"
        Me.ButtonModify.Size = New System.Drawing.Size(27, 27)
        Me.ButtonModify.TabIndex = 1
        Me.ButtonModify.UseVisualStyleBackColor = True
        '
        'ButtonGo
        '
        Me.ButtonGo.AccessibleRole = System.Windows.Forms.AccessibleRole.None
        Me.ButtonGo.BackgroundImage = CType(resources.GetObject("cmdGo.BackgroundImage"), System.Drawing.Image)
        Me.ButtonGo.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.ButtonGo.CausesValidation = False
        Me.ButtonGo.Dock = System.Windows.Forms.DockStyle.Right
        Me.ButtonGo.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.ButtonGo.Location = New System.Drawing.Point(33, 0)
        Me.ButtonGo.Name = "cmdGo"
        Me.ButtonGo.Size = New System.Drawing.Size(27, 27)
        Me.ButtonGo.TabIndex = 2
        Me.ButtonGo.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ButtonGo.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.ButtonGo.UseVisualStyleBackColor = True
        '
        'LabelLast
        '
        Me.LabelLast.AutoSize = True
        Me.LabelLast.Location = New System.Drawing.Point(75, 7)
        Me.LabelLast.Name = "lblLast"
        Me.LabelLast.Size = New System.Drawing.Size(62, 13)
        Me.LabelLast.TabIndex = 16
        Me.LabelLast.Text = "Last 7 days"
        '
        'WebApplicationForm
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.ClientSize = New System.Drawing.Size(804, 585)
        Me.Controls.Add(Me.PanelVsGrid)
        Me.Controls.Add(Me.PanelInput)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Name = "WebApplicationForm"
        Me.ShowInTaskbar = False
        Me.Text = "Web Application"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.PanelInput.ResumeLayout(False)
        Me.PanelInput.PerformLayout()
        Me.PanelVsGrid.ResumeLayout(False)
        CType(Me.GridVirtualServer, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelDays.ResumeLayout(False)
        Me.PanelDays.PerformLayout()
        Me.PanelButtons.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PanelInput As System.Windows.Forms.Panel
    Public WithEvents ComboGroupBy As System.Windows.Forms.ComboBox
    Friend WithEvents LabelGroupBy As System.Windows.Forms.Label
    Friend WithEvents LabelScope As System.Windows.Forms.Label
    Friend WithEvents LabelReportName As System.Windows.Forms.Label
    Friend WithEvents LabelUrl As System.Windows.Forms.Label
    Friend WithEvents PanelVsGrid As System.Windows.Forms.Panel
    Public WithEvents TextReportName As System.Windows.Forms.TextBox
    Public WithEvents TextScope As System.Windows.Forms.TextBox
    Public WithEvents TextUrl As System.Windows.Forms.TextBox
    Friend WithEvents GridVirtualServer As System.Windows.Forms.DataGridView
    Friend WithEvents PanelDays As System.Windows.Forms.Panel
    Friend WithEvents LabelDateRange As System.Windows.Forms.Label
    Friend WithEvents PanelButtons As System.Windows.Forms.Panel
    Friend WithEvents ButtonModify As System.Windows.Forms.Button
    Friend WithEvents ButtonGo As System.Windows.Forms.Button
    Friend WithEvents LabelLast As System.Windows.Forms.Label
End Class
