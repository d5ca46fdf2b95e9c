' Builds per-list SharePoint reports by walking the lists of a site and, when the report scope is
' 1, every subsite below it recursively. For each list that passes the template filter,
' EnumerateLists2 calls the writer or collector that matches the report name held in _reportName.
' The "List Visits" case hands the list to CollectLastDeletedItems through the shared fields
' _currentWeb, _currentList and three lookup hashtables. The remaining functions are helpers: a
' library test, lookups between a list and the folder name in its URL, and counts of columns,
' users and lists by template. Errors are written to the active error log instead of being thrown.
Imports STSLogParser
Imports Microsoft.SharePoint
Imports System.Collections
Imports System.Data.SqlClient
Imports Microsoft.SharePoint.Utilities
Imports System.Security.Principal
Imports System.Web
Imports System.Web.HttpServerUtility
Imports System.IO
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Data.SqlTypes
Imports Pelvera.Office.Application.Logging

Partial Public Class ListReportGenerator
    Inherits ReportBase

#Region " private Variables "
#End Region

#Region " Recursively get the Lists of a Site "
    ''' <summary>
    ''' Processes one web's lists and then, depending on scope, its subsites. Lists are either taken
    ''' all at once (filter "All") or selected by template names. Cancellation is checked before
    ''' each template, each list and each subsite, and returns at once, leaving the rest of the walk
    ''' undone.
    ''' </summary>
    Private Sub EnumerateLists2(ByVal myWeb As SPWeb, ByVal myListCollection As SPListCollection)
        ' The handler logs the error with this web's URL and resumes at the statement after the
        ' one that failed. A failing list or report writer therefore does not stop the walk.
        On Error GoTo ErrorHandler
        If Not (myWeb Is Nothing) Then
            ' A web whose URL fails validation is skipped entirely, and so are its subsites,
            ' because the recursion below sits inside this check.
            If SharePointHelper.ValidateSiteUrl(myWeb.Url, SettingsLoaded, False) Then
                If _listFilter = "All" Then
                    Dim myList As SPList
                    For Each myList In myListCollection
                        If NeedToCancelReportDataCollection2() Then
                            Exit Sub
                        End If
                        ' Only the "All" branch excludes base templates 111, 113 and 114. The
                        ' filtered branch handles only lists whose template the filter names.
                        If myList.BaseTemplate <> 111 And myList.BaseTemplate <> 114 And myList.BaseTemplate <> 113 Then
                            Select Case _reportName
                                Case "List Summary"
                                    WriteListSummaryInfo(myWeb, myList)
                                Case "List General Settings"
                                    WriteListGeneralSettingsInfo(myWeb, myList)
                                Case "List Views"
                                    SaveListViews(myWeb, myList)
                                Case "List Columns"
                                    SaveListColumns(myWeb, myList)
                                Case "File Types"
                                    SaveListFileTypes(myWeb, myList)
                                Case "List Permissions"
                                    SaveListRoleAssignments(myWeb, myList)
                                Case "List Workflow Settings"
                                    SaveListWorkflows(myWeb, myList)
                                Case "List Hits"
                                    WriteListHits(myWeb, myList)
                                Case "List Visits"
                                    ' The web held from the previous list is closed and disposed
                                    ' before the current one replaces it, so only one web is kept
                                    ' in _currentWeb at a time; the web being walked stays open.
                                    If Not (_currentWeb Is Nothing) AndAlso _currentWeb IsNot myWeb Then
                                        _currentWeb.Close()
                                        _currentWeb.Dispose()
                                        _currentWeb = Nothing
                                    End If
                                    If Not (_currentList Is Nothing) Then
                                        _currentList = Nothing
                                    End If
                                    _currentWeb = myWeb
                                    _currentList = myList
                                    ' The lookup tables are created fresh for each list and
                                    ' released right after, so anything cached in them lasts only
                                    ' for that one list.
                                    UserNames = New Hashtable
                                    WebTitles = New Hashtable
                                    ListTitles = New Hashtable
                                    CollectLastDeletedItems()
                                    UserNames = Nothing
                                    WebTitles = Nothing
                                    ListTitles = Nothing
                                Case "List Workflow Status - Completed", "List Workflow Status - In Progress", "List Workflow Status - Not Started", "List Workflow Status - Failed", "List Workflow Status - Error Occurred", "List Workflow Status - Canceled"
                                    WriteListWorkflowStatus(myWeb, myList)
                                Case "List Folders Security"
                                    WriteFolderSecurityReport(myWeb, myList, myList.RootFolder)
                                ' The "All" branch reports checked-out files by walking the root
                                ' folder. The filtered branch below uses CollectCheckedOutReport
                                ' instead, and "List Folders Security" appears only in this
                                ' branch.
                                Case "Checked Out Documents (Library only)"
                                    ReportCheckedOutFiles(myWeb, myList.RootFolder)
                                Case "List Item Summary"
                                    Dim bVar As Boolean = False
                                    ' Libraries get the detailed item report and other lists get
                                    ' the summary, as decided by IsLibrary2.
                                    bVar = IsLibrary2(myList)
                                    If bVar = True Then
                                        WriteListItemDetailsReport(myWeb, myList)
                                    Else
                                        WriteListItemSummaryReport(myWeb, myList)
                                    End If
                                Case "List Item Security"
                                    WriteListItemSecurityReport(myWeb, myList)
                                Case "Version History", "Version History (Library only)"
                                    WriteVersionHistory(myWeb, myList, myList.RootFolder)
                                Case "Audit – Visited Items", "Audit – Updated Items", "Audit – Copied Items", "Audit – Renamed Items", "Audit – Checked-In Items", "Audit – Checked-Out Items", "Audit – Deleted Items", "Audit – Restored Items", "Audit – Profile Changed"
                                    ' Err is cleared first so that the check below reflects only
                                    ' the report-name-to-event-type conversion.
                                    Err.Clear()
                                    Dim IenuEventType As SPAuditEventType
                                    IenuEventType = SharePointHelper.AuditNameToEventType(_reportName)
                                    If Err.Number Then
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog("ListReportCategory", "EnumerateLists() - Get Audit Event", Err.Number & vbTab & Err.Description & vbTab & _currentWeb.Url)
                                    Else
                                        GenerateReport(myWeb, myList, IenuEventType)
                                    End If
                            End Select
                        End If
                    Next
                Else
                    Dim strVariableListType As String = ""
                    Dim listTemplates As SPListTemplateCollection = myWeb.ListTemplates
                    Dim arrList() As String
                    ' The filter holds one or more template display names separated by "|". For
                    ' example, "Document Library|Announcements" yields two names, and each one is
                    ' matched against the web's list templates.
                    If _listFilter.Contains("|") Then
                        arrList = _listFilter.Split("|")
                    Else
                        ' ReDim arrList(1) creates two slots. Only the first is filled, and the
                        ' second stays Nothing and is compared as well.
                        ReDim arrList(1)
                        arrList(0) = _listFilter
                    End If
                    Dim mylisttemp As SPListTemplate
                    ' For each template whose name appears in the filter, every list in the
                    ' collection is scanned again. If a name appears twice in the filter, its
                    ' lists are reported twice.
                    For Each mylisttemp In listTemplates
                        If NeedToCancelReportDataCollection2() Then
                            Exit Sub
                        End If
                        For intLoopVariable As Integer = 0 To arrList.Length - 1
                            If mylisttemp.Name = arrList(intLoopVariable) Then
                                strVariableListType = mylisttemp.Type
                                Dim myList As SPList
                                For Each myList In myListCollection
                                    If NeedToCancelReportDataCollection2() Then
                                        Exit Sub
                                    End If
                                    ' The list's base template is compared with the template type
                                    ' stored as a string.
                                    If myList.BaseTemplate = strVariableListType Then
                                        Select Case _reportName
                                            Case "List Summary"
                                                WriteListSummaryInfo(myWeb, myList)
                                            Case "List General Settings"
                                                WriteListGeneralSettingsInfo(myWeb, myList)
                                            Case "List Views"
                                                SaveListViews(myWeb, myList)
                                            Case "List Columns"
                                                SaveListColumns(myWeb, myList)
                                            Case "File Types"
                                                SaveListFileTypes(myWeb, myList)
                                            Case "List Permissions"
                                                SaveListRoleAssignments(myWeb, myList)
                                            Case "List Workflow Settings"
                                                SaveListWorkflows(myWeb, myList)
                                            Case "List Hits"
                                                WriteListHits(myWeb, myList)
                                            Case "List Visits"
                                                If Not (_currentWeb Is Nothing) AndAlso _currentWeb IsNot myWeb Then
                                                    _currentWeb.Close()
                                                    _currentWeb.Dispose()
                                                    _currentWeb = Nothing
                                                End If
                                                If Not (_currentList Is Nothing) Then
                                                    _currentList = Nothing
                                                End If
                                                _currentWeb = myWeb
                                                _currentList = myList
                                                UserNames = New Hashtable
                                                WebTitles = New Hashtable
                                                ListTitles = New Hashtable
                                                CollectLastDeletedItems()
                                                UserNames = Nothing
                                                WebTitles = Nothing
                                                ListTitles = Nothing
                                            Case "List Workflow Status - Completed", "List Workflow Status - In Progress", "List Workflow Status - Not Started", "List Workflow Status - Failed", "List Workflow Status - Error Occurred", "List Workflow Status - Canceled"
                                                WriteListWorkflowStatus(myWeb, myList)
                                            Case "List Item Summary"
                                                Dim bVar As Boolean = False
                                                bVar = IsLibrary2(myList)
                                                If bVar = True Then
                                                    WriteListItemDetailsReport(myWeb, myList)
                                                Else
                                                    WriteListItemSummaryReport(myWeb, myList)
                                                End If
                                            Case "List Item Security"
                                                WriteListItemSecurityReport(myWeb, myList)
                                            Case "Version History", "Version History (Library only)"
                                                WriteVersionHistory(myWeb, myList, myList.RootFolder)
                                            Case "Audit – Visited Items", "Audit – Updated Items", "Audit – Copied Items", "Audit – Renamed Items", "Audit – Checked-In Items", "Audit – Checked-Out Items", "Audit – Deleted Items", "Audit – Restored Items", "Audit – Profile Changed"
                                                Err.Clear()
                                                Dim IenuEventType As SPAuditEventType
                                                IenuEventType = SharePointHelper.AuditNameToEventType(_reportName)
                                                If Err.Number Then
                                                    ErrorLog.ActiveErrorLogWriter.WriteToLog("ListReportCategory", "EnumerateLists() - Get Audit Event", Err.Number & vbTab & Err.Description & vbTab & _currentWeb.Url)
                                                    ' Continue For skips to the next list in the inner
                                                    ' loop, so no report is generated for this list.
                                                    Continue For
                                                Else
                                                    GenerateReport(myWeb, myList, IenuEventType)
                                                End If
                                            Case "Checked Out Documents (Library only)"
                                                CollectCheckedOutReport(myWeb, myList)
                                        End Select
                                    End If
                                Next
                                ' The matched type is cleared so that the next template starts
                                ' with no type carried over.
                                strVariableListType = ""
                            End If
                        Next
                    Next
                End If
                ' With scope 1, each subsite is recursed into with its own list collection. The
                ' recursion goes as deep as the site tree does.
                If _reportScope = 1 Then
                    Dim mySubsites As SPWeb
                    For Each mySubsites In myWeb.Webs
                        If NeedToCancelReportDataCollection2() Then
                            Exit Sub
                        End If
                        Dim myParentList As SPListCollection = mySubsites.Lists
                        If Not (myParentList Is Nothing) Then
                            EnumerateLists2(mySubsites, myParentList)
                        End If
                        ' Each subsite is closed and disposed after its recursion finishes, and a
                        ' collection is forced, so that only the webs on the current path stay
                        ' open.
                        If Not (mySubsites Is Nothing) Then
                            mySubsites.Close()
                            mySubsites.Dispose()
                            mySubsites = Nothing
                        End If
                        GC.Collect()
                    Next
                End If
            End If
        End If
        Exit Sub
