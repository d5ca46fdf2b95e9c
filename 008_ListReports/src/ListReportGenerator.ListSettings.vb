' Gathers per-list report data from a SharePoint site (views, columns, file types, permission
' assignments and workflow associations) and writes it row by row into the shared _reportTable,
' which _reportAdapter pushes to the database. Each report has an entry routine that resets the
' _totalCount and _processedCount progress counters. It then either handles the single list in
' _currentList when _reportScope is 3, or counts the filtered lists of _currentWeb and hands that
' web's list collection to EnumerateLists2. The per-list Save routines bump _processedCount,
' report a percentage, add rows and call Update after each one. Failures are mostly logged and
' stepped over rather than ending the report.
Imports System.Data.SqlClient
Imports System.Xml
Imports Microsoft.SharePoint
Imports Microsoft.SharePoint.Workflow
Imports Pelvera.Office.Application.Logging

Partial Public Class ListReportGenerator
    Inherits ReportBase

#Region "Private members declaration"

#End Region


#Region "Private function to store list views information in database"

    ''' <summary>
    ''' Entry point for the list views report; _totalCount must be set before any SaveListViews
    ''' call, because each call divides _processedCount by it to compute the progress percentage.
    ''' </summary>
    Private Sub WriteListViewsReportInfoIntoDB()
        ' Any failing statement here is skipped silently and execution moves to the next one, so a
        ' failure while counting lists does not stop the enumeration that follows.
        On Error Resume Next
        _totalCount = 0
        '_processedCount stores the value of the list count which are being processed
        _processedCount = 0

        'Initializing the total list count based on the selection
        If _reportScope = 3 Then
            ' In single-list scope exactly one list is processed, so the first progress report
            ' shows 0 percent and SaveListViews then raises it to 100.
            _totalCount = 1
            ReportProgress("Retrieving " & _reportName & " information for '" & _
            _currentList.Title & "' in '" & _currentWeb.Title & "'", CInt(_processedCount / _totalCount * 100))
            SaveListViews(_currentWeb, _currentList)
        Else
            ReportProgress("Retrieving details for '" & _currentWeb.Title & "'", 0)
            'Obtains information about all of the lists inside the object.
            Dim objSPLists As SPListCollection = _currentWeb.Lists
            ' The filtered list count becomes the progress denominator; with 12 matching lists,
            ' the third SaveListViews call reports CInt(3 / 12 * 100) = 25.
            _totalCount = CInt(GetAllListCount2(_currentWeb, _listFilter))
            ' EnumerateLists2 receives the whole collection together with the already computed
            ' total, so _totalCount and _processedCount must be reset before this call.
            EnumerateLists2(_currentWeb, objSPLists)
        End If
    End Sub

    ''' <summary>
    ''' Adds one report row per titled view of the given list, writing each row to the database as
    ''' soon as it is added.
    ''' </summary>
    Private Sub SaveListViews(ByVal objCurrentWeb As SPWeb, ByVal objCurrentList As SPList)
        ' On any error the handler logs it with the web URL and Resume Next continues at the
        ' statement after the failing one, so one bad view property leaves only that value unset
        ' instead of ending the list.
        On Error GoTo ErrorHandler
        Dim objListView As SPView
        Dim objSPViews As SPViewCollection
        Dim drRow As DataRow

        ' Incremented before reporting so the percentage counts the list now being processed,
        ' keeping the value between 1 and 100 for lists within the counted total.
        _processedCount += 1
        ReportProgress("Retrieving " & _reportName & " information for '" & objCurrentList.Title & "' in '" & objCurrentWeb.Title & "'", CInt(_processedCount / _totalCount * 100))
        ' Session.SetWorking(False) is only called when the report runs under a named task.
        If Not String.IsNullOrEmpty(_taskName) Then
            Session.SetWorking(False)
        End If
        objSPViews = objCurrentList.Views
        'Iterate through each view belongs to the particular list
        'To avoid the blank rows when we add a new list view.
        For Each objListView In objSPViews
            If objListView.Title.ToString <> "" Then
                drRow = _reportTable.NewRow
                drRow("Web URL") = objCurrentWeb.Url
                drRow("Web Title") = objCurrentWeb.Title
                drRow("Base Template") = objCurrentList.BaseTemplate.ToString
                drRow("List Name") = objCurrentList.Title
                drRow("View Name") = objListView.Title
                ' View Type and Default View are stored as the raw SharePoint values; paging is
                ' turned into the text Enabled or Disabled on the next lines.
                drRow("View Type") = objListView.Type
                drRow("Default View") = objListView.DefaultView
                drRow("Display Items in Batches") = IIf(objListView.Paged = True, "Enabled", "Disabled")
                drRow("Number of Items to Display") = objListView.RowLimit
                _reportTable.Rows.Add(drRow)
                If Not drRow Is Nothing Then drRow = Nothing
                ' Update runs after every added row rather than once per list, so rows already
                ' written stay in the database even if a later view fails.
                _reportAdapter.Update(_reportTable)
            End If
        Next
        Exit Sub
