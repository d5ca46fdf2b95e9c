' Shows one site-level report in a maximized grid and lets the user regroup it, choose a day count
' or date range, or, for the three monthly usage reports, choose a month range. When the form is
' first shown it fills its header and picks which panels to show from the report name. It then
' calls LoadSiteReportData, which looks up the table name and passes the SELECT from BuildQuery to
' BindGrid. BuildQuery gets its column list from MakeSiteGroupByFields, applies a saved filter
' from FilterTable when one exists, and adds a GROUP BY over the same columns. A month range
' chosen through GetSTSReportMonthRange is kept in shared session fields and turned by
' GetSelectedMonths into mstrSelectedMonthsQuery, which GoButton_Click uses instead of BuildQuery
' while mValuesEntered is True. Activating and deactivating the form switches the main window's
' report toolbar on and off.
Imports System.Data.SqlClient
Imports Pelvera.Office.Application.WindowsManagement

Public Class SiteForm

    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Name of the database table behind the current report, looked up from the report category and
    ''' name whenever LoadSiteReportData or GoButton_Click runs. BuildQuery and GetSelectedMonths
    ''' put it after FROM, so it must be set before either builds a query.
    ''' </summary>
    Private mstrTableName As String

    '*************************************************
    ' Purpose : To Store the SQL Query
    '*************************************************
    Public CurrentQuery, PendingQuery As String

    '*************************************************
    ' Variable : mintNoOfDays
    ' Purpose  : Storing the value of No. of Days
    '************************************************* 
    Private mintNoOfDays As Integer = 7

    '*************************************************
    ' Variable: mValuesEntered 
    ' Purpose : To find whether the dates are enetered or not
    '************************************************* 
    Private mValuesEntered As Boolean = False

    '*************************************************
    ' Variable: mstrMonthBy_StartSTSColumn, mstrMonthBy_EndSTSColumn
    ' Purpose : To set values of start and end columns of STS reports seperately as,in change settings time
    ' default values were passed instead of the values set in the settings by the user (it was made as bug fixes 
    ' that have to be corrected in this version.
    '************************************************* 
    Private mstrSelectedMonthsQuery As String = ""
    ''' <summary>
    ''' These two values seed MonthRangeDialog on the next ModifyButton click.
    ''' GetSTSReportMonthRange empties them before the dialog opens and fills a blank one from the
    ''' month list when the user confirms.
    ''' </summary>
    Private mstrMonthBy_StartSTSColumn As String = ""
    Private mstrMonthBy_EndSTSColumn As String = ""

    ''' <summary>
    ''' The window state is set to Maximized after InitializeComponent, so it overrides the
    ''' designer's setting; SiteForm_Load sets it again.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        'Add any initialization after the InitializeComponent() call

        Me.WindowState = FormWindowState.Maximized

    End Sub

    ''' <summary>
    ''' The report name from this context chooses the panels in SiteForm_Shown and the
    ''' report-specific columns in MakeSiteGroupByFields. Its category and name also key the
    ''' FilterTable and table-name lookups.
    ''' </summary>
    Public Property Context() As AppGlobals.ReportContext = New AppGlobals.ReportContext()

    ''' <summary>
    ''' Runs on Activated, despite its name. While this form is the active child, the main window's
    ''' report toolbar is enabled and the row-count label shows GridDisplayFunctions2.RowTotal from
    ''' the last grid fill.
    ''' </summary>
    Private Sub ChangeControlsOnForm_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        AppLauncher.AppServices.Forms.MainForm2.FilterButton.Enabled = True
        AppLauncher.AppServices.Forms.MainForm2.CustomizeButton.Enabled = True
        AppLauncher.AppServices.Forms.MainForm2.ReportViewerButton.Enabled = True
        AppLauncher.AppServices.Forms.MainForm2.RefreshButton.Enabled = True
        AppLauncher.AppServices.Forms.MainForm2.EmailButton.Enabled = True
        AppLauncher.AppServices.Forms.MainForm2.FindButton.Enabled = True
        AppLauncher.AppServices.Forms.MainForm2.ExportButton.Enabled = True
        AppLauncher.AppServices.Forms.MainForm2.PublishButton.Enabled = True
        AppLauncher.AppServices.Forms.MainForm2.RowCountLabel.Text = "Number of rows: " & GridDisplayFunctions2.RowTotal

    End Sub

    ''' <summary>
    ''' Mirrors the Activated handler: on Deactivate every button enabled there is disabled again
    ''' and the row count is blanked, so these toolbar buttons do not stay live for a form that has
    ''' lost focus.
    ''' </summary>
    Private Sub ChangeControlsOnForm_ToolBarEnable(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Deactivate
        AppLauncher.AppServices.Forms.MainForm2.FilterButton.Enabled = False
        AppLauncher.AppServices.Forms.MainForm2.CustomizeButton.Enabled = False
        AppLauncher.AppServices.Forms.MainForm2.ReportViewerButton.Enabled = False
        AppLauncher.AppServices.Forms.MainForm2.RefreshButton.Enabled = False
        AppLauncher.AppServices.Forms.MainForm2.EmailButton.Enabled = False
        AppLauncher.AppServices.Forms.MainForm2.FindButton.Enabled = False
        AppLauncher.AppServices.Forms.MainForm2.ExportButton.Enabled = False
        AppLauncher.AppServices.Forms.MainForm2.PublishButton.Enabled = False
        AppLauncher.AppServices.Forms.MainForm2.RowCountLabel.Text = ""
    End Sub

    ''' <summary>
    ''' On closing, the shared grid controls are switched off through GridDisplayFunctions2 rather
    ''' than button by button.
    ''' </summary>
    Private Sub SiteForm_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        GridDisplayFunctions2.SetControlsEnabled(False)
    End Sub

    ''' <summary>
    ''' Resets a shared AppPaths flag and clears the row-count label before anything is bound; the
    ''' grid itself is filled later, from SiteForm_Shown.
    ''' </summary>
    Private Sub SiteForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        AppPaths.AppPaths.__n15855cf8f6847e122f40851d = False
        Me.WindowState = FormWindowState.Maximized
        AppLauncher.AppServices.Forms.MainForm2.RowCountLabel.Text = ""
    End Sub

    ''' <summary>
    ''' The setup runs on Shown rather than Load, so the form can paint (through Refresh and
    ''' DoEvents below) before LoadSiteReportData starts.
    ''' </summary>
    Private Sub SiteForm_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Shown
        ' Any statement that fails here is skipped and execution carries on with the next one.
        ' This includes a failure raised inside a called method that has no handler of its own, so
        ' a partly set-up form still goes on to load its data.
        On Error Resume Next
        Me.Refresh()

        'Display the report Name and URL in Heading
        ReportNameBox.Text = Context.GetReportName()
        ' The window title is the report name followed by the context's URL in square brackets.
        Me.Text = Context.GetReportName() & " - [" & Context.__n9ebc962ef89a3d498e5b5697() & "]"

        ' Scope codes 1 to 3 map to the three descriptions and any other value leaves the box
        ' empty; for example, a scope of 2 shows "Connected site and its sub-sites".
        If Context.GetScope() = 1 Then
            ScopeTextBox.Text = "All sites in web application"
        ElseIf Context.GetScope() = 2 Then
            ScopeTextBox.Text = "Connected site and its sub-sites"
        ElseIf Context.GetScope() = 3 Then
            ScopeTextBox.Text = "Connected site only"
        Else
            ScopeTextBox.Text = ""
        End If
        ' The scope text is kept in a shared AppPaths field as well as in the text box.
        AppPaths.AppPaths.__n10c63c5851a26f5fdee69a81 = ScopeTextBox.Text

        ' The columns are removed before the first bind, so FillGrid starts from an empty column
        ' set.
        SiteGrid.Columns.Clear()

        ' The report name decides the panels: group-by only; group-by plus date range; both plus
        ' the report-date panel; or, for the monthly reports, a month-range panel. Unlisted
        ' reports hide both the group-by and date-range panels.
        Select Case ReportNameBox.Text

            Case "Site Security", "Site Permission Levels", "Alerts", "Site Users", "Site Permissions", "Web Pages", _
                "Site Visitors", "List Templates", "Site Summary", "Site Group Settings", _
                "Invited Users - Feature Status", "Site Features"
                ' The combo must be filled before LoadSiteReportData runs, because
                ' MakeSiteGroupByFields reads GroupByCombo.Text to put the grouping column first.
                Show_SiteForm_With_GroupBy_ComboBox()
                GroupByPanel.Visible = True
                DateRangePanel.Visible = False

            ' Site User Logon and the audit reports also show the date-range panel, whose range
            ' ModifyButton_Click sets through the day or date dialog.
            Case "Site User Logon", "Audit - Page Visits", "Audit - Deleted Sites", "Audit - Deleted Lists", _
                 "Audit - Search", "Audit - Group Created", "Audit - Group Deleted", _
                "Audit - Group Member Added", "Audit - Group Member Deleted", "Audit - Permissions Changed", _
                "Audit - Permission Inheritance Changed", "Audit - Permission Level Added", _
                "Audit - Permission Level Modified", "Audit - Permission Level Deleted"

                Show_SiteForm_With_GroupBy_ComboBox()
                GroupByPanel.Visible = True
                DateRangePanel.Visible = True

            ' Site Activity also shows the report-date panel, which LoadSiteReportData and
            ' GoButton_Click can fill from FirstLogDate.
            Case "Site Activity"
                Show_SiteForm_With_GroupBy_ComboBox()
                GroupByPanel.Visible = True
                DateRangePanel.Visible = True
                ReportDatePanel.Visible = True
            ' The monthly reports reuse the date-range panel as a month range. The group-by combo
            ' is not filled for them, and GroupByPanel keeps whatever visibility it already has.
            Case "Page Hits - Monthly Usage", "Site Visitors - Monthly Usage", "Site Hits Summary - Monthly Usage"
                ' STS reports
                DateRangePanel.Visible = True
                DateRangeLabel.Text = "Month range:"
                LastLabel.Text = ""
            Case Else
                GroupByPanel.Visible = False
                DateRangePanel.Visible = False

        End Select

        'Display URL
        UrlTextBox.Text = Context.__n9ebc962ef89a3d498e5b5697()
        AppPaths.AppPaths.__n44e50735949f44cf15161f1c = UrlTextBox.Text
        ' DoEvents lets the header, panels and URL paint before the data load holds the UI thread.
        Application.DoEvents()
        ' This flag makes ModifyButton_Click present its result as "Last N days" rather than as a
        ' start date and an end date.
        AppPaths.AppPaths.__n3b4cc936d5da94ce3ace40f4 = True
        LoadSiteReportData()

    End Sub

    ''' <summary>
    ''' Loads the report from scratch: it resets the month-range state, builds a report data source
    ''' for the current context, then rebuilds and binds the query. Any exception is logged, and
    ''' because the DataSource is cleared early, a failure after that point leaves the grid empty.
    ''' </summary>
    Public Sub LoadSiteReportData()
        Dim ocn As AuditHelpers.ReportDataSource
        Try
            ' The session start and end months are emptied so no earlier selection carries over;
            ' GetDefaultMonthRangeForSTSReports sets them again from the month list while
            ' BuildQuery runs.
            AuditHelpers.SessionState.__n4f31bdb9eafa9efce7445fd2 = ""
            AuditHelpers.SessionState.EndMonth = ""
            ' With this flag False, MakeSiteGroupByFields uses month indexes 0 to 11 as its
            ' default instead of the whole month list.
            AppPaths.AppPaths.__n477c75a77b13cf3b8bc64025 = False
            SiteGrid.DataSource = Nothing
            ' The form's day count, 7 until ModifyButton_Click changes it, becomes the shared
            ' reportdays value passed to the factory below. GoButton_Click passes reportdays
            ' without copying mintNoOfDays into it first.
            AppPaths.AppPaths.reportdays = mintNoOfDays
            ' The data source is built from the shared connection string, the context's category,
            ' scope and URL, and the current reportdays. The result is cast with CType, so if the
            ' factory returns a different type the cast throws and the Catch logs it.
            ocn = CType(AuditHelpers.ReportDataFactory.CreateSiteReport(AppPaths.AppPaths.__n37f0011195e16e094cd7f840().ConnectionString, Context.__n55433307fa7642c3c7c08b01(), Context.GetScope(), Context.__n9ebc962ef89a3d498e5b5697(), "", AppPaths.AppPaths.reportdays, False, False, ""), AuditHelpers.ReportDataSource)
            ocn.__n767d67e293bb87f09e288027(ReportNameBox.Text)
            With ocn
                .__n81c54cb6ad4aa142267b8f48(False, False)

                mstrTableName = CStr(AppPaths.DataTableSchemas.__n8af4396c748cbceb94310773(Context.__n55433307fa7642c3c7c08b01(), Context.GetReportName()))
                ' Passing True lets BuildQuery run its [Total Hits] UPDATE when a saved filter
                ' exists, and makes it add the GROUP BY clause.
                CurrentQuery = BuildQuery(True)
                BindGrid(CurrentQuery)
                ' For reports the provider marks, the first log date appears in the report-date
                ' panel after binding.
                If AppPaths.GroupByOptionsProvider.__n110de6848b66dd97d07ffea5(Context.GetReportName()) Then
                    ReportDateValueLabel.Text = CStr(AppPaths.AppPaths.FirstLogDate)
                End If
            End With
        Catch ex As Exception
            Pelvera.Office.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteForm", "GetSiteReportData()", ex.Message)
        Finally
            ocn = Nothing
            Me.Refresh()
        End Try

    End Sub

    '*********************************************************************************************************
    ' Procedure : MakeQuery
    ' Purpose :   Making the SQL Query
    '*********************************************************************************************************
    Public Function BuildQuery(Optional ByVal UpdateTotalHits As Boolean = True) As String

        ' Builds the grid's SELECT and also stores it in CurrentQuery. Because of On Error GoTo
        ' together with Resume Next at the end, a failing statement is logged and execution
        ' continues after it. If the connection does not open or the FilterTable read returns
        ' Nothing, nothing is rebuilt and the previous CurrentQuery is returned.
        On Error GoTo ErrMakeQuery
        Dim sqlConn As New SqlClient.SqlConnection

        Dim sqlDT As DataTable = Nothing

        Dim strAllSelectedColumns As String = ""

        Dim strGrpByFields As String = Nothing
        Dim TotalColumnSelectedValue As String = ""
        Dim TotalColumnQuery As String = ""

        Dim drTempRowFilterTable As DataRow


        With AppPaths.AppPaths.__n37f0011195e16e094cd7f840()
            ' The helper may return Nothing or a connection that is not open; either way every
            ' database step below is skipped.
            sqlConn = AppPaths.DatabaseHelper.__nb9b1a7da17cc43d7221b6a2c(.ConnectionString, False, "", "")
            If Not sqlConn Is Nothing Then
                If sqlConn.State = ConnectionState.Open Then

                    ' Saved filters are keyed by report category and name. Single quotes are
                    ' doubled so that names containing them stay inside the SQL string literals.
                    sqlDT = AppPaths.DatabaseHelper.__n4332a333bbef901110670a36("SELECT * FROM FilterTable WHERE [Report Category]='" & Replace(Context.__n55433307fa7642c3c7c08b01(), "'", "''") & "' AND [Report Name]='" & Replace(Context.GetReportName(), "'", "''") & "'", sqlConn, "")
                    If Not sqlDT Is Nothing Then
                        ' When saved filter rows exist for this report, only the first row is
                        ' applied. The MainForm2 item ClearFilterToolStripButton is visible only in this case.
                        If (sqlDT.Rows.Count > 0) Then
                            ' When MakeSiteGroupByFields builds a [Total Hits] expression for a
                            ' monthly report, it returns it through TotalColumnQuery; otherwise
                            ' TotalColumnQuery stays empty.
                            strGrpByFields = MakeSiteGroupByFields(True, TotalColumnQuery)

                            If UpdateTotalHits Then
                                TotalColumnSelectedValue = TotalColumnQuery
                                strAllSelectedColumns = strGrpByFields
                                ' The expression is rewritten into an UPDATE that stores the sum
                                ' in SiteMonthlyHitsTable. For example, "[Total Hits]= (Select
                                ' [A-1]+[A-2] as [Total Hits]) " becomes "Update
                                ' SiteMonthlyHitsTable Set [Total Hits]=( [A-1]+[A-2] ) " after
                                ' the three replacements.
                                TotalColumnQuery = TotalColumnQuery.Replace("as [Total Hits]", "")
                                TotalColumnQuery = TotalColumnQuery.Replace("[Total Hits]= (Select", "(Select")
                                TotalColumnQuery = TotalColumnQuery.Replace("(Select", "Update SiteMonthlyHitsTable Set [Total Hits]=(")
                                ' The UPDATE runs on the same open connection before
                                ' MakeFilterQuery2 builds the filtered SELECT below.
                                AppPaths.DatabaseHelper.__naeea3326130e4a14fc221e52(TotalColumnQuery, sqlConn, "makequery -STS filter")
                            End If
                            GridDisplayFunctions2.FilterText = strGrpByFields
                            drTempRowFilterTable = sqlDT.Rows(0)
                            CurrentQuery = GridDisplayFunctions2.MakeFilterQuery2(mstrTableName, GridDisplayFunctions2.FilterText, drTempRowFilterTable("Field Name").ToString(), drTempRowFilterTable("Operator").ToString(), drTempRowFilterTable("Value").ToString(), False)
                            drTempRowFilterTable = Nothing
                            AppLauncher.AppServices.Forms.MainForm2.ClearFilterToolStripButton.Visible = True
                        Else
                            strGrpByFields = MakeSiteGroupByFields(False, TotalColumnQuery)
                            ' Without a saved filter the query is a plain SELECT, and an empty
                            ' column list selects *. For example, columns "[Owner], [Site]" on
                            ' table T give "SELECT [Owner], [Site] FROM T".
                            CurrentQuery = "SELECT " & CStr(IIf(strGrpByFields = "", "*", strGrpByFields)) & " FROM " & mstrTableName
                            If UpdateTotalHits Then
                                TotalColumnSelectedValue = TotalColumnQuery
                                strAllSelectedColumns = strGrpByFields
                            End If
                            GridDisplayFunctions2.FilterText = strGrpByFields
                            AppLauncher.AppServices.Forms.MainForm2.ClearFilterToolStripButton.Visible = False
                        End If
                    End If
                    ' strAllSelectedColumns becomes the GROUP BY list, so the computed part is
                    ' taken out. An expression starting "[Total Hits]=" collapses back to the
                    ' plain column; otherwise the expression and every "=" are removed. For
                    ' example, " [Web URL],[Web Title],[Total Hits]= (Select [A]+[B] as [Total
                    ' Hits]) , [A],[B]" becomes " [Web URL],[Web Title],[Total Hits], [A],[B]".
                    If TotalColumnSelectedValue.Contains("[Total Hits]=") Then
                        strAllSelectedColumns = strAllSelectedColumns.Replace(TotalColumnSelectedValue, "[Total Hits]")
                    Else
                        strAllSelectedColumns = strAllSelectedColumns.Replace(TotalColumnSelectedValue, "")
                        strAllSelectedColumns = strAllSelectedColumns.Replace("=", "")
                    End If
                    ' GROUP BY is added only when UpdateTotalHits filled strAllSelectedColumns, so
                    ' a call with False gets no GROUP BY. For example, "SELECT [Owner], [Site]
                    ' FROM T" becomes "SELECT [Owner], [Site] FROM T GROUP BY [Owner], [Site]".
                    If Not CurrentQuery Is Nothing Then
                        If Not String.IsNullOrEmpty(CurrentQuery) Then
                            If Not strAllSelectedColumns Is Nothing Then
                                If Not String.IsNullOrEmpty(strAllSelectedColumns) Then
                                    CurrentQuery = CurrentQuery & " GROUP BY " & strAllSelectedColumns
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End With
        If Not sqlDT Is Nothing Then
            sqlDT = Nothing
        End If
        If Not sqlConn Is Nothing Then
            sqlConn.Close()
            sqlConn = Nothing
        End If
        Return CurrentQuery

' This is reached only through On Error, because Return exits first on the normal path. Resume
' Next then sends control to the statement after the one that failed.
ErrMakeQuery:
        Pelvera.Office.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteForm", "MakeQuery()", Err.Number & vbTab & Err.Description)
        Resume Next
    End Function

    ''' <summary>
    ''' Returns the comma-separated, bracketed column list for the SELECT and, through
    ''' pstrTotalHits, any [Total Hits] expression built for a monthly report. pstrTotalHits is
    ''' appended to rather than replaced, so callers pass it empty.
    ''' </summary>
    Private Function MakeSiteGroupByFields(Optional ByVal bUpdateTotalHits As Boolean = False, Optional ByRef pstrTotalHits As String = "") As String
        On Error GoTo ErrFun
        Dim arrSplit As String() = Nothing

        Dim strSplit As String = ""
        Dim bMonthCal As Boolean = False
        Dim bHasTotalHitsCol As Boolean = False
        Dim strTotalRowHits As String = ""


        bMonthCal = AppPaths.GroupByOptionsProvider.IsMonthlyUsageReport(Context.GetReportName())

        ' A monthly report takes its columns from the saved field list when there is one.
        ' Otherwise the default month range is built, over the whole month list when the shared
        ' flag is set, or over indexes 0 to 11, which needs at least twelve months in the list.
        If bMonthCal = True Then
            ' calculate and add the default month columns
            strTotalRowHits = GridDisplayFunctions2.GetReportFields2(True)
            If String.IsNullOrEmpty(strTotalRowHits) Then
                If AppPaths.AppPaths.__n477c75a77b13cf3b8bc64025 = True Then
                    strTotalRowHits = GetDefaultMonthRangeForSTSReports(0, AuditHelpers.SessionState.__nbbe2eea1c91be778dfb28396.Count - 1, pstrTotalHits, bUpdateTotalHits)
                Else
                    strTotalRowHits = GetDefaultMonthRangeForSTSReports(0, 11, pstrTotalHits, bUpdateTotalHits)
                End If
            Else
                ' A saved field list replaces the default range, so the month-range caption is
                ' cleared.
                LastLabel.Text = ""
            End If
            ' A "|"-separated saved list, or the shared flag being set, sends the value through
            ' the split loop below; the default range string has no "|" and is used unchanged. A
            ' [Total Hits] sum is rebuilt only when the list names Total Hits and contains a "-",
            ' and only columns containing "-" are added into that sum.
            If strTotalRowHits.Contains("|") Or AppPaths.AppPaths.__n830abd40ae752966edb65979 = True Then
                arrSplit = (Split(strTotalRowHits, "|"))
                If strTotalRowHits.Contains("Total Hits") AndAlso strTotalRowHits.Contains("-") Then
                    bHasTotalHitsCol = True
                Else
                    bHasTotalHitsCol = False
                End If
            Else
                strSplit = strTotalRowHits
            End If
        Else
            strTotalRowHits = GridDisplayFunctions2.GetReportFields2(False)
            If strTotalRowHits <> "" Then
                arrSplit = (Split(strTotalRowHits, "|"))
                ' For the listed reports the column chosen in GroupByCombo goes first, and the
                ' loop below skips that name so it appears only once. For example, fields
                ' "Site|Owner|Title" grouped by Owner give "[Owner], [Site], [Title]".
                Select Case Context.GetReportName()
                    Case "Site Security", "Site Permission Levels", "Alerts", "Site Features", "Site Users", "Site Permissions", _
                        "Web Pages", "Site Visitors", "List Templates", "Site Summary", "Site Group Settings", "Audit - Page Visits", _
                        "Audit - Deleted Sites", "Audit - Deleted Lists", "Audit - Search", "Audit - Group Created", _
                        "Audit - Group Deleted", "Audit - Group Member Added", "Audit - Group Member Deleted", "Audit - Permissions Changed", _
                        "Audit - Permission Inheritance Changed", "Audit - Permission Level Added", _
                        "Audit - Permission Level Modified", "Audit - Permission Level Deleted", "Site Activity", _
                        "Invited Users - Feature Status"
                        ''add groupby column to above arrSplit
                        strSplit = "[" & GroupByCombo.Text & "], "
                    Case Else
                        strSplit = ""
                End Select

            End If
        End If


        If Not arrSplit Is Nothing Then
            Dim lngCt As Integer
            For lngCt = 0 To UBound(arrSplit)
                Dim strColumnSplitAt As String = ""
                strColumnSplitAt = (arrSplit(lngCt).ToString())
                ' The same skip applies to monthly reports, where it matters only if a field's
                ' name equals the combo text.
                If Not (strColumnSplitAt = GroupByCombo.Text) Then

                    ' Each column containing "-" adds one term to the running sum, for example
                    ' "[A-1]+[A-2]+".
                    If (bHasTotalHitsCol AndAlso strColumnSplitAt.Contains("-")) Then
                        pstrTotalHits = pstrTotalHits & "[" & strColumnSplitAt & "]+"

                    End If
                    strSplit = strSplit & "[" & strColumnSplitAt & "], "
                End If
            Next


            ' For example, fields "Web URL|A-1|A-2|Total Hits" give the sum "[A-1]+[A-2]", and
            ' [Total Hits] in the list is replaced by "[Total Hits]= (Select [A-1]+[A-2] as [Total
            ' Hits]) ". BuildQuery later turns that expression into an UPDATE, and back into a
            ' plain column for GROUP BY.
            If bHasTotalHitsCol = True Then
                If pstrTotalHits.EndsWith("+") Then
                    pstrTotalHits = pstrTotalHits.Remove(pstrTotalHits.Length - 1)
                End If
                pstrTotalHits = "[Total Hits]= (Select " & pstrTotalHits & " as [Total Hits]) "

                strSplit = strSplit.Replace("[Total Hits]", pstrTotalHits)
            End If

            ' Mid keeps the first Len-2 characters, which cuts off the trailing ", " left by the
            ' loop.
            If strSplit.EndsWith(", ") Then

                'Remove the last comma
                strSplit = Mid(strSplit, 1, Len(strSplit) - 2)
            End If

        End If

        Return strSplit

' The handler logs the error and leaves the function without Resume, so a failure returns Nothing
' and pstrTotalHits keeps whatever it had built by then.
ErrFun:
        Pelvera.Office.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteForm", "MakeSiteGroupByFields()", Err.Number & vbTab & Err.Description)
    End Function

    ''' <summary>
    ''' Every grid fill goes through GridDisplayFunctions2.FillGrid with the SQL text; the other
    ''' arguments are fixed, so each call here fills SiteGrid the same way.
    ''' </summary>
    Public Sub BindGrid(ByVal pstrGetData As String)
        GridDisplayFunctions2.FillGrid(SiteGrid, pstrGetData, False, 0, 0, "")
    End Sub

    ''' <summary>
    ''' Tag holds the group-by value last loaded, so a selection that leaves the text unchanged does
    ''' not rebuild the query.
    ''' </summary>
    Private Sub GroupByCombo_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles GroupByCombo.SelectedIndexChanged
        On Error GoTo ErrCmb
        Dim pstrGetData As String = Nothing
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        If GroupByCombo.Tag <> GroupByCombo.Text Then
            GroupByCombo.Tag = GroupByCombo.Text
            pstrGetData = BuildQuery()
            BindGrid(pstrGetData)
        End If
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Exit Sub
' Errors are logged and Resume Next carries on, so the cursor is still set back to Default
' afterwards.
ErrCmb:
        Pelvera.Office.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteForm", "CmbGrpBy_SelectedIndexChanged()", Err.Number & vbTab & Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' Fills GroupByCombo from the provider's "|"-separated column names for the report and selects
    ''' the first one. With no names, Items.Item(0) throws; when called from SiteForm_Shown, that
    ''' handler's On Error Resume Next continues with its next statement.
    ''' </summary>
    Private Sub Show_SiteForm_With_GroupBy_ComboBox()
        'Clear the existing items in the combobox if any 
        GroupByCombo.Items.Clear()
        Dim strAllColNames As String = ""
        Dim arrSplit As String() = Nothing
        strAllColNames = AppPaths.GroupByOptionsProvider.WebApplicationGroupByFields(Context.GetReportName(), False)
        If strAllColNames <> "" Then
            'Fill all the columns in the combo
            arrSplit = (Split(strAllColNames, "|"))
            If Not arrSplit Is Nothing Then
                Dim lngCt As Integer
                For lngCt = 0 To UBound(arrSplit)
                    GroupByCombo.Items.Add(arrSplit(lngCt).ToString())
                Next
            End If
        End If


        ' Tag is set to the first item before SelectedIndex changes, so the SelectedIndexChanged
        ' event fired by the next line finds Tag equal to Text and runs no query; the first load
        ' comes from LoadSiteReportData instead.
        GroupByCombo.Tag = GroupByCombo.Items.Item(0).ToString
        GroupByCombo.SelectedIndex = 0

    End Sub

    ''' <summary>
    ''' Opens the range dialog that suits the report. This is the day or date dialog when
    ''' IsMonthlyUsageReport("") is False, or the month-range dialog when the shared month list has
    ''' entries. Otherwise a message lists the web application rights the current Windows user
    ''' needs. The handler only records the choice; GoButton_Click reloads the grid.
    ''' </summary>
    Private Sub ModifyButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ModifyButton.Click
        If Not AppPaths.GroupByOptionsProvider.IsMonthlyUsageReport("") Then
            mValuesEntered = False
            ' mValuesEntered is cleared first, so a later Go does not reuse an old month query.
            ' The dialog receives the report name, 30, the URL and the current day count.
            Dim frmDateRange As New ReportDaysDateRangeDialog(Context.GetReportName(), 30, Context.__n9ebc962ef89a3d498e5b5697(), mintNoOfDays)
            frmDateRange.ShowDialog()

            If frmDateRange.DialogResult = Windows.Forms.DialogResult.OK Then
                frmDateRange.Close()
                ' Once SiteForm_Shown has set this flag, the result reads "Last N days" in a
                ' narrower panel. mintNoOfDays takes the dialog's value only when the second
                ' shared flag is True; otherwise it takes reportdays. For example, choosing 30
                ' with that flag set gives "Last 30 days" and a day count of 30.
                If AppPaths.AppPaths.__n3b4cc936d5da94ce3ace40f4 Then
                    DateRangePanel.Width = 212
                    LastLabel.Text = "Last " & frmDateRange.Days & " days"
                    If AppPaths.AppPaths.__n04e7996b538f9a1922ed7a8b = True Then
                        mintNoOfDays = frmDateRange.Days
                    Else
                        mintNoOfDays = AppPaths.AppPaths.reportdays
                    End If
                Else
                    ' Otherwise a start date and an end date are stored in shared AppPaths fields
                    ' and shown, in a wider panel to fit them.
                    DateRangePanel.Width = 320
                    AppPaths.AppPaths.SiteRangeStartDate = frmDateRange.StartDate
                    AppPaths.AppPaths.__n6ee27b8d1ee22b2a535cba41 = frmDateRange.EndDate
                    LastLabel.Text = "Between " & AppPaths.AppPaths.SiteRangeStartDate & " and " & AppPaths.AppPaths.__n6ee27b8d1ee22b2a535cba41
                End If
                If GoButton.CanFocus Then
                    GoButton.Focus()
                End If
            End If
            ' The dialog is disposed whether the user chose OK or Cancel.
            frmDateRange.Dispose()
            frmDateRange = Nothing
        ElseIf Not (AuditHelpers.SessionState.__nbbe2eea1c91be778dfb28396 Is Nothing) AndAlso (AuditHelpers.SessionState.__nbbe2eea1c91be778dfb28396.Count > 0) Then
            GetSTSReportMonthRange()
        Else
            MsgBox("Ensure '" & Environment.UserDomainName & "\" & Environment.UserName & "' has the following rights at web application level: " & vbCrLf & "- Browse Directories" & vbCrLf & "- View Pages" & vbCrLf & "- Manage Web Site" & _
                        vbCrLf & "- View Usage Data", MsgBoxStyle.Exclamation, AppPaths.AppPaths.__n616c1ae922792acb1c50e239().__n13e3f93db889483b6d6fe96f)
        End If
    End Sub

    ''' <summary>
    ''' Reruns the report with the current settings. A monthly report with no chosen range and an
    ''' empty month list stops with the rights message. A monthly report with a chosen range uses
    ''' mstrSelectedMonthsQuery; every other case rebuilds the query through BuildQuery.
    ''' </summary>
    Private Sub GoButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GoButton.Click
        SiteGrid.DataSource = Nothing
        Dim ocn As AuditHelpers.ReportDataSource
        If AppPaths.GroupByOptionsProvider.IsMonthlyUsageReport(Context.GetReportName()) Then
            Try
                If Not mValuesEntered Then
                    ' Any exception raised during this check is swallowed and the load goes ahead.
                    If (AuditHelpers.SessionState.__nbbe2eea1c91be778dfb28396 Is Nothing) OrElse (AuditHelpers.SessionState.__nbbe2eea1c91be778dfb28396.Count <= 0) Then
                        MsgBox("Ensure '" & Environment.UserDomainName & "\" & Environment.UserName & "' has the following rights at web application level: " & vbCrLf & "- Browse Directories" & vbCrLf & "- View Pages" & vbCrLf & "- Manage Web Site" & _
                            vbCrLf & "- View Usage Data", MsgBoxStyle.Exclamation, AppPaths.AppPaths.__n616c1ae922792acb1c50e239().__n13e3f93db889483b6d6fe96f)
                        Exit Sub
                    End If
                End If
            Catch ex As Exception
            End Try
        End If


        ' Built the same way as in LoadSiteReportData, but here the session months are not
        ' cleared, so a chosen month range survives.
        ocn = CType(AuditHelpers.ReportDataFactory.CreateSiteReport(AppPaths.AppPaths.__n37f0011195e16e094cd7f840().ConnectionString, Context.__n55433307fa7642c3c7c08b01(), Context.GetScope(), Context.__n9ebc962ef89a3d498e5b5697(), "", AppPaths.AppPaths.reportdays, False, False, ""), AuditHelpers.ReportDataSource)
        ocn.__n767d67e293bb87f09e288027(ReportNameBox.Text)
        With ocn
            .__n81c54cb6ad4aa142267b8f48(False, False)
            mstrTableName = CStr(AppPaths.DataTableSchemas.__n8af4396c748cbceb94310773(Context.__n55433307fa7642c3c7c08b01(), Context.GetReportName()))
            If AppPaths.GroupByOptionsProvider.IsMonthlyUsageReport("") Then

                If mValuesEntered Then
                    Dim sqlConn As SqlClient.SqlConnection = Nothing
                    Try
                        sqlConn = AppPaths.DatabaseHelper.__nb9b1a7da17cc43d7221b6a2c(AppPaths.AppPaths.__n37f0011195e16e094cd7f840().ConnectionString, False, "", "")
                        If Not sqlConn Is Nothing Then
                            If sqlConn.State = ConnectionState.Open Then
                                ' Saved customization rows for this report are deleted and the
                                ' flag that MakeSiteGroupByFields checks is cleared. Database
                                ' errors here are swallowed, and the connection is closed in
                                ' Finally.
                                AppPaths.DatabaseHelper.__naeea3326130e4a14fc221e52("Delete from ReportCustomizeTable WHERE [Report Name]='" & Replace(Context.GetReportName(), "'", "''") & "'", sqlConn, "")
                                AppPaths.AppPaths.__n830abd40ae752966edb65979 = False
                            End If
                        End If
                    Catch ex As Exception
                    Finally
                        If Not sqlConn Is Nothing Then
                            sqlConn.Close()
                            sqlConn = Nothing
                        End If
                    End Try
                    ' The month query from GetSelectedMonths is used unchanged, with no GROUP BY
                    ' added.
                    CurrentQuery = mstrSelectedMonthsQuery
                Else
                    CurrentQuery = BuildQuery()
                End If

            Else
                CurrentQuery = BuildQuery()
            End If

            BindGrid(CurrentQuery)
            If AppPaths.GroupByOptionsProvider.__n110de6848b66dd97d07ffea5(Context.GetReportName()) Then
                ReportDateValueLabel.Text = CStr(AppPaths.AppPaths.FirstLogDate)
            End If
            ocn = Nothing
        End With
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Each cell paint goes through every column. This happens only when IsMonthlyUsageReport("") is False.
    ''' </summary>
    Private Sub SiteGrid_CellPainting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellPaintingEventArgs) Handles SiteGrid.CellPainting
        If Not AppPaths.GroupByOptionsProvider.IsMonthlyUsageReport("") Then
            For lCt As Integer = 0 To (SiteGrid.Columns.Count - 1)
                GridDisplayFunctions2.PaintGridCell(sender, lCt, e)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Shows MonthRangeDialog preset with the last months chosen. On OK it stores the range in the
    ''' shared session start and end month, builds mstrSelectedMonthsQuery, and sets mValuesEntered
    ''' so that GoButton_Click uses that query.
    ''' </summary>
    Private Sub GetSTSReportMonthRange()
        Dim frmMonthRange As New MonthRangeDialog(mstrMonthBy_StartSTSColumn, mstrMonthBy_EndSTSColumn)
        Try
            ' Both fields are emptied before the dialog opens, so a Cancel leaves them empty and
            ' the next dialog opens without a preset.
            mstrMonthBy_StartSTSColumn = ""
            mstrMonthBy_EndSTSColumn = ""

            If frmMonthRange.ShowDialog() = DialogResult.OK Then
                mstrMonthBy_StartSTSColumn = frmMonthRange.StartMonthCombo.Text
                mstrMonthBy_EndSTSColumn = frmMonthRange.EndMonthCombo.Text
                If String.IsNullOrEmpty(mstrMonthBy_StartSTSColumn) Then
                    ' A blank start falls back to the first month in the list and a blank end to
                    ' the twelfth. A list with fewer than twelve entries throws here, and the
                    ' Catch logs it before mValuesEntered is set.
                    mstrMonthBy_StartSTSColumn = CStr(AuditHelpers.SessionState.__nbbe2eea1c91be778dfb28396(0))
                End If
                If String.IsNullOrEmpty(mstrMonthBy_EndSTSColumn) Then
                    mstrMonthBy_EndSTSColumn = CStr(AuditHelpers.SessionState.__nbbe2eea1c91be778dfb28396(11))
                End If

                DateRangePanel.Width = 324
                ' The caption gives the end month first, then the start month.
                LastLabel.Text = "Between " & mstrMonthBy_EndSTSColumn & " and " & mstrMonthBy_StartSTSColumn

                AuditHelpers.SessionState.__n4f31bdb9eafa9efce7445fd2 = mstrMonthBy_StartSTSColumn
                AuditHelpers.SessionState.EndMonth = mstrMonthBy_EndSTSColumn
                ' This call must come after the session fields are set, because GetSelectedMonths
                ' looks both of them up in the month list.
                GetSelectedMonths()
                ''add the selected months
                mValuesEntered = True
            End If

        Catch ex As Exception
            Pelvera.Office.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteForm", "GetSTSReportMonthRange()", ex.Message)
        Finally
            frmMonthRange.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Builds the default SELECT column list for a monthly report over month indexes plngStartMonth
    ''' to plngEndMonth, and sets the session start and end months and the caption. It returns ""
    ''' when the month list is Nothing. GetMonthColumns fills pstrTotalHits with the summed
    ''' expression.
    ''' </summary>
    Private Function GetDefaultMonthRangeForSTSReports(ByVal plngStartMonth As Integer, ByVal plngEndMonth As Integer, _
                           Optional ByRef pstrTotalHits As String = "", Optional ByVal bUpdateTotalHits As Boolean = False) As String
        Dim strTotalStsHitValues As String = ""
        Dim strTotalStsHitColumns As String = ""
        Try
            If Not AuditHelpers.SessionState.__nbbe2eea1c91be778dfb28396 Is Nothing Then
                If AuditHelpers.SessionState.__nbbe2eea1c91be778dfb28396.Count > 0 Then
                    strTotalStsHitValues = GetMonthColumns(plngStartMonth, plngEndMonth, pstrTotalHits)
                End If

                DateRangePanel.Width = 320
                DateRangeLabel.Refresh()
                DateRangeLabel.Text = "Month range:"
                LastLabel.Refresh()

                Try

                    ' When the range runs to the last month, the session months are reset to the
                    ' ends of the range. Otherwise a range already held in the session is kept and
                    ' only shown again.
                    If plngEndMonth = (AuditHelpers.SessionState.__nbbe2eea1c91be778dfb28396.Count - 1) Then
                        AuditHelpers.SessionState.__n4f31bdb9eafa9efce7445fd2 = CStr(AuditHelpers.SessionState.__nbbe2eea1c91be778dfb28396(plngStartMonth))
                        AuditHelpers.SessionState.EndMonth = CStr(AuditHelpers.SessionState.__nbbe2eea1c91be778dfb28396(plngEndMonth))
                        ShowStartAndEndMonths()
                    Else
                        If (String.IsNullOrEmpty(AuditHelpers.SessionState.__n4f31bdb9eafa9efce7445fd2) Or String.IsNullOrEmpty(AuditHelpers.SessionState.EndMonth)) Then
                            AuditHelpers.SessionState.__n4f31bdb9eafa9efce7445fd2 = CStr(AuditHelpers.SessionState.__nbbe2eea1c91be778dfb28396(plngStartMonth))
                            AuditHelpers.SessionState.EndMonth = CStr(AuditHelpers.SessionState.__nbbe2eea1c91be778dfb28396(plngEndMonth))
                            ShowStartAndEndMonths()
                        Else

                            ShowStartAndEndMonths()
                        End If
                    End If
                Catch ex As Exception
                End Try

                ' For example, with months [A] and [B], Site Hits Summary gives " [Web URL],[Web
                ' Title],[Total Hits]= (Select [A]+[B] as [Total Hits]) , [A],[B]". The other
                ' reports add [Page URL] or [User], then [Last Accessed Date], before [Total
                ' Hits].
                If (Context.GetReportName() = "Site Hits Summary - Monthly Usage") Then
                    strTotalStsHitColumns = " [Web URL],[Web Title],[Total Hits]=" + pstrTotalHits + ", " + strTotalStsHitValues
                Else
                    ' Page Hits and any other report name keep [Page URL]; only Site Visitors
                    ' switches to [User].
                    Dim strUserPageCol = "[Page URL]"
                    If Context.GetReportName() = "Page Hits - Monthly Usage" Then
                        strUserPageCol = "[Page URL]"
                    ElseIf Context.GetReportName() = "Site Visitors - Monthly Usage" Then
                        strUserPageCol = "[User]"
                    End If
                    strTotalStsHitColumns = " [Web URL],[Web Title]," + strUserPageCol + ",[Last Accessed Date],[Total Hits]=" + pstrTotalHits + ", " + strTotalStsHitValues
                End If

            End If
        Catch ex As Exception
            Pelvera.Office.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteForm", "GetDefaultMonthRangeForSTSReports()", ex.Message)
        End Try
        Return strTotalStsHitColumns

    End Function

    ''' <summary>
    ''' Turns the session start and end months into mstrSelectedMonthsQuery. Both are looked up in
    ''' the month list, and each month from the lower index to the higher becomes both a selected
    ''' column and a term of the [Total Hits] sum. The query is emptied first, so a failure that the
    ''' Catch logs leaves it empty or partial.
    ''' </summary>
    Private Sub GetSelectedMonths()
        Dim lngStartMonth As Integer = 0
        Dim lngEndMonth As Integer = 0
        Dim strAllMonths As String = ""
        Dim strTotalWithSelectedMonths As String = ""
        Dim intColumnNumber As Integer
        Dim strColumnName As String
        Try
            strAllMonths = ""
            mstrSelectedMonthsQuery = ""
            lngStartMonth = AuditHelpers.SessionState.__nbbe2eea1c91be778dfb28396.IndexOf(AuditHelpers.SessionState.__n4f31bdb9eafa9efce7445fd2)
            lngEndMonth = AuditHelpers.SessionState.__nbbe2eea1c91be778dfb28396.IndexOf(AuditHelpers.SessionState.EndMonth)
            ' After this swap lngStartMonth holds the higher index and lngEndMonth the lower,
            ' whichever order the user chose them in.
            If lngEndMonth > lngStartMonth Then
                ' swap the values
                intColumnNumber = lngStartMonth
                lngStartMonth = lngEndMonth
                lngEndMonth = intColumnNumber
            End If
            If lngStartMonth = lngEndMonth Or lngStartMonth > lngEndMonth Then
                ' For example, indexes 1 and 3 give the sum "[L1]+[L2]+[L3]" and the columns
                ' "[L1],[L2],[L3]", where Ln is the list entry at index n.
                For icounter As Integer = lngEndMonth To lngStartMonth
                    strColumnName = ""
                    strColumnName = "[" & AuditHelpers.SessionState.__nbbe2eea1c91be778dfb28396(icounter) & "]"
                    strTotalWithSelectedMonths = strTotalWithSelectedMonths & strColumnName & "+"
                    strAllMonths = strAllMonths & "[" & AuditHelpers.SessionState.__nbbe2eea1c91be778dfb28396(icounter) & "],"
                Next
            End If
            If strTotalWithSelectedMonths.EndsWith("+") Then
                strTotalWithSelectedMonths = strTotalWithSelectedMonths.Remove(strTotalWithSelectedMonths.Length - 1)
            End If
            strTotalWithSelectedMonths = " (Select " & strTotalWithSelectedMonths & " as [Total Hits]) "
            If strTotalWithSelectedMonths.EndsWith("+") Then
                strTotalWithSelectedMonths = strTotalWithSelectedMonths.Remove(strTotalWithSelectedMonths.Length - 1)
            End If
            If strAllMonths.EndsWith(",") Then
                strAllMonths = strAllMonths.Remove(strAllMonths.Length - 1)
            End If
            ' For example, with table T and two months, Site Hits Summary gives " SELECT [Web
            ' URL],[Web Title],[Total Hits]= (Select [L1]+[L2] as [Total Hits])  , [L1],[L2] FROM
            ' T"; the other reports add the page or user column and [Last Accessed Date].
            If Context.GetReportName() = "Site Hits Summary - Monthly Usage" Then
                mstrSelectedMonthsQuery = " SELECT [Web URL],[Web Title],[Total Hits]=" & strTotalWithSelectedMonths & " , " & strAllMonths & " FROM " & mstrTableName
            Else
                Dim strUserPageCol = "[Page URL]"
                If Context.GetReportName() = "Page Hits - Monthly Usage" Then
                    strUserPageCol = "[Page URL]"
                ElseIf Context.GetReportName() = "Site Visitors - Monthly Usage" Then
                    strUserPageCol = "[User]"
                End If
                mstrSelectedMonthsQuery = " SELECT [Web URL],[Web Title]," + strUserPageCol + ",[Last Accessed Date],[Total Hits]=" & strTotalWithSelectedMonths & " , " & strAllMonths & " FROM " & mstrTableName
            End If

        Catch ex As Exception
            Pelvera.Office.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteForm", "GetSelectedMonths()", ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Walks month indexes plngStartMonth to plngEndMonth inclusive and returns the bracketed
    ''' months joined by commas. It also appends their "+" sum to the ByRef string, wrapped as "
    ''' (Select ... as [Total Hits]) ". A Nothing or empty month list returns "" and leaves the
    ''' ByRef value unchanged. For example, indexes 0 to 1 over entries A and B return "[A],[B]" and
    ''' set " (Select [A]+[B] as [Total Hits]) ".
    ''' </summary>
    Private Function GetMonthColumns(ByVal plngStartMonth As Integer, ByVal plngEndMonth As Integer, ByRef strTotalStsHitValues As String) As String
        Dim strAllMonths As String = ""
        Dim lngCt As Integer
        Dim strSingleMonthColumnName As String
        Try
            If Not AuditHelpers.SessionState.__nbbe2eea1c91be778dfb28396 Is Nothing Then
                If AuditHelpers.SessionState.__nbbe2eea1c91be778dfb28396.Count > 0 Then
                    For lngCt = plngStartMonth To plngEndMonth
                        strSingleMonthColumnName = ""
                        strSingleMonthColumnName = "[" & AuditHelpers.SessionState.__nbbe2eea1c91be778dfb28396(lngCt) & "]"
                        strTotalStsHitValues = strTotalStsHitValues & strSingleMonthColumnName & "+"
                        strAllMonths = strAllMonths & strSingleMonthColumnName & ","
                    Next
                    If strTotalStsHitValues.EndsWith("+") Then
                        strTotalStsHitValues = strTotalStsHitValues.Remove(strTotalStsHitValues.Length - 1)
                    End If
                    strTotalStsHitValues = " (Select " & strTotalStsHitValues & " as [Total Hits]) "
                    If strAllMonths.EndsWith(",") Then
                        strAllMonths = strAllMonths.Remove(strAllMonths.Length - 1)
                    End If


                End If
            End If
        Catch ex As Exception
            Pelvera.Office.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteForm", "GetSelectedMonths()", ex.Message)
        End Try
        Return strAllMonths

    End Function

    ''' <summary>
    ''' Writes the month-range caption with the later of the two session months first. The year is
    ''' read from character 4 onward and the three-letter month from the start of each value. Years
    ''' are compared first, and months through GetMonthName only when the years are equal. A value
    ''' that is too short or has a non-numeric year throws and is logged, and the caption is left
    ''' unchanged.
    ''' </summary>
    Private Sub ShowStartAndEndMonths()
        Try

            Dim iStartMonth As Integer
            Dim iEndMonth As Integer
            Dim sStartMonth As String = ""
            Dim sEndMonth As String = ""
            Dim iStartYear As Integer = CInt(AuditHelpers.SessionState.__n4f31bdb9eafa9efce7445fd2.Substring(4))
            Dim iEndYear As Integer = CInt(AuditHelpers.SessionState.EndMonth.Substring(4))

            ' check which one is displayed as start year.. year is different & year is same but different month
            If iStartYear > iEndYear Then 'different year
                LastLabel.Text = "Between " & AuditHelpers.SessionState.__n4f31bdb9eafa9efce7445fd2 & " and " & AuditHelpers.SessionState.EndMonth
            Else
                If iStartYear = iEndYear Then
                    'same year...compare with month.
                    sStartMonth = AuditHelpers.SessionState.__n4f31bdb9eafa9efce7445fd2.Substring(0, 3)
                    sEndMonth = AuditHelpers.SessionState.EndMonth.Substring(0, 3)
                    iStartMonth = GetMonthName(sStartMonth)
                    iEndMonth = GetMonthName(sEndMonth)
                    If iStartMonth > iEndMonth Then
                        LastLabel.Text = "Between " & AuditHelpers.SessionState.__n4f31bdb9eafa9efce7445fd2 & " and " & AuditHelpers.SessionState.EndMonth
                    Else
                        LastLabel.Text = "Between " & AuditHelpers.SessionState.EndMonth & " and " & AuditHelpers.SessionState.__n4f31bdb9eafa9efce7445fd2
                    End If

                Else
                    LastLabel.Text = "Between " & AuditHelpers.SessionState.EndMonth & " and " & AuditHelpers.SessionState.__n4f31bdb9eafa9efce7445fd2
                End If
            End If

        Catch ex As Exception
            Pelvera.Office.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("ListForm", "DisplayStartAndEndMonthsForSTSReports()", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Maps a three-letter English month abbreviation to 1 through 12, for example "Sep" to 9. Any
    ''' other text returns 0, which ShowStartAndEndMonths then treats as earlier than every month.
    ''' </summary>
    Private Function GetMonthName(ByVal pstrMonthName As String) As Integer

        Dim plngMonthName As Integer = 0

        Try
            Select Case pstrMonthName
                Case "Jan"
                    plngMonthName = 1
                Case "Feb"
                    plngMonthName = 2
                Case "Mar"
                    plngMonthName = 3
                Case "Apr"
                    plngMonthName = 4
                Case "May"
                    plngMonthName = 5
                Case "Jun"
                    plngMonthName = 6
                Case "Jul"
                    plngMonthName = 7
                Case "Aug"
                    plngMonthName = 8
                Case "Sep"
                    plngMonthName = 9
                Case "Oct"
                    plngMonthName = 10
                Case "Nov"
                    plngMonthName = 11
                Case "Dec"
                    plngMonthName = 12
            End Select
        Catch ex As Exception
            Pelvera.Office.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("CommonFunctions", "GetMonthName()", ex.Message)
        End Try
        Return plngMonthName


    End Function

End Class
