' Lets the user browse the local SharePoint farm as a tree and pick one node: the machine, then
' web applications and Central Administration, then site collections, subsites and lists. Each
' node's Tag is a pipe-separated string "url|level-to-load|kind". On expand, ProcessStart reads
' the first two fields and runs LoadTopLevelSites or LoadSubsites2. On select, the third field is
' compared with the scope in Options to enable OK, and OK copies the first field into SelectedUrl.
' All loading goes through processStatusUpdater: the timer, the radio buttons and tree expansion
' call StartProcess, and the ProcessStart handler dispatches. The flags field, set in
' SetTitleAndScopeLevel before any load, decides how deep the tree can go.
Imports Microsoft.SharePoint.Administration
Imports Microsoft.SharePoint
Imports Pelvera.Office.Application.Logging

Public Class ConnectForm

    '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
    '   Managing variables, constants and enumerations defined in [DECLARATIONS] region         '
    '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~

    Dim blnStop As Boolean = False
    ''' <summary>
    ''' Tree depth chosen by SetTitleAndScopeLevel. At 1 only web applications appear. At 2 and
    ''' above, web application and site nodes get a "Searching..." child so they can be expanded.
    ''' Above 2, LoadSubsites2 also appends lists. It stays 0 when the Tooltip/Order pair matches no
    ''' case, and then nothing is expandable.
    ''' </summary>
    Dim flags As Integer
    ''' <summary>
    ''' Scratch array holding the split fields of a node Tag; it is reset to Nothing right after
    ''' each use.
    ''' </summary>
    Dim strAgreedNodes() As String
    ''' <summary>
    ''' First field of the chosen node's Tag. It is written only in the OK click handler, so it
    ''' stays Nothing if the dialog is cancelled.
    ''' </summary>
    Public SelectedUrl As String

    ''' <summary>
    ''' Count of items handled by the loader now running. Each loader resets it to zero and divides
    ''' it by its item total to report a percentage.
    ''' </summary>
    Private xintProgressValue As Double = 0.0
    ''' <summary>
    ''' When True, SetTitleAndScopeLevel builds the root tree at once by calling rbtTitle_Click.
    ''' </summary>
    Private blnFirstLoad As Boolean
    ''' <summary>
    ''' Scope settings read by this form: Tooltip and Order choose depth and OK rules, and Label
    ''' lets audit reports skip site expansion.
    ''' </summary>
    Public _options As RecordState = New RecordState
    ''' <summary>
    ''' Declared WithEvents so its ProcessStart and ProcessCancel events run handlers here. Every
    ''' loader reports progress through it and polls IsCancelRequested between items.
    ''' </summary>
    Private WithEvents processStatusUpdater As New Pelvera.Office.Application.UI.ProcessStatusUpdater(False)

#Region "Windows Form Designer generated code"


    ''' <summary>
    ''' firstLoad sets blnFirstLoad, and the RecordState passed in is kept as Options.
    ''' </summary>
    ' The page that opened the dialog.
    Public ParentPage As Control

    ''' <summary>
    ''' The record state is stored before the designer components are built. Nothing loads here; the
    ''' first load comes from Form_Load (through blnFirstLoad) or from the poll timer.
    ''' </summary>
    Public Sub New(ByVal oRecordState As RecordState, Optional ByVal firstLoad As Boolean = False)
        MyBase.New()
        _options = oRecordState
        Me.InitializeComponent()
        blnFirstLoad = firstLoad

    End Sub

    ''' <summary>
    ''' Reads and writes the same _options field that is also public, so both routes see one object.
    ''' </summary>
    Public Property Options() As RecordState
        Get
            Return _options
        End Get
        Set(ByVal Value As RecordState)
            _options = Value
        End Set
    End Property


#End Region

#Region "Loads"

    ''' <summary>
    ''' Replaces topNode's children with one node per web application of the content service, then
    ''' one for Central Administration. Each gets the Tag "responseUri|Site|VirtualServer":
    ''' expanding it leads to LoadTopLevelSites, and selecting it matches web application scope. The
    ''' error handler logs and resumes at the next statement, so one failing call skips that step
    ''' instead of aborting the load.
    ''' </summary>
    Public Sub LoadWebApplications3(ByVal topNode As TreeNode)
        On Error GoTo EH:

        blnStop = False
        Me.Cursor = Cursors.WaitCursor
        processStatusUpdater.OnProcessStatusUpdate("Connecting to SharePoint...", 0)

        Dim oTreeView As TreeNode = Nothing
        Dim objAppendNode As New NodeAddCallback(AddressOf AddTreeNode)

        xintProgressValue = 0.0
        ' Removes the "Searching..." placeholder that ProcessStart put under the machine node.
        topNode.Nodes.Clear()
        Dim oSPWebService As SPWebService = SPWebService.ContentService

        If Not oSPWebService Is Nothing Then
            Dim objWebApps As SPWebApplicationCollection = oSPWebService.WebApplications()
            Dim intTotalCount As Integer


            If Not objWebApps Is Nothing Then
                ' One step is reserved for Central Administration. With 3 web applications the
                ' total is 4, so the loop ends at 75% and the Central Administration update
                ' reaches 100%.
                intTotalCount = objWebApps.Count + 1


                For Each oSPWebApplication As SPWebApplication In objWebApps

                    ' Cancel is checked before each web application. Returning here skips Central
                    ' Administration and the final expand of the root.
                    If processStatusUpdater.IsCancelRequested = True Then
                        processStatusUpdater.CancelProcess()
                        Exit Sub
                    End If

                    xintProgressValue += 1
                    If Not oSPWebApplication Is Nothing Then
                        oTreeView = New TreeNode(oSPWebApplication.Name)
                        ' The placeholder child gives the node an expand glyph. Expanding it
                        ' raises AfterExpand, and Tree_Expand then loads the real children.
                        If flags > 1 Then
                            oTreeView.Nodes.Add("", "Searching...", 27, 27).ForeColor = Color.Blue
                        End If

                        oTreeView.ImageIndex = 5
                        oTreeView.SelectedImageIndex = 5
                        oTreeView.Tag = oSPWebApplication.GetResponseUri(SPUrlZone.Default).ToString + "|Site" + "|" + "VirtualServer"
                        ' The node is queued onto the tree's thread through AddTreeNode. The empty
                        ' last argument means it goes under topNode rather than at the top level.
                        TargetTree.BeginInvoke(objAppendNode, topNode, oTreeView, "")
                        processStatusUpdater.OnProcessStatusUpdate(oSPWebApplication.Name.ToString(), CInt(xintProgressValue / intTotalCount * 100))
                        If Not oTreeView Is Nothing Then
                            oTreeView = Nothing
                        End If
                    End If
                Next
            End If
            ' intTotalCount stays 0 when the collection is Nothing, so this branch sends a status
            ' without a percentage and avoids dividing by zero.
            If intTotalCount > 0 Then
                xintProgressValue += 1
                processStatusUpdater.OnProcessStatusUpdate("Central Administration", CInt(xintProgressValue / intTotalCount * 100))
            Else
                processStatusUpdater.OnProcessStatusUpdate("Central Administration")
            End If


            Dim objCentralAdmin As SPWebApplication = Nothing
            objCentralAdmin = SPAdministrationWebApplication.Local

            If Not objCentralAdmin Is Nothing Then
                ' Central Administration is labelled with its display URL, whereas web
                ' applications use their Name.
                oTreeView = New TreeNode(LocalizedText.ListValidator.GetDisplayUrl(objCentralAdmin.GetResponseUri(SPUrlZone.Default).ToString))
                If flags > 1 Then
                    oTreeView.Nodes.Add("", "Searching...", 27, 27).ForeColor = Color.Blue
                End If

                oTreeView.ImageIndex = 5
                oTreeView.SelectedImageIndex = 5
                oTreeView.Tag = objCentralAdmin.GetResponseUri(SPUrlZone.Default).ToString + "|Site" + "|" + "VirtualServer"
                TargetTree.BeginInvoke(objAppendNode, topNode, oTreeView, "")

                Me.Cursor = Cursors.Default
            End If
            If Not objCentralAdmin Is Nothing Then
                objCentralAdmin = Nothing
            End If

            If Not objWebApps Is Nothing Then
                objWebApps = Nothing
            End If
            If Not oTreeView Is Nothing Then
                oTreeView = Nothing
            End If
            oSPWebService = Nothing
        End If
        TargetTree.Refresh()
        ' Nodes(0) is the machine node. Its Tag starts with "Root", so the expand this raises is
        ' ignored by ProcessStart rather than reloading anything.
        TargetTree.Nodes(0).Expand()

        Exit Sub

