Option Strict Off
Option Explicit On

#Region "Namespace and Imports"
Imports System.Data.SqlClient
Imports Pelvera.Office.Application
Imports Pelvera.Office.Application.Logging
Imports Pelvera.Office.Application.UI

#End Region

Friend Module GridDisplayFunctions2
#Region "Constants Declarations - ARKSP"

    ''' <summary>
    ''' Shared progress and cancel channel for FindTextInGrid. Its ProcessStart event starts the
    ''' search and its ProcessCancel event is handled in this module. The search loops check its
    ''' IsCancelRequested flag once per row.
    ''' </summary>
    Public WithEvents StatusUpdater As New ProcessStatusUpdater(True)
    ''' <summary>
    ''' Set by FillGrid to the non-empty query text it receives, just before that text is run
    ''' through GetDataTable.
    ''' </summary>
    Public SourceName As String
    Public StatusMessage As String
    ''' <summary>
    ''' Set to True by FillGrid's second pass, which runs only when the fill was not triggered by a
    ''' column click. Nothing in this module resets it to False.
    ''' </summary>
    Public IsGridFilled As Boolean
    ''' <summary>
    ''' Set to True by the ProcessCancel handler and reset to False at the start of every
    ''' FindTextInGrid call. The search loops themselves stop on StatusUpdater.IsCancelRequested,
    ''' not on this flag.
    ''' </summary>
    Dim cancelrequested As Boolean
    Dim Pos As Integer
    Dim sCurrentQuery As String
    Public FilterText As String
    ''' <summary>
    ''' Set to True by FindTextInGrid as soon as any cell matches. Nothing in this module sets it
    ''' back to False, so it stays True across later searches.
    ''' </summary>
    Public MatchFound As Boolean = False
    ''' <summary>
    ''' Result table of the query most recently run by FillGrid. MergeGridCells reads its columns
    ''' and rows directly instead of taking it as a parameter. FillGrid's Finally block sets it back
    ''' to Nothing, so it holds data only while a FillGrid call is in progress.
    ''' </summary>
    Dim Gridview As DataTable = Nothing
    Dim sSortName As String = ""
    Public SelectedFilter As String = ""
    Public IsBusy As Boolean = False
    Public ColumnLabel As String
    Public RowLabel As String
    Public ReportLabel As String
    ''' <summary>
    ''' Row count shown in RowCountLabel. FillGrid sets it before it adds the "No record found"
    ''' placeholder row, so an empty result shows 0.
    ''' </summary>
    Public RowTotal As Integer = 0
    Dim cachedItems() As AuditHelpers.CachedItem
#End Region

#Region "API Declare Statements - ARKSP"

    ''' <summary>
    ''' Win32 user32 call that stops a window from redrawing until it is called again with
    ''' IntPtr.Zero.
    ''' </summary>
    Declare Function LockWindowUpdate Lib "user32" Alias "LockWindowUpdate" (ByVal hwndLock As IntPtr) As Integer

#End Region

#Region "To Display the Result in DataGrid - ARKSP"
    ''' <summary>
    ''' Opens its own connection and runs sFieldName as query text into Gridview. Reports other than
    ''' "List Visits" are bound and then sorted ascending on the first column. For "List Visits",
    ''' edit-field reports are bound as they are; a column click rebinds and sorts column
    ''' iClickedcolumnindex (iSortOrder 1 ascending, 2 descending, any other value unsorted);
    ''' otherwise a merged copy from MergeGridCells is bound. Columns are then widened to fill the
    ''' grid. Unless the call is a column click, a second pass updates the row count, the
    ''' empty-result placeholder and the toolbar state.
    ''' </summary>
    Public Sub FillGrid(ByVal dDataGrid As DataGridView, ByVal sFieldName As String, Optional ByVal bIscolumnClick As Boolean = False, Optional ByVal iClickedcolumnindex As Integer = 0, Optional ByVal iSortOrder As Integer = 0, Optional ByVal sFieldText As String = "")
        MainForm2.Cursor = Cursors.WaitCursor

        Dim iRowCount As Integer = 0
        Dim Innercon As New SqlConnection
        Dim dTemp As DataTable = Nothing
        ' With this off, Rows.Count in the second pass counts only data rows. The empty-result
        ' path turns it back on so that a row exists to hold the "No record found" text.
        dDataGrid.AllowUserToAddRows = False
        Dim oDs As DataTable = New DataTable
        Try
            ' An empty sFieldName skips loading and leaves the grid as it was. The Finally block
            ' still resets IsPaging, and the second pass still runs.
            If sFieldName <> "" Then
                SourceName = sFieldName
                Innercon = AppPaths.DatabaseHelper.OpenConnection(AppPaths.AppPaths.GetConnectionInfo().ConnectionString, False, "", "FillGridUsingLoop")
                ' If the connection comes back as Nothing or not open, nothing is queried and the
                ' grid is not cleared.
                If (Innercon IsNot Nothing) AndAlso (Innercon.State = ConnectionState.Open) Then
                    dDataGrid.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
                    dDataGrid.AllowUserToResizeColumns = True

                    ' For monthly usage reports the query runs only when SiteMonthlyHitsTable
                    ' exists. Gridview enters every call as Nothing, because the previous call's
                    ' Finally cleared it. So when the table is missing nothing gets bound, and the
                    ' grid is cleared just below and left empty.
                    If AppPaths.GroupByOptionsProvider.IsMonthlyUsageReport("") Then
                        If AppPaths.DatabaseHelper.TableExists(Innercon, "SiteMonthlyHitsTable", "GridDisplayFunctions()") Then
                            Gridview = AppPaths.DatabaseHelper.GetDataTable(SourceName, Innercon, "FillGridUsingLoop")
                        End If
                    Else
                        Gridview = AppPaths.DatabaseHelper.GetDataTable(SourceName, Innercon, "FillGridUsingLoop")
                    End If
                    ' The DataSource is removed first, because RowCount cannot be set on a
                    ' data-bound grid. Setting RowCount and ColumnCount to 0 then drops the rows
                    ' and columns of the previous report before the new table is bound.
                    dDataGrid.DataSource = Nothing
                    dDataGrid.RowCount = 0
                    dDataGrid.ColumnCount = 0

                    If AppPaths.AppPaths.HeadingName <> "List Visits" Then
                        If Not Gridview Is Nothing Then
                            dDataGrid.DataSource = Gridview
                            dDataGrid.Sort(dDataGrid.Columns(0), System.ComponentModel.ListSortDirection.Ascending)
                        End If
                    Else
                        ' This inner Try logs a failure while binding, sorting or merging and
                        ' still lets the date and time formats below be applied.
                        Try
                            If AppPaths.AppPaths.IsEditField Then
                                If Gridview IsNot Nothing Then
                                    dDataGrid.DataSource = Gridview
                                End If
                            ElseIf bIscolumnClick Then
                                If Gridview IsNot Nothing Then dDataGrid.DataSource = Gridview
                                ' iClickedcolumnindex must be a valid column index of the newly
                                ' bound grid. If it is not, the lookup throws and the inner Catch
                                ' logs the error.
                                Dim dcolumn As DataGridViewColumn = dDataGrid.Columns(iClickedcolumnindex)
                                If iSortOrder = 1 Then
                                    dDataGrid.Sort(dcolumn, System.ComponentModel.ListSortDirection.Ascending)
                                ElseIf iSortOrder = 2 Then
                                    dDataGrid.Sort(dcolumn, System.ComponentModel.ListSortDirection.Descending)
                                End If
                            ElseIf Gridview IsNot Nothing Then
                                ' oDs arrives as a new, column-less DataTable. MergeGridCells
                                ' copies Gridview's columns into it, fills it with blanked-out
                                ' repeat values, and returns the same object.
                                oDs = MergeGridCells(oDs)
                                dDataGrid.DataSource = oDs
                            End If
                        Catch ex As Exception
                            ErrorLog.ActiveErrorLogWriter.WriteToLog("GridDisplayFunctions", "FillGridUsingLoop()", "By Loop, Display to Grid -" & ex.Message)
                        Finally
                            If oDs IsNot Nothing Then
                                oDs.Dispose()
                                oDs = Nothing
                            End If
                        End Try
                        ' The "List Visits" date column is shown as month/day/year and the time
                        ' column in 12-hour form with an AM/PM suffix. Each format is applied only
                        ' if the bound table has that column.
                        If AppPaths.AppPaths.HeadingName = "List Visits" Then
                            If dDataGrid.Columns.Contains("Visited Date") Then
                                dDataGrid.Columns("Visited Date").DefaultCellStyle.Format = "MM/dd/yyyy"
                            End If
                            If dDataGrid.Columns.Contains("Visited Time") Then
                                dDataGrid.Columns("Visited Time").DefaultCellStyle.Format = "h:mm:ss tt"
                            End If
                        End If
                    End If
                    ' The gap between the grid width and the total column width is spread evenly
                    ' over the columns, plus 5 px each. Example: a grid 800 wide with three
                    ' columns of 100 has a gap of 500; 500/3 = 166.67, which CInt rounds to 167,
                    ' so each column becomes 100+167+5 = 272, 816 in total. With no columns the
                    ' division gives Infinity, CInt throws an overflow, and the outer Catch logs
                    ' it.
                    Dim iColumnWidthSum As Integer = 0
                    Dim iWidthIncrew As Integer = 0

                    For Each ddcolumn As DataGridViewColumn In dDataGrid.Columns
                        iColumnWidthSum += ddcolumn.Width
                    Next

                    If dDataGrid.Width > iColumnWidthSum Then
                        dDataGrid.AllowUserToResizeColumns = True
                        iWidthIncrew = dDataGrid.Width - iColumnWidthSum
                        Dim iColWidthIncrew As Integer = 0
                        iColWidthIncrew = CInt(iWidthIncrew / dDataGrid.Columns.Count)
                        For Each Col As DataGridViewColumn In dDataGrid.Columns
                            Col.Width = Col.Width + iColWidthIncrew + 5
                        Next
                    End If
                End If
            End If
            MainForm2.Cursor = Cursors.Default

        Catch ex As Exception
            MainForm2.Cursor = Cursors.Default
            ErrorLog.ActiveErrorLogWriter.WriteToLog("GridDisplayFunctions", "FillGridUsingLoop()", "Display to Grid -" + ex.Message)
        Finally
            ' Gridview is cleared on every path, so MergeGridCells never sees a table left over
            ' from an earlier call. The connection is closed and released only if it is still
            ' open.
            If Not Gridview Is Nothing Then
                Gridview = Nothing
            End If

            If Not Innercon Is Nothing Then
                If Innercon.State = ConnectionState.Open Then
                    Innercon.Close()
                    Innercon = Nothing
                End If
            End If

            ' IsPaging is reset to False by every call, whatever path was taken.
            AppPaths.AppPaths.IsPaging = False
        End Try

        ' A column-click re-sort skips this pass, so the row count, toolbar state and date-range
        ' prompt are not redone just because a sort changed.
        If Not bIscolumnClick Then
            MainForm2.Cursor = Cursors.WaitCursor
            Try
                iRowCount = dDataGrid.Rows.Count
                RowTotal = dDataGrid.RowCount
                MainForm2.RowCountLabel.Text = "Number of rows: " & RowTotal
                ' With no data rows, turning on AllowUserToAddRows gives a bound grid its new-row
                ' placeholder. If there is still no row, RowCount = 1 creates one. Cell (0,0) then
                ' carries the "No record found" text.
                If iRowCount = 0 Then
                    dDataGrid.AllowUserToAddRows = True
                    iRowCount = dDataGrid.Rows.Count
                    If iRowCount = 0 Then
                        dDataGrid.RowCount = 1
                    End If
                    dDataGrid.Item(0, 0).Value = "No record found"
                    ' A second connection checks FilterTable for saved filters that match the
                    ' current report category and name; single quotes in both values are doubled
                    ' so they stay inside the SQL literals. If no filter row exists, the export,
                    ' print, clear-filter and find buttons are disabled. If one exists, they stay
                    ' enabled so an empty filtered result can still be cleared.
                    Innercon = AppPaths.DatabaseHelper.OpenConnection(AppPaths.AppPaths.GetConnectionInfo().ConnectionString, False, "", "FillGridUsingLoop")
                    If Innercon IsNot Nothing AndAlso Innercon.State = ConnectionState.Open Then
                        dTemp = AppPaths.DatabaseHelper.GetDataTable("SELECT * FROM FilterTable WHERE [Report Category]='" & Replace(AppPaths.AppPaths.ReportCategory, "'", "''") & "' AND [Report Name]='" & Replace(AppPaths.AppPaths.HeadingName, "'", "''") & "'", Innercon, "FillGridUsingLoop")

                        If Not dTemp Is Nothing Then
                            If dTemp.Rows.Count <= 0 Then
                                MainForm2.ExportToBtn.Enabled = False
                                MainForm2.ExportAll.Enabled = False
                                MainForm2.PrintAll.Enabled = False
                                MainForm2.ClearFilter.Enabled = False
                                MainForm2.ClearFilter.Enabled = False
                                MainForm2.FindButton.Enabled = False
                                MainForm2.FindNext.Enabled = False
                            Else
                                MainForm2.ExportToBtn.Enabled = True
                                MainForm2.ExportAll.Enabled = True
                                MainForm2.PrintAll.Enabled = True
                                MainForm2.ClearFilter.Enabled = True
                                MainForm2.FindButton.Enabled = True
                                MainForm2.FindNext.Enabled = True
                            End If
                        End If
                    End If
                Else
                    ' A grid with data rows always has these toolbar buttons enabled.
                    MainForm2.ExportToBtn.Enabled = True
                    MainForm2.ExportAll.Enabled = True
                    MainForm2.PrintAll.Enabled = True
                    MainForm2.ClearFilter.Enabled = True
                    MainForm2.FindButton.Enabled = True
                    MainForm2.FindNext.Enabled = True
                End If

                If Not dTemp Is Nothing Then
                    dTemp = Nothing
                End If

                If Not Innercon Is Nothing Then
                    Innercon.Close()
                    Innercon = Nothing
                End If

                dDataGrid.Refresh()
                IsGridFilled = True
                ' Reports with a date range show ErrorButton. When the ShowErrorAlertMenuItem
                ' option is checked, ErrorMessageForm is also shown modally after every such fill.
                If AppPaths.AppPaths.ReportWithDateRange Then
                    MainForm2.ErrorButton.Visible = True
                    If MainForm2.ShowErrorAlertMenuItem.Checked = True Then
                        Dim frmDate As ErrorMessageForm
                        frmDate = New ErrorMessageForm
                        frmDate.ShowDialog()
                        If frmDate.DialogResult = Windows.Forms.DialogResult.Cancel Then
                            frmDate.Close()
                            frmDate.Dispose()
                            frmDate = Nothing
                        End If
                        If frmDate IsNot Nothing Then frmDate.Dispose()
                    End If
                Else
                    MainForm2.ErrorButton.Visible = False
                End If

                ' UseInScope is visible only when GetReportFields2 found a saved field list for
                ' this report and set IsEditField.
                If AppPaths.AppPaths.IsEditField Then
                    MainForm2.UseInScope.Visible = True
                Else
                    MainForm2.UseInScope.Visible = False
                End If

                GC.Collect()
                MainForm2.Cursor = Cursors.Default

            Catch ex As Exception
                MainForm2.Cursor = Cursors.Default
                ErrorLog.ActiveErrorLogWriter.WriteToLog("GridDisplayFunctions", "FillGridUsingLoop()", "If No Record- " + ex.Message)
                ' If this pass fails, the FilterTable connection, if one was opened, is closed
                ' before returning.
                If Innercon IsNot Nothing Then Innercon.Close()
            End Try
        End If
    End Sub

    ''' <summary>
    ''' For creating, sorting and merging of the DataGridView
    ''' </summary>
    ''' <param name="dGridTable"></param>
    ''' <remarks>
    ''' DataTable to be populated in DataGridView
    ''' </remarks>
    Private Function MergeGridCells(ByVal dGridTable As DataTable) As DataTable
        ' Builds the merged view for the List Visits report by copying Gridview's columns (all
        ' nullable) into dGridTable, then copying each row while leaving a cell DBNull when its
        ' value repeats. hshColValue keeps, for each column, the last value that was written. Row
        ' 0 is always copied in full, because the table starts empty. Example with columns
        ' ("Visited By","Item Visit URL") on a page other than the four named below: rows
        ' (A,u1),(A,u1),(A,u2),(B,u2) become A,u1 / blank,blank / blank,u2 / B,u2.
        Dim hshColValue As New Hashtable
        Try
            Dim DestRow As DataRow
            Dim DestCol As DataColumn
            Dim OuterCol As DataColumn
            Dim InnerRow As DataRow
            Dim iOuterCount As Integer
            Dim sColName As String
            Dim [iS] As Integer
            Dim iSC As Integer

            Try
                DestRow = Nothing
                DestCol = Nothing
                For Each OuterCol In Gridview.Columns
                    DestCol = New DataColumn(OuterCol.ColumnName, OuterCol.DataType)
                    DestCol.Caption = OuterCol.Caption
                    dGridTable.Columns.Add(DestCol)
                    dGridTable.Columns.Item(OuterCol.ColumnName).AllowDBNull = True
                    DestCol = Nothing
                Next

                For Each InnerRow In Gridview.Rows
                    DestRow = dGridTable.NewRow()
                    For [iS] = 0 To InnerRow.ItemArray.Length - 1
                        iSC = [iS]
                        sColName = Gridview.Columns([iS]).ColumnName

                        ' A value is treated as a repeat when it equals the remembered value for
                        ' its column, ignoring case. Only repeats go through the exceptions below;
                        ' any other value is written and becomes the new remembered value.
                        If hshColValue.ContainsKey(sColName) Then
                            If Not InnerRow Is Nothing Then
                                If LCase(hshColValue.Item(sColName).ToString) = LCase(InnerRow([iS]).ToString) Then
                                    ' iOuterCount is the index of InnerRow in Gridview, so index
                                    ' iOuterCount - 1 is the row above. When the first column
                                    ' changes from the row above, a new group starts and the
                                    ' repeated value is written anyway. Example: in rows
                                    ' (A,x),(B,x), the x in the second row is kept because A
                                    ' differs from B.
                                    If LCase(Gridview.Rows(iOuterCount)(0).ToString) <> LCase(Gridview.Rows(iOuterCount - 1)(0).ToString) Then
                                        DestRow(sColName) = InnerRow([iS])
                                    Else
                                        ' Within one group, some count columns are repeated
                                        ' whenever "Item URL" changes from the row above. On the
                                        ' "Visited By" and "Visited Date" pages these are "Visit
                                        ' Count" and "Action"; on the "Item URL" and "Item Title"
                                        ' pages it is "Total Visit Count".
                                        If (AppPaths.DatabaseHelper.SelectedPageName) = "Visited By" Or (AppPaths.DatabaseHelper.SelectedPageName) = "Visited Date" Then
                                            If sColName = "Visit Count" Or sColName = "Action" Then
                                                If Gridview.Rows(iOuterCount)("Item URL").ToString <> Gridview.Rows(iOuterCount - 1)("Item URL").ToString Then
                                                    DestRow(sColName) = InnerRow([iS])
                                                End If
                                            End If
                                        ElseIf (AppPaths.DatabaseHelper.SelectedPageName) = "Item URL" Or (AppPaths.DatabaseHelper.SelectedPageName) = "Item Title" Then
                                            If sColName = "Total Visit Count" Then
                                                If Gridview.Rows(iOuterCount)("Item URL").ToString <> Gridview.Rows(iOuterCount - 1)("Item URL").ToString Then
                                                    DestRow(sColName) = InnerRow([iS])
                                                End If
                                            End If
                                        End If

                                        ' Every column from "Item Visit URL" onward is repeated
                                        ' when that column's value changes from the row above. If
                                        ' the table has no "Item Visit URL" column, IndexOf
                                        ' returns -1, and reading column -1 throws; the Catch
                                        ' below then logs the error and stops copying at that
                                        ' point.
                                        Dim iVisitColumStartIndex As Integer
                                        iVisitColumStartIndex = Gridview.Columns.IndexOf("Item Visit URL")
                                        If ([iS] >= iVisitColumStartIndex) Then
                                            If Gridview.Rows(iOuterCount)(iVisitColumStartIndex).ToString <> Gridview.Rows(iOuterCount - 1)(iVisitColumStartIndex).ToString Then
                                                DestRow(sColName) = InnerRow([iS])
                                            End If
                                        End If
                                    End If
                                Else
                                    ' The value has changed, so the remembered value for this
                                    ' column is replaced by the new one.
                                    hshColValue.Remove(sColName)
                                    DestRow(sColName) = InnerRow([iS])
                                    hshColValue.Add(sColName, InnerRow([iS]))
                                End If
                            End If
                        Else
                            ' This branch runs only on row 0, the first time each column name is
                            ' seen.
                            DestRow(sColName) = InnerRow([iS])
                            hshColValue.Add(sColName, InnerRow([iS]))
                        End If

                    Next
                    dGridTable.Rows.Add(DestRow)
                    DestRow = Nothing
                    ' Keeps iOuterCount equal to InnerRow's index in Gridview, which the row-above
                    ' comparisons depend on.
                    iOuterCount = iOuterCount + 1

                Next

            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("GridDisplayFunctions", "MergeGridCells()", "By Loop, Display to Grid -" + ex.Message)
            End Try
        Finally
            hshColValue = Nothing
        End Try

        ' Returns the same table that was passed in. If the copy failed partway, the table holds
        ' only the rows copied before the failure.
        Return dGridTable
    End Function

#End Region

#Region "Find the Entered Text in Grid - ARKSP"
    ''' <summary>
    ''' Highlights in LightYellow every cell whose text matches searchValue, ignoring case, and then
    ''' reports the number of matches. A leading and trailing asterisk means "contains", a trailing
    ''' one means "starts with", a leading one means "ends with", and no asterisk means an exact
    ''' whole-cell match. OnProcessStart calls it, taking the grid and the text from the
    ''' StatusUpdater start event.
    ''' </summary>
    Public Sub FindTextInGrid(ByVal dgrid As DataGridView, ByVal searchValue As String)
        On Error GoTo ErrorHandler
        Dim j As Integer
        Dim i As Integer
        Dim iCount As Integer
        ' The text is trimmed before the asterisks are tested, so a value such as " ab* " is still
        ' treated as a starts-with search for "ab".
        searchValue = Trim(searchValue)
        Dim incrementCount As Integer
        ' Every cell is first repainted white, which clears highlights from the previous search
        ' and also any other back colour set on the cells.
        For i = 0 To dgrid.RowCount - 1
            For incrementCount = 0 To dgrid.ColumnCount - 1
                dgrid.Item(incrementCount, i).Style.BackColor = Color.White
            Next
        Next
        cancelrequested = False
        Dim iRowCount As Integer = dgrid.RowCount
        Dim ifindcount As Integer = 0
        ' Example: "*ab*" becomes Mid(s, 2, 2) = "ab". A lone "*" gives a length of -1, so Mid
        ' raises an error; the handler logs it and Resume Next continues with the loop, searching
        ' for the literal "*".
        If searchValue.StartsWith("*") And searchValue.EndsWith("*") Then
            searchValue = Mid(searchValue, 2, Len(searchValue) - 2)

            For i = 0 To dgrid.RowCount - 1
                ' Cancellation is checked once per row. When it is requested, the search stops,
                ' but the message box still reports the matches found so far.
                If StatusUpdater.IsCancelRequested Then
                    StatusUpdater.CancelProcess()
                    Exit For
                End If
                ifindcount += 1
                For j = 0 To dgrid.ColumnCount - 1
                    ' DBNull cells are skipped. Other values are converted to text by LCase, so a
                    ' numeric cell such as 120 matches the text "12" here.
                    If Not IsDBNull(dgrid.Item(j, i).Value) Then
                        If LCase(dgrid.Item(j, i).Value).Contains(LCase(searchValue)) = True Then
                            MatchFound = True
                            iCount = iCount + 1
                            dgrid.Item(j, i).Style.BackColor = Color.LightYellow
                        End If
                    End If
                Next
                ' Progress is the share of rows scanned so far. Example: row 25 of 200 gives 12.5,
                ' which CInt rounds to 12. An empty grid never enters the loop, so this division
                ' by iRowCount never runs on zero.
                StatusUpdater.OnProcessStatusUpdate("Finding '" & searchValue & "'", CInt((ifindcount / iRowCount) * 100))
            Next
        ElseIf searchValue.EndsWith("*") Then
            ' Example: "ab*" becomes Mid(s, 1, 2) = "ab".
            searchValue = Mid(searchValue, 1, Len(searchValue) - 1)
            For i = 0 To dgrid.RowCount - 1
                If StatusUpdater.IsCancelRequested Then
                    StatusUpdater.CancelProcess()
                    Exit For
                End If
                ifindcount += 1
                ' In this branch only, an extra status message without a percentage is sent before
                ' each row is scanned.
                StatusUpdater.OnProcessStatusUpdate("Finding '" & searchValue & "'")

                For j = 0 To dgrid.ColumnCount - 1
                    If Not IsDBNull(dgrid.Item(j, i).Value) Then
                        If LCase(dgrid.Item(j, i).Value).StartsWith(LCase(searchValue)) Then
                            MatchFound = True
                            iCount = iCount + 1
                            dgrid.Item(j, i).Style.BackColor = Color.LightYellow
                        End If
                    End If
                Next
                StatusUpdater.OnProcessStatusUpdate("Finding '" & searchValue & "'", CInt((ifindcount / iRowCount) * 100))
            Next
        ElseIf searchValue.StartsWith("*") Then
            ' Example: "*ab" becomes Mid(s, 2, 3) = "ab"; Mid allows a length that runs past the
            ' end of the string.
            searchValue = Mid(searchValue, 2, Len(searchValue))
            For i = 0 To dgrid.RowCount - 1
                If StatusUpdater.IsCancelRequested Then
                    StatusUpdater.CancelProcess()
                    Exit For
                End If
                ifindcount += 1
                For j = 0 To dgrid.ColumnCount - 1
                    If Not IsDBNull(dgrid.Item(j, i).Value) Then
                        If LCase(dgrid.Item(j, i).Value).EndsWith(LCase(searchValue)) Then
                            MatchFound = True
                            iCount = iCount + 1
                            dgrid.Item(j, i).Style.BackColor = Color.LightYellow
                        End If
                    End If
                Next
                StatusUpdater.OnProcessStatusUpdate("Finding '" & searchValue & "'", CInt((ifindcount / iRowCount) * 100))
            Next
        Else
            For i = 0 To dgrid.RowCount - 1
                If StatusUpdater.IsCancelRequested Then
                    StatusUpdater.CancelProcess()
                    Exit For
                End If
                ifindcount += 1
                For j = 0 To dgrid.ColumnCount - 1
                    If Not IsDBNull(dgrid.Item(j, i).Value) Then
                        ' Without asterisks, the whole cell text must equal the search text,
                        ' ignoring case; a partial match does not count.
                        If LCase(dgrid.Item(j, i).Value) = LCase(searchValue) Then
                            MatchFound = True
                            iCount = iCount + 1
                            dgrid.Item(j, i).Style.BackColor = Color.LightYellow
                        End If
                    End If
                Next
                StatusUpdater.OnProcessStatusUpdate("Finding '" & searchValue & "'", CInt((ifindcount / iRowCount) * 100))
            Next
        End If
        ' The message shows the search text with its asterisks already removed.
        MsgBox(iCount & " occurrences of '" & searchValue & "' found.", MsgBoxStyle.Information)
        Exit Sub
