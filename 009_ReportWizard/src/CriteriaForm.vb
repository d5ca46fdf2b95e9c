' Runs a Windows Forms dialog where the user builds a report filter as a list of criteria lines,
' and passes the joined filter to ReportWindow.ReportState.NewFilter when OK succeeds. On load,
' the field combo is filled either from DateFieldHelper for CRMA templates or from ReportCatalog.
' Changing the field refills the operator combo and sets the value label, and AddToCriteria later
' uses that label's text to choose how each line is formatted. Every line after the first starts
' with a four-character connector, "AND " or "OR  ", and the parenthesis, delete and balance-check
' code all depend on that fixed width. Saved criteria passed in as CrLf-separated text are
' reloaded into the list.
Imports AppCore
Imports Pelvera.Office.Application.Logging

Public Class CriteriaForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Holds the final filter after GetCriteria succeeds: every list line joined with CrLf, in list
    ''' order.
    ''' </summary>
    Public _criteriaText As String
    Public _resultsGrid As System.Windows.Forms.DataGridView
    ''' <summary>
    ''' Holds the constructor's reportText argument; it is shown as the report name and compared
    ''' against template names such as "List Visits".
    ''' </summary>
    Dim rptTemplate As String
    Dim treeview As System.Windows.Forms.TreeView
    Dim strReportName As String
    ''' <summary>
    ''' Saved criteria passed to the constructor, already trimmed; an empty value means the dialog
    ''' starts with no filter lines.
    ''' </summary>
    Dim strCriteria As String = ""
    ''' <summary>
    ''' Used only as the caption of the parenthesis mismatch message box.
    ''' </summary>
    Dim applicationName As String = "ARKSP"
    ''' <summary>
    ''' Set to True only in loadFields, and only for CRMA templates; loadOperators then skips the
    ''' catalog type lookup.
    ''' </summary>
    Dim isValid As Boolean
    ''' <summary>
    ''' Section name passed to every ErrorLog entry written by this form.
    ''' </summary>
    Private Const ReportCriteriaSection As String = "CRCriteria"

    ''' <summary>
    ''' Fields are loaded before saved criteria, so setting FieldCombo.SelectedIndex in loadFields
    ''' has already triggered loadOperators by the time the list is filled.
    ''' </summary>
    Private Sub CRCriteria_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ReportNameLabel.Text = rptTemplate
        ' Runs before LoadCriteriaValues, so any saved criteria are not yet in the list when it
        ' checks the item count.
        loadDatana()
        loadFields()
        ' With saved criteria, the list is filled, the first button switches to the AND caption,
        ' and the last line is selected, which also enables the per-line edit buttons.
        If Not strCriteria = "" Then
            LoadCriteriaValues(strCriteria)
            Me.AndButton.Text = "'&AND' to Filter"
            OrButton.Enabled = True
            ClearAllButton.Enabled = True
            OkButton.Enabled = True
            Me.CriteriaList.SelectedIndex = CriteriaList.Items.Count - 1
        Else
            OkButton.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' The parameters are crossed over: reportTemplateData becomes strReportName, which is passed
    ''' to ReportCatalog lookups, and reportText becomes rptTemplate, which is the displayed
    ''' template name.
    ''' </summary>
    Public Sub New(ByVal reportTemplateData As String, ByVal reportText As String, Optional ByVal criteriaData As String = "")
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        rptTemplate = reportText
        strReportName = reportTemplateData
        strCriteria = Trim(criteriaData)

    End Sub

    ''' <summary>
    ''' Resets the buttons to their starting state; the per-line edit buttons stay disabled until a
    ''' list line is selected.
    ''' </summary>
    Private Sub loadDatana()
        Me.ActiveControl = FieldCombo
        Me.ClearButton.Enabled = False
        Me.DeleteButton.Enabled = False
        Me.OpenButton.Enabled = False
        Me.ClsDelButton.Enabled = False
        Me.OpenDelButton.Enabled = False
        If CriteriaList.Items.Count = 0 Then
            ClearAllButton.Enabled = False
            OrButton.Enabled = False
        ElseIf CriteriaList.Items.Count > 0 Then
            ' Selecting a line here also fires lstCriteria_SelectedIndexChanged, which enables the
            ' edit buttons again.
            Me.CriteriaList.SelectedIndex = 0
            Me.AndButton.Text = "'&AND' to Filter"
            OrButton.Enabled = True
        End If
    End Sub
    ''' <summary>
    ''' On Error Resume Next keeps the cursor-reset step running even if an earlier step fails, for
    ''' example selecting index 0 when no fields were returned.
    ''' </summary>
    Private Sub loadFields()
        On Error Resume Next
        Dim arrfld() As String
        Dim arry As String
        Dim i As Integer

        Cursor = Cursors.WaitCursor

        'Get Fields of reports with repect metrics
        If DateFieldHelper.IsCRMATemplate(rptTemplate) = True Then
            isValid = True
            arry = DateFieldHelper.getCRMAField(rptTemplate)
        Else
            arry = ReportCatalog.getFields(strReportName, rptTemplate, True)
        End If

        If Not arry = "" Then
            ' The field list arrives as a single string with "|" separators, e.g. "Name|Total
            ' Hits" becomes two combo items.
            arrfld = Split(arry, "|")
            If Not arrfld Is Nothing Then
                For i = 0 To UBound(arrfld)
                    FieldCombo.Items.Add(arrfld(i))
                Next
            End If
        End If
        'Select First Field
        FieldCombo.SelectedIndex = 0
        Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Picks the operator set from the field's .NET type name and sets ValueLabel to one of three
    ''' captions; AddToCriteria later reads that caption to decide how to quote the value.
    ''' </summary>
    Private Sub loadOperators()
        Dim DataType As String
        Try
            OperatorCombo.Items.Clear()
            ' For CRMA templates the only numeric field is "Total Hits"; every other field there
            ' is treated as a string.
            If isValid = True Then
                If FieldCombo.Text = "Total Hits" Then
                    DataType = "System.Int32"
                Else
                    DataType = "System.String"
                End If
            Else
                DataType = ReportCatalog.getFieldDataType(strReportName, ReportCatalog.getFieldID(strReportName, rptTemplate), FieldCombo.Text)
            End If

            ' "List Visits" reports a date field as System.Object, so it is treated as a date here
            ' to get the comparison operators.
            If rptTemplate = "List Visits" AndAlso DataType = "System.Object" Then DataType = "System.DateTime"
            ' Numbers and dates get comparison operators; every other type, including unknown
            ' ones, gets the text-matching operators.
            If DataType = "System.Int32" Or DataType = "System.Double" Or DataType = "System.DateTime" Then
                OperatorCombo.Items.Add("=")
                OperatorCombo.Items.Add("<>")
                OperatorCombo.Items.Add(">")
                OperatorCombo.Items.Add(">=")
                OperatorCombo.Items.Add("<")
                OperatorCombo.Items.Add("<=")
                OperatorCombo.Items.Add("Is Null")
                OperatorCombo.Items.Add("Is Not Null")
            Else
                OperatorCombo.Items.Add("=")
                OperatorCombo.Items.Add("<>")
                OperatorCombo.Items.Add("Starts With")
                OperatorCombo.Items.Add("Does Not Start With")
                OperatorCombo.Items.Add("Ends With")
                OperatorCombo.Items.Add("Does Not End With")
                OperatorCombo.Items.Add("Contains")
                OperatorCombo.Items.Add("Does Not Contain")
                OperatorCombo.Items.Add("Is Null")
                OperatorCombo.Items.Add("Is Not Null")
            End If
            OperatorCombo.SelectedIndex = 0
            ' A type outside these cases leaves ValueLabel's caption unchanged from its previous
            ' value.
            Select Case DataType
                Case "System.String"
                    ValueLabel.Text = "Value (String Format)"
                    ValueLabel.Refresh()
                Case "System.Int32", "System.Double"
                    ValueLabel.Text = "Value (Number Format)"
                    ValueLabel.Refresh()
                Case "System.DateTime"
                    ValueLabel.Text = "Value (MM/DD/YY hh:mm:ss)"
                    ValueLabel.Refresh()
            End Select
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ReportCriteriaSection, "LoadOperators()", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Splits saved criteria on CrLf and adds one list line per piece; OK is enabled only if at
    ''' least one line was added.
    ''' </summary>
    Private Sub LoadCriteriaValues(ByVal criteria As String)
        Dim arrCriteria() As String
        Try
            OkButton.Enabled = False
            If criteria <> "" Then
                arrCriteria = Split(criteria, vbCrLf)
                If Not arrCriteria Is Nothing Then
                    Dim i As Integer
                    For i = 0 To UBound(arrCriteria)
                        CriteriaList.Items.Add(arrCriteria(i).ToString())
                        OkButton.Enabled = True
                    Next
                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ReportCriteriaSection, "LoadCriteriaValues()", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' strStartsWith is "", "AND" or "OR", as passed by AddCriteriaFromButton.
    ''' </summary>
    Private Sub AddToCriteria(ByVal strStartsWith As String)
        Dim strNewCriteria As String
        Try
            strNewCriteria = ""
            AndButton.Text = "'&AND' to Filter"

            ' Pads the connector to four characters, so "OR" becomes "OR  " and "AND" becomes "AND
            ' ". The parenthesis and delete handlers check for exactly these prefixes.
            If Not strStartsWith = "" Then strStartsWith = strStartsWith.PadRight(4, " "c)
            ' Null tests take no value, so the line ends after the operator, e.g. "AND [City] Is
            ' Null".
            If Not OperatorCombo.Text = "Is Null" And Not OperatorCombo.Text = "Is Not Null" Then
                Select Case ValueLabel.Text
                    Case "Value (String Format)"
                        ' String values are quoted, e.g. "OR  [City] Starts With 'Lon'".
                        strNewCriteria = strStartsWith & "[" & FieldCombo.Text & "] " & OperatorCombo.Text & " '" & FilterValueTextBox.Text & "'"
                    Case "Value (Number Format)"
                        ' Numbers are appended straight after the operator with no space, e.g.
                        ' "[Total Hits] >5".
                        strNewCriteria = strStartsWith & "[" & FieldCombo.Text & "] " & OperatorCombo.Text & FilterValueTextBox.Text
                    Case "Value (MM/DD/YY hh:mm:ss)"
                        ' "List Visits" dates are written as quoted strings; other templates use #
                        ' delimiters.
                        If rptTemplate = "List Visits" Then
                            strNewCriteria = strStartsWith & "[" & FieldCombo.Text & "] " & OperatorCombo.Text & " '" & FilterValueTextBox.Text & "'"
                        Else
                            ' A date typed without a space has no time part, so midnight is added:
                            ' "01/02/03" becomes "#01/02/03 12:00:00 AM#".
                            If InStr(FilterValueTextBox.Text, " ") = 0 Then
                                strNewCriteria = strStartsWith & "[" & FieldCombo.Text & "] " & OperatorCombo.Text & " #" & FilterValueTextBox.Text & " 12:00:00 AM#"
                            Else
                                strNewCriteria = strStartsWith & "[" & FieldCombo.Text & "] " & OperatorCombo.Text & " #" & FilterValueTextBox.Text & "#"

                            End If
                        End If
                End Select
            Else
                strNewCriteria = strStartsWith & "[" & FieldCombo.Text & "] " & OperatorCombo.Text
            End If
            CriteriaList.Items.Add(strNewCriteria)

            OrButton.Enabled = True
            ClearAllButton.Enabled = True
            ' Selecting the new line enables the per-line edit buttons through
            ' lstCriteria_SelectedIndexChanged.
            Me.CriteriaList.SelectedIndex = CriteriaList.Items.Count - 1
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ReportCriteriaSection, "AddToCriteria()", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' With type "(", returns the number of opening brackets before the field's "[". The 1-based
    ''' position of "[" is reduced by 5 when the line has a connector prefix, or by 1 otherwise:
    ''' "AND (([A] = 1" has "[" at 7, giving 2. With any other type, returns the number of trailing
    ''' ")" characters, or 0 if the line does not end in ")".
    ''' </summary>
    Private Function CountParanthesis(ByVal strCriteria As String, ByVal type As String) As Integer
        Dim NoOfOpeningParanthesis As Integer
        Dim NoOfClosingParanthesis As Integer
        Try
            If type = "(" Then
                If strCriteria.StartsWith("AND ") Or strCriteria.StartsWith("OR  ") Then
                    NoOfClosingParanthesis = 5
                Else
                    NoOfClosingParanthesis = 1
                End If
                NoOfOpeningParanthesis = InStr(strCriteria, "[")
            ElseIf strCriteria.EndsWith(")") Then
                NoOfOpeningParanthesis = Len(strCriteria)
                ' Trailing brackets are counted as full length minus the length after trimming
                ' them: "[A] = 1))" is 9 minus 7, giving 2.
                NoOfClosingParanthesis = Len(strCriteria.TrimEnd(")"c))
            Else
                Return 0
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ReportCriteriaSection, "CountParanthesis()", ex.Message)
        End Try
        Return NoOfOpeningParanthesis - NoOfClosingParanthesis
    End Function

    ''' <summary>
    ''' Checks that opening and closing brackets balance across all lines, then joins the lines into
    ''' _criteriaText; returns False without building the text if they do not balance.
    ''' </summary>
    Private Function GetCriteria() As Boolean
        Dim i As Integer
        Dim nooflcp As Integer
        Dim nooflcpasc As Integer
        Dim sto_Criteria As Boolean = False
        Cursor = Cursors.WaitCursor
        Try
            nooflcp = 0
            nooflcpasc = 0
            _criteriaText = ""
            ' check the paranthesis count in critieria
            For i = 0 To CriteriaList.Items.Count - 1
                nooflcp = nooflcp + CountParanthesis(CriteriaList.Items(i), "(")
                nooflcpasc = nooflcpasc + CountParanthesis(CriteriaList.Items(i), ")")
                If nooflcpasc > nooflcp Then Exit For
            Next
            If nooflcp <> nooflcpasc Then
                MessageBox.Show("Paranthesis Mismatch", applicationName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Cursor = Cursors.Default
                Return False
            End If
            sto_Criteria = True

            For i = 0 To CriteriaList.Items.Count - 1
                ' Joins lines with CrLf, the same separator LoadCriteriaValues splits on, so a
                ' saved filter reloads as the same lines.
                _criteriaText = IIf(_criteriaText = "", CriteriaList.Items(i), _criteriaText & vbCrLf & CriteriaList.Items(i))
            Next
            Cursor = Cursors.Default
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ReportCriteriaSection, "GetCriteria()", ex.Message)
        End Try
        Return sto_Criteria

    End Function

    ''' <summary>
    ''' Returns True only when the text converts to a nonzero Int32; zero, non-numeric text and
    ''' conversion errors all give False.
    ''' </summary>
    Private Function IsValidNumber(ByVal strValue As String) As Boolean
        Dim retval As Integer
        Dim Valid As Boolean = False
        Try
            retval = CType(strValue, System.Int32)
            If retval <> 0 Then
                Valid = True
            End If
        Catch ex As Exception
            Valid = False
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ReportCriteriaSection, "IsValidNumber()", ex.Message)
        End Try
        Return Valid
    End Function

    Private Sub cmdAND_OR_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OrButton.Click, AndButton.Click
        Try
            ' A line is added only after IsValidData accepts the value; the value box is then
            ' cleared for the next entry.
            If IsValidData() Then
                AddCriteriaFromButton(sender)
                FilterValueTextBox.Text = ""
                OkButton.Enabled = True
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ReportCriteriaSection, "cmdAND_OR_Click()", ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Adds "(" right after the connector so the prefix stays in the first four characters, e.g.
    ''' "AND [A] = 1" becomes "AND ([A] = 1"; a line with no connector gets "(" at its start.
    ''' </summary>
    Private Sub cmdOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OpenButton.Click
        Try
            Dim newValue As String
            If InStr(CriteriaList.SelectedItem, "OR  ") > 0 Then
                newValue = Replace(CriteriaList.SelectedItem, "OR  ", "OR  (")
            ElseIf InStr(CriteriaList.SelectedItem, "AND ") > 0 Then
                newValue = Replace(CriteriaList.SelectedItem, "AND ", "AND (")
            Else
                newValue = "(" & CriteriaList.SelectedItem
            End If
            CriteriaList.Items(CriteriaList.SelectedIndex) = newValue
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ReportCriteriaSection, "cmdOpen_Click()", ex.Message)
        End Try
    End Sub

    Private Sub cmdCls_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearButton.Click
        ' Appends one ")" to the selected line; CountParanthesis counts trailing brackets, so
        ' every ")" must stay at the end of the line.
        CriteriaList.Items(CriteriaList.SelectedIndex) = CriteriaList.SelectedItem & ")"

    End Sub

    ''' <summary>
    ''' Removes one opening bracket. On a connector line it only removes a "(" at position 5, just
    ''' after the four-character prefix; on other lines it drops the first character, provided the
    ''' line contains a "(" somewhere.
    ''' </summary>
    Private Sub cmdOpenDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OpenDelButton.Click
        Try
            If InStr(CriteriaList.SelectedItem, "(") = 0 Then Exit Sub
            Dim newValue As String
            If CriteriaList.SelectedItem.ToString().StartsWith("OR  ") Or CriteriaList.SelectedItem.ToString().StartsWith("AND ") Then
                If Not Mid(CriteriaList.SelectedItem, 5, 1) = "(" Then Exit Sub
                newValue = (Mid(CriteriaList.SelectedItem, 1, 4))
                newValue = newValue & (Mid(CriteriaList.SelectedItem, 6))
            Else
                newValue = Mid(CriteriaList.SelectedItem, 2)
            End If
            CriteriaList.Items(CriteriaList.SelectedIndex) = newValue
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ReportCriteriaSection, "cmdOpenDel_Click()", ex.Message)
        End Try
    End Sub

    Private Sub cmdclsDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClsDelButton.Click
        ' Removes a single trailing ")" and leaves lines without one unchanged.
        If CriteriaList.SelectedItem.ToString.EndsWith(")") Then
            CriteriaList.Items(CriteriaList.SelectedIndex) = Mid(CriteriaList.SelectedItem, 1, Len(CriteriaList.SelectedItem) - 1)
        End If

    End Sub

    ''' <summary>
    ''' The index is saved before removal so the selection can move to the line just above the
    ''' deleted one.
    ''' </summary>
    Private Sub cmdDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteButton.Click
        Dim Selectedindex As Integer
        Selectedindex = CriteriaList.SelectedIndex
        Try
            CriteriaList.Items.RemoveAt(CriteriaList.SelectedIndex)
            ' When the list becomes empty, the form returns to its starting state and the first
            ' button again reads "Add to Filter".
            If CriteriaList.Items.Count = 0 Then
                AndButton.Text = "&Add to Filter"
                OrButton.Enabled = False
                OpenButton.Enabled = False
                ClearButton.Enabled = False
                OpenDelButton.Enabled = False
                ClsDelButton.Enabled = False
                DeleteButton.Enabled = False
                ClearAllButton.Enabled = False
                Me.ActiveControl = FieldCombo
                Exit Sub
            End If

            Me.CriteriaList.SelectedIndex = IIf(Selectedindex = 0, 0, Selectedindex - 1)

            ' Removes any connector from the new first line, so the filter never starts with AND
            ' or OR, e.g. "OR  [A] = 1" becomes "[A] = 1".
            If InStr(CriteriaList.Items(0), "AND ") > 0 Or InStr(CriteriaList.Items(0), "OR  ") > 0 Then
                If InStr(CriteriaList.Items(0), "AND ") > 0 Then
                    CriteriaList.Items(0) = Replace(CriteriaList.Items(0), "AND ", "")
                End If
                If InStr(CriteriaList.Items(0), "OR  ") > 0 Then
                    CriteriaList.Items(0) = Replace(CriteriaList.Items(0), "OR  ", "")
                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ReportCriteriaSection, "cmdDel_Click()", ex.Message)
        End Try
    End Sub

    Private Sub cmdClr_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearAllButton.Click
        CriteriaList.Items.Clear()

        AndButton.Text = "&Add to Filter"
        OrButton.Enabled = False
        OpenButton.Enabled = False
        ClearButton.Enabled = False
        OpenDelButton.Enabled = False
        ClsDelButton.Enabled = False
        DeleteButton.Enabled = False
        ClearAllButton.Enabled = False
        Me.ActiveControl = FieldCombo
    End Sub

    Private Sub txtFilterValue_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles FilterValueTextBox.KeyDown
        ' Enter adds the line as if the AND button were pressed, but calls AddCriteriaFromButton
        ' directly and so skips IsValidData.
        If e.KeyValue = Keys.Enter Then
            AddCriteriaFromButton(AndButton)
        End If
    End Sub
    Private Sub AddCriteriaFromButton(ByVal o As Object)
        ' AND gives "AND" only when lines already exist, so the first line has no connector; OR
        ' always gives "OR".
        AddToCriteria(IIf(o Is AndButton, IIf(CriteriaList.Items.Count > 0, "AND", ""), "OR"))
        OkButton.Enabled = True
    End Sub

    Private Sub cmbOperator_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OperatorCombo.SelectedIndexChanged
        ' Null tests take no value, so the value box is disabled for them.
        If OperatorCombo.Text = "Is Null" Or OperatorCombo.Text = "Is Not Null" Then
            FilterValueTextBox.Enabled = False
        Else
            FilterValueTextBox.Enabled = True
        End If
    End Sub
    ''' <summary>
    ''' Validates FilterValueTextBox against the field type from ReportCatalog and returns True only
    ''' when it reaches the end; each Exit Function after a message leaves the result False. Errors
    ''' are logged and Resume Next continues with the following statement.
    ''' </summary>
    Private Function IsValidData() As Boolean
        On Error GoTo ErrorHandler
        Dim strFieldDataType As String
        Dim strCondition As String = ""
        Dim DateArray() As String
        Dim IsValidDate As Boolean
        strFieldDataType = ReportCatalog.getFieldDataType(strReportName, ReportCatalog.getFieldID(strReportName, rptTemplate), FieldCombo.Text)
        Select Case strFieldDataType
            Case "System.String"
                ' For strings, only the text-matching operators require a nonblank value; "=" and
                ' "<>" accept an empty value.
                If Not (OperatorCombo.Text = "<>") And Not (OperatorCombo.Text = "=") And Not (OperatorCombo.Text = "Is Null") And Not (OperatorCombo.Text = "Is Not Null") Then
                    If Trim(FilterValueTextBox.Text) = "" Then
                        MsgBox("Please enter the value to filter the report data.", MsgBoxStyle.Exclamation, DatabaseManager.ApplicationTitle)
                        Exit Function
                    End If
                End If
                strCondition = FilterValueTextBox.Text
            Case "System.Int32", "System.Double"
                If OperatorCombo.Text = "Is Null" Or OperatorCombo.Text = "Is Not Null" Then
                    strCondition = FilterValueTextBox.Text
                Else
                    If Not IsNumeric(FilterValueTextBox.Text) Then
                        MsgBox("Invalid Number.", MsgBoxStyle.Exclamation, DatabaseManager.ApplicationTitle)
                        Exit Function
                    End If
                    strCondition = FilterValueTextBox.Text
                End If
            Case "System.DateTime"
                If OperatorCombo.Text = "Is Null" Or OperatorCombo.Text = "Is Not Null" Then
                    strCondition = FilterValueTextBox.Text
                Else
                    If IsDate(FilterValueTextBox.Text) Then
                        DateArray = Split(FilterValueTextBox.Text, " ")
                        ' A date without a time part is one element after splitting on spaces; the
                        ' time added depends on the operator, e.g. ">" adds 11:59:59PM and ">="
                        ' adds 12:00:00AM.
                        If UBound(DateArray) < 1 Then
                            IsValidDate = False
                            Select Case OperatorCombo.Text
                                Case "="
                                    strCondition = FilterValueTextBox.Text
                                Case "<>"
                                    strCondition = FilterValueTextBox.Text
                                Case ">"
                                    strCondition = FilterValueTextBox.Text & " 11:59:59PM"
                                Case ">="
                                    strCondition = FilterValueTextBox.Text & " 12:00:00AM"
                                Case "<"
                                    strCondition = FilterValueTextBox.Text & " 12:00:00AM"
                                Case "<="
                                    strCondition = FilterValueTextBox.Text & " 11:59:59PM"
                            End Select
                        Else
                            IsValidDate = True
                            strCondition = FilterValueTextBox.Text
                        End If
                    Else
                        MsgBox("Invalid Date and Time.", MsgBoxStyle.Exclamation, DatabaseManager.ApplicationTitle)
                        Exit Function
                    End If
                End If
        End Select
        IsValidData = True
        Exit Function
