''' <summary>
''' Closes the form when its OK button is clicked, ending the dialog.
''' </summary>
Public Class WelcomeForm

    Private Sub OkButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OkButton.Click

        Me.Close()

    End Sub

End Class
