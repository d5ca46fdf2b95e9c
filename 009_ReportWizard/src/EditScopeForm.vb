' Lets the user view the scope of one summary entry and apply a chosen scope to other URLs picked
' in a separate dialog. The constructor stores the entry's current scope, URL, node type and
' integer type code, and Load uses them to decide which scopes the combo box offers. The apply-to
' button opens ApplyToUrlsDialog and keeps its tree view when the user accepts. On OK, the
' selected scope is written into column 0 of ReportManager.SummaryGrid for matching rows. Errors
' in loading and updating go to the error log and are not raised.
Imports Microsoft.SharePoint
Imports Pelvera.Office.Application
Imports Microsoft
Imports System.ComponentModel


Public Class EditScopeForm
    ''' <summary>
    ''' Snapshot of the entry being edited, set once in the constructor and read by Load and the
    ''' apply dialog.
    ''' </summary>
    Private preScope, preUrl, preNodeType As String
    Private preSPType As Integer
    ''' <summary>
    ''' Set only when the apply dialog returns OK; ispathChanged guards its use so UpdateApplyValues
    ''' never reads it unset.
    ''' </summary>
    Private trvParentToBeApplied As TreeView
    Private ispathChanged As Boolean = False
    Public Sub New(ByVal currentScope As String, ByVal currentURL As String, ByVal currentNodeType As String, ByVal currentSPType As Integer)
        MyBase.new()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        Me.preScope = currentScope
        Me.preUrl = currentURL
        Me.preNodeType = currentNodeType
        Me.preSPType = currentSPType
    End Sub
    Private Sub EditScope_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        UrlTextBox.Text = Me.preUrl
        ' The URL is shown but cannot be edited; the apply dialog is always opened with the stored
        ' URL.
        UrlTextBox.ReadOnly = True
        Try
            If Me.preNodeType = "Web Application" Then
                ' A URL of "All" stands for every web application, so the single option offered
                ' differs.
                If Not Me.preUrl = "All" Then
                    ScopeComboBox.Items.Add("Connected web application only")
                Else
                    ScopeComboBox.Items.Add("All web applications")
                End If
            ElseIf Me.preNodeType = "Site" Then
                ' Type codes 1 and 2 restrict a site to one fixed option; any other code offers
                ' two or three, depending on the current scope.
                If Me.preSPType = 1 Then
                    ScopeComboBox.Items.Add("Connected site only")
                ElseIf Me.preSPType = 2 Then
                    ScopeComboBox.Items.Add("All sites in web application")
                Else
                    If Me.preScope = "All sites in web application" Then
                        ScopeComboBox.Items.Add("All sites in web application")
                        ScopeComboBox.Items.Add("Connected site only")
                        ScopeComboBox.Items.Add("Connected site and its sub-sites")
                    Else
                        ScopeComboBox.Items.Add("Connected site only")
                        ScopeComboBox.Items.Add("Connected site and its sub-sites")
                    End If
                End If
            ElseIf Me.preNodeType = "List" Then
                If Me.preScope = "Connected list only" Then
                    ScopeComboBox.Items.Add("Connected list only")
                Else
                    ScopeComboBox.Items.Add("All lists in the connected site")
                    ScopeComboBox.Items.Add("All lists in the connected site and its sub-sites")
                End If
            End If
            ' The current scope is preselected only if it is among the offered options. For
            ' example, a List node with scope "Connected list only" gets that single option
            ' selected.
            If ScopeComboBox.Items.Contains(Me.preScope) Then
                ScopeComboBox.SelectedItem = Me.preScope
            End If
            ' The apply button is enabled only when there is a real choice, so the single-option
            ' example above leaves it disabled.
            If ScopeComboBox.Items.Count > 1 Then
                ApplyToButton.Enabled = True
            Else
                ApplyToButton.Enabled = False
            End If
        Catch ex As Exception
            Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("PREditScope", "Load()", ex.Message)
        End Try
    End Sub
    Private Sub cmdApplyTo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ApplyToButton.Click
        Using dlgScopeandURL As New ApplyToUrlsDialog("ScopeandURL", Me.preUrl)
            dlgScopeandURL.ShowDialog()
            ' On cancel, the previous tree view and flag are left untouched.
            If dlgScopeandURL.DialogResult = Windows.Forms.DialogResult.OK Then
                Me.ispathChanged = True
                Me.trvParentToBeApplied = dlgScopeandURL.UrlTreeView
            End If
        End Using
    End Sub
    Private Sub UpdateApplyValues()
        Try
            Cursor.Current = Windows.Forms.Cursors.WaitCursor
            ' Only top-level nodes are visited; checked child nodes are ignored.
            For Each node As TreeNode In Me.trvParentToBeApplied.Nodes
                If node.Checked Then
                    Dim iCounter As Integer = 0
                    For iCounter = 0 To ReportManager.SummaryGrid.RowCount - 1
                        ' The combo text is lowercased before comparing. A site-wide scope also
                        ' requires column 1 to hold a valid web URL, and list scopes require it to
                        ' pass CheckForSiteUrl. Any other scope is written whenever the node text
                        ' matches.
                        If LCase(Me.ScopeComboBox.Text) = "all sites in web application" Then
                            If node.Text = ReportManager.SummaryGrid.Item(1, iCounter).Value Then
                                If LocalizedText.ListValidator.IsValidWebUrl(Trim(CStr(ReportManager.SummaryGrid.Item(1, iCounter).Value)), True) Then
                                    ReportManager.SummaryGrid.Item(0, iCounter).Value = Me.ScopeComboBox.Text
                                End If
                            End If
                        ElseIf LCase(Me.ScopeComboBox.Text) = "all lists in the connected site" Or LCase(Me.ScopeComboBox.Text) = "all lists in the connected site and its sub-sites" Then
                            If node.Text = ReportManager.SummaryGrid.Item(1, iCounter).Value Then
                                If LocalizedText.ListValidator.CheckForSiteUrl(CStr(ReportManager.SummaryGrid.Item(1, iCounter).Value), True, False) Then
                                    ReportManager.SummaryGrid.Item(0, iCounter).Value = Me.ScopeComboBox.Text
                                End If
                            End If
                        Else
                            If node.Text = ReportManager.SummaryGrid.Item(1, iCounter).Value Then
                                ReportManager.SummaryGrid.Item(0, iCounter).Value = Me.ScopeComboBox.Text
                            End If
                        End If
                    Next
                End If
            Next
        Catch ex As Exception
            Pelvera.Office.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("PREditScope", "UpdateApplyValues()", ex.Message)
        End Try
        ' The cursor is reset after the Try block, so it is restored even when an error was
        ' logged.
        Cursor.Current = Windows.Forms.Cursors.Default
    End Sub
    Private Sub cmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OkButton.Click
        ' The dialog always closes with OK; the grid changes only if the apply dialog was
        ' accepted.
        If ispathChanged Then UpdateApplyValues()
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub
End Class
