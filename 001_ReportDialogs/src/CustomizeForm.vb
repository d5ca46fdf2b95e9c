' Lets the user choose which fields of the current report, named by gstrDisplayName, are shown,
' and stores that choice as one pipe-joined row in ReportCustomizeTable. On load the tree gets
' every available field, either a fixed list for monthly usage reports or names from the report's
' schema. Once the form is shown, saved choices are re-checked, then group-by fields are forced
' on, coloured blue and tagged so BeforeCheck refuses any change to them. OK turns the checked
' state into a save: a partial selection is written as a new row, while a full selection only
' removes the saved row, which restore reads as "check everything".
Imports AppPaths
Imports AuditHelpers
Imports Pelvera.Office.Application.Logging

Public Class CustomizeForm

    ''' <summary>
    ''' Outcome of the last UpdateFieldInDatabase call: set True on entry, cleared only once the
    ''' saved rows are read, and set again if the delete or insert fails.
    ''' </summary>
    Private mbFieldUpdateFailed As Boolean

    Private Sub Customize_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        LoadFields2()
    End Sub

    Private Sub Customize_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        ' Restore runs before MarkGroupByFields so group-by fields end up checked even when the
        ' saved list omits them; their tag is set only after they are checked, so BeforeCheck does
        ' not cancel that check.
        RestoreFieldCheckedState()
        MarkGroupByFields()
    End Sub

    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CloseButton.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OkButton.Click
        On Error GoTo err_Handler
        Dim strSelFields As String
        Dim fieldNode As TreeNode
        Dim bIsSelectAll As Boolean

        fieldNode = Nothing
        strSelFields = ""
        SelectAll = False
        ' AllFieldsUnchecked returns True as soon as any field is unchecked, and also for an empty
        ' tree, so bIsSelectAll means a partial selection and SelectAll ends up True only when
        ' every field is checked.
        bIsSelectAll = AllFieldsUnchecked()
        SelectAll = Not bIsSelectAll
        If HasCheckedFields() Then
            Me.Cursor = Cursors.WaitCursor
            If bIsSelectAll Then
                ' Joins checked field texts in tree order, e.g. A checked, B unchecked, C checked
                ' gives "A|C|", trimmed below to "A|C".
                For Each fieldNode In FieldsTreeView.Nodes
                    If fieldNode.Checked = True Then strSelFields = strSelFields & fieldNode.Text & "|"
                Next
                If strSelFields.EndsWith("|") Then
                    strSelFields = Mid(strSelFields, 1, Len(strSelFields) - 1)
                End If
                UpdateFieldInDatabase(strSelFields, "Add")
                ' On a failed save the dialog stays open with no DialogResult, so the user can
                ' retry or cancel.
                If mbFieldUpdateFailed Then
                    Me.Cursor = Cursors.Default
                    MsgBox("The field selection could not be saved.", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, GetAppIdentity().ApplicationName)
                    Exit Sub
                End If
                FlagCustomized = True
            Else
                ' With every field checked, strSelFields is still empty and "Delete" only removes
                ' the saved row; an absent row is what RestoreFieldCheckedState treats as all
                ' fields checked.
                UpdateFieldInDatabase(strSelFields, "Delete")
            End If
            Me.Cursor = Cursors.Default
            Me.DialogResult = Windows.Forms.DialogResult.OK
        Else
            MsgBox("Please select at least one field.", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, GetAppIdentity().ApplicationName)
        End If
        Exit Sub
