' Manages the report grid of a task scheduling dialog and the steps that save the task when OK is
' pressed. OnOkClick checks the task name, the run-as account and the row count, then calls
' CreateTask2, which validates, builds the schedule and stores the task through
' AppGlobals.AppState. If JobExists then finds the task, OnOkClick registers it with
' ScheduleTaskManager. It may then add credential profiles for the run-as account. TaskGrid is the
' shared state: InitializeColumns fixes the column order, RemoveRowsByName, OnDeleteClick and
' ShowTaskDialog2 read the report name from column 0, and ReportPropertiesDialog edits a copy kept
' in AppGlobals.AppState. Each method catches its own exceptions and writes them to the error log
' instead of passing them on.
Imports Pelvera.Office.Application.Logging

Partial Public Class TaskScheduleForm
    Inherits System.Windows.Forms.Form

#Region " Private Member Variables"

#End Region

#Region " Event Method "

    ''' <summary>
    ''' Handles OK button click event.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub OnOkClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles OkButton.Click
        ' These locals start empty and are passed to ReadServerSettings below. The profile
        ' branches then test the values that come back in them.
        Dim userName As String = ""
        Dim password As String = ""
        Dim databaseConnectionType As String = ""
        ' Only the trimmed text is split into domain and user. The edit check below compares
        ' _accountName with the untrimmed RunAsTextBox.Text.
        Dim userAccount As String = Trim(RunAsTextBox.Text)
        Dim connectionType As String = ""
        Dim windowsUsername As String = ""
        Dim Domain As String = ""
        Dim directoryServerName As String = ""
        Dim directoryServerConnectionType As String = ""
        Dim directoryServerUserName As String = ""
        Dim directoryServerPassword As String = ""
        'Inorder to avoid bureaucracy being shown for the task property changes an dirty variable is maintained to check for the change and based on which the view on the UI is refreshed
        Dim isDirty As Boolean = False
        Try
            ' The trimmed name goes into shared AppInfo before any check. CreateTask2, JobExists
            ' and CreateScheduleTask all read it from there, and a rejected name also stays there.
            AppGlobals.AppInfo.TaskName = Trim(TaskNameTextBox.Text)
            ' The limit is inclusive. A 64-character name passes and a 65-character name stops
            ' here with the dialog still open.
            If AppGlobals.AppInfo.TaskName.Length > 64 Then
                MessageBox.Show("Task name should not exceed 64 characters.", AppPaths.AppPaths.GetAppIdentity().Title, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            ' A True result from SpecialCharCheck means the name is rejected.
            If (AppNamespace.AppInfo.SpecialCharCheck(AppGlobals.AppInfo.TaskName)) Then
                MessageBox.Show("Task name should not contain special characters" & vbNewLine & "eg. / \ : * ? "" > < |. etc,", AppPaths.AppPaths.GetAppIdentity().Title, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            If (userAccount.Contains("\") = True) Then
                Domain = userAccount.Split("\"c).GetValue(0).ToString
                windowsUsername = userAccount.Split("\"c).GetValue(1).ToString
            End If
            ' A task needs at least one report row. This is checked before anything is saved.
            If (TaskGrid.Rows.Count = 0) Then
                MsgBox("Atleast one report must be added.", MsgBoxStyle.Exclamation, AppGlobals.AppInfo.MsgTitle)
                Exit Sub
            End If

            ' CreateTask2 returns no result, so this handler goes on either way. Whether the
            ' scheduled task is registered depends only on what JobExists reports next.
            Call CreateTask2()

            If (JobExists(AppGlobals.AppInfo.TaskName)) Then
                Call ScheduleTaskManager.CreateScheduleTask(AppGlobals.AppInfo.TaskName, False)
            End If

            ' A new task always counts as changed. An edited task counts as changed only when the
            ' run-as text differs from the stored _accountName.
            If (_isEditing = True) Then
                If _accountName <> RunAsTextBox.Text Then
                    isDirty = True
                Else
                    isDirty = False
                End If
            Else
                isDirty = True
            End If
            ' The profile-insertion branch below runs only when the block above sets isDirty to True.
            connectionType = _connectionSettings.ConnectionType

            If isDirty = True Then ' Insert the dataset mode info into table. Get the profile id and from that get the profile info.
                Dim dt As DataTable = Nothing
                Dim updateProfileName As String = ""
                Dim server As String = ""
                Dim databaseConnectionWindowsUserName As String = ""
                Dim databaseConnectionWindowsPassword As String = ""
                Dim accessPollInterval As Integer = 2
                Dim dateMode As DateTime = #1/1/1111#
                Dim useLiveStatus As Boolean = False

                ' The database values and the directory server values read here decide which of
                ' the two profile blocks below run.
                AppPaths.AppPaths.ReadServerSettings(updateProfileName, server, databaseConnectionType, userName, password, databaseConnectionWindowsUserName, databaseConnectionWindowsPassword, directoryServerName, directoryServerConnectionType, directoryServerUserName, directoryServerPassword, accessPollInterval, dateMode, useLiveStatus) 'Get the profile information from profile name

                If databaseConnectionType = "SQL Authentication" Then ' The task is having the database profile

                    ' There are three cases. If the run-as account is the current Windows user
                    ' (domain and name compared without case), the credentials are checked through
                    ' InvokeRuntimeVerification, and SettingsDialog opens if that check fails.
                    ' Another domain user gets a profile record with its domain. An account with
                    ' no backslash gets a record with an empty domain.
                    If userAccount.Contains("\") = True Then
                        ' `And` evaluates both comparisons. Neither has side effects, so the
                        ' result equals a short-circuit test.
                        If (Environment.UserDomainName.ToLower() = Domain.ToLower() And Environment.UserName.ToLower = windowsUsername.ToLower) Then
                            If Not AppPaths.ProfileCatalog.InvokeRuntimeVerification(userName) Then
                                Dim sp As New SettingsDialog("")
                                sp.ShowDialog()
                                sp = Nothing
                            End If
                        Else
                            ' A failed insert is only logged. The handler carries on and the user
                            ' sees no message.
                            If Not AppNamespace.AppInfo.InsertProfileRecord(Domain, windowsUsername, connectionType, userName, password) Then
                                ErrorLog.ActiveErrorLogWriter.WriteToLog("PRTask", "cmdOK_Click()", "SQL Server Profile cannot be created.")
                            End If
                        End If
                    Else
                        If Not AppNamespace.AppInfo.InsertProfileRecord("", userAccount, connectionType, userName, password) Then
                            ErrorLog.ActiveErrorLogWriter.WriteToLog("PRTask", "cmdOK_Click()", "SQL Server Profile cannot be created.")
                        End If
                    End If
                End If

                ' This mirrors the database block, but uses the directory server user name and
                ' password and opens SettingsDialog with the directory server title.
                If directoryServerConnectionType = "Specific user account" Then
                    If userAccount.Contains("\") Then
                        If (Environment.UserDomainName.ToLower() = Domain.ToLower() And Environment.UserName.ToLower = windowsUsername.ToLower) Then
                            If Not AppPaths.ProfileCatalog.InvokeRuntimeVerification(directoryServerUserName) Then
                                Dim powershell As New SettingsDialog("Directory Server Settings")
                                powershell.ShowDialog()
                                powershell = Nothing
                            End If
                        Else
                            If Not AppNamespace.AppInfo.InsertProfileRecord(Domain, windowsUsername, connectionType, directoryServerUserName, directoryServerPassword) Then
                                ErrorLog.ActiveErrorLogWriter.WriteToLog("PRTask", "cmdOK_Click()", "Directory Server Profile cannot be created.")
                            End If
                        End If
                    Else
                        ' Insert record in the profile table for the specific user account.
                        If Not AppNamespace.AppInfo.InsertProfileRecord("", userAccount, connectionType, directoryServerUserName, directoryServerPassword) Then
                            ErrorLog.ActiveErrorLogWriter.WriteToLog("PRTask", "cmdOK_Click()", "SQL Server Profile cannot be created.")
                        End If
                    End If
                End If
            End If

        Catch ex As Exception
            ' Any exception left in the handler is only logged. No message is shown.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Task", "cmdOK_Click", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Handles password button click event.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub OnPasswordClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles SetPasswordButton.Click
        ' The dialog result is ignored here. Only changes PasswordDialog makes to
        ' _connectionSettings have an effect.
        ShowPasswordDialog()
    End Sub

    ''' <summary>
    ''' Delete the selected report
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub OnDeleteClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles RemoveButton.Click
        Try
            ' Both guards make sure a real selected row exists before its index is used.
            If (TaskGrid.SelectedRows.Count > 0) Then
                If (TaskGrid.SelectedRows(0).Index >= 0) Then

                    ' Column 0 is ReportName, by the order InitializeColumns sets up.
                    Dim reportName As String = CStr(TaskGrid.Item(0, TaskGrid.SelectedRows(0).Index).Value)

                    ' Len returns 0 for an empty or Nothing cell, so such rows are never offered
                    ' for deletion.
                    If Len(reportName) > 0 AndAlso TaskGrid.Rows.Count > 0 Then
                        ' Button2 makes No the default, so pressing Enter does not delete.
                        Dim dlgRes As DialogResult = MessageBox.Show("Are you sure you want to delete the report '" & reportName & "'?", AppGlobals.AppInfo.MsgTitle, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)
                        If (dlgRes = DialogResult.Yes) Then
                            ' The index is captured before removal because removing rows shifts
                            ' the indexes after it.
                            Dim selectedIndex As Integer = TaskGrid.SelectedRows(0).Index
                            ' Every row with this name in column 0 is removed, and then the name
                            ' is taken out of the shared selection string for its scope.
                            RemoveRowsByName(reportName)
                            Call RemoveReportFromSelection(reportName)
                            'Disable all controls on the task property window if no report is present 
                            If (TaskGrid.Rows.Count > 0) Then
                                ' When one row is left, it is selected directly.
                                If TaskGrid.Rows.Count = 1 Then
                                    TaskGrid.Rows(0).Selected = True
                                Else
                                    ' Example: with 5 rows and index 3 deleted, 4 remain and index
                                    ' 2 is selected. Deleting index 0 selects 0. The upper clamp
                                    ' matters when several rows with the same name were removed.
                                    TaskGrid.Rows(Math.Min(Math.Max(selectedIndex - 1, 0), TaskGrid.Rows.Count - 1)).Selected = True
                                End If
                                ' The buttons follow the row count, so Edit, Remove and View are
                                ' disabled once the grid is empty.
                                SetButtonsEnabled(True)
                            Else
                                SetButtonsEnabled(False)
                            End If
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Task", "CmdDelete_Click()", ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Removes the report name from the selected reports list
    ''' of the scope the report belongs to.
    ''' </summary>
    ''' <param name="reportname"></param>
    ''' <remarks></remarks>
    Private Sub RemoveReportFromSelection(ByVal reportname As String)
        Try
            ' The scope label decides which shared selection string changes. A label other than
            ' these three changes nothing.
            Dim reportFrom As String = AppGlobals.AppState.GetReportFromByReportName(reportname)
            If reportFrom = "Web Application" Then
                If AppGlobals.AppState.WebApplicationSelectedStr.Contains(reportname) Then
                    ' Replace removes every occurrence of the text, including one inside a longer
                    ' name. Characters around it are left as they are.
                    AppGlobals.AppState.WebApplicationSelectedStr = AppGlobals.AppState.WebApplicationSelectedStr.Replace(reportname, "")
                End If
            ElseIf reportFrom = "Site" Then
                If AppGlobals.AppState.SiteCollectionSelectedStr.Contains(reportname) Then
                    AppGlobals.AppState.SiteCollectionSelectedStr = AppGlobals.AppState.SiteCollectionSelectedStr.Replace(reportname, "")
                End If
            ElseIf reportFrom = "List" Then
                If AppGlobals.AppState.ListSelectedStr.Contains(reportname) Then
                    AppGlobals.AppState.ListSelectedStr = AppGlobals.AppState.ListSelectedStr.Replace(reportname, "")
                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Task", "RemoveReportNameFromSelectedReportsList()", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Resize the width of the datagrid column
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub FormatGrid()
        'Hide the fields which in datagrid for now
        TaskGrid.Columns("ListTemplate").Visible = False
        ' Lookup by name needs these columns to exist, normally from InitializeColumns. A missing
        ' name returns Nothing and the assignment throws.
        TaskGrid.Columns("GroupBy").Visible = False
        TaskGrid.Columns("Days").Visible = False
        TaskGrid.Columns("PublishOption").Visible = False
        TaskGrid.Columns("DeliveryOption").Visible = False


        'Resize the width of the datagrid column 
        Dim i As Integer
        ' Wrapping is set on every row before AutoResizeRows, so the row heights are measured with
        ' wrapped text.
        For i = 0 To TaskGrid.Rows.Count - 1
            TaskGrid.Rows(i).DefaultCellStyle.WrapMode = DataGridViewTriState.True
        Next

        ' Columns are sized first because row heights depend on the final column widths.
        TaskGrid.AutoResizeColumns()
        TaskGrid.AutoResizeRows()
        TaskGrid.AllowUserToResizeColumns = True
    End Sub

    ''' <summary>
    ''' Sets the display column header, its properties and hides the unwanted fields in the datagrid
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub InitializeColumns()
        TaskGrid.ColumnHeadersVisible = True
        ' Cells cannot be typed into. Row content changes only through code such as SetCriteria
        ' after ReportPropertiesDialog.
        TaskGrid.EditMode = DataGridViewEditMode.EditProgrammatically
        ' Columns are added only to an empty grid, so calling this again does not duplicate them.
        ' Column 0 must remain ReportName, because the delete and edit code reads names from it.
        If TaskGrid.Columns.Count = 0 Then
            TaskGrid.Columns.Add("ReportName", "Report Name")
            TaskGrid.Columns.Add("Scope", "Scope")
            TaskGrid.Columns.Add("URL", "URL")
            TaskGrid.Columns.Add("Criteria", "Criteria")
            TaskGrid.Columns.Add("ListTemplate", "List Template")
            TaskGrid.Columns.Add("GroupBy", "GroupBy")
            TaskGrid.Columns.Add("Days", "Days")
            TaskGrid.Columns.Add("DeliveryOption", "Delivery Option")
            TaskGrid.Columns.Add("ExportPath", "Export Path")
            TaskGrid.Columns.Add("ExportFormat", "Export Format")
            TaskGrid.Columns.Add("PublishPath", "Publish Path")
            TaskGrid.Columns.Add("PublishFormat", "Publish Format")
            TaskGrid.Columns.Add("PublishOption", "Publish Option")
            TaskGrid.Columns.Add("FileSettings", "File Settings")
            TaskGrid.Columns.Add("FileNameMask", "File Name Mask")
            TaskGrid.Columns.Add("HeaderNameMasks", "Header Name Masks")
            TaskGrid.Columns.Add("Print", "Print")

            TaskGrid.Columns.Add("IsLandscapeMode", "IsLandscapeMode")
            TaskGrid.Columns.Add("PageRightMargin", "PageRightMargin")
            TaskGrid.Columns.Add("PageLeftMargin", "PageLeftMargin")
            TaskGrid.Columns.Add("PageTopMargin", "PageTopMargin")
            TaskGrid.Columns.Add("PageBottomMargin", "PageBottomMargin")
            TaskGrid.Columns.Add("PageRawKind", "PageRawKind")
            TaskGrid.Columns.Add("PageHeight", "PageHeight")
            TaskGrid.Columns.Add("PageWidth", "PageWidth")

            TaskGrid.Columns.Add("SMTPServerName", "SMTP Server Name")
            TaskGrid.Columns.Add("EmailSenderAddress", "Email Sender Address")
            TaskGrid.Columns.Add("EmailOutboundAddress", "Email Outbound Address")
            TaskGrid.Columns.Add("EmailSubject", "Email Subject")
            TaskGrid.Columns.Add("EmailBodyText", "Email Body Text")
            TaskGrid.Columns.Add("EmailAttachmentFormat", "Email Attachment Format")
            TaskGrid.Columns.Add("ZipStatus", "Zip Status")

            ' These visibility settings apply only when the columns are first created. FormatGrid
            ' hides its own set each time it runs. EmailAttachmentFormat and EmailOutboundAddress
            ' are explicitly left visible.
            TaskGrid.Columns("SMTPServerName").Visible = False
            TaskGrid.Columns("EmailSenderAddress").Visible = False
            TaskGrid.Columns("EmailSubject").Visible = False
            TaskGrid.Columns("EmailBodyText").Visible = False
            TaskGrid.Columns("EmailAttachmentFormat").Visible = True
            TaskGrid.Columns("EmailOutboundAddress").Visible = True
            TaskGrid.Columns("ZipStatus").Visible = False


            TaskGrid.Columns("IsLandscapeMode").Visible = False
            TaskGrid.Columns("PageRightMargin").Visible = False
            TaskGrid.Columns("PageLeftMargin").Visible = False
            TaskGrid.Columns("PageBottomMargin").Visible = False
            TaskGrid.Columns("PageTopMargin").Visible = False
            TaskGrid.Columns("PageRawKind").Visible = False
            TaskGrid.Columns("PageHeight").Visible = False
            TaskGrid.Columns("PageWidth").Visible = False

        End If


        TaskGrid.AllowUserToResizeColumns = True
        ' Users cannot add or delete rows directly. Removal happens only through OnDeleteClick and
        ' RemoveRowsByName.
        TaskGrid.AllowUserToAddRows = False
        TaskGrid.AllowUserToDeleteRows = False
    End Sub


    ''' <summary>
    ''' displays the task dialog
    ''' </summary>
    ''' <param name="newItem"></param>
    ''' <remarks></remarks>
    Private Sub ShowTaskDialog2(ByVal newItem As Boolean)
        ' AddExportPropValue receives this value for the export case, and it is then copied into
        ' IndexCriteria.
        Dim reportToValue As String = ""
        ' The shared flag is reset first. Only a value set while the properties dialog is open
        ' leads to the grid copy-back below.
        AppGlobals.AppState.ReportToFlag = False
        Try
            ' AndAlso skips the selection check on an empty grid. If rows exist but none is
            ' selected, Item(0) throws and the Catch logs it.
            If TaskGrid.Rows.Count > 0 AndAlso TaskGrid.SelectedRows.Item(0).Index <> -1 Then
                If Len(TaskGrid.Item(0, TaskGrid.SelectedRows.Item(0).Index).Value) > 0 Then
                    ' An empty scope for the row's name sets FlagEditExport. The row is then
                    ' treated as an export entry keyed by the value in column 0.
                    If AppGlobals.AppState.GetReportFromByReportName(TaskGrid.SelectedRows.Item(0).Cells("ReportName").Value) = "" Then
                        AppGlobals.AppInfo.FlagEditExport = True
                    Else
                        AppGlobals.AppInfo.FlagEditExport = False
                    End If
                    ' The selected row's criteria are loaded into shared IndexCriteria. The whole
                    ' grid is then copied into AppState.ReportGrid, so the dialog can work on the
                    ' copy.
                    AppGlobals.AppState.IndexCriteria = AppGlobals.AppState.GetCriteria(TaskGrid, TaskGrid.SelectedRows.Item(0).Index, True)
                    AppGlobals.AppState.CopyGridView(TaskGrid, AppGlobals.AppState.ReportGrid)

                    'Display the property dialog box.
                    If AppGlobals.AppInfo.FlagEditExport = True Then
                        If AppGlobals.AppState.IndexCriteria.getSiteUrl = "" Then
                            ' A missing site URL is filled from column 0 of the selected row. The
                            ' removal at 339 uses that same value.
                            AppGlobals.AppState.IndexCriteria.setSiteUrl(TaskGrid.SelectedRows.Item(0).Cells(0).Value)
                        End If
                        AppGlobals.AppInfo.AddExportPropValue(AppGlobals.AppState.IndexCriteria.getSiteUrl, reportToValue, AppGlobals.AppInfo.ReportToGridStr, AppGlobals.AppInfo.ReportToGridValStr)
                        ' CRLF pairs become "|", so a multi-line value is kept as one delimited
                        ' string.
                        AppGlobals.AppInfo.ReportToGridStr = Replace(AppGlobals.AppInfo.ReportToGridStr, (Chr(13) & Chr(10)), "|")
                        AppGlobals.AppState.IndexCriteria.setReportToName(AppGlobals.AppState.GetReportFromByReportName(reportToValue))
                        AppGlobals.AppState.IndexCriteria.setReportToValue(reportToValue)
                    End If
                    ' The Using block disposes the dialog after its result has been read.
                    Using dlgPro As ReportPropertiesDialog = New ReportPropertiesDialog(TaskGrid, newItem, _isEditing)
                        dlgPro.ShowDialog()
                        If dlgPro.DialogResult = DialogResult.OK Then
                            ' The edited copy replaces TaskGrid's rows only when the dialog set
                            ' ReportToFlag.
                            If AppGlobals.AppState.ReportToFlag Then
                                AppGlobals.AppState.CopyGridView(AppGlobals.AppState.ReportGrid, TaskGrid)
                            End If
                            ' The old row is removed by report name, or by site URL for export
                            ' entries. SetCriteria then writes the edited criteria, and the last
                            ' row is selected afterwards.
                            If Not AppGlobals.AppInfo.FlagEditExport Then
                                RemoveRowsByName(AppGlobals.AppState.IndexCriteria.getReportName)
                            Else
                                RemoveRowsByName(AppGlobals.AppState.IndexCriteria.getSiteUrl)
                            End If
                            AppGlobals.AppState.SetCriteria(AppGlobals.AppState.IndexCriteria, TaskGrid)
                            TaskGrid.Rows(TaskGrid.RowCount - 1).Selected = True
                        End If
                    End Using
                    ' Wrapping and resizing run whether the dialog was confirmed or cancelled.
                    TaskGrid.Columns("Criteria").DefaultCellStyle.WrapMode = DataGridViewTriState.True
                    TaskGrid.AutoResizeColumns()
                    TaskGrid.AutoResizeRows()
                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Task", "ShowTaskDialog()", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Creates the task
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CreateTask2()
        ' intTaskID is handed to SaveTask and is not read again in this method.
        Dim intTaskID As Integer

        Try
            If (ValidateInput()) Then
                ' This assigns the form's own grid object, not a copy. SaveTask therefore reads
                ' the live rows.
                AppGlobals.AppState.ReportGrid = TaskGrid
                ' Nothing is saved unless CreateSchedule2 succeeds. If it fails, DialogResult
                ' stays unset and the form stays open.
                If (CreateSchedule2(False)) Then
                    If AppGlobals.AppState.SaveTask(intTaskID) Then
                        DialogResult = DialogResult.OK
                    Else
                        ' OK is set even when saving fails, so the modal form still closes after
                        ' the warning.
                        DialogResult = DialogResult.OK
                        MessageBox.Show("Unable to store the task properties into the database. Verify the log file.", AppGlobals.AppInfo.MsgTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    End If

                    TaskGrid.AutoResizeColumns()
                    TaskGrid.AutoResizeRows()
                End If
            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Task", "CreateTask()", ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Shows the dialog box for the user to enter the password.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function ShowPasswordDialog() As DialogResult
        ' Cancel is returned if constructing or showing the dialog throws.
        Dim dlgResult As DialogResult = DialogResult.Cancel
        Try
            Using dlgPass As New PasswordDialog(_connectionSettings)
                dlgResult = dlgPass.ShowDialog()
            End Using
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Task", "GetPassword()", ex.Message)
        End Try
        Return dlgResult
    End Function
    ''' <summary>
    ''' Deletes the corresponding report rows from the grid
    ''' </summary>
    ''' <param name="reportName"></param>
    ''' <remarks></remarks>
    Private Sub RemoveRowsByName(ByVal reportName As String)
        ' Each inner pass walks a ToList copy, so rows can be removed without breaking the
        ' enumeration. RowCount is read once, and the outer loop repeats the full scan that many
        ' times.
        For i As Integer = 0 To TaskGrid.RowCount - 1
            For Each row As DataGridViewRow In TaskGrid.Rows.Cast(Of DataGridViewRow)().ToList()
                ' Only column 0 is compared, so every row with a matching name is removed, not
                ' just the selected one.
                If (row.Cells(0).Value = reportName) Then
                    TaskGrid.Rows.Remove(row)
                End If
            Next
        Next

    End Sub

    ''' <summary>
    ''' Cell double click event handler for showing the task dialog
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub OnCellClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles TaskGrid.CellDoubleClick
        ' A double-click on the header row (RowIndex -1) opens nothing. A double-click on any data
        ' row opens the dialog for the selected row.
        If (e.RowIndex >= 0) Then
            ShowTaskDialog2(True)
        End If
    End Sub

    ''' <summary>
    ''' Enables or disables the report buttons.
    ''' </summary>
    ''' <param name="enableFlag"></param>
    ''' <remarks></remarks>
    Private Sub SetButtonsEnabled(ByVal enableFlag As Boolean)
        ' The three report buttons always change together. OnDeleteClick calls this with the
        ' result of its row count check.
        EditButton.Enabled = enableFlag
        RemoveButton.Enabled = enableFlag
        ViewReportButton.Enabled = enableFlag
    End Sub

#End Region

End Class
