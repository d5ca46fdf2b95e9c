' Shows a dialog that lets the user browse the local SharePoint farm as a tree filled on demand
' and pick a target at the depth set by the constructor's level: 1 web application, 2 or 3 site, 4
' or 5 library or folder. A timer tick, or a click on the Title or Name option, starts the "Root"
' process, whose ProcessStart handler builds the machine node and loads the web applications. Each
' later expansion starts a process for the expanded node, and the same handler reads that node's
' tag to choose the loader that fills its children. Every tag has the form "url|child type|node
' type": the URL is what gets loaded or returned, the child type picks the loader on expand, and
' the node type is matched against the level to enable OK. Loaders pass finished nodes to AddNode
' through BeginInvoke and share one progress counter reported through processStatusUpdater. After
' OK, the caller reads the chosen URL from SelectedUrl.
Option Strict Off
Option Explicit On
Imports Microsoft.SharePoint
Imports Pelvera.Office.Application.UI
Imports Pelvera.Office.Application.Logging

Public Class TargetSelectionForm

    ''' <summary>
    ''' Matches AddNode's signature, so the loaders can pass AddNode to TargetTree.BeginInvoke.
    ''' topNode is "Root" only for the machine node. Every other call passes "" and adds under
    ''' selectedNode.
    ''' </summary>
    Public Delegate Sub AddNodeCallback(ByVal selectedNode As TreeNode, ByVal newNode As TreeNode, ByVal topNode As String)
    ''' <summary>
    ''' Depth the user must reach. Each loader adds a "Searching..." placeholder child only when
    ''' mLevel is above that loader's depth, so nodes at the last allowed depth show no expand
    ''' glyph.
    ''' </summary>
    Private mLevel As Integer
    ''' <summary>
    ''' Scratch array for splitting tags. cmdOK_Click and ProcessStart both use it and set it back
    ''' to Nothing afterwards.
    ''' </summary>
    Private arrA() As String
    Private mSearchStatus As Boolean = False
    ''' <summary>
    ''' Set from the selected node's tag only when OK is clicked. The caller reads it after the
    ''' dialog returns OK.
    ''' </summary>
    Public SelectedUrl As String
    ''' <summary>
    ''' Running item count for progress percentages. Each loader resets it to 0 before its loop, so
    ''' it never carries over between loads.
    ''' </summary>
    Private m_dblCounter As Double = 0
    ''' <summary>
    ''' Declared WithEvents so that StartProcess raises ProcessStart here. That handler does all
    ''' tree loading, and ProcessCancel records a cancel request.
    ''' </summary>
    Private WithEvents processStatusUpdater As New ProcessStatusUpdater(False)

    Public Sub New(ByVal Level As Integer)
        MyBase.New()
        'This call is required by the Windows Form Designer.
        Me.InitializeComponent()
        ' Must be set before Load runs, because UpdateFormTitle and every loader read it.
        mLevel = Level
    End Sub

    ''' <summary>
    ''' Fills the machine node with one node per farm web application, plus the local Central
    ''' Administration application last. Errors are logged and execution resumes at the next
    ''' statement, so one failing application does not stop the rest.
    ''' </summary>
    Sub LoadWebApplications2(ByVal topnode As TreeNode)
        On Error GoTo err_Renamed
        mSearchStatus = False
        Me.Cursor = Cursors.WaitCursor
        processStatusUpdater.OnProcessStatusUpdate("Connecting to SharePoint...", 0)
        Dim Node_D As New AddNodeCallback(AddressOf AddNode)
        m_dblCounter = 0
        ' Clears the machine node's "Searching..." placeholder so only real children remain.
        topnode.Nodes.Clear()
        Dim WAPColl As Microsoft.SharePoint.Administration.SPWebApplicationCollection = Microsoft.SharePoint.Administration.SPWebService.ContentService.WebApplications
        Dim j As Integer = WAPColl.Count
        For Each WAP As Microsoft.SharePoint.Administration.SPWebApplication In WAPColl
            ' Cancellation is checked once per item, so a request takes effect before the next
            ' application is added.
            If processStatusUpdater.IsCancelRequested Then
                processStatusUpdater.CancelProcess()
                Exit Sub
            End If
            ' The count rises before the Nothing check, so skipped entries still advance the
            ' progress bar. With 3 applications, progress reads 33.3, 66.7 and 100.
            m_dblCounter += 1
            If Not WAP Is Nothing Then
                Dim NewNode As New TreeNode(WAP.Name)
                If mLevel > 1 Then
                    ' Placeholder text with image 27 in blue. It gives the node an expand glyph,
                    ' and expanding it triggers the real load that clears it.
                    NewNode.Nodes.Add("", "Searching...", 27, 27).ForeColor = Color.Blue
                End If
                NewNode.ImageIndex = 5
                NewNode.SelectedImageIndex = 5
                ' Child type "Site" makes expansion list this application's site collections
                ' without a permission check. Node type "VirtualServer" is selectable only at
                ' level 1.
                NewNode.Tag = WAP.GetResponseUri(Microsoft.SharePoint.Administration.SPUrlZone.[Default]).ToString() & "|Site|VirtualServer"
                ' Posts the add to the tree's message queue instead of adding at once. The node is
                ' fully configured beforehand because it may appear after this method has moved
                ' on.
                TargetTree.BeginInvoke(Node_D, topnode, NewNode, "")
                processStatusUpdater.OnProcessStatusUpdate(WAP.Name.ToString(), (m_dblCounter / j) * 100)
            End If
        Next
        Dim wap1 As Microsoft.SharePoint.Administration.SPWebApplication = Nothing
        m_dblCounter += 1
        ' Central Administration is counted as one extra item. With 3 applications the counter
        ' becomes 4 of 4, and the last update reports 100.
        j = j + 1
        processStatusUpdater.OnProcessStatusUpdate("Central Administration", (m_dblCounter / j) * 100)

        'Display the Central Administration web application of the local machine.
        wap1 = Microsoft.SharePoint.Administration.SPAdministrationWebApplication.Local
        ' This node is labelled with its URL rather than a name, unlike the other web application
        ' nodes.
        Dim NewNode1 As New TreeNode(wap1.GetResponseUri(Microsoft.SharePoint.Administration.SPUrlZone.[Default]).ToString())
        If mLevel > 1 Then
            NewNode1.Nodes.Add("", "Searching...", 27, 27).ForeColor = Color.Blue
        End If
        NewNode1.ImageIndex = 5
        NewNode1.SelectedImageIndex = 5
        NewNode1.Tag = wap1.GetResponseUri(Microsoft.SharePoint.Administration.SPUrlZone.[Default]).ToString() & "|Site|VirtualServer"
        TargetTree.BeginInvoke(Node_D, topnode, NewNode1, "")

        Me.Cursor = Cursors.Default
        wap1 = Nothing
        WAPColl = Nothing
        TargetTree.Refresh()
        ' Expands the first top-level node, which is the machine node that ProcessStart posted
        ' before calling here.
        TargetTree.Nodes(0).Expand()
        Exit Sub
err_Renamed:
        ErrorLog.ActiveErrorLogWriter.WriteToLog("ConnectforPublish ", "LoadWebApplications()", CStr(Err.Number) & vbTab & Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' Lists the site collections of the web application that owns strsite under topnode. It opens
    ''' each collection's root web only to read its title, and disposes both before the next item.
    ''' </summary>
    Sub LoadTopLevelSites2(ByVal strsite As String, ByVal topnode As TreeNode)
        On Error GoTo err_Renamed
        Me.Cursor = Cursors.WaitCursor
        mSearchStatus = False
        processStatusUpdater.OnProcessStatusUpdate("Connecting to SharePoint...", 0)
        Dim Node_D As New AddNodeCallback(AddressOf AddNode)
        Dim site As Microsoft.SharePoint.SPSite
        Dim siteColl As Microsoft.SharePoint.Administration.SPSiteCollection
        Dim strTitle As String
        Dim web As Microsoft.SharePoint.SPWeb
        Dim Wap As Microsoft.SharePoint.Administration.SPWebApplication = Nothing
        siteColl = Nothing
        site = Nothing
        web = Nothing
        strTitle = ""
        m_dblCounter = 0

        ' Resolves the web application from any URL inside it, here the application's response URL
        ' taken from the node tag.
        Wap = Microsoft.SharePoint.Administration.SPWebApplication.Lookup(New Uri(strsite))

        If Not Wap Is Nothing Then
            siteColl = Wap.Sites
            If Not siteColl Is Nothing Then
                topnode.Nodes.Clear()
                ' BeginUpdate suspends tree repainting during the loop. Both the cancel path and
                ' the normal path must reach EndUpdate.
                TargetTree.BeginUpdate()
                For Each site In siteColl
                    If processStatusUpdater.IsCancelRequested Then
                        processStatusUpdater.CancelProcess()
                        If site IsNot Nothing Then site.Dispose()
                        TargetTree.EndUpdate()
                        Me.Cursor = Cursors.Default
                        Exit Sub
                    End If
                    If Not site Is Nothing Then
                        strTitle = ""
                        web = site.OpenWeb()
                        If Not web Is Nothing Then
                            strTitle = web.Title
                        End If
                        m_dblCounter += 1
                        Dim NewNode As TreeNode
                        If NameOption.Checked Then
                            NewNode = New TreeNode(Mid(site.Url, site.Url.LastIndexOf("/") + 2))
                            If Trim(Mid(strsite, 1, strsite.Length - 1)) = Trim(site.Url) Then
                                NewNode.NodeFont = New Font(TargetTree.Font, FontStyle.Bold)
                            End If
                        Else
                            NewNode = New TreeNode(strTitle)
                            If Trim(Mid(strsite, 1, strsite.Length - 1)) = Trim(site.Url) Then
                                NewNode.NodeFont = New Font(TargetTree.Font, FontStyle.Bold)
                            End If
                        End If
                        NewNode.ImageIndex = 4
                        NewNode.SelectedImageIndex = 4
                        NewNode.ToolTipText = "URL: " & site.Url & vbCrLf & "Title: " & strTitle & vbCrLf & "Name: " & Mid(site.Url, site.Url.LastIndexOf("/") + 2)

                        ' Child type "SubSite" makes expansion list the subsites. Node type "Site"
                        ' is selectable at levels 2 and 3.
                        NewNode.Tag = site.Url & "|SubSite|Site"

                        ' Site collections get a placeholder only when the level goes below them,
                        ' that is, level 3 or deeper.
                        If mLevel > 2 Then
                            NewNode.Nodes.Add("", "Searching...", 27, 27).ForeColor = Color.Blue
                        End If
                        TargetTree.BeginInvoke(Node_D, topnode, NewNode, "")
                        processStatusUpdater.OnProcessStatusUpdate(site.Url, (m_dblCounter / siteColl.Count) * 100)
                        TargetTree.Refresh()
                        If Not web Is Nothing Then
                            web.Dispose()
                            web = Nothing
                        End If
                    End If
                    If Not site Is Nothing Then
                        site.Dispose()
                        site = Nothing
                    End If
                Next
            End If
            TargetTree.EndUpdate()
        End If
        Wap = Nothing
        TargetTree.Refresh()
        Me.Cursor = Cursors.Default
        Exit Sub
err_Renamed:
        ErrorLog.ActiveErrorLogWriter.WriteToLog("ConnectforPublish", "LoadTopLevelSites()", CStr(Err.Number) & vbTab & Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' Lists the direct subsites of the web at strsite under topnode. At level 3 and deeper it then
    ''' appends that web's document libraries to the same node.
    ''' </summary>
    Sub LoadSubSites2(ByVal strsite As String, ByVal topnode As TreeNode)
        On Error GoTo err_Renamed
        Me.Cursor = Cursors.WaitCursor
        mSearchStatus = False
        processStatusUpdater.OnProcessStatusUpdate("Connecting to SharePoint...", 0)
        Dim Node_D As New AddNodeCallback(AddressOf AddNode)
        m_dblCounter = 0
        Dim WebColl As Microsoft.SharePoint.SPWebCollection
        Dim siteColl As Microsoft.SharePoint.SPSite
        Dim web As Microsoft.SharePoint.SPWeb
        Dim rootWeb As Microsoft.SharePoint.SPWeb
        siteColl = New Microsoft.SharePoint.SPSite(strsite)
        web = siteColl.OpenWeb
        ' The For Each below reuses the variable web, so rootWeb keeps the opened web for disposal
        ' and for the restore further down.
        rootWeb = web
        If Not web Is Nothing Then
            WebColl = web.Webs
            If Not WebColl Is Nothing Then
                topnode.Nodes.Clear()
                For Each web In WebColl
                    If processStatusUpdater.IsCancelRequested Then
                        processStatusUpdater.CancelProcess()
                        web.Dispose()
                        rootWeb.Dispose()
                        siteColl.Dispose()
                        Exit Sub
                    End If
                    m_dblCounter += 1
                    Dim NewNode As TreeNode
                    If NameOption.Checked Then
                        NewNode = New TreeNode(web.Name)
                    Else
                        NewNode = New TreeNode(web.Title)
                    End If
                    NewNode.ImageIndex = 4
                    NewNode.SelectedImageIndex = 4
                    ' Subsites get the same tag shape as site collections, so expanding one calls
                    ' this method again one level down.
                    NewNode.Tag = web.Url & "|SubSite|Site"
                    NewNode.ToolTipText = "URL: " & web.Url & vbCrLf & "Title: " & web.Title & vbCrLf & "Name: " & Mid(web.Url, web.Url.LastIndexOf("/") + 2)

                    If mLevel > 3 Then
                        NewNode.Nodes.Add("", "Searching...", 27, 27).ForeColor = Color.Blue
                    End If
                    TargetTree.BeginInvoke(Node_D, topnode, NewNode, "")
                    processStatusUpdater.OnProcessStatusUpdate(web.Url, (m_dblCounter / WebColl.Count) * 100)
                    TargetTree.Refresh()
                    ' Each subweb from the collection is disposed as soon as its node is built.
                    web.Dispose()
                Next
            End If
        End If
        ' LoadLists2 does not clear topnode, so library nodes are posted after the subsite nodes
        ' already queued.
        If mLevel > 2 Then
            LoadLists2(strsite, topnode)
        End If
        web = rootWeb
        If Not web Is Nothing Then
            web.Close()
            web.Dispose()
            web = Nothing
        End If
        siteColl.Dispose()
        TargetTree.Refresh()
        Me.Cursor = Cursors.Default
        Exit Sub
err_Renamed:
        ErrorLog.ActiveErrorLogWriter.WriteToLog("ConnectforPublish", "LoadSubSites()", CStr(Err.Number) & vbTab & Err.Description)
        ' This handler has no Resume, so an error ends the method here after the opened objects
        ' are released and the cursor is reset.
        If Not rootWeb Is Nothing Then rootWeb.Dispose()
        If Not siteColl Is Nothing Then siteColl.Dispose()
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Adds one node per document library of the web at strsite to topnode, without clearing it
    ''' first. The caller has already filled topnode with subsites.
    ''' </summary>
    Sub LoadLists2(ByVal strsite As String, ByVal topnode As TreeNode)
        On Error GoTo err_Renamed
        Me.Cursor = Cursors.WaitCursor
        mSearchStatus = False
        Dim SList As Microsoft.SharePoint.SPList
        Dim ListColl As Microsoft.SharePoint.SPListCollection
        Dim siteColl As Microsoft.SharePoint.SPSite = Nothing
        Dim Web As Microsoft.SharePoint.SPWeb = Nothing
        Dim Node_D As New AddNodeCallback(AddressOf AddNode)
        Dim NewNode As TreeNode
        siteColl = New Microsoft.SharePoint.SPSite(strsite)
        Web = siteColl.OpenWeb
        ListColl = Web.Lists
        m_dblCounter = 0
        For Each SList In ListColl
            If processStatusUpdater.IsCancelRequested Then
                processStatusUpdater.CancelProcess()
                Web.Dispose()
                siteColl.Dispose()
                Exit Sub
            End If
            'Document Library Template
            If ((SList.BaseTemplate >= SPListTemplateType.GenericList) And (SList.BaseTemplate <= SPListTemplateType.PictureLibrary) Or (SList.BaseTemplate = SPListTemplateType.WebPageLibrary)) AndAlso (SList.BaseTemplate = SPListTemplateType.DocumentLibrary) Then
                m_dblCounter += 1
                NewNode = New TreeNode(SList.Title)
                Select Case SList.BaseTemplate
                    Case SPListTemplateType.DocumentLibrary
                        NewNode.ImageIndex = 6
                        NewNode.SelectedImageIndex = 6
                        ' The tag holds the library's full root folder URL. Child type "List"
                        ' sends expansion to LoadSubFolders2, and node type "SubFolder" is
                        ' selectable at levels 4 and 5.
                        NewNode.Tag = SList.ParentWeb.Url & "/" & SList.RootFolder.Url & "|List|SubFolder"

                End Select
                If mLevel > 4 Then
                    NewNode.Nodes.Add("", "Searching...", 27, 27).ForeColor = Color.Blue
                End If
                TargetTree.BeginInvoke(Node_D, topnode, NewNode, "")
                ' The denominator counts every list, not only libraries. With 10 lists of which 2
                ' are libraries, progress stops at 20.
                processStatusUpdater.OnProcessStatusUpdate(NewNode.Text, (m_dblCounter / ListColl.Count) * 100)
                TargetTree.Refresh()
            End If
        Next
        If Not Web Is Nothing Then
            Web.Close()
            Web.Dispose()
            Web = Nothing
        End If
        siteColl.Dispose()
        TargetTree.Refresh()
        Me.Cursor = Cursors.Default
        Exit Sub
err_Renamed:
        ErrorLog.ActiveErrorLogWriter.WriteToLog("ConnectforPublish", "LoadLists()", CStr(Err.Number) & vbTab & Err.Description)
        If Not Web Is Nothing Then Web.Dispose()
        If Not siteColl Is Nothing Then siteColl.Dispose()
    End Sub

    ''' <summary>
    ''' Lists the folders directly under the folder at strsite, which may be a library root or a
    ''' deeper folder. The site and web are opened from that same URL.
    ''' </summary>
    Sub LoadSubFolders2(ByVal strsite As String, ByVal topnode As TreeNode)
        On Error GoTo err_Renamed
        Me.Cursor = Cursors.WaitCursor
        mSearchStatus = False

        Dim Node_D As New AddNodeCallback(AddressOf AddNode)
        Dim NewNode As TreeNode
        Dim SubFolder As Microsoft.SharePoint.SPFolder
        Dim FolderColl As Microsoft.SharePoint.SPFolderCollection
        Dim RootFolder As Microsoft.SharePoint.SPFolder
        Dim siteColl As Microsoft.SharePoint.SPSite = Nothing
        Dim Web As Microsoft.SharePoint.SPWeb = Nothing
        siteColl = New Microsoft.SharePoint.SPSite(strsite)
        Web = siteColl.OpenWeb
        If Not Web Is Nothing Then
            RootFolder = Web.GetFolder(strsite)
            If Not RootFolder Is Nothing Then
                FolderColl = RootFolder.SubFolders
                m_dblCounter = 0
                topnode.Nodes.Clear()
                For Each SubFolder In FolderColl
                    ' The library's "Forms" folder is skipped, compared case-insensitively.
                    If LCase(SubFolder.Name) <> LCase("forms") Then
                        m_dblCounter += 1
                        NewNode = New TreeNode(SubFolder.Name)
                        NewNode.ImageIndex = 29
                        NewNode.SelectedImageIndex = 29
                        NewNode.Tag = SubFolder.ParentWeb.Url & "/" & SubFolder.Url & "|SubFolder|SubFolder"
                        ' Folders always get a placeholder regardless of level, so the user can
                        ' keep drilling into nested folders.
                        NewNode.Nodes.Add("", "Searching...", 27, 27).ForeColor = Color.Blue
                        TargetTree.BeginInvoke(Node_D, topnode, NewNode, "")
                        ' FolderColl.Count includes the skipped Forms folder, so progress may
                        ' finish below 100.
                        processStatusUpdater.OnProcessStatusUpdate(NewNode.Text, (m_dblCounter / FolderColl.Count) * 100)
                        TargetTree.Refresh()
                    End If
                Next
                If Not Web Is Nothing Then
                    Web.Close()
                    Web.Dispose()
                    ' Setting Web to Nothing here stops the later check from disposing it a second
                    ' time. That later check still releases the web when no root folder was found.
                    Web = Nothing
                End If
                TargetTree.Refresh()
            End If
        End If
        If Not Web Is Nothing Then Web.Dispose()
        siteColl.Dispose()
        Me.Cursor = Cursors.Default
        Exit Sub
err_Renamed:
        ErrorLog.ActiveErrorLogWriter.WriteToLog("ConnectforPublish", "LoadSubFolders()", CStr(Err.Number) & vbTab & Err.Description)
        If Not Web Is Nothing Then Web.Dispose()
        If Not siteColl Is Nothing Then siteColl.Dispose()
    End Sub

    Public Sub UpdateFormTitle()
        If mLevel = 2 Then
            Me.Text = "Select a SharePoint Site Collection"
        Else
            Me.Text = "Select a SharePoint library or folder"
        End If
    End Sub

    ''' <summary>
    ''' Returns True only when the current user has both BrowseDirectories and ViewPages on the web
    ''' at sPermURL. Otherwise it explains the problem in a message box. Every False path, including
    ''' errors, falls through with the function's default value.
    ''' </summary>
    Function CheckUserPermission(ByVal sPermURL As String) As Boolean
        On Error GoTo CheckPermissionErr
        Dim strError As String
        Dim returnStatus As Boolean = True
        strError = vbCrLf & vbCrLf & "- Basic rights (View Pages, Browse Directories, Manage Lists) are enabled for the corresponding web application" & vbCrLf & "- Currently logged on user account has basic rights (View Pages, Browse Directories, Manage Lists) in the respective site"
        Dim oSPSite As SPSite = New SPSite(sPermURL)
        Dim oSPWeb As SPWeb = oSPSite.OpenWeb
        If Not oSPWeb Is Nothing Then
            If Not oSPWeb.DoesUserHavePermissions(SPBasePermissions.BrowseDirectories) Then
                returnStatus = False
            ElseIf Not oSPWeb.DoesUserHavePermissions(SPBasePermissions.ViewPages) Then
                returnStatus = False
            Else
                returnStatus = True
            End If
            If Not oSPWeb Is Nothing Then
                oSPWeb.Close()
                oSPWeb.Dispose()
                oSPWeb = Nothing
            End If
            oSPSite.Dispose()
            If Not returnStatus Then
                ' Reaching Exit Function after this message returns False, which makes
                ' ProcessStart clear the node's children.
                MsgBox("Unable to connect to '" & sPermURL & "'. Please ensure the following:" & strError, MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, AppCore.AppEnvironment.AppInfo().ProductCaption)
            Else
                Return returnStatus
            End If
        End If
        Exit Function
