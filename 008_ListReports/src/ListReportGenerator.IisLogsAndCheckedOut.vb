' Builds two list reports for the current site. The deleted-items and visits path looks up the web
' application for the site URL and collects each front-end server's IIS log directories. It then
' reads every W3C log file under the matching W3SVC<port> folder, record by record, through
' CollectLogDetails2, GetLogFiles2 and ProcessFile2, and sends matching records to ProcessLogLine
' or WriteListVisitInfo. These steps share the log reader RequestRecord, the dictionary
' _pendingObject, the _isRunning flag, _daysBack and the progress counters. The checked-out path
' covers either one list or every list of the current web, depending on _reportScope.
Imports System.Data.SqlClient
Imports System.Web
Imports Pelvera.Office.Application.Logging


Imports Microsoft.SharePoint

Partial Public Class ListReportGenerator
    Inherits ReportBase

#Region "Declarations"

#Region "SP Information"

#End Region

#End Region

#Region "List Report Category Specific"

    ''' <summary>
    ''' Groups the log directories by front-end server, then reads every log file of each server.
    ''' Before any of its files are read, FrontEndServerName is set to that server's name.
    ''' </summary>
    Private Sub CollectLastDeletedItems()
        ' The handler logs each error and resumes at the statement after the one that failed, so
        ' one bad server, folder or file does not end the run.
        On Error GoTo ErrorHandler

        Dim oLogFiles() As String
        Dim logFileName As String
        Dim objApplication As Object = Nothing
        Dim webApp As Microsoft.SharePoint.Administration.SPWebApplication
        Dim iisLogPath As String
        Dim itemEnumerator As System.Collections.IEnumerator
        Dim sEachFile As String
        Dim tmpItemKey As Object
        Dim serverList As String
        Dim serverName As String
        Dim serverNameEntries As String()
        Dim dt As DataTable
        Dim dr As DataRow
        Dim logFilepath As String = ""
        Dim port As Long
        Dim oLogFilesArray As ArrayList
        Dim j As Integer
        Dim tmpLogFile As String
        ReportProgress("Retrieving " & _reportName & " information for '" & _siteUrl & "'")
        ' A cancel check runs before the web application lookup, so a cancelled run does no work
        ' at all.
        If NeedToCancelReportDataCollection2() Then
            Exit Sub
        End If

        webApp = Microsoft.SharePoint.Administration.SPWebApplication.Lookup(New System.Uri(_siteUrl))
        ' If no web application is found for the site URL, the method ends without collecting
        ' anything.
        If Not webApp Is Nothing Then

            iisLogPath = webApp.GetResponseUri(Microsoft.SharePoint.Administration.SPUrlZone.Default).ToString()
            dt = New DataTable("IISLogFilePathTable")
            ' The default-zone response URI selects the log settings, and port is then used to
            ' build the W3SVC folder name.
            SharePointHelper.GetIisLogFilesPath(iisLogPath, dt, port)
            If dt.Rows.Count > 0 Then
                Dim htServerLogPath As New Hashtable
                logFileName = ""
                serverName = ""
                Dim rows As System.Collections.IEnumerator
                rows = dt.Rows.GetEnumerator()
                While rows.MoveNext = True
                    dr = rows.Current
                    ' The table must supply the "Front-end Web Server" and "IIS log directory"
                    ' columns.
                    serverName = CType(dr("Front-end Web Server"), String)
                    logFileName = CType(dr("IIS log directory"), String)

                    ' A server that appears in several rows gets one entry whose directories are
                    ' joined by "|". For example, rows (WFE1, C:\Logs) and (WFE1, D:\Logs) become
                    ' WFE1 -> "C:\Logs|D:\Logs".
                    If htServerLogPath.ContainsKey(serverName) = True Then
                        logFileName = htServerLogPath(serverName).ToString + "|" + logFileName
                        htServerLogPath.Remove(serverName)
                        htServerLogPath.Add(dr("Front-end Web Server"), logFileName)

                    Else
                        htServerLogPath.Add(dr("Front-end Web Server"), logFileName)

                    End If
                    serverName = ""
                    logFileName = ""
                End While
                ' Cleared so only paths missing in this run are reported. _listResults is not
                ' cleared here.
                If _folderResults.Count > 0 Then
                    _folderResults.Clear()
                End If
                ' Reset for each run, then set to True whenever a log folder is missing or yields
                ' no file list.
                _hadErrors = False


                itemEnumerator = htServerLogPath.Keys.GetEnumerator
                While itemEnumerator.MoveNext = True
                    tmpItemKey = itemEnumerator.Current

                    ''get the value for key
                    ReportSettings.ReportGlobals.FrontEndServerName = ""
                    ' ProcessLogLine reads this global when it fills the "Front-end Web Server"
                    ' column, so it must be set before any of this server's files are read.
                    ReportSettings.ReportGlobals.FrontEndServerName = tmpItemKey.ToString ''

                    serverList = CType(htServerLogPath(tmpItemKey).ToString, String)
                    serverNameEntries = serverList.Split(New Char() {"|"c})
                    ' The joined directories are split back out and sorted, so folders are read in
                    ' a fixed order.
                    Array.Sort(serverNameEntries)
                    oLogFilesArray = New ArrayList
                    For j = 0 To serverNameEntries.Length - 1
                        logFilepath = ""
                        tmpLogFile = serverNameEntries(j)
                        ' If an entry already names the site folder it is used as is; otherwise
                        ' the folder name is appended. With port 80, "C:\Logs" becomes
                        ' "C:\Logs\W3SVC80", while "C:\Logs\W3SVC80" is kept unchanged.
                        If LCase(tmpLogFile).Contains(LCase("W3SVC" & port)) Then
                            logFilepath = tmpLogFile
                        Else
                            logFilepath = System.IO.Path.Combine(tmpLogFile, "W3SVC" & port)
                        End If
                        ' Paths are compared in lower case, so two entries that resolve to the
                        ' same folder are read only once per server. "C:\Logs" and
                        ' "c:\logs\w3svc80" both end up as the same entry.
                        If oLogFilesArray.Contains(LCase(logFilepath)) = False Then
                            If System.IO.Directory.Exists(logFilepath) Then
                                oLogFilesArray.Add(LCase(logFilepath))

                                oLogFiles = System.IO.Directory.GetFiles(logFilepath)

                                If oLogFiles IsNot Nothing Then

                                    ' The counters restart for each folder, so the percentage
                                    ' reflects progress within the current folder. With four
                                    ' files, it reports 25, 50, 75 and 100.
                                    _totalCount = oLogFiles.Length
                                    _processedCount = 0
                                    For Each sEachFile In oLogFiles
                                        If (NeedToCancelReportDataCollection2()) Then
                                            Exit For
                                        End If
                                        _processedCount += 1
                                        ReportProgress("Processing file " & sEachFile, (_processedCount / _totalCount) * 100)
                                        logFileName = sEachFile
                                        ' Each entry is passed on singly; GetLogFiles2 processes
                                        ' it directly when it is a file.
                                        CollectLogDetails2(webApp, logFileName, objApplication, port)
                                    Next
                                    oLogFiles = Nothing
                                Else
                                    _hadErrors = True
                                    ' Folders that gave no file list are recorded in _listResults.
                                    _listResults.Add(logFilepath)
                                End If
                            Else
                                ' A missing folder is logged, and it is added to _folderResults
                                ' only once even if several servers name it.
                                ErrorLog.ActiveErrorLogWriter.WriteToLog("ListReportCategory", "GetListLastDeletedItemsInformation()", "The path specified " & logFilepath & " does not exist.")
                                _hadErrors = True
                                If _folderResults.Contains(logFilepath) = False Then
                                    _folderResults.Add(logFilepath)
                                End If
                            End If

                        End If
                    Next
                    oLogFilesArray = Nothing
                    serverNameEntries = Nothing
                End While
                htServerLogPath = Nothing
            End If
            dt = Nothing
        End If
        Exit Sub
