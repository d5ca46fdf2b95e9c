' Part of the list report generator. It checks that the running account holds the SharePoint
' rights the selected report needs, and records a resolution row and a log entry when it does not.
' It also counts lists, files, sub-sites and usage-log records, matches workflow states, reacts to
' the process start and cancel events, and turns usage-log visit entries into rows of the report
' table. The methods share the generator's fields: `_reportName`, `_reportScope`, `_listFilter`,
' `_currentList`, `_currentWeb`, `_listCount`, `_cancelRequested` and the report table and
' adapter. Most methods log their errors to the shared error log writer instead of throwing.
Imports Microsoft.SharePoint
Imports System.Data.SqlClient
Imports Pelvera.ARKSP
Imports Microsoft.SharePoint.Workflow
Imports Pelvera.Office.Application
Imports Pelvera.Office.Application.UI
Partial Public Class ListReportGenerator
    Inherits ReportBase

#Region "CheckListPermission2"
    ''' <summary>
    ''' Chooses the rights the selected report needs, tests each one against the given web, and
    ''' persists a row to `UserPermErrorTable` when any is missing. It always closes and disposes
    ''' the `web` passed in, so a caller must not use that object after this returns.
    ''' </summary>
    Public Sub CheckListPermission2(ByVal web As SPWeb)
        ' On any error the handler logs the number, description and web URL, then `Resume Next`
        ' continues with the statement after the failing one, so the method carries on.
        On Error GoTo ErrLine

        Dim UsarPermTable As DataTable = Nothing
        Dim UsarErrorDa As SqlDataAdapter = Nothing
        Dim UsarErrorCmd As SqlCommandBuilder
        Dim Usarparam As DataRow

        ' Stays empty unless a check fails. Only the report names listed in the cases below are
        ' checked; any other name leaves it empty, and nothing is written.
        Dim premmissionsStatus As String = ""
        Dim url As String = ""

        Select Case _reportName

            Case "List Summary", "File Types", "Last Modified Items", "Version History (Library only)"
                'this should be inside each list
                '(Manage Lists) and 
                'At the lowest level that you want to extend permission settings to. (View Items) and 
                '(Browse Directories) and 
                '(View Pages) and
                '(Browse User Information)

                If web.DoesUserHavePermissions(SPBasePermissions.ManageLists) = False Then

                    ' Every failed check in a case assigns the same full list of rights for that
                    ' report, not only the missing one. So one missing right or all of them give
                    ' an identical message, and the order of the checks does not matter.
                    premmissionsStatus = " - Manage Lists" & vbCrLf & " - View Items" & vbCrLf & " - Browse Directories" & vbCrLf & " - View Pages" & vbCrLf & " - Browse User Information"

                End If

                If web.DoesUserHavePermissions(SPBasePermissions.ViewListItems) = False Then
                    premmissionsStatus = " - Manage Lists" & vbCrLf & " - View Items" & vbCrLf & " - Browse Directories" & vbCrLf & " - View Pages" & vbCrLf & " - Browse User Information"
                End If

                If web.DoesUserHavePermissions(SPBasePermissions.BrowseDirectories) = False Then
                    premmissionsStatus = " - Manage Lists" & vbCrLf & " - View Items" & vbCrLf & " - Browse Directories" & vbCrLf & " - View Pages" & vbCrLf & " - Browse User Information"
                End If

                If web.DoesUserHavePermissions(SPBasePermissions.BrowseUserInfo) = False Then
                    premmissionsStatus = " - Manage Lists" & vbCrLf & " - View Items" & vbCrLf & " - Browse Directories" & vbCrLf & " - View Pages" & vbCrLf & " - Browse User Information"
                End If

                If web.DoesUserHavePermissions(SPBasePermissions.ViewPages) = False Then
                    premmissionsStatus = " - Manage Lists" & vbCrLf & " - View Items" & vbCrLf & " - Browse Directories" & vbCrLf & " - View Pages" & vbCrLf & " - Browse User Information"
                End If

            ' Same scheme as above, but without Browse User Information.
            Case "List General Settings", "Added Items", "Modified Items", "Deleted Items", "Newly Added Items", "List Item Summary", "Last Deleted Items", "List Workflow Settings", "List Workflow Status - Completed", "List Workflow Status - In Progress", "List Workflow Status - Not Started", "List Workflow Status - Failed", "List Workflow Status - Error Occurred", "List Workflow Status - Canceled"
                'this should be inside each list
                '(Manage Lists) and 
                'At the lowest level that you want to extend permission settings to. (View Items) and 
                '(Browse Directories) and 
                '(View Pages)

                If web.DoesUserHavePermissions(SPBasePermissions.ManageLists) = False Then
                    premmissionsStatus = " - Manage Lists" & vbCrLf & " - View Items" & vbCrLf & " - Browse Directories" & vbCrLf & " - View Pages"
                End If
                If web.DoesUserHavePermissions(SPBasePermissions.ViewListItems) = False Then
                    premmissionsStatus = " - Manage Lists" & vbCrLf & " - View Items" & vbCrLf & " - Browse Directories" & vbCrLf & " - View Pages"
                End If
                If web.DoesUserHavePermissions(SPBasePermissions.BrowseDirectories) = False Then
                    premmissionsStatus = " - Manage Lists" & vbCrLf & " - View Items" & vbCrLf & " - Browse Directories" & vbCrLf & " - View Pages"
                End If
                If web.DoesUserHavePermissions(SPBasePermissions.ViewPages) = False Then
                    premmissionsStatus = " - Manage Lists" & vbCrLf & " - View Items" & vbCrLf & " - Browse Directories" & vbCrLf & " - View Pages"
                End If

            ' Usage reports also need View Usage Data on top of the four common rights.
            Case "List Hits", "List Visits", "List Hits - Monthly Usage"
                'this should be inside each list
                '(Manage Lists) and 
                '[At the lowest level that you want to extend permission settings to.] (View Items) and 
                '(Browse Directories) and 
                '(View Pages)and
                '(View Usage Data)

                If web.DoesUserHavePermissions(SPBasePermissions.ManageLists) = False Then
                    premmissionsStatus = " - Manage Lists" & vbCrLf & " - View Items" & vbCrLf & " - Browse Directories" & vbCrLf & " - View Pages" & vbCrLf & " - View Usage Data"
                End If
                If web.DoesUserHavePermissions(SPBasePermissions.ViewListItems) = False Then
                    premmissionsStatus = " - Manage Lists" & vbCrLf & " - View Items" & vbCrLf & " - Browse Directories" & vbCrLf & " - View Pages" & vbCrLf & " - View Usage Data"
                End If
                If web.DoesUserHavePermissions(SPBasePermissions.BrowseDirectories) = False Then
                    premmissionsStatus = " - Manage Lists" & vbCrLf & " - View Items" & vbCrLf & " - Browse Directories" & vbCrLf & " - View Pages" & vbCrLf & " - View Usage Data"
                End If
                If web.DoesUserHavePermissions(SPBasePermissions.ViewPages) = False Then
                    premmissionsStatus = " - Manage Lists" & vbCrLf & " - View Items" & vbCrLf & " - Browse Directories" & vbCrLf & " - View Pages" & vbCrLf & " - View Usage Data"
                End If
                If web.DoesUserHavePermissions(SPBasePermissions.ViewUsageData) = False Then
                    premmissionsStatus = " - Manage Lists" & vbCrLf & " - View Items" & vbCrLf & " - Browse Directories" & vbCrLf & " - View Pages" & vbCrLf & " - View Usage Data"
                End If

            ' Column and view reports need only View Items, so the message names just that right.
            Case "List Columns", "List Views"
                'this should be inside each list

                If web.DoesUserHavePermissions(SPBasePermissions.ViewListItems) = False Then
                    premmissionsStatus = " - View Items"
                End If

            ' Security, checked-out and audit reports need the widest set, adding Enumerate
            ' Permissions.
            Case "List Permissions", "List Item Security", "Checked Out Documents (Library only)", "List Folders Security", "Audit – Visited Items", "Audit – Updated Items", "Audit – Copied Items", "Audit – Renamed Items", "Audit – Checked-In Items", "Audit – Checked-Out Items", "Audit – Deleted Items", "Audit – Restored Items", "Audit – Profile Changed"

                'this should be inside each list

                '(Manage Lists) and 
                'At the lowest level that you want to extend permission settings to. (View Items) and 
                '(Browse Directories) and 
                '(Browse User Information) and 
                '(View Pages) and 
                '(Enumerate Permissions)

                If web.DoesUserHavePermissions(SPBasePermissions.ManageLists) = False Then
                    premmissionsStatus = " - Manage Lists" & vbCrLf & " - View Items" & vbCrLf & " - Browse Directories" & vbCrLf & " - View Pages" & vbCrLf & " - Browse User Information" & vbCrLf & " - Enumerate Permissions"
                End If
                If web.DoesUserHavePermissions(SPBasePermissions.ViewListItems) = False Then
                    premmissionsStatus = " - Manage Lists" & vbCrLf & " - View Items" & vbCrLf & " - Browse Directories" & vbCrLf & " - View Pages" & vbCrLf & " - Browse User Information" & vbCrLf & " - Enumerate Permissions"
                End If
                If web.DoesUserHavePermissions(SPBasePermissions.BrowseDirectories) = False Then
                    premmissionsStatus = " - Manage Lists" & vbCrLf & " - View Items" & vbCrLf & " - Browse Directories" & vbCrLf & " - View Pages" & vbCrLf & " - Browse User Information" & vbCrLf & " - Enumerate Permissions"
                End If
                If web.DoesUserHavePermissions(SPBasePermissions.BrowseUserInfo) = False Then
                    premmissionsStatus = " - Manage Lists" & vbCrLf & " - View Items" & vbCrLf & " - Browse Directories" & vbCrLf & " - View Pages" & vbCrLf & " - Browse User Information" & vbCrLf & " - Enumerate Permissions"
                End If
                If web.DoesUserHavePermissions(SPBasePermissions.ViewPages) = False Then
                    premmissionsStatus = " - Manage Lists" & vbCrLf & " - View Items" & vbCrLf & " - Browse Directories" & vbCrLf & " - View Pages" & vbCrLf & " - Browse User Information" & vbCrLf & " - Enumerate Permissions"
                End If
                If web.DoesUserHavePermissions(SPBasePermissions.EnumeratePermissions) = False Then
                    premmissionsStatus = " - Manage Lists" & vbCrLf & " - View Items" & vbCrLf & " - Browse Directories" & vbCrLf & " - View Pages" & vbCrLf & " - Browse User Information" & vbCrLf & " - Enumerate Permissions"
                End If

        End Select

        ' A non-empty status means at least one right was missing for the chosen report.
        If premmissionsStatus <> "" Then
            ' Sets the shared insufficient-permission flag, which is visible to the rest of the
            ' report run.
            ReportSettings.ReportGlobals.gInsufficientPermission = True

            UsarPermTable = ReportSettings.DatabaseHelper.ExecuteDataTable("SELECT * FROM UserPermErrorTable", _connection, "")
            UsarErrorDa = New SqlDataAdapter("SELECT * FROM UserPermErrorTable", _connection)
            ' The command builder derives an INSERT from the SELECT, so the adapter's `Update` can
            ' write the new row back to `UserPermErrorTable`.
            UsarErrorCmd = New SqlCommandBuilder(UsarErrorDa)
            UsarErrorDa.InsertCommand = UsarErrorCmd.GetInsertCommand()

            UsarErrorDa.Fill(UsarPermTable)

            If Not UsarPermTable Is Nothing Then
                Usarparam = UsarPermTable.NewRow

                Usarparam("Web Application") = web.Url

                ' In scope 3 the list title goes into the "Web URL" column; in every other scope
                ' the list filter does. The same value is kept in `url` for the log entry.
                If _reportScope = 3 Then
                    url = _currentList.Title
                    Usarparam("Web URL") = _currentList.Title
                Else
                    url = _listFilter
                    Usarparam("Web URL") = _listFilter
                End If

                Usarparam("Resolution") = "Ensure '" & System.Environment.UserDomainName & "\" & System.Environment.UserName & "' has the following rights at Site level and List level:" & vbCrLf & premmissionsStatus

                UsarPermTable.Rows.Add(Usarparam)
                If Not Usarparam Is Nothing Then
                    Usarparam = Nothing
                End If
                ' `Update` sends only the added row through the generated INSERT command.
                UsarErrorDa.Update(UsarPermTable)
            End If

            If UsarErrorCmd IsNot Nothing Then
                UsarErrorCmd.Dispose()
                UsarErrorCmd = Nothing
            End If

            ' The log entry is written only once settings are loaded. If no list title or filter
            ' was captured, it falls back to the web's URL.
            If SettingsLoaded = True Then
                If url = "" Then
                    url = web.Url

                End If
                Pelvera.Office.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("ListReportCategory", "CheckListPermission()", "Ensure '" & System.Environment.UserDomainName & "\" & System.Environment.UserName & "' has the following rights at Site level and List level:" & vbCrLf & premmissionsStatus & "(URL-" & url & ")")

            End If
        End If

        If UsarPermTable IsNot Nothing Then
            UsarPermTable.Dispose()
            UsarPermTable = Nothing
        End If
        If UsarErrorDa IsNot Nothing Then
            UsarErrorDa.Dispose()
            UsarErrorDa = Nothing
        End If

        ' Closing and disposing here releases the caller's web object, whether or not a check
        ' failed.
        If Not web Is Nothing Then
            web.Close()
            web.Dispose()
            web = Nothing
        End If

        Exit Sub
ErrLine:

        Pelvera.Office.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("ListReportCategory", "CheckListPermission()", Err.Number & vbTab & Err.Description & vbTab & web.Url)
        Resume Next
    End Sub
#End Region


#Region "GetAllListCount2"

    ''' <summary>
    ''' Counts lists into the shared `_listCount` and returns its running value. The field is not
    ''' reset here, so the result includes whatever it held before the call. Recursive calls add
    ''' into the same field, which is why their return values are ignored.
    ''' </summary>
    Public Function GetAllListCount2(ByVal web As SPWeb, ByVal listName As String) As Double
        ' Errors are logged with the web URL and execution resumes at the next statement, so one
        ' failing list or web does not stop the count.
        On Error GoTo ErrLine
        Dim lsts As SPListCollection

        Dim currentList As SPList
        Dim listTemplate As SPListTemplate
        Dim listTemplates As SPListTemplateCollection
        Dim listtemplateType As String

        ' "All" counts every list except the web template, list template and web part galleries.
        ' For example, a web with 5 lists including the web part gallery adds 4.
        If listName = "All" Then
            lsts = web.Lists
            If Not lsts Is Nothing Then
                For Each currentList In lsts
                    If currentList.BaseTemplate <> SPListTemplateType.WebTemplateCatalog And currentList.BaseTemplate <> SPListTemplateType.ListTemplateCatalog And currentList.BaseTemplate <> SPListTemplateType.WebPartCatalog Then
                        _listCount += 1
                    End If
                Next
                lsts = Nothing
            End If
        Else
            lsts = web.Lists
            listTemplates = web.ListTemplates
            ' Any other `listName` counts the lists built on one template. That template is found
            ' by matching its `Name` against `_listFilter`, not against `listName`.
            listtemplateType = Nothing

            For Each listTemplate In listTemplates
                If listTemplate.Name = _listFilter Then
                    listtemplateType = listTemplate.Type
                    Exit For
                End If
            Next

            ' Only this branch checks for cancellation between lists; the "All" branch always runs
            ' to the end of the collection.
            For Each currentList In lsts
                If NeedToCancelReportDataCollection2() = True Then
                    Exit For
                End If

                If currentList.BaseTemplate = listtemplateType Then
                    _listCount += 1
                End If
            Next
            lsts = Nothing
        End If

        If Not lsts Is Nothing Then
            lsts = Nothing
        End If

        ' Scope 1 walks every sub-site depth-first. Each child web is disposed after its own
        ' recursive count has been added to `_listCount`.
        If _reportScope = 1 Then
            For Each objWebSub As SPWeb In web.Webs
                GetAllListCount2(objWebSub, listName)
                objWebSub.Dispose()
            Next
        End If

        GetAllListCount2 = _listCount
        Exit Function
