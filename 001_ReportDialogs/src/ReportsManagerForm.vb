' Lets the user browse, create, edit, copy and delete custom report definitions kept as rows of
' CustomReportSettings.xml in the settings folder under the application data path. On load the
' tree is filled from that file, but only when the server settings file exists; otherwise a
' settings dialog is shown instead. Each tree node's text is a custom report name and its Tag is
' the source report name, and selecting a node rereads that row from the file and renders it in a
' one-column grid. Every delete or copy reads the whole file into a fresh DataSet, changes it and
' writes it back, then brings the tree in line with the file's row order. Errors are logged under
' the module name and not rethrown.
Imports System.IO
Imports Pelvera.Office.Application.Logging

Public Class ReportsManagerForm

    ''' <summary>
    ''' Passed as the first argument of every error-log call in this form; the leading space is part
    ''' of the value as written.
    ''' </summary>
    Dim strModuleName As String = " CRCustomReportsManager"

#Region "EVENT HANDLERS"

    ''' <summary>
    ''' When the server settings file is missing, the report list is never loaded here, so the tree
    ''' stays empty and the Edit, Delete and Copy buttons keep their initial state.
    ''' </summary>
    Private Sub frmCustomReportsManager_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If File.Exists(AppPaths.AppPaths.AppDataPath & "\ARKSPSettings\ServerSettings.xml") = True Then
            LoadCustomReports()
        Else
            ' The dialog gets an empty string and is shown modally; after it closes this handler
            ' does not go on to load the report list.
            Dim objConnect As New SettingsDialog("")
            objConnect.ShowDialog()
            objConnect = Nothing
        End If
    End Sub

    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CloseButton.Click
        Me.Close()
    End Sub

#End Region

