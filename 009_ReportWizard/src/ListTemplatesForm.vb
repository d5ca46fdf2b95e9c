' Lets the user pick either all list templates or a checked subset, passing the choice in and out
' through the public _selectedTemplates string. On load, the string is read to choose the matching
' radio button and check the named items. On OK, the string is rebuilt from the checked items and
' DialogResult is set, which closes the dialog.
Imports Pelvera.Office.Application.Logging

Public Class ListTemplatesForm
    ''' <summary>
    ''' Holds either "All" or template names joined by "|". It is read on load and rewritten on OK.
    ''' </summary>
    Public _selectedTemplates As String

#Region "Methods"
    Private Sub OkButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OkButton.Click
        If AllTemplatesRadio.Checked = True Then
            _selectedTemplates = "All"
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
        ElseIf SelectedTemplatesRadio.Checked = True Then
            If TemplateList.CheckedItems.Count > 0 Then
                _selectedTemplates = ""
                Dim sCurItem
                For Each sCurItem In TemplateList.CheckedItems
                    ' Each name is prepended, so the order is reversed and a trailing pipe is
                    ' left. For example, checking A then B gives "B|A|".
                    _selectedTemplates = sCurItem.ToString() & "|" & _selectedTemplates
                Next
                If _selectedTemplates.EndsWith("|") Then
                    ' Drops the trailing pipe, so "B|A|" becomes "B|A".
                    _selectedTemplates = _selectedTemplates.Remove(_selectedTemplates.Length - 1, 1)
                End If
                Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Else
                ' DialogResult is not set on this path, so the dialog stays open until an item is
                ' checked.
                MessageBox.Show("Select any one list template type from List box.", My.Application.Info.Title, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End If
    End Sub

    Private Sub SetCheckOnClick(ByVal sender As Object, ByVal e As System.EventArgs)
        TemplateList.CheckOnClick = True
    End Sub

    Private Sub ListTemplates_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            If _selectedTemplates = "All" Then
                AllTemplatesRadio.Checked = True
            Else
                SelectedTemplatesRadio.Checked = True
                Dim sArray As String()
                ' A single name has no pipe and goes to the Else branch. Names that are not in the
                ' list are skipped in both branches.
                If _selectedTemplates.Contains("|") Then
                    sArray = _selectedTemplates.Split("|"c)
                    Dim iTemp As Integer
                    For iTemp = 0 To sArray.Length - 1
                        If TemplateList.Items.Contains(sArray(iTemp)) Then
                            TemplateList.SetItemChecked(TemplateList.Items.IndexOf(sArray(iTemp)), True)
                        End If
                    Next
                Else
                    If TemplateList.Items.Contains(_selectedTemplates) Then
                        TemplateList.SetItemChecked(TemplateList.Items.IndexOf(_selectedTemplates), True)
                    End If
                End If
            End If
        Catch ex As Exception
            ' Load failures are logged together with the current selection string and are not
            ' shown to the user.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ListReportCategory", "ListTemplates_Load()", _selectedTemplates)
        End Try
    End Sub

    Private Sub TemplateList_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TemplateList.Click
        TemplateList.CheckOnClick = True
    End Sub
#End Region

    Private Sub AllTemplatesRadio_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AllTemplatesRadio.CheckedChanged
        ' While "All" is chosen, existing checks stay in place but are ignored by OK.
        TemplateList.Enabled = False
    End Sub

    Private Sub SelectedTemplatesRadio_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelectedTemplatesRadio.CheckedChanged
        TemplateList.Enabled = True
    End Sub
End Class
