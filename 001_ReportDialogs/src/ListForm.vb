' Shows one list-level report in a grid and lets the user regroup it, change its day or month
' range, and run it again. On Shown the form picks its panels from the report name, fills the
' group-by combo and calls LoadReportData, which builds an audit report object, resolves the
' report table and binds the grid with SQL from BuildQuery. BuildQuery applies the first saved
' FilterTable row or builds a plain SELECT from the MakeListGroupByFields column list. Group-by
' changes go through the status updater's ProcessStart event into ApplyGroupBy, and Go reruns the
' load with the range chosen in CmdModify_Click.
Imports System.Data.SqlClient
Imports Pelvera.Office.Application.Logging
Imports Pelvera.Office.Application.Text
Imports Pelvera.Office.Application.UI
Imports AppLauncher
Imports AuditHelpers
Imports AppPaths

''' <summary>
''' Besides its own fields, the form reads and writes shared state in AppPaths, SessionState,
''' DatabaseHelper and GridDisplayFunctions2, so the result of a call depends on what earlier calls
''' stored there.
''' </summary>
Public Class ListForm
    ''' <summary>
    ''' Name of the report's table, from DataTableSchemas.Filters; every SELECT built in this form
    ''' reads FROM it, so it must be set before BuildQuery runs.
    ''' </summary>
    Private _fullrptname As String
    ''' <summary>
    ''' SQL last built for the grid. BuildQuery writes it and returns it, and it is never cleared
    ''' first, so a run in which no branch assigns it returns the previous query.
    ''' </summary>
    Public Query As String
    Public Filter As String
    ''' <summary>
    ''' Day limit handed to ReportDaysDateRangeDialog: ListForm_Shown sets 30 for the hits, visits
    ''' and checked-out reports and 90 for the audit reports, and leaves it at 0 for all others.
    ''' </summary>
    Private mintdays As Integer
    ''' <summary>
    ''' Supplies report name, category, scope number and URLs; every report-specific branch in the
    ''' form switches on its report name.
    ''' </summary>
    Public Property ReportContext As AppGlobals.ReportContext = New AppGlobals.ReportContext()
    ''' <summary>
    ''' Carries group-by changes: StartProcess raises ProcessStart, which OnProcessStart handles by
    ''' calling ApplyGroupBy.
    ''' </summary>
    Public WithEvents GroupByPocessStatusUpdater As New Pelvera.Office.Application.UI.ProcessStatusUpdater(True)
    Private _lastDate As Date
    ''' <summary>
    ''' Query used to refill the grid after a group-by change or a List Visits header click; written
    ''' by ApplyGroupBy and ListGrid_ColumnHeaderMouseClick.
    ''' </summary>
    Private _groupbyText As String = ""
    ''' <summary>
    ''' Day count kept between runs, starting at 7; it is passed to the range dialog as its current
    ''' value and updated after the dialog closes with OK.
    ''' </summary>
    Private _days As Integer = 7
    ''' <summary>
    ''' Set True only after ModifySTSMonthRange accepts a month range; CmdGo_Click then binds the
    ''' stored month SELECT instead of calling BuildQuery, and the non-monthly branch of
    ''' CmdModify_Click resets it.
    ''' </summary>
    Private _isSTSExecuted As Boolean = False
    ''' <summary>
    ''' Holds the monthly usage SELECT built by GetSelectedMonthsForSTSReports from the chosen month
    ''' columns.
    ''' </summary>
    Private _allListsFromURLForList As String = ""
    ''' <summary>
    ''' Holds the start month text taken from MonthRangeDialog, handed back to the dialog when it
    ''' next opens.
    ''' </summary>
    Private _availableListsFromURLForList As String = ""
    ''' <summary>
    ''' Holds the end month text taken from MonthRangeDialog, paired with the start month field
    ''' above.
    ''' </summary>
    Private _adminListStringOfConnectedSite As String = ""

    ''' <summary>
    ''' Decides whether the form clears and refills LblReportAvailableSinceDate around each load.
    ''' </summary>
    Public ReadOnly Property ShowsDataSinceDate() As Boolean
        Get
            Return GroupByOptionsProvider.IsDataSinceReport(ReportContext.GetReportName())
        End Get
    End Property

    ''' <summary>
    ''' While this form is active the main form's report toolbar buttons are usable and the row
    ''' label shows GridDisplayFunctions2.RowTotal; Deactivate undoes each of these, so a button
    ''' added here needs its counterpart there.
    ''' </summary>
    Private Sub ListForm_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        AppServices.Forms.MainForm2.FilterButton.Enabled = True
        AppServices.Forms.MainForm2.CustomizeButton.Enabled = True
        AppServices.Forms.MainForm2.ReportViewerButton.Enabled = True
        AppServices.Forms.MainForm2.RefreshButton.Enabled = True
        AppServices.Forms.MainForm2.FindButton.Enabled = True
        AppServices.Forms.MainForm2.ExportButton.Enabled = True
        AppServices.Forms.MainForm2.EmailButton.Enabled = True
        AppServices.Forms.MainForm2.PublishButton.Enabled = True
        AppServices.Forms.MainForm2.RowCountLabel.Text = "Number of rows: " & GridDisplayFunctions2.RowTotal
    End Sub
    Private Sub ListForm_Deactivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Deactivate
        AppServices.Forms.MainForm2.FilterButton.Enabled = False
        AppServices.Forms.MainForm2.CustomizeButton.Enabled = False
        AppServices.Forms.MainForm2.ReportViewerButton.Enabled = False
        AppServices.Forms.MainForm2.RefreshButton.Enabled = False
        AppServices.Forms.MainForm2.FindButton.Enabled = False
        AppServices.Forms.MainForm2.ExportButton.Enabled = False
        AppServices.Forms.MainForm2.EmailButton.Enabled = False
        AppServices.Forms.MainForm2.PublishButton.Enabled = False
        AppServices.Forms.MainForm2.RowCountLabel.Text = ""
    End Sub

    ''' <summary>
    ''' Disables the shared grid controls through GridDisplayFunctions2 as the form closes.
    ''' </summary>
    Private Sub ListForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        GridDisplayFunctions2.SetControlsEnabled(False)
    End Sub
    Private Sub ListForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        AppPaths.AppPaths.ToStopConfigTable = False
        Me.WindowState = FormWindowState.Maximized
        AppServices.Forms.MainForm2.RowCountLabel.Text = ""
    End Sub

    ''' <summary>
    ''' With On Error GoTo and Resume Next, a failing statement is logged and skipped, so
    ''' LockWindowUpdate(0) and LoadReportData are still reached after an error.
    ''' </summary>
    Private Sub ListForm_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        On Error GoTo err1
        Me.Refresh()
        Dim hWnd As IntPtr = Me.Handle
        ' Freezes redraw of this window while panels and texts change; LockWindowUpdate(0) further
        ' down releases it.
        GridDisplayFunctions2.LockWindowUpdate(hWnd.ToInt32)
        TxtReportName.Text = ReportContext.GetReportName()
        Me.Text = ReportContext.GetReportName() & " - [" & ReportContext.GetUrl() & "]"
        ' Panel layout depends on the report name. Names not listed here keep the designer's panel
        ' visibility, and mintdays stays 0 for them.
        Select Case ReportContext.GetReportName()
            Case "List Summary", "List General Settings", _
                 "List Columns", "List Views", _
                 "File Types", "List Permissions", _
                 "List Item Summary", "List Folders Security", _
                 "List Item Security", "Version History (Library only)"
                GroupByPanel.Visible = True
                ' FillGroupByComboWithFieldsForListSummary needs at least one column name for the
                ' report, since it reads Items(0).
                FillGroupByComboWithFieldsForListSummary()

            Case "Checked Out Documents (Library only)", "List Hits", _
                 "List Visits"
                GroupByPanel.Visible = True
                DaysPanel.Visible = True
                mintdays = 30
                FillGroupByComboWithFieldsForListSummary()

            Case "Newly Added Items", "Last Modified Items", _
                 "Last Deleted Items", "List Activity", _
                 "List Transaction"
                GroupByPanel.Visible = True
                DaysPanel.Visible = True
                ReportAvailableSinceDatePanel.Visible = True
                FillGroupByComboWithFieldsForListSummary()

            Case "Audit – Visited Items", "Audit – Updated Items", _
                 "Audit – Copied Items", "Audit – Renamed Items", _
                 "Audit – Checked-In Items", "Audit – Checked-Out Items", _
                 "Audit – Deleted Items", "Audit – Restored Items", _
                 "Audit – Profile Changed"
                GroupByPanel.Visible = True
                DaysPanel.Visible = True
                mintdays = 90
                FillGroupByComboWithFieldsForListSummary()

            Case "List Workflow Settings", "List Workflow Status - Completed", _
                 "List Workflow Status - In Progress", "List Workflow Status - Not Started", _
                 "List Workflow Status - Failed", "List Workflow Status - Error Occurred", _
                 "List Workflow Status - Canceled"
                GroupByPanel.Visible = True
                FillGroupByComboWithFieldsForListSummary()
                DaysPanel.Visible = False

            ' Monthly usage shows a month range instead of days and has no group-by; LblLast stays
            ' empty until a month range is displayed.
            Case "List Hits - Monthly Usage"
                GroupByPanel.Visible = False
                DaysPanel.Visible = True
                LblDateRange.Text = "Month range:"
                LblLast.Text = ""
                LblLast.Refresh()
        End Select

        If ReportContext.GetScope() = 1 Then
            TxtScope.Text = "All lists in the connected site and its sub-sites"

        ElseIf ReportContext.GetScope() = 2 Then
            TxtScope.Text = "All lists in the connected site"

        ElseIf ReportContext.GetScope() = 3 Then
            TxtScope.Text = "Connected list only"
        Else
            TxtScope.Text = ""

        End If

        ' Scope text and URL are copied into shared AppPaths fields exactly as shown on this form.
        AppPaths.AppPaths.ScopeTextFromPlanner = TxtScope.Text
        TxtURL.Text = ReportContext.GetUrl()
        AppPaths.AppPaths.URLTextFromPlanner = TxtURL.Text
        GridDisplayFunctions2.LockWindowUpdate(0)
        ' Lets the unlocked window paint before LoadReportData runs on this same thread.
        Application.DoEvents()
        AppPaths.AppPaths.useDays = True
        LoadReportData()
        Exit Sub
err1:
        ErrorLog.ActiveErrorLogWriter.WriteToLog("ListForm", "ListForm_Shown()", Err.Number & vbTab & Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' Builds the grid SQL into Query and returns it. A FilterTable row for this category and
    ''' report means a saved filter: the first row's field, operator and value go to
    ''' MakeFilterQuery2 and the main form's Go button is shown. Otherwise a plain SELECT of the
    ''' MakeListGroupByFields columns is built and Go is hidden. isSTSExecuted only matters for List
    ''' Visits; isNeedToCalculate False skips the Total Hits update and leaves the GROUP BY list
    ''' empty.
    ''' </summary>
    Public Function BuildQuery(Optional ByVal isSTSExecuted As Boolean = False, Optional ByVal isNeedToCalculate As Boolean = True) As String
        On Error GoTo err1
        Dim objtemp As New SqlConnection
        Dim rstQueries As DataTable = Nothing
        Dim strGroupBy As String = Nothing
        Dim strTotalHitsGroupBy As String = ""
        Dim strGroupByFields As String = ""
        Dim strSTSGroupBy As String = ""
        Dim RowFilter As DataRow
        Dim strGroupbyName As String

        Dim objConnectionInfo As AppPaths.AppPaths.ConnectionInfo = AppPaths.AppPaths.GetConnectionInfo()
        objtemp = DatabaseHelper.OpenConnection(objConnectionInfo.strSQLConnection, False, "", "ListForm-MakeQuery()")
        ' Records the combo choice in DatabaseHelper; UpdateVisitCounts switches on this value.
        DatabaseHelper.SelectedPageName = CmbGrpBy.Text
        If Not objtemp Is Nothing Then
            If objtemp.State = ConnectionState.Open Then
                ' Single quotes in the category and name are doubled so they stay inside the SQL
                ' literals.
                rstQueries = DatabaseHelper.GetDataTable( _
                        "SELECT * FROM FilterTable WHERE [Report Category]='" & Replace(ReportContext.GetReportCategory(), "'", "''") & _
                        "' AND [Report Name]='" & Replace(ReportContext.GetReportName(), "'", "''") & "'", objtemp, "ListForm-MakeQuery()")
                If Not rstQueries Is Nothing Then
                    If rstQueries.Rows.Count > 0 Then
                        ' isFromPaint True is forwarded to GetSTSReportFields. strSTSGroupBy comes
                        ' back holding the Total Hits sum expression for monthly usage reports and
                        ' stays empty for the other reports.
                        strGroupBy = MakeListGroupByFields("", True, strSTSGroupBy)
                        If isNeedToCalculate Then
                            ' Keeps the unmodified sum expression so the GROUP BY step below can
                            ' strip it back out of the column list.
                            strTotalHitsGroupBy = strSTSGroupBy
                            strGroupByFields = strGroupBy

                            'Remove Total Hits in group by for STS rule
                            strSTSGroupBy = strSTSGroupBy.Replace("as [Total Hits]", "")
                            ' When strSTSGroupBy holds the form GetSelectedMonths builds, such as
                            ' " (Select [A]+[B] as [Total Hits]) ", the Replace calls turn it
                            ' into " Update SiteMonthlyHitsTable Set [Total Hits]=( [A]+[B] ) ".
                            ' That writes the sum of the chosen month columns into [Total Hits] on
                            ' every row before the report is read. The "[Total Hits]= " that
                            ' MakeListGroupByFields puts in front is dropped first.
                            strSTSGroupBy = strSTSGroupBy.Replace("[Total Hits]= (Select", "(Select")
                            strSTSGroupBy = strSTSGroupBy.Replace("(Select", "Update SiteMonthlyHitsTable Set [Total Hits]=(")
                            DatabaseHelper.ExecuteCommand(strSTSGroupBy, objtemp, "makequery -STS filter")
                        End If
                        GridDisplayFunctions2.FilterText = strGroupBy
                        ' Only the first saved filter row is applied, even when several match.
                        RowFilter = rstQueries.Rows(0)

                        Query = GridDisplayFunctions2.MakeFilterQuery2(_fullrptname, GridDisplayFunctions2.FilterText, _
                                                                    RowFilter("Field Name").ToString() _
                                                                    , RowFilter("Operator").ToString(), RowFilter("Value").ToString, False)

                        AppServices.Forms.MainForm2.cmdGo.Visible = True
                    Else


                        ' This local is passed to ConstructSelectQueryWithGroupByFields, while
                        ' MakeListGroupByFields gets a separate literal, so this path always sorts
                        ' List Visits with the [Item URL] branch.
                        strGroupbyName = "[Item URL]"
                        strGroupBy = MakeListGroupByFields("", False, strSTSGroupBy)
                        ConstructSelectQueryWithGroupByFields(isSTSExecuted, strGroupbyName, strGroupBy)
                        If isNeedToCalculate Then

                            strTotalHitsGroupBy = strSTSGroupBy
                            strGroupByFields = strGroupBy


                        End If
                        GridDisplayFunctions2.FilterText = strGroupBy
                        AppServices.Forms.MainForm2.cmdGo.Visible = False

                    End If
                End If


                ' List Visits keeps its ORDER BY query as built. For other reports the sum is
                ' taken out of the column list before it becomes the GROUP BY list. Example: "[Web
                ' URL],[Total Hits]= (Select [A]+[B] as [Total Hits]) , [A]" with the sum "
                ' (Select [A]+[B] as [Total Hits]) " loses the sum, then the "=" is dropped,
                ' leaving "[Web URL],[Total Hits], [A]".
                If ReportContext.GetReportName() <> "List Visits" Then
                    ' The form built by MakeListGroupByFields when blIsList is set starts with
                    ' "[Total Hits]=", so the whole assignment is swapped for the bare column
                    ' name.
                    If strTotalHitsGroupBy.Contains("[Total Hits]=") Then
                        strGroupByFields = strGroupByFields.Replace(strTotalHitsGroupBy, "[Total Hits]")
                    Else
                        strGroupByFields = strGroupByFields.Replace(strTotalHitsGroupBy, "")
                        strGroupByFields = strGroupByFields.Replace("=", "")
                    End If
                    If Query IsNot Nothing Then
                        If Not String.IsNullOrEmpty(Me.Query) Then
                            If strGroupByFields IsNot Nothing Then
                                If Not String.IsNullOrEmpty(strGroupByFields) Then
                                    Query = Query & " GROUP BY " & strGroupByFields

                                End If

                            End If

                        End If

                    End If
                End If


            End If

        End If

        If Not rstQueries Is Nothing Then
            rstQueries.Dispose()
            rstQueries = Nothing
        End If

        If Not objtemp Is Nothing Then
            objtemp.Close()
            objtemp.Dispose()
            objtemp = Nothing
        End If
        ' Returns the Query field, so a caller assigning the result gets the same value BuildQuery
        ' already stored there.
        BuildQuery = Query
        Exit Function
' Resume Next continues after the failing statement, so one failed step does not skip the cleanup
' of the table and connection.
err1:
        ErrorLog.ActiveErrorLogWriter.WriteToLog("ListForm", "MakeQuery()", Err.Number & vbTab & Err.Description)
        Resume Next
    End Function

    ''' <summary>
    ''' Builds the no-filter SELECT into Query. For List Visits it sorts by server, then the group
    ''' column, then tie-break columns chosen by that column, and builds nothing when isSTSExecuted
    ''' is True or the column is not one of the three handled forms. Every other report selects the
    ''' given fields from _fullrptname.
    ''' </summary>
    Private Sub ConstructSelectQueryWithGroupByFields(ByVal isSTSExecuted As Boolean, ByVal strGroupbyname As String, ByVal strFields As String)
        Try
            If ReportContext.GetReportName() = "List Visits" Then
                If Not isSTSExecuted Then
                    If strGroupbyname = "[Visited Date]" Or strGroupbyname = "[Visited By]" Then
                        Query = "SELECT " & strFields & " FROM " & _fullrptname & " order by [Front-end Web Server], " & strGroupbyname & ", [Item URL]"
                    ElseIf strGroupbyname = "[Item URL]" Then
                        Query = "SELECT " & strFields & " FROM " & _fullrptname & " order by [Front-end Web Server], " & strGroupbyname & " , [Item Visit URL]"
                    ElseIf strGroupbyname = "[Item Name]" Then
                        Query = "SELECT " & strFields & " FROM " & _fullrptname & " order by [Front-end Web Server], " & strGroupbyname & " , [Item ID],[Item URL],[Item Visit URL]"
                    End If
                End If
            Else
                ' Example: an empty field list gives "SELECT * FROM " followed by the table name.
                Query = "SELECT " & CStr(IIf(strFields = "", "*", strFields)) & " FROM " & _fullrptname
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ListForm", "ConstructSelectQueryWithGroupByFields()", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Reloads the report with the current day setting: clears any month range and the grid,
    ''' rebuilds the audit report object, then binds the grid from BuildQuery.
    ''' </summary>
    Public Sub LoadReportData()
        On Error GoTo err1
        ' Clearing the month range lets GetSTSReportFields choose its own start and end months on
        ' this load.
        SessionState.StartMonth = ""
        SessionState.EndMonth = ""
        ' With this False, MakeListGroupByFields limits the monthly columns to indices 0 to 11.
        AppPaths.AppPaths.IsSelectAllListsReportsForAdmin = False
        ListGrid.DataSource = Nothing
        If ShowsDataSinceDate Then
            LblReportAvailableSinceDate.Text = ""
        End If
        ' CreateAuditReport reads AppPaths.reportdays, so _days has to be copied there first.
        AppPaths.AppPaths.reportdays = _days

        Dim objConnectionInfo As AppPaths.AppPaths.ConnectionInfo = AppPaths.AppPaths.GetConnectionInfo()
        ' The factory result is cast to CachedItem; MakeQuery(False, False) runs on it before the
        ' grid query is built, and its RefFromDate is read after binding.
        Dim objAuditReport As CachedItem = CType(ReportDataFactory.CreateAuditReport(objConnectionInfo.strSQLConnection, ReportContext.GetReportCategory(), ReportContext.GetScope(), ReportContext.GetUrl(), ReportContext.GetUrlRecursiveAll(), AppPaths.AppPaths.reportdays, False, False, ""), CachedItem)
        objAuditReport.SetListName(TxtReportName.Text)

        With objAuditReport
            .MakeQuery(False, False)
        End With

        ' Must come before BuildQuery, whose SELECT reads FROM _fullrptname.
        _fullrptname = DataTableSchemas.Filters(ReportContext.GetReportCategory(), ReportContext.GetReportName())
        Query = BuildQuery(False, True)

        BindGrid(Query)
        If ShowsDataSinceDate Then
            DataSinceDate = objAuditReport.RefFromDate
            LblReportAvailableSinceDate.Text = DataSinceDate
        End If
        objAuditReport = Nothing
        Me.Refresh()
        Exit Sub

' Errors are logged and the next statement runs, so the grid can still be bound after an earlier
' step failed.
err1:
        ErrorLog.ActiveErrorLogWriter.WriteToLog("ListForm", "GetListReportData()", Err.Number & vbTab & Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' Holds the report's data-since date, taken from the audit report's RefFromDate after each
    ''' load.
    ''' </summary>
    Public Property DataSinceDate() As Date
        Get
            Return _lastDate
        End Get
        Set(ByVal value As Date)
            _lastDate = value
        End Set
    End Property

    ''' <summary>
    ''' Reruns the report. For monthly usage with no accepted month range, the month SELECT is
    ''' rebuilt from the current SessionState months, or the rights message is shown and nothing
    ''' runs when no month columns were read. The rest mirrors LoadReportData but reads the day
    ''' count from AppPaths.reportdays instead of _days.
    ''' </summary>
    Private Sub CmdGo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdGo.Click
        ListGrid.DataSource = Nothing
        Dim _objAuditReport As CachedItem
        If GroupByOptionsProvider.IsMonthlyUsageReport(ReportContext.GetReportName()) Then
            Try
                If Not _isSTSExecuted Then
                    If SessionState.MonthColumns IsNot Nothing AndAlso SessionState.MonthColumns.Count > 0 Then
                        GetSelectedMonthsForSTSReports()
                    Else
                        MsgBox("Ensure '" & Environment.UserDomainName & "\" & Environment.UserName & "' has the following rights at Site level and List level: " & vbNewLine & "- Manage Lists" & vbNewLine & "- View Items" & vbNewLine & "- Browse Directories" & vbNewLine & "- View Pages" & vbNewLine & "- View Usage Data", MsgBoxStyle.Exclamation, AppPaths.AppPaths.GetAppIdentity().ApplicationName)
                        Exit Sub
                    End If
                End If
            Catch ex As Exception

            End Try
        End If

        If ShowsDataSinceDate Then
            LblReportAvailableSinceDate.Text = ""
        End If
        ' Exceptions in this block are dropped without logging; Finally still releases the report
        ' object and repaints.
        Try
            _objAuditReport = CType(ReportDataFactory.CreateAuditReport(AppPaths.AppPaths.GetConnectionInfo().strSQLConnection, _
                                                                            ReportContext.GetReportCategory(), _
                                                                            ReportContext.GetScope(), _
                                                                            ReportContext.GetUrl(), _
                                                                            ReportContext.GetUrlRecursiveAll(), _
                                                                            AppPaths.AppPaths.reportdays, _
                                                                            False, False, ""), CachedItem)
            _objAuditReport.SetListName(TxtReportName.Text)
            With _objAuditReport
                .MakeQuery(False, False)
            End With
            _fullrptname = DataTableSchemas.Filters(ReportContext.GetReportCategory(), ReportContext.GetReportName())
            ' After a month range was accepted through ModifySTSMonthRange, this report's
            ' ReportCustomizeTable rows are deleted and IsReportCustomized cleared, and the month
            ' SELECT kept in _allListsFromURLForList is bound as it stands; otherwise BuildQuery
            ' builds the query. This check passes an empty name, unlike the one at the top that
            ' passes the report name.
            If GroupByOptionsProvider.IsMonthlyUsageReport("") Then
                If _isSTSExecuted Then
                    Dim dbconn As SqlConnection = Nothing
                    Try
                        dbconn = DatabaseHelper.OpenConnection(AppPaths.AppPaths.GetConnectionInfo().strSQLConnection, False, "", "")
                        If Not dbconn Is Nothing Then
                            If dbconn.State = ConnectionState.Open Then
                                DatabaseHelper.ExecuteCommand("Delete from ReportCustomizeTable WHERE [Report Name]='" & Replace(ReportContext.GetReportName(), "'", "''") & "'", dbconn, "")
                                AppPaths.AppPaths.IsReportCustomized = False
                            End If
                        End If
                    Catch ex As Exception
                    Finally
                        If Not dbconn Is Nothing Then
                            dbconn.Close()
                            dbconn = Nothing
                        End If
                    End Try
                    Query = _allListsFromURLForList
                Else
                    Query = BuildQuery(False, True)
                End If

            Else
                Query = BuildQuery(False, True)
            End If
            BindGrid(Me.Query)
            If ShowsDataSinceDate Then
                DataSinceDate = _objAuditReport.RefFromDate
                LblReportAvailableSinceDate.Text = DataSinceDate
            End If
        Catch
        Finally
            _objAuditReport = Nothing
            Me.Refresh()
        End Try

    End Sub

    ''' <summary>
    ''' Loads the pipe-separated group-by columns for the report into CmbGrpBy. Example:
    ''' "Title|Author" gives two items, Tag "Title" and index 0. Tag is set before SelectedIndex, so
    ''' the SelectedIndexChanged this raises finds Tag equal to Text and starts no group-by run
    ''' during setup.
    ''' </summary>
    Private Sub FillGroupByComboWithFieldsForListSummary()
        CmbGrpBy.Items.Clear()
        Dim tmpReportColumnName As String = ""
        Dim columnNames() As String = Nothing
        tmpReportColumnName = GroupByOptionsProvider.WebApplicationGroupByFields(ReportContext.GetReportName(), False)
        If tmpReportColumnName <> "" Then
            columnNames = Split(tmpReportColumnName, "|")
            If Not columnNames Is Nothing Then
                Dim i As Integer
                For i = 0 To UBound(columnNames)
                    CmbGrpBy.Items.Add(columnNames(i).ToString())
                Next i
            End If
        End If
        ' Items(0) is read even when no column names came back, so the combo must hold at least
        ' one item here.
        CmbGrpBy.Tag = CmbGrpBy.Items(0).ToString()
        CmbGrpBy.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Returns the comma-separated, bracketed column list for the grid SELECT. List Visits without
    ''' customization gets a fixed list; monthly usage takes GetReportFields2(True) or, when empty,
    ''' the month columns from GetSTSReportFields; other reports take GetReportFields2(False).
    ''' strtempGroupby is appended to and handed back ByRef with the Total Hits sum. On an error the
    ''' handler logs and the function ends with no Resume, returning Nothing.
    ''' </summary>
    Private Function MakeListGroupByFields(Optional ByRef strGroupbyName As String = "", Optional ByVal isFromPaint As Boolean = False, Optional ByRef strtempGroupby As String = "") As String
        On Error GoTo err1
        Dim strTempGrpBy() As String = Nothing
        Dim strTemp As String = ""
        Dim blalldata As Boolean = False
        Dim blIsList As Boolean = False
        Dim strGroupBy As String = ""

        ' IsMonthlyUsageReport is called with an empty name here, unlike the check in CmdGo_Click
        ' that passes the report name.
        blalldata = GroupByOptionsProvider.IsMonthlyUsageReport("")
        ' Checks AppPaths.ReportName rather than ReportContext; a customized List Visits report
        ' falls through to the general branches.
        If AppPaths.AppPaths.ReportName = "List Visits" And Not AppPaths.AppPaths.IsReportCustomized Then
            strTemp = MakeListGroupByFieldsForListVisitsReport(strGroupbyName)
        Else
            If blalldata Then
                strGroupBy = GridDisplayFunctions2.GetReportFields2(True)
                If String.IsNullOrEmpty(strGroupBy) Then
                    ' IsSelectAllListsReportsForAdmin selects every month column; otherwise
                    ' indices 0 to 11 are used, which needs at least twelve columns.
                    If AppPaths.AppPaths.IsSelectAllListsReportsForAdmin Then
                        strGroupBy = GetSTSReportFields(0, SessionState.MonthColumns.Count - 1, strtempGroupby, isFromPaint)
                    Else
                        strGroupBy = GetSTSReportFields(0, 11, strtempGroupby, isFromPaint)
                    End If


                Else
                    LblLast.Text = ""
                End If
                ' A pipe-separated or customized list is split and rebuilt by the loop below,
                ' while a single field string is used as it is. blIsList marks lists whose Total
                ' Hits is recomputed from the hyphenated columns.
                If strGroupBy.Contains("|") Or AppPaths.AppPaths.IsReportCustomized Then
                    strTempGrpBy = Split(strGroupBy, "|")
                    If strGroupBy.Contains("Total Hits") AndAlso strGroupBy.Contains("-") Then
                        blIsList = True
                    Else
                        blIsList = False
                    End If
                Else
                    strTemp = strGroupBy
                    If strGroupBy.Contains("Total Hits") AndAlso strGroupBy.Contains("-") Then
                        blIsList = True
                    Else
                        blIsList = False
                    End If
                End If
            Else
                strGroupBy = GridDisplayFunctions2.GetReportFields2(False)
                If strGroupBy <> "" Then
                    strTempGrpBy = Split(strGroupBy, "|")
                    Select Case ReportContext.GetReportName()
                        Case "Last Deleted Items" _
                        , "List Summary", "List General Settings", _
                            "List Columns", "List Views", _
                            "File Types", "List Permissions", _
                            "List Hits", "List Item Summary", "List Folders Security", _
                            "List Item Security", "Version History (Library only)", _
                            "Newly Added Items", "Last Modified Items", _
                             "Checked Out Documents (Library only)", "List Visits", _
                             "Audit – Visited Items", "Audit – Updated Items", _
                             "Audit – Copied Items", "Audit – Renamed Items", _
                             "Audit – Checked-In Items", "Audit – Checked-Out Items", _
                             "Audit – Deleted Items", "Audit – Restored Items", _
                             "Audit – Profile Changed", "List Activity", _
                             "List Transaction", "List Workflow Settings", "List Workflow Status - Completed", _
                             "List Workflow Status - In Progress", "List Workflow Status - Not Started", _
                            "List Workflow Status - Failed", "List Workflow Status - Error Occurred", _
                            "List Workflow Status - Canceled"
                            ' Puts the chosen group-by column first; the loop below skips it so it
                            ' is not listed twice.
                            strTemp = "[" & CmbGrpBy.Text & "], "
                        Case Else
                            strTemp = ""
                    End Select
                End If
            End If
        End If
        If Not strTempGrpBy Is Nothing Then

            ' Example for a non-monthly report: fields "Title|Created|Author" with "Created"
            ' chosen give "[Created], [Title], [Author]" once the trailing ", " is cut.
            For i As Integer = 0 To UBound(strTempGrpBy)
                Dim strtemp1 As String = ""
                strtemp1 = strTempGrpBy(i).ToString()
                If strtemp1 <> CmbGrpBy.Text Then
                    If blIsList AndAlso strtemp1.Contains("-") Then
                        strtempGroupby = strtempGroupby & "[" & strtemp1 & "]+"
                    End If
                    strTemp = strTemp & "[" & strtemp1 & "], "
                End If
            Next
            ' Example with blIsList: items "List Name|Total Hits|M-1|M-2" build the sum
            ' "[M-1]+[M-2]", and "[Total Hits]" in the list becomes "[Total Hits]= (Select
            ' [M-1]+[M-2] as [Total Hits]) ", which BuildQuery later finds by its "[Total Hits]="
            ' prefix.
            If blIsList Then
                If strtempGroupby.EndsWith("+") Then strtempGroupby = strtempGroupby.Remove(strtempGroupby.Length - 1)
                strtempGroupby = "[Total Hits]= (Select " & strtempGroupby & " as [Total Hits]) "
                strTemp = strTemp.Replace("[Total Hits]", strtempGroupby)
            End If

            If strTemp.EndsWith(", ") Then strTemp = Mid(strTemp, 1, Len(strTemp) - 2)
        End If

        Return strTemp
