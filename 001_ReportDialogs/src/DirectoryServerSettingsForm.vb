' A dialog for choosing a directory server and how to connect to it: either a specific account
' with a name and password, or the currently logged-on user. On load it reads the saved settings
' through AppPaths.ReadServerSettings and restores the server name, the mode and the user name. On
' OK it validates the fields and passes them to AppPaths.SaveServerSettings. The two mode strings
' are stored on save and compared literally on load, so both places must keep the same wording.
' The radio button handlers enable, disable and clear the credential fields to match the chosen
' mode.
Imports Pelvera.Office.Application.Logging
Imports Pelvera.Office.Application
Public Class DirectoryServerSettingsForm
    ''' <summary>
    ''' These four fields are filled only in OkButton_Click, just before the save. If neither option
    ''' is checked, connectOption and userName keep their earlier values, which start as empty
    ''' strings.
    ''' </summary>
    Dim directoryServer As String = ""
    Dim connectOption As String = ""
    Dim userName As String = ""
    Dim userPassword As String = ""
    ''' <summary>
    ''' Passed to SaveServerSettings. Its MarqueeStyle is switched off after a successful close and
    ''' in the error path.
    ''' </summary>
    Private WithEvents processStatusUpdater As New Pelvera.Office.Application.UI.ProcessStatusUpdater(False)
    Private Sub CancelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelButton.Click
        Me.Close()
    End Sub

    Private Sub OkButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OkButton.Click
        ' The save call uses type 3, empty strings for the five generic params, and fixed trailing
        ' arguments 2, #1/1/1111# and False.
        Dim parameterType As Integer = 3, param1 As String = "", param2 As String = "", param3 As String = ""
        Dim param4 As String = "", param5 As String = "", serverTable As New System.Data.DataTable("ServerParameters")
        Dim serverDataSet As New System.Data.DataSet
        Try
            ' Trim makes a name of only spaces count as empty, so "   " is rejected here.
            Me.directoryServer = Trim(Me.DirectoryServerNameBox.Text)
            If Me.directoryServer = "" Then
                MessageBox.Show("Directory Server name should not be empty.", "DirectoryServerSettings", MessageBoxButtons.OK, MessageBoxIcon.Information)
                If Me.DirectoryServerNameBox.CanFocus = True Then
                    Me.DirectoryServerNameBox.Focus()
                End If
                Exit Sub
            End If
            ' The user name is checked before the password. For example, a name of " " with any
            ' password shows only the user-name message.
            If Me.SpecifyUserOption.Checked = True Then
                Me.userName = Trim(Me.UserNameBox.Text)
                ' The password is saved exactly as typed, including leading and trailing spaces.
                Me.userPassword = Me.PasswordBox.Text
                If Me.userName <> "" Then
                    If Me.userPassword = "" Then
                        MessageBox.Show("Password should not be empty.", "DirectoryServerSettings", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        If Me.PasswordBox.CanFocus = True Then
                            Me.PasswordBox.Focus()
                        End If
                        Exit Sub
                    End If
                Else
                    MessageBox.Show("User name should not be empty.", "DirectoryServerSettings", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    If Me.UserNameBox.CanFocus = True Then
                        Me.UserNameBox.Focus()
                    End If
                    Exit Sub
                End If
                Me.connectOption = "Specific user account"
            ElseIf Me.UseLoggedOnUserOption.Checked = True Then
                ' The name comes from Environment.UserName rather than the text box, which this
                ' mode clears and disables.
                Me.userName = Environment.UserName
                Me.connectOption = "Use currently logged on user"
            End If

            ' SaveServerSettings logs its own errors and returns False instead of throwing.
            If Not AppPaths.AppPaths.SaveServerSettings("", Me.processStatusUpdater, parameterType, param1, param2, param3, "", param4, param5, Me.directoryServer, Me.connectOption, Me.userName, Me.userPassword, 2, #1/1/1111#, False) Then
                MessageBox.Show("Directory Server settings could not be saved.", "DirectoryServerSettings", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If
            ' DialogResult is set only after a successful save, so the caller sees OK only when
            ' the settings were written.
            Me.DialogResult = DialogResult.OK
            Me.Close()
            processStatusUpdater.MarqueeStyle = False
        Catch ex As Exception
            ' Errors are logged and reported, so the dialog stays open and DialogResult is not set.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("DirectoryServerSettings", System.Reflection.MethodInfo.GetCurrentMethod.Name, ex.Message)
            MessageBox.Show("Directory Server settings could not be saved." & Environment.NewLine & ex.Message, "DirectoryServerSettings", MessageBoxButtons.OK, MessageBoxIcon.Error)
            processStatusUpdater.MarqueeStyle = False
            ' A fresh updater replaces the used one, ready for the next OK attempt while the
            ' dialog is still open.
            Me.processStatusUpdater = New Pelvera.Office.Application.UI.ProcessStatusUpdater(False)
        End Try
    End Sub

    Private Sub DirectoryServerSettings_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim connectMode As String = "", serverName As String = ""
        Dim loginPassword As String = ""
        Dim loginName As String = ""
        Dim parameterName As String = ""
        Dim param1 As String = "", param2 As String = "", param3 As String = ""
        Dim param4 As String = "", param5 As String = ""
        Dim param6 As String = ""
        Dim parameterType As Integer = 2, defaultDate As Date = #1/1/1111#, isEnabled As Boolean = False

        ' The locals below fill the form. loginPassword is never copied into PasswordBox, so a
        ' saved password has to be typed again.
        AppPaths.AppPaths.ReadServerSettings(parameterName, param1, param2, param3, param4, param5, param6, serverName, connectMode, loginName, loginPassword, parameterType, defaultDate, isEnabled)

        Me.DirectoryServerNameBox.Text = serverName
        ' Any other stored mode, including an empty one, leaves both options at their designer
        ' state.
        If connectMode = "Specific user account" Then
            Me.SpecifyUserOption.Checked = True
            ' Set here as well as by the CheckedChanged handler, so the restored name is editable.
            Me.UserNameBox.Enabled = True
            Me.UserNameBox.Text = loginName
        ElseIf connectMode = "Use currently logged on user" Then
            Me.UseLoggedOnUserOption.Checked = True
        End If
    End Sub

    Private Sub DirectoryServerSettings_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Shown
        ' Shown runs after Load, so these tests see the restored values. With a server name and a
        ' restored user name, the cursor goes straight to the password.
        If Me.DirectoryServerNameBox.Text = "" Then
            Me.DirectoryServerNameBox.Focus()
        ElseIf Me.SpecifyUserOption.Checked = True Then
            If Me.UserNameBox.Text <> "" Then
                Me.PasswordBox.Focus()
            End If
        End If
    End Sub
    Private Sub SpecifyUserOption_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SpecifyUserOption.CheckedChanged
        'As specific user is selected, user name and password fields are enabled.
        Me.UserNameLabel.Enabled = True
        Me.PasswordLabel.Enabled = True
        Me.UserNameBox.Enabled = True
        Me.PasswordBox.Enabled = True
        ' The handler also runs when the option is unchecked. Focus moves only when it becomes
        ' checked.
        If Me.SpecifyUserOption.Checked = True Then
            If Me.UserNameBox.CanFocus = True Then
                Me.UserNameBox.Focus()
            End If
        End If
    End Sub
    ''' <summary>
    ''' This handler does not test Checked, so it disables and clears the credential fields on both
    ''' check and uncheck.
    ''' </summary>
    Private Sub UseLoggedOnUserOption_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UseLoggedOnUserOption.CheckedChanged
        'As currently logged on user is selected, user name and password fields are disabled.
        Me.UserNameLabel.Enabled = False
        Me.PasswordLabel.Enabled = False
        Me.UserNameBox.Enabled = False
        Me.PasswordBox.Enabled = False
        Me.UserNameBox.Text = ""
        Me.PasswordBox.Text = ""
    End Sub

End Class