ErrorHandler:
        ' The log entry uses myWeb.Url. Resume Next then continues with the statement after the
        ' failure.
        ErrorLog.ActiveErrorLogWriter.WriteToLog("ListReportCategory", "EnumerateLists()", Err.Number & vbTab & Err.Description & vbTab & myWeb.Url)
        Resume Next
    End Sub
    ''' <summary>
    ''' Returns True only for lists that look like document, form or picture libraries. Everything
    ''' else, including any error, yields False.
    ''' </summary>
    Private Function IsLibrary2(ByVal myList As SPList) As Boolean
        On Error GoTo ErrorHandler
        Dim bReturn As Boolean
        ' Base templates 111, 113, 114 and 212 are classed as non-libraries before the library
        ' tests run.
        If myList.BaseTemplate = 114 Or (myList.BaseTemplate = 113) Or (myList.BaseTemplate = 111) Then
            bReturn = False
        ElseIf (myList.BaseTemplate = 212) Then
            bReturn = False
        ElseIf (myList.BaseTemplate = SPListTemplateType.DocumentLibrary Or myList.BaseTemplate = SPListTemplateType.XMLForm) Or InStr(myList.GetType.ToString(), "SPDocumentLibrary") Or (myList.BaseTemplate = SPListTemplateType.PictureLibrary) Or (InStr(myList.GetType.ToString(), "SPPictureLibrary")) Then
            bReturn = True
        Else
            bReturn = False
        End If
        Return bReturn