CheckPermissionErr:
        ' An exception, such as an unreachable URL, is shown and logged. The function then ends
        ' without Resume and returns False.
        MsgBox(Err.Description & vbCrLf & vbCrLf & "Please ensure currently logged on user is able to access the target web application.", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, AppCore.AppEnvironment.AppInfo().ProductCaption)
        ErrorLog.ActiveErrorLogWriter.WriteToLog("ConnectforPublish", "CheckPermission()", CStr(Err.Number) & vbTab & Err.Description)
        If Not oSPSite Is Nothing Then oSPSite.Dispose()
    End Function


    ''' <summary>
    ''' Runs on the tree's thread through BeginInvoke. A missing new node is ignored, and so is a
    ''' missing parent when not adding at the top level.
    ''' </summary>
    Public Sub AddNode(ByVal selectedNode As TreeNode, ByVal newNode As TreeNode, ByVal topNode As String)
        If Not newNode Is Nothing Then
            If topNode = "Root" Then
                TargetTree.Nodes.Add(newNode)
            Else
                If Not selectedNode Is Nothing Then
                    selectedNode.Nodes.Add(newNode)
                End If
            End If
        End If
    End Sub

    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OkButton.Click
        ' The first tag part is the node's URL. OK is enabled only after AfterSelect accepts a
        ' node, so a node is selected here.
        arrA = Split(TargetTree.SelectedNode.Tag, "|")
        SelectedUrl = arrA(0)
        arrA = Nothing
        DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    ''' <summary>
    ''' Turns itself off on the first tick, so the root load runs once after the form is up rather
    ''' than inside Load.
    ''' </summary>
    Private Sub Timer_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles PollTimer.Tick
        On Error GoTo err_Renamed
        PollTimer.Enabled = False
        processStatusUpdater.StartProcess(Nothing, "Root", Nothing)
        Exit Sub
