' Keeps a list of farm server names paired with log directories, loaded from and saved to an XML
' file under the application folder. On load the form builds the two-column table, reads any saved
' rows into it through the dataset, binds it to the grid and fills the server combo from the local
' SharePoint farm. Add and Remove change the bound table in memory and keep the grid selection in
' step. Only OK writes the table back to the file, while Cancel drops the edits. The table must be
' in the dataset before OK, because OK writes the dataset's first table.
Imports Microsoft.SharePoint.Administration
Imports Pelvera.Office.Application.Logging

Public Class LogFilePathSettingsForm

    ' Variable for error logging
    Private log_class_name As String = "IISLogFileSetttings"

    ' IIS Log file path table
    Private dtIISLogFilesPath As New DataTable("IISLogFilePathTable")

    ' IIS Log file path dataset
    Private dsIISLogFilesPath As New DataSet("IISLogFilesPath")

    ' This variable will store the path of the IIS Log file path settings
    Private strSettingsFilePath As String = System.IO.Path.Combine(System.IO.Path.Combine(AppNamespace.AppInfo.ApplicationPath, "ARKSPSettings"), "IISLogFilesDirectory.xml")

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' Handles the click event of the button Add
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnAdd_Click(ByVal sender As Object, ByVal e As EventArgs) Handles AddButton.Click
        Dim strServerName As String = ""
        Dim strIISLogPath As String = ""
        Try
            ' Both inputs are trimmed, so leading or trailing spaces never reach the table or the
            ' duplicate check.
            strServerName = Trim(Me.ServerNamesCombo.Text)
            strIISLogPath = Trim(Me.IisLogFilesPathBox.Text)
            If Not String.IsNullOrEmpty(strServerName) Then
                If Not String.IsNullOrEmpty(strIISLogPath) Then
                    If IsValidIISLogFilePath(strServerName, strIISLogPath) Then
                        Dim rowCount As Integer = 0
                        Dim rowAdded As Boolean = True
                        Dim row As DataRow

                        ' Columns are ensured again so the named column indexers below still work
                        ' if the load step did not create them.
                        CheckTableColumns()

                        ' The loop stops at the first row whose server and directory both equal
                        ' the new pair, ignoring case. For example, an existing 'WEB1', 'C:\Logs'
                        ' blocks 'web1', 'c:\logs' but not 'web1', 'D:\Logs'. Only a full pair
                        ' blocks the add, so one server may have several directories.
                        rowCount = dtIISLogFilesPath.Rows.Count
                        If rowCount > 0 Then
                            For i As Integer = 0 To rowCount - 1
                                If LCase(dtIISLogFilesPath.Rows(i)(0).ToString()) = LCase(strServerName) Then
                                    If LCase(dtIISLogFilesPath.Rows(i)(1).ToString()) = LCase(strIISLogPath) Then
                                        rowAdded = False
                                        Exit For
                                    Else
                                        rowAdded = True
                                    End If
                                Else
                                    rowAdded = True
                                End If
                            Next
                        End If
                        ' A duplicate is skipped without a message; the grid is still rebound and
                        ' the directory box cleared below.
                        If rowAdded = True Then
                            row = dtIISLogFilesPath.NewRow()
                            row("Front-end Web Server") = strServerName
                            row("IIS log directory") = strIISLogPath
                            dtIISLogFilesPath.Rows.Add(row)
                        End If

                        If dtIISLogFilesPath.Rows.Count > 0 Then
                            ' AcceptChanges marks every row unchanged, so the table holds no
                            ' pending row states when it is later written.
                            dtIISLogFilesPath.AcceptChanges()
                            Me.LogPathsGrid.DataSource = dtIISLogFilesPath
                            Me.LogPathsGrid.Columns("Front-end Web Server").Width = 135
                            Me.LogPathsGrid.Columns("IIS log directory").Width = Me.LogPathsGrid.Width - 135
                            rowCount = dtIISLogFilesPath.Rows.Count
                            ' Selects the last grid row, where the new row lands when the grid is
                            ' unsorted. The combo keeps its server, so several directories can be
                            ' entered for it in turn.
                            Me.LogPathsGrid.Rows(rowCount - 1).Selected = True
                            Me.LogPathsGrid.Refresh()
                        End If
                        Me.IisLogFilesPathBox.Text = ""
                    End If
                Else
                    MessageBox.Show("Enter a valid IIS log directory.", AppPaths.AppPaths.GetAppIdentity().MessageTitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            Else
                MessageBox.Show("Specify SharePoint Front-end Web Server name.", AppPaths.AppPaths.GetAppIdentity().MessageTitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            ' Any failure here is only logged; the user sees no message.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(log_class_name, System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Handles the click event of the button Cancel
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CancelButton.Click
        ' Cancel writes nothing, so the settings file stays as it was on load; dropping the
        ' references discards the in-memory edits.
        If dtIISLogFilesPath IsNot Nothing Then
            dtIISLogFilesPath = Nothing
        End If
        If dsIISLogFilesPath IsNot Nothing Then
            dsIISLogFilesPath = Nothing
        End If
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Handles the click event of the button Remove
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnRemove_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RemoveButton.Click
        RemoveEntry()
    End Sub

    ''' <summary>
    ''' Handles the click event of the button OK
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles OkButton.Click

        Try
            If dsIISLogFilesPath IsNot Nothing Then
                ' The dataset's first table is the one added in Load, so this saves every row
                ' shown in the grid and replaces the whole file.
                dsIISLogFilesPath.Tables(0).WriteXml(strSettingsFilePath)
                Me.Close()
                Me.DialogResult = Windows.Forms.DialogResult.OK
            End If

        Catch ex As Exception
            ' On a write failure the error is only logged, and Close is not reached, so the form
            ' stays open with the edits kept.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(log_class_name, System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
        Finally
            ' Both table and dataset references are dropped only when the write succeeded, so a
            ' failed OK click keeps the edits.
            If Me.DialogResult = Windows.Forms.DialogResult.OK Then
                If dtIISLogFilesPath IsNot Nothing Then
                    dtIISLogFilesPath = Nothing
                End If
                If dsIISLogFilesPath IsNot Nothing Then
                    dsIISLogFilesPath = Nothing
                End If
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Handles the load event of the form
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub Me_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        ' flag marks the case with no saved rows, either no file or an empty table. That case gets
        ' equal column widths instead of the 135-pixel server column.
        Dim flag As Boolean = False
        Try
            Me.RemoveButton.Enabled = False
            ' Check if the table contains the columns
            CheckTableColumns()
            ' The table goes into the dataset before ReadXml, so saved rows stored under the same
            ' table name load into this table and its columns.
            dsIISLogFilesPath.Tables.Add(dtIISLogFilesPath)
            ' Read values from configuration file

            If System.IO.File.Exists(strSettingsFilePath) Then
                dsIISLogFilesPath.ReadXml(strSettingsFilePath)
                dtIISLogFilesPath = dsIISLogFilesPath.Tables("IISLogFilePathTable")
                If dtIISLogFilesPath IsNot Nothing Then
                    If dtIISLogFilesPath.Rows.Count > 0 Then
                        Me.RemoveButton.Enabled = True
                        Me.LogPathsGrid.DataSource = dtIISLogFilesPath
                        Me.LogPathsGrid.Columns("Front-end Web Server").Width = 135
                        Me.LogPathsGrid.Columns("IIS log directory").Width = Me.LogPathsGrid.Width - 135
                        ' The first saved row starts selected so Remove has a target.
                        Me.LogPathsGrid.Rows(0).Selected = True
                    Else
                        flag = True
                    End If
                End If
            Else
                flag = True
            End If
            If flag = True Then
                Me.LogPathsGrid.DataSource = dtIISLogFilesPath
                ' For example, a 400-pixel grid gives each column CInt(400 / 2 - 2) = 198 pixels.
                Me.LogPathsGrid.Columns("Front-end Web Server").Width = CInt(((Me.LogPathsGrid.Width) / 2) - 2)
                Me.LogPathsGrid.Columns("IIS log directory").Width = CInt(((Me.LogPathsGrid.Width) / 2) - 2)
            End If
        Catch ex As Exception
            ' Errors while reading the settings are only logged, so the server list below still
            ' loads.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(log_class_name, System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
        End Try

        ' Load all the server names in server combobox
        Dim objFarm As SPFarm
        Dim objServers As SPServerCollection
        Dim objServer As SPServer
        Try
            ' Lists the local farm's servers whose role is web front end or application. Any
            ' failure is logged and ends the listing.
            objFarm = SPFarm.Local
            objServers = objFarm.Servers
            For Each objServer In objServers
                If objServer.Role = SPServerRole.WebFrontEnd Or objServer.Role = SPServerRole.Application Then
                    Me.ServerNamesCombo.Items.Add(objServer.Name)
                End If
            Next
            If Me.ServerNamesCombo.Items.Count > 0 Then
                ' The first server is preselected so Add has a server name even if the user never
                ' opens the combo.
                Me.ServerNamesCombo.SelectedIndex = 0
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(log_class_name, System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Handles the row added event of the row
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub IISLogFilesPathGrid_RowsAdded(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowsAddedEventArgs) Handles LogPathsGrid.RowsAdded
        ' The Remove button follows the grid's row count, so it is disabled once the last row goes
        ' and enabled again on the next add.
        If Me.LogPathsGrid.Rows.Count > 0 Then
            Me.RemoveButton.Enabled = True
        Else
            Me.RemoveButton.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Handles the row removed event of the row
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub IISLogFilesPathGrid_RowsRemoved(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowsRemovedEventArgs) Handles LogPathsGrid.RowsRemoved
        ' Same rule as for added rows, applied after removals.
        If Me.LogPathsGrid.Rows.Count > 0 Then
            Me.RemoveButton.Enabled = True
        Else
            Me.RemoveButton.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Function to validate the IIS log file Path
    ''' </summary>
    ''' <param name="strServerName">Server Name</param>
    ''' <param name="strIISLogPath">IIS log file path to be saved in the xml file</param>
    ''' <returns>boolean</returns>
    ''' <remarks></remarks>
    Private Function IsValidIISLogFilePath(ByVal strServerName As String, ByVal strIISLogPath As String) As Boolean
        Dim blnValid As Boolean = True
        Dim objException As Exception
        Try
            ' Accepts any rooted path except a bare single or double separator. For example,
            ' 'C:\inetpub\logs' and '\\web1\logs' pass, 'logs\web' fails as not rooted, and '\'
            ' fails explicitly. Whether the directory exists is not checked.
            If System.IO.Path.IsPathRooted(strIISLogPath) Then
                If strIISLogPath = "\\" Or strIISLogPath = "//" Or strIISLogPath = "\" Or strIISLogPath = "/" Then
                    MessageBox.Show("Enter a valid IIS log directory.", AppPaths.AppPaths.GetAppIdentity().MessageTitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    blnValid = False
                End If
            Else
                MessageBox.Show("Enter a valid IIS log directory.", AppPaths.AppPaths.GetAppIdentity().MessageTitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                blnValid = False
            End If
        Catch UriEx As System.UriFormatException
            MessageBox.Show("Enter a valid IIS log directory.", AppPaths.AppPaths.GetAppIdentity().MessageTitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
            blnValid = False
            ErrorLog.ActiveErrorLogWriter.WriteToLog(log_class_name, System.Reflection.MethodBase.GetCurrentMethod.Name, UriEx.Message, strIISLogPath)
        Catch objException
            ' Other errors, such as an exception from the rooted-path check, reject the path and
            ' are logged without a message to the user.
            blnValid = False
            ErrorLog.ActiveErrorLogWriter.WriteToLog(log_class_name, System.Reflection.MethodBase.GetCurrentMethod.Name, objException.Message, strIISLogPath)
        End Try
        Return blnValid
    End Function

    ''' <summary>
    ''' Removes an IIS log file path entry
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub RemoveEntry()
        Try
            Dim rowCount As Integer = 0
            Dim rowIndex As Integer
            rowCount = Me.LogPathsGrid.Rows.Count
            If rowCount > 0 Then
                ' SelectedRows(0) needs a selected row; with none, an exception is raised and only
                ' logged below, leaving the table unchanged. The old index is kept to choose the
                ' next selection.
                rowIndex = Me.LogPathsGrid.SelectedRows(0).Index
                ' The table row is taken from the grid row's bound item, so the grid's sort order
                ' does not matter.
                dtIISLogFilesPath.Rows.Remove(CType(Me.LogPathsGrid.SelectedRows(0).DataBoundItem, DataRowView).Row)
                dtIISLogFilesPath.AcceptChanges()
                Me.LogPathsGrid.DataSource = dtIISLogFilesPath
                rowCount = Me.LogPathsGrid.Rows.Count
                ' With one row left, it is selected. If the removed row was the last one (its old
                ' index now equals the count), the new last row is selected; otherwise the row
                ' that moved up into the old index is selected. For example, with 3 rows, removing
                ' index 2 leaves a count of 2 and selects index 1. Removing index 1 selects the
                ' new index 1, formerly index 2.
                If rowCount = 1 Then
                    Me.LogPathsGrid.Rows(0).Selected = True
                ElseIf rowCount > 1 Then
                    If rowIndex = 0 Then
                        Me.LogPathsGrid.Rows(0).Selected = True
                    ElseIf rowIndex = rowCount Then
                        Me.LogPathsGrid.Rows(rowIndex - 1).Selected = True
                    Else
                        Me.LogPathsGrid.Rows(rowIndex).Selected = True
                    End If
                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(log_class_name, System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Ensures the table contains the required columns
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CheckTableColumns()
        Try
            ' Each column is added only when absent, so calling this from both Load and Add is
            ' harmless. The added columns hold strings, server first and directory second.
            If Not dtIISLogFilesPath.Columns.Contains("Front-end Web Server") Then
                dtIISLogFilesPath.Columns.Add("Front-end Web Server")
            End If
            If Not dtIISLogFilesPath.Columns.Contains("IIS log directory") Then
                dtIISLogFilesPath.Columns.Add("IIS log directory")
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(log_class_name, System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Handles the click event of the button Browse 
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnBrowse_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BrowseButton.Click
        Try
            ' Only fills the directory box; the chosen folder is validated and stored when Add is
            ' clicked.
            If LogFolderDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
                Me.IisLogFilesPathBox.Text = LogFolderDialog.SelectedPath
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(log_class_name, System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
        End Try
    End Sub

End Class
