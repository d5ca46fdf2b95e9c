' Turns SharePoint request query strings and list item URLs or IDs into report values: a
' page-action label, the root folder a query names, an item ID, and HTML-encoded item titles and
' URLs. URL-based lookups open a new SPSite and SPWeb from _currentWeb.Url, while ID-based lookups
' go through _currentList. Titles and URLs are cached in the shared UserNames, WebTitles and
' ListTitles collections, so a repeated key skips the SharePoint call; ListTitles holds both
' integer-ID keys and URL-string keys. Lookup failures are logged through ErrorLog and yield an
' empty or zero result, or "<Item deleted>" when the exception text matches a known message.
' TryResolveRootFolder calls GetFolderByPath, then GetItemId with an empty query to force the URL
' path.
Imports Microsoft.SharePoint
Imports Microsoft.SharePoint.Utilities

Imports Pelvera.Office.Application.Logging

Partial Public Class ListReportGenerator
    Inherits ReportBase

#Region "Processing Cache Variable"

    'Cached Variable

#End Region

#Region "Cache Object"

#End Region

    ''' <summary>
    ''' Picks a label for the page action from two inputs. The RSS/feed part is tested first, and
    ''' the page URL is only looked at when that part is non-empty and matches neither of its two
    ''' prefixes.
    ''' </summary>
    Public Function GetPageAction(ByVal queryString As String, ByVal queryRSSFeed As String) As String

        Dim queryDescritpion As String = ""

        ' An empty feed part always means "View item", whatever queryString holds.
        If (queryRSSFeed = "") Then
            queryDescritpion = "View item"
        Else
            ' The prefix tests run in order, so a feed part starting with "SortField=" wins even
            ' when queryString names EditForm.aspx. Example: ("x/EditForm.aspx", "Mode=1") gives
            ' "Upload item", and ("x/EditForm.aspx", "ID=3") gives "Edit properties".
            If (queryRSSFeed.StartsWith("SortField=")) Then
                queryDescritpion = "Sort item fields"
            ElseIf (queryRSSFeed.StartsWith("Mode=")) Then
                queryDescritpion = "Upload item"
            ElseIf (queryString.Contains("EditForm.aspx")) Then
                queryDescritpion = "Edit properties"
            ElseIf (queryString.Contains("DispForm.aspx")) Then
                queryDescritpion = "View properties"
            ElseIf (queryString.Contains("AllItems.aspx")) Then
                queryDescritpion = "View items"
            ElseIf (queryString.Contains("NewForm.aspx")) Then
                queryDescritpion = "New item"
            Else
                ' Any other page URL falls back to the same label as AllItems.aspx.
                queryDescritpion = "View items"
            End If
        End If

        Return queryDescritpion

    End Function

    ''' <summary>
    ''' Function to resolve the root folder named in a query string
    ''' </summary>
    Public Function TryResolveRootFolder(ByVal queryString As String, ByRef listItemUrl As String, ByRef listTitle As String, ByRef itemFolder As Integer) As Boolean

        ' The ByRef outputs are written only when a folder is found. On failure they keep the
        ' caller's values and the function returns False.
        Dim queryArr() As String
        Dim querySpt As String

        Dim folderPath As String = ""
        Dim folderFrom As Integer

        ' Stays False unless a folder resolves, and also when an exception is caught and logged.
        TryResolveRootFolder = False

        querySpt = ""

        Dim folder As SPFolder = Nothing

        Try
            ' 11 is the length of "RootFolder=". When the parameter comes first, the value runs to
            ' the first "&" or to the end. Example: "RootFolder=Shared/Docs&View=1" gives
            ' "Shared/Docs".
            If (queryString.StartsWith("RootFolder=")) Then

                If (queryString.Contains("&")) Then

                    folderPath = queryString.Substring(0, queryString.IndexOf("&"))
                    folderPath = folderPath.Substring(11)

                Else

                    folderPath = queryString.Substring(11)

                End If

            Else

                ' Otherwise the first "&"-separated pair that starts with "RootFolder=" is used.
                ' If none matches, folderPath stays empty and nothing is resolved.
                queryArr = queryString.Split("&"c)
                For folderFrom = 0 To queryArr.Length - 1
                    querySpt = queryArr(folderFrom)
                    If (querySpt.StartsWith("RootFolder=")) Then
                        folderPath = querySpt.Substring(11)
                        Exit For
                    End If
                Next

            End If

            If Not (String.IsNullOrEmpty(folderPath)) Then

                folder = GetFolderByPath(folderPath)
                If (folder IsNot Nothing) Then
                    listTitle = folder.Name
                    listItemUrl = folder.Url
                    ' Two forms of the URL are built. For the ID lookup, "2f"/"2F" becomes "/".
                    ' For the returned listItemUrl, those characters are removed. GetItemId gets
                    ' an empty query, so it resolves the ID from this URL.
                    listItemUrl = listItemUrl.Replace("2f", "/")
                    listItemUrl = listItemUrl.Replace("2F", "/")
                    itemFolder = GetItemId("", Trim(listItemUrl))
                    ' Reloaded from folder.Url because the previous replacements changed
                    ' listItemUrl.
                    listItemUrl = folder.Url
                    listItemUrl = listItemUrl.Replace("2f", "")
                    listItemUrl = listItemUrl.Replace("2F", "")
                    TryResolveRootFolder = True
                End If

            End If

        Catch ex As Exception

            ' The logged method name differs from this function's name. Anyone searching the log
            ' should use the text given here.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ListReportCategory", "GetListItemFields()", "uriQuery=" & queryString, "folderURL=" & folderPath, ex.Message)

        Finally

            If (folder IsNot Nothing) Then
                folder = Nothing
            End If

        End Try

    End Function

    ''' <summary>
    ''' Function to return Web Folder Instance
    ''' </summary>
    Public Function GetFolderByPath(ByVal folderRelativePath As String) As SPFolder

        ' Returns Nothing for an empty path or on a caught exception. Otherwise it returns what
        ' SPWeb.GetFolder gives, which may be a folder that does not exist. Callers check only for
        ' Nothing.
        Dim folderId As String = ""

        Dim spSite As SPSite = Nothing
        Dim subWeb As SPWeb = Nothing
        GetFolderByPath = Nothing

        Dim listItem As SPListItem = Nothing

        Try
            If (folderRelativePath <> "") Then

                ' Opens the site from the URL of the current web rather than using _currentWeb
                ' directly.
                spSite = New SPSite(_currentWeb.Url)
                If (spSite IsNot Nothing) Then

                    subWeb = spSite.OpenWeb()
                    If (subWeb IsNot Nothing) Then

                        GetFolderByPath = subWeb.GetFolder(folderRelativePath)

                    End If

                End If

            End If

        Catch ex As Exception

            ErrorLog.ActiveErrorLogWriter.WriteToLog("ListReportCategory", "GetListFolderItemInstanceUsingURL()", ex.Message)

        Finally
            spSite = Nothing
            subWeb = Nothing
        End Try

    End Function

    ''' <summary>
    ''' Function to return List Item Unique ID Using URL
    ''' </summary>
    Public Function GetItemId(ByVal listQuery As String, ByVal listItemRelUrl As String) As Integer

        ' Resolves an item ID in one of two ways. A non-empty listQuery is parsed as text. An
        ' empty one makes the method look up listItemRelUrl in the current web. The result is 0
        ' when nothing matches or a conversion fails.
        Dim listArr() As String
        Dim listSpt As String = ""

        Dim lisItemId As Integer
        Dim listItemAns As String

        listItemAns = ""
        lisItemId = 0

        Dim spSite As SPSite = Nothing
        Dim subWeb As SPWeb = Nothing
        Dim listItem As SPListItem = Nothing

        Try
            If Not (String.IsNullOrEmpty(listQuery)) Then

                ' Assumes a three-character "ID=" prefix. Example: "ID=42&Source=x" becomes
                ' "42&Source=x" after Substring(3), and the text before "&" gives 42. A Return
                ' inside the Try still runs the Finally block.
                If (listQuery.StartsWith("ID")) Then

                    listItemAns = listQuery.Substring(3)
                    If (listItemAns.Contains("&")) Then
                        lisItemId = CInt(listItemAns.Substring(0, listItemAns.IndexOf("&")))
                        Return lisItemId
                    End If
                    lisItemId = CInt(listItemAns)
                    Return lisItemId

                Else

                    ' The test also passes any query that lacks "FolderCTID=", so most queries
                    ' reach the scan. Only pairs beginning "p_ID" or "ID=" are read.
                    If ((listQuery.Contains("p_ID") = True) Or _
                    (listQuery.Contains("ID=") = True) Or (listQuery.Contains("FolderCTID=") = False)) Then

                        listArr = listQuery.Split("&"c)

                        For d As Integer = 0 To listArr.Length - 1

                            listSpt = listArr(d)
                            ' The scan stops at the first matching pair. 5 skips "p_ID=" and 3
                            ' skips "ID=". Example: "View=1&p_ID=7" gives 7. Text that is not
                            ' numeric makes CInt throw, and the exception is logged with a result
                            ' of 0.
                            If (listSpt.StartsWith("p_ID")) Then

                                If Not (listSpt.Contains("p_ID")) Then Exit For
                                lisItemId = CInt(listSpt.Substring(5))
                                Exit For

                            ElseIf (listSpt.StartsWith("ID=")) Then

                                If Not (listSpt.Contains("ID=")) Then Exit For
                                lisItemId = CInt(listSpt.Substring(3))
                                Exit For

                            End If

                        Next

                    End If
                End If


            Else

                ' URL path: anything from the first "&" onward is dropped before GetListItem. A
                ' missing item leaves the ID at 0.
                If (listItemRelUrl <> "") Then

                    spSite = New SPSite(_currentWeb.Url)
                    If (spSite IsNot Nothing) Then

                        subWeb = spSite.OpenWeb()
                        If (subWeb IsNot Nothing) Then

                            If (listItemRelUrl.Contains("&")) Then
                                listItemRelUrl = listItemRelUrl.Substring(0, listItemRelUrl.IndexOf("&"))
                            End If

                            listItem = subWeb.GetListItem(listItemRelUrl)
                            If (listItem IsNot Nothing) Then
                                lisItemId = listItem.ID
                            End If

                        End If

                    End If

                End If

            End If


        Catch ex As Exception

            ErrorLog.ActiveErrorLogWriter.WriteToLog("ListReportCategory", "GetListItemUniqueID()", "URL=" & listItemRelUrl, ex.Message)

        Finally
            ' Disposes the web before the site that opened it. This runs after both Return paths
            ' too.
            listItem = Nothing
            If (subWeb IsNot Nothing) Then subWeb.Dispose()
            If (spSite IsNot Nothing) Then spSite.Dispose()
            subWeb = Nothing
            spSite = Nothing
        End Try

        Return lisItemId

    End Function

    ''' <summary>
    ''' Function to return List Item title Using URL
    ''' </summary>
    Public Function GetItemTitleByUrl(ByVal listItemRelUrl As String) As String

        ' Cached by relative URL in UserNames. An empty URL returns "" without touching
        ' SharePoint.
        Dim listItemtitle As String = ""

        Dim spSite As SPSite = Nothing
        Dim subWeb As SPWeb = Nothing
        Dim listItem As SPListItem = Nothing

        Try
            If (listItemRelUrl <> "") Then

                If UserNames.ContainsKey(listItemRelUrl) Then

                    listItemtitle = CStr(UserNames.Item(listItemRelUrl))

                Else

                    spSite = New SPSite(_currentWeb.Url)
                    If (spSite IsNot Nothing) Then

                        subWeb = spSite.OpenWeb()
                        If (subWeb IsNot Nothing) Then

                            listItem = subWeb.GetListItem(listItemRelUrl)
                            If (listItem IsNot Nothing) Then

                                ' Document libraries always show the item Name. Other lists show
                                ' Title for files and Name for folders, and any other object type
                                ' leaves the title empty. The value is HTML-encoded before it is
                                ' cached.
                                If (IsLibrary2(listItem.ParentList)) Then
                                    listItemtitle = SPEncode.HtmlEncode(listItem.Name)
                                Else
                                    If (listItem.FileSystemObjectType = SPFileSystemObjectType.File) Then
                                        listItemtitle = SPEncode.HtmlEncode(listItem.Title)
                                    ElseIf (listItem.FileSystemObjectType = SPFileSystemObjectType.Folder) Then
                                        listItemtitle = SPEncode.HtmlEncode(listItem.Name)
                                    End If
                                End If

                            End If

                            ' The entry is cached even when the item is not found or the title is
                            ' empty, so later calls with this URL return "" without retrying.
                            UserNames.Add(listItemRelUrl, listItemtitle)

                            listItem = Nothing

                        End If

                        ' Each object is set to Nothing right after disposal, so the Finally block
                        ' does not dispose it a second time.
                        If (subWeb IsNot Nothing) Then subWeb.Dispose()
                        subWeb = Nothing

                    End If

                    If (spSite IsNot Nothing) Then spSite.Dispose()
                    spSite = Nothing

                End If
            End If

        Catch ex As Exception

            ' A deleted item is recognised only by this exact exception text. The "<Item deleted>"
            ' result is not cached, so the next call tries SharePoint again.
            If (ex.Message = "The system cannot find the file specified. (Exception from HRESULT: 0x80070002)") Then
                listItemtitle = "<Item deleted>"
            End If

            ErrorLog.ActiveErrorLogWriter.WriteToLog("ListReportCategory", "GetListItemTitleUsingURL()", ex.Message)

        Finally
            If (subWeb IsNot Nothing) Then subWeb.Dispose()
            If (spSite IsNot Nothing) Then spSite.Dispose()
            spSite = Nothing
            subWeb = Nothing
            listItem = Nothing
        End Try

        Return listItemtitle

    End Function

    ''' <summary>
    ''' Function to return List Item Title using Unique ID
    ''' </summary>
    Public Function GetItemTitleById(ByVal listUrl As String, ByVal listItemId As Integer) As String

        ' Cached by item ID in WebTitles. The item comes from _currentList, and listUrl is used
        ' only in the outer error log.
        Dim listItemTitle As String = ""
        Dim spWeb As SPWeb = Nothing
        Dim itemSite As SPSite = Nothing

        Dim listItem As SPListItem = Nothing

        Try
            If WebTitles.ContainsKey(listItemId) Then

                listItemTitle = CStr(WebTitles.Item(listItemId))

            Else

                listItem = Nothing

                Try

                    ' Get list item with respect to list instance 

                    listItem = _currentList.GetItemById(listItemId)

                    Dim itemExists As Boolean = False

                    Try

                        ' First treats the item's URL as a folder path. If an existing folder is
                        ' there, its unencoded Name becomes the title. Errors here are logged and
                        ' handled inside, so the item-based fallback below still runs.
                        Dim relativeLink As String = listItem.Url

                        itemSite = New SPSite(_currentWeb.Url)
                        spWeb = itemSite.OpenWeb()

                        Dim itemFolder As SPFolder = spWeb.GetFolder(relativeLink)

                        If itemFolder IsNot Nothing Then
                            If itemFolder.Exists Then
                                listItemTitle = spWeb.GetFolder(relativeLink).Name
                                itemExists = True
                            End If
                        End If

                    Catch ex As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("ListReportCategory", "GetListItemTitleUsingUniqueID() - Getting list item Folder using ID", ex.Message, listItemId)
                    Finally
                        If (spWeb IsNot Nothing) Then spWeb.Dispose()
                        If (itemSite IsNot Nothing) Then itemSite.Dispose()
                        spWeb = Nothing
                        itemSite = Nothing
                    End Try

                    If listItem IsNot Nothing Then

                        ' Takes the same library/file/folder choice as GetItemTitleByUrl, but only
                        ' when no existing folder was found.
                        If itemExists = False Then

                            If (IsLibrary2(listItem.ParentList)) Then
                                listItemTitle = SPEncode.HtmlEncode(listItem.Name)
                            Else
                                If (listItem.FileSystemObjectType = SPFileSystemObjectType.File) Then
                                    listItemTitle = SPEncode.HtmlEncode(listItem.Title)
                                ElseIf (listItem.FileSystemObjectType = SPFileSystemObjectType.Folder) Then
                                    listItemTitle = SPEncode.HtmlEncode(listItem.Name)
                                End If
                            End If

                            ' Only titles from the fallback path are cached. A title taken from an
                            ' existing folder is fetched again on each call.
                            WebTitles.Add(listItemId, listItemTitle)

                        End If
                    End If

                Catch ex As Exception
                    ' GetItemById reports a missing ID with this exception text. The result
                    ' becomes "<Item deleted>" and is not cached.
                    If (ex.Message = "Value does not fall within the expected range.") Then
                        listItemTitle = "<Item deleted>"
                    End If
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("ListReportCategory", "GetListItemTitleUsingUniqueID() - Getting list item using ID", ex.Message, listItemId)

                End Try

            End If

            listItemId = 0

            listItem = Nothing

        Catch ex As Exception

            ErrorLog.ActiveErrorLogWriter.WriteToLog("ListReportCategory", "GetListItemTitleUsingUniqueID()", ex.Message, listUrl)

        End Try

        Return listItemTitle

    End Function

    ''' <summary>
    ''' Function to return List Item URL using Unique ID
    ''' </summary>
    Public Function GetItemUrlById(ByVal listUrl As String, ByVal listItemId As Integer) As String

        ' Caches the HTML-encoded item URL in ListTitles under the integer ID. ListTitles shares
        ' its store with the URL-keyed entries of GetItemUrlByUrl.
        Dim listItemURL As String = ""

        Dim listItem As SPListItem = Nothing

        Try
            If ListTitles.ContainsKey(listItemId) Then

                listItemURL = CStr(ListTitles.Item(listItemId))

            Else

                listItem = Nothing
                Try

                    ' Get list item with respect to list instance 
                    listItem = _currentList.GetItemById(listItemId)

                    If (listItem IsNot Nothing) Then

                        ' The HTML-encoded URL is both cached and returned, so a cache hit gives
                        ' the encoded form as well.
                        listItemURL = SPEncode.HtmlEncode(listItem.Url)

                        ListTitles.Add(listItemId, listItemURL)

                    End If

                Catch ex As Exception
                    ' As with titles, the deleted marker is returned without being cached.
                    If (ex.Message = "Value does not fall within the expected range.") Then
                        listItemURL = "<Item deleted>"
                    End If
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("ListReportCategory", "GetListItemURLUsingUniqueID() - Getting list item URL using ID", ex.Message, listItemId)
                End Try

            End If

            listItemId = 0

            listItem = Nothing

        Catch ex As Exception

            ErrorLog.ActiveErrorLogWriter.WriteToLog("ListReportCategory", "GetListItemURLUsingUniqueID()", ex.Message, listUrl)

        End Try

        Return listItemURL

    End Function

    ''' <summary>
    ''' Function to return List Item URL using List Item relative URL
    ''' </summary>
    Public Function GetItemUrlByUrl(ByVal listItemRelUrl As String) As String

        ' Returns the HTML-encoded URL of the item at a relative URL, cached in ListTitles under
        ' that URL string.
        Dim listItemURL As String = ""

        Dim spSite As SPSite = Nothing
        Dim subWeb As SPWeb = Nothing
        Dim listItem As SPListItem = Nothing

        Try
            If (listItemRelUrl <> "") Then

                If ListTitles.ContainsKey(listItemRelUrl) Then
                    listItemURL = CStr(ListTitles.Item(listItemRelUrl))
                Else
                    spSite = New SPSite(_currentWeb.Url)
                    If (spSite IsNot Nothing) Then

                        subWeb = spSite.OpenWeb()
                        If (subWeb IsNot Nothing) Then

                            listItem = subWeb.GetListItem(listItemRelUrl)

                            If (listItem IsNot Nothing) Then
                                listItemURL = SPEncode.HtmlEncode(listItem.Url)
                            End If

                            ' The entry is added even when no item was found, which caches an
                            ' empty URL for that key.
                            ListTitles.Add(listItemRelUrl, listItemURL)

                        End If

                    End If

                End If

            End If

        Catch ex As Exception
            ' "<Item deleted>" is returned only for this exact exception text. Any other failure
            ' returns an empty string after logging.
            If (ex.Message = "The system cannot find the file specified. (Exception from HRESULT: 0x80070002)") Then
                listItemURL = "<Item deleted>"
            End If

            ErrorLog.ActiveErrorLogWriter.WriteToLog("ListReportCategory", "GetListItemURLUsingURL()", ex.Message)
        Finally
            If (subWeb IsNot Nothing) Then subWeb.Dispose()
            If (spSite IsNot Nothing) Then spSite.Dispose()
            spSite = Nothing
            subWeb = Nothing
            listItem = Nothing
        End Try

        Return listItemURL

    End Function

End Class