ErrorHandler:
        ' The log entry is tagged with the name given as it stands, with error number, description
        ' and web URL separated by tabs.
        ErrorLog.ActiveErrorLogWriter.WriteToLog("ListReportCategory", "WriteListViewsReportInfoIntoDB()", Err.Number & vbTab & Err.Description & vbTab & objCurrentWeb.Url)
        Resume Next
    End Sub

#End Region

#Region "Private function to store list columns information in database"

    ''' <summary>
    ''' Entry point for the list columns report; unlike the views report, it sends no progress
    ''' message before handling a single list, leaving the first message to SaveListColumns.
    ''' </summary>
    Private Sub ExportListColumns()
        On Error Resume Next
        _totalCount = 0
        '_processedCount stores the value of the list count which are being processed
        _processedCount = 0

        'Initializing the total list count based on the selection
        If _reportScope = 3 Then
            _totalCount = 1
            SaveListColumns(_currentWeb, _currentList)
        Else
            ReportProgress("Retrieving details for '" & _currentWeb.Title & "'", 0)
            'Obtains information about all of the lists inside the object.
            Dim objSPLists As SPListCollection = _currentWeb.Lists
            ' The filtered list count is the denominator for the percentage each SaveListColumns
            ' call reports.
            _totalCount = CInt(GetAllListCount2(_currentWeb, _listFilter))
            EnumerateLists2(_currentWeb, objSPLists)
        End If
    End Sub

    ''' <summary>
    ''' Adds one row per field of the list that passes SharePointHelper.IsProperField2, recording
    ''' type, description, required flag, default value, read-only flag and version.
    ''' </summary>
    Private Sub SaveListColumns(ByVal objCurrentWeb As SPWeb, ByVal objCurrentList As SPList)
        On Error GoTo ErrorHandler
        Dim objSPFields As SPFieldCollection
        Dim objField As SPField
        Dim drRow As DataRow

        ' The field collection is read before the counter is bumped; if this read fails, the error
        ' handler logs it and resumes, so the counter still advances for this list.
        objSPFields = objCurrentList.Fields

        _processedCount += 1
        ' Progress works the same way as in SaveListViews: the count of lists handled so far over
        ' _totalCount, times 100.
        ReportProgress("Retrieving " & _reportName & " information for '" & objCurrentList.Title & "' in '" & objCurrentWeb.Title & "'", CInt(_processedCount / _totalCount * 100))
        If Not String.IsNullOrEmpty(_taskName) Then
            Session.SetWorking(False)
        End If
        'Iterate through each column belongs to the particular list
        For Each objField In objSPFields
            'Filtering the list columns using the helper class
            If SharePointHelper.IsProperField2(objField) = True Then
                'Add the generated entry for every row
                drRow = _reportTable.NewRow

                drRow("Web URL") = objCurrentWeb.Url
                drRow("Web Title") = objCurrentWeb.Title
                drRow("Base Template") = objCurrentList.BaseTemplate.ToString
                drRow("List Name") = objCurrentList.Title
                drRow("Column Name") = objField.Title
                ' Type is stored as the name of the SPField type enumeration value, not its
                ' number.
                drRow("Type") = objField.Type.ToString
                drRow("Description") = objField.Description
                drRow("Required") = objField.Required
                drRow("Default Value") = objField.DefaultValue
                ' Read-only status becomes Yes or No, while Required on the line above is stored
                ' as a Boolean.
                drRow("ReadOnly Field") = IIf(objField.ReadOnlyField = True, "Yes", "No")
                drRow("Version") = objField.Version
                _reportTable.Rows.Add(drRow)
                If Not drRow Is Nothing Then drRow = Nothing
                ' Saved per row, so a failure on a later field does not lose the rows already
                ' written.
                _reportAdapter.Update(_reportTable)
            End If
        Next
        Exit Sub
