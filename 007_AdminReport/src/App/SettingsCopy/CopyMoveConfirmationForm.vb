' Asks the user whether to copy, move or cancel. Each button stores its CopyMoveChoice before
' closing, so callers read Choice after ShowDialog returns. Copy and Move give DialogResult OK,
' and Close gives Cancel. Closing the window any other way leaves Choice at Cancel.
Namespace App.SettingsCopy
Public Class CopyMoveConfirmationForm

    Private UserChoice As CopyMoveChoice = CopyMoveChoice.Cancel


    Private Sub CopyButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CopyButton.Click
        UserChoice = CopyMoveChoice.Copy
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub MoveButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MoveButton.Click
        UserChoice = CopyMoveChoice.Move
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub CloseButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CloseButton.Click
        Me.UserChoice = CopyMoveChoice.Cancel
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub


    Public ReadOnly Property Choice() As CopyMoveChoice
        Get
            Return Me.UserChoice
        End Get
    End Property


    Public Sub New()
        MyBase.New()
        InitializeComponent()
        ' A 16 by 16 version of the system question icon is converted to a bitmap for the picture
        ' box. The temporary icon is then disposed.
        Using questionIcon As New System.Drawing.Icon(System.Drawing.SystemIcons.Question, 16, 16)
            Me.QueryTypePictureBox.Image = questionIcon.ToBitmap()
        End Using
    End Sub
End Class
End Namespace
