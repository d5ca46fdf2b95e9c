' Runs a dialog that lets the user define one filter (field, operator, value) on the current
' report, checks the value against the field's data type, and hands the resulting query and labels
' to the main form and GridDisplayFunctions2. On load the field list is filled: a fixed set plus
' month columns for monthly usage reports, otherwise the schema's pipe-separated field names. The
' first field is then selected, and any filter saved in FilterTable for this report category and
' name is restored. Choosing a field sets the shared oFieldType, which drives the operator list,
' the value hint, key handling and the OK validation. OK stores the filter as a single FilterTable
' row, and Clear deletes it.
Imports AppPaths
Imports Pelvera.Office.Application.Logging

Public Class QuickFilterForm

#Region "Global Variables"
    Dim LoadFilterForm As Boolean = False
    ''' <summary>
    ''' Type name of the selected field, such as System.String or System.DateTime. It is set
    ''' whenever the field changes and read by the OK validation and the key handler, so it must be
    ''' set before either runs.
    ''' </summary>
    Dim oFieldType As String
    ''' <summary>
    ''' Column list used as the select list for monthly usage reports. Only LoadMonthlyUsageFields
    ''' builds it, so it stays empty for other reports, which use GridDisplayFunctions2.FilterText
    ''' instead.
    ''' </summary>
    Dim DefaultColumns As String = ""
    Dim RepValueString As String = ""
#End Region

#Region "Filter_Load()"
    ''' <summary>
    ''' Triggers while opening the form.
    ''' </summary>
    Private Sub Filter_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Any failure is logged and execution resumes at the statement after the one that failed,
        ' so the load keeps going with whatever parts succeeded.
        On Error GoTo err_Handler
        If GroupByOptionsProvider.IsMonthlyUsageReport("") Then
            LoadMonthlyUsageFields()
        Else
            ' The schema returns the field names as one pipe-separated string, and each piece
            ' becomes a combo item in the same order.
            Dim reportValues As String = DataTableSchemas.GetFieldName(ReportCategory, ReportName, False)
            Dim reportArray() As String = Split(reportValues, "|")

            For ic As Integer = 0 To UBound(reportArray)
                FieldNameComboBox.Items.Add(reportArray(ic))
            Next
        End If
        ' Selecting the first field raises the field-changed handler, which sets oFieldType and
        ' the operator list before the saved filter is restored below.
        FieldNameComboBox.SelectedIndex = 0
        ' Runs after the field list exists, so that a saved field name can be matched to an item.
        FilterTableColumns("LoadFilterValues")
        Exit Sub
err_Handler:
        ErrorLog.ActiveErrorLogWriter.WriteToLog("Filter", "Filter_Load()", Err().Number & vbTab & Err().Description)
        Resume Next
    End Sub
#End Region

#Region "LoadMonthlyUsageFields()"
    ''' <summary>
    ''' Fills the field names and the default columns of the monthly usage reports.
    ''' </summary>
    Private Sub LoadMonthlyUsageFields()
        Try
            ' Web URL, Web Title and Total Hits are offered for every monthly report, the middle
            ' fields depend on the report name, and the month columns follow.
            FieldNameComboBox.Items.Add("Web URL")
            FieldNameComboBox.Items.Add("Web Title")
            ' Report names are matched exactly, so a monthly report with any other name gets only
            ' the common fields.
            If ReportName = "Site Visitors - Monthly Usage" Then
                FieldNameComboBox.Items.Add("User")
                FieldNameComboBox.Items.Add("Last Accessed Date")
            ElseIf ReportName = "Page Hits - Monthly Usage" Then
                FieldNameComboBox.Items.Add("Page URL")
                FieldNameComboBox.Items.Add("Last Accessed Date")
            ElseIf ReportName = "Site Hits Summary - Monthly Usage" Then
                'Nothing
            ElseIf ReportName = "List Hits - Monthly Usage" Then
                FieldNameComboBox.Items.Add("List Name")
            End If
            FieldNameComboBox.Items.Add("Total Hits")
            Dim sMonths As String = ""
            ' Each month column is added both to the select list and to a sum. With months M1 and
            ' M2 this gives [M1],[M2], and [M1]+[M2]+ before the trailing separators are removed
            ' below.
            For Each itm As String In AuditHelpers.SessionState.MonthColumns
                FieldNameComboBox.Items.Add(itm)
                DefaultColumns = DefaultColumns + "[" + itm + "],"
                sMonths = sMonths + "[" + itm + "]+"
            Next
            If DefaultColumns.EndsWith(",") Then
                DefaultColumns = DefaultColumns.Remove(DefaultColumns.Length - 1)
            End If
            If sMonths.EndsWith("+") Then
                sMonths = sMonths.Remove(sMonths.Length - 1)
            End If
            ' The update statement recomputes the stored Total Hits column as the sum of the month
            ' columns. FilterTableColumns runs it when the filter is saved and then clears it.
            My.Forms.MainForm2.TotalHitsUpdateQuery = ""
            My.Forms.MainForm2.TotalHitsUpdateQuery = _
                      " Update SiteMonthlyHitsTable set [Total Hits]= (" + sMonths + ") "
            ' Wrapping the sum as a subselect lets it appear as a computed column. For List Hits
            ' with M1 and M2 the list becomes [Web URL],[Web Title],[List Name],[Total Hits]=
            ' (Select [M1]+[M2] as [Total Hits]) , [M1],[M2].
            sMonths = " (Select " + sMonths + " as [Total Hits]) "
            If ReportName = "List Hits - Monthly Usage" Then
                DefaultColumns = " [Web URL],[Web Title],[List Name],[Total Hits]=" + sMonths + " , " + DefaultColumns
            ElseIf ReportName = "Site Hits Summary - Monthly Usage" Then
                DefaultColumns = " [Web URL],[Web Title],[Total Hits]=" + sMonths + " , " + DefaultColumns
            Else
                ' Page URL is the default key column, so a report name not matched below also gets
                ' it.
                Dim k As String = "[Page URL]"
                If ReportName = "Page Hits - Monthly Usage" Then
                    k = "[Page URL]"
                ElseIf ReportName = "Site Visitors - Monthly Usage" Then
                    k = "[User]"
                End If
                DefaultColumns = " [Web URL],[Web Title]," + k + ",[Last Accessed Date],[Total Hits]=" + sMonths + " , " + DefaultColumns
            End If
            ' A customized report replaces the generated list entirely with the grid's current
            ' column text, which may end with a comma, hence the trim that follows.
            If IsReportCustomized Then
                DefaultColumns = GridDisplayFunctions2.FilterText
            End If
            If DefaultColumns.EndsWith(",") Then
                DefaultColumns = DefaultColumns.Remove(DefaultColumns.Length - 1)
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Filter", "Filter_Load()", ex.Message)
        End Try
    End Sub