ErrorHandler:
        ErrorLog.ActiveErrorLogWriter.WriteToLog("ListReportCategory", "WriteListColumnsReportInfoIntoDB()", Err.Number & vbTab & Err.Description & vbTab & objCurrentWeb.Url)
        Resume Next
    End Sub
#End Region

#Region "Private function to store file type information in database"
    ''' <summary>
    ''' Entry point for the file types report; it resets the same shared counters used by the other
    ''' reports, so only one report should run at a time on this instance.
    ''' </summary>
    Private Sub ExportListFileTypes()
        On Error Resume Next
        _totalCount = 0
        _processedCount = 0
        If _reportScope = 3 Then
            _totalCount = 1
            SaveListFileTypes(_currentWeb, _currentList)
        Else
            ReportProgress("Retrieving details for '" & _currentWeb.Title & "'", 0)
            'Obtains information about all of the lists inside the object.
            Dim objSPLists As SPListCollection = _currentWeb.Lists
            _totalCount = CInt(GetAllListCount2(_currentWeb, _listFilter))
            EnumerateLists2(_currentWeb, objSPLists)
        End If
    End Sub

    ''' <summary>
    ''' Totals the files in the list's folder tree by extension and writes one row per extension
    ''' with its file count and total size.
    ''' </summary>
    Private Sub SaveListFileTypes(ByVal objCurrentWeb As SPWeb, ByVal objCurrentList As SPList)
        On Error GoTo ErrorHandler
        ' Cancellation is checked before any folder is opened and again before each row, so a
        ' cancelled run stops between rows rather than mid-row.
        If NeedToCancelReportDataCollection2() Then
            Exit Sub
        End If
        Dim strFileType As String
        Dim colFileTypes As New Collection
        Dim colFileCounts As New Collection
        Dim colFileSizes As New Collection
        Dim objFolder As SPFolder
        ' Libraries are opened by their internal name at the web root, while other lists are
        ' opened under the lists/ folder of the web.
        If IsLibrary2(objCurrentList) Then
            objFolder = objCurrentWeb.GetFolder(GetListInternalName2(objCurrentList))
        Else
            objFolder = objCurrentWeb.GetFolder("lists/" & GetListInternalName2(objCurrentList))
        End If
        _processedCount += 1
        Dim blnIsSize As Boolean
        Dim drRow As DataRow
        ReportProgress("Retrieving " & _reportName & " information for '" & objCurrentList.Title & "' in '" & objCurrentWeb.Title & "'", CInt(_processedCount / _totalCount * 100))
        ' Size collection is always turned on here, so CollectFileTypes fills colFileSizes and the
        ' size column is always written.
        blnIsSize = True
        ' After this call the three collections are keyed by extension: colFileTypes holds the
        ' extension itself as both key and value, while colFileCounts and colFileSizes hold the
        ' totals for that key.
        CollectFileTypes(objFolder, colFileTypes, colFileCounts, colFileSizes, blnIsSize)
        If Not String.IsNullOrEmpty(_taskName) Then
            Session.SetWorking(False)
        End If
        ' Iterating colFileTypes yields its values, which equal its keys, so each value can be
        ' used directly to look up the matching count and size.
        For Each strFileType In colFileTypes
            If NeedToCancelReportDataCollection2() Then
                Exit Sub
            End If
            drRow = _reportTable.NewRow
            drRow("Web URL") = objCurrentWeb.Url
            drRow("Web Title") = objCurrentWeb.Title
            drRow("Base Template") = objCurrentList.BaseTemplate.ToString
            drRow("List Name") = objCurrentList.Title
            drRow("File Type") = strFileType.ToString
            drRow("Count") = colFileCounts(strFileType)
            If blnIsSize Then
                ' Bytes are converted to megabytes and rounded to three places through text
                ' formatting; for example, 5,767,168 bytes / 1048576 = 5.5, formatted as 5.500 and
                ' stored as 5.5.
                drRow("Total Size (in MB)") = CDbl(Format(colFileSizes(strFileType) / 1048576, "#.000"))
            End If
            _reportTable.Rows.Add(drRow)
            If Not drRow Is Nothing Then drRow = Nothing
            _reportAdapter.Update(_reportTable)
        Next
        Exit Sub
