' Lets the user browse the local SharePoint farm in a tree and pick a web application, site
' collection, site, library or folder, depending on the depth given to the constructor. The tree
' fills lazily. Each node carries a Tag of the form "url|kind|level", and a node that may have
' children gets a blue "Searching..." placeholder so it can be expanded. Expanding a node, the
' refresh timer or switching between title and name display calls StartProcess on the status
' updater, whose ProcessStart handler reads the Tag and calls the matching Load method. Each Load
' method queues new nodes through BeginInvoke and AddNodeToTree, reports progress and polls for
' cancel; OK is enabled only when the selected Tag's level matches the depth, and it copies the
' Tag's url into SelectedUrl.
Imports Microsoft.SharePoint
Imports Microsoft.SharePoint.Administration
Imports Pelvera.Office.Application.UI
Imports Pelvera.Office.Application.Logging

Public Class ConnectForm

    ''' <summary>
    ''' Signature of AddNodeToTree, so the loaders can hand it to TargetTree.BeginInvoke with an
    ''' argument array of parent node, new node and "Root" or an empty string.
    ''' </summary>
    Public Delegate Sub AddNodeCallback(ByVal selectedNode As TreeNode, ByVal newNode As TreeNode, ByVal topNode As String)
    ''' <summary>
    ''' Depth of item the dialog asks for: 1 web application, 2 site collection, 3 site, 4 and 5
    ''' library or folder. A loader adds an expandable placeholder only while this depth is greater
    ''' than the level it loads, so the tree stops at the requested depth.
    ''' </summary>
    Private subNodeCol As Integer
    ''' <summary>
    ''' Scratch array holding a node Tag split on "|"; it is set back to Nothing after each use.
    ''' </summary>
    Private nodeCol() As String
    ''' <summary>
    ''' Result of the dialog: the first Tag field of the node selected when OK was clicked.
    ''' </summary>
    Public SelectedUrl As String
    Private IsCancelRequested As Boolean = False
    ''' <summary>
    ''' Running count for the progress percentage. Each loader resets it, including LoadLists2 when
    ''' LoadSubSites2 calls it.
    ''' </summary>
    Private totalCountTobeProcessed As Double = 0
    ''' <summary>
    ''' Declared WithEvents so ProcessStart and ProcessCancel are handled below; the loaders report
    ''' progress through it and poll its IsCancelRequested.
    ''' </summary>
    Private WithEvents statusUpdater As ProcessStatusUpdater = New ProcessStatusUpdater(False)

    ''' <summary>
    ''' subNode becomes subNodeCol and fixes both how deep the tree can be expanded and which nodes
    ''' can be chosen.
    ''' </summary>
    Public Sub New(ByVal subNode As Integer)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.
        subNodeCol = subNode
    End Sub

    ''' <summary>
    ''' This Method will load the SharePoint Web Applications in to the tree node
    ''' </summary>
    Public Sub LoadWebApplications2(ByVal selectedNode As TreeNode)
        ' On any error the handler logs it, and Resume Next carries on with the statement after
        ' the one that failed, so one bad web application does not stop the rest.
        On Error GoTo err_Renamed

        IsCancelRequested = False
        Me.Cursor = Cursors.WaitCursor
        Me.statusUpdater.OnProcessStatusUpdate("Connecting to SharePoint...", 0)
        Dim getWebApplications As AddNodeCallback = AddressOf AddNodeToTree
        totalCountTobeProcessed = 0
        selectedNode.Nodes.Clear()
        Dim nodSite As TreeNode
        Dim objWebApp As SPWebApplication
        ' The content service lists the farm's web applications; Central Administration is added
        ' separately after the loop.
        Dim objWebAppCol As SPWebApplicationCollection = Microsoft.SharePoint.Administration.SPWebService.ContentService.WebApplications
        Dim afterUpdataTotalNodeCount As Integer = objWebAppCol.Count
        If Not objWebAppCol Is Nothing Then
            For Each objWebApp In objWebAppCol
                ' Cancel is polled once per web application; nodes already queued stay in the
                ' tree.
                If Me.statusUpdater.IsCancelRequested = True Then
                    Me.statusUpdater.CancelProcess()
                    Exit Sub
                End If
                totalCountTobeProcessed += 1
                If Not objWebApp Is Nothing Then
                    nodSite = New TreeNode(objWebApp.Name())
                    ' Web application nodes are expandable only when the caller wants a site
                    ' collection or something deeper.
                    If (subNodeCol > 1) Then
                        nodSite.Nodes.Add("", "Searching...", 27, 27).ForeColor = Color.Blue
                    End If
                    nodSite.ImageIndex = 5
                    nodSite.SelectedImageIndex = 5
                    ' The Tag holds the default-zone URL, "Site" as the kind to load when this
                    ' node expands, and "VirtualServer" as the level that TargetTree_AfterSelect
                    ' accepts at depth 1.
                    nodSite.Tag = objWebApp.GetResponseUri(Microsoft.SharePoint.Administration.SPUrlZone.Default).ToString() & "|" & "Site" & "|" & "VirtualServer"
                    ' BeginInvoke queues AddNodeToTree on the thread that owns TargetTree and
                    ' returns without waiting, so the node appears once that thread works through
                    ' its queue.
                    Me.TargetTree.BeginInvoke(getWebApplications, New Object() {selectedNode, nodSite, ""})
                    ' Percentage is items done over all web applications; for example the third of
                    ' four gives 75.
                    Me.statusUpdater.OnProcessStatusUpdate(objWebApp.Name.ToString(), totalCountTobeProcessed / afterUpdataTotalNodeCount * 100)
                End If
            Next
        End If

        objWebApp = Nothing
        ' Central Administration is counted as one more item, so with four web applications the
        ' last update is 5 / 5 * 100 = 100.
        totalCountTobeProcessed += 1
        afterUpdataTotalNodeCount += 1
        Me.statusUpdater.OnProcessStatusUpdate("Central Administration", totalCountTobeProcessed / afterUpdataTotalNodeCount * 100)
        objWebApp = Microsoft.SharePoint.Administration.SPAdministrationWebApplication.Local
        ' The node text passes the URL through AuditHelpers.SessionState.ReplaceString, while the
        ' Tag keeps the URL as returned.
        nodSite = New TreeNode(AuditHelpers.SessionState.ReplaceString(objWebApp.GetResponseUri(Microsoft.SharePoint.Administration.SPUrlZone.Default).ToString()))
        If (subNodeCol > 1) Then
            nodSite.Nodes.Add("", "Searching...", 27, 27).ForeColor = Color.Blue
        End If
        nodSite.ImageIndex = 5
        nodSite.SelectedImageIndex = 5
        nodSite.Tag = objWebApp.GetResponseUri(Microsoft.SharePoint.Administration.SPUrlZone.Default).ToString() & "|" & "Site" & "|" & "VirtualServer"
        Me.TargetTree.BeginInvoke(getWebApplications, New Object() {selectedNode, nodSite, ""})
        Me.Cursor = Cursors.Default
        objWebApp = Nothing
        objWebAppCol = Nothing

        TargetTree.Refresh()
        ' statusUpdater_ProcessStart ignores a Tag whose url field is "Root", so expanding the
        ' machine node here loads nothing more.
        TargetTree.Nodes.Item(0).Expand()
        Exit Sub
