' Runs a modal dialog in which the user builds a report filter as a list of criteria lines, each
' of the form "[Field] operator value", optionally prefixed by "AND " or "OR  " and wrapped in
' parentheses, and also picks a group-by column and a last-N-days count. On load, the field and
' group-by lists come from the catalog or the date-field helper, depending on whether the report
' already exists and whether it is an audit report. Choosing a field makes DisplayOperators offer
' operators for that column's type and set ValueLabel's text, and AddCriteria later matches that
' exact label text to decide how to quote the value, so a field must be chosen before a criterion
' is added. On OK, IsValidFilterOptions checks the days value and parenthesis balance and joins
' the lines with CRLF into _filterExpression. The caller reads that and the other public fields
' once DialogResult is OK, and if Apply To was confirmed the same values are first written into
' the matching rows of the detail grid.
Imports Pelvera.Office.Application.Logging

Public Class CriteriaForm2
    ''' <summary>
    ''' Holds the criteria lines joined by CRLF. IsValidFilterOptions rebuilds it on every call and
    ''' leaves it empty when validation fails at the parenthesis check.
    ''' </summary>
    Public _filterExpression As String
    Public _resultGrid As DataGridView
    ''' <summary>
    ''' Tree view taken from the Apply To dialog. It is set only when that dialog returns OK, and
    ''' OtherSelectedTabsOptions reads its checked top-level nodes.
    ''' </summary>
    Private intab As TreeView
    ''' <summary>
    ''' Report name shown on the form and used as the lookup key for catalog and helper calls when
    ''' the report is new.
    ''' </summary>
    Dim tabname As String
    Dim strURL As String
    Dim sitename As String
    ''' <summary>
    ''' A non-empty value makes Load refill the criteria list from it.
    ''' </summary>
    Dim strSavedFilter As String = ""
    ''' <summary>
    ''' Set only after the Apply To dialog returns OK. It controls whether OK copies the filter into
    ''' other grid rows.
    ''' </summary>
    Dim ApplytoClicked As Boolean = False
    Public _hasGroupByFields As Boolean = False
    Public _selectedGroupBy As String
    Public _daysSpecified As Boolean = False
    Public _days As Integer = 0 'Holds the Days searched for in Last N Days Field.
    ''' <summary>
    ''' Set by DisplayFieldsToBeFiltered and Load when the report is an audit report, and never
    ''' cleared. DisplayOperators then treats only "Total Hits" as numeric and every other field as
    ''' text.
    ''' </summary>
    Dim isAuditReport As Boolean

    ''' <summary>
    ''' Module name written with each error log entry from this form.
    ''' </summary>
    Private Const ModuleName As String = "PRCriteria"

    ''' <summary>
    ''' The parameters cross over: varName goes to tabname and varTabName goes to strURL. The grid
    ''' is kept as passed, and Load reads its CurrentRow's "Days" and "GroupBy" cells, so that row
    ''' must exist whenever those paths run.
    ''' </summary>
    Public Sub New(ByVal strSiteName As String, ByVal varName As String, ByVal varTabName As String, ByVal arrGrid As DataGridView, ByVal strSavedFilterString As String)
        Call InitializeComponent()

        tabname = varName
        sitename = strSiteName
        strURL = varTabName
        ' Trimming makes a saved filter of only whitespace count as empty, so Load skips it.
        strSavedFilter = Trim(strSavedFilterString)
        _resultGrid = arrGrid 'Initialize values sent by the caller


    End Sub

    ''' <summary>
    ''' The order matters. Initializeform runs while CriteriaList is still empty, so Clear and OR
    ''' start disabled. Filling the fields selects index 0, which fills the operators. The saved
    ''' filter is loaded last and turns those buttons back on.
    ''' </summary>
    Private Sub CriteriaForm2_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim bGroupBy As Boolean = False
        Dim sGroupByFields As String

        ReportNameLabel.Text = tabname
        Me.UrlTextBox.Text = strURL

        Call Initializeform()
        Call DisplayFieldsToBeFiltered()

        ' Audit reports get their group-by list from the audit fields of the current report path
        ' in both branches. New reports ask the helper by report name. Existing reports reuse the
        ' selected-fields text with CRLF turned into "|", so LoadGroupByFields can split it on the
        ' same separator.
        If DatabaseManager.IsExistingReport = False Then
            If AppCore.DateFieldHelper.IsAuditReport(ReportManager.CurrentReport.ReportPath) Then
                isAuditReport = True
                sGroupByFields = AppCore.DateFieldHelper.GetAuditFields(ReportManager.CurrentReport.ReportPath)
            Else
                sGroupByFields = AppCore.DateFieldHelper.GetGroupByFields(tabname, True)
            End If
        Else
            If AppCore.DateFieldHelper.IsAuditReport(ReportManager.CurrentReport.ReportPath) Then
                isAuditReport = True
                sGroupByFields = AppCore.DateFieldHelper.GetAuditFields(ReportManager.CurrentReport.ReportPath)
            Else
                sGroupByFields = DatabaseManager.SelectedFieldsText.Replace(vbCrLf, "|")
            End If
        End If

        ' An empty list leaves OtherOptionsPanel as it was and _hasGroupByFields False.
        If (sGroupByFields.Length > 0) Then
            Call LoadGroupByFields(sGroupByFields)
            Me.OtherOptionsPanel.Visible = True
            _hasGroupByFields = True
        End If

        ' Despite its name, bGroupBy here holds whether the report has a last-N-days filter. New
        ' reports are looked up by name and existing ones by report path.
        If DatabaseManager.IsExistingReport = False Then
            bGroupBy = AppCore.DateFieldHelper.HasDaysFilter(tabname)
        Else
            bGroupBy = AppCore.DateFieldHelper.HasDaysFilter(ReportManager.CurrentReport.ReportPath)
        End If

        If bGroupBy Then
            ' Making the panel visible also turns on the days checks in IsValidFilterOptions.
            Me.LastNDaysPanel.Visible = True
            _daysSpecified = True
            Me.DaysTextBox.Text = Me._resultGrid.CurrentRow.Cells("Days").Value.ToString
        Else
            ' With no days filter the text is "0", so OK stores 0 in _days.
            Me.DaysTextBox.Text = "0"
        End If

        ' The saved filter uses the same CRLF-separated format that IsValidFilterOptions produces,
        ' so a filter round-trips through the list. Selecting the last item raises
        ' SelectedIndexChanged, which enables the grouping and delete buttons.
        If Not strSavedFilter = "" Then
            Call DisplayFilterCriteria(strSavedFilter)
            Me.AndButton.Text = "'&AND' to Filter"
            OrButton.Enabled = True
            Me.ClearButton.Enabled = True
            Me.OkButton.Enabled = True
            Me.CriteriaList.SelectedIndex = CriteriaList.Items.Count - 1
        End If

    End Sub

    ''' <summary>
    ''' Setting DialogResult closes the modal form only when validation passes; otherwise a message
    ''' has been shown and the form stays open. _selectedGroupBy and _days are set before
    ''' OtherSelectedTabsOptions because it copies those fields.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OkButton.Click

        If IsValidFilterOptions() Then
            'group by option changes
            _selectedGroupBy = Me.GroupByCombo.Text
            ' An implicit string-to-Integer conversion. The digits-only key filter and
            ' IsValidNoOfDays keep the text numeric when the days panel is visible, and Load sets
            ' it to "0" otherwise.
            _days = Me.DaysTextBox.Text
            If ApplytoClicked = True Then
                OtherSelectedTabsOptions() 'calling other ApplyTo options
            End If
            Me.DialogResult = DialogResult.OK


        End If
    End Sub

    Private Sub cmbField_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles FieldCombo.SelectedIndexChanged
        Call DisplayOperators()
    End Sub

    ''' <summary>
    ''' The buttons are enabled only when an item is selected. Only the Delete and Clear handlers
    ''' disable them again.
    ''' </summary>
    Private Sub lstCriteria_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CriteriaList.SelectedIndexChanged
        If (Me.CriteriaList.SelectedIndex >= 0) Then
            Me.OpenDeleteButton.Enabled = True
            Me.CloseDeleteButton.Enabled = True
            Me.OpenGroupButton.Enabled = True
            Me.CloseGroupButton.Enabled = True
            Me.DeleteButton.Enabled = True
            Me.ClearButton.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' The current filter must be valid before the Apply To dialog is offered. The tree view
    ''' reference is kept for OtherSelectedTabsOptions, which runs on OK.
    ''' </summary>
    Private Sub cmdApplyTo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ApplyToButton.Click
        Dim objSelectTab As New ApplyToUrlsDialog("Criteria", strURL)

        Using objSelectTab
            'Check for the valid Data
            If IsValidFilterOptions() Then


                objSelectTab.ShowDialog()
                If objSelectTab.DialogResult = DialogResult.OK Then
                    intab = objSelectTab.UrlTreeView

                    ApplytoClicked = True
                End If
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Any non-digit key except control keys such as Backspace is dropped. Text can still reach the
    ''' box by other means, so IsValidNoOfDays parses it again on OK.
    ''' </summary>
    Private Sub txt_N_Days_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DaysTextBox.KeyPress
        If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
        End If
    End Sub

#Region " Methods "
    ''' <summary>
    ''' Disables the grouping and delete buttons until a list item is selected.
    ''' </summary>
    Private Sub Initializeform()
        Me.ActiveControl = Me.FieldCombo 'Sets focus on the combo box in the controls.
        Me.CloseGroupButton.Enabled = False
        Me.DeleteButton.Enabled = False

        Me.OpenGroupButton.Enabled = False
        Me.CloseDeleteButton.Enabled = False
        Me.OpenDeleteButton.Enabled = False

        ' The colon joins two statements, and both belong to the single-line If.
        If (Me.CriteriaList.Items.Count = 0) Then Me.ClearButton.Enabled = False : Me.OrButton.Enabled = False
        If (Me.CriteriaList.Items.Count > 0) Then
            Me.CriteriaList.SelectedIndex = 0 'Selects the first entry in the list.
            Me.AndButton.Text = "'&AND' to Filter"
            Me.OrButton.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Fills the group-by combo from a "|"-separated list. A new report preselects the value in the
    ''' grid's current "GroupBy" cell, and an existing report takes the first entry. Any exception,
    ''' for example from a missing current row, is logged and Load continues.
    ''' </summary>
    Private Sub LoadGroupByFields(ByVal GroupBys As String)
        Dim intCol As Integer
        Dim arrFields() As String

        Try
            If GroupBys <> "" Then
                ' Split on a non-empty string returns at least one element, so "A|B" gives the two
                ' items "A" and "B".
                arrFields = Split(GroupBys, "|")

                If Not (arrFields Is Nothing) Then
                    For intCol = 0 To UBound(arrFields)
                        Me.GroupByCombo.Items.Add(arrFields(intCol).ToString) 'Fills up the combo box with the fields.
                    Next
                End If
            End If
            If Not DatabaseManager.IsExistingReport Then
                'Init the selected item to the group by Column.
                Me.GroupByCombo.SelectedItem = Me._resultGrid.CurrentRow.Cells("GroupBy").Value.ToString
            Else
                Me.GroupByCombo.SelectedIndex = 0
            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ModuleName, "LoadGroupByFields()", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' With On Error Resume Next, a failing step is skipped rather than raised. For example,
    ''' selecting index 0 in an empty combo does not stop the cursor being reset.
    ''' </summary>
    Private Sub DisplayFieldsToBeFiltered()
        On Error Resume Next
        Dim intCol As Integer
        Dim strfield As String
        Dim arrFields() As String

        Me.Cursor = Cursors.WaitCursor
        ' New reports are looked up by report name and existing ones by the current report path.
        ' Audit reports take their fields from the helper, and the rest come from the catalog.
        If DatabaseManager.IsExistingReport = False Then
            If AppCore.DateFieldHelper.IsAuditReport(tabname) Then
                isAuditReport = True
                strfield = AppCore.DateFieldHelper.GetAuditFields(tabname)
            Else
                strfield = AppCore.ReportCatalog.GetReportFields(sitename, tabname, True)
            End If
        Else
            If AppCore.DateFieldHelper.IsAuditReport(ReportManager.CurrentReport.ReportPath) Then
                isAuditReport = True
                strfield = AppCore.DateFieldHelper.GetAuditFields(ReportManager.CurrentReport.ReportPath)
            Else
                strfield = AppCore.ReportCatalog.GetReportFields(sitename, ReportManager.CurrentReport.ReportPath, True)
            End If
        End If
        If Not strfield = "" Then
            arrFields = Split(strfield, "|")
            If Not (arrFields Is Nothing) Then
                For intCol = 0 To UBound(arrFields)
                    Me.FieldCombo.Items.Add(arrFields(intCol)) 'Fills up the combo box with the fields.
                Next
            End If
        End If
        ' Selecting the first field raises SelectedIndexChanged, which runs DisplayOperators, so
        ' the operator list and ValueLabel are set as soon as the form loads.
        Me.FieldCombo.SelectedIndex = 0
        Me.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Works out a .NET type name for the chosen field, fills the operator list for it, and sets
    ''' ValueLabel. AddCriteria depends on that label text.
    ''' </summary>
    Private Sub DisplayOperators()

        Dim strFieldType As String
        Me.OperatorCombo.Items.Clear()

        If Not DatabaseManager.IsExistingReport Then
            If isAuditReport Then
                If FieldCombo.Text = "Total Hits" Then
                    strFieldType = "System.Int32"
                Else
                    strFieldType = "System.String"
                End If
            Else
                strFieldType = AppCore.ReportCatalog.GetColumnType(sitename, CStr(AppCore.ReportCatalog.GetTableName(sitename, tabname)), Me.FieldCombo.Text)
                ' For these three named reports, a System.Object column is treated as DateTime, so
                ' the comparison operators and date/time labels are offered.
                If (tabname = "List Visits") Or (tabname = "Alerts") Or (tabname = "Site User Logon") Then
                    If strFieldType = "System.Object" Then
                        strFieldType = "System.DateTime"
                    End If
                End If
            End If
        Else
            If isAuditReport Then
                If FieldCombo.Text = "Total Hits" Then
                    strFieldType = "System.Int32"
                Else
                    strFieldType = "System.String"
                End If
            Else
                strFieldType = AppCore.ReportCatalog.GetColumnType(sitename, CStr(AppCore.ReportCatalog.GetTableName(sitename, ReportManager.CurrentReport.ReportPath)), Me.FieldCombo.Text)
                If (ReportManager.CurrentReport.ReportPath = "List Visits") Or (ReportManager.CurrentReport.ReportPath = "Alerts") Or (ReportManager.CurrentReport.ReportPath = "Site User Logon") Then
                    If strFieldType = "System.Object" Then
                        strFieldType = "System.DateTime"
                    End If
                End If
            End If
        End If

        'Initialize the values in the combo box.
        If (strFieldType = "System.Int32") Or (strFieldType = "System.Double") Or (strFieldType = "System.DateTime") Then
            ' Integer, double and date types get comparison operators. Every other type name,
            ' including ones not handled below, gets the text operators.
            With Me.OperatorCombo
                .Items.Add("=")
                .Items.Add("<>")
                .Items.Add(">")
                .Items.Add(">=")
                .Items.Add("<")
                .Items.Add("<=")
                .Items.Add("Is Null")
                .Items.Add("Is Not Null")
            End With
        Else
            With Me.OperatorCombo
                .Items.Add("=")
                .Items.Add("<>")
                .Items.Add("Starts With")
                .Items.Add("Does Not Start With")
                .Items.Add("Ends With")
                .Items.Add("Does Not End With")
                .Items.Add("Contains")
                .Items.Add("Does Not Contain")
                .Items.Add("Is Null")
                .Items.Add("Is Not Null")
            End With
        End If

        ' Selecting "=" raises cmbOperator_SelectedIndexChanged, which re-enables the value box.
        Me.OperatorCombo.SelectedIndex = 0

        ' For a type name not listed here, ValueLabel keeps its previous text, and AddCriteria
        ' then formats the value for whichever type that text names.
        Select Case strFieldType
            Case "System.String"
                Me.ValueLabel.Text = "Value (String Format)"
                Me.ValueLabel.Refresh()

            Case "System.Int32", "System.Double"
                Me.ValueLabel.Text = "Value (Number Format)"
                Me.ValueLabel.Refresh()

            Case "System.DateTime"
                ' For example, "Visited Date" on "List Visits" gives "Value (MM/DD/YY)", which
                ' AddCriteria renders as a quoted date-only string. A DateTime field on these
                ' reports that is not named here leaves the label unchanged.
                If tabname = "List Visits" Or tabname = "Alerts" Or tabname = "Site User Logon" Then
                    If Me.FieldCombo.Text = "Visited Date" Or Me.FieldCombo.Text = "Logon Date" Then
                        Me.ValueLabel.Text = "Value (MM/DD/YY)"
                    ElseIf Me.FieldCombo.Text = "Visited Time" Or Me.FieldCombo.Text = "Logon Time" Then
                        Me.ValueLabel.Text = "Value (hh:mm:ss AM)"
                    ElseIf Me.FieldCombo.Text = "Alert Time" Then
                        Me.ValueLabel.Text = "Value (hh:mm AM)"
                    End If
                Else
                    Me.ValueLabel.Text = "Value (MM/DD/YY hh:mm:ss)"
                End If
                Me.ValueLabel.Refresh()
        End Select


    End Sub

    ''' <summary>
    ''' Each CRLF-separated line becomes one list item, so a trailing CRLF adds an empty last item.
    ''' </summary>
    Private Sub DisplayFilterCriteria(ByVal strFilter As String)
        Dim strCriteria() As String
        Dim intCol As Integer

        If Not strFilter = "" Then
            strCriteria = Split(strFilter, vbCrLf)
            If Not (strCriteria Is Nothing) Then
                For intCol = 0 To UBound(strCriteria)
                    Me.CriteriaList.Items.Add(strCriteria(intCol).ToString)
                Next
            End If

        End If
    End Sub

    ''' <summary>
    ''' Builds one criterion line from the field, operator, value and ValueLabel text, adds it to
    ''' CriteriaList and selects it.
    ''' </summary>
    Private Sub AddCriteria(ByVal strOperator As String)
        Dim strCriteriaItem As String = ""
        Me.AndButton.Text = "'&AND' to Filter"

        If Not (strOperator = "") Then
            ' Padding "OR" to "OR  " gives both connectors four characters. That matches the "AND
            ' " and "OR  " prefixes tested elsewhere and puts "[" at position 5 when no
            ' parentheses follow.
            strOperator = strOperator.PadRight(4, " ")
        End If

        If Not (Me.OperatorCombo.Text = "Is Null") And Not (Me.OperatorCombo.Text = "Is Not Null") Then
            If (Me.ValueLabel.Text = "Value (String Format)") Then
                ' For example, OR with field Title, operator Contains and value abc gives "OR
                ' [Title] Contains 'abc'".
                strCriteriaItem = strOperator + "[" + Me.FieldCombo.Text + "] " + Me.OperatorCombo.Text + " '" + Me.FilterValueTextBox.Text + "'"
            ElseIf (Me.ValueLabel.Text = "Value (Number Format)") Then
                ' Numbers are not quoted and no space follows the operator, so ">=" with 5 gives
                ' "[Count] >=5".
                strCriteriaItem = strOperator + "[" + Me.FieldCombo.Text + "] " + Me.OperatorCombo.Text + Me.FilterValueTextBox.Text
            ElseIf (Me.ValueLabel.Text = "Value (MM/DD/YY hh:mm:ss)") Then
                ' InStr returns a position, so any non-zero result counts as True. A value with no
                ' space is taken as date-only and gets " 12:00:00 AM" appended inside the #
                ' delimiters.
                If InStr(Me.FilterValueTextBox.Text, " ") Then
                    strCriteriaItem = strOperator + "[" + Me.FieldCombo.Text + "] " + Me.OperatorCombo.Text + " #" + Me.FilterValueTextBox.Text + "#"
                Else
                    strCriteriaItem = strOperator + "[" + Me.FieldCombo.Text + "] " + Me.OperatorCombo.Text + " #" + Me.FilterValueTextBox.Text + " 12:00:00 AM#"
                End If
            ElseIf (Me.ValueLabel.Text = "Value (MM/DD/YY)") Then
                ' CDate parses in the current culture and throws on bad text. Both button paths
                ' run IsValidData first.
                strCriteriaItem = strOperator + "[" + Me.FieldCombo.Text + "] " + Me.OperatorCombo.Text + " '" + CStr(CDate(Me.FilterValueTextBox.Text).Date) + "'"
            ElseIf Me.ValueLabel.Text = "Value (hh:mm:ss AM)" Then
                strCriteriaItem = strOperator + "[" + Me.FieldCombo.Text + "] " + Me.OperatorCombo.Text + " '" + CDate(Me.FilterValueTextBox.Text).ToLongTimeString + "'"
            ElseIf Me.ValueLabel.Text = "Value (hh:mm AM)" Then
                strCriteriaItem = strOperator + "[" + Me.FieldCombo.Text + "] " + Me.OperatorCombo.Text + " '" + CDate(Me.FilterValueTextBox.Text).ToShortTimeString + "'"
            End If
        Else
            ' Null tests carry no value, for example "AND [Title] Is Null".
            strCriteriaItem = strOperator + "[" + Me.FieldCombo.Text + "] " + Me.OperatorCombo.Text
        End If

        Me.CriteriaList.Items.Add(strCriteriaItem)  'The criteria item is added to this list box which is incrementally built. 
        Me.OrButton.Enabled = True
        Me.ClearButton.Enabled = True
        ' Selecting the new last item raises SelectedIndexChanged, which enables the grouping and
        ' delete buttons.
        Me.CriteriaList.SelectedIndex = Me.CriteriaList.Items.Count - 1
    End Sub

    ''' <summary>
    ''' Returns a parenthesis count rather than a Boolean. For "(" it counts the characters before
    ''' "[" after the connector. For ")" it counts the closing parentheses at the end of the item.
    ''' </summary>
    Private Function IsItemContainsParanthesis(ByVal filterItem As String, ByVal parenthesis As String) As Integer
        'This function operator on two entities.

        Dim index As Integer 'This variable holds the index of the ")".
        Dim lengthCount As Integer 'This variable holds the length that is not counted as parentheses.

        If parenthesis = "(" Then
            'This condition operates on the if the searched string is a '('.

            'Check if the string is an AND or an OR operator.
            If (filterItem.StartsWith("AND ") Or filterItem.StartsWith("OR  ")) Then
                ' A connector takes four characters, and InStr is 1-based, so five positions come
                ' before "[" when no parentheses are present.
                lengthCount = 5
            Else : lengthCount = 1
            End If
            ' For example, in "AND ((" followed by "[X] = 1", "[" is at position 7 and the result
            ' is 7 - 5 = 2. In "([X] =1" it is 2 - 1 = 1. An item without "[" gives a negative
            ' count.
            Return InStr(filterItem, "[") - lengthCount

        Else
            'This condition operates on the if the searched string id a ').
            If Not (filterItem.EndsWith(")")) Then Return 0

            index = Len(filterItem)
            lengthCount = Len(filterItem.TrimEnd(")"c))
            ' For "[A] =1))", the length is 8 and the trimmed length is 6, so the count is 2.
            Return index - lengthCount
        End If
    End Function

    ''' <summary>
    ''' Checks the days field only when its panel is visible, then checks that opening and closing
    ''' parentheses balance across all items, then builds _filterExpression. It shows a message and
    ''' returns False on the first failure.
    ''' </summary>
    Private Function IsValidFilterOptions() As Boolean

        Dim Count As Integer
        Dim OpenParatCount As Integer
        Dim CloseParatCount As Integer
        Dim blnResult As Boolean = False

        If Me.LastNDaysPanel.Visible Then
            ' Or evaluates both sides. Empty text fails IsValidNoOfDays anyway, and zero is
            ' rejected as well.
            If (Me.DaysTextBox.Visible = True AndAlso Me.DaysTextBox.Text.Length = 0) _
                Or Not IsValidNoOfDays(Me.DaysTextBox.Text) Then
                MessageBox.Show("Enter a valid Number in 'days' field", AppCore.AppEnvironment.AppInfo.Caption, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return False
            End If
            ' Comparing the text with a number converts it to a number. Reports whose name
            ' contains "Audit" allow up to 90 days; others allow up to 30 unless the helper
            ' reports a subsites summary, in which case there is no upper bound here.
            If Me.tabname.Contains("Audit") Then
                If Me.DaysTextBox.Text > 90 Then
                    MessageBox.Show("Value should be less than or equal to 90 in 'days' field.", AppCore.AppEnvironment.AppInfo.Caption, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Return False
                End If
            Else
                Dim intMaximumlevelToBeDisplayedBeforeDrillingDown As Integer = 30
                If Not AppCore.DateFieldHelper.HasSubSitesSummary(tabname) Then
                    If Me.DaysTextBox.Text > intMaximumlevelToBeDisplayedBeforeDrillingDown Then
                        MessageBox.Show("Value should be less than or equal to " & intMaximumlevelToBeDisplayedBeforeDrillingDown & " in 'days' field.", AppCore.AppEnvironment.AppInfo.Caption, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Return False
                    End If
                End If
            End If
        End If

        Me.Cursor = Cursors.WaitCursor
        OpenParatCount = 0
        CloseParatCount = 0

        _filterExpression = ""

        ' The counts are running totals. The loop stops as soon as closing parentheses outnumber
        ' opening ones, such as a ")" before any "(", and the totals are then unequal, so the
        ' mismatch message follows.
        For Count = 0 To (Me.CriteriaList.Items.Count - 1)
            OpenParatCount = OpenParatCount + Me.IsItemContainsParanthesis(CType(CriteriaList.Items.Item(Count), String), "(")  'returns the no of characters after "(".
            CloseParatCount = CloseParatCount + Me.IsItemContainsParanthesis(CType(CriteriaList.Items.Item(Count), String), ")")

            If (CloseParatCount) > (OpenParatCount) Then Exit For
        Next

        If Not ((OpenParatCount) = (CloseParatCount)) Then
            MessageBox.Show("Paranthesis Mismatch", AppCore.AppEnvironment.AppInfo.Caption, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Me.Cursor = Cursors.Default
            Return False
        Else
            blnResult = True
        End If
        ' Lines are joined with CRLF, the format Load splits again through DisplayFilterCriteria.
        For Count = 0 To (Me.CriteriaList.Items.Count - 1)
            _filterExpression = IIf(_filterExpression = "", Me.CriteriaList.Items.Item(Count), _filterExpression & vbCrLf & Me.CriteriaList.Items.Item(Count))
        Next
        Me.Cursor = Cursors.Default
        Return blnResult
    End Function

    ''' <summary>
    ''' Returns True only for text that converts to a non-zero Integer: "7" passes, while "0", ""
    ''' and text that overflows Integer fail.
    ''' </summary>
    Private Function IsValidNoOfDays(ByVal sNoOfDays As String) As Boolean

        Dim intNoOfDays As Integer
        Dim blnRes As Boolean = False
        Try
            intNoOfDays = CType(sNoOfDays, Integer)
            If intNoOfDays <> 0 Then blnRes = True 'If Valid Number
        Catch ex As Exception
            blnRes = False
        End Try
        Return blnRes
    End Function

    ''' <summary>
    ''' For each checked top-level node, finds the detail grid rows whose column 1 text matches the
    ''' node. It writes the filter into column 5 and the group-by and days values into their named
    ''' columns. The loop bound comes from _resultGrid's row count.
    ''' </summary>
    Private Sub OtherSelectedTabsOptions()
        Dim i As Integer
        Dim objNode As TreeNode

        For Each objNode In intab.Nodes

            If objNode.Checked = True Then
                For i = 0 To _resultGrid.RowCount - 1
                    If objNode.Text = ReportManager.DetailGrid(1, i).Value Then
                        ReportManager.DetailGrid(5, i).Value = Me._filterExpression
                        ReportManager.DetailGrid("GroupBy", i).Value = _selectedGroupBy
                        ReportManager.DetailGrid("Days", i).Value = Me._days
                    End If
                Next
            End If
        Next

    End Sub

    ''' <summary>
    ''' Handles both AND and OR. The sender tells AddCriteriaForButton which connector to use, and
    ''' the value box is cleared only after a successful add.
    ''' </summary>
    Private Sub cmdAND_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AndButton.Click, OrButton.Click
        If IsValidData() Then
            AddCriteriaForButton(sender)
            FilterValueTextBox.Text = ""
            Me.OkButton.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Puts "(" right after the connector, or at the start when there is none. "OR  " is checked
    ''' before "AND ", and Replace acts on every occurrence of that text in the item.
    ''' </summary>
    Private Sub cmdOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OpenGroupButton.Click
        Dim strData As String
        If InStr(Me.CriteriaList.SelectedItem, "OR  ") > 0 Then
            strData = Replace(Me.CriteriaList.SelectedItem, "OR  ", "OR  (")
        ElseIf InStr(Me.CriteriaList.SelectedItem, "AND ") > 0 Then
            strData = Replace(Me.CriteriaList.SelectedItem, "AND ", "AND (")
        Else
            strData = "(" & Me.CriteriaList.SelectedItem
        End If

        ' Assigning through Items.Item replaces the item's text in place.
        Me.CriteriaList.Items.Item(Me.CriteriaList.SelectedIndex) = strData
    End Sub

    Private Sub cmdCls_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CloseGroupButton.Click
        ' Appends one ")". Repeated clicks stack parentheses, and IsItemContainsParanthesis counts
        ' them all.
        Me.CriteriaList.Items.Item(Me.CriteriaList.SelectedIndex) = Me.CriteriaList.SelectedItem & ")"
    End Sub

    ''' <summary>
    ''' Removes one "(" placed by the open-group button.
    ''' </summary>
    Private Sub cmdOpenDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OpenDeleteButton.Click
        Dim strData As String

        If InStr(CType(Me.CriteriaList.SelectedItem, String), "(") = 0 Then Exit Sub
        If (Me.CriteriaList.SelectedItem.ToString.StartsWith("OR  ") Or Me.CriteriaList.SelectedItem.ToString.StartsWith("AND ")) Then
            ' Mid is 1-based, so character 5 is the first one after a four-character connector.
            If Not Mid(Me.CriteriaList.SelectedItem, 5, 1) = "(" Then Exit Sub

            strData = Mid(Me.CriteriaList.SelectedItem, 1, 4)
            ' For example, "AND ([X] =1" becomes "AND " plus "[X] =1".
            strData = strData + Mid(Me.CriteriaList.SelectedItem, 6)
        Else : strData = Mid(Me.CriteriaList.SelectedItem, 2)
        End If

        Me.CriteriaList.Items.Item(Me.CriteriaList.SelectedIndex) = strData

    End Sub

    Private Sub cmdclsDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CloseDeleteButton.Click
        If Not Me.CriteriaList.SelectedItem.ToString.EndsWith(")") Then Exit Sub

        ' Drops the last character, which the check above guarantees is ")".
        Me.CriteriaList.Items.Item(Me.CriteriaList.SelectedIndex) = Mid(Me.CriteriaList.SelectedItem, 1, Len(Me.CriteriaList.SelectedItem) - 1)
    End Sub

    ''' <summary>
    ''' When the list empties, it resets the buttons to their starting state. Otherwise it selects
    ''' the previous item and strips any connector from the new first item, so the filter never
    ''' begins with AND or OR.
    ''' </summary>
    Private Sub cmdDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteButton.Click
        Dim intIndex As Integer

        intIndex = Me.CriteriaList.SelectedIndex
        Me.CriteriaList.Items.RemoveAt(Me.CriteriaList.SelectedIndex)
        If Me.CriteriaList.Items.Count = 0 Then
            Me.AndButton.Text = "&Add to Filter"
            Me.OrButton.Enabled = False
            Me.OpenGroupButton.Enabled = False
            Me.CloseGroupButton.Enabled = False
            Me.OpenDeleteButton.Enabled = False
            Me.CloseDeleteButton.Enabled = False
            Me.DeleteButton.Enabled = False
            Me.ClearButton.Enabled = False
            Me.ActiveControl = Me.FieldCombo
            Exit Sub
        Else
            ' Deleting item 0 keeps the selection at 0; deleting item 3 selects item 2.
            Me.CriteriaList.SelectedIndex = IIf(intIndex = 0, 0, intIndex - 1)

            ' For example, after deleting "[A] =1" from a list followed by "AND [B] =2", the first
            ' item becomes "[B] =2".
            If (InStr(Me.CriteriaList.Items.Item(0), "AND ") <= 0) And (InStr(Me.CriteriaList.Items.Item(0), "OR  ") <= 0) Then Exit Sub

            If InStr(Me.CriteriaList.Items.Item(0), "AND ") > 0 Then
                Me.CriteriaList.Items.Item(0) = Replace(Me.CriteriaList.Items.Item(0), "AND ", "")
            End If

            If InStr(Me.CriteriaList.Items.Item(0), "OR  ") > 0 Then
                Me.CriteriaList.Items.Item(0) = Replace(Me.CriteriaList.Items.Item(0), "OR  ", "")
            End If

        End If
    End Sub

    ''' <summary>
    ''' Same reset as deleting the last item. OK stays enabled, so an empty filter can still be
    ''' confirmed and _filterExpression becomes empty.
    ''' </summary>
    Private Sub cmdClr_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ClearButton.Click
        Me.CriteriaList.Items.Clear()
        Me.AndButton.Text = "&Add to Filter"
        Me.OrButton.Enabled = False
        Me.OpenGroupButton.Enabled = False
        Me.CloseGroupButton.Enabled = False
        Me.OpenDeleteButton.Enabled = False
        Me.CloseDeleteButton.Enabled = False
        Me.DeleteButton.Enabled = False
        Me.ClearButton.Enabled = False
        Me.ActiveControl = Me.FieldCombo
    End Sub

    Private Sub txtFilterValue_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles FilterValueTextBox.KeyDown
        ' Enter adds the criterion as AND after the same validation as the button, but leaves the
        ' value text in place.
        If (e.KeyValue = Keys.Enter) AndAlso IsValidData() Then AddCriteriaForButton(Me.AndButton)
    End Sub

    Private Sub AddCriteriaForButton(ByVal button As Object)
        ' The AND button adds no connector to the first item; OR always adds "OR". The OR button
        ' is enabled only once the list has items.
        AddCriteria(IIf(button Is Me.AndButton, IIf(Me.CriteriaList.Items.Count > 0, "AND", ""), "OR"))
        Me.OkButton.Enabled = True
    End Sub

    Private Sub cmbOperator_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles OperatorCombo.SelectedIndexChanged
        ' Null tests take no value, so the box is disabled, and AddCriteria leaves the value out.
        If (Me.OperatorCombo.Text = "Is Null") Or (Me.OperatorCombo.Text = "Is Not Null") Then
            Me.FilterValueTextBox.Enabled = False
        Else
            Me.FilterValueTextBox.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Checks the typed value against the field's catalog column type and returns True only when no
    ''' branch exits early. This lookup does not apply the audit or named-report mappings used by
    ''' DisplayOperators.
    ''' </summary>
    Private Function IsValidData() As Boolean
        Dim strFilterValue As String = ""
        Dim strFieldType As String

        If Not DatabaseManager.IsExistingReport Then
            strFieldType = AppCore.ReportCatalog.GetColumnType(sitename, CStr(AppCore.ReportCatalog.GetTableName(sitename, tabname)), Me.FieldCombo.Text)
        Else
            strFieldType = AppCore.ReportCatalog.GetColumnType(sitename, CStr(AppCore.ReportCatalog.GetTableName(sitename, ReportManager.CurrentReport.ReportPath)), Me.FieldCombo.Text)
        End If

        Select Case strFieldType
            'String Validation
            Case "System.String"
                ' With "=" or "<>" an empty value is accepted. The other text operators need a
                ' non-blank value.
                If Me.OperatorCombo.Text <> "<>" And Me.OperatorCombo.Text <> "=" And Me.OperatorCombo.Text <> "Is Null" And Me.OperatorCombo.Text <> "Is Not Null" And (Trim(Me.FilterValueTextBox.Text) = "") Then
                    MsgBox("Please enter the value to filter the report data.", MsgBoxStyle.Exclamation, DatabaseManager.ApplicationTitle)
                    Exit Function
                Else : strFilterValue = Me.FilterValueTextBox.Text
                End If

            Case "System.Int32", "System.Double"
                If Me.OperatorCombo.Text = "Is Null" Or Me.OperatorCombo.Text = "Is Not Null" Then
                    strFilterValue = Me.FilterValueTextBox.Text
                ElseIf Not IsNumeric(Me.FilterValueTextBox.Text) Then
                    MsgBox("Invalid Number.", MsgBoxStyle.Exclamation, DatabaseManager.ApplicationTitle)
                    Exit Function
                Else : strFilterValue = Me.FilterValueTextBox.Text
                End If

            ' Date columns accept any text that IsDate parses.
            Case "System.DateTime"
                If Me.OperatorCombo.Text = "Is Null" Or Me.OperatorCombo.Text = "Is Not Null" Then
                    strFilterValue = Me.FilterValueTextBox.Text
                ElseIf IsDate(Me.FilterValueTextBox.Text) Then
                    Dim Result As String()
                    Dim blnres As Boolean

                    Result = Split(Me.FilterValueTextBox.Text, " ")

                    If (UBound(Result)) < 1 Then
                        blnres = False
                        Select Case Me.OperatorCombo.Text
                            Case "="
                                strFilterValue = Me.FilterValueTextBox.Text
                            Case "<>"
                                strFilterValue = Me.FilterValueTextBox.Text
                            Case ">"
                                strFilterValue = Me.FilterValueTextBox.Text + " " + "11:59:59PM"
                            Case ">="
                                strFilterValue = Me.FilterValueTextBox.Text + " " + "12:00:00AM"
                            Case "<"
                                strFilterValue = Me.FilterValueTextBox.Text + " " + "12:00:00AM"
                            Case "<="
                                strFilterValue = Me.FilterValueTextBox.Text + " " + "11:59:59PM"
                        End Select
                    Else : blnres = True : strFilterValue = Me.FilterValueTextBox.Text
                    End If
                Else
                    MsgBox("Invalid Date and Time.", MsgBoxStyle.Exclamation, DatabaseManager.ApplicationTitle)
                    Exit Function
                End If

            Case "System.Object"
                If Me.OperatorCombo.Text = "Is Null" Or Me.OperatorCombo.Text = "Is Not Null" Then
                    strFilterValue = Me.FilterValueTextBox.Text
                Else
                    ' CDate("12:00:00 AM") has the minimum date as its date part, and so does a
                    ' parsed time-only string. A date field is therefore rejected when only a time
                    ' was typed.
                    If Me.FieldCombo.Text = "Visited Date" Or Me.FieldCombo.Text = "Logon Date" Then
                        If IsDate(Me.FilterValueTextBox.Text) Then
                            If Date.Compare(CDate(Me.FilterValueTextBox.Text).Date, CDate("12:00:00 AM")) = 0 Then
                                MsgBox("Invalid Date.", MsgBoxStyle.Exclamation, DatabaseManager.ApplicationTitle)
                                Exit Function
                            Else
                                strFilterValue = CDate(Me.FilterValueTextBox.Text).Date
                            End If
                        Else : MsgBox("Invalid Date.", MsgBoxStyle.Exclamation, DatabaseManager.ApplicationTitle)
                            Exit Function
                        End If
                    ElseIf (Me.FieldCombo.Text = "Visited Time") Or (Me.FieldCombo.Text = "Alert Time") Or (Me.FieldCombo.Text = "Logon Time") Then
                        If IsDate(Me.FilterValueTextBox.Text) Then
                            ' Time fields apply the reverse rule: text that includes a date has a
                            ' different date part and is rejected.
                            If Not Date.Compare(CDate(Me.FilterValueTextBox.Text).Date, CDate("12:00:00 AM")) = 0 Then
                                MsgBox("Invalid Time.", MsgBoxStyle.Exclamation, DatabaseManager.ApplicationTitle)
                                Exit Function
                            Else
                                strFilterValue = Me.FilterValueTextBox.Text
                            End If

                        Else
                            MsgBox("Invalid Time.", MsgBoxStyle.Exclamation, DatabaseManager.ApplicationTitle)
                            Exit Function
                        End If
                    End If

                End If
        End Select

        ' Also reached for type names the Select Case does not list and for System.Object fields
        ' not named above, which pass without checks.
        IsValidData = True
        Exit Function

        ErrorLog.ActiveErrorLogWriter.WriteToLog(ModuleName, "IsValidData()", CStr(Err.Number) & vbTab & Err.Description)
        Resume Next
    End Function

#End Region

End Class