ErrorHandler:
        ErrorLog.ActiveErrorLogWriter.WriteToLog("ListReportCategory", "GetListLastDeletedItemsInformation()", Err.Number & vbTab & Err.Description & vbTab & _currentWeb.Url)
        Resume Next
    End Sub

    ''Process the Log files
    Private Sub CollectLogDetails2(ByVal tmpwebApp As Microsoft.SharePoint.Administration.SPWebApplication, ByVal Path As String, ByVal objPropertyList As Object, ByVal port As Integer)
        On Error GoTo ErrorHandler
        ' Each call gets a fresh log reader and item dictionary and sets _isRunning to True. Both
        ' objects are released after GetLogFiles2 returns, so state does not carry over from one
        ' file to the next.
        RequestRecord = New IISLog.LogScriptingClass
        _pendingObject = CreateObject("Scripting.Dictionary")
        _isRunning = True
        GetLogFiles2(tmpwebApp, Path, objPropertyList, port)
        RequestRecord = Nothing
        _pendingObject = Nothing
        Exit Sub
ErrorHandler:
        ErrorLog.ActiveErrorLogWriter.WriteToLog("ListReportCategory", "CollectLogDetails()", Err.Number & vbTab & Err.Description & vbTab & _currentWeb.Url)
        Resume Next
    End Sub
    ''' <summary>
    ''' A path that exists as a file is processed directly. Any other path is treated as a
    ''' directory, and every *.Log file in it is read until _isRunning becomes False.
    ''' </summary>
    Private Sub GetLogFiles2(ByVal tmpwebApp As Microsoft.SharePoint.Administration.SPWebApplication, ByVal Path As String, ByVal objPropertyList As Object, ByVal port As Integer)
        On Error GoTo ErrorHandler
        Dim oLogFiles() As String
        Dim sEachFile As String
        If System.IO.File.Exists(Path) = True Then
            ProcessFile2(tmpwebApp, Path, objPropertyList, port)
        Else
            oLogFiles = System.IO.Directory.GetFiles(Path, "*.Log")
            For Each sEachFile In oLogFiles
                ProcessFile2(tmpwebApp, sEachFile, objPropertyList, port)
                If _isRunning = False Then
                    Exit For
                End If
            Next
        End If

        Exit Sub