ErrLine:
        Pelvera.Office.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("ListReportCategory", "GetAllListCount()", Err.Number & vbTab & Err.Description & vbTab & web.Url)
        Resume Next
    End Function
#End Region

#Region "CountFiles"

    ''' <summary>
    ''' Returns files in the folder plus files directly inside each immediate subfolder, skipping
    ''' any subfolder named Forms in any letter case. Deeper levels are not visited. Example: 10
    ''' root files, "Forms" with 3 and "Archive" with 4 (holding a nested folder of 2) gives 14.
    ''' </summary>
    Public Function CountFiles(ByVal folder As SPFolder)
        Dim filecount As Long
        filecount += folder.Files.Count

        Dim objSubFolder As SPFolder
        For Each objSubFolder In folder.SubFolders
            If objSubFolder.Name.ToUpper <> "FORMS" Then
                filecount += objSubFolder.Files.Count
            End If
        Next
        Return filecount
    End Function

#End Region

#Region "GetLogFileLinesCount2"
    ''' <summary>
    ''' Counts usage-log records by reading through the shared `RequestRecord` reader. It stops at
    ''' the end of the log or as soon as `_isRunning` turns false, and the reader is left at
    ''' wherever the loop stopped.
    ''' </summary>
    Public Function GetLogFileLinesCount2() As Double
        On Error GoTo ErrLine
        Dim counter As Double = 0

        While Not RequestRecord.AtEndOfLog And _isRunning
            counter = counter + 1
            RequestRecord.ReadLogRecord()
        End While

        Return counter