' The handler is reached only on error, because Return above exits normally. After logging, Resume
' Next continues with bReturn still holding its default value of False unless it was already set.
ErrorHandler:
        ErrorLog.ActiveErrorLogWriter.WriteToLog("ListReportCategory", "IsLibrary()", Err.Number & vbTab & Err.Description & vbTab & _currentWeb.Url)
        Resume Next
    End Function
    ''' <summary>
    ''' Finds a list by its root folder name, compared case-insensitively. It returns the first
    ''' match, or Nothing when no list matches or an error is logged.
    ''' </summary>
    Public Function GetListFromInternalName2(ByVal myWeb As SPWeb, ByVal strListInternalName As String) As SPList
        On Error GoTo ErrorHandler
        Dim myList As SPList
        Dim mySPListCollection As SPListCollection = myWeb.Lists
        ' The collection is told to include root folders before enumerating, because the
        ' comparison below reads RootFolder.Name for each list.
        mySPListCollection.IncludeRootFolder = True
        Dim myListEnum As IEnumerator = mySPListCollection.GetEnumerator
        While myListEnum.MoveNext
            myList = myListEnum.Current
            If String.Compare(myList.RootFolder.Name, strListInternalName, True) = 0 Then
                mySPListCollection = Nothing
                Return myList
            End If
        End While
        mySPListCollection = Nothing
        Return Nothing