ErrorHandler:
        ErrorLog.ActiveErrorLogWriter.WriteToLog(ReportCriteriaSection, "IsValidData()", Err.Number & vbTab & Err.Description)
        Resume Next
    End Function

    Private Sub cmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OkButton.Click
        If GetCriteria() Then
            ' Setting DialogResult closes the dialog when it is shown modally; if the brackets do
            ' not balance, it stays open.
            ReportWindow.ReportState.NewFilter = Trim(_criteriaText)
            Me.DialogResult = DialogResult.OK
        End If
    End Sub

    Private Sub cmbField_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FieldCombo.SelectedIndexChanged
        loadOperators()
    End Sub

    Private Sub lstCriteria_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CriteriaList.SelectedIndexChanged
        ' The edit buttons are enabled only while a line is selected; nothing here disables them
        ' when the selection is cleared.
        If CriteriaList.SelectedIndex >= 0 Then
            OpenDelButton.Enabled = True
            ClsDelButton.Enabled = True
            OpenButton.Enabled = True
            ClearButton.Enabled = True
            DeleteButton.Enabled = True
            ClearAllButton.Enabled = True
        End If
    End Sub

    Private Sub txtvalue_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        ' Rejects any key that is neither a digit nor a control key such as Backspace, by marking
        ' the key press as handled.
        If Char.IsDigit(e.KeyChar) = False And Char.IsControl(e.KeyChar) = False Then
            e.Handled = True
        End If
    End Sub

End Class
