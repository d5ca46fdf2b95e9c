' Collects per-item, per-attachment and per-permission data from SharePoint lists and folders into
' rows of the shared _reportTable, and pushes each new row to the database through _reportAdapter.
' The Start methods reset _processedCount and _totalCount. They then either write one list
' directly when _reportScope is 3, or set _totalCount to the filtered list count and pass
' _currentWeb's lists to EnumerateLists2. The item-based Write methods overwrite _totalCount with
' their own item count, report progress as processed over total, and poll
' NeedToCancelReportDataCollection2 to stop early. Runtime errors are logged with the web URL, and
' execution resumes at the next statement.
Imports Microsoft.SharePoint
Imports System.Data.SqlClient
Imports Pelvera.Office.Application.Logging

Partial Public Class ListReportGenerator
    Inherits ReportBase

#Region "Private Variable Declaration"

#End Region


    ''' <summary>
    ''' Writes the summary report for one list: one row per attachment of each item, or one row for
    ''' an item with no attachments. Each row carries web, list, item, author, editor, dates,
    ''' publishing state and content type.
    ''' </summary>
    Private Sub WriteListItemSummaryReport(ByVal web As SPWeb, ByVal targetList As SPList)
        Dim attachments As Integer
        ' Any runtime error jumps to ErrHandler, which logs it; Resume Next then continues at the
        ' statement after the one that failed, so a bad field leaves that column unset and the
        ' loop goes on.
        On Error GoTo ErrHandler
        Dim rows As DataRow
        Dim listItemCollection As SPListItemCollection
        Dim listWebUrl As String = web.Url
        Dim listWebTitle As String = web.Title
        Dim listBaseTemplate As String = targetList.BaseTemplate.ToString()
        Dim listTitle As String = targetList.Title
        Dim attachmentFile As SPFile
        Dim UrlFileName As String
        Dim listItem As SPListItem
        Dim attachmentsArrayList As ArrayList
        Dim attachmentName As String
        Dim result As Boolean = False

        ' Retrieve the list items information.
        listItemCollection = targetList.Items
        ' _totalCount is replaced with this list's item count, so the percentages in the loop are
        ' measured against this list alone, not against the list total set by the Start methods.
        _totalCount = listItemCollection.Count
        result = IsLibrary2(targetList)
        ' The progress status is updated only when _taskName is set.
        If Not String.IsNullOrEmpty(_taskName) Then
            Session.SetWorking(False)
        End If
        For Each listItem In listItemCollection

            ' Checked before each item; when it returns True the method leaves at once, and rows
            ' already pushed by earlier Update calls stay in the database.
            If NeedToCancelReportDataCollection2() Then
                Return
            End If

            ' Reset Counter when Report Level option is 'Web' or 'Site'.
            If _totalCount > 0 Then
                _processedCount = _processedCount + 1
            Else
                ' Inside the loop the count is normally positive; this branch keeps the divisor at
                ' one so the percentage below never divides by zero.
                _totalCount = 1
            End If

            ' The percent is processed over total times 100, e.g. 3 of 12 items gives CInt(0.25 *
            ' 100) = 25. The item is shown by Title, falling back to Name when Title is empty.
            ReportProgress("Retrieving " & _reportName & " information for '" & IIf(listItem.Title <> "", listItem.Title, listItem.Name) & "' in '" & _currentWeb.Title & "'", CInt((_processedCount / _totalCount) * 100))
            ' A fresh list is built per item and filled with its attachment file names.
            attachmentsArrayList = New ArrayList()
            If (listItem.Attachments.Count > 0) Then
                attachments = listItem.Attachments.Count
                For Each attachmentName In (listItem.Attachments)
                    attachmentsArrayList.Add(attachmentName)
                Next
            End If
            ' An item without attachments gets the single marker entry "Nil", so the loop below
            ' still emits exactly one row for it.
            If attachmentsArrayList.Count = 0 Then
                attachmentsArrayList.Add("Nil")
            End If
            ' One DataRow per entry: an item with three attachments yields three rows that repeat
            ' the item fields and differ in attachment name and size.
            For Each UrlFileName In attachmentsArrayList
                rows = Me._reportTable.NewRow()
                rows.Item("Web URL") = listWebUrl
                rows.Item("Web Title") = listWebTitle
                rows.Item("Base Template") = listBaseTemplate
                rows.Item("List Name") = listTitle
                rows.Item("Item URL") = targetList.Title & "/" & listItem.Title
                ' Files take Title as Item Name and folders take Name; any other object type
                ' leaves the column unset.
                If listItem.FileSystemObjectType = SPFileSystemObjectType.File Then
                    rows.Item("Item Name") = listItem.Title
                ElseIf listItem.FileSystemObjectType = SPFileSystemObjectType.Folder Then
                    rows.Item("Item Name") = listItem.Name
                End If
                ' Attachments information will be written to DB.
                If UrlFileName <> "Nil" Then
                    rows.Item("Attachments") = UrlFileName
                    ' attachments was set above to this item's attachment count, so every row of
                    ' the item repeats the same total.
                    rows.Item("Number of Attachments") = attachments
                    ' The attachment is fetched through the web by prefixing the item's attachment
                    ' folder URL (UrlPrefix) to the file name, so that its size can be read.
                    attachmentFile = web.GetFile(listItem.Attachments.UrlPrefix & UrlFileName)
                    ' Bytes are divided by 1,048,576 and rounded to three decimals through a
                    ' format string, e.g. 1,572,864 bytes gives 1.5, then "1.500", which is stored
                    ' as 1.5.
                    rows.Item("Size (in MB)") = CDbl(Format(attachmentFile.TotalLength / (1024 * 1024), "#.000"))
                    attachmentFile = Nothing
                Else
                    rows.Item("Number of Attachments") = 0
                End If
                ' User fields read as text in an "id;#name" form; Mid from one past the first "#"
                ' keeps the name, e.g. "5;#Owner" gives "Owner". With no "#", InStr returns 0 and
                ' Mid from position 1 keeps the whole string.
                rows.Item("Created By") = Mid(listItem("Author").ToString(), InStr(listItem("Author").ToString(), "#") + 1)
                rows.Item("Created Date") = listItem("Created")
                rows.Item("Modified By") = Mid(listItem("Editor").ToString(), InStr(listItem("Editor").ToString(), "#") + 1)
                rows.Item("Modified Date") = listItem("Modified")
                rows.Item("Has Published Version") = IIf(listItem.HasPublishedVersion, "Yes", "No")
                rows.Item("Content Type") = listItem.ContentType.Name
                Me._reportTable.Rows.Add(rows)
                If (Not rows Is Nothing) Then
                    rows = Nothing
                End If
                ' Update sends only rows still marked as added and then accepts them. Calling it
                ' after every row therefore writes each row once, and earlier rows are kept if the
                ' loop later stops.
                Me._reportAdapter.Update(Me._reportTable)
            Next
            attachmentsArrayList.Clear()
            attachmentsArrayList = Nothing
        Next

        Exit Sub
ErrHandler:
        ' Logs the tab-separated error number, description and web URL under the list report
        ' category before resuming at the statement after the failure.
        ErrorLog.ActiveErrorLogWriter.WriteToLog("ListReportCategory", "WriteListItemSummaryReportInfoIntoDB()", CStr(Err.Number) & vbTab & Err.Description & vbTab & web.Url)
        Resume Next

    End Sub

    ''' <summary>
    ''' Writes the details report for one list as one row per item, taking Item URL, name and size
    ''' from the item's file.
    ''' </summary>
    Private Sub WriteListItemDetailsReport(ByVal web As SPWeb, ByVal targetList As SPList)

        On Error GoTo ErrHandler

        Dim listItem As SPListItem
        Dim listItemCollection As SPListItemCollection
        Dim listWebUrl As String = web.Url
        Dim listWebTitle As String = web.Title
        Dim listBaseTemplate As String = targetList.BaseTemplate.ToString()
        Dim listTitle As String = targetList.Title
        Dim rows As DataRow

        listItemCollection = targetList.Items()
        ' Retrieve the list items information.
        Me._totalCount = listItemCollection.Count()

        If Not String.IsNullOrEmpty(Me._taskName) Then
            Session.SetWorking(False)
        End If

        For Each listItem In listItemCollection

            If (Me.NeedToCancelReportDataCollection2()) Then
                Return
            End If

            ' Reset Counter when Report Level option is 'Web' or 'Site'.
            If (Me._totalCount > 0) Then
                Me._processedCount += 1
            Else
                Me._totalCount = 1
            End If

            Me.ReportProgress("Retrieving " & Me._reportName & " information for '" & IIf(listItem.Title <> "", listItem.Title, listItem.Name) & "' in '" & _currentWeb.Title & "'", CInt((Me._processedCount / Me._totalCount) * 100))
            rows = Me._reportTable.NewRow()
            rows.Item("Web URL") = listWebUrl
            rows.Item("Web Title") = listWebTitle
            rows.Item("Base Template") = listBaseTemplate
            rows.Item("List Name") = listTitle
            rows.Item("Item URL") = listItem.File.Url
            rows.Item("Item Name") = listItem.Name
            ' Size is filled only when the file exists, converted to MB as in the summary report;
            ' otherwise the column stays unset.
            If (listItem.File.Exists) Then
                rows("Size (in MB)") = CDbl(Format(listItem.File.TotalLength / (1024 * 1024), "#.000"))
            End If
            rows.Item("Created By") = Mid(listItem("Author").ToString(), InStr(listItem("Author").ToString(), "#") + 1)
            rows.Item("Created Date") = listItem("Created")
            rows.Item("Modified By") = Mid(listItem("Editor").ToString(), InStr(listItem("Editor").ToString(), "#") + 1)
            rows.Item("Modified Date") = listItem("Modified")
            rows.Item("Has Published Version") = IIf(listItem.HasPublishedVersion, "Yes", "No")
            rows.Item("Content Type") = listItem.ContentType.Name
            Me._reportTable.Rows.Add(rows)
            If (Not rows Is Nothing) Then
                rows = Nothing
            End If
            ' As in the summary report, each row is pushed to the database right after it is
            ' added.
            Me._reportAdapter.Update(Me._reportTable)
        Next
        Exit Sub
ErrHandler:
        ErrorLog.ActiveErrorLogWriter.WriteToLog("ListReportCategory", "WriteListItemSummaryReportInfoIntoDB()", CStr(Err.Number) & vbTab & Err.Description & vbTab & web.Url)
        Resume Next

    End Sub

    ''' <summary>
    ''' Writes one row per item, with columns chosen by IsLibrary2. Library items get the file URL,
    ''' name and size; other lists get a title-based URL, a name chosen by object type and the
    ''' attachment names joined by commas.
    ''' </summary>
    Private Sub WriteListItemReport(ByVal web As SPWeb, ByVal targetList As SPList)

        On Error GoTo ErrHandler

        Dim listItem As SPListItem
        Dim listItemCollection As SPListItemCollection = targetList.Items()
        ' Retrieve the list items information.
        Me._totalCount = listItemCollection.Count()

        If Not String.IsNullOrEmpty(Me._taskName) Then
            Session.SetWorking(False)
        End If

        Dim rows As DataRow
        Dim attachments As String
        Dim attachmentName As String

        For Each listItem In listItemCollection

            If (Me.NeedToCancelReportDataCollection2()) Then
                Return
            End If

            ' Reset Counter when Report Level option is 'Web' or 'Site'.
            If (Me._totalCount > 0) Then
                Me._processedCount += 1
            Else
                Me._totalCount = 1
            End If

            Me.ReportProgress("Retrieving " & Me._reportName & " information for '" & IIf(listItem.Title <> "", listItem.Title, listItem.Name) & "' in '" & _currentWeb.Title & "'", CInt((Me._processedCount / Me._totalCount) * 100))
            rows = Me._reportTable.NewRow()
            rows.Item("Web URL") = web.Url
            rows.Item("Web Title") = web.Title
            rows.Item("Base Template") = targetList.BaseTemplate.ToString()
            rows.Item("List Name") = targetList.Title
            If IsLibrary2(targetList) Then
                rows.Item("Item URL") = listItem.File.Url
                rows.Item("Item Name") = listItem.Name
                If (listItem.File.Exists) Then
                    rows("Size (in MB)") = CDbl(Format(listItem.File.TotalLength / (1024 * 1024), "#.000"))
                End If
            Else
                rows.Item("Item URL") = targetList.Title & "/" & listItem.Title
                If listItem.FileSystemObjectType = SPFileSystemObjectType.File Then
                    rows.Item("Item Name") = listItem.Title
                ElseIf listItem.FileSystemObjectType = SPFileSystemObjectType.Folder Then
                    rows.Item("Item Name") = listItem.Name
                End If
                ' Names are joined with commas and no spaces, e.g. "a.txt" and "b.pdf" give
                ' "a.txt,b.pdf"; an item without attachments stores the empty string.
                attachments = ""
                For Each attachmentName In listItem.Attachments
                    If String.IsNullOrEmpty(attachments) Then
                        attachments = attachmentName
                    Else
                        attachments = attachments & "," & attachmentName
                    End If
                Next
                rows.Item("Attachments") = attachments
            End If
            rows.Item("Created By") = Mid(listItem("Author").ToString(), InStr(listItem("Author").ToString(), "#") + 1)
            rows.Item("Created Date") = listItem("Created")
            rows.Item("Modified By") = Mid(listItem("Editor").ToString(), InStr(listItem("Editor").ToString(), "#") + 1)
            rows.Item("Modified Date") = listItem("Modified")
            rows.Item("Has Published Version") = IIf(listItem.HasPublishedVersion, "Yes", "No")
            rows.Item("Content Type") = listItem.ContentType.Name
            Me._reportTable.Rows.Add(rows)
            If (Not rows Is Nothing) Then
                rows = Nothing
            End If
            Me._reportAdapter.Update(Me._reportTable)
        Next
        Exit Sub
