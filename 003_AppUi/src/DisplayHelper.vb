''' <summary>
''' Replaces the text of the main form's status label with the given string.
''' </summary>
Public Class DisplayHelper
    Public Shared Sub SetDisplayText(e As String)
        Launcher.AppAccessors.Forms.MainForm.StatusLabel.Text = e
    End Sub

    Public Shared Sub Reserved(e As Integer)
    End Sub

End Class