' Resume Next continues with the statement after the one that failed.
EH:
        ErrorLog.ActiveErrorLogWriter.WriteToLog("frmConnect ", "LoadWebApplications()", Err.Number & vbTab & Err.Description)
        Resume Next

    End Sub

    ''' <summary>
    ''' Given a web application URL, replaces parentnode's children with one node per site
    ''' collection. The label is the last URL segment when the Name radio is checked, otherwise the
    ''' root web's title. The Tag "url|SubSite|Site" sends expansion to LoadSubsites2 and lets
    ''' selection match Site scope.
    ''' </summary>
    Public Sub LoadTopLevelSites(ByVal strCurrentnode As String, ByVal parentnode As TreeNode)

        On Error GoTo EH:

        Me.Cursor = Cursors.WaitCursor
        blnStop = False

        processStatusUpdater.OnProcessStatusUpdate("Connecting to SharePoint...", 0)

        Dim objAppendNode As New NodeAddCallback(AddressOf AddTreeNode)
        Dim objWebApp As SPWebApplication = Nothing
        Dim objSiteCol As SPSiteCollection = Nothing
        Dim strSiteName As String = ""
        Dim oTreeView As TreeNode = Nothing
        Dim cntSite As SPSite

        xintProgressValue = 0.0
        ' The URL is the first field of the web application node's Tag.
        objWebApp = SPWebApplication.Lookup(New Uri(strCurrentnode))

        If Not objWebApp Is Nothing Then
            objSiteCol = objWebApp.Sites
            If Not objSiteCol Is Nothing Then
                'clear the default node before adding. 
                parentnode.Nodes.Clear()

                ' Suspends tree redraw for the loop; every exit path, including cancel, must reach
                ' EndUpdate.
                Me.TargetTree.BeginUpdate()
                For Each cntSite In objSiteCol
                    Dim oSiteWeb As SPWeb = Nothing
                    If processStatusUpdater.IsCancelRequested = True Then
                        processStatusUpdater.CancelProcess()
                        Me.TargetTree.EndUpdate()
                        Exit Sub
                    End If

                    If Not cntSite Is Nothing Then
                        oTreeView = Nothing

                        oSiteWeb = Nothing
                        ' The root web is opened only to read its title and is disposed straight
                        ' away.
                        oSiteWeb = cntSite.OpenWeb()
                        If Not oSiteWeb Is Nothing Then
                            strSiteName = oSiteWeb.Title
                            oSiteWeb.Dispose()
                            oSiteWeb = Nothing
                        End If
                        xintProgressValue += 1

                        If NameRadio.Checked = True Then
                            ' Mid is 1-based and LastIndexOf is 0-based, so adding 2 starts just
                            ' after the last slash. For "a/b", LastIndexOf gives 1 and Mid(url, 3)
                            ' gives "b".
                            oTreeView = New TreeNode(Mid(cntSite.Url, cntSite.Url.LastIndexOf("/") + 2))
                            ' Drops the last character of the web application URL, expected to be
                            ' a trailing slash, so the site collection at the application root
                            ' compares equal and is shown bold.
                            If Trim(Mid(strCurrentnode, 1, strCurrentnode.Length - 1)) = Trim(cntSite.Url) Then
                                oTreeView.NodeFont = New System.Drawing.Font(TargetTree.Font, FontStyle.Bold)
                            End If
                        Else
                            oTreeView = New TreeNode(strSiteName)
                            If Trim(Mid(strCurrentnode, 1, strCurrentnode.Length - 1)) = Trim(cntSite.Url) Then
                                oTreeView.NodeFont = New System.Drawing.Font(TargetTree.Font, FontStyle.Bold)
                            End If
                        End If


                        oTreeView.ImageIndex = 4
                        oTreeView.SelectedImageIndex = 4
                        oTreeView.ToolTipText = "URL: " & cntSite.Url & vbCrLf & "Title: " & strSiteName & vbCrLf & "Name: " & Mid(cntSite.Url, cntSite.Url.LastIndexOf("/") + 2)

                        oTreeView.Tag = cntSite.Url + "|" + "SubSite" + "|" + "Site"

                        ' For the listed audit labels no placeholder is added, so these site
                        ' collection nodes cannot be expanded further.
                        Select Case Options.Label
                            Case "Audit - Page Visits", "Audit - Deleted Sites", "Audit - Deleted Lists", "Audit - Search", "Audit - Group Created", "Audit - Group Deleted", "Audit - Group Member Added", "Audit - Group Member Deleted", "Audit - Permissions Changed", "Audit - Permission Inheritance Changed", "Audit - Permission Level Added", "Audit - Permission Level Modified", "Audit - Permission Level Deleted"
                                'No need to search for the site and list containers after the root else the delay during the report generation will be little more.
                            Case Else
                                If flags >= 2 Then
                                    oTreeView.Nodes.Add("", "Searching...", 27, 27).ForeColor = Color.Blue
                                End If
                        End Select
                        TargetTree.BeginInvoke(objAppendNode, parentnode, oTreeView, "")
                        ' The percentage is handled over the collection count; 2 of 8 site
                        ' collections gives 25.
                        processStatusUpdater.OnProcessStatusUpdate(cntSite.Url, xintProgressValue / objSiteCol.Count * 100)
                        TargetTree.Refresh()
                        oTreeView = Nothing
                    End If

                    ' Each enumerated SPSite is disposed after use, whether or not a node was
                    ' built from it.
                    cntSite.Dispose()
                Next
                objSiteCol = Nothing
            End If
            TargetTree.EndUpdate()
            Me.Cursor = Cursors.Default
            objWebApp = Nothing
        End If

        GC.Collect()
        TargetTree.Refresh()
        Me.Cursor = Cursors.Default
        Exit Sub

