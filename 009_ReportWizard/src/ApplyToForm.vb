''' <summary>
''' Shows other reports as checkable nodes in a tree so the user can pick which ones get passed to
''' ReportManager.UpdateApplyToValues. The scope and settings type come in through the constructor.
''' On load the form builds a "|"-separated name list, taken from ReportManager's scope lists or,
''' for "FileSettings" and "DeliveryOptions", from the first column of ReportManager.ReportGrid. It
''' then adds one bold node per distinct name other than the current report. OK sends the checked
''' names on, and the shared bold font is released when the form is disposed.
''' </summary>
Public Class ApplyToForm
    Inherits System.Windows.Forms.Form

    Dim reportScope As String
    Dim functionType As String
    ''' <summary>
    ''' Bold font shared by every report node, created on first use during Load and disposed in
    ''' ApplyToForm_Disposed.
    ''' </summary>
    Dim nodeFont As Font
    Const FormName As String = "ApplyTo"

    'To populate the treeview
    Private Sub ApplyToForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim reportIndex As Integer
        Dim rowIndex As Integer

        Dim reportList As String = ""
        Dim currentReportName As String
        Dim reportNames() As String
        Dim hasReports As Boolean = True

        ' An empty scope falls back to the scope of the current report's type.
        If reportScope.Length = 0 Then
            reportScope = (ReportManager.GetReportScope(ReportManager.CurrentReport.ReportType))

        End If

        'Setting the Functiontype for Selected Reports
        If functionType <> "FileSettings" And functionType <> "DeliveryOptions" Then
            ' Any other scope text leaves reportList empty, so the tree ends up showing only the
            ' "No reports found." node.
            If reportScope = "Web Application" Then
                reportList = ReportManager.WebApplicationNames
            ElseIf reportScope = "Site" Then
                reportList = ReportManager.SiteNames
            ElseIf reportScope = "List" Then
                reportList = ReportManager.ListNames

            End If

        Else
            For rowIndex = 0 To ReportManager.ReportGrid.RowCount - 1
                ' Each name gets a leading "|", so rows A and B give "|A|B", which splits into "",
                ' "A", "B"; the empty first entry is skipped below.
                reportList = reportList & "|" & ReportManager.ReportGrid.Item(0, rowIndex).Value

            Next

        End If

        'Adding reports into the treeview
        If reportList <> "" Then
            reportNames = Split(reportList, "|")

            If reportNames IsNot Nothing Then
                ReportTree.BeginUpdate()

                For reportIndex = 0 To UBound(reportNames)
                    If reportNames(reportIndex).ToString <> "" Then
                        ' When DatabaseManager.IsExistingReport is false, the current report is
                        ' matched by its type rather than its name.
                        If Not DatabaseManager.IsExistingReport Then
                            currentReportName = ReportManager.CurrentReport.ReportType

                        Else
                            currentReportName = ReportManager.CurrentReport.ReportName

                        End If

                        'Don't add currently selected reportname into the treeview
                        If currentReportName <> reportNames(reportIndex).ToString AndAlso IsReportAdded(reportNames(reportIndex).ToString) = False Then
                            ' The IsReportAdded check also keeps a repeated name to a single node.
                            Dim reportNode As New TreeNode(reportNames(reportIndex).ToString)
                            If nodeFont Is Nothing Then nodeFont = New Font(ReportTree.Font, FontStyle.Bold)
                            reportNode.NodeFont = nodeFont
                            ReportTree.Nodes.Add(reportNode)
                            reportNode = Nothing
                        End If

                    End If

                Next

                ReportTree.EndUpdate()

            Else
                hasReports = False

            End If

        Else
            hasReports = False

        End If

        ' With no nodes added, a placeholder node is shown, checkboxes are hidden and OK is
        ' disabled, so OkButton_Click cannot run on an empty tree.
        If ReportTree.Nodes.Count = 0 Then
            ReportTree.BeginUpdate()

            Dim emptyNode As New TreeNode("No reports found.")
            emptyNode.NodeFont = New Font(ReportTree.Font, FontStyle.Bold)
            ReportTree.Nodes.Add(emptyNode)
            emptyNode = Nothing

            OkButton.Enabled = False
            ReportTree.CheckBoxes = False
            ReportTree.EndUpdate()

        End If

    End Sub

    Private Function IsReportAdded(ByVal reportName As String) As Boolean
        Dim l As Integer

        ' Scans only top-level nodes and compares text exactly, so names differing only in case
        ' count as different.
        For l = 0 To ReportTree.Nodes.Count - 1
            If ReportTree.Nodes(l).Text = reportName Then
                Return True

            End If

        Next

        Return False

    End Function

    ''' <summary>
    ''' settingsType decides where the names come from during Load and is passed unchanged to
    ''' UpdateApplyToValues.
    ''' </summary>
    Public Sub New(ByVal scope As String, Optional ByVal settingsType As String = "")
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        reportScope = scope
        functionType = settingsType

    End Sub

    Private Sub OkButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OkButton.Click
        Dim node As TreeNode
        Dim selectedReports As String = ""
        Dim selectedList As String()

        If ValidateInput() Then 'validating the user selection
            For Each node In ReportTree.Nodes
                If node.Checked = True Then
                    ' Joins checked names without a leading separator, so checking A and C gives
                    ' "A|C".
                    selectedReports = IIf(selectedReports = "", (selectedReports + node.Text), (selectedReports + "|" + node.Text))

                End If

            Next

            selectedList = Split(selectedReports, "|")

            ReportManager.UpdateApplyToValues(functionType, selectedList)

            ' Setting DialogResult closes the dialog with OK; after a failed validation the dialog
            ' stays open.
            Me.DialogResult = Windows.Forms.DialogResult.OK

        Else
            MsgBox("please select atleast one report.", MsgBoxStyle.Exclamation, DatabaseManager.ApplicationTitle)

        End If

    End Sub

    Private Sub SelectAllCheck_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelectAllCheck.CheckedChanged
        Dim node As TreeNode

        For Each node In ReportTree.Nodes
            ' Sets each top-level node to match the select-all box, so unchecking it clears them
            ' all.
            node.Checked = SelectAllCheck.Checked

        Next

    End Sub

    'Check whether user have selected atleast 1 report or not
    Private Function ValidateInput() As Boolean
        Dim node As TreeNode

        Try
            ' Returns True at the first checked node; an exception is logged and the function then
            ' returns False.
            For Each node In ReportTree.Nodes
                If node.Checked = True Then
                    Return True

                End If

            Next

        Catch ex As Exception
            Pelvera.Office.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("ApplyTo", "ValidateInput()", ex.Message)

        End Try

        Return False

    End Function

    Private Sub ApplyToForm_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        If nodeFont IsNot Nothing Then
            nodeFont.Dispose()
            nodeFont = Nothing
        End If
    End Sub
End Class