ErrorHandler:
        ErrorLog.ActiveErrorLogWriter.WriteToLog("ListReportCategory", "GetListFromInternalName()", Err.Number & vbTab & Err.Description & vbTab & myWeb.Url)
        Return Nothing
    End Function
    ''' <summary>
    ''' Derives the list's folder name from its default view URL. For example, "/sites/a/Shared
    ''' Documents/Forms/AllItems.aspx" loses the page to become ".../Forms", then loses "Forms" and
    ''' yields "Shared Documents". "/sites/a/Lists/Tasks/AllItems.aspx" yields "Tasks". An empty
    ''' view URL returns "".
    ''' </summary>
    Private Function GetListInternalName2(ByVal myList As SPList) As String
        Dim strg As String = ""
        On Error GoTo ErrorHandler
        If Not (myList.DefaultViewUrl = "") Then
            strg = myList.DefaultViewUrl
            strg = Mid(strg, 1, InStrRev(strg, "/") - 1)
            ' Library views live under a "Forms" folder, so that extra segment is removed before
            ' the last segment is taken.
            If (strg & "/").EndsWith("/Forms/") Then
                strg = Mid(strg, 1, InStrRev(strg, "/") - 1)
            End If
            strg = Mid(strg, InStrRev(strg, "/") + 1)
        End If
        Return strg