EH:
        ErrorLog.ActiveErrorLogWriter.WriteToLog("frmConnect", "LoadTopLevelsites()", Err.Description)
        Resume Next
    End Sub


    ''' <summary>
    ''' Opens the web at strCurrentnode and lists its direct child webs under parentnode. Each child
    ''' gets the same "url|SubSite|Site" Tag, so expanding a subsite repeats this call one level
    ''' down. When flags is above 2, the web's own lists are then added under the same parent by
    ''' LoadLists3.
    ''' </summary>
    Public Sub LoadSubsites2(ByVal strCurrentnode As String, ByVal parentnode As TreeNode)
        On Error GoTo EH:

        Me.Cursor = Cursors.WaitCursor
        blnStop = False
        processStatusUpdater.OnProcessStatusUpdate("Connecting to SharePoint...", 0)
        Dim objAppendNode As New NodeAddCallback(AddressOf AddTreeNode)

        xintProgressValue = 0.0
        ' SPSite built from a full URL, with OpenWeb() taking no arguments, yields the web at that
        ' URL rather than the site collection root.
        Dim cntRootSite As SPSite = New SPSite(strCurrentnode)
        Dim cntWeb As SPWeb = cntRootSite.OpenWeb()
        If Not cntWeb Is Nothing Then
            Dim cntws As SPWebCollection = cntWeb.Webs()
            If Not cntws Is Nothing Then
                parentnode.Nodes.Clear()

                For Each cntwebs As SPWeb In cntws

                    ' On cancel the current child web and the opened web and site are disposed
                    ' before returning.
                    If processStatusUpdater.IsCancelRequested = True Then
                        processStatusUpdater.CancelProcess()
                        cntwebs.Dispose()
                        cntWeb.Dispose()
                        cntRootSite.Dispose()
                        Me.Cursor = Cursors.Default
                        Exit Sub
                    End If

                    xintProgressValue += 1
                    Dim oTreeView As TreeNode
                    If NameRadio.Checked = True Then
                        oTreeView = New TreeNode(cntwebs.Name)
                    Else
                        oTreeView = New TreeNode(cntwebs.Title)
                    End If

                    oTreeView.ImageIndex = 4
                    oTreeView.SelectedImageIndex = 4
                    oTreeView.Tag = cntwebs.Url + "|" + "SubSite" + "|" + "Site"
                    oTreeView.ToolTipText = "URL: " & cntwebs.Url & vbCrLf & "Title: " & cntwebs.Title & vbCrLf & "Name: " & Mid(cntwebs.Url, cntwebs.Url.LastIndexOf("/") + 2)

                    If flags >= 2 Then
                        oTreeView.Nodes.Add("", "Searching...", 27, 27).ForeColor = Color.Blue
                    End If

                    TargetTree.BeginInvoke(objAppendNode, parentnode, oTreeView, "")

                    processStatusUpdater.OnProcessStatusUpdate(cntwebs.Url, xintProgressValue / cntws.Count * 100)

                    TargetTree.Refresh()
                    oTreeView = Nothing

                    ' Each child web from the enumeration is disposed once its node is built.
                    cntwebs.Dispose()

                Next

                cntws = Nothing
            End If
        End If

        ' Lists are added only at list scope with Order 3, the only case where
        ' SetTitleAndScopeLevel sets flags to 3.
        If flags > 2 Then
            LoadLists3(strCurrentnode, parentnode)
        End If

        If Not cntWeb Is Nothing Then
            cntWeb.Close()
            cntWeb.Dispose()
            cntWeb = Nothing
        End If
        If Not cntRootSite Is Nothing Then cntRootSite.Dispose()
        TargetTree.Refresh()
        Me.Cursor = Cursors.Default

        Exit Sub

