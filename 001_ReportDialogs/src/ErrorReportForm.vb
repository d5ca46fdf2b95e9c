' Shows the rows of UserPermErrorTable in a grid, headed by the item whose information could not
' be fully read. On load it sets the category and description labels from
' AppPaths.AppPaths.ReportCategory and SelectedItemName, then calls LoadErrorReports. That method
' opens a connection through AppPaths.DatabaseHelper, binds the query result to ReportGrid and
' closes the connection. Both the close button and form closing set DialogResult to Cancel.
Imports System.Data.SqlClient

Public Class ErrorReportForm

    Private Sub ErrorReport_Closing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Me.DialogResult = DialogResult.Cancel
    End Sub

    Private Sub ErrorReport_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error GoTo ErrorReport_Load_Error
        ' Each category matches only in title case or upper case; any other value leaves both
        ' labels unchanged but still loads the grid.
        Select Case AppPaths.AppPaths.ReportCategory
            Case "Web Application", "WEBAPPLICATION"
                Me.CategoryLabel.Text = AppPaths.AppPaths.SelectedItemName & " (Web Application)"
                Me.DescriptionLabel.Text = "Unable to retrieve some 'Web Application' information"
            Case "Site", "SITE"
                Me.CategoryLabel.Text = AppPaths.AppPaths.SelectedItemName & " (Site)"
                Me.DescriptionLabel.Text = "Unable to retrieve some 'Site' information"
            Case "List", "LIST"
                Me.CategoryLabel.Text = AppPaths.AppPaths.SelectedItemName & " (List)"
                Me.DescriptionLabel.Text = "Unable to retrieve some 'List' information"
        End Select

        LoadErrorReports()
        Exit Sub
ErrorReport_Load_Error:
        Pelvera.Office.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("ErrorReport", "ErrorReport_Load()", Err.Number & vbTab & Err.Description)
        Resume Next
    End Sub

    Public Sub LoadErrorReports()
        ' Errors are logged under the name FillErrorGrid and execution resumes at the next
        ' statement, so a failed open or query still reaches the close and refresh steps.
        On Error GoTo LoadErrorReports_Error

        Dim errorTable As DataTable
        Dim connection As SqlConnection = Nothing
        errorTable = Nothing
        Dim connectionInfo As AppPaths.AppPaths.ConnectionInfo
        connectionInfo = AppPaths.AppPaths.GetConnectionInfo()
        connection = AppPaths.DatabaseHelper.OpenConnection(connectionInfo.DatabasePath, False, "", "FillErrorGrid")
        If Not connection Is Nothing Then
            ' The table is bound only when the connection is Open and the query returned a table;
            ' otherwise the grid keeps its previous DataSource.
            If connection.State = ConnectionState.Open Then
                errorTable = AppPaths.DatabaseHelper.GetDataTable("Select * from UserPermErrorTable", connection, "FillErrorGrid")
                If Not errorTable Is Nothing Then
                    Me.ReportGrid.DataSource = errorTable
                End If
            End If
        End If
        If Not errorTable Is Nothing Then
            errorTable = Nothing
        End If

        ' The grid still references the bound table after the local variable is released, so the
        ' connection can be closed once the data is loaded.
        If Not connection Is Nothing Then
            connection.Close()
            connection = Nothing
        End If
        ReportGrid.Refresh()

        Exit Sub
LoadErrorReports_Error:
        Pelvera.Office.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("ErrorReport", "FillErrorGrid()", Err.Number & vbTab & Err.Description)
        Resume Next
    End Sub

    Private Sub CloseButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CloseButton.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub

End Class
