' Fills report database tables with web part usage for a SharePoint site and its subsites, and
' gathers site logon records from IIS log files. SaveWebPartUsage empties and refills
' WebPagesTable and WebPartsTable through the shared _dataAdapter and _reportTable fields around
' calls to WriteWebPagesInfo and WriteSiteWebPartsInfo. It then joins the two tables by web part
' title into WebPartsUtilizationTable and repeats the work for each subweb. LoadIisLogUsage maps
' each front-end server to its log directories and counts the files for progress with
' CountLogFiles. It then passes each file through ProcessLogPath, ProcessLogFolder and
' ProcessLogFile, which read records with _logReader and send successful requests inside the date
' window to ScanSiteLogons. Most methods log an error and resume at the next statement instead of
' stopping.
#Region "Imports directives"

Imports Microsoft.SharePoint
Imports Microsoft.SharePoint.Administration
Imports System.Data.SqlClient
Imports System.IO
Imports Pelvera.Office.Application.Logging

#End Region

Partial Public Class SiteReportGenerator
    Inherits ReportBase

#Region "Report Module Methods"
#Region "List Reports"

#Region "Webpart Usage"

    ''' <summary>
    ''' Writes the page and web part tables for one web, then builds one utilization row per web
    ''' part and page pair. Under scope 1 or 2 it then calls itself for each subweb the current user
    ''' can reach.
    ''' </summary>
    Private Sub SaveWebPartUsage(ByVal objWebApp As SPWeb)
        ' Any failure jumps to L0, which logs the error and resumes at the statement after the one
        ' that failed. Later steps still run with whatever state the failed step left behind.
        On Error GoTo L0
        If objWebApp IsNot Nothing Then
            ' Only webs accepted by ValidateSiteUrl for the current _includeSubsites setting are
            ' reported. The subweb walk is inside this check, so a rejected web also skips its
            ' whole subtree.
            If SharePointHelper.ValidateSiteUrl(objWebApp.Url, _includeSubsites, False) = True Then
                Dim sqlCb As SqlCommandBuilder
                Dim splibConfigList As SPList
                splibConfigList = objWebApp.GetCatalog(SPListTemplateType.WebPartCatalog)
                Dim dtWebPartsUtilization As New DataTable
                Dim dtWebPartsTable As New DataTable
                Dim dtWebPagesTable As New DataTable
                ' Leftover table and adapter objects from an earlier call, including a recursive
                ' one, are released before the fields are reused for this web.
                If _reportTable IsNot Nothing Then
                    _reportTable.Dispose()
                    _reportTable = Nothing
                End If
                If _dataAdapter IsNot Nothing Then
                    _dataAdapter.Dispose()
                    _dataAdapter = Nothing
                End If
                If Connection IsNot Nothing Then
                    If Connection.State = ConnectionState.Open Then
                        ' The table is emptied first, so it holds only pages from this web. The
                        ' SELECT that follows then loads just the schema, and the command builder
                        ' derives its INSERT command from that schema.
                        ReportSettings.DatabaseHelper.ExecuteNonQuery("Delete From WebPagesTable", Connection, "")
                        _dataAdapter = New SqlDataAdapter("SELECT * FROM WebPagesTable", Connection)
                        sqlCb = New SqlCommandBuilder(_dataAdapter)
                        _dataAdapter.InsertCommand = sqlCb.GetInsertCommand
                        _reportTable = New DataTable
                        _dataAdapter.Fill(_reportTable)
                        If _reportTable IsNot Nothing Then
                            ' Called only once the shared adapter, insert command and empty table
                            ' are in place. All three are disposed as soon as it returns.
                            WriteWebPagesInfo(objWebApp)
                        End If
                        If _reportTable IsNot Nothing Then
                            _reportTable.Dispose()
                            _reportTable = Nothing
                        End If
                        sqlCb.Dispose()
                        sqlCb = Nothing
                        If _dataAdapter IsNot Nothing Then
                            _dataAdapter.Dispose()
                            _dataAdapter = Nothing
                        End If
                        ' Same clear, build and write sequence as for WebPagesTable, this time for
                        ' the web parts found in this web.
                        ReportSettings.DatabaseHelper.ExecuteNonQuery("Delete From WebPartsTable", Connection, "")
                        _dataAdapter = New SqlDataAdapter("SELECT * FROM WebPartsTable", Connection)
                        sqlCb = New SqlCommandBuilder(_dataAdapter)
                        _dataAdapter.InsertCommand = sqlCb.GetInsertCommand
                        _reportTable = New DataTable
                        _dataAdapter.Fill(_reportTable)
                        If _reportTable IsNot Nothing Then
                            WriteSiteWebPartsInfo(objWebApp)
                        End If
                        If _reportTable IsNot Nothing Then
                            _reportTable = Nothing
                        End If
                        sqlCb.Dispose()
                        sqlCb = Nothing
                        If _dataAdapter IsNot Nothing Then
                            _dataAdapter.Dispose()
                            _dataAdapter = Nothing
                        End If
                    End If
                    ' WebPartsUtilizationTable is never emptied here. Rows from this web and from
                    ' every recursive call on its subwebs accumulate in it.
                    Dim sdaWebPartsUtilization As New SqlDataAdapter("SELECT * FROM WebPartsUtilizationTable", Connection)
                    Dim mysdaWebPartsUtilization As New SqlCommandBuilder(sdaWebPartsUtilization)
                    sdaWebPartsUtilization.InsertCommand = mysdaWebPartsUtilization.GetInsertCommand()
                    sdaWebPartsUtilization.Fill(dtWebPartsUtilization)

                    If dtWebPartsUtilization IsNot Nothing Then
                        ' Reads back the web part rows that WriteSiteWebPartsInfo has just stored,
                        ' so each one can be matched to the pages that use it.
                        dtWebPartsTable = ReportSettings.DatabaseHelper.ExecuteDataTable("SELECT * FROM WebPartsTable", Connection, "")
                        If dtWebPartsTable IsNot Nothing Then
                            If dtWebPartsTable.Rows.Count > 0 Then
                                Dim row As DataRow
                                For Each row In dtWebPartsTable.Rows
                                    ' Finds the pages that list this web part by title. A part
                                    ' found on 3 pages yields 3 utilization rows. A part found on
                                    ' no page yields a single row whose page columns stay unset.
                                    dtWebPagesTable = QueryWebPageRows(row("Web Part Title"))
                                    If dtWebPagesTable.Rows.Count >= 1 Then
                                        Dim WebPartRow As DataRow
                                        For Each WebPartRow In dtWebPagesTable.Rows
                                            ' Cancellation is checked once per page row. A cancel
                                            ' returns straight away, so the remaining parts and
                                            ' the subweb walk are skipped.
                                            If ShouldCancel() Then
                                                Exit Sub
                                            End If
                                            Dim dr1 As DataRow = dtWebPartsUtilization.NewRow()

                                            dr1("Web URL") = row("Web URL")
                                            dr1("Web Title") = row("Web Title")
                                            dr1("Web Part Title") = row("Web Part Title")
                                            dr1("Web Part Name") = row("Web Part Name")
                                            dr1("Size (in KB)") = row("Size (in KB)")

                                            dr1("Web Page Title") = WebPartRow("Web Page Title")
                                            dr1("Web Page Url") = WebPartRow("Web Page Url")
                                            dtWebPartsUtilization.Rows.Add(dr1)
                                            If dr1 IsNot Nothing Then
                                                dr1 = Nothing
                                            End If
                                            ' Update runs after each added row. Only the newly
                                            ' added row is in the Added state, so earlier rows are
                                            ' not inserted again.
                                            sdaWebPartsUtilization.Update(dtWebPartsUtilization)
                                        Next
                                        If WebPartRow IsNot Nothing Then
                                            WebPartRow = Nothing
                                        End If
                                    Else
                                        ' No page uses this web part, so the row records the part
                                        ' alone, with its size and web, and no page title or URL.
                                        Dim dr As DataRow = dtWebPartsUtilization.NewRow()

                                        dr("Web URL") = row("Web URL")
                                        dr("Web Title") = row("Web Title")
                                        dr("Web Part Title") = row("Web Part Title")
                                        dr("Web Part Name") = row("Web Part Name")
                                        dr("Size (in KB)") = row("Size (in KB)")

                                        dtWebPartsUtilization.Rows.Add(dr)
                                        If dr IsNot Nothing Then
                                            dr = Nothing
                                        End If
                                        sdaWebPartsUtilization.Update(dtWebPartsUtilization)
                                    End If
                                    If dtWebPagesTable IsNot Nothing Then
                                        dtWebPagesTable.Dispose()
                                        dtWebPagesTable = Nothing
                                    End If
                                Next
                                If row IsNot Nothing Then
                                    row = Nothing
                                End If
                            End If
                        End If
                    End If
                    If dtWebPartsUtilization IsNot Nothing Then
                        dtWebPartsUtilization.Dispose()
                        dtWebPartsUtilization = Nothing
                    End If
                    If dtWebPartsTable IsNot Nothing Then
                        dtWebPartsTable.Dispose()
                        dtWebPartsTable = Nothing
                    End If
                    If dtWebPagesTable IsNot Nothing Then
                        dtWebPagesTable.Dispose()
                        dtWebPagesTable = Nothing
                    End If

                    ' Only scopes 1 and 2 go below this web. Each subweb is permission-checked,
                    ' processed recursively and then disposed. On a cancel it is disposed before
                    ' the method returns.
                    If (_reportScope = 2 Or _reportScope = 1) Then
                        Dim oSubWebCollection As SPWebCollection = objWebApp.GetSubwebsForCurrentUser()
                        Dim oSubWeb As SPWeb
                        For Each oSubWeb In oSubWebCollection
                            If ShouldCancel() Then
                                oSubWeb.Dispose()
                                Exit Sub
                            End If
                            CheckSitePermission2(oSubWeb)
                            SaveWebPartUsage(oSubWeb)
                            oSubWeb.Dispose()
                        Next
                        oSubWebCollection = Nothing
                    End If
                End If
            End If
        End If
        Exit Sub
L0:
        ' Logs the error number, description and this web's URL under a fixed category and label,
        ' then continues with the next statement.
        ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteReportCategory", "WriteWebPartsUtilizationInfoIntoDB()", Err.Number & vbTab & Err.Description & vbTab & objWebApp.Url)
        Resume Next
    End Sub

    ''' <summary>
    ''' Returns the page title and URL rows from WebPagesTable for one web part title. Single quotes
    ''' are doubled so the title stays inside the SQL literal: Team's News becomes Team''s News.
    ''' </summary>
    Private Function QueryWebPageRows(ByVal WebPartTitle As String) As DataTable
        Dim webpagesdt As DataTable = ReportSettings.DatabaseHelper.ExecuteDataTable("SELECT [Web Page Title] , [Web Page URL] FROM WebPagesTable WHERE [Web Part Title]= '" & Replace(WebPartTitle, "'", "''") & "'", Connection, "")
        Return webpagesdt
    End Function

#End Region

#Region "Site Logon Users"


    ''' <summary>
    ''' Collects logon data from the IIS logs of the web application that owns _siteUrl. Missing log
    ''' folders are recorded in _reportRows and the error log, and IsBusy is set to True for them.
    ''' </summary>
    Private Sub LoadIisLogUsage()
        Dim lCurrentSiteId As Long
        On Error GoTo L0
        Dim strIISLogFilesToProcess() As String
        Dim strDirectoryName As String
        Dim oLogScripting As Object = Nothing
        Dim intNumFiles As Integer = 0
        Dim iCounter As Integer = 0
        Dim iProcessedFilesCounter As Integer = 0
        Dim oIISLogParent As SPWebApplication
        Dim strWebAppUrl As String
        Dim sresult As String = ""
        Me.UpdateProgressStatus2("Retrieving " & ReportName & " information for '" & _siteUrl & "'", 0)
        If ShouldCancel() Then
            Exit Sub
        End If
        ' The web application's default zone URL is the key used to look up its IIS site and log
        ' directories.
        oIISLogParent = SPWebApplication.Lookup(New System.Uri(_siteUrl))
        If oIISLogParent IsNot Nothing Then
            strWebAppUrl = oIISLogParent.GetResponseUri(SPUrlZone.Default).ToString
            Dim LogFilePathDT As New DataTable("IISLogFilePathTable")
            ' lCurrentSiteId starts at 0 and is handed to GetIisLogFilesPath. Whatever it holds
            ' afterwards selects the W3SVC folder and the site id used for reading logs.
            SharePointHelper.GetIisLogFilesPath(strWebAppUrl, LogFilePathDT, lCurrentSiteId)
            If LogFilePathDT.Rows.Count > 0 Then
                ' iProcessedFilesCounter is still 0 at this point, so this status message is shown
                ' on every run.
                If iProcessedFilesCounter < 1 Then
                    UpdateProgressStatus2("Retrieving IIS log files... ", 1)
                End If
                Dim hshIISLogLocations As New Hashtable
                Dim strDirName As String = ""
                Dim strServerName As String = ""
                ' Groups log directories by server into pipe-joined strings. Rows (FE1, D:\logs)
                ' and (FE1, E:\logs) give FE1 → "D:\logs|E:\logs".
                For Each LogFilePathRow As DataRow In LogFilePathDT.Rows
                    strServerName = LogFilePathRow.Item("Front-end Web Server")
                    strDirName = LogFilePathRow.Item("IIS log directory")
                    If hshIISLogLocations.ContainsKey(strServerName) Then
                        strDirName = hshIISLogLocations.Item(strServerName).ToString + "|" + strDirName
                        hshIISLogLocations.Remove(strServerName)
                        hshIISLogLocations.Add(LogFilePathRow.Item("Front-end Web Server"), strDirName)
                    Else
                        hshIISLogLocations.Add(LogFilePathRow.Item("Front-end Web Server"), strDirName)
                    End If
                    strServerName = ""
                    strDirName = ""
                Next
                ' _reportRows collects log paths that were not found, and it is emptied at the
                ' start of each run.
                If _reportRows.Count > 0 Then
                    _reportRows.Clear()
                End If
                Me.IsBusy = False
                ' The total file count across all servers is computed up front, so each processed
                ' file can be turned into a percentage.
                intNumFiles = CountLogFiles(hshIISLogLocations, lCurrentSiteId)
                For Each hshKey As Object In hshIISLogLocations.Keys
                    ReportSettings.ReportGlobals.CurrentServer = ""
                    ReportSettings.ReportGlobals.CurrentServer = hshKey.ToString
                    Dim strDirectoriesToProcess As String = hshIISLogLocations.Item(hshKey).ToString
                    Dim strSplitDirArray() As Char = {"|"c}
                    Dim strDirToProcessArray() As String = strDirectoriesToProcess.Split(strSplitDirArray)
                    ' Sorting gives a stable processing order. arrTempDir, compared in lower case,
                    ' makes sure each folder is read once per server.
                    Array.Sort(strDirToProcessArray)
                    Dim arrTempDir As New ArrayList
                    For i As Integer = 0 To strDirToProcessArray.Length - 1
                        sresult = ""
                        Dim strLogDir As String = strDirToProcessArray(i)
                        ' A directory that already names the site's folder is used as is.
                        ' Otherwise the folder is appended, so with site id 5, D:\logs becomes
                        ' D:\logs\W3SVC5.
                        If LCase(strLogDir).Contains(LCase("W3SVC" & CStr(lCurrentSiteId))) Then
                            sresult = strLogDir
                        Else
                            sresult = System.IO.Path.Combine(strLogDir, "W3SVC" & CStr(lCurrentSiteId))
                        End If
                        If arrTempDir.Contains(LCase(sresult)) = False Then
                            If System.IO.Directory.Exists(sresult) Then
                                arrTempDir.Add(LCase(sresult))
                                strIISLogFilesToProcess = System.IO.Directory.GetFiles(sresult)

                                If strIISLogFilesToProcess IsNot Nothing Then
                                    Dim intNumFilesToProcess As Integer = 0

                                    intNumFilesToProcess = strIISLogFilesToProcess.Length
                                    ' Every file in the folder is processed, whatever its
                                    ' extension. _currentFile names the file in progress while it
                                    ' is being read.
                                    For Each file As String In strIISLogFilesToProcess
                                        iCounter = iCounter + 1
                                        Me._currentFile = file
                                        strDirectoryName = file
                                        ProcessLogPath(oIISLogParent, strDirectoryName, oLogScripting, CInt(lCurrentSiteId))
                                        ' iCounter runs across all servers. For example, the 3rd
                                        ' file of 12 gives (3 / 12) * 100 = 25.
                                        iProcessedFilesCounter = (iCounter / intNumFiles) * 100
                                        Me._currentFile = ""
                                    Next
                                    strIISLogFilesToProcess = Nothing
                                Else
                                    IsBusy = True
                                    Results.Add(sresult)
                                End If
                            Else
                                ' A resolved folder that does not exist is logged and sets IsBusy
                                ' to True. Its path is added once to _reportRows.
                                ErrorLog.ActiveErrorLogWriter.WriteToLog("ListReportCategory", "GetSiteLogonUsersInformationUsingIISLogFiles()", "The path specified " & sresult & " does not exist.")
                                IsBusy = True
                                If _reportRows.Contains(sresult) = False Then
                                    _reportRows.Add(sresult)
                                End If
                            End If
                        End If
                    Next
                    arrTempDir = Nothing
                    strDirToProcessArray = Nothing
                Next
                hshIISLogLocations = Nothing
            End If
            LogFilePathDT = Nothing
        End If
        Exit Sub
L0:
        ErrorLog.ActiveErrorLogWriter.WriteToLog("ListReportCategory", "GetSiteLogonUsersInformationUsingIISLogFiles()", Err.Number & vbTab & Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' Resolves and de-duplicates folders exactly as LoadIisLogUsage does, so the total matches the
    ''' files that loop will visit. Every file counts, not just .log files.
    ''' </summary>
    Private Function CountLogFiles(ByVal hshLgdirectory As Hashtable, ByVal lCurrentSiteId As Long) As Integer
        ' Errors are ignored and execution resumes, so a folder that cannot be listed adds nothing
        ' and the count reached so far is returned.
        On Error GoTo L0
        Dim FileArr() As String
        Dim intNoOffiles As Integer = 0
        Dim strDirectoryName As String = ""
        Dim hssKey As Object
        For Each hssKey In hshLgdirectory.Keys
            Dim strDirectoriesToProcess1 As String = hshLgdirectory.Item(hssKey).ToString
            Dim strSplitDirArray1() As Char = {"|"c}
            Dim strDirToProcessArray1() As String = strDirectoriesToProcess1.Split(strSplitDirArray1)
            Array.Sort(strDirToProcessArray1)
            Dim arrTempDir1 As New ArrayList
            For i1 As Integer = 0 To strDirToProcessArray1.Length - 1
                strDirectoryName = ""
                Dim strLogDir As String = strDirToProcessArray1(i1)
                If LCase(strLogDir).Contains(LCase("W3SVC" & CStr(lCurrentSiteId))) Then
                    strDirectoryName = strLogDir
                Else
                    strDirectoryName = System.IO.Path.Combine(strLogDir, "W3SVC" & CStr(lCurrentSiteId))
                End If
                If arrTempDir1.Contains(LCase(strDirectoryName)) = False Then
                    If System.IO.Directory.Exists(strDirectoryName) Then
                        arrTempDir1.Add(LCase(strDirectoryName))
                        FileArr = System.IO.Directory.GetFiles(strDirectoryName)
                        If FileArr IsNot Nothing Then
                            Dim numFilesToProcess As Integer = 0
                            numFilesToProcess = FileArr.Length
                            intNoOffiles = intNoOffiles + numFilesToProcess
                            FileArr = Nothing
                        End If
                    End If
                End If
            Next
            arrTempDir1 = Nothing
            strDirToProcessArray1 = Nothing
        Next
        CountLogFiles = intNoOffiles
        Exit Function
L0:
        Resume Next
    End Function

    ''' <summary>
    ''' Creates a fresh log reader and a Scripting.Dictionary cache for each file, then releases
    ''' them afterwards. _isSubwebsLoaded is set to True so the read loops start running.
    ''' </summary>
    Private Sub ProcessLogPath(ByVal WebApp As SPWebApplication, ByVal file As String, ByVal sLogScript As Object, ByVal lSiteId As Integer)
        On Error GoTo L0
        _logReader = New IISLog.LogScriptingClass()
        _cachedValue = CreateObject("Scripting.Dictionary")
        _isSubwebsLoaded = True
        ProcessLogFolder(WebApp, file, sLogScript, lSiteId)
        _logReader = Nothing
        _cachedValue = Nothing
        Exit Sub
L0:
        ErrorLog.ActiveErrorLogWriter.WriteToLog("ListReportCategory", "CollectLogDetails()", Err.Number & vbTab & Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' A path that is an existing file is processed directly. Any other path is treated as a folder
    ''' and its *.Log files are read in turn, stopping early once _isSubwebsLoaded becomes False.
    ''' LoadIisLogUsage passes file paths, so the first branch is the one it takes.
    ''' </summary>
    Private Sub ProcessLogFolder(ByVal WebApp As SPWebApplication, ByVal sPath As String, ByVal sLogScript As Object, ByVal lSiteId As Integer)
        On Error GoTo L0
        If IO.File.Exists(sPath) Then
            ProcessLogFile(WebApp, sPath, sLogScript, lSiteId)
        Else
            Dim myFiles() As String
            Dim fileName As String
            myFiles = Directory.GetFiles(sPath, "*.Log")
            For Each fileName In myFiles
                ProcessLogFile(WebApp, fileName, sLogScript, lSiteId)
                If _isSubwebsLoaded = False Then
                    Exit For
                End If
            Next
        End If
        Exit Sub