#Region "LOAD DATA"

    ''' <summary>
    ''' Function to load all custom reports to treeview
    ''' </summary>
    Private Function LoadCustomReports() As Boolean
        ' Rebuilds the tree from scratch as one root node per row, in file order, with a DBNull
        ' name or report name shown as an empty string.
        Dim interfaceCount As IEnumerator
        Dim strDescription As String
        Dim myDataSet As DataSet
        Dim myDataTable As DataTable
        Dim strReportName As String
        Dim blnIsDataLoaded As Boolean = False

        myDataSet = New DataSet
        myDataTable = New DataTable("CustomReportSettings")
        Try
            ' Clearing first means a reload after a create or copy replaces the list instead of
            ' appending duplicates of the existing nodes.
            CustomReportsTree.Nodes.Clear()
            myDataSet.Tables.Add(myDataTable)
            ' The table is named and added to the DataSet before ReadXml runs, so ReadXml loads
            ' the file's rows into this table by its matching name.
            AppPaths.DataTableSchemas.InitializeCustomReportTable(myDataTable)
            ' A missing file leaves zero nodes, which disables all three buttons further down.
            If File.Exists(AppPaths.AppPaths.AppDataPath & "\ARKSPSettings\CustomReportSettings.xml") = True Then
                myDataSet.ReadXml(AppPaths.AppPaths.AppDataPath & "\ARKSPSettings\CustomReportSettings.xml")

                myDataTable = myDataSet.Tables("CustomReportSettings")
                If Not myDataTable Is Nothing Then
                    With myDataTable.Rows
                        interfaceCount = .GetEnumerator
                        Do While interfaceCount.MoveNext
                            With CType(interfaceCount.Current, DataRow)
                                If Not IsDBNull(.Item("Custom Report Name")) Then
                                    strDescription = .Item("Custom Report Name")

                                Else
                                    strDescription = ""
                                End If
                                If Not IsDBNull(.Item("Report Name")) Then
                                    strReportName = .Item("Report Name")

                                Else
                                    strReportName = ""
                                End If
                                CustomReportsTree.Nodes.Add(strDescription)
                                ' The Tag of the node just added is addressed by the last index;
                                ' the Edit handler later reads this Tag to find the source report.
                                CustomReportsTree.Nodes(CustomReportsTree.Nodes.Count - 1).Tag = strReportName

                            End With
                        Loop
                    End With

                End If
            End If

        Catch SPexp As System.Exception
            blnIsDataLoaded = False
            ErrorLog.ActiveErrorLogWriter.WriteToLog(strModuleName, "LoadCustomReports()", SPexp.Message)
        Finally
            If Not myDataTable Is Nothing Then
                myDataTable = Nothing
            End If
            If Not myDataSet Is Nothing Then
                myDataSet = Nothing
            End If
        End Try


        ' Runs after the Finally block, so it also runs when reading failed partway; nodes added
        ' before the failure stay and still count here.
        If CustomReportsTree.Nodes.Count > 0 Then
            EditButton.Enabled = True
            DeleteButton.Enabled = True
            CopyButton.Enabled = True
        Else
            EditButton.Enabled = False
            DeleteButton.Enabled = False
            CopyButton.Enabled = False
        End If

        ' Callers in this form ignore the returned value.
        Return blnIsDataLoaded
    End Function

    ''' <summary>
    ''' Finds every row whose Custom Report Name equals the given name, copies those rows into a
    ''' temporary table, then passes each to FillDetails. Because FillDetails clears the grid on
    ''' each call, when several rows share the name the grid ends up showing the last one.
    ''' </summary>
    Private Function LoadCustomReportSettings(ByVal strCustomReportName As String) As Boolean
        Dim myDataSet As DataSet
        Dim myDataTable As DataTable
        Dim myTempDataTable As DataTable
        Dim newCurRow As DataRow
        Dim strDescription As String
        Dim strReportName As String
        Dim SFields As String
        Dim strCriteria As String

        Dim blnIsDataLoaded As Boolean = False

        myDataSet = New DataSet
        myDataTable = New DataTable("CustomReportSettings")
        ' The temporary table gets its columns only when the file exists; otherwise it stays
        ' without columns or rows, the display loop runs zero times and the grid is left
        ' unchanged.
        myTempDataTable = New DataTable
        Try

            myDataSet.Tables.Add(myDataTable)
            AppPaths.DataTableSchemas.InitializeCustomReportTable(myDataTable)
            Dim foundRows() As DataRow
            If File.Exists(AppPaths.AppPaths.AppDataPath & "\ARKSPSettings\CustomReportSettings.xml") = True Then
                myDataSet.ReadXml(AppPaths.AppPaths.AppDataPath & "\ARKSPSettings\CustomReportSettings.xml")
                ' The name is wrapped in single quotes for the filter and each quote inside it is
                ' doubled, so a name like Q3 'Final' becomes [Custom Report Name]='Q3 ''Final'''
                ' rather than breaking the expression.
                myDataTable = myDataSet.Tables("CustomReportSettings")
                'Loading the report settings to dataset from xml file
                foundRows = myDataTable.Select("[Custom Report Name]=" & "'" & Replace(strCustomReportName, "'", "''") & "'")
                ' DataTable.Select returns an empty array, not Nothing, when no row matches, so in
                ' that case the copy loop simply runs zero times.
                If Not foundRows Is Nothing Then
                    Dim currDataRow As DataRow
                    AppPaths.DataTableSchemas.InitializeCustomReportTable(myTempDataTable)
                    For Each currDataRow In foundRows
                        newCurRow = myTempDataTable.NewRow
                        newCurRow.Item("Custom Report Name") = currDataRow.Item("Custom Report Name")
                        newCurRow.Item("Description") = currDataRow.Item("Description")
                        newCurRow.Item("Report Name") = currDataRow.Item("Report Name")
                        newCurRow.Item("Selected Fields") = currDataRow.Item("Selected Fields")
                        ' Column lookup by name falls back to a case-insensitive match, so
                        ' "criteria" here resolves to the same column that is read later as
                        ' "Criteria".
                        newCurRow.Item("criteria") = currDataRow.Item("criteria")
                        myTempDataTable.Rows.Add(newCurRow)
                        newCurRow = Nothing
                    Next
                End If
            End If

            If Not myTempDataTable Is Nothing = True Then
                With myTempDataTable.Rows
                    Dim interfaceCount As IEnumerator
                    interfaceCount = .GetEnumerator


                    Do While interfaceCount.MoveNext
                        With CType(interfaceCount.Current, DataRow)
                            ' A DBNull in any of these four columns is shown as an empty value.
                            strDescription = .Item("Description").ToString
                            strReportName = .Item("Report Name").ToString
                            SFields = .Item("Selected Fields").ToString
                            strCriteria = .Item("Criteria").ToString
                            ' Each call rebuilds the whole grid from these four values.
                            FillDetails(strDescription, strReportName, SFields, strCriteria)
                        End With
                    Loop
                End With
            End If
        Catch SPexp As System.Exception
            blnIsDataLoaded = False
            ErrorLog.ActiveErrorLogWriter.WriteToLog(strModuleName, "LoadCustomReportSettings()", SPexp.Message)
        Finally
            If Not myDataTable Is Nothing Then
                myDataTable = Nothing
            End If
            If Not myDataSet Is Nothing Then
                myDataSet = Nothing
            End If
            If Not myTempDataTable Is Nothing Then
                myTempDataTable = Nothing
            End If
        End Try

        ' Callers in this form ignore the returned value.
        Return blnIsDataLoaded
    End Function

#End Region

#Region "DISPLAY DATA"

    ''' <summary>
    ''' Rebuilds the grid as one column of eight rows: four bold silver label rows (Description,
    ''' Source Report Name, Selected Fields, Criteria), each followed by a row holding its value.
    ''' </summary>
    Private Sub FillDetails(ByVal strDescription As String, ByVal strReportName As String, ByVal SFields As String, ByVal strCriteria As String)

        Try
            ReportSettingsGrid.Rows.Clear()
            ' Columns are removed and re-added on every call, so the grid ends up with exactly one
            ' column whatever it held before.
            ReportSettingsGrid.Columns.Clear()
            ReportSettingsGrid.Columns.Add("Report Name", "Report Name")
            ' Each label or value first appends a row and then addresses it as RowCount - 1; after
            ' the first append RowCount is 1, so the Description label goes into row 0 and its
            ' value into row 1.
            ReportSettingsGrid.RowCount += 1
            ReportSettingsGrid.Item(0, ReportSettingsGrid.RowCount - 1).Value = "Description"
            ReportSettingsGrid.Item(0, ReportSettingsGrid.RowCount - 1).Style.Font = New Font(ReportSettingsGrid.Font, FontStyle.Bold)
            ReportSettingsGrid.Item(0, ReportSettingsGrid.RowCount - 1).Style.BackColor = Color.Silver

            ReportSettingsGrid.RowCount += 1
            ReportSettingsGrid.Item(0, ReportSettingsGrid.RowCount - 1).Value = strDescription

            ReportSettingsGrid.RowCount += 1
            ReportSettingsGrid.Item(0, ReportSettingsGrid.RowCount - 1).Value = "Source Report Name"
            ReportSettingsGrid.Item(0, ReportSettingsGrid.RowCount - 1).Style.Font = New Font(ReportSettingsGrid.Font, FontStyle.Bold)
            ReportSettingsGrid.Item(0, ReportSettingsGrid.RowCount - 1).Style.BackColor = Color.Silver

            ReportSettingsGrid.RowCount += 1
            ReportSettingsGrid.Item(0, ReportSettingsGrid.RowCount - 1).Value = strReportName

            ReportSettingsGrid.RowCount += 1
            ReportSettingsGrid.Item(0, ReportSettingsGrid.RowCount - 1).Value = "Selected Fields"
            ReportSettingsGrid.Item(0, ReportSettingsGrid.RowCount - 1).Style.Font = New Font(ReportSettingsGrid.Font, FontStyle.Bold)
            ReportSettingsGrid.Item(0, ReportSettingsGrid.RowCount - 1).Style.BackColor = Color.Silver

            ReportSettingsGrid.RowCount += 1
            ' Wrapping is turned on only for the Selected Fields and Criteria value rows, whose
            ' text can be long; AutoResizeRows below then makes those rows tall enough for the
            ' wrapped text.
            ReportSettingsGrid.Rows(ReportSettingsGrid.RowCount - 1).Cells(0).Style.WrapMode = DataGridViewTriState.True
            ReportSettingsGrid.Item(0, ReportSettingsGrid.RowCount - 1).Value = SFields

            ReportSettingsGrid.RowCount += 1
            ReportSettingsGrid.Item(0, ReportSettingsGrid.RowCount - 1).Value = "Criteria"
            ReportSettingsGrid.Item(0, ReportSettingsGrid.RowCount - 1).Style.Font = New Font(ReportSettingsGrid.Font, FontStyle.Bold)
            ReportSettingsGrid.Item(0, ReportSettingsGrid.RowCount - 1).Style.BackColor = Color.Silver

            ReportSettingsGrid.RowCount += 1
            ReportSettingsGrid.Rows(ReportSettingsGrid.RowCount - 1).Cells(0).Style.WrapMode = DataGridViewTriState.True
            ReportSettingsGrid.Item(0, ReportSettingsGrid.RowCount - 1).Value = strCriteria


            ReportSettingsGrid.AutoResizeRows()

            ' Fill makes the single column stretch across the grid's width.
            ReportSettingsGrid.Columns(0).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            ReportSettingsGrid.Columns(0).Resizable = DataGridViewTriState.True
            ' Leaves no cell highlighted after the grid is redrawn.
            ReportSettingsGrid.ClearSelection()
        Catch SPexp As System.Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(strModuleName, "FillDetails()", SPexp.Message)
        End Try
    End Sub

#End Region

#Region "CREATE CUSTOM REPORT"

    ''' <summary>
    ''' The wizard is created with False, whereas editing passes True.
    ''' </summary>
    Private Sub CreateCustomReport_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CreateButton.Click
        Dim objCustomReportWizardStep1 As New CustomReportWizard(False)

        objCustomReportWizardStep1.ShowDialog()
        ' The list is reloaded whatever the wizard returns, and the last node is then selected,
        ' which raises AfterSelect and fills the grid with that report's settings.
        LoadCustomReports()
        If CustomReportsTree.Nodes.Count > 0 Then
            CustomReportsTree.SelectedNode = CustomReportsTree.Nodes(CustomReportsTree.Nodes.Count - 1)
        End If
        ' A form shown with ShowDialog is not disposed when it closes, so it is disposed here once
        ' it is no longer needed.
        If Not objCustomReportWizardStep1 Is Nothing Then
            objCustomReportWizardStep1.Dispose()
            objCustomReportWizardStep1 = Nothing
        End If
    End Sub