err1:
        ErrorLog.ActiveErrorLogWriter.WriteToLog("ListForm", "MakeListGroupByFields()", Err.Number & vbTab & Err.Description)
    End Function

    ''' <summary>
    ''' Gives the fixed List Visits column order for the chosen group-by column, always led by
    ''' [Front-end Web Server], and sets strGroupbyName to the bracketed combo text. Text outside
    ''' the four handled choices returns an empty list.
    ''' </summary>
    Private Function MakeListGroupByFieldsForListVisitsReport(ByRef strGroupbyName As String) As String
        Dim strGroupBy As String = ""
        Try
            If CmbGrpBy.Text = "Item Name" Then
                strGroupBy = "[Front-end Web Server],[Item Name],[Item ID],[Total Visit Count],[Item URL],[Item Visit URL],[Visit Count],[Action],[Visited By],[Visited Date],[Visited Time]"

            ElseIf CmbGrpBy.Text = "Item URL" Then
                strGroupBy = "[Front-end Web Server],[Item URL],[Item ID],[Total Visit Count],[Item Name],[Item Visit URL],[Visit Count],[Action],[Visited By],[Visited Date],[Visited Time]"

            ElseIf CmbGrpBy.Text = "Visited By" Then
                strGroupBy = "[Front-end Web Server],[Visited By],[Total Visit Count],[Item URL],[Item Name],[Item ID],[Visit Count],[Action],[Item Visit URL],[Visited Date],[Visited Time]"

            ElseIf CmbGrpBy.Text = "Visited Date" Then
                strGroupBy = "[Front-end Web Server],[Visited Date],[Total Visit Count],[Item URL],[Item Name],[Item ID],[Visit Count],[Action],[Item Visit URL],[Visited By],[Visited Time]"

            End If
            strGroupbyName = "[" & CmbGrpBy.Text & "]"

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ListForm", "GetGroupByFieldsForListVisitsReoprt()", ex.Message)
        End Try
        Return strGroupBy
    End Function

    ''' <summary>
    ''' Fills ListGrid with the flag False, zeros and an empty column name, the form used for a
    ''' plain load; the group-by and header-click paths pass other values.
    ''' </summary>
    Public Sub BindGrid(ByVal strSQL As String)
        GridDisplayFunctions2.FillGrid(ListGrid, strSQL, False, 0, 0, "")
    End Sub

    ''' <summary>
    ''' Runs only when the selection differs from the Tag stored by the last group-by, so selecting
    ''' the same column again or the initial fill does nothing. The status updater's ProcessStart
    ''' leads to ApplyGroupBy, which rebuilds the _groupbyText that FillGrid uses with the chosen
    ''' column.
    ''' </summary>
    Private Sub CmbGrpBy_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmbGrpBy.SelectedIndexChanged
        On Error GoTo err1
        If CmbGrpBy.Tag <> CmbGrpBy.Text Then
            GroupByPocessStatusUpdater.StartProcess(Me, Nothing, Nothing)
            GridDisplayFunctions2.FillGrid(ListGrid, _groupbyText, True, 0, 0, CmbGrpBy.Text)
        End If
        Exit Sub
err1:
        ErrorLog.ActiveErrorLogWriter.WriteToLog("ListForm", "CmbGrpBy_SelectedIndexChanged()", Err.Number & vbTab & Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' Stores the new choice in Tag, rebuilds the query into _groupbyText (BuildQuery also
    ''' overwrites Query), and for List Visits recomputes the visit count columns. The marquee is
    ''' switched off here only on the List Visits path.
    ''' </summary>
    Public Sub ApplyGroupBy()
        On Error GoTo err1

        Dim columnName As String = ""
        GroupByPocessStatusUpdater.MarqueeStyle = True
        GroupByPocessStatusUpdater.OnProcessStatusUpdate(ReportContext.GetReportName() & " Report Group by - " & CmbGrpBy.Text)
        CmbGrpBy.Tag = CmbGrpBy.Text

        _groupbyText = BuildQuery(False, True)

        columnName = CmbGrpBy.Text
        If ReportContext.GetReportName() = "List Visits" Then
            DatabaseHelper.SelectedPageName = CmbGrpBy.Text
            UpdateVisitCounts()
            GroupByPocessStatusUpdater.MarqueeStyle = False

        End If
        Exit Sub
