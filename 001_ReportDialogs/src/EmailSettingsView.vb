' Shows a wizard page where the user edits the SMTP server and sender address held in an
' EmailSettings object. Load fills the two text boxes from stored server settings while window
' redrawing is locked, then sets mLoaded so that later text changes mark the page, the navigator
' and the settings object as modified. Validate checks the two fields, and Save copies them into
' the EmailSettings object and clears the dirty flags. Finish is enabled only while the page is
' dirty, so the text-change handlers and the Load and Save methods together decide when Finish is
' available.
Imports Pelvera.Office.Application.UI
Imports Pelvera.Office.Application.Logging

Partial Public Class EmailSettingsView
    Implements IWizardViewTransition
    Private mEmailSettings As New EmailSettings
    ''' <summary>
    ''' Setting Text in Load raises TextChanged, so without this flag, loading stored values would
    ''' look like a user edit and mark everything dirty.
    ''' </summary>
    Private mLoaded As Boolean = False
    ''' <summary>
    ''' Parameterized constructor
    ''' </summary>
    Friend Sub New(ByVal Status As String, ByRef emailSettings As EmailSettings)
        MyBase.New(Status)
        ' Replaces the default instance from the field initializer, so Save and the change
        ' handlers write to the object passed in here.
        Me.mEmailSettings = emailSettings
        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub
    ''' <summary>
    ''' SupportsBack method
    ''' </summary>
    Public ReadOnly Property SupportsBack() As Boolean Implements IWizardViewTransition.SupportsBack
        Get
            Return True
        End Get
    End Property
    ''' <summary>
    ''' SupportsCancel function
    ''' </summary>
    Public ReadOnly Property SupportsCancel() As Boolean Implements IWizardViewTransition.SupportsCancel
        Get
            Return True 'cancel always enabled
        End Get
    End Property
    ''' <summary>
    ''' SupportsFinish function
    ''' </summary>
    Public ReadOnly Property SupportsFinish() As Boolean Implements IWizardViewTransition.SupportsFinish
        Get
            ' IsDirty is set only by the TextChanged handlers after loading, and is cleared by
            ' Load and Save, so Finish is enabled from the first real edit until the next save.
            Return IsDirty 'finish enabled if user edits the text box
        End Get
    End Property
    ''' <summary>
    ''' SupportsNext Function
    ''' </summary>
    Public ReadOnly Property SupportsNext() As Boolean Implements IWizardViewTransition.SupportsNext
        Get
            Return True
        End Get
    End Property
    ''' <summary>
    ''' ValidatesOnBack function
    ''' </summary>
    Public ReadOnly Property ValidateOnBack() As Boolean Implements IWizardViewTransition.ValidateOnBack
        Get
            Return True
        End Get
    End Property
    ''' <summary>
    ''' Save function
    ''' </summary>
    Public Overrides Sub Save()
        Try
            mEmailSettings.SmtpServer = SmtpServerTextBox.Text
            mEmailSettings.SenderAddress = FromAddressTextBox.Text
            ' Both flags are cleared after the values are stored, which turns Finish off again
            ' through SupportsFinish.
            Me.IsDirty = False
            Navigator.IsDirty = False
        Catch exp As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("EmailSettingsView", "Save()", exp.Message)
        Finally
            ' Runs in Finally, so the base save happens even when copying the text fails and is
            ' only logged.
            MyBase.Save()
        End Try
    End Sub
    ''' <summary>
    ''' Validate function
    ''' </summary>
    Public Overrides Function Validate() As Boolean
        Try
            Dim strSmtpServer As String = ""
            Dim strFromAddress As String = ""
            strSmtpServer = Trim(Me.SmtpServerTextBox.Text)
            strFromAddress = Trim(Me.FromAddressTextBox.Text)
            ' Leaving both fields blank is accepted, and whitespace-only text counts as blank
            ' because of the Trim above. For example, server "" and sender "   " both become ""
            ' and the method returns True.
            If String.IsNullOrEmpty(strSmtpServer) And String.IsNullOrEmpty(strFromAddress) Then
                'Both the textbox values are empty.
                Return True
            End If
            ' A sender address without a server is rejected with a message.
            If String.IsNullOrEmpty(strSmtpServer) = True Then
                MessageBox.Show("Enter a valid SMTP Server name.", AppPaths.AppPaths.GetAppIdentity().ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return (False)
            End If
            If String.IsNullOrEmpty(strFromAddress) = False Then
                ' An address that fails the check returns False here without showing a message.
                If AppNamespace.AppInfo.IsValidEmailAddress(strFromAddress, True) Then
                    Return True
                Else
                    Return False
                End If
            Else
                MessageBox.Show("Enter a valid From (Sender) e-mail address.", AppPaths.AppPaths.GetAppIdentity().ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return (False)
            End If
        Catch exp As Exception
            ' After a logged exception, the function reaches its end and returns the default
            ' False, so navigation is blocked.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("EmailSettingsView", "Validate()", exp.Message)
        End Try
    End Function
    ''' <summary>
    ''' Load function
    ''' </summary>
    Public Overrides Sub Load()
        Try
            Try
                ' Redraw stays locked while the fields are filled. It is released once the fields
                ' are set, or in the Catch, so a failure cannot leave the window frozen.
                GridDisplayFunctions2.LockWindowUpdate(Me.Handle.ToInt32())
                ' Cleared before any text is assigned, so the TextChanged events raised by the
                ' next lines are ignored.
                Me.mLoaded = False
                If Me.SmtpServerTextBox.CanFocus Then
                    Me.SmtpServerTextBox.Focus()
                End If
                Dim strSmtpServer As String = ""
                Dim strEmailFromAddress As String = ""
                Dim strEmailTitle As String = ""
                Dim strEmailToAddress As String = ""
                Dim strEmailCCAddress As String = ""
                Dim strEmailBCCAddress As String = ""
                Dim strEmailSubject As String = ""
                Dim strEmailBody As String = ""
                Dim strTolerance As String = ""
                Dim strTargetFolder As String = ""
                Dim strReportFormat As String = ""
                ' Only the server and sender values are used afterwards. The other locals exist
                ' only to fill the parameters of ReadServerSettings.
                Dim intForecastPeriod As Int32 = 2
                Dim dtScheduledStartDate As DateTime = #1/1/1111#
                Dim bUseStartDateAsOneTime As Boolean = False
                AppPaths.AppPaths.ReadServerSettings(strEmailTitle, strEmailToAddress, strEmailCCAddress, strEmailBCCAddress, strEmailSubject, strSmtpServer, strEmailFromAddress, strEmailBody, strTolerance, strTargetFolder, strReportFormat, intForecastPeriod, dtScheduledStartDate, bUseStartDateAsOneTime)
                Me.SmtpServerTextBox.Text = strSmtpServer
                Me.FromAddressTextBox.Text = strEmailFromAddress
                GridDisplayFunctions2.LockWindowUpdate(0)
                ' Set only after both text boxes hold the stored values, and then the dirty and
                ' Modified flags are reset, so a freshly loaded page starts unmodified.
                Me.mLoaded = True
                Me.IsDirty = False
                Me.Navigator.IsDirty = False
                'set the changed flag as false
                Me.mEmailSettings.Modified = False
            Catch exp As Exception
                GridDisplayFunctions2.LockWindowUpdate(0)
                ErrorLog.ActiveErrorLogWriter.WriteToLog("EmailSettingsView", "Load()", exp.Message)
            End Try
        Finally
            ' The base Load runs whether or not reading the settings succeeded.
            MyBase.Load()
        End Try
    End Sub
    Private Sub FromAddressTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FromAddressTextBox.TextChanged
        ' Text changes that happen before or during Load are ignored.
        If mLoaded Then
            Me.IsDirty = True
            Navigator.IsDirty = True
            Me.mEmailSettings.Modified = True

            ' Called after the flags are set, so whatever the navigator re-reads for this page
            ' sees the dirty state.
            Navigator.SendInvalidateRequest(Me)
        End If
    End Sub
    ''' <summary>
    ''' Mirrors the sender handler: any edit made after loading marks the page, navigator and
    ''' settings as changed.
    ''' </summary>
    Private Sub SmtpServerTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SmtpServerTextBox.TextChanged
        If Me.mLoaded Then
            Me.IsDirty = True
            Navigator.IsDirty = True
            'set the changed flag
            Me.mEmailSettings.Modified = True
            Navigator.SendInvalidateRequest(Me)
        End If
    End Sub
End Class
