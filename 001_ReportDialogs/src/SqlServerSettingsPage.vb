' Presents a wizard page where the user enters a SQL Server name and picks Windows or SQL
' authentication, then checks the choice by opening a real connection before the wizard moves on.
' Load fills the controls from the stored server settings and reloads the profile list, and the
' loadedAlready flag keeps those programmatic changes from counting as user edits. Validate copies
' the trimmed control values into the string fields, and the ProcessStart handler reads those
' fields to test the connection. Save copies the same fields into the shared settings object and
' clears the dirty state on the page, the navigator and the settings object.
Imports Pelvera.Office.Application.Logging
Imports System.Data.SqlClient
Imports Pelvera.Office.Application.UI
Public Class SqlServerSettingsPage
    Implements IWizardViewTransition

    ''' <summary>
    ''' Replaced in the constructor by the settings object the caller passes in, so Save writes into
    ''' that caller-supplied object rather than a private copy.
    ''' </summary>
    Dim stgs As New SqlServerSettings

    ''' <summary>
    ''' Because it is WithEvents, assigning a new instance (as Validate's error path does)
    ''' reattaches the ProcessStart handler to the new instance.
    ''' </summary>
    Private WithEvents processStatusUpdater As New Pelvera.Office.Application.UI.ProcessStatusUpdater(False)

    Dim strAuthenticationMode As String = ""
    Dim strUserName As String = ""
    Dim strPassword As String = ""
    Dim strSQLServerName As String = ""
    ''' <summary>
    ''' Set only by the ProcessStart handler after a successful connection test, and read by
    ''' Validate right after StartProcess returns to decide whether the page passes.
    ''' </summary>
    Private processStatusCompleted As Boolean = False
    ''' <summary>
    ''' False while Load is filling the controls, so the change handlers below skip marking the page
    ''' dirty for values the code itself sets; Load's Finally block sets it True.
    ''' </summary>
    Dim loadedAlready As Boolean = False
    ''' <summary>
    ''' Kept from LoadProfiles so the radio handler can fall back to the first profile when no user
    ''' name is known.
    ''' </summary>
    Private profiles() As String

    'constructor
    Friend Sub New(ByVal viewName As String, ByRef settings As SqlServerSettings)
        MyBase.New(viewName)
        Me.stgs = settings
        MyBase.IsDirty = False
        InitializeComponent()
    End Sub
    Public ReadOnly Property SupportsNext() As Boolean Implements IWizardViewTransition.SupportsNext
        Get
            Return True
        End Get
    End Property
    Public ReadOnly Property SupportsFinish() As Boolean Implements IWizardViewTransition.SupportsFinish
        Get
            ' Finish is offered only while the page holds unsaved edits, so it turns on when a
            ' change handler sets IsDirty and off again after Save or Load.
            Return IsDirty
        End Get
    End Property
    Public ReadOnly Property SupportsCancel() As Boolean Implements IWizardViewTransition.SupportsCancel
        Get
            Return True
        End Get
    End Property
    Public ReadOnly Property ValidateOnBack() As Boolean Implements IWizardViewTransition.ValidateOnBack
        Get
            Return True
        End Get
    End Property
    Public ReadOnly Property SupportsBack() As Boolean Implements IWizardViewTransition.SupportsBack
        Get
            Return True
        End Get
    End Property
    Public Overrides Sub Save()
        Try
            stgs.ServerName = strSQLServerName
            stgs.DatabaseName = strAuthenticationMode
            ' In Windows mode the stored user name and password are blanked, so credentials typed
            ' earlier do not persist.
            If strAuthenticationMode = "Windows Authentication" Then
                stgs.UserName = ""
                stgs.Password = ""
            Else
                stgs.UserName = strUserName
                stgs.Password = strPassword
            End If
            MyBase.IsDirty = False
            Navigator.IsDirty = False
        Catch ex As Exception
            Pelvera.Office.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("SQLSetingsView", "Save()", ex.Message)
        Finally
            ' Runs in Finally, so the base Save happens even when copying the values failed and
            ' was only logged.
            MyBase.Save()
        End Try
    End Sub

    ''' <summary>
    ''' The checks run in a fixed order: server name, then the SQL credentials, then a live
    ''' connection test. The first failure shows a message, focuses the offending control and
    ''' returns False, before any connection is attempted. If neither radio is checked,
    ''' strAuthenticationMode keeps its earlier value.
    ''' </summary>
    Public Overrides Function Validate() As Boolean
        Validate = True
        Try
            strSQLServerName = Trim(ServerNameTextBox.Text)
            If strSQLServerName = "" Then
                MessageBox.Show("Enter a valid SQL Server name.", AppPaths.AppPaths.GetAppIdentity().ProductTitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                If ServerNameTextBox.CanFocus Then ServerNameTextBox.Focus()
                Return False
            End If

            If SqlAuthRadio.Checked Then
                strUserName = Trim(ProfilesComboBox.Text)
                strPassword = Trim(PasswordTextBox.Text)
                If strUserName = "" Then
                    MessageBox.Show("Enter a valid user name to connect to SQL Server.", AppPaths.AppPaths.GetAppIdentity().ProductTitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    If ProfilesComboBox.CanFocus Then ProfilesComboBox.Focus()
                    Return False
                ElseIf strPassword = "" Then
                    MessageBox.Show("Enter a valid password for the specified SQL user.", AppPaths.AppPaths.GetAppIdentity().ProductTitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    If PasswordTextBox.CanFocus Then PasswordTextBox.Focus()
                    Return False
                End If
                strAuthenticationMode = "SQL Authentication"
            ElseIf WindowsAuthRadio.Checked Then
                strAuthenticationMode = "Windows Authentication"
            End If
            ' Cleared before each attempt so a success from an earlier Validate call cannot carry
            ' over.
            processStatusCompleted = False
            processStatusUpdater.StartProcess(Me, "", Nothing)
            If processStatusCompleted = False Then
                Return False
            Else
                processStatusUpdater.MarqueeStyle = False
            End If
        Catch ex As Exception
            Pelvera.Office.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("SQLServerSettingsView", "Validate()", ex.Message)
            processStatusUpdater.MarqueeStyle = False
            ' A fresh updater is created after an exception so the next attempt does not reuse the
            ' one that failed.
            processStatusUpdater = New Pelvera.Office.Application.UI.ProcessStatusUpdater(False)
            Return False
        End Try
        Return True
    End Function
    Public Overrides Sub Load()
        Dim strServerName As String = ""
        Dim strAuthentication As String = ""
        Dim savedUserName As String = ""
        Dim savedPassword As String = ""

        Try
            ' Redraw of the page is locked while the controls are filled and released with 0 on
            ' both the normal path and the error path.
            Dim lockHandle As Long = Me.Handle.ToInt32
            GridDisplayFunctions2.LockWindowUpdate(lockHandle)
            loadedAlready = False
            Dim empty1 As String = ""
            Dim empty2 As String = ""
            Dim empty3 As String = ""
            Dim empty4 As String = ""
            Dim empty5 As String = ""
            Dim empty6 As String = ""
            Dim empty7 As String = ""
            Dim iBlobMode As Integer = 2
            Dim emptyDate As DateTime = New DateTime(1111, 1, 1)
            Dim boolExportGlobalLibsForOutputs As Boolean = False
            ' Only the server name, the authentication mode and the user name are read after this
            ' call; the other arguments are passed only to fill the parameter list.
            AppPaths.AppPaths.ReadServerSettings(empty1, strServerName, strAuthentication, savedUserName, savedPassword, empty2, empty3, empty4, empty5, empty6, empty7, iBlobMode, emptyDate, boolExportGlobalLibsForOutputs)

            ServerNameTextBox.Text = strServerName

            ' Runs before the radio is checked so the list exists when the CheckedChanged handler
            ' picks a default profile.
            LoadProfiles()
            If strAuthentication = "SQL Authentication" Then
                ' Raises CheckedChanged while loadedAlready is still False, so the handler enables
                ' the controls but marks nothing dirty. Setting the text afterwards then replaces
                ' whatever default profile the handler chose.
                SqlAuthRadio.Checked = True
                ProfilesComboBox.Enabled = True
                If Not String.IsNullOrEmpty(savedUserName) Then
                    ProfilesComboBox.Text = savedUserName
                    strUserName = savedUserName
                End If
            ElseIf strAuthentication = "Windows Authentication" Then
                WindowsAuthRadio.Checked = True
            End If
            GridDisplayFunctions2.LockWindowUpdate(0)
        Catch ex As Exception
            GridDisplayFunctions2.LockWindowUpdate(0)
            Pelvera.Office.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("SQLServerSettingsView", "Load()", ex.Message)
        Finally
            ' Every flag is reset in Finally, so even a failed load leaves the page clean and
            ' ready to record user edits.
            MyBase.Load()
            loadedAlready = True
            stgs.Modified = False
            MyBase.IsDirty = False
            Navigator.IsDirty = False
        End Try
    End Sub

    ''' <summary>
    ''' Reads the fields Validate just filled and sets processStatusCompleted only when a connection
    ''' opens. A failed test or an exception leaves it False, so Validate returns False.
    ''' </summary>
    Private Sub processStatusUpdater_ProcessStart(ByVal sender As Object, ByVal e As Pelvera.Office.Application.UI.ProcessStartEventArgs) Handles processStatusUpdater.ProcessStart
        Try
            processStatusUpdater.MarqueeStyle = True
            processStatusUpdater.OnProcessStatusUpdate("Checking SQL Server availability...")
            Dim bIsValid As Boolean = IsValidSQLSettings(strSQLServerName, strAuthenticationMode, strUserName, strPassword)
            If bIsValid = True Then
                processStatusCompleted = True
            End If
        Catch ex As Exception
            Pelvera.Office.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("SQLServerSettingsView", "processStatusUpdater_ProcessStart()", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The parameters shadow the fields of the same names. The test opens a connection to the
    ''' master catalog, using a user ID and password for SQL mode or integrated security for Windows
    ''' mode. Any failure is logged, stops the marquee and shows the server name with the exception
    ''' text before returning False.
    ''' </summary>
    Private Function IsValidSQLSettings(ByVal strSQLServerName As String, ByVal strAuthenticationMode As String, ByVal strUserName As String, ByVal strPassword As String) As Boolean
        Dim objConnection As SqlConnection = Nothing
        Try
            If strAuthenticationMode = "SQL Authentication" Then
                Dim builder As New SqlConnectionStringBuilder()
                builder.DataSource = strSQLServerName
                builder.InitialCatalog = "master"
                builder.UserID = strUserName
                builder.Password = strPassword
                objConnection = New SqlConnection(builder.ConnectionString)
            ElseIf strAuthenticationMode = "Windows Authentication" Then
                Dim builder As New SqlConnectionStringBuilder()
                builder.DataSource = strSQLServerName
                builder.InitialCatalog = "master"
                builder.IntegratedSecurity = True
                objConnection = New SqlConnection(builder.ConnectionString)
            End If
            objConnection.Open()
            If objConnection.State = ConnectionState.Open Then
                Return True
            End If
        Catch ex As Exception
            Pelvera.Office.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("SQLServerSettingsView", "IsValidSQLSettings()", ex.Message)
            processStatusUpdater.MarqueeStyle = False
            Dim strErrorMessage As String = "Unable to connect to '" & strSQLServerName & "'." & vbCrLf & ex.Message & vbCrLf & vbCrLf & "- Ensure the SQL server is accessible by the specified SQL user from the computer running ARKSP." & vbCrLf & "- Ensure the password specified for the SQL user is correct / SQL user has sufficient privileges to manage databases in SQL."
            MessageBox.Show(strErrorMessage, AppPaths.AppPaths.GetAppIdentity().ProductTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        End Try
    End Function


    Private Sub LoadProfiles()

        Try
            ' Locking only the combo box avoids flicker while its items are rebuilt.
            GridDisplayFunctions2.LockWindowUpdate(ProfilesComboBox.Handle.ToInt64)
            ' The items are cleared first so repeated Load calls do not stack duplicate profiles.
            ProfilesComboBox.Items.Clear()
            profiles = AppPaths.ProfileCatalog.GetAvailableProfiles()
            ' If GetAvailableProfiles returns Nothing, reading Length throws; the exception is
            ' logged and the list stays empty.
            If profiles.Length > 0 Then
                ProfilesComboBox.Items.AddRange(profiles)
            End If
        Catch ex As Exception
            Pelvera.Office.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("SQLServerSettingsView", "LoadProfiles", ex.Message)
        Finally
            GridDisplayFunctions2.LockWindowUpdate(IntPtr.Zero.ToInt64)
            ProfilesComboBox.Refresh()
        End Try
    End Sub

    ''' <summary>
    ''' Handles both radios, so a single switch raises it twice, once for the radio losing its check
    ''' and once for the one gaining it. Each call reads the current Checked states, so both calls
    ''' lead to the same control state. If no user name is known yet, the first profile is filled
    ''' in; with profiles A and B loaded and strUserName empty, choosing SQL authentication shows A.
    ''' </summary>
    Private Sub AuthenticationRadio_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SqlAuthRadio.CheckedChanged, WindowsAuthRadio.CheckedChanged
        Try
            If SqlAuthRadio.Checked Then
                UserNameLabel.Enabled = True
                PasswordLabel.Enabled = True
                ProfilesComboBox.Enabled = True
                ' The Items.Count guard also keeps profiles(0) within bounds, because the items
                ' come only from the profiles array.
                If String.IsNullOrEmpty(strUserName) Then
                    If ProfilesComboBox.Items.Count > 0 Then
                        ProfilesComboBox.Text = profiles(0)
                    End If
                Else
                    ProfilesComboBox.Text = strUserName
                End If

                PasswordTextBox.Enabled = True
            End If
        Catch ex As Exception
            Pelvera.Office.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("SQLServerSettingsView", "1_optWindowsAuthentication_CheckedChanged()", ex.Message)
        End Try
        If WindowsAuthRadio.Checked Then
            UserNameLabel.Enabled = False
            ProfilesComboBox.Enabled = False
            PasswordLabel.Enabled = False
            PasswordTextBox.Enabled = False
            ' Clearing these boxes fires their TextChanged handlers, which after load also mark
            ' the page dirty.
            ProfilesComboBox.Text = ""
            PasswordTextBox.Text = ""
        End If
        Try
            ' The flags are set only after Load has finished, so restoring saved values never
            ' counts as an edit.
            If loadedAlready = True Then
                MyBase.IsDirty = True
                Navigator.IsDirty = True
                stgs.Modified = True
                ' The request goes out after the flags are set, so the navigator sees IsDirty
                ' already True, which SupportsFinish returns.
                Navigator.SendInvalidateRequest(Me)
            End If
        Catch ex As Exception
            Pelvera.Office.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("SQLServerSettingsView", "2_optWindowsAuthentication_CheckedChanged()", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' This handler and the three below repeat the same after-load dirty marking, so any edit to
    ''' the server name, password or profile enables Finish.
    ''' </summary>
    Private Sub ServerNameTextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ServerNameTextBox.TextChanged
        If loadedAlready = True Then
            MyBase.IsDirty = True
            Navigator.IsDirty = True
            stgs.Modified = True
            Navigator.SendInvalidateRequest(Me)
        End If
    End Sub

    Private Sub PasswordTextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles PasswordTextBox.TextChanged
        If loadedAlready = True Then
            MyBase.IsDirty = True
            Navigator.IsDirty = True
            stgs.Modified = True
            Navigator.SendInvalidateRequest(Me)
        End If
    End Sub

    Private Sub ProfilesComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ProfilesComboBox.SelectedIndexChanged
        If loadedAlready = True Then
            MyBase.IsDirty = True
            Navigator.IsDirty = True
            stgs.Modified = True
            Navigator.SendInvalidateRequest(Me)
        End If
    End Sub

    Private Sub ProfilesComboBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ProfilesComboBox.TextChanged
        If loadedAlready = True Then
            MyBase.IsDirty = True
            Navigator.IsDirty = True
            stgs.Modified = True
            Navigator.SendInvalidateRequest(Me)
        End If
    End Sub
End Class