ErrorHandler:
        ' As in the other Save routines, Resume Next carries on after the failing statement, so a
        ' failed row may still be added with some columns unset.
        ErrorLog.ActiveErrorLogWriter.WriteToLog("ListReportCategory", "WriteListFileTypesReportInfoIntoDB()", Err.Number & vbTab & Err.Description & vbTab & objCurrentWeb.Url)
        Resume Next
    End Sub

    'Added file size details
    Private Sub CollectFileTypes(ByVal folder As SPFolder, ByRef hashTable As Collection, ByRef hashCount As Collection, ByRef hashSize As Collection, ByVal isSize As Boolean)
        ' Walks one folder and all its subfolders recursively, adding each file's extension, count
        ' and size into the shared collections passed in by the caller.
        Try
            Dim file As SPFile
            Dim result As Long
            Dim ele As String
            Dim [type] As String
            Dim dummy As Long
            Dim isExists As Boolean
            ' dummy accumulates the byte size for the current extension and result accumulates its
            ' file count before both are written back.
            dummy = 0
            'File Count task starts here
            If folder.Name <> "Forms" Then
                ' Files directly inside a folder named Forms are not counted, but its subfolders
                ' are still walked by the loop below.
                For Each file In folder.Files

                    'get extension of a file
                    If file.Url.ToLower.EndsWith(".aspx") = False Then
                        ' Files whose URL ends in .aspx are skipped, so page files never appear in
                        ' the report.
                        ele = file.Url
                        ' The extension is the text after the last dot, so a.b.PDF gives PDF; a
                        ' URL with no dot yields the whole URL, because InStrRev returns 0 and Mid
                        ' then starts at 1.
                        ele = Mid(ele, InStrRev(ele, ".") + 1)
                        isExists = False

                        ' Reading a missing key from a Visual Basic Collection throws, so isExists
                        ' ends True when the extension has NOT been seen yet and stays False when
                        ' it already has totals.
                        Try
                            [type] = hashTable(ele)
                        Catch ex As Exception
                            isExists = True
                        End Try

                        result = 1
                        If isSize = True Then
                            dummy = file.Length
                        End If
                        ' For a new extension the key is registered and the count starts at 1 with
                        ' this file's length; for a known one the old totals are read, removed and
                        ' re-added, because Collection items cannot be replaced in place.
                        If isExists = True Then
                            ' Collection keys are compared without case, so Report.PDF and
                            ' memo.pdf share one entry and the spelling seen first is what gets
                            ' reported.
                            hashTable.Add(ele, ele, Nothing, Nothing)
                        Else
                            ' For example, after a.docx of 2,000 bytes, a later b.docx of 3,000
                            ' bytes gives a count of 2 and a size of 5,000.
                            result = hashCount(ele) + 1
                            hashCount.Remove(ele)
                            If isSize = True Then
                                dummy = hashSize(ele) + file.Length
                                hashSize.Remove(ele)
                            End If
                        End If
                        hashCount.Add(result, ele, Nothing, Nothing)
                        If isSize = True Then
                            hashSize.Add(dummy, ele, Nothing, Nothing)
                        End If

                    End If
                Next
            End If
            ' Each recursive call has its own Try block, so a failure inside one subfolder is
            ' logged there and does not stop its sibling folders from being counted.
            For Each subFolder As SPFolder In folder.SubFolders
                CollectFileTypes(subFolder, hashTable, hashCount, hashSize, isSize)
            Next
        Catch ex As Exception
            ' An exception here ends the walk of this folder only; totals already added to the
            ' collections are kept.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ListReportCategory", "GetFileTypes()", Err.Number & vbTab & Err.Description & vbTab & _currentWeb.Url)
        End Try
    End Sub
#End Region

