<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FindForm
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
        Me.FindLabel = New System.Windows.Forms.Label
        Me.KeyTextBox = New System.Windows.Forms.TextBox
        Me.FindAllButton = New System.Windows.Forms.Button
        Me.ClearButton = New System.Windows.Forms.Button
        Me.ExampleLabel = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'FindLabel
        '
        Me.FindLabel.AutoSize = True
        Me.FindLabel.Location = New System.Drawing.Point(3, 2)
        Me.FindLabel.Name = "lblFind"
        Me.FindLabel.Size = New System.Drawing.Size(122, 13)
        Me.FindLabel.TabIndex = 0
        Me.FindLabel.Text = "Specify a Search String:"
        '
        'KeyTextBox
        '
        Me.KeyTextBox.Location = New System.Drawing.Point(6, 18)
        Me.KeyTextBox.Name = "txtKey"
        Me.KeyTextBox.Size = New System.Drawing.Size(318, 21)
        Me.KeyTextBox.TabIndex = 1
        '
        'FindAllButton
        '
        Me.FindAllButton.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.FindAllButton.Location = New System.Drawing.Point(202, 45)
        Me.FindAllButton.Name = "cmdFindAll"
        Me.FindAllButton.Size = New System.Drawing.Size(58, 23)
        Me.FindAllButton.TabIndex = 4
        Me.FindAllButton.Text = "&Find All"
        Me.FindAllButton.UseVisualStyleBackColor = True
        '
        'ClearButton
        '
        Me.ClearButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ClearButton.Location = New System.Drawing.Point(263, 45)
        Me.ClearButton.Name = "ClearButton"
        Me.ClearButton.Size = New System.Drawing.Size(61, 23)
        Me.ClearButton.TabIndex = 5
        Me.ClearButton.Text = "&Clear"
        Me.ClearButton.UseVisualStyleBackColor = True
        '
        'ExampleLabel
        '
        Me.ExampleLabel.AutoSize = True
        Me.ExampleLabel.Location = New System.Drawing.Point(3, 45)
        Me.ExampleLabel.Name = "lblExample"
        Me.ExampleLabel.Size = New System.Drawing.Size(84, 13)
        Me.ExampleLabel.TabIndex = 6
        Me.ExampleLabel.Text = "Eg: john*, *doe"
        '
        'FindForm
        '
        Me.AcceptButton = Me.FindAllButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(326, 73)
        Me.Controls.Add(Me.ExampleLabel)
        Me.Controls.Add(Me.ClearButton)
        Me.Controls.Add(Me.FindAllButton)
        Me.Controls.Add(Me.KeyTextBox)
        Me.Controls.Add(Me.FindLabel)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Find"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Find"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents FindLabel As System.Windows.Forms.Label
    Friend WithEvents KeyTextBox As System.Windows.Forms.TextBox
    Friend WithEvents FindAllButton As System.Windows.Forms.Button
    Friend WithEvents ClearButton As System.Windows.Forms.Button
    Friend WithEvents ExampleLabel As System.Windows.Forms.Label
End Class
