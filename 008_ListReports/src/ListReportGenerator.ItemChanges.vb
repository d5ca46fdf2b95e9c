' Collects SharePoint item changes (created, updated, deleted, or any modification) for one list,
' one web or a whole site tree, and appends one report row per matching item to _reportTable,
' pushing each row to the database through _reportAdapter. GenerateReport picks the path by
' _reportScope; ProcessWebTree walks sub-webs recursively; CollectChanges builds a change query
' and hands its results to WriteChangeItems; WriteDeletedItems handles deletions and enriches rows
' with recycle-bin data that GetDeletedItemsTable reads straight from the content databases.
' TotalWork, BaseProgress, _changesTotal and _changesProcessed are shared progress state that
' GenerateReport resets and the other methods advance, so it must run first. Changes are read in
' pages: a batch of 1000 or more makes the last change token the start of the next query.
Imports Microsoft.SharePoint
Imports Microsoft.SharePoint.Administration
Imports System.Data.SqlClient
Imports Pelvera.Office.Application.Logging

Partial Public Class ListReportGenerator
    Inherits ReportBase

#Region "Private Variables"

#End Region

#Region " BackGroundWorker "

#Region "Write Changes Information Into DataBase"

#Region "Worker Method"

    ''' <summary>
    ''' Retrieves the list item changes for the scope selected by the user
    ''' </summary>
    ''' <param name="ChangeAction">Kind of change that is written to the report table</param>
    ''' <remarks></remarks>
    Private Sub GenerateReport(ByVal ChangeAction As ChangeKind)
        ' Any failing statement is skipped and execution moves to the next one, so a failure in
        ' one branch does not stop the dispatch.
        On Error Resume Next
        ' The counters are reset on every run because CollectChanges, WriteChangeItems and
        ' WriteDeletedItems only ever add to them.
        Me.TotalWork = 0
        Me.BaseProgress = 0
        Me._changesTotal = 0
        Me._changesProcessed = 0
        Me.Progress = 0
        ' Scope 2 covers the current web and scope 3 the current list, each counted as a single
        ' unit of work. For scope 3 the web is still passed on, but the query methods read from
        ' _currentList instead.
        If Me._reportScope = 3 Or Me._reportScope = 2 Then
            Me.TotalWork = 1
            If _reportScope = 2 Then
                Me.ReportProgress("Retrieving " & _reportName & " information for '" & Me._currentWeb.Title & "'", Me.Progress)
            ElseIf _reportScope = 3 Then
                Me.ReportProgress("Retrieving " & _reportName & " information for '" & Me._currentList.Title & "'", Me.Progress)
            End If
            ' Created and ItemUpdated go through the change query path; ItemDeleted has its own
            ' method because rows come from recycle-bin data; AnyModification is handed to
            ' ProcessWebLists.
            If ChangeAction = ChangeKind.Created Then
                Me.CollectChanges(Me._currentWeb, ChangeKind.Created)
            ElseIf ChangeAction = ChangeKind.ItemUpdated Then
                Me.CollectChanges(Me._currentWeb, ChangeKind.ItemUpdated)
            ElseIf ChangeAction = ChangeKind.ItemDeleted Then
                Me.WriteDeletedItems(Me._currentWeb, ChangeAction)
            ElseIf ChangeAction = ChangeKind.AnyModification Then
                Me.ProcessWebLists(Me._currentWeb, ChangeAction)
            End If

        Else
            ' Any other scope covers the whole site collection, with one unit of work per web in
            ' AllWebs.
            Me.TotalWork = Me._currentWeb.Site.AllWebs.Count

            ' Guards against dividing by zero when the web count is 0.
            If Me.TotalWork > 0 Then
                Me.BaseProgress = Me.BaseProgress + 1
                ' The root web counts as the first step; with 4 webs, BaseProgress becomes 1 and
                ' Progress 25.
                Me.Progress = (Me.BaseProgress / Me.TotalWork) * 100
            Else
                Me.BaseProgress = Me.BaseProgress + 0
                Me.Progress = 0
            End If

            Me.ReportProgress("Retrieving " & _reportName & " information for '" & Me._currentWeb.Title & "'", Me.Progress)
            ' The walk starts at the current web, not at the site collection's root web.
            Me.ProcessWebTree(Me._currentWeb, ChangeAction)
        End If

    End Sub

    ''' <summary>
    ''' Reports changes for a web and then descends into its sub-webs, advancing BaseProgress by one
    ''' per child so that progress follows the TotalWork count set in GenerateReport.
    ''' </summary>
    Private Sub ProcessWebTree(ByVal objSPWeb As Microsoft.SharePoint.SPWeb, ByVal ChangeAction As ChangeKind)
        ' Errors are logged with the web URL and execution resumes at the statement after the
        ' failing one.
        On Error GoTo ErrHandler
        If Not CObj(objSPWeb) Is Nothing Then

            ' Cancellation is checked before any work on this web and again before each child.
            If Me.NeedToCancelReportDataCollection2() = True Then
                Exit Sub
            End If
            ' A web whose URL fails ValidateSiteUrl against the loaded settings is skipped
            ' together with its whole subtree.
            If SharePointHelper.ValidateSiteUrl(objSPWeb.Url, Me.SettingsLoaded, False) Then
                ' Only scope 1 produces anything here; any other scope reaching this method leaves
                ' the report unchanged.
                If _reportScope = 1 Then
                    Me.ReportProgress("Retrieving " & _reportName & " information for '" & objSPWeb.Title & "'", Me.Progress)
                    ' The web's own changes are collected before its children are visited.
                    If ChangeAction = ChangeKind.Created Then
                        Me.CollectChanges(objSPWeb, ChangeKind.Created)
                    ElseIf ChangeAction = ChangeKind.ItemUpdated Then
                        Me.CollectChanges(objSPWeb, ChangeKind.ItemUpdated)
                    ElseIf ChangeAction = ChangeKind.ItemDeleted Then
                        Me.WriteDeletedItems(objSPWeb, ChangeAction)
                    ElseIf ChangeAction = ChangeKind.AnyModification Then
                        Me.ProcessWebLists(objSPWeb, ChangeAction)
                    End If

                    Dim objWeb As SPWeb
                    Dim Webs As Microsoft.SharePoint.SPWebCollection
                    Webs = objSPWeb.Webs

                    ' Each child taken from Webs is disposed after its subtree finishes, and also
                    ' before an early exit on cancellation.
                    For Each objWeb In Webs

                        If Me.NeedToCancelReportDataCollection2() = True Then
                            objWeb.Dispose()
                            Exit Sub
                        End If

                        ' Each child adds one step; with TotalWork 4 and BaseProgress at 1, the
                        ' first child moves Progress to 50.
                        If Me.TotalWork > 0 Then
                            Me.BaseProgress = Me.BaseProgress + 1
                            Me.Progress = (Me.BaseProgress / Me.TotalWork) * 100
                        Else
                            Me.BaseProgress = Me.BaseProgress + 0
                            Me.Progress = 0
                        End If

                        ' The URL is shown when the child web has an empty title.
                        Me.ReportProgress("Retrieving " & _reportName & " information for '" & IIf(objWeb.Title.ToString <> "", objWeb.Title, objWeb.Url) & "'", Me.Progress)

                        ' For Created, ItemUpdated and ItemDeleted the child is handled by
                        ' recursion, so it reports its own changes and descends further.
                        ' AnyModification processes only the child's lists and does not go to
                        ' grandchildren.
                        If ChangeAction = ChangeKind.Created Then
                            Me.ProcessWebTree(objWeb, ChangeAction)
                        ElseIf ChangeAction = ChangeKind.ItemUpdated Then
                            Me.ProcessWebTree(objWeb, ChangeAction)
                        ElseIf ChangeAction = ChangeKind.ItemDeleted Then
                            Me.ProcessWebTree(objWeb, ChangeAction)
                        ElseIf ChangeAction = ChangeKind.AnyModification Then
                            Me.ProcessWebLists(objWeb, ChangeAction)
                        End If

                        objWeb.Dispose()
                    Next
                End If
            End If
        End If

        Exit Sub
ErrHandler:

        ' Resume Next continues after the failing line, so one bad web does not end the walk.
        ErrorLog.ActiveErrorLogWriter.WriteToLog("ListReportCategory", "WriteChangeLogItemsInformationIntoDB()", Err.Number & vbTab & Err.Description & vbTab & objSPWeb.Url)
        Resume Next
    End Sub


    ''' <summary>
    ''' Fetches the first page of changes for one web (or for _currentList in scope 3) and passes it
    ''' on to WriteChangeItems, which writes the rows and handles the paging.
    ''' </summary>
    Private Sub CollectChanges(ByVal objSPWeb As SPWeb, ByVal ChangeAction As ChangeKind)
        On Error GoTo ErrHandler
        Dim prevToken As SPChangeToken = Nothing
        Dim newToken As SPChangeToken = Nothing
        Dim Query As SPChangeQuery = Nothing
        ' BuildChangeQueryFromDays fills prevToken, newToken and Query through its ByRef
        ' parameters; a Query left as Nothing means nothing is fetched.
        Me.BuildChangeQueryFromDays(objSPWeb, ChangeAction, prevToken, newToken, Query, Nothing)


        Dim SPChanges As SPChangeCollection = Nothing
        If Not Query Is Nothing Then
            ' In scope 3 the changes come from the selected list; otherwise the whole web is
            ' queried.
            If Me._reportScope = 3 Then
                SPChanges = _currentList.GetChanges(Query)
            Else
                SPChanges = objSPWeb.GetChanges(Query)
            End If
        End If

        If Not CObj(SPChanges) Is Nothing Then
            ' prevToken goes in ByRef, so after paging it holds the last change token read.
            Me.WriteChangeItems(objSPWeb, ChangeAction, SPChanges, Query, prevToken)
        End If

        ' Only the local references are cleared; the caller's web is not disposed here.
        objSPWeb = Nothing
        SPChanges = Nothing

        Exit Sub

ErrHandler:

        ErrorLog.ActiveErrorLogWriter.WriteToLog("ListReportCategory", "GetSPChanges()", Err.Number & vbTab & Err.Description & vbTab & objSPWeb.Url)
        Resume Next
    End Sub

    ''' <summary>
    ''' Writes one report row per change whose item still resolves, and pages through further
    ''' batches with Query. Changes, Query and token are ByRef, so the caller sees the last batch
    ''' and token.
    ''' </summary>
    Private Sub WriteChangeItems(ByVal objSPWeb As Microsoft.SharePoint.SPWeb, ByVal ChangeAction As ChangeKind, ByRef Changes As Microsoft.SharePoint.SPChangeCollection, ByRef Query As Microsoft.SharePoint.SPChangeQuery, ByRef token As Microsoft.SharePoint.SPChangeToken)
        ' Size is declared outside the row loop and reset to 0 after each row, so a row without a
        ' computed size is never given the previous item's size.
        Dim Size As Double

        On Error GoTo ErrHandler
        If Not CObj(Changes) Is Nothing Then
            ' Lookup tables map a user's display name to login name and a user ID to login name.
            ' When keys repeat, the first user added keeps the entry.
            Dim userLoginCollection As New System.Collections.Hashtable
            Dim userIDCollection As New System.Collections.Hashtable
            Dim itemId As Integer = 0
            Dim objSPLists As SPListCollection
            Dim WebUrl, WebTitle, UserName, UserDisplayName, DirName, FileLeafRef As String
            Dim objSPUser As SPUser
            Dim objSPChange As SPChange
            Dim objSPList As SPList
            Dim objSPChangeItem As SPChangeItem
            Dim bSecurityThreat As Boolean
            Dim objSPListItem As SPListItem
            Dim Row As DataRow
            ' _changesTotal grows as each batch arrives, so the progress denominator rises while
            ' paging continues.
            Me._changesTotal = Me._changesTotal + Changes.Count
            For Each objSPUser In objSPWeb.SiteUsers
                If userLoginCollection.Contains(objSPUser.Name) = False Then
                    userLoginCollection.Add(objSPUser.Name, objSPUser.LoginName)
                End If

                If userIDCollection.Contains(objSPUser.ID) = False Then
                    userIDCollection.Add(objSPUser.ID, objSPUser.LoginName)
                End If
            Next
            WebUrl = ""
            WebTitle = ""
            UserDisplayName = ""
            UserName = ""
            DirName = ""
            FileLeafRef = ""
            objSPLists = objSPWeb.Lists

            WebUrl = objSPWeb.Url
            WebTitle = objSPWeb.Title
            If Not String.IsNullOrEmpty(Me._taskName) Then
                Session.SetWorking(False)
            End If
            ' Each pass handles one batch of changes; the check at the bottom decides whether
            ' another batch is fetched.
            While (True)
                If NeedToCancelReportDataCollection2() = True Then
                    Exit Sub
                End If
                For Each objSPChange In Changes
                    If NeedToCancelReportDataCollection2() = True Then
                        Exit Sub
                    End If
                    _changesProcessed = _changesProcessed + 1
                    ' For scopes 2 and 3 the value is (BaseProgress +
                    ' processed/total)*100/TotalWork; with BaseProgress 0, TotalWork 1 and 50 of
                    ' 200 changes done, that gives 25. For scope 1 it is
                    ' (processed/total*100)/TotalWork; with TotalWork 4, the same numbers give
                    ' 6.25, which CInt rounds to 6.
                    If Me._reportScope <> 1 Then
                        Me.Progress = CInt((((Me.BaseProgress) + ((_changesProcessed) / (Me._changesTotal))) * 100) / Me.TotalWork)

                    Else
                        Me.Progress = CInt((((_changesProcessed) / (Me._changesTotal)) * 100) / Me.TotalWork)
                    End If
                    If Me._reportScope = 3 Then
                        ReportProgress("Retrieving " & _reportName & " information for '" & _currentList.Title & "'", Me.Progress)
                    Else
                        ReportProgress("Retrieving " & _reportName & " information for '" & objSPWeb.Title & "'", Me.Progress)
                    End If
                    objSPChangeItem = objSPChange
                    objSPList = Nothing
                    ' In scope 3 every change belongs to the selected list; otherwise the list is
                    ' found in the web by the change's ListId.
                    If Me._reportScope = 3 Then
                        objSPList = _currentList
                    Else
                        objSPList = objSPLists.Item(objSPChangeItem.ListId)

                    End If

                    If Not CObj(objSPList) Is Nothing Then
                        ' The flag decides whether the list is included. Every list counts unless
                        ' the scope is not 3 and _listFilter is not "All", in which case
                        ' IsTrackedListTemplate decides.
                        bSecurityThreat = True
                        If Me._reportScope <> 3 Then
                            If Me._listFilter <> "All" Then
                                bSecurityThreat = Me.IsTrackedListTemplate(objSPWeb, objSPList)
                            End If
                        End If

                        If bSecurityThreat = True Then
                            objSPListItem = Nothing
                            itemId = objSPChangeItem.Id
                            ' The row describes the item as it is now, read by ID, not as the
                            ' change record describes it; changes whose item cannot be read add no
                            ' row.
                            objSPListItem = objSPList.GetItemById(itemId)
                            If Not CObj(objSPListItem) Is Nothing Then
                                Row = Nothing
                                Row = _reportTable.NewRow()
                                Row.Item("Web URL") = WebUrl
                                Row.Item("Web Title") = WebTitle

                                ' The change time goes into the date column that matches the
                                ' action, converted to local time.
                                If ChangeAction = ChangeKind.Created Then
                                    Row.Item("Created Date") = objSPChange.Time.ToLocalTime
                                ElseIf ChangeAction = ChangeKind.ItemUpdated Then
                                    Row.Item("Modified Date") = objSPChange.Time.ToLocalTime
                                ElseIf ChangeAction = ChangeKind.ItemDeleted Then
                                    Row.Item("Deleted Date") = objSPChange.Time.ToLocalTime
                                End If

                                DirName = objSPListItem.Url
                                ' Libraries use the item's Name. Other lists use Title for file
                                ' items and Name for folders, and an empty result falls back to
                                ' Name.
                                If Me.IsLibrary2(objSPList) Then
                                    FileLeafRef = objSPListItem.Name
                                ElseIf objSPListItem.FileSystemObjectType = SPFileSystemObjectType.File Then
                                    FileLeafRef = objSPListItem.Title
                                ElseIf objSPListItem.FileSystemObjectType = SPFileSystemObjectType.Folder Then
                                    FileLeafRef = objSPListItem.Name

                                End If
                                If String.IsNullOrEmpty(FileLeafRef) Then FileLeafRef = objSPListItem.Name


                                If objSPListItem.FileSystemObjectType = SPFileSystemObjectType.File Then
                                    ' Size is computed only for file items in these library
                                    ' templates, including two templates matched by number, and
                                    ' only when the file exists.
                                    If objSPList.BaseTemplate = SPListTemplateType.DocumentLibrary Or objSPList.BaseTemplate = SPListTemplateType.PictureLibrary Or objSPList.BaseTemplate = SPListTemplateType.XMLForm Or CInt(objSPList.BaseTemplate) = 130 Or CInt(objSPList.BaseTemplate) = 212 Or objSPList.BaseTemplate = SPListTemplateType.WebPageLibrary Then
                                        If (objSPListItem.File.Exists) Then
                                            ' TotalLength in bytes is divided by 1048576 and
                                            ' formatted to three decimals; 1572864 bytes gives
                                            ' "1.500", which is stored as 1.5.
                                            Size = CDbl(Format((objSPListItem.File.TotalLength) / (1024 * 1024), "#.000"))
                                        End If
                                    End If
                                End If

                                If ChangeAction = ChangeKind.Created Then
                                    ' The Author field text holds an ID, then "#", then the name;
                                    ' Mid keeps what follows the first "#". With no "#", InStr
                                    ' returns 0 and the whole string is kept.
                                    UserName = Mid(objSPListItem.Item("Author").ToString(), InStr(objSPListItem.Item("Author").ToString(), "#") + 1)
                                ElseIf ChangeAction = ChangeKind.ItemUpdated Then
                                    UserName = Mid(objSPListItem.Item("Editor").ToString(), InStr(objSPListItem.Item("Editor").ToString(), "#") + 1)
                                End If
                                If Not IsDBNull(DirName) Then
                                    Row.Item("Item URL") = DirName
                                End If
                                If Not IsDBNull(FileLeafRef) Then
                                    Row.Item("Item Name") = FileLeafRef
                                End If
                                ' Zero or negative sizes leave the column empty.
                                If Not Size <= 0 Then
                                    Row.Item("Size (in MB)") = Size
                                End If
                                ' UserName is used as the display name, and the login name is
                                ' looked up from it; when no site user has that name, both columns
                                ' receive the same text.
                                If Not String.IsNullOrEmpty(UserName) Then
                                    UserDisplayName = UserName
                                    If userLoginCollection.ContainsKey(UserName) Then
                                        UserDisplayName = userLoginCollection.Item(UserName)
                                    End If
                                    If ChangeAction = ChangeKind.Created Then
                                        Row.Item("Created By - Display Name") = UserName
                                        Row.Item("Created By - User Name") = UserDisplayName
                                        Row.Item("Created Date") = objSPChange.Time.ToLocalTime
                                    ElseIf ChangeAction = ChangeKind.ItemUpdated Then
                                        Row.Item("Modified By - Display Name") = UserName
                                        Row.Item("Modified By - User Name") = UserDisplayName
                                        Row.Item("Modified Date") = objSPChange.Time.ToLocalTime
                                    ElseIf ChangeAction = ChangeKind.ItemDeleted Then
                                        Row.Item("Deleted By - Display Name") = UserDisplayName
                                        Row.Item("Deleted By - User Name") = UserDisplayName
                                        Row.Item("Deleted Date") = objSPChange.Time.ToLocalTime
                                    End If
                                End If

                                ' Update runs after every row, so rows written before a
                                ' cancellation or error are already in the database.
                                _reportTable.Rows.Add(Row)
                                _reportAdapter.Update(_reportTable)
                                ' The values that belong to each row are cleared so the next
                                ' change cannot inherit them.
                                UserDisplayName = ""
                                UserName = ""
                                FileLeafRef = ""
                                DirName = ""
                                Size = 0.0
                                If Row IsNot Nothing Then
                                    Row = Nothing
                                End If
                                objSPListItem = Nothing
                            End If
                        End If
                    End If
                Next
                ' A batch of 999 ends the loop, while one of exactly 1000 stores its
                ' LastChangeToken as the query's new start and fetches the next batch from the
                ' same source.
                If Changes.Count < 1000 Then
                    Exit While
                Else
                    token = Changes.LastChangeToken
                    Query.ChangeTokenStart = token
                    Changes = Nothing
                    If Me._reportScope = 3 Then
                        Changes = _currentList.GetChanges(Query)
                        Me._changesTotal = Me._changesTotal + Changes.Count
                    Else
                        Changes = objSPWeb.GetChanges(Query)
                        Me._changesTotal = Me._changesTotal + Changes.Count
                    End If
                End If
            End While

            userLoginCollection.Clear()
            userLoginCollection = Nothing

            objSPLists = Nothing
        End If
        Exit Sub