' Logs the error number and description. Resume Next then continues after the statement that
' failed, so one failing cell or step does not end the search.
ErrorHandler:
        ErrorLog.ActiveErrorLogWriter.WriteToLog("GridDisplayFunctions", "FindTextinGrid()", Err.Number & vbTab & Err.Description)
        Resume Next
    End Sub
#End Region

#Region "Forming Query - ARKSP"
    ''' <summary>
    ''' Builds "SELECT lSelectFieldname FROM ltablename WHERE [lwhereFieldname] ..." from a
    ''' condition name. Example: "Contains" with field Title and text abc gives "... WHERE [Title]
    ''' LIKE '%abc%'". A condition not named here is used as a comparison operator such as "=" or
    ''' "&gt;". Its form then depends on the column type looked up for lwhereFieldname. If no type
    ''' matches, or the type lookup returns Nothing, the result is Nothing.
    ''' </summary>
    Public Function MakeFilterQuery2(ByVal ltablename As String, ByVal lSelectFieldname As String, ByVal lwhereFieldname As String, ByVal lCondition As String, ByVal lFilterText As String, Optional ByVal bIsDate As Boolean = False) As String
        On Error GoTo ErrorHandler
        Dim scolumntype As String
        Dim sFilterQuery As String = Nothing

        ' For the LIKE conditions, "[" is rewritten as "[[]" so SQL Server treats it as a literal
        ' bracket. Example: "a[1" becomes "a[[]1".
        If InStr(lCondition, "Contain") > 0 OrElse InStr(lCondition, "With") > 0 Then
            lFilterText = lFilterText.Replace("[", "[[]")
        End If
        ' Single quotes are doubled so the text stays inside its SQL literal. Example: O'Neil
        ' becomes O''Neil.
        If lFilterText.Contains("'") Then
            lFilterText = lFilterText.Replace("'", "''")
        End If

        If lCondition = "Contains" Then
            sFilterQuery = "SELECT " & lSelectFieldname & " FROM " & ltablename & " WHERE [" & lwhereFieldname & "] LIKE '%" & lFilterText & "%'"
        ElseIf lCondition = "Starts With" Then
            sFilterQuery = "SELECT " & lSelectFieldname & " FROM " & ltablename & " WHERE [" & lwhereFieldname & "] LIKE '" & lFilterText & "%'"
        ElseIf lCondition = "Ends With" Then
            sFilterQuery = "SELECT " & lSelectFieldname & " FROM " & ltablename & " WHERE [" & lwhereFieldname & "] LIKE '%" & lFilterText & "'"
        ElseIf lCondition = "Does Not Start With" Then
            sFilterQuery = "SELECT " & lSelectFieldname & " FROM " & ltablename & " WHERE [" & lwhereFieldname & "] NOT LIKE '" & lFilterText & "%'"
        ElseIf lCondition = "Does Not End With" Then
            sFilterQuery = "SELECT " & lSelectFieldname & " FROM " & ltablename & " WHERE [" & lwhereFieldname & "] NOT LIKE '%" & lFilterText & "'"
        ElseIf lCondition = "Does Not Contain" Then
            sFilterQuery = "SELECT " & lSelectFieldname & " FROM " & ltablename & " WHERE [" & lwhereFieldname & "] NOT LIKE '%" & lFilterText & "%'"
        ElseIf (lCondition = "Is Null") Or (lCondition = "Is Not Null") Then
            sFilterQuery = "SELECT " & lSelectFieldname & " FROM " & ltablename & " WHERE [" & lwhereFieldname & "] " & lCondition
        Else
            ' Monthly usage reports take the field type from GroupByOptionsProvider; all other
            ' reports take it from the schema for the current report category and table.
            If AppPaths.GroupByOptionsProvider.IsMonthlyUsageReport("") Then
                scolumntype = AppPaths.GroupByOptionsProvider.GetFieldType(lwhereFieldname)
            Else
                scolumntype = AppPaths.DataTableSchemas.GetColumnDataType(AppPaths.AppPaths.ReportCategory, ltablename, lwhereFieldname)
            End If
            If Not scolumntype Is Nothing Then
                If scolumntype = "System.Object" Then
                    ' For text-like column types the operator is placed right after the bracketed
                    ' name with no spaces, and the value is quoted. Example: "=" gives
                    ' "[Title]='abc'".
                    sFilterQuery = "SELECT " & lSelectFieldname & " FROM " & ltablename & " WHERE [" & lwhereFieldname & "]" & lCondition & "'" & lFilterText & "'"
                End If
                If scolumntype = "System.String" Then
                    sFilterQuery = "SELECT " & lSelectFieldname & " FROM " & ltablename & " WHERE [" & lwhereFieldname & "]" & lCondition & "'" & lFilterText & "'"
                End If
                If scolumntype = "System.Int32" Or scolumntype = "System.Double" Then
                    ' Val reads only a leading number, so "12abc" gives 12 and "abc" gives 0.
                    ' Invariant culture keeps "." as the decimal point, so 2.5 is written as 2.5
                    ' whatever the machine locale is.
                    sFilterQuery = "SELECT " & lSelectFieldname & " FROM " & ltablename & " WHERE [" & lwhereFieldname & "]" & lCondition & Val(lFilterText).ToString(System.Globalization.CultureInfo.InvariantCulture)
                End If
                If scolumntype = "System.DateTime" Then
                    ' With bIsDate set, the exact timestamp is compared, written in invariant
                    ' yyyy-MM-ddTHH:mm:ss form.
                    If bIsDate Then
                        sFilterQuery = "SELECT " & lSelectFieldname & " FROM " & ltablename & " WHERE [" & lwhereFieldname & "]" & lCondition & "'" & CDate(lFilterText).ToString("yyyy-MM-dd'T'HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture) & "'"
                    ElseIf lCondition = "=" Then
                        ' Without bIsDate, "=" becomes a whole-day range between 12:00:00AM and
                        ' 11:59:59PM of that day, using strict > and < comparisons.
                        sFilterQuery = "SELECT " & lSelectFieldname & " FROM " & ltablename & " WHERE [" & lwhereFieldname & "] > '" & CDate(lFilterText & " 12:00:00AM").ToString("yyyy-MM-dd'T'HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture) & "' AND [" & lwhereFieldname & "] < '" & CDate(lFilterText & " 11:59:59PM").ToString("yyyy-MM-dd'T'HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture) & "'"
                    ElseIf lCondition = "<>" Then
                        ' "<>" is the inverse of that whole-day range: values before the day's
                        ' start or after its end.
                        sFilterQuery = "SELECT " & lSelectFieldname & " FROM " & ltablename & " WHERE [" & lwhereFieldname & "] < '" & CDate(lFilterText & " 12:00:00AM").ToString("yyyy-MM-dd'T'HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture) & "' OR [" & lwhereFieldname & "] > '" & CDate(lFilterText & " 11:59:59PM").ToString("yyyy-MM-dd'T'HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture) & "'"
                    Else
                        ' Any other operator compares against CDate of the text, which is midnight
                        ' when the text has no time. If CDate fails, the handler logs the error
                        ' and skips the assignment, so the function returns Nothing.
                        sFilterQuery = "SELECT " & lSelectFieldname & " FROM " & ltablename & " WHERE [" & lwhereFieldname & "]" & lCondition & "'" & CDate(lFilterText).ToString("yyyy-MM-dd'T'HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture) & "'"
                    End If
                End If
            End If
        End If
        ' The filter label is made visible on every call, even when the returned query is Nothing.
        MainForm2.lblFilter.Visible = True
        MakeFilterQuery2 = sFilterQuery
        Exit Function
ErrorHandler:
        ErrorLog.ActiveErrorLogWriter.WriteToLog("GridDisplayFunctions", "MakeFilterQuery()", Err.Number & vbTab & Err.Description)
        Resume Next
    End Function
#End Region

#Region "Button Enabling/Disabling when Filter is Cleared - ARKSP"
    ''' <summary>
    ''' This control enabling or Disabling toolbar button and filters
    ''' </summary>
    ''' <param name="bEnable"></param>
    ''' <remarks></remarks>
    Public Sub SetControlsEnabled(ByVal bEnable As Boolean)
        ' Every listed toolbar control takes the bEnable state.
        MainForm2.NextStepBtn.Enabled = bEnable
        MainForm2.ExportAll.Enabled = bEnable
        MainForm2.ExportToBtn.Enabled = bEnable
        MainForm2.lblFilter.Visible = bEnable
        MainForm2.Addbtn.Enabled = bEnable
        MainForm2.editbtn.Enabled = bEnable
        MainForm2.PreviousStepBtn.Enabled = bEnable
        MainForm2.FindButton.Enabled = bEnable
        MainForm2.FindNext.Enabled = bEnable
        MainForm2.PrintHTML.Enabled = bEnable
        MainForm2.PrintAll.Enabled = bEnable
        MainForm2.ClearFilter.Enabled = bEnable
        MainForm2.PrintGrid.Enabled = bEnable
        MainForm2.SendMailBtn.Enabled = bEnable
        MainForm2.PrintExcel.Enabled = bEnable
        MainForm2.UseInScope.Enabled = bEnable
        MainForm2.fieldCustomise.Enabled = bEnable
        ' These three are hidden whatever bEnable is. lblFilter therefore ends up hidden even when
        ' bEnable is True, because this later assignment replaces the earlier one.
        MainForm2.ErrorButton.Visible = False
        MainForm2.lblFilter.Visible = False
        MainForm2.UseInScope.Visible = False

    End Sub
