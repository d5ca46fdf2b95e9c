' Validates a report file name, file type, optional table name and a SharePoint library URL, then
' exports the current report to a temporary folder and uploads it to that library. The publish
' button checks the inputs and the destination with IsValidFolderURL, then calls
' StatusUpdater.StartProcess. Its ProcessStart handler runs ExportForPublishing, which loads the
' source rows over SQL, builds the report with header rows, writes the file under TempExport and
' passes it to UploadFiletoLibrary. _fileName and _fileType are set only in the click handler and
' read by the export and upload, so the export depends on that click having run first. The
' TempExport folder is deleted after every attempt.
Imports Pelvera.Office.Application.Logging
Imports Pelvera.Office.Application
Imports Pelvera.Office.Application.UI
Imports Pelvera.ReportViewer.Manager
Imports Microsoft.SharePoint
Imports System.Data.SqlClient
Imports System.IO

Public Class PublishReportForm
    Public _publishTitle As String
    ''' <summary>
    ''' Checked against the trimmed file name for every file type. It includes '.', so the user
    ''' types a name without an extension.
    ''' </summary>
    Dim _invalidFileNameChars As String
    ''' <summary>
    ''' Checked against the raw text box text for non-MDB types.
    ''' </summary>
    Dim _invalidFileChars As String
    ''' <summary>
    ''' Checked against the raw text box text for MDB exports. Unlike the general name set, it
    ''' includes ';'.
    ''' </summary>
    Dim _invalidMdbFileChars As String
    ''' <summary>
    ''' Declared WithEvents so that StatusUpdater_ProcessStart can handle its ProcessStart event,
    ''' which is where exporting and publishing happen.
    ''' </summary>
    Public WithEvents StatusUpdater As ProcessStatusUpdater
    Dim _fileType, _fileName As String
    ''' <summary>
    ''' Created in the constructor, so the property returns Nothing only if a caller assigns it.
    ''' </summary>
    Private _reportEngine As AppGlobals.ReportContext

    Public Property ReportEngine() As AppGlobals.ReportContext
        Get
            Return _reportEngine
        End Get
        Set(ByVal value As AppGlobals.ReportContext)
            _reportEngine = value
        End Set
    End Property

    Public Sub New()
        _reportEngine = New AppGlobals.ReportContext
        _invalidFileNameChars = "~#%&{}/\|<>.*?:"""
        _invalidFileChars = "/\|<>*?:"""
        _invalidMdbFileChars = "/\|<>*?:;"""
        StatusUpdater = New ProcessStatusUpdater(False)
        InitializeComponent()
    End Sub

    Private Sub PublishReport_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Selecting the first file type also raises SelectedIndexChanged when the index changes,
        ' so the table panel state matches that type.
        FileTypeComboBox.SelectedItem = FileTypeComboBox.Items(0)
        ExportFileNameTextBox.Text = AppPaths.AppPaths.ReportName
    End Sub

    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CloseButton.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub

    ''' <summary>
    ''' Each failed check shows a message and exits before anything is exported. Only after every
    ''' check passes is the status process started.
    ''' </summary>
    Private Sub cmdPublish_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PublishButton.Click
        Dim i As Integer
        Dim libraryUrl As String
        Dim invalidTableChars As String = "`![]'.""" 'Constants to not allow the characters when entering table name in MDB file
        Dim tableName As String = TableNameTextBox.Text
        _fileType = FileTypeComboBox.Text
        _fileName = Trim(ExportFileNameTextBox.Text)
        ' The trimmed URL is written back to the combo box because later code reads
        ' PublishToComboBox.Text directly for the upload and for log entries.
        PublishToComboBox.Text = Trim(PublishToComboBox.Text)
        If _fileName = "" Then
            MessageBox.Show("Specify a valid file name.", AppPaths.AppPaths.GetAppIdentity().Title, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            ExportFileNameTextBox.Focus()
            Exit Sub
        End If
        If Trim(PublishToComboBox.Text) = "" Then
            MsgBox("Please select or enter a valid library URL.", MsgBoxStyle.Exclamation, AppPaths.AppPaths.GetAppIdentity().Title)
            Exit Sub
        End If

        ' Mid is 1-based here. A tab anywhere in the name is rejected together with the listed
        ' characters. For example, "Q1.Sales" fails on '.'.
        For i = 1 To Len(_invalidFileNameChars)
            If InStr(_fileName, Mid(_invalidFileNameChars, i, 1)) <> 0 Or InStr(_fileName, Chr(9)) > 0 Then
                MessageBox.Show("File Name cannot contain the following characters: " & vbCrLf & "~ # % & { } / \ | < > . * ? : """, AppPaths.AppPaths.GetAppIdentity().Title, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                ExportFileNameTextBox.Focus()
                Exit Sub
            End If
        Next i

        If InStr(_fileName, Chr(9)) > 0 Then
            MessageBox.Show("File Name cannot contain the following characters: " & vbCrLf & "/ \ | < > * ? : """, AppPaths.AppPaths.GetAppIdentity().Title, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            ExportFileNameTextBox.Focus()
            Exit Sub
        End If
        ' Names of 100 characters pass; 101 or more are rejected.
        If _fileName.Length > 100 Then
            MessageBox.Show("File Name length exceeded.", AppPaths.AppPaths.GetAppIdentity().Title, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            ExportFileNameTextBox.Focus()
            Exit Sub
        End If
        If _fileType <> "MDB" Then
            For i = 1 To Len(_invalidFileChars)
                If InStr(ExportFileNameTextBox.Text, Mid(_invalidFileChars, i, 1)) <> 0 Or InStr(ExportFileNameTextBox.Text, Chr(9)) > 0 Then
                    MessageBox.Show("File Name cannot contain the following characters: " & vbCrLf & "/ \ | < > * ? : """, AppPaths.AppPaths.GetAppIdentity().Title, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Exit Sub
                End If
            Next i
        Else
            'IN case of MDB,additional characters are added
            For i = 1 To Len(_invalidMdbFileChars)
                If InStr(ExportFileNameTextBox.Text, Mid(_invalidMdbFileChars, i, 1)) <> 0 Or InStr(ExportFileNameTextBox.Text, Chr(9)) > 0 Then
                    MessageBox.Show("File Name cannot contain the following characters: " & vbCrLf & "/ \ | < > * ? : ; """, AppPaths.AppPaths.GetAppIdentity().Title, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Exit Sub
                End If
            Next i
        End If
        'Validation for Table name in 'Publish To' library to avoid acceptance of 'special' characters.
        If _fileType = "MDB" Then
            If tableName = "" Then
                MessageBox.Show("Specify a valid table name.", AppPaths.AppPaths.GetAppIdentity().Title, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                TableNameTextBox.Focus()
                Exit Sub
            End If
            For i = 1 To Len(invalidTableChars)
                If InStr(tableName, Mid(invalidTableChars, i, 1)) <> 0 Or InStr(tableName, Chr(9)) > 0 Then
                    MessageBox.Show("Table Name cannot contain the following characters: " & vbCrLf & "` ! [ ] ' . """, AppPaths.AppPaths.GetAppIdentity().Title, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    TableNameTextBox.Focus()
                    Exit Sub
                End If
            Next i
        End If
        libraryUrl = IIf(Trim(PublishToComboBox.Text).EndsWith("/"), Mid(Trim(PublishToComboBox.Text), 1, Trim(PublishToComboBox.Text).Length - 1), Trim(PublishToComboBox.Text))

        ' The scheme check is case-insensitive. The rejected URL is written to the error log.
        If Not LCase(Trim(libraryUrl)).StartsWith("http://") And Not LCase(Trim(libraryUrl)).StartsWith("https://") Then
            MsgBox("Invalid URI. The format of the URL could not be determined.", MsgBoxStyle.Exclamation, AppPaths.AppPaths.GetAppIdentity().Title)
            ErrorLog.ActiveErrorLogWriter.WriteToLog("PublishReport", "cmdPublish_Click()", "Invalid URI. The format of the URL could not be determined. - " & libraryUrl)
            Exit Sub
        End If

        ' This opens the site over the network, so it can take noticeable time before the status
        ' process starts.
        If Not IsValidFolderURL(libraryUrl) Then
            MsgBox("Unable to connect to '" & Trim(libraryUrl) & "'." & vbCrLf & vbCrLf & "Please enter a valid library URL or ensure you have access to the specified library or folder location.", MsgBoxStyle.Exclamation, AppPaths.AppPaths.GetAppIdentity().Title)
            Exit Sub
        End If

        ' The export and upload run from the StatusUpdater_ProcessStart handler, not from here.
        StatusUpdater.StartProcess(Me, "", "")

    End Sub

    ''' <summary>
    ''' The file is read fully into memory before the site is opened. The name stored in the library
    ''' is the part of filePath after the last backslash. The existence checks use _fileName &amp;
    ''' "." &amp; fileExtension instead. These agree because ExportForPublishing builds the path
    ''' from the same values: "C:\App\TempExport\Sales.PDF" yields "Sales.PDF", and so do "Sales"
    ''' &amp; "." &amp; "PDF".
    ''' </summary>
    Private Sub UploadFiletoLibrary(ByVal filePath As String, ByVal libraryUrl As String, ByVal fileExtension As String)
        On Error GoTo ErrorHandler
        StatusUpdater.OnProcessStatusUpdate("Publishing...")
        Dim fileStream As FileStream
        fileStream = File.OpenRead(filePath)
        Dim fileLength As Double = fileStream.Length
        ' An empty file gives a zero-length array. A file longer than the Integer range fails in
        ' CInt and goes to the error handler.
        Dim buffer(CInt(fileLength) - 1) As Byte
        fileStream.Read(buffer, 0, CInt(fileLength))

        fileStream.Close()
        Dim spFolderExport As SPFolder
        Dim spS As SPSite = New SPSite(libraryUrl)
        Dim spW As SPWeb = spS.OpenWeb
        spFolderExport = spW.GetFolder(libraryUrl)
        If spFolderExport.Exists = True Then
            ' In this mode an existing file is left untouched. DialogResult is not set, so the
            ' dialog stays open for another choice.
            If DontOverwriteRadio.Checked Then
                If spW.GetFile(spFolderExport.Url & "/" & _fileName & "." & fileExtension).Exists = False Then
                    spW.Files.Add(spFolderExport.Url & "/" & Mid(filePath, InStrRev(filePath, "\") + 1), buffer, True)
                    StatusUpdater.MarqueeStyle = False
                    StatusUpdater.OnProcessStatusUpdate("Published", 100)
                    MsgBox("Published successfully.", MsgBoxStyle.Information, AppPaths.AppPaths.GetAppIdentity().Title)
                    Me.DialogResult = DialogResult.OK
                Else
                    StatusUpdater.MarqueeStyle = False
                    StatusUpdater.OnProcessStatusUpdate("Unable to publish", 0)
                    MessageBox.Show("File '" & ExportFileNameTextBox.Text & "." & FileTypeComboBox.Text & "' already exists in '" & PublishToComboBox.Text & "'", AppPaths.AppPaths.GetAppIdentity().Title, _
                                    MessageBoxButtons.OK, MessageBoxIcon.Information)

                End If
            ElseIf OverwriteRadio.Checked Then
                ' The existing file is deleted before the Add, even though Add is also called with
                ' overwrite set to True.
                If spW.GetFile(spFolderExport.Url & "/" & _fileName & "." & fileExtension).Exists = True Then
                    spW.GetFolder(spFolderExport.Url).Files.Delete(_fileName & "." & fileExtension)
                    spW.Files.Add(spFolderExport.Url & "/" & Mid(filePath, InStrRev(filePath, "\") + 1), buffer, True)
                    StatusUpdater.MarqueeStyle = False
                    StatusUpdater.OnProcessStatusUpdate("Published", 100)
                    MsgBox("Published successfully.", MsgBoxStyle.Information, AppPaths.AppPaths.GetAppIdentity().Title)
                    Me.DialogResult = DialogResult.OK
                Else
                    spW.Files.Add(spFolderExport.Url & "/" & Mid(filePath, InStrRev(filePath, "\") + 1), buffer, True)
                    StatusUpdater.OnProcessStatusUpdate("Published", 100)
                    StatusUpdater.MarqueeStyle = False
                    MsgBox("Published successfully.", MsgBoxStyle.Information, AppPaths.AppPaths.GetAppIdentity().Title)
                    Me.DialogResult = DialogResult.OK
                End If
            ElseIf CreateNewVersionRadio.Checked Then
                ' A checked-out file blocks the upload. Only the message is shown, and the dialog
                ' stays open.
                If spW.GetFile(spFolderExport.Url & "/" & _fileName & "." & fileExtension).Exists = True Then
                    If spW.GetFile(spFolderExport.Url & "/" & _fileName & "." & fileExtension).CheckOutStatus = SPFile.SPCheckOutStatus.None Then
                        spW.Files.Add(spFolderExport.Url & "/" & Mid(filePath, InStrRev(filePath, "\") + 1), buffer, True)
                        StatusUpdater.OnProcessStatusUpdate("Published", 100)
                        StatusUpdater.MarqueeStyle = False
                        MsgBox("Published successfully.", MsgBoxStyle.Information, AppPaths.AppPaths.GetAppIdentity().Title)
                        Me.DialogResult = DialogResult.OK
                    Else
                        MessageBox.Show("File '" & ExportFileNameTextBox.Text & "." & FileTypeComboBox.Text & "' already exists in '" & PublishToComboBox.Text & "' and is checked out. Please check-in the file and re-publish the report.", AppPaths.AppPaths.GetAppIdentity().Title, MessageBoxButtons.OK, _
                                                        MessageBoxIcon.Asterisk)
                    End If
                Else
                    spW.Files.Add(spFolderExport.Url & "/" & Mid(filePath, InStrRev(filePath, "\") + 1), buffer, True)
                    StatusUpdater.MarqueeStyle = False
                    StatusUpdater.OnProcessStatusUpdate("Published", 100)
                    MsgBox("Published successfully.", MsgBoxStyle.Information, AppPaths.AppPaths.GetAppIdentity().Title)
                    Me.DialogResult = DialogResult.OK
                End If
            End If
        Else
            ' A missing folder closes the dialog with Cancel.
            StatusUpdater.MarqueeStyle = False
            StatusUpdater.OnProcessStatusUpdate("Unable to publish", 0)
            MessageBox.Show("Unable to find the destination folder. Ensure the folder exists.", libraryUrl, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Me.DialogResult = DialogResult.Cancel
        End If
        ' The web and the site are released on every path that reaches this point. The error
        ' handler repeats this release.
        If Not (spW Is Nothing) Then
            spW.Close()
            spW.Dispose()
            spW = Nothing
        End If
        If Not (spS Is Nothing) Then
            spS.Dispose()
            spS = Nothing
        End If
        GC.Collect()
        Exit Sub
' Resets the status and shows and logs the error with the destination text. It also closes the
' stream and disposes the SharePoint objects if they were created. DialogResult is not set, so the
' dialog stays open.
ErrorHandler:
        StatusUpdater.MarqueeStyle = False
        StatusUpdater.OnProcessStatusUpdate("Unable to publish", 0)
        MsgBox(Err.Description, MsgBoxStyle.Exclamation, AppPaths.AppPaths.GetAppIdentity().Title)
        ErrorLog.ActiveErrorLogWriter.WriteToLog("PublishReport", "UploadFiletoLibrary()", Err.Number & Chr(9) & Err.Description & Chr(9) & PublishToComboBox.Text)
        If Not (fileStream Is Nothing) Then
            fileStream.Close()
        End If
        If Not (spW Is Nothing) Then
            spW.Dispose()
        End If
        If Not (spS Is Nothing) Then
            spS.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Builds the export path from the application path. For example, AppPath "C:\App" with name
    ''' "Sales" and type "XLS" gives "C:\App\TempExport\Sales.XLS". CreateDirectory does nothing if
    ''' the folder already exists.
    ''' </summary>
    Private Sub ExportForPublishing()
        On Error GoTo ErrorHandler
        StatusUpdater.MarqueeStyle = True
        StatusUpdater.OnProcessStatusUpdate("Exporting...")
        Dim dt As DataTable
        Dim reportManager As Main
        Dim connection As SqlConnection
        Dim exportFolder, exportFilePath, basePath As String
        Dim cleaningUp As Boolean = False
        exportFolder = AppPaths.AppPaths.AppPath & IIf(AppPaths.AppPaths.AppPath.EndsWith("\"), "", "\")
        exportFolder = exportFolder & "TempExport"
        Directory.CreateDirectory(exportFolder)
        exportFilePath = exportFolder & "\" & _fileName & "." & _fileType
        Me.Refresh()
        connection = Nothing : dt = Nothing : reportManager = Nothing
        ' If the connection is Nothing or not open, or no table comes back, nothing is exported.
        ' Control falls through to Cleanup without a message.
        connection = AppPaths.DatabaseHelper.OpenConnection(AppPaths.AppPaths.GetConnectionInfo().ConnectionString, False, "", "")
        If Not (connection Is Nothing) Then
            If connection.State = ConnectionState.Open Then
                dt = AppPaths.DatabaseHelper.GetDataTable(GridDisplayFunctions2.SourceName, connection, "")
                If Not (dt Is Nothing) Then
                    basePath = ""
                    basePath = AppPaths.AppPaths.AppPath & IIf(AppPaths.AppPaths.AppPath.EndsWith("\"), "", "\")
                    reportManager = New Main("Pelvera's " & AppPaths.AppPaths.GetAppIdentity().ProductName, AppPaths.AppPaths.GetAppIdentity().ProductVersion, AppPaths.AppPaths.GetAppIdentity().Title, _
                                         AppPaths.AppPaths.GetConnectionInfo().DatabaseName, basePath & "Log\arksperrorlog.txt", AppPaths.AppPaths.GetAppIdentity().IsEvaluation, AppPaths.AppPaths.GetAppIdentity().EvaluationMessage, AppPaths.AppPaths.GetAppIdentity().MaxEvaluationRecords, _
                                         False, False, True, False)
                    reportManager.AddReportHeader("Report Category", GridDisplayFunctions2.NormalizeReportType(AppPaths.AppPaths.ReportCategory))
                    reportManager.AddReportHeader("Report Name", AppPaths.AppPaths.ReportName)
                    reportManager.AddReportHeader("Scope", AppPaths.AppPaths.ReportScope)
                    reportManager.AddReportHeader("URL", AppPaths.AppPaths.ReportUrl)
                    ' The date range header shows either the day count or the start and end dates.
                    ' "Data available since" is added only for reports that are also date-range
                    ' reports.
                    If AppPaths.GroupByOptionsProvider.IsDateRangeReport(AppPaths.AppPaths.ReportName) Then
                        If AppPaths.AppPaths.useDays Then
                            reportManager.AddReportHeader("Date range", "Last " & AppPaths.AppPaths.reportdays & " days")
                        Else
                            reportManager.AddReportHeader("Date range", "Between " & AppPaths.AppPaths.reportStartDate.Date & " and " & AppPaths.AppPaths.reportEndDate.Date)
                        End If
                        If AppPaths.GroupByOptionsProvider.IsDataSinceReport(AppPaths.AppPaths.ReportName) Then
                            reportManager.AddReportHeader("Data available since", CStr(AppPaths.AppPaths.DataAvailableSince))
                        End If
                    End If
                    If Not (dt Is Nothing) Then
                        Dim recordCount As Integer = 0
                        recordCount = dt.Rows.Count
                        ' In evaluation mode the header shows the capped count. For example, 500
                        ' rows with a maximum of 100 shows "100". No header is added for zero
                        ' rows.
                        If recordCount > 0 Then
                            If AppPaths.AppPaths.GetAppIdentity().IsEvaluation Then
                                If recordCount > AppPaths.AppPaths.GetAppIdentity().MaxEvaluationRecords Then
                                    recordCount = AppPaths.AppPaths.GetAppIdentity().MaxEvaluationRecords
                                End If
                            End If
                            reportManager.AddReportHeader("Number of records", CStr(recordCount))
                        End If
                    End If
                    reportManager.CreateReportUsingDataTable(dt)
                    reportManager.LoadReportViewer()
                    ' The table name is passed for every file type. Only MDB validated it. On
                    ' success the file is uploaded with the already trimmed combo box URL.
                    If reportManager.Export(exportFolder, _fileName, _fileType, False, TableNameTextBox.Text) Then
                        UploadFiletoLibrary(exportFilePath, PublishToComboBox.Text, _fileType)
                    Else
                        StatusUpdater.MarqueeStyle = True
                        StatusUpdater.OnProcessStatusUpdate("Unable to publish")
                        MsgBox("Unable to Publish the Report.", MsgBoxStyle.Exclamation, AppPaths.AppPaths.GetAppIdentity().Title)
                    End If
                End If
            End If
        End If

' Reached by falling through or through Resume Cleanup. Deleting TempExport recursively also
' removes the file that was just uploaded.
Cleanup:
        cleaningUp = True
        If Not (dt Is Nothing) Then
            dt = Nothing
        End If

        If Not (connection Is Nothing) Then
            connection.Close()
            connection = Nothing
        End If

        If Not (reportManager Is Nothing) Then
            reportManager = Nothing
        End If

        If System.IO.Directory.Exists(exportFolder) Then
            System.IO.Directory.Delete(exportFolder, True)
        End If
        Exit Sub
' The error is logged and reported, and execution resumes at Cleanup, so the connection close
' and the TempExport deletion still run after a failed step.
ErrorHandler:
        ErrorLog.ActiveErrorLogWriter.WriteToLog("PublishReport", "ExportForPublishing()", Err.Number & Chr(9) & Err.Description & Chr(9) & PublishToComboBox.Text)
        ' While cleanup runs, an error skips only the failing statement, so a failed close or
        ' delete cannot send control back into Cleanup.
        If cleaningUp Then
            Resume Next
        End If
        StatusUpdater.OnProcessStatusUpdate("Unable to publish")
        MsgBox("Unable to Publish the Report.", MsgBoxStyle.Exclamation, AppPaths.AppPaths.GetAppIdentity().Title)
        Resume Cleanup
    End Sub


    ''' <summary>
    ''' ExportForPublishing and UploadFiletoLibrary also change MarqueeStyle. Resetting it after the
    ''' call leaves the bar non-marquee once the run ends.
    ''' </summary>
    Private Sub StatusUpdater_ProcessStart(ByVal sender As Object, ByVal e As Pelvera.Office.Application.UI.ProcessStartEventArgs) Handles _
        StatusUpdater.ProcessStart
        'It does not really take more time to publish the report. So making it constant sized
        StatusUpdater.MarqueeStyle = True
        ExportForPublishing()
        StatusUpdater.MarqueeStyle = False
    End Sub

    Private Sub cmdBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BrowseButton.Click
        Dim connectDialog As ConnectForm = New ConnectForm(5)
        connectDialog.ShowDialog()
        ' The chosen URL is copied only when the browse dialog returns OK. It is still validated
        ' on publish.
        If connectDialog.DialogResult = DialogResult.OK Then
            PublishToComboBox.Text = connectDialog.SelectedUrl
        End If
        connectDialog.Close()
        connectDialog.Dispose()
        connectDialog = Nothing
    End Sub

    Private Sub cmbFileType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FileTypeComboBox.SelectedIndexChanged
        ' Each time MDB is chosen, the table name is reset to "tbl_" plus the report name, so
        ' "Usage" becomes "tbl_Usage". Earlier edits are lost. For other types the panel is
        ' disabled and the table name is not validated.
        If FileTypeComboBox.Text = "MDB" Then
            TableNamePanel.Enabled = True
            TableNameTextBox.Text = ""
            TableNameTextBox.Text = "tbl_" & AppPaths.AppPaths.ReportName
        Else
            TableNamePanel.Enabled = False
        End If
    End Sub

    Private Function IsValidFolderURL(ByVal libraryUrl As String) As Boolean
        On Error GoTo ErrorHandler
        Dim spS As SPSite = New SPSite(libraryUrl)
        Dim spW As SPWeb = spS.OpenWeb
        Dim spFolder, folderTemp As SPFolder
        spFolder = Nothing : folderTemp = Nothing
        spFolder = spW.GetFolder(libraryUrl)
        If spFolder.Exists Then
            While spFolder.ParentFolder.Name.ToString <> ""
                folderTemp = spFolder.ParentFolder
                spFolder = folderTemp
            End While
            Dim rootFolderUrl As String
            ' folderTemp stays Nothing when the given folder is already at the top, so that
            ' folder's own name is used.
            If folderTemp Is Nothing Then
                rootFolderUrl = IIf(spFolder.ParentWeb.Url.EndsWith("/"), spFolder.ParentWeb.Url, spFolder.ParentWeb.Url & "/") & spFolder.Name
            Else
                rootFolderUrl = IIf(spFolder.ParentWeb.Url.EndsWith("/"), spFolder.ParentWeb.Url, spFolder.ParentWeb.Url & "/") & folderTemp.Name
            End If
            If AuditHelpers.SessionState.IsSiteAccessible(rootFolderUrl) Then
                IsValidFolderURL = True
            Else
                IsValidFolderURL = False
            End If
        Else
            IsValidFolderURL = False
        End If
        If Not (spW Is Nothing) Then
            spW.Close()
            spW.Dispose()
            spW = Nothing
        End If
        If Not (spS Is Nothing) Then
            spS.Dispose()
            spS = Nothing
        End If
        Exit Function
ErrorHandler:
        ErrorLog.ActiveErrorLogWriter.WriteToLog("PublishReport", "IsValidFolderURL()", Err.Number & Chr(9) & Err.Description)
        If Not (spW Is Nothing) Then
            spW.Close()
            spW.Dispose()
            spW = Nothing
        End If
        If Not (spS Is Nothing) Then
            spS.Dispose()
            spS = Nothing
        End If
        IsValidFolderURL = False
    End Function

End Class
