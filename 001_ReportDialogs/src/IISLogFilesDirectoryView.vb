' Lets the user build a list of server name and log directory pairs, shown in a grid and held in a
' DataTable inside a DataSet that Save hands to the shared IisLogSettings. Load must run first: it
' creates the table's columns, fills the table from an XML file if one exists, binds it to the
' grid and fills the server list from the local SharePoint farm. The Add and Remove buttons edit
' the table and rebind the grid. The RowsAdded and RowsRemoved handlers then mark the view, the
' navigator and the settings as modified, but only after Load has set dataGridLoading. That dirty
' flag also decides whether Finish is offered.
Imports Pelvera.Office.Application.UI
Imports Pelvera.Office.Application.Logging
Imports Microsoft.SharePoint.Administration
Imports System.IO
Imports ReportDialogs.AppNamespace

Public Class IisLogFilesDirectoryView
    Inherits FormView
    Implements IWizardViewTransition

    ''' <summary>
    ''' Used as the source name in error log entries by every method except Load, which passes a
    ''' literal class name instead.
    ''' </summary>
    Private nameView As String = "IISLogFileSetttingsView"
    ''' <summary>
    ''' The table name must match the name Load looks up in the DataSet after ReadXml, or that
    ''' lookup returns Nothing.
    ''' </summary>
    Private IISLogFilesPathTable As DataTable = New DataTable("IISLogFilePathTable")
    Private IISLogFilesPathDataset As DataSet = New DataSet("IISLogFilesPath")
    ''' <summary>
    ''' Two nested Path.Combine calls build the application data folder, then the ARKSPSettings
    ''' subfolder, then IISLogFilesDirectory.xml.
    ''' </summary>
    Private filePath As String = Path.Combine(Path.Combine(AppInfo.ApplicationDataFolderPath, "ARKSPSettings"), "IISLogFilesDirectory.xml")
    Private settings As IisLogSettings
    ''' <summary>
    ''' While False, row changes in the grid only toggle the Remove button and do not mark anything
    ''' modified. Load keeps it False while binding and sets it True at its very end.
    ''' </summary>
    Dim dataGridLoading As Boolean = False

    ''' <summary>
    ''' Keeps the caller's IisLogSettings object, so Save and the row handlers update the settings
    ''' the caller holds. It is stored before InitializeComponent runs.
    ''' </summary>
    Friend Sub New(ByVal pageName As String, ByRef appSettings As IisLogSettings)
        MyBase.New(pageName)
        settings = appSettings
        'This call is required by the designer.
        InitializeComponent()
        'Add any initialization after the InitializeComponent() call.
    End Sub

    ''' <summary>
    ''' Hands the whole DataSet to settings.LogData and clears both dirty flags. A failure is only
    ''' logged.
    ''' </summary>
    Public Overrides Sub Save()
        Try
            If IISLogFilesPathDataset IsNot Nothing Then
                settings.LogData = IISLogFilesPathDataset
                IsDirty = False
                Navigator.IsDirty = False
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(nameView, "Save()", ex.Message)
        Finally
            ' Runs whether or not the assignment succeeded: the view drops its table and DataSet
            ' fields and still calls the base Save.
            If IISLogFilesPathTable IsNot Nothing Then IISLogFilesPathTable = Nothing
            If IISLogFilesPathDataset IsNot Nothing Then IISLogFilesPathDataset = Nothing
            MyBase.Save()
        End Try
    End Sub

    Public Overrides Function Validate() As Boolean

        Return MyBase.Validate()
 
    End Function

    ''' <summary>
    ''' Runs in two independent Try blocks, so a failure while reading the XML file still lets the
    ''' server list load.
    ''' </summary>
    Public Overrides Sub Load()

        Try
            Dim dataTableEmpty As Boolean = False
            ' Suspends redrawing of this window while the grid is rebuilt. Passing 0 later
            ' releases the lock.
            GridDisplayFunctions2.LockWindowUpdate(Me.Handle.ToInt32)
            dataGridLoading = False
            GridRowsCountLabel.Visible = False
            RemoveButton.Enabled = False
            AddColumnsToDataTable()
            ' The table is added to the DataSet before ReadXml, so the rows read from the file go
            ' into this same named table with its columns already defined.
            IISLogFilesPathDataset.Tables.Add(IISLogFilesPathTable)
            If File.Exists(filePath) = True Then
                IISLogFilesPathDataset.ReadXml(filePath)
                IISLogFilesPathTable = IISLogFilesPathDataset.Tables("IISLogFilePathTable")
                If IISLogFilesPathTable IsNot Nothing Then
                    If IISLogFilesPathTable.Rows.Count > 0 Then
                        RemoveButton.Enabled = True
                        LogDirectoriesGrid.DataSource = IISLogFilesPathTable
                        ' With rows present, the server column gets a fixed 135 and the directory
                        ' column the rest. For example, a grid 500 wide gives 135 and 365.
                        LogDirectoriesGrid.Columns("Front-end Web Server").Width = 135
                        LogDirectoriesGrid.Columns("IIS log directory").Width = LogDirectoriesGrid.Width - 135
                        LogDirectoriesGrid.Rows(0).Selected = True
                    Else
                        dataTableEmpty = True
                    End If
                End If
            Else
                dataTableEmpty = True
            End If
            ' Reached when the file is missing or holds no rows. The empty table is still bound so
            ' the headers show, each column taking half the width less 2. For example, 500 gives
            ' CInt(248) for each column.
            If dataTableEmpty = True Then
                LogDirectoriesGrid.DataSource = IISLogFilesPathTable
                LogDirectoriesGrid.Columns("Front-end Web Server").Width = CInt(LogDirectoriesGrid.Width / 2 - 2)
                LogDirectoriesGrid.Columns("IIS log directory").Width = CInt(LogDirectoriesGrid.Width / 2 - 2)
            End If
            GridDisplayFunctions2.LockWindowUpdate(0)
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("IISLogFilesDirectoryView", "Load()", ex.Message)
        End Try


        Try
            GridDisplayFunctions2.LockWindowUpdate(Me.Handle.ToInt32)
            ' Only farm servers whose role is WebFrontEnd or Application are offered, and the
            ' first one is preselected.
            Dim sharePointFarm As SPFarm = SPFarm.Local()
            Dim sharepointServers As SPServerCollection = sharePointFarm.Servers()
            For Each sharePointServer As SPServer In sharepointServers
                If (sharePointServer.Role = SPServerRole.WebFrontEnd) Or (sharePointServer.Role = SPServerRole.Application) Then
                    ServerNameComboBox.Items.Add(sharePointServer.Name())
                End If
            Next
            If ServerNameComboBox.Items.Count > 0 Then
                ServerNameComboBox.SelectedIndex = 0
            End If

            ' Resets all three modified flags so a freshly loaded view starts unchanged.
            IsDirty = False
            Navigator.IsDirty = False
            settings.Modified = False
            GridDisplayFunctions2.LockWindowUpdate(0)
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("IISLogFilesDirectoryView", "Load()", ex.Message)
        Finally
            ' Releases the redraw lock again, so the window is unlocked even if the farm query
            ' throws.
            GridDisplayFunctions2.LockWindowUpdate(0)
            MyBase.Load()
        End Try
        dataGridLoading = True

    End Sub

    ''' <summary>
    ''' The Remove button is enabled only while the grid has rows. After loading, any added row
    ''' marks the view, navigator and settings as modified, which turns SupportsFinish True, and
    ''' sends the navigator an invalidate request for this view.
    ''' </summary>
    Private Sub LogDirectoriesGrid_RowsAdded(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowsAddedEventArgs) Handles LogDirectoriesGrid.RowsAdded
        If LogDirectoriesGrid.Rows.Count > 0 Then
            RemoveButton.Enabled = True
        Else
            RemoveButton.Enabled = False
        End If
        If dataGridLoading = True Then
            IsDirty = True
            Navigator.IsDirty = True
            settings.Modified = True
            Navigator.SendInvalidateRequest(Me)
        End If
    End Sub

    ''' <summary>
    ''' Mirrors the RowsAdded handler for deletions, with the same Remove button rule and the same
    ''' modified flags.
    ''' </summary>
    Private Sub LogDirectoriesGrid_RowsRemoved(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowsRemovedEventArgs) Handles LogDirectoriesGrid.RowsRemoved
        If LogDirectoriesGrid.Rows.Count > 0 Then
            RemoveButton.Enabled = True
        Else
            RemoveButton.Enabled = False
        End If
        If dataGridLoading = True Then
            IsDirty = True
            Navigator.IsDirty = True
            settings.Modified = True
            Navigator.SendInvalidateRequest(Me)
        End If
    End Sub

    ''' <summary>
    ''' Accepts only rooted paths such as C:\logs or \\server\share. Relative paths such as
    ''' logs\w3svc, and the bare separators \, /, \\ and //, show the same message and return False.
    ''' Any other exception returns False without a message and is only logged.
    ''' </summary>
    Private Function IsValidPath(ByVal serverName As String, ByVal IISLogFilesPath As String) As Boolean
        Dim validPath As Boolean = True
        Try
            If Path.IsPathRooted(IISLogFilesPath) Then
                If IISLogFilesPath = "\\" Or IISLogFilesPath = "//" Or IISLogFilesPath = "\" Or IISLogFilesPath = "/" Then
                    Dim errorMessage As String = "Enter a valid IIS log directory."
                    MessageBox.Show(errorMessage, AppPaths.AppPaths.GetAppIdentity().Heading, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    validPath = False
                End If
            Else
                Dim errorMessage As String = "Enter a valid IIS log directory."
                MessageBox.Show(errorMessage, AppPaths.AppPaths.GetAppIdentity().Heading, MessageBoxButtons.OK, MessageBoxIcon.Information)
                validPath = False
            End If
        Catch ex As UriFormatException
            Dim errorMessage As String = "Enter a valid IIS log directory."
            MessageBox.Show(errorMessage, AppPaths.AppPaths.GetAppIdentity().Heading, MessageBoxButtons.OK, MessageBoxIcon.Information)
            validPath = False
            ErrorLog.ActiveErrorLogWriter.WriteToLog(nameView, "IsValidPath()", ex.Message, IISLogFilesPath)
        Catch ex As Exception
            validPath = False
            ErrorLog.ActiveErrorLogWriter.WriteToLog(nameView, "IsValidPath()", ex.Message, IISLogFilesPath)
        End Try
        Return validPath
    End Function

    ''' <summary>
    ''' Removes from the table the first row whose server and directory equal those of the selected
    ''' grid row, then rebinds the grid and moves the selection.
    ''' </summary>
    Private Sub DeleteGridRow()
        Try
            Dim rowsCount As Integer = LogDirectoriesGrid.Rows.Count
            Dim serverName As String = ""
            Dim filesPath As String = ""

            If rowsCount > 0 Then
                ' Needs a selected row. With rows but no selection, SelectedRows(0) throws, and
                ' the exception is only logged.
                Dim selectedIndex As Integer = LogDirectoriesGrid.SelectedRows(0).Index
                serverName = LogDirectoriesGrid.Item(0, selectedIndex).Value.ToString()
                filesPath = LogDirectoriesGrid.Item(1, selectedIndex).Value.ToString()
                Dim matchingRows() As DataRow = Nothing

                ' Single quotes are doubled for the DataTable.Select filter syntax. For example, a
                ' path d:\o'x becomes 'd:\o''x'.
                matchingRows = IISLogFilesPathTable.Select("[Front-end Web Server]='" + serverName.Replace("'", "''") + "' and [IIS log directory]='" + filesPath.Replace("'", "''") + "'")
                If matchingRows IsNot Nothing Then
                    If matchingRows.Length > 0 Then
                        IISLogFilesPathTable.Rows.Remove(matchingRows(0))
                    End If
                End If
                IISLogFilesPathTable.AcceptChanges()
                LogDirectoriesGrid.DataSource = IISLogFilesPathTable
                rowsCount = LogDirectoriesGrid.Rows.Count
                ' Chooses the row to reselect. For example, with 3 rows and index 2 deleted, 2
                ' rows remain and selectedIndex equals rowsCount, so row 1 is chosen. Deleting
                ' index 1 keeps index 1 selected, which is now the row that moved up.
                If rowsCount = 1 Then
                    LogDirectoriesGrid.Rows(0).Selected = True
                ElseIf rowsCount > 1 Then
                    If selectedIndex = 0 Then
                        LogDirectoriesGrid.Rows(0).Selected = True
                    ElseIf selectedIndex = rowsCount Then
                        LogDirectoriesGrid.Rows(selectedIndex - 1).Selected = True
                    Else
                        LogDirectoriesGrid.Rows(selectedIndex).Selected = True
                    End If

                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(nameView, "DeleteGridRow()", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Adds each of the two string columns only if it is missing, so repeated calls from Load and
    ''' Add are harmless. The names must match the grid column lookups and the Select filter.
    ''' </summary>
    Private Sub AddColumnsToDataTable()
        Try
            If IISLogFilesPathTable.Columns.Contains("Front-end Web Server") = False Then
                IISLogFilesPathTable.Columns.Add("Front-end Web Server")
            End If
            If IISLogFilesPathTable.Columns.Contains("IIS log directory") = False Then
                IISLogFilesPathTable.Columns.Add("IIS log directory")
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(nameView, "AddColumnsToDataTable()", ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' A confirmed folder choice only fills the path text box. Adding still needs the Add button.
    ''' </summary>
    Private Sub BrowseButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BrowseButton.Click
        Try
            If LogFolderBrowser.ShowDialog() = Windows.Forms.DialogResult.OK Then
                PathTextBox.Text = LogFolderBrowser.SelectedPath
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(nameView, "cmdBrowse_Click()", ex.Message)
        Finally

        End Try
    End Sub

    Private Sub RemoveButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RemoveButton.Click
        DeleteGridRow()

    End Sub


    ''' <summary>
    ''' Checks a trimmed server name, then a trimmed path, then IsValidPath, which shows its own
    ''' message. Only after all three pass does it add the pair unless it is already listed, then
    ''' rebind the grid.
    ''' </summary>
    Private Sub AddButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddButton.Click
        Dim serverName As String = ""
        Dim serverPath As String = ""
        Dim addRow As Boolean
        Try
            serverName = Trim(ServerNameComboBox.Text)
            serverPath = Trim(PathTextBox.Text)
            If String.IsNullOrEmpty(serverName) = False Then
                If String.IsNullOrEmpty(serverPath) = False Then
                    If IsValidPath(serverName, serverPath) = True Then
                        Dim tableSize As Integer = 0
                        addRow = True
                        AddColumnsToDataTable()
                        tableSize = IISLogFilesPathTable.Rows.Count
                        If tableSize > 0 Then
                            ' Compares both columns case-insensitively with LCase. Only an exact
                            ' pair match clears addRow and stops the scan, so the same server with
                            ' a different directory is still added.
                            For i As Integer = 0 To tableSize - 1 Step 1
                                If LCase(IISLogFilesPathTable.Rows(i).Item(0).ToString()) = LCase(serverName) Then
                                    If LCase(IISLogFilesPathTable.Rows(i).Item(1).ToString()) = LCase(serverPath) Then
                                        addRow = False
                                        Exit For
                                    Else
                                        addRow = True
                                    End If
                                Else
                                    addRow = True
                                End If
                            Next
                        End If
                        If addRow = True Then
                            Dim dataRow As DataRow = IISLogFilesPathTable.NewRow()
                            dataRow.Item("Front-end Web Server") = serverName
                            dataRow.Item("IIS log directory") = serverPath
                            IISLogFilesPathTable.Rows.Add(dataRow)
                        End If
                        If IISLogFilesPathTable.Rows.Count > 0 Then
                            IISLogFilesPathTable.AcceptChanges()
                            LogDirectoriesGrid.DataSource = IISLogFilesPathTable
                            LogDirectoriesGrid.Columns("Front-end Web Server").Width = 135
                            LogDirectoriesGrid.Columns("IIS log directory").Width = LogDirectoriesGrid.Width - 135
                            tableSize = IISLogFilesPathTable.Rows.Count
                            ' Selects the last row, which is the one just added, or the last
                            ' existing row when the pair was a duplicate.
                            LogDirectoriesGrid.Rows(tableSize - 1).Selected = True
                            LogDirectoriesGrid.Refresh()
                        End If
                        ' The path box is cleared even when a duplicate pair was skipped.
                        PathTextBox.Text = ""
                    End If
                Else
                    Dim errorMessage As String = "Enter a valid IIS log directory."
                    MessageBox.Show(errorMessage, AppPaths.AppPaths.GetAppIdentity().Heading, MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            Else
                Dim errorMessage As String = "Specify SharePoint Front-end Web Server name."
                MessageBox.Show(errorMessage, AppPaths.AppPaths.GetAppIdentity().Heading, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(nameView, "cmdAdd_Click()", ex.Message)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Back, Cancel and Next are always offered, and ValidateOnBack also always returns True.
    ''' </summary>
    Public ReadOnly Property SupportsBack() As Boolean Implements Pelvera.Office.Application.UI.IWizardViewTransition.SupportsBack
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property SupportsCancel() As Boolean Implements Pelvera.Office.Application.UI.IWizardViewTransition.SupportsCancel
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Finish is offered only after this view has changes that are not yet saved.
    ''' </summary>
    Public ReadOnly Property SupportsFinish() As Boolean Implements Pelvera.Office.Application.UI.IWizardViewTransition.SupportsFinish
        Get
            Return IsDirty
        End Get
    End Property

    Public ReadOnly Property SupportsNext() As Boolean Implements Pelvera.Office.Application.UI.IWizardViewTransition.SupportsNext
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property ValidateOnBack() As Boolean Implements Pelvera.Office.Application.UI.IWizardViewTransition.ValidateOnBack
        Get
            Return True
        End Get
    End Property
End Class