' Runtime errors are only logged; DialogResult is not set, so the dialog stays open.
err_Handler:
        ErrorLog.ActiveErrorLogWriter.WriteToLog("Customize", "cmdOK_Click()", Err.Number & vbTab & Err.Description)
    End Sub

    Private Sub FieldsTreeView_BeforeCheck(ByVal sender As Object, _
            ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) _
            Handles FieldsTreeView.BeforeCheck
        'To avoid UnCheck the Group by Fields, Columns must not Check.
        If (Not e.Node Is Nothing) Then
            ' Tagged nodes ignore every check change, whether from a click or from code such as
            ' the select-all handler.
            If e.Node.Tag = "Group By" Then e.Cancel = True
        End If
    End Sub

    Private Sub chkSelect_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SelectAllCheckBox.Click
        Dim fieldNode As TreeNode = Nothing
        For Each fieldNode In FieldsTreeView.Nodes
            If SelectAllCheckBox.Checked Then
                ' Group-by nodes are skipped here; they are already checked by MarkGroupByFields.
                If fieldNode.Tag <> "Group By" Then fieldNode.Checked = True
            Else
                ' Clearing also targets group-by nodes, but BeforeCheck cancels that, so they stay
                ' checked.
                fieldNode.Checked = False
            End If
        Next
    End Sub

    ''' <summary>
    ''' Replaces the saved field list for the current report: any existing rows are deleted, and for
    ''' "Add" one new row holding strFieldName is inserted. Errors never propagate; they are logged
    ''' and reported through mbFieldUpdateFailed, which the caller must read afterwards.
    ''' </summary>
    Public Sub UpdateFieldInDatabase(ByVal strFieldName As String, ByRef AddorDelete As String)
        On Error Resume Next
        Dim rsCustomizeFields As DataTable = Nothing
        Dim objSqlDA As SqlClient.SqlDataAdapter = Nothing
        mbFieldUpdateFailed = True
        Err.Clear()
        Dim dbconnection As SqlClient.SqlConnection
        Dim commandBuilder As SqlClient.SqlCommandBuilder
        Dim row As DataRow
        Dim objPath As ConnectionInfo
        objPath = GetConnectionInfo()
        dbconnection = DatabaseHelper.OpenConnection(objPath.ARKSPTablesPath, False, "", "AddorDeleteFieldsFromDB")
        If Err.Number <> 0 Then
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Customize", "AddorDeleteFieldsFromDB() - Open connection object", Err.Number & vbTab & Err.Description)

        ElseIf Not dbconnection Is Nothing Then
            If dbconnection.State = ConnectionState.Open Then
                Err.Clear()
                ' Single quotes in the report name are doubled so the name stays a valid SQL
                ' string literal.
                objSqlDA = New SqlClient.SqlDataAdapter("SELECT * FROM ReportCustomizeTable WHERE [Report Name]='" & Replace(gstrDisplayName, "'", "''") & "'", dbconnection)
                commandBuilder = New SqlClient.SqlCommandBuilder(objSqlDA)
                ' The command builder derives the INSERT from this SELECT, which is what lets
                ' objSqlDA.Update write the new row later.
                objSqlDA.InsertCommand = commandBuilder.GetInsertCommand
                rsCustomizeFields = New DataTable
                objSqlDA.Fill(rsCustomizeFields)

                If Err.Number <> 0 Then
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("Customize", "AddorDeleteFieldsFromDB() - Open recordset object", Err.Number & vbTab & Err.Description)

                ElseIf Not rsCustomizeFields Is Nothing Then
                    ' Reading the existing rows succeeded, so the flag is cleared here and only
                    ' raised again by a failed delete or insert.
                    mbFieldUpdateFailed = False
                    If rsCustomizeFields.Rows.Count > 0 Then
                        Err.Clear()
                        ' The delete goes straight to the database. The filled rows stay in the
                        ' DataTable as Unchanged, so the later Update sends only the newly added
                        ' row.
                        DatabaseHelper.ExecuteCommand("Delete FROM ReportCustomizeTable WHERE [Report Name]='" & Replace(gstrDisplayName, "'", "''") & "'", dbconnection, "")

                        If Err.Number <> 0 Then
                            ErrorLog.ActiveErrorLogWriter.WriteToLog("Customize", "AddorDeleteFieldsFromDB() - Delete Recordset", Err.Number & vbTab & Err.Description)
                            mbFieldUpdateFailed = True
                        End If
                    End If

                    ' Any value other than "Add" stops after the delete, leaving no saved row for
                    ' the report.
                    If (AddorDelete = "Add") Then
                        Err.Clear()
                        row = rsCustomizeFields.NewRow
                        row("Report Name") = gstrDisplayName
                        row("Field Name") = strFieldName
                        rsCustomizeFields.Rows.Add(row)
                        row = Nothing
                        objSqlDA.Update(rsCustomizeFields)

                        If Err.Number <> 0 Then
                            ErrorLog.ActiveErrorLogWriter.WriteToLog("Customize", "AddorDeleteFieldsFromDB() - Add New Recordset", Err.Number & vbTab & Err.Description)
                            mbFieldUpdateFailed = True
                        End If
                    End If
                End If
            End If
        End If

        ' Because of On Error Resume Next, control reaches this cleanup on every path, including
        ' after failed steps.
        If Not (objSqlDA Is Nothing) Then
            objSqlDA.Dispose()
            objSqlDA = Nothing
        End If

        If Not (rsCustomizeFields Is Nothing) Then
            rsCustomizeFields.Dispose()
            rsCustomizeFields = Nothing
        End If

        If Not (dbconnection Is Nothing) Then
            If dbconnection.State = ConnectionState.Open Then
                dbconnection.Close()
                dbconnection.Dispose()
                dbconnection = Nothing
            End If
        End If
    End Sub

    ''' <summary>
    ''' Checks each field named in the saved list; with no saved list, every field is checked.
    ''' </summary>
    Public Sub RestoreFieldCheckedState()
        On Error GoTo Err_Handler
        Dim iFieldCount As Integer
        Dim arrFields As String() = Nothing
        Dim fieldName As TreeNode
        Dim strFields As String

        strFields = GetSavedFieldName()
        ' An empty result means either no saved row or a failed read, and both fall back to
        ' checking all fields.
        If strFields <> "" Then
            arrFields = Split(strFields, "|")
            If arrFields IsNot Nothing Then
                For iFieldCount = 0 To UBound(arrFields)
                    For Each fieldName In FieldsTreeView.Nodes
                        ' Matching is on exact node text, and only the first matching node is
                        ' checked; saved names with no matching node are ignored.
                        If fieldName.Text = arrFields(iFieldCount) Then
                            fieldName.Checked = True
                            Exit For
                        End If
                    Next
                Next
            End If
        Else
            For Each fieldName In FieldsTreeView.Nodes
                fieldName.Checked = True
            Next
        End If
        Exit Sub
