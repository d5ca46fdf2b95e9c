Imports Pelvera.Office.Application.Logging

Partial Public Class CriteriaPage
    Inherits UiFramework.WizardPageBase

    '———VARIABLES & OBJECTS———'

    'VARIABLES & OBJECTS'
    'Holds whether the control is invoked by create or edit mode
    Private IsEditMode As Boolean
    'Holds whether the control is invoced by controls or custom reports
    Private IsCustomVersion As Boolean

    '———EVENT HANDLERS FOR PAGE CONTROLS———'

    'EVENT HANDLERS FOR PAGE CONTROLS'
    'Purpose: This event is raised when the control is entered
    Private Sub CriteriaPage_BeforeEnter(ByVal CurrentSelectedPage As UiFramework.WizardPageBase) Handles Me.BeforeEnter
        'in edit mode the reset buttons are allowed
        If IsEditMode Then
            ' This must run before the visibility check below. In edit mode, the reset buttons
            ' then depend only on IsExistingReport and IsCustomVersion.
            ReportManager.IsExportEnabled = True
        End If

        'display the buttons only if we came from custom report mgr because
        'we only want to overwrite other's criteria
        If Not DatabaseManager.IsExistingReport _
           Or Not IsCustomVersion _
           Or Not ReportManager.IsExportEnabled Then
            LoadFromCustomReportButton.Visible = False
            LoadFromTaskButton.Visible = False
        Else    'otherwise show them
            LoadFromCustomReportButton.Visible = True
            LoadFromTaskButton.Visible = True
        End If

        'creates the columns if not created yet
        AdjustCriterionGrid()

        'if we have something to work on then go
        If Not ReportManager.CurrentReport Is Nothing Then
            'clear all rows before processing
            CriteriaGrid.Rows.Clear()

            'display the report name
            If Not DatabaseManager.IsExistingReport Then
                ' New reports show ReportPath and existing ones show OutputFileName.
                ' ShowCriteriaDialog makes the same choice for the dialog title.
                SiteSummaryLabel.Text = ReportManager.CurrentReport.ReportPath
            Else
                SiteSummaryLabel.Text = ReportManager.CurrentReport.OutputFileName
            End If

            'show or hide the columns to match the report
            Try
                'check this only if the grid has columns
                If CriteriaGrid.Columns.Count > 0 Then
                    'Show or Hide Group by column becz in some reports like
                    'Browsable libraries and lists it is not necessary
                    If Utilities.TextNormalizer.Trim(ReportManager.CurrentReport.ReportPath, True) <> "" Then
                        ' GroupBy and Days both depend on whether ReportPath has content.
                        CriteriaGrid.Columns("GroupBy").Visible = True
                    Else
                        CriteriaGrid.Columns("GroupBy").Visible = False
                    End If

                    If Utilities.TextNormalizer.HasValue(ReportManager.CurrentReport.ReportPath) Then
                        CriteriaGrid.Columns("Days").Visible = True
                    Else
                        CriteriaGrid.Columns("Days").Visible = False
                    End If
                End If
            Catch ex As Exception
                ' A failure here is only logged, and loading the rows still goes ahead.
                ErrorLog.ActiveErrorLogWriter.WriteToLog("PRCriteriaPage", "CriteriaPage_BeforeEnter() - disabling columns", ex.Message)
            End Try

            'loads up the global criteria if anything was stored before
            If ReportManager.CurrentReport.ReportData.Rows.Count > 0 Then
                Dim iCriteria As Integer

                'Load up the criteria in the grid
                Try
                    For iCriteria = 0 To ReportManager.CurrentReport.ReportData.Rows.Count - 1
                        ' The grid was cleared above, so the new row's index equals iCriteria.
                        CriteriaGrid.Rows.Add()
                        ' Grid columns are filled by position and follow the order set in
                        ' AdjustCriterionGrid: Scope, URL, ListTemplate, GroupBy, Days, Filter.
                        ' ReportData needs at least six columns. A failing row stops the loop, and
                        ' rows added before it stay.
                        CriteriaGrid.Item(0, iCriteria).Value = ReportManager.CurrentReport.ReportData.Rows(iCriteria).Item(0).ToString
                        CriteriaGrid.Item(1, iCriteria).Value = ReportManager.CurrentReport.ReportData.Rows(iCriteria).Item(1).ToString
                        CriteriaGrid.Item(2, iCriteria).Value = ReportManager.CurrentReport.ReportData.Rows(iCriteria).Item(2).ToString
                        CriteriaGrid.Item(3, iCriteria).Value = ReportManager.CurrentReport.ReportData.Rows(iCriteria).Item(3).ToString
                        CriteriaGrid.Item(4, iCriteria).Value = ReportManager.CurrentReport.ReportData.Rows(iCriteria).Item(4).ToString
                        CriteriaGrid.Item(5, iCriteria).Value = ReportManager.CurrentReport.ReportData.Rows(iCriteria).Item(5).ToString

                        'in custom report management if there are no filter values then 
                        'it might have been a new report from customize screen so 
                        'check if we came from customize. if so then use the filter values
                        'from task wizard.
                        If (Not IsEditMode) And Trim(CriteriaGrid.Item("FilterColumn", iCriteria).Value) = "" _
                        AndAlso DatabaseManager.IsExistingReport Then
                            CriteriaGrid.Item("FilterColumn", iCriteria).Value = DatabaseManager.CriteriaText
                            'show group by in wizard.
                            Dim ArrayFromTasks() As String
                            ' SelectedFieldsText holds one field per line. GroupBy gets the first
                            ' field, so "Title" + vbNewLine + "Author" becomes "Title|Author" and
                            ' then "Title". A "|" inside a field name also splits it.
                            ArrayFromTasks = DatabaseManager.SelectedFieldsText.Replace(vbNewLine, "|").Split("|"c)
                            CriteriaGrid.Item("GroupBy", iCriteria).Value = ArrayFromTasks.GetValue(0).ToString()
                        End If

                        'if it is one of the last rows then fill FilterColumn and GroupBy from the custom report settings
                        If iCriteria >= (ReportManager.CurrentReport.ReportData.Rows.Count - ReportManager.PendingReportCount) AndAlso DatabaseManager.IsExistingReport Then
                            ' The last PendingReportCount rows always take the custom report
                            ' criteria, even if they were loaded with a filter or filled just
                            ' above. For example, with 5 rows and PendingReportCount 2, rows 3 and
                            ' 4 are overwritten. With a count of 0, no row matches.
                            CriteriaGrid.Item("FilterColumn", iCriteria).Value = DatabaseManager.CriteriaText

                            'show group by in wizard.
                            Dim ArrayFromTasks() As String
                            ArrayFromTasks = DatabaseManager.SelectedFieldsText.Replace(vbNewLine, "|").Split("|"c)
                            CriteriaGrid.Item("GroupBy", iCriteria).Value = ArrayFromTasks.GetValue(0).ToString()
                        End If
                    Next
                    ' Wrapping lets AutoResizeRows show long filter expressions on several lines.
                    CriteriaGrid.Columns("FilterColumn").DefaultCellStyle.WrapMode = DataGridViewTriState.True

                    ' This takes a snapshot of each row's filter only while the list is empty, so
                    ' entering the page again keeps the first snapshot. cmdLoadFromTask_Click
                    ' restores filters from it by row index.
                    If IsEditMode AndAlso DatabaseManager.PendingReportNames.Count = 0 Then
                        For i As Integer = 0 To CriteriaGrid.Rows.Count - 1
                            DatabaseManager.PendingReportNames.Add(Trim(CStr(CriteriaGrid.Item("FilterColumn", i).Value)))
                        Next
                    End If
                Catch ex As Exception
                    'if getting exception that means the report doesnt have url
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("PRCriteriaPage", "CriteriaPage_BeforeEnter()- Report Contains URLS", ex.Message)
                End Try
            Else
                'this code is for a report to be customized which contains only scope, no url 
                If ReportManager.ScopeUrlSkipped = True And IsEditMode = False Then
                    Try
                        CriteriaGrid.RowCount += 1
                        ' This adds one placeholder row for a scope-only report. The grid was
                        ' cleared above, so the new row is index 0.
                        CriteriaGrid.Item("ScopeColumn", 0).Value = "All web applications"
                        CriteriaGrid.Item("URLColumn", 0).Value = "Not applicable"
                    Catch ex As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("PRCriteriaPage", "CriteriaPage_BeforeEnter()- Report does not Contains URLS", ex.Message)
                    End Try
                End If
            End If

            'share the grid so changes in its filter column are seen elsewhere
            ReportManager.DetailGrid = CriteriaGrid

            'fit the column widths to the contents
            AdjustCriterionGridColumnWidth()

            'resize columns and rows
            CriteriaGrid.AutoResizeColumns()
            CriteriaGrid.AutoResizeRows()
        End If
    End Sub
    'Purpose: Click event of Applyto button
    Private Sub cmdApplyTo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ApplyToButton.Click
        ' The grid is saved to the report table first. The Apply dialog opens only if that save
        ' did not throw.
        If DoesPageContainValidData2() Then

            Dim ApplyDialog As ApplyToForm = New ApplyToForm(ReportManager.CurrentReport.ReportName, "Criteria")

            Try
                ApplyDialog.ShowDialog()
                If ApplyDialog.DialogResult = Windows.Forms.DialogResult.OK Then
                    ' IsReportLoaded is set only when the dialog is confirmed with OK.
                    ReportManager.IsReportLoaded = True
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("cmdApplyTo_Click()", ex.Message)
            Finally
                ' A form shown with ShowDialog is not disposed when it closes, so it is released
                ' here.
                ApplyDialog.Dispose()
            End Try
        End If
    End Sub
    'Purpose: This event is raised when the control is exited
    Private Sub CriteriaPage_BeforeExit(ByVal CurrentSelectedPage As UiFramework.WizardPageBase) Handles Me.BeforeExit
        ' A save failure is only logged and is not passed back to the wizard.
        Try
            'store the grid values in the report table
            ReportManager.UpdateValuesToReportTable(ReportManager.CurrentReport, CriteriaGrid)
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("PRCriteriaPage", "CriteriaPage_BeforeExit()", ex.Message)
        End Try
    End Sub

    '———PUBLIC METHODS———'

    'PUBLIC METHODS'
    'Purpose: Constructor that assigns the variable for edit and custom modes
    Public Sub New(ByVal CalledbyCustom As Boolean, ByVal EditMode As Boolean)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' IsEditMode is set from the first argument and IsCustomVersion from the second, so the
        ' order in which callers pass the two flags decides which mode is used.
        IsEditMode = CalledbyCustom
        IsCustomVersion = EditMode

    End Sub
    'Stores the grid values in the report table and returns whether it succeeded
    Public Overrides Function DoesPageContainValidData2() As Boolean
        Try
            ReportManager.UpdateValuesToReportTable(ReportManager.CurrentReport, CriteriaGrid)
            Return True
        Catch ex As Exception
            ' After logging, the function falls through and returns False, the default for
            ' Boolean.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("PRCriteriaPage", "DoesPageContainValidData()", ex.Message)
        End Try
    End Function

    '———PRIVATE METHODS———'

    'PRIVATE METHODS'
    'Purpose:Displays the popup for entering the report criteria
    Private Sub ShowCriteriaDialog()
        Dim CriteriaEntryForm As CriteriaForm2
        Dim ReportTitle As String

        If Not DatabaseManager.IsExistingReport Then
            ReportTitle = ReportManager.CurrentReport.ReportPath
        Else
            ReportTitle = ReportManager.CurrentReport.OutputFileName
        End If
        ' This needs a current row. The dialog receives the row's URL (cell 1), its filter (cell
        ' 5) and the grid itself.
        If CriteriaGrid.CurrentRow Is Nothing Then Exit Sub
        CriteriaEntryForm = New CriteriaForm2(ReportManager.CurrentReport.ReportName, ReportTitle, CStr(CriteriaGrid.CurrentRow.Cells(1).Value), CriteriaGrid, CStr(CriteriaGrid.CurrentRow.Cells(5).Value))
        Try
            CriteriaEntryForm.ShowDialog()
            If CriteriaEntryForm.DialogResult = Windows.Forms.DialogResult.OK Then
                ' Cells 5, 3 and 4 are FilterColumn, GroupBy and Days, in the column order set by
                ' AdjustCriterionGrid. They are only written when the dialog returns OK.
                CriteriaGrid.CurrentRow.Cells(5).Value = CriteriaEntryForm._filterExpression
                CriteriaGrid.CurrentRow.Cells(5).Style.WrapMode = DataGridViewTriState.True
                CriteriaGrid.CurrentRow.Cells(3).Value = CriteriaEntryForm._selectedGroupBy
                CriteriaGrid.CurrentRow.Cells(4).Value = CriteriaEntryForm._days
            End If

            'fit the column widths to the contents
            AdjustCriterionGridColumnWidth()
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("PRCriteriaPage", "ShowCriteriaDialog()", ex.Message)
        Finally
            ' The criteria form is disposed whether or not the dialog threw.
            CriteriaEntryForm.Dispose()
        End Try
    End Sub
    'Purpose: Cick event of Edit button
    Private Sub CmdEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditButton.Click
        ShowCriteriaDialog()
    End Sub
    'Purpose: Double Click on the Row in Grid
    Private Sub CriteriaGrid_DoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles CriteriaGrid.CellDoubleClick
        ' A RowIndex of -1 is the header row, so double-clicking a header does not open the
        ' dialog.
        If e.RowIndex >= 0 Then
            ShowCriteriaDialog()
        End If
    End Sub
    'Purpose:Creates the Columns of Grid at runtime
    Private Sub AdjustCriterionGrid()
        With CriteriaGrid.Columns
            ' Columns are created only once. Their names and order fix the indexes used when
            ' loading rows and when writing back from the criteria dialog.
            If .Count = 0 Then
                .Add("ScopeColumn", "Scope")
                .Add("URLColumn", "URL")
                .Add("ListTemplate", "List Template")
                .Add("GroupBy", "Group By")
                .Add("Days", "Days")
                .Add("FilterColumn", "Filter")
            End If
        End With

        'make cells read only
        CriteriaGrid.EditMode = DataGridViewEditMode.EditProgrammatically

        'allow column resizing so the user can resize the column
        'we need this so we can fit as much of the data as possible
        CriteriaGrid.AllowUserToResizeColumns = True

        'hide all system columns
        CriteriaGrid.Columns.Item("ListTemplate").Visible = False
        ' These are hidden on every entry. BeforeEnter then shows GroupBy and Days again when the
        ' current report has a ReportPath.
        CriteriaGrid.Columns.Item("GroupBy").Visible = False
        CriteriaGrid.Columns.Item("Days").Visible = False
    End Sub
    'Purpose: Autoresize the Grid column width
    Private Sub AdjustCriterionGridColumnWidth()
        Dim iCriteria As Integer
        Dim intScope As Integer
        Dim intListTemplate As Integer
        Dim intURL As Integer
        Dim intGroupBy As Integer
        Dim intDays As Integer
        Dim intFilter As Integer

        ' Width is 6 pixels per character of the longest value or header, with a floor of 10
        ' characters. A 35-character URL gives 210 px, and a 4-character scope still gets 60 px.
        Try
            'get the length of the column headers as the default max length
            intScope = CriteriaGrid.Columns("ScopeColumn").HeaderText.Length
            intListTemplate = Me.CriteriaGrid.Columns("ListTemplate").HeaderText.Length
            intURL = Me.CriteriaGrid.Columns("URLColumn").HeaderText.Length
            intGroupBy = CriteriaGrid.Columns("GroupBy").HeaderText.Length
            intDays = CriteriaGrid.Columns("Days").HeaderText.Length
            intFilter = CriteriaGrid.Columns("FilterColumn").HeaderText.Length

            'loops through the grid to get the ideal column width.
            For iCriteria = 0 To CriteriaGrid.Rows.Count - 1

                'scope
                If intScope < Me.CriteriaGrid("ScopeColumn", iCriteria).Value.length Then
                    intScope = Me.CriteriaGrid("ScopeColumn", iCriteria).Value.length
                End If

                'list template
                If CriteriaGrid.Columns("ListTemplate").Visible Then
                    If intListTemplate < Me.CriteriaGrid("ListTemplate", iCriteria).Value.length Then
                        intListTemplate = Me.CriteriaGrid("ListTemplate", iCriteria).Value.length
                    End If
                End If

                'url
                If intURL < Me.CriteriaGrid("URLColumn", iCriteria).Value.length Then
                    intURL = Me.CriteriaGrid("URLColumn", iCriteria).Value.length
                End If

                'groupby
                If CriteriaGrid.Columns("GroupBy").Visible Then
                    If intGroupBy < Me.CriteriaGrid("GroupBy", iCriteria).Value.length Then
                        intGroupBy = Me.CriteriaGrid("GroupBy", iCriteria).Value.length
                    End If
                End If

                'days
                If CriteriaGrid.Columns("Days").Visible Then
                    If intDays < Me.CriteriaGrid("Days", iCriteria).Value.length Then
                        intDays = Len(CStr(Me.CriteriaGrid("Days", iCriteria).Value))
                    End If
                End If

                'filter
                If intFilter < Me.CriteriaGrid("FilterColumn", iCriteria).Value.length Then
                    intFilter = Me.CriteriaGrid("FilterColumn", iCriteria).Value.length
                End If

            Next iCriteria

            'adjust left
            intScope = IIf(intScope < 10, 10, intScope)

            'adjust right
            intURL = IIf(intURL < 10, 10, intURL)

            'apply the fit
            'the average length of letter under 'Microsoft Sans Serif', 8.25 pt font
            '(default for all DGVs) is 6 pixels
            CriteriaGrid.Columns("ScopeColumn").Width = _
                6 * intScope

            If intListTemplate > 0 Then
                'adjust left
                intListTemplate = IIf(intListTemplate < 10, 10, intListTemplate)
                CriteriaGrid.Columns("ListTemplate").Width = _
                    6 * intListTemplate
            End If
            CriteriaGrid.Columns("URLColumn").Width = _
                6 * intURL
            If CriteriaGrid.Columns("GroupBy").Visible Then
                'adjust left
                intGroupBy = IIf(intGroupBy < 10, 10, intGroupBy)
                CriteriaGrid.Columns("GroupBy").Width = _
                    6 * intGroupBy
            End If
            If CriteriaGrid.Columns("Days").Visible Then
                'adjust left
                intDays = IIf(intDays < 10, 10, intDays)
                CriteriaGrid.Columns("Days").Width = _
                    6 * intDays
            End If
            'adjust left
            intFilter = IIf(intFilter < 10, 10, intFilter)
            CriteriaGrid.Columns("FilterColumn").Width = _
                                        6 * intFilter
        Catch ex As Exception
            'do nothing
        End Try

        'enable column resizing
        CriteriaGrid.AllowUserToResizeColumns = True
        ' Row resizing is turned on here after the designer disabled it.
        CriteriaGrid.AllowUserToResizeRows = True
    End Sub
    'Purpose: Resets the filter column to the custom report settings
    Private Sub cmdLoadFromCustomReportMGR_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LoadFromCustomReportButton.Click
        Dim i As Integer
        Try
            If ReportManager.CurrentReport.ReportData.Rows.Count > 0 Then
                ' Each ReportData row maps to the grid row with the same index, as loaded in
                ' BeforeEnter.
                For i = 0 To ReportManager.CurrentReport.ReportData.Rows.Count - 1

                    'filtercolumn might have some values in it so over-write it.
                    Me.CriteriaGrid("FilterColumn", i).Value = DatabaseManager.CriteriaText
                Next i
            End If
            ' Sizes are recomputed so that the replaced filter text fits.
            CriteriaGrid.AutoResizeColumns()
            CriteriaGrid.AutoResizeRows()
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("PRCriteriaPage", "cmdLoadFromCustomReportMGR_Click()", ex.Message)
        End Try

    End Sub

    'Purpose: Resets the filter column to the task settings
    Private Sub cmdLoadFromTask_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LoadFromTaskButton.Click
        Dim i As Integer
        Try
            If DatabaseManager.PendingReportNames.Count > 0 Then
                ' Entry i of PendingReportNames goes to grid row i. If there are more entries than
                ' rows, the error is logged and the rows already written keep their new values.
                For i = 0 To DatabaseManager.PendingReportNames.Count - 1
                    Me.CriteriaGrid("FilterColumn", i).Value = DatabaseManager.PendingReportNames(i).ToString
                Next i
            End If
            CriteriaGrid.AutoResizeColumns()
            CriteriaGrid.AutoResizeRows()
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("PRCriteriaPage", "cmdLoadFromTask_Click()", ex.Message)
        End Try
    End Sub

End Class