#End Region

#Region "Get Report Category-ARKSP"
    ''' <summary>
    ''' Get Report Category
    ''' </summary>
    ''' <param name="ScopeID"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function NormalizeReportType(ByVal ScopeID As String) As String
        ' Maps a scope id in title case or upper case to its title-case report category. Example:
        ' "WEBAPPLICATION" gives "Web Application". Any other value, including an empty string and
        ' mixed case such as "site", gives "".
        Dim ReportCategory As String = ""

        If ScopeID <> "" Then
            Select Case ScopeID
                Case "Web Application", "WEBAPPLICATION"
                    ReportCategory = "Web Application"
                Case "Site", "SITE"
                    ReportCategory = "Site"
                Case "List", "LIST"
                    ReportCategory = "List"
                Case Else
                    ReportCategory = ""
            End Select

            Return ReportCategory
        Else
            Return ReportCategory
        End If
    End Function
#End Region

#Region "Get The Filed Name in the Grid-ARKSP"
    ''' <summary>
    ''' Get the fieldname to be displayed in the DataGridView
    ''' </summary>
    ''' <param name="blnisFilter"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetReportFields2(Optional ByVal blnisFilter As Boolean = False) As String
        ' Returns the saved "Field Name" from the first ReportCustomizeTable row for the current
        ' report heading and sets IsEditField to True. With no such row it returns "" when
        ' blnisFilter is set, or the schema's default field name otherwise, and sets IsEditField
        ' to False. If the connection or the query fails, the error is logged, IsEditField is left
        ' unchanged, and "" is returned.
        On Error Resume Next
        Dim dTemp As DataTable
        Dim Innercon As SqlConnection = New SqlConnection
        dTemp = Nothing
        Dim sfieldname As String = ""

        ' Clears any earlier error so that the Err.Number check after opening the connection sees
        ' only errors from that call.
        Err.Clear()
        Dim connobj As AppPaths.AppPaths.ConnectionInfo = AppPaths.AppPaths.GetConnectionInfo()
        Innercon = AppPaths.DatabaseHelper.OpenConnection(connobj.ConnectionString, False, "", "GetReportFields()")
        If Err.Number <> 0 Then
            ErrorLog.ActiveErrorLogWriter.WriteToLog("GridDisplayFunctions", "GetReportFields() - Open connection object", Err.Number & vbTab & Err.Description)
        ElseIf Not Innercon Is Nothing Then
            If Innercon.State = ConnectionState.Open Then
                Err.Clear()
                ' Doubling single quotes keeps a heading such as O'Neil's Report inside the SQL
                ' literal.
                dTemp = AppPaths.DatabaseHelper.GetDataTable("SELECT * FROM ReportCustomizeTable WHERE [Report Name]='" & Replace(AppPaths.AppPaths.HeadingName, "'", "''") & "'", Innercon, "GetReportFields()")
                If Err.Number <> 0 Then
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("GridDisplayFunctions", "GetReportFields() - Open Table object", Err.Number & vbTab & Err.Description)
                Else
                    If Not dTemp Is Nothing Then
                        If dTemp.Rows.Count > 0 Then
                            Dim dtrow As DataRow = dTemp.Rows(0)
                            sfieldname = dtrow("Field Name").ToString
                            AppPaths.AppPaths.IsEditField = True
                        Else
                            If blnisFilter Then
                                sfieldname = ""
                            Else
                                sfieldname = AppPaths.DataTableSchemas.GetFieldName(AppPaths.AppPaths.ReportCategory, AppPaths.AppPaths.HeadingName, False)
                            End If
                            AppPaths.AppPaths.IsEditField = False
                        End If
                    End If
                End If
            End If
        End If

        ' The table is disposed, and the connection is closed and disposed only if it is still
        ' open, whichever branch ran above.
        If Not dTemp Is Nothing Then
            dTemp.Dispose()
            dTemp = Nothing
        End If
        If Not Innercon Is Nothing Then
            If Innercon.State = ConnectionState.Open Then
                Innercon.Close()
                Innercon.Dispose()
                Innercon = Nothing
            End If
        End If

        Return sfieldname
    End Function
