' Lets the user collect SharePoint site collection URLs, read a site's current audit mask into a
' set of check boxes, and write a new mask back to the site. Tab 0 holds URLs the user types or
' browses to in UrlList, and tab 1 shows ConfiguredUrlList, filled from an XML file of sites
' already configured. Every long action is started through one ProcessStatusUpdater under a
' process name, and its ProcessStart handler chooses the work by that name. A successful apply
' appends the site URL to the XML file, so the site shows on tab 1 the next time it loads. Dirty
' state is kept in three places (the view, the navigator and the shared AuditSettings object), and
' each change sends an invalidate request so the wizard re-reads its button states.
Imports Microsoft.SharePoint

Public Class AuditSettingsView
    Inherits Pelvera.Office.Application.UI.FormView
    Implements Pelvera.Office.Application.UI.IWizardViewTransition

    ''' <summary>
    ''' Replaced in the constructor by the caller's settings object, so the Modified flag set and
    ''' cleared here is the one the caller sees.
    ''' </summary>
    Dim mARKSPSettings As AuditSettings = New AuditSettings()
    ''' <summary>
    ''' Gates SettingChanged: check box and radio changes mark the wizard dirty only after this is
    ''' True. cmdGetAuditInfo_Click sets it False on entry and True at the end. Adding a URL or
    ''' loading configured URLs also sets it.
    ''' </summary>
    Dim ExecuteAudit As Boolean = False
    ''' <summary>
    ''' Set by ApplyAuditSettings before ApplyAuditSettingsToSite runs, then read by that method,
    ''' UpdateAuditFlags and ReadWriteUrlList for opening the site, logging and the stored URL list,
    ''' so it must be assigned before those calls.
    ''' </summary>
    Dim msSiteURL As String
    ''' <summary>
    ''' Cleared by ApplyAuditSettings and set True by ApplyAuditSettingsToSite on entry. Only a
    ''' successful UpdateAuditFlags clears it again, so any step that fails leaves it True and picks
    ''' the failure message.
    ''' </summary>
    Dim mbApplyFailed As Boolean = False

    ''' <summary>
    ''' Settings are stored before InitializeComponent, so they are already in place when the
    ''' designer code raises any events.
    ''' </summary>
    Friend Sub New(ByVal viewName As String, ByRef settings As AuditSettings)
        MyBase.New(viewName)
        mARKSPSettings = settings
        Me.InitializeComponent()
    End Sub
#Region "Wizard events"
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
    ''' Finish is offered only while the view is dirty. The SendInvalidateRequest calls throughout
    ''' the class make the navigator query this again.
    ''' </summary>
    Public ReadOnly Property SupportsFinish() As Boolean Implements Pelvera.Office.Application.UI.IWizardViewTransition.SupportsFinish
        Get
            Return Me.IsDirty()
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
    ''' Checks only the list on the active tab: tab 0 needs at least one UrlList entry, tab 1 at
    ''' least one ConfiguredUrlList entry. Any other index passes. It checks the item count, not
    ''' whether an item is selected.
    ''' </summary>
    Public Overrides Function Validate() As Boolean Implements Pelvera.Office.Application.UI.IWizardViewTransition.Validate
        If UrlsTab.SelectedIndex = 0 Then
            If Me.UrlList.Items.Count = 0 Then
                MsgBox("Please select or enter a valid top level site collection URL.", MsgBoxStyle.Exclamation, AppPaths.AppPaths.__n616c1ae922792acb1c50e239().__n13e3f93db889483b6d6fe96f)
                Return False
            End If
        Else
            If UrlsTab.SelectedIndex = 1 Then
                If Me.ConfiguredUrlList.Items.Count = 0 Then
                    MsgBox("Please select or enter a valid top level site collection URL.", MsgBoxStyle.Exclamation, AppPaths.AppPaths.__n616c1ae922792acb1c50e239().__n13e3f93db889483b6d6fe96f)
                    Return False
                End If
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' Starts the "Update Audit Events" process, which the ProcessStart handler maps to
    ''' ApplyAuditSettings, only when the active tab's list has entries. The Finally block always
    ''' runs the base Save, clears the three dirty flags and invalidates, even after a logged
    ''' exception.
    ''' </summary>
    Public Overrides Sub Save() Implements Pelvera.Office.Application.UI.IWizardViewTransition.Save
        Try
            If UrlsTab.SelectedIndex() = 0 Then
                If Me.UrlList.Items.Count > 0 Then
                    Me.UpdateAuditInfoStatusUpdater.StartProcess(Me, "Update Audit Events")
                End If
            Else
                If UrlsTab.SelectedIndex() = 1 Then
                    If Me.ConfiguredUrlList.Items.Count > 0 Then
                        Me.UpdateAuditInfoStatusUpdater.StartProcess(Me, "Update Audit Events")
                    End If
                End If
            End If
            ' Clears all eight check boxes after the update so the page no longer shows the mask
            ' just applied.
            ResetAuditSettingsControls()
        Catch ex As Exception
            Pelvera.Office.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("AuditSettingsView", "Save()", ex.Message)
        Finally
            MyBase.Save()
            Me.IsDirty = (False)
            mARKSPSettings.Modified = False
            Me.Navigator.SendInvalidateRequest(Me)
        End Try
    End Sub