err_Renamed:
        ErrorLog.ActiveErrorLogWriter.WriteToLog("ConnectforPublish", "Timer_Tick()", CStr(Err.Number) & vbTab & Err.Description)
        Resume Next
    End Sub

    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CancelButton.Click
        DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub Tree_AfterExpand(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TargetTree.AfterExpand
        ' Every expansion reloads that node's children from SharePoint, because each loader clears
        ' topnode before adding.
        processStatusUpdater.StartProcess(Nothing, "", e.Node)
    End Sub

    Private Sub optTitle_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TitleOption.Click
        Me.Cursor = Cursors.WaitCursor
        ' Switching between titles and names rebuilds the whole tree from the machine node so all
        ' labels change.
        processStatusUpdater.StartProcess(Nothing, "Root", Nothing)
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub optName_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles NameOption.Click
        Me.Cursor = Cursors.WaitCursor
        processStatusUpdater.StartProcess(Nothing, "Root", Nothing)
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub TargetSelectionForm_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        UpdateFormTitle()
        ' Titles are the default labels. Setting this in Load does not raise the option's Click
        ' handler, so PollTimer still performs the first load.
        TitleOption.Checked = True
        OkButton.Enabled = False
    End Sub

    ''' <summary>
    ''' Enables OK only when the clicked node's type, the third tag part, equals the type this level
    ''' accepts. At level 3, for example, site collection and subsite nodes ("Site") qualify, but
    ''' web application nodes ("VirtualServer") do not.
    ''' </summary>
    Private Sub Tree_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TargetTree.AfterSelect
        On Error GoTo Err_Renamed
        Dim sString As String
        Dim arrA() As String = Nothing
        sString = ""
        If mLevel = 1 Then
            sString = "VirtualServer"
        ElseIf mLevel = 2 Then
            sString = "Site"
        ElseIf mLevel = 3 Then
            sString = "Site"
        ElseIf mLevel = 4 Then
            sString = "SubFolder"
        ElseIf mLevel = 5 Then
            sString = "SubFolder"
        End If
        ' Red nodes are never accepted, whatever their tag.
        If Not e.Node.ForeColor = Color.Red Then
            ' A node with an empty tag cannot be a target, so OK is disabled.
            If e.Node.Tag <> "" Then
                arrA = Split(e.Node.Tag, "|")
                If Not arrA(2) Is Nothing Then
                    If arrA(2) = sString Then
                        OkButton.Enabled = True
                    Else
                        OkButton.Enabled = False
                    End If
                End If
                arrA = Nothing
            Else
                OkButton.Enabled = False
            End If
            arrA = Nothing
        Else
            OkButton.Enabled = False
            Exit Sub
        End If
        Exit Sub
Err_Renamed:
        ErrorLog.ActiveErrorLogWriter.WriteToLog("ConnectforPublish", "Tree_AfterSelect()", CStr(Err.Number) & vbTab & Err.Description)
        Resume Next
    End Sub

    Private Sub optName_GotFocus(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TitleOption.GotFocus, NameOption.GotFocus
        ' Clicking an option rebuilds the tree, so the earlier selection is void until AfterSelect
        ' runs again.
        OkButton.Enabled = False
    End Sub

    Private Sub processStatusUpdater_ProcessCancel(ByVal sender As Object, ByVal e As ProcessCancelEventArgs) Handles processStatusUpdater.ProcessCancel
        ' Records that a cancel arrived. Each loader sets this back to False when it starts.
        mSearchStatus = True
        processStatusUpdater.CanCancel = False
        e.Cancel = False
    End Sub

    ''' <summary>
    ''' Central dispatcher for StartProcess. "Root" rebuilds the tree from the machine node. Any
    ''' other process name carries the expanded node in ProcessStartInfo, and its tag chooses the
    ''' loader.
    ''' </summary>
    Private Sub processStatusUpdater_ProcessStart(ByVal sender As Object, ByVal e As ProcessStartEventArgs) Handles processStatusUpdater.ProcessStart
        On Error GoTo err_Renamed
        Dim Node_D As New AddNodeCallback(AddressOf AddNode)
        Select Case e.ProcessName
            Case "Root"
                TargetTree.Nodes.Clear()
                Me.Cursor = Cursors.WaitCursor
                Dim RootNode As New TreeNode(Environment.MachineName)
                ' Path "Root" makes any expansion of this node skip loading, because the
                ' dispatcher below ignores that path.
                RootNode.Tag = "Root|" & Environment.MachineName & "|Root"
                RootNode.ImageIndex = 8
                RootNode.SelectedImageIndex = 8
                RootNode.Nodes.Add("", "Searching...", 27, 27).ForeColor = Color.Blue
                TargetTree.BeginInvoke(Node_D, Nothing, RootNode, "Root")
                RootNode.Expand()
                TargetTree.Refresh()
                'Check user permission 
                processStatusUpdater.OnProcessStatusUpdate("Checking user permission...")
                Dim strresult As String
                Me.Cursor = Cursors.WaitCursor
                strresult = AppCore.AppEnvironment.CheckPermission()
                Me.Cursor = Cursors.Default
                ' An empty result means the environment check passed. A warning is shown
                ' otherwise, but loading continues anyway.
                If Not strresult = "" Then
                    MsgBox(strresult, MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, AppCore.AppEnvironment.AppInfo().ProductCaption)
                End If
                LoadWebApplications2(RootNode)
                Me.Cursor = Cursors.Default
            Case Else
                arrA = Nothing
                Dim sPath As String
                Dim sType As String
                Me.Cursor = Cursors.WaitCursor
                arrA = Split(e.ProcessStartInfo.Tag, "|")
                sPath = arrA(0)
                sType = arrA(1)
                TargetTree.Refresh()
                arrA = Nothing

                If Not sPath = "" And Not sPath = "Root" Then
                    ' Web application nodes load their site collections directly. Every other type
                    ' must first pass CheckUserPermission on its URL.
                    If sType = "Site" Then
                        LoadTopLevelSites2(sPath, e.ProcessStartInfo)
                    Else
                        If CheckUserPermission(sPath) = True Then
                            Select Case sType
                                Case "Site"
                                    LoadTopLevelSites2(sPath, e.ProcessStartInfo)
                                Case "SubSite"
                                    LoadSubSites2(sPath, e.ProcessStartInfo)
                                Case "List"
                                    ' A library and a folder are both loaded the same way, as the
                                    ' folders under their URL.
                                    LoadSubFolders2(sPath, e.ProcessStartInfo)
                                Case "SubFolder"
                                    LoadSubFolders2(sPath, e.ProcessStartInfo)
                            End Select
                        Else
                            ' On a failed permission check the "Searching..." placeholder is
                            ' removed, so the node shows no children.
                            e.ProcessStartInfo.Nodes.Clear()
                            Me.Cursor = Cursors.Default
                        End If
                    End If
                End If
        End Select
        Me.Cursor = Cursors.Default
        Exit Sub
err_Renamed:
        ErrorLog.ActiveErrorLogWriter.WriteToLog("ConnectforPublish", "processStatusUpdater_ProcessStart()", CStr(Err.Number) & vbTab & Err.Description)
        Resume Next
    End Sub
End Class
