' Main window of a multi-document reporting application. It gates startup on license state and a
' SQL Server settings file, then runs a report wizard that prepares a per-report population table
' and opens one of three scope-specific child grids. Toolbar and menu commands are routed to
' whichever child is active. Startup and shutdown work runs inside ProcessStart of
' _processStatusUpdater, and grid searching runs inside ProcessStart of psu. The wizard replaces
' _reportContext and _populationTableName, and shutdown reads both to decide which tables to drop.
Imports Pelvera.ReportViewer.Manager
Imports System.Data.SqlClient
Imports Pelvera.Office.Application.UI
Imports Pelvera.Office.Application.Logging
Imports System.IO
Public Class MainForm2
    ''' <summary>
    ''' Each child form field is replaced by a fresh instance whenever the wizard opens a report of
    ''' that scope. Until then, these initial instances are what refresh, find and filter act on.
    ''' </summary>
    Dim _defaultWebApplicationForm As New WebApplicationForm
    Dim _webApplicationForm As New WebApplicationForm
    Dim _siteForm As New SiteForm
    Dim _listForm As New ListForm
    ''' <summary>
    ''' Public so other forms can read or set it. It is cleared before the quick filter dialog and
    ''' bound to the active grid afterward; the Yes path of the filter dialog overwrites it with the
    ''' child's own BuildQuery result.
    ''' </summary>
    Public _filterExpression As String
    Public _statusText As String
    ''' <summary>
    ''' Becomes True once the wizard has opened a child form. It becomes False when the wizard is
    ''' cancelled while no child is open.
    ''' </summary>
    Public _quickReportsLoaded As Boolean
    Public _customViewApplied As Boolean
    Dim _reportContext As New AppGlobals.ReportContext
    ''' <summary>
    ''' Built once, when the form is constructed. Later changes to AppDataPath, such as
    ''' ExportButton_Click trimming a trailing backslash, do not alter this text.
    ''' </summary>
    Public _settingsMissingMessage As String = "SQL Server Settings File '" & AppPaths.AppPaths.AppDataPath & "\ARKSPSettings\ServerSettings.xml' does not exist." & vbNewLine & "Go To Tools menu and click ARKSP Settings to enter settings."
    ''' <summary>
    ''' Two status updaters are used. This one drives the starting and closing work, while psu
    ''' drives the grid search. Each one's ProcessStart handler decides what runs.
    ''' </summary>
    Private WithEvents _processStatusUpdater As New ProcessStatusUpdater(False)
    ''' <summary>
    ''' Set by DoMainformStartingFunctions only when a usable profile exists, and consumed once in
    ''' MainForm_Shown.
    ''' </summary>
    Dim _showTaskStatusPending As Boolean = False
    Private WithEvents psu As New ProcessStatusUpdater(True)
    ''' <summary>
    ''' Kept between find dialogs so the next dialog opens with the previous text. It is cleared
    ''' whenever the dialog is not confirmed with OK.
    ''' </summary>
    Dim _findText As String = ""
    ''' <summary>
    ''' _previousReportName and _populationTableName describe the report whose population table
    ''' currently exists in the database. _newPopulationTableName holds the name for the report
    ''' being loaded until the switch has finished.
    ''' </summary>
    Dim _previousReportName As String = ""
    Dim _populationTableName As String = ""
    Dim _newPopulationTableName As String = ""
    Dim _quickReportsWizard As AppGlobals.QuickReportsWizard