err_Renamed:
        ' Every loader logs under the same module name, with a tab between error number and
        ' description.
        ErrorLog.ActiveErrorLogWriter.WriteToLog("ConnectforPublish ", "LoadWebApplications()", Err.Number & Chr(9) & Err.Description)
        Resume Next

    End Sub

    ''' <summary>
    ''' This Method will load the Top Level Sites of SharePoint Site Collection.
    ''' </summary>
    Public Sub LoadTopLevelSites2(ByVal url As String, ByVal selectedNode As TreeNode)
        On Error GoTo err_Renamed

        Me.Cursor = Cursors.WaitCursor
        IsCancelRequested = False
        Me.statusUpdater.OnProcessStatusUpdate("Connecting to SharePoint...", 0)

        Dim newNode As TreeNode
        Dim spSiteCol As SPSiteCollection = Nothing
        Dim objSPSiteCol As SPSite = Nothing
        Dim graphSiteWeb As SPWeb = Nothing
        Dim titile As String = ""
        Dim getSubSites As AddNodeCallback = AddressOf AddNodeToTree

        totalCountTobeProcessed = 0
        ' Lookup resolves the web application from the URL stored in the expanded node's Tag.
        Dim objWebApp As SPWebApplication = Microsoft.SharePoint.Administration.SPWebApplication.Lookup(New Uri(url))
        If Not objWebApp Is Nothing Then
            spSiteCol = objWebApp.Sites
            If Not spSiteCol Is Nothing Then
                selectedNode.Nodes.Clear()
                ' BeginUpdate holds back repainting while site collections are added; both the
                ' normal and the cancel paths call EndUpdate.
                TargetTree.BeginUpdate()
                For Each objSPSiteCol In spSiteCol
                    If Me.statusUpdater.IsCancelRequested = True Then
                        Me.statusUpdater.CancelProcess()
                        ' Each SPSite taken from the collection is disposed here on cancel, or at
                        ' the end of its pass.
                        If objSPSiteCol IsNot Nothing Then objSPSiteCol.Dispose()
                        TargetTree.EndUpdate()
                        Me.Cursor = Cursors.Default
                        Exit Sub
                    End If
                    If Not objSPSiteCol Is Nothing Then
                        titile = ""
                        ' The site collection's root web supplies the title and is disposed at the
                        ' end of the pass.
                        graphSiteWeb = objSPSiteCol.OpenWeb()
                        If Not graphSiteWeb Is Nothing Then
                            titile = graphSiteWeb.Title
                        End If

                        totalCountTobeProcessed += 1

                        If NameRadio.Checked = True Then
                            ' LastIndexOf is zero-based and Mid one-based, so adding 2 starts just
                            ' after the last slash: for "x/y/team" the index is 3 and Mid from 5
                            ' gives "team".
                            newNode = New TreeNode(Mid(objSPSiteCol.Url, objSPSiteCol.Url.LastIndexOf("/") + 2))
                            ' Dropping the last character of the web application URL, such as a
                            ' trailing slash, lets the site collection at the same address match
                            ' and be shown in bold.
                            If Trim(Mid(url, 1, url.Length - 1)) = Trim(objSPSiteCol.Url) Then
                                newNode.NodeFont = New Font(TargetTree.Font, FontStyle.Bold)
                            End If
                        Else
                            newNode = New TreeNode(titile)
                            If Trim(Mid(url, 1, url.Length - 1)) = Trim(objSPSiteCol.Url) Then
                                newNode.NodeFont = New Font(TargetTree.Font, FontStyle.Bold)
                            End If
                        End If
                        newNode.ImageIndex = 4
                        newNode.SelectedImageIndex = 4
                        newNode.ToolTipText = "URL: " & objSPSiteCol.Url & vbCrLf & "Title: " & titile & vbCrLf & "Name: " & Mid(objSPSiteCol.Url, objSPSiteCol.Url.LastIndexOf("/") + 2)
                        ' Kind "SubSite" makes expansion call LoadSubSites2; level "Site" is what
                        ' depths 2 and 3 accept.
                        newNode.Tag = objSPSiteCol.Url & "|" & "SubSite" & "|" & "Site"
                        ' Site collection nodes are expandable only when the caller wants a site
                        ' or something deeper.
                        If (subNodeCol > 2) Then
                            newNode.Nodes.Add("", "Searching...", 27, 27).ForeColor = Color.Blue
                        End If
                        TargetTree.BeginInvoke(getSubSites, New Object() {selectedNode, newNode, ""})
                        ' Progress divides by the number of all site collections in the web
                        ' application.
                        Me.statusUpdater.OnProcessStatusUpdate(objSPSiteCol.Url, totalCountTobeProcessed / spSiteCol.Count * 100)
                        TargetTree.Refresh()
                        If graphSiteWeb IsNot Nothing Then
                            graphSiteWeb.Dispose()
                            graphSiteWeb = Nothing
                        End If
                    End If
                    If objSPSiteCol IsNot Nothing Then
                        objSPSiteCol.Dispose()
                        objSPSiteCol = Nothing
                    End If
                Next
            End If
            TargetTree.EndUpdate()
        End If
        objWebApp = Nothing
        TargetTree.Refresh()
        Me.Cursor = Cursors.Default
        Exit Sub
err_Renamed:
        ErrorLog.ActiveErrorLogWriter.WriteToLog("ConnectforPublish", "LoadTopLevelSites()", Err.Number & Chr(9) & Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' This Method will load the Sub Sites of SharePoint Web
    ''' </summary>
    Public Sub LoadSubSites2(ByVal url As String, ByVal selectedNode As TreeNode)
        On Error GoTo err_Renamed

        Me.Cursor = Cursors.WaitCursor
        IsCancelRequested = False
        Me.statusUpdater.OnProcessStatusUpdate("Connecting to SharePoint...", 0)

        Dim getSubSites As AddNodeCallback = AddressOf AddNodeToTree
        totalCountTobeProcessed = 0
        Dim newNode As TreeNode
        Dim webObj As SPWeb
        Dim rootWeb As SPWeb
        Dim siteObj As SPSite
        Dim graphSubWebSer As SPWebCollection
        ' OpenWeb on the new SPSite opens the web at the URL from the Tag, whether a site
        ' collection root or a subsite.
        siteObj = New SPSite(url)
        webObj = siteObj.OpenWeb()
        ' rootWeb keeps the opened web because webObj is reused as the loop variable below; it is
        ' closed and disposed after the loop.
        rootWeb = webObj
        If Not webObj Is Nothing Then
            graphSubWebSer = webObj.Webs
            If Not graphSubWebSer Is Nothing Then
                selectedNode.Nodes.Clear()
                ' Only direct subsites are listed; each one is disposed at the end of its pass.
                For Each webObj In graphSubWebSer
                    If Me.statusUpdater.IsCancelRequested = True Then
                        Me.statusUpdater.CancelProcess()
                        webObj.Dispose()
                        rootWeb.Dispose()
                        siteObj.Dispose()
                        Exit Sub
                    End If
                    totalCountTobeProcessed += 1
                    If NameRadio.Checked = True Then
                        newNode = New TreeNode(webObj.Name)
                    Else
                        newNode = New TreeNode(webObj.Title)
                    End If

                    newNode.ImageIndex = 4
                    newNode.SelectedImageIndex = 4
                    ' Subsites use the same Tag layout as site collections, so they also expand
                    ' through LoadSubSites2 and are selectable wherever level "Site" is accepted.
                    newNode.Tag = webObj.Url & "|" & "SubSite" & "|" & "Site"
                    newNode.ToolTipText = "URL: " & webObj.Url & vbCrLf & "Title: " & webObj.Title & vbCrLf & "Name: " & Mid(webObj.Url, webObj.Url.LastIndexOf("/") + 2)
                    ' Subsites can be expanded only when libraries or folders are wanted.
                    If (subNodeCol > 3) Then
                        newNode.Nodes.Add("", "Searching...", 27, 27).ForeColor = Color.Blue
                    End If
                    TargetTree.BeginInvoke(getSubSites, New Object() {selectedNode, newNode, ""})
                    Me.statusUpdater.OnProcessStatusUpdate(webObj.Url, totalCountTobeProcessed / graphSubWebSer.Count * 100)
                    TargetTree.Refresh()
                    webObj.Dispose()
                Next
            End If

        End If
        ' From depth 3 on, the web's libraries are appended under the same node after its
        ' subsites, since LoadLists2 does not clear the node first.
        If subNodeCol > 2 Then
            LoadLists2(url, selectedNode)
        End If
        webObj = rootWeb
        If webObj IsNot Nothing Then
            webObj.Close()
            webObj.Dispose()
            webObj = Nothing
        End If
        siteObj.Dispose()
        TargetTree.Refresh()
        Me.Cursor = Cursors.Default
        Exit Sub