L0:
        ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteReportCategory", "GetLogFiles()", Err.Number & vbTab & Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' Skips the whole file unless its last-write date falls inside the report window. It then
    ''' filters each status 200 record again by its own timestamp before passing it to
    ''' ScanSiteLogons.
    ''' </summary>
    Private Sub ProcessLogFile(ByVal WebApp As SPWebApplication, ByVal strfile As String, ByVal sLogScript As Object, ByVal lSiteId As Integer)
        On Error GoTo L0
        Dim strDate As Date
        Dim Filedate As Date
        Dim iDayDifference As Double = 0
        Dim iMaxActualUsage As Double = 0
        Dim bReportRecord As Boolean = False
        Dim filenamewithoutdirectory As String
        filenamewithoutdirectory = Mid(strfile, InStrRev(strfile, "\", -1, CompareMethod.Binary) + 1)
        ' In rolling mode, SelectedDays replaces LogRetentionDays only when subsites are excluded
        ' and UseSelectedDays is set. The new value stays in LogRetentionDays for later files as
        ' well.
        If ReportSettings.ReportGlobals.AdjustDate = True Then
            If _includeSubsites = False Then
                If ReportSettings.ReportGlobals.UseSelectedDays = True Then
                    LogRetentionDays = ReportSettings.ReportGlobals.SelectedDays
                End If
            End If
            Dim todayDate As Date = Date.UtcNow
            Dim datechange As Date = todayDate.Date
            ' The window is counted in whole UTC days. If today is day 10 and the file was last
            ' written on day 3, the difference is 7: the file is kept with a 7-day window and
            ' dropped with a 6-day one.
            Dim modDate1 As Date = IO.Directory.GetLastWriteTimeUtc(strfile)
            Dim differencedays As TimeSpan = datechange.Subtract(modDate1.Date)
            If differencedays.Days <= LogRetentionDays Then
                bReportRecord = True
            End If
        Else
            Dim modDate As Date = IO.Directory.GetLastWriteTimeUtc(strfile)
            ' In fixed-range mode, the file's last-write date must fall between SelectedDate and
            ' SelectedToDate, with both ends included.
            If modDate.Date >= ReportSettings.ReportGlobals.SelectedDate And IO.Directory.GetLastWriteTimeUtc(strfile).Date <= ReportSettings.ReportGlobals.SelectedToDate Then
                bReportRecord = True
            End If
        End If
        If bReportRecord = True Then
            ' The first ReadLogRecord call loads the first record before the loop starts. The loop
            ' ends at the end of the log, or earlier if _isSubwebsLoaded turns False.
            _logReader.OpenLogFile(strfile, IISLog.IOMode.ForReading, "W3SVC", lSiteId, "W3C Extended Log File Format")
            _logReader.ReadLogRecord()
            While Not _logReader.AtEndOfLog And _isSubwebsLoaded

                Dim sUserId As String = ""
                Dim sStatus As String = ""
                Dim StrCS_URLStem As String = ""
                Dim StrSITE As String = ""
                Dim ClientIP As String = ""
                If _logReader.ProtocolStatus IsNot Nothing Then
                    If Not String.IsNullOrEmpty(_logReader.ProtocolStatus.ToString()) Then

                        sStatus = _logReader.ProtocolStatus
                    End If
                    ' Only requests with HTTP status 200 are considered. Records with other or
                    ' empty statuses are read past without being reported.
                    If Not String.IsNullOrEmpty(sStatus) And sStatus = "200" Then
                        If _logReader.UserName IsNot Nothing Then
                            sUserId = _logReader.UserName
                        End If
                        If _logReader.URIStem IsNot Nothing Then
                            StrCS_URLStem = _logReader.URIStem.ToString()
                        End If
                        If _logReader.ServerName IsNot Nothing Then
                            StrSITE = _logReader.ServerName.ToString()
                        End If
                        If _logReader.ClientIP IsNot Nothing Then
                            ClientIP = _logReader.ClientIP.ToString()
                        End If
                        ' Records are filtered by their own date using the same rule as the file.
                        ' A file written inside the window can still hold older entries, and those
                        ' are skipped here.
                        strDate = CType(_logReader.DateTime, Date)
                        Filedate = strDate.Date
                        If ReportSettings.ReportGlobals.AdjustDate = True Then
                            Dim todayDate As Date = Date.UtcNow
                            Dim datechange As Date = todayDate.Date
                            Dim differencedays As TimeSpan = datechange.Subtract(Filedate)
                            If differencedays.Days <= LogRetentionDays Then
                                ' The record's time is converted to local time and passed as both
                                ' the start time and the date time.
                                ScanSiteLogons(StrSITE, ClientIP, StrCS_URLStem, sUserId, strDate.ToLocalTime(), strDate.ToLocalTime(), sStatus)
                            End If
                        ElseIf Filedate >= ReportSettings.ReportGlobals.SelectedDate And Filedate <= ReportSettings.ReportGlobals.SelectedToDate Then
                            ScanSiteLogons(StrSITE, ClientIP, StrCS_URLStem, sUserId, strDate.ToLocalTime(), strDate.ToLocalTime(), sStatus)
                        End If
                    End If
                End If
                _logReader.ReadLogRecord()
            End While
            ' The file is closed only when it was opened, that is, only when the file passed the
            ' date filter.
            _logReader.CloseLogFiles(IISLog.IOMode.ForReading)
        End If
        Exit Sub
L0:
        ErrorLog.ActiveErrorLogWriter.WriteToLog("ListReportCategory", "ProcessFile()", Err.Number & vbTab & Err.Description & vbTab)
        Resume Next
    End Sub

    ''' <summary>
    ''' Runs once for each qualifying log record. Scope 1 visits every web in every site collection
    ''' of the web application. Other scopes open only the web at _siteUrl. 1,000 records across 50
    ''' webs therefore mean 50,000 WriteSiteLogonUsers calls.
    ''' </summary>
    Private Sub ScanSiteLogons(ByVal strSITE As String, ByVal ClientIP As String, ByVal strCS_URLStem As String, ByVal userid As String, ByVal dtStartDate As DateTime, ByVal dDateTime As DateTime, ByVal sStatus As String)
        On Error GoTo L0
        Dim web As SPWeb = Nothing
        If _reportScope = 1 Then
            Dim oMOssWebapp As SPWebApplication = SPWebApplication.Lookup(New System.Uri(_siteUrl))
            If oMOssWebapp IsNot Nothing Then
                Dim Sitecollections As SPSiteCollection
                Dim subwebs As SPWebCollection
                Dim subsite As SPSite
                Sitecollections = oMOssWebapp.Sites
                ' Under scope 1, _processedCount is reset for every log record before the walk
                ' over all webs.
                _processedCount = 0
                For Each subsite In Sitecollections

                    subwebs = subsite.AllWebs
                    For Each web In subwebs
                        CheckSitePermission2(web)
                        ' Each web is permission-checked before the record is written for it. The
                        ' web is then closed and disposed, and each site collection is disposed
                        ' once its webs are done.
                        WriteSiteLogonUsers(web, strSITE, ClientIP, strCS_URLStem, userid, dtStartDate, dDateTime, sStatus)

                        If web IsNot Nothing Then
                            web.Close()
                            web.Dispose()
                            web = Nothing
                        End If
                    Next
                    subsite.Dispose()
                Next
                oMOssWebapp = Nothing
            End If
        Else
            Dim oSite As New SPSite(_siteUrl)
            web = oSite.OpenWeb()
            CheckSitePermission2(web)
            WriteSiteLogonUsers(web, strSITE, ClientIP, strCS_URLStem, userid, dtStartDate, dDateTime, sStatus)
            If web IsNot Nothing Then
                web.Close()
                web.Dispose()
                web = Nothing
            End If
            oSite.Dispose()
        End If
        ' A full garbage collection is forced after every record, once the SharePoint objects it
        ' opened have been disposed.
        System.GC.Collect()
        Exit Sub
L0:
        ' The log entry includes the URL of the web open when the error happened, or an empty
        ' string if none was open.
        ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteReportCategory", "GetSiteLogonUsersInformation()", Err.Number & vbTab & Err.Description & vbTab & If(web IsNot Nothing, web.Url, ""))
        Resume Next
    End Sub

#End Region

#End Region

#End Region
End Class