' Unlike the other loaders, this handler has no Resume Next. It disposes the opened objects and
' falls through to End Sub, so the first error ends the load.
EH:
        ErrorLog.ActiveErrorLogWriter.WriteToLog("frmConnect", "LoadSubsites()", Err.Description)
        If Not cntWeb Is Nothing Then cntWeb.Dispose()
        If Not cntRootSite Is Nothing Then cntRootSite.Dispose()
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Appends one node per list of the web at strCurrentnode. The parent is cleared only when its
    ''' first child is the placeholder, so any other existing children are kept.
    ''' </summary>
    Public Sub LoadLists3(ByVal strCurrentnode As String, ByVal parentnode As TreeNode)
        On Error GoTo EH:

        Me.Cursor = Cursors.WaitCursor
        blnStop = False
        Dim cntList As SPList
        Dim cntLists As SPListCollection

        Dim objAppendNode As New NodeAddCallback(AddressOf AddTreeNode)

        Dim cntListSite As SPSite = New SPSite(strCurrentnode)
        Dim cntSubSite As SPWeb = cntListSite.OpenWeb()

        cntLists = cntSubSite.Lists
        xintProgressValue = 0.0

        If parentnode.Nodes.Count > 0 Then
            If parentnode.FirstNode.Text = "Searching..." Then
                parentnode.Nodes.Clear()
            End If
        End If

        For Each cntList In cntLists

            If processStatusUpdater.IsCancelRequested = True Then
                processStatusUpdater.CancelProcess()
                cntSubSite.Dispose()
                cntListSite.Dispose()
                Exit Sub
            End If

            xintProgressValue += 1
            Dim oTreeView As New TreeNode(cntList.Title)
            ' The list's BaseTemplate chooses the icon; the numeric cases are template ids
            ' compared directly. Every branch sets the same Tag "webUrl/rootFolderUrl|List|List".
            ' The third field enables OK at list scope, and the second matches no loader in
            ' ProcessStart, so list nodes never load children.
            Select Case cntList.BaseTemplate
                Case SPListTemplateType.Announcements
                    oTreeView.ImageIndex = 15
                    oTreeView.SelectedImageIndex = 15
                    oTreeView.Tag = cntList.ParentWeb.Url & "/" & cntList.RootFolder.Url + "|" + "List" + "|" + "List"
                Case SPListTemplateType.CustomGrid
                    oTreeView.ImageIndex = 30
                    oTreeView.SelectedImageIndex = 30
                    oTreeView.Tag = cntList.ParentWeb.Url & "/" & cntList.RootFolder.Url + "|" + "List" + "|" + "List"
                Case SPListTemplateType.Contacts
                    oTreeView.ImageIndex = 16
                    oTreeView.SelectedImageIndex = 16
                    oTreeView.Tag = cntList.ParentWeb.Url & "/" & cntList.RootFolder.Url + "|" + "List" + "|" + "List"
                Case SPListTemplateType.DiscussionBoard
                    oTreeView.ImageIndex = 24
                    oTreeView.SelectedImageIndex = 24
                    oTreeView.Tag = cntList.ParentWeb.Url & "/" & cntList.RootFolder.Url + "|" + "List" + "|" + "List"
                Case SPListTemplateType.DocumentLibrary
                    oTreeView.ImageIndex = 0
                    oTreeView.SelectedImageIndex = 0
                    oTreeView.Tag = cntList.ParentWeb.Url & "/" & cntList.RootFolder.Url + "|" + "List" + "|" + "List"
                Case SPListTemplateType.Events
                    oTreeView.ImageIndex = 18
                    oTreeView.SelectedImageIndex = 18
                    oTreeView.Tag = cntList.ParentWeb.Url & "/" & cntList.RootFolder.Url + "|" + "List" + "|" + "List"
                Case SPListTemplateType.GenericList
                    oTreeView.ImageIndex = 30
                    oTreeView.SelectedImageIndex = 30
                    oTreeView.Tag = cntList.ParentWeb.Url & "/" & cntList.RootFolder.Url + "|" + "List" + "|" + "List"
                Case 150
                    oTreeView.ImageIndex = 19
                    oTreeView.SelectedImageIndex = 19
                    oTreeView.Tag = cntList.ParentWeb.Url & "/" & cntList.RootFolder.Url + "|" + "List" + "|" + "List"
                Case 1100
                    oTreeView.ImageIndex = 19
                    oTreeView.SelectedImageIndex = 19
                    oTreeView.Tag = cntList.ParentWeb.Url & "/" & cntList.RootFolder.Url + "|" + "List" + "|" + "List"
                Case SPListTemplateType.Links
                    oTreeView.ImageIndex = 20
                    oTreeView.SelectedImageIndex = 20
                    oTreeView.Tag = cntList.ParentWeb.Url & "/" & cntList.RootFolder.Url + "|" + "List" + "|" + "List"
                Case SPListTemplateType.PictureLibrary
                    oTreeView.ImageIndex = 21
                    oTreeView.SelectedImageIndex = 21
                    oTreeView.Tag = cntList.ParentWeb.Url & "/" & cntList.RootFolder.Url + "|" + "List" + "|" + "List"
                Case SPListTemplateType.Survey
                    oTreeView.ImageIndex = 23
                    oTreeView.SelectedImageIndex = 23
                    oTreeView.Tag = cntList.ParentWeb.Url & "/" & cntList.RootFolder.Url + "|" + "List" + "|" + "List"
                Case SPListTemplateType.Tasks
                    oTreeView.ImageIndex = 23
                    oTreeView.SelectedImageIndex = 23
                    oTreeView.Tag = cntList.ParentWeb.Url & "/" & cntList.RootFolder.Url + "|" + "List" + "|" + "List"
                Case SPListTemplateType.UserInformation
                    oTreeView.ImageIndex = 7
                    oTreeView.SelectedImageIndex = 7
                    oTreeView.Tag = cntList.ParentWeb.Url & "/" & cntList.RootFolder.Url + "|" + "List" + "|" + "List"
                Case SPListTemplateType.WebPageLibrary
                    oTreeView.ImageIndex = 0
                    oTreeView.SelectedImageIndex = 0
                    oTreeView.Tag = cntList.ParentWeb.Url & "/" & cntList.RootFolder.Url + "|" + "List" + "|" + "List"
                Case SPListTemplateType.XMLForm
                    oTreeView.ImageIndex = 0
                    oTreeView.SelectedImageIndex = 0
                    oTreeView.Tag = cntList.ParentWeb.Url & "/" & cntList.RootFolder.Url + "|" + "List" + "|" + "List"
                Case 1301
                    oTreeView.ImageIndex = 29
                    oTreeView.SelectedImageIndex = 29
                    oTreeView.Tag = cntList.ParentWeb.Url & "/" & cntList.RootFolder.Url + "|" + "List" + "|" + "List"
                Case 2100
                    oTreeView.ImageIndex = 31
                    oTreeView.SelectedImageIndex = 31
                    oTreeView.Tag = cntList.ParentWeb.Url & "/" & cntList.RootFolder.Url + "|" + "List" + "|" + "List"
                Case Else
                    oTreeView.ImageIndex = 30
                    oTreeView.SelectedImageIndex = 30
                    oTreeView.Tag = cntList.ParentWeb.Url & "/" & cntList.RootFolder.Url + "|" + "List" + "|" + "List"
            End Select


            If Not oTreeView.Tag Is Nothing Then
                TargetTree.BeginInvoke(objAppendNode, parentnode, oTreeView, "")
                ' Progress is handled over the list count; 5 of 20 lists gives 25.
                processStatusUpdater.OnProcessStatusUpdate(oTreeView.Text, xintProgressValue / cntLists.Count * 100)
                TargetTree.Refresh()
            End If
            oTreeView = Nothing
        Next
        cntLists = Nothing
        If Not cntSubSite Is Nothing Then
            cntSubSite.Close()
            cntSubSite.Dispose()
            cntSubSite = Nothing
        End If
        If Not cntListSite Is Nothing Then cntListSite.Dispose()
        TargetTree.Refresh()
        Me.Cursor = Cursors.Default

        Exit Sub

