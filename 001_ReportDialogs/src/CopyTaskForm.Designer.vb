<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CopyTaskForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso Not (components Is Nothing) Then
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CopyTaskForm))
        Me.GrpSeparator1 = New System.Windows.Forms.GroupBox
        Me.GrpSeparator2 = New System.Windows.Forms.GroupBox
        Me.PanTitle = New System.Windows.Forms.Panel
        Me.LblTitle = New System.Windows.Forms.Label
        Me.LblPassword = New System.Windows.Forms.Label
        Me.TxtCopyTask = New System.Windows.Forms.TextBox
        Me.TxtPassword = New System.Windows.Forms.TextBox
        Me.TxtRunAs = New System.Windows.Forms.TextBox
        Me.LblRunAs = New System.Windows.Forms.Label
        Me.TxtSaveAs = New System.Windows.Forms.TextBox
        Me.LblSaveAs = New System.Windows.Forms.Label
        Me.LblCopyTaskName = New System.Windows.Forms.Label
        Me.CmdCancel = New System.Windows.Forms.Button
        Me.CmdOk = New System.Windows.Forms.Button
        Me.PicPageIcon = New System.Windows.Forms.PictureBox
        Me.PanTitle.SuspendLayout()
        CType(Me.PicPageIcon, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'grpSep1
        '
        Me.GrpSeparator1.Location = New System.Drawing.Point(-4, 35)
        Me.GrpSeparator1.Name = "grpSep1"
        Me.GrpSeparator1.Size = New System.Drawing.Size(350, 3)
        Me.GrpSeparator1.TabIndex = 14
        Me.GrpSeparator1.TabStop = False
        '
        'grpSep2
        '
        Me.GrpSeparator2.Location = New System.Drawing.Point(0, 133)
        Me.GrpSeparator2.Name = "grpSep2"
        Me.GrpSeparator2.Size = New System.Drawing.Size(342, 2)
        Me.GrpSeparator2.TabIndex = 21
        Me.GrpSeparator2.TabStop = False
        '
        'PanTitle
        '
        Me.PanTitle.BackColor = System.Drawing.Color.White
        Me.PanTitle.Controls.Add(Me.LblTitle)
        Me.PanTitle.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanTitle.Location = New System.Drawing.Point(0, 0)
        Me.PanTitle.Name = "PanTitle"
        Me.PanTitle.Size = New System.Drawing.Size(338, 35)
        Me.PanTitle.TabIndex = 13
        '
        'LblTitle
        '
        Me.LblTitle.Location = New System.Drawing.Point(37, 1)
        Me.LblTitle.Name = "LblTitle"
        Me.LblTitle.Size = New System.Drawing.Size(295, 26)
        Me.LblTitle.TabIndex = 0
        Me.LblTitle.Text = "Enter a new name for the task to be created and also the password for the corresp" & _
            "onding user."
        Me.LblTitle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblPassword
        '
        Me.LblPassword.AutoSize = True
        Me.LblPassword.Location = New System.Drawing.Point(5, 110)
        Me.LblPassword.Name = "lblPassword"
        Me.LblPassword.Size = New System.Drawing.Size(59, 13)
        Me.LblPassword.TabIndex = 6
        Me.LblPassword.Text = "&Password :"
        '
        'txtCopyTask
        '
        Me.TxtCopyTask.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtCopyTask.Location = New System.Drawing.Point(63, 40)
        Me.TxtCopyTask.MaxLength = 50
        Me.TxtCopyTask.Name = "txtCopyTask"
        Me.TxtCopyTask.ReadOnly = True
        Me.TxtCopyTask.Size = New System.Drawing.Size(269, 20)
        Me.TxtCopyTask.TabIndex = 2
        Me.TxtCopyTask.TabStop = False
        '
        'txtpassword
        '
        Me.TxtPassword.Location = New System.Drawing.Point(62, 109)
        Me.TxtPassword.MaxLength = 50
        Me.TxtPassword.Name = "txtpassword"
        Me.TxtPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.TxtPassword.Size = New System.Drawing.Size(269, 20)
        Me.TxtPassword.TabIndex = 7
        '
        'txtRunAs
        '
        Me.TxtRunAs.Location = New System.Drawing.Point(62, 86)
        Me.TxtRunAs.MaxLength = 50
        Me.TxtRunAs.Name = "txtRunAs"
        Me.TxtRunAs.Size = New System.Drawing.Size(269, 20)
        Me.TxtRunAs.TabIndex = 5
        '
        'lblRunAs
        '
        Me.LblRunAs.AutoSize = True
        Me.LblRunAs.Location = New System.Drawing.Point(5, 88)
        Me.LblRunAs.Name = "lblRunAs"
        Me.LblRunAs.Size = New System.Drawing.Size(48, 13)
        Me.LblRunAs.TabIndex = 4
        Me.LblRunAs.Text = "&Run As :"
        '
        'txtSaveAs
        '
        Me.TxtSaveAs.Location = New System.Drawing.Point(63, 63)
        Me.TxtSaveAs.MaxLength = 100
        Me.TxtSaveAs.Name = "txtSaveAs"
        Me.TxtSaveAs.Size = New System.Drawing.Size(269, 20)
        Me.TxtSaveAs.TabIndex = 3
        '
        'lblSaveAs
        '
        Me.LblSaveAs.AutoSize = True
        Me.LblSaveAs.Location = New System.Drawing.Point(5, 65)
        Me.LblSaveAs.Name = "lblSaveAs"
        Me.LblSaveAs.Size = New System.Drawing.Size(53, 13)
        Me.LblSaveAs.TabIndex = 2
        Me.LblSaveAs.Text = "Save &As :"
        '
        'lblCopyTaskName
        '
        Me.LblCopyTaskName.AutoSize = True
        Me.LblCopyTaskName.Location = New System.Drawing.Point(6, 42)
        Me.LblCopyTaskName.Name = "lblCopyTaskName"
        Me.LblCopyTaskName.Size = New System.Drawing.Size(37, 13)
        Me.LblCopyTaskName.TabIndex = 1
        Me.LblCopyTaskName.Text = "Cop&y :"
        '
        'cmdCancel
        '
        Me.CmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CmdCancel.Location = New System.Drawing.Point(264, 138)
        Me.CmdCancel.Name = "cmdCancel"
        Me.CmdCancel.Size = New System.Drawing.Size(67, 23)
        Me.CmdCancel.TabIndex = 9
        Me.CmdCancel.Text = " &Cancel"
        '
        'cmdOK
        '
        Me.CmdOk.Location = New System.Drawing.Point(196, 138)
        Me.CmdOk.Name = "cmdOK"
        Me.CmdOk.Size = New System.Drawing.Size(67, 23)
        Me.CmdOk.TabIndex = 8
        Me.CmdOk.Text = " &OK"
        '
        'PicPageIcon
        '
        Me.PicPageIcon.BackColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.PicPageIcon.Image = CType(resources.GetObject("PicPageIcon.Image"), System.Drawing.Image)
        Me.PicPageIcon.Location = New System.Drawing.Point(7, 5)
        Me.PicPageIcon.Name = "PicPageIcon"
        Me.PicPageIcon.Size = New System.Drawing.Size(24, 24)
        Me.PicPageIcon.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PicPageIcon.TabIndex = 26
        Me.PicPageIcon.TabStop = False
        '
        'CopyTask
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(338, 167)
        Me.Controls.Add(Me.PicPageIcon)
        Me.Controls.Add(Me.GrpSeparator1)
        Me.Controls.Add(Me.GrpSeparator2)
        Me.Controls.Add(Me.PanTitle)
        Me.Controls.Add(Me.TxtCopyTask)
        Me.Controls.Add(Me.TxtPassword)
        Me.Controls.Add(Me.TxtRunAs)
        Me.Controls.Add(Me.LblRunAs)
        Me.Controls.Add(Me.TxtSaveAs)
        Me.Controls.Add(Me.LblSaveAs)
        Me.Controls.Add(Me.LblCopyTaskName)
        Me.Controls.Add(Me.CmdCancel)
        Me.Controls.Add(Me.CmdOk)
        Me.Controls.Add(Me.LblPassword)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "CopyTask"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Copy Task"
        Me.PanTitle.ResumeLayout(False)
        CType(Me.PicPageIcon, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

#Region "Controls Section "
    Private WithEvents GrpSeparator1 As System.Windows.Forms.GroupBox
    Friend WithEvents GrpSeparator2 As System.Windows.Forms.GroupBox
    Friend WithEvents PanTitle As System.Windows.Forms.Panel
    Friend WithEvents LblTitle As System.Windows.Forms.Label
    Friend WithEvents LblPassword As System.Windows.Forms.Label
    Friend WithEvents TxtCopyTask As System.Windows.Forms.TextBox
    Friend WithEvents TxtPassword As System.Windows.Forms.TextBox
    Friend WithEvents TxtRunAs As System.Windows.Forms.TextBox
    Friend WithEvents LblRunAs As System.Windows.Forms.Label
    Friend WithEvents LblSaveAs As System.Windows.Forms.Label
    Friend WithEvents LblCopyTaskName As System.Windows.Forms.Label
    Friend WithEvents CmdCancel As System.Windows.Forms.Button
    Friend WithEvents CmdOk As System.Windows.Forms.Button
    Friend WithEvents PicPageIcon As System.Windows.Forms.PictureBox
    Public WithEvents TxtSaveAs As System.Windows.Forms.TextBox
#End Region

End Class
