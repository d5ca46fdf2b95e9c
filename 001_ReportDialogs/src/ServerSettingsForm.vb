' Lets the user pick the SQL Server connection used by the reporting tool, test it and save it
' with the rest of the server settings. On load the form is filled from the stored settings,
' except the password. Pressing OK checks the inputs and copies them into form fields. It then
' starts the status updater, whose ProcessStart handler runs the connection test and sets a flag.
' If the flag is set, the settings are saved and the dialog closes with DialogResult.OK.
Imports System.Data
Imports System.Data.SqlClient

Imports Pelvera.Office.Application.Logging
Imports Pelvera.Office.Application.UI
Imports ReportDialogs.AppNamespace

Public Class ServerSettingsForm

#Region "Member Variables"
    ''' <summary>
    ''' Declared WithEvents so its ProcessStart event reaches the handler below; because of that,
    ''' assigning a new instance also moves the event wiring to it.
    ''' </summary>
    Private WithEvents processStatusUpdater As New ProcessStatusUpdater(False)
    ''' <summary>
    ''' Hold the trimmed inputs captured by the OK handler so the ProcessStart handler can pass them
    ''' to the connection test; the mode is one of the two exact strings that IsValidSQLSettings
    ''' compares against.
    ''' </summary>
    Dim SQLAuthenticationMode As String = "", strSQLUserName As String = "", strSQLPassword As String = "", strSQLServerName As String = ""
    ''' <summary>
    ''' Set to True only by the ProcessStart handler after a successful connection test, and read by
    ''' the OK handler to decide whether to save.
    ''' </summary>
    Dim isSQLSettingsValid As Boolean = False
#End Region

#Region "User interface events"
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelCommandButton.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Checks run in order (server name, then user name, then password), stopping at the first
    ''' empty one with a message and focus on that box. Only then does the connection test and save
    ''' happen.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OkButton.Click
        Dim processCount As Integer = 1
        Try
            strSQLServerName = Trim(ServerNameTextBox.Text)
            If (strSQLServerName = "") Then
                MessageBox.Show("Enter a valid SQL Server name.", AppPaths.AppPaths.GetAppIdentity().MessageBoxDefault, MessageBoxButtons.OK, MessageBoxIcon.Information)
                If ServerNameTextBox.CanFocus Then
                    ServerNameTextBox.Focus()
                End If
                Return
            Else
                ' Only SQL Authentication needs credentials; under Windows Authentication the
                ' stored user name and password fields keep whatever they last held.
                If SqlAuthRadio.Checked Then
                    strSQLUserName = Trim(UserNameTextBox.Text)
                    strSQLPassword = Trim(PasswordTextBox.Text)
                    If strSQLUserName = "" Then
                        MessageBox.Show("Enter a valid user name to connect to SQL Server.", AppPaths.AppPaths.GetAppIdentity().MessageBoxDefault, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        If UserNameTextBox.CanFocus Then
                            UserNameTextBox.Focus()
                        End If
                        Return
                    ElseIf strSQLPassword = "" Then
                        MessageBox.Show("Enter a valid password for the specified SQL user.", AppPaths.AppPaths.GetAppIdentity().MessageBoxDefault, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        If PasswordTextBox.CanFocus Then
                            PasswordTextBox.Focus()
                        End If
                        Return
                    End If
                    SQLAuthenticationMode = "SQL Authentication"
                ElseIf WindowsAuthRadio.Checked Then
                    SQLAuthenticationMode = "Windows Authentication"
                End If
                ' Raises ProcessStart, whose handler runs the connection test; the flag check on
                ' the next line relies on that handler having finished by the time this call
                ' returns.
                processStatusUpdater.StartProcess(Me, "", Nothing)
                If isSQLSettingsValid = False Then
                    Return
                End If
                ' The settings other than the SQL ones are passed as empty strings and the same
                ' fixed defaults that the Load handler starts its locals with.
                AppPaths.AppPaths.SaveServerSettings("", processStatusUpdater, processCount, strSQLServerName, SQLAuthenticationMode, strSQLUserName, strSQLPassword, "", "", "", "", "", "", 2, #1/1/1111#, False)
                Me.DialogResult = DialogResult.OK
                Me.Close()
                processStatusUpdater.MarqueeStyle = False
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ServerSettings", "cmdOK_Click()", ex.Message)
            processStatusUpdater.MarqueeStyle = False
            ' Replaces the updater after a failure so the next OK press starts with a fresh
            ' instance, still wired to the ProcessStart handler through WithEvents.
            processStatusUpdater = New ProcessStatusUpdater(False)
        End Try
    End Sub
#End Region

#Region "Member functions"
    ''' <summary>
    ''' Tests SQL server availability for the specified parameters.
    ''' </summary>
    Private Function IsValidSQLSettings(ByVal serverName As String, ByVal authenticationMode As String, ByVal sqlUserName As String, ByVal sqlPassword As String) As Boolean
        ' If the mode string matches neither branch, this stays Nothing, so Open throws and the
        ' Catch shows the warning and returns False.
        Dim sqlConnection As SqlConnection = Nothing
        Dim strErrorMessage As String
        Dim isConnectionSuccessful As Boolean = False
        Try
            If authenticationMode = "SQL Authentication" Then
                Dim connectionBuilder As New SqlConnectionStringBuilder()
                connectionBuilder.DataSource = serverName
                ' Connects to the master database, so the test checks that the server and
                ' credentials work, not that any particular database exists.
                connectionBuilder.InitialCatalog = "master"
                connectionBuilder.UserID = sqlUserName
                connectionBuilder.Password = sqlPassword
                sqlConnection = New SqlConnection(connectionBuilder.ConnectionString)
            ElseIf authenticationMode = "Windows Authentication" Then
                Dim connectionBuilder As New SqlConnectionStringBuilder()
                connectionBuilder.DataSource = serverName
                connectionBuilder.InitialCatalog = "master"
                connectionBuilder.IntegratedSecurity = True
                sqlConnection = New SqlConnection(connectionBuilder.ConnectionString)
            End If
            sqlConnection.Open()
            If (sqlConnection.State = ConnectionState.Open) Then
                isConnectionSuccessful = True
            End If
        Catch ex As Exception
            isConnectionSuccessful = False
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ServerSettings", "IsValidSQLSettings()", ex.Message)
            ' Turns the marquee off before the modal warning so the progress display is not left
            ' animating while the user reads it.
            processStatusUpdater.MarqueeStyle = False
            strErrorMessage = "Unable to connect to '" + serverName + "'." + vbCrLf + ex.Message + vbCrLf + vbCrLf + "- Ensure the SQL server is accessible by the specified SQL user from the computer running ARKSP." + vbCrLf + "- Ensure the password specified for the SQL user is correct / SQL user has sufficient privileges to manage databases in SQL."
            MessageBox.Show(strErrorMessage, AppPaths.AppPaths.GetAppIdentity().MessageBoxDefault, MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
        ' Returns True only when Open succeeded and the state reads Open; any exception gives
        ' False.
        IsValidSQLSettings = isConnectionSuccessful
    End Function

#End Region

#Region "Form events"
    ''' <summary>
    ''' Sends focus to the first field that still needs input: the server name if it is blank, or
    ''' the password when a SQL user name was loaded.
    ''' </summary>
    Private Sub SQLServerSettings_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        If ServerNameTextBox.Text = "" Then
            ServerNameTextBox.Focus()
        ElseIf SqlAuthRadio.Checked Then
            If UserNameTextBox.Text <> "" Then
                PasswordTextBox.Focus()
            End If
        End If
    End Sub

    Private Sub processStatusUpdater_ProcessStart(ByVal sender As Object, ByVal e As Pelvera.Office.Application.UI.ProcessStartEventArgs) Handles processStatusUpdater.ProcessStart
        Try
            ' Sets the progress display to marquee style while the connection test runs; the test
            ' itself turns it off on failure.
            processStatusUpdater.MarqueeStyle = True
            processStatusUpdater.OnProcessStatusUpdate("Checking SQL Server availability...")
            If IsValidSQLSettings(strSQLServerName, SQLAuthenticationMode, strSQLUserName, strSQLPassword) Then
                isSQLSettingsValid = True
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("DBAdminLogin", "processStatusUpdater_ProcessStart()", ex.Message)
        End Try
    End Sub

    Private Sub optSQLAuthentication_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SqlAuthRadio.CheckedChanged
        ' Enables the credential controls whenever either radio button changes and focuses the
        ' user name only when this button becomes checked.
        UserNameLabel.Enabled = True
        PasswordLabel.Enabled = True
        UserNameTextBox.Enabled = True
        PasswordTextBox.Enabled = True
        If SqlAuthRadio.Checked Then
            If UserNameTextBox.CanFocus Then
                UserNameTextBox.Focus()
            End If
        End If
    End Sub

    Private Sub optWindowsAuthentication_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WindowsAuthRadio.CheckedChanged
        UserNameLabel.Enabled = False
        PasswordLabel.Enabled = False
        UserNameTextBox.Enabled = False
        PasswordTextBox.Enabled = False
        ' Clears the credentials when switching to Windows Authentication, so switching back to
        ' SQL Authentication needs them to be typed again.
        UserNameTextBox.Text = ""
        PasswordTextBox.Text = ""
    End Sub

    Private Sub ServerSettings_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' These locals share names with the form fields and hide them, so loading the settings
        ' never changes the values the OK handler later uses.
        Dim strExchangeServerName As String = ""
        Dim strSQLAuthenticationMode As String = ""
        Dim strSQLServerName As String = ""
        Dim strSQLUserName As String = ""
        Dim strSQLPassword As String = ""
        Dim strPublicMappingAlias As String = ""
        Dim strSharedMailbox As String = ""
        Dim strNotificationMailbox As String = ""
        Dim strSelectedDatabaseName As String = ""
        Dim strMSAccessPassword As String = ""
        Dim strWebPortalURL As String = ""
        Dim intNotificationFrequencyDate As Integer = 2
        Dim dateLastNotificationSend As Date = #1/1/1111#
        Dim isStaticExchangeMailbox As Boolean = False

        ' Every setting is read, although only the server name, mode and user name are shown on
        ' this form.
        AppPaths.AppPaths.ReadServerSettings(strExchangeServerName, strSQLServerName, strSQLAuthenticationMode, strSQLUserName, strSQLPassword, strPublicMappingAlias, strSharedMailbox, strNotificationMailbox, strSelectedDatabaseName, strMSAccessPassword, strWebPortalURL, intNotificationFrequencyDate, dateLastNotificationSend, isStaticExchangeMailbox)
        ServerNameTextBox.Text = strSQLServerName
        If strSQLAuthenticationMode = "SQL Authentication" Then
            ' Setting Checked here raises the CheckedChanged handler, which enables the credential
            ' controls. If the stored mode is neither string, the radio buttons keep their
            ' designer state.
            SqlAuthRadio.Checked = True
            UserNameTextBox.Enabled = True
            UserNameTextBox.Text = strSQLUserName
            'Not retrieving password
        ElseIf strSQLAuthenticationMode = "Windows Authentication" Then
            WindowsAuthRadio.Checked = True
        End If
    End Sub
#End Region

End Class