' As in LoadSubsites2, the handler disposes and ends the method instead of resuming.
EH:
        ErrorLog.ActiveErrorLogWriter.WriteToLog("frmConnect", "LoadLists()", Err.Description)
        If Not cntSubSite Is Nothing Then cntSubSite.Dispose()
        If Not cntListSite Is Nothing Then cntListSite.Dispose()
        Me.Cursor = Cursors.Default


    End Sub

#End Region

#Region "Function-Set Title and Scope"

    ''' <summary>
    ''' Maps Options.Tooltip and Order to depth and caption: WEBAPPLICATION gives 1; SITE gives 1
    ''' for Order 1 and 2 for Orders 2–3; LIST gives 2 for Orders 1–2 and 3 for Order 3. Any other
    ''' pair leaves flags and the caption unchanged. This must run before the first load, since the
    ''' loaders read flags.
    ''' </summary>
    Public Sub SetTitleAndScopeLevel()

        On Error GoTo EH:

        Me.Cursor = Cursors.WaitCursor

        Select Case _options.Tooltip
            Case "WEBAPPLICATION"
                flags = 1
                Me.Text = "Select a SharePoint Web Application"
            Case "SITE"
                If _options.Order = 1 Then
                    flags = 1
                    Me.Text = "Select a SharePoint Web Application"
                ElseIf _options.Order = 2 Or _options.Order = 3 Then
                    flags = 2
                    Me.Text = "Select a SharePoint Site"
                End If
            Case "LIST"
                If _options.Order = 1 Or _options.Order = 2 Then
                    flags = 2
                    Me.Text = "Select a SharePoint Site"
                ElseIf _options.Order = 3 Then
                    flags = 3
                    Me.Text = "Select a SharePoint List"
                End If
        End Select

        ' The initial root build happens here only when the constructor was given firstLoad =
        ' True.
        If blnFirstLoad = True Then
            rbtTitle_Click(Me, Nothing)
        End If
        Me.Cursor = Cursors.Default

        Exit Sub