' This handler has no Resume, so after an error it disposes the web and site and leaves the
' method.
err_Renamed:
        ErrorLog.ActiveErrorLogWriter.WriteToLog("ConnectforPublish", "LoadSubSites()", Err.Number & Chr(9) & Err.Description)
        If Not rootWeb Is Nothing Then rootWeb.Dispose()
        If Not siteObj Is Nothing Then siteObj.Dispose()
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' This Method will load the document libraries of SharePoint Web in to the Treenode
    ''' </summary>
    Public Sub LoadLists2(ByVal url As String, ByVal selectedNode As TreeNode)
        On Error GoTo err_Renamed

        Me.Cursor = Cursors.WaitCursor
        IsCancelRequested = False
        Dim objListVal As SPList
        Dim objListCol As SPListCollection
        Dim objSubWebSer As SPWeb = Nothing
        Dim objSite As SPSite = Nothing
        Dim newNodel As TreeNode
        Dim getWebLists As AddNodeCallback = AddressOf AddNodeToTree

        ' A separate SPSite and web are opened for the same URL; both are disposed on the normal,
        ' cancel and error paths.
        objSite = New SPSite(url)
        objSubWebSer = objSite.OpenWeb

        objListCol = objSubWebSer.Lists

        totalCountTobeProcessed = 0
        For Each objListVal In objListCol
            If Me.statusUpdater.IsCancelRequested = True Then
                Me.statusUpdater.CancelProcess()
                objSubWebSer.Dispose()
                objSite.Dispose()
                Exit Sub
            End If
            ' And binds tighter than Or, so this reads as templates 100 to 109, or 119. The inner
            ' test then drops all but 101, so only template 101 goes on: 100 and 119 are skipped
            ' by the inner test, 150 by the outer one.
            If objListVal.BaseTemplate >= 100 And objListVal.BaseTemplate <= 109 Or objListVal.BaseTemplate = 119 Then
                If objListVal.BaseTemplate <> 101 Then
                    Continue For
                End If
            Else
                Continue For
            End If
            ' Only kept lists are counted, but the percentage divides by all lists, so 2 libraries
            ' among 20 lists end at 10.
            totalCountTobeProcessed += 1

            newNodel = New TreeNode(objListVal.Title)

            Select Case objListVal.BaseTemplate
                Case 101
                    newNodel.ImageIndex = 6
                    newNodel.SelectedImageIndex = 6
                    ' The Tag is the library's root folder URL, kind "List" so expansion loads its
                    ' folders, and level "SubFolder" so depths 4 and 5 accept it.
                    newNodel.Tag = objListVal.ParentWeb.Url & "/" & objListVal.RootFolder.Url & "|" & "List" & "|" & "SubFolder"
            End Select
            ' Libraries can be expanded only at depth 5.
            If subNodeCol > 4 Then
                newNodel.Nodes.Add("", "Searching...", 27, 27).ForeColor = Color.Blue
            End If
            TargetTree.BeginInvoke(getWebLists, New Object() {selectedNode, newNodel, ""})
            Me.statusUpdater.OnProcessStatusUpdate(newNodel.Text, (totalCountTobeProcessed / objListCol.Count) * 100)
            TargetTree.Refresh()

        Next

        If Not objSubWebSer Is Nothing Then
            objSubWebSer.Close()
            objSubWebSer.Dispose()
            objSubWebSer = Nothing
        End If
        objSite.Dispose()

        TargetTree.Refresh()
        Me.Cursor = Cursors.Default
        Exit Sub
err_Renamed:
        ' No Resume here either: after logging, the web and site are disposed and the method ends.
        ErrorLog.ActiveErrorLogWriter.WriteToLog("ConnectforPublish", "LoadLists()", Err.Number & Chr(9) & Err.Description)
        If Not objSubWebSer Is Nothing Then objSubWebSer.Dispose()
        If Not objSite Is Nothing Then objSite.Dispose()
    End Sub

    ''' <summary>
    ''' This Method will load the Sub Folders of the SharePoint Lists in to the TreeNode
    ''' </summary>
    Public Sub LoadSubFolders2(ByVal url As String, ByVal selectedNode As TreeNode)

        On Error GoTo err_Renamed

        Me.Cursor = Cursors.WaitCursor
        IsCancelRequested = False
        Dim getSubFolderProcess As AddNodeCallback = AddressOf AddNodeToTree
        Dim newNode As TreeNode
        Dim objSFolderV As SPFolder
        Dim objSFolder As SPFolderCollection
        Dim objSubFol As SPFolder
        Dim objSubWebSer As SPWeb = Nothing
        Dim objSite As SPSite = Nothing

        objSite = New SPSite(url)
        objSubWebSer = objSite.OpenWeb()
        If Not objSubWebSer Is Nothing Then
            ' GetFolder takes the full URL from the Tag, which for a library node is its root
            ' folder.
            objSubFol = objSubWebSer.GetFolder(url)
            If Not objSubFol Is Nothing Then
                objSFolder = objSubFol.SubFolders
                totalCountTobeProcessed = 0
                selectedNode.Nodes.Clear()
                For Each objSFolderV In objSFolder
                    ' The comparison ignores case, so "Forms" or "FORMS" is skipped as well and
                    ' not counted for progress.
                    If LCase(objSFolderV.Name) <> LCase("forms") Then
                        totalCountTobeProcessed += 1
                        newNode = New TreeNode(objSFolderV.Name)
                        newNode.ImageIndex = 29
                        newNode.SelectedImageIndex = 29
                        ' Folders use "SubFolder" as both kind and level, so they expand through
                        ' LoadSubFolders2 again and are accepted at depths 4 and 5.
                        newNode.Tag = objSFolderV.ParentWeb.Url & "/" & objSFolderV.Url & "|" & "SubFolder" & "|" & "SubFolder"
                        ' Each folder gets a placeholder whatever the depth, since a folder may
                        ' hold further folders.
                        newNode.Nodes.Add("", "Searching...", 27, 27).ForeColor = Color.Blue
                        TargetTree.BeginInvoke(getSubFolderProcess, New Object() {selectedNode, newNode, ""})
                        Me.statusUpdater.OnProcessStatusUpdate(newNode.Text, totalCountTobeProcessed / objSFolder.Count * 100)
                        TargetTree.Refresh()

                    End If
                Next

                ' The web is closed here and set to Nothing, so the check after the branch
                ' disposes it only when the folder was not found.
                If Not objSubWebSer Is Nothing Then
                    objSubWebSer.Close()
                    objSubWebSer.Dispose()
                    objSubWebSer = Nothing
                End If
                TargetTree.Refresh()

            End If
        End If
        If Not objSubWebSer Is Nothing Then objSubWebSer.Dispose()
        objSite.Dispose()
        Me.Cursor = Cursors.Default
        Exit Sub
