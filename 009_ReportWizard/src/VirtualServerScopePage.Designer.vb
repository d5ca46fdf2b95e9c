<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class VirtualServerScopePage
    Inherits UiFramework.WizardPageBase

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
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
        Me.ExampleUrlLabel = New System.Windows.Forms.Label()
        Me.AllWebApplicationsOption = New System.Windows.Forms.RadioButton()
        Me.BrowseButton = New System.Windows.Forms.Button()
        Me.VirtualServerUrlLabel = New System.Windows.Forms.Label()
        Me.ConnectedWebApplicationOption = New System.Windows.Forms.RadioButton()
        Me.VirtualServerComboBox = New System.Windows.Forms.ComboBox()
        Me.ReportNameValueLabel = New System.Windows.Forms.Label()
        Me.ScopePanel = New System.Windows.Forms.Panel()
        Me.ReportNameLabel = New System.Windows.Forms.Label()
        Me.ScopeLabel = New System.Windows.Forms.Label()
        Me.ScopePanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'ExampleUrlLabel
        '
        Me.ExampleUrlLabel.AutoSize = True
        Me.ExampleUrlLabel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ExampleUrlLabel.Location = New System.Drawing.Point(143, 124)
        Me.ExampleUrlLabel.Name = "lblExVirtualServer"
        Me.ExampleUrlLabel.Size = New System.Drawing.Size(124, 13)
        Me.ExampleUrlLabel.TabIndex = 7
        Me.ExampleUrlLabel.Text = "e.g. http://Server Name"
        '
        'AllWebApplicationsOption
        '
        Me.AllWebApplicationsOption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AllWebApplicationsOption.Location = New System.Drawing.Point(96, 71)
        Me.AllWebApplicationsOption.Name = "optAllWebApplications"
        Me.AllWebApplicationsOption.Size = New System.Drawing.Size(122, 20)
        Me.AllWebApplicationsOption.TabIndex = 4
        Me.AllWebApplicationsOption.Text = "&All web applications"
        '
        'BrowseButton
        '
        Me.BrowseButton.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BrowseButton.Location = New System.Drawing.Point(429, 97)
        Me.BrowseButton.Name = "cmdBrowseVS"
        Me.BrowseButton.Size = New System.Drawing.Size(27, 23)
        Me.BrowseButton.TabIndex = 8
        Me.BrowseButton.Text = "..."
        Me.BrowseButton.TextAlign = System.Drawing.ContentAlignment.TopLeft
        '
        'VirtualServerUrlLabel
        '
        Me.VirtualServerUrlLabel.AutoSize = True
        Me.VirtualServerUrlLabel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.VirtualServerUrlLabel.Location = New System.Drawing.Point(55, 100)
        Me.VirtualServerUrlLabel.Name = "lblVirtualServerURL"
        Me.VirtualServerUrlLabel.Size = New System.Drawing.Size(85, 13)
        Me.VirtualServerUrlLabel.TabIndex = 5
        Me.VirtualServerUrlLabel.Text = "SharePoint &URL:"
        '
        'ConnectedWebApplicationOption
        '
        Me.ConnectedWebApplicationOption.Checked = True
        Me.ConnectedWebApplicationOption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ConnectedWebApplicationOption.Location = New System.Drawing.Point(96, 45)
        Me.ConnectedWebApplicationOption.Name = "optConnectedWebApplication"
        Me.ConnectedWebApplicationOption.Size = New System.Drawing.Size(183, 20)
        Me.ConnectedWebApplicationOption.TabIndex = 3
        Me.ConnectedWebApplicationOption.TabStop = True
        Me.ConnectedWebApplicationOption.Text = "C&onnected web application only"
        '
        'VirtualServerComboBox
        '
        Me.VirtualServerComboBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.VirtualServerComboBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.RecentlyUsedList
        Me.VirtualServerComboBox.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.VirtualServerComboBox.Location = New System.Drawing.Point(143, 97)
        Me.VirtualServerComboBox.Name = "cmbVirtualServer"
        Me.VirtualServerComboBox.Size = New System.Drawing.Size(280, 21)
        Me.VirtualServerComboBox.TabIndex = 6
        '
        'ReportNameValueLabel
        '
        Me.ReportNameValueLabel.AutoSize = True
        Me.ReportNameValueLabel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ReportNameValueLabel.Location = New System.Drawing.Point(99, 16)
        Me.ReportNameValueLabel.Name = "lblVirtualServerReportName"
        Me.ReportNameValueLabel.Size = New System.Drawing.Size(0, 13)
        Me.ReportNameValueLabel.TabIndex = 1
        '
        'ScopePanel
        '
        Me.ScopePanel.Controls.Add(Me.VirtualServerComboBox)
        Me.ScopePanel.Controls.Add(Me.ReportNameValueLabel)
        Me.ScopePanel.Controls.Add(Me.ReportNameLabel)
        Me.ScopePanel.Controls.Add(Me.ScopeLabel)
        Me.ScopePanel.Controls.Add(Me.ExampleUrlLabel)
        Me.ScopePanel.Controls.Add(Me.AllWebApplicationsOption)
        Me.ScopePanel.Controls.Add(Me.BrowseButton)
        Me.ScopePanel.Controls.Add(Me.VirtualServerUrlLabel)
        Me.ScopePanel.Controls.Add(Me.ConnectedWebApplicationOption)
        Me.ScopePanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ScopePanel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ScopePanel.Location = New System.Drawing.Point(0, 0)
        Me.ScopePanel.Name = "pnlVirtualServerScope"
        Me.ScopePanel.Size = New System.Drawing.Size(534, 273)
        Me.ScopePanel.TabIndex = 0
        '
        'ReportNameLabel
        '
        Me.ReportNameLabel.AutoSize = True
        Me.ReportNameLabel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ReportNameLabel.Location = New System.Drawing.Point(23, 15)
        Me.ReportNameLabel.Name = "lblVirtualServerReport"
        Me.ReportNameLabel.Size = New System.Drawing.Size(74, 13)
        Me.ReportNameLabel.TabIndex = 0
        Me.ReportNameLabel.Text = "Report Name:"
        '
        'ScopeLabel
        '
        Me.ScopeLabel.AutoSize = True
        Me.ScopeLabel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ScopeLabel.Location = New System.Drawing.Point(55, 45)
        Me.ScopeLabel.Name = "lblVSScope"
        Me.ScopeLabel.Size = New System.Drawing.Size(40, 13)
        Me.ScopeLabel.TabIndex = 2
        Me.ScopeLabel.Text = "&Scope:"
        '
        'VirtualServerScopePage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.Controls.Add(Me.ScopePanel)
        Me.__n7fc9f99984959c3a45b80cfe("Select a scope. Enter a valid URL or click '...' to choose a URL. Click 'Finish' " & _
            "button.")
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "VirtualServerScopeURLPage"
        Me.Size = New System.Drawing.Size(534, 273)
        Me.SetTitle("Specify Scope and URL")
        Me.ScopePanel.ResumeLayout(False)
        Me.ScopePanel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ExampleUrlLabel As System.Windows.Forms.Label
    Friend WithEvents AllWebApplicationsOption As System.Windows.Forms.RadioButton
    Friend WithEvents BrowseButton As System.Windows.Forms.Button
    Friend WithEvents VirtualServerUrlLabel As System.Windows.Forms.Label
    Friend WithEvents ConnectedWebApplicationOption As System.Windows.Forms.RadioButton
    Friend WithEvents VirtualServerComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents ReportNameValueLabel As System.Windows.Forms.Label
    Friend WithEvents ScopePanel As System.Windows.Forms.Panel
    Friend WithEvents ReportNameLabel As System.Windows.Forms.Label
    Friend WithEvents ScopeLabel As System.Windows.Forms.Label
End Class