#End Region

#Region "Custom Reports TreeView Events"

    ''' <summary>
    ''' A node with empty text comes from a row whose name was DBNull or empty, and it is skipped
    ''' because no lookup is possible by that name.
    ''' </summary>
    Private Sub tvwCustomReports_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles CustomReportsTree.AfterSelect
        If Not e.Node.Text = "" Then
            LoadCustomReportSettings(e.Node.Text)
        End If

    End Sub

    ''' <summary>
    ''' Clicking a node that is already selected raises NodeMouseClick but not AfterSelect, so this
    ''' handler is what refreshes the grid in that case.
    ''' </summary>
    Private Sub tvwCustomReports_NodeMouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles CustomReportsTree.NodeMouseClick
        If Not e.Node.Text = "" Then
            LoadCustomReportSettings(e.Node.Text)
        End If

    End Sub

#End Region

#Region "EDIT CUSTOM REPORT"


    ''' <summary>
    ''' The shared report selection is set before the wizard opens: first the custom name from the
    ''' node text, then the report name derived from the node's Tag, which LoadCustomReports set to
    ''' the row's Report Name.
    ''' </summary>
    Private Sub EditCustomReport_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles EditButton.Click
        If Not CustomReportsTree.SelectedNode Is Nothing Then
            If Not CustomReportsTree.SelectedNode.Text = "" Then
                AppGlobals.Tasks.ReportSelection.SetCustomReportName(CustomReportsTree.SelectedNode.Text)
                AppGlobals.Tasks.ReportSelection.SelectReportName(AppGlobals.AppState.GetReportNameFromCustomReport(CustomReportsTree.SelectedNode.Tag.ToString()))
                EditCustomReportWizard()

                ' Rereads the row after the wizard closes so the grid shows any edits made in it.
                LoadCustomReportSettings(CustomReportsTree.SelectedNode.Text)
            End If
        End If

    End Sub

    ''' <summary>
    ''' The update-in-tasks prompt appears only when the wizard returns OK, the update is confirmed,
    ''' CheckForCustomReportExist returns True for the node's name and updates are allowed. Because
    ''' And does not short-circuit, both CheckForCustomReportExist and the IsUpdateAllowed check run
    ''' whenever the outer conditions hold.
    ''' </summary>
    Private Sub EditCustomReportWizard()
        Dim objCustomReportWizardStep1 As New CustomReportWizard(True)

        If objCustomReportWizardStep1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            If AppGlobals.AppInfo.IsUpdateConfirmed = True Then
                If CheckForCustomReportExist(CustomReportsTree.SelectedNode.Text) And AppGlobals.AppInfo.IsUpdateAllowed = True Then
                    If MessageBox.Show("Custom report '" & AppGlobals.Tasks.ReportSelection.GetCustomReportName() & "' edited successfully." & vbNewLine & vbNewLine & "Do you want to update the report criteria in the Power Reports tasks that uses this updated custom report with the current report settings?", _
                                          AppGlobals.AppInfo.MessageCaption, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                        EditReportInTasks()
                    End If
                End If
            End If
        End If
        ' Disposed explicitly for the same reason as in the create handler, since ShowDialog does
        ' not dispose the form on close.
        If Not objCustomReportWizardStep1 Is Nothing Then
            objCustomReportWizardStep1.Dispose()
            objCustomReportWizardStep1 = Nothing
        End If
    End Sub

#Region "EDIT REPORT IN TASKS"

    ''' <summary>
    ''' Opens the tasks form with the custom report name and the current criteria taken from the
    ''' shared report selection; the confirmation message appears only when that form returns OK.
    ''' </summary>
    Private Sub EditReportInTasks()
        Dim objEditCustomReportInTasks As ApplyToTasksForm = Nothing
        objEditCustomReportInTasks = New ApplyToTasksForm(AppGlobals.Tasks.ReportSelection.GetCustomReportName(), AppGlobals.Tasks.ReportSelection.Criteria)
        If objEditCustomReportInTasks.ShowDialog() = Windows.Forms.DialogResult.OK Then
            MsgBox("Current settings of the report has been applied to the selected URLs.", MsgBoxStyle.Information, AppGlobals.AppInfo.MessageCaption)
        End If

        If Not objEditCustomReportInTasks Is Nothing Then
            objEditCustomReportInTasks.Dispose()
            objEditCustomReportInTasks = Nothing
        End If
    End Sub


#End Region

#Region "DELETE CUSTOM REPORT"

    ''' <summary>
    ''' Function to check if custom report is in use (ie configured in Report Settings)
    ''' </summary>
    ''' <param name="strCustomReportName">Contains Custom Report Name</param>
    ''' <returns>Returns true if custom report exists or the check fails, and false otherwise</returns>
    Private Function CheckForCustomReportExist(ByVal strCustomReportName As String) As Boolean
        ' Looks for the custom report name in the Report Name column of ReportSettings.xml. A
        ' missing file gives False, which lets a delete go ahead; a read error gives True.
        Dim myDataTable As DataTable
        Dim isExists As Boolean = False
        Dim foundRows() As DataRow
        Dim myDataSet As DataSet

        myDataSet = New DataSet
        myDataTable = New DataTable("ReportSettings")
        Try
            myDataSet.Tables.Add(myDataTable)
            ' This table is set up with the general report-settings schema helper, not the
            ' custom-report one used for the other file.
            AppPaths.DataTableSchemas.InitializeTable(myDataTable)
            If File.Exists(AppPaths.AppPaths.AppDataPath & "\ARKSPSettings\ReportSettings.xml") = True Then
                myDataSet.ReadXml(AppPaths.AppPaths.AppDataPath & "\ARKSPSettings\ReportSettings.xml")
                myDataTable = myDataSet.Tables("ReportSettings")

                If Not myDataTable Is Nothing Then
                    ' Matches against the Report Name column of the report settings, with single
                    ' quotes doubled in the same way as the other filters.
                    foundRows = myDataTable.Select("[Report Name]=" & "'" & Replace(strCustomReportName, "'", "''") & "'")
                    If foundRows.Length > 0 Then
                        isExists = True
                    Else
                        isExists = False
                    End If
                    myDataTable.Dispose()
                    myDataTable = Nothing
                End If
            End If
        Catch SPexp As System.Exception
            isExists = True
            ' The log entry names the method IsCustomReportInUse(), so search the log under that
            ' name.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(strModuleName, "IsCustomReportInUse()", SPexp.Message)
        End Try
        Return isExists
    End Function


    ''' <summary>
    ''' Nothing happens unless a node is selected.
    ''' </summary>
    Private Sub DeleteCustomReport_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DeleteButton.Click
        If Not CustomReportsTree.SelectedNode Is Nothing Then
            DeleteSelectedReport()
        End If

    End Sub

    ''' <summary>
    ''' Runs the in-use check, asks for confirmation with No as the default button, removes the rows
    ''' from the file, and only then updates the tree and picks a neighbouring node.
    ''' </summary>
    Private Sub DeleteSelectedReport()
        Dim strCustomReportName As String
        Dim intSelectedReportIndex As Integer
        Try
            ' The node's name is used both for the in-use check and for the delete filter.
            strCustomReportName = CustomReportsTree.SelectedNode.Text


            ' A True result, whether because the name was found or because the check failed, shows
            ' a message instead of deleting.
            If CheckForCustomReportExist(strCustomReportName) = False Then

                If MessageBox.Show("Are you sure you want to delete the custom report '" & CustomReportsTree.SelectedNode.Text & "'?", AppGlobals.AppInfo.MessageCaption, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then

                    ' The index is captured before the node is removed. With four nodes, deleting
                    ' index 1 leaves three and selects index 1 (the former index 2); deleting
                    ' index 3 fails the 3 < 3 test and selects the new last node, index 2.
                    intSelectedReportIndex = CustomReportsTree.SelectedNode.Index
                    If DeleteCustomReportSettings(strCustomReportName) Then
                        ' The node is removed only after the file was rewritten, so the tree and
                        ' the file keep the same rows.
                        CustomReportsTree.SelectedNode.Remove()
                        If CustomReportsTree.Nodes.Count > 0 Then
                            If intSelectedReportIndex < CustomReportsTree.Nodes.Count Then
                                ' Changing SelectedNode raises AfterSelect, which refreshes the
                                ' grid for the newly selected report.
                                CustomReportsTree.SelectedNode = CustomReportsTree.Nodes(intSelectedReportIndex)
                            Else
                                CustomReportsTree.SelectedNode = CustomReportsTree.Nodes(CustomReportsTree.Nodes.Count - 1)
                            End If
                        Else
                            ' With no nodes left there is nothing to select, so the buttons are
                            ' disabled and the grid's rows are cleared; the grid's column stays.
                            EditButton.Enabled = False
                            DeleteButton.Enabled = False
                            CopyButton.Enabled = False
                            ReportSettingsGrid.Rows.Clear()
                        End If

                    End If
                End If

            Else
                MsgBox("Unable to delete the custom report '" & CustomReportsTree.SelectedNode.Text & "'." & vbNewLine & vbNewLine & "Ensure it is not currently in use in any of the Power Reports tasks.", MsgBoxStyle.Information, AppGlobals.AppInfo.MessageCaption)
            End If
        Catch SPexp As System.Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(strModuleName, "DeleteSelectedReport()", SPexp.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Function to delete a custom report 
    ''' </summary>
    ''' <param name="strCustomReportName">Contains Custom Report Name</param>
    ''' <returns>Returns true if custom report is deleted successfully and false if fails</returns>
    Private Function DeleteCustomReportSettings(ByVal strCustomReportName As String) As Boolean
        ' Reads the file, removes every row with the given name (so duplicates go as well), and
        ' writes the remaining rows back without a schema.
        Dim myDataTable As DataTable
        Dim blnSuccess As Boolean = False
        Dim myDataSet As DataSet
        Dim foundRows() As DataRow
        Dim currRow As DataRow

        myDataSet = New DataSet
        myDataTable = New DataTable("CustomReportSettings")
        Try
            myDataSet.Tables.Add(myDataTable)
            AppPaths.DataTableSchemas.InitializeCustomReportTable(myDataTable)
            If File.Exists(AppPaths.AppPaths.AppDataPath & "\ARKSPSettings\CustomReportSettings.xml") = True Then
                myDataSet.ReadXml(AppPaths.AppPaths.AppDataPath & "\ARKSPSettings\CustomReportSettings.xml")
                myDataTable = myDataSet.Tables("CustomReportSettings")
            End If
            foundRows = myDataTable.Select("[Custom Report Name]=" & "'" & Replace(strCustomReportName, "'", "''") & "'")
            If Not foundRows Is Nothing Then
                ' Iterating the array returned by Select instead of the Rows collection itself
                ' allows rows to be removed during the loop.
                For Each currRow In foundRows
                    myDataTable.Rows.Remove(currRow)
                Next
                ' Success is set before the write; if WriteXml throws, the Catch block sets it
                ' back to False and the caller keeps the node.
                blnSuccess = True

                'Writing information to Xml
                myDataSet.Tables(0).WriteXml(AppPaths.AppPaths.AppDataPath & "\ARKSPSettings\CustomReportSettings.xml", XmlWriteMode.IgnoreSchema)
            End If
        Catch SPexp As System.Exception
            blnSuccess = False
            ErrorLog.ActiveErrorLogWriter.WriteToLog(strModuleName, "DeleteCustomReportSettings()", SPexp.Message)
        End Try

        Return blnSuccess
    End Function