#End Region

#Region "Process Cancel - ARKSP"
    ''' <summary>
    ''' Records the cancel request and turns off further cancelling for this run; OnProcessStart
    ''' turns it back on when the next search starts.
    ''' </summary>
    Private Sub StatusUpdater_ProcessCancel(ByVal sender As Object, ByVal e As Pelvera.Office.Application.UI.ProcessCancelEventArgs) Handles StatusUpdater.ProcessCancel
        cancelrequested = True
        StatusUpdater.CanCancel = False
        e.Cancel = False
    End Sub
#End Region

#Region "Load grid for FindText handle process start - ARKSP"
    ''' <summary>
    ''' ProcessStartInfo carries the grid and ProcessName carries the search text. Cancelling is
    ''' enabled before the search so the per-row IsCancelRequested checks can take effect.
    ''' </summary>
    Public Sub OnProcessStart(ByVal sender As Object, ByVal e As Pelvera.Office.Application.UI.ProcessStartEventArgs) Handles StatusUpdater.ProcessStart
        StatusUpdater.CanCancel = True
        FindTextInGrid(CType(e.ProcessStartInfo, DataGridView), e.ProcessName)
    End Sub
#End Region

#Region "Cell Painting - ARKSP"
    ''' <summary>
    ''' Paints column iColumnIndex so that equal consecutive values look like one merged cell. It
    ''' fills the background (LightBlue for the current cell) and always draws the right border. A
    ''' bottom border is drawn only where a group ends, and the text only on a group's first row.
    ''' e.Handled keeps the default painting from drawing over this.
    ''' </summary>
    Public Sub PaintMergedCell(ByVal dgv As DataGridView, ByVal iColumnIndex As Integer, ByVal e As DataGridViewCellPaintingEventArgs)
        Try
            If e.ColumnIndex = iColumnIndex AndAlso e.RowIndex <> -1 Then
                Dim cellBackColor As Color = e.CellStyle.BackColor
                If dgv.CurrentCell.ColumnIndex = e.ColumnIndex AndAlso dgv.CurrentCell.RowIndex = e.RowIndex Then
                    cellBackColor = Color.LightBlue
                End If
                Using gridBrush As Brush = New SolidBrush(dgv.GridColor), backColorBrush As Brush = New SolidBrush(cellBackColor)
                    Using gridLinePen As Pen = New Pen(gridBrush)
                        e.Graphics.FillRectangle(backColorBrush, e.CellBounds)
                        Dim sCellValue As String = ""
                        Dim sNextValue As String = ""
                        Dim sPrevColOther As String = ""
                        Dim sPrevColCurrent As String = ""
                        Try
                            If Not IsDBNull(e.Value) Then
                                sCellValue = Trim(e.Value.ToString())
                            End If
                            ' The next row is read before any bounds check. On the last row this
                            ' throws, and the empty Catch skips the bottom-border decision for
                            ' that cell.
                            sNextValue = Trim(dgv.Rows(e.RowIndex + 1).Cells(iColumnIndex).Value.ToString())
                            ' A bottom line is drawn when the next row's value in this column
                            ' differs. If it is the same, a line is still drawn when the left-hand
                            ' column or the first column differs between the two rows. Example:
                            ' equal values "x","x" above left-hand values "A","B" still get a line
                            ' between them.
                            If e.RowIndex < dgv.Rows.Count - 1 AndAlso sNextValue <> sCellValue Then
                                If Not IsDBNull(sNextValue) OrElse Not IsDBNull(sCellValue) Then
                                    e.Graphics.DrawLine(gridLinePen, e.CellBounds.Left, e.CellBounds.Bottom - 1, e.CellBounds.Right - 1, e.CellBounds.Bottom - 1)
                                End If
                            ElseIf e.ColumnIndex - 1 >= 0 AndAlso e.RowIndex + 1 <= dgv.Rows.Count - 1 Then
                                If dgv.Rows(e.RowIndex + 1) IsNot Nothing AndAlso dgv.Rows(e.RowIndex + 1).Cells(iColumnIndex - 1) IsNot Nothing AndAlso Not IsDBNull(dgv.Rows(e.RowIndex + 1).Cells(iColumnIndex - 1).Value) Then
                                    sPrevColOther = Trim(dgv.Rows(e.RowIndex + 1).Cells(iColumnIndex - 1).Value.ToString())
                                End If
                                If dgv.Rows(e.RowIndex).Cells(iColumnIndex - 1) IsNot Nothing AndAlso Not IsDBNull(dgv.Rows(e.RowIndex).Cells(iColumnIndex - 1).Value) Then
                                    sPrevColCurrent = Trim(dgv.Rows(e.RowIndex).Cells(iColumnIndex - 1).Value.ToString())
                                End If
                                If sPrevColOther <> sPrevColCurrent Then
                                    If Not (IsDBNull(sPrevColOther) And IsDBNull(sPrevColCurrent)) Then
                                        e.Graphics.DrawLine(gridLinePen, e.CellBounds.Left, e.CellBounds.Bottom - 1, e.CellBounds.Right - 1, e.CellBounds.Bottom - 1)
                                    End If
                                ElseIf Not (IsDBNull(dgv.Rows(e.RowIndex + 1).Cells(0).Value) And IsDBNull(dgv.Rows(e.RowIndex).Cells(0).Value)) AndAlso dgv.Rows(e.RowIndex + 1).Cells(0).Value.ToString() <> dgv.Rows(e.RowIndex).Cells(0).Value.ToString() Then
                                    e.Graphics.DrawLine(gridLinePen, e.CellBounds.Left, e.CellBounds.Bottom - 1, e.CellBounds.Right - 1, e.CellBounds.Bottom - 1)
                                End If
                            End If
                        Catch ex As Exception
                        End Try
                        sPrevColOther = ""
                        sPrevColCurrent = ""
                        ' The right-hand grid line is drawn for every cell in this column.
                        e.Graphics.DrawLine(gridLinePen, e.CellBounds.Right - 1, e.CellBounds.Top, e.CellBounds.Right - 1, e.CellBounds.Bottom)
                        Try
                            If Not IsDBNull(e.Value) Then
                                Dim sAboveValue As String = ""
                                Dim sThisValue As String = ""
                                ' The value above is read only when a row above exists; otherwise
                                ' it stays "" for the comparison below.
                                If e.RowIndex - 1 >= 0 AndAlso e.RowIndex - 1 < dgv.Rows.Count - 1 AndAlso dgv.Rows(e.RowIndex - 1) IsNot Nothing AndAlso dgv.Rows(e.RowIndex - 1).Cells(iColumnIndex) IsNot Nothing AndAlso Not IsDBNull(dgv.Rows(e.RowIndex - 1).Cells(iColumnIndex).Value) Then
                                    sAboveValue = Trim(dgv.Rows(e.RowIndex - 1).Cells(iColumnIndex).Value.ToString())
                                End If
                                sThisValue = Trim(e.Value.ToString())
                                ' When the value equals the one above, the text is drawn only if
                                ' the left-hand column or the first column changed from the row
                                ' above, which marks the start of a new group. Otherwise the cell
                                ' is left blank so it looks merged with the row above.
                                If e.RowIndex >= 0 AndAlso sAboveValue = sThisValue Then
                                    If e.ColumnIndex - 1 >= 0 Then
                                        sPrevColOther = ""
                                        sPrevColCurrent = ""
                                        If e.RowIndex <= dgv.Rows.Count - 1 AndAlso dgv.Rows(e.RowIndex - 1) IsNot Nothing AndAlso dgv.Rows(e.RowIndex - 1).Cells(iColumnIndex - 1) IsNot Nothing AndAlso Not IsDBNull(dgv.Rows(e.RowIndex - 1).Cells(iColumnIndex - 1).Value) Then
                                            sPrevColOther = Trim(dgv.Rows(e.RowIndex - 1).Cells(iColumnIndex - 1).Value.ToString())
                                        End If
                                        If dgv.Rows(e.RowIndex).Cells(iColumnIndex - 1) IsNot Nothing AndAlso Not IsDBNull(dgv.Rows(e.RowIndex).Cells(iColumnIndex - 1).Value) Then
                                            sPrevColCurrent = Trim(dgv.Rows(e.RowIndex).Cells(iColumnIndex - 1).Value.ToString())
                                        End If
                                        If Not IsDBNull(sPrevColOther) OrElse Not IsDBNull(sPrevColCurrent) Then
                                            If sPrevColOther <> sPrevColCurrent Then
                                                e.Graphics.DrawString(CStr(e.Value), e.CellStyle.Font, Brushes.Black, e.CellBounds.X + 2, e.CellBounds.Y + 5, StringFormat.GenericDefault)
                                            ElseIf Not (IsDBNull(dgv.Rows(e.RowIndex - 1).Cells(0).Value) And IsDBNull(dgv.Rows(e.RowIndex).Cells(0).Value)) AndAlso dgv.Rows(e.RowIndex - 1).Cells(0).Value.ToString() <> dgv.Rows(e.RowIndex).Cells(0).Value.ToString() Then
                                                e.Graphics.DrawString(CStr(e.Value), e.CellStyle.Font, Brushes.Black, e.CellBounds.X + 2, e.CellBounds.Y + 5, StringFormat.GenericDefault)
                                            End If
                                        End If
                                    End If
                                ElseIf Not IsDBNull(sAboveValue) OrElse Not IsDBNull(sThisValue) Then
                                    ' A value that differs from the one above always gets its text
                                    ' drawn.
                                    e.Graphics.DrawString(CStr(e.Value), e.CellStyle.Font, Brushes.Black, e.CellBounds.X + 2, e.CellBounds.Y + 5, StringFormat.GenericDefault)
                                End If
                            End If
                        Catch ex As Exception
                        End Try
                        e.Handled = True
                    End Using
                End Using
            End If
            ' When the cell being painted is the current cell and its value is not DBNull, its
            ' text is drawn again, so the focused cell shows its value even when it repeats the
            ' row above.
            If dgv.CurrentCell.ColumnIndex = e.ColumnIndex AndAlso dgv.CurrentCell.RowIndex = e.RowIndex AndAlso Not IsDBNull(dgv.CurrentCell.Value) Then
                e.Graphics.DrawString(CStr(dgv.CurrentCell.Value), e.CellStyle.Font, Brushes.Black, e.CellBounds.X + 2, e.CellBounds.Y + 5, StringFormat.GenericDefault)
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Paints column iColumnIndex with merged-looking cells, checking every column to its left
    ''' rather than only the nearest one. DBNull cells are left to the default painting. On Error
    ''' Resume Next means a failed step is skipped and painting goes on.
    ''' </summary>
    Public Sub PaintGridCell(ByVal dgv As DataGridView, ByVal iColumnIndex As Integer, ByVal e As DataGridViewCellPaintingEventArgs)
        On Error Resume Next
        If e.ColumnIndex = iColumnIndex AndAlso e.RowIndex <> -1 Then
            If Not IsDBNull(e.Value) Then
                Dim cellBackColor As Color = e.CellStyle.BackColor
                If dgv.CurrentCell.ColumnIndex = e.ColumnIndex AndAlso dgv.CurrentCell.RowIndex = e.RowIndex Then
                    cellBackColor = Color.LightBlue
                End If
                Using gridBrush As Brush = New SolidBrush(dgv.GridColor), backColorBrush As Brush = New SolidBrush(cellBackColor)
                    Using gridLinePen As Pen = New Pen(gridBrush)
                        e.Graphics.FillRectangle(backColorBrush, e.CellBounds)
                        ' The condition includes e.RowIndex < Rows.Count - 1, so the last row
                        ' never gets a bottom line from this check.
                        If e.RowIndex < dgv.Rows.Count - 1 AndAlso dgv.Rows(e.RowIndex + 1).Cells(iColumnIndex).Value.ToString() <> e.Value.ToString() Then
                            e.Graphics.DrawLine(gridLinePen, e.CellBounds.Left, e.CellBounds.Bottom - 1, e.CellBounds.Right - 1, e.CellBounds.Bottom - 1)
                        End If
                        If e.ColumnIndex > 0 Then
                            ' Columns to the left are scanned from the nearest one back to column
                            ' 0. The first column whose value differs between this row and the
                            ' next row draws the bottom line and ends the scan.
                            For iPrevColumn As Integer = iColumnIndex - 1 To 0 Step -1
                                If e.RowIndex < dgv.Rows.Count - 1 AndAlso e.ColumnIndex > 0 AndAlso dgv.Rows(e.RowIndex + 1).Cells(iPrevColumn).Value.ToString() <> dgv.Rows(e.RowIndex).Cells(iPrevColumn).Value.ToString() Then
                                    e.Graphics.DrawLine(gridLinePen, e.CellBounds.Left, e.CellBounds.Bottom - 1, e.CellBounds.Right - 1, e.CellBounds.Bottom - 1)
                                    Exit For
                                End If
                            Next
                        End If
                        e.Graphics.DrawLine(gridLinePen, e.CellBounds.Right - 1, e.CellBounds.Top, e.CellBounds.Right - 1, e.CellBounds.Bottom)
                        If e.Value IsNot Nothing Then
                            ' Text is drawn on row 0 and wherever the value differs from the row
                            ' above; the empty Then branch leaves repeated values blank.
                            If e.RowIndex > 0 AndAlso dgv.Rows(e.RowIndex - 1).Cells(iColumnIndex).Value.ToString() = e.Value.ToString() Then
                            Else
                                e.Graphics.DrawString(CStr(e.Value), e.CellStyle.Font, Brushes.Black, e.CellBounds.X + 2, e.CellBounds.Y + 5, StringFormat.GenericDefault)
                            End If
                            If e.ColumnIndex > 0 AndAlso e.RowIndex <= dgv.Rows.Count - 1 Then
                                ' A repeated value is still drawn when any column to its left
                                ' differs from the row above. Equal columns are skipped with
                                ' Continue For, and the first differing one draws the text and
                                ' ends the loop.
                                For iPrevCol As Integer = iColumnIndex - 1 To 0 Step -1
                                    If e.RowIndex > 0 AndAlso dgv.Rows(e.RowIndex - 1).Cells(iPrevCol).Value.ToString() = dgv.Rows(e.RowIndex).Cells(iPrevCol).Value.ToString() Then
                                        Continue For
                                    End If
                                    e.Graphics.DrawString(CStr(e.Value), e.CellStyle.Font, Brushes.Black, e.CellBounds.X + 2, e.CellBounds.Y + 5, StringFormat.GenericDefault)
                                    Exit For
                                Next
                            End If
                        End If
                        e.Handled = True
                    End Using
                End Using
                ' The current cell's value is drawn again after the background fill, so it stays
                ' readable when it repeats the row above.
                If dgv.CurrentCell.ColumnIndex = e.ColumnIndex AndAlso dgv.CurrentCell.RowIndex = e.RowIndex Then
                    If Not IsDBNull(dgv.CurrentCell.Value) Then
                        e.Graphics.DrawString(CStr(dgv.CurrentCell.Value), e.CellStyle.Font, Brushes.Black, e.CellBounds.X + 2, e.CellBounds.Y + 5, StringFormat.GenericDefault)
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Works like the text logic of PaintMergedCell: it fills the background and draws the text
    ''' only on a group's first row, but draws no grid lines. Each time it draws text for a group's
    ''' first row, it also marks the grid's current cell as selected. Any error is swallowed, so
    ''' painting continues.
    ''' </summary>
    Public Sub PaintSelectionCell(ByVal dgv As DataGridView, ByVal iColumnIndex As Integer, ByVal e As DataGridViewCellPaintingEventArgs)
        Try
            If e.ColumnIndex = iColumnIndex AndAlso e.RowIndex <> -1 Then
                Dim cellBackColor As Color = e.CellStyle.BackColor
                If dgv.CurrentCell.ColumnIndex = e.ColumnIndex AndAlso dgv.CurrentCell.RowIndex = e.RowIndex Then
                    cellBackColor = Color.LightBlue
                End If
                Using gridBrush As Brush = New SolidBrush(dgv.GridColor), backColorBrush As Brush = New SolidBrush(cellBackColor)
                    Using gridLinePen As Pen = New Pen(gridBrush)
                        e.Graphics.FillRectangle(backColorBrush, e.CellBounds)
                        Dim sPrevColOther As String = ""
                        Dim sPrevColCurrent As String = ""
                        Try
                            If Not IsDBNull(e.Value) Then
                                Dim sAboveValue As String = ""
                                Dim sThisValue As String = ""
                                If e.RowIndex - 1 >= 0 AndAlso e.RowIndex - 1 < dgv.Rows.Count - 1 AndAlso dgv.Rows(e.RowIndex - 1) IsNot Nothing AndAlso dgv.Rows(e.RowIndex - 1).Cells(iColumnIndex) IsNot Nothing AndAlso Not IsDBNull(dgv.Rows(e.RowIndex - 1).Cells(iColumnIndex).Value) Then
                                    sAboveValue = Trim(dgv.Rows(e.RowIndex - 1).Cells(iColumnIndex).Value.ToString())
                                End If
                                sThisValue = Trim(e.Value.ToString())
                                If e.RowIndex >= 0 AndAlso sAboveValue = sThisValue Then
                                    If e.ColumnIndex - 1 >= 0 Then
                                        sPrevColOther = ""
                                        sPrevColCurrent = ""
                                        If e.RowIndex <= dgv.Rows.Count - 1 AndAlso dgv.Rows(e.RowIndex - 1) IsNot Nothing AndAlso dgv.Rows(e.RowIndex - 1).Cells(iColumnIndex - 1) IsNot Nothing AndAlso Not IsDBNull(dgv.Rows(e.RowIndex - 1).Cells(iColumnIndex - 1).Value) Then
                                            sPrevColOther = Trim(dgv.Rows(e.RowIndex - 1).Cells(iColumnIndex - 1).Value.ToString())
                                        End If
                                        If dgv.Rows(e.RowIndex).Cells(iColumnIndex - 1) IsNot Nothing AndAlso Not IsDBNull(dgv.Rows(e.RowIndex).Cells(iColumnIndex - 1).Value) Then
                                            sPrevColCurrent = Trim(dgv.Rows(e.RowIndex).Cells(iColumnIndex - 1).Value.ToString())
                                        End If
                                        If Not IsDBNull(sPrevColOther) OrElse Not IsDBNull(sPrevColCurrent) Then
                                            If sPrevColOther <> sPrevColCurrent Then
                                                e.Graphics.DrawString(CStr(e.Value), e.CellStyle.Font, Brushes.Black, e.CellBounds.X + 2, e.CellBounds.Y + 5, StringFormat.GenericDefault)
                                            ElseIf Not (IsDBNull(dgv.Rows(e.RowIndex - 1).Cells(0).Value) And IsDBNull(dgv.Rows(e.RowIndex).Cells(0).Value)) AndAlso dgv.Rows(e.RowIndex - 1).Cells(0).Value.ToString() <> dgv.Rows(e.RowIndex).Cells(0).Value.ToString() Then
                                                e.Graphics.DrawString(CStr(e.Value), e.CellStyle.Font, Brushes.Black, e.CellBounds.X + 2, e.CellBounds.Y + 5, StringFormat.GenericDefault)
                                                ' The grid's current cell is marked selected
                                                ' whenever a group's first-row text is drawn,
                                                ' whichever cell is being painted.
                                                dgv.CurrentCell.Selected = True
                                            End If
                                        End If
                                    End If
                                ElseIf Not IsDBNull(sAboveValue) OrElse Not IsDBNull(sThisValue) Then
                                    e.Graphics.DrawString(CStr(e.Value), e.CellStyle.Font, Brushes.Black, e.CellBounds.X + 2, e.CellBounds.Y + 5, StringFormat.GenericDefault)
                                    dgv.CurrentCell.Selected = True
                                End If
                            End If
                        Catch ex As Exception
                        End Try
                        e.Handled = True
                    End Using
                End Using
            End If
        Catch ex As Exception
        End Try
    End Sub
#End Region

End Module