' After an error is logged, the function ends without assigning a result, so it returns 0.
ErrLine:
        Pelvera.Office.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("ListReportCategory", "GetLogFileLinesCount()", Err.Number & vbTab & Err.Description & vbTab)
    End Function
#End Region

#Region "GetWorkflowStatus2"
    ''' <summary>
    ''' Tells whether the workflow is in the requested state. Completed is decided by the workflow's
    ''' own `IsCompleted`. Every other state is read from the item's workflow-status column whose
    ''' title equals the association name, ignoring case. On error it logs and returns False.
    ''' </summary>
    Public Function GetWorkflowStatus2(ByRef status As SPWorkflowStatus, ByRef item As SPListItem, ByRef _workFlow As SPWorkflow) As Boolean
        On Error GoTo ErrLine
        Dim flag As Boolean = False
        Dim wfstatus As SPWorkflowStatus
        Dim currentField As SPField
        ' Enum values are compared through their names, which gives the same result as comparing
        ' the values themselves.
        If status.ToString() = SPWorkflowStatus.Completed.ToString() Then
            If _workFlow.IsCompleted = True Then
                flag = True
            Else
                flag = False
            End If
        Else
            For Each currentField In item.Fields
                If currentField.Type.ToString() = SPFieldType.WorkflowStatus.ToString() And currentField.Title.ToLower() = _workFlow.ParentAssociation.Name.ToLower() Then
                    ' The status column holds the state as a number. A value that is not an
                    ' integer raises an error, which goes to the error handler.
                    wfstatus = CInt(item(currentField.Id).ToString())
                    If status.ToString() = wfstatus.ToString() Then
                        flag = True
                        Exit For
                    ElseIf status = Microsoft.SharePoint.Workflow.SPWorkflowStatus.FailedOnStartRetrying Then
                        If wfstatus = Microsoft.SharePoint.Workflow.SPWorkflowStatus.FailedOnStart Then
                            flag = True
                            Exit For
                        ElseIf wfstatus = Microsoft.SharePoint.Workflow.SPWorkflowStatus.FailedOnStartRetrying Then
                            flag = True
                            Exit For
                        End If

                    ElseIf status = Microsoft.SharePoint.Workflow.SPWorkflowStatus.ErrorOccurredRetrying Then
                        If wfstatus = Microsoft.SharePoint.Workflow.SPWorkflowStatus.ErrorOccurred Then
                            flag = True
                            Exit For
                        ElseIf wfstatus = Microsoft.SharePoint.Workflow.SPWorkflowStatus.ErrorOccurredRetrying Then
                            flag = True
                            Exit For
                        End If
                    End If
                End If
            Next
        End If
        Return flag
ErrLine:

        Pelvera.Office.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("ListReportCategory", "GetWorkflowStatus()", Err.Number & vbTab & Err.Description & vbTab)
    End Function

#End Region

#Region "CountSubWebs"
    ''' <summary>
    ''' Adds the number of direct children at each level while recursing, so `count` ends up raised
    ''' by all descendant sites. Example: a root with 2 children, one of which has 3 children, adds
    ''' 5. Each child web is disposed after its subtree is counted.
    ''' </summary>
    Public Sub CountSubWebs(ByVal web As SPWeb, ByRef count As Integer)

        Try

            ' A failure at any level is logged and ends counting for that branch. Whatever was
            ' already added to `count` is kept.
            If web.Webs.Count > 0 Then
                count = count + web.Webs.Count
                Dim objSubWeb As SPWeb
                For Each objSubWeb In web.Webs
                    CountSubWebs(objSubWeb, count)
                    objSubWeb.Dispose()
                Next
            End If
        Catch ex As Exception
            Pelvera.Office.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("ListReportCategory", "GetSubWebsCount()", ex.Message)

        End Try

    End Sub
