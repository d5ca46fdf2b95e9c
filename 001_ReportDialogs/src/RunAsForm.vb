' Collects the SharePoint account and SQL Server connection details needed to run a task
' immediately. On load it prefills them from saved settings, and on OK it validates and stores
' them. Load reads the per-task run-now settings XML under the application data path, falling back
' to the shared ServerSettings.xml, to fill the server name, authentication mode and SQL user. OK
' checks the inputs in a fixed order and opens a test connection to master through
' IsValidSQLSettings. Only after that succeeds does it write the run-now settings file and store
' credential profiles, then close with an OK result. The public SharePoint fields are how the
' caller reads the entered account afterwards.
Imports System.Data.SqlClient
Imports Pelvera.Office.Application.Logging
Imports System.IO

Public Class RunAsForm
    ''' <summary>
    ''' Assigned from the trimmed text boxes at the start of every OK click, even when validation
    ''' then fails, so they match what was entered only once the dialog has returned OK.
    ''' </summary>
    Public SharePointUserName As String
    Public SharePointPassword As String
    Private mNewTaskName As String

    Sub New(ByVal NewNewTaskName As String)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.mNewTaskName = NewNewTaskName
    End Sub

    ''' <summary>
    ''' Checks run in order: SharePoint user name, SharePoint password, then, only with SQL
    ''' authentication selected, SQL user name and SQL password. The first empty value shows a
    ''' message, focuses its box and leaves the dialog open.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OkButton.Click
        Dim strAuthMode As String = ""
        Dim strOption1, strOption2, strSQLPassword As String
        Dim strSQLUserName As String = ""
        strSQLPassword = ""
        strOption1 = ""
        strOption2 = ""
        Dim strDirectoryAccountMode, strDirectoryServer, strDirectoryPassword, strDirectoryUserName, strServerName As String
        Dim intRunMode As Integer
        Dim strSettingsFile, strDomain, strUser As String
        Try
            SharePointUserName = Trim(SharePointUserNameBox.Text)
            SharePointPassword = Trim(SharePointPasswordBox.Text)
            ' These literal mode strings must match exactly the ones compared in
            ' IsValidSQLSettings, in Load and further down this handler.
            If SqlAuthRadio.Checked Then
                strAuthMode = "SQL Authentication"
            ElseIf WindowsAuthRadio.Checked Then
                strAuthMode = "Windows Authentication"
            End If

            If SharePointUserName <> "" Then
                If SharePointPassword <> "" Then
                    If SqlAuthRadio.Checked Then
                        strSQLUserName = Trim(SqlUserNameBox.Text)
                        strSQLPassword = Trim(SqlPasswordBox.Text)
                        If strSQLUserName <> "" Then
                            If strSQLPassword = "" Then
                                MsgBox("SQL Server Password should not be empty.", MsgBoxStyle.Information, AppGlobals.AppInfo.ApplicationTitle)
                                If SqlPasswordBox.CanFocus Then
                                    SqlPasswordBox.Focus()
                                End If
                                Exit Sub
                            End If
                        Else
                            MsgBox("Enter a valid user name to connect to SQL Server.", MsgBoxStyle.Information, AppGlobals.AppInfo.ApplicationTitle)
                            If SqlUserNameBox.CanFocus Then
                                SqlUserNameBox.Focus()
                            End If
                            Exit Sub
                        End If
                    End If

                    ' This path uses the current task name and is the same file Load checks first,
                    ' so what is saved here is prefilled the next time the form opens for this
                    ' task.
                    strServerName = Trim(SqlServerNameBox.Text)
                    strSettingsFile = AppPaths.AppPaths.AppDataPath & "\ARKSPSettings\ARKSP-" & AppGlobals.AppInfo.TaskName & "-RUNNOW.xml"
                    intRunMode = 1
                    ' The directory values start empty and get content only from the
                    ' ReadServerSettings call below; if they stay empty, the specific-account
                    ' block is skipped.
                    strDirectoryServer = ""
                    strDirectoryAccountMode = ""
                    strDirectoryUserName = ""
                    strDirectoryPassword = ""

                    ' Nothing is saved and no profile is touched unless the test connection opens;
                    ' on failure IsValidSQLSettings has already shown the error and the dialog
                    ' stays open.
                    If IsValidSQLSettings(strServerName, strAuthMode, strSQLUserName, strSQLPassword) Then
                        ' Only the directory outputs are passed as variables here; the server,
                        ' mode and SQL user positions get empty literals, so the values typed in
                        ' the form are kept.
                        AppPaths.AppPaths.ReadServerSettings("", "", "", "", "", "", "", strDirectoryServer, strDirectoryAccountMode, strDirectoryUserName, strDirectoryPassword, 2, #1/1/1111#, False)
                        ' The SQL and directory user names are each followed by an empty string
                        ' rather than their passwords; the passwords go only to the profile calls
                        ' below.
                        AppPaths.AppPaths.SaveServerSettings(strSettingsFile, GridDisplayFunctions2.StatusUpdater, intRunMode, strServerName, strAuthMode, strSQLUserName, "", strOption1, strOption2, strDirectoryServer, strDirectoryAccountMode, strDirectoryUserName, "", 2, #1/1/1111#, False)

                        strUser = ""
                        strDomain = ""
                        ' With Windows authentication no SQL credential profile is written.
                        If strAuthMode = "SQL Authentication" Then
                            ' Example: "SALES\builder" splits into domain "SALES" and user
                            ' "builder"; a name with more backslashes uses only the first two
                            ' pieces.
                            If SharePointUserName.Contains("\") Then
                                strDomain = SharePointUserName.Split("\"c).GetValue(0).ToString()
                                strUser = SharePointUserName.Split("\"c).GetValue(1).ToString()
                                ' If the SharePoint account is the logged-on Windows account
                                ' (compared case-insensitively), the SQL credentials go straight
                                ' into ProfileCatalog, replacing an existing entry. Otherwise
                                ' CreateUserProfile gets the SharePoint password, and a False
                                ' result is only logged, so OK still completes.
                                If Environment.UserDomainName.ToLower() = strDomain.ToLower() And Environment.UserName.ToLower() = strUser.ToLower() Then
                                    If AppPaths.ProfileCatalog.ProfileExists(strSQLUserName) Then
                                        AppPaths.ProfileCatalog.UpdateProfile(strSQLUserName, strSQLPassword)
                                    Else
                                        AppPaths.ProfileCatalog.AddProfile(strSQLUserName, strSQLPassword)
                                    End If
                                ElseIf Not AppPaths.AppPaths.CreateUserProfile(strDomain, strUser, SharePointPassword, strSQLUserName, strSQLPassword) Then
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog("PRRunAs", "cmdOK_Click()", "Profile cannot be created.")
                                End If
                            Else
                                ' Without a backslash the whole name is treated as the user and
                                ' the domain is passed empty.
                                If Not AppPaths.AppPaths.CreateUserProfile("", SharePointUserName, SharePointPassword, strSQLUserName, strSQLPassword) Then
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog("PRRunAs", "cmdOK_Click()", "Profile cannot be created.")
                                End If
                            End If
                        End If

                        ' Same decision as above for the directory account, but an existing
                        ' directory profile is left as it is rather than updated, and this runs
                        ' under either authentication mode.
                        If strDirectoryAccountMode = "Specific user account" Then
                            If SharePointUserName.Contains("\") Then
                                strDomain = SharePointUserName.Split("\"c).GetValue(0).ToString()
                                strUser = SharePointUserName.Split("\"c).GetValue(1).ToString()
                                If Environment.UserDomainName.ToLower() = strDomain.ToLower() And Environment.UserName.ToLower() = strUser.ToLower() Then
                                    If Not AppPaths.ProfileCatalog.ProfileExists(strDirectoryUserName) Then
                                        AppPaths.ProfileCatalog.AddProfile(strDirectoryUserName, strDirectoryPassword)
                                    End If
                                ElseIf Not AppPaths.AppPaths.CreateUserProfile(strDomain, strUser, SharePointPassword, strDirectoryUserName, strDirectoryPassword) Then
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog("PRRunAs", "cmdOK_Click()", "Directory Server Profile cannot be created.")
                                End If
                            Else
                                If Not AppPaths.AppPaths.CreateUserProfile("", SharePointUserName, SharePointPassword, strDirectoryUserName, strDirectoryPassword) Then
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog("PRRunAs", "cmdOK_Click()", "Directory Server Profile cannot be created.")
                                End If
                            End If
                        End If

                        ' Setting DialogResult before Close lets a ShowDialog caller see OK; the
                        ' Cancel button closes without setting one.
                        Me.DialogResult = System.Windows.Forms.DialogResult.OK
                        Me.Close()
                    End If
                Else
                    MsgBox("Enter a password for the specified user to connect to SharePoint.", MsgBoxStyle.Information, AppGlobals.AppInfo.ApplicationTitle)
                    If SharePointPasswordBox.CanFocus Then
                        SharePointPasswordBox.Focus()
                    End If
                End If
            Else
                MsgBox("SharePoint User name should not be empty.", MsgBoxStyle.Information, AppGlobals.AppInfo.ApplicationTitle)
                If SharePointUserNameBox.CanFocus Then
                    SharePointUserNameBox.Focus()
                End If
            End If
        Catch ex As Exception
            ' Any exception is only logged; the user sees no message and the dialog stays open.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("PRRunAs", "cmdOK_Click()", ex.Message)
        End Try
    End Sub

    Private Sub PRRunAs_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        Me.AcceptButton = OkButton
        Dim strAuthMode, strOption2, strOption1, strOption3, strServerName, strSQLUserName As String
        Try
            TaskNameLabel.Text = "Task Name:  " & AppGlobals.AppInfo.TaskName
            If Trim(mNewTaskName) = "" Then
                SharePointUserNameBox.Text = Trim(Environment.UserDomainName) & "\" & Trim(Environment.UserName)
            Else
                SharePointUserNameBox.Text = mNewTaskName
            End If

            strServerName = ""
            strSQLUserName = ""
            strAuthMode = ""
            strOption1 = ""
            strOption2 = ""
            strOption3 = ""

            ' The per-task run-now file wins over the shared ServerSettings.xml; if neither
            ' exists, the boxes stay empty.
            If File.Exists(AppPaths.AppPaths.AppDataPath & "\ARKSPSettings\ARKSP-" & AppGlobals.AppInfo.TaskName & "-RUNNOW.xml") Then
                AppPaths.AppPaths.ReadServerSettings(AppPaths.AppPaths.AppDataPath & "\ARKSPSettings\ARKSP-" & AppGlobals.AppInfo.TaskName & "-RUNNOW.xml", strServerName, strAuthMode, strSQLUserName, "", "", strOption1, strOption2, strOption3, "", "", 2, #1/1/1111#, False)
            ElseIf File.Exists(AppPaths.AppPaths.AppDataPath & "\ARKSPSettings\ServerSettings.xml") Then
                AppPaths.AppPaths.ReadServerSettings(AppPaths.AppPaths.AppDataPath & "\ARKSPSettings\ServerSettings.xml", strServerName, strAuthMode, strSQLUserName, "", "", strOption1, strOption2, strOption3, "", "", 2, #1/1/1111#, False)
            End If

            SqlServerNameBox.Text = strServerName
            ' Only a stored "SQL Authentication" changes the radio buttons here; any other stored
            ' mode leaves them as the designer set them. The SQL password is never prefilled, so
            ' it must be retyped.
            If strAuthMode = "SQL Authentication" Then
                SqlAuthRadio.Checked = True
                SqlUserNameBox.Text = strSQLUserName
            ElseIf strAuthMode = "SQL Authentication" Then
                WindowsAuthRadio.Checked = True
            End If

            ' The user name is already filled, so focus goes to the password box; before the form
            ' is visible CanFocus is normally False, which is why Shown sets focus again.
            If SharePointPasswordBox.CanFocus Then
                SharePointPasswordBox.Focus()
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("PRRunAs", "PRRunAs_Load()", ex.Message)
        End Try
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelButton.Click
        Me.Close()

    End Sub

    ''' <summary>
    ''' This runs whenever the Windows radio's Checked state changes in either direction and does
    ''' not test it, so the SQL user name and password boxes are cleared on every switch.
    ''' </summary>
    Private Sub optWindowsAuthentication_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles WindowsAuthRadio.CheckedChanged
        SqlUserNameBox.Text = ""
        SqlPasswordBox.Text = ""
        SqlUserNameLabel.Enabled = False
        SqlPasswordLabel.Enabled = False
        SqlUserNameBox.Enabled = False
        SqlPasswordBox.Enabled = False
    End Sub

    Private Sub PRRunAs_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown
        SharePointPasswordBox.Focus()
    End Sub

    ''' <summary>
    ''' Only enabling happens here; disabling the SQL boxes is left to the Windows radio handler.
    ''' </summary>
    Private Sub optSQLAuthentication_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SqlAuthRadio.CheckedChanged
        If (Me.SqlAuthRadio.Checked = True) Then
            SqlUserNameLabel.Enabled = True
            SqlPasswordLabel.Enabled = True
            SqlUserNameBox.Enabled = True
            SqlPasswordBox.Enabled = True

            If SqlUserNameBox.CanFocus = True Then
                SqlUserNameBox.Focus()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Builds a connection string for the master database and returns True only if Open leaves the
    ''' connection open. For server "SQL01" with SQL authentication and user "app" this gives
    ''' roughly "Data Source=SQL01;Initial Catalog=master;User ID=app;Password=…". The status
    ''' marquee is switched off on both the success and the failure path. On failure it logs and
    ''' shows the error with a hint, then returns False.
    ''' </summary>
    Private Function IsValidSQLSettings(ByVal strServerName As String, ByVal strAuthMode As String, ByVal strUserName As String, ByVal strPassword As String) As Boolean
        Dim sqlCon As SqlConnection = Nothing
        Dim blnValid As Boolean = False
        Dim csb As SqlConnectionStringBuilder
        Try
            GridDisplayFunctions2.StatusUpdater.MarqueeStyle = True
            GridDisplayFunctions2.StatusUpdater.OnProcessStatusUpdate("Checking SQL settings...")
            If strAuthMode = "SQL Authentication" Then
                csb = New SqlConnectionStringBuilder()
                csb.DataSource = strServerName
                csb.InitialCatalog = "master"
                csb.UserID = strUserName
                csb.Password = strPassword
                sqlCon = New SqlConnection(csb.ConnectionString)
            ElseIf strAuthMode = "Windows Authentication" Then
                csb = New SqlConnectionStringBuilder()
                csb.DataSource = strServerName
                csb.InitialCatalog = "master"
                csb.IntegratedSecurity = True
                sqlCon = New SqlConnection(csb.ConnectionString)
            End If
            ' Open blocks until the server answers or the connection timeout passes, which is why
            ' the marquee status is shown first.
            sqlCon.Open()
            If sqlCon.State = ConnectionState.Open Then
                blnValid = True
            End If
            GridDisplayFunctions2.StatusUpdater.MarqueeStyle = False
        Catch ex As Exception
            blnValid = False
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ServerSettings", "IsValidSQLSettings()", ex.Message)
            GridDisplayFunctions2.StatusUpdater.MarqueeStyle = False
            MessageBox.Show(ex.Message & vbCrLf & vbCrLf & "Ensure the password specified for the SQL user is correct / SQL user has sufficient privileges to manage databases in SQL.", AppPaths.AppPaths.GetAppIdentity().ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
        Return blnValid
    End Function

End Class
