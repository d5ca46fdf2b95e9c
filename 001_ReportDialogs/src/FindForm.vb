''' <summary>
''' Find dialog that prefills its key text box with the constructor's search string on load, only
''' when the main form has an active MDI child and the string is non-empty.
''' </summary>
Public Class FindForm
    Private obj As Object
    Private strFindValue As String = ""
    Private Sub Find_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            If Not AppLauncher.AppServices.Forms.MainForm2.ActiveMdiChild Is Nothing Then
                If strFindValue <> "" Then
                    KeyTextBox.Text = strFindValue
                End If
            End If
        Catch ex As Exception
            ' Load failures are only logged, so the dialog still opens.
            Pelvera.Office.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("Find", "Find_Load()", ex.Message)
        End Try
    End Sub

    Public Sub New(ByVal strValue As String)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        strFindValue = strValue

    End Sub
End Class