#End Region


#Region "cmdOK_Click()"
    ''' <summary>
    ''' Triggers while clicking the ok button.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OkButton.Click
        ' True when the entered date value holds a time part. It goes to the query builder and is
        ' kept in GridDisplayFunctions2.IsBusy.
        Dim bContainTime As Boolean
        On Error GoTo err_Handler
        Dim valueField As String = ""
        ' For text fields only the pattern operators need a value; =, <> and the null tests accept
        ' an empty box.
        If oFieldType = "System.String" Then
            If Not OperatorComboBox.Text = "<>" And _
               Not OperatorComboBox.Text = "=" And _
               Not OperatorComboBox.Text = "Is Null" And _
               Not OperatorComboBox.Text = "Is Not Null" Then
                If FilterTextBox.Text = "" Then
                    MsgBox("Please enter the value to filter the report data.", MsgBoxStyle.Exclamation, GetAppIdentity().ErrorCaption)
                    Exit Sub
                End If
            End If
            valueField = FilterTextBox.Text
        ElseIf oFieldType = "System.Int32" Or oFieldType = "System.Double" Then
            ' Null tests ignore the value box, so the numeric check is skipped for them.
            If OperatorComboBox.Text = "Is Null" Or _
                                OperatorComboBox.Text = "Is Not Null" Then
                valueField = FilterTextBox.Text
            Else
                ' IsNumeric decides validity, and the value is still passed on as the typed text.
                If IsNumeric(FilterTextBox.Text) = False Then
                    MsgBox("Invalid Number.", MsgBoxStyle.Exclamation, GetAppIdentity().ErrorCaption)
                    Exit Sub
                Else
                    valueField = FilterTextBox.Text
                End If
            End If
        ElseIf oFieldType = "System.DateTime" Then
            If OperatorComboBox.Text = "Is Null" Or _
                                OperatorComboBox.Text = "Is Not Null" Then
                valueField = FilterTextBox.Text
            Else
                If IsDate(FilterTextBox.Text) Then
                    ' A value with no space is taken as a date alone, and one with a space as a
                    ' date plus a time.
                    Dim DateArray() As String = Split(FilterTextBox.Text, " ")
                    If UBound(DateArray) < 1 Then
                        bContainTime = False
                        ' List Visits keeps a date-only value exactly as typed, for every
                        ' operator.
                        If ReportName = "List Visits" Then
                            valueField = FilterTextBox.Text
                        Else
                            Select Case OperatorComboBox.Text
                                Case "="
                                    valueField = FilterTextBox.Text
                                Case "<>"
                                    valueField = FilterTextBox.Text
                                ' For other reports a date-only bound is widened to a whole day.
                                ' The > and <= operators append the last second of the day, while
                                ' >= and < append the first. So > D means after all of D, and < D
                                ' means before all of D. The = and <> operators keep the bare
                                ' date.
                                Case ">"
                                    valueField = FilterTextBox.Text + " 11:59:59PM"
                                Case ">="
                                    valueField = FilterTextBox.Text + " 12:00:00AM"
                                Case "<"
                                    valueField = FilterTextBox.Text + " 12:00:00AM"
                                Case "<="
                                    valueField = FilterTextBox.Text + " 11:59:59PM"
                            End Select
                        End If
                    Else
                        bContainTime = True
                        valueField = FilterTextBox.Text
                    End If
                Else
                    MsgBox("Invalid Date and Time.", MsgBoxStyle.Exclamation, GetAppIdentity().ErrorCaption)
                    Exit Sub
                End If
            End If
        End If
        ' Monthly usage reports build the query over the generated DefaultColumns, and other
        ' reports use the grid's current column text.
        If GroupByOptionsProvider.IsMonthlyUsageReport("") Then
            My.Forms.MainForm2.FilterQuery = GridDisplayFunctions2.MakeFilterQuery2(DataTableSchemas.Filters(ReportCategory, ReportName), DefaultColumns, FieldNameComboBox.Text, OperatorComboBox.Text, valueField, bContainTime)
        Else
            My.Forms.MainForm2.FilterQuery = GridDisplayFunctions2.MakeFilterQuery2(DataTableSchemas.Filters(ReportCategory, ReportName), GridDisplayFunctions2.FilterText, FieldNameComboBox.Text, OperatorComboBox.Text, valueField, bContainTime)
        End If
        ' The chosen field, operator, value and time flag are stored in these shared properties so
        ' the main form can show the active filter.
        GridDisplayFunctions2.SelectedFilter = DataTableSchemas.Filters(ReportCategory, ReportName)
        GridDisplayFunctions2.ColumnLabel = FieldNameComboBox.Text
        GridDisplayFunctions2.RowLabel = OperatorComboBox.Text
        GridDisplayFunctions2.ReportLabel = valueField
        GridDisplayFunctions2.IsBusy = bContainTime
        ' Saved only after the query has been built; the validation failures above exit before
        ' anything is stored.
        FilterTableColumns("AddFilterValues")
        ' OK tells the caller to apply the new FilterQuery. Clear returns Yes instead, and Cancel
        ' closes without setting a result here.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Exit Sub
