' Shows one report in a grid and lets the user regroup it or change its date range. On Shown the
' form copies report name, scope and URL from Context into text boxes and shared AppPaths values,
' fills the group-by combo for four named reports, then loads data. LoadReportData and
' ButtonGo_Click both create the report data source, store the base query text in SQL, have
' BuildQuery compose the final query into Sql1, and pass it to BindGrid. BuildQuery reads SQL, so
' SQL must be set before it runs; a group-by change reuses the last SQL. Activated and Deactivate
' switch the main form's toolbar buttons on and off as this window gains or loses focus.
Imports System.Data.SqlClient
Imports Pelvera.Office.Application.Logging

Public Class WebApplicationForm
    Inherits System.Windows.Forms.Form
#Region "Declarations"
    ''' <summary>
    ''' The text BuildQuery places after FROM. It comes from DataTableSchemas.Filters in
    ''' LoadReportData or ButtonGo_Click.
    ''' </summary>
    Private SQL As String
    ''' <summary>
    ''' The last composed query. BuildQuery returns this field, so if its connection fails or no
    ''' filter table comes back, the previous query is returned unchanged.
    ''' </summary>
    Private Sql1 As String
    Private intSortType As Integer
    Public _statusText As String
    Private _context As New ReportContext()
    ''' <summary>
    ''' Passed to ReportDaysDateRangeDialog as its last argument. Starts at 7 and after an OK in
    ''' days mode becomes the chosen day count or AppPaths.reportdays.
    ''' </summary>
    Private iResolutionWidth As Integer = 7
#End Region

#Region "GetSetVariable"
    ''' <summary>
    ''' Supplies report name, category, scope, variable and connection string; it must be assigned
    ''' before the form is shown.
    ''' </summary>
    Public Property Context() As ReportContext
        Get
            Return _context
        End Get
        Set(ByVal Value As ReportContext)
            _context = Value
        End Set
    End Property
