Namespace AdminReport
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CheckNamesDialog
    Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code"
    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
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
        Me.OkButton = New System.Windows.Forms.Button
        Me.CmdCancelButton = New System.Windows.Forms.Button
        Me.NameList = New System.Windows.Forms.ListBox
        Me.ChangeOption = New System.Windows.Forms.RadioButton
        Me.DeleteOption = New System.Windows.Forms.RadioButton
        Me.MessageLabel = New System.Windows.Forms.Label
        Me.OptionLabel = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'OkButton
        '
        Me.OkButton.Location = New System.Drawing.Point(391, 130)
        Me.OkButton.Name = "cmdOK"
        Me.OkButton.Size = New System.Drawing.Size(75, 23)
        Me.OkButton.TabIndex = 5
        Me.OkButton.Text = "&OK"
        Me.OkButton.UseVisualStyleBackColor = True
        '
        'CmdCancelButton
        '
        Me.CmdCancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CmdCancelButton.Location = New System.Drawing.Point(391, 159)
        Me.CmdCancelButton.Name = "cmdCancel"
        Me.CmdCancelButton.Size = New System.Drawing.Size(75, 23)
        Me.CmdCancelButton.TabIndex = 6
        Me.CmdCancelButton.Text = "&Cancel"
        Me.CmdCancelButton.UseVisualStyleBackColor = True
        '
        'NameList
        '
        Me.NameList.FormattingEnabled = True
        Me.NameList.Location = New System.Drawing.Point(11, 130)
        Me.NameList.Name = "NameList"
        Me.NameList.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.NameList.Size = New System.Drawing.Size(374, 95)
        Me.NameList.Sorted = True
        Me.NameList.TabIndex = 4
        '
        'ChangeOption
        '
        Me.ChangeOption.AutoSize = True
        Me.ChangeOption.Checked = True
        Me.ChangeOption.Location = New System.Drawing.Point(12, 100)
        Me.ChangeOption.Name = "optChange"
        Me.ChangeOption.Size = New System.Drawing.Size(74, 17)
        Me.ChangeOption.TabIndex = 3
        Me.ChangeOption.TabStop = True
        Me.ChangeOption.Text = "&Change to"
        Me.ChangeOption.UseVisualStyleBackColor = True
        '
        'DeleteOption
        '
        Me.DeleteOption.AutoSize = True
        Me.DeleteOption.Location = New System.Drawing.Point(12, 77)
        Me.DeleteOption.Name = "optDelete"
        Me.DeleteOption.Size = New System.Drawing.Size(174, 17)
        Me.DeleteOption.TabIndex = 2
        Me.DeleteOption.Text = "&Delete this recipient from the list"
        Me.DeleteOption.UseVisualStyleBackColor = True
        '
        'MessageLabel
        '
        Me.MessageLabel.AutoSize = True
        Me.MessageLabel.Location = New System.Drawing.Point(12, 14)
        Me.MessageLabel.Name = "lblMessage"
        Me.MessageLabel.Size = New System.Drawing.Size(120, 13)
        Me.MessageLabel.TabIndex = 0
        Me.MessageLabel.Text = "information at page load"
        '
        'OptionLabel
        '
        Me.OptionLabel.AutoSize = True
        Me.OptionLabel.Location = New System.Drawing.Point(12, 53)
        Me.OptionLabel.Name = "lblOptMessage"
        Me.OptionLabel.Size = New System.Drawing.Size(82, 13)
        Me.OptionLabel.TabIndex = 1
        Me.OptionLabel.Text = "Do you want to:"
        '
        'CheckNamesDialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.CmdCancelButton
        Me.ClientSize = New System.Drawing.Size(472, 234)
        Me.Controls.Add(Me.OptionLabel)
        Me.Controls.Add(Me.MessageLabel)
        Me.Controls.Add(Me.DeleteOption)
        Me.Controls.Add(Me.ChangeOption)
        Me.Controls.Add(Me.NameList)
        Me.Controls.Add(Me.CmdCancelButton)
        Me.Controls.Add(Me.OkButton)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "CheckNamesDialog"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Check Names"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region

    Friend WithEvents OkButton As System.Windows.Forms.Button
    Friend WithEvents CmdCancelButton As System.Windows.Forms.Button
    Friend WithEvents NameList As System.Windows.Forms.ListBox
    Friend WithEvents ChangeOption As System.Windows.Forms.RadioButton
    Friend WithEvents DeleteOption As System.Windows.Forms.RadioButton
    Friend WithEvents MessageLabel As System.Windows.Forms.Label
    Friend WithEvents OptionLabel As System.Windows.Forms.Label
End Class
End Namespace