err_Renamed:
        ErrorLog.ActiveErrorLogWriter.WriteToLog("ConnectforPublish", "LoadSubFolders()", Err.Number & Chr(9) & Err.Description)
        If Not objSubWebSer Is Nothing Then objSubWebSer.Dispose()
        If Not objSite Is Nothing Then objSite.Dispose()

    End Sub

    ''' <summary>
    ''' Sets the title of the dialog according to the kind of item to select.
    ''' </summary>
    Public Sub UpdateTitle()
        ' Depths 1 to 3 get their own title. Depths 4 and 5 keep the library or folder text.
        If subNodeCol = 1 Then
            Me.Text = "Select a SharePoint Web Application"
        ElseIf subNodeCol = 2 Then
            Me.Text = "Select a SharePoint Site Collection"
        ElseIf subNodeCol = 3 Then
            Me.Text = "Select a SharePoint Site"

        Else
            Me.Text = "Select a SharePoint library or folder"

        End If

    End Sub

    ''' <summary>
    ''' Check the necessary permission to connect to the sharepoint web appliation.
    ''' </summary>
    Public Function CheckPermission2(ByVal url As String) As Boolean
        ' Returns True only when the current user has both BrowseDirectories and ViewPages on the
        ' web at the URL; otherwise it warns and returns False.
        On Error GoTo err_Renamed

        Dim suggMsg As String
        Dim checkPerm As Boolean = True
        ' The hint appended to the failure message lists the rights the user needs.
        suggMsg = vbCrLf & vbCrLf & "- Basic rights (View Pages, Browse Directories, Manage Lists) are enabled for the corresponding web application" & vbCrLf & "- Currently logged on user account has basic rights (View Pages, Browse Directories, Manage Lists) in the respective site"
        Dim objSite As SPSite = New SPSite(url)
        Dim objSubWebSer As SPWeb = objSite.OpenWeb()
        If Not objSubWebSer Is Nothing Then
            ' BrowseDirectories is tested first; either failing test gives False and the same
            ' message.
            If Not objSubWebSer.DoesUserHavePermissions(SPBasePermissions.BrowseDirectories) Then
                checkPerm = False
            ElseIf Not objSubWebSer.DoesUserHavePermissions(SPBasePermissions.ViewPages) Then
                checkPerm = False
            Else
                checkPerm = True
            End If
            If Not objSubWebSer Is Nothing Then
                objSubWebSer.Close()
                objSubWebSer.Dispose()
                objSubWebSer = Nothing
            End If
            objSite.Dispose()
            If checkPerm = True Then
                Return checkPerm
            Else
                Dim strSiteNotAccessible As String = "Unable to connect to '" & url & "'. Please ensure the following:" & suggMsg
                Dim _smgIcon As MsgBoxStyle = MsgBoxStyle.Exclamation
                MsgBox(strSiteNotAccessible, _smgIcon, AppPaths.AppPaths.GetAppIdentity().ProductName)
                Return checkPerm
            End If

        End If
        ' If OpenWeb gives Nothing the function ends here and returns False, the Boolean default.
        Exit Function
