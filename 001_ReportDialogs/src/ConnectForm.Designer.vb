<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ConnectForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not components Is Nothing Then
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
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ConnectForm))
        Me.TreeImages = New System.Windows.Forms.ImageList(Me.components)
        Me.TargetTree = New System.Windows.Forms.TreeView
        Me.RefreshTimer = New System.Windows.Forms.Timer(Me.components)
        Me.SeparatorGroup = New System.Windows.Forms.GroupBox
        Me.CancelButton = New System.Windows.Forms.Button
        Me.OkButton = New System.Windows.Forms.Button
        Me.TitleRadio = New System.Windows.Forms.RadioButton
        Me.TopPanel = New System.Windows.Forms.Panel
        Me.HeaderInfoLabel = New System.Windows.Forms.Label
        Me.NameRadio = New System.Windows.Forms.RadioButton
        Me.HeaderLabel = New System.Windows.Forms.Label
        Me.SeparatorGroup.SuspendLayout()
        Me.TopPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'TreeImages
        '
        Me.TreeImages.ImageStream = CType(resources.GetObject("imgTargettv.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.TreeImages.TransparentColor = System.Drawing.Color.Transparent
        Me.TreeImages.Images.SetKeyName(0, "")
        Me.TreeImages.Images.SetKeyName(1, "")
        Me.TreeImages.Images.SetKeyName(2, "")
        Me.TreeImages.Images.SetKeyName(3, "")
        Me.TreeImages.Images.SetKeyName(4, "")
        Me.TreeImages.Images.SetKeyName(5, "")
        Me.TreeImages.Images.SetKeyName(6, "")
        Me.TreeImages.Images.SetKeyName(7, "")
        Me.TreeImages.Images.SetKeyName(8, "")
        Me.TreeImages.Images.SetKeyName(9, "")
        Me.TreeImages.Images.SetKeyName(10, "")
        Me.TreeImages.Images.SetKeyName(11, "")
        Me.TreeImages.Images.SetKeyName(12, "")
        Me.TreeImages.Images.SetKeyName(13, "")
        Me.TreeImages.Images.SetKeyName(14, "")
        Me.TreeImages.Images.SetKeyName(15, "")
        Me.TreeImages.Images.SetKeyName(16, "")
        Me.TreeImages.Images.SetKeyName(17, "")
        Me.TreeImages.Images.SetKeyName(18, "")
        Me.TreeImages.Images.SetKeyName(19, "")
        Me.TreeImages.Images.SetKeyName(20, "")
        Me.TreeImages.Images.SetKeyName(21, "")
        Me.TreeImages.Images.SetKeyName(22, "")
        Me.TreeImages.Images.SetKeyName(23, "")
        Me.TreeImages.Images.SetKeyName(24, "")
        Me.TreeImages.Images.SetKeyName(25, "")
        Me.TreeImages.Images.SetKeyName(26, "")
        Me.TreeImages.Images.SetKeyName(27, "search.ico")
        Me.TreeImages.Images.SetKeyName(28, "Magnifying Glass.ico")
        Me.TreeImages.Images.SetKeyName(29, "Closed Folder_ico.ico")
        '
        'TargetTree
        '
        Me.TargetTree.ImageIndex = 0
        Me.TargetTree.ImageList = Me.TreeImages
        Me.TargetTree.Location = New System.Drawing.Point(4, 10)
        Me.TargetTree.Name = "tvwTarget"
        Me.TargetTree.SelectedImageIndex = 0
        Me.TargetTree.ShowNodeToolTips = True
        Me.TargetTree.Size = New System.Drawing.Size(306, 266)
        Me.TargetTree.TabIndex = 0
        '
        'RefreshTimer
        '
        Me.RefreshTimer.Enabled = True
        Me.RefreshTimer.Interval = 10
        '
        'SeparatorGroup
        '
        Me.SeparatorGroup.Controls.Add(Me.TargetTree)
        Me.SeparatorGroup.Location = New System.Drawing.Point(-4, 31)
        Me.SeparatorGroup.Name = "grpSeperator"
        Me.SeparatorGroup.Size = New System.Drawing.Size(316, 281)
        Me.SeparatorGroup.TabIndex = 0
        Me.SeparatorGroup.TabStop = False
        '
        'CancelButton
        '
        Me.CancelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CancelButton.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.CancelButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CancelButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CancelButton.Location = New System.Drawing.Point(242, 316)
        Me.CancelButton.Name = "cmdCancel"
        Me.CancelButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CancelButton.Size = New System.Drawing.Size(64, 23)
        Me.CancelButton.TabIndex = 2
        Me.CancelButton.Text = "&Cancel"
        Me.CancelButton.UseVisualStyleBackColor = False
        '
        'OkButton
        '
        Me.OkButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OkButton.BackColor = System.Drawing.SystemColors.Control
        Me.OkButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.OkButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OkButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OkButton.Location = New System.Drawing.Point(176, 316)
        Me.OkButton.Name = "cmdOk"
        Me.OkButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OkButton.Size = New System.Drawing.Size(64, 23)
        Me.OkButton.TabIndex = 1
        Me.OkButton.Text = "&OK"
        Me.OkButton.UseVisualStyleBackColor = False
        '
        'TitleRadio
        '
        Me.TitleRadio.AutoSize = True
        Me.TitleRadio.BackColor = System.Drawing.Color.WhiteSmoke
        Me.TitleRadio.Location = New System.Drawing.Point(89, 3)
        Me.TitleRadio.Name = "optTitle"
        Me.TitleRadio.Size = New System.Drawing.Size(45, 17)
        Me.TitleRadio.TabIndex = 1
        Me.TitleRadio.TabStop = True
        Me.TitleRadio.Text = "Title"
        Me.TitleRadio.UseVisualStyleBackColor = False
        '
        'TopPanel
        '
        Me.TopPanel.BackColor = System.Drawing.Color.WhiteSmoke
        Me.TopPanel.Controls.Add(Me.TitleRadio)
        Me.TopPanel.Controls.Add(Me.HeaderInfoLabel)
        Me.TopPanel.Controls.Add(Me.NameRadio)
        Me.TopPanel.Controls.Add(Me.HeaderLabel)
        Me.TopPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.TopPanel.Location = New System.Drawing.Point(0, 0)
        Me.TopPanel.Name = "PanelTop"
        Me.TopPanel.Size = New System.Drawing.Size(308, 36)
        Me.TopPanel.TabIndex = 3
        '
        'HeaderInfoLabel
        '
        Me.HeaderInfoLabel.AutoSize = True
        Me.HeaderInfoLabel.BackColor = System.Drawing.Color.WhiteSmoke
        Me.HeaderInfoLabel.Location = New System.Drawing.Point(6, 20)
        Me.HeaderInfoLabel.Name = "lblHeaderInfo"
        Me.HeaderInfoLabel.Size = New System.Drawing.Size(263, 13)
        Me.HeaderInfoLabel.TabIndex = 3
        Me.HeaderInfoLabel.Text = "Move the mouse over the tree node to see the tool tip." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'NameRadio
        '
        Me.NameRadio.AutoSize = True
        Me.NameRadio.BackColor = System.Drawing.Color.WhiteSmoke
        Me.NameRadio.Location = New System.Drawing.Point(135, 3)
        Me.NameRadio.Name = "optName"
        Me.NameRadio.Size = New System.Drawing.Size(53, 17)
        Me.NameRadio.TabIndex = 2
        Me.NameRadio.TabStop = True
        Me.NameRadio.Text = "Name"
        Me.NameRadio.UseVisualStyleBackColor = False
        '
        'HeaderLabel
        '
        Me.HeaderLabel.AutoSize = True
        Me.HeaderLabel.BackColor = System.Drawing.Color.WhiteSmoke
        Me.HeaderLabel.Location = New System.Drawing.Point(6, 3)
        Me.HeaderLabel.Name = "lblHeader"
        Me.HeaderLabel.Size = New System.Drawing.Size(77, 13)
        Me.HeaderLabel.TabIndex = 0
        Me.HeaderLabel.Text = "Show Sites by:"
        '
        'ConnectForm
        '
        Me.AcceptButton = Me.OkButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(308, 341)
        Me.Controls.Add(Me.CancelButton)
        Me.Controls.Add(Me.OkButton)
        Me.Controls.Add(Me.TopPanel)
        Me.Controls.Add(Me.SeparatorGroup)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Connectforpublish"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Select a SharePoint library or folder"
        Me.SeparatorGroup.ResumeLayout(False)
        Me.TopPanel.ResumeLayout(False)
        Me.TopPanel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TreeImages As System.Windows.Forms.ImageList
    Friend WithEvents TargetTree As System.Windows.Forms.TreeView
    Friend WithEvents RefreshTimer As System.Windows.Forms.Timer
    Friend WithEvents SeparatorGroup As System.Windows.Forms.GroupBox
    Public Shadows WithEvents CancelButton As System.Windows.Forms.Button
    Public WithEvents OkButton As System.Windows.Forms.Button
    Friend WithEvents TitleRadio As System.Windows.Forms.RadioButton
    Friend WithEvents TopPanel As System.Windows.Forms.Panel
    Friend WithEvents HeaderInfoLabel As System.Windows.Forms.Label
    Friend WithEvents NameRadio As System.Windows.Forms.RadioButton
    Friend WithEvents HeaderLabel As System.Windows.Forms.Label
End Class
