' Builds a read-only summary grid of the report held in ReportManager.CurrentReport and adjusts
' its appearance for the wizard. LoadReportDetails2 rebuilds the grid from scratch and is called
' when the page initializes, and again on Load when the page was built in delete mode. The
' RowPostPaint handler then paints over parts of heading and blank rows so that they read as bands
' rather than grid cells. Each handler catches its own exceptions and writes them to the error log
' with m_strModuleName, so a failure leaves the grid partly filled instead of stopping the wizard.
Imports Pelvera.Office.Application.Logging
Public Class PRReportSummaryPage
    Inherits UiFramework.WizardPageBase

    ''' <summary>
    ''' Module name passed to every error log entry written by this page.
    ''' </summary>
    Private m_strModuleName As String = "ReportSummaryPage"
    Private m_blnIsDeleteMode As Boolean 'Variable to store Whether current Wizard is for deleting a report or not.

    Public Overrides Sub OnRefreshState()
        MyBase.OnRefreshState()
    End Sub

    ''' <summary>
    ''' The mode is fixed at construction and defaults to the normal summary mode, so only callers
    ''' that pass True get the delete-mode layout chosen in the Load handler.
    ''' </summary>
    Public Sub New(Optional ByVal BooIsDeleteMode As Boolean = False)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        m_blnIsDeleteMode = BooIsDeleteMode
    End Sub

    Private Sub PRReportSummaryPage_PageActivated(ByVal page As UiFramework.WizardPageBase) Handles MyBase.PageActivated
        SummaryGrid.ClearSelection()
    End Sub

    Private Sub PRReportSummaryPage_PageInitialize(ByVal page As UiFramework.WizardPageBase) Handles MyBase.PageInitialize
        LoadReportDetails2()
    End Sub

    Private Sub ReportSummaryPage_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' Delete mode fills the grid here, shows the view picture and replaces the description
            ' text, while normal mode only swaps the pictures and relies on PageInitialize for the
            ' data.
            If (m_blnIsDeleteMode = True) Then
                LoadReportDetails2()
                SummaryPicture.Visible = False
                ViewPicture.Visible = True
                DescriptionLabel.Text = "The following table shows the summary details of the selected report."
            Else
                SummaryPicture.Visible = True
                ViewPicture.Visible = False
            End If
            ' Clearing the selection keeps the first cell from showing as highlighted when the
            ' page appears.
            SummaryGrid.ClearSelection()
            Me.Refresh()
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(m_strModuleName, "ReportSummaryPage_Load()", ex.Message)
        End Try
    End Sub

    Private Sub SummaryGrid_RowPostPaint(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowPostPaintEventArgs) Handles SummaryGrid.RowPostPaint
        Dim dgr As DataGridViewRow = SummaryGrid.Rows(e.RowIndex)
        Dim rect As Rectangle = e.RowBounds
        Dim item As String = ""
        Try
            Dim IntLastRowIndex As Boolean
            ' Row 0 is always painted, and any other row is painted only when its third column is
            ' empty; under VB's loose comparison a cell with no value also counts as empty.
            If e.RowIndex = 0 Then
                IntLastRowIndex = True
            ElseIf SummaryGrid.Item(2, e.RowIndex).Value <> "" Then
                IntLastRowIndex = False
            Else
                IntLastRowIndex = True
            End If
            If IntLastRowIndex = True Then
                ' A row whose first column is also empty is a blank spacer row and is covered
                ' across its full width.
                If SummaryGrid.Item(0, e.RowIndex).Value = "" Then
                    item = "Clear Row"
                End If
                If dgr.Displayed = True Then
                    If item = "Clear Row" Then
                        ' For a spacer row the fill starts at the left edge and runs 5 pixels past
                        ' the total width of the visible columns, which hides every cell border in
                        ' that row.
                        rect.X = 0
                        rect.Width = SummaryGrid.Columns.GetColumnsWidth(DataGridViewElementStates.Visible) + 5
                    Else
                        ' Other painted rows are covered only from the start of the third column,
                        ' e.g. with widths 120 and 300 the fill starts at X = 420, so the label
                        ' and value cells stay visible.
                        rect.X = SummaryGrid.Columns(0).Width + SummaryGrid.Columns(1).Width
                        rect.Width = SummaryGrid.Columns.GetColumnsWidth(DataGridViewElementStates.Visible)
                    End If
                    Try
                        If e.RowIndex = 0 Then
                            ' The top row is shifted down and shortened by one pixel so the silver
                            ' band leaves the grid line above it visible; other rows keep their
                            ' top edge and are only shortened by one pixel.
                            rect.Y = rect.Y + 1
                            rect.Height = dgr.Height - 1
                            e.Graphics.FillRectangle(Brushes.Silver, rect)
                        Else
                            rect.Height = dgr.Height - 1
                            e.Graphics.FillRectangle(Brushes.White, rect)
                        End If
                        e.Graphics.DrawString("", SummaryGrid.Font, Brushes.Black, rect)
                    Catch ex As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(m_strModuleName, "SummaryGrid_RowPostPaint()- Graphics code", ex.Message)
                    End Try
                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(m_strModuleName, "SummaryGrid_RowPostPaint()", ex.Message)
        End Try
    End Sub

    Public Sub LoadReportDetails2()
        Dim blnExport As Boolean = False
        Try
            Dim col As String
            ' The second column header is the report path for a new report and the output file
            ' name for an existing one, and the same text is repeated in the silver heading row
            ' below.
            If Not DatabaseManager.IsExistingReport Then
                col = ReportManager.CurrentReport.ReportPath
            Else
                col = ReportManager.CurrentReport.OutputFileName
            End If
            ' Both rows and columns are cleared first, so calling this method again rebuilds the
            ' grid rather than appending to it.
            SummaryGrid.Rows.Clear()
            SummaryGrid.Columns.Clear()
            SummaryGrid.Columns.Add("Report Name", "Report Name")
            SummaryGrid.Columns.Add(col, col)
            SummaryGrid.Columns.Add("", "")
            SummaryGrid.Columns(1).Width = 300
            SummaryGrid.RowCount += 1
            SummaryGrid(0, SummaryGrid.RowCount - 1).Value = "Report Name"
            SummaryGrid(0, SummaryGrid.RowCount - 1).Style.Font = New Font(SummaryGrid.Font, FontStyle.Bold)
            SummaryGrid(0, SummaryGrid.RowCount - 1).Style.BackColor = Color.Silver
            SummaryGrid(1, SummaryGrid.RowCount - 1).Value = col
            SummaryGrid(1, SummaryGrid.RowCount - 1).Style.Font = New Font(SummaryGrid.Font, FontStyle.Bold)
            SummaryGrid(1, SummaryGrid.RowCount - 1).Style.BackColor = Color.Silver
            ' The first increment leaves row 1 blank as a spacer, and the second creates the
            ' Scope/URL/Criteria heading row, whose filled third cell keeps it from being painted
            ' over.
            SummaryGrid.RowCount += 1
            SummaryGrid.RowCount += 1
            SummaryGrid(0, SummaryGrid.RowCount - 1).Value = "Scope"
            SummaryGrid(0, SummaryGrid.RowCount - 1).Style.Font = New Font(SummaryGrid.Font, FontStyle.Bold)
            SummaryGrid(0, SummaryGrid.RowCount - 1).Style.BackColor = Color.Silver
            SummaryGrid(1, SummaryGrid.RowCount - 1).Value = "URL"
            SummaryGrid(1, SummaryGrid.RowCount - 1).Style.Font = New Font(SummaryGrid.Font, FontStyle.Bold)
            SummaryGrid(1, SummaryGrid.RowCount - 1).Style.BackColor = Color.Silver
            SummaryGrid(2, SummaryGrid.RowCount - 1).Value = "Criteria"
            SummaryGrid(2, SummaryGrid.RowCount - 1).Style.Font = New Font(SummaryGrid.Font, FontStyle.Bold)
            SummaryGrid(2, SummaryGrid.RowCount - 1).Style.BackColor = Color.Silver
            ' One grid row is added for each report data row, taking its columns 0, 1 and 5;
            ' column 5 wraps so long criteria grow the row height instead of widening the grid.
            For Each dr As DataRow In ReportManager.CurrentReport.ReportData.Rows
                SummaryGrid.RowCount += 1
                SummaryGrid(0, SummaryGrid.RowCount - 1).Value = dr(0).ToString
                SummaryGrid(1, SummaryGrid.RowCount - 1).Value = dr(1).ToString
                SummaryGrid(2, SummaryGrid.RowCount - 1).Value = dr(5).ToString
                SummaryGrid.Rows(SummaryGrid.RowCount - 1).Cells(2).Style.WrapMode = DataGridViewTriState.True
            Next
            ' blnExport records that the export section was added with its own leading blank row,
            ' because RowCount is raised by 2 and only the second new row is filled.
            If ReportManager.CurrentReport.Author <> "" Then
                blnExport = True
                SummaryGrid.RowCount += 2
                SummaryGrid(0, SummaryGrid.RowCount - 1).Value = "Export Path"
                SummaryGrid(0, SummaryGrid.RowCount - 1).Style.Font = New Font(SummaryGrid.Font, FontStyle.Bold)
                SummaryGrid(1, SummaryGrid.RowCount - 1).Value = ReportManager.CurrentReport.Author
                SummaryGrid.RowCount += 1
                SummaryGrid(0, SummaryGrid.RowCount - 1).Value = "Export Type"
                SummaryGrid(0, SummaryGrid.RowCount - 1).Style.Font = New Font(SummaryGrid.Font, FontStyle.Bold)
                SummaryGrid(1, SummaryGrid.RowCount - 1).Value = ReportManager.CurrentReport.Subject
            End If
            If ReportManager.CurrentReport.Keywords <> "" Then
                ' When the export rows already precede this section, the publish rows follow them
                ' directly; otherwise one extra blank spacer row is added first.
                If blnExport = True Then
                    SummaryGrid.RowCount += 1
                Else
                    SummaryGrid.RowCount += 2
                End If
                SummaryGrid(0, SummaryGrid.RowCount - 1).Value = "Publish Path"
                SummaryGrid(0, SummaryGrid.RowCount - 1).Style.Font = New Font(SummaryGrid.Font, FontStyle.Bold)
                SummaryGrid(1, SummaryGrid.RowCount - 1).Value = ReportManager.CurrentReport.Keywords
                SummaryGrid.RowCount += 1
                SummaryGrid(0, SummaryGrid.RowCount - 1).Value = "Publish Type"
                SummaryGrid(0, SummaryGrid.RowCount - 1).Style.Font = New Font(SummaryGrid.Font, FontStyle.Bold)
                SummaryGrid(1, SummaryGrid.RowCount - 1).Value = ReportManager.CurrentReport.Comments
                SummaryGrid.RowCount += 1
                SummaryGrid(0, SummaryGrid.RowCount - 1).Value = "Publish Option"
                SummaryGrid(0, SummaryGrid.RowCount - 1).Style.Font = New Font(SummaryGrid.Font, FontStyle.Bold)
                SummaryGrid(1, SummaryGrid.RowCount - 1).Value = ReportManager.CurrentReport.Company
            End If
            If ReportManager.CurrentReport.Format <> "" Then
                ' The spacer depends only on blnExport, so with publish rows but no export rows
                ' the email section also gets its own blank row.
                If blnExport = True Then
                    SummaryGrid.RowCount += 1
                Else
                    SummaryGrid.RowCount += 2
                End If
                SummaryGrid(0, SummaryGrid.RowCount - 1).Value = "Email Outbound Address"
                SummaryGrid(0, SummaryGrid.RowCount - 1).Style.Font = New Font(SummaryGrid.Font, FontStyle.Bold)
                SummaryGrid(1, SummaryGrid.RowCount - 1).Value = ReportManager.CurrentReport.Format
                SummaryGrid.RowCount += 1
                SummaryGrid(0, SummaryGrid.RowCount - 1).Value = "Email Attachment Format"
                SummaryGrid(0, SummaryGrid.RowCount - 1).Style.Font = New Font(SummaryGrid.Font, FontStyle.Bold)
                SummaryGrid(1, SummaryGrid.RowCount - 1).Value = ReportManager.CurrentReport.SummaryText
            End If
            If ReportManager.CurrentReport.Footer <> "" Then
                SummaryGrid.RowCount += 1
                SummaryGrid(0, SummaryGrid.RowCount - 1).Value = "Print"
                SummaryGrid(0, SummaryGrid.RowCount - 1).Style.Font = New Font(SummaryGrid.Font, FontStyle.Bold)
                ' Only the text after the last "|" in Footer is shown, e.g. "a|b|Printer" gives
                ' "Printer"; with no "|" InStrRev returns 0, so the whole string is shown.
                SummaryGrid(1, SummaryGrid.RowCount - 1).Value = Mid(ReportManager.CurrentReport.Footer, InStrRev(ReportManager.CurrentReport.Footer, "|") + 1, Len(ReportManager.CurrentReport.Footer))
            End If
            SummaryGrid.RowCount += 1
            SummaryGrid(0, SummaryGrid.RowCount - 1).Value = "File Settings"
            SummaryGrid(0, SummaryGrid.RowCount - 1).Style.Font = New Font(SummaryGrid.Font, FontStyle.Bold)
            SummaryGrid(1, SummaryGrid.RowCount - 1).Value = ReportManager.CurrentReport.Header
            ' The file name mask and header mask rows appear only when the file settings value is
            ' exactly "Separate File".
            If ReportManager.CurrentReport.Header = "Separate File" Then
                SummaryGrid.RowCount += 1
                SummaryGrid(0, SummaryGrid.RowCount - 1).Value = "File Name Mask"
                SummaryGrid(0, SummaryGrid.RowCount - 1).Style.Font = New Font(SummaryGrid.Font, FontStyle.Bold)
                SummaryGrid(1, SummaryGrid.RowCount - 1).Value = ReportManager.CurrentReport.Watermark
                SummaryGrid.RowCount += 1
                SummaryGrid(0, SummaryGrid.RowCount - 1).Value = "Header Name Masks"
                SummaryGrid(0, SummaryGrid.RowCount - 1).Style.Font = New Font(SummaryGrid.Font, FontStyle.Bold)
                Dim PathName As String = ""
                If ReportManager.CurrentReport.FieldNames.Length > 0 Then
                    Dim k As Integer
                    For k = 0 To ReportManager.CurrentReport.FieldNames.Length - 1
                        ' The field names are joined one per line with CRLF, and each trimmed name
                        ' is also written back into the report's array, so this method changes the
                        ' shared report as well as the grid.
                        PathName = IIf(PathName = "", ReportManager.CurrentReport.FieldNames(k).Trim, PathName + vbCrLf + ReportManager.CurrentReport.FieldNames(k).Trim)
                        ReportManager.CurrentReport.FieldNames(k) = ReportManager.CurrentReport.FieldNames(k).Trim
                    Next
                Else
                    ' With no field names the array is resized to an empty array and the header
                    ' mask cell stays empty.
                    ReDim Preserve ReportManager.CurrentReport.FieldNames(-1)
                End If
                SummaryGrid(1, (SummaryGrid.RowCount - 1)).Value = PathName
                SummaryGrid(1, SummaryGrid.RowCount - 1).Style.WrapMode = DataGridViewTriState.True
            End If
            ' Columns and rows are sized to their content first, so the total width measured below
            ' reflects the actual data.
            SummaryGrid.AutoResizeColumns()
            SummaryGrid.AutoResizeRows()
            Dim TotalColWidth As Integer
            Dim col_v As Integer
            For col_v = 0 To SummaryGrid.Columns.Count - 1
                TotalColWidth += SummaryGrid.Columns(col_v).Width
            Next
            ' If the columns together are narrower than the grid, e.g. 570 pixels in a 700-pixel
            ' grid, the last column fills the remaining space; otherwise it keeps sizing to its
            ' content and the grid can scroll.
            If TotalColWidth < SummaryGrid.Width Then
                SummaryGrid.Columns(SummaryGrid.Columns.Count - 1).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            Else
                SummaryGrid.Columns(SummaryGrid.Columns.Count - 1).AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
            End If
            SummaryGrid.Refresh()
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(m_strModuleName, "LoadReportDetails()", ex.Message)
        End Try
    End Sub
End Class
