' Splits IIS log files into separate files under the ARKSPSettings\IISLogFiles folder, one file
' per "#Fields" header block, then reads those files back and picks out the date, time, URI stem,
' user name and status of each entry. ProcessLogFile hands a log to ReadLogFileEntries, which
' collects each block and passes it to CopyLogFileToSettings; LoadIisLogData later reads every
' file in that folder, or one given file, and then deletes the whole folder. The IIS routines log
' their errors instead of raising them, and the On Error handlers use Resume Next, so work goes on
' at the statement after the one that failed. A nested class turns the SharePoint regional
' settings of a web into display text.
Imports Microsoft.SharePoint
Imports Microsoft.SharePoint.Administration
Imports System.IO
Imports Pelvera.Office.Application.Logging

Partial Public Class SiteReportGenerator
    Inherits ReportBase

#Region "ReadIISLogData"

    ''' <summary>
    ''' Process the Log File Entries
    ''' </summary>
    ''' <param name="logFileName">Log File name</param>
    ''' <param name="objWebApp">Selected Web application</param>
    Private Sub ProcessLogFile(ByVal logFileName As String, ByVal objWebApp As SPWebApplication)

        Dim separatedFileName As String = ""
        Dim isHeaderisAdded As Boolean = False

        Try
            separatedFileName = Mid(logFileName, InStrRev(logFileName, "\") + 1)
            ' Any exception from reading or splitting the file is caught here and logged with the
            ' Err number and description, so the caller never sees it.
            ReadLogFileEntries(logFileName, objWebApp)
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteReportCategory", "ProcessLogFileEntries()", Err().Number & vbTab & Err().Description)
        End Try
    End Sub

    ''' <summary>
    ''' Reads the File and Read data to their corresponding Headers. 
    ''' Note: Also Takes Care of Modification done, by additional header    
    ''' </summary>
    ''' <param name="logFileName">Log file name</param>
    ''' <param name="webApp">Selected web application</param>
    Private Sub ReadLogFileEntries(ByVal logFileName As String, _
        ByVal webApp As SPWebApplication)
        Dim iisLogFilelines() As String
        Dim copiedFilesPath As String
        Dim tmpArray() As String
        Dim tmpArrayCount As Long = 0
        Dim totalArraysCount As Long = 0
        Dim progressArraysCount As Long = 0
        Dim logFileNameWithoutExtension As String = "logfile"
        copiedFilesPath = Path.Combine(ReportSettings.ReportGlobals.arkspPath, "ARKSPSettings\IISLogFiles")
        Dim lineValue As String
        ' Zero-length arrays let the Length checks and Array.Resize calls below work even when
        ' nothing was read.
        ReDim iisLogFilelines(-1)
        ReDim tmpArray(-1)
        Dim doesHeaderIsAdded As Boolean = False
        Dim isValidFile As Boolean = False
        Dim entireFileName As String = ""
        ' A failed read resumes at the next statement, so iisLogFilelines stays empty and no block
        ' files are written.
        On Error GoTo LogError
        iisLogFilelines = File.ReadAllLines(logFileName)

        ' The file counts only when it has at least one line; an empty file creates neither the
        ' folder nor any block file.
        If Not iisLogFilelines Is Nothing And iisLogFilelines.Length > 0 Then
            isValidFile = True
        End If
        If isValidFile = True Then
            If Not Directory.Exists(copiedFilesPath) Then
                Directory.CreateDirectory(copiedFilesPath)
            End If

            ' Each block file is named after the source file's base name, so blocks from one log
            ' share a prefix and differ only in their number.
            entireFileName = Path.GetFileNameWithoutExtension(logFileName).Trim()
            totalArraysCount = iisLogFilelines.Length
            For Each lineValue In iisLogFilelines
                progressArraysCount += 1
                ' A "#Fields" line opens a new block. Lines before the first header are ignored
                ' because doesHeaderIsAdded is still False. Example: "#Software", "#Fields: a b",
                ' "x", "#Fields: a b c", "y" writes ["#Fields: a b","x"] when the second header is
                ' met, and ["#Fields: a b c","y"] at the last line, as _file1 and _file2 when the
                ' folder is empty.
                If lineValue.StartsWith("#Fields") Then
                    If doesHeaderIsAdded Then
                        'Copy to Physical Path
                        CopyLogFileToSettings("", tmpArray, True, entireFileName)
                        Array.Clear(tmpArray, 0, tmpArray.Length - 1)

                        ' Resetting the count makes the next Array.Resize shrink the array to one
                        ' slot, so the previous block's lines are dropped before the new header is
                        ' stored.
                        tmpArrayCount = 0
                    End If
                    tmpArrayCount = tmpArrayCount + 1
                    doesHeaderIsAdded = True
                    Array.Resize(tmpArray, CInt(tmpArrayCount))
                    tmpArray(CInt(tmpArrayCount - 1)) = lineValue
                ElseIf doesHeaderIsAdded Then
                    ' Other "#" directive lines inside a block are skipped, and only data lines
                    ' are kept under the block's header.
                    If Not lineValue.StartsWith("#") Then 'Ignore Hash - Expression
                        tmpArrayCount = tmpArrayCount + 1
                        Array.Resize(tmpArray, CInt(tmpArrayCount))
                        tmpArray(CInt(tmpArrayCount - 1)) = lineValue
                    End If
                    ' The last block is written when the final line is reached. This check sits
                    ' outside the "#" filter, so a trailing directive line still causes the write.
                    If totalArraysCount = progressArraysCount Then
                        'Add the Last Value
                        CopyLogFileToSettings("", tmpArray, True, entireFileName)
                    End If
                End If
            Next
        End If
        'Remove From Memory:
        tmpArray = Nothing
        iisLogFilelines = Nothing
        Exit Sub
' The error is logged and work goes on at the statement after the failing one.
LogError:
        ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteReportCategory", "ReadFileAndSeparateEntriesWRtoHeaders()", Err().Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' Is header
    ''' </summary>
    ''' <param name="firstLineText">First line text</param>
    ''' <returns>True, if it is header</returns>
    Private Shared Function IsFieldsHeader(ByVal firstLineText As String) As Boolean
        ' Returns True only for lines longer than seven characters that begin with "#Fields:". Any
        ' other line falls through to the default False. Array.FindIndex uses it as a predicate in
        ' LoadIisLogData.
        If firstLineText.Length > 7 Then
            If firstLineText.StartsWith("#Fields:") Then
                IsFieldsHeader = True
            End If
        End If
    End Function

    ''' <summary>
    ''' Copy Log Files Into &lt;ARKSPSettings&gt;\IISLogFiles.
    ''' With Filenames as: logfile_file(number).log
    ''' </summary>
    ''' <param name="logFileName">Log file name</param>
    ''' <param name="tmpArray">Temporary array</param>
    ''' <param name="arrayUsed">Array used True or False</param>
    ''' <param name="orgFileName">Orginal file name</param>
    Private Sub CopyLogFileToSettings(ByVal logFileName As String, _
        Optional ByVal tmpArray() As String = Nothing, _
        Optional ByVal arrayUsed As Boolean = False, _
        Optional ByVal orgFileName As String = "")
        Dim copiedFilesPath As String
        Dim fileCountNumber As Integer = 0
        Dim fullFileNameWithPath As String = ""
        copiedFilesPath = Path.Combine(ReportSettings.ReportGlobals.arkspPath, "ARKSPSettings\IISLogFiles")
        On Error GoTo LogError
        ' Tries _file1, _file2 and so on, and uses the first name that does not exist yet.
        ' Example: if orgFileName_file1.log and orgFileName_file2.log exist, the output goes to
        ' orgFileName_file3.log. Because of this, File.Copy never meets an existing target.
        While True
            fullFileNameWithPath = Path.Combine(copiedFilesPath, orgFileName & "_file" & (fileCountNumber + 1) & ".log")
            If File.Exists(fullFileNameWithPath) Then
                fileCountNumber += 1
            Else
                ' With arrayUsed the given lines are written as a new file. Otherwise logFileName
                ' is copied as it is, and tmpArray is not used.
                If arrayUsed Then
                    File.WriteAllLines(fullFileNameWithPath, tmpArray)
                Else
                    File.Copy(logFileName, fullFileNameWithPath)
                End If
                ' A failed write or copy resumes at the next statement, which is this Exit While,
                ' so the probe loop still ends after one attempt.
                Exit While
            End If
        End While
        Exit Sub
