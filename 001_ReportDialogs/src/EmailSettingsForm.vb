' Collects SMTP server, sender, recipients, subject, body and an export format, resolves recipient
' entries against Active Directory, then exports the current report to a file and mails it. Load
' fills the server and sender from saved settings and empties AppPaths.AppPaths.EmailByName, the
' map from an entry shown in the recipients box to the value sent for it. The Check Names buttons
' and Send resolve entries through ResolveDirectoryUser or RetrieveDirectoryUsers, which may open
' CheckNamesDialog and draw entries into the rich text box through AddItem. m_CheckNameEmailIDs
' remembers entries already checked without a match. Send builds strFinalToAddress from the map
' and filters it by address format, then SendReportsByEmail loads the data, exports, mails and
' deletes the file.
Imports System.IO
Imports System.Data.SqlClient
Imports Pelvera.Office.Application.Logging
Imports Pelvera.ReportViewer.Manager
Public Class EmailSettingsForm
  ''' <summary>
  ''' Shows a marquee-style "Checking Names..." status while the directory lookups run.
  ''' </summary>
  Private WithEvents statusUpdater As Pelvera.Office.Application.UI.ProcessStatusUpdater = New Pelvera.Office.Application.UI.ProcessStatusUpdater(False)
  ''' <summary>
  ''' Send copies the form inputs into these fields, and SendReportsByEmail reads them, so Send must
  ''' fill them before it calls the export.
  ''' </summary>
  Dim strSMTPServer As String = ""
  Dim strFromAddress As String = ""
  ''' <summary>
  ''' Semicolon-joined list of the recipient values actually mailed. Send builds it, and the Finally
  ''' block in SendReportsByEmail empties it, so each Send rebuilds it from the box.
  ''' </summary>
  Dim strFinalToAddress As String = ""
  Dim strEmailSubject As String = ""
  Dim strEmailBodyText As String = ""
  ''' <summary>
  ''' Set in SendReportsByEmail. The attachment path is the export folder plus the query name and
  ''' the lowercase extension.
  ''' </summary>
  Dim strExportFormat As String = ""
  Dim strAttachmentPath As String = ""
  Dim strFilePath As String = ""

  Dim resolvedAddresses As ArrayList
  Dim isChanged As Boolean = True
  ''' <summary>
  ''' Entries that were looked up and did not resolve. Send passes an entry found here through as
  ''' typed without a new lookup, and ToCheckNamesButton_Click skips querying it again.
  ''' </summary>
  Dim m_CheckNameEmailIDs As ArrayList = New ArrayList
  Public Sub New()
    MyBase.New()

    'This call is required by the Windows Form Designer.
    InitializeComponent()

    'Add any initialization after the InitializeComponent() call

  End Sub

  Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelButton.Click
    Me.Close()
  End Sub

  Private Sub EmailSettings_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
    m_CheckNameEmailIDs.Clear()
    If (Not m_CheckNameEmailIDs Is Nothing) Then m_CheckNameEmailIDs = Nothing
  End Sub

  'Loads the saved SMTP server name and sender address.
  Private Sub EmailSettings_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
    Try
      Dim strSenderAddress, strSMTPServerName As String
      strSMTPServerName = ""
      strSenderAddress = ""
      Dim strReportName = ""
      Dim strWhereCondition = ""
      Dim strDateCondition = ""
      Dim strStartDateCondition = ""
      Dim strEndDateCondition = ""
      Dim strOrderby = ""
      Dim strSiteURL = ""
      Dim strColumns = ""
      Dim strGroupBy = ""
      Dim intMaxRowsCount = 2
      Dim datLastSelectedDate As Date = #1/1/1111#
      Dim bLastSelectedFlag As Boolean = False
      ' ReadServerSettings fills its ByRef arguments from the saved settings. Only the SMTP server
      ' name and the sender address are used here; the other locals are discarded when Load ends.
      AppPaths.AppPaths.ReadServerSettings(strReportName, strWhereCondition, strDateCondition, strStartDateCondition, strEndDateCondition, strSMTPServerName, strSenderAddress, strOrderby, strSiteURL, strColumns, strGroupBy, intMaxRowsCount, datLastSelectedDate, bLastSelectedFlag)
      ' When a saved value is empty, the text box keeps whatever text it already holds.
      If (Not String.IsNullOrEmpty(strSMTPServerName)) Then

        'Populate saved smtp server name
        SmtpServerTextBox.Text = strSMTPServerName
      End If

      If (Not String.IsNullOrEmpty(strSenderAddress)) Then

        'Populate saved from address
        FromAddressTextBox.Text = strSenderAddress
      End If
      ' The map lives outside the form, so clearing it makes every recipient resolve again in this
      ' dialog instead of counting as resolved from an earlier one.
      AppPaths.AppPaths.EmailByName.Clear()

      ' Preselects the first export format so GetAttachmentFormat has a value. Any failure here is
      ' only logged and the form still opens.
      ExportFormatComboBox.SelectedIndex = 0

    Catch ex As Exception
      ErrorLog.ActiveErrorLogWriter.WriteToLog("CustomizeEmailSettings", "EmailSettings_Load()", ex.Message)
    End Try
  End Sub

  'Returns the recipient addresses sorted and without duplicates.
  Private Function getUniqueAddresses() As String
    ' Splits on ";", sorts, then keeps an entry only when it differs from the one before it, so
    ' only exact adjacent duplicates are dropped. For example "b;a;b" sorts to a,b,b and returns
    ' "a;b". "a;b;" splits to a,b,"" and sorts the empty entry first, which gives ";a;b". Spaces
    ' are not trimmed per entry, so "a; a" keeps both.
    Dim strUnique As String = ""
    Dim arry() As String
    Dim srNo As Integer
    Try
      arry = ToAddressTextBox.Text.Trim.Split(";")
      Array.Sort(arry)
      For srNo = 0 To arry.Length - 1
        If srNo = 0 Then
          strUnique = arry(0) & ";"
        ElseIf arry(srNo - 1) <> arry(srNo) Then
          strUnique = strUnique & arry(srNo) & ";"
        End If
      Next
      If strUnique.EndsWith(";") Then
        strUnique = strUnique.Remove(strUnique.Length - 1)
      End If
    Catch ex As Exception
      ErrorLog.ActiveErrorLogWriter.WriteToLog("EmailSettings", "getUniqueAddresses()", ex.Message)
    End Try
    Return strUnique
  End Function

  'Returns True if any recipient address has not been resolved.
  Private Function GetCheckedNameStatus() As Boolean
    ' Returns True when the box is non-empty and either the map has no keys or at least one
    ' de-duplicated entry is not a key. An entry is resolved here only when it appears as a map
    ' key, not as a value. Errors are logged and leave the result False.
    Dim bStatus As Boolean = False
    Dim arry() As String
    Dim srNo As Integer
    Try
      If Not String.IsNullOrEmpty(ToAddressTextBox.Text.Trim) Then
        Try
          If ToAddressTextBox.Text.Trim.Contains(";") Then
            arry = getUniqueAddresses().Trim.Split(";")
            If (Not AppPaths.AppPaths.EmailByName Is Nothing And AppPaths.AppPaths.EmailByName.Keys.Count > 0) Then
              For srNo = 0 To arry.Length - 1
                If Not AppPaths.AppPaths.EmailByName.ContainsKey(arry(srNo)) Then
                  bStatus = True
                End If
              Next
            Else
              bStatus = True
            End If
          Else
            If (Not AppPaths.AppPaths.EmailByName Is Nothing And AppPaths.AppPaths.EmailByName.Keys.Count > 0) Then
              If Not AppPaths.AppPaths.EmailByName.ContainsKey(ToAddressTextBox.Text.Trim) Then
                bStatus = True
              End If
            Else
              bStatus = True
            End If
          End If
        Catch ex As Exception
          ErrorLog.ActiveErrorLogWriter.WriteToLog("EmailSettings", "GetCheckedNameStatus()", ex.Message)
        End Try
      End If
    Catch ex As Exception
      ErrorLog.ActiveErrorLogWriter.WriteToLog("EmailSettings", "GetCheckedNameStatus()", ex.Message)
    End Try
    Return bStatus
  End Function

  'Handles the click event of the Send button. This function will 
  'verify whether all necessary information has been entered by 
  'the user to send an e-mail, resolves the recipients and 
  'calls the function that exports the report and sends the e-mail.
  Private Sub cmdSend_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SendButton.Click
    ' bChecked turns True when at least one entry will be sent without having been resolved.
    ' strReturnedToAddress collects the entries as they should be redrawn in the box.
    Dim bChecked As Boolean = False
    Dim strReturnedToAddress As String = ""
    Dim wAddress As String
    Try
      'Asks the user whether to proceed send email if invalid recipient(s) are found and asks to remove them or not.

      'if user not check name then user has choose ok for send email through invalid email id.
      strSMTPServer = SmtpServerTextBox.Text.Trim
      strFromAddress = FromAddressTextBox.Text.Trim
      strEmailSubject = SubjectTextBox.Text.Trim
      strEmailBodyText = BodyTextBox.Text.Trim
      strExportFormat = ExportFormatComboBox.Text
      strFinalToAddress = ""

      ' The nested checks run in order: SMTP server, sender present, sender format, recipients
      ' present. Each empty field shows its message and returns. An invalid sender format ends the
      ' method without a message from this method.
      If (Not String.IsNullOrEmpty(strSMTPServer)) Then
        If (Not String.IsNullOrEmpty(strFromAddress)) Then
          If (AppPaths.AppPaths.ValidateEmailAddress(strFromAddress, False)) Then
            If (Not String.IsNullOrEmpty(ToAddressTextBox.Text.Trim)) Then
              Dim arryTo() As String
              ' Several entries go through getUniqueAddresses, which sorts and de-duplicates them.
              ' A single entry is kept as typed. In the single case the array has two slots, and
              ' the second stays Nothing, so the empty check below skips it.
              If (ToAddressTextBox.Text.Trim.Contains(";")) Then
                Dim strEmailIDs As String = getUniqueAddresses()
                arryTo = strEmailIDs.Trim.Split(";")
              Else
                arryTo = New String(1) {}
                arryTo(0) = ToAddressTextBox.Text.Trim()
              End If
              Dim srNo As Integer = 0
              For srNo = 0 To arryTo.Length - 1
                Dim strDisplayName As String = ""
                Dim bCustomize As Boolean = False

                If (Not String.IsNullOrEmpty(arryTo(srNo))) Then
                  ' Each entry takes one of three paths. A map key or value sends its mapped
                  ' value. An entry already checked without a match is sent as typed and sets
                  ' bChecked. Anything else goes to a directory lookup.
                  If (AppPaths.AppPaths.EmailByName.Keys.Count > 0) Then
                    If (AppPaths.AppPaths.EmailByName.ContainsKey(arryTo(srNo)) Or AppPaths.AppPaths.EmailByName.ContainsValue(arryTo(srNo))) Then
                      strDisplayName = AppPaths.AppPaths.EmailByName.Item(arryTo(srNo))
                      strFinalToAddress = strFinalToAddress & strDisplayName & ";"
                      strReturnedToAddress = strReturnedToAddress & arryTo(srNo) & ";"
                    Else
                      If (Not m_CheckNameEmailIDs.Contains(arryTo(srNo))) Then
                        bCustomize = True
                      Else
                        bChecked = True
                        strFinalToAddress = strFinalToAddress & arryTo(srNo) & ";"
                        strReturnedToAddress = strReturnedToAddress & arryTo(srNo) & ";"
                      End If

                    End If
                  Else
                    If (Not m_CheckNameEmailIDs.Contains(arryTo(srNo))) Then
                      bCustomize = True
                    Else
                      bChecked = True
                      strFinalToAddress = strFinalToAddress & arryTo(srNo) & ";"
                      strReturnedToAddress = strReturnedToAddress & arryTo(srNo) & ";"
                    End If
                  End If

                  ' The entry is recorded as checked before the lookup, so a later Send passes it
                  ' through instead of querying again.
                  If (bCustomize) Then
                    If (Not Me.m_CheckNameEmailIDs.Contains(arryTo(srNo))) Then
                      Me.m_CheckNameEmailIDs.Add(arryTo(srNo))
                    End If
                    wAddress = ""

                    ' RetrieveDirectoryUsers draws resolved entries back into the box through
                    ' AddItem, so the typed text is removed first. Replace removes every
                    ' occurrence of that text from the box, not only this entry.
                    ToAddressTextBox.Text = ToAddressTextBox.Text.Replace(arryTo(srNo), "")
                    wAddress = RetrieveDirectoryUsers(arryTo(srNo).Trim)

                    ' An empty result comes from a lookup error or from the dialog being confirmed
                    ' without a choice. In that case the entry is left out of the final list.
                    If (Not String.IsNullOrEmpty(wAddress)) Then
                      ' When the lookup result is a map key, its mapped value is sent. Otherwise
                      ' the result itself is sent, and it counts as unresolved.
                      If (AppPaths.AppPaths.EmailByName.ContainsKey(wAddress.Trim) Or AppPaths.AppPaths.EmailByName.ContainsValue(wAddress.Trim)) Then
                        strDisplayName = AppPaths.AppPaths.EmailByName.Item(wAddress.Trim)
                        strFinalToAddress = strFinalToAddress & strDisplayName & ";"
                        strReturnedToAddress = strReturnedToAddress & wAddress.Trim & ";"
                      Else
                        strFinalToAddress = strFinalToAddress & wAddress & ";"
                        strReturnedToAddress = strReturnedToAddress & wAddress.Trim & ";"
                        bChecked = True
                      End If
                    End If
                  End If
                End If
              Next

              ' The box is redrawn from the returned entries, with mapped ones underlined and the
              ' rest red, before the user is asked whether to continue. MessageBox.Show returns a
              ' DialogResult, and DialogResult.No and MsgBoxResult.No share the value 7, so the
              ' comparison holds through the implicit enum conversion.
              If bChecked Then
                ToAddressTextBox.Text = ""
                PopulateAddress(strReturnedToAddress)
                Dim result As MsgBoxResult = MessageBox.Show("Some email accounts could not be resolved." + vbCrLf + "Do you want to proceed anyway?", AppPaths.AppPaths.GetAppIdentity().productName, MessageBoxButtons.YesNo, MessageBoxIcon.Information)
                If result = MsgBoxResult.No Then
                  ErrorLog.ActiveErrorLogWriter.WriteToLog("EmailSettings", "cmdSend_Click()", "Cancel Email=" & strReturnedToAddress)
                  Return

                Else
                  ErrorLog.ActiveErrorLogWriter.WriteToLog("EmailSettings", "cmdSend_Click()", "Send in anyway=" & strFinalToAddress)
                End If
              End If
              If Not String.IsNullOrEmpty(strFinalToAddress) Then
                ' Export needs the server settings file under the data directory. Without it the
                ' user gets a message, and the dialog stays open with the recipients already
                ' redrawn.
                If Not IO.File.Exists(AppPaths.AppPaths.DataDirectory & "\ARKSPSettings\ServerSettings.xml") Then

                  MessageBox.Show("SQL Server Settings File '" & AppPaths.AppPaths.DataDirectory & "\ARKSPSettings\ServerSettings.xml' does not exist." & vbCrLf & "Go To Tools menu and click SQL Server Login settings to enter settings.", AppPaths.AppPaths.GetAppIdentity().productName, MessageBoxButtons.OK, MessageBoxIcon.Information)

                Else
                  Dim strFinalToAddress1 As String = strFinalToAddress
                  Dim strFinalToAddressWrong As String = ""
                  strFinalToAddress = ""
                  For Each strFinalValidToAddress As String In strFinalToAddress1.Split(";")
                    If AppPaths.AppPaths.ValidateEmailAddress(strFinalValidToAddress, False) Then
                      strFinalToAddress = strFinalToAddress & strFinalValidToAddress & ";"
                    Else
                      strFinalToAddressWrong = strFinalToAddressWrong & strFinalValidToAddress & ";"
                    End If
                  Next
                  If (Not String.IsNullOrEmpty(strFinalToAddress)) Then
                    ' The trailing separator is removed only so that the rejected list reads
                    ' cleanly in the message box.
                    If strFinalToAddressWrong.EndsWith(";") Then
                      strFinalToAddressWrong = strFinalToAddressWrong.Remove(strFinalToAddressWrong.Length - 1)
                    End If
                    If (Not String.IsNullOrEmpty(strFinalToAddressWrong)) Then
                      MessageBox.Show("E-mail will not be sent to following recipients as they do not have valid e-mail address format." + vbCrLf + vbTab + strFinalToAddressWrong, AppPaths.AppPaths.GetAppIdentity().productName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                    strFinalToAddressWrong = ""
                    'Exports the report and sends it by e-mail.
                    SendReportsByEmail()
                  Else
                    MessageBox.Show("None of Recipients Address has valid e-mail address format.", AppPaths.AppPaths.GetAppIdentity().productName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Return
                  End If
                  strFinalToAddress1 = ""
                  ' OK is set once SendReportsByEmail returns. A failed export or send makes it
                  ' throw, so the dialog then stays open.
                  Me.DialogResult = Windows.Forms.DialogResult.OK
                  Me.Close()
                End If


              Else
                ' No entry produced a recipient, for example when every lookup returned empty. The
                ' box text is put back as one red entry, and the message depends on whether that
                ' text was empty.
                Dim Value As String = ToAddressTextBox.Text

                ToAddressTextBox.Text = ""
                AddItem(Value, False, "", "")
                If String.IsNullOrEmpty(Value) Then
                  MessageBox.Show("Recipients Address should not be empty.", AppPaths.AppPaths.GetAppIdentity().productName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                  Return
                Else
                  MessageBox.Show("Recipients Address has not been resolved.", AppPaths.AppPaths.GetAppIdentity().productName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                  Return
                End If
              End If
            Else
              MessageBox.Show("Recipients Address should not be empty.", AppPaths.AppPaths.GetAppIdentity().productName, MessageBoxButtons.OK, MessageBoxIcon.Information)
              Return
            End If
          End If

        Else
          MessageBox.Show("Sender Address should not be empty.", AppPaths.AppPaths.GetAppIdentity().productName, MessageBoxButtons.OK, MessageBoxIcon.Information)
          Return
        End If

      Else
        MessageBox.Show("SMTP Server name should not be empty.", AppPaths.AppPaths.GetAppIdentity().productName, MessageBoxButtons.OK, MessageBoxIcon.Information)
        Return
      End If
    Catch ex As Exception
      ' This also catches the exception that SendReportsByEmail rethrows, so a failed send skips
      ' setting OK and closing. The user has already seen the failure message by then.
      ErrorLog.ActiveErrorLogWriter.WriteToLog("EmailSettings", "cmdSend_Click()", ex.Message)
    End Try

  End Sub

  ''' <summary>
  ''' Splits the list and redraws each non-empty entry. An entry is underlined when it is a map key
  ''' or value, and red otherwise. The box is expected to be emptied by the caller first, because
  ''' AddItem appends at the caret.
  ''' </summary>
  Private Function PopulateAddress(ByVal ToAddress As String) As Boolean
    Dim arry() As String
    If (ToAddress.Trim.Contains(";")) Then
      arry = ToAddress.Trim.Split(";")
    Else
      arry = New String(1) {}
      arry(0) = ToAddress
    End If
    Dim srNo As Integer = 0
    For srNo = 0 To arry.Length - 1
      If Not String.IsNullOrEmpty(arry(srNo)) Then
        If AppPaths.AppPaths.EmailByName.Keys.Count > 0 Then
          If AppPaths.AppPaths.EmailByName.ContainsKey(arry(srNo)) Or AppPaths.AppPaths.EmailByName.ContainsValue(arry(srNo)) Then
            AddItem(arry(srNo), True, "", "")
          Else
            AddItem(arry(srNo), False, "", "")
          End If
        Else
          AddItem(arry(srNo), False, "", "")
        End If

      End If

    Next


  End Function

    'Retrieves the attachment format from the combobox and returns it.
    Private Function GetAttachmentFormat() As String
        ' Maps the combobox text to the lowercase extension used for both the export and the
        ' attachment path; for example "PDF" gives "pdf". Text that matches no case is returned
        ' unchanged. Empty text is logged but still returned.
        Dim sExportFormat = ExportFormatComboBox.Text.Trim()
        Dim sFormat As String = sExportFormat
        Select Case sFormat
            Case "MDB"
                sExportFormat = "mdb"
            Case "PDF"
                sExportFormat = "pdf"
            Case "TIFF"
                sExportFormat = "tiff"
            Case "CSV"
                sExportFormat = "csv"
            Case "XLS"
                sExportFormat = "xls"
            Case "HTML"
                sExportFormat = "html"
        End Select
        If sExportFormat = "" Then
            ErrorLog.ActiveErrorLogWriter.WriteToLog("", "GetAttachmentFormat()", " Attachment format is empty." + vbTab + AppPaths.AppPaths.strQueryName)
        End If
        Return sExportFormat
    End Function

    'Creates the SQL Connection and verifies it.
    'Fetches data and creates datatable Calls inbuilt function
    'for exporting the report.
    Private Sub SendReportsByEmail()

        ' The steps run in order: open the connection, load the data table, build the viewer with
        ' headers, create and load the report, export to a file, mail it, delete the file, and
        ' finally check the send status. Every later step depends on the file that the export
        ' writes.
        Dim sqlConn As New SqlConnection
        Dim dt As DataTable = Nothing
        Dim reportviewer As Main = Nothing
        Me.Cursor = Cursors.WaitCursor
        Try

            ' When the connection is Nothing or not open, or the data table is Nothing, the method
            ' returns without exporting or sending.
            sqlConn = AppPaths.DatabaseHelper.OpenConnection(AppPaths.AppPaths.GetConnectionInfo().ServerName, False, "", "ExportButton_Click")
            If Not sqlConn Is Nothing Then
                If sqlConn.State = ConnectionState.Open Then

                    dt = AppPaths.DatabaseHelper.GetDataTable(GridDisplayFunctions2.SourceName, sqlConn, "QR Email Export")
                    If (dt Is Nothing) Then
                        Exit Sub
                    End If
                    reportviewer = New Pelvera.ReportViewer.Manager.Main(AppPaths.AppPaths.GetAppIdentity().companyName, _
                        AppPaths.AppPaths.GetAppIdentity().primaryContact, _
                        AppPaths.AppPaths.GetAppIdentity().productName, _
                        AppPaths.AppPaths.GetConnectionInfo().DatabaseName, _
                        IO.Path.Combine(AppPaths.AppPaths.DataDirectory, "log\arksperrorlog.txt"), _
                        AppPaths.AppPaths.GetAppIdentity().isEvaluation, _
                        AppPaths.AppPaths.GetAppIdentity().productVersion, _
                        AppPaths.AppPaths.GetAppIdentity().maxRecordCount, False, False, True, False)
                    reportviewer.AddReportHeader("Server Name", System.Environment.MachineName)
                    reportviewer.AddReportHeader("Report Category", AppPaths.AppPaths.strReportCategory)
                    reportviewer.AddReportHeader("Report Name", AppPaths.AppPaths.strQueryName)
                    reportviewer.AddReportHeader("Scope", AppPaths.AppPaths.strScope)
                    reportviewer.AddReportHeader("URL", AppPaths.AppPaths.strSiteURL)
                    ' Date-range reports get a range header. With the last-days option and
                    ' dateIntervalValue 30 it reads "Last 30 days". Otherwise it shows the start
                    ' and end dates. Some of these reports also show the deployment date.
                    If (AppPaths.GroupByOptionsProvider.IsDateRangeReport(AppPaths.AppPaths.strQueryName)) Then
                        If (AppPaths.AppPaths.IsLastDateCheckBox) Then
                            reportviewer.AddReportHeader("Date range", "Last " & AppPaths.AppPaths.dateIntervalValue & " days")
                        Else
                            reportviewer.AddReportHeader("Date range", "Between " & AppPaths.AppPaths.reportStartDate.Date & " and " & AppPaths.AppPaths.reportEndDate.Date)
                        End If

                        If (AppPaths.GroupByOptionsProvider.IsDataSinceReport(AppPaths.AppPaths.strQueryName)) Then
                            reportviewer.AddReportHeader("Data available since", CStr(AppPaths.AppPaths.deploymentDate))
                        End If
                    End If

                    Dim recordCount As Integer

                    ' An empty table gets no record-count header. In evaluation mode the header is
                    ' capped at maxRecordCount, so 500 rows with a cap of 100 show "100".
                    If (Not dt Is Nothing) Then
                        recordCount = 0

                        recordCount = dt.Rows.Count
                        If recordCount > 0 Then
                            If AppPaths.AppPaths.GetAppIdentity().isEvaluation Then
                                If recordCount > AppPaths.AppPaths.GetAppIdentity().maxRecordCount Then
                                    recordCount = AppPaths.AppPaths.GetAppIdentity().maxRecordCount
                                End If
                            End If
                            reportviewer.AddReportHeader("Number of records", CStr(recordCount))
                        End If
                    End If
                    reportviewer.CreateReportUsingDataTable(dt)
                    reportviewer.LoadReportViewer()

                    ' The attachment path is built from the same folder, query name and format
                    ' that are passed to Export, so it names the file the export writes.
                    strFilePath = AppPaths.AppPaths.DataDirectory & "\Export"

                    strExportFormat = GetAttachmentFormat()

                    strAttachmentPath = strFilePath & "\" & AppPaths.AppPaths.strQueryName & "." & strExportFormat

                    reportviewer.Export(strFilePath, AppPaths.AppPaths.strQueryName, strExportFormat, True, "")

                    ' In the zip case SendMail also receives a zip path beside the export.
                    ' Directory.Delete without the recursive flag removes only an empty folder,
                    ' and any failure there is ignored.
                    If ZipCheckBox.Checked Then

                        AppPaths.AppPaths.EmailSendStatus = AppPaths.AppPaths.SendMail(strFromAddress, strFinalToAddress, strEmailSubject, strEmailBodyText, String.Empty, strSMTPServer, strAttachmentPath, strFilePath & "\" & AppPaths.AppPaths.strQueryName & ".zip", "")

                        Try
                            System.IO.Directory.Delete(strFilePath & "\" & AppPaths.AppPaths.strQueryName)
                        Catch ex As Exception

                        End Try
                    Else
                        AppPaths.AppPaths.EmailSendStatus = AppPaths.AppPaths.SendMail(strFromAddress, strFinalToAddress, strEmailSubject, strEmailBodyText, String.Empty, strSMTPServer, strAttachmentPath, "", "")

                    End If

                    ' The exported file is removed before the status check, so it is deleted
                    ' whether or not the mail went out.
                    If File.Exists(strAttachmentPath) Then

                        File.Delete(strAttachmentPath)
                    End If
                    ' SendMail and Export log their errors and return False instead of throwing.
                    If Not CBool(AppPaths.AppPaths.EmailSendStatus) Then Throw New ApplicationException("The report could not be exported or the e-mail could not be sent.")
                    Me.Cursor = Cursors.Default
                End If

            End If

        Catch ex As Exception
            ' The cursor is reset and the user is told before rethrowing, so cmdSend_Click does
            ' not set OK or close the dialog.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("EmailSettings", "SendReportByEmail()", ex.Message)
            Me.Cursor = Cursors.Default
            MessageBox.Show("E-mail could not be sent.", AppPaths.AppPaths.GetAppIdentity().productName, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Throw
        Finally
            ' Runs on every path, so the next Send must rebuild the recipient list from the box.
            strFinalToAddress = ""
            If Not dt Is Nothing Then dt = Nothing
            If Not sqlConn Is Nothing Then
                sqlConn.Close()
                sqlConn = Nothing
            End If

            If reportviewer IsNot Nothing Then
                reportviewer = Nothing
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Resolves the sender through CheckName. A result replaces the text in black. An empty result
    ''' clears the box when ABORT_OPERATION is set, and otherwise marks the text red.
    ''' </summary>
    Private Sub FromCheckNameButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FromCheckNameButton.Click
        Dim wAddress As String = ""

        Try
            wAddress = FromAddressTextBox.Text.Trim
            If (Not String.IsNullOrEmpty(wAddress)) Then
                wAddress = CheckName(wAddress)
                If Not String.IsNullOrEmpty(wAddress) Then
                    FromAddressTextBox.ForeColor = Color.Black
                    FromAddressTextBox.Text = wAddress
                Else
                    If AppPaths.AppPaths.ABORT_OPERATION Then
                        FromAddressTextBox.ForeColor = Color.Black
                        FromAddressTextBox.Text = ""
                    Else
                        FromAddressTextBox.ForeColor = Color.Red
                    End If

                End If
            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("EmailSettings", "FromCheckNameButton_Click()", ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' The box is emptied first, and every entry is redrawn by AddItem. Resolved entries are
    ''' underlined and stored in the map; unresolved ones are drawn red and recorded in
    ''' m_CheckNameEmailIDs.
    ''' </summary>
    Private Sub ToCheckNamesButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToCheckNamesButton.Click

        Dim wAddress As String = ""
        wAddress = ToAddressTextBox.Text.Trim
        ToAddressTextBox.Text = ""
        If (Not String.IsNullOrEmpty(wAddress)) Then

            Try
                If (wAddress.Contains(";")) Then
                    For Each str As String In wAddress.Split(";")
                        If Not String.IsNullOrEmpty(str) Then
                            Dim bChecked As Boolean = False
                            Dim mailid As String = ""
                            Dim checkedata As String = ""
                            ' The directory is queried for every entry that is not already in the
                            ' list of entries checked without a match.
                            If (Not m_CheckNameEmailIDs Is Nothing AndAlso m_CheckNameEmailIDs.Count > 0) Then

                                If Not m_CheckNameEmailIDs.Contains(str) Then
                                    checkedata = ResolveDirectoryUser(str, bChecked, mailid)
                                Else
                                    checkedata = str
                                End If

                            Else
                                checkedata = ResolveDirectoryUser(str, bChecked, mailid)

                            End If

                            ' A resolved lookup stores the returned display text with the value
                            ' from the lookup. An unresolved result keeps the entry as typed
                            ' rather than the returned text.
                            If Not String.IsNullOrEmpty(checkedata) Then
                                If bChecked Then
                                    AddItem(checkedata, True, mailid, "")
                                Else

                                    If Not m_CheckNameEmailIDs.Contains(str) Then
                                        m_CheckNameEmailIDs.Add(str)
                                    End If

                                    AddItem(str, False, mailid, "")
                                End If

                            Else
                                If Not m_CheckNameEmailIDs.Contains(str) Then
                                    m_CheckNameEmailIDs.Add(str)
                                End If
                                AddItem(str, False, mailid, "")
                            End If

                        End If
                    Next

                Else
                    ' A single entry is always queried, even when it was already recorded as
                    ' checked.
                    Dim bChecked As Boolean = False
                    Dim mailid As String = ""
                    Dim checkedata As String = ""
                    checkedata = ResolveDirectoryUser(wAddress, bChecked, mailid)
                    If Not String.IsNullOrEmpty(checkedata) Then
                        If bChecked Then
                            AddItem(checkedata, True, mailid, "")
                        Else
                            If Not m_CheckNameEmailIDs.Contains(wAddress) Then
                                m_CheckNameEmailIDs.Add(wAddress)
                            End If
                            AddItem(wAddress, False, mailid, "")
                        End If


                    Else
                        If Not m_CheckNameEmailIDs.Contains(wAddress) Then
                            m_CheckNameEmailIDs.Add(wAddress)
                        End If
                        AddItem(wAddress, False, mailid, "")

                    End If
                End If


            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("EmailSettings", "ToCheckNamesButton_Click()", ex.Message)
            End Try
        End If
    End Sub

    'Resolves the given name against the directory and returns the result.
    Private Function CheckName(Optional ByRef name As String = "", Optional ByRef checkedName As String = "") As String
        Try
            If Not String.IsNullOrEmpty(name) Then
                name = RetrieveDirectoryUsers(name)
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("EmailSettings", "CheckName()", ex.Message)
        End Try
        Return name
    End Function

    'Appends an address to the recipients box: resolved addresses are
    'underlined, unresolved ones are shown in red.
    Public Sub AddItem(ByVal item As String, ByVal bChecked As Boolean, Optional ByVal checkedName As String = "", Optional ByVal origEmailAddress As String = "")
        ' Writes at the current caret through SelectedText, so callers empty the box or place the
        ' caret first. A checked item adds the pair item to checkedName only if the item is not
        ' already a key, so the first mapping stays. For example AddItem("Ann Lee", True, "x")
        ' maps "Ann Lee" to "x" and appends underlined "Ann Lee" and then ";".
        Try
            If Not String.IsNullOrEmpty(item) Then
                If bChecked Then
                    If Not AppPaths.AppPaths.EmailByName.ContainsKey(item) Then
                        AppPaths.AppPaths.EmailByName.Add(item, checkedName)
                    End If
                    ToAddressTextBox.SelectionFont = New Font("Arial", 8, FontStyle.Underline)
                    ToAddressTextBox.SelectionColor = Color.Black
                    ToAddressTextBox.SelectedText = item
                    ToAddressTextBox.SelectionFont = New Font("Arial", 8, FontStyle.Regular)
                    ToAddressTextBox.SelectionColor = Color.Black
                    ToAddressTextBox.SelectedText = ";"
                Else
                    ' An unchecked item and its separator are both drawn red with the font left as
                    ' it is.
                    ToAddressTextBox.SelectionColor = Color.Red
                    ToAddressTextBox.SelectedText = item
                    ToAddressTextBox.SelectedText = ";"
                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("EmailSettings", "AddItems()", ex.Message)
        End Try
    End Sub

    'Queries Active Directory for each name or e-mail address in the list,
    'adds the resolved entries to the recipients box and returns the display names.
    Public Function RetrieveDirectoryUsers(ByVal name As String) As String
        ' The result is a semicolon-joined list of one display name per non-empty entry, with no
        ' trailing separator. The lookup also draws entries into the recipients box through
        ' AddItem. It returns "" when any step throws.
        Dim adapter As OleDb.OleDbDataAdapter
        Dim Result As String
        Dim connString As String
        Dim connection As OleDb.OleDbConnection = Nothing
        Dim delimiter As Char = ";"c
        Dim ResultSet As DataSet
        Dim resultTable As DataTable
        Dim SrNo As Integer
        Dim root As Object
        Dim query As String
        Dim returndnc As String
        RetrieveDirectoryUsers = ""
        Result = ""
        connString = ""
        SrNo = 0
        returndnc = ""
        Dim strEmailIDs As String = ""
        Try
            statusUpdater.OnProcessStatusUpdate("Checking Names...")
            ' Select the visual style of the progress bar
            statusUpdater.MarqueeStyle = True


            connString = "Provider=ADsDSOObject;Data Source=Active Directory Provider"
            connection = New OleDb.OleDbConnection(connString)
            connection.Open()

            root = GetObject("LDAP://RootDSE")
            returndnc = root.Get("RootDomainNamingContext")


            returndnc = "LDAP://" & returndnc
            If Not String.IsNullOrEmpty(name) Then
                Dim arry As String = name

                ' Each ";"-separated part is looked up on its own.
                For Each str As String In arry.Split(delimiter)

                    Dim displayName As String = ""
                    Dim emailID As String = ""
                    Dim CheckCustomizeName As Boolean = True
                    If Not String.IsNullOrEmpty(str) Then
                        If (str.Contains("@")) Then

                            ' An entry containing "@" is matched on mail, and any other entry on
                            ' Name. The trailing * makes the match a prefix, so "ann" finds names
                            ' starting with ann. Quotes are doubled, so "o'neil" becomes
                            ' 'o''neil*' and stays inside the literal.
                            query = "Select Name,mail from '" & returndnc & "' where objectcategory ='user' and objectclass='user' and mail='" & str.Replace("'", "''") & "*'"
                        Else
                            query = "Select Name,mail from '" & returndnc & "' where objectcategory ='user' and objectclass='user' and Name='" & str.Replace("'", "''") & "*'"
                        End If


                        adapter = New OleDb.OleDbDataAdapter(query, connection)

                        ResultSet = New DataSet

                        ' Fill opens a closed connection itself and closes it again, so later
                        ' entries still run after the Close below.
                        adapter.Fill(ResultSet, "ADUsers")
                        connection.Close()
                        resultTable = ResultSet.Tables("ADUsers")

                        ' Exactly one row resolves the entry at once. It is drawn underlined, with
                        ' Name as the shown text and the first column as the stored value.
                        If (resultTable.Rows.Count > 0 And resultTable.Rows.Count < 2) Then

                            For Each row As DataRow In resultTable.Rows
                                emailID = row(0).ToString

                                If Not String.IsNullOrEmpty(emailID) Then
                                    displayName = row("Name")
                                    AddItem(displayName, True, emailID, str)
                                End If


                            Next
                        ElseIf (resultTable.Rows.Count >= 2) Then
                            ' With several rows, an exact Name match wins and no dialog opens.
                            ' Otherwise each row adds "Name [first column];" to the candidate list
                            ' for the dialog. If no candidates are collected, the first row's
                            ' combined text is returned.
                            displayName = resultTable.Rows(0)("Name") & " [" & resultTable.Rows(0)(0) & "]"
                            For Each row As DataRow In resultTable.Rows
                                emailID = row(0).ToString
                                If (row("Name").ToString = str) Then
                                    CheckCustomizeName = False
                                    AddItem(str, True, emailID, str)
                                    Exit For
                                Else
                                    If Not String.IsNullOrEmpty(emailID) Then
                                        strEmailIDs = strEmailIDs & row("Name") & " [" & row(0) & "];"

                                    End If
                                End If

                            Next

                            If (strEmailIDs.EndsWith(";")) Then
                                strEmailIDs.Remove(strEmailIDs.Length - 1, 1)
                            End If

                        Else
                            displayName = str


                        End If
                        ' The dialog opens when several rows had no exact match, or when nothing
                        ' was found. A single match or an exact match skips it and just appends
                        ' the display name.
                        If CheckCustomizeName Then
                            If ((resultTable.Rows.Count >= 2 And strEmailIDs.Contains(";")) Or resultTable.Rows.Count = 0) Then
                                Dim frmCustomize As New CheckNamesDialog(strEmailIDs, str)
                                frmCustomize.ShowDialog()
                                ' OK with a choice appends the picked name. OK without a choice
                                ' appends nothing and sets ABORT_OPERATION. Any other close
                                ' appends the typed entry and draws it red.
                                If (frmCustomize.DialogResult = Windows.Forms.DialogResult.OK) Then
                                    If (frmCustomize.UseChange) Then

                                        displayName = frmCustomize.ResolvedName
                                        RetrieveDirectoryUsers = RetrieveDirectoryUsers & displayName & ";"
                                        ' CheckNamesDialog has already mapped the picked name to its
                                        ' address in EmailByName, and AddItem keeps that mapping.
                                        AddItem(displayName, True, "", "")
                                    Else
                                        RetrieveDirectoryUsers = RetrieveDirectoryUsers
                                        AppPaths.AppPaths.ABORT_OPERATION = True
                                    End If
                                    frmCustomize.ResolvedName = ""
                                    strEmailIDs = ""
                                    frmCustomize.Dispose()
                                    frmCustomize = Nothing

                                Else
                                    displayName = str
                                    RetrieveDirectoryUsers = RetrieveDirectoryUsers & displayName & ";"
                                    AddItem(displayName, False, "", "")
                                    frmCustomize.Dispose()
                                End If

                            Else


                                RetrieveDirectoryUsers = RetrieveDirectoryUsers & displayName & ";"

                            End If
                        Else
                            strEmailIDs = ""
                            displayName = str

                            RetrieveDirectoryUsers = RetrieveDirectoryUsers & displayName & ";"

                        End If
                        ResultSet = Nothing
                        resultTable = Nothing

                    End If
                Next

                ' Removes the final separator so that callers can split or compare the result
                ' directly.
                If Not String.IsNullOrEmpty(RetrieveDirectoryUsers) Then
                    If RetrieveDirectoryUsers.EndsWith(";") Then
                        RetrieveDirectoryUsers = RetrieveDirectoryUsers.Remove(RetrieveDirectoryUsers.Length - 1, 1)
                    End If
                End If

            End If

            statusUpdater.MarqueeStyle = False

        Catch ex As Exception
            ' The marquee is switched off on both the normal and the error path.
            statusUpdater.MarqueeStyle = False
            RetrieveDirectoryUsers = ""
            ErrorLog.ActiveErrorLogWriter.WriteToLog("EmailSettings", "RetrieveActiveDirectoryUsers()", ex.Message)

        Finally
            If connection IsNot Nothing Then connection.Dispose()
        End Try
    End Function

    'Queries Active Directory for each name or e-mail address in the list
    'and returns the display names; bChecked reports whether a name was resolved.
    Public Function ResolveDirectoryUser(ByVal name As String, Optional ByRef bChecked As Boolean = False, Optional ByRef checkedName As String = "") As String
        ' Runs the same directory query and dialog flow as RetrieveDirectoryUsers but draws
        ' nothing. It reports through ByRef arguments: bChecked turns True when a row or a dialog
        ' choice resolves the entry, and checkedName holds a row's first column. checkedName is
        ' reset for each entry, so with several entries it ends with the last entry's value.
        Dim adapter As OleDb.OleDbDataAdapter
        Dim Result As String
        Dim connString As String
        Dim connection As OleDb.OleDbConnection = Nothing
        Dim delimiter As Char = ";"c
        Dim ResultSet As DataSet
        Dim resultTable As DataTable
        Dim SrNo As Integer
        Dim root As Object
        Dim query As String
        Dim returndnc As String
        ResolveDirectoryUser = ""
        Result = ""
        connString = ""
        SrNo = 0
        returndnc = ""
        Dim strEmailIDs As String = ""
        Try
            statusUpdater.OnProcessStatusUpdate("Checking Names...")
            ' Select the visual style of the progress bar
            statusUpdater.MarqueeStyle = True


            connString = "Provider=ADsDSOObject;Data Source=Active Directory Provider"
            connection = New OleDb.OleDbConnection(connString)
            connection.Open()

            root = GetObject("LDAP://RootDSE")
            returndnc = root.Get("RootDomainNamingContext")


            returndnc = "LDAP://" & returndnc
            If Not String.IsNullOrEmpty(name) Then
                Dim arry As String = name
                For Each str As String In arry.Split(delimiter)
                    Dim displayName As String = ""
                    checkedName = ""
                    Dim CheckCustomizeName As Boolean = True
                    If Not String.IsNullOrEmpty(str) Then
                        If (str.Contains("@")) Then

                            query = "Select Name,mail from '" & returndnc & "' where objectcategory ='user' and objectclass='user' and mail='" & str.Replace("'", "''") & "*'"
                        Else
                            query = "Select Name,mail from '" & returndnc & "' where objectcategory ='user' and objectclass='user' and Name='" & str.Replace("'", "''") & "*'"
                        End If


                        adapter = New OleDb.OleDbDataAdapter(query, connection)

                        ResultSet = New DataSet

                        adapter.Fill(ResultSet, "ADUsers")
                        connection.Close()
                        resultTable = ResultSet.Tables("ADUsers")

                        ' Exactly one row resolves the entry. Its Name becomes the display text,
                        ' and its first column goes to checkedName.
                        If (resultTable.Rows.Count > 0 And resultTable.Rows.Count < 2) Then

                            For Each row As DataRow In resultTable.Rows
                                checkedName = row(0).ToString

                                If Not String.IsNullOrEmpty(checkedName) Then
                                    displayName = row("Name")
                                    bChecked = True

                                    checkedName = checkedName
                                End If


                            Next
                        ElseIf (resultTable.Rows.Count >= 2) Then
                            displayName = resultTable.Rows(0)("Name") & " [" & resultTable.Rows(0)(0) & "]"

                            For Each row As DataRow In resultTable.Rows
                                checkedName = row(0).ToString
                                If (row("Name").ToString = str) Then
                                    CheckCustomizeName = False
                                    bChecked = True

                                    checkedName = checkedName
                                    Exit For
                                Else
                                    If Not String.IsNullOrEmpty(checkedName) Then
                                        strEmailIDs = strEmailIDs & row("Name") & " [" & row(0) & "];"

                                    End If
                                End If

                            Next

                            If (strEmailIDs.EndsWith(";")) Then
                                strEmailIDs.Remove(strEmailIDs.Length - 1, 1)
                            End If

                        Else
                            displayName = str

                        End If
                        ' OK with a choice returns the picked name and sets bChecked. OK without a
                        ' choice returns nothing for the entry and sets ABORT_OPERATION. Any other
                        ' close returns the typed entry with bChecked False, and the caller then
                        ' draws it red.
                        If CheckCustomizeName Then
                            If ((resultTable.Rows.Count >= 2 And strEmailIDs.Contains(";")) Or resultTable.Rows.Count = 0) Then
                                Dim frmCustomize As New CheckNamesDialog(strEmailIDs, str)
                                frmCustomize.ShowDialog()
                                If (frmCustomize.DialogResult = Windows.Forms.DialogResult.OK) Then
                                    If (frmCustomize.UseChange) Then
                                        displayName = frmCustomize.ResolvedName
                                        ResolveDirectoryUser = ResolveDirectoryUser & displayName & ";"
                                        bChecked = True
                                    Else
                                        ResolveDirectoryUser = ResolveDirectoryUser
                                        AppPaths.AppPaths.ABORT_OPERATION = True
                                    End If
                                    frmCustomize.ResolvedName = ""
                                    strEmailIDs = ""
                                    frmCustomize.Dispose()
                                    frmCustomize = Nothing

                                Else
                                    displayName = str
                                    ResolveDirectoryUser = ResolveDirectoryUser & displayName & ";"
                                    bChecked = False
                                    frmCustomize.Dispose()
                                End If

                            Else
                                ResolveDirectoryUser = ResolveDirectoryUser & displayName & ";"

                            End If
                        Else
                            strEmailIDs = ""
                            displayName = str
                            ResolveDirectoryUser = ResolveDirectoryUser & displayName & ";"
                        End If
                        ResultSet = Nothing
                        resultTable = Nothing

                    End If

                Next

                If Not String.IsNullOrEmpty(ResolveDirectoryUser) Then
                    If ResolveDirectoryUser.EndsWith(";") Then
                        ResolveDirectoryUser = ResolveDirectoryUser.Remove(ResolveDirectoryUser.Length - 1, 1)
                    End If
                End If

            End If

            statusUpdater.MarqueeStyle = False

        Catch ex As Exception
            statusUpdater.MarqueeStyle = False
            ResolveDirectoryUser = ""
            ErrorLog.ActiveErrorLogWriter.WriteToLog("EmailSettings", "GetActiveDirectoryUsers()", ex.Message)

        Finally
            If connection IsNot Nothing Then connection.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' One shared font is reused on every keypress instead of a new one each time.
    ''' </summary>
    Private ReadOnly TypingFont As New Font("Arial", 8, FontStyle.Regular)
    ''' <summary>
    ''' A rich text box inserts typed text with the formatting at the caret. Setting it here makes
    ''' new typing plain black rather than underlined or red after an entry.
    ''' </summary>
    Private Sub rtbAddress_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ToAddressTextBox.KeyPress
        ToAddressTextBox.SelectionFont = TypingFont

        ToAddressTextBox.SelectionColor = Color.Black


    End Sub

  Private Sub rtbAddress_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToAddressTextBox.TextChanged
    isChanged = True
  End Sub
End Class