err_Handler:
        ErrorLog.ActiveErrorLogWriter.WriteToLog("Filter", "cmdOK_Click()", Err().Number & vbTab & Err().Description)
        Resume Next
    End Sub
#End Region

#Region "cmbFieldName_SelectedIndexChanged()"
    ''' <summary>
    ''' Triggers while selecting the dropdown.
    ''' </summary>
    Private Sub cmbFieldName_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles FieldNameComboBox.SelectedIndexChanged
        On Error GoTo err_Handler
        ' Clearing the operators and the value keeps a value typed for the previous field from
        ' being checked against the new field's type.
        OperatorComboBox.Items.Clear()
        FilterTextBox.Text = ""
        Dim sValueFields As String = FieldNameComboBox.Text
        If GroupByOptionsProvider.IsMonthlyUsageReport("") Then
            oFieldType = GroupByOptionsProvider.GetFieldType(sValueFields)
        Else
            oFieldType = DataTableSchemas.GetColumnDataType(ReportCategory, DataTableSchemas.Filters(ReportCategory, ReportName), sValueFields)
        End If
        ' For these three reports, specific date or time columns that the schema reports as
        ' System.Object are treated as DateTime, so they get comparison operators and date
        ' validation.
        If ReportName = "Alerts" And sValueFields = "Alert Time" Then
            If oFieldType = "System.Object" Then
                oFieldType = "System.DateTime"
            End If
        End If

        If ReportName = "Site User Logon" And (sValueFields = "Logon Time" Or sValueFields = "Logon Date") Then
            If oFieldType = "System.Object" Then
                oFieldType = "System.DateTime"
            End If
        End If

        If ReportName = "List Visits" And (sValueFields = "Visited Date" Or sValueFields = "Visited Time") Then
            If oFieldType = "System.Object" Then
                oFieldType = "System.DateTime"
            End If
        End If


        ' Dates and numbers get comparison operators. Every other type, including any
        ' System.Object left over, gets the text pattern operators.
        If oFieldType = "System.DateTime" Or oFieldType = "System.Int32" Or oFieldType = "System.Double" Then
            OperatorComboBox.Items.Add("=")
            OperatorComboBox.Items.Add("<>")
            OperatorComboBox.Items.Add(">")
            OperatorComboBox.Items.Add(">=")
            OperatorComboBox.Items.Add("<")
            OperatorComboBox.Items.Add("<=")
            OperatorComboBox.Items.Add("Is Null")
            OperatorComboBox.Items.Add("Is Not Null")
        Else
            OperatorComboBox.Items.Add("=")
            OperatorComboBox.Items.Add("<>")
            OperatorComboBox.Items.Add("Starts With")
            OperatorComboBox.Items.Add("Does Not Start With")
            OperatorComboBox.Items.Add("Ends With")
            OperatorComboBox.Items.Add("Does Not End With")
            OperatorComboBox.Items.Add("Contains")
            OperatorComboBox.Items.Add("Does Not Contain")
            OperatorComboBox.Items.Add("Is Null")
            OperatorComboBox.Items.Add("Is Not Null")
        End If
        OperatorComboBox.SelectedIndex = 0
        ' Default hint for date fields; Alert Time is entered as an hour with AM or PM. A type
        ' that is neither text, number nor date leaves the label as it was.
        Dim valueFormat As String = "Value (MM/DD/YY hh:mm:ss)"
        If ReportName = "Alerts" And sValueFields = "Alert Time" Then
            valueFormat = "Value (hh AM)"
        End If
        Select Case oFieldType
            Case "System.String"
                ValueLabel.Text = "Value (String Format)"
                ValueLabel.Refresh()
            Case "System.Int32", "System.Double"
                ValueLabel.Text = "Value (Number Format)"
                ValueLabel.Refresh()
            Case "System.DateTime"
                ValueLabel.Text = valueFormat
                ValueLabel.Refresh()
        End Select
        Exit Sub
err_Handler:
        ErrorLog.ActiveErrorLogWriter.WriteToLog("Filter", "cmbFieldName_SelectedIndexChanged()", Err().Number & vbTab & Err().Description)
        Resume Next
    End Sub
#End Region

#Region "cmdCancel_Click()"
    ''' <summary>
    ''' Triggers while clicking the cancel button.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CancelButton.Click
        ' Closing sets no result, so the saved filter and the main form's query are left as they
        ' were.
        Me.Close()
    End Sub
#End Region

#Region "ClearButton_Click()"
    ''' <summary>
    ''' Triggers while clicking the clear filter button.
    ''' </summary>
    Private Sub ClearButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ClearButton.Click
        FilterTextBox.Text = ""
        ' Removes the saved filter row for this report before returning Yes to the caller.
        FilterTableColumns("ClearFilterValues")
        Me.DialogResult = System.Windows.Forms.DialogResult.Yes
    End Sub