EH:
        ErrorLog.ActiveErrorLogWriter.WriteToLog("frmConnect", "SetTitleandScopeLevel()", Err.Description)
        Resume Next

    End Sub

#End Region

#Region "Checks if current user has permission to access site/site collection/web application"

    ''' <summary>
    ''' Opens the web at siteurl and requires the current user to hold both BrowseDirectories and
    ''' ViewPages there. It shows a message listing the needed rights when either is missing.
    ''' Returns True only when both are held. Any exception shows a message, is logged, and returns
    ''' False.
    ''' </summary>
    Public Function CheckPermission2(ByVal siteurl As String, ByVal TargetTitle As String) As Boolean
        On Error GoTo EH

        Dim flag As Boolean = True
        Dim openWeb As SPWeb
        Dim permissionMessage As String

        permissionMessage = vbCrLf & vbCrLf & "- Basic rights (View Pages, Browse Directories, Manage Lists) are enabled for the corresponding web application" & vbCrLf & "- Currently logged on user account has basic rights (View Pages, Browse Directories, Manage Lists) in the respective site"

        Dim permSite As SPSite = Nothing
        permSite = New SPSite(siteurl)
        openWeb = permSite.OpenWeb
        If Not openWeb Is Nothing Then
            ' The ViewPages check runs only after BrowseDirectories passes; failing either one
            ' clears the flag.
            If Not openWeb.DoesUserHavePermissions(SPBasePermissions.BrowseDirectories) Then
                flag = False
            ElseIf Not openWeb.DoesUserHavePermissions(SPBasePermissions.ViewPages) Then
                flag = False
            End If

            If Not openWeb Is Nothing Then
                openWeb.Close()
                openWeb.Dispose()
                openWeb = Nothing
            End If
            permSite.Dispose()
            If flag = False Then
                MsgBox("Unable to connect to '" & siteurl & "'. Please ensure the following:" & permissionMessage, MsgBoxStyle.Exclamation, AppCore.AppEnvironment.AppInfo().ProductName)
            End If
            Return flag
        End If
        ' Reached only when OpenWeb returned Nothing. Exit Function then returns the Boolean
        ' default, False, so the node is treated as inaccessible.
        If Not permSite Is Nothing Then permSite.Dispose()
        Exit Function

EH:
        MsgBox(Err.Description & vbCrLf & vbCrLf & "Please ensure currently logged on user has permission to access the database.", MsgBoxStyle.Exclamation, AppCore.AppEnvironment.AppInfo().ProductName)
        ErrorLog.ActiveErrorLogWriter.WriteToLog("frmConnect", "CheckPermission()", Err.Description)
        If Not openWeb Is Nothing Then openWeb.Dispose()
        If Not permSite Is Nothing Then permSite.Dispose()
        Return False
    End Function

#End Region

