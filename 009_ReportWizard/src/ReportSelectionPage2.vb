' Shows a wizard page where the user picks a report from a tree that groups catalog reports by
' scope and lists saved custom reports, and it displays the chosen report's description and field
' list. On load, the tree is built from the report catalog and a custom report settings XML file.
' Selecting a node updates the description and fields panels and sets the shared DatabaseManager
' flags IsReportLoaded and IsExistingReport. When the wizard validates the page,
' DoesPageContainValidData3 reads those flags and the selected node to fill
' ReportManager.CurrentReport. It also checks the reports grid given to the constructor to decide
' whether export is enabled, so the selection handler must have run before validation.
Imports Microsoft.SharePoint
Imports System.Data.SqlClient
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.Window
Imports Microsoft.SharePoint.Administration
Imports System.IO

Imports Pelvera.Office.Application.Admin
Imports Pelvera.Office.Application.Logging
Imports Pelvera.ARKSP

#Region " PRReportSelectionPage "

''' <summary>
''' Wizard page whose validation writes its outcome into ReportManager.CurrentReport rather than
''' returning report details.
''' </summary>
Public Class ReportSelectionPage2
    Inherits UiFramework.WizardPageBase

#Region " Private Variables "
    ''' <summary>
    ''' Key of the report last accepted by validation: ReportPath for catalog reports,
    ''' OutputFileName for custom ones. Validation compares the current key against it so ReportData
    ''' rows are kept when the same report is chosen again and cleared when a different one is
    ''' chosen.
    ''' </summary>
    Private m_LastReportKey As String = ""
    Private m_EditMode As Boolean
    ''' <summary>
    ''' Grid supplied by the caller; DoesSelectedReportExist matches its first column against the
    ''' selected node's Tag.
    ''' </summary>
    Private m_ReportsGrid As DataGridView
#End Region

#Region " Constructor "

    ''' <summary>
    ''' InitializeComponent must run before anything touches the designer controls; the grid
    ''' reference is kept for the later lookup during validation.
    ''' </summary>
    Public Sub New(ByRef reportsGrid As DataGridView, ByVal editMode As Boolean)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        Me.m_EditMode = editMode

        Me.m_ReportsGrid = reportsGrid
    End Sub

#End Region

#Region " Wizard Events "

    Private Sub ReportSelectionPage_BeforeDisplay(ByVal page As UiFramework.WizardPageBase) Handles MyBase.BeforeDisplay
        ' An empty ReportPath means no report is set up yet, so the shared loaded flag is reset
        ' before the page is shown.
        If ReportManager.CurrentReport.ReportPath = "" Then
            DatabaseManager.IsReportLoaded = False
        End If
    End Sub

#End Region

