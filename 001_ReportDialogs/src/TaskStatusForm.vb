' Shows a dialog that lists task runs from the last N days in a grid with task name, start, end,
' elapsed time, status and log file. Load, Go, Enter and Refresh all call
' LoadSelectedDaysTaskDetails. It turns the days text into a cutoff date with GetStartingTime,
' merges every per-task history XML through ReadTaskHistoryEntriesFromXmlFiles, keeps rows whose
' start time is on or after the cutoff, and skips repeats with IsAlreadyExistingRecord. Remove and
' Remove All delete history through a database helper and the log file through TaskRunState, then
' refresh the buttons and the record label. The grid is the shared state: duplicate checks,
' removal and the activity viewer all read its cells by index or by column name.
Imports Pelvera.Office.Application.Logging

Public Class TaskStatusForm
    ''' <summary>
    ''' Module name passed as the first argument to every error-log write in this form.
    ''' </summary>
    Private asmPRTaskStatus As String = "PRTaskStatus"

    ''' <summary>
    ''' Validates the days text before loading. IsNumeric("") is False, so an empty box takes the
    ''' outer Else branch. "-1" passes IsNumeric but fails Val &gt;= 0. Both cases show the same
    ''' warning and reselect the text.
    ''' </summary>
    Private Sub GoButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GoButton.Click
        ' The wait cursor stays until the end of the handler, because the load below reads files
        ' and fills the grid on the UI thread.
        Me.Cursor = Cursors.WaitCursor

        If IsNumeric(Me.DaysTextBox.Text) Then
            ' Trim guards against text that is only spaces. Val gives the number used for the sign
            ' check; the loader itself parses the text again with CDbl.
            If (Trim(Me.DaysTextBox.Text) <> "") And Val(Me.DaysTextBox.Text) >= 0 Then
                LoadSelectedDaysTaskDetails(Me.DaysTextBox.Text)
            Else
                MsgBox("Enter a valid data in 'days' text box.", MsgBoxStyle.Exclamation, AppGlobals.AppInfo.ApplicationName)
                ' Selecting all of the text lets the user type over the bad value straight away.
                Me.DaysTextBox.Select(0, Len(Me.DaysTextBox.Text))
                Me.DaysTextBox.Focus()
            End If
        Else
            MsgBox("Enter a valid data in 'days' text box.", MsgBoxStyle.Exclamation, AppGlobals.AppInfo.ApplicationName)
            Me.DaysTextBox.Select(0, Len(Me.DaysTextBox.Text))
            Me.DaysTextBox.Focus()
        End If

        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Merges every history file into one table. Each file gets a fresh DataSet whose TaskHistory
    ''' table has the schema applied before ReadXml, so columns follow that schema instead of being
    ''' inferred from the XML. Rows are loaded into dtTempTable with OverwriteChanges; if the schema
    ''' defines a primary key, a later row with the same key replaces an earlier one. Any exception
    ''' is logged and the rows merged so far are returned. A missing root folder therefore yields an
    ''' empty table that still has the schema.
    ''' </summary>
    Private Function ReadTaskHistoryEntriesFromXmlFiles() As DataTable

        Dim ds As New DataSet
        Dim dtTempTable As New DataTable("TaskHistory")
        ' Placeholder only; each matching file replaces it with its own table.
        Dim dTempTable As New DataTable("TaskHistory")
        Try
            ' BUG ID-0006181
            AppPaths.DataTableSchemas.GetTaskHistoryStructure(dtTempTable)

            ' Read the task history entries from the task settings folders
            Dim strSpecificAppDir As String = System.IO.Path.Combine(AppPaths.AppPaths.CommonAppDir, "ARKSPSettings\TaskHistory")
            ' Only folders exactly two levels below the TaskHistory root are searched.
            ' TaskHistory\A\B\TaskHistory.xml is read, but a file placed directly in TaskHistory
            ' or in TaskHistory\A is not.
            Dim directories() As String = System.IO.Directory.GetDirectories(strSpecificAppDir)
            For Each d As String In directories
                If System.IO.Directory.Exists(d) Then
                    Dim mydirectories() As String = System.IO.Directory.GetDirectories(d)

                    For Each myDir As String In mydirectories
                        Dim files() As String = System.IO.Directory.GetFiles(myDir)
                        For Each filename As String In files

                            If System.IO.File.Exists(filename) Then
                                ' Matches on the name without extension, so any file named
                                ' TaskHistory in a searched folder is passed to ReadXml.
                                If System.IO.Path.GetFileNameWithoutExtension(filename) = "TaskHistory" Then
                                    ds = New DataSet

                                    dTempTable = New DataTable("TaskHistory")

                                    ds.Tables.Add(dTempTable)

                                    ' The schema goes onto the table after it joins the DataSet
                                    ' and before ReadXml, so ReadXml fills the existing columns.
                                    AppPaths.DataTableSchemas.GetTaskHistoryStructure(dTempTable)

                                    ' A malformed file throws here and jumps to the outer Catch,
                                    ' which stops the walk; files not yet visited are then left
                                    ' out of the result.
                                    ds.ReadXml(filename)
                                    If ds IsNot Nothing Then
                                        dTempTable = ds.Tables("TaskHistory")
                                        Dim dtTableReader As DataTableReader

                                        If dTempTable IsNot Nothing Then
                                            dtTableReader = dTempTable.CreateDataReader
                                            ' The reader streams this file's rows into the merged
                                            ' table; AcceptChanges then marks them Unchanged so
                                            ' every merged row has the same row state.
                                            dtTempTable.Load(dtTableReader, LoadOption.OverwriteChanges)
                                            dtTempTable.AcceptChanges()
                                            dtTableReader.Close()
                                            dtTableReader = Nothing
                                            dTempTable = Nothing
                                        Else
                                            ErrorLog.ActiveErrorLogWriter.WriteToLog(asmPRTaskStatus, "ReadTaskHistoryEntriesFromXmlFiles()", "dTempTable is nothing")
                                        End If
                                        ds = Nothing
                                    Else
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog(asmPRTaskStatus, "ReadTaskHistoryEntriesFromXmlFiles()", "ds is nothing")
                                    End If
                                End If
                            End If
                        Next
                        ' files variable set to nothing for every loop
                        files = Nothing

                    Next

                End If
            Next

        Catch ex As Exception
            ' Logged under a "set column size" label even though the failure comes from the
            ' directory walk or an XML read.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(asmPRTaskStatus, "ReadTaskHistoryEntriesFromXmlFiles()-set column size", ex.Message)
        Finally

            If ds IsNot Nothing Then
                ds = Nothing
            End If

            If dTempTable IsNot Nothing Then
                dTempTable = Nothing
            End If


        End Try
        ' Returned even after an exception, so callers always get a table, though it may be
        ' partial or empty.
        Return dtTempTable
    End Function

    ''' <summary>
    ''' Same display logic as LoadSelectedDaysTaskDetails, except that it reads a single
    ''' TaskHistory.xml directly under the settings folder instead of merging the per-task files.
    ''' </summary>
    Private Sub LoadTaskHistoryDetails(ByVal NDaysText As String)
        ' The grid is cleared first, so any early exit below leaves it empty rather than showing
        ' stale rows.
        Me.TaskStatusGrid.Rows.Clear()
        Dim ds As New DataSet
        Dim dtTempTable As New DataTable("TaskHistory")
        Dim ElapsedTime As String
        Dim Start As DateTime
        Dim nEndDays As Double
        Dim Ending As DateTime
        Dim chkEndTime As String = ""
        Dim chkTaskName As String
        Dim chkStartTime As String = ""
        chkTaskName = ""
        ElapsedTime = ""
        Dim StartingDate As String = ""

        Try
            ' CDbl throws on text such as "abc"; the user is warned and the method returns with
            ' the grid already cleared.
            nEndDays = CDbl(NDaysText)
        Catch ex As Exception
            MsgBox("Enter a valid data in 'days' text box.", MsgBoxStyle.Exclamation, AppGlobals.AppInfo.ApplicationName)
            Exit Sub
        End Try

        'get the starting date
        Try
            ' A positive day count moves the cutoff back from today's midnight; zero or less keeps
            ' only today's runs. For example, 7 on any day gives midnight seven days earlier, and
            ' 2.5 gives noon three days earlier.
            If nEndDays > 0 Then
                StartingDate = GetStartingTime(nEndDays).ToString
            Else
                StartingDate = Now.Date.ToString
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(asmPRTaskStatus, "LoadTaskHistoryDetails()-get starting date", ex.Message)
            Exit Sub
        End Try

        Try

            ds.Tables.Add(dtTempTable)
            ' If the file is missing, nothing is loaded and the block after the Try disables the
            ' buttons and shows "0 record(s)".
            If IO.File.Exists(String.Concat(AppPaths.AppPaths.CommonAppDir, "\ARKSPSettings\TaskHistory.xml")) Then
                ' Bug ID-0006181
                AppPaths.DataTableSchemas.GetTaskHistoryStructure(dtTempTable)

                ds.ReadXml(String.Concat(AppPaths.AppPaths.CommonAppDir, "\ARKSPSettings\TaskHistory.xml"))
                dtTempTable = ds.Tables("TaskHistory")

                If dtTempTable IsNot Nothing Then
                    If dtTempTable.Rows.Count >= 1 Then
                        Try
                            Dim dr As DataRow
                            ' The cutoff is turned back into a string and wrapped in quotes inside
                            ' the filter expression. Matching therefore relies on the date text
                            ' produced under the current culture being parsed by the DataTable
                            ' expression engine.
                            For Each dr In dtTempTable.Select("[Start Time] >='" & CDate(StartingDate) & "'")
                                ' Bug ID - 0007181
                                If dr("End Time") = AppLauncher.AppServices.Forms.TaskRunState.EvalEndDate Then
                                    ' An End Time equal to TaskRunState.EvalEndDate is treated as
                                    ' having no end, so the end and elapsed cells stay blank for
                                    ' that row.
                                    chkEndTime = ""
                                Else
                                    If Not IsDBNull(dr("End Time")) Then
                                        chkEndTime = dr("End Time").ToString
                                    End If
                                End If

                                ' DBNull fields leave the chk variables at "" because they are
                                ' reset at the bottom of each pass.
                                If Not IsDBNull(dr("Start Time")) Then
                                    chkStartTime = dr("Start Time").ToString
                                End If

                                If Not IsDBNull(dr("Task Name")) Then
                                    chkTaskName = dr("Task Name").ToString
                                End If
                                ' Records the current row's task name globally so that error-log
                                ' entries written elsewhere can name the task being processed.
                                AppGlobals.AppInfo.LogErrorTaskName = chkTaskName
                                ' Bug ID - 0006117
                                If Not IsAlreadyExistingRecord(chkTaskName, chkStartTime, chkEndTime) Then
                                    ' BUG ID- 0000320-1
                                    Me.TaskStatusGrid.RowCount = Me.TaskStatusGrid.RowCount + 1


                                    ' Bug ID - 0006660
                                    If chkTaskName <> "" Then
                                        ' Columns 0 to 3 are written by index (name, start, end,
                                        ' elapsed), while the log path and status are written by
                                        ' column name. Blank values are not written, so those
                                        ' cells stay Nothing, which IsAlreadyExistingRecord reads
                                        ' as "".
                                        Me.TaskStatusGrid(0, Me.TaskStatusGrid.RowCount - 1).Value = chkTaskName
                                    End If

                                    If chkStartTime <> "" Then
                                        Me.TaskStatusGrid(1, Me.TaskStatusGrid.RowCount - 1).Value = chkStartTime
                                    End If

                                    If chkEndTime <> "" Then
                                        Me.TaskStatusGrid(2, Me.TaskStatusGrid.RowCount - 1).Value = chkEndTime
                                    End If

                                    If Not IsDBNull(dr("Log File Path")) Then
                                        Me.TaskStatusGrid("LogFile", Me.TaskStatusGrid.RowCount - 1).Value = dr("Log File Path")
                                    End If

                                    Try
                                        If chkStartTime <> "" And chkEndTime <> "" Then
                                            ' Elapsed time is the TimeSpan text of end minus
                                            ' start. Start 10:00:00 and end 11:30:15 gives
                                            ' "01:30:15", and a span over a day shows as
                                            ' "1.02:00:00".
                                            Ending = CDate(chkEndTime)
                                            Start = CDate(chkStartTime)
                                            ElapsedTime = Ending.Subtract(Start).ToString
                                        Else
                                            ElapsedTime = ""
                                        End If
                                    Catch ex As Exception
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog(asmPRTaskStatus, "LoadTaskHistoryDetails()", ex.Message)
                                    End Try

                                    If ElapsedTime <> "" Then
                                        Me.TaskStatusGrid(3, Me.TaskStatusGrid.RowCount - 1).Value = ElapsedTime
                                    End If
                                End If

                                If Not IsDBNull(dr("Task Status")) Then
                                    If dr("Task Status") <> "Running" Then
                                        Me.TaskStatusGrid("StatusColumn", Me.TaskStatusGrid.RowCount - 1).Value = dr("Task Status")
                                    Else
                                        ' A row still marked "Running" keeps that status only
                                        ' while TaskRunState.IsProcessRunningNow(False) reports a
                                        ' live run.
                                        If AppLauncher.AppServices.Forms.TaskRunState.IsProcessRunningNow(False) Then
                                            Me.TaskStatusGrid("StatusColumn", Me.TaskStatusGrid.RowCount - 1).Value = dr("Task Status")
                                        Else
                                            If AppLauncher.AppServices.Forms.TaskRunState.IsProcessRunningNow(False) Then
                                                Me.TaskStatusGrid("StatusColumn", Me.TaskStatusGrid.RowCount - 1).Value = dr("Task Status")
                                            Else
                                                Me.TaskStatusGrid("StatusColumn", Me.TaskStatusGrid.RowCount - 1).Value = "Terminated abnormally."
                                                ' Otherwise the grid shows "Terminated abnormally.",
                                                ' and that status is passed to
                                                ' UpdateTaskStatusConditionally with the grid's
                                                ' start and end cells so the stored history can be
                                                ' updated.
                                                AppLauncher.AppServices.Forms.TaskRunState.UpdateTaskStatusConditionally("Terminated abnormally.", Me.TaskStatusGrid(1, Me.TaskStatusGrid.RowCount - 1).Value, Me.TaskStatusGrid(2, Me.TaskStatusGrid.RowCount - 1).Value)
                                            End If
                                        End If
                                    End If
                                Else

                                    ' A missing status is displayed as terminated, but only the
                                    ' grid changes; no update call is made.
                                    Me.TaskStatusGrid("StatusColumn", Me.TaskStatusGrid.RowCount - 1).Value = "Terminated abnormally."
                                End If

                                ' Resetting here keeps one row's values from carrying into the
                                ' next row when its fields are DBNull.
                                chkTaskName = ""
                                chkStartTime = ""
                                chkEndTime = ""
                            Next
                        Catch ex As Exception
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(asmPRTaskStatus, "LoadTaskHistoryDetails()", ex.Message)
                        End Try
                        ' Sorted by task name, descending. The form's Load handler re-sorts by the
                        ' start column afterwards.
                        Me.TaskStatusGrid.Sort(Me.TaskStatusGrid.Columns(0), System.ComponentModel.ListSortDirection.Descending)
                    End If
                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(asmPRTaskStatus, "LoadTaskHistoryDetails()", ex.Message)
        Finally

            dtTempTable = Nothing

            ds = Nothing
        End Try
        ' bug-0006292  selecting the first row in the Task Status grid
        ' Bug ID - 0006121
        If TaskStatusGrid.Rows.Count > 0 Then
            ' Pre-selecting the first row gives View Log, Remove and the double-click viewer a
            ' target without an extra click.
            TaskStatusGrid.Rows(0).Selected = True
        End If
        ' Bug ID - 0006118
        Try


            If Me.TaskStatusGrid.RowCount > 0 Then

                ' Columns 0 to 3 size to their contents and column 4 fills the remaining width.
                ' The three action buttons are enabled only when there are rows to act on.
                Me.TaskStatusGrid.Columns(0).AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
                Me.TaskStatusGrid.Columns(1).AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
                Me.TaskStatusGrid.Columns(2).AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
                Me.TaskStatusGrid.Columns(3).AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
                Me.TaskStatusGrid.Columns(4).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
                Me.RemoveButton.Enabled = True
                Me.RemoveAllButton.Enabled = True
                Me.ViewLogButton.Enabled = True
            Else
                Me.RemoveButton.Enabled = False
                Me.RemoveAllButton.Enabled = False
                Me.ViewLogButton.Enabled = False
            End If

            Me.TaskStatusGrid.SelectionMode = DataGridViewSelectionMode.FullRowSelect
            Me.TaskStatusGrid.AllowUserToResizeRows = False

            ' The count shown is the grid's final row count, after duplicates have been skipped.
            Me.RecordsLabel.Text = CStr(Me.TaskStatusGrid.Rows.Count) & " record(s)"

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(asmPRTaskStatus, "LoadTaskHistoryDetails()-set column size", ex.Message)
        End Try


    End Sub

    ''' <summary>
    ''' The loader used by Load, Go, the Enter key and Refresh. It parses the days, computes the
    ''' cutoff, copies the merged history from all task folders into a table with the schema, then
    ''' filters, de-duplicates and fills the grid, sorts it, and updates the buttons and the record
    ''' label. Log entries from here reuse the "LoadTaskHistoryDetails()" labels.
    ''' </summary>
    Private Sub LoadSelectedDaysTaskDetails(ByVal NDaysText As String)
        ' Cleared up front, so a parse failure or an empty history leaves an empty grid.
        Me.TaskStatusGrid.Rows.Clear()
        Dim ds As New DataSet
        Dim dtTempTable As New DataTable("TaskHistory")
        Dim ElapsedTime As String
        Dim Start As DateTime
        Dim nEndDays As Double
        Dim Ending As DateTime
        Dim chkEndTime As String = ""
        Dim chkTaskName As String
        Dim chkStartTime As String = ""
        chkTaskName = ""
        ElapsedTime = ""
        Dim StartingDate As String = ""

        Try
            ' Refresh passes the text without the Go button's checks, so this CDbl is its only
            ' validation. "abc" shows the warning, while "-3" parses and falls into the today-only
            ' branch below.
            nEndDays = CDbl(NDaysText)
        Catch ex As Exception
            MsgBox("Enter a valid data in 'days' text box.", MsgBoxStyle.Exclamation, AppGlobals.AppInfo.ApplicationName)
            Exit Sub
        End Try

        'get the starting date
        Try
            ' N greater than 0 gives today's midnight minus N days; otherwise the cutoff is
            ' today's midnight.
            If nEndDays > 0 Then
                StartingDate = GetStartingTime(nEndDays).ToString
            Else
                StartingDate = Now.Date.ToString
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(asmPRTaskStatus, "LoadTaskHistoryDetails()-get starting date", ex.Message)
            Exit Sub
        End Try

        Try
            ' BUG ID: 0006181
            Dim dtHistoryTable As New DataTable("TaskHistory")
            AppPaths.DataTableSchemas.GetTaskHistoryStructure(dtHistoryTable)

            ' The returned table already carries the schema, because the reader applies it before
            ' merging.
            dtHistoryTable = ReadTaskHistoryEntriesFromXmlFiles()

            If dtHistoryTable IsNot Nothing Then
                ' Bug ID - 0006181
                AppPaths.DataTableSchemas.GetTaskHistoryStructure(dtTempTable)
                Dim dtTableReader As DataTableReader
                dtTableReader = dtHistoryTable.CreateDataReader
                dtTempTable.Load(dtTableReader, LoadOption.OverwriteChanges)
                dtTempTable.AcceptChanges()
                dtTableReader.Close()
                dtTableReader = Nothing
                dtHistoryTable = Nothing
            End If

        Catch ex As Exception
            ' Adds the last task name recorded globally to help trace which entry was being
            ' handled.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(asmPRTaskStatus, "LoadTaskHistoryDetails()Copying history entries-" & AppGlobals.AppInfo.LogErrorTaskName, ex.Message)
        Finally
        End Try

        Try


            ' dtTempTable is created at the top of the method, so this check passes even when the
            ' copy above failed; the row count below decides whether anything is shown.
            If dtTempTable IsNot Nothing Then


                ' With no rows, the loop and the sort are skipped, and the block after the Try
                ' disables the action buttons.
                If dtTempTable.Rows.Count >= 1 Then
                    Try
                        Dim dr As DataRow
                        ' Keeps rows whose Start Time is on or after the cutoff. With 7 days, a
                        ' run started eight days ago at noon is excluded, while one started seven
                        ' days ago at 00:00 is included.
                        For Each dr In dtTempTable.Select("[Start Time] >='" & CDate(StartingDate) & "'")
                            ' Bug ID - 0007181
                            If dr("End Time") = AppLauncher.AppServices.Forms.TaskRunState.EvalEndDate Then
                                chkEndTime = ""
                            Else
                                If Not IsDBNull(dr("End Time")) Then
                                    chkEndTime = dr("End Time").ToString
                                End If
                            End If

                            If Not IsDBNull(dr("Start Time")) Then
                                chkStartTime = dr("Start Time").ToString
                            End If

                            If Not IsDBNull(dr("Task Name")) Then
                                chkTaskName = dr("Task Name").ToString
                            End If
                            ' Each filtered row is checked against the rows already in the grid on
                            ' its name, start and end text before a new grid row is added, so the
                            ' same run found in several files appears once.
                            AppGlobals.AppInfo.LogErrorTaskName = chkTaskName
                            ' Bug ID - 0006117
                            If Not IsAlreadyExistingRecord(chkTaskName, chkStartTime, chkEndTime) Then
                                ' BUG ID- 0000320-1
                                Me.TaskStatusGrid.RowCount = Me.TaskStatusGrid.RowCount + 1


                                ' Bug ID - 0006660
                                If chkTaskName <> "" Then
                                    ' A new row is added by raising RowCount, and RowCount - 1
                                    ' then addresses that new row for every cell written below.
                                    Me.TaskStatusGrid(0, Me.TaskStatusGrid.RowCount - 1).Value = chkTaskName
                                End If

                                If chkStartTime <> "" Then
                                    Me.TaskStatusGrid(1, Me.TaskStatusGrid.RowCount - 1).Value = chkStartTime
                                End If

                                If chkEndTime <> "" Then
                                    Me.TaskStatusGrid(2, Me.TaskStatusGrid.RowCount - 1).Value = chkEndTime
                                End If

                                If Not IsDBNull(dr("Log File Path")) Then
                                    Me.TaskStatusGrid("LogFile", Me.TaskStatusGrid.RowCount - 1).Value = dr("Log File Path")
                                End If

                                ' A start or end value that CDate cannot parse is logged, and the
                                ' elapsed cell is then set from whatever ElapsedTime holds.
                                Try
                                    If chkStartTime <> "" And chkEndTime <> "" Then
                                        Ending = CDate(chkEndTime)
                                        Start = CDate(chkStartTime)
                                        ElapsedTime = Ending.Subtract(Start).ToString
                                    Else
                                        ElapsedTime = ""
                                    End If
                                Catch ex As Exception
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(asmPRTaskStatus, "LoadTaskHistoryDetails()", ex.Message)
                                End Try

                                If ElapsedTime <> "" Then
                                    Me.TaskStatusGrid(3, Me.TaskStatusGrid.RowCount - 1).Value = ElapsedTime
                                End If
                            End If

                            ' Status values other than "Running" are copied as stored.
                            If Not IsDBNull(dr("Task Status")) Then
                                If dr("Task Status") <> "Running" Then
                                    Me.TaskStatusGrid("StatusColumn", Me.TaskStatusGrid.RowCount - 1).Value = dr("Task Status")
                                Else
                                    If AppLauncher.AppServices.Forms.TaskRunState.IsProcessRunningNow(False) Then
                                        Me.TaskStatusGrid("StatusColumn", Me.TaskStatusGrid.RowCount - 1).Value = dr("Task Status")
                                    Else
                                        If AppLauncher.AppServices.Forms.TaskRunState.IsProcessRunningNow(False) Then
                                            Me.TaskStatusGrid("StatusColumn", Me.TaskStatusGrid.RowCount - 1).Value = dr("Task Status")
                                        Else
                                            ' A "Running" entry with no live process is shown as
                                            ' terminated, and UpdateTaskStatusConditionally
                                            ' receives that status with the grid's start and end
                                            ' text so the stored record can follow the display.
                                            Me.TaskStatusGrid("StatusColumn", Me.TaskStatusGrid.RowCount - 1).Value = "Terminated abnormally."
                                            AppLauncher.AppServices.Forms.TaskRunState.UpdateTaskStatusConditionally("Terminated abnormally.", Me.TaskStatusGrid(1, Me.TaskStatusGrid.RowCount - 1).Value, Me.TaskStatusGrid(2, Me.TaskStatusGrid.RowCount - 1).Value)
                                        End If
                                    End If
                                End If
                            Else

                                Me.TaskStatusGrid("StatusColumn", Me.TaskStatusGrid.RowCount - 1).Value = "Terminated abnormally."
                            End If

                            ' Cleared per pass so a DBNull field in the next row reads as "".
                            chkTaskName = ""
                            chkStartTime = ""
                            chkEndTime = ""
                        Next
                    Catch ex As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(asmPRTaskStatus, "LoadTaskHistoryDetails()", ex.Message)
                    End Try
                    ' Sorts by task name, descending. TaskStatusForm_Load then re-sorts by the
                    ' start column.
                    Me.TaskStatusGrid.Sort(Me.TaskStatusGrid.Columns(0), System.ComponentModel.ListSortDirection.Descending)
                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(asmPRTaskStatus, "LoadTaskHistoryDetails()", ex.Message)
        Finally

            dtTempTable = Nothing

            ds = Nothing
        End Try
        ' bug-0006292  selecting the first row in the Task Status grid
        ' Bug ID - 0006121

        If TaskStatusGrid.Rows.Count > 0 Then
            ' Selecting row 0 makes the View Log and Remove buttons act on a known row as soon as
            ' loading ends.
            TaskStatusGrid.Rows(0).Selected = True
        End If

        ' Bug ID - 0006118
        Try


            ' Columns 0 to 3 fit their contents and column 4 takes the leftover width. Buttons are
            ' enabled only when rows exist.
            If Me.TaskStatusGrid.RowCount > 0 Then
                ' Bug ID - 0006660


                Me.TaskStatusGrid.Columns(0).AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
                Me.TaskStatusGrid.Columns(1).AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
                Me.TaskStatusGrid.Columns(2).AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
                Me.TaskStatusGrid.Columns(3).AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
                Me.TaskStatusGrid.Columns(4).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
                Me.RemoveButton.Enabled = True
                Me.RemoveAllButton.Enabled = True
                Me.ViewLogButton.Enabled = True
            Else
                Me.RemoveButton.Enabled = False
                Me.RemoveAllButton.Enabled = False
                Me.ViewLogButton.Enabled = False
            End If

            Me.TaskStatusGrid.SelectionMode = DataGridViewSelectionMode.FullRowSelect
            Me.TaskStatusGrid.AllowUserToResizeRows = False

            ' The label shows rows actually displayed, after filtering and de-duplication.
            Me.RecordsLabel.Text = CStr(Me.TaskStatusGrid.Rows.Count) & " record(s)"

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(asmPRTaskStatus, "LoadTaskHistoryDetails()-set column size", ex.Message)
        End Try


    End Sub

    ''' <summary>
    ''' Returns today's midnight minus Ndays. Both callers pass only positive values; for zero or
    ''' less no Return runs, so the Date default comes back.
    ''' </summary>
    Private Function GetStartingTime(ByVal Ndays As Double) As Date
        Try
            ' AddDays throws when the result would fall before DateTime.MinValue, for example with
            ' 1000000 days.
            If Ndays > 0 Then
                Return Now.Date.AddDays(-Ndays)
            End If

        Catch ex As Exception
            ' On that failure the user is warned and a fixed early date is returned; the caller
            ' still goes on to filter against it.
            MsgBox("Enter a valid data in 'days' text box.", MsgBoxStyle.Exclamation, AppGlobals.AppInfo.ApplicationName)
            Return #1/1/1111#
        End Try

    End Function

    ''' <summary>
    ''' Linear scan of the grid comparing the first three cells as strings. CStr(Nothing) is "", so
    ''' a blank cell matches an empty argument, which is consistent with how the loader leaves blank
    ''' values unwritten. The scan does not stop at the first match, so loading n rows costs about n
    ''' squared comparisons. Exceptions are logged and return False, so the row is added.
    ''' </summary>
    Private Function IsAlreadyExistingRecord(ByVal TaskName As String, ByVal StartTime As String, ByVal EndTime As String) As Boolean
        Dim i As Integer
        Dim NewFound As Boolean = False

        Try
            For i = 0 To Me.TaskStatusGrid.RowCount - 1
                ' All three cells must match. Two runs of the same task with equal start text but
                ' different end text both stay.
                If CStr(Me.TaskStatusGrid(0, i).Value) = TaskName And CStr(Me.TaskStatusGrid(1, i).Value) = StartTime And CStr(Me.TaskStatusGrid(2, i).Value) = EndTime Then
                    NewFound = True
                End If
            Next
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(asmPRTaskStatus, "IsAlreadyExistingRecord()", ex.Message)
        End Try

        Return NewFound
    End Function

    ''' <summary>
    ''' Saves the show-at-launch checkbox on every close. When the main form's summary button is
    ''' disabled and the task tree has nodes, the selected node's text is copied into the global
    ''' task name. Any exception is logged and closing continues.
    ''' </summary>
    Private Sub TaskStatusForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Save the show at startup setting
        AppGlobals.AppInfo.SetShowTaskHistoryAtLaunch(Me.chkShowAtLaunch.Checked)
        Try
            ' The tree-node lookup runs only while the main form's summary button is disabled.
            If AppLauncher.AppServices.Forms.MainForm2.ReportTaskSummaryButton.Enabled = False Then
                'Bug-ID: 0000319
                If AppLauncher.AppServices.Forms.TaskRunState.TaskTreeView.Nodes.Count > 0 Then
                    If Not AppLauncher.AppServices.Forms.TaskRunState.TaskTreeView.SelectedNode.Index < 0 Then
                        AppGlobals.AppInfo.LogErrorTaskName = AppLauncher.AppServices.Forms.TaskRunState.TaskTreeView.SelectedNode.Text
                    End If
                End If
            End If
        Catch ex As Exception

            ErrorLog.ActiveErrorLogWriter.WriteToLog(asmPRTaskStatus, "PRTaskStatus_FormClosing()", ex.Message)
        End Try


    End Sub

    ''' <summary>
    ''' Opens with a seven-day window, showing the value in the box so Go and Refresh reuse it.
    ''' </summary>
    Private Sub TaskStatusForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Me.Cursor = Cursors.WaitCursor

        DaysTextBox.Text = "7"

        ' The loader sorts by name. The line below then re-sorts by the start column, descending,
        ' which is the order the user first sees.
        LoadSelectedDaysTaskDetails("7")
        ' by default sorting the grid by start column
        TaskStatusGrid.Sort(TaskStatusGrid.Columns(1), System.ComponentModel.ListSortDirection.Descending)

        Me.Cursor = Cursors.Default


    End Sub

    Private Sub CloseButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CloseButton.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Reloads using the current box text. Blank text becomes "0", which shows today's runs only,
    ''' and any other text goes straight to the loader's CDbl check.
    ''' </summary>
    Private Sub RefreshButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RefreshButton.Click
        Me.Cursor = Cursors.WaitCursor
        If Trim(Me.DaysTextBox.Text) <> "" Then
            LoadSelectedDaysTaskDetails(Me.DaysTextBox.Text)
        Else
            LoadSelectedDaysTaskDetails("0")
        End If
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Opens the log for the first selected row. An empty LogFile cell passes Nothing, and
    ''' File.Exists returns False for that, so the user sees the not-found warning.
    ''' </summary>
    Private Sub ViewLogButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ViewLogButton.Click
        Try
            If Me.TaskStatusGrid.SelectedRows.Count > 0 Then
                If Me.TaskStatusGrid.SelectedRows(0).Index >= 0 Then
                    ShowLogFile(Me.TaskStatusGrid.SelectedRows(0).Cells("LogFile").Value)
                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(asmPRTaskStatus, "cmdViewLog_Click()", ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Opens an existing log with its associated program through Process.Start. A launch failure
    ''' shows the exception text with the path in the title, and a missing file shows a warning.
    ''' </summary>
    Private Sub ShowLogFile(ByVal logFilePath As String)
        Try
            If IO.File.Exists(logFilePath) Then
                Try
                    Process.Start(logFilePath)
                Catch ex As Exception
                    MessageBox.Show(ex.Message, "Task Activity View - '" & logFilePath & "'", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End Try
            Else
                MessageBox.Show("Unable to find the error log file. It may edited or deleted by the user.", "Task History", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(asmPRTaskStatus, "ShowLogFile()", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' After confirmation, removes the first selected row from the history database. Only when that
    ''' succeeds are its log file deleted through TaskRunState.DeleteXMLFile and its grid row
    ''' removed. The buttons are then re-enabled or disabled from the rows that are left.
    ''' </summary>
    Private Sub RemoveButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RemoveButton.Click
        Try
            If MessageBox.Show("Are you sure you want to delete the selected record from the database?", AppGlobals.AppInfo.ApplicationName, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = System.Windows.Forms.DialogResult.Yes Then
                If Me.TaskStatusGrid.RowCount > 0 Then
                    If Me.TaskStatusGrid.SelectedRows.Count > 0 Then
                        ' The database removal comes first, so a failed delete leaves both the log
                        ' file and the grid row in place.
                        If RemoveSelectedRecordFromDatabase(Me.TaskStatusGrid.SelectedRows(0)) Then
                            AppLauncher.AppServices.Forms.TaskRunState.DeleteXMLFile(Me.TaskStatusGrid.SelectedRows(0).Cells("LogFile").Value)
                            Me.TaskStatusGrid.Rows.Remove(Me.TaskStatusGrid.SelectedRows(0))

                            ' in vista it is happening that even if there is no row or no grid, it is allowing the user to do remove operation.
                            ' so this bug-fix
                            If Me.TaskStatusGrid.RowCount = 0 Then
                                Me.RemoveButton.Enabled = False
                                Me.RemoveAllButton.Enabled = False
                                Me.ViewLogButton.Enabled = False
                            Else
                                Me.RemoveButton.Enabled = True
                                Me.RemoveAllButton.Enabled = True
                                Me.ViewLogButton.Enabled = True
                            End If

                        End If
                    End If

                    ' Updated whenever rows exist, including when nothing was removed.
                    Me.RecordsLabel.Text = CStr(Me.TaskStatusGrid.Rows.Count) & " record(s)"

                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(asmPRTaskStatus, "cmdRemove_Click()", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Reads start, end and task name by column name from the given grid row and asks a new
    ''' DatabaseHelper to remove the matching history entry, passing True as the fourth argument.
    ''' Exceptions are logged and return False, which tells both remove handlers to keep the row.
    ''' </summary>
    Private Function RemoveSelectedRecordFromDatabase(ByVal objDataTable As DataGridViewRow) As Boolean
        Dim strStartTime As String
        Dim strEndTime As String
        Dim strTaskName As String
        Dim Removed As Boolean = False
        Dim objTaskHistory As AppPaths.DatabaseHelper
        Try
            strStartTime = objDataTable.Cells("StartTimeColumn").Value
            strEndTime = objDataTable.Cells("EndTimeColumn").Value
            strTaskName = objDataTable.Cells("TaskNameColumn").Value
            ' A blank end cell also covers Nothing, because VB treats a Nothing string as equal to
            ' "". Rows shown without an end time therefore send the fixed literal below instead.
            If strEndTime = "" Then
                strEndTime = "1/1/1111"
            End If
            'Bug-000424
            objTaskHistory = New AppPaths.DatabaseHelper
            ' The helper receives the grid's display text for the times, so the match depends on
            ' that text lining up with the stored values.
            Removed = objTaskHistory.RemoveTaskFromHistoryByID(strStartTime, strEndTime, strTaskName, True)

        Catch ex As Exception
            Removed = False
            ErrorLog.ActiveErrorLogWriter.WriteToLog(asmPRTaskStatus, "RemoveSelectedRecordFromDatabase()", ex.Message)
        End Try
        Return Removed
    End Function

    ''' <summary>
    ''' Public entry point that decides whether the dialog opens. When settings do not come from the
    ''' server, the current user's show-at-launch value is read; 1 ticks the box and opens the
    ''' dialog modally. Any other value, including the default 0 used for server settings, opens it
    ''' only when sendingAutomaticCommand is True.
    ''' </summary>
    Public Sub ShowRecentTasks(ByVal sendingAutomaticCommand As Boolean)
        Dim rtn As Integer = 0
        Try
            ' When LoadingSettingsFromServer is "1", the per-user setting is skipped and rtn stays
            ' 0.
            If Not AppPaths.AppPaths.GetAppIdentity().LoadingSettingsFromServer = "1" Then
                rtn = AppGlobals.AppInfo.GetToShowReportAtLaunchCurrentUserSetting()
            End If

            ' The checkbox is set before ShowDialog so that FormClosing saves the same choice back
            ' when the dialog closes.
            If rtn = 1 Then
                chkShowAtLaunch.Checked = True
                Me.ShowDialog()
            Else
                chkShowAtLaunch.Checked = False
                ' Unticked both before and after the modal display, so the box ends unticked in
                ' this branch even if the user ticked it; FormClosing has already saved the user's
                ' choice by then.
                If sendingAutomaticCommand Then Me.ShowDialog()
                chkShowAtLaunch.Checked = False
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("mainForm", "ShowRecentTasksSummary()", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' After confirmation, repeatedly removes the current first row from the database, deletes its
    ''' log and drops it from the grid. The button state is then updated when the grid ends empty.
    ''' </summary>
    Private Sub RemoveAllButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RemoveAllButton.Click
        Dim i As Integer
        Try
            If MessageBox.Show("Are you sure you want to delete all the listed records from database?", AppGlobals.AppInfo.ApplicationName, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = System.Windows.Forms.DialogResult.Yes Then
                If Me.TaskStatusGrid.RowCount > 0 Then
                    ' The loop count is fixed from the starting row count. Each successful pass
                    ' removes row 0, so the next row moves up to index 0 for the following pass.
                    For i = 0 To Me.TaskStatusGrid.Rows.Count - 1
                        ' The same database removal as the single-row Remove, applied to row 0 in
                        ' each pass.
                        If RemoveSelectedRecordFromDatabase(Me.TaskStatusGrid.Rows(0)) Then
                            AppLauncher.AppServices.Forms.TaskRunState.DeleteXMLFile(Me.TaskStatusGrid.Rows(0).Cells("LogFile").Value)
                            Me.TaskStatusGrid.Rows.Remove(Me.TaskStatusGrid.Rows(0))
                        End If
                    Next
                    Me.RecordsLabel.Text = CStr(Me.TaskStatusGrid.Rows.Count) & " record(s)"
                End If

                'Bug-201 Fix added
                If Me.TaskStatusGrid.RowCount = 0 Then
                    Me.RemoveButton.Enabled = False
                    Me.RemoveAllButton.Enabled = False
                    Me.ViewLogButton.Enabled = False
                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(asmPRTaskStatus, "cmdRemoveAll_Click()", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Filters keys in the days box. Top-row digits, Delete, Backspace and the plain Control key or
    ''' Shift key pass through. Enter runs the Go logic, and every other key, including
    ''' numeric-keypad digits and the arrow keys, is suppressed.
    ''' </summary>
    Private Sub DaysTextBox_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DaysTextBox.KeyDown
        ' Keys.D0 to Keys.D9 are the top-row digit keys only; keypad digits have separate codes
        ' and fall through to the suppress branch.
        If e.KeyValue >= Keys.D0 And e.KeyValue <= Keys.D9 Then ' 0-9
        ElseIf e.KeyValue = Keys.Delete Or e.KeyValue = Keys.Back Or e.KeyData = Keys.Control Or e.KeyData = e.Shift Then
        Else
            ' Enter calls GoButton_Click directly with a Nothing EventArgs, which that handler
            ' does not read.
            If e.KeyData = Keys.Enter Then
                Me.GoButton_Click(Me, Nothing)
            Else
                ' Consume the Keypress
                e.SuppressKeyPress = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Double-click opens the activity viewer for the selected row, not necessarily the clicked
    ''' cell, and skips rows whose status is "Evaluation period expired.".
    ''' </summary>
    Private Sub TaskStatusGrid_CellDoubleClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles TaskStatusGrid.CellDoubleClick
        If TaskStatusGrid.SelectedRows.Count > 0 Then
            If TaskStatusGrid.SelectedRows(0).Index >= 0 Then
                ' CStr turns an empty status cell into "", so rows without a status still open the
                ' viewer.
                If CStr(TaskStatusGrid.SelectedRows(0).Cells("StatusColumn").Value) <> "Evaluation period expired." Then
                    ShowActivityViewer()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Prepares an ActivityEntry for the selected row and shows TaskActivityViewerForm modally over
    ''' this grid. The selected task name is stored globally first, and the shared
    ''' ActivityEntry.SourceGrid is pointed at this grid. Exceptions from the viewer are logged with
    ''' that task name.
    ''' </summary>
    Private Sub ShowActivityViewer()
        Dim objActivityEntry As New AppGlobals.ActivityEntry(True)

        If TaskStatusGrid.Rows.Count > 0 Then
            If TaskStatusGrid.SelectedRows.Count > 0 Then

                'BugID - 000319
                ' Setting the taskname as global variable for the task node to expand in user defined tasks
                AppGlobals.AppInfo.LogErrorTaskName = TaskStatusGrid.SelectedRows(0).Cells(0).Value
                ' The first row calls ShowPreviousButton(True) and ShowNextButton(False), and the
                ' last row calls the reverse. Any other row passes False to both. A single-row
                ' grid matches the first-row case.
                If TaskStatusGrid.SelectedRows(0).Index = 0 Then
                    objActivityEntry.ShowPreviousButton(True)
                    objActivityEntry.ShowNextButton(False)
                Else
                    If TaskStatusGrid.SelectedRows(0).Index = TaskStatusGrid.RowCount - 1 Then
                        objActivityEntry.ShowPreviousButton(False)
                        objActivityEntry.ShowNextButton(True)
                    Else
                        objActivityEntry.ShowPreviousButton(False)
                        objActivityEntry.ShowNextButton(False)
                    End If
                End If
                ' The start and end cells are handed over as they appear in the grid, blank cells
                ' included.
                objActivityEntry.SetStartTime(TaskStatusGrid.SelectedRows(0).Cells(1).Value)
                objActivityEntry.SetEndTime(TaskStatusGrid.SelectedRows(0).Cells(2).Value)
                Try
                    ' The viewer gets the grid itself plus the prepared entry, and the Using block
                    ' disposes it once its modal display closes.
                    Dim objTaskStatusViewer As New TaskActivityViewerForm(TaskStatusGrid, objActivityEntry, True)
                    ' SourceGrid is shared state on ActivityEntry, set here to this form's grid
                    ' before the viewer opens.
                    AppGlobals.ActivityEntry.SourceGrid = TaskStatusGrid
                    Using objTaskStatusViewer
                        objTaskStatusViewer.ShowDialog()
                    End Using
                Catch ex As Exception
                    ' BUG ID - 0006116
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(asmPRTaskStatus, "ShowActivityViewer() - " & AppGlobals.AppInfo.LogErrorTaskName, ex.Message)
                End Try

            End If
        End If
    End Sub
End Class