#End Region

#Region "txtFilter_KeyPress()"
    ''' <summary>
    ''' Triggers while mentioning the value.
    ''' </summary>
    Private Sub txtFilter_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles FilterTextBox.KeyPress
        Try
            ' Only Int32 fields have keys handled here. Text, Double and date fields pass every
            ' key through unchanged.
            Select Case oFieldType
                Case "System.String"
                    Exit Sub
                Case "System.Int32"
                    If Char.IsLetter(e.KeyChar) Then
                        e.KeyChar = ""
                        Exit Sub
                    End If
                Case "System.DateTime"

            End Select
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Filter", "txtFilter_KeyPress()", Err().Number & vbTab & Err().Description)
        End Try
    End Sub
#End Region

#Region "SqlText()"
    ''' <summary>
    ''' Doubles the single quotes of a value placed inside a SQL string literal.
    ''' </summary>
    ''' <param name="value">The value to place inside the literal.</param>
    Private Function SqlText(ByVal value As String) As String
        ' Doubling each single quote keeps the quote inside the literal; for example, a'b becomes
        ' a''b, so the literal ends where intended.
        Return Replace(value, "'", "''")
    End Function
#End Region

#Region "AddORDeleteFilterValuesfromDB()"
    ''' <summary>
    ''' Add or delete the filter value in the FilterTable table.
    ''' </summary>
    ''' <param name="strOperationMode">Represents the filter table operation type like adding the filter value or deleting the filter value.</param>
    Private Sub FilterTableColumns(ByVal strOperationMode As String)
        ' Errors are logged and execution resumes after the failing statement, so execution
        ' continues toward the release of the table and connection at the end.
        On Error GoTo err_Handler
        Dim Sqlconx_Filter As New SqlClient.SqlConnection
        Dim FilterTable As New DataTable
        Sqlconx_Filter = DatabaseHelper.OpenConnection(GetConnectionInfo().DatabaseName, False, "", "AddORDeleteFilterValuesfromDB")
        ' Nothing is read or written unless the helper returns an open connection. The mode string
        ' then picks one of three actions, and an unknown mode does nothing.
        If Not Sqlconx_Filter Is Nothing Then
            If Sqlconx_Filter.State = ConnectionState.Open Then
                Select Case strOperationMode
                    Case "LoadFilterValues"
                        ' Report category and name form the key of the saved filter, and both are
                        ' quoted through SqlText.
                        FilterTable = DatabaseHelper.GetDataTable("SELECT * FROM FilterTable WHERE [Report Category]='" & SqlText(ReportCategory) & "' AND [Report Name]='" & SqlText(ReportName) & "'", Sqlconx_Filter, "AddORDeleteFilterValuesfromDB")
                        If Not FilterTable Is Nothing Then
                            If FilterTable.Rows.Count > 0 Then
                                For Each c As DataRow In FilterTable.Rows
                                    ' The controls are set in a fixed order: field, then operator,
                                    ' then value. Any field change, which clears the value box and
                                    ' rebuilds the operators, therefore happens before the
                                    ' operator and value are restored. The Clear button is enabled
                                    ' only when a saved filter exists.
                                    FieldNameComboBox.Text = FilterTable.Rows(0)("Field Name").ToString
                                    OperatorComboBox.Text = FilterTable.Rows(0)("Operator").ToString
                                    FilterTextBox.Text = FilterTable.Rows(0)("Value").ToString
                                    ClearButton.Enabled = True
                                Next
                            Else
                                ClearButton.Enabled = False
                            End If
                            FilterTable.Dispose()
                            FilterTable = Nothing
                        End If
                    Case "AddFilterValues"
                        ' The Total Hits recomputation prepared for monthly reports runs once
                        ' before saving, then is cleared so it is not repeated.
                        If Not String.IsNullOrEmpty(My.Forms.MainForm2.TotalHitsUpdateQuery) Then
                            DatabaseHelper.ExecuteCommand(My.Forms.MainForm2.TotalHitsUpdateQuery, Sqlconx_Filter, "AddORDeleteFilterValuesfromDB()-STS filter")
                        End If
                        My.Forms.MainForm2.TotalHitsUpdateQuery = ""
                        Dim Adpx_Filter As New SqlClient.SqlDataAdapter(("SELECT * FROM FilterTable WHERE [Report Category]='" & SqlText(ReportCategory) & "' AND [Report Name]='" & SqlText(ReportName) & "'"), Sqlconx_Filter)
                        ' The command builder derives the INSERT statement from the adapter's
                        ' select, and that is how Update below writes the new row.
                        Dim cmdBuilder As SqlClient.SqlCommandBuilder = New SqlClient.SqlCommandBuilder(Adpx_Filter)
                        Adpx_Filter.InsertCommand = cmdBuilder.GetInsertCommand
                        ' Fill runs before the delete, so existing rows load as unchanged rows.
                        ' Update then sends only the added row, leaving one saved filter row for
                        ' this category and name.
                        Adpx_Filter.Fill(FilterTable)
                        Dim newRow As DataRow
                        If Not FilterTable Is Nothing Then
                            ' Both branches add the same row, but the branch with existing rows
                            ' first deletes them in the database.
                            If FilterTable.Rows.Count > 0 Then
                                DatabaseHelper.ExecuteCommand(("DELETE FROM FilterTable WHERE [Report Category]='" & SqlText(ReportCategory) & "' AND [Report Name]='" & SqlText(ReportName) & "'"), Sqlconx_Filter, _
                                             "AddORDeleteFilterValuesfromDB")
                                newRow = FilterTable.NewRow
                                newRow("Report Category") = ReportCategory
                                newRow("Report Name") = ReportName
                                newRow("Field Name") = FieldNameComboBox.Text
                                newRow("Operator") = OperatorComboBox.Text
                                newRow("Value") = FilterTextBox.Text
                                FilterTable.Rows.Add(newRow)
                                newRow = Nothing
                                Adpx_Filter.Update(FilterTable)
                            Else
                                newRow = FilterTable.NewRow
                                newRow("Report Category") = ReportCategory
                                newRow("Report Name") = ReportName
                                newRow("Field Name") = FieldNameComboBox.Text
                                newRow("Operator") = OperatorComboBox.Text
                                newRow("Value") = FilterTextBox.Text
                                FilterTable.Rows.Add(newRow)
                                newRow = Nothing
                                Adpx_Filter.Update(FilterTable)
                            End If
                        End If
                        If Not cmdBuilder Is Nothing Then
                            cmdBuilder.Dispose()
                            cmdBuilder = Nothing
                        End If
                        If Not Adpx_Filter Is Nothing Then
                            Adpx_Filter.Dispose()
                            Adpx_Filter = Nothing
                        End If
                    Case "ClearFilterValues"
                        ' Deletes every saved filter row for this category and name.
                        DatabaseHelper.ExecuteCommand(("DELETE FROM FilterTable WHERE [Report Category]='" & SqlText(ReportCategory) & "' AND [Report Name]='" & SqlText(ReportName) & "'"), Sqlconx_Filter, "AddORDeleteFilterValuesfromDB")
                End Select
            End If
        End If
        ' The table and connection are released here for every mode.
        If Not FilterTable Is Nothing Then
            FilterTable.Dispose()
            FilterTable = Nothing
        End If
        If Not Sqlconx_Filter Is Nothing Then
            Sqlconx_Filter.Close()
            Sqlconx_Filter.Dispose()
            Sqlconx_Filter = Nothing
        End If
        Exit Sub
err_Handler:
        ErrorLog.ActiveErrorLogWriter.WriteToLog("Filter", "AddORDeleteFilterValuesfromDB()", Err().Number & vbTab & Err().Description)
        Resume Next
    End Sub
#End Region

#Region "cmbOperator_SelectedIndexChanged()"
    ''' <summary>
    ''' Triggers while selecting the operator.
    ''' </summary>
    Private Sub cmbOperator_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles OperatorComboBox.SelectedIndexChanged
        ' Null tests need no value, so the box is disabled, and cmdOK also skips the numeric and
        ' date checks for them.
        If OperatorComboBox.Text = "Is Null" Or OperatorComboBox.Text = "Is Not Null" Then
            FilterTextBox.Enabled = False
        Else
            FilterTextBox.Enabled = True
        End If
    End Sub
#End Region

End Class
