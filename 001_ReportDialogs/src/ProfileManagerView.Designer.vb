<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ProfileManagerView
    Inherits Pelvera.Office.Application.UI.FormView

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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ProfileManagerView))
        Me.ProfileList = New System.Windows.Forms.ListBox()
        Me.RemoveButton = New System.Windows.Forms.Button()
        Me.AddButton = New System.Windows.Forms.Button()
        Me.BannerLabel = New System.Windows.Forms.Label()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.ProfilesLabel = New System.Windows.Forms.Label()
        Me.ProfileGroupBox = New System.Windows.Forms.GroupBox()
        Me.SuspendLayout()
        '
        'ProfileList
        '
        Me.ProfileList.FormattingEnabled = True
        Me.ProfileList.Location = New System.Drawing.Point(46, 91)
        Me.ProfileList.Name = "ProfileList"
        Me.ProfileList.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.ProfileList.Size = New System.Drawing.Size(211, 186)
        Me.ProfileList.Sorted = True
        Me.ProfileList.TabIndex = 2
        '
        'RemoveButton
        '
        Me.RemoveButton.BackgroundImage = CType(resources.GetObject("RemoveButton.BackgroundImage"), System.Drawing.Image)
        Me.RemoveButton.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.RemoveButton.Location = New System.Drawing.Point(263, 122)
        Me.RemoveButton.Name = "RemoveButton"
        Me.RemoveButton.Size = New System.Drawing.Size(27, 24)
        Me.RemoveButton.TabIndex = 4
        Me.ToolTip1.SetToolTip(Me.RemoveButton, "Remove the selected profile")
        Me.RemoveButton.UseVisualStyleBackColor = True
        '
        'AddButton
        '
        Me.AddButton.BackgroundImage = CType(resources.GetObject("AddButton.BackgroundImage"), System.Drawing.Image)
        Me.AddButton.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.AddButton.Location = New System.Drawing.Point(263, 91)
        Me.AddButton.Name = "AddButton"
        Me.AddButton.Size = New System.Drawing.Size(27, 24)
        Me.AddButton.TabIndex = 3
        Me.ToolTip1.SetToolTip(Me.AddButton, "Add a new profile")
        Me.AddButton.UseVisualStyleBackColor = True
        '
        'BannerLabel
        '
        Me.BannerLabel.Location = New System.Drawing.Point(12, 11)
        Me.BannerLabel.Name = "BannerLabel"
        Me.BannerLabel.Size = New System.Drawing.Size(496, 39)
        Me.BannerLabel.TabIndex = 0
        Me.BannerLabel.Text = resources.GetString("BannerLabel.Text")
        '
        'ProfilesLabel
        '
        Me.ProfilesLabel.AutoSize = True
        Me.ProfilesLabel.Location = New System.Drawing.Point(12, 71)
        Me.ProfilesLabel.Name = "Label1"
        Me.ProfilesLabel.Size = New System.Drawing.Size(46, 13)
        Me.ProfilesLabel.TabIndex = 1
        Me.ProfilesLabel.Text = "Profiles:"
        '
        'ProfileGroupBox
        '
        Me.ProfileGroupBox.BackColor = System.Drawing.Color.Transparent
        Me.ProfileGroupBox.Location = New System.Drawing.Point(14, 61)
        Me.ProfileGroupBox.Name = "GroupBox5"
        Me.ProfileGroupBox.Size = New System.Drawing.Size(492, 3)
        Me.ProfileGroupBox.TabIndex = 5
        Me.ProfileGroupBox.TabStop = False
        '
        'ProfileManagerView
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.ProfileGroupBox)
        Me.Controls.Add(Me.ProfilesLabel)
        Me.Controls.Add(Me.ProfileList)
        Me.Controls.Add(Me.RemoveButton)
        Me.Controls.Add(Me.AddButton)
        Me.Controls.Add(Me.BannerLabel)
        Me.Name = "ProfileManagerView"
        Me.Size = New System.Drawing.Size(524, 293)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ProfileList As System.Windows.Forms.ListBox
    Friend WithEvents RemoveButton As System.Windows.Forms.Button
    Friend WithEvents AddButton As System.Windows.Forms.Button
    Friend WithEvents BannerLabel As System.Windows.Forms.Label
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents ProfilesLabel As System.Windows.Forms.Label
    Friend WithEvents ProfileGroupBox As System.Windows.Forms.GroupBox

End Class