Err_Handler:
        ErrorLog.ActiveErrorLogWriter.WriteToLog("Customize", "SetFieldCheckedStatus()", Err.Number & vbTab & Err.Description)
    End Sub

    ''' <summary>
    ''' Returns the "Field Name" value of the first saved row for the current report, or "" when
    ''' there is no row or any step fails, since errors are logged and swallowed.
    ''' </summary>
    Public Function GetSavedFieldName() As String

        On Error Resume Next
        Dim rsCustomizeFields As DataTable
        Dim objSqlDB As SqlClient.SqlConnection
        Dim strFields As String = ""

        objSqlDB = New SqlClient.SqlConnection
        rsCustomizeFields = Nothing
        Err.Clear()

        Dim objPath As ConnectionInfo
        objPath = GetConnectionInfo()
        objSqlDB = DatabaseHelper.OpenConnection(objPath.ARKSPTablesPath, False, "", "GetCustomViewFieldsfromDB")

        If Err.Number <> 0 Then
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Customize", "GetCustomViewFieldsfromDB() - Open connection object", Err.Number & vbTab & Err.Description)

        ElseIf Not objSqlDB Is Nothing Then
            If objSqlDB.State = ConnectionState.Open Then
                Err.Clear()
                rsCustomizeFields = DatabaseHelper.GetDataTable("SELECT * FROM ReportCustomizeTable WHERE [Report Name]='" & Replace(gstrDisplayName, "'", "''") & "'", objSqlDB, "")
                If Err.Number <> 0 Then
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("Customize", "GetCustomViewFieldsfromDB() - Open recordset object", Err.Number & vbTab & Err.Description)

                ElseIf Not rsCustomizeFields Is Nothing Then
                    If rsCustomizeFields.Rows.Count > 0 Then
                        strFields = rsCustomizeFields.Rows(0)("Field Name").ToString
                    Else
                        strFields = ""
                    End If
                End If
            End If
        End If

        If Not (rsCustomizeFields Is Nothing) Then
            rsCustomizeFields = Nothing
        End If

        If Not (objSqlDB Is Nothing) Then
            ' The connection is closed here whether or not the query ran.
            objSqlDB.Close()
            objSqlDB = Nothing
        End If

        GetSavedFieldName = strFields

    End Function
    Public Sub MarkGroupByFields()
        On Error GoTo Err_Handler
        Dim iFieldCount As Integer
        Dim arrFields As String() = Nothing
        Dim fieldName As New TreeNode("")
        Dim strFields As String

        ' Pipe-delimited group-by field names for the current report; an empty string leaves every
        ' node untouched.
        strFields = GroupByOptionsProvider.WebApplicationGroupByFields(gstrDisplayName, False)
        If strFields <> "" Then
            arrFields = Split(strFields, "|")
            If arrFields IsNot Nothing Then
                FieldsTreeView.BeginUpdate()
                For iFieldCount = 0 To UBound(arrFields)
                    For Each fieldName In FieldsTreeView.Nodes
                        If fieldName.Text = arrFields(iFieldCount) Then
                            fieldName.Checked = True
                            ' Blue colouring together with the "Group By" tag marks the node as
                            ' locked; BeforeCheck and the select-all handler both key on that tag.
                            fieldName.ForeColor = Color.Blue
                            fieldName.Tag = "Group By"
                            Exit For
                        End If
                    Next
                Next
                FieldsTreeView.EndUpdate()
            End If
        End If
        Exit Sub