' After an exception the user sees its description, the error is logged and the site disposed;
' with no Resume the function returns False.
err_Renamed:
        Dim errMsg As String = Err.Description & vbCrLf & vbCrLf & "Please ensure currently logged on user is able to access the target web application."
        Dim smgIcon As MsgBoxStyle = MsgBoxStyle.Exclamation
        MsgBox(errMsg, smgIcon, AppPaths.AppPaths.GetAppIdentity().ProductName)
        ErrorLog.ActiveErrorLogWriter.WriteToLog("ConnectforPublish", "CheckPermission()", Err.Number & Chr(9) & Err.Description)
        If Not objSite Is Nothing Then objSite.Dispose()
    End Function

    ''' <summary>
    ''' Inserts the given TreeNode under the given node, or at the top of the tree
    ''' </summary>
    Public Sub AddNodeToTree(ByVal selectedNode As TreeNode, ByVal newNode As TreeNode, ByVal topNode As String)

        ' A Nothing node is ignored; "Root" adds it at the top of the tree, any other value adds
        ' it under selectedNode when that is not Nothing.
        If Not newNode Is Nothing Then

            If topNode = "Root" Then
                Me.TargetTree.Nodes.Add(newNode)
            ElseIf Not selectedNode Is Nothing Then
                selectedNode.Nodes.Add(newNode)
            End If
        End If

    End Sub

    Private Sub OkButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OkButton.Click
        ' The first Tag field is the URL, so "<library url>|List|SubFolder" gives the library URL.
        nodeCol = Split(TargetTree.SelectedNode.Tag, "|")
        SelectedUrl = nodeCol(0)
        nodeCol = Nothing
        Me.DialogResult = System.Windows.Forms.DialogResult.OK

    End Sub

    Private Sub RefreshTimer_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles RefreshTimer.Tick
        On Error GoTo err_Renamed
        ' The timer turns itself off first, so each time it is enabled it rebuilds the tree from
        ' the machine node once.
        RefreshTimer.Enabled = False
        statusUpdater.StartProcess(Nothing, "Root", Nothing)
        Exit Sub
err_Renamed:
        ErrorLog.ActiveErrorLogWriter.WriteToLog("ConnectforPublish", "Timer_Tick()", Err.Number & Chr(9) & Err.Description)
        Resume Next
    End Sub

    Private Sub CancelButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CancelButton.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub TargetTree_AfterExpand(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TargetTree.AfterExpand
        ' An empty process name sends statusUpdater_ProcessStart down its Case Else path, which
        ' loads the expanded node's children from its Tag.
        statusUpdater.StartProcess(Nothing, "", e.Node)
    End Sub

    ''' <summary>
    ''' Switching to titles rebuilds the whole tree, since node texts are set only when nodes are
    ''' made.
    ''' </summary>
    Private Sub TitleRadio_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TitleRadio.Click
        Me.Cursor = Cursors.WaitCursor
        statusUpdater.StartProcess(Nothing, "Root", Nothing)
        Me.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Switching to names rebuilds the whole tree for the same reason.
    ''' </summary>
    Private Sub NameRadio_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles NameRadio.Click
        Me.Cursor = Cursors.WaitCursor
        statusUpdater.StartProcess(Nothing, "Root", Nothing)
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub ConnectForm_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        UpdateTitle()
        ' Setting Checked in code raises CheckedChanged, not Click, so this does not reload the
        ' tree.
        TitleRadio.Checked = True
        ' OK stays off until a node of the right level is selected.
        OkButton.Enabled = False

    End Sub

    Private Sub TargetTree_AfterSelect(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.TreeViewEventArgs) Handles TargetTree.AfterSelect
        On Error GoTo err_Renamed
        Dim nodeTag() As String = Nothing
        Dim nodeCheck As String = ""
        ' Depths 2 and 3 both accept "Site", which site collections and subsites carry; depths 4
        ' and 5 accept "SubFolder", carried by libraries and folders. At depth 1 a web application
        ' node "url|Site|VirtualServer" matches.
        If subNodeCol = 1 Then
            nodeCheck = "VirtualServer"
        ElseIf subNodeCol = 2 Then
            nodeCheck = "Site"
        ElseIf subNodeCol = 3 Then
            nodeCheck = "Site"
        ElseIf subNodeCol = 4 Then
            nodeCheck = "SubFolder"
        ElseIf subNodeCol = 5 Then
            nodeCheck = "SubFolder"
        End If
        ' A node coloured red never enables OK.
        If eventArgs.Node.ForeColor <> Color.Red Then
            ' "Searching..." placeholders are added without a Tag, so they turn OK off.
            If eventArgs.Node.Tag <> "" Then

                nodeTag = Split(eventArgs.Node.Tag, "|")
                ' The third field is the level the node stands for; only an exact match enables
                ' OK.
                If Not nodeTag(2) Is Nothing Then
                    If nodeTag(2) = nodeCheck Then
                        OkButton.Enabled = True
                    Else
                        OkButton.Enabled = False
                    End If
                End If
                nodeTag = Nothing
            Else
                OkButton.Enabled = False
            End If
            nodeTag = Nothing
        Else
            OkButton.Enabled = False
        End If
        Exit Sub