#End Region

#Region "Top level wizard actions"
    ''' <summary>
    ''' The only updater in the view. WithEvents lets the ProcessStart and ProcessCancel handlers
    ''' below attach to it. Each name passed to StartProcess must exactly match a branch in
    ''' JobStart_via_ProcessStatusUpdater, or nothing runs.
    ''' </summary>
    Private WithEvents UpdateAuditInfoStatusUpdater As Pelvera.Office.Application.UI.ProcessStatusUpdater = New Pelvera.Office.Application.UI.ProcessStatusUpdater(False)
#End Region

#Region "Top level wizard buttons: Browse and Add URL Button Click events"
    ''' <summary>
    ''' The URL is checked and added by AddURLintoListBox, reached through the "Add URL" process
    ''' name.
    ''' </summary>
    Private Sub AddURLButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddUrlButton.Click
        Me.UpdateAuditInfoStatusUpdater.StartProcess(Me, "Add URL")
    End Sub
    ''' <summary>
    ''' Removes the selected entry if there is one, then selects the last remaining entry. When the
    ''' list becomes empty, both buttons are disabled and the check boxes are cleared, because no
    ''' site is left to show.
    ''' </summary>
    Private Sub RemoveURLButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RemoveUrlButton.Click
        If Not Me.UrlList.SelectedItem Is Nothing Then
            Me.UrlList.Items.Remove(Me.UrlList.SelectedItem)
        End If
        If Me.UrlList.Items.Count = 0 Then
            RemoveUrlButton.Enabled = False
            GetAuditInfoButton.Enabled = False
            ResetAuditSettingsControls()
        Else
            RemoveUrlButton.Enabled = True
            GetAuditInfoButton.Enabled = True
            Me.UrlList.SelectedIndex = Me.UrlList.Items.Count() - 1
        End If
        Me.UrlTextBox.Focus()
    End Sub

    ''' <summary>
    ''' ShowDialog runs before the Try block, so only errors after the dialog closes are logged
    ''' here. SelectedUrl is read before the form is disposed.
    ''' </summary>
    Private Sub cmdBrowse_click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BrowseButton.Click
        Dim oFrm As ConnectForm = Nothing
        oFrm = New ConnectForm(2)
        oFrm.ShowDialog()
        Try
            If oFrm.DialogResult = System.Windows.Forms.DialogResult.OK Then
                ' Switches to tab 0 so the added URL is visible. A real tab change raises
                ' URLsTab_SelectedIndexChanged, which resets the button states before they are set
                ' again below.
                UrlsTab.SelectedIndex = 0
                If DoesSelectedURLExists(oFrm.SelectedUrl) = False Then
                    UrlList.Items.Add(oFrm.SelectedUrl)
                    UrlList.SelectedIndex = UrlList.Items.Count - 1
                    Me.IsDirty = True
                    mARKSPSettings.Modified = True
                    Me.Navigator.IsDirty = True
                    Me.Navigator.SendInvalidateRequest(Me)
                End If
            End If
            If Not oFrm Is Nothing Then
                oFrm.Close()
                oFrm.Dispose()
                oFrm = Nothing
            End If
            ' Button states follow the UrlList count whether or not a URL was added, so a
            ' cancelled or duplicate browse still leaves them consistent.
            If UrlList.Items.Count >= 1 Then
                RemoveUrlButton.Enabled = True
                GetAuditInfoButton.Enabled = True
            Else
                RemoveUrlButton.Enabled = False
                GetAuditInfoButton.Enabled = False
            End If
            Me.UrlTextBox.Focus()
        Catch ex As Exception
            Pelvera.Office.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("AuditSettingsView", "cmdBrowse_click()", ex.Message)
        End Try
    End Sub

#End Region

