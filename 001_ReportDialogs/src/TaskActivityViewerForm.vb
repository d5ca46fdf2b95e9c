' Shows the reports of one run of a task, using the task history stored as XML, and lets the user
' step to the previous or next run, open output paths, read remarks and export the list as HTML.
' Load and both navigation buttons follow the same order of calls. SetTimeInfo fills the time
' boxes. LoadTaskActivityInfoIntoGrid then reads those boxes to find the history file and filter
' its rows. Each report row it adds also queues a ReportEntry in reportSettingsList.
' LoadReportSettingsInfoIntoGrid renders and empties that queue. Finally EnableDisablePreviousNext
' sets the arrows from the record's flags and the caller's grid.
Imports System.IO
Imports Pelvera.Office.Application

Partial Public Class TaskActivityViewerForm
    ''' <summary>
    ''' Grid passed in by the caller. It is read for two things only: its row count, which decides
    ''' whether navigation is possible at all, and, when showAllRep is set, the first cell of its
    ''' selected row, which becomes the active task name.
    ''' </summary>
    Private dtgReportsInfo As System.Windows.Forms.DataGridView
    ''' <summary>
    ''' Record that describes the run to show first. Only the Load handler reads it. Its start and
    ''' end times and its up and down flags seed the whole screen.
    ''' </summary>
    Private SearchParams As AppGlobals.ActivityEntry
    ''' <summary>
    ''' Module name passed as the first argument to every error log write in this class, so log
    ''' entries can be traced back here.
    ''' </summary>
    Private Const c_strModuleName As String = "TaskActivityViewer"
    ''' <summary>
    ''' When True, navigation re-reads the task name from the caller's selected row on each step.
    ''' The same flag is also passed to the ActivityEntry that moves between records.
    ''' </summary>
    Private showAllRep As Boolean
    ''' <summary>
    ''' Work list shared by the grid loaders. LoadTaskActivityInfoIntoGrid and GetExportSettings
    ''' append one entry per report row. LoadReportSettingsInfoIntoGrid renders the entries and then
    ''' clears the list, so the grids must be refilled in that order on every load or step.
    ''' </summary>
    Private reportSettingsList As New List(Of ReportEntry)

    Public Const PermissionIssueSuffix As String = " -> Permission issue."
    ''' <summary>
    ''' Status strings compared against stored history values. TerminatedStatus is also the fallback
    ''' text ShowRemarks shows when a row has blank remarks, and CompletedStatus is the only stored
    ''' status that is displayed unchanged.
    ''' </summary>
    Public Const TerminatedStatus As String = "Terminated abnormally."
    Public Const CompletedStatus As String = "Completed Successfully."
    Public Const IncompleteStatus As String = "Incomplete."
    Public Const RunningStatus As String = "Running"
    Public Const EvaluationExpiredMessage As String = "Evaluation period expired."

    ''' <summary>
    ''' Files log screen constructor. Creates the screen with the selected task information to be shown.
    ''' </summary>
    ''' <param name="pdtgReportsInformation">Selected datagridview object is holds the selected task details.</param>
    ''' <param name="pobjSearchParams">Serch params object holds the selected task details.</param>
    Public Sub New(Optional ByVal pdtgReportsInformation As System.Windows.Forms.DataGridView = Nothing, Optional ByVal pobjSearchParams As AppGlobals.ActivityEntry = Nothing, Optional ByVal pblnShowAllReports As Boolean = False)
        ' All parameters are optional, but the Load handler reads SearchParams and dtgReportsInfo.
        ' A form built with the defaults throws inside Load, and that exception is caught and
        ' logged rather than shown.
        MyBase.New()
        ' This call is required by the Designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.

        'Added to get the selected report details,search params and setting for searching reports to the local variables.

        dtgReportsInfo = pdtgReportsInformation
        SearchParams = pobjSearchParams
        showAllRep = pblnShowAllReports

    End Sub

    ''' <summary>
    ''' Handles load event of files form. Gets the task information and loads the reports of the task into the grids.
    ''' </summary>
    ''' <param name="sender">Sender of the load event</param>
    ''' <param name="e">Passes the contextual information about the event.</param>
    Private Sub ExportedFilesList_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' The wait cursor and the active window handle bracket the whole load. The handle is
            ' set to zero again after the grids are filled.
            Me.Cursor = Cursors.WaitCursor
            AppGlobals.AppState.SetActiveWindowHandle(Me.Handle.ToInt32())
            TaskNameBox.Text = AppGlobals.AppInfo.ActiveTaskName

            ' SetTimeInfo must run first. LoadTaskActivityInfoIntoGrid and
            ' GetTerminatedReportsDetails build the history file path and row filters from
            ' StartTimeBox and EndTimeBox, not from their own parameters.
            SetTimeInfo(SearchParams.StartTime, SearchParams.EndTime)
            LoadTaskActivityInfoIntoGrid(SearchParams.StartTime, SearchParams.EndTime)
            ' Runs after the report grid is filled because it renders the ReportEntry items queued
            ' while that grid was built. Called earlier, it would show "No data is available".
            LoadReportSettingsInfoIntoGrid()
            ' The up and down flags come from the search record. Whether the buttons can be
            ' enabled at all also depends on the caller's grid holding more than one row.
            EnableDisablePreviousNext(SearchParams.IsUpDisabled, SearchParams.IsDownDisabled)

            AppGlobals.AppState.SetActiveWindowHandle(0)
            Me.Cursor = Cursors.Default

        Catch ex As Exception
            Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(c_strModuleName, "ExportedFilesList_Load()", ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Handles the shown event of the form.
    ''' </summary>
    ''' <param name="sender">Sender of the form.</param>
    ''' <param name="e">Passes the contextual information about the event.</param>
    Private Sub ExportedFilesList_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        ' Clears any row the settings grid selects when the form first appears, so no settings row
        ' is shown highlighted at first display.
        SettingsGrid.ClearSelection()
    End Sub

    ''' <summary>
    ''' Shows the next history event details in the grids.
    ''' </summary>
    ''' <param name="sender">Sender of the event..</param>
    ''' <param name="e">Passes the contextual information about the event.</param>
    Private Sub DownButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DownButton.Click
        Dim tblFileInfo As AppGlobals.IExportJob
        Try

            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
            AppGlobals.AppState.SetActiveWindowHandle(Me.Handle.ToInt32())

            ' A new ActivityEntry is created on each click and asked for the next record. The
            ' times and flags it exposes afterwards drive the same refresh sequence as the Load
            ' handler.
            tblFileInfo = New AppGlobals.ActivityEntry(showAllRep)
            tblFileInfo.GetNextRecord()

            If showAllRep Then
                ' With showAllRep set, the task name is taken from the caller's currently selected
                ' row and written back to ActiveTaskName, which the history file path, the row
                ' filters and the export file name all read.
                TaskNameBox.Text = CStr(dtgReportsInfo.SelectedRows(0).Cells(0).Value)
                AppGlobals.AppInfo.ActiveTaskName = TaskNameBox.Text
            End If

            ' Same order as in Load: times first, because the grid loaders read the time boxes;
            ' then the report grid, which queues settings; then the settings grid, which consumes
            ' them; then the arrows.
            SetTimeInfo(tblFileInfo.StartTime, tblFileInfo.EndTime)
            LoadTaskActivityInfoIntoGrid(tblFileInfo.StartTime, tblFileInfo.EndTime)
            LoadReportSettingsInfoIntoGrid()
            EnableDisablePreviousNext(tblFileInfo.IsUpDisabled, tblFileInfo.IsDownDisabled)

            AppGlobals.AppState.SetActiveWindowHandle(0)
            Me.Cursor = System.Windows.Forms.Cursors.Default

        Catch ex As Exception
            Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(c_strModuleName, "DownButton_Click()", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Handles the click event of up button. It will show the previous event details.
    ''' </summary>
    ''' <param name="sender">Sender of the event.</param>
    ''' <param name="e">Passes the contextual information about the event.</param>
    Private Sub UpButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UpButton.Click
        Dim tblFileInfo As AppGlobals.IExportJob
        Try

            Me.Cursor = Cursors.WaitCursor
            AppGlobals.AppState.SetActiveWindowHandle(Me.Handle.ToInt32())

            ' The report rows are cleared before moving. LoadTaskActivityInfoIntoGrid clears and
            ' rebuilds the grid only when the new start time is non-empty, so after an empty start
            ' time the grid is left empty on this path.
            ReportGrid.Rows.Clear()

            tblFileInfo = New AppGlobals.ActivityEntry(showAllRep)
            ' Mirrors DownButton_Click, asking the record for the previous entry instead of the
            ' next one.
            tblFileInfo.GetPreviousRecord()

            If showAllRep Then
                TaskNameBox.Text = CStr(dtgReportsInfo.SelectedRows(0).Cells(0).Value)
                AppGlobals.AppInfo.ActiveTaskName = TaskNameBox.Text
            End If

            SetTimeInfo(tblFileInfo.StartTime, tblFileInfo.EndTime)
            LoadTaskActivityInfoIntoGrid(tblFileInfo.StartTime, tblFileInfo.EndTime)
            LoadReportSettingsInfoIntoGrid()
            EnableDisablePreviousNext(tblFileInfo.IsUpDisabled, tblFileInfo.IsDownDisabled)

            AppGlobals.AppState.SetActiveWindowHandle(0)
            Me.Cursor = Cursors.Default

        Catch ex As Exception
            Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(c_strModuleName, "UPButton_Click()", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Handles the cell click events of the reports grid. 
    ''' </summary>
    ''' <param name="sender">Sender of the event.</param>
    ''' <param name="e">Passes the contextual information about the event. it contains the details of the cell clicked.</param>
    Private Sub ReportGrid_CellClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles ReportGrid.CellClick

        'If the clicked cell is in 4th(Exported Path) or 5th(Published Path) column , Open the path in the windows explorer.

        If (e.RowIndex <> -1) Then
            ' Indexes 4 and 5 are the Exported Path and Published Path link columns, because
            ' LoadTaskActivityInfoIntoGrid adds its columns in a fixed order. Reordering those
            ' columns breaks this test, the hand cursor test and the link output in ExportAsHtml2.
            If (e.ColumnIndex = 4 Or e.ColumnIndex = 5) Then
                Try
                    ' Value is late-bound here. An empty cell holding Nothing throws, and the
                    ' Catch below shows the exception text in a warning box.
                    If (ReportGrid.Item(e.ColumnIndex, e.RowIndex).Value.length > 0) Then
                        If e.ColumnIndex = 4 Then
                            ' An existing file is opened through Process.Start, which hands it to
                            ' the shell's associated program.
                            If System.IO.File.Exists(ReportGrid.Item(e.ColumnIndex, e.RowIndex).Value) Then
                                If (ReportGrid.Item(e.ColumnIndex, e.RowIndex).Value.length > 0) Then

                                    System.Diagnostics.Process.Start(ReportGrid.Item(e.ColumnIndex, e.RowIndex).Value.ToString())
                                End If

                            ElseIf System.IO.Directory.Exists(ReportGrid.Item(e.ColumnIndex, e.RowIndex).Value) Then
                                MsgBox("Exporting reports may dropped due to insufficient input or Data collection may canceled by the user.", MsgBoxStyle.Exclamation, AppGlobals.AppInfo.UIMessageTitle)
                            Else
                                MsgBox("Unable to find the specified file. It may deleted or renamed.", MsgBoxStyle.Exclamation, AppGlobals.AppInfo.UIMessageTitle)

                            End If
                        Else
                            ' Published paths are launched directly without an existence check. A
                            ' bad path fails inside Process.Start and is reported by the Catch
                            ' below.
                            System.Diagnostics.Process.Start(ReportGrid.Item(e.ColumnIndex, e.RowIndex).Value.ToString())
                        End If

                    End If

                Catch ex As Exception
                    MessageBox.Show(ex.Message, AppGlobals.AppInfo.UIMessageTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End Try
            End If

            ' If the cell is clicked in 'Remarks' column, the corresponding remarks will shown.
            If e.ColumnIndex = 3 Then
                ' In Visual Basic a Nothing value compares equal to an empty string, so empty
                ' status cells are skipped without an exception.
                If ReportGrid.Item(e.ColumnIndex, e.RowIndex).Value <> "" Then
                    ShowRemarks(e.RowIndex)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Displays errors occurred during export.
    ''' </summary>
    Private Sub ShowRemarks(ByVal intRowIndex As Integer)
        ' Builds a throwaway modal window holding a docked, read-only rich text box. Both fonts
        ' are derived from the box's default font, so only the style differs between the header
        ' and the body.
        Dim rtfBox As System.Windows.Forms.RichTextBox
        Dim tfrmRemarks As New System.Windows.Forms.Form
        Dim blfntBold, blFntRegular As System.Drawing.Font
        rtfBox = New System.Windows.Forms.RichTextBox
        blfntBold = New System.Drawing.Font(rtfBox.Font, FontStyle.Bold)
        blFntRegular = New System.Drawing.Font(rtfBox.Font, FontStyle.Regular)

        Try
            tfrmRemarks.Text = "Remarks"
            tfrmRemarks.StartPosition = FormStartPosition.CenterParent
            rtfBox.BorderStyle = BorderStyle.Fixed3D
            tfrmRemarks.Controls.Add(rtfBox)
            rtfBox.Dock = DockStyle.Fill
            ' Header line in the form "Report Name : name ( url )". It is selected and made bold
            ' before the separator and the body are appended.
            rtfBox.Text = "Report Name : " & ReportGrid.Rows(intRowIndex).Cells("Report Name").Value & " ( " & ReportGrid.Rows(intRowIndex).Cells("URL").Value & " )"
            rtfBox.SelectAll()
            rtfBox.SelectionFont = blfntBold
            rtfBox.AppendText(vbCrLf & " -------------------------------------------------------- ")
            rtfBox.AppendText(vbCrLf)

            ' Blank or whitespace-only remarks fall back to TerminatedStatus. This is the case for
            ' rows added by GetTerminatedReportsDetails, which never fill the Remarks cell.
            If Trim(ReportGrid.Rows(intRowIndex).Cells("Remarks").Value) <> "" Then
                ' These three reports are singled out. When AppPaths.IsAnalyticsDirConfigured
                ' returns False, the stored remarks are replaced by a message telling the user
                ' which directories to configure. Otherwise the stored remarks are shown as for
                ' any other report.
                If ((ReportGrid.Rows(intRowIndex).Cells("Report Name").Value = "Page Visits") Or (ReportGrid.Rows(intRowIndex).Cells("Report Name").Value = "List Visits") Or (ReportGrid.Rows(intRowIndex).Cells("Report Name").Value = "Site User Logon")) Then
                    If Not AppPaths.AppPaths.IsAnalyticsDirConfigured() Then
                        rtfBox.AppendText("This report [Report Name: " & ReportGrid.Rows(intRowIndex).Cells("Report Name").Value & "] requires IIS log file directories to be configured to collect data. IIS log file directories are not configured yet. To configure, Go to Tools->IIS Log Files Directory.")
                    Else
                        rtfBox.AppendText(ReportGrid.Rows(intRowIndex).Cells("Remarks").Value)
                    End If
                Else
                    rtfBox.AppendText(ReportGrid.Rows(intRowIndex).Cells("Remarks").Value)
                End If
            Else
                rtfBox.AppendText(TerminatedStatus)
            End If

            rtfBox.SelectionFont = blFntRegular
            rtfBox.BackColor = Color.WhiteSmoke
            rtfBox.ReadOnly = True
            ' Shown modally over this form. The handler returns only after the user closes the
            ' remarks window.
            tfrmRemarks.ShowDialog()
        Catch ex As Exception
            Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(c_strModuleName, "ShowRemarks()", ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' It displays permission errors occurred during export.
    ''' </summary>
    Private Sub ShowPermissionErrors()
        Try
            My.Forms.PermissionErrorsForm.ShowDialog()
        Catch ex As Exception
            Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(c_strModuleName, "ShowPermissionErrors()", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Asks for the folder location to export the reports information in html format. Exports details into user selected location.
    ''' </summary>
    ''' <param name="sender">Sender of the clickEvent.</param>
    ''' <param name="e">Passes the contextual information about this event.</param>
    ''' <remarks>File will be saved in html format.</remarks>
    Private Sub ExportButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExportButton.Click
        Dim dlgResult As DialogResult
        Dim blFileExists As Boolean
        Dim fldBrowser As System.Windows.Forms.FolderBrowserDialog = Nothing
        dlgResult = System.Windows.Forms.DialogResult.Cancel
        blFileExists = False

        Try
            Dim strFilePath, strFileName As String

            ' The export file name is built even when the dialog is cancelled. Only an OK result
            ' lets the path be used below.
            fldBrowser = New FolderBrowserDialog()
            Using fldBrowser
                fldBrowser.Description = "Select the folder to export the details"
                dlgResult = fldBrowser.ShowDialog()
                strFileName = GetExportReportName()
                ' Worked example: folder D:\Out and a task named Weekly give
                ' D:\Out\Weekly[yyyyMMdd hhmmss].htm, with the bracketed part filled from the end
                ' time, or from the start time while the end box is empty.
                strFilePath = fldBrowser.SelectedPath & "\" & strFileName & ".htm"
            End Using

            If dlgResult = System.Windows.Forms.DialogResult.OK Then
                ' Despite its name, blFileExists means the file may be written. It is True when
                ' the file is absent, or when it exists and the user answers Yes to overwriting.
                If File.Exists(strFilePath) Then
                    If MessageBox.Show("The specified file '" & strFilePath & "' is already exists. Do you want to overwrite the previous file?", _
                        "Export file", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = System.Windows.Forms.DialogResult.Yes Then
                        blFileExists = True
                    End If
                Else
                    blFileExists = True
                End If

                ' AndAlso ensures ExportAsHtml2 is not called when the user declines to overwrite.
                ' The success box appears only when the writer reports that the whole file was
                ' written.
                If blFileExists AndAlso ExportAsHtml2(strFilePath) Then
                    MsgBox("Exported sucessfully in the following path." & vbCrLf & vbCrLf & strFilePath, MsgBoxStyle.Information, AppPaths.AppPaths.GetAppIdentity().MessageTitle)
                End If
            End If
        Catch ex As Exception
            Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(c_strModuleName, "cmdExport_Click()", ex.Message)
        Finally
            ' The Finally block releases the dialog on every path, including when the folder
            ' prompt or the export throws.
            If fldBrowser IsNot Nothing Then
                fldBrowser.Dispose()
                fldBrowser = Nothing
            End If

        End Try
    End Sub

    ''' <summary>
    ''' Builds the file name for the exported report from the task name and period information.
    ''' </summary>
    ''' <returns>Returns the file name which will be exported.</returns>
    Private Function GetExportReportName() As String
        Dim dtEndTime As Date
        GetExportReportName = ""
        Try

            ' A run that is still open has an empty end box, so its start time names the file
            ' instead.
            If Trim(EndTimeBox.Text) <> "" Then
                dtEndTime = CDate(EndTimeBox.Text)
            Else
                dtEndTime = CDate(StartTimeBox.Text)
            End If
            ' Either box text is parsed with CDate. If parsing fails, the Catch logs it and the
            ' function returns its initial empty string, which leaves the caller with a bare
            ' ".htm" file name.
            GetExportReportName = (AppGlobals.AppInfo.ActiveTaskName & "[" & dtEndTime.ToString("yyyyMMdd hhmmss") & "]")
        Catch ex As Exception
            Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(c_strModuleName, "GetExportReportName()", ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Loads the settings of the reports of the task into the settings grid.
    ''' </summary>
    Private Sub LoadReportSettingsInfoIntoGrid()
        Dim intIndex As Integer

        Try
            ' The settings grid is rebuilt from scratch on every call: two columns, headers
            ' hidden, so it reads as a name and value list.
            SettingsGrid.Rows.Clear()
            SettingsGrid.Columns.Clear()
            SettingsGrid.ColumnHeadersVisible = False
            SettingsGrid.Columns.Add("Field Name", "Field Name")
            SettingsGrid.Columns.Add("Value", "Value")

            If reportSettingsList.Count > 0 Then
                ' An empty ReportName in the first entry is treated as no data for the whole list,
                ' even if later entries are filled.
                If reportSettingsList(0).ReportName = "" Then
                    SettingsGrid.Rows.Add()
                    SettingsGrid.Rows(SettingsGrid.RowCount - 1).Cells(0).Value = "No data is available"
                Else
                    ' Each entry becomes a block. A bold silver "Report Name" row comes first,
                    ' then Scope, URL and Criteria, then optional groups. Example: an entry with
                    ' an exported path and Days = 7 but nothing else optional yields 7 rows:
                    ' Report Name, Scope, URL, Criteria, Exported Path, Exported Format and Days.
                    For intIndex = 0 To reportSettingsList.Count - 1
                        SettingsGrid.Rows.Add()
                        SettingsGrid.Rows(SettingsGrid.RowCount - 1).Cells(0).Value = "Report Name"
                        SettingsGrid.Rows(SettingsGrid.RowCount - 1).Cells(0).Style.Font = New System.Drawing.Font(SettingsGrid.Font, FontStyle.Bold)
                        SettingsGrid.Rows(SettingsGrid.RowCount - 1).Cells(0).Style.BackColor = Color.Silver
                        SettingsGrid.Rows(SettingsGrid.RowCount - 1).Cells(1).Value = reportSettingsList(intIndex).ReportName
                        SettingsGrid.Rows(SettingsGrid.RowCount - 1).Cells(1).Style.Font = New System.Drawing.Font(SettingsGrid.Font, FontStyle.Bold)
                        SettingsGrid.Rows(SettingsGrid.RowCount - 1).Cells(1).Style.BackColor = Color.Silver

                        SettingsGrid.Rows.Add()
                        SettingsGrid.Rows(SettingsGrid.RowCount - 1).Cells(0).Value = "Scope"
                        SettingsGrid.Rows(SettingsGrid.RowCount - 1).Cells(1).Value = reportSettingsList(intIndex).Scope

                        SettingsGrid.Rows.Add()
                        SettingsGrid.Rows(SettingsGrid.RowCount - 1).Cells(0).Value = "URL"
                        SettingsGrid.Rows(SettingsGrid.RowCount - 1).Cells(1).Value = reportSettingsList(intIndex).Url

                        SettingsGrid.Rows.Add()
                        SettingsGrid.Rows(SettingsGrid.RowCount - 1).Cells(0).Value = "Criteria"
                        SettingsGrid.Rows(SettingsGrid.RowCount - 1).Cells(1).Value = reportSettingsList(intIndex).Criteria
                        SettingsGrid.Rows(SettingsGrid.RowCount - 1).Cells(1).Style.WrapMode = DataGridViewTriState.True

                        ' The exported group is keyed on the path. The published group below is
                        ' keyed on PublishedOption, not on the path, so a published path with an
                        ' empty option is not listed.
                        If reportSettingsList(intIndex).ExportedPath.Length > 0 Then
                            SettingsGrid.Rows.Add()
                            SettingsGrid.Rows(SettingsGrid.RowCount - 1).Cells(0).Value = "Exported Path"
                            SettingsGrid.Rows(SettingsGrid.RowCount - 1).Cells(1).Value = reportSettingsList(intIndex).ExportedPath
                            SettingsGrid.Rows.Add()
                            SettingsGrid.Rows(SettingsGrid.RowCount - 1).Cells(0).Value = "Exported Format"
                            SettingsGrid.Rows(SettingsGrid.RowCount - 1).Cells(1).Value = reportSettingsList(intIndex).ExportedFormat
                        End If

                        If reportSettingsList(intIndex).PublishedOption.Length > 0 Then
                            SettingsGrid.Rows.Add()
                            SettingsGrid.Rows(SettingsGrid.RowCount - 1).Cells(0).Value = "Published Path"
                            SettingsGrid.Rows(SettingsGrid.RowCount - 1).Cells(1).Value = reportSettingsList(intIndex).PublishedPath
                            SettingsGrid.Rows.Add()
                            SettingsGrid.Rows(SettingsGrid.RowCount - 1).Cells(0).Value = "Published Format"
                            SettingsGrid.Rows(SettingsGrid.RowCount - 1).Cells(1).Value = reportSettingsList(intIndex).PublishedFormat
                            SettingsGrid.Rows.Add()
                            SettingsGrid.Rows(SettingsGrid.RowCount - 1).Cells(0).Value = "Published Option"
                            SettingsGrid.Rows(SettingsGrid.RowCount - 1).Cells(1).Value = reportSettingsList(intIndex).PublishedOption
                        End If

                        If reportSettingsList(intIndex).EmailOutboundAddress.Length > 0 Then
                            SettingsGrid.Rows.Add()
                            SettingsGrid.Rows(SettingsGrid.RowCount - 1).Cells(0).Value = "Email Outbound Address"
                            SettingsGrid.Rows(SettingsGrid.RowCount - 1).Cells(1).Value = reportSettingsList(intIndex).EmailOutboundAddress
                            SettingsGrid.Rows.Add()
                            SettingsGrid.Rows(SettingsGrid.RowCount - 1).Cells(0).Value = "Email Attachment Format"
                            SettingsGrid.Rows(SettingsGrid.RowCount - 1).Cells(1).Value = reportSettingsList(intIndex).EmailAttachmentFormat
                        End If

                        If reportSettingsList(intIndex).PrintSettings.Length > 0 Then
                            SettingsGrid.Rows.Add()
                            SettingsGrid.Rows(SettingsGrid.RowCount - 1).Cells(0).Value = "Print Settings"
                            SettingsGrid.Rows(SettingsGrid.RowCount - 1).Cells(1).Value = reportSettingsList(intIndex).PrintSettings
                        End If

                        ' Compared with "" rather than tested with Length, so a template field
                        ' left as Nothing is skipped instead of throwing.
                        If reportSettingsList(intIndex).ListTemplate <> "" Then
                            SettingsGrid.Rows.Add()
                            SettingsGrid.Rows(SettingsGrid.RowCount - 1).Cells(0).Value = "List Template"
                            SettingsGrid.Rows(SettingsGrid.RowCount - 1).Cells(1).Value = reportSettingsList(intIndex).ListTemplate
                        End If

                        ' Days appears only when positive. GetTerminatedReportsDetails sets it
                        ' only for date range reports, and rows without the column keep 0.
                        If reportSettingsList(intIndex).Days > 0 Then
                            SettingsGrid.Rows.Add()
                            SettingsGrid.Rows(SettingsGrid.RowCount - 1).Cells(0).Value = "Days"
                            SettingsGrid.Rows(SettingsGrid.RowCount - 1).Cells(1).Value = reportSettingsList(intIndex).Days
                        End If
                    Next
                End If
            Else
                SettingsGrid.Rows.Add()
                SettingsGrid.Rows(SettingsGrid.RowCount - 1).Cells(0).Value = "No data is available"
            End If

            SettingsGrid.ScrollBars = ScrollBars.Both
            SettingsGrid.MultiSelect = False
            ' Column 0 sizes to its labels and column 1 fills the remaining width. With row
            ' auto-sizing on, wrapped Criteria text grows its row instead of being cut off.
            SettingsGrid.Columns(0).AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
            SettingsGrid.Columns(1).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            SettingsGrid.Columns(0).Resizable = DataGridViewTriState.True
            SettingsGrid.Columns(1).Resizable = DataGridViewTriState.True
            SettingsGrid.AllowUserToResizeColumns = True
            SettingsGrid.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.AllCells
            SettingsGrid.AutoResizeRows()
            SettingsGrid.ClearSelection()
        Catch ex As Exception
            Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(c_strModuleName, "LoadReportSettingsInfoIntoGrid()", ex.Message)
        End Try

        ' Clearing runs outside the Try block, so it happens even after a rendering error. Without
        ' it, entries from earlier records would pile up and be shown again on the next step.
        If reportSettingsList IsNot Nothing Then
            reportSettingsList.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Shows the start, end and elapsed time of the task.
    ''' </summary>
    Private Sub SetTimeInfo(ByRef strStartTime As String, ByRef strEndTime As String)
        ' Both arguments are copied into the boxes before any parsing, so the boxes keep the raw
        ' text even when CDate throws.
        Dim dtEndTime, dtStartTime As Date
        Try
            StartTimeBox.Text = strStartTime
            EndTimeBox.Text = strEndTime
            ' Elapsed time is computed only when both times are present. Example: a start of
            ' 10:00:00 and an end of 11:30:15 on the same day give a TimeSpan that prints as
            ' 01:30:15. An open run with an empty end gets an empty elapsed box.
            If Not (strStartTime = "") And Not (strEndTime = "") Then
                dtEndTime = CDate(strEndTime)
                dtStartTime = CDate(strStartTime)
                ElapsedTimeBox.Text = dtEndTime.Subtract(dtStartTime).ToString()
            Else
                ElapsedTimeBox.Text = ""
            End If
        Catch ex As Exception
            Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(c_strModuleName, "SetTimeInfo()", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Enables or disables the previous and next buttons.
    ''' </summary>
    Private Sub EnableDisablePreviousNext(ByRef blnUpDisabled As Boolean, ByRef blnDownDisabled As Boolean)
        ' With one row or none in the caller's grid there is nothing to step to, so both arrows
        ' are disabled whatever the flags say.
        If dtgReportsInfo.RowCount > 1 Then
            ' The down flag is checked first. If both flags are True, Down is disabled and Up
            ' stays enabled.
            If blnDownDisabled Then
                DownButton.Enabled = False
                UpButton.Enabled = True
            ElseIf blnUpDisabled Then
                DownButton.Enabled = True
                UpButton.Enabled = False
            Else
                DownButton.Enabled = True
                UpButton.Enabled = True
            End If
        Else
            DownButton.Enabled = False
            UpButton.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Adds the reports of the task which have no status as terminated reports.
    ''' </summary>
    Private Sub GetTerminatedReportsDetails()
        ' Adds rows for reports recorded with the placeholder end time that the main load did not
        ' already list, marks them as terminated and pulls their output settings from the shared
        ' export settings file.
        Dim strCriteria As String
        Dim intDays As Integer
        Dim tblTaskHistory As System.Data.DataTable
        Dim dsTaskHistory As New System.Data.DataSet
        tblTaskHistory = New System.Data.DataTable("TaskHistory")
        Dim strGroupBy, strListTemplate As String
        Dim strReportName As String = ""
        Dim strScope, strHistoryFile As String
        Dim strUrl As String = ""
        strScope = ""
        strListTemplate = ""
        strCriteria = ""
        strGroupBy = ""
        intDays = 0
        strHistoryFile = ""

        Try
            Dim drTask As System.Data.DataRow

            ' Lets the message loop process pending window messages before the file is read, so
            ' the form can repaint during the load.
            System.Windows.Forms.Application.DoEvents()
            dsTaskHistory.Tables.Add(tblTaskHistory)
            AppPaths.DataTableSchemas.CreateTaskHistorySchema(tblTaskHistory)

            ' Same file as in LoadTaskActivityInfoIntoGrid: one TaskHistory.xml per task name and
            ' start time, found under the application data folder. StartTimeBox must already hold
            ' a parseable time.
            strHistoryFile = Path.Combine(AppPaths.AppPaths.AppDataPath, "ARKSPSettings\TaskHistory\" & AppGlobals.AppInfo.ActiveTaskName & "\" & CDate(StartTimeBox.Text).ToString("yyyyMMddhhmmss") & "\TaskHistory.xml")
            If File.Exists(strHistoryFile) Then
                dsTaskHistory.ReadXml(strHistoryFile)
                tblTaskHistory = dsTaskHistory.Tables("TaskHistory")
            End If

            If tblTaskHistory IsNot Nothing AndAlso tblTaskHistory.Rows.Count > 0 Then
                ' Apostrophes in the task name are doubled for the DataTable filter syntax, so
                ' "Q4's run" becomes 'Q4''s run'. The end time is matched against
                ' TaskRunState.DefaultEndTime, which selects the rows of runs that never recorded
                ' a real end.
                For Each drTask In tblTaskHistory.Select("[Task Name] = '" & Replace(AppGlobals.AppInfo.ActiveTaskName, "'", "''") & "' AND [Start Time]='" & CStr(CDate(StartTimeBox.Text)) & "' AND [End Time]='#" & CStr(My.Forms.TaskRunState.DefaultEndTime) & "#'")
                    If Not IsDBNull(drTask("Report Name")) Then
                        strReportName = CStr(drTask("Report Name"))
                    End If
                    If Not IsDBNull(drTask("URL")) Then
                        strUrl = CStr(drTask("URL"))
                    End If

                    ' Rows whose name and URL already appear in the grid are skipped, so a report
                    ' listed by the main load is not added twice.
                    If DoesNotHasStatus(strReportName, strUrl) Then
                        If Not IsDBNull(drTask("Scope")) Then
                            strScope = CStr(drTask("Scope"))
                        End If
                        ' List Template is read only for reports whose level is LIST, compared
                        ' without regard to case. For other reports it stays empty.
                        If UCase(AppGlobals.AppState.GetReportLevel(strReportName)) = "LIST" AndAlso Not IsDBNull(drTask("List Template")) Then
                            strListTemplate = CStr(drTask("List Template"))
                        End If
                        If Not IsDBNull(drTask("Criteria")) Then
                            strCriteria = CStr(drTask("Criteria"))
                        End If
                        If Not IsDBNull(drTask("Group By")) Then
                            strGroupBy = CStr(drTask("Group By"))
                        End If
                        ' Days is kept only for date range reports. For other reports it stays 0,
                        ' so LoadReportSettingsInfoIntoGrid leaves out the Days row.
                        If AppPaths.GroupByOptionsProvider.IsDateRangeReport(strReportName) AndAlso Not IsDBNull(drTask("Days")) Then
                            intDays = CInt(drTask("Days"))
                        End If

                        ' The row must exist before GetExportSettings runs, because that method
                        ' writes its values into the last grid row.
                        ReportGrid.Rows.Add()
                        ReportGrid.Rows(ReportGrid.Rows.Count - 1).Cells("Report Name").Value = strReportName
                        ReportGrid.Rows(ReportGrid.Rows.Count - 1).Cells("Report Status").Value = TerminatedStatus
                        ReportGrid.Rows(ReportGrid.Rows.Count - 1).Cells("URL").Value = strUrl
                        ReportGrid.Rows(ReportGrid.Rows.Count - 1).Cells("Scope").Value = strScope
                        GetExportSettings(strReportName, strUrl, strScope, strListTemplate, strCriteria, strGroupBy, intDays)

                        ' Fields are reset after each added report, so a DBNull column in the next
                        ' matching row does not inherit the previous report's value.
                        strReportName = ""
                        strUrl = ""
                        strScope = ""
                        strListTemplate = ""
                        strCriteria = ""
                        strGroupBy = ""
                        intDays = 0
                    End If
                Next
            End If
            System.Windows.Forms.Application.DoEvents()
        Catch ex As Exception
            Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(c_strModuleName, "GetTerminatedReportsDetails()", ex.Message)
        Finally
            dsTaskHistory = Nothing
            tblTaskHistory = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Fills the export settings of a terminated report from the saved export settings.
    ''' </summary>
    Private Sub GetExportSettings(ByVal strReportName As String, ByVal strUrl As String, ByVal strScope As String, ByVal strListTemplate As String, ByVal strCriteria As String, ByVal strGroupBy As String, ByVal intDays As Integer)
        ' Reads the global export settings file and uses only its first row. The same export,
        ' publish, e-mail and print values are therefore applied to every terminated report. They
        ' go into the newest grid row and into a new ReportEntry whose log path is empty.
        Dim tblExportSettings As System.Data.DataTable
        Dim dsExportSettings As New System.Data.DataSet
        tblExportSettings = New System.Data.DataTable("ReportExportSettings")
        Dim strEmailAttachmentFormat, strEmailOutboundAddress, strExportFormat As String
        Dim strExportPath As String = ""
        strExportFormat = ""
        Dim strPrintSettings, strPublishFormat, strPublishOption As String
        Dim strPublishPath As String = ""
        strPublishFormat = ""
        strPublishOption = ""
        strPrintSettings = ""
        strEmailOutboundAddress = ""
        strEmailAttachmentFormat = ""

        Try
            dsExportSettings.Tables.Add(tblExportSettings)
            AppPaths.DataTableSchemas.CreateReportExportSettingsSchema(tblExportSettings)

            If File.Exists(AppPaths.AppPaths.AppDataPath & "\ARKSPSettings\ReportExportSettings.xml") Then
                dsExportSettings.ReadXml(AppPaths.AppPaths.AppDataPath & "\ARKSPSettings\ReportExportSettings.xml")
                tblExportSettings = dsExportSettings.Tables("ReportExportSettings")

                ' When the settings file is missing or has no rows, the grid row keeps blank
                ' setting cells and no ReportEntry is queued, so the settings grid shows nothing
                ' for that report.
                If tblExportSettings IsNot Nothing AndAlso tblExportSettings.Rows.Count > 0 Then
                    If Not IsDBNull(tblExportSettings.Rows(0)("Export Path").ToString()) Then
                        strExportPath = tblExportSettings.Rows(0)("Export Path").ToString()
                    End If
                    If Not IsDBNull(tblExportSettings.Rows(0)("Publish Path").ToString()) Then
                        strPublishPath = tblExportSettings.Rows(0)("Publish Path").ToString()
                    End If
                    If Not IsDBNull(tblExportSettings.Rows(0)("Print Settings").ToString()) Then
                        strPrintSettings = tblExportSettings.Rows(0)("Print Settings").ToString()
                    End If
                    If Not IsDBNull(tblExportSettings.Rows(0)("Export Format").ToString()) Then
                        strExportFormat = tblExportSettings.Rows(0)("Export Format").ToString()
                    End If
                    If Not IsDBNull(tblExportSettings.Rows(0)("Publish Format").ToString()) Then
                        strPublishFormat = tblExportSettings.Rows(0)("Publish Format").ToString()
                    End If
                    If Not IsDBNull(tblExportSettings.Rows(0)("Publish Option").ToString()) Then
                        strPublishOption = tblExportSettings.Rows(0)("Publish Option").ToString()
                    End If
                    If Not IsDBNull(tblExportSettings.Rows(0)("Publish Option").ToString()) Then
                        strPublishOption = tblExportSettings.Rows(0)("Publish Option").ToString()
                    End If
                    If Not IsDBNull(tblExportSettings.Rows(0)("Email Outbound Address").ToString()) Then
                        strEmailOutboundAddress = tblExportSettings.Rows(0)("Email Outbound Address").ToString()
                    End If
                    If Not IsDBNull(tblExportSettings.Rows(0)("Email Attachment Format").ToString()) Then
                        strEmailAttachmentFormat = tblExportSettings.Rows(0)("Email Attachment Format").ToString()
                    End If

                    ' Each value goes into the last grid row, which GetTerminatedReportsDetails
                    ' has just added.
                    ReportGrid.Rows(ReportGrid.Rows.Count - 1).Cells("Exported Path").Value = strExportPath
                    ReportGrid.Rows(ReportGrid.Rows.Count - 1).Cells("Published Path").Value = strPublishPath
                    ReportGrid.Rows(ReportGrid.Rows.Count - 1).Cells("Email Outbound Address").Value = strEmailOutboundAddress
                    ReportGrid.Rows(ReportGrid.Rows.Count - 1).Cells("Email Attachment Format").Value = strEmailAttachmentFormat
                    ReportGrid.Rows(ReportGrid.Rows.Count - 1).Cells("Printer Name").Value = strPrintSettings

                    ' The print settings fill the printer slot of the entry, which the settings
                    ' grid later shows under "Print Settings".
                    reportSettingsList.Add(New ReportEntry(strReportName, strUrl, strScope, strListTemplate, strCriteria, strGroupBy, intDays, strExportPath, strExportFormat, strPublishPath, strPublishFormat, strPublishOption, strPrintSettings, "", strEmailOutboundAddress, strEmailAttachmentFormat))
                End If
            End If

            If tblExportSettings IsNot Nothing Then
                tblExportSettings = Nothing
            End If
        Catch ex As Exception
            Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(c_strModuleName, "GetExportSettings()", ex.Message & "Retrieving task details.")
        End Try
    End Sub

    ''' <summary>
    ''' Checks whether the report of the given url is not yet listed in the grid.
    ''' </summary>
    Private Function DoesNotHasStatus(ByVal objReportName As Object, ByVal objUrl As Object) As Boolean
        ' Returns True unless a grid row matches both the name and the URL. It also returns True
        ' when either value is empty, because the search is then skipped. Example: with a grid row
        ' ("Page Visits", "u1"), the pair ("Page Visits", "u1") gives False and ("Page Visits",
        ' "u2") gives True.
        Dim blnResult As Boolean = True
        If (objReportName <> "") And (objUrl <> "") Then
            Dim intIndex As Integer
            Try
                For intIndex = 0 To ReportGrid.Rows.Count - 1
                    ' Both parameters are Object, so these comparisons are late-bound. A Nothing
                    ' cell compares as an empty string.
                    If (ReportGrid.Item("Report Name", intIndex).Value = objReportName) And (ReportGrid.Item("URL", intIndex).Value = objUrl) Then
                        blnResult = False
                    End If
                Next
            Catch ex As Exception
                Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(c_strModuleName, "DoesNotHasStatus()", ex.Message)
            End Try
        End If
        Return blnResult
    End Function

    ''' <summary>
    ''' Loads the reports of the selected task history event into the reports grid.
    ''' </summary>
    Private Sub LoadTaskActivityInfoIntoGrid(ByVal strStartTime As String, ByVal strEndTime As String)
        Dim strCriteria As String
        Dim dtTime As Date
        Dim intDays As Integer
        Dim tblTaskHistory As System.Data.DataTable
        Dim dsTaskHistory As New System.Data.DataSet
        tblTaskHistory = New System.Data.DataTable("TaskHistory")
        Dim strEmailAttachmentFormat, strEmailOutboundAddress, strExportFormat, strExportPath As String
        Dim colExportedPath As System.Windows.Forms.DataGridViewLinkColumn
        Dim strGroupBy, strListTemplate, strLogFilePath, strPrinterName, strPublishFormat, strPublishOption, strPublishPath As String
        Dim colPublishedPath As System.Windows.Forms.DataGridViewLinkColumn
        Dim strReportName As String = ""
        Dim strReportStatus As String
        Dim colReportStatus As System.Windows.Forms.DataGridViewLinkColumn
        Dim strScope As String = ""
        Dim strHistoryFile As String
        Dim strUrl As String = ""
        strExportPath = ""
        strExportFormat = ""
        strPublishPath = ""
        strPublishFormat = ""
        strEmailOutboundAddress = ""
        strEmailAttachmentFormat = ""
        strPrinterName = ""
        strListTemplate = ""
        strCriteria = ""
        intDays = 0
        strGroupBy = ""
        strPublishOption = ""
        strLogFilePath = ""
        strReportStatus = ""
        colExportedPath = New System.Windows.Forms.DataGridViewLinkColumn
        colPublishedPath = New System.Windows.Forms.DataGridViewLinkColumn
        colReportStatus = New System.Windows.Forms.DataGridViewLinkColumn
        strHistoryFile = ""

        Try
            Dim strFilter As String
            Dim drTask As System.Data.DataRow

            ' An empty start time leaves the grid's columns and rows untouched.
            ' GetTerminatedReportsDetails still runs after the Try block.
            If strStartTime <> "" Then
                ReportGrid.Rows.Clear()
                ' Columns are recreated in a fixed order, giving Report Status index 3 and the two
                ' path link columns indexes 4 and 5, which CellClick and ExportAsHtml2 rely on.
                ReportGrid.Columns.Clear()
                ReportGrid.Columns.Add("Report Name", "Report Name")
                ReportGrid.Columns.Add("URL", "URL")
                ReportGrid.Columns.Add("Scope", "Scope")

                colReportStatus.Name = "Report Status"
                colReportStatus.HeaderText = "Report Status"
                ReportGrid.Columns.Add(colReportStatus)
                colReportStatus.ActiveLinkColor = Color.Blue
                colReportStatus.VisitedLinkColor = Color.Maroon
                colReportStatus.Resizable = DataGridViewTriState.True

                colExportedPath.Name = "Exported Path"
                colExportedPath.HeaderText = "Exported Path"
                ReportGrid.Columns.Add(colExportedPath)
                colExportedPath.ActiveLinkColor = Color.Blue
                colExportedPath.VisitedLinkColor = Color.Maroon
                colExportedPath.Resizable = DataGridViewTriState.True

                colPublishedPath.Name = "Published Path"
                colPublishedPath.HeaderText = "Published Path"
                ReportGrid.Columns.Add(colPublishedPath)
                colPublishedPath.ActiveLinkColor = Color.Blue
                colPublishedPath.VisitedLinkColor = Color.Maroon
                colPublishedPath.Resizable = DataGridViewTriState.True

                ReportGrid.Columns.Add("Email Outbound Address", "Email Outbound Address")
                ReportGrid.Columns.Add("Email Attachment Format", "Email Attachment Format")
                ReportGrid.Columns.Add("Printer Name", "Printer Name")
                ReportGrid.Columns.Add("Remarks", "Remarks")
                ReportGrid.Columns("Remarks").DefaultCellStyle.WrapMode = DataGridViewTriState.True
                ' Remarks stays hidden in the grid but holds the raw status for ShowRemarks.
                ' ExportAsHtml2 still writes it out as a column.
                ReportGrid.Columns("Remarks").Visible = False
                ReportGrid.AutoResizeRows()
                ReportGrid.AllowUserToResizeColumns = True
                ReportGrid.Update()

                dtTime = CDate(strStartTime)
                strStartTime = dtTime.ToString("yyyyMMddHHmmss")
                If Trim(strEndTime) = "" Then
                    dtTime = My.Forms.TaskRunState.DefaultEndTime
                Else
                    dtTime = CDate(strEndTime)
                End If
                strEndTime = dtTime.ToString("yyyyMMddHHmmss")

                dsTaskHistory.Tables.Add(tblTaskHistory)
                AppPaths.DataTableSchemas.CreateTaskHistorySchema(tblTaskHistory)

                ' The file location comes from StartTimeBox, not from the strStartTime parameter,
                ' so the box must already show this record's start time.
                strHistoryFile = Path.Combine(AppPaths.AppPaths.AppDataPath, "ARKSPSettings\TaskHistory\" & AppGlobals.AppInfo.ActiveTaskName & "\" & CDate(StartTimeBox.Text).ToString("yyyyMMddhhmmss") & "\TaskHistory.xml")
                If File.Exists(strHistoryFile) Then
                    dsTaskHistory.ReadXml(strHistoryFile)
                    tblTaskHistory = dsTaskHistory.Tables("TaskHistory")
                End If

                ' The filter matches task name, start time and end time. An empty end box switches
                ' the end value to a fixed placeholder date. Both times are rendered with
                ' CStr(CDate(...)) so they are in the same form the history columns are compared
                ' with.
                If tblTaskHistory IsNot Nothing AndAlso tblTaskHistory.Rows.Count >= 1 Then
                    strFilter = ""
                    If EndTimeBox.Text = "" Then
                        strFilter = "[Task Name] = '" & Replace(AppGlobals.AppInfo.ActiveTaskName, "'", "''") & "' AND [Start Time] ='" & CStr(CDate(StartTimeBox.Text)) & "' AND [End Time] = '" & CStr(CDate("1/1/1111")) & "'"
                    Else
                        strFilter = "[Task Name] = '" & Replace(AppGlobals.AppInfo.ActiveTaskName, "'", "''") & "' AND [Start Time] ='" & CStr(CDate(StartTimeBox.Text)) & "' AND [End Time] = '" & CStr(CDate(EndTimeBox.Text)) & "'"
                    End If

                    For Each drTask In tblTaskHistory.Select(strFilter)
                        If Not IsDBNull(drTask("Report Name")) Then
                            strReportName = CStr(drTask("Report Name"))
                        End If
                        If Not IsDBNull(drTask("Scope")) Then
                            strScope = CStr(drTask("Scope"))
                        End If
                        If Not IsDBNull(drTask("URL")) Then
                            strUrl = CStr(drTask("URL"))
                        End If
                        If Not IsDBNull(drTask("Exported Path")) Then
                            strExportPath = CStr(drTask("Exported Path"))
                        End If
                        If Not IsDBNull(drTask("Exported Format")) Then
                            strExportFormat = CStr(drTask("Exported Format"))
                        End If
                        If Not IsDBNull(drTask("Published Path")) Then
                            strPublishPath = CStr(drTask("Published Path"))
                        End If
                        If Not IsDBNull(drTask("Published Format")) Then
                            strPublishFormat = CStr(drTask("Published Format"))
                        End If
                        If Not IsDBNull(drTask("Email Outbound Address")) Then
                            strEmailOutboundAddress = CStr(drTask("Email Outbound Address"))
                        End If
                        If Not IsDBNull(drTask("Email Attachment Format")) Then
                            strEmailAttachmentFormat = CStr(drTask("Email Attachment Format"))
                        End If
                        If Not IsDBNull(drTask("Printer Name")) Then
                            strPrinterName = CStr(drTask("Printer Name"))
                        End If
                        If Not IsDBNull(drTask("List Template")) Then
                            strListTemplate = CStr(drTask("List Template"))
                        End If
                        If Not IsDBNull(drTask("Group By")) Then
                            strGroupBy = CStr(drTask("Group By"))
                        End If
                        If Not IsDBNull(drTask("Days")) Then
                            intDays = CInt(drTask("Days"))
                        End If
                        If Not IsDBNull(drTask("Criteria")) Then
                            strCriteria = CStr(drTask("Criteria"))
                        End If
                        If Not IsDBNull(drTask("Published option")) Then
                            strPublishOption = CStr(drTask("Published Option"))
                        End If
                        If Not IsDBNull(drTask("Log File Path")) Then
                            strLogFilePath = CStr(drTask("Log File Path"))
                        End If

                        ' A stored status wins. When none is stored, the report counts as running
                        ' if either TaskRunState.IsTaskRunning call reports a run in progress, and
                        ' as terminated otherwise.
                        If Not IsDBNull(drTask("Report Status")) Then
                            strReportStatus = CStr(drTask("Report Status"))
                        ElseIf My.Forms.TaskRunState.IsTaskRunning(False) Then
                            strReportStatus = RunningStatus
                        ElseIf My.Forms.TaskRunState.IsTaskRunning(True) Then
                            strReportStatus = RunningStatus
                        Else
                            strReportStatus = TerminatedStatus
                        End If

                        ReportGrid.Rows.Add()
                        ReportGrid.Item("Report Name", ReportGrid.RowCount - 1).Value = strReportName
                        ReportGrid.Item("Scope", ReportGrid.RowCount - 1).Value = strScope
                        ReportGrid.Item("URL", ReportGrid.RowCount - 1).Value = strUrl
                        ReportGrid.Item("Exported Path", ReportGrid.RowCount - 1).Value = strExportPath
                        ReportGrid.Item("Published Path", ReportGrid.RowCount - 1).Value = strPublishPath
                        ReportGrid.Item("Email Outbound Address", ReportGrid.RowCount - 1).Value = strEmailOutboundAddress
                        ReportGrid.Item("Email Attachment Format", ReportGrid.RowCount - 1).Value = strEmailAttachmentFormat
                        ReportGrid.Item("Printer Name", ReportGrid.RowCount - 1).Value = strPrinterName

                        ' Display mapping: any stored status other than terminated or completed
                        ' shows as "Incomplete.". Example: a stored "Access denied" shows as
                        ' "Incomplete.", while the Remarks cell keeps "Access denied" for
                        ' ShowRemarks. A terminated status still shows as Running while the task
                        ' runs.
                        If strReportStatus <> TerminatedStatus Then
                            If strReportStatus <> CompletedStatus Then
                                ReportGrid.Item("Report Status", ReportGrid.RowCount - 1).Value = IncompleteStatus
                            Else
                                ReportGrid.Item("Report Status", ReportGrid.RowCount - 1).Value = strReportStatus
                            End If
                        ElseIf My.Forms.TaskRunState.IsTaskRunning(False) Then
                            ReportGrid.Item("Report Status", ReportGrid.RowCount - 1).Value = RunningStatus
                        ElseIf My.Forms.TaskRunState.IsTaskRunning(True) Then
                            ReportGrid.Item("Report Status", ReportGrid.RowCount - 1).Value = RunningStatus
                        Else
                            ReportGrid.Item("Report Status", ReportGrid.RowCount - 1).Value = strReportStatus
                        End If
                        ReportGrid.Item("Remarks", ReportGrid.RowCount - 1).Value = strReportStatus

                        ' One ReportEntry is queued per grid row, in grid order.
                        ' LoadReportSettingsInfoIntoGrid renders these entries after this method
                        ' returns.
                        reportSettingsList.Add(New ReportEntry(strReportName, strUrl, strScope, strListTemplate, strCriteria, strGroupBy, intDays, strExportPath, strExportFormat, strPublishPath, strPublishFormat, strPublishOption, strPrinterName, strLogFilePath, strEmailOutboundAddress, strEmailAttachmentFormat))

                        ' All fields are reset so a DBNull column in the next history row leaves
                        ' its field empty instead of repeating the previous report's value.
                        strReportName = ""
                        strScope = ""
                        strUrl = ""
                        strExportPath = ""
                        strExportFormat = ""
                        strPublishPath = ""
                        strPublishFormat = ""
                        strEmailOutboundAddress = ""
                        strEmailAttachmentFormat = ""
                        strPrinterName = ""
                        strListTemplate = ""
                        strCriteria = ""
                        intDays = 0
                        strGroupBy = ""
                        strPublishOption = ""
                        strLogFilePath = ""
                        strReportStatus = ""
                    Next
                End If
            End If
        Catch ex As Exception
            Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(c_strModuleName, "LoadTaskActivityInfoIntoGrid()", ex.Message)
        Finally
            If tblTaskHistory IsNot Nothing Then
                tblTaskHistory = Nothing
            End If
        End Try

        ' Runs after the main rows so that DoesNotHasStatus can see them and skip reports already
        ' listed.
        GetTerminatedReportsDetails()
        ReportGrid.AutoResizeColumns()
    End Sub

    ''' <summary>
    ''' Checks whether the given start and end times belong to the given record times.
    ''' </summary>
    Private Function IsRespectiveRecord(ByVal strStartTime As String, ByVal strEndTime As String, ByVal dtStartTime As Date, ByVal dtEndTime As Date) As Boolean
        ' Formats both record dates as yyyyMMddhhmmss and returns True only when the start and end
        ' strings both equal those forms. A formatting error is logged and gives False.
        Dim strRecordEndTime As String
        Dim blnResult As Boolean = False
        Try
            Dim strRecordStartTime As String = dtStartTime.ToString("yyyyMMddhhmmss")
            strRecordEndTime = dtEndTime.ToString("yyyyMMddhhmmss")
            If strStartTime = strRecordStartTime And strEndTime = strRecordEndTime Then
                blnResult = True
            End If
        Catch ex As Exception
            Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(c_strModuleName, "IsRespectiveRecord()", ex.Message)
        End Try
        Return blnResult
    End Function

    ''' <summary>
    ''' Writes the reports grid into the given file in html format.
    ''' </summary>
    ''' <returns>True if the file is written.</returns>
    Friend Function ExportAsHtml2(ByVal strFilePath As String) As Boolean
        ' Every column is written, including the hidden Remarks column. Values have < and >
        ' escaped and line breaks turned into <Br/>, and an empty value becomes &nbsp;. Columns 4
        ' and 5 are written as links.
        Dim lngRow As Long
        Dim strValue As String = ""
        Dim col As System.Windows.Forms.DataGridViewColumn
        Dim blnResult As Boolean
        Dim row As System.Windows.Forms.DataGridViewRow
        Dim swHtml As StreamWriter
        Try
            blnResult = False
            ' File.CreateText creates the file, or truncates an existing one. ExportButton_Click
            ' has already asked before overwriting.
            swHtml = File.CreateText(strFilePath)
            With swHtml
                .WriteLine("<Html>")
                .WriteLine(" <Head>")
                .WriteLine("  <Title>ARKSP</Title>")
                .WriteLine(" </Head>")
                .WriteLine("  <Style>")
                .WriteLine("  <!--")
                .WriteLine("  HR     {Height:1Px;Width:100%;}")
                .WriteLine("  Table  {Width:100%;Border-Collapse:Collapse;Border:1px Outset}")
                .WriteLine("  TH     {background-color:#d4d0c8;Border:1Px Outset}")
                .WriteLine("  TR     {Text-Align:Left;Vertical-Align:Top;Font-Size:14;Font-Weight:regular}")
                .WriteLine("  TD     {Border-Right:1Px Solid;;Vertical-Align:Top;Font-Size:16;}")
                .WriteLine("  .TableNone {Width:100%;Border:0Px}")
                .WriteLine("  .TableInfo {Width:0%;Border:0Px}")
                .WriteLine("  .TdNone {Border:0Px}")
                .WriteLine("  .Tr0    {BackGround-Color:#FFFFFF}")
                .WriteLine("  .Tr1    {BackGround-Color:#EEEEEE}")
                .WriteLine("  -->")
                .WriteLine("  </Style>")
                .WriteLine(" <Body>")
                .WriteLine("  <Table Class='TableNone'Border='1'>")
                .WriteLine("    <Tr>")
                ' The header row carries the product name and version from the application
                ' identity and, on the right, the time of export.
                .WriteLine("    <Td Class='TdNone'><Font Size='4'><B>" & AppPaths.AppPaths.GetAppIdentity().ProductName & " v" & AppPaths.AppPaths.GetAppIdentity().Version & "</B></Font></Td>")
                .WriteLine("    <Td Class='TdNone' Align='Right'>" & CStr(Now) & "</Td>")
                .WriteLine("    </Tr>")
                .WriteLine("    <Tr><Td Class='TdNone' Colspan='3'><Hr/></Td></Tr>")
                .WriteLine("    <Tr>")
                .WriteLine("    <Td Class='TdNone' ColSpan='3'>")
                .WriteLine("    <Table Border='1' Class='TableInfo'>")
                .WriteLine("    </Tr>")
                .WriteLine("    <Tr>")
                .WriteLine("    <Td Class='TdNone' VAlign='Top'><B>Task Name:&nbsp;</B></Td>")
                .WriteLine("    <Td Class='TdNone'>" & AppGlobals.AppInfo.ActiveTaskName.Replace("<", "&lt;").Replace(">", "&gt;") & "</Td>")
                .WriteLine("    </Tr>")
                .WriteLine("    <Td Class='TdNone' VAlign='Top'><B>Start Time:&nbsp;</B></Td>")
                .WriteLine("    <Td Class='TdNone'>" & StartTimeBox.Text.Replace("<", "&lt;").Replace(">", "&gt;") & "</Td>")
                .WriteLine("    </Tr>")
                .WriteLine("    <Td Class='TdNone' VAlign='Top'><B>End Time:&nbsp;</B></Td>")
                .WriteLine("    <Td Class='TdNone'>" & EndTimeBox.Text.Replace("<", "&lt;").Replace(">", "&gt;") & "</Td>")
                .WriteLine("    </Tr>")
                .WriteLine("    </Table>")
                .WriteLine("    </Td>")
                .WriteLine("    </Table>")
                .WriteLine("   <Br>")
                .WriteLine("   <Table>")
                .WriteLine("    <Tr>")
                ' One header cell per grid column, including hidden ones, in the grid's column
                ' order.
                For Each col In ReportGrid.Columns
                    swHtml.WriteLine("     <Th>" & col.HeaderText & "</Th>")
                Next
                .WriteLine("    </Tr>")
                For Each row In ReportGrid.Rows
                    ' The row class alternates, starting at Tr1. lngRow is 0 for the first row,
                    ' giving (0+1) Mod 2 = 1, and 1 for the second, giving Tr0 and a white
                    ' background.
                    .WriteLine("    <Tr Class='Tr" & CStr((lngRow + 1) Mod 2) & "'>")
                    For Each col In ReportGrid.Columns
                        ' CStr of an empty cell gives an empty string, which the test below turns
                        ' into a non-breaking space so the table cell keeps its borders.
                        strValue = Replace(Replace(Replace(CStr(row.Cells(col.Name).Value), "<", "&lt;"), ">", "&gt;"), vbCrLf, "<Br/>")
                        If strValue = "" Then
                            strValue = "&nbsp;"
                        End If
                        If col.Index = 5 Or col.Index = 4 Then
                            .WriteLine("     <Td> <a href=""" & strValue & """ TARGET=""_blank"">" & strValue & " </a></Td>")
                        Else
                            .WriteLine("     <Td>" & strValue & "</Td>")
                        End If
                    Next
                    .WriteLine("    </Tr>")
                    lngRow = lngRow + 1
                Next
                .WriteLine("   </Table>")
                .WriteLine("   <Br/>")
                .WriteLine("   <Br/><Font style='width:100%;background-color:#ffeee0;text-align:center'>End of report</Font>")
                .WriteLine(" </Body>")
                .WriteLine("</Html>")
                ' The result is set to True only after the writer is closed, so the caller's
                ' success message means the whole document was written.
                .Close()
                blnResult = True
            End With
        Catch ex As Exception
            Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(c_strModuleName, "ExportAsHtml()", ex.Message)
            ExportAsHtml2 = False
            Exit Function
        End Try
        Return blnResult
    End Function

    Private Sub SettingsGrid_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles SettingsGrid.GotFocus
    End Sub

    ''' <summary>
    ''' Shows the hand cursor over the exported and published path cells.
    ''' </summary>
    Private Sub ReportGrid_CellMouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles ReportGrid.CellMouseMove
        ' The hand cursor appears only over data cells of the two path columns. The header row has
        ' index -1, so it is excluded.
        If (e.ColumnIndex = ReportGrid.Columns("Exported Path").Index Or e.ColumnIndex = ReportGrid.Columns("Published Path").Index) AndAlso e.RowIndex >= 0 Then
            System.Windows.Forms.Cursor.Current = Cursors.Hand
        End If
    End Sub

    Private Sub ReportGrid_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ReportGrid.KeyDown
    End Sub

    Private Sub CloseButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CloseButton.Click
    End Sub

    ''' <summary>
    ''' Settings of a report of the task.
    ''' </summary>
    Public Structure ReportEntry
        Public ReportName As String
        Public Url As String
        Public Scope As String
        Public ListTemplate As String
        Public Criteria As String
        Public GroupBy As String
        Public Days As Integer
        Public ExportedPath As String
        Public ExportedFormat As String
        Public PublishedPath As String
        Public PublishedFormat As String
        Public PublishedOption As String
        Public PrintSettings As String
        Public LogFilePath As String
        Public EmailOutboundAddress As String
        Public EmailAttachmentFormat As String

        ''' <summary>
        ''' The parameters map one to one onto the fields. PrintSettings receives the printer name
        ''' from the history rows, or the print settings from the export settings file.
        ''' </summary>
        Public Sub New(ByVal pReportName As String, ByVal pUrl As String, ByVal pScope As String, ByVal pListTemplate As String, ByVal pCriteria As String, ByVal pGroupBy As String, ByVal pDays As Integer, ByVal pExportedPath As String, ByVal pExportedFormat As String, ByVal pPublishedPath As String, ByVal pPublishedFormat As String, ByVal pPublishedOption As String, ByVal pPrintSettings As String, ByVal pLogFilePath As String, ByVal pEmailOutboundAddress As String, ByVal pEmailAttachmentFormat As String)
            ReportName = pReportName
            Url = pUrl
            Scope = pScope
            ListTemplate = pListTemplate
            Criteria = pCriteria
            GroupBy = pGroupBy
            Days = pDays
            ExportedPath = pExportedPath
            ExportedFormat = pExportedFormat
            PublishedPath = pPublishedPath
            PublishedFormat = pPublishedFormat
            PublishedOption = pPublishedOption
            PrintSettings = pPrintSettings
            LogFilePath = pLogFilePath
            EmailOutboundAddress = pEmailOutboundAddress
            EmailAttachmentFormat = pEmailAttachmentFormat
        End Sub
    End Structure
End Class
