Namespace CleanupWizard2
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class WelcomeView
    Inherits Pelvera.Office.Application.UI.FormView
    Implements Pelvera.Office.Application.UI.IWizardViewTransition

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
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(WelcomeView))
        Me.FolderBrowser = New System.Windows.Forms.FolderBrowserDialog()
        Me.DescriptionLabel = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'DescriptionLabel
        '
        Me.DescriptionLabel.Dock = System.Windows.Forms.DockStyle.Top
        Me.DescriptionLabel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.DescriptionLabel.Location = New System.Drawing.Point(6, 6)
        Me.DescriptionLabel.Name = "DescriptionLabel"
        Me.DescriptionLabel.Size = New System.Drawing.Size(570, 137)
        Me.DescriptionLabel.TabIndex = 3
        Me.DescriptionLabel.Text = resources.GetString("DescriptionLabel.Text")
        '
        'WelcomeView
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.DescriptionLabel)
        Me.Description = "This wizard helps you to cleanup and uninstall Admin Report Kit for SharePoint 200" & _
            "7 completely."
        Me.Name = "WelcomeView"
        Me.Padding = New System.Windows.Forms.Padding(6)
        Me.Size = New System.Drawing.Size(582, 247)
        Me.Title = "Welcome to Admin Report Kit for SharePoint 2007 Uninstall Wizard"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents FolderBrowser As System.Windows.Forms.FolderBrowserDialog

    Private WithEvents DescriptionLabel As System.Windows.Forms.Label

End Class
End Namespace