#Region "Configured URLs, Configure URL and Get Audit Info Button Click Events, URLTab Selection change, ComboBox Selected Index Change"
    ''' <summary>
    ''' Loads the selected site's mask through the "Get Audit Events" process (LoadAuditSettings).
    ''' Without a selection on the active tab a message is shown instead. The flags after the If
    ''' block are set in both cases.
    ''' </summary>
    Private Sub cmdGetAuditInfo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles GetAuditInfoButton.Click
        ExecuteAudit = False
        Try
            If UrlsTab.SelectedIndex = 0 Then
                If Me.UrlList.SelectedItem Is Nothing = False Then
                    Me.UpdateAuditInfoStatusUpdater.StartProcess(Me, "Get Audit Events")
                Else
                    MsgBox("Please select the site collection URL to retrieve the audit settings details.", MsgBoxStyle.Exclamation, AppPaths.AppPaths.__n616c1ae922792acb1c50e239().__n13e3f93db889483b6d6fe96f)
                End If
            ElseIf UrlsTab.SelectedIndex = 1 Then
                If Me.ConfiguredUrlList.SelectedItem Is Nothing = False Then
                    Me.UpdateAuditInfoStatusUpdater.StartProcess(Me, "Get Audit Events")
                Else
                    MsgBox("Please select the site collection URL to retrieve the audit settings details.", MsgBoxStyle.Exclamation, AppPaths.AppPaths.__n616c1ae922792acb1c50e239().__n13e3f93db889483b6d6fe96f)
                End If
            End If
            ExecuteAudit = True
            Me.IsDirty = True
            Me.Navigator.IsDirty = True
            mARKSPSettings.Modified = True
            Me.Navigator.SendInvalidateRequest(Me)
            Me.UrlTextBox.Focus()
        Catch ex As Exception
            Pelvera.Office.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKSPSettingsDialog", "cmdGetAuditInfo_Click()", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Toggling the box from its label raises CheckedChanged, so SettingChanged runs just as for a
    ''' direct click.
    ''' </summary>
    Private Sub chkView_LabelClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ViewLabel.Click
        If Me.ViewCheckBox.Checked Then
            Me.ViewCheckBox.Checked = False
        Else
            Me.ViewCheckBox.Checked = True
        End If
    End Sub
    ''' <summary>
    ''' Both buttons are disabled first, then enabled again for the new tab. Tab 1 reloads the
    ''' stored URLs through "Audited URLs", which maps to ReadWriteUrlList(True). It only enables
    ''' Get Audit Info when something is selected, and Remove stays disabled there because removal
    ''' works only on UrlList.
    ''' </summary>
    Private Sub URLsTab_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles UrlsTab.SelectedIndexChanged
        Try
            GetAuditInfoButton.Enabled() = False
            RemoveUrlButton.Enabled() = False
            If UrlsTab.SelectedIndex = 0 Then
                If Me.UrlList.Items.Count >= 1 Then
                    GetAuditInfoButton.Enabled() = True
                    RemoveUrlButton.Enabled() = True
                End If
            ElseIf UrlsTab.SelectedIndex = 1 Then
                Me.UpdateAuditInfoStatusUpdater.StartProcess(Me, "Audited URLs")
                If Me.ConfiguredUrlList.Items.Count >= 1 Then
                    If (Me.ConfiguredUrlList.SelectedItems.Count > 0) Then
                        GetAuditInfoButton.Enabled() = True
                    End If
                End If
            End If
        Catch ex As Exception
            Pelvera.Office.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("AuditSettings", "URLsTab_SelectedIndexChanged() - Get Site Audit Info", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Enables Get Audit Info once a configured URL is selected. Nothing here disables it again.
    ''' </summary>
    Private Sub ConfiguredURLlist_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ConfiguredUrlList.SelectedIndexChanged
        If Not Me.ConfiguredUrlList.SelectedItem Is Nothing Then
            GetAuditInfoButton.Enabled() = True
        End If
    End Sub
#End Region