err_Renamed:
        ErrorLog.ActiveErrorLogWriter.WriteToLog("ConnectforPublish", "Tree_AfterSelect()", Err.Number & Chr(9) & Err.Description)
        Resume Next
    End Sub

    Private Sub OptionRadio_GotFocus(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TitleRadio.GotFocus, NameRadio.GotFocus
        ' Focusing either display option turns OK off, since choosing one rebuilds the tree.
        OkButton.Enabled = False
    End Sub

    ''' <summary>
    ''' Handles the Cancel button click in the process status dialog
    ''' </summary>
    Private Sub statusUpdater_ProcessCancel(ByVal sender As Object, ByVal e As ProcessCancelEventArgs) Handles statusUpdater.ProcessCancel
        ' Records the cancel request and stops the updater from offering cancel again; the loaders
        ' stop by polling the updater's own flag.
        IsCancelRequested = True
        statusUpdater.CanCancel = False
        e.Cancel = False
    End Sub

    ''' <summary>
    ''' Loads the tree nodes for the requested process while showing the process status
    ''' </summary>
    Private Sub statusUpdater_ProcessStart(ByVal sender As Object, ByVal e As ProcessStartEventArgs) Handles statusUpdater.ProcessStart
        On Error GoTo err_Renamed
        Dim getWebProcess As AddNodeCallback = AddressOf AddNodeToTree

        Dim errorMSG As String
        Select Case e.ProcessName
            ' "Root" rebuilds the tree: a machine node tagged "Root|<machine>|Root" is queued at
            ' the top, user permission is checked, then LoadWebApplications2 fills it.
            Case "Root"

                Me.TargetTree.Nodes.Clear()
                Me.Cursor = Cursors.WaitCursor
                Dim nodSite As New TreeNode(System.Environment.MachineName)
                nodSite.Tag = "Root" & "|" & System.Environment.MachineName & "|" & "Root"
                nodSite.ImageIndex = 8
                nodSite.SelectedImageIndex = 8
                nodSite.Nodes.Add("", "Searching...", 27, 27).ForeColor = Color.Blue
                TargetTree.BeginInvoke(getWebProcess, New Object() {Nothing, nodSite, "Root"})
                nodSite.Expand()
                TargetTree.Refresh()
                statusUpdater.OnProcessStatusUpdate("Checking user permission...")
                Me.Cursor = Cursors.WaitCursor
                ' An empty string means nothing to report; any other text is shown as a warning,
                ' and loading goes on regardless.
                errorMSG = AppPaths.AppPaths.CheckPermissionforUser()
                Me.Cursor = Cursors.Default
                If errorMSG <> "" Then
                    Dim mesBoxStyle As MsgBoxStyle
                    mesBoxStyle = MsgBoxStyle.Exclamation
                    MsgBox(errorMSG, mesBoxStyle, AppPaths.AppPaths.GetAppIdentity().ProductName)

                End If
                LoadWebApplications2(nodSite)
                Me.Cursor = Cursors.Default

            Case Else

                Me.nodeCol = Nothing
                Me.Cursor = Cursors.WaitCursor
                ' Any other process name means a node was expanded; its Tag gives the URL in field
                ' one and the kind of children to load in field two.
                Me.nodeCol = Split(e.ProcessStartInfo.Tag, "|")
                Dim tagName As String = Me.nodeCol(0)
                Dim nodetype As String = Me.nodeCol(1)
                TargetTree.Refresh()
                Me.nodeCol = Nothing

                ' The machine node's Tag starts with "Root", so expanding it loads nothing here;
                ' its children come from the "Root" case.
                If Not tagName = "" And Not tagName = "Root" Then

                    ' Web application nodes go straight to LoadTopLevelSites2; every other kind
                    ' first passes CheckPermission2 on its URL.
                    If nodetype = "Site" Then
                        LoadTopLevelSites2(tagName, e.ProcessStartInfo)
                    ElseIf CheckPermission2(tagName) = True Then
                        Select Case nodetype

                            Case "Site"
                                LoadTopLevelSites2(tagName, e.ProcessStartInfo)
                            Case "SubSite"
                                LoadSubSites2(tagName, e.ProcessStartInfo)
                            Case "List"
                                ' Libraries and folders both load their subfolders through
                                ' LoadSubFolders2.
                                LoadSubFolders2(tagName, e.ProcessStartInfo)
                            Case "SubFolder"
                                LoadSubFolders2(tagName, e.ProcessStartInfo)
                        End Select
                    Else
                        ' Without permission the placeholder and any other children are removed,
                        ' so the node no longer shows as expandable.
                        e.ProcessStartInfo.Nodes.Clear()
                        Me.Cursor = Cursors.Default
                    End If

                End If
        End Select
        Me.Cursor = Cursors.Default
        Exit Sub
err_Renamed:
        ErrorLog.ActiveErrorLogWriter.WriteToLog("ConnectforPublish", "processStatusUpdater_ProcessStart()", Err.Number & Chr(9) & Err.Description)
        Resume Next
    End Sub
End Class