#Region "Private function to store list role assignments information in database"

    ''' <summary>
    ''' Entry point for the permissions report, handling a single list or every filtered list of the
    ''' current web the same way the other reports do.
    ''' </summary>
    Private Sub ExportListRoleAssignments()
        On Error Resume Next
        _totalCount = 0
        '_processedCount stores the value of the list count which are being processed
        _processedCount = 0
        If _reportScope = 3 Then
            _totalCount = 1
            ReportProgress("Retrieving " & _reportName & " information for '" & _
            _currentList.Title & "' in '" & _currentWeb.Title & "'", CInt(_processedCount / _totalCount * 100))
            SaveListRoleAssignments(_currentWeb, _currentList)
        Else
            ReportProgress("Retrieving details for '" & _currentWeb.Title & "'", 0)
            'Obtains information about all of the lists inside the object.
            Dim objSPLists As SPListCollection = _currentWeb.Lists
            _totalCount = CInt(GetAllListCount2(_currentWeb, _listFilter))
            EnumerateLists2(_currentWeb, objSPLists)
        End If
    End Sub

    ''' <summary>
    ''' Writes one row per role assignment, per permission level and per group member, or a single
    ''' row for a direct user assignment, giving who holds which permission level on the list.
    ''' </summary>
    Private Sub SaveListRoleAssignments(ByVal objCurrentWeb As SPWeb, ByVal objCurrentList As SPList)
        On Error GoTo ErrorHandler
        Dim strWebUrl As String = ""
        Dim strWebTitle As String = ""
        Dim strBaseTemplate As String = ""
        Dim strListName As String = ""
        ' Starts False for every list; once FillUserDetails sets it True, the remaining user
        ' assignments of this list skip the user lookup and leave the directory columns empty.
        Dim blnIsWebSPList As Boolean = False
        Dim objSPRoleAssignments As SPRoleAssignmentCollection

        ' Web and list values are read once up front and then reused for every row of this list.
        strWebUrl = objCurrentWeb.Url
        strWebTitle = objCurrentWeb.Title
        strBaseTemplate = objCurrentList.BaseTemplate.ToString
        strListName = objCurrentList.Title
        objSPRoleAssignments = objCurrentList.RoleAssignments
        _processedCount += 1
        ReportProgress("Retrieving " & _reportName & " information for '" & objCurrentList.Title & "' in '" & objCurrentWeb.Title & "'", CInt(_processedCount / _totalCount * 100))
        If Not String.IsNullOrEmpty(_taskName) Then
            Session.SetWorking(False)
        End If
        'Iterate through each value in the particular weblist
        Dim objRoleAssignment As SPRoleAssignment
        Dim objRoleDefinitionBindings As SPRoleDefinitionBindingCollection
        Dim objRoleDefinitionBinding As SPRoleDefinition
        Dim strAllRoleNames As String
        Dim objSPGroup As SPGroup
        ' Rows multiply: a group with 3 members holding 2 permission levels on the list produces 6
        ' rows.
        For Each objRoleAssignment In objSPRoleAssignments
            'Collect all of the permission levels that will be applied
            strAllRoleNames = ""
            objRoleDefinitionBindings = objRoleAssignment.RoleDefinitionBindings
            For Each objRoleDefinitionBinding In objRoleDefinitionBindings
                ' The member name is looked up as a group of the parent web; when no group
                ' matches, objSPGroup stays Nothing, either from the lookup itself or because the
                ' error handler resumes past a failed lookup, and the member is then reported as a
                ' user.
                objSPGroup = objCurrentList.ParentWeb.Groups(objRoleAssignment.Member.Name)
                If Not objSPGroup Is Nothing Then
                    Dim tmpUsers As SPUserCollection = objSPGroup.Users

                    For Each objUser As SPUser In tmpUsers
                        Dim drRow As DataRow = _reportTable.NewRow()
                        drRow("Web URL") = strWebUrl
                        drRow("Web Title") = strWebTitle
                        drRow("Base Template") = strBaseTemplate
                        drRow("List Name") = strListName
                        'Groups/Users
                        drRow("Groups/Users") = objRoleAssignment.Member.Name
                        drRow("Group Owner") = objSPGroup.Owner
                        drRow("Description") = objSPGroup.Description
                        drRow("Group Members") = objUser
                        drRow("Account Type") = "SharePoint group"
                        ' strAllRoleNames holds only the current permission level's name, so each
                        ' row carries one level rather than a joined list.
                        strAllRoleNames = objRoleDefinitionBinding.Name
                        'Permission Levels
                        drRow("Permission Levels") = strAllRoleNames
                        _reportTable.Rows.Add(drRow)
                        If Not drRow Is Nothing Then drRow = Nothing
                        _reportAdapter.Update(_reportTable)
                    Next
                    ' A group with no members still gets one row, with Group Members left empty,
                    ' so the assignment is not lost from the report.
                    If tmpUsers.Count = 0 Then
                        Dim drRow As DataRow = _reportTable.NewRow()
                        drRow("Web URL") = strWebUrl
                        drRow("Web Title") = strWebTitle
                        drRow("Base Template") = strBaseTemplate
                        drRow("List Name") = strListName
                        'Groups/Users
                        drRow("Groups/Users") = objRoleAssignment.Member.Name
                        drRow("Group Owner") = objSPGroup.Owner
                        drRow("Description") = objSPGroup.Description
                        drRow("Account Type") = "SharePoint group"
                        strAllRoleNames = objRoleDefinitionBinding.Name
                        'Permission Levels
                        drRow("Permission Levels") = strAllRoleNames
                        _reportTable.Rows.Add(drRow)
                        If Not drRow Is Nothing Then drRow = Nothing
                        _reportAdapter.Update(_reportTable)
                    End If
                    tmpUsers = Nothing
                    ' Resetting objSPGroup matters: it makes sure a later failed group lookup
                    ' cannot reuse this group and wrongly report a user as a group.
                    objSPGroup = Nothing
                Else
                    Dim drRow As DataRow = _reportTable.NewRow()
                    drRow("Web URL") = strWebUrl
                    drRow("Web Title") = strWebTitle
                    drRow("Base Template") = strBaseTemplate
                    drRow("List Name") = strListName
                    'Groups/Users
                    drRow("Groups/Users") = objRoleAssignment.Member.Name
                    Dim strLoginName As String = objRoleAssignment.Member.Name
                    Dim strDisplayName As String = ""
                    Dim strFullName As String = ""
                    Dim strDesignationName As String = ""
                    Dim strCompanyname As String = ""
                    If blnIsWebSPList = False Then
                        ' The matching web user is found by a case-insensitive name comparison,
                        ' and the loop stops at the first match.
                        For Each objUser As SPUser In objCurrentList.ParentWeb.Users
                            If objUser.Name.ToString.ToLower = objRoleAssignment.Member.Name.ToString.ToLower Then
                                ' The built-in System Account is matched but never looked up, so
                                ' its directory columns stay empty.
                                If objRoleAssignment.Member.Name.ToString <> "System Account" Then
                                    FillUserDetails(objUser, strDisplayName, strFullName, strDesignationName, strCompanyname, blnIsWebSPList)
                                End If
                                Exit For
                            End If
                        Next
                        ' The four directory columns get empty strings whenever no match is found
                        ' or FillUserDetails fills nothing.
                        drRow("Display Name") = strDisplayName
                        drRow("Full Name") = strFullName
                        drRow("Designation") = strDesignationName
                        drRow("Company Name") = strCompanyname
                    End If
                    drRow("Account Type") = "User"
                    strAllRoleNames = objRoleDefinitionBinding.Name
                    'Permission Levels
                    drRow("Permission Levels") = strAllRoleNames
                    _reportTable.Rows.Add(drRow)
                    If Not drRow Is Nothing Then drRow = Nothing
                    _reportAdapter.Update(_reportTable)
                End If
                strAllRoleNames = ""
            Next
            objRoleDefinitionBindings = Nothing
        Next
        Exit Sub