#Region " - Load Events"

    Private Sub ReportSelectionPage_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        LoadReports()
        ' Cleared after the tree is built so selections start out treated as catalog reports until
        ' a custom report node is picked.
        DatabaseManager.IsExistingReport = False
    End Sub

    ''' <summary>
    ''' Dispatches on node Tag: category nodes carry "... Reports" tags, the custom container
    ''' carries "Custom Reports", catalog leaves carry their scope ("Web Application", "Site" or
    ''' "List"), custom leaves carry their custom report name, and the root carries machine
    ''' information text. For example, selecting the Site category (Tag "Site Reports") shows the
    ''' category description and hides the fields panel.
    ''' </summary>
    Private Sub ReportTree_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles ReportTree.AfterSelect
        If e.Node.Tag.ToString = "Web Application Reports" Or e.Node.Tag.ToString = "Site Reports" Or e.Node.Tag.ToString = "List Reports" Then
            DescriptionTextBox.Text = AppCore.ReportCatalog.GetCategoryDescription(e.Node.Text)
            FieldsPanel.Visible = False
            DescriptionPanel.Dock = DockStyle.Fill
            SeparatorPanel.Visible = False

            DatabaseManager.IsReportLoaded = False
            DatabaseManager.IsExistingReport = False
        ElseIf e.Node.Tag.ToString = "Custom Reports" Then
            DescriptionTextBox.Text = "Lists the stored custom reports."

            FieldsPanel.Visible = False
            DescriptionPanel.Dock = DockStyle.Fill
            SeparatorPanel.Visible = False
            DatabaseManager.IsReportLoaded = False
        Else
            ' Custom report leaves are recognised by their parent's text; IsExistingReport is set
            ' before LoadReportFields because that method branches on it to choose where the
            ' fields come from.
            If ReportTree.SelectedNode.Parent IsNot Nothing Then
                If ReportTree.SelectedNode.Parent.Text = "Custom Reports" Then
                    DatabaseManager.IsExistingReport = True
                    Me.LoadReportFields(e.Node)
                Else
                    DatabaseManager.IsExistingReport = False
                    If e.Node.Tag.ToString = "Web Application" Or e.Node.Tag.ToString = "Site" Or e.Node.Tag.ToString = "List" Then
                        Me.LoadReportFields(e.Node)
                    Else
                        FieldsPanel.Visible = False
                        DescriptionPanel.Dock = DockStyle.Fill
                        SeparatorPanel.Visible = False
                        DatabaseManager.IsReportLoaded = False
                        ' Any other node just shows its Tag text as the description.
                        DescriptionTextBox.Text = e.Node.Tag.ToString
                    End If
                End If
            Else
                ' Nodes without a parent are the machine root and the Custom Reports container;
                ' the root ends up here and shows the server, user and OS text stored in its Tag.
                If e.Node.Tag.ToString = "Web Application" Or e.Node.Tag.ToString = "Site" Or e.Node.Tag.ToString = "List" Then
                    Me.LoadReportFields(e.Node)
                Else
                    FieldsPanel.Visible = False
                    DescriptionPanel.Dock = DockStyle.Fill
                    SeparatorPanel.Visible = False
                    DatabaseManager.IsReportLoaded = False
                    DescriptionTextBox.Text = e.Node.Tag.ToString
                End If
            End If
        End If
    End Sub
#Region "- Loading Reports"

    ''' <summary>
    ''' Builds a root node named after the machine with three category nodes beneath it, each filled
    ''' from a semicolon-separated name list sorted alphabetically, then adds custom reports. For
    ''' example, "Site B;Site A" yields children "Site A" then "Site B", each tagged "Site".
    ''' EndUpdate sits in Finally so the tree repaints even when loading fails.
    ''' </summary>
    Private Sub LoadReports()
        Try

            ReportTree.BeginUpdate()

            Dim childNode As TreeNode
            Dim categoryNode As TreeNode
            Dim index As Integer
            Dim reportNames As String()

            ' Create Main Node
            Dim rootNode As TreeNode = ReportTree.Nodes.Add(System.Environment.MachineName.ToString & " - Standard Reports")
            rootNode.ImageIndex = 0
            rootNode.SelectedImageIndex = 0
            ' This text is what the description box shows when the root node is selected.
            rootNode.Tag = "Server Name: " & System.Environment.MachineName.ToString & vbCrLf & vbCrLf & "Current user: " & System.Environment.UserDomainName & "\" & System.Environment.UserName & vbCrLf & vbCrLf & "OS Version: " & System.Environment.OSVersion.ToString()

            categoryNode = New TreeNode("Web Application")
            categoryNode.Tag = "Web Application Reports"
            categoryNode.NodeFont = New Font(ReportTree.Font, FontStyle.Regular)
            categoryNode.ImageIndex = 2
            categoryNode.SelectedImageIndex = 2

            Dim reportList As String
            reportList = AppCore.ReportCatalog.GetReportNames("Web Application")
            ' Split on an empty string would yield one empty element, so the check prevents a
            ' blank report node.
            If reportList <> "" Then
                reportNames = Split(reportList, ";")
                If Not reportNames Is Nothing Then
                    Array.Sort(reportNames)
                    For index = 0 To UBound(reportNames)
                        childNode = New TreeNode(reportNames(index))
                        childNode.Tag = "Web Application"
                        childNode.ImageIndex = 1
                        childNode.SelectedImageIndex = 1
                        categoryNode.Nodes.Add(childNode)
                    Next
                End If
            End If

            ' The category is attached only after its children are filled; the variables are then
            ' reset for the next category.
            rootNode.Nodes.Add(categoryNode)
            categoryNode = Nothing
            reportList = ""
            reportNames = Nothing

            categoryNode = New TreeNode("Site")
            categoryNode.Tag = "Site Reports"
            categoryNode.NodeFont = New Font(ReportTree.Font, FontStyle.Regular)
            categoryNode.ImageIndex = 3
            categoryNode.SelectedImageIndex = 3
            'Get Sites
            reportList = AppCore.ReportCatalog.GetReportNames("Site")
            If reportList <> "" Then
                reportNames = Split(reportList, ";")
                If Not reportNames Is Nothing Then
                    Array.Sort(reportNames)
                    For index = 0 To UBound(reportNames)
                        childNode = New TreeNode(reportNames(index))
                        childNode.Tag = "Site"
                        childNode.ImageIndex = 1
                        childNode.SelectedImageIndex = 1
                        categoryNode.Nodes.Add(childNode)
                    Next
                End If
            End If
            rootNode.Nodes.Add(categoryNode)
            categoryNode = Nothing
            reportList = ""
            reportNames = Nothing

            ' Add List Reports
            categoryNode = New TreeNode("List")
            categoryNode.Tag = "List Reports"
            categoryNode.NodeFont = New Font(ReportTree.Font, FontStyle.Regular)
            categoryNode.ImageIndex = 4
            categoryNode.SelectedImageIndex = 4

            reportList = AppCore.ReportCatalog.GetReportNames("List")
            If reportList <> "" Then
                reportNames = Split(reportList, ";")
                If Not reportNames Is Nothing Then
                    Array.Sort(reportNames)
                    For index = 0 To UBound(reportNames)
                        childNode = New TreeNode(reportNames(index))
                        childNode.Tag = "List"
                        childNode.ImageIndex = 1
                        childNode.SelectedImageIndex = 1
                        categoryNode.Nodes.Add(childNode)
                    Next
                End If
            End If
            rootNode.Nodes.Add(categoryNode)

            ' The custom reports node is added at the top level of the tree as a sibling of the
            ' root, not beneath it.
            LoadCustomReports()

            rootNode.Expand()
            ReportTree.Select()

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ReportSelectionPage", "LoadReports()", ex.Message)
        Finally
            ReportTree.EndUpdate()
        End Try
    End Sub

    ''' <summary>
    ''' Builds a "Custom Reports" top-level node from the custom report settings XML file in the
    ''' local root folder. Each child's text is the custom name plus its scope, and its Tag is the
    ''' custom name, which later serves as the lookup key. For example, a row named "Weekly" whose
    ''' report has scope "Site" becomes "Weekly (Site Report)" with Tag "Weekly".
    ''' </summary>
    Private Sub LoadCustomReports()
        Dim customNode As TreeNode
        Dim settingsTable As DataTable
        Dim settingsSet As DataSet
        Dim hasCustomReports As Boolean = False

        customNode = New TreeNode

        settingsSet = New DataSet
        settingsTable = New DataTable("CustomReportSettings")

        Try
            customNode.Text = "Custom Reports"
            customNode.Tag = "Custom Reports"
            customNode.NodeFont = New Font(ReportTree.Font, FontStyle.Regular)
            customNode.ImageIndex = 10
            customNode.SelectedImageIndex = 10

            settingsSet.Tables.Add(settingsTable)

            ' The table schema is defined before ReadXml so the file's data loads into the
            ' expected columns.
            AppCore.ReportCatalog.GetReportCustomReportSettingsStructure(settingsTable)

            ' Without the file, hasCustomReports stays False and no custom node is added.
            If File.Exists(AppCore.AppEnvironment.LocalRootFolderPath & "\ARKSPSettings\CustomReportSettings.xml") Then
                settingsSet.ReadXml(AppCore.AppEnvironment.LocalRootFolderPath & "\ARKSPSettings\CustomReportSettings.xml")
                settingsTable = settingsSet.Tables("CustomReportSettings")

                If Not settingsTable Is Nothing Then
                    For Each settingsRow As DataRow In settingsTable.Rows
                        ' Set for every row, including rows whose name is null and which therefore
                        ' get no child node.
                        hasCustomReports = True

                        If Not IsDBNull(settingsRow.Item("Custom Report Name")) Then
                            customNode.Nodes.Add(settingsRow.Item("Custom Report Name") & " (" & ReportManager.GetReportScope(settingsRow.Item("Report Name")) & " Report)")

                            customNode.Nodes.Item(customNode.Nodes.Count - 1).Tag = settingsRow.Item("Custom Report Name")
                            customNode.Nodes.Item(customNode.Nodes.Count - 1).ImageIndex = 13
                            customNode.Nodes.Item(customNode.Nodes.Count - 1).SelectedImageIndex = 13
                        End If
                    Next
                    settingsTable = Nothing
                End If
            End If

            If hasCustomReports = True Then
                ReportTree.Nodes.Add(customNode)
            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ReportSelectionPage", "LoadCustomReports()", ex.Message)
        Finally
            customNode = Nothing
        End Try
    End Sub

#End Region

#Region "- Load Report Fields"

#Region " Function - Load Report Fields "

    ''' <summary>
    ''' Catalog reports take their description and fields from the catalog, looked up by scope (Tag)
    ''' and report name (Text). Custom reports get them from GetCustomReportSettings2, which returns
    ''' the description and fills reportPath, fieldsText and the criteria by reference. Both paths
    ''' end with a pipe-separated field list that becomes one node per non-blank entry.
    ''' </summary>
    Private Sub LoadReportFields(ByRef selectedNode As TreeNode)
        Dim index As Integer
        Dim fieldsText As String = ""
        Dim fieldNames As String()
        Dim reportPath As String = ""
        Try
            Me.Cursor = Cursors.WaitCursor

            'Don't remove this check it is used while loading a report from check list
            If Not selectedNode Is Nothing Then
                FieldsTree.Nodes.Clear()
                If Not DatabaseManager.IsExistingReport Then
                    DescriptionTextBox.Text = AppCore.ReportCatalog.GetReportDescription(selectedNode.Tag.ToString, selectedNode.Text)
                Else
                    ' The custom lookup uses the tree's current selection rather than the
                    ' selectedNode parameter.
                    DescriptionTextBox.Text = DatabaseManager.GetCustomReportSettings2(ReportTree.SelectedNode.Tag.ToString, reportPath, fieldsText, DatabaseManager.CriteriaText)
                    ' Custom field lists are line-separated; converting them to pipes matches the
                    ' catalog format, so "Title" CRLF "Created" becomes "Title|Created" and yields
                    ' two nodes.
                    fieldsText = fieldsText.Replace(vbCrLf, "|")
                    DatabaseManager.SelectedFieldsText = fieldsText
                    ReportManager.CurrentReport.ReportPath = reportPath
                End If
                FieldsPanel.Visible = True
                DescriptionPanel.Dock = DockStyle.Top
                SeparatorPanel.Visible = True

                FieldsTree.BeginUpdate()
                FieldsTree.Nodes.Clear()

                ' Only catalog reports fetch fields here; for custom reports fieldsText already
                ' holds the converted list.
                If Not DatabaseManager.IsExistingReport Then
                    fieldsText = AppCore.ReportCatalog.GetReportFields(selectedNode.Tag.ToString, selectedNode.Text, True)
                End If

                If fieldsText <> "" Then
                    fieldNames = Split(fieldsText, "|")
                    If Not fieldNames Is Nothing Then
                        For index = 0 To UBound(fieldNames)
                            ' Skips blank entries, such as the empty piece left by a trailing
                            ' pipe.
                            If Trim(fieldNames(index)) <> "" Then
                                Me.FieldsTree.Nodes.Add(fieldNames(index))
                            End If
                        Next
                    End If
                End If

                FieldsTree.ExpandAll()

                FieldsTree.EndUpdate()
            End If

            Me.Cursor = Cursors.Default

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ReportSelectionPage", "LoadReportFields()", ex.Message)
            ' Ends the tree update and restores the cursor on failure too, since the normal path
            ' that does this was skipped.
            FieldsTree.EndUpdate()
            Me.Cursor = Cursors.Default
        End Try
    End Sub
#End Region

#End Region
#End Region

#Region " Functions "

#Region " DoesSelectedReportExist? "

    ''' <summary>
    ''' Scans the grid for a row whose first cell equals the selected node's Tag. That Tag is the
    ''' scope for catalog leaves and the custom name for custom leaves. On the first match,
    ''' CurrentReport is replaced with settings read from that row. Any error yields False.
    ''' </summary>
    Private Function DoesSelectedReportExist() As Boolean

        Dim bReportExists As Boolean = False

        Try
            Dim gridRow As DataGridViewRow

            For Each gridRow In Me.m_ReportsGrid.Rows
                If gridRow.Cells(0).Value = Me.ReportTree.SelectedNode.Tag.ToString Then
                    bReportExists = True

                    ReportManager.CurrentReport = ReportManager.ReadReportSettingsFromGrid(m_ReportsGrid, gridRow.Index, True)

                    Exit For
                End If
            Next

        Catch ex As Exception
            bReportExists = False
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ReportSelectionPage", "DoesSelectedReportExist()", ex.Message)
        End Try

        Return bReportExists
    End Function

