' Builds and drives a wizard page where the user picks one report from a tree, then records that
' choice for later steps. On load, a root node for the machine gets three category nodes ("Web
' Application", "Site", "List"), each filled with sorted report names from the report catalog.
' Each node's Tag marks what kind of node it is. Selecting a node uses that Tag to show either a
' description alone or a description with the report's field list. When the wizard checks the
' page, the chosen title and type are copied into the report window's default options, and
' saved-state flags are reset if the report changed.
Imports Pelvera.Office.Application.Logging

Partial Public Class ReportSelectionPage
    Inherits UiFramework.WizardPageBase


    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub


    ''' <summary>
    ''' Puts keyboard focus on the report tree each time the wizard shows this page.
    ''' </summary>
    Private Sub OnShownEvent(ByVal sender As UiFramework.WizardPageBase) Handles MyBase.OnShown
        ReportTree.Focus()
    End Sub

    Private Sub LoadEvent(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        LoadReports()
    End Sub

#Region "Member Variables"
    ''' <summary>
    ''' Title of the last report accepted by IsSelectionValid; it starts empty, so the first
    ''' accepted report always counts as a change.
    ''' </summary>
    Private previousSelectedNode As String = ""
#End Region

    ''' <summary>
    ''' Tags set in LoadReports decide the branch: "... Reports" marks a category node, the bare
    ''' category name marks a report leaf, and anything else is the root, whose Tag holds the server
    ''' summary text.
    ''' </summary>
    Private Sub ReportTree_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles ReportTree.AfterSelect
        If e.Node.Tag.ToString() = "Web Application Reports" Or _
                e.Node.Tag.ToString() = "Site Reports" Or _
                e.Node.Tag.ToString() = "List Reports" Then
            ' Category node text such as "Site" is the key for the catalog's category description;
            ' hiding the fields panel lets the description fill the page.
            DescriptionBox.Text = AppCore.ReportCatalog.GetCategoryDescription(e.Node.Text)
            FieldsPanel.Visible = False
            DescriptionPanel.Dock = DockStyle.Fill
            SeparatorPanel.Visible = False
        ElseIf e.Node.Tag.ToString() = "Web Application" Or _
            e.Node.Tag.ToString() = "Site" Or _
            e.Node.Tag.ToString() = "List" Then
            ' For a report leaf, the Tag is its category and the Text is the report name, the pair
            ' LoadFields needs.
            LoadFields(e.Node.Tag.ToString(), e.Node.Text)
        Else
            FieldsPanel.Visible = False
            DescriptionPanel.Dock = DockStyle.Fill
            SeparatorPanel.Visible = False
            DescriptionBox.Text = e.Node.Tag.ToString
        End If
    End Sub