#End Region

#Region "COPY CUSTOM REPORT"

    ''' <summary>
    ''' Copying needs a selected node with non-empty text.
    ''' </summary>
    Private Sub CopyCustomReport_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CopyButton.Click
        If Not CustomReportsTree.SelectedNode Is Nothing Then
            If Not CustomReportsTree.SelectedNode.Text = "" Then
                CopyReport()
            End If
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Double-clicking a node routes to the Edit handler, which does not use its sender or event
    ''' arguments.
    ''' </summary>
    Private Sub tvwCustomReports_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles CustomReportsTree.NodeMouseDoubleClick
        EditCustomReport_Click(Me, Nothing)

    End Sub

    ''' <summary>
    ''' for copy report
    ''' </summary>
    Private Sub CopyReport()
        Dim objCopyReport As CopyReportForm = Nothing
        Dim strDescription As String
        Dim strCustomReportName As String
        Try
            ' The selected node's text is the source name; it is also passed to the copy dialog.
            strCustomReportName = CustomReportsTree.SelectedNode.Text

            objCopyReport = New CopyReportForm(strCustomReportName)
            If objCopyReport.ShowDialog() = Windows.Forms.DialogResult.OK Then
                Dim strNewCustomReportName As String = objCopyReport.SaveAs
                strDescription = objCopyReport.NewReportDescription
                ' Names longer than 255 characters are cut to their first 255; for example, a
                ' 300-character name keeps only its first 255 characters.
                If strNewCustomReportName.Length > 255 Then
                    strNewCustomReportName = strNewCustomReportName.Substring(0, 255)
                End If

                ' CopyRecordsFromDB appends the new row at the end of the file, so after the
                ' reload the last node is the copy, and selecting it shows its details.
                If CopyRecordsFromDB(strCustomReportName, strNewCustomReportName, strDescription) Then
                    LoadCustomReports()
                    CustomReportsTree.SelectedNode = CustomReportsTree.Nodes(CustomReportsTree.Nodes.Count - 1)
                Else
                    MsgBox("Unable to copy the selected report.", MsgBoxStyle.Information, AppGlobals.AppInfo.MessageCaption)
                End If
            End If
        Catch SPexp As System.Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(strModuleName, "CopyReport()", SPexp.Message)
        Finally
            ' The dialog is disposed in Finally, so it is released even when the copy throws.
            If Not objCopyReport Is Nothing Then
                objCopyReport.Dispose()
                objCopyReport = Nothing
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Takes Report Name, Selected Fields and Criteria from the first row matching the source name,
    ''' builds a new row with the new name and the given description, appends it and rewrites the
    ''' whole file.
    ''' </summary>
    Private Function CopyRecordsFromDB(ByVal strReportSettingsName As String, ByVal strCustomReportName As String, ByVal strDescription As String) As Boolean
        Dim myDataSet As DataSet
        Dim myDataTable As DataTable
        Dim blnIsCopied As Boolean = False
        ' These empty defaults are what gets written when the file is missing or no row matches
        ' the source name.
        Dim strRepName As String = ""
        Dim SFields As String = ""
        Dim strCriteria As String = ""
        Dim foundRows() As DataRow

        myDataSet = New DataSet
        myDataTable = New DataTable("CustomReportSettings")

        Try
            myDataSet.Tables.Add(myDataTable)
            AppPaths.DataTableSchemas.InitializeCustomReportTable(myDataTable)
            If File.Exists(AppPaths.AppPaths.AppDataPath & "\ARKSPSettings\CustomReportSettings.xml") = True Then
                myDataSet.ReadXml(AppPaths.AppPaths.AppDataPath & "\ARKSPSettings\CustomReportSettings.xml")
                myDataTable = myDataSet.Tables("CustomReportSettings")
                foundRows = myDataTable.Select("[Custom Report Name]=" & "'" & Replace(strReportSettingsName, "'", "''") & "'")
                ' When several rows share the source name, only the first one is copied.
                If foundRows IsNot Nothing AndAlso foundRows.Length > 0 Then
                    strRepName = foundRows(0).Item("Report Name").ToString
                    SFields = foundRows(0).Item("Selected Fields").ToString
                    strCriteria = foundRows(0).Item("Criteria").ToString
                End If
            End If
            If Not myDataTable Is Nothing Then
                Dim newCurRow As DataRow = myDataTable.NewRow
                newCurRow.Item("Custom Report Name") = strCustomReportName
                newCurRow.Item("Description") = strDescription
                newCurRow.Item("Report Name") = strRepName
                newCurRow.Item("Selected Fields") = SFields
                newCurRow.Item("Criteria") = strCriteria


                myDataTable.Rows.Add(newCurRow)
                newCurRow = Nothing
                'Writing information to Xml
                myDataSet.Tables(0).WriteXml(AppPaths.AppPaths.AppDataPath & "\ARKSPSettings\CustomReportSettings.xml", XmlWriteMode.IgnoreSchema)
                ' Set only after WriteXml returns, so a failed write leaves the result False.
                blnIsCopied = True
            End If

        Catch SPexp As System.Exception
            blnIsCopied = False
            ErrorLog.ActiveErrorLogWriter.WriteToLog(strModuleName, "CopyRecordsFromDB()", SPexp.Message)
        Finally
            If Not myDataTable Is Nothing Then
                myDataTable = Nothing
            End If
        End Try

        Return blnIsCopied
    End Function


#End Region

End Class