#End Region

    ''' <summary>
    ''' Runs in two phases. The first decides validity: nodes without a parent fail, catalog
    ''' selections fail on category or container text, and custom selections pass. The second warns
    ''' about reports that need IIS logs without failing them, then fills CurrentReport for a valid
    ''' selection. For example, choosing "List Visits" with no IIS log directory configured shows
    ''' the notice but still passes.
    ''' </summary>
    Public Overrides Function DoesPageContainValidData3() As Boolean
        Dim bCheck As Boolean

        Try
            If Me.ReportTree.SelectedNode.Parent Is Nothing Then
                bCheck = False
                Exit Try
            End If

            ' In catalog mode, ReportName receives the scope from the Tag and ReportPath receives
            ' the report's display text.
            If Not DatabaseManager.IsExistingReport Then
                If ReportTree.SelectedNode.Text = "Web Application" Or ReportTree.SelectedNode.Text = "Site" Or ReportTree.SelectedNode.Text = "List" Or ReportTree.SelectedNode.Text = "Custom Reports" Then
                    bCheck = False
                Else
                    bCheck = True
                End If
            Else
                bCheck = True
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ReportSelectionPage", "DoesPageContainValidData()", ex.Message)
            bCheck = False
        End Try

        Try
            If Me.ReportTree.SelectedNode.Text = "Site User Logon" Or Me.ReportTree.SelectedNode.Text = "List Visits" Or Me.ReportTree.SelectedNode.Text = "Page Visits" Or Me.ReportTree.SelectedNode.Text = "Last Deleted Items (Library only)" Then
                If Not AppCore.AppEnvironment.IsIISLogDirectoryConfigured() Then
                    MsgBox("This report [Report Name: " & Me.ReportTree.SelectedNode.Text & "] requires IIS log file directories to be configured to collect data. IIS log file directories are not configured yet." & vbNewLine & " To configure, Go to Tools->IIS Log Files Directory.", MsgBoxStyle.Information, AppCore.AppEnvironment.AppInfo().ProductName)
                End If
            End If

            If bCheck Then
                ' Get ReportType - To check whether Provided Report Path in xml file Exists
                If Not DatabaseManager.IsExistingReport Then
                    ReportManager.CurrentReport.ReportName = Me.ReportTree.SelectedNode.Tag.ToString
                    ReportManager.CurrentReport.ReportPath = Me.ReportTree.SelectedNode.Text
                    If m_LastReportKey <> ReportManager.CurrentReport.ReportPath Then
                        ReportManager.CurrentReport.ReportData.Rows.Clear()
                    End If
                    m_LastReportKey = ReportManager.CurrentReport.ReportPath
                Else
                    ReportManager.CurrentReport.OutputFileName = Me.ReportTree.SelectedNode.Tag.ToString
                    ' ReportPath was set by LoadReportFields when the custom node was selected;
                    ' ReportName is derived from that path's scope.
                    ReportManager.CurrentReport.ReportName = ReportManager.GetReportScope(ReportManager.CurrentReport.ReportPath)
                    If m_LastReportKey <> ReportManager.CurrentReport.OutputFileName Then
                        ReportManager.CurrentReport.ReportData.Rows.Clear()
                    End If
                    m_LastReportKey = ReportManager.CurrentReport.OutputFileName
                End If
                ' Runs after the names are set, so the table properties reflect the chosen report.
                ReportManager.SetReportTableProperties2(ReportManager.CurrentReport.ReportData)


                If Not DatabaseManager.IsExistingReport Then
                    ReportManager.SkipScopeAndUrlPage(ReportTree.SelectedNode.Text, ReportTree.SelectedNode.Tag.ToString)
                Else
                    ReportManager.SkipScopeAndUrlPage(ReportManager.CurrentReport.ReportPath, ReportManager.CurrentReport.ReportName)
                End If

                ' Export is enabled only when the grid holds a matching row; a match also replaces
                ' CurrentReport as described above.
                ReportManager.IsExportEnabled = DoesSelectedReportExist()
                bCheck = True
            End If

            ' Also reached when the first phase threw, since that catch sets bCheck to False; an
            ' exception in this second block returns False without the message.
            If Not bCheck Then
                MsgBox("Select a valid report.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, DatabaseManager.ApplicationTitle)
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ReportSelectionPage", "DoesPageContainValidData()", ex.Message)
            Return False
        End Try

        Return bCheck
    End Function

    ''' <summary>
    ''' Adds nothing beyond the base class page state setup.
    ''' </summary>
    Public Overrides Sub InitializePageState()

        MyBase.InitializePageState()

    End Sub

#End Region

End Class
#End Region