#Region "Methods"

    ''' <summary>
    ''' This function is used to add report menu
    ''' based on modes
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub LoadReports()
        Try
            ' Drawing is suspended while nodes are added; both the success path and the catch call
            ' EndUpdate, so the tree is never left frozen.
            ReportTree.BeginUpdate()

            Dim rootNode As TreeNode = ReportTree.Nodes.Add(System.Environment.MachineName.ToString() & " - Standard Reports")

            rootNode.ImageIndex = 0
            rootNode.SelectedImageIndex = 0
            ' This text appears in DescriptionBox when the root is selected, through the Else
            ' branch of ReportTree_AfterSelect.
            rootNode.Tag = "Server Name: " + System.Environment.MachineName.ToString() + vbCrLf + vbCrLf + "Current user: " + System.Environment.UserDomainName & "\" & System.Environment.UserName + vbCrLf + vbCrLf + "OS Version: " + System.Environment.OSVersion.ToString()

            Dim node As TreeNode
            Dim WebApps() As String
            Dim tempstring As String
            Dim nodeWebApp As New TreeNode("Web Application")

            nodeWebApp.Tag = "Web Application Reports"
            nodeWebApp.NodeFont = New Font(ReportTree.Font, FontStyle.Regular)
            nodeWebApp.ImageIndex = 2
            nodeWebApp.SelectedImageIndex = 2

            ' The catalog returns report names joined by ";". An empty result leaves the category
            ' node with no children, but the node is still added.
            tempstring = AppCore.ReportCatalog.GetReportNames("Web Application")

            If tempstring <> "" Then
                WebApps = Split(tempstring, ";")

                If Not WebApps Is Nothing Then

                    ' Sorting sets display order, so "Users;Audit" shows as Audit, then Users.
                    Array.Sort(WebApps)

                    Dim i As Integer
                    For i = 0 To UBound(WebApps)
                        node = New TreeNode(WebApps(i))
                        ' Each leaf's Tag is the bare category name, which is what
                        ' ReportTree_AfterSelect and IsSelectionValid later read as the report
                        ' type.
                        node.Tag = "Web Application"
                        node.ImageIndex = 1
                        node.SelectedImageIndex = 1
                        nodeWebApp.Nodes.Add(node)
                    Next

                End If
            End If
            rootNode.Nodes.Add(nodeWebApp)
            nodeWebApp = Nothing
            tempstring = ""
            WebApps = Nothing

            ' Same steps as the web application block, with image 3 and the "Site" tags.
            Dim SiteReportNode As New TreeNode("Site")
            SiteReportNode.Tag = "Site Reports"
            SiteReportNode.NodeFont = New Font(ReportTree.Font, FontStyle.Regular)
            SiteReportNode.ImageIndex = 3
            SiteReportNode.SelectedImageIndex = 3

            tempstring = AppCore.ReportCatalog.GetReportNames("Site")

            If tempstring <> "" Then
                WebApps = Split(tempstring, ";")

                If Not WebApps Is Nothing Then

                    Array.Sort(WebApps)

                    Dim i As Integer
                    For i = 0 To UBound(WebApps)
                        node = New TreeNode(WebApps(i))
                        node.Tag = "Site"
                        node.ImageIndex = 1
                        node.SelectedImageIndex = 1
                        SiteReportNode.Nodes.Add(node)
                    Next

                End If
            End If
            rootNode.Nodes.Add(SiteReportNode)
            SiteReportNode = Nothing
            tempstring = ""
            WebApps = Nothing

            ' Same steps again for lists, with image 4 and the "List" tags.
            Dim ListReportNode As New TreeNode("List")
            ListReportNode.Tag = "List Reports"
            ListReportNode.NodeFont = New Font(ReportTree.Font, FontStyle.Regular)
            ListReportNode.ImageIndex = 4
            ListReportNode.SelectedImageIndex = 4

            tempstring = AppCore.ReportCatalog.GetReportNames("List")

            If tempstring <> "" Then
                WebApps = Split(tempstring, ";")

                If Not WebApps Is Nothing Then

                    Array.Sort(WebApps)

                    Dim i As Integer
                    For i = 0 To UBound(WebApps)
                        node = New TreeNode(WebApps(i))
                        node.Tag = "List"
                        node.ImageIndex = 1
                        node.SelectedImageIndex = 1
                        ListReportNode.Nodes.Add(node)
                    Next

                End If
            End If
            rootNode.Nodes.Add(ListReportNode)

            ' Only the root is expanded, so the three categories show while their reports stay
            ' collapsed.
            rootNode.Expand()
            ReportTree.Select()
            ReportTree.EndUpdate()
        Catch ex As Exception
            ' Any failure is logged and the tree is left with whatever nodes were added before the
            ' error.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("CRReportSelectionPage", "LoadReports()", ex.Message)
            ReportTree.EndUpdate()
        End Try
    End Sub

    ''' <summary>
    ''' This method is used to gettting setting node
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub LoadFields(ByVal strtype As String, ByVal strname As String)
        Try
            Me.Cursor = Cursors.WaitCursor

            ' If either argument is empty, the panels and description stay unchanged and only the
            ' cursor is reset.
            If strtype <> "" And strname <> "" Then
                FieldsTree.Nodes.Clear()
                DescriptionBox.Text = AppCore.ReportCatalog.GetReportDescription(strtype, strname)
                FieldsPanel.Visible = True
                ' Docking the description to the top leaves room below for the visible fields
                ' panel.
                DescriptionPanel.Dock = DockStyle.Top
                SeparatorPanel.Visible = True
                FieldsTree.BeginUpdate()
                FieldsTree.Nodes.Clear()
                Dim strfields As String
                ' The fields come back as one string separated by "|". For "Name| |Size", the
                ' blank middle entry is dropped by the Trim check, which leaves two flat nodes.
                strfields = AppCore.ReportCatalog.GetReportFields(strtype, strname, True)
                If strfields <> "" Then
                    Dim splitList() As String
                    Dim i As Integer
                    splitList = Split(strfields, "|")
                    If Not splitList Is Nothing Then
                        For i = 0 To UBound(splitList)
                            If Trim(splitList(i)) <> "" Then
                                FieldsTree.Nodes.Add(splitList(i))
                            End If
                        Next
                    End If
                End If
                FieldsTree.ExpandAll()
                FieldsTree.EndUpdate()
            End If
            ' The wait cursor is reset on both the normal and the error path.
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("CRReportSelectionPage", "LoadReports()", ex.Message)
            FieldsTree.EndUpdate()
            Me.Cursor = Cursors.Default
        End Try
    End Sub

#End Region

#Region "Overriden Methods"
    ''' <summary>
    ''' Rejects three cases: no selection, a node whose text is a category name, and the root, which
    ''' has no parent. Only report leaves pass.
    ''' </summary>
    Public Overrides Function IsSelectionValid() As Boolean
        Dim boolValidate As Boolean
        If ReportTree.SelectedNode Is Nothing OrElse (ReportTree.SelectedNode.Text = "Web Application" Or _
                 ReportTree.SelectedNode.Text = "Site" Or _
                 ReportTree.SelectedNode.Text = "List") Then
            boolValidate = False
        Else
            If ReportTree.SelectedNode.Parent Is Nothing Then
                boolValidate = False
            Else
                boolValidate = True
            End If
        End If


        Try
            If boolValidate Then
                ReportWindow.DefaultOptions.ReportTitle = ReportTree.SelectedNode.Text
                ReportWindow.DefaultOptions.ReportType = ReportTree.SelectedNode.Tag.ToString()
                ' Picking "A", leaving and picking "A" again keeps IsScheduleSaved True. Switching
                ' to "B" sets it False.
                If previousSelectedNode <> ReportWindow.DefaultOptions.ReportTitle Then
                    DatabaseManager.IsScheduleSaved = False
                Else
                    DatabaseManager.IsScheduleSaved = True
                End If
                previousSelectedNode = ReportWindow.DefaultOptions.ReportTitle
                boolValidate = True
            End If
            If Not boolValidate Then
                MsgBox("Select a valid report.", MsgBoxStyle.Exclamation, AppCore.AppEnvironment.AppInfo().ApplicationName)
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("CRReportSelectionPage", "LoadReports()", ex.Message)
            Return False
        End Try

        ' This runs even when the selection was rejected. When the report changed, the stored
        ' columns and filter settings are cleared so they do not carry over from another report.
        If Not DatabaseManager.IsScheduleSaved Then
            DatabaseManager.IsTaskSaved = False
            ReportWindow.DefaultOptions.SelectedColumns = ""
            ReportWindow.DefaultOptions.FilterSettings = ""
        Else
            DatabaseManager.IsTaskSaved = True
        End If

        Return boolValidate
    End Function


    ''' <summary>
    ''' Adds nothing beyond the base page's leave behavior.
    ''' </summary>
    Public Overrides Sub OnLeavePage()
        MyBase.OnLeavePage()
    End Sub

#End Region

End Class