err1:
        ErrorLog.ActiveErrorLogWriter.WriteToLog("ListForm", "GroupBySelectedChangedEvent()", Err.Number & vbTab & Err.Description)
        Resume Next
    End Sub


    ''' <summary>
    ''' Recomputes [Total Visit Count] and [Visit Count] in the report table for the List Visits
    ''' column held in DatabaseHelper.SelectedPageName. On Error Resume Next covers the whole
    ''' method; Err is checked after each read and cleared before each update so that only that
    ''' statement's failure is logged.
    ''' </summary>
    Public Sub UpdateVisitCounts()
        On Error Resume Next
        Dim objTempDataTable As DataTable
        Dim objTempDataTable2 As DataTable
        Dim objTempDataTable3 As DataTable
        Dim objTempAdoCon As SqlConnection
        Dim strSQLQuery As String
        Dim strFullRptName As String = ""
        Err.Clear()
        Dim objTempDataTable4 As DataTable
        Dim objConnectionInfo As AppPaths.AppPaths.ConnectionInfo = AppPaths.AppPaths.GetConnectionInfo()
        objTempAdoCon = DatabaseHelper.OpenConnection(objConnectionInfo.strSQLConnection, False, "", "")
        strFullRptName = DataTableSchemas.Filters(ReportContext.GetReportCategory(), ReportContext.GetReportName())
        ' Both columns are nulled first so counts from a previous grouping do not remain on rows
        ' that no update below matches.
        strSQLQuery = "UPDATE " & strFullRptName & " SET [Visit Count] = null"
        DatabaseHelper.ExecuteCommand(strSQLQuery, objTempAdoCon, "1GetListItemsVisitsCount()")
        Err.Clear()
        strSQLQuery = "UPDATE " & strFullRptName & " SET [Total Visit Count] = null"
        DatabaseHelper.ExecuteCommand(strSQLQuery, objTempAdoCon, "2GetListItemsVisitsCount()")
        strSQLQuery = ""

        ' Visited Date gives Total per date and Visit per date and Item URL; Visited By does the
        ' same per user; Item Name gives Total per name and Item URL and Visit per name and Item
        ' Visit URL; any other choice gives Total per Item URL and Visit per Item URL and Item
        ' Visit URL.
        Select Case DatabaseHelper.SelectedPageName
            Case "Visited Date"
                objTempDataTable = DatabaseHelper.GetDataTable("Select [Visited Date], count([Visited Date]) as DatewiseHits from " & strFullRptName & " Group By [Visited Date]", objTempAdoCon, "")
                If Err.Number <> 0 Then
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("ListForm", "GetListItemsVisitsCount() - Open Recordset", Err.Number & vbTab & Err.Description)
                Else
                    If Not objTempDataTable Is Nothing Then
                        If objTempDataTable.Rows.Count > 0 Then
                            ' Example: three rows on one date, two with URL U1 and one with U2,
                            ' give Total Visit Count 3 on all three rows; the second pass then
                            ' gives Visit Count 2 on the U1 rows and 1 on the U2 row.
                            For Each objTempDataRow As DataRow In objTempDataTable.Rows
                                If Not IsDBNull(objTempDataRow("Visited Date").ToString()) Then
                                    strSQLQuery = "UPDATE " & strFullRptName & " SET [Total Visit Count] = " & objTempDataRow("DatewiseHits") & " WHERE [Visited Date] = '" & objTempDataRow("Visited Date") & "'"
                                    Err.Clear()
                                    DatabaseHelper.ExecuteCommand(strSQLQuery, objTempAdoCon, "GetListItemsVisitsCount(Visited Date1)")
                                    If Err.Number <> 0 Then
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog("ListForm", "GetListItemsVisitsCount() - Execute Query", Err.Number & vbTab & Err.Description & vbTab & strSQLQuery)
                                    End If
                                End If
                                strSQLQuery = ""
                            Next


                        End If
                    End If
                End If
                If Not objTempDataTable Is Nothing Then
                    objTempDataTable = Nothing
                End If
                objTempDataTable = DatabaseHelper.GetDataTable("Select [Item URL],[Visited Date], count([Visited Date]) as DatewiseHits from " & strFullRptName & " Group By [Visited Date],[Item URL]", objTempAdoCon, "")
                If Err.Number <> 0 Then
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("ListForm", "GetListItemsVisitsCount() - Open Recordset", Err.Number & vbTab & Err.Description)
                Else
                    If Not objTempDataTable Is Nothing Then
                        If objTempDataTable.Rows.Count > 0 Then
                            For Each objTempDataRow As DataRow In objTempDataTable.Rows
                                If Not IsDBNull(objTempDataRow("Visited Date").ToString()) Then
                                    strSQLQuery = "UPDATE " & strFullRptName & " SET [Visit Count] = " & objTempDataRow("DatewiseHits") & " WHERE [Visited Date] = '" & objTempDataRow("Visited Date") & "' and [Item URL] = " & StringFormat.Quotes(objTempDataRow("Item URL"))
                                    Err.Clear()
                                    DatabaseHelper.ExecuteCommand(strSQLQuery, objTempAdoCon, "GetListItemsVisitsCount(Visited Date2)")
                                    If Err.Number <> 0 Then
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog("ListForm", "GetListItemsVisitsCount() - Execute Query", Err.Number & vbTab & Err.Description & vbTab & strSQLQuery)
                                    End If
                                End If
                                strSQLQuery = ""
                            Next


                        End If
                    End If
                End If
                If Not objTempDataTable Is Nothing Then
                    objTempDataTable = Nothing
                End If
            Case "Visited By"
                objTempDataTable4 = DatabaseHelper.GetDataTable("Select [Visited By], count([Visited By]) as UserwiseHits from " & strFullRptName & " Group By [Visited By]", objTempAdoCon, "")
                If Err.Number <> 0 Then
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("ListForm", "GetListItemsVisitsCount() - Open Recordset", Err.Number & vbTab & Err.Description)
                Else
                    If Not objTempDataTable4 Is Nothing Then
                        If objTempDataTable4.Rows.Count > 0 Then
                            For Each objTempDataRow As DataRow In objTempDataTable4.Rows
                                If Not IsDBNull(objTempDataRow("Visited By").ToString()) Then
                                    ' Quotes in user names are doubled inline here, while the URL
                                    ' and name keys go through StringFormat.Quotes.
                                    strSQLQuery = "UPDATE " & strFullRptName & " SET [Total Visit Count] = " & objTempDataRow("UserwiseHits") & " WHERE [Visited By] = '" & objTempDataRow("Visited By").ToString().Replace("'", "''") & "'"
                                    Err.Clear()
                                    DatabaseHelper.ExecuteCommand(strSQLQuery, objTempAdoCon, "GetListItemsVisitsCount(Visited By1)")
                                    If Err.Number <> 0 Then
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog("ListForm", "GetListItemsVisitsCount() - Execute Query", Err.Number & vbTab & Err.Description & vbTab & strSQLQuery)
                                    End If
                                End If
                                strSQLQuery = ""
                            Next
                        End If
                    End If
                End If
                If Not objTempDataTable4 Is Nothing Then
                    objTempDataTable4 = Nothing
                End If
                objTempDataTable4 = DatabaseHelper.GetDataTable("Select [Item URL],[Visited By], count([Visited By]) as UserwiseHits from " & strFullRptName & " Group By [Visited By],[Item URL]", objTempAdoCon, "")
                If Err.Number <> 0 Then
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("ListForm", "GetListItemsVisitsCount() - Open Recordset", Err.Number & vbTab & Err.Description)
                Else
                    If Not objTempDataTable4 Is Nothing Then
                        If objTempDataTable4.Rows.Count > 0 Then
                            For Each objTempDataRow As DataRow In objTempDataTable4.Rows
                                If Not IsDBNull(objTempDataRow("Visited By").ToString()) Then
                                    strSQLQuery = "UPDATE " & strFullRptName & " SET [Visit Count] = " & objTempDataRow("UserwiseHits") & " WHERE [Visited By] = '" & objTempDataRow("Visited By").ToString().Replace("'", "''") & "' and [Item URL] = " & StringFormat.Quotes(objTempDataRow("Item URL"))
                                    Err.Clear()
                                    DatabaseHelper.ExecuteCommand(strSQLQuery, objTempAdoCon, "GetListItemsVisitsCount(Visited By2)")
                                    If Err.Number <> 0 Then
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog("ListForm", "GetListItemsVisitsCount() - Execute Query", Err.Number & vbTab & Err.Description & vbTab & strSQLQuery)
                                    End If
                                End If
                                strSQLQuery = ""
                            Next
                        End If
                    End If
                End If
                If Not objTempDataTable4 Is Nothing Then
                    objTempDataTable4 = Nothing
                End If
            Case "Item Name"
                objTempDataTable2 = DatabaseHelper.GetDataTable("Select [Item URL],[Item Name], count([Item Name]) as TitleHits from " & strFullRptName & " Group By [Item Name],[Item URL]", objTempAdoCon, "")
                If Err.Number <> 0 Then
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("ListForm", "GetListItemsVisitsCount() - Open Recordset", Err.Number & vbTab & Err.Description)
                Else
                    If Not objTempDataTable2 Is Nothing Then
                        If objTempDataTable2.Rows.Count > 0 Then
                            For Each objTempDataRow As DataRow In objTempDataTable2.Rows
                                ' Rows with an empty Item Name are skipped, so they keep the null
                                ' set by the reset above.
                                If objTempDataRow("Item Name").ToString() <> "" Then
                                    strSQLQuery = "UPDATE " & strFullRptName & " SET [Total Visit Count] = " & objTempDataRow("TitleHits") & " WHERE [Item Name] = " & StringFormat.Quotes(objTempDataRow("Item Name")) & " and [Item URL] = " & StringFormat.Quotes(objTempDataRow("Item URL"))
                                    Err.Clear()
                                    DatabaseHelper.ExecuteCommand(strSQLQuery, objTempAdoCon, "GetListItemsVisitsCount(Item Title1)")
                                    If Err.Number <> 0 Then
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog("ListForm", "GetListItemsVisitsCount() - Execute Query", Err.Number & vbTab & Err.Description & vbTab & strSQLQuery)
                                    End If
                                End If
                            Next

                        End If
                    End If

                End If
                If Not objTempDataTable2 Is Nothing Then
                    objTempDataTable2 = Nothing
                End If
                objTempDataTable2 = DatabaseHelper.GetDataTable("Select [Item Name],[Item Visit URL], count([Item Visit URL]) as TitleHits from " & strFullRptName & " Group By [Item Name],[Item Visit URL]", objTempAdoCon, "")
                If Err.Number <> 0 Then
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("ListForm", "GetListItemsVisitsCount() - Open Recordset", Err.Number & vbTab & Err.Description)
                Else
                    If Not objTempDataTable2 Is Nothing Then
                        If objTempDataTable2.Rows.Count > 0 Then
                            For Each objTempDataRow As DataRow In objTempDataTable2.Rows
                                If objTempDataRow("Item Name").ToString() <> "" Then
                                    strSQLQuery = "UPDATE " & strFullRptName & " SET [Visit Count] = " & objTempDataRow("TitleHits") & " WHERE [Item Name] = " & StringFormat.Quotes(objTempDataRow("Item Name")) & " and [Item Visit URL] = " & StringFormat.Quotes(objTempDataRow("Item Visit URL"))
                                    Err.Clear()
                                    DatabaseHelper.ExecuteCommand(strSQLQuery, objTempAdoCon, "GetListItemsVisitsCount(Item Title2)")
                                    If Err.Number <> 0 Then
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog("ListForm", "GetListItemsVisitsCount() - Execute Query", Err.Number & vbTab & Err.Description & vbTab & strSQLQuery)
                                    End If
                                End If
                                strSQLQuery = ""
                            Next

                        End If
                    End If
                End If
                If Not objTempDataTable2 Is Nothing Then
                    objTempDataTable2 = Nothing
                End If

            Case Else
                objTempDataTable3 = DatabaseHelper.GetDataTable("Select [Item URL], count([Item URL]) as Hits from " & strFullRptName & " Group By [Item URL]", objTempAdoCon, "")
                If Err.Number <> 0 Then
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("ListForm", "GetListItemsVisitsCount() - Open Recordset", Err.Number & vbTab & Err.Description)
                Else
                    If Not objTempDataTable3 Is Nothing Then
                        If objTempDataTable3.Rows.Count > 0 Then
                            For Each objTempDataRow As DataRow In objTempDataTable3.Rows
                                ' Rows with an empty Item URL are skipped and keep their null
                                ' count.
                                If objTempDataRow("Item URL").ToString() <> "" Then
                                    strSQLQuery = "UPDATE " & strFullRptName & " SET [Total Visit Count] = " & objTempDataRow("Hits") & " WHERE [Item URL] = " & StringFormat.Quotes(objTempDataRow("Item URL"))
                                    Err.Clear()
                                    DatabaseHelper.ExecuteCommand(strSQLQuery, objTempAdoCon, "GetListItemsVisitsCount(Item URL1)")
                                    strSQLQuery = ""
                                    If Err.Number <> 0 Then
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog("ListForm", "GetListItemsVisitsCount() - Execute Query", Err.Number & vbTab & Err.Description & vbTab & strSQLQuery)

                                    End If
                                End If
                            Next
                        End If
                    End If
                End If
                If Not objTempDataTable3 Is Nothing Then
                    objTempDataTable3 = Nothing
                End If
                objTempDataTable3 = DatabaseHelper.GetDataTable("Select [Item URL],[Item Visit URL], count([Item Visit URL]) as Hits from " & strFullRptName & " Group By [Item URL],[Item Visit URL]", objTempAdoCon, "")
                If Err.Number <> 0 Then
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("ListForm", "GetListItemsVisitsCount() - Open Recordset", Err.Number & vbTab & Err.Description)
                Else
                    If Not objTempDataTable3 Is Nothing Then
                        If objTempDataTable3.Rows.Count > 0 Then
                            For Each objTempDataRow As DataRow In objTempDataTable3.Rows
                                If objTempDataRow("Item URL").ToString() <> "" Then
                                    strSQLQuery = "UPDATE " & strFullRptName & " SET [Visit Count] = " & objTempDataRow("Hits") & " WHERE [Item Visit URL] = " & StringFormat.Quotes(objTempDataRow("Item Visit URL")) & " and [Item URL] = " & StringFormat.Quotes(objTempDataRow("Item URL"))
                                    Err.Clear()
                                    DatabaseHelper.ExecuteCommand(strSQLQuery, objTempAdoCon, "GetListItemsVisitsCount(Item URL2)")
                                    If Err.Number <> 0 Then
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog("ListForm", "GetListItemsVisitsCount() - Execute Query", Err.Number & vbTab & Err.Description & vbTab & strSQLQuery)

                                    End If
                                End If
                                strSQLQuery = ""
                            Next
                        End If
                    End If
                End If
                If Not objTempDataTable3 Is Nothing Then
                    objTempDataTable3 = Nothing
                End If
        End Select
        If Not objTempAdoCon Is Nothing Then
            objTempAdoCon.Close()
            objTempAdoCon = Nothing
        End If


    End Sub

    ''' <summary>
    ''' Custom cell painting applies to every report except List Visits and monthly usage; each
    ''' column index is passed to PaintGridCell with the same event arguments.
    ''' </summary>
    Private Sub ListGrid_CellPainting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellPaintingEventArgs) Handles ListGrid.CellPainting
        If Not (AppPaths.AppPaths.ReportName = "List Visits" Or GroupByOptionsProvider.IsMonthlyUsageReport("")) Then
            For index As Integer = 0 To ListGrid.Columns.Count - 1
                GridDisplayFunctions2.PaintGridCell(sender, index, e)
            Next
        End If


    End Sub

    ''' <summary>
    ''' For List Visits without customization, a header click refills the grid through FillGrid with
    ''' the clicked column and a mode of 1 when the grid is unsorted or 2 when sorted.
    ''' BuildQuery(True, ...) leaves Query unchanged for List Visits, so _groupbyText becomes the
    ''' query already shown.
    ''' </summary>
    Private Sub ListGrid_ColumnHeaderMouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles ListGrid.ColumnHeaderMouseClick
        If ReportContext.GetReportName() = "List Visits" Then
            If Not AppPaths.AppPaths.IsReportCustomized Then
                _groupbyText = BuildQuery(True, True)

                Dim refresh As Integer = 0
                If ListGrid.SortOrder = System.Windows.Forms.SortOrder.None Then
                    refresh = 1
                Else
                    refresh = 2

                End If

                GridDisplayFunctions2.FillGrid(ListGrid, _groupbyText, True, e.ColumnIndex, refresh, "")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Handles the status updater's ProcessStart, marks the run as cancelable and performs the
    ''' group-by.
    ''' </summary>
    Public Sub OnProcessStart(ByVal sender As Object, ByVal e As ProcessStartEventArgs) Handles GroupByPocessStatusUpdater.ProcessStart
        GroupByPocessStatusUpdater.CanCancel = True
        ApplyGroupBy()
    End Sub

    ''' <summary>
    ''' Non-monthly reports open the day or date range dialog and clear _isSTSExecuted; monthly
    ''' usage opens the month range dialog when month columns were read, or shows the rights message
    ''' otherwise.
    ''' </summary>
    Private Sub CmdModify_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdModify.Click
        If Not GroupByOptionsProvider.IsMonthlyUsageReport("") Then
            _isSTSExecuted = False
            ' Passes the report's day limit mintdays and the current _days as the dialog's
            ' starting point.
            Dim frmDateRange As ReportDaysDateRangeDialog = New ReportDaysDateRangeDialog(ReportContext.GetReportName(), mintdays, ReportContext.GetUrl(), _days)
            frmDateRange.ShowDialog()

            If frmDateRange.DialogResult = DialogResult.OK Then
                frmDateRange.Close()
                ' In days mode, the dialog's choice and ListForm_Shown's start, the panel shows a
                ' day count. Otherwise it shows explicit start and end dates in a wider panel.
                If AppPaths.AppPaths.useDays Then
                    DaysPanel.Width = 212
                    LblLast.Text = "Last " & frmDateRange.Days & " days"
                    ' CmdGo_Click passes AppPaths.reportdays, which the dialog has set; _days
                    ' reaches it again in LoadReportData.
                    If AppPaths.AppPaths.HasReportCustomizeTable Then

                        _days = frmDateRange.Days
                    Else
                        _days = AppPaths.AppPaths.reportdays
                    End If

                Else
                    DaysPanel.Width = 320
                    AppPaths.AppPaths.reportStartDate = frmDateRange.StartDate
                    AppPaths.AppPaths.reportEndDate = frmDateRange.EndDate
                    ' The end date is written before the start date in this label.
                    LblLast.Text = "Between " & AppPaths.AppPaths.reportEndDate & " and " & AppPaths.AppPaths.reportStartDate

                End If

                ' Moves focus to Go, since the new range only takes effect on the next run.
                If CmdGo.CanFocus Then
                    CmdGo.Focus()
                End If
            End If
            frmDateRange.Dispose()
            frmDateRange = Nothing
        Else
            If Not SessionState.MonthColumns Is Nothing AndAlso SessionState.MonthColumns.Count > 0 Then
                ModifySTSMonthRange()
            Else
                MsgBox("Ensure '" & Environment.UserDomainName & "\" & Environment.UserName & "' has the following rights at Site level and List level: " & vbNewLine & "- Manage Lists" & vbNewLine & "- View Items" & vbNewLine & "- Browse Directories" & vbNewLine & "- View Pages" & vbNewLine & "- View Usage Data", MsgBoxStyle.Exclamation, AppPaths.AppPaths.GetAppIdentity().ApplicationName)
                Exit Sub
            End If
        End If
    End Sub

    ''' <summary>
    ''' Asks for a month range, seeded with the last chosen texts. Both fields are cleared after the
    ''' dialog is built, so a cancel leaves them empty. On OK an empty combo falls back to
    ''' MonthColumns(0) or MonthColumns(11), which needs at least twelve columns; the range goes to
    ''' SessionState, the month SELECT is rebuilt and _isSTSExecuted is set so the next Go binds it.
    ''' </summary>
    Private Sub ModifySTSMonthRange()
        Dim frmdateRange As MonthRangeDialog = New MonthRangeDialog(_availableListsFromURLForList, _adminListStringOfConnectedSite)
        Try
            _availableListsFromURLForList = ""
            _adminListStringOfConnectedSite = ""
            If frmdateRange.ShowDialog() = DialogResult.OK Then
                _availableListsFromURLForList = frmdateRange.StartMonthCombo.Text
                _adminListStringOfConnectedSite = frmdateRange.EndMonthCombo.Text
                If String.IsNullOrEmpty(_availableListsFromURLForList) Then _availableListsFromURLForList = SessionState.MonthColumns(0)
                If String.IsNullOrEmpty(_adminListStringOfConnectedSite) Then _adminListStringOfConnectedSite = SessionState.MonthColumns(11)
                DaysPanel.Width = 320
                LblLast.Text = "Between " & _adminListStringOfConnectedSite & " and " & _availableListsFromURLForList
                SessionState.StartMonth = _availableListsFromURLForList
                SessionState.EndMonth = _adminListStringOfConnectedSite

                GetSelectedMonthsForSTSReports()
                _isSTSExecuted = True
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ListForm", "GetSTSReportMonthRange()", ex.Message)
        Finally
            frmdateRange.Dispose()
        End Try
    End Sub


    ''' <summary>
    ''' Returns the monthly usage select list for month columns startmonth to endmonth, with Total
    ''' Hits as their sum, and hands the sum expression back through strTotalHits. Example: columns
    ''' A, B, C with (0, 1) give " [Web URL],[Web Title],[List Name],[Total Hits]= (Select [A]+[B]
    ''' as [Total Hits]) , [A],[B]". With MonthColumns Nothing it returns an empty string.
    ''' </summary>
    Private Function GetSTSReportFields(ByVal startmonth As Integer, ByVal endmonth As Integer, Optional ByRef strTotalHits As String = "", Optional ByVal isFromGeneratePaint As Boolean = False) As String
        Dim strstsfields As String = ""
        Dim selectamonth As String = ""
        Try
            If Not SessionState.MonthColumns Is Nothing Then
                If SessionState.MonthColumns.Count > 0 Then selectamonth = GetSelectedMonths(startmonth, endmonth, strTotalHits)
                DaysPanel.Width = 320
                LblLast.Refresh()
                Try
                    ' When the range reaches the last column, the SessionState months are
                    ' overwritten from the indices; otherwise a range already in SessionState is
                    ' kept and only displayed. Display errors are swallowed.
                    If endmonth = SessionState.MonthColumns.Count - 1 Then
                        SessionState.StartMonth = SessionState.MonthColumns(startmonth)
                        SessionState.EndMonth = SessionState.MonthColumns(endmonth)
                        DisplayStartAndEndMonthsForSTSReports()
                    Else

                        If String.IsNullOrEmpty(SessionState.StartMonth) Or String.IsNullOrEmpty(SessionState.EndMonth) Then
                            SessionState.StartMonth = SessionState.MonthColumns(startmonth)
                            SessionState.EndMonth = SessionState.MonthColumns(endmonth)
                            DisplayStartAndEndMonthsForSTSReports()
                        Else
                            DisplayStartAndEndMonthsForSTSReports()
                        End If
                    End If
                Catch ex As Exception

                End Try
                strstsfields = " [Web URL],[Web Title],[List Name],[Total Hits]=" & strTotalHits & ", " & selectamonth

            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ListForm", "GetSTSReportFields()", ex.Message)

        End Try
        Return strstsfields
    End Function


    ''' <summary>
    ''' Builds the monthly SELECT into _allListsFromURLForList from SessionState.StartMonth and
    ''' EndMonth in whichever order they were picked. Example: month columns named c2 to c5 at
    ''' indices 2 to 5 give " SELECT [Web URL],[Web Title],[List Name],[Total Hits]= (Select
    ''' [c2]+[c3]+[c4]+[c5] as [Total Hits])  , [c2],[c3],[c4],[c5] FROM " followed by _fullrptname.
    ''' </summary>
    Private Sub GetSelectedMonthsForSTSReports()
        Dim startcomparedvalue As Integer = 0
        Dim endcomparedvalue As Integer = 0
        Dim strSelectedMonths As String = ""
        Dim strTotalHits As String = ""
        Try
            strSelectedMonths = ""
            _allListsFromURLForList = ""
            ' A month not found in MonthColumns gives -1, and indexing with it throws; the Catch
            ' logs it and the stored query stays empty.
            startcomparedvalue = SessionState.MonthColumns.IndexOf(SessionState.StartMonth)
            endcomparedvalue = SessionState.MonthColumns.IndexOf(SessionState.EndMonth)
            ' Swaps so startcomparedvalue holds the larger index; the loop then runs from the
            ' smaller index up to the larger.
            If endcomparedvalue > startcomparedvalue Then
                Dim temp As Integer = startcomparedvalue
                startcomparedvalue = endcomparedvalue
                endcomparedvalue = temp
            End If

            If startcomparedvalue = endcomparedvalue Or startcomparedvalue > endcomparedvalue Then
                For intCtr As Integer = endcomparedvalue To startcomparedvalue
                    Dim tempname As String = ""
                    tempname = "[" & SessionState.MonthColumns(intCtr) & "]"
                    strTotalHits = strTotalHits & tempname & "+"
                    strSelectedMonths = strSelectedMonths & "[" & SessionState.MonthColumns(intCtr) & "],"

                Next
            End If
            If strTotalHits.EndsWith("+") Then strTotalHits = strTotalHits.Remove(strTotalHits.Length - 1)
            strTotalHits = " (Select " & strTotalHits & " as [Total Hits]) "
            If strTotalHits.EndsWith("+") Then strTotalHits = strTotalHits.Remove(strTotalHits.Length - 1)
            If strSelectedMonths.EndsWith(",") Then strSelectedMonths = strSelectedMonths.Remove(strSelectedMonths.Length - 1)

            ' Uses _fullrptname as set by the last LoadReportData or CmdGo_Click run.
            _allListsFromURLForList = " SELECT [Web URL],[Web Title],[List Name],[Total Hits]=" & strTotalHits & " , " & strSelectedMonths & " FROM " & _fullrptname

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ListForm", "GetSelectedMonths()", ex.Message)
        End Try

    End Sub


    ''' <summary>
    ''' Lists month columns startcomparedvalue to endcomparedvalue as "[a],[b]" and appends their
    ''' sum to strTotalHits ByRef, wrapped as " (Select [a]+[b] as [Total Hits]) ". The sum is added
    ''' to whatever strTotalHits held on entry; a start index above the end index adds no column.
    ''' </summary>
    Private Function GetSelectedMonths(ByVal startcomparedvalue As Integer, ByVal endcomparedvalue As Integer, ByRef strTotalHits As String) As String
        Dim strSelectedMonths As String = ""

        Try
            If Not SessionState.MonthColumns Is Nothing AndAlso SessionState.MonthColumns.Count > 0 Then
                For intCtr As Integer = startcomparedvalue To endcomparedvalue
                    Dim tempname As String = ""
                    tempname = "[" & SessionState.MonthColumns(intCtr) & "]"
                    strTotalHits = strTotalHits & tempname & "+"

                    strSelectedMonths = strSelectedMonths & tempname & ","
                Next
                If strTotalHits.EndsWith("+") Then strTotalHits = strTotalHits.Remove(strTotalHits.Length - 1)
                strTotalHits = " (Select " & strTotalHits & " as [Total Hits]) "
                If strSelectedMonths.EndsWith(",") Then strSelectedMonths = strSelectedMonths.Remove(strSelectedMonths.Length - 1)
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ListForm", "GetSelectedMonths()", ex.Message)
        End Try
        Return strSelectedMonths
    End Function
    ''' <summary>
    ''' Writes the range to LblLast with the later month first. The year is read from character 4
    ''' onward and the month from the first three characters. Example: in the same year, start "Mar"
    ''' and end "Jan" give 3 above 1, so StartMonth is shown first. A year that does not convert
    ''' makes the Catch log and leaves the label unchanged.
    ''' </summary>
    Private Sub DisplayStartAndEndMonthsForSTSReports()
        Try
            Dim initialmonth, initialYear As String
            initialmonth = ""
            initialYear = ""
            Dim startYear As Integer = SessionState.StartMonth.Substring(4)
            Dim endYear As Integer = SessionState.EndMonth.Substring(4)
            If startYear > endYear Then
                LblLast.Text = "Between " & SessionState.StartMonth & " and " & SessionState.EndMonth
                Exit Sub
            ElseIf startYear = endYear Then
                initialmonth = SessionState.StartMonth.Substring(0, 3)
                initialYear = SessionState.EndMonth.Substring(0, 3)
                Dim startMonthindex As Integer = GetMonthName(initialmonth)
                Dim endmonthindex As Integer = GetMonthName(initialYear)
                If startMonthindex > endmonthindex Then
                    LblLast.Text = "Between " & SessionState.StartMonth & " and " & SessionState.EndMonth
                Else
                    LblLast.Text = "Between " & SessionState.EndMonth & " and " & SessionState.StartMonth
                End If
            Else
                LblLast.Text = "Between " & SessionState.EndMonth & " and " & SessionState.StartMonth
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ListForm", "DisplayStartAndEndMonthsForSTSReports()", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Maps English three-letter month abbreviations, case-sensitive, to 1 to 12; any other text
    ''' gives 0, which compares below every month.
    ''' </summary>
    Private Function GetMonthName(ByVal monthName As String) As Integer
        Dim value As Integer = 0
        Try
            Select Case monthName
                Case "Jan"
                    value = 1
                Case "Feb"
                    value = 2
                Case "Mar"
                    value = 3
                Case "Apr"
                    value = 4
                Case "May"
                    value = 5
                Case "Jun"
                    value = 6
                Case "Jul"
                    value = 7
                Case "Aug"
                    value = 8
                Case "Sep"
                    value = 9
                Case "Oct"
                    value = 10
                Case "Nov"
                    value = 11
                Case "Dec"
                    value = 12
            End Select

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("CommonFunctions", "GetMonthName()", ex.Message)
        End Try
        Return value
    End Function
End Class
