Imports Pelvera.Office.Application.Logging

Namespace AdminReport
    ''' <summary>
    ''' Asks for a user name and password and keeps them as a stored logon profile. ProfileName is
    ''' the stored name once the dialog returns OK.
    ''' </summary>
    Public Class AddProfileDialog
        Inherits System.Windows.Forms.Form

        ''' <summary>
        ''' Declared WithEvents so that OkButton_Click can attach through its Handles clause. The
        ''' three text boxes get their position and Name from the loop in the constructor.
        ''' </summary>
        Friend WithEvents UserNameTextBox As New TextBox()
        Friend WithEvents PasswordTextBox As New TextBox()
        Friend WithEvents ConfirmTextBox As New TextBox()
        Friend WithEvents OkButton As New Button()
        Friend WithEvents CmdCancelButton As New Button()
        ''' <summary>
        ''' Stays empty until a credential has been stored, so after Cancel or a failed save
        ''' ProfileName returns an empty string.
        ''' </summary>
        Private _profileName As String = ""

        Public Sub New()
            Text = "Add profile"
            FormBorderStyle = FormBorderStyle.FixedDialog
            MaximizeBox = False
            MinimizeBox = False
            StartPosition = FormStartPosition.CenterParent
            ClientSize = New Size(330, 150)
            ' The three arrays are parallel: each index gives a caption, its box and the box's
            ' Name. Each row sits 30 pixels below the previous one, so at index 2 the label is at
            ' y 75 and the box at y 72.
            Dim captions() As String = {"User name (DOMAIN\user):", "Password:", "Confirm password:"}
            Dim boxes() As TextBox = {UserNameTextBox, PasswordTextBox, ConfirmTextBox}
            Dim names() As String = {"UserNameTextBox", "PasswordTextBox", "ConfirmTextBox"}
            For index As Integer = 0 To 2
                Dim caption As New Label()
                caption.Text = captions(index)
                caption.Location = New Point(10, 15 + index * 30)
                caption.AutoSize = True
                Controls.Add(caption)
                boxes(index).Name = names(index)
                boxes(index).SetBounds(140, 12 + index * 30, 175, 20)
                Controls.Add(boxes(index))
            Next
            ' Both password fields mask their input. The user name box shows plain text.
            PasswordTextBox.UseSystemPasswordChar = True
            ConfirmTextBox.UseSystemPasswordChar = True
            OkButton.Name = "OkButton"
            OkButton.Text = "OK"
            OkButton.SetBounds(160, 110, 75, 25)
            CmdCancelButton.Name = "CmdCancelButton"
            CmdCancelButton.Text = "Cancel"
            CmdCancelButton.SetBounds(240, 110, 75, 25)
            ' Only Cancel carries a DialogResult. OK has none, so the dialog stays open until
            ' OkButton_Click sets DialogResult after a successful save.
            CmdCancelButton.DialogResult = DialogResult.Cancel
            Controls.AddRange(New Control() {OkButton, CmdCancelButton})
            ' Enter clicks OK, which runs the same validation, and Esc closes the dialog with
            ' Cancel.
            AcceptButton = OkButton
            CancelButton = CmdCancelButton
        End Sub

        Public ReadOnly Property ProfileName() As String
            Get
                Return _profileName
            End Get
        End Property

        Private Sub OkButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles OkButton.Click
            ' Only the user name is trimmed. The passwords are compared and stored exactly as
            ' typed, so two empty password boxes pass the check.
            Dim userName As String = UserNameTextBox.Text.Trim()
            If userName = "" Then
                MessageBox.Show("Enter the user name", Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
            ElseIf PasswordTextBox.Text <> ConfirmTextBox.Text Then
                MessageBox.Show("The password and its confirmation do not match", Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                Try
                    ' When a credential already exists for the name, it is updated rather than
                    ' added a second time, so entering the same user again replaces the stored
                    ' password.
                    If WindowsProfileStore.CredentialExists(userName) Then
                        WindowsProfileStore.UpdateCredential(userName, PasswordTextBox.Text)
                    Else
                        WindowsProfileStore.AddCredential(userName, PasswordTextBox.Text)
                    End If
                    ' The name and the result are set only after the store call returns. Setting
                    ' DialogResult then closes the modal dialog with OK.
                    _profileName = userName
                    DialogResult = DialogResult.OK
                Catch ex As Exception
                    ' On failure the error is logged and shown, and the dialog stays open with its
                    ' entries so the user can retry or cancel.
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("AddProfileDialog", "OkButton_Click", ex.Message)
                    MessageBox.Show("Unable to store the user profile" & vbCrLf & vbCrLf & ex.Message, Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
                End Try
            End If
        End Sub

    End Class
End Namespace