#Region "Threading Functions"
    ''' <summary>
    ''' Signature shared with AddTreeNode so loaders can queue node additions through
    ''' TargetTree.BeginInvoke.
    ''' </summary>
    Public Delegate Sub NodeAddCallback(ByVal selectedNode As TreeNode, ByVal newNode As TreeNode, ByVal topNode As String)
    ''' <summary>
    ''' With topNode "Root" the new node is added at the tree's top level; otherwise it goes under
    ''' selectedNode. A Nothing newNode, or a Nothing selectedNode outside the root case, adds
    ''' nothing. Errors are shown in a message box instead of propagating.
    ''' </summary>
    Public Sub AddTreeNode(ByVal selectedNode As TreeNode, ByVal newNode As TreeNode, ByVal topNode As String)
        Try
            If Not newNode Is Nothing Then
                If topNode = "Root" Then
                    TargetTree.Nodes.Add(newNode)
                ElseIf Not selectedNode Is Nothing Then
                    selectedNode.Nodes.Add(newNode)
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, DatabaseManager.ApplicationTitle)
        End Try
    End Sub

#End Region

#Region "Events"

    ''' <summary>
    ''' OK is enabled only from AfterSelect, so a node with a Tag is selected here. Its first field,
    ''' a URL, becomes the result.
    ''' </summary>
    Private Sub cmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OkButton.Click

        strAgreedNodes = Split(TargetTree.SelectedNode.Tag, "|")

        SelectedUrl = strAgreedNodes(0)
        ErrorLog.ActiveErrorLogWriter.WriteToLog("frmConnect", "URL", SelectedUrl.ToString)
        strAgreedNodes = Nothing
        DialogResult = DialogResult.OK


    End Sub

    Private Sub Timer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PollTimer.Tick
        On Error GoTo EH
        ' The timer disables itself first, so each time it is enabled it triggers exactly one root
        ' load.
        PollTimer.Enabled = False
        processStatusUpdater.StartProcess(Nothing, "Root", Nothing)
        Exit Sub

EH:
        ErrorLog.ActiveErrorLogWriter.WriteToLog("frmConnect", "Timer_Tick()", Err.Description)
        Resume Next
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelButton.Click
        DialogResult = DialogResult.Cancel
    End Sub

    ''' <summary>
    ''' OK is disabled while children load. The expanded node is passed as ProcessStartInfo with an
    ''' empty process name, so ProcessStart takes its Tag-driven branch.
    ''' </summary>
    Private Sub Tree_Expand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TargetTree.AfterExpand
        OkButton.Enabled = False
        processStatusUpdater.StartProcess(Nothing, "", e.Node)
    End Sub

    ''' <summary>
    ''' Both radio buttons rebuild the whole tree from the root so every label switches between
    ''' title and name.
    ''' </summary>
    Private Sub rbtTitle_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TitleRadio.Click
        Me.Cursor = Cursors.WaitCursor
        processStatusUpdater.StartProcess(Nothing, "Root", Nothing)
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub rbtName_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NameRadio.Click
        Me.Cursor = Cursors.WaitCursor
        processStatusUpdater.StartProcess(Nothing, "Root", Nothing)
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' SetTitleAndScopeLevel runs first so flags and the caption are set before any load it may
    ''' start. OK starts disabled until a matching node is selected.
    ''' </summary>
    Private Sub Form_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        SetTitleAndScopeLevel()
        TitleRadio.Checked = True
        OkButton.Enabled = False

    End Sub

    ''' <summary>
    ''' Enables OK only when the node's third Tag field fits the scope in Options. For example,
    ''' Tooltip "LIST" with Order 3 accepts "…|List|List" nodes, while a site node tagged
    ''' "…|SubSite|Site" is refused. Under "WEBAPPLICATION", a "VirtualServer" node enables it.
    ''' </summary>
    Private Sub tvwTarget_AftSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TargetTree.AfterSelect
        On Error GoTo EH
        Dim choiceBoxSplitArray() As String = Nothing
        ' Nodes coloured red and the machine node, whose Tag starts with "Root", can never be
        ' chosen.
        If e.Node.ForeColor = Color.Red Or e.Node.Tag.ToString.StartsWith("Root") Then
            OkButton.Enabled = False
        ElseIf e.Node.Tag <> "" Then

            choiceBoxSplitArray = Split(e.Node.Tag, "|")
            If choiceBoxSplitArray(2) IsNot Nothing Then
                Select Case _options.Tooltip
                    Case "WEBAPPLICATION"
                        If choiceBoxSplitArray(2) = "VirtualServer" Then
                            OkButton.Enabled = True
                        End If
                    Case "SITE"
                        If choiceBoxSplitArray(2) = "VirtualServer" And _options.Order = 1 Then
                            OkButton.Enabled = True
                        ElseIf choiceBoxSplitArray(2) = "Site" And _options.Order = 2 Then
                            OkButton.Enabled = True
                        ElseIf choiceBoxSplitArray(2) = "Site" And _options.Order = 3 Then
                            OkButton.Enabled = True
                        Else
                            OkButton.Enabled = False
                        End If
                    Case "LIST"
                        If choiceBoxSplitArray(2) = "Site" And _options.Order = 1 Then
                            OkButton.Enabled = True
                        ElseIf choiceBoxSplitArray(2) = "Site" And _options.Order = 2 Then
                            OkButton.Enabled = True
                        ElseIf choiceBoxSplitArray(2) = "List" And _options.Order = 3 Then
                            OkButton.Enabled = True
                        Else
                            OkButton.Enabled = False
                        End If
                    Case Else
                        OkButton.Enabled = False
                End Select
            End If
            choiceBoxSplitArray = Nothing
        End If
        choiceBoxSplitArray = Nothing
        Exit Sub