ErrorHandler:
        'Don't include error 5 in Error Log(Access denied)
        If Err.Number <> 5 Then
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ListReportCategory", "WriteListRoleAssignmentsReportInfoIntoDB()", Err.Number & vbTab & Err.Description & vbTab & objCurrentWeb.Url)
        End If
        Resume Next
    End Sub

    ''' <summary>
    ''' Fills the ByRef display name, full name, designation and company name of a SharePoint user
    ''' from the directory, using the domain settings read from ReportGlobals; any output it cannot
    ''' fill keeps the value the caller passed in.
    ''' </summary>
    Private Sub FillUserDetails(ByVal objSPUser As SPUser, ByRef strDisplayName As String, ByRef strFullName As String, ByRef strDesignationName As String, ByRef strCompanyName As String, ByRef blnIsWebSPList As Boolean)
        Dim decriptadPasswrd As String
        Dim decriptedUserName As String
        Dim strDomainName As String
        Dim strUserName As String
        Dim strSid As String
        Dim xDoc As XmlDocument
        Try

            strDomainName = ""
            strUserName = ""
            decriptedUserName = ""
            decriptadPasswrd = ""

            Dim attrDomainname As String = ""
            Dim attrDisplayName As String = ""
            Dim attrFullName As String = ""
            Dim attrDesignationName As String = ""
            Dim attrTitle As String = ""
            Dim attrCity As String = ""
            Dim attrGender As String = ""
            ' intOption and the attr values are passed ByRef to GetDomainSettings, which supplies
            ' the domain name and credentials used below.
            Dim intOption As Integer = 2
            Dim attrPasswordExpiryDate As DateTime = #1/1/1111#
            Dim attrPasswordExpiredStatus As Boolean = False

            ReportSettings.ReportGlobals.GetDomainSettings(attrDomainname, attrDisplayName, attrFullName, attrDesignationName, attrTitle, attrCity, attrGender, strDomainName, strUserName, decriptedUserName, decriptadPasswrd, intOption, attrPasswordExpiryDate, attrPasswordExpiredStatus)

            ' When the setting is the literal text Use currently logged on user, the credentials
            ' are cleared so the directory query runs with empty credentials.
            If strUserName = "Use currently logged on user" Then
                decriptedUserName = ""
                decriptadPasswrd = ""
            End If


            ' With no domain configured nothing is looked up and the outputs stay as the caller
            ' passed them.
            If strDomainName <> "" Then
                xDoc = New XmlDocument
                ' With XmlResolver set to Nothing, the user XML is parsed without resolving any
                ' external resources.
                xDoc.XmlResolver = Nothing
                xDoc.LoadXml(objSPUser.Xml)
                If xDoc Is Nothing Then
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("ListReportCategory", "GetADUserDetails()", Err.Number & vbTab & Err.Description & vbTab & "Error in loading xml data")
                Else
                    ' The Sid is read from the first node of the user XML; a missing Sid attribute
                    ' raises an exception that the Catch below logs together with the user name.
                    strSid = xDoc.FirstChild.Attributes.Item("Sid").Value.ToString
                    If strSid <> "" Then
                        ' GetADUserInfo writes the directory values straight into this method's
                        ' ByRef outputs and may also set blnIsWebSPList for the caller.
                        ReportSettings.ReportGlobals.GetADUserInfo(strDomainName, decriptedUserName, decriptadPasswrd, objSPUser.Name, strSid, strDisplayName, strFullName, strDesignationName, strCompanyName, blnIsWebSPList)
                    End If
                End If
                xDoc = Nothing

            End If


        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ListReportCategory", "GetADUserDetails()", ex.Message & " - " & objSPUser.Name)
        End Try
    End Sub

#End Region

#Region "Private function to store list workflow settings information in database"

    ''' <summary>
    ''' Entry point for the workflow settings report, using the same counters and scope handling as
    ''' the other list reports.
    ''' </summary>
    Private Sub ExportListWorkflows()
        On Error Resume Next


        _totalCount = 0
        '_processedCount stores the value of the list count which are being processed
        _processedCount = 0


        If _reportScope = 3 Then
            _totalCount = 1
            ReportProgress("Retrieving " & _reportName & " information for '" & _
            _currentList.Title & "' in '" & _currentWeb.Title & "'", CInt(_processedCount / _totalCount * 100))
            SaveListWorkflows(_currentWeb, _currentList)
        Else
            ReportProgress("Retrieving details for '" & _currentWeb.Title & "'", 0)
            'Obtains information about all of the lists inside the object.
            Dim objSPLists As SPListCollection = _currentWeb.Lists
            _totalCount = CInt(GetAllListCount2(_currentWeb, _listFilter))
            EnumerateLists2(_currentWeb, objSPLists)
        End If
    End Sub

    ''' <summary>
    ''' Adds one row per workflow association on the list, recording its template, name, task and
    ''' history lists, start options and dates.
    ''' </summary>
    Private Sub SaveListWorkflows(ByVal objCurrentWeb As SPWeb, ByVal objCurrentList As SPList)
        On Error GoTo ErrorHandler
        Dim drRow As DataRow

        Dim strTempFolderUrl As String = ""

        _processedCount += 1
        ReportProgress("Retrieving " & _reportName & " information for '" & objCurrentList.Title & "' in '" & objCurrentWeb.Title & "'", CInt(_processedCount / _totalCount * 100))
        Dim objWorkFlowAssociation As SPWorkflowAssociation
        Dim objSPWorkflowAssociations As SPWorkflowAssociationCollection
        ' A list with no workflow associations still advances progress but adds no rows.
        objSPWorkflowAssociations = objCurrentList.WorkflowAssociations
        If Not String.IsNullOrEmpty(_taskName) Then
            Session.SetWorking(False)
        End If
        'Iterate through each workflow association belongs to the particular list
        For Each objWorkFlowAssociation In objSPWorkflowAssociations

            'Add the generated entry for every row
            drRow = _reportTable.NewRow

            'Web URL
            drRow("Web URL") = objCurrentWeb.Url
            'Web Title
            drRow("Web Title") = objCurrentWeb.Title
            'Base Template
            drRow("Base Template") = objCurrentList.BaseTemplate.ToString
            'List name
            drRow("List Name") = objCurrentList.Title
            'Workflow Template
            drRow("Workflow Template") = objWorkFlowAssociation.BaseTemplate.Name.ToString
            'WorkFlow Name
            drRow("Workflow Name") = objWorkFlowAssociation.Name.ToString
            'Description
            drRow("Description") = objWorkFlowAssociation.Description.ToString
            'Created Date
            drRow("Created Date") = objWorkFlowAssociation.Created
            'Modified Date
            drRow("Modified Date") = objWorkFlowAssociation.Modified
            'Task List
            drRow("Task List") = objWorkFlowAssociation.TaskListTitle.ToString
            'History List
            drRow("History List") = objWorkFlowAssociation.HistoryListTitle.ToString
            'Allow Manual Start
            drRow("Allow Manual Start") = objWorkFlowAssociation.AllowManual
            'Auto Start Workflow On Item Creation
            drRow("Auto Start Workflow On Item Creation") = objWorkFlowAssociation.AutoStartCreate.ToString
            'Auto Start Workflow On Item Change
            drRow("Auto Start Workflow On Item Change") = objWorkFlowAssociation.AutoStartChange.ToString
            'Permissions
            drRow("Permissions") = objWorkFlowAssociation.PermissionsManual.ToString
            _reportTable.Rows.Add(drRow)
            If Not drRow Is Nothing Then drRow = Nothing
            ' As elsewhere, each association is saved as soon as its row is added.
            _reportAdapter.Update(_reportTable)

        Next
        Exit Sub
ErrorHandler:
        ErrorLog.ActiveErrorLogWriter.WriteToLog("ListReportCategory", "WriteListWorkflowSettingsInfoIntoDB()", Err.Number & vbTab & Err.Description & vbTab & objCurrentWeb.Url)
        ' Resume Next continues after the failing statement, so an association with a missing
        ' value may still be written with some columns unset.
        Resume Next
    End Sub
#End Region

#Region "Private function to store item level permissions information in database"

    ''item level permissions is a folder list's property
    Private Sub WriteItemLevelPermissionsInfoIntoDB()
        ' Starts _totalCount at 1 rather than 0, so the single-list progress report below never
        ' divides by zero.
        On Error Resume Next
        _totalCount = 1
        '_processedCount stores the value of the list count which are being processed
        _processedCount = 0
        'Initializing the total list count based on the selection

        If _reportScope = 3 Then
            _totalCount = 1
            ReportProgress("Retrieving " & _reportName & " information for '" & _
            _currentList.Title & "' in '" & _currentWeb.Title & "'", CInt(_processedCount / _totalCount * 100))
            'folder
            Dim IsItemLevel As Boolean = False
            ' Libraries go to the item details report and all other lists to the item summary
            ' report, so the report's shape depends on the list type.
            IsItemLevel = IsLibrary2(_currentList)
            If IsItemLevel = True Then
                'For libraries
                WriteListItemDetailsReport(_currentWeb, _currentList)
            Else
                'For lists 
                WriteListItemSummaryReport(_currentWeb, _currentList)
            End If
        Else
            ReportProgress("Retrieving details for '" & _currentWeb.Title & "'", 0)
            'Obtains information about all of the lists inside the object.
            Dim objSPLists As SPListCollection = _currentWeb.Lists
            ' For web scope the total is recounted from the filtered lists, replacing the initial
            ' 1.
            _totalCount = CInt(GetAllListCount2(_currentWeb, _listFilter))
            EnumerateLists2(_currentWeb, objSPLists)
        End If
    End Sub

#End Region

End Class