#End Region

    Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Enables the main form's toolbar and shows the grid row count while this window is active;
    ''' Deactivate reverses each change.
    ''' </summary>
    Private Sub WebApplicationForm_Activated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Activated
        My.Forms.MainForm2.FilterButton.Enabled = True
        My.Forms.MainForm2.CustomizeButton.Enabled = True
        My.Forms.MainForm2.ReportViewerButton.Enabled = True
        My.Forms.MainForm2.RefreshButton.Enabled = True
        My.Forms.MainForm2.EmailButton.Enabled = True
        My.Forms.MainForm2.FindButton.Enabled = True
        My.Forms.MainForm2.ExportButton.Enabled = True
        My.Forms.MainForm2.PublishButton.Enabled = True
        My.Forms.MainForm2.RowCountLabel.Text = "Number of rows: " & GridDisplayFunctions2.RowTotal
    End Sub

    Private Sub WebApplicationForm_Deactivate(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Deactivate
        My.Forms.MainForm2.FilterButton.Enabled = False
        My.Forms.MainForm2.CustomizeButton.Enabled = False
        My.Forms.MainForm2.ReportViewerButton.Enabled = False
        My.Forms.MainForm2.RefreshButton.Enabled = False
        My.Forms.MainForm2.EmailButton.Enabled = False
        My.Forms.MainForm2.FindButton.Enabled = False
        My.Forms.MainForm2.ExportButton.Enabled = False
        My.Forms.MainForm2.PublishButton.Enabled = False
        My.Forms.MainForm2.RowCountLabel.Text = ""
    End Sub

    Private Sub WebApplicationForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Disables the shared grid controls once the form closes.
        GridDisplayFunctions2.SetControlsEnabled(False)
    End Sub

    Private Sub WebApplicationForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Clears the row count so no figure from another window shows while this one loads.
        AppPaths.bWindowChildInstances = False
        Me.WindowState = FormWindowState.Maximized
        My.Forms.MainForm2.RowCountLabel.Text = ""
    End Sub

    ''Shown event Describes the contents of WebApplicationForm.
    Private Sub WebApplicationForm_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Shown
        ' Paints the form before the slower data load starts.
        Me.Refresh()
        TextReportName.Text = Context.NameOfReport
        ' A scope of 1 means all web applications; any other value means the connected one only.
        TextScope.Text = CStr(IIf(Context.ScopeOfReport = 1, "All web applications", "Connected web application only"))
        AppPaths.ScopeOfReport = TextScope.Text
        ' Only these four reports have a group-by choice. PanelInput is enlarged to 66 to show the
        ' combo, and only Page Visits shows the days panel.
        If Context.NameOfReport = "Web Application Features" Or Context.NameOfReport = "Site Collection Features" Or Context.NameOfReport = "Page Visits" Or Context.NameOfReport = "Site Collection Summary" Then
            PanelInput.Height = 66
            CreateGroupBy()
            If Context.NameOfReport = "Page Visits" Then
                PanelDays.Visible = True
            Else
                PanelDays.Visible = False
            End If
        End If

        ' An empty variable shows "All" and titles the window with the machine name instead of a
        ' URL.
        If Context.GetVariable <> "" Then
            TextUrl.Text = Context.GetVariable
            Me.Text = Context.NameOfReport & " - [" & Context.GetVariable & "]"
        Else
            TextUrl.Text = "All"
            Me.Text = Context.NameOfReport & " - [" & Environment.MachineName & "]"
        End If
        AppPaths.ArkyURL = TextUrl.Text
        ' Lets the text boxes and title repaint before the query blocks the UI thread.
        Application.DoEvents()
        LoadReportData()
    End Sub

    ''' <summary>
    ''' Looks up a saved filter for this category and report. If one exists, MakeFilterQuery2 builds
    ''' the query from the first row's field, operator and value, and the clear-filter button is
    ''' shown. Otherwise the query is SELECT plus the group-by list, or " * " when that list is
    ''' empty, then FROM SQL, with GROUP BY added only for a non-empty list. For example, an empty
    ''' list gives "SELECT * FROM " &amp; SQL.
    ''' </summary>
    Public Function BuildQuery() As String
        Dim SqlConn As SqlConnection = Nothing
        Dim dt As DataTable = Nothing
        Try
            Dim strGroupByFields As String = Nothing
            SqlConn = DatabaseHelper.OpenConnection(AppPaths.objRepComboObjects().DatabaseFolder, False, "", "")
            If Not SqlConn Is Nothing Then
                If SqlConn.State = ConnectionState.Open Then
                    ' Apostrophes are doubled so names containing them stay inside the SQL string
                    ' literals.
                    dt = DatabaseHelper.GetDataTable("SELECT * FROM FilterTable WHERE [Report Category]='" & Replace(Context.Category, "'", "''") & "' AND [Report Name]='" & Replace(Context.NameOfReport, "'", "''") & "'", SqlConn, "")
                    If Not dt Is Nothing Then
                        If dt.Rows.Count > 0 Then
                            strGroupByFields = WebApplicationGroupbyFields()
                            GridDisplayFunctions2.FilterText = strGroupByFields
                            Dim dr As DataRow = dt.Rows(0)
                            Sql1 = GridDisplayFunctions2.MakeFilterQuery2(SQL, GridDisplayFunctions2.FilterText, dr("Field Name").ToString(), dr("Operator").ToString(), dr("Value").ToString(), False)
                            My.Forms.MainForm2.ClearFilterToolStripButton.Visible = True
                        Else
                            strGroupByFields = WebApplicationGroupbyFields()
                            Sql1 = "SELECT" & CStr(IIf(strGroupByFields = "", " * ", strGroupByFields)) & "FROM " & SQL
                            If strGroupByFields <> "" Then
                                Sql1 = Sql1 & " GROUP BY " & strGroupByFields
                            End If
                            GridDisplayFunctions2.FilterText = strGroupByFields
                            My.Forms.MainForm2.ClearFilterToolStripButton.Visible = False
                        End If
                    End If
                End If
            End If
        Catch e As Exception
            ' Errors are logged only, and the method still returns Sql1.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebApplicationForm", "MakeQuery()", Err.Number.ToString() & vbTab & e.Message)
        Finally
            If Not dt Is Nothing Then
                dt = Nothing
            End If
            ' The connection is closed in Finally, so every path through the Try releases it.
            If Not SqlConn Is Nothing Then
                SqlConn.Close()
                SqlConn = Nothing
            End If
        End Try
        Return Sql1
    End Function

    Public Sub LoadReportData()
        Dim objSharePointData As ReportDataSource2
        Try
            ' Detaches the old data so the grid does not show stale rows if loading fails.
            Me.GridVirtualServer.DataSource = Nothing
            objSharePointData = CType(ReportDataFactory.CreateReportData(AppPaths.objRepComboObjects().DatabaseFolder, Context.Category, Context.ScopeOfReport, Context.GetVariable, Context.GetConnectionString, AppPaths.reportdays, False, False, ""), ReportDataSource2)
            objSharePointData.AddReportsName(TextReportName.Text)

            With objSharePointData
                ' FilterQuery runs on the data source before the base query text is read for this
                ' category and report.
                .FilterQuery(False, False)
                SQL = CStr(DataTableSchemas.Filters(Context.Category, TextReportName.Text))
                Sql1 = BuildQuery()
                BindGrid(Sql1)
            End With
        Catch Ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebApplicationForm", "GetWebApplicationReportData()", Ex.Message)
        End Try
    End Sub

    ''Refreshes the contents of Grid based on GroupBy change
    Private Sub ComboGroupBy_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboGroupBy.SelectedIndexChanged
        ' Any error is logged, and Resume Next continues with the following statement.
        On Error GoTo ErrorHandler
        Dim Sql2 As String = Nothing
        ' Tag holds the group-by value last queried. Selecting the same value again does not rerun
        ' the query, and the initial selection made by CreateGroupBy does not trigger one.
        If Me.ComboGroupBy.Tag <> Me.ComboGroupBy.Text Then
            Me.ComboGroupBy.Tag = Me.ComboGroupBy.Text
            Sql2 = BuildQuery()
            BindGrid(Sql2)
            Me.Cursor = Cursors.Default
        End If
        Exit Sub
ErrorHandler:
        ErrorLog.ActiveErrorLogWriter.WriteToLog("WebApplicationForm", "CmbGrpBy_SelectedIndexChanged()", Err.Number.ToString() & vbTab & Err.Description)
        Resume Next
    End Sub

    Public Sub BindGrid(ByVal Squery As String)
        ' Every query goes through FillGrid with the same fixed extra arguments.
        GridDisplayFunctions2.FillGrid(GridVirtualServer, Squery, False, 0, 0, "")
    End Sub

    ''' <summary>
    ''' Builds the comma-separated, bracketed column list used in SELECT and GROUP BY from the
    ''' pipe-separated report fields. For the four group-by reports the combo column comes first.
    ''' Any field equal to the combo text is skipped, and Page Visits also drops Front-end Web
    ''' Server and then puts it first. Example: with fields "Site|Date|Front-end Web Server" and
    ''' "Date" chosen for Page Visits, the result is " [Front-end Web Server], [Date], [Site]".
    ''' </summary>
    Private Function WebApplicationGroupbyFields() As String
        On Error GoTo ErrorHandler
        Dim strGrpByFields As String = ""
        Dim bindGrpFields As String = ""
        Dim arrGroupBy() As String = Nothing
        Dim i As Integer
        'Format fields to display
        bindGrpFields = GridDisplayFunctions2.GetReportFields2(False)
        ' With no report fields the result is "", so BuildQuery selects every column without
        ' grouping.
        If bindGrpFields <> "" Then
            arrGroupBy = Split(bindGrpFields, "|")
            Select Case Context.NameOfReport
                Case "Page Visits", "Site Collection Summary", "Web Application Features", "Site Collection Features"
                    strGrpByFields = "[" & Me.ComboGroupBy.Text & "], "
                Case Else
                    strGrpByFields = ""
            End Select
            If Not arrGroupBy Is Nothing Then
                For i = 0 To UBound(arrGroupBy)
                    If arrGroupBy(i).ToString() <> Me.ComboGroupBy.Text Then
                        If Context.NameOfReport = "Page Visits" Then
                            If arrGroupBy(i).ToString() <> "Front-end Web Server" Then
                                strGrpByFields = strGrpByFields & "[" & arrGroupBy(i).ToString() & "], "
                            End If
                        Else
                            strGrpByFields = strGrpByFields & "[" & arrGroupBy(i).ToString() & "], "
                        End If
                    End If
                Next
            End If
            If Context.NameOfReport = "Page Visits" Then
                strGrpByFields = " [Front-end Web Server], " & strGrpByFields
            End If
            ' Removes the separator left after the last column.
            If strGrpByFields.EndsWith(", ") Then
                strGrpByFields = Mid(strGrpByFields, 1, Len(strGrpByFields) - 2)
            End If
        End If
        WebApplicationGroupbyFields = strGrpByFields
        Exit Function
ErrorHandler:
        ErrorLog.ActiveErrorLogWriter.WriteToLog("WebApplicationForm", "MakeWebApplicationGroupByFields()", Err.Number.ToString() & vbTab & Err.Description)
        Resume Next
    End Function

    ''' <summary>
    ''' Loads the group-by options from GroupByOptionsProvider as a pipe-separated list. At least
    ''' one option must come back, because the first item is then read and selected.
    ''' </summary>
    Private Sub CreateGroupBy()
        Me.ComboGroupBy.Items.Clear()
        Dim strFilterColumns As String = ""
        Dim arrSelectedColumns() As String = Nothing
        Dim iSelectedColumnsIndex As Integer
        strFilterColumns = ""

        strFilterColumns = GroupByOptionsProvider.WebApplicationGroupByFields(Context.NameOfReport, False)
        If strFilterColumns <> "" Then
            arrSelectedColumns = Split(strFilterColumns, "|")
            If Not arrSelectedColumns Is Nothing Then
                For iSelectedColumnsIndex = 0 To UBound(arrSelectedColumns)
                    Me.ComboGroupBy.Items.Add(arrSelectedColumns(iSelectedColumnsIndex).ToString())
                Next
            End If
        End If
        ' Tag is set before the selection so the SelectedIndexChanged raised by the next line
        ' finds Tag equal to Text and does not query.
        Me.ComboGroupBy.Tag = Me.ComboGroupBy.Items.Item(0).ToString()
        Me.ComboGroupBy.SelectedIndex = 0
    End Sub

    ''GridVirtualServer_CellPainting event Describes the contents of GridVirtualServer_CellPainting.
    Private Sub GridVirtualServer_CellPainting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellPaintingEventArgs) Handles GridVirtualServer.CellPainting
        Dim col As Integer
        ' For each cell painted, PaintGridCell is called once per grid column with the same event
        ' arguments.
        For col = 0 To GridVirtualServer.Columns.Count - 1
            GridDisplayFunctions2.PaintGridCell(CType(sender, System.Windows.Forms.DataGridView), col, e)
        Next col
    End Sub

    ''' <summary>
    ''' Reloads the report through the same steps as LoadReportData, picking up any days or date
    ''' range just changed in AppPaths.
    ''' </summary>
    Private Sub ButtonGo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonGo.Click
        Me.GridVirtualServer.DataSource = Nothing
        Dim objSharePointData As ReportDataSource2
        Try
            objSharePointData = CType(ReportDataFactory.CreateReportData(AppPaths.objRepComboObjects().DatabaseFolder, Context.Category, Context.ScopeOfReport, Context.GetVariable, Context.GetConnectionString, AppPaths.reportdays, False, False, ""), ReportDataSource2)
            objSharePointData.AddReportsName(TextReportName.Text)

            With objSharePointData
                .FilterQuery(False, False)
                SQL = CStr(DataTableSchemas.Filters(Context.Category, Context.NameOfReport))
                Sql1 = BuildQuery()
                BindGrid(Sql1)
            End With
        Catch Ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebApplicationForm", "cmdGo_Click()", Ex.Message)
        Finally
            objSharePointData = Nothing
            Me.Refresh()
        End Try
    End Sub

    Private Sub ButtonModify_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonModify.Click
        ' The dialog gets the report name, 30, the URL variable and iResolutionWidth.
        Dim count As New ReportDaysDateRangeDialog(Context.NameOfReport, 30, Context.GetVariable, iResolutionWidth)
        count.ShowDialog()
        If count.DialogResult = System.Windows.Forms.DialogResult.OK Then
            count.Close()
            ' AppPaths.useDays picks the display. Days mode narrows the panel to 212 and shows,
            ' for example, "Last 14 days". Range mode widens it to 320 and stores the start and
            ' end dates in AppPaths.
            If AppPaths.useDays Then
                PanelDays.Width = 212
                Me.LabelLast.Text = "Last " & count.Days & " days"
                If AppPaths.sDaysChange Then
                    iResolutionWidth = count.Days
                Else
                    iResolutionWidth = AppPaths.reportdays
                End If
            Else
                PanelDays.Width = 320
                AppPaths.reportStartDate = count.StartDate
                AppPaths.reportEndDate = count.EndDate
                Me.LabelLast.Text = "Between " & AppPaths.reportStartDate & " and " & AppPaths.reportEndDate
            End If
            ' Data is not reloaded here. Focus moves to Go so the user can run the new range.
            If Me.ButtonGo.CanFocus Then
                Me.ButtonGo.Focus()
            End If
        End If
        ' The dialog is disposed whatever result it returned.
        count.Dispose()
        count = Nothing
    End Sub
End Class