Err_Handler:
        ErrorLog.ActiveErrorLogWriter.WriteToLog("Customize", "SetFieldEnabledStatus()", Err.Number & vbTab & Err.Description)
    End Sub

    ''' <summary>
    ''' True when at least one node is checked; False for an empty tree, which makes OK show the
    ''' "select at least one field" message.
    ''' </summary>
    Public Function HasCheckedFields() As Boolean
        Dim fieldNode As TreeNode = Nothing
        HasCheckedFields = False
        For Each fieldNode In FieldsTreeView.Nodes
            If fieldNode.Checked = True Then
                HasCheckedFields = True
                Exit Function
            Else
                HasCheckedFields = False
            End If
        Next
    End Function

    ''' <summary>
    ''' Returns False only when every node is checked; any unchecked node makes it return True
    ''' immediately.
    ''' </summary>
    Public Function AllFieldsUnchecked() As Boolean
        Dim fieldNode As TreeNode = Nothing
        AllFieldsUnchecked = True
        For Each fieldNode In FieldsTreeView.Nodes
            If fieldNode.Checked = True Then
                AllFieldsUnchecked = False
            Else
                AllFieldsUnchecked = True
                Exit Function
            End If
        Next
    End Function

    ''' <summary>
    ''' Field order is Web URL, Web Title, the report-specific columns, Total Hits, then the
    ''' SessionState.MonthColumns entries. Restore matches these texts exactly against saved names.
    ''' </summary>
    Private Sub DefaultFields()
        Try
            FieldsTreeView.BeginUpdate()
            FieldsTreeView.Nodes.Add("Web URL")
            FieldsTreeView.Nodes.Add("Web Title")
            ' Each known monthly usage report adds its own columns between Web Title and Total
            ' Hits; names that match none of these add no extra columns.
            If gstrDisplayName = "Site Visitors - Monthly Usage" Then
                FieldsTreeView.Nodes.Add("User")
                FieldsTreeView.Nodes.Add("Last Accessed Date")
            ElseIf gstrDisplayName = "Page Hits - Monthly Usage" Then
                FieldsTreeView.Nodes.Add("Page URL")
                FieldsTreeView.Nodes.Add("Last Accessed Date")
            ElseIf gstrDisplayName = "Site Hits Summary - Monthly Usage" Then
            ElseIf gstrDisplayName = "List Hits - Monthly Usage" Then
                FieldsTreeView.Nodes.Add("List Name")
            End If
            FieldsTreeView.Nodes.Add("Total Hits")
            ' Month columns come last, one node per entry, in the order SessionState.MonthColumns
            ' gives them.
            For Each str As String In SessionState.MonthColumns
                FieldsTreeView.Nodes.Add(str)
            Next
            FieldsTreeView.EndUpdate()
        Catch ex As Exception
            ' EndUpdate is repeated here so the tree repaints even when adding nodes fails
            ' partway.
            FieldsTreeView.EndUpdate()
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Filter", "Filter_Load()", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Fills the tree with one unchecked node per available field; checking happens later, in the
    ''' Shown handler.
    ''' </summary>
    Public Sub LoadFields2()
        On Error GoTo Err_Handler
        Dim strFields As String
        Dim i As Integer
        Dim objFields As Array
        Dim FieldName As New TreeNode

        ' Monthly usage reports use the fixed list from DefaultFields and skip the schema lookup.
        If GroupByOptionsProvider.IsMonthlyUsageReport("") Then
            DefaultFields()
            Exit Sub
        End If

        ' Pipe-delimited field names for the report; an empty string leaves the tree empty.
        strFields = DataTableSchemas.GetFieldName(gstrReportListName, gstrDisplayName, False)
        If strFields <> "" Then
            objFields = Split(strFields, "|")
            If Not (objFields Is Nothing) Then
                FieldsTreeView.BeginUpdate()
                For i = 0 To UBound(objFields)
                    ' Nodes are added in the order the names arrive, which also sets the order of
                    ' the pipe-joined string saved by OK.
                    FieldsTreeView.Nodes.Add(objFields(i))
                Next
                FieldsTreeView.EndUpdate()
            End If
        End If
        Exit Sub
Err_Handler:
        ErrorLog.ActiveErrorLogWriter.WriteToLog("Customize", "LoadFields()", Err.Number & vbTab & Err.Description)
    End Sub
End Class
