' Shows a three-level report tree (root, categories, reports) as a wizard page, describes
' whichever node is picked, and lists a picked report's fields in a second tree. Initialize2
' builds the tree, then either restores the node kept in AppEnvironment.SelectedReportNode or
' selects the first report of the first category. Picking a report fills FieldsTree, writes the
' category tag and report name into the shared RecordState, stores the node globally and clears
' DatabaseManager.IsReportLoaded. ValidatePage lets the wizard advance only from a report node,
' and blocks four named reports while no IIS log directory is configured.
Imports System.Windows.Forms
Imports Pelvera.Office.Application.Logging
Imports AppCore

Public Class ReportSelectionPage3
    Inherits UiFramework.WizardPageBase

    '-- Declarations
    Private mRecordState As RecordState

#Region " Windows Form Designer Generated Code "

    ''' <summary>
    ''' The RecordState kept here is later given the category tag (Tooltip) and report name (Label)
    ''' on every report selection, and Context hands it back.
    ''' </summary>
    Public Sub New(ByVal oRecordState As RecordState)
        MyBase.New()

        mRecordState = oRecordState

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub

    Public Overrides Sub Initialize2()
        ' With Resume Next in the handler, a failing step is logged and the next statement still
        ' runs; for an empty tree each Nodes(0) access below fails and is logged on its own.
        On Error GoTo ErrHandler

        MyBase.Initialize2()

        '-- Set tree view properties
        Dim oReportSelectionTreeViewManager As New ReportTreeBuilder
        oReportSelectionTreeViewManager.LoadAllTreeNodes2(ReportsTree, ReportIcons, False)

        '-- If there is already a selected node, then restore that node 
        If AppEnvironment.SelectedReportNode Is Nothing = False Then
            ' The tree was just rebuilt, so the old node is matched by its category index and text
            ' rather than reused.
            RestoreSelectedNode2(AppEnvironment.SelectedReportNode)
        Else
            ReportsTree.Nodes(0).Expand()
            ReportsTree.Nodes(0).Nodes(0).Expand()
            ReportsTree.Select()
            ' The path is root, then first category, then its first report; setting SelectedNode
            ' raises AfterSelect, which fills the fields and records the report.
            ReportsTree.Nodes(0).Nodes(0).TreeView.SelectedNode = ReportsTree.Nodes(0).Nodes(0).Nodes(0)
        End If

        Exit Sub
