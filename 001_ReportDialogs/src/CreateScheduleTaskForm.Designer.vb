<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CreateScheduleTaskForm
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
        Me.PasswordTextBox = New System.Windows.Forms.TextBox
        Me.RunAsTextBox = New System.Windows.Forms.TextBox
        Me.TaskNameTextBox = New System.Windows.Forms.TextBox
        Me.ActionPanel = New System.Windows.Forms.Panel
        Me.Seperator1 = New System.Windows.Forms.GroupBox
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdOK = New System.Windows.Forms.Button
        Me.BannerPanel = New System.Windows.Forms.Panel
        Me.BannerLabel = New System.Windows.Forms.Label
        Me.Sep1 = New System.Windows.Forms.GroupBox
        Dim lblPassword As System.Windows.Forms.Label = New System.Windows.Forms.Label
        Dim lblRunAs As System.Windows.Forms.Label = New System.Windows.Forms.Label
        Dim TaskNameLabel As System.Windows.Forms.Label = New System.Windows.Forms.Label
        Me.ActionPanel.SuspendLayout()
        Me.BannerPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblPassword
        '
        lblPassword.AutoSize = True
        lblPassword.FlatStyle = System.Windows.Forms.FlatStyle.System
        lblPassword.Location = New System.Drawing.Point(12, 125)
        lblPassword.Name = "lblPassword"
        lblPassword.Size = New System.Drawing.Size(56, 13)
        lblPassword.TabIndex = 6
        lblPassword.Text = "&Password:"
        lblPassword.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'lblRunAs
        '
        lblRunAs.AutoSize = True
        lblRunAs.FlatStyle = System.Windows.Forms.FlatStyle.System
        lblRunAs.Location = New System.Drawing.Point(12, 97)
        lblRunAs.Name = "lblRunAs"
        lblRunAs.Size = New System.Drawing.Size(45, 13)
        lblRunAs.TabIndex = 4
        lblRunAs.Text = "&Run As:"
        lblRunAs.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'TaskNameLabel
        '
        TaskNameLabel.AutoSize = True
        TaskNameLabel.FlatStyle = System.Windows.Forms.FlatStyle.System
        TaskNameLabel.Location = New System.Drawing.Point(12, 69)
        TaskNameLabel.Name = "TaskNameLabel"
        TaskNameLabel.Size = New System.Drawing.Size(65, 13)
        TaskNameLabel.TabIndex = 2
        TaskNameLabel.Text = "&Task Name:"
        TaskNameLabel.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'PasswordTextBox
        '
        Me.PasswordTextBox.Location = New System.Drawing.Point(78, 125)
        Me.PasswordTextBox.Name = "PasswordTextBox"
        Me.PasswordTextBox.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.PasswordTextBox.Size = New System.Drawing.Size(221, 20)
        Me.PasswordTextBox.TabIndex = 7
        Me.PasswordTextBox.UseSystemPasswordChar = True
        '
        'RunAsTextBox
        '
        Me.RunAsTextBox.Location = New System.Drawing.Point(78, 97)
        Me.RunAsTextBox.Name = "RunAsTextBox"
        Me.RunAsTextBox.Size = New System.Drawing.Size(221, 20)
        Me.RunAsTextBox.TabIndex = 5
        '
        'TaskNameTextBox
        '
        Me.TaskNameTextBox.Location = New System.Drawing.Point(78, 69)
        Me.TaskNameTextBox.Name = "TaskNameTextBox"
        Me.TaskNameTextBox.ReadOnly = True
        Me.TaskNameTextBox.Size = New System.Drawing.Size(221, 20)
        Me.TaskNameTextBox.TabIndex = 3
        '
        'ActionPanel
        '
        Me.ActionPanel.Controls.Add(Me.Seperator1)
        Me.ActionPanel.Controls.Add(Me.cmdCancel)
        Me.ActionPanel.Controls.Add(Me.cmdOK)
        Me.ActionPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ActionPanel.Location = New System.Drawing.Point(0, 161)
        Me.ActionPanel.Name = "ActionPanel"
        Me.ActionPanel.Size = New System.Drawing.Size(320, 36)
        Me.ActionPanel.TabIndex = 8
        '
        'Seperator1
        '
        Me.Seperator1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Seperator1.Location = New System.Drawing.Point(0, 0)
        Me.Seperator1.Name = "Seperator1"
        Me.Seperator1.Size = New System.Drawing.Size(320, 4)
        Me.Seperator1.TabIndex = 9
        Me.Seperator1.TabStop = False
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdCancel.Location = New System.Drawing.Point(238, 8)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(75, 23)
        Me.cmdCancel.TabIndex = 11
        Me.cmdCancel.Text = "&Cancel"
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdOK.Location = New System.Drawing.Point(158, 8)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(75, 23)
        Me.cmdOK.TabIndex = 10
        Me.cmdOK.Text = "&OK"
        '
        'BannerPanel
        '
        Me.BannerPanel.Controls.Add(Me.BannerLabel)
        Me.BannerPanel.Controls.Add(Me.Sep1)
        Me.BannerPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.BannerPanel.Location = New System.Drawing.Point(0, 0)
        Me.BannerPanel.Name = "BannerPanel"
        Me.BannerPanel.Size = New System.Drawing.Size(320, 55)
        Me.BannerPanel.TabIndex = 14
        '
        'BannerLabel
        '
        Me.BannerLabel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BannerLabel.Location = New System.Drawing.Point(9, 8)
        Me.BannerLabel.Name = "BannerLabel"
        Me.BannerLabel.Size = New System.Drawing.Size(308, 40)
        Me.BannerLabel.TabIndex = 0
        Me.BannerLabel.Text = "Create Windows Schedule Task (in Windows Task Scheduler) and associate it with th" & _
            "e ARKSP Power Report task given below."
        '
        'Sep1
        '
        Me.Sep1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Sep1.Location = New System.Drawing.Point(0, 51)
        Me.Sep1.Name = "Sep1"
        Me.Sep1.Size = New System.Drawing.Size(320, 4)
        Me.Sep1.TabIndex = 1
        Me.Sep1.TabStop = False
        Me.Sep1.Text = "GroupBox1"
        '
        'CreateScheduleTaskForm
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(320, 197)
        Me.Controls.Add(Me.BannerPanel)
        Me.Controls.Add(Me.ActionPanel)
        Me.Controls.Add(Me.PasswordTextBox)
        Me.Controls.Add(lblPassword)
        Me.Controls.Add(Me.RunAsTextBox)
        Me.Controls.Add(lblRunAs)
        Me.Controls.Add(Me.TaskNameTextBox)
        Me.Controls.Add(TaskNameLabel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "CreateScheduleTaskDialog"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Create Windows Task"
        Me.ActionPanel.ResumeLayout(False)
        Me.BannerPanel.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents PasswordTextBox As System.Windows.Forms.TextBox
    Friend WithEvents RunAsTextBox As System.Windows.Forms.TextBox
    Private WithEvents TaskNameTextBox As System.Windows.Forms.TextBox
    Private WithEvents ActionPanel As System.Windows.Forms.Panel
    Private WithEvents Seperator1 As System.Windows.Forms.GroupBox
    Private WithEvents cmdCancel As System.Windows.Forms.Button
    Private WithEvents cmdOK As System.Windows.Forms.Button
    Private WithEvents BannerPanel As System.Windows.Forms.Panel
    Private WithEvents BannerLabel As System.Windows.Forms.Label
    Private WithEvents Sep1 As System.Windows.Forms.GroupBox
End Class
