' Lets a wizard page pick a directory server and how to authenticate to it. Load fills the
' controls from stored server settings and the profile list. Validate copies the controls into the
' private fields and rejects empty required values. Save then writes those fields onto the
' settings object shared through the constructor, so Save depends on Validate having run first.
' The change handlers mark the page, the navigator and the settings object dirty only once Load
' has set the initialized flag, so filling the controls in code does not count as an edit.
Imports Pelvera.Office.Application
Imports Pelvera.Office.Application.UI
Imports Pelvera.ARKSP.UIManagement
Imports Pelvera.Office.Application.Logging

Public Class DirectoryServerSettingsView
    Inherits Pelvera.Office.Application.UI.FormView
    Implements Pelvera.Office.Application.UI.IWizardViewTransition

    ''' <summary>
    ''' The New instance is replaced by the constructor argument, so every write in Save reaches the
    ''' caller's object.
    ''' </summary>
    Private WizObj As New DirectoryServerSettings
    Private m_strSvrName As String = ""
    Private m_strAuthnToUse As String = ""
    Private m_strUser As String = ""
    Private m_strPass As String = ""
    ''' <summary>
    ''' Stays False while Load fills the controls, so the change handlers ignore changes made in
    ''' code.
    ''' </summary>
    Private m_blnInitialized As Boolean = False

    ''' <summary>
    ''' Filled by LoadProfiles; the specific-user handler takes its first element as the default
    ''' user name.
    ''' </summary>
    Dim m_aryProfilesList() As String
    Friend Sub New(ByVal sTitle As String, ByRef objWizObj As DirectoryServerSettings)
        MyBase.New(sTitle)

        WizObj = objWizObj

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Public ReadOnly Property SupportsBack() As Boolean Implements Pelvera.Office.Application.UI.IWizardViewTransition.SupportsBack
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property SupportsCancel() As Boolean Implements Pelvera.Office.Application.UI.IWizardViewTransition.SupportsCancel
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Finish is offered only after the page has been edited since it was last loaded or saved.
    ''' </summary>
    Public ReadOnly Property SupportsFinish() As Boolean Implements Pelvera.Office.Application.UI.IWizardViewTransition.SupportsFinish
        Get
            Return IsDirty
        End Get
    End Property

    Public ReadOnly Property SupportsNext() As Boolean Implements Pelvera.Office.Application.UI.IWizardViewTransition.SupportsNext
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property ValidateOnBack() As Boolean Implements Pelvera.Office.Application.UI.IWizardViewTransition.ValidateOnBack
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Uses the values captured by the last Validate; unless the specific-user mode was chosen,
    ''' both user fields are blanked. The base Save in Finally runs even when an assignment throws,
    ''' which is logged.
    ''' </summary>
    Public Overrides Sub Save()
        Try
            WizObj.ServerAddress = m_strSvrName
            WizObj.SearchBase = m_strAuthnToUse
            If m_strAuthnToUse = "Specific user account" Then
                WizObj.UserName = m_strUser
                WizObj.Domain = m_strPass
            Else
                WizObj.UserName = ""
                WizObj.Domain = ""
            End If

            Me.IsDirty = False
            Navigator.IsDirty = False
        Catch ex As Exception
            Call ErrorLog.ActiveErrorLogWriter.WriteToLog("DirectoryServerSettingsView", "Save()", ex.Message)
        Finally
            MyBase.Save()
        End Try
    End Sub

    ''' <summary>
    ''' Each required value is checked in turn, and the first empty one gets a message and focus,
    ''' then returns False. For example, a server name of three spaces trims to "" and stops here.
    ''' </summary>
    Public Overrides Function Validate() As Boolean
        Try
            'Get the Directory Server name
            m_strSvrName = Trim(Me.DirectoryServerNameTextBox.Text)
            If m_strSvrName = "" Then
                MessageBox.Show("Directory Server name should not be empty.", "DirectoryServerSettings", MessageBoxButtons.OK, MessageBoxIcon.Information)
                If Me.DirectoryServerNameTextBox.CanFocus Then
                    Me.DirectoryServerNameTextBox.Focus()
                End If
                Return False
            End If
            ' If neither option is checked, the authentication text keeps its previous value and
            ' the method still returns True.
            If Me.SpecificUserOption.Checked Then
                m_strUser = Trim(Me.ProfilesComboBox.Text)
                ' The password is kept exactly as typed, including leading and trailing spaces.
                m_strPass = Me.PasswordTextBox.Text
                If m_strUser = "" Then
                    MessageBox.Show("User name should not be empty.", "DirectoryServerSettings", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    If Me.ProfilesComboBox.CanFocus Then
                        Me.ProfilesComboBox.Focus()
                    End If
                    Return False
                ElseIf m_strPass = "" Then
                    MessageBox.Show("Password should not be empty.", "DirectoryServerSettings", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    If Me.PasswordTextBox.CanFocus Then
                        Me.PasswordTextBox.Focus()
                    End If
                    Return False
                End If
                m_strAuthnToUse = "Specific user account"
            ElseIf Me.CurrentUserOption.Checked Then
                ' The user becomes the operating system login name, and the password field is left
                ' unchanged.
                m_strUser = Environment.UserName
                m_strAuthnToUse = "Use currently logged on user"
            End If
            Return True
        Catch ex As Exception
            ' Any exception rejects the page with no message and no log entry.
            Return False
        End Try
    End Function

    Public Overrides Sub Load()
        Try
            Dim strHost As String
            Dim strDB As String
            Dim strUser As String
            Dim strPass As String
            Try
                strHost = ""
                strDB = ""
                strUser = ""
                strPass = ""
                ' Window redraws stay locked while the controls are filled, and both paths below
                ' unlock them.
                Dim lngParent As IntPtr = Me.Handle
                Call GridDisplayFunctions2.LockWindowUpdate(lngParent.ToInt32)
                ' Turned off first so that setting Text and Checked below raises no dirty marks.
                m_blnInitialized = False
                Call AppPaths.AppPaths.ReadServerSettings("", "", "", "", "", "", "", strHost, strDB, strUser, strPass, 2, #1/1/1111#, False)
                Me.DirectoryServerNameTextBox.Text = strHost
                ' Profiles must be loaded before an option is checked, because the specific-user
                ' handler may read the first profile.
                Call LoadProfiles()

                ' The second value read holds the authentication mode; any other text leaves both
                ' options as they were.
                If strDB = "Specific user account" Then
                    Me.SpecificUserOption.Checked = True
                    Me.ProfilesComboBox.Enabled = True
                    If Not String.IsNullOrEmpty(strUser) Then
                        Me.ProfilesComboBox.Text = strUser
                        m_strUser = strUser
                    End If
                ElseIf strDB = "Use currently logged on user" Then
                    Me.CurrentUserOption.Checked = True
                End If

                Call GridDisplayFunctions2.LockWindowUpdate(0)
                m_blnInitialized = True
                Me.IsDirty = False
                Navigator.IsDirty = False
                ' The flags are reset last, after all programmatic control changes are done.
                WizObj.Modified = False
            Catch ex As Exception
                ' On failure the flag stays False, so later control changes on this page do not
                ' set the dirty flags.
                Call GridDisplayFunctions2.LockWindowUpdate(0)
                Call ErrorLog.ActiveErrorLogWriter.WriteToLog("DirectoryServerSettingsView", "Load()", ex.Message)
            End Try
        Finally
            MyBase.Load()
        End Try
    End Sub

    ''' <summary>
    ''' CheckedChanged fires on both checking and unchecking, so this runs whenever the option
    ''' changes state in either direction.
    ''' </summary>
    Private Sub CurrentUserOption_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CurrentUserOption.CheckedChanged

        UserNameLabel.Enabled = False
        PasswordLabel.Enabled = False
        ProfilesComboBox.Enabled = False
        PasswordTextBox.Enabled = False
        ' Clearing the text raises the text-changed handlers, which mark the page dirty only after
        ' initialization.
        Me.ProfilesComboBox.Text = ""
        Me.PasswordTextBox.Text = ""
        If m_blnInitialized = True Then
            Me.IsDirty = True
            Navigator.IsDirty = True
            WizObj.Modified = True
            Navigator.SendInvalidateRequest(Me)
        End If
    End Sub

    Private Sub SpecificUserOption_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SpecificUserOption.CheckedChanged
        UserNameLabel.Enabled = True
        PasswordLabel.Enabled = True
        ProfilesComboBox.Enabled = True
        PasswordTextBox.Enabled = True

        ' A user remembered from Load or Validate is preferred; otherwise the first profile is
        ' used, so profiles {"x","y"} give "x".
        If String.IsNullOrEmpty(m_strUser) Then
            ' The item count guards index 0 of the array, because the combo box holds exactly the
            ' array's entries when it is filled.
            If ProfilesComboBox.Items.Count > 0 Then
                ProfilesComboBox.Text = m_aryProfilesList(0)
            End If
        Else
            ProfilesComboBox.Text = m_strUser
        End If

        If m_blnInitialized = True Then
            Me.IsDirty = True
            Navigator.IsDirty = True
            WizObj.Modified = True
            Navigator.SendInvalidateRequest(Me)
        End If
    End Sub

    ''' <summary>
    ''' One handler serves three text boxes, since any edit to them means the same thing.
    ''' </summary>
    Private Sub DirectoryServerNameTextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DirectoryServerNameTextBox.TextChanged, PasswordTextBox.TextChanged, UserNameTextBox.TextChanged
        If m_blnInitialized = True Then
            Me.IsDirty = True
            Navigator.IsDirty = True
            WizObj.Modified = True
            Navigator.SendInvalidateRequest(Me)
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the combo box from the profile catalog. An empty result leaves it empty, and an
    ''' exception is logged with the list already cleared.
    ''' </summary>
    Private Sub LoadProfiles()
        Try
            Call GridDisplayFunctions2.LockWindowUpdate(Me.ProfilesComboBox.Handle)
            'Clear the profiles in the Combobox
            Me.ProfilesComboBox.Items.Clear()

            'get the profile details
            m_aryProfilesList = AppPaths.ProfileCatalog.FindUsers()
            If m_aryProfilesList.Length > 0 Then
                Me.ProfilesComboBox.Items.AddRange(m_aryProfilesList)
            End If
        Catch ex As Exception
            Call ErrorLog.ActiveErrorLogWriter.WriteToLog("SQLServerSettingsView", "LoadProfiles()", ex.Message)
        Finally
            ' Unlocking and refreshing in Finally keeps the combo box from being left frozen when
            ' the lookup throws.
            Call GridDisplayFunctions2.LockWindowUpdate(System.IntPtr.Zero)
            Me.ProfilesComboBox.Refresh()
        End Try
    End Sub

    ''' <summary>
    ''' Picking from the list and typing (next handler) both count as edits.
    ''' </summary>
    Private Sub ProfilesComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ProfilesComboBox.SelectedIndexChanged
        If m_blnInitialized = True Then
            Me.IsDirty = True
            Navigator.IsDirty = True
            WizObj.Modified = True
            Navigator.SendInvalidateRequest(Me)
        End If

    End Sub

    ''' <summary>
    ''' Programmatic Text assignments during Load reach here but are ignored until initialization
    ''' ends.
    ''' </summary>
    Private Sub ProfilesComboBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ProfilesComboBox.TextChanged
        If m_blnInitialized = True Then
            Me.IsDirty = True
            Navigator.IsDirty = True
            WizObj.Modified = True
            Navigator.SendInvalidateRequest(Me)
        End If
    End Sub
End Class