ErrHandler:
        Dim oErrorLog As ErrorLog
        oErrorLog = ErrorLog.ActiveErrorLogWriter
        oErrorLog.WriteToLog("ReportSelectionPage", "Initialize()", Err.Number & vbTab & Err.Description)
        Resume Next
    End Sub
    Public Overrides Function ValidatePage() As Boolean
        If Not MyBase.ValidatePage() Then
            Return False
        End If

        ' Depth decides validity: only a node with both a parent and a grandparent is a report, so
        ' the root and the categories are rejected.
        If ReportsTree.SelectedNode Is Nothing OrElse ReportsTree.SelectedNode.Parent Is Nothing OrElse _
           ReportsTree.SelectedNode.Parent.Parent Is Nothing Then
            MessageBox.Show("Select a valid report", AppEnvironment.AppInfo.Title, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        Else
            '-- Don't allow go to next page if IIS log files directories
            '   aren't configured.
            If ReportsTree.SelectedNode.Text = "Site User Logon" Or ReportsTree.SelectedNode.Text = "List Visits" Or _
               ReportsTree.SelectedNode.Text = "Page Visits" Or ReportsTree.SelectedNode.Text = "Last Deleted Items (Library only)" Then
                If AppEnvironment.IsIisLogDirectoryConfigured() = False Then
                    MsgBox("This report [Report Name: " & ReportsTree.SelectedNode.Text & "] requires IIS log file directories to be configured to collect data. IIS log file directories are not configured yet." & _
                    vbCrLf & " To configure, Go to Tools->IIS Log Files Directory." & vbCrLf & _
                    "Select another report to run or configure IIS Log Files Directory to run this report.", MsgBoxStyle.Information, AppEnvironment.AppInfo.Title)
                    Return False
                End If
            End If
        End If

        Return True
    End Function
    Public Overrides Sub Deactivate()
        MyBase.Deactivate()
        '-- Since once selected report shouldn't be changed.
    End Sub
#End Region

    '-- Properties
    Public ReadOnly Property Context() As RecordState
        Get
            Return mRecordState
        End Get
    End Property

#Region "Methods"

    '-- Treeview Functions

    Private Sub ReportsTree_BeforeCollapse(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles ReportsTree.BeforeCollapse
        ' Only the root cancels collapsing, so it stays expanded while categories can still fold.
        If e.Node.Parent Is Nothing Then
            e.Cancel = True
        End If
    End Sub

    Private Sub ReportsTree_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles ReportsTree.AfterSelect
        On Error GoTo ErrHandler

        FieldsTree.Nodes.Clear()
        Dim strCategoryTag As String = ""
        ' Each depth has its own branch: at the root the description is the node's Tag itself.
        If e.Node.Parent Is Nothing Then
            DescriptionLabel.Text = CStr(e.Node.Tag)
            FieldsPanel.Visible = False
            DescriptionPanel.Dock = DockStyle.Fill
            SeparatorPanel.Visible = False
        ElseIf e.Node.Parent.Parent Is Nothing Then
            ' A category is described by looking up its text; the fields area is hidden so the
            ' description fills the page.
            DescriptionLabel.Text = ReportCatalog.GetCategoryDescription(e.Node.Text)
            FieldsPanel.Visible = False
            DescriptionPanel.Dock = DockStyle.Fill
            SeparatorPanel.Visible = False
        Else
            ' A report is looked up by its category's Tag plus its own text, and the description
            ' is docked to the top to make room for the fields.
            DescriptionLabel.Text = ReportCatalog.GetReportDescription(CStr(e.Node.Parent.Tag), e.Node.Text)
            FieldsPanel.Visible = True
            DescriptionPanel.Dock = DockStyle.Top
            SeparatorPanel.Visible = True
            strCategoryTag = CStr(e.Node.Parent.Tag)
            FieldsTree.Nodes.Clear()
            ' The fields lookup uses the category's text, not its Tag as the description lookup
            ' does.
            FillTreeWithFields(e.Node.Parent.Text, strCategoryTag, False, e.Node.Text)
            mRecordState.Tooltip = strCategoryTag
            mRecordState.Label = e.Node.Text
            ' Kept globally so Initialize2 can reselect this report when the page is built again.
            AppEnvironment.SelectedReportNode = e.Node
            UpdateNavigation()
            ' Cleared on every report selection, including a repeat click on the same report.
            DatabaseManager.IsReportLoaded = False
        End If

        Exit Sub
ErrHandler:
        Dim oErrorLog As ErrorLog
        oErrorLog = ErrorLog.ActiveErrorLogWriter
        oErrorLog.WriteToLog("ReportSelectionPage", "Tv_Reports_AfterSelect()", Err.Number & vbTab & Err.Description)
        Resume Next
    End Sub

    Private Sub FillTreeWithFields(ByVal strCategory As String, ByVal strCategoryTag As String, ByVal blnExpand As Boolean, ByVal strReport As String)
        On Error GoTo ErrHandler

        ' BeginUpdate holds repainting; because errors resume at the next line, EndUpdate and the
        ' cursor reset are still reached after a failure.
        FieldsTree.BeginUpdate()
        FieldsTree.Nodes.Clear()
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

        Dim i As Integer
        Dim strFields As String = ReportCatalog.GetReportFields(strCategory, strReport, False)
        ' The fields come as one pipe-separated string: "Title|Author||" gives the nodes Title and
        ' Author, and blank or space-only pieces are skipped, so an empty string leaves the tree
        ' empty.
        Dim arrFields() As String = Split(strFields, "|")
        For i = 0 To UBound(arrFields)
            If Trim(arrFields(i)) <> "" Then
                FieldsTree.Nodes.Add(arrFields(i))
            End If
        Next

        FieldsTree.ExpandAll()
        FieldsTree.EndUpdate()
        System.Windows.Forms.Cursor.Current = Cursors.Default

        Exit Sub
ErrHandler:
        Dim oErrorLog As ErrorLog
        oErrorLog = ErrorLog.ActiveErrorLogWriter
        oErrorLog.WriteToLog("ReportSelectionPage", "FillTreeWithFields()", Err.Number & vbTab & Err.Description)
        Resume Next
    End Sub

    Public Sub RestoreSelectedNode2(ByVal o As System.Windows.Forms.TreeNode)
        On Error GoTo ErrHandler

        '-- Select the previously selected node in the treeview
        Dim oNodeX As Windows.Forms.TreeNode

        ' Relies on the categories under the root being in the same order as when the node was
        ' saved, since only o.Parent.Index locates the category.
        ReportsTree.Nodes(0).Nodes(o.Parent.Index).Expand()
        ' The loop does not stop at a match, so if two reports in a category share a name the last
        ' one ends up selected.
        For Each oNodeX In ReportsTree.Nodes(0).Nodes(o.Parent.Index).Nodes
            If oNodeX.Text = o.Text Then
                ReportsTree.Select()
                ' Selecting here raises AfterSelect exactly as a user click would, refilling the
                ' fields and RecordState.
                ReportsTree.Nodes(0).Nodes(o.Parent.Index).TreeView.SelectedNode = oNodeX
            End If
        Next

        Exit Sub
ErrHandler:
        Dim oErrorLog As ErrorLog
        oErrorLog = ErrorLog.ActiveErrorLogWriter
        oErrorLog.WriteToLog("ReportSelectionPage", "RestoreSelectedNode()", Err.Number & vbTab & Err.Description)
        Resume Next
    End Sub

    Private Sub ReportDescriptionLabel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ReportDescriptionLabel.Click
    End Sub

    Private Sub DescriptionLabel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DescriptionLabel.Click
    End Sub

    Private Sub DescriptionPanel_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles DescriptionPanel.Paint
    End Sub

    Private Sub SeparatorPanel_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles SeparatorPanel.Paint
    End Sub

    Private Sub FieldsLabel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FieldsLabel.Click
    End Sub

    Private Sub FieldsPanel_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles FieldsPanel.Paint
    End Sub

    Private Sub PropertiesPanel_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PropertiesPanel.Paint
    End Sub

    Private Sub ReportMenuPanel_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles ReportMenuPanel.Paint
    End Sub

    Private Sub TreePanel_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles TreePanel.Paint
    End Sub

    Private Sub FieldsTree_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles FieldsTree.AfterSelect
    End Sub

#End Region

End Class
