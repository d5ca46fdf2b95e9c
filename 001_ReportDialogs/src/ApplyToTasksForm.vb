' Lets the user pick which tasks tied to a report should receive the report's current criteria,
' persisting the choice in a per-user ReportSettings XML file. On load, rows whose Report Name
' matches become top-level tree nodes, and each row's URL is stored at the same position in urls.
' On OK, UpdateDatabase rereads the file, finds rows matching each checked node and rewrites their
' Criteria. Node position is the only link between a tree node and its URL, so the two must stay
' in the same order.
Imports System.Data
Imports System.IO
Imports Pelvera.Office.Application.Logging
Public Class ApplyToTasksForm

    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Report name and criteria come from the constructor and stay fixed for the form's lifetime.
    ''' </summary>
    Private ReportName As String
    Private ReportCriteria As String
    ''' <summary>
    ''' Passed to every log entry as the source name.
    ''' </summary>
    Dim StrErrorFunc As String = "CRApplyToTasks"
    Dim tasklist() As String
    Dim taskids() As String
    ''' <summary>
    ''' Parallel to TaskTree.Nodes: urls(i) holds the URL of the settings row shown as node i.
    ''' </summary>
    Dim urls() As String

    Public Sub New(ByVal repName As String, ByVal repCriteria As String)

        InitializeComponent()
        ReportName = repName
        ReportCriteria = repCriteria

    End Sub

    ''' <summary>
    ''' Focus and OK-disable happen only when LoadRespectiveTasks returns True.
    ''' </summary>
    Private Sub CRApplyToTasks_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If LoadRespectiveTasks() Then
            TaskGrid.Focus()
            OkButton.Enabled = False
        End If

    End Sub

    Private Function LoadRespectiveTasks() As Boolean
        Dim bReturn As Boolean = False
        Dim dsReportSettings As New DataSet
        Dim dtReportSettings As New System.Data.DataTable("ReportSettings")
        Try
            TaskGrid.RowCount = 1
            ' If the file is missing, the tree stays empty and the placeholder branch below runs.
            If System.IO.File.Exists(AppPaths.AppPaths.UserDataDirectory & "\ARKSPSettings\ReportSettings.xml") Then
                dsReportSettings.ReadXml(AppPaths.AppPaths.UserDataDirectory & "\ARKSPSettings\ReportSettings.xml")
                dtReportSettings = dsReportSettings.Tables("ReportSettings")
                If Not dtReportSettings Is Nothing Then
                    ' Each matching row adds one bold node and one URL, in the order Select
                    ' returns them.
                    Dim drSettings As DataRow() = dtReportSettings.Select("[Report Name]=" & "'" & ReportName & "'")
                    TaskTree.BeginUpdate()
                    Dim rowCount As Integer = 0
                    For Each drSetting As DataRow In drSettings
                        Dim tNode As TreeNode = New TreeNode(drSetting("Task Name").ToString)
                        tNode.NodeFont = New System.Drawing.Font(TaskTree.Font, FontStyle.Bold)
                        TaskTree.Nodes.Add(tNode)
                        ' Grows urls by one per row, so three matches leave it with three entries
                        ' at indexes 0 to 2.
                        System.Array.Resize(urls, rowCount + 1)
                        urls(rowCount) = drSetting("URL").ToString
                        ' Stops rowCount at the last row's index; with three rows it goes 0, 1, 2
                        ' and stays 2.
                        If Not rowCount = drSettings.Length - 1 Then
                            rowCount = rowCount + 1
                        End If
                        tNode = Nothing
                    Next
                    TaskTree.EndUpdate()

                End If
            End If
            ' With no matches, a single placeholder node is shown with checkboxes off and OK
            ' disabled, so nothing can be applied.
            If TaskTree.Nodes.Count = 0 Then
                TaskTree.BeginUpdate()
                Dim tNode As TreeNode = New TreeNode("No reports found.")
                tNode.NodeFont = New System.Drawing.Font(TaskTree.Font, FontStyle.Bold)
                TaskTree.Nodes.Add(tNode)
                tNode = Nothing
                OkButton.Enabled = False
                TaskTree.CheckBoxes = False
                TaskTree.EndUpdate()
            End If

        Catch ex As Exception
            bReturn = False
            ErrorLog.ActiveErrorLogWriter.WriteToLog(StrErrorFunc, "LoadRespectiveTasks()", ex.Message)
        Finally
            If Not dtReportSettings Is Nothing Then
                dtReportSettings = Nothing
            End If

        End Try
        Return bReturn
    End Function

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OkButton.Click
        Try
            If TaskTree.Nodes.Count > 0 Then
                ' DialogResult OK is set only when the update reports success, which closes the
                ' modal dialog.
                If UpdateDatabase() Then

                    Me.DialogResult = DialogResult.OK
                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(StrErrorFunc, "cmdOK_Click()", ex.Message)

        End Try
    End Sub

    Private Function UpdateDatabase() As Boolean
        Dim bReturn As Boolean = False
        Dim varColIndex As Integer = 0
        Dim dsReportSettings As New DataSet
        Dim dtReportSettings As New System.Data.DataTable("ReportSettings")
        Try
            ' Columns are created before ReadXml so the file's rows load into this known schema.
            dsReportSettings.Tables.Add(dtReportSettings)
            AppPaths.DataTableSchemas.CreateTableColumns(dtReportSettings)
            If System.IO.File.Exists(AppPaths.AppPaths.UserDataDirectory & "\ARKSPSettings\ReportSettings.xml") Then
                dsReportSettings.ReadXml(AppPaths.AppPaths.UserDataDirectory & "\ARKSPSettings\ReportSettings.xml")
                dtReportSettings = dsReportSettings.Tables("ReportSettings")
                ' varColIndex follows the node position so each node is compared with its own urls
                ' entry.
                For Each tvwTask As TreeNode In TaskTree.Nodes
                    If tvwTask.Checked Then
                        For Each drReportSettings As DataRow In dtReportSettings.Rows
                            ' A row is changed only when report name, task name and URL all match
                            ' the checked node.
                            If drReportSettings("Report Name") = ReportName Then
                                If drReportSettings("Task Name") = tvwTask.Text Then
                                    If drReportSettings("URL") = urls(varColIndex) Then
                                        drReportSettings("Criteria") = ReportCriteria

                                    End If
                                End If
                            End If
                            dtReportSettings.AcceptChanges()
                            ' bReturn becomes True once any row is visited for a checked node,
                            ' whether or not a row matched.
                            bReturn = True
                        Next
                        ' The whole file is rewritten after each checked node.
                        dsReportSettings.Tables(0).WriteXml(AppPaths.AppPaths.UserDataDirectory & "\ARKSPSettings\ReportSettings.xml")
                    End If
                    ' Advances the index for every node, checked or not, but stops at the last
                    ' node's index.
                    If varColIndex < TaskTree.Nodes.Count - 1 Then
                        varColIndex = varColIndex + 1
                    End If
                Next
            End If

        Catch ex As Exception
            bReturn = False
            ErrorLog.ActiveErrorLogWriter.WriteToLog(StrErrorFunc, "Updatedatabase()", ex.Message)
        End Try
        Return bReturn
    End Function

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelButton.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Sets every node's checkbox to the Select All state.
    ''' </summary>
    Private Sub chkSelectAll_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelectAllCheckBox.CheckedChanged
        Try
            For Each tvwTask As TreeNode In TaskTree.Nodes
                tvwTask.Checked = SelectAllCheckBox.Checked
            Next
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(StrErrorFunc, "chkSelectAll_CheckedChanged()", ex.Message)
        End Try
    End Sub
End Class
