<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CriteriaForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CriteriaForm))
        Me.CriteriaList = New System.Windows.Forms.ListBox()
        Me.FieldCombo = New System.Windows.Forms.ComboBox()
        Me.ListPanel = New System.Windows.Forms.Panel()
        Me.OperatorsAndValuesPanel = New System.Windows.Forms.Panel()
        Me.FilterValueTextBox = New System.Windows.Forms.TextBox()
        Me.OrButton = New System.Windows.Forms.Button()
        Me.AndButton = New System.Windows.Forms.Button()
        Me.OpenButton = New System.Windows.Forms.Button()
        Me.ClearButton = New System.Windows.Forms.Button()
        Me.OpenDelButton = New System.Windows.Forms.Button()
        Me.ClsDelButton = New System.Windows.Forms.Button()
        Me.DeleteButton = New System.Windows.Forms.Button()
        Me.ClearAllButton = New System.Windows.Forms.Button()
        Me.ValueLabel = New System.Windows.Forms.Label()
        Me.OperatorLabel = New System.Windows.Forms.Label()
        Me.FieldLabel = New System.Windows.Forms.Label()
        Me.OperatorCombo = New System.Windows.Forms.ComboBox()
        Me.CloseButton = New System.Windows.Forms.Button()
        Me.OkButton = New System.Windows.Forms.Button()
        Me.ButtonsPanel = New System.Windows.Forms.Panel()
        Me.NameUrlPanel = New System.Windows.Forms.Panel()
        Me.ReportNameLabel = New System.Windows.Forms.Label()
        Me.TabLabel = New System.Windows.Forms.Label()
        Me.TabNameLabel = New System.Windows.Forms.Label()
        Me.DescriptionPanel = New System.Windows.Forms.Panel()
        Me.PageIconBox = New System.Windows.Forms.PictureBox()
        Me.DescriptionLabel = New System.Windows.Forms.Label()
        Me.ListPanel.SuspendLayout()
        Me.OperatorsAndValuesPanel.SuspendLayout()
        Me.ButtonsPanel.SuspendLayout()
        Me.NameUrlPanel.SuspendLayout()
        Me.DescriptionPanel.SuspendLayout()
        CType(Me.PageIconBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'CriteriaList
        '
        Me.CriteriaList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CriteriaList.HorizontalExtent = 2
        Me.CriteriaList.IntegralHeight = False
        Me.CriteriaList.Location = New System.Drawing.Point(3, 0)
        Me.CriteriaList.Name = "lstCriteria"
        Me.CriteriaList.Size = New System.Drawing.Size(482, 172)
        Me.CriteriaList.TabIndex = 24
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
        Me.ListPanel.Location = New System.Drawing.Point(0, 149)
        Me.ListPanel.Name = "pnlList"
        Me.ListPanel.Padding = New System.Windows.Forms.Padding(3, 0, 3, 4)
        Me.ListPanel.Size = New System.Drawing.Size(488, 176)
        Me.ListPanel.TabIndex = 3
        '
        'OperatorsAndValuesPanel
        '
        Me.OperatorsAndValuesPanel.Controls.Add(Me.FilterValueTextBox)
        Me.OperatorsAndValuesPanel.Controls.Add(Me.OrButton)
        Me.OperatorsAndValuesPanel.Controls.Add(Me.AndButton)
        Me.OperatorsAndValuesPanel.Controls.Add(Me.OpenButton)
        Me.OperatorsAndValuesPanel.Controls.Add(Me.ClearButton)
        Me.OperatorsAndValuesPanel.Controls.Add(Me.OpenDelButton)
        Me.OperatorsAndValuesPanel.Controls.Add(Me.ClsDelButton)
        Me.OperatorsAndValuesPanel.Controls.Add(Me.DeleteButton)
        Me.OperatorsAndValuesPanel.Controls.Add(Me.ClearAllButton)
        Me.OperatorsAndValuesPanel.Controls.Add(Me.ValueLabel)
        Me.OperatorsAndValuesPanel.Controls.Add(Me.OperatorLabel)
        Me.OperatorsAndValuesPanel.Controls.Add(Me.FieldLabel)
        Me.OperatorsAndValuesPanel.Controls.Add(Me.OperatorCombo)
        Me.OperatorsAndValuesPanel.Controls.Add(Me.FieldCombo)
        Me.OperatorsAndValuesPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.OperatorsAndValuesPanel.Location = New System.Drawing.Point(0, 74)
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
        'OpenButton
        '
        Me.OpenButton.Image = CType(resources.GetObject("cmdOpen.Image"), System.Drawing.Image)
        Me.OpenButton.Location = New System.Drawing.Point(339, 48)
        Me.OpenButton.Name = "cmdOpen"
        Me.OpenButton.Size = New System.Drawing.Size(24, 21)
        Me.OpenButton.TabIndex = 18
        '
        'ClearButton
        '
        Me.ClearButton.Image = CType(resources.GetObject("cmdCls.Image"), System.Drawing.Image)
        Me.ClearButton.Location = New System.Drawing.Point(363, 48)
        Me.ClearButton.Name = "cmdCls"
        Me.ClearButton.Size = New System.Drawing.Size(24, 21)
        Me.ClearButton.TabIndex = 19
        '
        'OpenDelButton
        '
        Me.OpenDelButton.Image = CType(resources.GetObject("cmdOpenDel.Image"), System.Drawing.Image)
        Me.OpenDelButton.Location = New System.Drawing.Point(387, 48)
        Me.OpenDelButton.Name = "cmdOpenDel"
        Me.OpenDelButton.Size = New System.Drawing.Size(24, 21)
        Me.OpenDelButton.TabIndex = 20
        '
        'ClsDelButton
        '
        Me.ClsDelButton.Image = CType(resources.GetObject("cmdclsDel.Image"), System.Drawing.Image)
        Me.ClsDelButton.Location = New System.Drawing.Point(411, 48)
        Me.ClsDelButton.Name = "cmdclsDel"
        Me.ClsDelButton.Size = New System.Drawing.Size(24, 21)
        Me.ClsDelButton.TabIndex = 21
        '
        'DeleteButton
        '
        Me.DeleteButton.Image = CType(resources.GetObject("cmdDel.Image"), System.Drawing.Image)
        Me.DeleteButton.Location = New System.Drawing.Point(435, 48)
        Me.DeleteButton.Name = "cmdDel"
        Me.DeleteButton.Size = New System.Drawing.Size(24, 21)
        Me.DeleteButton.TabIndex = 22
        '
        'ClearAllButton
        '
        Me.ClearAllButton.Image = CType(resources.GetObject("cmdClr.Image"), System.Drawing.Image)
        Me.ClearAllButton.Location = New System.Drawing.Point(459, 48)
        Me.ClearAllButton.Name = "cmdClr"
        Me.ClearAllButton.Size = New System.Drawing.Size(24, 21)
        Me.ClearAllButton.TabIndex = 23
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
        'CloseButton
        '
        Me.CloseButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CloseButton.Location = New System.Drawing.Point(418, 0)
        Me.CloseButton.Name = "cmdClose"
        Me.CloseButton.Size = New System.Drawing.Size(70, 23)
        Me.CloseButton.TabIndex = 27
        Me.CloseButton.Text = "&Cancel"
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
        Me.ButtonsPanel.Controls.Add(Me.CloseButton)
        Me.ButtonsPanel.Controls.Add(Me.OkButton)
        Me.ButtonsPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ButtonsPanel.Location = New System.Drawing.Point(0, 325)
        Me.ButtonsPanel.Name = "pnlbuttons"
        Me.ButtonsPanel.Size = New System.Drawing.Size(488, 24)
        Me.ButtonsPanel.TabIndex = 4
        Me.ButtonsPanel.TabStop = True
        '
        'NameUrlPanel
        '
        Me.NameUrlPanel.Controls.Add(Me.ReportNameLabel)
        Me.NameUrlPanel.Controls.Add(Me.TabLabel)
        Me.NameUrlPanel.Controls.Add(Me.TabNameLabel)
        Me.NameUrlPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.NameUrlPanel.Location = New System.Drawing.Point(0, 48)
        Me.NameUrlPanel.Name = "pnlNameAndURL"
        Me.NameUrlPanel.Size = New System.Drawing.Size(488, 26)
        Me.NameUrlPanel.TabIndex = 1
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
        Me.DescriptionPanel.Controls.Add(Me.PageIconBox)
        Me.DescriptionPanel.Controls.Add(Me.DescriptionLabel)
        Me.DescriptionPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.DescriptionPanel.Location = New System.Drawing.Point(0, 0)
        Me.DescriptionPanel.Name = "pnlDescription"
        Me.DescriptionPanel.Size = New System.Drawing.Size(488, 48)
        Me.DescriptionPanel.TabIndex = 0
        '
        'PageIconBox
        '
        Me.PageIconBox.Image = CType(resources.GetObject("PicPageIcon.Image"), System.Drawing.Image)
        Me.PageIconBox.Location = New System.Drawing.Point(11, 10)
        Me.PageIconBox.Name = "PicPageIcon"
        Me.PageIconBox.Size = New System.Drawing.Size(30, 27)
        Me.PageIconBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PageIconBox.TabIndex = 50
        Me.PageIconBox.TabStop = False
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
        'CriteriaForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(488, 349)
        Me.Controls.Add(Me.ListPanel)
        Me.Controls.Add(Me.OperatorsAndValuesPanel)
        Me.Controls.Add(Me.ButtonsPanel)
        Me.Controls.Add(Me.NameUrlPanel)
        Me.Controls.Add(Me.DescriptionPanel)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "CRCriteria"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Criteria"
        Me.ListPanel.ResumeLayout(False)
        Me.OperatorsAndValuesPanel.ResumeLayout(False)
        Me.OperatorsAndValuesPanel.PerformLayout()
        Me.ButtonsPanel.ResumeLayout(False)
        Me.NameUrlPanel.ResumeLayout(False)
        Me.NameUrlPanel.PerformLayout()
        Me.DescriptionPanel.ResumeLayout(False)
        Me.DescriptionPanel.PerformLayout()
        CType(Me.PageIconBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents CriteriaList As System.Windows.Forms.ListBox
    Friend WithEvents FieldCombo As System.Windows.Forms.ComboBox
    Friend WithEvents ListPanel As System.Windows.Forms.Panel
    Friend WithEvents OperatorsAndValuesPanel As System.Windows.Forms.Panel
    Friend WithEvents OrButton As System.Windows.Forms.Button
    Friend WithEvents AndButton As System.Windows.Forms.Button
    Friend WithEvents OpenButton As System.Windows.Forms.Button
    Friend WithEvents ClearButton As System.Windows.Forms.Button
    Friend WithEvents OpenDelButton As System.Windows.Forms.Button
    Friend WithEvents ClsDelButton As System.Windows.Forms.Button
    Friend WithEvents DeleteButton As System.Windows.Forms.Button
    Friend WithEvents ClearAllButton As System.Windows.Forms.Button
    Friend WithEvents ValueLabel As System.Windows.Forms.Label
    Friend WithEvents OperatorLabel As System.Windows.Forms.Label
    Friend WithEvents FieldLabel As System.Windows.Forms.Label
    Friend WithEvents OperatorCombo As System.Windows.Forms.ComboBox
    Friend WithEvents CloseButton As System.Windows.Forms.Button
    Friend WithEvents OkButton As System.Windows.Forms.Button
    Friend WithEvents ButtonsPanel As System.Windows.Forms.Panel
    Friend WithEvents NameUrlPanel As System.Windows.Forms.Panel
    Friend WithEvents TabLabel As System.Windows.Forms.Label
    Friend WithEvents TabNameLabel As System.Windows.Forms.Label
    Friend WithEvents DescriptionPanel As System.Windows.Forms.Panel
    Friend WithEvents DescriptionLabel As System.Windows.Forms.Label
    Friend WithEvents PageIconBox As System.Windows.Forms.PictureBox
    Friend WithEvents ReportNameLabel As System.Windows.Forms.Label
    Friend WithEvents FilterValueTextBox As System.Windows.Forms.TextBox
End Class
