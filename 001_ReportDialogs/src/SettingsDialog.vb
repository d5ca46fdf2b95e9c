' A settings dialog that shows one settings page at a time inside a container view, choosing the
' page from the tree node the user selects. Each selection builds a new navigator around the
' matching page object, while the page objects are created once per dialog and kept in fields, so
' their values and Modified flags persist across switches. Apply, OK, Cancel and leaving a dirty
' page each ask the navigator to finish the current page before SaveSettings runs. SaveSettings
' writes every modified page through one shared server-settings call or to an XML file, and
' reports failure to the OK handler through SaveFailed.
Option Strict Off
Option Explicit On 

Imports Pelvera.Office.Application.UI
Imports Pelvera.Office.Application.Logging

Public Class SettingsDialog

    ''' <summary>
    ''' WhichNode is the key of the tree node to select when the form loads; an empty value selects
    ''' the first node.
    ''' </summary>
    Public Sub New(Optional ByVal WhichNode As String = "")
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' The value is kept for OnLoad, because the tree selection is made there rather than in
        ' the constructor.
        strText = WhichNode
    End Sub

    ''' <summary>
    ''' This is replaced on every tree selection; because it is declared WithEvents, the
    ''' ViewActivated handler follows whichever navigator is currently assigned.
    ''' </summary>
    Friend WithEvents Navigator As Pelvera.Office.Application.UI.NavigatorBase

    ''' <summary>
    ''' These page objects live for the whole dialog and are handed to each new navigator built for
    ''' their node.
    ''' </summary>
    Private AuditSettingForm As AuditSettings = New AuditSettings()
    Private SQLServerSetting As SqlServerSettings = New SqlServerSettings()
    Private DirectoryServerSetting As DirectoryServerSettings = New DirectoryServerSettings()
    Private EmailSetting As EmailSettings = New EmailSettings()
    Private IISLogFiles As IisLogSettings = New IisLogSettings()
    Private ProfileManagerForm As ProfileManagerSettings = New ProfileManagerSettings()
    Dim strText As String = ""
    Private SaveFailed As Boolean = False
    Public SelectedView As String
    ''' <summary>
    ''' Apply is enabled only when the activated view reports that it supports finishing, and the
    ''' Profile Manager view always disables it. Errors are logged and not rethrown.
    ''' </summary>
    Private Sub Navigator_ViewActivated(ByVal sender As Object, ByVal e As Pelvera.Office.Application.UI.ViewActivatedEventArgs) Handles Navigator.ViewActivated
        Try

            If e.View IsNot Nothing Then
                Dim wizardTransitions As Pelvera.Office.Application.UI.IWizardViewTransition = e.View
                ApplyButton.Enabled = wizardTransitions.SupportsFinish
            Else
                ApplyButton.Enabled = False
            End If
            Dim objIView As Pelvera.Office.Application.UI.IView
            objIView = e.View
            If objIView.ViewName = "Profile Manager" Then ApplyButton.Enabled = False

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKSPSetingsDialog", "Navigator_ViewActivated()", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The selected node's text is mapped to its page object, wrapped in a new navigator, and
    ''' navigation is started. LockWindowUpdate is called with the form handle before the swap and
    ''' with 0 after it, which brackets the view change.
    ''' </summary>
    Private Sub SettingsTree_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles SettingsTree.AfterSelect
        ' After an error is logged, Resume Next continues at the statement after the one that
        ' failed, so the later steps, including the unlock, still run.
        On Error GoTo ErrHandler
        SelectedView = ""
        SelectedView = SettingsTree.SelectedNode.Text
        GridDisplayFunctions2.LockWindowUpdate(Me.Handle.ToInt32)
        ' Node text must match a case exactly; text with no matching case leaves the previous
        ' navigator in place, and that navigator is then started again.
        Select Case SelectedView
            Case "Audit Settings"
                Navigator = New SettingsNavigator(Me.ContainerView, SelectedView, AuditSettingForm)
            Case "SQL Server Settings"
                Navigator = New SettingsNavigator(Me.ContainerView, SelectedView, SQLServerSetting)
            Case "IIS Log Files Directory"
                Navigator = New SettingsNavigator(Me.ContainerView, SelectedView, IISLogFiles)
            Case "Email Settings"
                Navigator = New SettingsNavigator(Me.ContainerView, SelectedView, EmailSetting)
            Case "Directory Server Settings"
                Navigator = New SettingsNavigator(Me.ContainerView, SelectedView, DirectoryServerSetting)
            Case "Profile Manager"
                Navigator = New SettingsNavigator(Me.ContainerView, SelectedView, ProfileManagerForm)
        End Select
        ' Focus is returned to the tree so that the user can keep moving through the nodes with
        ' the keyboard.
        Navigator.StartNavigation()
        If SettingsTree.CanFocus Then
            SettingsTree.Focus()
        End If
        GridDisplayFunctions2.LockWindowUpdate(0)
        Exit Sub
ErrHandler:
        ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKSPSettingsDialog", "SettingsTree_AfterSelect()", Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' Setting SelectedNode here raises the tree's select events, which build the first navigator.
    ''' Nodes(strText) looks the node up by key, not by text. Base OnLoad sits in Finally so the
    ''' Load event is still raised if selection fails.
    ''' </summary>
    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        Try
            If String.IsNullOrEmpty(strText) Then
                SettingsTree.SelectedNode = SettingsTree.Nodes(0)
            Else
                SettingsTree.SelectedNode = SettingsTree.Nodes(strText)
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKSPSettingsDialog", "OnLoad()", ex.Message)
        Finally
            MyBase.OnLoad(e)
        End Try
    End Sub

    ''' <summary>
    ''' Nothing is saved unless the finish step succeeds. SaveSettings writes every modified page,
    ''' not only the current one. The Audit and Profile Manager pages are excluded from it, so for
    ''' them only the navigator's finish step runs.
    ''' </summary>
    Private Sub cmdApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ApplyButton.Click
        If Not Navigator.Navigate("finish") Then Exit Sub
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        If SelectedView <> "Audit Settings" And SelectedView <> "Profile Manager" Then SaveSettings()
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        ApplyButton.Enabled = False
    End Sub

    ''' <summary>
    ''' If the finish step fails, the dialog closes only when the navigator is not dirty; otherwise
    ''' it stays open. SaveFailed is reset before saving so that an earlier failure does not block
    ''' this attempt. Setting DialogResult on a modal dialog closes it.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OkButton.Click
        Try
            If Not Navigator.Navigate("finish") Then
                If Not Navigator.IsDirty Then Me.Close()
                Exit Sub
            End If
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
            SaveFailed = False
            If SelectedView <> "Audit Settings" And SelectedView <> "Profile Manager" Then SaveSettings()
            If SaveFailed Then
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                MessageBox.Show("The settings could not be saved.", AppPaths.AppPaths.GetAppIdentity().Title, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
            End If
            Me.DialogResult = Windows.Forms.DialogResult.OK
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKSPSettingsDialog", "cmdOK_Click()", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Each page is written only when dirty, and its flag is cleared after its write succeeds. A
    ''' failed write skips the remaining pages, leaves their flags set and sets SaveFailed.
    ''' </summary>
    Private Sub SaveSettings()
        Try
            If SQLServerSetting.Modified Then
                ' Each of the three calls below passes a different value in this position (1, 2 or
                ' 3) and fills only its own page's argument slots, leaving the other slots empty.
                Dim smtpServerType As Integer = 1
                ' Pages are saved in this order: database, email, directory, then log files. For
                ' example, if the email write fails, the directory and log-file pages are not
                ' attempted.
                If Not AppPaths.AppPaths.SaveServerSettings("", GridDisplayFunctions2.StatusUpdater, smtpServerType, SQLServerSetting.ServerName, SQLServerSetting.DatabaseName, SQLServerSetting.UserName, SQLServerSetting.Password, "", "", "", "", "", "", 2, #1/1/1111#, False) Then Throw New System.IO.IOException("Server settings were not saved.")
                SQLServerSetting.Modified = False
            End If
            If EmailSetting.Modified Then
                Dim smtpServerType As Integer = 2
                If Not AppPaths.AppPaths.SaveServerSettings("", GridDisplayFunctions2.StatusUpdater, smtpServerType, "", "", "", "", EmailSetting.SmtpServer, EmailSetting.SenderAddress, "", "", "", "", 2, #1/1/1111#, False) Then Throw New System.IO.IOException("Server settings were not saved.")
                ' The export file is updated before the flag is cleared. If this throws, the email
                ' page stays Modified even though its server save succeeded, and the next save
                ' repeats both steps.
                SetTasksReportsExportSettings()
                EmailSetting.Modified = False
            End If
            If DirectoryServerSetting.Modified Then
                Dim smtpServerType As Integer = 3
                If Not AppPaths.AppPaths.SaveServerSettings("", GridDisplayFunctions2.StatusUpdater, smtpServerType, "", "", "", "", "", "", DirectoryServerSetting.ServerAddress, DirectoryServerSetting.SearchBase, DirectoryServerSetting.UserName, DirectoryServerSetting.Domain, 2, #1/1/1111#, False) Then Throw New System.IO.IOException("Server settings were not saved.")
                DirectoryServerSetting.Modified = False
            End If
            If IISLogFiles.Modified Then
                Dim Path As String = ""
                ' The file is written to
                ' ApplicationDataDirectory\ARKSPSettings\IISLogFilesDirectory.xml, and only the
                ' first table of LogData is written.
                Path = System.IO.Path.Combine(System.IO.Path.Combine(AppPaths.AppPaths.ApplicationDataDirectory, "ARKSPSettings"), "IISLogFilesDirectory.xml")
                IISLogFiles.LogData.Tables(0).WriteXml(Path)
                IISLogFiles.Modified = False
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKSPSettingsDialog", "SaveSettings()", ex.Message)
            SaveFailed = True
        End Try
    End Sub
    ''' <summary>
    ''' This copies the trimmed SMTP server and sender address into every row of the report export
    ''' settings file. Nothing happens when the file does not exist. Errors are logged and rethrown,
    ''' so SaveSettings records a failure.
    ''' </summary>
    Private Sub SetTasksReportsExportSettings()
        Dim DB As Boolean = True
        Dim CopyDS As New DataSet
        Dim dt As New DataTable("ReportExportSettings")
        Try
            If System.IO.File.Exists(AppPaths.AppPaths.ApplicationDataDirectory & "\ARKSPSettings\ReportExportSettings.xml") Then
                CopyDS.Tables.Add(dt)
                ' The schema is applied before ReadXml so that the file's data is read into the
                ' predefined columns of this table.
                AppPaths.DataTableSchemas.CreateDataTableSchema(dt)
                CopyDS.ReadXml(AppPaths.AppPaths.ApplicationDataDirectory & "\ARKSPSettings\ReportExportSettings.xml")
                dt = CopyDS.Tables("ReportExportSettings")
                Dim rows As DataRow() = dt.[Select]()
                For Each dr As DataRow In rows
                    dr("SMTP Server Name") = Trim(EmailSetting.SmtpServer)
                    dr("Email Sender Address") = Trim(EmailSetting.SenderAddress)
                Next
                dt.AcceptChanges()
                ' Tables(0) is the table added above, so this writes the edited rows back over the
                ' same file.
                CopyDS.Tables(0).WriteXml(AppPaths.AppPaths.ApplicationDataDirectory & "\ARKSPSettings\ReportExportSettings.xml")
                dt = Nothing
                CopyDS = Nothing
                DB = True
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKSPSettingsDialog", "SetTasksReportsExportSettings()", ex.Message)
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' References to the page objects and the navigator are released when the form closes.
    ''' </summary>
    Private Sub ARKSPSettingsDialog_Closing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        SQLServerSetting = Nothing
        AuditSettingForm = Nothing
        IISLogFiles = Nothing
        EmailSetting = Nothing
        DirectoryServerSetting = Nothing
        ProfileManagerForm = Nothing
        Navigator = Nothing
    End Sub

    ''' <summary>
    ''' This runs before the selection moves, so SelectedNode is still the page being left. For the
    ''' Audit page the user is asked, the finish step runs only on Yes, and the dirty flag is
    ''' cleared either way. For other pages the finish step runs first. On success the user is
    ''' asked, and Yes saves all modified pages. On failure the flag stays set and the move is
    ''' cancelled, keeping the user on the page that failed.
    ''' </summary>
    Private Sub SettingsTree_BeforeSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles SettingsTree.BeforeSelect
        Dim selectSTRNode As String = ""
        Try
            If Navigator IsNot Nothing Then
                If Navigator.IsDirty Then
                    selectSTRNode = SettingsTree.SelectedNode.Text
                    If selectSTRNode = "Audit Settings" Then
                        If MessageBox.Show("Do you want to save settings?", AppPaths.AppPaths.GetAppIdentity().Title, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                            Navigator.Navigate("finish")
                        End If
                        Navigator.IsDirty = False
                    ElseIf Navigator.Navigate("finish") Then
                        If SettingsTree.SelectedNode IsNot Nothing Then
                            If MessageBox.Show("Do you want to save settings?", AppPaths.AppPaths.GetAppIdentity().Title, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                                SaveSettings()
                            End If
                            Navigator.IsDirty = False
                        End If
                    Else
                        Navigator.IsDirty = True
                        e.Cancel = True
                    End If
                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKSPSettingsDialog", "SettingsTree_BeforeSelect()", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' When the navigator is dirty, the user is offered a save. The dialog then closes unless the
    ''' finish step fails on a page other than Audit. Answering No closes without saving.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelButton.Click
        Dim selectSTRNode As String = ""
        Dim IsSuccess As Boolean = True
        Try
            If Navigator IsNot Nothing Then
                If Navigator.IsDirty Then
                    If MessageBox.Show("Do you want to save changes?", AppPaths.AppPaths.GetAppIdentity().Title, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                        selectSTRNode = SettingsTree.SelectedNode.Text
                        If selectSTRNode = "Audit Settings" Then
                            Navigator.Navigate("finish")
                        ElseIf Navigator.Navigate("finish") Then
                            SaveSettings()
                        Else
                            Navigator.IsDirty = True
                            IsSuccess = False
                        End If
                    End If
                End If
            End If
            If IsSuccess = True Then
                Me.Close()
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKSPSettingsDialog", "cmdCancel_Click()", ex.Message)
        End Try
    End Sub
End Class