ErrHandler:

        ' The log entry carries the web URL; execution resumes at the statement after the failure.
        ErrorLog.ActiveErrorLogWriter.WriteToLog("ListReportCategory", "GetSPChangeItems()", Err.Number & vbTab & Err.Description & vbTab & objSPWeb.Url)
        Resume Next
    End Sub

    ''' <summary>
    ''' Builds rows for deleted items from the change log. For each deletion it looks up the
    ''' recycle-bin entry for the same document to fill in location, size, creator, last modifier
    ''' and the user who deleted it.
    ''' </summary>
    Private Sub WriteDeletedItems(ByVal objSPWeb As Microsoft.SharePoint.SPWeb, ByVal ChangeAction As ChangeKind)
        On Error GoTo ErrHandler
        Dim userLoginCollection As New System.Collections.Hashtable
        Dim userIDCollection As New System.Collections.Hashtable
        Dim objSPLists As SPListCollection
        objSPLists = objSPWeb.Lists
        Dim prevToken As SPChangeToken = Nothing
        Dim newToken As SPChangeToken = Nothing
        Dim Query As SPChangeQuery = Nothing
        ' The query comes from the same builder that CollectChanges uses, with ItemDeleted as the
        ' action.
        Me.BuildChangeQueryFromDays(objSPWeb, ChangeAction, prevToken, newToken, Query, Nothing)


        Dim SPChanges As SPChangeCollection = Nothing
        If Me._reportScope = 3 Then
            SPChanges = _currentList.GetChanges(Query)
        Else
            SPChanges = objSPWeb.GetChanges(Query)
        End If

        If Not CObj(SPChanges) Is Nothing Then
            Dim dtDeleted As DataTable
            ' The recycle-bin data for this web is loaded once, before any change is handled, and
            ' searched for each change.
            dtDeleted = Me.GetDeletedItemsTable(objSPWeb)
            Dim CurrentUser, WebUrl, WebTitle, UserDisplayName As String
            Dim objSPUser As SPUser
            Dim objSPChange As SPChange
            Dim objSPChangeItem As SPChangeItem
            Dim objSPList As SPList
            Dim bSecurityThreat As Boolean
            Dim Row As DataRow
            Dim Rows As DataRow()
            Dim objRow As DataRow
            Dim SiteId As Integer
            Dim ItemAuthorId As Integer
            Dim Size As Decimal
            Dim localDate As DateTime
            Me._changesTotal = Me._changesTotal + SPChanges.Count()
            ' Both lookups are needed here: deleteuserid and AuthorId are matched by ID, and the
            ' last modifier column by name.
            For Each objSPUser In objSPWeb.SiteUsers
                If userIDCollection.Contains(objSPUser.ID) = False Then
                    userIDCollection.Add(objSPUser.ID, objSPUser.LoginName)
                End If

                If userLoginCollection.Contains(objSPUser.Name) = False Then
                    userLoginCollection.Add(objSPUser.Name, objSPUser.LoginName)
                End If
            Next
            WebUrl = ""
            WebTitle = ""
            CurrentUser = ""

            WebUrl = objSPWeb.Url
            WebTitle = objSPWeb.Title
            If Not String.IsNullOrEmpty(Me._taskName) Then
                Session.SetWorking(False)
            End If
            While (True)
                If NeedToCancelReportDataCollection2() = True Then
                    Exit Sub
                End If
                For Each objSPChange In SPChanges
                    If NeedToCancelReportDataCollection2() = True Then
                        Exit Sub
                    End If
                    _changesProcessed = _changesProcessed + 1
                    If Me._reportScope <> 1 Then
                        Me.Progress = CInt((((Me.BaseProgress) + ((_changesProcessed) / (Me._changesTotal))) * 100) / Me.TotalWork)

                    Else
                        Me.Progress = CInt((((_changesProcessed) / (Me._changesTotal)) * 100) / Me.TotalWork)
                    End If
                    If Me._reportScope = 3 Then
                        ReportProgress("Retrieving " & _reportName & " information for '" & _currentList.Title & "'", Me.Progress)
                    Else
                        ReportProgress("Retrieving " & _reportName & " information for '" & objSPWeb.Title & "'", Me.Progress)
                    End If

                    ' Unlike the checks before it, this one leaves only the While loop, so paging
                    ' stops and the cleanup below still runs.
                    If NeedToCancelReportDataCollection2() = True Then
                        Exit While
                    End If
                    objSPChangeItem = objSPChange
                    objSPList = Nothing
                    If Me._reportScope = 3 Then
                        objSPList = _currentList
                    Else
                        objSPList = objSPLists.Item(objSPChangeItem.ListId)

                    End If
                    If Not CObj(objSPList) Is Nothing Then
                        bSecurityThreat = True
                        If Me._reportScope <> 3 Then
                            If Me._listFilter <> "All" Then
                                bSecurityThreat = Me.IsTrackedListTemplate(objSPWeb, objSPList)
                            End If
                        End If

                        ' A row is created for every included deletion, even when the recycle bin
                        ' has no matching entry.
                        If bSecurityThreat = True Then
                            Row = Nothing
                            Row = _reportTable.NewRow()
                            Row.Item("Web URL") = WebUrl
                            Row.Item("Web Title") = WebTitle
                            If Not dtDeleted Is Nothing Then
                                ' The change's UniqueId is matched against the document id column;
                                ' only the first match is used.
                                Rows = dtDeleted.Select("Id='" & objSPChangeItem.UniqueId.ToString() & "'")
                                If Not (Rows Is Nothing) And Rows.Length > 0 Then
                                    objRow = Rows(0)
                                    If Not objRow Is Nothing Then
                                        If Not IsDBNull(objRow.Item("DirName")) Then
                                            ' The item URL is built as the folder path, a slash,
                                            ' then the title.
                                            Row.Item("Item URL") = objRow.Item("DirName") & "/" & objRow.Item("title")
                                        End If

                                        If Not IsDBNull(objRow.Item("title")) Then
                                            Row.Item("Item Name") = objRow.Item("title")
                                        End If

                                        If objSPList.BaseTemplate = SPListTemplateType.DocumentLibrary Or objSPList.BaseTemplate = SPListTemplateType.PictureLibrary Or objSPList.BaseTemplate = SPListTemplateType.XMLForm Or CInt(objSPList.BaseTemplate) = 130 Or CInt(objSPList.BaseTemplate) = 212 Or objSPList.BaseTemplate = SPListTemplateType.WebPageLibrary Then
                                            If Not IsDBNull(objRow.Item("size")) Then
                                                ' The byte size becomes megabytes as a Decimal
                                                ' rounded to three places; 3145728 bytes gives
                                                ' 3.000.
                                                Size = CDec(objRow.Item("size") / 1048576)
                                                If Size > 0 Then
                                                    Size = Decimal.Round(Size, 3)
                                                    Row.Item("Size (in MB)") = Size
                                                End If
                                            End If
                                        End If

                                        SiteId = 0
                                        UserDisplayName = ""
                                        ' The deleting user's ID is mapped to a login name. The
                                        ' display name is the text after the first backslash, so
                                        ' "DOMAIN\account" gives "account"; without a backslash,
                                        ' IndexOf returns -1 and the whole name is kept.
                                        SiteId = objRow.Item("deleteuserid")
                                        If userIDCollection.Contains(SiteId) Then
                                            CurrentUser = userIDCollection.Item(SiteId)

                                            If Not IsDBNull(CurrentUser) Then
                                                Row.Item("Deleted By - User Name") = CurrentUser
                                                UserDisplayName = CurrentUser.Substring((CurrentUser.IndexOf("\") + 1))
                                                Row.Item("Deleted By - Display Name") = UserDisplayName
                                            End If

                                        End If
                                        ItemAuthorId = 0
                                        ' The creator is stored only as a login name, found
                                        ' through the user ID table.
                                        ItemAuthorId = objRow.Item("AuthorId")
                                        If userIDCollection.Contains(ItemAuthorId) Then
                                            Row.Item("Created By - User Name") = userIDCollection.Item(ItemAuthorId)
                                        End If
                                        ' Times read from SQL have an unspecified DateTime kind,
                                        ' which ToLocalTime treats as UTC.
                                        localDate = CDate(objRow.Item("TimeCreated"))
                                        Row.Item("Created Date") = localDate.ToLocalTime
                                        ' Columns 7 and 8 are the unnamed subquery results from
                                        ' GetDeletedItemsTable: the latest event time and the most
                                        ' recent ModifiedBy for the document. The latter is looked
                                        ' up by display name.
                                        If Not IsDBNull(objRow.Item(7)) Then
                                            localDate = CDate(objRow.Item(7))
                                            Row.Item("Last Modified Date") = localDate.ToLocalTime
                                        End If
                                        If Not IsDBNull(objRow.Item(8)) Then
                                            If userLoginCollection.Contains(objRow.Item(8)) Then
                                                Row.Item("Last Modified By - User Name") = userLoginCollection.Item(objRow.Item(8))
                                            End If
                                        End If

                                        SiteId = 0
                                        CurrentUser = ""
                                        objRow = Nothing
                                    End If
                                    Rows = Nothing
                                End If
                            End If
                            ' The deletion date always comes from the change record, so rows
                            ' without recycle-bin data still carry web, title and date.
                            localDate = objSPChange.Time

                            Row.Item("Deleted Date") = localDate.ToLocalTime
                            _reportTable.Rows.Add(Row)
                            _reportAdapter.Update(_reportTable)

                            If Row IsNot Nothing Then
                                Row = Nothing
                            End If
                        End If
                    End If
                Next

                ' Paging works as in WriteChangeItems, with prevToken holding each batch's last
                ' token.
                If SPChanges.Count < 1000 Then
                    Exit While
                Else
                    prevToken = SPChanges.LastChangeToken
                    Query.ChangeTokenStart = prevToken
                    SPChanges = Nothing
                    If Me._reportScope = 3 Then
                        SPChanges = _currentList.GetChanges(Query)
                        Me._changesTotal = Me._changesTotal + SPChanges.Count
                    Else
                        SPChanges = objSPWeb.GetChanges(Query)
                        Me._changesTotal = Me._changesTotal + SPChanges.Count
                    End If
                End If
            End While

            userIDCollection.Clear()
            userIDCollection = Nothing

            userLoginCollection.Clear()
            userLoginCollection = Nothing

            dtDeleted = Nothing
        End If

        objSPLists = Nothing
        objSPWeb = Nothing
        Exit Sub

ErrHandler:

        ErrorLog.ActiveErrorLogWriter.WriteToLog("ListReportCategory", "GetSPDeletedItems()", Err.Number & vbTab & Err.Description & vbTab & objSPWeb.Url)
        Resume Next
    End Sub

    ''' <summary>
    ''' Reads recycle-bin entries for one web straight from every content database of the web
    ''' application and merges them into a single table. An empty result gives an empty table, never
    ''' Nothing.
    ''' </summary>
    Private Function GetDeletedItemsTable(ByVal objSPWeb As SPWeb) As DataTable
        Dim deletedby As String

        Dim adp As SqlDataAdapter
        Dim SiteCon As SqlConnection

        adp = Nothing

        SiteCon = Nothing

        deletedby = ""
        Dim Contentdb As SPContentDatabase

        Dim objSPWebApplication As Microsoft.SharePoint.Administration.SPWebApplication = Nothing
        GetDeletedItemsTable = New DataTable()
        Dim Sql As String = ""

        Dim dt As DataTable
        On Error GoTo ErrHandler
        objSPWebApplication = objSPWeb.Site.WebApplication
        ' The web ID is passed as the @WebId parameter value, not joined into the SQL text.
        Dim temp As Object = objSPWeb.ID
        ' Column order matters: WriteDeletedItems reads the two subquery columns by position 7 and
        ' 8, so new columns must not be placed before them.
        Sql = "select d.id,rb.title,d.DirName,rb.deleteuserid,d.size,d.TimeCreated,rb.AuthorId,(select max(eventtime) from eventcache where docid=d.id and eventtype=8194),(select top 1 ModifiedBy from eventcache where docid=d.id and eventtype=8194 order by eventtime desc) from Recyclebin rb inner join alldocs d on rb.docid=d.id and d.webid=@WebId"

        If objSPWebApplication.ContentDatabases.Count > 0 Then
            For Each Contentdb In objSPWebApplication.ContentDatabases
                deletedby = Contentdb.DatabaseConnectionString
                ' The connection is opened to test that the database can be reached; the adapter
                ' gets the connection string and manages its own connection for Fill.
                SiteCon = New SqlConnection(deletedby)
                SiteCon.Open()
                If Not CObj(SiteCon) Is Nothing And SiteCon.State = ConnectionState.Open Then
                    dt = New DataTable
                    adp = New SqlDataAdapter(Sql, deletedby)
                    adp.SelectCommand.Parameters.AddWithValue("@WebId", temp)
                    adp.Fill(dt)
                    ' Rows from each database are added to the result; Merge with preserveChanges
                    ' True keeps existing rows when the same key arrives again.
                    GetDeletedItemsTable.Merge(dt, True)
                    dt = Nothing
                    SiteCon.Close()
                    SiteCon = Nothing
                End If
                deletedby = ""
            Next
        End If
        Sql = ""
        adp = Nothing

        Exit Function
ErrHandler:

        ' After logging, Resume Next continues, so the function returns whatever rows were merged
        ' before the failure.
        ErrorLog.ActiveErrorLogWriter.WriteToLog("ListReportCategory", "GetTitleAndUrlOfDeletedItems()", Err.Number & vbTab & Err.Description, objSPWeb.Url)
        Resume Next
    End Function
#End Region

#End Region

#End Region

End Class