LogError:
        ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteReportCategory", "CopyLogFilesIntoARKSPSettingsDirectory()", Err().Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' Gets the unique elements of the header array
    ''' </summary>
    ''' <param name="headers">Header array</param>
    ''' <param name="uniqueHeaders">Unique header array</param>
    Private Sub GetUniqueHeaders(ByVal headers() As String, ByRef uniqueHeaders() As String)
        Dim sortedHeaders() As String
        Dim uniqueCount As Integer = 0
        Dim index As Integer

        Try
            ' Arrays are reference types, so sortedHeaders is the caller's array, and Array.Sort
            ' reorders the caller's headers in place.
            sortedHeaders = headers
            Array.Sort(sortedHeaders)
            ' Because the array is sorted, duplicates sit next to each other, and comparing each
            ' item with the one before it is enough. Example: {"b","a","b"} sorts to {"a","b","b"}
            ' and gives {"a","b"}. An empty input leaves uniqueHeaders unchanged.
            For index = 0 To sortedHeaders.Length - 1
                If index = 0 Then
                    Array.Resize(uniqueHeaders, uniqueCount + 1)
                    uniqueHeaders(0) = sortedHeaders(0)
                    uniqueCount += 1
                ElseIf sortedHeaders(index - 1) <> sortedHeaders(index) Then
                    Array.Resize(uniqueHeaders, uniqueCount + 1)
                    uniqueHeaders(uniqueCount) = sortedHeaders(index)
                    uniqueCount += 1
                End If
            Next
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ListReportCategory", "GetUniqueHeaderArrayElements()", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Reads the IIS log files and processes their entries
    ''' </summary>
    ''' <param name="isSingleFile">True, if only the given log file is read</param>
    ''' <param name="webApp">Selected web application</param>
    ''' <param name="logFilePath">Log file path</param>
    Public Sub LoadIisLogData(ByVal isSingleFile As Boolean, _
        Optional ByVal webApp As SPWebApplication = Nothing, _
        Optional ByVal logFilePath As String = "")
        Dim currentFileName As String
        Dim fileIndex As Integer
        Dim fileLines() As String
        Dim logFiles() As String
        Dim percentDone As Integer
        Dim processedCount As Integer
        Dim logFilesPath As String = Path.Combine(ReportSettings.ReportGlobals.arkspPath, "ARKSPSettings\IISLogFiles")
        currentFileName = ""
        ReDim logFiles(-1)
        On Error GoTo LogError
        ' In single-file mode only logFilePath is read. Otherwise every file in the block folder
        ' is read. When that folder is missing, logFiles stays empty and the loop is skipped.
        If isSingleFile Then
            Array.Resize(logFiles, 1)
            logFiles(0) = logFilePath
        ElseIf Directory.Exists(logFilesPath) Then
            logFiles = Directory.GetFiles(logFilesPath)
        End If
        processedCount = 0
        Dim totalFiles As Integer = logFiles.Length
        fileIndex = 0
        Dim logFile As String
        Dim fieldHeader As String
        Dim dateIndex As Integer
        Dim headerIndex As Integer
        Dim fieldsLine As String
        Dim fieldNames() As String
        Dim fieldCount As Integer
        Dim fieldValue As String
        Dim statusIndex As Integer
        Dim timeIndex As Integer
        Dim uriIndex As Integer
        Dim userIndex As Integer
        Dim fieldIdx As Integer
        Dim lineIdx As Integer
        Dim status As String
        Dim uriStem As String
        Dim userName As String
        Dim logDate As Date
        Dim logTime As Date
        For Each logFile In logFiles
            currentFileName = ""
            currentFileName = logFile
            fileIndex += 1
            ' totalFiles is at least one inside the loop, so the division is safe. Example: the
            ' third of four files gives CInt(300 / 4) = 75.
            percentDone = CInt(fileIndex * 100 / totalFiles)
            ReDim fileLines(-1)
            fileLines = File.ReadAllLines(logFile)
            If fileLines.Length > 0 Then
                ' Finds the first "#Fields:" line. Block files written by ReadLogFileEntries start
                ' with it, so it is usually index 0.
                headerIndex = Array.FindIndex(fileLines, 0, fileLines.Length, AddressOf IsFieldsHeader)
                ' The header's field names are separated by single spaces. Their positions give
                ' the column of each value in the data lines.
                fieldsLine = Trim(fileLines(headerIndex).Replace("#Fields:", ""))
                fieldCount = 0
                fieldHeader = ""
                fieldValue = ""
                fieldNames = fieldsLine.Split(" "c)
                fieldCount = fieldNames.Length
                dateIndex = 0
                timeIndex = 0
                uriIndex = 0
                userIndex = 0
                statusIndex = 0
                ' The URI, user and status indexes are set to -1 when their field name is missing,
                ' which makes the reads below skip them. Date and time have no such marker and
                ' fall back to column 0.
                If Not String.IsNullOrEmpty(fieldsLine) Then
                    If Not fieldsLine.Contains("cs-uri-stem") Then
                        uriIndex = -1
                    End If
                    If Not fieldsLine.Contains("cs-username") Then
                        userIndex = -1
                    End If
                    If Not fieldsLine.Contains("sc-status") Then
                        statusIndex = -1
                    End If
                End If
                ' Records the column position of each known W3C field name. Names that are not
                ' listed here are ignored.
                For fieldIdx = 0 To fieldNames.Length - 1
                    If fieldNames(fieldIdx) = "date" Then
                        dateIndex = fieldIdx
                    ElseIf fieldNames(fieldIdx) = "time" Then
                        timeIndex = fieldIdx
                    ElseIf fieldNames(fieldIdx) = "cs-uri-stem" Then
                        uriIndex = fieldIdx
                    ElseIf fieldNames(fieldIdx) = "cs-username" Then
                        userIndex = fieldIdx
                    ElseIf fieldNames(fieldIdx) = "sc-status" Then
                        statusIndex = fieldIdx
                    End If
                Next
                ' Starts at 1, skipping the first line, which is the header in files written by
                ' ReadLogFileEntries. Blank lines and "#" directive lines are also skipped.
                For lineIdx = 1 To fileLines.Length - 1
                    If Not String.IsNullOrEmpty(Trim(fileLines(lineIdx))) Then
                        If Not fileLines(lineIdx).StartsWith("#") Then
                            uriStem = ""
                            userName = ""
                            status = ""
                            ' Each value is read by splitting the line on spaces and taking the
                            ' column found in the header. CDate parses date and time using the
                            ' current culture.
                            logDate = CDate(fileLines(lineIdx).Split(" "c).GetValue(dateIndex))
                            logTime = CDate(fileLines(lineIdx).Split(" "c).GetValue(timeIndex))
                            If uriIndex <> -1 Then
                                uriStem = CStr(fileLines(lineIdx).Split(" "c).GetValue(uriIndex))
                            End If
                            If userIndex <> -1 Then
                                userName = CStr(fileLines(lineIdx).Split(" "c).GetValue(userIndex))
                            End If
                            If statusIndex <> -1 Then
                                status = CStr(fileLines(lineIdx).Split(" "c).GetValue(statusIndex))
                            End If
                            ' Only the "Site User Logon" report looks at user entries. IIS writes
                            ' "-" for an empty field, so only entries with a real user name have
                            ' their status logged.
                            If ReportName = "Site User Logon" Then
                                If Not String.IsNullOrEmpty(userName) Then
                                    If userName <> "-" Then
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteReportCategory", "CreateSQLTemporaryTablesAndLoadIISLogData()", "status: " & status)
                                    End If
                                End If
                            End If
                        End If
                    End If
                Next
                If fileLines.Length > 0 Then
                    Array.Clear(fileLines, 0, fileLines.Length - 1)
                End If
                fieldNames = Nothing
            End If
        Next
        logFiles = Nothing
        fileLines = Nothing
        ' The block folder is deleted with all its contents after every run, in single-file mode
        ' too, so the next ReadLogFileEntries pass starts numbering again at _file1.
        If Directory.Exists(logFilesPath) Then
            Directory.Delete(logFilesPath, True)
        End If
        Exit Sub
LogError:
        ' When a file was being processed, the log entry adds its path and progress counts. Resume
        ' Next then goes on with the next statement.
        If String.IsNullOrEmpty(currentFileName) Then
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteReportCategory", "CreateSQLTemporaryTablesAndLoadIISLogData()", Err().Description)
        Else
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteReportCategory", "CreateSQLTemporaryTablesAndLoadIISLogData()", Err().Description, "IIS log File: " & currentFileName, "Total files: " & totalFiles & " , Current file count: " & fileIndex)
        End If
        Resume Next
    End Sub

#End Region
#Region "RegionalSettings_UsedInLogReporting"
    ''' <summary>
    ''' Wraps the regional settings of one SharePoint web and turns its numeric codes into readable
    ''' text. If the web is Nothing, the field stays Nothing. Every property reads the field again
    ''' each time it is used.
    ''' </summary>
    Private Class RegionalSettingsInfo

        Private _regionalSettings As SPRegionalSettings = Nothing

        Public Sub New(ByVal web As SPWeb)
            If Not web Is Nothing Then
                _regionalSettings = web.RegionalSettings
            End If
        End Sub

        Public ReadOnly Property LocaleName() As String
            Get
                Return GetLocaleName(_regionalSettings.LocaleId)
            End Get
        End Property

        Public ReadOnly Property CalendarName() As String
            Get
                Return GetCalendarName(_regionalSettings.CalendarType)
            End Get
        End Property

        Public ReadOnly Property AlternateCalendarName() As String
            Get
                Return GetCalendarName(_regionalSettings.AlternateCalendarType)
            End Get
        End Property

        Public ReadOnly Property WorkDays() As String
            Get
                Return GetWorkDaysText(_regionalSettings.WorkDays)
            End Get
        End Property

        Public ReadOnly Property TimeZoneName() As String
            Get
                Return Me._regionalSettings.TimeZone.Description
            End Get
        End Property

        Public ReadOnly Property TimeFormat() As String
            Get
                ' IIf returns Object, which is converted here to the String the property returns.
                Return IIf(Me._regionalSettings.Time24, "24 hour", "12 hour")
            End Get
        End Property

        Public ReadOnly Property FirstDayOfWeek() As String
            Get
                Return GetFirstDayOfWeekName()
            End Get
        End Property

        Public ReadOnly Property FirstWeekOfYear() As String
            Get
                Return GetFirstWeekOfYearName()
            End Get
        End Property

        ''' <summary>
        ''' WorkDayStartHour is treated as minutes after midnight, which FormatHour turns into a
        ''' whole-hour AM/PM label.
        ''' </summary>
        Public ReadOnly Property WorkDayStart() As Object
            Get
                Return FormatHour(_regionalSettings.WorkDayStartHour)
            End Get
        End Property

        Public ReadOnly Property WorkDayEnd() As Object
            Get
                Return FormatHour(_regionalSettings.WorkDayEndHour)
            End Get
        End Property

        ''' <summary>
        ''' Calendar Type
        ''' </summary>
        ''' <param name="calendarType">Calendar Type</param>
        ''' <returns>Gets Calendar Type</returns>
        Private Function GetCalendarName(ByVal calendarType As Short) As String
            Dim calType As String = ""
            Try
                ' Maps the numeric calendar type to a name. Codes that are not listed, such as 2
                ' or 4, return an empty string.
                Select Case calendarType
                    Case 0
                        calType = "None"
                    Case 1
                        calType = "Gregorian"
                    Case 3
                        calType = "Japanese Emperor Era"
                    Case 5
                        calType = "Korean Tangun Era"
                    Case 6
                        calType = "Hijri"
                    Case 7
                        calType = "Buddhist"
                    Case 8
                        calType = "Hebrew Lunar"
                    Case 9
                        calType = "Gregorian Middle East French Calendar"
                    Case 10
                        calType = "Gregorian Arabic Calendar"
                    Case 11
                        calType = "Gregorian Transliterated English Calendar"
                    Case 12
                        calType = "Gregorian Transliterated French Calendar"
                    Case 16
                        calType = "Saka Era"
                End Select

            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("GetCalenderType", ex.Message)
            End Try
            Return calType
        End Function

        ''' <summary>
        ''' WorkDay's
        ''' </summary>
        ''' <param name="days">WorkDay</param>
        ''' <returns>Work Days</returns>
        Private Function GetWorkDaysText(ByVal days As Short) As String
            Dim workDaysText As String = ""

            Try
                ' The three common masks get fixed labels. Any other mask is spelled out day by
                ' day by BuildWeekdayNames.
                If days = 127 Then
                    workDaysText = "All days"
                ElseIf days = 63 Then
                    workDaysText = "Monday to Saturday"
                ElseIf days = 62 Then
                    workDaysText = "Monday to Friday"
                Else
                    workDaysText = BuildWeekdayNames(days)
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("GetWorkDays()", ex.Message)

            End Try
            Return workDaysText
        End Function

        ''' <summary>
        ''' Week Days
        ''' </summary>
        ''' <param name="days">Days</param>
        ''' <returns>Week days</returns>
        Private Function BuildWeekdayNames(ByVal days As Short) As Object
            Dim weekDays As String = ""

            Try
                ' Builds a binary string from the lowest bit up, so character 0 is bit 0. Example:
                ' 42 gives "010101", which is padded to "0101010".
                Do While days > 0
                    If Not String.IsNullOrEmpty(weekDays) Then
                        weekDays &= days Mod 2
                    Else
                        weekDays = days Mod 2
                    End If
                    days = days \ 2
                Loop

                Dim count As Short = 7
                ' Pads on the right to seven characters, so the higher, missing bits read as "0".
                ' Bits above the seventh make the string longer, but only characters 0 to 6 are
                ' read.
                If weekDays.Length < 7 Then
                    count = 7 - weekDays.Length
                    Do While count > 0
                        weekDays = weekDays + "0"
                        count = count - 1
                    Loop
                End If

                Dim arrweekDays() As Char = weekDays.ToCharArray()

                weekDays = ""
                'Implementation: This implementation is to represent days Like "Mon, Tue ,Wed"
                If CStr(arrweekDays(6)) = "1" Then
                    weekDays = weekDays + "Sun"
                End If
                If CStr(arrweekDays(5)) = "1" Then
                    weekDays = IIf(String.IsNullOrEmpty(weekDays), "Mon", weekDays + ", Mon")
                End If
                If CStr(arrweekDays(4)) = "1" Then
                    weekDays = IIf(String.IsNullOrEmpty(weekDays), "Tue", weekDays + ", Tue")
                End If
                If CStr(arrweekDays(3)) = "1" Then
                    weekDays = IIf(String.IsNullOrEmpty(weekDays), "Wed", weekDays + ", Wed")
                End If
                If CStr(arrweekDays(2)) = "1" Then
                    weekDays = IIf(String.IsNullOrEmpty(weekDays), "Thu", weekDays + ", Thu")
                End If
                If CStr(arrweekDays(1)) = "1" Then
                    weekDays = IIf(String.IsNullOrEmpty(weekDays), "Fri", weekDays + ", Fri")
                End If
                If CStr(arrweekDays(0)) = "1" Then
                    weekDays = IIf(String.IsNullOrEmpty(weekDays), "Sat", weekDays + ", Sat")
                End If

            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("GetWeeklyWorkDays()", ex.Message)
            End Try
            Return weekDays
        End Function

        ''' <summary>
        ''' First Day of the Week
        ''' </summary>
        ''' <returns>First Day of the Week</returns>
        Private Function GetFirstDayOfWeekName() As String
            Dim dayName As String = ""

            Try
                ' Day codes 0 to 6 map from Sunday to Saturday. Any other value returns an empty
                ' string.
                Select Case Me._regionalSettings.FirstDayOfWeek
                    Case 0
                        dayName = "Sunday"
                    Case 1
                        dayName = "Monday"
                    Case 2
                        dayName = "Tuesday"
                    Case 3
                        dayName = "Wednesday"
                    Case 4
                        dayName = "Thursday"
                    Case 5
                        dayName = "Friday"
                    Case 6
                        dayName = "Saturday"
                End Select
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("GetFirstDayOfWeek", ex.Message)
            End Try
            Return dayName
        End Function

        ''' <summary>
        ''' First Week of Year
        ''' </summary>
        ''' <returns>First Week of Year</returns>
        Private Function GetFirstWeekOfYearName() As String
            Dim firstYrWkWk As String = ""

            Try
                ' Codes 0 to 2 map to the three first-week rules. Any other value returns an empty
                ' string.
                Select Case Me._regionalSettings.FirstWeekOfYear
                    Case 0
                        firstYrWkWk = "Starts on Jan 1"
                    Case 1
                        firstYrWkWk = "First full week"
                    Case 2
                        firstYrWkWk = "First 4-day week"
                End Select
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("GetFirstWeekOfYear()", ex.Message)
            End Try
            Return firstYrWkWk
        End Function

        ''' <summary>
        ''' Work Hour
        ''' </summary>
        ''' <param name="hr">Work Hour</param>
        ''' <returns>Work Hour</returns>
        Private Function FormatHour(ByVal hr As Short) As String
            Dim workHr As String = "12 AM"

            Try
                ' hr counts minutes after midnight. 0 and 720 are named directly as midnight and
                ' noon, and other values are reduced to whole hours, dropping the minutes.
                If hr = 0 Then
                    workHr = "12 AM"
                    Return workHr
                ElseIf hr = 720 Then
                    workHr = "12 PM"
                    Return workHr
                ElseIf hr > 720 Then
                    ' workHr is a String, so the hour number is converted to text here and back to
                    ' a number in the next line. Example: 1020 gives 17, and (17 - 1) Mod 12 + 1
                    ' gives "5 PM". 780 gives "1 PM".
                    workHr = hr \ 60
                    workHr = (workHr - 1) Mod 12 + 1 & " PM"
                Else
                    ' Morning hours keep their number as it is. Example: 540 gives "9 AM", and 570
                    ' also gives "9 AM".
                    workHr = hr \ 60
                    workHr += " AM"
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("WorkHour()", ex.Message)
            End Try
            Return workHr
        End Function

        ''' <summary>
        ''' Local
        ''' </summary>
        ''' <param name="localId">Local</param>
        ''' <returns>Local</returns>
        Private Function GetLocaleName(ByVal localId As UInteger) As String
            Dim slocalName As String = "English (United States)"

            Try
                If localId = 1033 Then 'This code is because, the First time, SharePoint Sites SPRegionalsettings will get "English United States code"
                    slocalName = "English (United States)"
                Else
                    'Second time Web Sites SPRegionalsettings will come here, compare above code with Installed localenames
                    For Each spLocale As SPLocale In _regionalSettings.Locales
                        If localId = spLocale.LCID Then
                            slocalName = spLocale.DisplayName
                        End If
                    Next
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("GetLocale()", ex.Message)
            End Try
            Return slocalName
        End Function

    End Class
#End Region

    ''' <summary>
    ''' The scope values are explicit integers, so each scope keeps its number wherever it is stored
    ''' or compared as an Integer.
    ''' </summary>
    Public Enum ReportScope As Integer
        Farm = 0
        WebApplication = 1
        SiteCollection = 2
        Site = 3
        FirstAndLastActivity = 4
    End Enum

End Class