ErrorHandler:
        ErrorLog.ActiveErrorLogWriter.WriteToLog("ListReportCategory", "GetLogFiles()", Err.Number & vbTab & Err.Description & vbTab & _currentWeb.Url)
        Resume Next
    End Sub
    ''Contains the code for readign the contents of the log file and processing them

    Private Sub ProcessFile2(ByVal tmpwebApp As Microsoft.SharePoint.Administration.SPWebApplication, ByVal path As String, ByVal objPropertyList As Object, ByVal port As Integer)
        ' An error raised while lInReader is True sets lReadFailed, so the record loop stops after
        ' a failed open or read instead of resuming inside it.
        On Error GoTo ErrorHandler


        Dim vDate As Date
        Dim logDate As Date
        Dim lValidLogEntry As Boolean
        Dim lLogRetentionPeriod As Double = 0
        Dim lLogFileHoleDaysCount As Double
        Dim lInReader As Boolean = False
        Dim lReadFailed As Boolean = False
        lLogFileHoleDaysCount = 0
        lValidLogEntry = False
        Dim logFileName As String
        logFileName = Mid(path, InStrRev(path, "\") + 1)


        ' The file is filtered first by the date of its last write time (UTC). The advanced option
        ' counts whole days back from today; otherwise the write date must fall between FromDate
        ' and ToDate, inclusive.
        If ReportSettings.ReportGlobals.AdvancedOptionSpecified Then 'Advanced Option specified
            ' _daysBack is taken from the globals only when settings are not loaded and the
            ' last-days option is chosen; otherwise it keeps its current value.
            If Not SettingsLoaded Then
                If ReportSettings.ReportGlobals.LastDaysOptionSelected Then
                    _daysBack = ReportSettings.ReportGlobals.LastDaysCount
                End If
            End If

            Dim currentDate As DateTime = DateTime.UtcNow
            ' Define two dates.
            Dim [date1] As DateTime = currentDate.Date
            Dim date2 As DateTime = IO.Directory.GetLastWriteTimeUtc(path)
            Dim date3 As DateTime = date2.Date
            Dim difference As TimeSpan = [date1].Subtract(date3)
            ' Example: a file last written three days ago gives a difference of 3 days, so it is
            ' kept when _daysBack is 3 or more.
            If difference.Days <= _daysBack Then
                lValidLogEntry = True
            End If

        Else ''No advanced Option specified
            If IO.Directory.GetLastWriteTimeUtc(path).Date >= ReportSettings.ReportGlobals.FromDate And IO.Directory.GetLastWriteTimeUtc(path).Date <= ReportSettings.ReportGlobals.ToDate Then
                lValidLogEntry = True
            End If
        End If


        If lValidLogEntry Then
            ReportProgress("Processing entries in the file " & logFileName)
            lInReader = True
            ' The reader is opened as W3C Extended format for the W3SVC site on the given port.
            ' The first record is read before the loop, so the loop starts on a loaded record.
            RequestRecord.OpenLogFile(path, IISLog.IOMode.ForReading, "W3SVC", port, "W3C Extended Log File Format")
            RequestRecord.ReadLogRecord()
            lInReader = False

            ' The loop ends when a read fails, when the log is exhausted, or when _isRunning is
            ' cleared.
            While (Not lReadFailed) AndAlso ((Not RequestRecord.AtEndOfLog) And (_isRunning))
                ' The "List Visits" report filters each record by its own date and by its URI
                ' stem. Every other report hands the record to ProcessLogLine.
                If (_reportName = "List Visits") Then
                    Dim UserName As String
                    Dim content As String
                    Dim objectName As String
                    UserName = ""
                    content = ""
                    objectName = ""
                    If Not RequestRecord.UserName Is Nothing Then
                        UserName = RequestRecord.UserName.ToString()
                    End If
                    ' Requests without a user name are skipped.
                    If Not String.IsNullOrEmpty(UserName) Then
                        If Not RequestRecord.URIStem Is Nothing Then
                            content = RequestRecord.URIStem.ToString()
                        End If
                        ' When there is no current list, objectName stays empty and the prefix
                        ' test becomes "/". Any stem starting with "/" then matches.
                        If (_currentList IsNot Nothing) Then '' List Report
                            objectName = _currentList.RootFolder.ServerRelativeUrl
                        End If

                        vDate = RequestRecord.DateTime
                        logDate = vDate.Date
                        If ReportSettings.ReportGlobals.AdvancedOptionSpecified Then
                            Dim currentDate As DateTime = DateTime.UtcNow
                            ' Define two dates.
                            Dim [date1] As DateTime = currentDate.Date
                            Dim date3 As DateTime = logDate
                            Dim difference As TimeSpan = [date1].Subtract(date3)
                            ' This is the same whole-day window as the file check, applied here to
                            ' the record's own date.
                            If difference.Days <= _daysBack Then
                                If IsNothing(UserName) = False Then
                                    ' The decoded URI stem must be the list's root folder
                                    ' URL or lie under it. The comparison is case-sensitive.
                                    If (HttpUtility.UrlDecode(CStr(SharePointHelper.ReplaceDbNullWithValue(content, True))).ToString() & "/").StartsWith(objectName & "/") Then
                                        WriteListVisitInfo(tmpwebApp, RequestRecord, _pendingObject)
                                    End If
                                End If
                            End If

                        Else
                            If logDate >= ReportSettings.ReportGlobals.FromDate And logDate <= ReportSettings.ReportGlobals.ToDate Then
                                ' Example: with objectName "/sites/a/Lists/T", the stem
                                ' "/sites/a/Lists/T/AllItems.aspx" matches. The stem
                                ' "/sites/a/Lists/TOld" becomes "/sites/a/Lists/TOld/" and does
                                ' not match, because "/" is appended to both sides.
                                If (HttpUtility.UrlDecode(CStr(SharePointHelper.ReplaceDbNullWithValue(content, True))).ToString() & "/").StartsWith(objectName & "/") Then
                                    WriteListVisitInfo(tmpwebApp, RequestRecord, _pendingObject)
                                End If
                            End If

                        End If
                    End If
                Else
                    ProcessLogLine(tmpwebApp, RequestRecord, _pendingObject)
                End If
                ' lInReader marks the read, so the error handler can tell a failed read from a
                ' failed record write.
                lInReader = True
                RequestRecord.ReadLogRecord()
                lInReader = False

            End While

            ' The file is closed only when it passed the date filter, because it is opened only
            ' then.
            RequestRecord.CloseLogFiles(IISLog.IOMode.ForReading)

        End If


        Exit Sub
ErrorHandler:
        ErrorLog.ActiveErrorLogWriter.WriteToLog("ListReportCategory", "ProcessFile()", Err.Number & vbTab & Err.Description & vbTab & _currentWeb.Url)
        If lInReader Then
            lReadFailed = True
        End If
        Resume Next

    End Sub
    ''Processes the line entries in the log file
    Private Sub ProcessLogLine(ByVal tmpwebApp As Microsoft.SharePoint.Administration.SPWebApplication, ByVal CurrentLogFile As Object, ByVal itemDictionary As Object)
        ' Writes one row for each request whose query carries owsfileref and a user name, provided
        ' the referenced file lies in the current list.
        On Error GoTo ErrorHandler
        Dim objectName As String = Nothing
        Dim urlQuery As String
        Dim urlQueryArray() As String
        Dim itemCount As Integer
        Dim web As Microsoft.SharePoint.SPWeb = Nothing
        Dim site As SPSite = Nothing
        Dim weburl As String
        Dim webServerName As String
        Dim webTempUrl As String
        Dim dr As DataRow
        If InStr(LCase(RequestRecord.URIQuery), "owsfileref=") > 0 And (Not IsNothing(RequestRecord.UserName)) Then
            urlQuery = RequestRecord.URIQuery

            ' The query is split on "&". The text after the 11-character "owsfileref=" becomes the
            ' object name, and a later occurrence overwrites an earlier one.
            ' "a=1&OwsFileRef=%2Fsites%2Fa%2FLists%2FT%2Fx.docx" decodes to
            ' "/sites/a/Lists/T/x.docx".
            urlQueryArray = Split(urlQuery, "&")
            For itemCount = 0 To UBound(urlQueryArray)
                If (InStr(LCase(urlQueryArray(itemCount)), "owsfileref=")) > 0 Then
                    objectName = Mid(urlQueryArray(itemCount), 12)
                End If
            Next

            objectName = Microsoft.SharePoint.Utilities.SPEncode.UrlDecodeAsUrl(objectName)


            ' The file must be the list's root folder or lie beneath it. The comparison is
            ' case-sensitive, and _currentList must be set.
            If objectName = _currentList.RootFolder.ServerRelativeUrl OrElse objectName.StartsWith(_currentList.RootFolder.ServerRelativeUrl & "/") Then


                webServerName = IIf(tmpwebApp.GetResponseUri(Microsoft.SharePoint.Administration.SPUrlZone.Default).ToString().EndsWith("/"), tmpwebApp.GetResponseUri(Microsoft.SharePoint.Administration.SPUrlZone.Default).ToString(), tmpwebApp.GetResponseUri(Microsoft.SharePoint.Administration.SPUrlZone.Default).ToString() + "/")
                ' The leading slash is dropped. Unless the name already starts with the
                ' default-zone response URI (compared in lower case), that URI is prefixed. A
                ' response URI R ending in "/" gives R followed by "sites/a/Lists/T/x.docx".
                webTempUrl = IIf(objectName.StartsWith("/"), Mid(objectName, 2), objectName)
                If webTempUrl.ToLower().StartsWith(tmpwebApp.GetResponseUri(Microsoft.SharePoint.Administration.SPUrlZone.Default).ToString().ToLower()) Then
                    objectName = webTempUrl
                Else
                    objectName = tmpwebApp.GetResponseUri(Microsoft.SharePoint.Administration.SPUrlZone.Default).ToString() + webTempUrl
                End If

                ' The site and web are opened on the full item URL. Both are disposed below
                ' whether or not a row was written.
                site = New SPSite(objectName)
                web = site.OpenWeb
                If Not web Is Nothing Then
                    weburl = web.Url
                End If

                ' The row records the front-end server set by CollectLastDeletedItems, the item
                ' URL and the user. The log time is converted from UTC to the current web's
                ' regional time zone.
                dr = _reportTable.NewRow
                dr("Front-end Web Server") = ReportSettings.ReportGlobals.FrontEndServerName
                dr("Item URL") = objectName
                dr("Deleted By") = RequestRecord.UserName
                dr("Deleted Date") = _currentWeb.RegionalSettings.TimeZone.UTCToLocalTime(CDate(RequestRecord.DateTime))
                _reportTable.Rows.Add(dr)
                If (dr IsNot Nothing) Then
                    dr = Nothing
                End If


                ' The adapter is updated after each added row, so every row is stored as soon as
                ' it is written.
                _reportAdapter.Update(_reportTable)



            End If
        End If
        If Not web Is Nothing Then
            web.Close()
            web.Dispose()
            web = Nothing
        End If
        If Not site Is Nothing Then
            site.Dispose()
            site = Nothing
        End If

        Exit Sub
ErrorHandler:
        ErrorLog.ActiveErrorLogWriter.WriteToLog("ListReportCategory", "ProcessLine()", Err.Number & vbTab & Err.Description & vbTab & _currentWeb.Url)
        Resume Next

    End Sub
#End Region

#Region "List Report Category Common"

    ''Specified the log file format for the current web application the log files are saved into
    Private Function GetActiveLogFileFormat(ByVal tmpobjectname As Object) As String
        ' Reads the module ID of each of the four IIS logging formats on the local machine through
        ' the IIS ADSI provider. It returns the name of the format whose ID equals the object's
        ' LogPluginClsid, or "" when none matches.
        On Error GoTo ErrorHandler
        Dim tmpwebAppCollection As Object
        Dim strNCSAModuleId As Object
        Dim strMicrosoftModuleId As Object
        Dim strW3ModuleId As Object
        Dim strODBCId As Object
        Dim currentObjectModuleId As Object
        Dim strComputerName As String
        Dim strLogNCSA As String
        strLogNCSA = "NCSA Common Log File Format"
        Dim strLogMicrosoft As String
        strLogMicrosoft = "Microsoft IIS Log File Format"
        Dim strLogW3 As String
        strLogW3 = "W3C Extended Log File Format"
        Dim strODBC As String
        strODBC = "ODBC Logging"
        strComputerName = "LocalHost"
        tmpwebAppCollection = GetObject("IIS://" & strComputerName & "/Logging/" & strLogNCSA)
        strNCSAModuleId = tmpwebAppCollection.LogModuleId
        tmpwebAppCollection = GetObject("IIS://" & strComputerName & "/Logging/" & strLogMicrosoft)
        strMicrosoftModuleId = tmpwebAppCollection.LogModuleId
        tmpwebAppCollection = GetObject("IIS://" & strComputerName & "/Logging/" & strLogW3)
        strW3ModuleId = tmpwebAppCollection.LogModuleId
        tmpwebAppCollection = GetObject("IIS://" & strComputerName & "/Logging/" & strODBC)
        strODBCId = tmpwebAppCollection.LogModuleId
        currentObjectModuleId = tmpobjectname.LogPluginClsid
        If (currentObjectModuleId = strNCSAModuleId) Then
            GetActiveLogFileFormat = strLogNCSA
        ElseIf (currentObjectModuleId = strMicrosoftModuleId) Then
            GetActiveLogFileFormat = strLogMicrosoft
        ElseIf (currentObjectModuleId = strW3ModuleId) Then
            GetActiveLogFileFormat = strLogW3
        ElseIf (currentObjectModuleId = strODBCId) Then
            GetActiveLogFileFormat = strODBC
        Else
            GetActiveLogFileFormat = ""
        End If
        strNCSAModuleId = Nothing
        strMicrosoftModuleId = Nothing
        strW3ModuleId = Nothing
        strODBCId = Nothing
        currentObjectModuleId = Nothing
        tmpobjectname = Nothing
        Exit Function
ErrorHandler:
        ErrorLog.ActiveErrorLogWriter.WriteToLog("ListReportCategory", "GetActiveLogFileFormat()", Err.Number & vbTab & Err.Description)
        Resume Next
    End Function

#End Region

#Region "List Report Category Specific"

    ''' <summary>
    ''' Scope 3 reports a single list, with total 1 and progress shown as 0%. Any other scope counts
    ''' the current web's lists through _listFilter and enumerates them all.
    ''' </summary>
    Private Sub CollectCheckedOutDocuments()
        On Error GoTo ErrorHandler
        Dim lists As Microsoft.SharePoint.SPListCollection
        _totalCount = 0
        _processedCount = 0
        If _reportScope = 3 Then 'Check if the selected list report is Checkedout Documents

            _totalCount = 1
            ReportProgress("Retrieving " & _reportName & " information for '" & _currentList.Title & "' in '" & _currentWeb.Title & "'", (_processedCount / _totalCount) * 100)
            CollectCheckedOutReport(_currentWeb, _currentList)

        Else  'Check if the selected list report is not Checkedout Documents but one of the others 

            ReportProgress("Retrieving details for '" & _currentWeb.Title & "'")

            lists = _currentWeb.Lists
            _totalCount = GetAllListCount2(_currentWeb, _listFilter)
            EnumerateLists2(_currentWeb, lists)

        End If
        Exit Sub
ErrorHandler:
        ErrorLog.ActiveErrorLogWriter.WriteToLog("ListReportCategory", "GetListCheckedOutDocumentsInformation()", Err.Number & vbTab & Err.Description & vbTab & _currentWeb.Url)
        Resume Next
    End Sub
    ''Processes all the items that are in the checked out state
    Private Sub CollectCheckedOutReport(ByVal web As Microsoft.SharePoint.SPWeb, ByVal list As Microsoft.SharePoint.SPList)
        ' IncludeRootFolder is set on the web's list collection before the scan. The list's item
        ' count becomes the progress total, and the walk starts at the list's root folder.
        On Error GoTo ErrorHandler

        web.Lists.IncludeRootFolder = True
        _totalCount = list.Items.Count
        ReportCheckedOutFiles(web, list.RootFolder)

        Exit Sub
ErrorHandler:
        ' The error is logged with the URL of the web passed in, not the current web.
        ErrorLog.ActiveErrorLogWriter.WriteToLog("ListReportCategory", "CollectCheckedOutDocumentsReport()", Err.Number & vbTab & Err.Description & vbTab & web.Url)
        Resume Next
    End Sub

#End Region

End Class