#Region "Update Audit Configuration"

    ''' <summary>
    ''' Applies the mask to the selected item of the active tab only, not to every listed URL.
    ''' msSiteURL is set first because ApplyAuditSettingsToSite and the XML write read it. The
    ''' result message depends on mbApplyFailed as left by ApplyAuditSettingsToSite.
    ''' </summary>
    Public Sub ApplyAuditSettings()
        Try
            mbApplyFailed = False
            Me.UpdateAuditInfoStatusUpdater.MarqueeStyle = True
            If UrlsTab.SelectedIndex() = 0 Then
                If Me.UrlList.Items.Count > 0 Then
                    msSiteURL = (Me.UrlList.SelectedItem.ToString)
                    ApplyAuditSettingsToSite()
                End If
            Else
                If UrlsTab.SelectedIndex() = 1 Then
                    If Me.ConfiguredUrlList.Items.Count > 0 Then
                        msSiteURL = (Me.ConfiguredUrlList.SelectedItem.ToString)
                        ApplyAuditSettingsToSite()
                    End If
                End If
            End If
            Me.UpdateAuditInfoStatusUpdater.MarqueeStyle = False
            If mbApplyFailed Then
                MsgBox("Audit settings for the selected site collection could not be configured. See the error log for details.", MsgBoxStyle.Exclamation, AppPaths.AppPaths.__n616c1ae922792acb1c50e239().__n13e3f93db889483b6d6fe96f)
            Else
                Me.UpdateAuditInfoStatusUpdater.OnProcessStatusUpdate("Process completed successfully.", 100)
                MsgBox("Audit settings for selected site collections configured successfully.", MsgBoxStyle.Information, AppPaths.AppPaths.__n616c1ae922792acb1c50e239().__n13e3f93db889483b6d6fe96f)
            End If
        Catch ex As Exception
            Me.UpdateAuditInfoStatusUpdater.MarqueeStyle = False
            Pelvera.Office.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("AuditSettings", "ConfigureAuditSettings()", "Adding URLs", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' With On Error Resume Next, failures do not leave the method. Each step instead checks
    ''' Err.Number, logs and skips the rest. The failure flag is raised before any work and cleared
    ''' only after the mask update succeeds, which is also the only case where the URL is recorded
    ''' in the XML file.
    ''' </summary>
    Public Sub ApplyAuditSettingsToSite()
        On Error Resume Next
        Dim objSPSite As SPSite = Nothing
        Dim spSiteAuditInfo As SPAudit = Nothing

        Me.UpdateAuditInfoStatusUpdater.OnProcessStatusUpdate("Configuring audit settings for '" & msSiteURL & "'")
        mbApplyFailed = True
        ' Clears any earlier error so that only a failure of the SPSite constructor is read as an
        ' open failure.
        Err.Clear()
        objSPSite = New SPSite(msSiteURL)
        If Not Err.Number() = 0 Then
            Pelvera.Office.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("AuditSettings", "GetSiteAuditInfo() - Open Site", CStr(Err.Number()) & vbTab & Err.Description & vbTab & msSiteURL)
        Else
            If Not objSPSite Is Nothing Then
                spSiteAuditInfo = objSPSite.Audit
                If Not Err.Number() = 0 Then
                    Pelvera.Office.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("AuditSettings", "GetSiteAuditInfo() - Get Site Audit Info", CStr(Err.Number()) & vbTab & Err.Description & vbTab & msSiteURL)
                Else
                    If UpdateAuditFlags(spSiteAuditInfo) Then
                        mbApplyFailed = False
                        ' Write mode: appends msSiteURL to the stored URL list so the site appears
                        ' on the configured tab.
                        ReadWriteUrlList(False)
                    End If
                End If
            End If
        End If

        ' Reached on every path because errors do not jump out of the method, so the site object
        ' is always closed and disposed.
        If Not objSPSite Is Nothing Then
            objSPSite.Close()
            objSPSite.Dispose()
            objSPSite = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Stores all configured URLs as one comma-joined string in the Url column of row 0 of the
    ''' file. With True, the method reads the file and merges each URL into ConfiguredUrlList. With
    ''' False, it adds msSiteURL to the string and writes the file back. Example: stored "A,B" and
    ''' site "C" gives "A,B,C". With no file, the string "" becomes ",C", which is trimmed to "C".
    ''' </summary>
    Public Sub ReadWriteUrlList(Optional ByVal WhetherURLsExistsinXMLFile As Boolean = False)
        Dim XMLFile As Boolean = False
        Dim DS As DataSet = New DataSet("AuditSettings")
        Dim DT As DataTable = New DataTable("AuditSettingsUrlList")
        Dim SaveURL As String = ""
        Dim DR As DataRow = Nothing
        Dim arrURL() As String = Nothing
        Try
            Me.UpdateAuditInfoStatusUpdater.MarqueeStyle = True
            ' DT is added to DS before reading so that ReadXml fills a table with the name looked
            ' up below.
            DS.Tables.Add(DT)
            AppPaths.DataTableSchemas.__n1ab95aef8c9569b8b7229327(DT)
            'Check whether the XML file exists in ARKSPSettings Folder
            If System.IO.File.Exists(AppPaths.AppPaths.__nee363d17e4e9ed4a6acce666 & "\ARKSPSettings\AuditSettingsUrlList.xml") Then
                Try
                    Me.UpdateAuditInfoStatusUpdater.OnProcessStatusUpdate("Reading URLs from XML file...")
                    Dim readerSettings As System.Xml.XmlReaderSettings = New System.Xml.XmlReaderSettings()
                    ' DTDs are rejected and no resolver is set, so the reader does not load
                    ' external resources named in the file.
                    readerSettings.DtdProcessing = System.Xml.DtdProcessing.Prohibit
                    readerSettings.XmlResolver = Nothing
                    Using reader As System.Xml.XmlReader = System.Xml.XmlReader.Create(AppPaths.AppPaths.__nee363d17e4e9ed4a6acce666 & "\ARKSPSettings\AuditSettingsUrlList.xml", readerSettings)
                        DS.ReadXml(reader)
                    End Using
                    DT = DS.Tables("AuditSettingsUrlList")
                    If DT IsNot Nothing And DT.Rows.Count > 0 Then
                        DR = DT.Rows(0)
                        SaveURL = DR.Item("Url")
                        ' The comma is the only separator, so a URL containing a comma would be
                        ' split into separate entries.
                        arrURL = SaveURL.Split(",")
                        If WhetherURLsExistsinXMLFile Then
                            If arrURL.Length > 0 Then
                                For i As Integer = 0 To arrURL.Length - 1
                                    ' ListBox.FindStringExact ignores case, so a stored URL that
                                    ' differs from a listed one only in case is not added again.
                                    Dim isURLExists As Integer = Me.ConfiguredUrlList.FindStringExact((arrURL(i)))
                                    If isURLExists < 0 Then
                                        Me.ConfiguredUrlList.Items.Add(arrURL(i))
                                    End If
                                Next
                                ' Selecting the last entry raises
                                ' ConfiguredURLlist_SelectedIndexChanged, which enables Get Audit
                                ' Info.
                                If Me.ConfiguredUrlList.Items.Count > 0 Then
                                    ExecuteAudit = True
                                    Me.IsDirty = True
                                    mARKSPSettings.Modified = True
                                    Me.Navigator.IsDirty = True
                                    Me.Navigator.SendInvalidateRequest(Me)
                                    Me.ConfiguredUrlList.SelectedIndex = Me.ConfiguredUrlList.Items.Count - 1
                                End If
                            End If
                        End If
                    End If
                    ' Tells the write branch to overwrite row 0 rather than add a new row.
                    XMLFile = True
                    DR = Nothing
                Catch ex As Exception
                    Pelvera.Office.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("AuditSettings", "1-ReadOrWriteAuditSettingsURL()", "Reading URLs", ex.Message)
                    ' A read failure ends the method before the write branch, so the existing file
                    ' is not overwritten. The Finally block still runs.
                    Exit Sub
                End Try
            End If
            ' The write branch runs only while UrlList (tab 0) has entries, whichever tab started
            ' the apply.
            If WhetherURLsExistsinXMLFile = False Then
                If Me.UrlList.Items.Count > 0 Then
                    Me.UpdateAuditInfoStatusUpdater.OnProcessStatusUpdate("Writing URLs into XML file...")
                    If Not arrURL Is Nothing Then
                        ' Array.IndexOf compares ordinally, so a URL that differs from a stored
                        ' one only in case is appended as a separate entry.
                        Dim iexists As Integer = Array.IndexOf(arrURL, msSiteURL)
                        If iexists < 0 Then
                            SaveURL = SaveURL & "," & (msSiteURL)
                        End If
                    Else
                        SaveURL = SaveURL & "," & (msSiteURL)
                    End If
                    ' Removes the leading comma left when the existing string was empty, as in the
                    ' no-file case.
                    If SaveURL.StartsWith(",") Then
                        SaveURL = SaveURL.Substring(1)
                    End If
                    If XMLFile Then
                        DR = DT.Rows(0)
                        DT.Rows(0).Item("Url") = (SaveURL)
                    Else
                        DR = DT.NewRow
                        DR("Url") = (SaveURL)
                        DT.Rows.Add(DR)
                    End If
                    ' Only the table is written, replacing the whole file with the single row.
                    DS.Tables(0).WriteXml(AppPaths.AppPaths.__nee363d17e4e9ed4a6acce666 & "\ARKSPSettings\AuditSettingsUrlList.xml")
                    Me.UpdateAuditInfoStatusUpdater.OnProcessStatusUpdate("URLs written into XML file.")
                End If
            End If
        Catch ex As Exception
            Pelvera.Office.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("AuditSettings", "2-ReadOrWriteAuditSettingsURL()", ex.Message, SaveURL)
        Finally
            Me.UpdateAuditInfoStatusUpdater.MarqueeStyle = False
            SaveURL = ""
            DR = Nothing
            DT = Nothing
            DS = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Builds the new mask and commits it. With DoNotOverwriteRadio checked, it starts from the
    ''' site's current flags and only adds to them. Otherwise AuditFlag starts at zero, so unchecked
    ''' groups are dropped. Example: the site has View and Delete, and only Search is checked; keep
    ''' mode gives View|Delete|Search, overwrite gives Search alone. A Nothing argument is left
    ''' alone and True is returned.
    ''' </summary>
    Public Function UpdateAuditFlags(ByVal e As SPAudit) As Boolean
        Dim AuditFlag As SPAuditMaskType
        Dim Success As Boolean = True
        On Error Resume Next
        If Not e Is Nothing Then
            Err.Clear()
            If Me.DoNotOverwriteRadio.Checked Then
                ' If reading the current flags fails, the error is logged and the build continues
                ' from zero, as in overwrite mode.
                AuditFlag = e.AuditFlags
                If Not Err.Number() = 0 Then
                    Pelvera.Office.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("AuditSettings", "UpdateAuditEvents() - Get AuditFlags from auditInfo", CStr(Err.Number()) & vbTab & Err.Description & vbTab & msSiteURL)
                End If
            End If
            If Me.ViewCheckBox.Checked = True Then
                AuditFlag = AuditFlag Or SPAuditMaskType.View
            End If
            If Me.EditItemCheckBox.Checked = True Then
                AuditFlag = AuditFlag Or SPAuditMaskType.Update
            End If
            ' Several boxes stand for pairs of flags: check in/out, copy/move, delete/undelete,
            ' and ProfileChange with SchemaChange.
            If Me.CheckInOutCheckBox.Checked = True Then
                AuditFlag = AuditFlag Or SPAuditMaskType.CheckIn
                AuditFlag = AuditFlag Or SPAuditMaskType.CheckOut
            End If
            If Me.CopyMoveCheckBox.Checked = True Then
                AuditFlag = AuditFlag Or SPAuditMaskType.Copy
                AuditFlag = AuditFlag Or SPAuditMaskType.Move
            End If
            If Me.DeleteRestoreCheckBox.Checked = True Then
                AuditFlag = AuditFlag Or SPAuditMaskType.Delete
                AuditFlag = AuditFlag Or SPAuditMaskType.Undelete
            End If
            If Me.ContentTypeCheckBox.Checked = True Then
                AuditFlag = AuditFlag Or SPAuditMaskType.ProfileChange
                AuditFlag = AuditFlag Or SPAuditMaskType.SchemaChange
            End If
            If Me.SearchCheckBox.Checked = True Then
                AuditFlag = AuditFlag Or SPAuditMaskType.Search
            End If
            If Me.PermissionsCheckBox.Checked = True Then
                AuditFlag = AuditFlag Or SPAuditMaskType.SecurityChange
            End If

            e.AuditFlags = AuditFlag
            ' Clears earlier errors so that only a failure of Update makes the result False.
            ' Assigning AuditFlags alone does not commit the change to the site.
            Err.Clear()
            e.Update()
            If Not Err.Number() = 0 Then
                Success = False
                Pelvera.Office.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("AuditSettings", "UpdateAuditEvents() - Update Audit Events ", CStr(Err.Number()) & vbTab & Err.Description & vbTab & msSiteURL)
            End If
        End If
        Return Success
    End Function
    ''' <summary>
    ''' Refuses any cancel request: cancelling is switched off and the event's Cancel is forced to
    ''' False.
    ''' </summary>
    Private Sub ImplementStatusUpdater(ByVal sender As System.Object, ByVal e As Pelvera.Office.Application.UI.ProcessCancelEventArgs) Handles UpdateAuditInfoStatusUpdater.ProcessCancel
        Me.UpdateAuditInfoStatusUpdater.CanCancel = (False)
        e.Cancel = (False)
    End Sub

    ''' <summary>
    ''' Maps each process name passed to StartProcess to its work method. An unknown name matches no
    ''' branch and does nothing.
    ''' </summary>
    Private Sub JobStart_via_ProcessStatusUpdater(ByVal sender As System.Object, ByVal e As Pelvera.Office.Application.UI.ProcessStartEventArgs) Handles UpdateAuditInfoStatusUpdater.ProcessStart
        Me.UpdateAuditInfoStatusUpdater.CanCancel = (True)
        If e.ProcessName = "Update Audit Events" Then
            ApplyAuditSettings()
        ElseIf e.ProcessName = "Get Audit Events" Then
            LoadAuditSettings()
        ElseIf e.ProcessName = "Audited URLs" Then
            ReadWriteUrlList(True)
        ElseIf e.ProcessName = "Add URL" Then
            AddURLintoListBox()
        End If
    End Sub

    ' This function retrieves audit settings from selected top level site 
    Public Sub LoadAuditSettings()
        ' Errors resume at the next line, so each SharePoint step checks Err.Number and logs on
        ' failure. The mask is turned into text by a helper, and the boxes are set by matching
        ' flag names in that text. The site object is closed afterwards on every path.
        On Error Resume Next
        Dim spSiteAuditInfo As SPAudit = Nothing
        Dim siteURL As String = ""
        Dim objSPSite As SPSite = Nothing 'Specifies a SharePoint site collection.

        Me.UpdateAuditInfoStatusUpdater.MarqueeStyle = True
        If UrlsTab.SelectedIndex = 0 Then
            If Me.UrlList.SelectedItem Is Nothing = False Then siteURL = Me.UrlList.SelectedItem.ToString()
        ElseIf UrlsTab.SelectedIndex = 1 Then
            If Me.ConfiguredUrlList.SelectedItem Is Nothing = False Then siteURL = Me.ConfiguredUrlList.SelectedItem.ToString()
        End If
        If Not String.IsNullOrEmpty(siteURL) Then
            Me.UpdateAuditInfoStatusUpdater.OnProcessStatusUpdate("Retrieving audit settings for '" & siteURL & "'")
            Err.Clear()
            objSPSite = New SPSite(siteURL)
            ' This logs the siteURL being read.
            If Not Err.Number() = 0 Then
                Pelvera.Office.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("AuditSettings", "GetSiteAuditSettings() - Open Site", CStr(Err.Number()) & vbTab & Err.Description & vbTab & siteURL)
            Else
                If Not objSPSite Is Nothing Then
                    spSiteAuditInfo = objSPSite.Audit
                    If Not Err.Number() = 0 Then
                        Pelvera.Office.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("AuditSettings", "GetSiteAuditSettings() - Get Site Audit Info", CStr(Err.Number()) & vbTab & Err.Description & vbTab & siteURL)
                    Else
                        With spSiteAuditInfo
                            ' The mask is passed to the helper as a Double. Writing it back
                            ' assigns the same value, and no Update call follows, so nothing is
                            ' committed to the site here.
                            Dim dblValue As Double = (.AuditFlags)
                            Dim strPaths As String = AuditHelpers.SessionState.GetAuditFlagsText(dblValue)
                            .AuditFlags = (dblValue)
                            SetCheckBoxesFromFlags(strPaths)
                        End With
                    End If
                End If
            End If
        End If
        If Not objSPSite Is Nothing Then
            objSPSite.Close()
            objSPSite.Dispose()
            objSPSite = Nothing
        End If
        Me.UpdateAuditInfoStatusUpdater.MarqueeStyle = False
    End Sub

    ''' <summary>
    ''' Clears every box first, then checks a box when the text contains the name of any
    ''' SPAuditMaskType member it stands for. Contains is a case-sensitive substring test, so text
    ''' holding "ChildDelete" also passes the "Delete" test; both lead to the same box. The content
    ''' type box follows ProfileChange only.
    ''' </summary>
    Public Sub SetCheckBoxesFromFlags(ByVal FlagStrings As String)
        ResetAuditSettingsControls()
        If FlagStrings.Contains(SPAuditMaskType.Search.ToString()) Then
            Me.SearchCheckBox.Checked = True
        End If

        If FlagStrings.Contains(SPAuditMaskType.Move.ToString()) Then
            Me.CopyMoveCheckBox.Checked = True
        End If
        If FlagStrings.Contains(SPAuditMaskType.Copy.ToString()) Then
            Me.CopyMoveCheckBox.Checked = True
        End If

        If FlagStrings.Contains(SPAuditMaskType.Undelete.ToString()) Then
            Me.DeleteRestoreCheckBox.Checked = True
        End If
        If FlagStrings.Contains(SPAuditMaskType.SecurityChange.ToString()) Then
            Me.PermissionsCheckBox.Checked = True
        End If
        If FlagStrings.Contains(SPAuditMaskType.ChildDelete.ToString()) Then
            Me.DeleteRestoreCheckBox.Checked = True
        End If
        If FlagStrings.Contains(SPAuditMaskType.ProfileChange.ToString()) Then
            Me.ContentTypeCheckBox.Checked = True
        End If

        If FlagStrings.Contains(SPAuditMaskType.Update.ToString()) Then
            Me.EditItemCheckBox.Checked = True
        End If
        If FlagStrings.Contains(SPAuditMaskType.Delete.ToString()) Then
            Me.DeleteRestoreCheckBox.Checked = True
        End If


        If FlagStrings.Contains(SPAuditMaskType.View.ToString()) Then
            Me.ViewCheckBox.Checked = True
        End If
        If FlagStrings.Contains(SPAuditMaskType.CheckIn.ToString()) Then
            Me.CheckInOutCheckBox.Checked = True
        End If
        If FlagStrings.Contains(SPAuditMaskType.CheckOut.ToString()) Then
            Me.CheckInOutCheckBox.Checked = True
        End If

    End Sub
    ''' <summary>
    ''' Trims the text and drops one trailing slash, so "X/" becomes "X" but "X//" becomes "X/". The
    ''' URL is added only when it is not already listed and both AuditHelpers.SessionState checks
    ''' pass. AndAlso stops at the first failing test, so a duplicate is reported without running
    ''' the helper checks.
    ''' </summary>
    Private Sub AddURLintoListBox()
        Try
            Me.UpdateAuditInfoStatusUpdater.MarqueeStyle = True
            Me.UpdateAuditInfoStatusUpdater.OnProcessStatusUpdate("Validating Selected URL...")
            Dim txturlcontents As String = Trim(Me.UrlTextBox.Text)
            If (txturlcontents.EndsWith("/") = True) Then
                Dim slagth As Integer = Len(txturlcontents)
                txturlcontents = Mid(txturlcontents, 1, slagth - 1)
            End If
            ' Switches to tab 0 before adding so the new entry is in view. This may raise
            ' URLsTab_SelectedIndexChanged, whose button settings are then replaced below.
            UrlsTab.SelectedIndex = 0
            If (DoesSelectedURLExists(txturlcontents) = False AndAlso AuditHelpers.SessionState.UrlExists(txturlcontents, False, False) AndAlso AuditHelpers.SessionState.__naad393a5c0bc6eed100bad56(txturlcontents)) Then
                Me.UpdateAuditInfoStatusUpdater.OnProcessStatusUpdate("Adding URL into ListBox...")
                Me.UrlList.Items.Add(txturlcontents)
                Me.UrlTextBox.Text = ""
                Me.UrlList.SelectedIndex = Me.UrlList.Items.Count - 1
                Me.IsDirty = True
                Me.Navigator.IsDirty = True
                mARKSPSettings.Modified = True
                Me.Navigator.SendInvalidateRequest(Me)
            End If

            If UrlList.Items.Count >= 1 Then
                Me.RemoveUrlButton.Enabled() = True
                GetAuditInfoButton.Enabled() = True
            Else
                Me.RemoveUrlButton.Enabled() = False
                GetAuditInfoButton.Enabled() = False
            End If
            ' Set even when the URL was rejected, so later check box changes mark the wizard dirty
            ' whenever a list has entries.
            ExecuteAudit = True
            Me.UpdateAuditInfoStatusUpdater.MarqueeStyle = False
            Me.UrlTextBox.Focus()
        Catch ex As Exception
            Me.UpdateAuditInfoStatusUpdater.MarqueeStyle = False
            Pelvera.Office.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("AuditSettings", "AddURLintoListBox()", "Adding URLs", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Compares without regard to case after dropping one trailing slash, so "X/" matches a listed
    ''' "x". Shows the duplicate message itself when a match is found. An exception is logged and
    ''' the method returns False.
    ''' </summary>
    Private Function DoesSelectedURLExists(ByVal SelectedURl As String) As Boolean
        Dim sURLExists As Boolean = False
        Try
            If Me.UrlList.Items IsNot Nothing Then
                If (Me.UrlList.Items.Count > 0) Then
                    If (SelectedURl.EndsWith("/") = True) Then
                        Dim slagth As Integer = Len(SelectedURl)
                        SelectedURl = Mid(SelectedURl, 1, slagth - 1)
                    End If
                    For iItemCount As Long = 0 To (Me.UrlList.Items.Count - 1)
                        If (Me.UrlList.Items.Item(iItemCount).ToString.ToLower = SelectedURl.ToLower) Then
                            sURLExists = True
                            Exit For
                        Else
                            sURLExists = False
                        End If
                    Next
                End If
            End If
            If sURLExists Then
                Me.UpdateAuditInfoStatusUpdater.MarqueeStyle = False
                MsgBox("The URL '" & SelectedURl & "' is already exists.", MsgBoxStyle.Exclamation, AppPaths.AppPaths.__n616c1ae922792acb1c50e239().__n13e3f93db889483b6d6fe96f)
            End If
        Catch ex As Exception
            Pelvera.Office.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("Auditsettings", "DoesSelectedURLExists()", ex.Message)
        End Try
        Return sURLExists
    End Function
#End Region

#Region "Reset AuditSettings Controls"
    ''' <summary>
    ''' Each box that changes raises CheckedChanged, so SettingChanged runs for it and may mark the
    ''' view dirty when ExecuteAudit is True.
    ''' </summary>
    Private Sub ResetAuditSettingsControls()
        Me.CheckInOutCheckBox.Checked() = False
        Me.CopyMoveCheckBox.Checked() = False
        Me.DeleteRestoreCheckBox.Checked() = False
        Me.ContentTypeCheckBox.Checked() = False
        Me.EditItemCheckBox.Checked() = False
        Me.PermissionsCheckBox.Checked() = False
        Me.SearchCheckBox.Checked() = False
        Me.ViewCheckBox.Checked() = False
    End Sub
#End Region

    ''' <summary>
    ''' Shared by all eight check boxes and both radios. Marks the three dirty flags only after
    ''' ExecuteAudit is set and while either list has an entry, so changes with no site to apply
    ''' them to leave Finish disabled.
    ''' </summary>
    Private Sub SettingChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles EditItemCheckBox.CheckedChanged, PermissionsCheckBox.CheckedChanged, SearchCheckBox.CheckedChanged, ContentTypeCheckBox.CheckedChanged, CheckInOutCheckBox.CheckedChanged, DeleteRestoreCheckBox.CheckedChanged, CopyMoveCheckBox.CheckedChanged, ViewCheckBox.CheckedChanged, DoNotOverwriteRadio.CheckedChanged, OverwriteRadio.CheckedChanged
        If ExecuteAudit = True And (Me.UrlList.Items.Count > 0 Or Me.ConfiguredUrlList.Items.Count > 0) Then
            Me.IsDirty = True
            Me.Navigator.IsDirty = True
            mARKSPSettings.Modified = True
            Me.Navigator.SendInvalidateRequest(Me)
        End If
    End Sub
End Class
