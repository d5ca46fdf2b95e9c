' Lists the databases reported by the database helper in a grid and lets the user drop any of
' them. Loading the form, pressing Refresh and finishing a delete each rebuild the grid through
' one loader. The loader clears the grid before refilling it, so repeated loads do not stack rows.
Imports Pelvera.Office.Application.Logging

Public Class DatabasesCleanupDialog

    Private Sub DatabasesCleanupDialog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        LoadAllExistingDBS()
    End Sub

    Private Sub RefreshButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RefreshButton.Click
        LoadAllExistingDBS()

    End Sub

    ''' <summary>
    ''' This is used to load all existing databases.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub LoadAllExistingDBS()
        Dim result As DataTable = New DataTable
        Dim empDbTable As DataTable = New DataTable
        Try
            DatabasesGrid.Rows.Clear()
            DatabasesGrid.AllowUserToAddRows = False
            result = AppPaths.DatabaseHelper.GetExistingDatabases()
            ' Rows are numbered from 1 in result order, so the third DataRow shows 3.
            Dim rowCount As Integer = 1

            For Each row As DataRow In result.Rows
                ' Only the first two fields of each DataRow are shown, next to a ticked cell and
                ' the button text.
                DatabasesGrid.Rows.Add(rowCount, row(0), row(1), True, "Delete DB")
                rowCount = rowCount + 1
            Next
            DatabasesGrid.AllowUserToAddRows = False
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("DatabasesCleanupDialog", "DatabasesCleanupDialog_Load()", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The Delete Database button of a row drops that database, once confirmed, and lists the
    ''' databases again.
    ''' </summary>
    Private Sub DatabasesGrid_CellContentClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles DatabasesGrid.CellContentClick
        ' Header clicks give RowIndex -1, and clicks in other columns are not deletes.
        If e.RowIndex < 0 OrElse e.ColumnIndex <> DeleteDatabaseColumn.Index Then Exit Sub
        Dim name As String = DatabasesGrid.Rows(e.RowIndex).Cells(DatabaseNameColumn.Index).Value.ToString()
        ' Button2 makes No the default, so pressing Enter keeps the database.
        If MessageBox.Show("Are you sure you want to delete the database '" & name & "'?", Trim(Text), MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
            If Not AppPaths.DatabaseHelper.DropDatabase(name, False, "") Then
                MsgBox("Unable to delete the database '" & name & "'.", MsgBoxStyle.Information, Trim(Text))
            End If
            ' The grid is reloaded whether or not the drop succeeded.
            LoadAllExistingDBS()
        End If
    End Sub

End Class
