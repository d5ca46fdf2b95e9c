''' <summary>
''' Dialog that reports an error notice: when OptionCheckBox is ticked, both View and closing
''' uncheck ShowErrorAlertMenuItem on the main form, and View opens ErrorReportForm modally before
''' ending this dialog with Cancel.
''' </summary>
Public Class ErrorMessageForm

    Private Sub ViewButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ViewButton.Click
        ' Any runtime error is logged and execution resumes at the next statement, so a failure
        ' never stops the click handler.
        On Error GoTo ViewButton_Click_Error

        If OptionCheckBox.Checked = True Then
            AppLauncher.AppServices.Forms.MainForm2.ShowErrorAlertMenuItem.Checked = False
        End If

        Dim reportForm As ErrorReportForm = New ErrorReportForm()
        If reportForm IsNot Nothing Then
            reportForm.ShowDialog()
        End If
        reportForm.Close()
        reportForm.Dispose()
        reportForm = Nothing

        Me.DialogResult = DialogResult.Cancel

        Exit Sub
ViewButton_Click_Error:
        Pelvera.Office.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("ErrorMessage", "cmdView_Click()", Err.Number & vbTab & Err.Description)
        Resume Next
    End Sub

    Private Sub ErrorMessage_Closing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If OptionCheckBox.Checked = True Then
            AppLauncher.AppServices.Forms.MainForm2.ShowErrorAlertMenuItem.Checked = False
        End If
        Me.DialogResult = DialogResult.Cancel
    End Sub


End Class