EH:
        ErrorLog.ActiveErrorLogWriter.WriteToLog("frmConnect", "Tree_AfterSelect()", Err.Description)
        Resume Next

    End Sub
    ''' <summary>
    ''' Focusing either radio button disables OK, since clicking one rebuilds the tree and drops the
    ''' current selection.
    ''' </summary>
    Private Sub NewMethod(ByVal sender As Object, ByVal e As System.EventArgs) Handles NameRadio.GotFocus, TitleRadio.GotFocus
        OkButton.Enabled = False
    End Sub

    ''' <summary>
    ''' Records the stop in blnStop and turns off CanCancel; the loaders themselves stop by polling
    ''' IsCancelRequested.
    ''' </summary>
    Private Sub processStatusUpdater_ProcessCancel(ByVal sender As Object, ByVal e As Pelvera.Office.Application.UI.ProcessCancelEventArgs) Handles processStatusUpdater.ProcessCancel
        blnStop = True
        processStatusUpdater.CanCancel = False
        e.Cancel = False
    End Sub

    ''' <summary>
    ''' "Root" rebuilds the tree: the machine node, a permission check, then LoadWebApplications3.
    ''' Any other name reads the expanded node's Tag. When its first field is a real URL and
    ''' CheckPermission2 passes, the second field picks LoadTopLevelSites ("Site") or LoadSubsites2
    ''' ("SubSite"). Other values load nothing.
    ''' </summary>
    Private Sub processStatusUpdater_ProcessStart(ByVal sender As Object, ByVal e As Pelvera.Office.Application.UI.ProcessStartEventArgs) Handles processStatusUpdater.ProcessStart
        On Error GoTo EH

        Dim objAppendNode As New NodeAddCallback(AddressOf AddTreeNode)

        Dim strTopName As String
        Dim appendNode As TreeNode = Nothing
        Dim strTitle As String
        Dim strpermissionErrorMessage As String = ""

        Select Case e.ProcessName
            Case "Root"
                TargetTree.Nodes.Clear()
                Me.Cursor = Cursors.WaitCursor
                appendNode = New TreeNode(System.Environment.MachineName)
                ' The first field "Root" makes the Tag branch below skip this node, and
                ' AfterSelect keeps OK disabled for it.
                appendNode.Tag = "Root" + "|" + System.Environment.MachineName + "|" + "Root"

                appendNode.ImageIndex = 8
                appendNode.SelectedImageIndex = 8
                appendNode.Nodes.Add("", "Searching...", 27, 27).ForeColor = Color.Blue
                ' The "Root" argument makes AddTreeNode add the node at the tree's top level,
                ' since there is no parent.
                Me.TargetTree.BeginInvoke(objAppendNode, Nothing, appendNode, "Root")
                appendNode.Expand()
                TargetTree.Refresh()
                Me.Cursor = Cursors.WaitCursor

                processStatusUpdater.OnProcessStatusUpdate("Checking user permission...")

                ' A non-empty result is shown as a warning, but loading continues either way.
                strpermissionErrorMessage = AppCore.AppEnvironment.CheckPermission()


                Me.Cursor = Cursors.Default
                'If User don't have permission MsgBox will pop Up
                If strpermissionErrorMessage <> "" Then
                    MsgBox(strpermissionErrorMessage, MsgBoxStyle.Exclamation, AppCore.AppEnvironment.AppInfo().ProductName)
                End If


                LoadWebApplications3(appendNode)
                Me.Cursor = Cursors.Default
            Case Else


                strAgreedNodes = Nothing
                Me.Cursor = Cursors.WaitCursor
                'Split the TreeNode Tag to root + scope level
                strAgreedNodes = Split(e.ProcessStartInfo.Tag, "|")

                strTopName = strAgreedNodes(0)
                strTitle = strAgreedNodes(1)
                TargetTree.Refresh()

                strAgreedNodes = Nothing

                ' Skips empty URLs and the machine node, whose first Tag field is "Root".
                If strTopName <> "" And strTopName <> "Root" Then

                    If CheckPermission2(strTopName, strTitle) Then

                        Select Case strTitle
                            Case "Site"
                                LoadTopLevelSites(strTopName, e.ProcessStartInfo)

                            Case "SubSite"
                                LoadSubsites2(strTopName, e.ProcessStartInfo)

                        End Select
                    Else
                        ' Without permission the placeholder children are removed, so the node
                        ' ends up empty instead of showing "Searching...".
                        e.ProcessStartInfo.Nodes.Clear()
                        Me.Cursor = Cursors.Default
                    End If
                End If


        End Select

        ' Focus returns to the tree after every load so the user can keep browsing with the
        ' keyboard.
        TargetTree.Focus()

        Me.Cursor = Cursors.Default
        Exit Sub
EH:
        ErrorLog.ActiveErrorLogWriter.WriteToLog("frmConnect", "processStatusUpdater_ProcessStart()", Err.Description)
        Resume Next
    End Sub

#End Region

End Class
