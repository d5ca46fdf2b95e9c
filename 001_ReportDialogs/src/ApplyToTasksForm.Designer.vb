Imports System.Windows.Forms

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ApplyToTasksForm
    Inherits System.Windows.Forms.Form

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ApplyToTasksForm))
        Me.TitlePanel = New System.Windows.Forms.Panel
        Me.TitleLabel = New System.Windows.Forms.Label
        Me.CancelButton = New System.Windows.Forms.Button
        Me.OkButton = New System.Windows.Forms.Button
        Me.SelectAllCheckBox = New System.Windows.Forms.CheckBox
        Me.TaskGrid = New System.Windows.Forms.DataGridView
        Me.TaskPanel = New System.Windows.Forms.Panel
        Me.TaskTree = New System.Windows.Forms.TreeView
        Me.TitlePanel.SuspendLayout()
        CType(Me.TaskGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TaskPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'TitlePanel
        '
        Me.TitlePanel.BackColor = System.Drawing.Color.WhiteSmoke
        Me.TitlePanel.Controls.Add(Me.TitleLabel)
        Me.TitlePanel.Location = New System.Drawing.Point(0, 0)
        Me.TitlePanel.Name = "TitlePanel"
        Me.TitlePanel.Size = New System.Drawing.Size(519, 38)
        Me.TitlePanel.TabIndex = 1
        '
        'lblTitle
        '
        Me.TitleLabel.Location = New System.Drawing.Point(3, 5)
        Me.TitleLabel.Name = "lblTitle"
        Me.TitleLabel.Size = New System.Drawing.Size(512, 27)
        Me.TitleLabel.TabIndex = 0
        Me.TitleLabel.Text = resources.GetString("lblTitle.Text")
        '
        'cmdCancel
        '
        Me.CancelButton.Location = New System.Drawing.Point(443, 328)
        Me.CancelButton.Name = "cmdCancel"
        Me.CancelButton.Size = New System.Drawing.Size(75, 23)
        Me.CancelButton.TabIndex = 3
        Me.CancelButton.Text = "&Cancel"
        Me.CancelButton.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.OkButton.Location = New System.Drawing.Point(364, 328)
        Me.OkButton.Name = "cmdOK"
        Me.OkButton.Size = New System.Drawing.Size(75, 23)
        Me.OkButton.TabIndex = 2
        Me.OkButton.Text = "&OK"
        Me.OkButton.UseVisualStyleBackColor = True
        '
        'chkSelectAll
        '
        Me.SelectAllCheckBox.AutoSize = True
        Me.SelectAllCheckBox.Location = New System.Drawing.Point(16, 328)
        Me.SelectAllCheckBox.Name = "chkSelectAll"
        Me.SelectAllCheckBox.Size = New System.Drawing.Size(70, 17)
        Me.SelectAllCheckBox.TabIndex = 4
        Me.SelectAllCheckBox.Text = "Select &All"
        Me.SelectAllCheckBox.UseVisualStyleBackColor = True
        '
        'grdTask
        '
        Me.TaskGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.TaskGrid.Location = New System.Drawing.Point(36, 0)
        Me.TaskGrid.Name = "grdTask"
        Me.TaskGrid.RowHeadersVisible = False
        Me.TaskGrid.Size = New System.Drawing.Size(371, 277)
        Me.TaskGrid.TabIndex = 5
        '
        'Panel1
        '
        Me.TaskPanel.Controls.Add(Me.TaskTree)
        Me.TaskPanel.Controls.Add(Me.TaskGrid)
        Me.TaskPanel.Location = New System.Drawing.Point(0, 35)
        Me.TaskPanel.Name = "Panel1"
        Me.TaskPanel.Size = New System.Drawing.Size(519, 277)
        Me.TaskPanel.TabIndex = 6
        '
        'tvwTasks
        '
        Me.TaskTree.CheckBoxes = True
        Me.TaskTree.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TaskTree.Location = New System.Drawing.Point(0, 0)
        Me.TaskTree.Name = "tvwTasks"
        Me.TaskTree.ShowLines = False
        Me.TaskTree.ShowPlusMinus = False
        Me.TaskTree.ShowRootLines = False
        Me.TaskTree.Size = New System.Drawing.Size(519, 277)
        Me.TaskTree.TabIndex = 6
        '
        'CRApplyToTasks
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(519, 352)
        Me.Controls.Add(Me.TaskPanel)
        Me.Controls.Add(Me.SelectAllCheckBox)
        Me.Controls.Add(Me.OkButton)
        Me.Controls.Add(Me.CancelButton)
        Me.Controls.Add(Me.TitlePanel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "CRApplyToTasks"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Apply to"
        Me.TitlePanel.ResumeLayout(False)
        CType(Me.TaskGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TaskPanel.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TitlePanel As System.Windows.Forms.Panel
    Friend WithEvents TitleLabel As System.Windows.Forms.Label
    Friend WithEvents CancelButton As System.Windows.Forms.Button
    Friend WithEvents OkButton As System.Windows.Forms.Button
    Friend WithEvents SelectAllCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents TaskGrid As System.Windows.Forms.DataGridView
    Friend WithEvents TaskPanel As System.Windows.Forms.Panel
    Friend WithEvents TaskTree As System.Windows.Forms.TreeView
End Class
