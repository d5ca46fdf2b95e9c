<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DatabasesCleanupDialog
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
        Me.DatabasesGrid = New System.Windows.Forms.DataGridView
        Me.RefreshButton = New System.Windows.Forms.Button
        Me.RowCountColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DatabaseNameColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.CreatedDateColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DeleteColumn = New System.Windows.Forms.DataGridViewCheckBoxColumn
        Me.DeleteDatabaseColumn = New System.Windows.Forms.DataGridViewButtonColumn
        CType(Me.DatabasesGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'DatabasesGrid
        '
        Me.DatabasesGrid.AllowUserToDeleteRows = False
        Me.DatabasesGrid.AllowUserToResizeRows = False
        Me.DatabasesGrid.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.DatabasesGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DatabasesGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.RowCountColumn, Me.DatabaseNameColumn, Me.CreatedDateColumn, Me.DeleteColumn, Me.DeleteDatabaseColumn})
        Me.DatabasesGrid.Location = New System.Drawing.Point(24, 73)
        Me.DatabasesGrid.Name = "DatabasesGrid"
        Me.DatabasesGrid.RowHeadersVisible = False
        Me.DatabasesGrid.Size = New System.Drawing.Size(625, 257)
        Me.DatabasesGrid.TabIndex = 0
        '
        'RefreshButton
        '
        Me.RefreshButton.Location = New System.Drawing.Point(583, 44)
        Me.RefreshButton.Name = "cmdRefresh"
        Me.RefreshButton.Size = New System.Drawing.Size(75, 23)
        Me.RefreshButton.TabIndex = 1
        Me.RefreshButton.Text = "Refresh"
        Me.RefreshButton.UseVisualStyleBackColor = True
        '
        'RowCountColumn
        '
        Me.RowCountColumn.FillWeight = 37.60483!
        Me.RowCountColumn.HeaderText = "No."
        Me.RowCountColumn.Name = "RowCount"
        '
        'DatabaseNameColumn
        '
        Me.DatabaseNameColumn.FillWeight = 221.5981!
        Me.DatabaseNameColumn.HeaderText = "Database Name"
        Me.DatabaseNameColumn.Name = "DatabaseName"
        Me.DatabaseNameColumn.ReadOnly = True
        '
        'CreatedDateColumn
        '
        Me.CreatedDateColumn.FillWeight = 135.0826!
        Me.CreatedDateColumn.HeaderText = "Created Date"
        Me.CreatedDateColumn.Name = "CreatedDate"
        Me.CreatedDateColumn.ReadOnly = True
        '
        'DeleteColumn
        '
        Me.DeleteColumn.FillWeight = 42.26276!
        Me.DeleteColumn.HeaderText = "Delete"
        Me.DeleteColumn.Name = "delete"
        Me.DeleteColumn.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        '
        'DeleteDatabaseColumn
        '
        Me.DeleteDatabaseColumn.FillWeight = 63.45179!
        Me.DeleteDatabaseColumn.HeaderText = "Delete Database"
        Me.DeleteDatabaseColumn.Name = "DeleteDatabase"
        Me.DeleteDatabaseColumn.Text = "Delete Database"
        '
        'DatabasesCleanupDialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(681, 375)
        Me.Controls.Add(Me.RefreshButton)
        Me.Controls.Add(Me.DatabasesGrid)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DatabasesCleanupDialog"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = " Cleanup Databases"
        CType(Me.DatabasesGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents DatabasesGrid As System.Windows.Forms.DataGridView
    Friend WithEvents RefreshButton As System.Windows.Forms.Button
    Friend WithEvents RowCountColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DatabaseNameColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CreatedDateColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DeleteColumn As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents DeleteDatabaseColumn As System.Windows.Forms.DataGridViewButtonColumn
End Class