#End Region

#Region "HandleProcessCancel"
    ''' <summary>
    ''' Records the cancel in `_cancelRequested`, which the data-collection methods poll. It also
    ''' turns off further cancelling so the request is only taken once.
    ''' </summary>
    Private Sub HandleProcessCancel _
        (ByVal sender As Object, ByVal e As ProcessCancelEventArgs) _
        Handles ProcessStatus.ProcessCancel
        _cancelRequested = True
        ProcessStatus.CanCancel = False
        e.Cancel = False
        Pelvera.Office.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("ListReportCategory", "processStatusUpdater_ProcessCancel()", "Data collection has been canceled by the user.")
    End Sub
#End Region

#Region "HandleProcessStart"
    ''' <summary>
    ''' Enables cancelling, then runs the whole data collection inside this event handler. The
    ''' handler returns only when collection finishes or is cancelled.
    ''' </summary>
    Private Sub HandleProcessStart _
        (ByVal sender As Object, ByVal e As ProcessStartEventArgs) _
        Handles ProcessStatus.ProcessStart
        ProcessStatus.CanCancel = True
        CollectListReportData2()
    End Sub
#End Region

#Region "WriteListVisitsInfoIntoDb2"


    ''' <summary>
    ''' Turns one usage-log visit into a report row for the current list. The row holds the resolved
    ''' item URL, title and id, the full visited URL with its query, the page action, the user, and
    ''' the visit date and time. The row is saved immediately.
    ''' </summary>
    Public Sub WriteListVisitsInfoIntoDb2(ByVal iQuery As String, ByVal url As String, ByVal userName As String, ByVal localTime As DateTime, ByVal dateTimeInGmt As DateTime)
        Dim itemRowID As Integer
        ' Errors are logged and execution resumes at the next statement, so a bad entry can still
        ' leave a partly filled row that gets added.
        On Error GoTo ErrLine

        ' A pending cancel, from either the process or the handler flag, stops the process and
        ' skips the entry before any work.
        If (ProcessStatus.IsCancelRequested Or _cancelRequested) Then
            ProcessStatus.CancelProcess()
            Return
        End If


        ' Only entries whose decoded URL is the current list's root folder URL or lies under it are
        ' stored. The comparison is case-sensitive, and all other entries are ignored.
        If (System.Web.HttpUtility.UrlDecode(CStr(SharePointHelper.ReplaceDbNullWithValue(url, True))).ToString & "/").StartsWith(_currentList.RootFolder.ServerRelativeUrl & "/") Then

            Dim dr As DataRow
            dr = _reportTable.NewRow


            Dim action As String

            Dim decodeQuery As String

            decodeQuery = ""

            If url IsNot Nothing Then

                url = url


            End If

            If iQuery IsNot Nothing Then

                iQuery = iQuery


            End If

            dr.Item("Web URL") = _currentWeb.Url
            dr.Item("Web Title") = _currentWeb.Title
            dr.Item("List Name") = _currentList.Title
            dr.Item("Front-end Web Server") = ReportSettings.ReportGlobals.FrontendWebServer


            Dim itemName As String = ""
            Dim strUrl As String = ""
            Dim UIVersion As Boolean = False

            ' A query beginning with "RootFolder=" resolves the item from its folder path. A query
            ' beginning with "View=" or "FolderCTID=" resolves it from the folder path or the view
            ' id. `UIVersion` marks either case so the id-based lookups below are skipped.
            If Not String.IsNullOrEmpty(iQuery) Then
                If iQuery.StartsWith("RootFolder=") Then
                    TryResolveRootFolder(iQuery, strUrl, itemName, itemRowID)
                    UIVersion = True
                ElseIf (iQuery.StartsWith("View=") Or iQuery.StartsWith("FolderCTID=")) Then
                    If iQuery.Contains("RootFolder=") Then
                        TryResolveRootFolder(iQuery, strUrl, itemName, itemRowID)
                    Else
                        Dim strID As String = ""
                        Dim viewQuery As String = iQuery
                        If iQuery.StartsWith("FolderCTID=") And iQuery.Contains("&View=") Then
                            ' The offset of "&View=" plus one skips the ampersand, so `viewQuery`
                            ' starts with "View=". That is what the fixed 5-character strip below
                            ' relies on.
                            viewQuery = iQuery.Substring(iQuery.IndexOf("&View=") + 1)
                        End If

                        If viewQuery.Contains("&") Then
                            ' Takes the View parameter (the first one, or the one after
                            ' FolderCTID) and drops its 5-character "View=" prefix before
                            ' unescaping. For example,
                            ' "View=%7b11111111%2d2222%2d3333%2d4444%2d555555555555%7d&Paged=TRUE"
                            ' becomes "11111111-2222-3333-4444-555555555555".
                            strID = viewQuery.Substring(0, viewQuery.IndexOf("&"))
                        Else
                            strID = viewQuery
                        End If
                        strID = strID.Substring(5)
                        strID = strID.Replace("%7b", "")
                        strID = strID.Replace("%7d", "")
                        strID = strID.Replace("%2d", "-")


                        Dim viewGuid As System.Guid
                        ' Text that is not a valid GUID raises an error, which is logged;
                        ' execution then resumes with the next statement.
                        viewGuid = New System.Guid(strID)
                        Dim sourceVeiw As SPView

                        ' The view is looked up in the current list only; when it is found, its
                        ' URL becomes the item URL.
                        sourceVeiw = _currentList.Views(viewGuid)
                        If Not sourceVeiw Is Nothing Then
                            strUrl = sourceVeiw.Url

                        End If

                    End If

                    UIVersion = True
                End If


            End If

            ' For entries not resolved above, an empty query resolves URL, id and title from the
            ' decoded page URL. Otherwise the id is read from the query, and URL and title are
            ' looked up only when that id is positive.
            If UIVersion = False Then
                If String.IsNullOrEmpty(iQuery) Then
                    strUrl = GetItemUrlByUrl(System.Web.HttpUtility.UrlDecode(CStr(SharePointHelper.ReplaceDbNullWithValue(url, True))))
                    itemRowID = GetItemId("", System.Web.HttpUtility.UrlDecode(CStr(SharePointHelper.ReplaceDbNullWithValue(url, True))))
                    itemName = GetItemTitleByUrl(System.Web.HttpUtility.UrlDecode(CStr(SharePointHelper.ReplaceDbNullWithValue(url, True))))
                Else
                    itemRowID = GetItemId(iQuery, "")
                    If itemRowID > 0 Then
                        strUrl = GetItemUrlById(iQuery, itemRowID)
                        itemName = GetItemTitleById(iQuery, itemRowID)
                    End If
                End If

            End If

            ' Builds the full visited address. For example, url "/Lists/Tasks/DispForm.aspx" with
            ' query "ID=7" gives "/Lists/Tasks/DispForm.aspx?ID=7".
            If String.IsNullOrEmpty(iQuery) Then
                decodeQuery = System.Web.HttpUtility.UrlDecode(CStr(SharePointHelper.ReplaceDbNullWithValue(url, True)))
            Else
                decodeQuery = System.Web.HttpUtility.UrlDecode(CStr(SharePointHelper.ReplaceDbNullWithValue(url, True))) & "?" & System.Web.HttpUtility.UrlDecode(CStr(SharePointHelper.ReplaceDbNullWithValue(iQuery, True)))

            End If

            ' Dropping the first character removes the leading slash, which the normalising step
            ' below puts back. An AllItems page visited without a query therefore keeps its own
            ' decoded path as the item URL.
            If String.IsNullOrEmpty(iQuery) And decodeQuery.EndsWith("AllItems.aspx") Then
                strUrl = Trim(decodeQuery.Substring(1))
            End If

            ' Sorted views use the raw, undecoded URL minus its first character as the item URL.
            If Not String.IsNullOrEmpty(iQuery) AndAlso iQuery.StartsWith("SortField=") Then
                strUrl = Trim(url.Substring(1))
            End If

            ' When nothing resolved an item URL, the raw log URL is used, so the column is set
            ' whenever the log URL is not blank.
            If String.IsNullOrEmpty(strUrl) Then
                strUrl = Trim(url)
            End If

            action = GetPageAction(decodeQuery, iQuery)

            If Not String.IsNullOrEmpty(Trim(strUrl)) Then

                ' Normalises the item URL: "+" becomes a space, a leading "/" is added unless it
                ' is the deleted-item marker, and one trailing "/" is removed. For example,
                ' "Lists/My+Docs/" becomes "/Lists/My Docs".
                strUrl = strUrl.Replace("+", " ")

                If Not strUrl.StartsWith("/") And strUrl <> "<Item deleted>" Then
                    strUrl = "/" & strUrl
                End If
                If strUrl.EndsWith("/") Then
                    strUrl = strUrl.Remove(strUrl.Length - 1)
                End If

                dr.Item("Item URL") = Trim(strUrl)


            End If

            ' A blank title is stored as "<Blank>", so the title column is always filled.
            If String.IsNullOrEmpty(Trim(itemName)) Then
                itemName = "<Blank>"
            End If

            If Not String.IsNullOrEmpty(Trim(itemName)) Then
                dr.Item("Item Title") = Trim(itemName)
            End If


            ' The id is recorded only for a positive id whose item was not reported as deleted.
            If itemRowID > 0 Then
                If strUrl <> "<Item deleted>" Then

                    dr.Item("Item ID") = itemRowID

                End If

            End If

            If decodeQuery.EndsWith("/") Then

                decodeQuery = decodeQuery.Remove(decodeQuery.Length - 1)

            End If


            dr.Item("Item Visit URL") = decodeQuery

            If Not String.IsNullOrEmpty(action) Then
                dr.Item("Action") = action
            End If
            dr.Item("Visited By") = SharePointHelper.ReplaceDbNullWithValue(userName, False)

            ' The date comes from the local time field. The time comes from the GMT value
            ' converted with `ToLocalTime`, which uses the server's time zone.
            dr.Item("Visited Date") = localTime.ToShortDateString
            dr.Item("Visited Time") = dateTimeInGmt.ToLocalTime().ToLongTimeString

            _reportTable.Rows.Add(dr)

            If Not dr Is Nothing Then
                dr = Nothing
            End If

            ' Saving after each row means a later failure or cancel keeps the rows already written
            ' for this log.
            _reportAdapter.Update(_reportTable)

        End If

        Exit Sub
ErrLine:
        Pelvera.Office.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("ListReportCategory", "WriteListVisitsInfoIntoDb()", Err.Number & vbTab & Err.Description)
        Resume Next
    End Sub

#End Region

End Class