#Region "Form state events"
    ''' <summary>
    ''' Shutdown work runs only for an unexpired identity. The session state is updated first, then
    ''' StartProcess("Closing Events") reaches the ProcessStart handler, which drops report tables
    ''' and may shrink the database. Expired identities skip all of this.
    ''' </summary>
    Private Sub MainForm_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        If AppPaths.AppPaths.GetAppIdentity().IsExpired = False Then
            AppGlobals.AppInfo.UpdateSessionState(True, 0, True, False)
            _processStatusUpdater.StartProcess(Me, "Closing Events", Nothing)
            ' Setting a WithEvents field to Nothing detaches its handlers, so this updater raises
            ' no further events into the form after the closing run.
            If _processStatusUpdater IsNot Nothing Then
                _processStatusUpdater = Nothing
            End If
        End If
    End Sub
    ''' <summary>
    ''' Sets the initial toolbar state and the window title. The title is the product name, the
    ''' short name in parentheses, "v" plus the version, then the edition. License types 1 and 3
    ''' append an evaluation suffix. InitializeSession runs before the first UpdateSessionState, and
    ''' any exception is logged while the form still loads.
    ''' </summary>
    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ShowErrorAlertMenuItem.Checked = True
            ErrorButton.Visible = False
            FilterStatusButton.Visible = False
            PowerReportsButton.Image = ImageListIcons.Images.Item(20)
            Me.Text = AppPaths.AppPaths.GetAppIdentity().ProductName & " (" & AppPaths.AppPaths.GetAppIdentity().ShortName & ") v" & AppPaths.AppPaths.GetAppIdentity().Version & " " & AppPaths.AppPaths.GetAppIdentity().Edition
            If AppPaths.AppPaths.GetAppIdentity().LicenseType = 1 Or AppPaths.AppPaths.GetAppIdentity().LicenseType = 3 Then
                Me.Text = Me.Text & " (Evaluation Version)"
            End If
            AppGlobals.AppInfo.InitializeSession()
            AppGlobals.AppInfo.UpdateSessionState(True, 0, True, True)
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("MainForm", "MainForm_Load()", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' The license gate runs before any database work. For license types "0", "1" or "3", or for an
    ''' expired identity, the About dialog opens with True as its last argument (the About menu
    ''' passes False). The form then closes if the identity is expired, the type is "0", or the key
    ''' is blank. Exit Sub stops the startup events from running on the disposed form.
    ''' </summary>
    Private Sub MainForm_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        If (AppPaths.AppPaths.GetAppIdentity().LicenseType = "0" Or AppPaths.AppPaths.GetAppIdentity().LicenseType = "1" Or AppPaths.AppPaths.GetAppIdentity().LicenseType = "3") _
            Or AppPaths.AppPaths.GetAppIdentity().IsExpired = True Then
            AppPaths.AppPaths.ShowAboutDialog(Me, CType(LogoPictureBox.Image, Bitmap), True)
            If AppPaths.AppPaths.GetAppIdentity().IsExpired = True Or AppPaths.AppPaths.GetAppIdentity().LicenseType = "0" Or AppPaths.AppPaths.GetAppIdentity().LicenseKey = "" Then
                Me.Close()
                Me.Dispose()
                Exit Sub
            End If
        End If
        ' Startup checks run through the updater's ProcessStart handler. The pending flag is read
        ' after StartProcess returns. If DoMainformStartingFunctions set it, the recent task
        ' status is shown once and the flag is cleared.
        _processStatusUpdater.StartProcess(Me, "Starting Events", Nothing)
        If _showTaskStatusPending = True Then
            Call ShowRecentTaskStatus()
            _showTaskStatusPending = False
        End If
    End Sub
    ''' <summary>
    ''' Decides whether the stored settings describe a usable connection and, if so, makes sure the
    ''' database schema exists. The settings are read twice. The first read only fills
    ''' SQLServerConfigurationMessage; the second fills the data source, authentication mode and
    ''' login. Any exception is logged under the name MainForm_Shown and leaves
    ''' _showTaskStatusPending unset.
    ''' </summary>
    Private Sub DoMainformStartingFunctions()
        Dim SQLDataSource As String
        Dim WindowsAccountName As String
        Dim SQLLoginUserName As String
        Dim ProfileExists As Boolean
        Dim SQLServerSettingsExists As Boolean = False
        Dim SQLServerConfigurationMessage As String
        ProfileExists = False
        SQLServerConfigurationMessage = ""
        Try
            'check for SQL server login settings file presence
            If System.IO.File.Exists(AppPaths.AppPaths.AppDataPath & "\ARKSPSettings\ServerSettings.xml") Then
                Call AppPaths.AppPaths.ReadServerSettings("", "", SQLServerConfigurationMessage)
                ' An empty third value from the first read counts as "not configured", so the
                ' server settings form opens.
                If SQLServerConfigurationMessage = "" Then
                    'prompt for SQL Server login details
                    My.Forms.ServerSettingsForm.ShowDialog()

                    ' After the settings form closes, SQLServerSettingsExists is still False. The
                    ' profile check and schema check are therefore skipped for this start, even if
                    ' settings were just entered.
                    Pelvera.Office.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("MainForm", "MainForm_Shown()", "SQL settings not set in XML file ServerSettings.xml")
                Else
                    SQLServerSettingsExists = True
                End If
            Else
                'prompt for SQL Server login details
                My.Forms.ServerSettingsForm.ShowDialog()
                Pelvera.Office.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("MainForm", "MainForm_Shown()", "XML file (ServerSettings.xml) that contains SQL Server login settings not found.")
            End If
            If SQLServerSettingsExists = True Then
                _processStatusUpdater.OnProcessStatusUpdate("Checking application settings...")
                SQLDataSource = ""
                WindowsAccountName = ""
                SQLLoginUserName = ""
                Call AppPaths.AppPaths.ReadServerSettings("", SQLDataSource, WindowsAccountName, SQLLoginUserName)

                'check for windows credentials profile
                If String.IsNullOrEmpty(SQLDataSource) Then
                    ProfileExists = False
                Else
                    If WindowsAccountName = "SQL Authentication" Then
                        'check for windows profile availability
                        If AppPaths.ProfileCatalog.ProfileExists(SQLLoginUserName) Then
                            ProfileExists = True
                        End If
                    ElseIf WindowsAccountName = "Windows Authentication" Then
                        ProfileExists = True
                    End If
                End If
            Else
                SQLServerSettingsExists = False
                ProfileExists = False
            End If
            ' EnsureDatabaseSchema is reached only with a confirmed profile. Setting
            ' _showTaskStatusPending here is what lets MainForm_Shown display recent task status
            ' after this handler returns.
            If ProfileExists Then
                _processStatusUpdater.OnProcessStatusUpdate("Checking application database...")
                Dim objPrReportsDataAccess As New AppPaths.DataTableSchemas
                objPrReportsDataAccess.EnsureDatabaseSchema(AppPaths.AppPaths.DatabaseName, False, "")
                objPrReportsDataAccess = Nothing
                _processStatusUpdater.OnProcessStatusUpdate("Launching Quick Reports wizard...")
                _showTaskStatusPending = True
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("MainForm", "MainForm_Shown()", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Shutdown cleanup on a single connection opened for this purpose. It drops the loaded
    ''' report's population table and dependent tables, drops temporary tables, then optionally
    ''' shrinks the database. Each step needs the settings file, an existing database and an open
    ''' connection; if any of these is lacking, all of it is skipped. The Finally block closes and
    ''' disposes the connection on every path.
    ''' </summary>
    Private Sub DoMainformClosingFunctions()
        Dim SqlConnection As SqlConnection = Nothing
        Dim ConfirmMessage As String
        Try
            If System.IO.File.Exists(AppPaths.AppPaths.AppDataPath & "\ARKSPSettings\ServerSettings.xml") Then
                If AppPaths.DatabaseHelper.DatabaseExists(AppPaths.AppPaths.DatabaseName, False, "") Then
                    SqlConnection = AppPaths.DatabaseHelper.OpenConnection(AppPaths.AppPaths.DatabaseName, False, "", "MyAppication_Shutdown")
                    If SqlConnection IsNot Nothing Then
                        If SqlConnection.State = ConnectionState.Open Then
                            ' An empty _populationTableName means the wizard has not loaded a
                            ' report this session, so neither the population table nor the
                            ' report-dependent tables are dropped.
                            If String.IsNullOrEmpty(_populationTableName) = False Then
                                AppPaths.DataTableSchemas.DropTable(SqlConnection, _populationTableName)
                                DropReportDependentDatabaseTables(SqlConnection)
                            End If
                            AppPaths.DataTableSchemas.DropTemporaryTables(SqlConnection)

                            ' The shrink step has its own Try, so its failures are logged with the
                            ' extra "Shrinking database files" context, apart from errors in the
                            ' drop steps.
                            Try
                                Dim ApplyDateBasedTruncationOnApplicationActivatedOnly As Boolean = False
                                Dim PurgeBeforeShrink As Integer = 2
                                Dim DBLastShrunkBeforeOnDate As DateTime = #1/1/1111#
                                ' The locals start at 2, #1/1/1111# and False before the read
                                ' fills the purge interval, the last-shrink date and the
                                ' activation-only flag.
                                Call AppPaths.AppPaths.ReadServerSettings("", "", "", "", "", "", "", "", "", "", "", PurgeBeforeShrink, DBLastShrunkBeforeOnDate, ApplyDateBasedTruncationOnApplicationActivatedOnly)
                                ' When the activation-only flag is set, no shrink is offered at
                                ' shutdown.
                                If Not ApplyDateBasedTruncationOnApplicationActivatedOnly Then
                                    'then shrink the file
                                    Dim DoShrink As Boolean = False
                                    ' Worked example: PurgeBeforeShrink 2 with a last shrink three
                                    ' days before today gives 3 >= 2, so the prompt appears. A
                                    ' last shrink one day before gives 1, so there is no prompt. A
                                    ' date still equal to #1/1/1111# skips the age test and offers
                                    ' the shrink.
                                    If DBLastShrunkBeforeOnDate <> #1/1/1111# Then
                                        If Today.Date.Subtract(DBLastShrunkBeforeOnDate.Date).Days >= PurgeBeforeShrink Then
                                            DoShrink = True
                                        End If
                                    Else
                                        DoShrink = True
                                    End If
                                    If DoShrink Then
                                        ConfirmMessage = "ARKSP truncates the database related files based on the truncation settings configured (Tools -> Application Database Truncation Settings)." & vbNewLine & vbNewLine & "Do you want to truncate now?"
                                        ' Answering No leaves the database and the stored
                                        ' last-shrink date unchanged, so the next shutdown asks
                                        ' again.
                                        If Windows.Forms.MessageBox.Show(ConfirmMessage, AppPaths.AppPaths.GetAppIdentity().ShortName, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then
                                            DoShrink = False
                                        End If
                                    End If
                                    If DoShrink Then
                                        Dim sShrinkLogCommand As String
                                        ' Doubling "]" escapes the name inside bracket-quoted
                                        ' identifiers; for example, A]B becomes [A]]B]. The log
                                        ' file's logical name is the database name followed by
                                        ' "_log".
                                        Dim QuotedDatabaseName As String = Replace(AppPaths.AppPaths.DatabaseName, "]", "]]")
                                        _processStatusUpdater.OnProcessStatusUpdate("Please wait while the application truncates its database files...")
                                        ' The log file is shrunk while the recovery model is
                                        ' switched to SIMPLE, then set back to FULL, all in one
                                        ' batch.
                                        sShrinkLogCommand = "ALTER DATABASE [" & QuotedDatabaseName & "] SET RECOVERY SIMPLE " & _
                                                             "DBCC SHRINKFILE ( [" & QuotedDatabaseName & "_log]) " & _
                                                             "ALTER DATABASE [" & QuotedDatabaseName & "] SET RECOVERY " & _
                                                              "FULL "
                                        AppPaths.DatabaseHelper.ExecuteCommand(sShrinkLogCommand, SqlConnection, "MyApplication_Shutdown()-Truncate and Shrink log file")
                                        Dim sShrinkCommand As String
                                        ' File id 1 is the primary data file. TRUNCATEONLY
                                        ' releases free space at the end of the file, and then a
                                        ' full shrink follows.
                                        sShrinkCommand = "DBCC SHRINKFILE(1, TRUNCATEONLY) DBCC SHRINKFILE(1) "
                                        AppPaths.DatabaseHelper.ExecuteCommand(sShrinkCommand, SqlConnection, "MyApplication_Shutdown() - Truncate and Shrink data file")
                                        ' Saving Now as the last-shrink date restarts the
                                        ' PurgeBeforeShrink countdown. This happens only after
                                        ' both shrink commands have been issued.
                                        AppPaths.AppPaths.SaveServerSettings("", Nothing, 4, "", "", "", "", "", "", "", "", "", "", PurgeBeforeShrink, Now, False)
                                    End If
                                End If
                            Catch exp As Exception
                                ErrorLog.ActiveErrorLogWriter.WriteToLog("Mainform", "DoMainformClosingFunctions()", exp.Message, AppPaths.AppPaths.DatabaseName, "Shrinking database files")
                            End Try
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Mainform", "DoMainformClosingFunctions()", ex.Message, AppPaths.AppPaths.DatabaseName)
        Finally
            If SqlConnection IsNot Nothing Then
                If SqlConnection.State = ConnectionState.Open Then
                    SqlConnection.Close()
                End If
                SqlConnection.Dispose()
                SqlConnection = Nothing
            End If
        End Try

    End Sub
    ''' <summary>
    ''' Picks extra tables by the currently loaded report's name. Site Hits Summary drops
    ''' SiteUsageTempTable, Web Parts Utilization drops WebPagesTable and WebPartsTable, and the
    ''' three monthly usage reports share SiteDailyHitsTable. Any other name drops nothing, and a
    ''' failure is logged together with the report name.
    ''' </summary>
    Sub DropReportDependentDatabaseTables(ByVal SqlConnection As SqlConnection)
        Try
            If _reportContext.GetReportName() = "Site Hits Summary" Then
                AppPaths.DataTableSchemas.DropTable(SqlConnection, "SiteUsageTempTable")
            ElseIf _reportContext.GetReportName() = "Web Parts Utilization" Then
                AppPaths.DataTableSchemas.DropTable(SqlConnection, "WebPagesTable")
                AppPaths.DataTableSchemas.DropTable(SqlConnection, "WebPartsTable")
            ElseIf _reportContext.GetReportName() = "Page Hits - Monthly Usage" Then
                AppPaths.DataTableSchemas.DropTable(SqlConnection, "SiteDailyHitsTable")
            ElseIf _reportContext.GetReportName() = "Site Visitors - Monthly Usage" Then
                AppPaths.DataTableSchemas.DropTable(SqlConnection, "SiteDailyHitsTable")
            ElseIf _reportContext.GetReportName() = "Site Hits Summary - Monthly Usage" Then
                AppPaths.DataTableSchemas.DropTable(SqlConnection, "SiteDailyHitsTable")
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Mainform", "DropReportDependentDatabaseTables()", ex.Message, _reportContext.GetReportName())
        End Try
    End Sub
    ''' <summary>
    ''' Dispatches on the process name passed to StartProcess, so "Closing Events" and "Starting
    ''' Events" must match these strings exactly. Marquee style stays on while either piece of work
    ''' runs and is switched off afterward. An unknown name does no work.
    ''' </summary>
    Private Sub _processStatusUpdater_ProcessStart(ByVal sender As Object, ByVal e As Pelvera.Office.Application.UI.ProcessStartEventArgs) Handles _processStatusUpdater.ProcessStart
        _processStatusUpdater.MarqueeStyle = True
        If e.ProcessName = "Closing Events" Then
            _processStatusUpdater.OnProcessStatusUpdate("Please wait while application being shut down...")
            DoMainformClosingFunctions()
        ElseIf e.ProcessName = "Starting Events" Then
            DoMainformStartingFunctions()
        End If
        _processStatusUpdater.MarqueeStyle = False
    End Sub
#End Region

#Region "Toolbar and menu item events"
    Private Sub QuickReportsButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles QuickReportsButton.Click
        ' The wizard runs modally inside this call, so the task-manager context flag is cleared
        ' only after it closes.
        ValidateQuickReportLaunch()
        AppPaths.AppPaths.IsTaskManagerContext = False
    End Sub
    ''' <summary>
    ''' The error report dialog is modal. Only a Cancel result closes and disposes it here, and the
    ''' wait cursor covers its construction.
    ''' </summary>
    Private Sub ErrorButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ErrorButton.Click
        Dim objErrorReport As ErrorReportForm
        Me.Cursor = Cursors.WaitCursor
        objErrorReport = New ErrorReportForm
        If objErrorReport IsNot Nothing Then
            objErrorReport.ShowDialog()
            If objErrorReport.DialogResult = Windows.Forms.DialogResult.Cancel Then
                objErrorReport.Close()
                objErrorReport.Dispose()
                objErrorReport = Nothing
            End If
        End If
        Me.Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' Does something only when the button is enabled, the settings file exists and a child is
    ''' active. The ReportScope global, in either upper or title case, picks which stored form field
    ''' reloads, rather than ActiveMdiChild itself. Errors are logged and execution continues at the
    ''' statement after the failing one.
    ''' </summary>
    Private Sub RefreshButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RefreshButton.Click, RefreshMenuItem.Click
        On Error GoTo L0
        If RefreshButton.Enabled = True Then
            If System.IO.File.Exists(AppPaths.AppPaths.AppDataPath & "\ARKSPSettings\ServerSettings.xml") = False Then
                Windows.Forms.MessageBox.Show(_settingsMissingMessage, AppPaths.AppPaths.GetAppIdentity().ShortName, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                If Not Me.ActiveMdiChild Is Nothing Then
                    Select Case AppPaths.AppPaths.ReportScope
                        Case "WEBAPPLICATION", "Web Application"
                            _webApplicationForm.LoadReportData()
                        Case "SITE", "Site"
                            _siteForm.LoadSiteReportData()
                        Case "LIST", "List"
                            _listForm.LoadReportData()
                            ' For list reports of the data-since kind, the list form's
                            ' DataSinceDate is copied into the global DataAvailableSince, which
                            ' the preview and export headers later print.
                            If AppPaths.GroupByOptionsProvider.IsDataSinceReport(_reportContext.GetReportName()) Then
                                AppPaths.AppPaths.DataAvailableSince = _listForm.DataSinceDate
                            End If
                    End Select
                End If
            End If
        End If
        Exit Sub
L0:
        ErrorLog.ActiveErrorLogWriter.WriteToLog("MainForm", "RefreshButton_Click()", Err.Description)
        Resume Next
    End Sub
    ''' <summary>
    ''' The previous search text seeds the find dialog and is stored trimmed. The search itself runs
    ''' only after OK and only with an active child, through psu, whose ProcessStart handler calls
    ''' FindTextInGrid.
    ''' </summary>
    Private Sub FindButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FindButton.Click, FindMenuItem.Click
        On Error GoTo L0
        If FindButton.Enabled = True Then
            Dim objFind As FindForm = New FindForm(_findText)
            objFind.ShowDialog()
            _findText = Trim(objFind.KeyTextBox.Text)
            If objFind.DialogResult = Windows.Forms.DialogResult.OK Then
                If Not Me.ActiveMdiChild Is Nothing Then
                    psu.StartProcess(Me, "", Nothing)
                End If
            Else
                _findText = ""
            End If
            objFind.Close()
            objFind = Nothing
        End If
        Exit Sub
L0:
        ErrorLog.ActiveErrorLogWriter.WriteToLog("MainForm", "FindButton_Click()", Err.Description)
        Resume Next
    End Sub
    ''' <summary>
    ''' Highlights matching cells in the active child's grid and reports how many matched, comparing
    ''' case-insensitively through LCase and skipping DBNull cells. Asterisks choose the match type:
    ''' "*abc*" means contains, "abc*" means starts with, "*abc" means ends with, and plain "abc"
    ''' must equal the whole cell. An active child with any other name leaves Grid as the new empty
    ''' grid, giving 0 occurrences.
    ''' </summary>
    Private Sub FindTextInGrid()
        Dim MatchCount As Integer
        On Error GoTo L1
        Dim Grid As DataGridView = New DataGridView
        Dim SearchText As String = _findText
        Dim ProcessedRows, TotalRows As Integer
        If ActiveMdiChild.Name = "WebApplicationForm" Then
            Grid = _webApplicationForm.GridVirtualServer
        ElseIf ActiveMdiChild.Name = "SiteForm" Then
            Grid = _siteForm.SiteGrid
        ElseIf ActiveMdiChild.Name = "ListForm" Then
            Grid = _listForm.ListGrid
        End If
        SearchText = Trim(SearchText)
        ' Every cell is reset to white first, so highlights from an earlier search do not remain.
        For RowIndex As Integer = 0 To Grid.RowCount - 1
            For ColumnIndex As Integer = 0 To Grid.ColumnCount - 1
                Grid(ColumnIndex, RowIndex).Style.BackColor = Color.White
            Next
        Next
        TotalRows = Grid.RowCount
        ProcessedRows = 0
        If SearchText.StartsWith("*") And SearchText.EndsWith("*") Then
            ' Mid strips one character from each end. For example, "*abc*" has length 5, so Mid(s,
            ' 2, 3) gives "abc".
            SearchText = Mid(SearchText, 2, Len(SearchText) - 2)
            For RowIndex As Integer = 0 To Grid.RowCount - 1
                ' Cancellation is checked once per row. The loop stops, but the message box still
                ' reports the matches found up to that row.
                If psu.IsCancelRequested Then
                    psu.CancelProcess()
                    Exit For
                End If
                ProcessedRows = ProcessedRows + 1
                For ColumnIndex As Integer = 0 To Grid.ColumnCount - 1
                    If Not IsDBNull(Grid(ColumnIndex, RowIndex).Value) Then
                        If LCase(Grid(ColumnIndex, RowIndex).Value).Contains(LCase(SearchText)) = True Then
                            ' This method only ever sets MatchFound on GridDisplayFunctions2; it
                            ' never clears it.
                            GridDisplayFunctions2.MatchFound = True
                            MatchCount = MatchCount + 1
                            Grid(ColumnIndex, RowIndex).Style.BackColor = Color.LightYellow
                        End If
                    End If
                Next
                ' Progress is the share of rows processed. For example, 3 of 12 rows gives CInt(3
                ' / 12 * 100) = 25. An empty grid never enters the loop, so a TotalRows of 0 is
                ' never divided by.
                psu.OnProcessStatusUpdate("Finding '" & SearchText & "'", CInt(ProcessedRows / TotalRows * 100))
            Next
        ElseIf SearchText.EndsWith("*") Then
            ' Dropping the last character turns "abc*" into "abc".
            SearchText = Mid(SearchText, 1, Len(SearchText) - 1)
            For RowIndex As Integer = 0 To Grid.RowCount - 1
                If psu.IsCancelRequested Then
                    psu.CancelProcess()
                    Exit For
                End If
                ProcessedRows = ProcessedRows + 1
                psu.OnProcessStatusUpdate("Finding '" & SearchText & "'")
                For ColumnIndex As Integer = 0 To Grid.ColumnCount - 1
                    If Not IsDBNull(Grid(ColumnIndex, RowIndex).Value) Then
                        If LCase(Grid(ColumnIndex, RowIndex).Value).StartsWith(LCase(SearchText)) Then
                            GridDisplayFunctions2.MatchFound = True
                            MatchCount = MatchCount + 1
                            Grid(ColumnIndex, RowIndex).Style.BackColor = Color.LightYellow
                        End If
                    End If
                Next
                psu.OnProcessStatusUpdate("Finding '" & SearchText & "'", CInt(ProcessedRows / TotalRows * 100))
            Next
        ElseIf SearchText.StartsWith("*") Then
            ' Mid from position 2 with the full length returns everything after the first
            ' character, so "*abc" gives "abc".
            SearchText = Mid(SearchText, 2, Len(SearchText))
            For RowIndex As Integer = 0 To Grid.RowCount - 1
                If psu.IsCancelRequested Then
                    psu.CancelProcess()
                    Exit For
                End If
                ProcessedRows = ProcessedRows + 1
                For ColumnIndex As Integer = 0 To Grid.ColumnCount - 1
                    If Not IsDBNull(Grid(ColumnIndex, RowIndex).Value) Then
                        If LCase(Grid(ColumnIndex, RowIndex).Value).EndsWith(LCase(SearchText)) Then
                            GridDisplayFunctions2.MatchFound = True
                            MatchCount = MatchCount + 1
                            Grid(ColumnIndex, RowIndex).Style.BackColor = Color.LightYellow
                        End If
                    End If
                Next
                psu.OnProcessStatusUpdate("Finding '" & SearchText & "'", CInt(ProcessedRows / TotalRows * 100))
            Next
        Else
            For RowIndex As Integer = 0 To Grid.RowCount - 1
                If psu.IsCancelRequested Then
                    psu.CancelProcess()
                    Exit For
                End If
                ProcessedRows = ProcessedRows + 1
                For ColumnIndex As Integer = 0 To Grid.ColumnCount - 1
                    If Not IsDBNull(Grid(ColumnIndex, RowIndex).Value) Then
                        If LCase(Grid(ColumnIndex, RowIndex).Value) = LCase(SearchText) Then
                            GridDisplayFunctions2.MatchFound = True
                            MatchCount = MatchCount + 1
                            Grid(ColumnIndex, RowIndex).Style.BackColor = Color.LightYellow
                        End If
                    End If
                Next
                psu.OnProcessStatusUpdate("Finding '" & SearchText & "'", CInt(ProcessedRows / TotalRows * 100))
            Next
        End If
        ' The message shows the search text with its asterisks already stripped.
        MsgBox(MatchCount & " occurrences of '" & SearchText & "' found.", MsgBoxStyle.Information)
        Exit Sub
L1:
        ErrorLog.ActiveErrorLogWriter.WriteToLog("GridDisplayFunctions", "FindTextInGrid()", Err.Number & vbTab & Err.Description)
        Resume Next
    End Sub
    ''' <summary>
    ''' Runs the grid search whenever psu starts a process, whatever the process name.
    ''' </summary>
    Private Sub psu_ProcessStart(ByVal sender As Object, ByVal e As Pelvera.Office.Application.UI.ProcessStartEventArgs) Handles psu.ProcessStart
        FindTextInGrid()
    End Sub
    ''' <summary>
    ''' Shared by the toolbar, menu and status-bar filter buttons. OK binds the active child's grid
    ''' to _filterExpression as it stands after the dialog. Yes rebuilds the expression from the
    ''' child's BuildQuery and binds that instead. Both paths refresh the row-count label from
    ''' GridDisplayFunctions2.RowTotal.
    ''' </summary>
    Private Sub FilterButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FilterButton.Click, FilterMenuItem.Click, FilterStatusButton.Click
        On Error GoTo L0
        If FilterButton.Enabled = True Then
            Dim objFilter As QuickFilterForm
            If System.IO.File.Exists(AppPaths.AppPaths.AppDataPath & "\ARKSPSettings\ServerSettings.xml") = False Then
                Windows.Forms.MessageBox.Show(_settingsMissingMessage, AppPaths.AppPaths.GetAppIdentity().ShortName, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                Me.Cursor = Cursors.WaitCursor
                objFilter = New QuickFilterForm
                ' Clearing before the dialog means an OK without a new expression binds an empty
                ' filter rather than the previous one.
                _filterExpression = ""
                objFilter.ShowDialog()
                If objFilter.DialogResult = Windows.Forms.DialogResult.OK Then
                    If Not Me.ActiveMdiChild Is Nothing Then
                        If Me.ActiveMdiChild.Name = "WebApplicationForm" Then
                            _webApplicationForm.BindGrid(_filterExpression)
                        ElseIf Me.ActiveMdiChild.Name = "SiteForm" Then
                            _siteForm.BindGrid(_filterExpression)
                        ElseIf Me.ActiveMdiChild.Name = "ListForm" Then
                            _listForm.BindGrid(_filterExpression)
                        End If
                        RowCountLabel.Text = "Number of rows: " & GridDisplayFunctions2.RowTotal
                    End If
                ElseIf objFilter.DialogResult = Windows.Forms.DialogResult.Yes Then
                    If Not Me.ActiveMdiChild Is Nothing Then
                        If Me.ActiveMdiChild.Name = "WebApplicationForm" Then
                            _filterExpression = _webApplicationForm.BuildQuery()
                            _webApplicationForm.BindGrid(_filterExpression)
                        ElseIf Me.ActiveMdiChild.Name = "SiteForm" Then
                            _filterExpression = _siteForm.BuildQuery(True)
                            _siteForm.BindGrid(_filterExpression)
                        ElseIf Me.ActiveMdiChild.Name = "ListForm" Then
                            _filterExpression = _listForm.BuildQuery(False, True)
                            _listForm.BindGrid(_filterExpression)
                        End If
                        RowCountLabel.Text = "Number of rows: " & GridDisplayFunctions2.RowTotal
                    End If
                End If
                Me.Cursor = Cursors.Default
            End If
        End If
        Exit Sub
L0:
        ErrorLog.ActiveErrorLogWriter.WriteToLog("MainForm", "FilterButton_Click()", Err.Description)
        Resume Next
    End Sub
    ''' <summary>
    ''' After OK in the customize dialog, the active child rebuilds its query and rebinds its grid.
    ''' SqlConnString holds a query from BuildQuery, not a connection string. The arguments differ
    ''' from the filter Yes path: SiteForm gets False here against True there, and ListForm gets
    ''' (False, False) against (False, True).
    ''' </summary>
    Private Sub CustomizeButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CustomizeButton.Click, CustomViewMenuItem.Click, CustomViewStatusButton.Click
        On Error GoTo L0
        Dim objCustomize As CustomizeForm
        Dim SqlConnString As String
        If CustomizeButton.Enabled = True Then
            If System.IO.File.Exists(AppPaths.AppPaths.AppDataPath & "\ARKSPSettings\ServerSettings.xml") = False Then
                Windows.Forms.MessageBox.Show(_settingsMissingMessage, AppPaths.AppPaths.GetAppIdentity().ShortName, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                Me.Cursor = Cursors.WaitCursor
                objCustomize = New CustomizeForm
                objCustomize.ShowDialog()
                Me.Cursor = Cursors.Default
                If objCustomize.DialogResult = Windows.Forms.DialogResult.OK Then
                    If Not Me.ActiveMdiChild Is Nothing Then
                        If Me.ActiveMdiChild.Name = "WebApplicationForm" Then
                            SqlConnString = _webApplicationForm.BuildQuery()
                            _webApplicationForm.BindGrid(SqlConnString)
                        ElseIf Me.ActiveMdiChild.Name = "SiteForm" Then
                            SqlConnString = _siteForm.BuildQuery(False)
                            _siteForm.BindGrid(SqlConnString)
                        ElseIf Me.ActiveMdiChild.Name = "ListForm" Then
                            SqlConnString = _listForm.BuildQuery(False, False)
                            _listForm.BindGrid(SqlConnString)
                        End If
                    End If
                End If
                objCustomize.Dispose()
                objCustomize = Nothing
            End If
        End If
        Exit Sub
L0:
        ErrorLog.ActiveErrorLogWriter.WriteToLog("MainForm", "CustomizeButton_Click()", Err.Description)
        Resume Next
    End Sub
    ''' <summary>
    ''' ProfileExists here means "settings must be entered first". It becomes True when the settings
    ''' file is absent or the read leaves the third value empty, and that opens the settings dialog.
    ''' The reports manager opens only if the file exists afterward, so cancelling the settings
    ''' dialog on a first run leaves it closed.
    ''' </summary>
    Private Sub CustomReportsButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CustomReportsMenuItem.Click, CustomReportsButton.Click
        Dim objCustomReportManager As ReportsManagerForm
        Dim ProfileExists As Boolean = False
        objCustomReportManager = New ReportsManagerForm()

        Dim SqlConnString As String
        Dim objConfig As SettingsDialog
        Try
            If System.IO.File.Exists(AppPaths.AppPaths.AppDataPath & "\ARKSPSettings\ServerSettings.xml") = False Then
                ErrorLog.ActiveErrorLogWriter.WriteToLog("MainForm", "CustomReportsButton_Click()", "XML file ServerSettings.xml is not available")
                'used for passing forced first run mode to the below scope
                ProfileExists = True
            Else
                SqlConnString = ""
                Call AppPaths.AppPaths.ReadServerSettings("", "", SqlConnString)
                'Open config toolbar only if server settings are not configured.
                If SqlConnString = "" Then
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("MainForm", "CustomReportsButton_Click()", "SQL settings not set in XML file ServerSettings.xml")
                    ProfileExists = True
                End If
            End If
            If ProfileExists Then
                objConfig = New SettingsDialog("")
                objConfig.ShowDialog()
            End If
            If System.IO.File.Exists(AppPaths.AppPaths.AppDataPath & "\ARKSPSettings\ServerSettings.xml") Then
                objCustomReportManager.ShowDialog()
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("MainForm", "CustomReportsButton_Click()", ex.Message)
        Finally
            If objCustomReportManager IsNot Nothing Then
                objCustomReportManager = Nothing
            End If
        End Try
    End Sub
#End Region
    ''' <summary>
    ''' Scope globals are reset when no child is open, or when the only child is the task manager
    ''' form, so a new report does not inherit an old title, scope or selection. With another single
    ''' report child open, they are kept. Settings must then validate before the schema is ensured
    ''' and the wizard runs.
    ''' </summary>
    Private Sub ValidateQuickReportLaunch()
        Dim bProfileExists As Boolean = False
        Dim bFirstRun As Boolean = False

        Try
            If Me.MdiChildren.Length = 1 Then
                If Not Me.ActiveMdiChild Is Nothing Then
                    If UCase(Trim(Me.ActiveMdiChild.Name())) = "PRTASKMANAGER" Then
                        AppPaths.AppPaths.ReportTitle = ""
                        AppPaths.AppPaths.ScopeName = ""
                        AppPaths.AppPaths.ScopeUrl = ""
                        AppPaths.AppPaths.SelectedScopeItem = Nothing
                    End If
                End If
            ElseIf Me.MdiChildren.Length = 0 Then
                AppPaths.AppPaths.ReportTitle = ""
                AppPaths.AppPaths.ScopeName = ""
                AppPaths.AppPaths.ScopeUrl = ""
                AppPaths.AppPaths.SelectedScopeItem = Nothing
            End If
            If ValidateSQLServerSettings() = True Then
                Dim objPrReportsDataAccess As New AppPaths.DataTableSchemas
                objPrReportsDataAccess.EnsureDatabaseSchema(AppPaths.AppPaths.DatabaseName, False, "")
                objPrReportsDataAccess = Nothing
                LoadQuickReportsWizard()
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("MainForm", "ValidateQuickReportLaunch()", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Works on the default TaskRunState instance. On first use it is made an MDI child and shown
    ''' only if settings validate; when it is already visible, it is just activated. The row-count
    ''' label is cleared in both cases.
    ''' </summary>
    Private Sub ValidatePowerReportsLaunch()
        Dim bDefaultProfileExists As Boolean = True
        Dim bFirstRunMode As Boolean = False
        Try
            'Clear status bar if Filter and / or Custom View is applied.
            RowCountLabel.Text = ""
            If Not My.Forms.TaskRunState.Visible Then
                My.Forms.TaskRunState.MdiParent = Me
                My.Forms.TaskRunState.WindowState = FormWindowState.Normal
                If Me.ValidateSQLServerSettings() Then
                    My.Forms.TaskRunState.Show()
                End If
            Else
                My.Forms.TaskRunState.Activate()

            End If


        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("MainForm", "ValidatePowerReportsLaunch()", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Returns True when the stored settings use Windows Authentication, or SQL Authentication with
    ''' a stored profile for the login. Otherwise the settings dialog opens and the same test runs
    ''' on a fresh read. It returns False if the file is still absent or the data source is empty.
    ''' After a logged exception the function ends without a Return, so it yields the Boolean
    ''' default False.
    ''' </summary>
    Private Function ValidateSQLServerSettings() As Boolean
        Dim SQLServerAuthenticationMode As String
        Dim _ConfigParameterList As SettingsDialog
        Dim bFirstRunMode As Boolean
        Dim SQLDataSource As String
        Dim SQLLoginName As String
        Try
            SQLDataSource = "" : SQLServerAuthenticationMode = "" : SQLLoginName = "" : bFirstRunMode = False

            ' The read happens before the file check. With no file, the values stay the empty
            ' strings set just above, which forces first-run mode.
            Call AppPaths.AppPaths.ReadServerSettings("", SQLDataSource, SQLServerAuthenticationMode, SQLLoginName)

            If System.IO.File.Exists(AppPaths.AppPaths.AppDataPath & "\ARKSPSettings\ServerSettings.xml") Then
                'Open config toolbar only if server settings are not configured.
                If SQLServerAuthenticationMode = "" Then
                    bFirstRunMode = True
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("MainForm", "ValidateSQLServerSettings()", "SQL settings not set in XML file ServerSettings.xml")
                End If
            Else
                'used for passing forced first run mode to the below scope
                bFirstRunMode = True
                ErrorLog.ActiveErrorLogWriter.WriteToLog("MainForm", "ValidateSQLServerSettings()", "XML file ServerSettings.xml is not available")
            End If

            If bFirstRunMode = False Then

                'check for valid windows/sql server authentication and profile details
                If SQLServerAuthenticationMode = "Windows Authentication" OrElse (SQLServerAuthenticationMode = "SQL Authentication" AndAlso AppPaths.ProfileCatalog.ProfileExists(SQLLoginName) = True) Then
                    Return True
                End If
                ErrorLog.ActiveErrorLogWriter.WriteToLog("MainForm", "ValidateSQLServerSettings()", "Windows stored profile not found for username " & SQLLoginName)
            End If
            ' Also reached when settings exist but the profile test failed, right after that
            ' failure is logged, so the user can correct the settings.
            _ConfigParameterList = New SettingsDialog("")
            _ConfigParameterList.ShowDialog()
            If System.IO.File.Exists(AppPaths.AppPaths.AppDataPath & "\ARKSPSettings\ServerSettings.xml") Then
                SQLDataSource = "" : SQLServerAuthenticationMode = "" : SQLLoginName = ""
                Call AppPaths.AppPaths.ReadServerSettings("", SQLDataSource, SQLServerAuthenticationMode, SQLLoginName)

                'check for windows credentials profile
                If String.IsNullOrEmpty(SQLDataSource) Then
                    Return False
                Else
                    If (SQLServerAuthenticationMode = "Windows Authentication") OrElse (SQLServerAuthenticationMode = "SQL Authentication" AndAlso AppPaths.ProfileCatalog.ProfileExists(SQLLoginName) = True) Then
                        Return True
                    Else
                        Return False
                    End If
                End If
            Else
                Return False
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("MainForm", "ValidateSQLServerSettings()", ex.Message)
        End Try
    End Function
#Region "Quick Reports"
    ''' <summary>
    ''' Unlike the toolbar button, this menu path leaves IsTaskManagerContext unchanged.
    ''' </summary>
    Private Sub QuickReportsMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles QuickReportsMenu.Click
        ValidateQuickReportLaunch()
    End Sub
    Private Sub TaskManagerMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TaskManagerMenuItem.Click, TaskManagerToolButton.Click
        ValidatePowerReportsLaunch()
    End Sub
    Private Sub ArkspSettingsMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ArkspSettingsMenuItem.Click
        Dim objConfig As SettingsDialog = New SettingsDialog("")
        objConfig.ShowDialog()
    End Sub
    Private Sub ShowTaskStatusMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowTaskStatusMenuItem.Click
        ' The menu passes True to ShowRecentTasks, while the startup path in ShowRecentTaskStatus
        ' passes False. The form is disposed as soon as the call returns.
        Dim objTaskStatus As TaskStatusForm = New TaskStatusForm
        objTaskStatus.ShowRecentTasks(True)
        objTaskStatus.Dispose()
        objTaskStatus = Nothing
    End Sub
    Private Sub ErrorAlertMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowErrorAlertMenuItem.Click
        ' Flips the check mark on each click; MainForm_Load starts it checked.
        If ShowErrorAlertMenuItem.Checked = True Then
            ShowErrorAlertMenuItem.Checked = False
        Else
            ShowErrorAlertMenuItem.Checked = True
        End If
    End Sub
    Private Sub ShowActionsPane_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowActionsPaneMenuItem.Click, ShowActionsPaneStripItem.Click
        ' Restores the task manager's actions panel only when that form is visible and the panel
        ' is hidden. The tasks panel is docked left, and both the menu item and the strip item are
        ' disabled.
        Try
            If My.Forms.TaskRunState.Visible = True Then
                If My.Forms.TaskRunState.ActionsPanel.Visible = False Then
                    My.Forms.TaskRunState.TasksPanel.Dock = DockStyle.Left
                    My.Forms.TaskRunState.ActionsPanel.Visible = True
                    ShowActionsPaneMenuItem.Enabled = False
                    ShowActionsPaneStripItem.Enabled = False
                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("mainForm", "ShowActionsPaneToolStripMenuItem_Click()", ex.Message)
        End Try
    End Sub
    Private Sub ExitMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitMenuItem.Click
        ' Application.Exit closes the open forms, which raises FormClosed here and with it the
        ' shutdown cleanup.
        Application.Exit()
    End Sub
    Private Sub AboutMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AboutMenuItem.Click
        AppPaths.AppPaths.ShowAboutDialog(Me, CType(LogoPictureBox.Image, Bitmap), False)
    End Sub
    Private Sub ContentsMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ContentsMenuItem.Click
        ' The help file is looked up next to the executable; if it is not there, a message is
        ' shown instead.
        If System.IO.File.Exists(My.Application.Info.DirectoryPath & "\ARKSP2007.chm") Then
            Help.ShowHelp(Me, My.Application.Info.DirectoryPath & "\ARKSP2007.chm")
        Else
            MsgBox("Unable to find the help file.", MsgBoxStyle.Exclamation, AppGlobals.AppInfo.ApplicationTitle)
        End If
    End Sub
    Private Sub CascadeMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        LayoutMdi(MdiLayout.Cascade)
    End Sub
    Private Sub TileVerticalMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        LayoutMdi(MdiLayout.TileVertical)
    End Sub
    Private Sub TileHorizontalMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        LayoutMdi(MdiLayout.TileHorizontal)
    End Sub
    Private Sub ArkspErrorLogMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ArkspErrorLogMenuItem.Click
        Dim ErrorLogFile As String = ""
        ErrorLogFile = AppPaths.AppPaths.AppDataPath & "\Log\ARKSPErrorLog.txt"
        If System.IO.File.Exists(ErrorLogFile) Then
            ' Process.Start on a file path opens it with the shell's default program for that file
            ' type.
            Process.Start(ErrorLogFile)
        Else
            MsgBox("Unable to find the ARKSP error log file.", MsgBoxStyle.Exclamation, AppGlobals.AppInfo.ApplicationTitle)
        End If
    End Sub
    ''' <summary>
    ''' The dialog is prefilled from settings when the file exists; otherwise it opens with 2 days
    ''' and False. On OK the purge interval and activation-only flag are saved with #1/1/1111# as
    ''' the date argument, unlike shutdown, which saves Now after a shrink.
    ''' </summary>
    Private Sub DatabaseTruncationMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DatabaseTruncationMenuItem.Click
        Dim objTruncateDialog As New AppPaths.TruncationSettingsDialog
        Dim PurgeBeforeShrink As Integer = 2
        Dim ApplyDateBasedTruncationOnApplicationActivatedOnly As Boolean = False
        Try
            If System.IO.File.Exists(AppPaths.AppPaths.AppDataPath & "\ARKSPSettings\ServerSettings.xml") Then
                Call AppPaths.AppPaths.ReadServerSettings("", "", "", "", "", "", "", "", "", "", "", PurgeBeforeShrink, #1/1/1111#, ApplyDateBasedTruncationOnApplicationActivatedOnly)
                objTruncateDialog.SetPurgeDays(PurgeBeforeShrink)
                objTruncateDialog.SetTruncateOnActivatedOnly(ApplyDateBasedTruncationOnApplicationActivatedOnly)
            End If
            If objTruncateDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
                PurgeBeforeShrink = objTruncateDialog.GetPurgeDays()
                ApplyDateBasedTruncationOnApplicationActivatedOnly = objTruncateDialog.GetTruncateOnActivatedOnly()
                AppPaths.AppPaths.SaveServerSettings("", GridDisplayFunctions2.StatusUpdater, 4, "", "", "", "", "", "", "", "", "", "", PurgeBeforeShrink, #1/1/1111#, ApplyDateBasedTruncationOnApplicationActivatedOnly)
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("MainFrom", "DatabaseTruncationMenu_Click", ex.Message)
        Finally
            objTruncateDialog.Dispose()
            objTruncateDialog = Nothing
        End Try
    End Sub
    Private Sub DatabaseCleanupMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DatabaseCleanupMenuItem.Click
        Dim objCleanup As DatabasesCleanupDialog = New DatabasesCleanupDialog
        objCleanup.ShowDialog()
    End Sub
#End Region
#Region "Quick reports methods"
    ''' <summary>
    ''' Runs the wizard and, when a report is chosen, prepares its population table and opens the
    ''' matching child form. On the first load, or when the report name differs from the last load,
    ''' a population table is created under the newly computed name. When the previous report
    ''' differs, its table and, for two reports, its extra tables are dropped first. Loading the
    ''' same report again keeps the existing table. Errors are logged and execution resumes at the
    ''' next statement.
    ''' </summary>
    Private Sub LoadQuickReportsWizard()
        On Error GoTo L0
        Dim objPrReportsDataAccess As System.Data.SqlClient.SqlConnection
        Dim bDeletePopulationTable As Boolean = False
        _quickReportsWizard = New AppGlobals.QuickReportsWizard
        ' Cancel with no child open disables the report controls and marks nothing as loaded. With
        ' a child open, the current report stays as it was.
        If _quickReportsWizard.ShowDialog = Windows.Forms.DialogResult.Cancel Then
            If Me.ActiveMdiChild Is Nothing Then
                GridDisplayFunctions2.SetControlsEnabled(False)
                _quickReportsLoaded = False
            End If
            Exit Sub
        End If
        'load the chosen record set definition
        _reportContext = _quickReportsWizard.GetSelectedReport().Clone
        PublishReportState()
        _quickReportsWizard.Dispose()
        objPrReportsDataAccess = AppPaths.DatabaseHelper.OpenConnection(AppPaths.AppPaths.DatabaseName, False, "", "LoadQuickReportsWizard()")
        _newPopulationTableName = AppPaths.DataTableSchemas.GetPopulationTableName(_reportContext.GetReportCategory(), _reportContext.GetReportName())
        ' Example: with previous report "Site Hits Summary" and new report "Web Parts
        ' Utilization", the old population table and SiteUsageTempTable (if present) are dropped,
        ' then the new table is created. Loading the same name twice drops and creates nothing.
        If String.IsNullOrEmpty(_previousReportName) = False Then
            If Not _previousReportName = _reportContext.GetReportName() Then
                AppPaths.DataTableSchemas.DropTable(objPrReportsDataAccess, _populationTableName)
                If _previousReportName = "Site Hits Summary" Then
                    If AppPaths.DatabaseHelper.TableExists(objPrReportsDataAccess, "SiteUsageTempTable", "1-LoadQuickReportsWizard()") Then
                        AppPaths.DataTableSchemas.DropTable(objPrReportsDataAccess, "SiteUsageTempTable")
                    End If
                ElseIf _previousReportName = "Web Parts Utilization" Then
                    If AppPaths.DatabaseHelper.TableExists(objPrReportsDataAccess, "WebPagesTable", "2-LoadQuickReportsWizard()") Then
                        AppPaths.DataTableSchemas.DropTable(objPrReportsDataAccess, "WebPagesTable")
                    End If
                    If AppPaths.DatabaseHelper.TableExists(objPrReportsDataAccess, "WebPartsTable", "3-LoadQuickReportsWizard()") Then
                        AppPaths.DataTableSchemas.DropTable(objPrReportsDataAccess, "WebPartsTable")
                    End If
                End If
                bDeletePopulationTable = True
            End If
        Else
            bDeletePopulationTable = True
        End If

        If bDeletePopulationTable Then
            AppPaths.DataTableSchemas.CreatePopulationTable(objPrReportsDataAccess, _reportContext.GetReportName(), _reportContext.GetReportCategory(), _newPopulationTableName)
        End If

        ' The connection is closed and released only when it is open.
        If Not objPrReportsDataAccess Is Nothing Then
            If objPrReportsDataAccess.State = ConnectionState.Open Then
                objPrReportsDataAccess.Close()
                objPrReportsDataAccess = Nothing
            End If
        End If

        ' Both fields are updated after the table work, so shutdown and the next wizard run drop
        ' the table that now exists.
        _previousReportName = _reportContext.GetReportName()
        _populationTableName = _newPopulationTableName
        ' DoEvents lets pending window messages, such as repaints after the wizard closes, be
        ' processed before the child forms are swapped.
        Application.DoEvents()
        ' Scope accepts upper or title case. The active child is closed unless it is the task
        ' manager, then a new form for the scope is created, given the context, parented and
        ' shown, with report controls enabled just before Show. ListForm takes the context through
        ' ReportContext rather than Context.
        If _reportContext.GetReportScope() = "WEBAPPLICATION" Or _reportContext.GetReportScope() = "Web Application" Then
            If Not ActiveMdiChild Is Nothing Then
                If Not UCase(Trim(ActiveMdiChild.Name)) = "PRTASKMANAGER" Then
                    ActiveMdiChild.Close()
                End If
            End If
            _webApplicationForm = New WebApplicationForm
            _webApplicationForm.Context = _reportContext
            _webApplicationForm.MdiParent = Me
            Call GridDisplayFunctions2.SetControlsEnabled(True)
            _webApplicationForm.Show()
        ElseIf _reportContext.GetReportScope() = "SITE" Or _reportContext.GetReportScope() = "Site" Then
            If Not ActiveMdiChild Is Nothing Then
                If Not UCase(Trim(ActiveMdiChild.Name)) = "PRTASKMANAGER" Then
                    ActiveMdiChild.Close()
                End If
            End If
            _siteForm = New SiteForm
            _siteForm.Context = _reportContext
            _siteForm.MdiParent = Me
            Call GridDisplayFunctions2.SetControlsEnabled(True)
            _siteForm.Show()
        ElseIf _reportContext.GetReportScope() = "LIST" Or _reportContext.GetReportScope() = "List" Then
            If Not ActiveMdiChild Is Nothing Then
                If Not UCase(Trim(ActiveMdiChild.Name)) = "PRTASKMANAGER" Then
                    ActiveMdiChild.Close()
                End If
            End If
            _listForm = New ListForm
            _listForm.ReportContext = _reportContext
            _listForm.MdiParent = Me
            Call GridDisplayFunctions2.SetControlsEnabled(True)
            _listForm.Show()
        End If
        ' Set even when the scope matched none of the three branches.
        _quickReportsLoaded = True
        Exit Sub
L0:
        ErrorLog.ActiveErrorLogWriter.WriteToLog("MainForm", "LoadQuickReportsWizard()", Err.Description)
        Resume Next
    End Sub
    ''' <summary>
    ''' Startup variant of the recent-tasks display, passing False where the menu passes True.
    ''' </summary>
    Private Sub ShowRecentTaskStatus()
        Dim objTaskStatus As TaskStatusForm = New TaskStatusForm
        objTaskStatus.ShowRecentTasks(False)
        objTaskStatus.Dispose()
        objTaskStatus = Nothing
    End Sub
#End Region
    Private Sub PublishButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PublishButton.Click, PublishMenuItem.Click
        Try
            If PublishButton.Enabled = True Then
                If System.IO.File.Exists(AppPaths.AppPaths.AppDataPath & "\ARKSPSettings\ServerSettings.xml") = False Then
                    Windows.Forms.MessageBox.Show(_settingsMissingMessage, AppPaths.AppPaths.GetAppIdentity().ShortName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                Else
                    Dim objPublish As PublishReportForm
                    objPublish = New PublishReportForm()
                    objPublish.ShowDialog()
                    ' Only Cancel and OK results close and dispose the publish dialog here.
                    If objPublish.DialogResult = Windows.Forms.DialogResult.Cancel Or objPublish.DialogResult = Windows.Forms.DialogResult.OK Then
                        objPublish.Close()
                        objPublish.Dispose()
                        objPublish = Nothing
                    End If
                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("MainForm", "PublishButton_Click()", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Loads the rows named by GridDisplayFunctions2.SourceName into a table and passes it to the
    ''' report viewer. The header lines are category, name, scope and URL. Date-range reports add
    ''' either "Last N days" or a start and end date, plus a since date where the report uses one.
    ''' The export dialog opens instead of a preview window, and the Finally block closes the
    ''' connection.
    ''' </summary>
    Private Sub ExportButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExportButton.Click, ExportMenuItem.Click

        If ExportButton.Enabled = True Then
            If System.IO.File.Exists(AppPaths.AppPaths.AppDataPath & "\ARKSPSettings\ServerSettings.xml") = False Then
                Windows.Forms.MessageBox.Show(_settingsMissingMessage, AppPaths.AppPaths.GetAppIdentity().ShortName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            Dim dPrReportsDataAccess As New Data.SqlClient.SqlConnection
            Dim dtExportData As Data.DataTable = Nothing
            Me.Cursor = Cursors.WaitCursor
            Dim iRowCount As Integer
            Dim objReportViewer As Main = Nothing

            Try
                dPrReportsDataAccess = AppPaths.DatabaseHelper.OpenConnection(AppPaths.AppPaths.GetConnectionInfo().DatabaseName, False, "", "ExportButton_Click")
                If Not dPrReportsDataAccess Is Nothing Then
                    If dPrReportsDataAccess.State = ConnectionState.Open Then
                        dtExportData = AppPaths.DatabaseHelper.GetDataTable(GridDisplayFunctions2.SourceName, dPrReportsDataAccess, "ExportButton_Click")

                        If Not dtExportData Is Nothing Then
                            ' Removing a trailing backslash from the shared AppDataPath keeps a
                            ' single separator when "\log\arksperrorlog.txt" is appended. This
                            ' changes the global for every later user.
                            If AppPaths.AppPaths.AppDataPath.EndsWith("\") Then
                                AppPaths.AppPaths.AppDataPath = AppPaths.AppPaths.AppDataPath.Remove(AppPaths.AppPaths.AppDataPath.Length - 1, 1)
                            End If
                            objReportViewer = New Main("Pelvera's " & AppPaths.AppPaths.GetAppIdentity().ProductName, AppPaths.AppPaths.GetAppIdentity().Version, AppPaths.AppPaths.GetAppIdentity().ShortName, AppPaths.AppPaths.AppDataPath, AppPaths.AppPaths.AppDataPath & "\log\arksperrorlog.txt", AppPaths.AppPaths.GetAppIdentity().IsEvaluation, AppPaths.AppPaths.GetAppIdentity().EvaluationNote, AppPaths.AppPaths.GetAppIdentity().MaxEvaluationRows, False, True, True, False)
                            Dim ReportName As String = _reportContext.GetReportName()
                            objReportViewer.AddReportHeader("Report Category", GridDisplayFunctions2.NormalizeReportType(_reportContext.GetReportCategory()))
                            objReportViewer.AddReportHeader("Report Name", ReportName)
                            objReportViewer.AddReportHeader("Scope", AppPaths.AppPaths.ScopeName)
                            objReportViewer.AddReportHeader("URL", AppPaths.AppPaths.ScopeUrl)
                            If AppPaths.GroupByOptionsProvider.IsDateRangeReport(ReportName) Then
                                If AppPaths.AppPaths.useDays Then
                                    objReportViewer.AddReportHeader("Date range", "Last " & AppPaths.AppPaths.reportdays & " days")
                                Else
                                    objReportViewer.AddReportHeader("Date range", "Between " & AppPaths.AppPaths.reportStartDate.Date & " and " & AppPaths.AppPaths.reportEndDate.Date)
                                End If
                                If AppPaths.GroupByOptionsProvider.IsDataSinceReport(ReportName) Then
                                    objReportViewer.AddReportHeader("Report available since", AppPaths.AppPaths.DataAvailableSince)
                                End If
                            End If

                            If Not dtExportData Is Nothing Then
                                iRowCount = 0
                                iRowCount = dtExportData.Rows.Count
                                ' The record-count header is capped for evaluation identities; for
                                ' example, 500 rows with a maximum of 100 prints 100. The full
                                ' table still goes to CreateReportUsingDataTable, and an empty
                                ' table gets no count header.
                                If iRowCount > 0 Then
                                    If AppPaths.AppPaths.GetAppIdentity().IsEvaluation = True Then
                                        If iRowCount > AppPaths.AppPaths.GetAppIdentity().MaxEvaluationRows Then
                                            iRowCount = AppPaths.AppPaths.GetAppIdentity().MaxEvaluationRows
                                        End If
                                    End If
                                    objReportViewer.AddReportHeader("Number of records", iRowCount)
                                End If
                            End If
                            objReportViewer.CreateReportUsingDataTable(dtExportData)
                            objReportViewer.LoadReportViewer()
                            ' The cursor is restored before the export dialog opens.
                            Me.Cursor = Cursors.Default
                            objReportViewer.ShowExportDialog()
                        End If
                    End If
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("MainForm", "ExportButton_Click()", ex.Message)
            Finally
                If Not dtExportData Is Nothing Then
                    dtExportData = Nothing
                End If
                If Not dPrReportsDataAccess Is Nothing Then
                    dPrReportsDataAccess.Close()
                    dPrReportsDataAccess = Nothing
                End If
                If Not objReportViewer Is Nothing Then
                    objReportViewer = Nothing
                End If

            End Try
        End If
    End Sub
    ''' <summary>
    ''' Reads the same source table and passes it to ExportAndEmailReport, together with the scope,
    ''' title and date-range globals, an "Export" folder and the log path under the application data
    ''' folder. The status starts at -1 before the call.
    ''' </summary>
    Private Sub EmailButton_Click(sender As Object, e As EventArgs) Handles EmailButton.Click
        Dim DBConnection As New Data.SqlClient.SqlConnection
        Dim SqlDataTableNameForReport As DataTable = Nothing
        Dim ReportName As String = ""
        Dim Scheduler As String = ""
        Dim ReportExportDirectory As String = IO.Path.Combine(AppPaths.AppPaths.AppDataPath, "Export")
        Dim ErrorLogPath As String = IO.Path.Combine(AppPaths.AppPaths.AppDataPath, "log\arksperrorlog.txt")
        Dim DBExportEmailStatus As AppPaths.AppPaths.ExportEmailStatus = -1

        Me.Cursor = Cursors.WaitCursor

        Try
            DBConnection = AppPaths.DatabaseHelper.OpenConnection(AppPaths.AppPaths.GetConnectionInfo().DatabaseName, False, "", "ExportButton_Click")
            If Not DBConnection Is Nothing Then
                If DBConnection.State = ConnectionState.Open Then
                    SqlDataTableNameForReport = AppPaths.DatabaseHelper.GetDataTable(GridDisplayFunctions2.SourceName, DBConnection, "QR Email Export")
                    If Not SqlDataTableNameForReport Is Nothing Then
                        AppPaths.AppPaths.ReadServerSettings("", "", "", "", "", ReportName, Scheduler)
                        DBExportEmailStatus = AppPaths.AppPaths.ExportAndEmailReport(False, ErrorLogPath, AppPaths.AppPaths.GetAppIdentity().IsEvaluation, AppPaths.AppPaths.GetAppIdentity().MaxEvaluationRows, _
                                                     System.Environment.MachineName, _
                                                     AppPaths.AppPaths.ReportScope, _
                                                     AppPaths.AppPaths.ReportTitle, _
                                                     AppPaths.AppPaths.ReportTitle, _
                                                     AppPaths.AppPaths.ScopeName, _
                                                     AppPaths.AppPaths.ScopeUrl, _
                                                     "", "", _
                                                     AppPaths.AppPaths.ReportTitle, _
                                                     AppPaths.AppPaths.reportdays, _
                                                     AppPaths.AppPaths.reportStartDate.Date, _
                                                     AppPaths.AppPaths.reportEndDate.Date, SqlDataTableNameForReport, AppPaths.AppPaths.ReportTitle, "", "", "", "", "", ReportExportDirectory, False)
                        ' Visual Basic Select Case does not fall through. Only
                        ' ReportEMailedSuccessfully shows a message; the other listed statuses,
                        ' and any unlisted value, do nothing.
                        Select Case DBExportEmailStatus
                            Case AppPaths.AppPaths.ExportEmailStatus.ReportExported
                            Case AppPaths.AppPaths.ExportEmailStatus.ReportExportEmailedSuccessfully
                            Case AppPaths.AppPaths.ExportEmailStatus.ReportEMailedSuccessfully
                                MessageBox.Show("Report e-mailed successfully.", AppPaths.AppPaths.GetAppIdentity().ShortName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Case AppPaths.AppPaths.ExportEmailStatus.ReportEMailJobCreationSuccess
                            Case AppPaths.AppPaths.ExportEmailStatus.ReceipentListEmpty
                        End Select
                    End If
                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("MainForm", "ExportButton_Click()", ex.Message)
        Finally
            If Not SqlDataTableNameForReport Is Nothing Then
                SqlDataTableNameForReport = Nothing
            End If
            If Not DBConnection Is Nothing Then
                DBConnection.Close()
                DBConnection = Nothing
            End If
        End Try
        ' The cursor is reset after the Finally block, once the connection has been closed.
        Me.Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' Uses the same data and header lines as export, but builds the viewer with different flags
    ''' and opens it with LoadReportViewer. Its since-date header reads "Data available since",
    ''' where export uses "Report available since". There is no Try here: the error handler logs and
    ''' continues at the next statement, so the cleanup below still runs after a failed call.
    ''' </summary>
    Private Sub ReportViewerButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ReportViewerButton.Click, PrintPreviewMenuItem.Click
        On Error GoTo L0
        Dim iRowCount As Integer
        If ReportViewerButton.Enabled = True Then
            If System.IO.File.Exists(AppPaths.AppPaths.AppDataPath & "\ARKSPSettings\ServerSettings.xml") = False Then
                ErrorLog.ActiveErrorLogWriter.WriteToLog("MainForm", "ReportViewerButton_Click()", "File " & AppPaths.AppPaths.AppDataPath & "\ARKSPSettings\ServerSettings.xml does not exist.")
                Windows.Forms.MessageBox.Show(_settingsMissingMessage, AppPaths.AppPaths.GetAppIdentity().ShortName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            Dim dPrReportsDataAccess As New Data.SqlClient.SqlConnection
            Dim dtReportPreviewData As Data.DataTable = Nothing
            Me.Cursor = Cursors.WaitCursor
            Dim objReportViewer As Main = Nothing


            dPrReportsDataAccess = AppPaths.DatabaseHelper.OpenConnection(AppPaths.AppPaths.GetConnectionInfo().DatabaseName, False, "", "ReportViewerButton_Click")
            If Not dPrReportsDataAccess Is Nothing Then
                If dPrReportsDataAccess.State = ConnectionState.Open Then
                    dtReportPreviewData = AppPaths.DatabaseHelper.GetDataTable(GridDisplayFunctions2.SourceName, dPrReportsDataAccess, "ReportViewerButton_Click")
                    If Not dtReportPreviewData Is Nothing Then
                        objReportViewer = New Main("Pelvera's " & AppPaths.AppPaths.GetAppIdentity().ProductName, AppPaths.AppPaths.GetAppIdentity().Version, AppPaths.AppPaths.GetAppIdentity().ShortName, AppPaths.AppPaths.AppDataPath, AppPaths.AppPaths.AppDataPath & "\log\arksperrorlog.txt", AppPaths.AppPaths.GetAppIdentity().IsEvaluation, AppPaths.AppPaths.GetAppIdentity().EvaluationNote, AppPaths.AppPaths.GetAppIdentity().MaxEvaluationRows, True, False, True, False)
                        Dim ReportName As String = _reportContext.GetReportName()
                        objReportViewer.AddReportHeader("Report Category", GridDisplayFunctions2.NormalizeReportType(_reportContext.GetReportCategory()))
                        objReportViewer.AddReportHeader("Report Name", ReportName)
                        objReportViewer.AddReportHeader("Scope", AppPaths.AppPaths.ScopeName)
                        objReportViewer.AddReportHeader("URL", AppPaths.AppPaths.ScopeUrl)
                        If AppPaths.GroupByOptionsProvider.IsDateRangeReport(ReportName) Then
                            If AppPaths.AppPaths.useDays Then
                                objReportViewer.AddReportHeader("Date range", "Last " & AppPaths.AppPaths.reportdays & " days")
                            Else
                                objReportViewer.AddReportHeader("Date range", "Between " & AppPaths.AppPaths.reportStartDate.Date & " and " & AppPaths.AppPaths.reportEndDate.Date)
                            End If
                            If AppPaths.GroupByOptionsProvider.IsDataSinceReport(ReportName) Then
                                objReportViewer.AddReportHeader("Data available since", AppPaths.AppPaths.DataAvailableSince)
                            End If


                        End If

                        If Not dtReportPreviewData Is Nothing Then
                            ' The count header appears only when there is at least one row, capped
                            ' the same way as in export.
                            If dtReportPreviewData.Rows.Count > 0 Then
                                iRowCount = 0
                                iRowCount = dtReportPreviewData.Rows.Count
                                If AppPaths.AppPaths.GetAppIdentity().IsEvaluation = True Then
                                    If iRowCount > AppPaths.AppPaths.GetAppIdentity().MaxEvaluationRows Then
                                        iRowCount = AppPaths.AppPaths.GetAppIdentity().MaxEvaluationRows
                                    End If
                                End If
                                objReportViewer.AddReportHeader("Number of records", iRowCount)
                            End If
                        End If

                        ' With an empty status message the fifth argument is True; otherwise it is
                        ' GridDisplayFunctions2.IsGridFilled.
                        If GridDisplayFunctions2.StatusMessage = "" Then
                            objReportViewer.AddTableColumnProperties(GridDisplayFunctions2.StatusMessage, 2, True, True, True, True)
                        Else
                            objReportViewer.AddTableColumnProperties(GridDisplayFunctions2.StatusMessage, 2, True, True, GridDisplayFunctions2.IsGridFilled, True)
                        End If

                        objReportViewer.CreateReportUsingDataTable(dtReportPreviewData)
                        objReportViewer.LoadReportViewer()
                        Me.Cursor = Cursors.Default
                    End If
                End If
            End If

            If Not dtReportPreviewData Is Nothing Then
                dtReportPreviewData = Nothing
            End If
            If Not dPrReportsDataAccess Is Nothing Then
                dPrReportsDataAccess.Close()
                dPrReportsDataAccess = Nothing
            End If
            If Not objReportViewer Is Nothing Then
                objReportViewer = Nothing
            End If
        End If
        Exit Sub
L0:
        ErrorLog.ActiveErrorLogWriter.WriteToLog("MainForm", "ReportViewerButton_Click()", Err.Description)
        Resume Next
    End Sub
End Class
