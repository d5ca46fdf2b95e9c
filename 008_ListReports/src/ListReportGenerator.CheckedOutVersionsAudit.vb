' Builds rows in a shared report DataTable from SharePoint document data for three reports:
' checked-out files, per-file version history, and audit events. The recursive walkers scan a
' folder's files first and then its subfolders. Each added row is pushed to the database at once
' through the shared adapter. Progress is _processedCount over _totalCount, fields shared across
' the recursion and reset by the entry methods before a walk. The walkers check for cancellation
' between items, and on error they log and resume with the next statement.
Imports Microsoft.SharePoint
Imports Pelvera.Office.Application
Imports Pelvera.Office.Application.Logging
Imports Microsoft.SharePoint.Utilities
Imports Microsoft.SharePoint.Administration
Imports System.Reflection
Imports System.Data.SqlClient
Partial Public Class ListReportGenerator
 Inherits ReportBase

#Region "Checked Out Documents Report"

#Region "  Write Checked Out Documents "

#End Region

#Region "Checked Out Documents Report"

 ''' <summary>
 ''' Adds a row only for files whose checkout status is not None, then recurses into every subfolder
 ''' with the same web.
 ''' </summary>
 Private Sub ReportCheckedOutFiles(ByVal web As SPWeb, ByVal folder As SPFolder)
   On Error GoTo ErrorHandler
   Dim file As SPFile
   Dim subFolder As SPFolder
   Dim row As DataRow
   For Each file In folder.Files
     ' Cancellation returns from this folder's call only; the calling level goes on to its next
     ' subfolder, which checks again at its first file.
     If NeedToCancelReportDataCollection2() Then
       Exit Sub
     End If
     ' A zero total is raised to 1, so the percentage below never divides by zero.
     If _totalCount <= 0 Then
       _totalCount = 1
     End If
     ' The percentage is processed over total, so 30 files seen out of 120 reports 25.
     ReportProgress("Retrieving " + _reportName + " information for '" & file.Url & "' in '" + web.Title + "'", _processedCount / _totalCount * 100)
     If Not String.IsNullOrEmpty(_taskName) Then
       Session.SetWorking(False)
     End If
     If Not file.CheckOutStatus = SPFile.SPCheckOutStatus.None Then
       row = _reportTable.NewRow()
       row.Item("Web URL") = web.Url
       row.Item("Web Title") = web.Title
       row.Item("Item URL") = file.Url
       row.Item("Created By") = file.Author.LoginName
       row.Item("Created Date") = web.RegionalSettings.TimeZone.UTCToLocalTime(file.TimeCreated)
       ' Bytes are divided by 1048576 to get megabytes, so 3145728 bytes gives "3.000". The "#"
       ' pattern leaves out a leading zero, so half a megabyte shows as ".500".
       row.Item("Size (in MB)") = Format(file.TotalLength / (1048576), "#.000")
       row.Item("Checked Out By") = file.CheckedOutBy.LoginName
       ' Both dates are stored as UTC and converted to the web's regional time zone.
       row.Item("Checked Out Date") = web.RegionalSettings.TimeZone.UTCToLocalTime(file.CheckedOutDate)
       row.Item("Check Out Status") = file.CheckOutStatus.ToString
       _reportTable.Rows.Add(row)
       If Not row Is Nothing Then
         row = Nothing
       End If
       ' Update runs after every added row, so each match reaches the database as it is found
       ' rather than at the end.
       _reportAdapter.Update(_reportTable)
     End If
     ' Every file visited is counted, checked out or not, so progress tracks files scanned rather
     ' than rows written.
     _processedCount += 1
   Next

   For Each subFolder In folder.SubFolders
     ReportCheckedOutFiles(web, subFolder)
   Next
   Exit Sub
