Namespace CleanupWizard
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UninstallWizardForm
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
        Me.BannerPanel = New System.Windows.Forms.Panel
        Me.TaskLogo = New System.Windows.Forms.PictureBox
        Me.BannerSeperatorGroupBox = New System.Windows.Forms.GroupBox
        Me.BannerDescriptionLabel = New System.Windows.Forms.Label
        Me.BannerTitleLabel = New System.Windows.Forms.Label
        Me.NavigationPanel = New System.Windows.Forms.Panel
        Me.TaskCancelButton = New System.Windows.Forms.Button
        Me.FinishButton = New System.Windows.Forms.Button
        Me.NextButton = New System.Windows.Forms.Button
        Me.BackButton = New System.Windows.Forms.Button
        Me.NavigatorSeperatorGroupBox = New System.Windows.Forms.GroupBox
        Me.ContainerPanel = New System.Windows.Forms.Panel
        Me.BannerPanel.SuspendLayout()
        CType(Me.TaskLogo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.NavigationPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'BannerPanel
        '
        Me.BannerPanel.BackColor = System.Drawing.SystemColors.Window
        Me.BannerPanel.Controls.Add(Me.TaskLogo)
        Me.BannerPanel.Controls.Add(Me.BannerSeperatorGroupBox)
        Me.BannerPanel.Controls.Add(Me.BannerDescriptionLabel)
        Me.BannerPanel.Controls.Add(Me.BannerTitleLabel)
        Me.BannerPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.BannerPanel.Location = New System.Drawing.Point(0, 0)
        Me.BannerPanel.Name = "BannerPanel"
        Me.BannerPanel.Size = New System.Drawing.Size(590, 69)
        Me.BannerPanel.TabIndex = 9
        '
        'TaskLogo
        '
        Me.TaskLogo.Location = New System.Drawing.Point(518, 6)
        Me.TaskLogo.Name = "TaskLogo"
        Me.TaskLogo.Size = New System.Drawing.Size(60, 60)
        Me.TaskLogo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.TaskLogo.TabIndex = 4
        Me.TaskLogo.TabStop = False
        '
        'BannerSeperatorGroupBox
        '
        Me.BannerSeperatorGroupBox.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.BannerSeperatorGroupBox.Location = New System.Drawing.Point(0, 66)
        Me.BannerSeperatorGroupBox.Name = "BannerSeperatorGroupBox"
        Me.BannerSeperatorGroupBox.Size = New System.Drawing.Size(590, 3)
        Me.BannerSeperatorGroupBox.TabIndex = 2
        Me.BannerSeperatorGroupBox.TabStop = False
        '
        'BannerDescriptionLabel
        '
        Me.BannerDescriptionLabel.Location = New System.Drawing.Point(21, 30)
        Me.BannerDescriptionLabel.Name = "BannerDescriptionLabel"
        Me.BannerDescriptionLabel.Size = New System.Drawing.Size(484, 31)
        Me.BannerDescriptionLabel.TabIndex = 1
        Me.BannerDescriptionLabel.Text = "This wizard helps you to cleanup and uninstall the ARKSP completely."
        '
        'BannerTitleLabel
        '
        Me.BannerTitleLabel.AutoSize = True
        Me.BannerTitleLabel.Font = New System.Drawing.Font("Tahoma", 10.5!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BannerTitleLabel.Location = New System.Drawing.Point(6, 6)
        Me.BannerTitleLabel.Name = "BannerTitleLabel"
        Me.BannerTitleLabel.Size = New System.Drawing.Size(469, 17)
        Me.BannerTitleLabel.TabIndex = 0
        Me.BannerTitleLabel.Text = "Welcome to Admin Report Kit for SharePoint 2007 Uninstall Wizard"
        '
        'NavigationPanel
        '
        Me.NavigationPanel.Controls.Add(Me.TaskCancelButton)
        Me.NavigationPanel.Controls.Add(Me.FinishButton)
        Me.NavigationPanel.Controls.Add(Me.NextButton)
        Me.NavigationPanel.Controls.Add(Me.BackButton)
        Me.NavigationPanel.Controls.Add(Me.NavigatorSeperatorGroupBox)
        Me.NavigationPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.NavigationPanel.Location = New System.Drawing.Point(0, 324)
        Me.NavigationPanel.Name = "NavigationPanel"
        Me.NavigationPanel.Size = New System.Drawing.Size(590, 40)
        Me.NavigationPanel.TabIndex = 11
        '
        'TaskCancelButton
        '
        Me.TaskCancelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TaskCancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.TaskCancelButton.Location = New System.Drawing.Point(503, 9)
        Me.TaskCancelButton.Name = "TaskCancelButton"
        Me.TaskCancelButton.Size = New System.Drawing.Size(75, 23)
        Me.TaskCancelButton.TabIndex = 4
        Me.TaskCancelButton.Text = "&Cancel"
        Me.TaskCancelButton.UseVisualStyleBackColor = True
        '
        'FinishButton
        '
        Me.FinishButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FinishButton.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.FinishButton.Enabled = False
        Me.FinishButton.Location = New System.Drawing.Point(424, 9)
        Me.FinishButton.Name = "FinishButton"
        Me.FinishButton.Size = New System.Drawing.Size(75, 23)
        Me.FinishButton.TabIndex = 3
        Me.FinishButton.Text = "&Finish"
        Me.FinishButton.UseVisualStyleBackColor = True
        '
        'NextButton
        '
        Me.NextButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.NextButton.Location = New System.Drawing.Point(345, 9)
        Me.NextButton.Name = "NextButton"
        Me.NextButton.Size = New System.Drawing.Size(75, 23)
        Me.NextButton.TabIndex = 2
        Me.NextButton.Text = "&Next >"
        Me.NextButton.UseVisualStyleBackColor = True
        '
        'BackButton
        '
        Me.BackButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BackButton.Enabled = False
        Me.BackButton.Location = New System.Drawing.Point(270, 9)
        Me.BackButton.Name = "BackButton"
        Me.BackButton.Size = New System.Drawing.Size(75, 23)
        Me.BackButton.TabIndex = 1
        Me.BackButton.Text = "< &Back"
        Me.BackButton.UseVisualStyleBackColor = True
        '
        'NavigatorSeperatorGroupBox
        '
        Me.NavigatorSeperatorGroupBox.Dock = System.Windows.Forms.DockStyle.Top
        Me.NavigatorSeperatorGroupBox.Location = New System.Drawing.Point(0, 0)
        Me.NavigatorSeperatorGroupBox.Name = "NavigatorSeperatorGroupBox"
        Me.NavigatorSeperatorGroupBox.Size = New System.Drawing.Size(590, 3)
        Me.NavigatorSeperatorGroupBox.TabIndex = 0
        Me.NavigatorSeperatorGroupBox.TabStop = False
        '
        'ContainerPanel
        '
        Me.ContainerPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ContainerPanel.Location = New System.Drawing.Point(0, 69)
        Me.ContainerPanel.Name = "ContainerPanel"
        Me.ContainerPanel.Padding = New System.Windows.Forms.Padding(5)
        Me.ContainerPanel.Size = New System.Drawing.Size(590, 255)
        Me.ContainerPanel.TabIndex = 12
        '
        'UninstallWizardForm
        '
        Me.AcceptButton = Me.NextButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.TaskCancelButton
        Me.ClientSize = New System.Drawing.Size(590, 364)
        Me.Controls.Add(Me.ContainerPanel)
        Me.Controls.Add(Me.NavigationPanel)
        Me.Controls.Add(Me.BannerPanel)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "CleanupUninstallWizard"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Admin Report Kit for SharePoint 2007 Uninstall Wizard"
        Me.BannerPanel.ResumeLayout(False)
        Me.BannerPanel.PerformLayout()
        CType(Me.TaskLogo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.NavigationPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents BannerPanel As System.Windows.Forms.Panel
    Friend WithEvents TaskLogo As System.Windows.Forms.PictureBox
    Private WithEvents BannerSeperatorGroupBox As System.Windows.Forms.GroupBox
    Private WithEvents BannerDescriptionLabel As System.Windows.Forms.Label
    Private WithEvents BannerTitleLabel As System.Windows.Forms.Label
    Private WithEvents NavigationPanel As System.Windows.Forms.Panel
    Private WithEvents TaskCancelButton As System.Windows.Forms.Button
    Private WithEvents FinishButton As System.Windows.Forms.Button
    Private WithEvents NextButton As System.Windows.Forms.Button
    Private WithEvents BackButton As System.Windows.Forms.Button
    Private WithEvents NavigatorSeperatorGroupBox As System.Windows.Forms.GroupBox
    Private WithEvents ContainerPanel As System.Windows.Forms.Panel
    Friend WithEvents Navigator As Pelvera.Office.Application.UI.NavigatorBase
End Class
End Namespace
