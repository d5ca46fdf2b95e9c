Public Class ApplyToUrlsDialog
    'declaration for the gridview in which the urls are retrieved
    Dim grid As DataGridView
    'current url is the parameter that is passed which cannot be modified
    Dim strCurrentURL As String

    Private Sub LoadURLs(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        UrlTreeView.BeginUpdate()
        Dim oURLNode As TreeNode 'the node to be added to the treeview
        ' A grid with only one row lists nothing and falls through to the "No URL Found." node.
        If grid.RowCount > 1 Then
            Dim intRowCount As Integer
            For intRowCount = 0 To grid.RowCount - 1
                ' Column 1 holds the URL; the "All" row and the current URL are left out.
                If grid.Item(1, intRowCount).Value <> "All" AndAlso strCurrentURL <> grid.Item(1, intRowCount).Value Then
                    oURLNode = New TreeNode(grid.Item(1, intRowCount).Value)
                    UrlTreeView.Nodes.Add(oURLNode) ' the value is added to the treeview
                End If
            Next intRowCount
        End If
        If UrlTreeView.Nodes.Count = 0 Then 'if no urls are available the message is displayed appropriately
            oURLNode = New TreeNode("No URL Found.")
            oURLNode.NodeFont = New Font(UrlTreeView.Font, FontStyle.Bold) 'the font settings is changed
            UrlTreeView.Nodes.Add(oURLNode) 'the node is added to the treeview
            ' With checkboxes hidden, the placeholder node cannot be ticked.
            UrlTreeView.CheckBoxes = False 'as no urls are available the checkboxes are hidden
        End If
        UrlTreeView.EndUpdate()

    End Sub

    ''' <summary>
    ''' strProcess "ScopeandURL" selects the summary grid; any other value selects the detail grid.
    ''' The grid must be set here because the Load handler reads it.
    ''' </summary>
    Public Sub New(ByVal strProcess As String, ByVal strCurrent As String)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        strCurrentURL = strCurrent
        If strProcess = "ScopeandURL" Then
            grid = ReportManager.SummaryGrid
            DescriptionLabel.Text = "Select URLs for which you want to apply the current scope value."
        Else
            grid = ReportManager.DetailGrid
            DescriptionLabel.Text = "Select URLs for which you want to apply the current criteria value."
        End If
    End Sub

    Private Sub OkButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles OkButton.Click
        ' Setting DialogResult closes the modal dialog and returns OK to the caller.
        DialogResult = DialogResult.OK
    End Sub

    Private Sub SelectAllCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles SelectAllCheckBox.CheckedChanged
        Dim oNode As TreeNode 'object for the treenode in the treeview is created
        For Each oNode In UrlTreeView.Nodes
            oNode.Checked = SelectAllCheckBox.Checked
        Next
    End Sub

    Private Function SelectChecked() As Boolean
        ' Method returns true if one or more nodes checked
        ' false otherwise
        ' object for the treenode in the treeview is created
        Dim newNode As TreeNode
        Dim bFound As Boolean = False
        For Each newNode In UrlTreeView.Nodes
            If newNode.Checked Then
                bFound = True
                Exit For
            End If
        Next
        Return bFound
    End Function

End Class