ErrorHandler:
   ' With Resume Next, a file whose author or checkout user cannot be read does not stop the walk
   ' of the remaining files.
   ErrorLog.ActiveErrorLogWriter.WriteToLog("ListReportCategory", "WriteListCheckedOutDocumentsInfoIntoDB()", Err.Number & vbTab & Err.Description & vbTab & web.Url)
   Resume Next
 End Sub

 Private Sub RunReport()
   ' Any failing step is logged and skipped, and the method carries on.
   On Error GoTo ErrorHandler

   _totalCount = 0
   _processedCount = 0
   ' When _reportScope is 3, only _currentList is walked from its root folder; otherwise all lists
   ' of _currentWeb go through EnumerateLists2.
   If _reportScope = 3 Then
     ' The total is set to 1 before the first progress call so it reports 0 percent, and is then
     ' replaced by the list's item count.
     _totalCount = 1
     ReportProgress("Retrieving " + _reportName + " information for '" & _currentList.Title & "' in '" & _currentWeb.Title & "'", _processedCount / _totalCount * 100)
     _currentWeb.Lists.IncludeRootFolder = True
     Dim rootFolder As SPFolder = _currentList.RootFolder
     _totalCount = _currentList.Items.Count
     WriteVersionHistory(_currentWeb, _currentList, rootFolder)
   Else
     ReportProgress("Retrieving details for '" & _currentWeb.Title & "'", 0)
     Dim lists As SPListCollection = _currentWeb.Lists
     _totalCount = GetAllListCount2(_currentWeb, _listFilter)
     EnumerateLists2(_currentWeb, lists)
   End If
   Exit Sub
