<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CriteriaForm2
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
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CriteriaForm2))
        Me.CriteriaList = New System.Windows.Forms.ListBox
        Me.GroupByPanel = New System.Windows.Forms.Panel
        Me.GroupByLabel = New System.Windows.Forms.Label
        Me.GroupByCombo = New System.Windows.Forms.ComboBox
        Me.FieldCombo = New System.Windows.Forms.ComboBox
        Me.ListPanel = New System.Windows.Forms.Panel
        Me.OperatorsAndValuesPanel = New System.Windows.Forms.Panel
        Me.FilterValueTextBox = New System.Windows.Forms.TextBox
        Me.OperatorGroupBox = New System.Windows.Forms.GroupBox
        Me.OrButton = New System.Windows.Forms.Button
        Me.AndButton = New System.Windows.Forms.Button
        Me.OpenGroupButton = New System.Windows.Forms.Button
        Me.CloseGroupButton = New System.Windows.Forms.Button
        Me.OpenDeleteButton = New System.Windows.Forms.Button
        Me.CloseDeleteButton = New System.Windows.Forms.Button
        Me.DeleteButton = New System.Windows.Forms.Button
        Me.ClearButton = New System.Windows.Forms.Button
        Me.ValueLabel = New System.Windows.Forms.Label
        Me.OperatorLabel = New System.Windows.Forms.Label
        Me.FieldLabel = New System.Windows.Forms.Label
        Me.OperatorCombo = New System.Windows.Forms.ComboBox
        Me.UrlTextBox = New System.Windows.Forms.TextBox
        Me.ApplyToButton = New System.Windows.Forms.Button
        Me.CancelButton = New System.Windows.Forms.Button
        Me.OkButton = New System.Windows.Forms.Button
        Me.ButtonsPanel = New System.Windows.Forms.Panel
        Me.OtherOptionsPanel = New System.Windows.Forms.Panel
        Me.LastNDaysPanel = New System.Windows.Forms.Panel
        Me.DaysLabel = New System.Windows.Forms.Label
        Me.DaysTextBox = New System.Windows.Forms.TextBox
        Me.DisplayForLastLabel = New System.Windows.Forms.Label
        Me.NameAndUrlPanel = New System.Windows.Forms.Panel
        Me.NameAndUrlGroupBox = New System.Windows.Forms.GroupBox
        Me.ReportNameLabel = New System.Windows.Forms.Label
        Me.TabLabel = New System.Windows.Forms.Label
        Me.UrlLabel = New System.Windows.Forms.Label
        Me.TabNameLabel = New System.Windows.Forms.Label
        Me.DescriptionPanel = New System.Windows.Forms.Panel
        Me.PageIconPictureBox = New System.Windows.Forms.PictureBox
        Me.DescriptionLabel = New System.Windows.Forms.Label
        Me.GroupByPanel.SuspendLayout()
        Me.ListPanel.SuspendLayout()
        Me.OperatorsAndValuesPanel.SuspendLayout()
        Me.ButtonsPanel.SuspendLayout()
        Me.OtherOptionsPanel.SuspendLayout()
        Me.LastNDaysPanel.SuspendLayout()
        Me.NameAndUrlPanel.SuspendLayout()
        Me.DescriptionPanel.SuspendLayout()
        CType(Me.PageIconPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'CriteriaList
        '
        Me.CriteriaList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CriteriaList.HorizontalExtent = 2
        Me.CriteriaList.IntegralHeight = False
        Me.CriteriaList.Location = New System.Drawing.Point(3, 0)
        Me.CriteriaList.Name = "lstCriteria"
        Me.CriteriaList.Size = New System.Drawing.Size(482, 111)
        Me.CriteriaList.TabIndex = 24
        '
        'GroupByPanel
        '
        Me.GroupByPanel.Controls.Add(Me.GroupByLabel)
        Me.GroupByPanel.Controls.Add(Me.GroupByCombo)
        Me.GroupByPanel.Dock = System.Windows.Forms.DockStyle.Left
        Me.GroupByPanel.Location = New System.Drawing.Point(0, 0)
        Me.GroupByPanel.Name = "pnlGroupBy"
        Me.GroupByPanel.Size = New System.Drawing.Size(278, 35)
        Me.GroupByPanel.TabIndex = 0
        '
        'GroupByLabel
        '
        Me.GroupByLabel.AutoSize = True
        Me.GroupByLabel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupByLabel.Location = New System.Drawing.Point(4, 10)
        Me.GroupByLabel.Name = "lblGroupBy"
        Me.GroupByLabel.Size = New System.Drawing.Size(61, 13)
        Me.GroupByLabel.TabIndex = 6
        Me.GroupByLabel.Text = "&Group By:"
        '
        'GroupByCombo
        '
        Me.GroupByCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.GroupByCombo.Location = New System.Drawing.Point(95, 7)
        Me.GroupByCombo.Name = "cmbGrpBy"
        Me.GroupByCombo.Size = New System.Drawing.Size(177, 21)
        Me.GroupByCombo.TabIndex = 7
        '
        'FieldCombo
        '
        Me.FieldCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FieldCombo.DropDownWidth = 140
        Me.FieldCombo.ItemHeight = 13
        Me.FieldCombo.Location = New System.Drawing.Point(4, 21)
        Me.FieldCombo.Name = "cmbField"
        Me.FieldCombo.Size = New System.Drawing.Size(152, 21)
        Me.FieldCombo.TabIndex = 11
        '
        'ListPanel
        '
        Me.ListPanel.Controls.Add(Me.CriteriaList)
        Me.ListPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ListPanel.Location = New System.Drawing.Point(0, 210)
        Me.ListPanel.Name = "pnlList"
        Me.ListPanel.Padding = New System.Windows.Forms.Padding(3, 0, 3, 4)
        Me.ListPanel.Size = New System.Drawing.Size(488, 115)
        Me.ListPanel.TabIndex = 3
        '
        'OperatorsAndValuesPanel
        '
        Me.OperatorsAndValuesPanel.Controls.Add(Me.FilterValueTextBox)
        Me.OperatorsAndValuesPanel.Controls.Add(Me.OperatorGroupBox)
        Me.OperatorsAndValuesPanel.Controls.Add(Me.OrButton)
        Me.OperatorsAndValuesPanel.Controls.Add(Me.AndButton)
        Me.OperatorsAndValuesPanel.Controls.Add(Me.OpenGroupButton)
        Me.OperatorsAndValuesPanel.Controls.Add(Me.CloseGroupButton)
        Me.OperatorsAndValuesPanel.Controls.Add(Me.OpenDeleteButton)
        Me.OperatorsAndValuesPanel.Controls.Add(Me.CloseDeleteButton)
        Me.OperatorsAndValuesPanel.Controls.Add(Me.DeleteButton)
        Me.OperatorsAndValuesPanel.Controls.Add(Me.ClearButton)
        Me.OperatorsAndValuesPanel.Controls.Add(Me.ValueLabel)
        Me.OperatorsAndValuesPanel.Controls.Add(Me.OperatorLabel)
        Me.OperatorsAndValuesPanel.Controls.Add(Me.FieldLabel)
        Me.OperatorsAndValuesPanel.Controls.Add(Me.OperatorCombo)
        Me.OperatorsAndValuesPanel.Controls.Add(Me.FieldCombo)
        Me.OperatorsAndValuesPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.OperatorsAndValuesPanel.Location = New System.Drawing.Point(0, 135)
        Me.OperatorsAndValuesPanel.Name = "pnlOperatorsAndValues"
        Me.OperatorsAndValuesPanel.Size = New System.Drawing.Size(488, 75)
        Me.OperatorsAndValuesPanel.TabIndex = 2
        '
        'FilterValueTextBox
        '
        Me.FilterValueTextBox.Location = New System.Drawing.Point(328, 21)
        Me.FilterValueTextBox.Name = "txtFilterValue"
        Me.FilterValueTextBox.Size = New System.Drawing.Size(153, 21)
        Me.FilterValueTextBox.TabIndex = 15
        '
        'OperatorGroupBox
        '
        Me.OperatorGroupBox.Location = New System.Drawing.Point(0, -5)
        Me.OperatorGroupBox.Name = "GroupBox1"
        Me.OperatorGroupBox.Size = New System.Drawing.Size(488, 9)
        Me.OperatorGroupBox.TabIndex = 52
        Me.OperatorGroupBox.TabStop = False
        '
        'OrButton
        '
        Me.OrButton.Location = New System.Drawing.Point(130, 48)
        Me.OrButton.Name = "cmdOR"
        Me.OrButton.Size = New System.Drawing.Size(120, 23)
        Me.OrButton.TabIndex = 17
        Me.OrButton.Text = " 'O&R' to Filter"
        '
        'AndButton
        '
        Me.AndButton.Location = New System.Drawing.Point(4, 48)
        Me.AndButton.Name = "cmdAND"
        Me.AndButton.Size = New System.Drawing.Size(124, 23)
        Me.AndButton.TabIndex = 16
        Me.AndButton.Text = " &Add to Filter"
        '
        'OpenGroupButton
        '
        Me.OpenGroupButton.Image = CType(resources.GetObject("cmdOpen.Image"), System.Drawing.Image)
        Me.OpenGroupButton.Location = New System.Drawing.Point(339, 48)
        Me.OpenGroupButton.Name = "cmdOpen"
        Me.OpenGroupButton.Size = New System.Drawing.Size(24, 21)
        Me.OpenGroupButton.TabIndex = 18
        '
        'CloseGroupButton
        '
        Me.CloseGroupButton.Image = CType(resources.GetObject("cmdCls.Image"), System.Drawing.Image)
        Me.CloseGroupButton.Location = New System.Drawing.Point(363, 48)
        Me.CloseGroupButton.Name = "cmdCls"
        Me.CloseGroupButton.Size = New System.Drawing.Size(24, 21)
        Me.CloseGroupButton.TabIndex = 19
        '
        'OpenDeleteButton
        '
        Me.OpenDeleteButton.Image = CType(resources.GetObject("cmdOpenDel.Image"), System.Drawing.Image)
        Me.OpenDeleteButton.Location = New System.Drawing.Point(387, 48)
        Me.OpenDeleteButton.Name = "cmdOpenDel"
        Me.OpenDeleteButton.Size = New System.Drawing.Size(24, 21)
        Me.OpenDeleteButton.TabIndex = 20
        '
        'CloseDeleteButton
        '
        Me.CloseDeleteButton.Image = CType(resources.GetObject("cmdclsDel.Image"), System.Drawing.Image)
        Me.CloseDeleteButton.Location = New System.Drawing.Point(411, 48)
        Me.CloseDeleteButton.Name = "cmdclsDel"
        Me.CloseDeleteButton.Size = New System.Drawing.Size(24, 21)
        Me.CloseDeleteButton.TabIndex = 21
        '
        'DeleteButton
        '
        Me.DeleteButton.Image = CType(resources.GetObject("cmdDel.Image"), System.Drawing.Image)
        Me.DeleteButton.Location = New System.Drawing.Point(435, 48)
        Me.DeleteButton.Name = "cmdDel"
        Me.DeleteButton.Size = New System.Drawing.Size(24, 21)
        Me.DeleteButton.TabIndex = 22
        '
        'ClearButton
        '
        Me.ClearButton.Image = CType(resources.GetObject("cmdClr.Image"), System.Drawing.Image)
        Me.ClearButton.Location = New System.Drawing.Point(459, 48)
        Me.ClearButton.Name = "cmdClr"
        Me.ClearButton.Size = New System.Drawing.Size(24, 21)
        Me.ClearButton.TabIndex = 23
        '
        'ValueLabel
        '
        Me.ValueLabel.AutoSize = True
        Me.ValueLabel.Location = New System.Drawing.Point(326, 5)
        Me.ValueLabel.Name = "LblValue"
        Me.ValueLabel.Size = New System.Drawing.Size(36, 13)
        Me.ValueLabel.TabIndex = 14
        Me.ValueLabel.Text = "&Value "
        '
        'OperatorLabel
        '
        Me.OperatorLabel.AutoSize = True
        Me.OperatorLabel.Location = New System.Drawing.Point(163, 5)
        Me.OperatorLabel.Name = "lblOperator"
        Me.OperatorLabel.Size = New System.Drawing.Size(54, 13)
        Me.OperatorLabel.TabIndex = 12
        Me.OperatorLabel.Text = "O&perator "
        '
        'FieldLabel
        '
        Me.FieldLabel.AutoSize = True
        Me.FieldLabel.Location = New System.Drawing.Point(5, 5)
        Me.FieldLabel.Name = "lblField"
        Me.FieldLabel.Size = New System.Drawing.Size(32, 13)
        Me.FieldLabel.TabIndex = 10
        Me.FieldLabel.Text = "&Field "
        '
        'OperatorCombo
        '
        Me.OperatorCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.OperatorCombo.DropDownWidth = 120
        Me.OperatorCombo.ItemHeight = 13
        Me.OperatorCombo.Location = New System.Drawing.Point(164, 21)
        Me.OperatorCombo.Name = "cmbOperator"
        Me.OperatorCombo.Size = New System.Drawing.Size(152, 21)
        Me.OperatorCombo.TabIndex = 13
        '
        'UrlTextBox
        '
        Me.UrlTextBox.Location = New System.Drawing.Point(95, 28)
        Me.UrlTextBox.MaxLength = 255
        Me.UrlTextBox.Name = "txtURL"
        Me.UrlTextBox.ReadOnly = True
        Me.UrlTextBox.Size = New System.Drawing.Size(333, 21)
        Me.UrlTextBox.TabIndex = 5
        Me.UrlTextBox.Text = "http://reports.example:7777"
        '
        'ApplyToButton
        '
        Me.ApplyToButton.Location = New System.Drawing.Point(4, 0)
        Me.ApplyToButton.Name = "cmdApplyTo"
        Me.ApplyToButton.Size = New System.Drawing.Size(70, 23)
        Me.ApplyToButton.TabIndex = 25
        Me.ApplyToButton.Text = "Apply &to..."
        '
        'CancelButton
        '
        Me.CancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelButton.Location = New System.Drawing.Point(418, 0)
        Me.CancelButton.Name = "cmdClose"
        Me.CancelButton.Size = New System.Drawing.Size(70, 23)
        Me.CancelButton.TabIndex = 27
        Me.CancelButton.Text = "&Cancel"
        '
        'OkButton
        '
        Me.OkButton.Location = New System.Drawing.Point(345, 0)
        Me.OkButton.Name = "cmdOk"
        Me.OkButton.Size = New System.Drawing.Size(70, 23)
        Me.OkButton.TabIndex = 26
        Me.OkButton.Text = "&OK"
        '
        'ButtonsPanel
        '
        Me.ButtonsPanel.Controls.Add(Me.ApplyToButton)
        Me.ButtonsPanel.Controls.Add(Me.CancelButton)
        Me.ButtonsPanel.Controls.Add(Me.OkButton)
        Me.ButtonsPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ButtonsPanel.Location = New System.Drawing.Point(0, 325)
        Me.ButtonsPanel.Name = "pnlbuttons"
        Me.ButtonsPanel.Size = New System.Drawing.Size(488, 24)
        Me.ButtonsPanel.TabIndex = 4
        Me.ButtonsPanel.TabStop = True
        '
        'OtherOptionsPanel
        '
        Me.OtherOptionsPanel.Controls.Add(Me.LastNDaysPanel)
        Me.OtherOptionsPanel.Controls.Add(Me.GroupByPanel)
        Me.OtherOptionsPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.OtherOptionsPanel.Location = New System.Drawing.Point(0, 100)
        Me.OtherOptionsPanel.Name = "pnlOtherOptions"
        Me.OtherOptionsPanel.Size = New System.Drawing.Size(488, 35)
        Me.OtherOptionsPanel.TabIndex = 49
        Me.OtherOptionsPanel.Visible = False
        '
        'LastNDaysPanel
        '
        Me.LastNDaysPanel.Controls.Add(Me.DaysLabel)
        Me.LastNDaysPanel.Controls.Add(Me.DaysTextBox)
        Me.LastNDaysPanel.Controls.Add(Me.DisplayForLastLabel)
        Me.LastNDaysPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LastNDaysPanel.Location = New System.Drawing.Point(278, 0)
        Me.LastNDaysPanel.Name = "pnlLast_N_Days"
        Me.LastNDaysPanel.Size = New System.Drawing.Size(210, 35)
        Me.LastNDaysPanel.TabIndex = 1
        Me.LastNDaysPanel.Visible = False
        '
        'DaysLabel
        '
        Me.DaysLabel.AutoSize = True
        Me.DaysLabel.Location = New System.Drawing.Point(134, 10)
        Me.DaysLabel.Name = "lblDays"
        Me.DaysLabel.Size = New System.Drawing.Size(30, 13)
        Me.DaysLabel.TabIndex = 5
        Me.DaysLabel.Text = "days"
        '
        'DaysTextBox
        '
        Me.DaysTextBox.Location = New System.Drawing.Point(95, 7)
        Me.DaysTextBox.Name = "txt_N_Days"
        Me.DaysTextBox.Size = New System.Drawing.Size(34, 21)
        Me.DaysTextBox.TabIndex = 9
        Me.DaysTextBox.Text = "0"
        '
        'DisplayForLastLabel
        '
        Me.DisplayForLastLabel.AutoSize = True
        Me.DisplayForLastLabel.Location = New System.Drawing.Point(4, 10)
        Me.DisplayForLastLabel.Name = "lblInLast"
        Me.DisplayForLastLabel.Size = New System.Drawing.Size(82, 13)
        Me.DisplayForLastLabel.TabIndex = 8
        Me.DisplayForLastLabel.Text = "&Display for last:"
        '
        'NameAndUrlPanel
        '
        Me.NameAndUrlPanel.Controls.Add(Me.NameAndUrlGroupBox)
        Me.NameAndUrlPanel.Controls.Add(Me.ReportNameLabel)
        Me.NameAndUrlPanel.Controls.Add(Me.UrlTextBox)
        Me.NameAndUrlPanel.Controls.Add(Me.TabLabel)
        Me.NameAndUrlPanel.Controls.Add(Me.UrlLabel)
        Me.NameAndUrlPanel.Controls.Add(Me.TabNameLabel)
        Me.NameAndUrlPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.NameAndUrlPanel.Location = New System.Drawing.Point(0, 48)
        Me.NameAndUrlPanel.Name = "pnlNameAndURL"
        Me.NameAndUrlPanel.Size = New System.Drawing.Size(488, 52)
        Me.NameAndUrlPanel.TabIndex = 1
        '
        'NameAndUrlGroupBox
        '
        Me.NameAndUrlGroupBox.Location = New System.Drawing.Point(0, -5)
        Me.NameAndUrlGroupBox.Name = "GroupBox2"
        Me.NameAndUrlGroupBox.Size = New System.Drawing.Size(488, 9)
        Me.NameAndUrlGroupBox.TabIndex = 1
        Me.NameAndUrlGroupBox.TabStop = False
        '
        'ReportNameLabel
        '
        Me.ReportNameLabel.AutoSize = True
        Me.ReportNameLabel.Location = New System.Drawing.Point(92, 6)
        Me.ReportNameLabel.Name = "lblReportName"
        Me.ReportNameLabel.Size = New System.Drawing.Size(72, 13)
        Me.ReportNameLabel.TabIndex = 3
        Me.ReportNameLabel.Text = "Site Summary"
        '
        'TabLabel
        '
        Me.TabLabel.AutoSize = True
        Me.TabLabel.Location = New System.Drawing.Point(96, 6)
        Me.TabLabel.Name = "LblTab"
        Me.TabLabel.Size = New System.Drawing.Size(0, 13)
        Me.TabLabel.TabIndex = 3
        '
        'UrlLabel
        '
        Me.UrlLabel.AutoSize = True
        Me.UrlLabel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UrlLabel.Location = New System.Drawing.Point(5, 31)
        Me.UrlLabel.Name = "lblURL"
        Me.UrlLabel.Size = New System.Drawing.Size(38, 13)
        Me.UrlLabel.TabIndex = 4
        Me.UrlLabel.Text = "URL : "
        '
        'TabNameLabel
        '
        Me.TabNameLabel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TabNameLabel.Location = New System.Drawing.Point(4, 6)
        Me.TabNameLabel.Name = "lblTabname"
        Me.TabNameLabel.Size = New System.Drawing.Size(84, 15)
        Me.TabNameLabel.TabIndex = 2
        Me.TabNameLabel.Text = "Report Name:"
        '
        'DescriptionPanel
        '
        Me.DescriptionPanel.BackColor = System.Drawing.Color.White
        Me.DescriptionPanel.BackgroundImage = CType(resources.GetObject("pnlDescription.BackgroundImage"), System.Drawing.Image)
        Me.DescriptionPanel.Controls.Add(Me.PageIconPictureBox)
        Me.DescriptionPanel.Controls.Add(Me.DescriptionLabel)
        Me.DescriptionPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.DescriptionPanel.Location = New System.Drawing.Point(0, 0)
        Me.DescriptionPanel.Name = "pnlDescription"
        Me.DescriptionPanel.Size = New System.Drawing.Size(488, 48)
        Me.DescriptionPanel.TabIndex = 0
        '
        'PageIconPictureBox
        '
        Me.PageIconPictureBox.Image = CType(resources.GetObject("PicPageIcon.Image"), System.Drawing.Image)
        Me.PageIconPictureBox.Location = New System.Drawing.Point(11, 10)
        Me.PageIconPictureBox.Name = "PicPageIcon"
        Me.PageIconPictureBox.Size = New System.Drawing.Size(30, 27)
        Me.PageIconPictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PageIconPictureBox.TabIndex = 50
        Me.PageIconPictureBox.TabStop = False
        '
        'DescriptionLabel
        '
        Me.DescriptionLabel.BackColor = System.Drawing.Color.White
        Me.DescriptionLabel.Location = New System.Drawing.Point(48, 4)
        Me.DescriptionLabel.Name = "lblDescription"
        Me.DescriptionLabel.Size = New System.Drawing.Size(431, 40)
        Me.DescriptionLabel.TabIndex = 0
        Me.DescriptionLabel.Text = resources.GetString("lblDescription.Text")
        '
        'CriteriaForm2
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(488, 349)
        Me.Controls.Add(Me.ListPanel)
        Me.Controls.Add(Me.OperatorsAndValuesPanel)
        Me.Controls.Add(Me.ButtonsPanel)
        Me.Controls.Add(Me.OtherOptionsPanel)
        Me.Controls.Add(Me.NameAndUrlPanel)
        Me.Controls.Add(Me.DescriptionPanel)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "PRCriteria"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Criteria"
        Me.GroupByPanel.ResumeLayout(False)
        Me.GroupByPanel.PerformLayout()
        Me.ListPanel.ResumeLayout(False)
        Me.OperatorsAndValuesPanel.ResumeLayout(False)
        Me.OperatorsAndValuesPanel.PerformLayout()
        Me.ButtonsPanel.ResumeLayout(False)
        Me.OtherOptionsPanel.ResumeLayout(False)
        Me.LastNDaysPanel.ResumeLayout(False)
        Me.LastNDaysPanel.PerformLayout()
        Me.NameAndUrlPanel.ResumeLayout(False)
        Me.NameAndUrlPanel.PerformLayout()
        Me.DescriptionPanel.ResumeLayout(False)
        Me.DescriptionPanel.PerformLayout()
        CType(Me.PageIconPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents CriteriaList As System.Windows.Forms.ListBox
    Friend WithEvents GroupByPanel As System.Windows.Forms.Panel
    Friend WithEvents GroupByLabel As System.Windows.Forms.Label
    Friend WithEvents GroupByCombo As System.Windows.Forms.ComboBox
    Friend WithEvents FieldCombo As System.Windows.Forms.ComboBox
    Friend WithEvents ListPanel As System.Windows.Forms.Panel
    Friend WithEvents OperatorsAndValuesPanel As System.Windows.Forms.Panel
    Friend WithEvents OrButton As System.Windows.Forms.Button
    Friend WithEvents AndButton As System.Windows.Forms.Button
    Friend WithEvents OpenGroupButton As System.Windows.Forms.Button
    Friend WithEvents CloseGroupButton As System.Windows.Forms.Button
    Friend WithEvents OpenDeleteButton As System.Windows.Forms.Button
    Friend WithEvents CloseDeleteButton As System.Windows.Forms.Button
    Friend WithEvents DeleteButton As System.Windows.Forms.Button
    Friend WithEvents ClearButton As System.Windows.Forms.Button
    Friend WithEvents ValueLabel As System.Windows.Forms.Label
    Friend WithEvents OperatorLabel As System.Windows.Forms.Label
    Friend WithEvents FieldLabel As System.Windows.Forms.Label
    Friend WithEvents OperatorCombo As System.Windows.Forms.ComboBox
    Friend WithEvents UrlTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ApplyToButton As System.Windows.Forms.Button
    Friend Shadows WithEvents CancelButton As System.Windows.Forms.Button
    Friend WithEvents OkButton As System.Windows.Forms.Button
    Friend WithEvents ButtonsPanel As System.Windows.Forms.Panel
    Friend WithEvents OtherOptionsPanel As System.Windows.Forms.Panel
    Friend WithEvents NameAndUrlPanel As System.Windows.Forms.Panel
    Friend WithEvents TabLabel As System.Windows.Forms.Label
    Friend WithEvents UrlLabel As System.Windows.Forms.Label
    Friend WithEvents TabNameLabel As System.Windows.Forms.Label
    Friend WithEvents DescriptionPanel As System.Windows.Forms.Panel
    Friend WithEvents DescriptionLabel As System.Windows.Forms.Label
    Friend WithEvents PageIconPictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents ReportNameLabel As System.Windows.Forms.Label
    Friend WithEvents OperatorGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents NameAndUrlGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents FilterValueTextBox As System.Windows.Forms.TextBox
    Friend WithEvents LastNDaysPanel As System.Windows.Forms.Panel
    Friend WithEvents DaysLabel As System.Windows.Forms.Label
    Friend WithEvents DaysTextBox As System.Windows.Forms.TextBox
    Friend WithEvents DisplayForLastLabel As System.Windows.Forms.Label
End Class
