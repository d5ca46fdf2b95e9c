' Builds a report browser in a TreeView, with one root node for the local machine, a node for each
' report category, and that category's report names under it. LoadAllTreeNodes2 prepares the tree
' and the root node, then passes the root to LoadReportsNodeintoTree, which reads category and
' report lists from AppCore.ReportCatalog. Both methods log errors through ErrorLog and resume at
' the next statement instead of throwing.
Imports Pelvera.Office.Application.Logging

Public Class ReportTreeBuilder

#Region "Load Reports"
    ''''''''''''''''''''''''''''''''''''''''''''
    'Date                   :25/10/2006
    'Function Code          :ApplInfo_LoadAllReportNods
    'Function Purpose       :Loads the information of the ARK created in the report information Tree
    'Function Inputs        :NA
    'Function ByRef         :NA
    'Function Outputs       :NA
    ''''''''''''''''''''''''''''''''''''''''''''

#Region "Loads All the reports of the Application in Tree"
    ''' <summary>
    ''' Rebuilds the tree from scratch on each call; forReport only switches the tree's default
    ''' image index from 1 to 4.
    ''' </summary>
    Public Sub LoadAllTreeNodes2(ByVal LoadAllTreeNodes As TreeView, ByVal LoadAllImageList As ImageList, Optional ByVal forReport As Boolean = False)

        On Error GoTo ErrorHandler
        ' Painting is suspended while nodes are added, and because the handler resumes instead of
        ' exiting, EndUpdate is still reached after a logged error.
        LoadAllTreeNodes.BeginUpdate()
        LoadAllTreeNodes.Nodes.Clear()
        LoadAllTreeNodes.ImageList = LoadAllImageList
        LoadAllTreeNodes.ImageIndex = IIf(forReport, 4, 1)
        LoadAllTreeNodes.SelectedImageIndex = IIf(forReport, 4, 1)
        Dim String_SeverPart As TreeNode = LoadAllTreeNodes.Nodes.Add(Environment.MachineName.ToString() & " - Standard Reports")
        String_SeverPart.ImageIndex = 0
        String_SeverPart.SelectedImageIndex = 0
        ' The root's Tag holds a multi-line summary of server, domain user and OS version,
        ' separated by blank lines.
        String_SeverPart.Tag = "" & _
              "Server Name: " + Environment.MachineName.ToString & _
              vbCrLf & vbCrLf & "Current user: " + Environment.UserDomainName + "\" + Environment.UserName & _
              vbCrLf & vbCrLf & "OS Version: " + Environment.OSVersion.ToString

        Call LoadReportsNodeintoTree(String_SeverPart, forReport)
        LoadAllTreeNodes.EndUpdate()
        Exit Sub
ErrorHandler:
        ErrorLog.ActiveErrorLogWriter.WriteToLog("ApplicationInfo", "LoadAllTreeNodes()", Err.Description)
        Resume Next
    End Sub
#End Region

#Region "Loads the Default Reports created in the Structure of the application in TreeNodes"
    Private Sub LoadReportsNodeintoTree(ByRef Node As TreeNode, ByVal forReport As Boolean)
        Dim Sub_NodeText() As String
        Dim Column_Name() As String
        Dim Sub_NodeChildText() As String
        On Error GoTo ErrorHandler
        ' The catalog list is semicolon-separated, each entry in the form name|imageIndex|tag, so
        ' "Sales|2|Monthly totals" yields a node "Sales" with image 2 and Tag "Monthly totals".
        If Not AppCore.ReportCatalog.GetReportList() = "" Then
            Sub_NodeText = Split(AppCore.ReportCatalog.GetReportList(), ";")
            For Each Sub_NodeText_In As String In Sub_NodeText
                Column_Name = Split(Sub_NodeText_In, "|")
                ' Category nodes keep catalog order; only their children are sorted.
                Dim Sub_ConditionNode As TreeNode = Node.Nodes.Add(Column_Name(0))
                Sub_ConditionNode.ImageIndex = CInt(Column_Name(1))
                Sub_ConditionNode.SelectedImageIndex = Sub_ConditionNode.ImageIndex
                Sub_ConditionNode.Tag = Column_Name(2)
                ' Child nodes reuse this Font instance instead of creating their own.
                Sub_ConditionNode.NodeFont = New Drawing.Font(Node.TreeView.Font, FontStyle.Regular)
                ' Split of an empty list returns one empty string, which is skipped so a
                ' category without reports gets no blank child.
                Sub_NodeChildText = Split(AppCore.ReportCatalog.GetReportList(Column_Name(0)), ";")
                ' Report names are sorted before insertion, so they appear alphabetically whatever
                ' order the catalog returns.
                Array.Sort(Sub_NodeChildText)
                For Each ChildNodeText_In As String In Sub_NodeChildText
                    If ChildNodeText_In = "" Then Continue For
                    Dim Sub_ChildNode As TreeNode = Sub_ConditionNode.Nodes.Add(ChildNodeText_In)
                    Sub_ChildNode.NodeFont = Sub_ConditionNode.NodeFont

                Next
            Next
        End If
        Exit Sub
ErrorHandler:
        ' Execution resumes at the next statement after logging, so a bad entry does not stop the
        ' remaining categories from loading.
        ErrorLog.ActiveErrorLogWriter.WriteToLog("ApplicationInfo", "LoadReportsNodeintoTree()", Err.Description)
        Resume Next
    End Sub
#End Region
#End Region
End Class
