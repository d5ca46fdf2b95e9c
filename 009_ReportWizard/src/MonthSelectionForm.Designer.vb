<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MonthSelectionForm
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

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
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.JuneCheckBox = New System.Windows.Forms.CheckBox
        Me.MayCheckBox = New System.Windows.Forms.CheckBox
        Me.AprilCheckBox = New System.Windows.Forms.CheckBox
        Me.MarchCheckBox = New System.Windows.Forms.CheckBox
        Me.FebruaryCheckBox = New System.Windows.Forms.CheckBox
        Me.JanuaryCheckBox = New System.Windows.Forms.CheckBox
        Me.JulyCheckBox = New System.Windows.Forms.CheckBox
        Me.DecemberCheckBox = New System.Windows.Forms.CheckBox
        Me.NovemberCheckBox = New System.Windows.Forms.CheckBox
        Me.OctoberCheckBox = New System.Windows.Forms.CheckBox
        Me.SeptemberCheckBox = New System.Windows.Forms.CheckBox
        Me.AugustCheckBox = New System.Windows.Forms.CheckBox
        Me.DescriptionLabel = New System.Windows.Forms.Label
        Me.CancelButton = New System.Windows.Forms.Button
        Me.OkButton = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'JuneCheckBox
        '
        Me.JuneCheckBox.AutoSize = True
        Me.JuneCheckBox.BackColor = System.Drawing.SystemColors.Control
        Me.JuneCheckBox.Checked = True
        Me.JuneCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.JuneCheckBox.Cursor = System.Windows.Forms.Cursors.Default
        Me.JuneCheckBox.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.JuneCheckBox.ForeColor = System.Drawing.SystemColors.ControlText
        Me.JuneCheckBox.Location = New System.Drawing.Point(17, 186)
        Me.JuneCheckBox.Name = "chkJune"
        Me.JuneCheckBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.JuneCheckBox.Size = New System.Drawing.Size(49, 17)
        Me.JuneCheckBox.TabIndex = 6
        Me.JuneCheckBox.Text = "J&une"
        Me.JuneCheckBox.UseVisualStyleBackColor = False
        '
        'MayCheckBox
        '
        Me.MayCheckBox.AutoSize = True
        Me.MayCheckBox.BackColor = System.Drawing.SystemColors.Control
        Me.MayCheckBox.Checked = True
        Me.MayCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.MayCheckBox.Cursor = System.Windows.Forms.Cursors.Default
        Me.MayCheckBox.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MayCheckBox.ForeColor = System.Drawing.SystemColors.ControlText
        Me.MayCheckBox.Location = New System.Drawing.Point(17, 156)
        Me.MayCheckBox.Name = "chkMay"
        Me.MayCheckBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.MayCheckBox.Size = New System.Drawing.Size(46, 17)
        Me.MayCheckBox.TabIndex = 5
        Me.MayCheckBox.Text = "Ma&y"
        Me.MayCheckBox.UseVisualStyleBackColor = False
        '
        'AprilCheckBox
        '
        Me.AprilCheckBox.AutoSize = True
        Me.AprilCheckBox.BackColor = System.Drawing.SystemColors.Control
        Me.AprilCheckBox.Checked = True
        Me.AprilCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.AprilCheckBox.Cursor = System.Windows.Forms.Cursors.Default
        Me.AprilCheckBox.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AprilCheckBox.ForeColor = System.Drawing.SystemColors.ControlText
        Me.AprilCheckBox.Location = New System.Drawing.Point(17, 127)
        Me.AprilCheckBox.Name = "chkApril"
        Me.AprilCheckBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.AprilCheckBox.Size = New System.Drawing.Size(47, 17)
        Me.AprilCheckBox.TabIndex = 4
        Me.AprilCheckBox.Text = "&April"
        Me.AprilCheckBox.UseVisualStyleBackColor = False
        '
        'MarchCheckBox
        '
        Me.MarchCheckBox.AutoSize = True
        Me.MarchCheckBox.BackColor = System.Drawing.SystemColors.Control
        Me.MarchCheckBox.Checked = True
        Me.MarchCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.MarchCheckBox.Cursor = System.Windows.Forms.Cursors.Default
        Me.MarchCheckBox.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MarchCheckBox.ForeColor = System.Drawing.SystemColors.ControlText
        Me.MarchCheckBox.Location = New System.Drawing.Point(17, 97)
        Me.MarchCheckBox.Name = "chkMar"
        Me.MarchCheckBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.MarchCheckBox.Size = New System.Drawing.Size(55, 17)
        Me.MarchCheckBox.TabIndex = 3
        Me.MarchCheckBox.Text = "&March"
        Me.MarchCheckBox.UseVisualStyleBackColor = False
        '
        'FebruaryCheckBox
        '
        Me.FebruaryCheckBox.AutoSize = True
        Me.FebruaryCheckBox.BackColor = System.Drawing.SystemColors.Control
        Me.FebruaryCheckBox.Checked = True
        Me.FebruaryCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.FebruaryCheckBox.Cursor = System.Windows.Forms.Cursors.Default
        Me.FebruaryCheckBox.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FebruaryCheckBox.ForeColor = System.Drawing.SystemColors.ControlText
        Me.FebruaryCheckBox.Location = New System.Drawing.Point(17, 67)
        Me.FebruaryCheckBox.Name = "chkFeb"
        Me.FebruaryCheckBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FebruaryCheckBox.Size = New System.Drawing.Size(70, 17)
        Me.FebruaryCheckBox.TabIndex = 2
        Me.FebruaryCheckBox.Text = "&February"
        Me.FebruaryCheckBox.UseVisualStyleBackColor = False
        '
        'JanuaryCheckBox
        '
        Me.JanuaryCheckBox.AutoSize = True
        Me.JanuaryCheckBox.BackColor = System.Drawing.SystemColors.Control
        Me.JanuaryCheckBox.Checked = True
        Me.JanuaryCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.JanuaryCheckBox.Cursor = System.Windows.Forms.Cursors.Default
        Me.JanuaryCheckBox.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.JanuaryCheckBox.ForeColor = System.Drawing.SystemColors.ControlText
        Me.JanuaryCheckBox.Location = New System.Drawing.Point(17, 38)
        Me.JanuaryCheckBox.Name = "chkJan"
        Me.JanuaryCheckBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.JanuaryCheckBox.Size = New System.Drawing.Size(65, 17)
        Me.JanuaryCheckBox.TabIndex = 1
        Me.JanuaryCheckBox.Text = "&January"
        Me.JanuaryCheckBox.UseVisualStyleBackColor = False
        '
        'JulyCheckBox
        '
        Me.JulyCheckBox.AutoSize = True
        Me.JulyCheckBox.BackColor = System.Drawing.SystemColors.Control
        Me.JulyCheckBox.Checked = True
        Me.JulyCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.JulyCheckBox.Cursor = System.Windows.Forms.Cursors.Default
        Me.JulyCheckBox.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.JulyCheckBox.ForeColor = System.Drawing.SystemColors.ControlText
        Me.JulyCheckBox.Location = New System.Drawing.Point(185, 38)
        Me.JulyCheckBox.Name = "chkJuly"
        Me.JulyCheckBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.JulyCheckBox.Size = New System.Drawing.Size(45, 17)
        Me.JulyCheckBox.TabIndex = 7
        Me.JulyCheckBox.Text = "Ju&ly"
        Me.JulyCheckBox.UseVisualStyleBackColor = False
        '
        'DecemberCheckBox
        '
        Me.DecemberCheckBox.AutoSize = True
        Me.DecemberCheckBox.BackColor = System.Drawing.SystemColors.Control
        Me.DecemberCheckBox.Checked = True
        Me.DecemberCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.DecemberCheckBox.Cursor = System.Windows.Forms.Cursors.Default
        Me.DecemberCheckBox.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DecemberCheckBox.ForeColor = System.Drawing.SystemColors.ControlText
        Me.DecemberCheckBox.Location = New System.Drawing.Point(185, 186)
        Me.DecemberCheckBox.Name = "chkDec"
        Me.DecemberCheckBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DecemberCheckBox.Size = New System.Drawing.Size(74, 17)
        Me.DecemberCheckBox.TabIndex = 12
        Me.DecemberCheckBox.Text = "&December"
        Me.DecemberCheckBox.UseVisualStyleBackColor = False
        '
        'NovemberCheckBox
        '
        Me.NovemberCheckBox.AutoSize = True
        Me.NovemberCheckBox.BackColor = System.Drawing.SystemColors.Control
        Me.NovemberCheckBox.Checked = True
        Me.NovemberCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.NovemberCheckBox.Cursor = System.Windows.Forms.Cursors.Default
        Me.NovemberCheckBox.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NovemberCheckBox.ForeColor = System.Drawing.SystemColors.ControlText
        Me.NovemberCheckBox.Location = New System.Drawing.Point(185, 156)
        Me.NovemberCheckBox.Name = "chkNov"
        Me.NovemberCheckBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.NovemberCheckBox.Size = New System.Drawing.Size(75, 17)
        Me.NovemberCheckBox.TabIndex = 11
        Me.NovemberCheckBox.Text = "&November"
        Me.NovemberCheckBox.UseVisualStyleBackColor = False
        '
        'OctoberCheckBox
        '
        Me.OctoberCheckBox.AutoSize = True
        Me.OctoberCheckBox.BackColor = System.Drawing.SystemColors.Control
        Me.OctoberCheckBox.Checked = True
        Me.OctoberCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.OctoberCheckBox.Cursor = System.Windows.Forms.Cursors.Default
        Me.OctoberCheckBox.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OctoberCheckBox.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OctoberCheckBox.Location = New System.Drawing.Point(185, 127)
        Me.OctoberCheckBox.Name = "chkOct"
        Me.OctoberCheckBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OctoberCheckBox.Size = New System.Drawing.Size(65, 17)
        Me.OctoberCheckBox.TabIndex = 10
        Me.OctoberCheckBox.Text = "&October"
        Me.OctoberCheckBox.UseVisualStyleBackColor = False
        '
        'SeptemberCheckBox
        '
        Me.SeptemberCheckBox.AutoSize = True
        Me.SeptemberCheckBox.BackColor = System.Drawing.SystemColors.Control
        Me.SeptemberCheckBox.Checked = True
        Me.SeptemberCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.SeptemberCheckBox.Cursor = System.Windows.Forms.Cursors.Default
        Me.SeptemberCheckBox.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SeptemberCheckBox.ForeColor = System.Drawing.SystemColors.ControlText
        Me.SeptemberCheckBox.Location = New System.Drawing.Point(185, 97)
        Me.SeptemberCheckBox.Name = "chkSep"
        Me.SeptemberCheckBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SeptemberCheckBox.Size = New System.Drawing.Size(78, 17)
        Me.SeptemberCheckBox.TabIndex = 9
        Me.SeptemberCheckBox.Text = "&September"
        Me.SeptemberCheckBox.UseVisualStyleBackColor = False
        '
        'AugustCheckBox
        '
        Me.AugustCheckBox.AutoSize = True
        Me.AugustCheckBox.BackColor = System.Drawing.SystemColors.Control
        Me.AugustCheckBox.Checked = True
        Me.AugustCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.AugustCheckBox.Cursor = System.Windows.Forms.Cursors.Default
        Me.AugustCheckBox.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AugustCheckBox.ForeColor = System.Drawing.SystemColors.ControlText
        Me.AugustCheckBox.Location = New System.Drawing.Point(185, 67)
        Me.AugustCheckBox.Name = "chkAug"
        Me.AugustCheckBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.AugustCheckBox.Size = New System.Drawing.Size(60, 17)
        Me.AugustCheckBox.TabIndex = 8
        Me.AugustCheckBox.Text = "Au&gust"
        Me.AugustCheckBox.UseVisualStyleBackColor = False
        '
        'DescriptionLabel
        '
        Me.DescriptionLabel.BackColor = System.Drawing.SystemColors.Control
        Me.DescriptionLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.DescriptionLabel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DescriptionLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.DescriptionLabel.Location = New System.Drawing.Point(9, 8)
        Me.DescriptionLabel.Name = "lblDescription"
        Me.DescriptionLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DescriptionLabel.Size = New System.Drawing.Size(273, 16)
        Me.DescriptionLabel.TabIndex = 15
        Me.DescriptionLabel.Text = "Please select the months you would like the task to run"
        '
        'CancelButton
        '
        Me.CancelButton.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.CancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelButton.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CancelButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CancelButton.Location = New System.Drawing.Point(153, 216)
        Me.CancelButton.Name = "cmdCancel"
        Me.CancelButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CancelButton.Size = New System.Drawing.Size(73, 23)
        Me.CancelButton.TabIndex = 14
        Me.CancelButton.Text = "Cancel"
        Me.CancelButton.UseVisualStyleBackColor = False
        '
        'OkButton
        '
        Me.OkButton.BackColor = System.Drawing.SystemColors.Control
        Me.OkButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.OkButton.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OkButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OkButton.Location = New System.Drawing.Point(65, 216)
        Me.OkButton.Name = "cmdOk"
        Me.OkButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OkButton.Size = New System.Drawing.Size(73, 23)
        Me.OkButton.TabIndex = 13
        Me.OkButton.Text = "OK"
        Me.OkButton.UseVisualStyleBackColor = False
        '
        'MonthSelectionForm
        '
        Me.AcceptButton = Me.OkButton
        MyBase.CancelButton = Me.CancelButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(290, 252)
        Me.Controls.Add(Me.JuneCheckBox)
        Me.Controls.Add(Me.MayCheckBox)
        Me.Controls.Add(Me.AprilCheckBox)
        Me.Controls.Add(Me.MarchCheckBox)
        Me.Controls.Add(Me.FebruaryCheckBox)
        Me.Controls.Add(Me.JanuaryCheckBox)
        Me.Controls.Add(Me.DescriptionLabel)
        Me.Controls.Add(Me.JulyCheckBox)
        Me.Controls.Add(Me.CancelButton)
        Me.Controls.Add(Me.OkButton)
        Me.Controls.Add(Me.DecemberCheckBox)
        Me.Controls.Add(Me.NovemberCheckBox)
        Me.Controls.Add(Me.OctoberCheckBox)
        Me.Controls.Add(Me.SeptemberCheckBox)
        Me.Controls.Add(Me.AugustCheckBox)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SelectMonths"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Select Months"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents JuneCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents MayCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents AprilCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents MarchCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents FebruaryCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents JanuaryCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents JulyCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents DecemberCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents NovemberCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents OctoberCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents SeptemberCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents AugustCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents DescriptionLabel As System.Windows.Forms.Label
    Friend WithEvents CancelButton As System.Windows.Forms.Button
    Friend WithEvents OkButton As System.Windows.Forms.Button
#End Region

End Class