ErrHandler:
        ErrorLog.ActiveErrorLogWriter.WriteToLog("ListReportCategory", "WriteListItemSummaryReportInfoIntoDB()", CStr(Err.Number) & vbTab & Err.Description & vbTab & web.Url)
        Resume Next

    End Sub

    ''' <summary>
    ''' Entry point for the list report. With _reportScope equal to 3 it reports only _currentList,
    ''' with a total of one, through WriteListItemSecurityReport. Otherwise it sets _totalCount to
    ''' the filtered list count of _currentWeb and hands that web's lists to EnumerateLists2.
    ''' </summary>
    Private Sub StartListReport()
        ' Any failure in this method skips the failing statement without writing a log entry.
        On Error Resume Next
        _totalCount = 0
        _processedCount = 0
        Dim lists As SPListCollection
        If _reportScope = 3 Then
            _totalCount = 1
            ' _processedCount is still zero here, so this first message always shows 0 percent.
            Me.ReportProgress("Retrieving " & _reportName & " information for '" & _currentList.Title & "' in '" & _currentWeb.Title & "'", CInt((_processedCount / _totalCount) * 100))
            WriteListItemSecurityReport(_currentWeb, _currentList)
            Return
        End If
        ReportProgress("Retrieving details for '" & _currentWeb.Title & "'", 0)
        lists = _currentWeb.Lists
        _totalCount = CInt(GetAllListCount2(_currentWeb, _listFilter))
        EnumerateLists2(_currentWeb, lists)
    End Sub

    ''' <summary>
    ''' Writes one row per role assignment of each item, naming the member and its permission
    ''' levels; an item with no assignments yields no row and no progress message.
    ''' </summary>
    Private Sub WriteListItemSecurityReport(ByVal web As SPWeb, ByVal targetList As SPList)

        On Error GoTo ErrHandler

        Dim listItem As SPListItem
        Dim listItemCollection As SPListItemCollection = targetList.Items()
        ' Retrieve the list items information.
        Me._totalCount = listItemCollection.Count()

        If Not String.IsNullOrEmpty(Me._taskName) Then
            Session.SetWorking(False)
        End If

        Dim webURL As String
        Dim itemURL As String
        Dim roleAssignment As SPRoleAssignment
        Dim roleAssignmentCollection As SPRoleAssignmentCollection
        Dim roleDefinition As SPRoleDefinition
        Dim roleDefinitionCollection As SPRoleDefinitionBindingCollection
        Dim permissionLevel As String
        Dim rows As DataRow

        For Each listItem In listItemCollection

            If (Me.NeedToCancelReportDataCollection2()) Then
                Return
            End If

            ' Reset Counter when Report Level option is 'Web' or 'Site'.
            If (Me._totalCount > 0) Then
                Me._processedCount += 1
            Else
                Me._totalCount = 1
            End If

            roleAssignmentCollection = listItem.RoleAssignments

            ' webURL is the web's own URL when it is the root web, otherwise the URL of the site
            ' collection's root web; item URLs below append server-relative paths to it.
            webURL = ""
            itemURL = ""
            If web.IsRootWeb Then
                webURL = web.Url
            Else
                webURL = web.Site.RootWeb.Url
            End If

            For Each roleAssignment In roleAssignmentCollection
                itemURL = ""

                rows = Me._reportTable.NewRow()

                rows.Item("Web URL") = web.Url
                rows.Item("Web Title") = web.Title
                rows.Item("Base Template") = targetList.BaseTemplate.ToString()
                rows.Item("List Name") = targetList.Title
                If IsLibrary2(targetList) Then
                    itemURL = webURL & listItem.File.ServerRelativeUrl
                    ' Progress is reported inside the assignment loop, so an item's message
                    ' repeats once for each of its role assignments.
                    Me.ReportProgress("Retrieving " & Me._reportName & " information for '" & itemURL & "' in '" & web.Title & "'", CInt((Me._processedCount / Me._totalCount) * 100))
                    rows.Item("Item URL") = itemURL
                    rows.Item("Item Name") = listItem.Name
                Else
                    ' Non-library items get the list root folder's server-relative URL followed by
                    ' a slash and the item title.
                    itemURL = webURL & targetList.RootFolder.ServerRelativeUrl & "/" & listItem.Title
                    Me.ReportProgress("Retrieving " & Me._reportName & " information for '" & itemURL & "' in '" & web.Title & "'", CInt((Me._processedCount / Me._totalCount) * 100))
                    rows.Item("Item URL") = itemURL
                    If listItem.FileSystemObjectType = SPFileSystemObjectType.File Then
                        rows.Item("Item Name") = listItem.Title
                    ElseIf listItem.FileSystemObjectType = SPFileSystemObjectType.Folder Then
                        rows.Item("Item Name") = listItem.Name
                    End If
                End If
                rows.Item("Groups/Users") = roleAssignment.Member.Name
                permissionLevel = ""
                roleDefinitionCollection = roleAssignment.RoleDefinitionBindings
                ' Binding names are joined with ", " and the trailing separator is then cut, e.g.
                ' "Read, Contribute, " becomes "Read, Contribute"; no bindings leaves an empty
                ' string.
                For Each roleDefinition In roleDefinitionCollection
                    permissionLevel = permissionLevel & roleDefinition.Name & ", "
                Next
                If permissionLevel.EndsWith(", ") Then
                    permissionLevel = Mid(permissionLevel, 1, Len(permissionLevel) - 2)
                End If
                rows.Item("Permission Levels") = permissionLevel
                Me._reportTable.Rows.Add(rows)
                If (Not rows Is Nothing) Then
                    rows = Nothing
                End If
                Me._reportAdapter.Update(Me._reportTable)
            Next

        Next

        Exit Sub
ErrHandler:

        ErrorLog.ActiveErrorLogWriter.WriteToLog("ListReportCategory", "WriteListItemSecurityReportInfoIntoDB()", CStr(Err.Number) & vbTab & Err.Description & vbTab & web.Url)
        Resume Next

    End Sub

    ''' <summary>
    ''' Same flow as StartListReport, except that with _reportScope 3 it starts the recursive folder
    ''' walk at the root folder of _currentList.
    ''' </summary>
    Private Sub StartFolderSecurityReport()
        On Error Resume Next
        _totalCount = 0
        _processedCount = 0
        Dim lists As SPListCollection
        If _reportScope = 3 Then
            _totalCount = 1
            Me.ReportProgress("Retrieving " & _reportName & " information for '" & _currentList.Title & "' in '" & _currentWeb.Title & "'", CInt((_processedCount / _totalCount) * 100))
            WriteFolderSecurityReport(_currentWeb, _currentList, _currentList.RootFolder)
            Return
        End If
        ReportProgress("Retrieving details for '" & _currentWeb.Title & "'", 0)
        lists = _currentWeb.Lists
        _totalCount = CInt(GetAllListCount2(_currentWeb, _listFilter))
        EnumerateLists2(_currentWeb, lists)
    End Sub

    ''' <summary>
    ''' Recursively writes one row per role assignment of each folder, starting at the given folder
    ''' and descending depth-first through SubFolders.
    ''' </summary>
    Private Sub WriteFolderSecurityReport(ByVal web As SPWeb, ByVal targetList As SPList, ByVal folder As SPFolder)

        On Error GoTo ErrHandler

        Dim roleAssignment As SPRoleAssignment
        Dim roleAssignmentCollection As SPRoleAssignmentCollection = Nothing
        Dim roleDefinition As SPRoleDefinition
        Dim roleDefinitionCollection As SPRoleDefinitionBindingCollection
        Dim permissionLevel As String = ""
        Dim subFolder As SPFolder
        Dim folderUrl As String
        Dim webURL As String
        Dim rows As DataRow

        ' A folder named "forms" in any letter case gets no rows and no progress step, but the
        ' subfolder loop after this block still descends into it.
        If Not (folder Is Nothing) And Not (folder.Name.ToLower = "forms") Then

            ' Each reported folder adds one to _processedCount; the percentage uses the
            ' _totalCount set by the caller, which this method does not change.
            Me._processedCount += 1
            Me.ReportProgress("Retrieving " & Me._reportName & " information for '" & folder.Name & "' in '" & targetList.Title & "'", CInt((Me._processedCount / Me._totalCount) * 100))

            If Not String.IsNullOrEmpty(Me._taskName) Then
                Session.SetWorking(False)
            End If

            ' Folders without a list item keep roleAssignmentCollection as Nothing, so they
            ' produce no rows while their subfolders are still walked.
            If Not (folder.Item Is Nothing) Then
                roleAssignmentCollection = folder.Item.RoleAssignments()
            End If

            webURL = ""
            folderUrl = ""
            If folder.ParentWeb.IsRootWeb Then
                webURL = folder.ParentWeb.Url
            Else
                webURL = folder.ParentWeb.Site.RootWeb.Url
            End If

            If Not (roleAssignmentCollection Is Nothing) Then
                For Each roleAssignment In roleAssignmentCollection
                    rows = Me._reportTable.NewRow()
                    rows.Item("Web URL") = web.Url
                    rows.Item("Web Title") = web.Title
                    rows.Item("Base Template") = targetList.BaseTemplate.ToString()
                    rows.Item("List Name") = targetList.Title
                    rows.Item("Folder Name") = folder.Name
                    ' Folder URL is webURL followed by the folder's server-relative URL, built the
                    ' same way as item URLs in the item security report.
                    folderUrl = webURL & folder.ServerRelativeUrl
                    rows.Item("Folder URL") = folderUrl
                    rows.Item("Groups/Users") = roleAssignment.Member.Name
                    permissionLevel = ""
                    roleDefinitionCollection = roleAssignment.RoleDefinitionBindings()
                    ' Missing bindings are skipped, leaving an empty permission string for that
                    ' member.
                    If Not (roleDefinitionCollection Is Nothing) Then
                        For Each roleDefinition In roleDefinitionCollection
                            permissionLevel = permissionLevel & roleDefinition.Name & ", "
                        Next
                    End If
                    If permissionLevel.EndsWith(", ") Then
                        permissionLevel = Mid(permissionLevel, 1, Len(permissionLevel) - 2)
                    End If
                    rows.Item("Permission Levels") = permissionLevel
                    Me._reportTable.Rows.Add(rows)

                    If (Not rows Is Nothing) Then
                        rows = Nothing
                    End If
                    Me._reportAdapter.Update(Me._reportTable)
                Next
            End If
        End If
        ' Cancellation is checked before each subfolder; a return here ends only this level, and
        ' each caller checks again before its next subfolder, so the whole walk unwinds.
        For Each subFolder In folder.SubFolders()
            If NeedToCancelReportDataCollection2() Then
                Return
            End If
            WriteFolderSecurityReport(web, targetList, subFolder)
        Next

        Exit Sub
ErrHandler:
        ErrorLog.ActiveErrorLogWriter.WriteToLog("ListReportCategory", "WriteListFoldersSecurityReportInfoIntoDB()", CStr(Err.Number) & vbTab & Err.Description & vbTab & web.Url)
        Resume Next

    End Sub

    ''' <summary>
    ''' With _reportScope 3 this calls WriteListWorkflowStatus for _currentList; other scopes count
    ''' and enumerate the web's lists as the other Start methods do.
    ''' </summary>
    Private Sub StartListItemReport()
        On Error Resume Next
        _totalCount = 0
        _processedCount = 0
        Dim lists As SPListCollection
        If _reportScope = 3 Then
            _totalCount = 1
            Me.ReportProgress("Retrieving " & _reportName & " information for '" & _currentList.Title & "' in '" & _currentWeb.Title & "'", CInt((_processedCount / _totalCount) * 100))
            WriteListWorkflowStatus(_currentWeb, _currentList)
            Return
        End If
        ReportProgress("Retrieving details for '" & _currentWeb.Title & "'", 0)
        lists = _currentWeb.Lists
        _totalCount = CInt(GetAllListCount2(_currentWeb, _listFilter))
        EnumerateLists2(_currentWeb, lists)
    End Sub

End Class