ErrorHandler:
   ErrorLog.ActiveErrorLogWriter.WriteToLog("ListReportCategory", "RunReport()", Err.Number & vbTab & Err.Description)
   Resume Next
 End Sub

 ''' <summary>
 ''' Writes one row for the file's current version and one for each entry in Versions. This is why
 ''' Number of Versions is Versions.Count + 1, so three older versions give 4. Files ending in .aspx
 ''' and subfolders named FORMS are skipped.
 ''' </summary>
 Private Sub WriteVersionHistory(ByVal web As SPWeb, ByVal list As SPList, ByVal folder As SPFolder)
   On Error GoTo ErrorHandler
   Dim file As SPFile
   Dim subFolder As SPFolder
   Dim row As DataRow
   Dim version As SPFileVersion
   Dim versions As SPFileVersionCollection
   If folder.Exists Then
     If Not String.IsNullOrEmpty(_taskName) Then
       Session.SetWorking(False)
     End If
     For Each file In folder.Files
       If NeedToCancelReportDataCollection2() Then
         Exit Sub
       End If
       ' Null and .aspx files get no rows but still reach the counter below.
       If Not file Is Nothing Then
         If Not file.Url.EndsWith(".aspx") Then
           If _totalCount <= 0 Then
             _totalCount = 1
           End If
           ReportProgress("Retrieving  " + _reportName + " information for '" & file.ServerRelativeUrl & "' in '" + web.Title + "'", _processedCount / _totalCount * 100)
           row = _reportTable.NewRow()
           row.Item("Document Url") = file.Url
           row.Item("Latest Version") = file.MajorVersion & "." & file.MinorVersion
           row.Item("Number of Versions") = file.Versions.Count + 1
           row.Item("Version ID") = file.MajorVersion & "." & file.MinorVersion
           row.Item("Created By") = file.Author.LoginName
           row.Item("Created Date") = web.RegionalSettings.TimeZone.UTCToLocalTime(file.TimeCreated)
           row.Item("Modified By") = file.ModifiedBy.LoginName
           row.Item("Modified Date") = web.RegionalSettings.TimeZone.UTCToLocalTime(file.TimeLastModified)
           row.Item("Size (in MB)") = Format(file.TotalLength / (1048576), "#.000")
           _reportTable.Rows.Add(row)
           If Not row Is Nothing Then
             row = Nothing
           End If
           _reportAdapter.Update(_reportTable)
           versions = file.Versions
           For Each version In versions
             If NeedToCancelReportDataCollection2() Then
               Exit Sub
             End If
             Dim versionRow As DataRow = _reportTable.NewRow()
             versionRow.Item("Document Url") = file.Url
             ' Mid from position 2 drops the first character of the vti_sourcecontrolversion
             ' property value.
             versionRow.Item("Latest Version") = Mid(file.Properties("vti_sourcecontrolversion"), 2)
             versionRow.Item("Number of Versions") = file.Versions.Count + 1
             versionRow.Item("Version ID") = Mid(version.Properties("vti_sourcecontrolversion"), 2)
             versionRow.Item("Created By") = file.Author.LoginName
             versionRow.Item("Created Date") = web.RegionalSettings.TimeZone.UTCToLocalTime(file.TimeCreated)
             versionRow.Item("Modified By") = version.CreatedBy.LoginName
             versionRow.Item("Modified Date") = web.RegionalSettings.TimeZone.UTCToLocalTime(version.Created)
             ' Unlike the current-version row, this size string is converted back to a Double.
             versionRow.Item("Size (in MB)") = CDbl(Format(version.Size / (1048576), "#.000"))
             _reportTable.Rows.Add(versionRow)
             If Not versionRow Is Nothing Then
               versionRow = Nothing
             End If
             _reportAdapter.Update(_reportTable)
           Next
         End If
       End If
       _processedCount += 1
     Next

     For Each subFolder In folder.SubFolders
       If NeedToCancelReportDataCollection2() Then
         Exit Sub
       End If
       If Not subFolder Is Nothing Then
         ' Upper-casing the name means "Forms" and "forms" are both excluded from the descent.
         If Not subFolder.Name.ToUpper() = "FORMS" Then
           If NeedToCancelReportDataCollection2() Then
             Exit Sub
           End If

           WriteVersionHistory(web, list, subFolder)
         End If
       End If
     Next
   End If
   Exit Sub
ErrorHandler:
   ErrorLog.ActiveErrorLogWriter.WriteToLog("ListReportCategory", "WriteListVersionHistoryReportInfoIntoDB()", Err.Number & vbTab & Err.Description & vbTab & web.Url)
   Resume Next
 End Sub

#End Region

#Region " Write Audit Event Report "

 ''' <summary>
 ''' Under On Error Resume Next, failures do not jump anywhere, so the event-type lookup is guarded
 ''' by clearing and then testing Err by hand.
 ''' </summary>
 Private Sub WriteAuditEventReport()
   On Error Resume Next
   _totalCount = 1
   _processedCount = 0
   If _reportScope = 3 Then
     _totalCount = 1
     ReportProgress("Retrieving " + _reportName + " information for '" & _currentList.Title & "' in '" & _currentWeb.Title & "'", _processedCount / _totalCount * 100)
     ' Clearing first keeps an error left from the progress call from being taken as a lookup
     ' failure.
     Err.Clear()

     Dim eventType As SPAuditEventType = SharePointHelper.AuditNameToEventType(_reportName)
     ' A failed lookup is logged, and the method returns without generating the report.
     If Err.Number <> 0 Then
       ErrorLog.ActiveErrorLogWriter.WriteToLog("ListReportCategory", MethodBase.GetCurrentMethod().Name & " - Get Audit Event", Err.Number & vbTab _
 & Err.Description & vbTab & _currentWeb.Url)
       Exit Sub
     End If
     GenerateReport(_currentWeb, _currentList, eventType)
   Else
     ReportProgress("Retrieving details for '" & _currentWeb.Title & "'", 0)
     Dim lists As SPListCollection = _currentWeb.Lists
     _totalCount = GetAllListCount2(_currentWeb, _listFilter)
     EnumerateLists2(_currentWeb, lists)
   End If
 End Sub

#End Region

#End Region

End Class