ErrorHandler:
        ErrorLog.ActiveErrorLogWriter.WriteToLog("ListReportCategory", "GetListInternalName()", Err.Number & vbTab & Err.Description & vbTab & _currentWeb.Url)
        Return ""
    End Function
    ''' <summary>
    ''' Counts only the fields that SharePointHelper.IsProperField2 accepts, not the raw field
    ''' count. On Error Resume Next lets a failing field or count leave the total as it stood.
    ''' </summary>
    Private Function GetColCount(ByVal myList As SPList) As Integer
        On Error Resume Next

        Dim intColCount As Integer = 0
        intColCount = myList.Fields.Count
        ' A zero field count skips enumeration and returns 0. Otherwise the counter is reset and
        ' rebuilt by the filter.
        If intColCount <> 0 Then
            intColCount = 0
            Dim mySPFieldCollection As SPFieldCollection = myList.Fields
            Dim mySPFieldEnumerator As IEnumerator = mySPFieldCollection.GetEnumerator
            While mySPFieldEnumerator.MoveNext
                Dim myField As SPField = CType(mySPFieldEnumerator.Current, SPField)
                If (SharePointHelper.IsProperField2(myField)) Then
                    intColCount += 1
                End If
            End While
            mySPFieldCollection = Nothing
        End If
        GC.Collect()
        Return intColCount
    End Function
    ''' <summary>
    ''' Counts the pairs in which a user of _currentWeb has the same ID as a member in one of the
    ''' list's role assignments. _currentWeb must be set before this is called. For example, 3 web
    ''' users of whom one is directly assigned gives 1. Any error logs and returns 0.
    ''' </summary>
    Private Function GetUserCount2(ByVal myList As SPList) As Long
        On Error GoTo ErrorHandler
        Dim myRoleAssignment As SPRoleAssignment
        Dim lngUserCount As Long = 0
        Dim myWebUser As SPUser
        Dim myWebUserEnumerator As IEnumerator = CType(_currentWeb.Users, SPUserCollection).GetEnumerator
        While myWebUserEnumerator.MoveNext
            myWebUser = myWebUserEnumerator.Current
            ' The list's role assignments are enumerated again for every web user, so the work
            ' grows with users × assignments.
            Dim myRoleAssignmentEnumerator As IEnumerator = CType(myList.RoleAssignments, SPRoleAssignmentCollection).GetEnumerator
            While myRoleAssignmentEnumerator.MoveNext
                myRoleAssignment = myRoleAssignmentEnumerator.Current
                If myWebUser.ID = CType(myRoleAssignment.Member, SPMember).ID Then
                    lngUserCount = lngUserCount + 1
                End If
            End While
        End While
        Return lngUserCount
ErrorHandler:
        ErrorLog.ActiveErrorLogWriter.WriteToLog("ListReportCategory", "GetUserCount()", Err.Number & vbTab & Err.Description & vbTab & _currentWeb.Url)
        Return 0
    End Function
    ''' <summary>
    ''' Counts the lists whose base template equals the given type string. If cancellation is
    ''' requested, the loop stops and returns the partial count so far.
    ''' </summary>
    Public Function CountListsByTemplate(ByVal myListCollection As SPListCollection, ByVal strListTemplateType As String) As String
        Dim myList As SPList
        Dim lngListTempTypeCount As Long = 0
        For Each myList In myListCollection
            If NeedToCancelReportDataCollection2() Then
                Exit For
            End If
            If myList.BaseTemplate = strListTemplateType Then
                lngListTempTypeCount += 1
            End If
        Next
        ' The Long count is returned as a String through implicit conversion. For example, 4
        ' matching lists return "4".
        Return lngListTempTypeCount
    End Function
#End Region

End Class
