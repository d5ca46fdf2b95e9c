' Lets the user gather site collection URLs, show one site's audit mask as a set of check boxes,
' and write the checked events back as the audit mask of each listed site. Button handlers only
' validate input and then start a named process on processStatusUpdater. Its ProcessStart event
' dispatches that name to AddURL, UpdateAuditEvents, LoadAuditSettings or SyncUrlList. The first
' tab works from URLs typed or browsed into UrlListBox. The second tab works from URLs recorded in
' an XML file after their audit settings were applied. UpdateAuditEvents hands each URL to
' ConfigureSiteAudit through the shared URL field, ConfigureSiteAudit, WriteAuditFlags and
' SyncUrlList read it there, and per-site failures are gathered in ApplyFailed.
Imports Pelvera.Office.Application.Logging
Imports Pelvera.Office.Application.UI
Public Class AuditSettingsForm

#Region " Member variables "
    ''' <summary>
    ''' Site URL currently being configured. UpdateAuditEvents sets it before each
    ''' ConfigureSiteAudit call, which takes no argument, and WriteAuditFlags and SyncUrlList read
    ''' it for logging and for the stored URL list.
    ''' </summary>
    Private URL As String
    ''' <summary>
    ''' Set by ConfigureSiteAudit when a site's settings could not be applied, so UpdateAuditEvents
    ''' does not report success.
    ''' </summary>
    Private ApplyFailed As Boolean
#End Region

    Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

#Region "GetAuditInfo"
    Private Sub AddButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles AddButton.Click
        ' The work runs through the process updater, and the ProcessStart handler maps the name
        ' "Add URL" to AddURL, so both strings must match exactly.
        processStatusUpdater.StartProcess(Me, "Add URL", Nothing)
    End Sub

    Private Sub AddURL()
        Try
            processStatusUpdater.MarqueeStyle = True
            processStatusUpdater.OnProcessStatusUpdate("Validating Selected URL...")

            ' One trailing slash is dropped, so "site/a/" and "site/a" are both stored as
            ' "site/a".
            Dim oSPCol$ = Trim(UrlTextBox.Text)
            If oSPCol.EndsWith("/") Then
                oSPCol = Mid(oSPCol, 1, Len(oSPCol) - 1)
            End If
            ' Switches to the first tab because the new URL goes into UrlListBox. When the tab
            ' actually changes, this raises SelectedIndexChanged, which refreshes the button
            ' state.
            UrlsTabControl.SelectedIndex = 0
            ' CheckSelectedURL shows its own message for a duplicate, so nothing more is done for
            ' that case here. A new URL is added only when both SessionState checks also return
            ' True; otherwise the text box keeps the input.
            If Not CheckSelectedURL(URL:=oSPCol) Then
                If SessionState.UrlExists(oSPCol, False, False) Then
                    If SessionState.CheckSubsiteURL(oSPCol) Then
                        processStatusUpdater.OnProcessStatusUpdate("Adding URL into ListBox...")
                        UrlListBox.Items.Add(oSPCol)
                        UrlTextBox.Text = ""
                        UrlListBox.SelectedIndex = (UrlListBox.Items.Count - 1)
                    End If
                End If
            End If

            ' Remove and Get Audit Info are usable only while the list holds at least one URL.
            If UrlListBox.Items.Count >= 1 Then
                RemoveButton.Enabled = True
                GetAuditInfoButton.Enabled = True
            Else
                RemoveButton.Enabled = False
                GetAuditInfoButton.Enabled = False
            End If
            processStatusUpdater.MarqueeStyle = False
            UrlTextBox.Focus()
        Catch ex As Exception
            ' The marquee is turned off here too, so a failure does not leave the progress bar
            ' animating.
            processStatusUpdater.MarqueeStyle = False
            ErrorLog.ActiveErrorLogWriter.WriteToLog("AuditSettings", Reflection.MethodBase.GetCurrentMethod.Name(), "Adding URLs", ex.Message)
        End Try

    End Sub

    Private Sub CloseButton_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles CloseButton.Click
        Me.Close()
    End Sub

    Private Sub ApplyButton_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles ApplyButton.Click
        Try
            ' Each tab validates its own list, and an empty list shows a message and starts
            ' nothing. Every URL in the active list is configured, not just the selected one.
            If UrlsTabControl.SelectedIndex = 0 Then
                If UrlListBox.Items.Count = 0 Then
                    MsgBox("Please select or enter a valid top level site collection URL.", MsgBoxStyle.Exclamation, AppPaths.AppPaths.GetAppIdentity().msgTitle)
                    Exit Sub
                ElseIf UrlListBox.Items.Count > 0 Then
                    processStatusUpdater.StartProcess(Me, "Update Audit Events", Nothing)
                End If
            ElseIf UrlsTabControl.SelectedIndex = 1 Then
                If ConfiguredUrlList.Items.Count = 0 Then
                    MsgBox("Please select or enter a valid top level site collection URL.", MsgBoxStyle.Exclamation, AppPaths.AppPaths.GetAppIdentity().msgTitle)
                Else
                    If ConfiguredUrlList.Items.Count > 0 Then
                        processStatusUpdater.StartProcess(Me, "Update Audit Events", Nothing)
                    End If
                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("AuditSettings", Reflection.MethodBase.GetCurrentMethod().Name(), ex.Message)
        End Try
    End Sub

    Private Sub RemoveButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles RemoveButton.Click

        ' Only the selected item is removed. With nothing selected, the click just refreshes the
        ' button state.
        If UrlListBox.SelectedItem IsNot Nothing Then
            UrlListBox.Items.Remove(UrlListBox.SelectedItem)
        End If
        If UrlListBox.Items.Count = 0 Then
            RemoveButton.Enabled = False
            GetAuditInfoButton.Enabled = False
            ' The audit boxes are cleared once no site remains, so they no longer show the flags
            ' of a removed site.
            ClearAuditChecks()
        Else
            RemoveButton.Enabled = True
            GetAuditInfoButton.Enabled = True
            ' Selecting the last item keeps a selection available for Get Audit Info after a
            ' removal.
            UrlListBox.SelectedIndex = (UrlListBox.Items.Count - 1)
        End If
        UrlTextBox.Focus()
    End Sub

    Private Sub BrowseButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BrowseButton.Click
        ' The dialog provides SelectedUrl when it closes with OK.
        Dim objCreateSPSiteForm As New ConnectForm(2)
        objCreateSPSiteForm.ShowDialog()

        If objCreateSPSiteForm.DialogResult = Windows.Forms.DialogResult.OK Then
            UrlsTabControl.SelectedIndex = 0
            ' CheckSelectedURL compares a slash-trimmed, case-insensitive copy, but the item added
            ' is SelectedUrl exactly as the dialog returned it.
            If Not CheckSelectedURL(objCreateSPSiteForm.SelectedUrl) Then
                UrlListBox.Items.Add(objCreateSPSiteForm.SelectedUrl)
                UrlListBox.SelectedIndex = (UrlListBox.Items.Count - 1)
            End If
        End If

        ' The dialog is closed and disposed only after its SelectedUrl has been read.
        If objCreateSPSiteForm IsNot Nothing Then
            objCreateSPSiteForm.Close()
            objCreateSPSiteForm.Dispose()
            objCreateSPSiteForm = Nothing
        End If
        If UrlListBox.Items.Count >= 1 Then
            RemoveButton.Enabled = True
            GetAuditInfoButton.Enabled = True
        Else
            RemoveButton.Enabled = False
            GetAuditInfoButton.Enabled = False
        End If
        UrlTextBox.Focus()
    End Sub

    Private Sub GetAuditInfoButton_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles GetAuditInfoButton.Click
        ' Each tab requires a selected item. The "Get Audit Events" process ends in
        ' LoadAuditSettings, which reads that selection again.
        If UrlsTabControl.SelectedIndex = 0 Then
            If UrlListBox.SelectedItem IsNot Nothing Then
                processStatusUpdater.StartProcess(Me, "Get Audit Events", Nothing)
            Else
                MsgBox("Please select the site collection URL to retrieve the audit settings details.", MsgBoxStyle.Exclamation, AppPaths.AppPaths.GetAppIdentity().msgTitle)
            End If
        ElseIf UrlsTabControl.SelectedIndex = 1 Then
            If ConfiguredUrlList.SelectedItem IsNot Nothing Then
                processStatusUpdater.StartProcess(Me, "Get Audit Events", Nothing)
            Else
                MsgBox("Please select the site collection URL to retrieve the audit settings details.", MsgBoxStyle.Exclamation, AppPaths.AppPaths.GetAppIdentity().msgTitle)
            End If
        End If
    End Sub

    Private Sub AuditSettingsForm_Shown(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles Me.Shown
        UrlTextBox.Focus()
    End Sub

    ''' <summary>
    ''' Failures for one site are logged inside ConfigureSiteAudit and do not stop the loop; the
    ''' closing message then reports that not every site was configured.
    ''' </summary>
    Public Sub UpdateAuditEvents()
        processStatusUpdater.MarqueeStyle = True
        Dim I As Long
        ' Reset on every run, so a failure in an earlier Apply does not change this run's closing
        ' message.
        ApplyFailed = False
        If UrlsTabControl.SelectedIndex = 0 Then
            ' The loop covers every item in the active tab's list, selected or not. URL is set
            ' first because ConfigureSiteAudit reads it instead of taking a parameter.
            For I = 0 To UrlListBox.Items.Count - 1
                URL = UrlListBox.Items(I).ToString
                ConfigureSiteAudit()
            Next
        ElseIf UrlsTabControl.SelectedIndex = 1 Then
            For I = 0 To ConfiguredUrlList.Items.Count - 1
                URL = ConfiguredUrlList.Items(I).ToString
                ConfigureSiteAudit()
            Next
        End If

        processStatusUpdater.MarqueeStyle = False
        If ApplyFailed Then
            MsgBox("Audit settings for one or more of the selected site collections could not be configured. See the error log for details.", MsgBoxStyle.Exclamation, AppPaths.AppPaths.GetAppIdentity().msgTitle)
        Else
            processStatusUpdater.OnProcessStatusUpdate("Process completed successfully.", 100)

            MsgBox("Audit settings for selected site collections configured successfully.", MsgBoxStyle.Information, AppPaths.AppPaths.GetAppIdentity().msgTitle)
        End If

    End Sub

    Public Sub ConfigureSiteAudit()
        ' With On Error Resume Next, a failing statement falls through to the next one, so each
        ' step below tests Err.Number itself. Err.Clear before the constructor keeps an older
        ' error from being read as a failure to open the site.
        On Error Resume Next
        Dim oSPSite As Microsoft.SharePoint.SPSite = Nothing
        Dim SPAudit As Microsoft.SharePoint.SPAudit = Nothing
        Dim configured As Boolean = False
        processStatusUpdater.OnProcessStatusUpdate("Configuring audit settings for '" & URL & "'")
        Err.Clear()
        oSPSite = New Microsoft.SharePoint.SPSite(URL)
        If Err.Number <> 0 Then
            ErrorLog.ActiveErrorLogWriter.WriteToLog("AuditSettings", Reflection.MethodBase.GetCurrentMethod().Name & " - Open Site", Err.Number & vbTab & Err.Description & vbTab & URL)
        ElseIf oSPSite IsNot Nothing Then
            ' Err is still zero after a good open, so a nonzero value at the next check comes from
            ' reading Audit.
            SPAudit = oSPSite.Audit
            If Err.Number <> 0 Then
                ErrorLog.ActiveErrorLogWriter.WriteToLog("AuditSettings", Reflection.MethodBase.GetCurrentMethod().Name & " - Get Site Audit Info", Err.Number & vbTab & Err.Description & vbTab & URL)
            ElseIf WriteAuditFlags(SPAudit) Then
                configured = True
                SyncUrlList(False)
            End If
        End If
        ' Any path that did not reach configured = True, including a failed open, sets ApplyFailed
        ' for UpdateAuditEvents to report.
        If Not configured Then ApplyFailed = True
        ' This block sits outside the error checks, so the site is closed and disposed on every
        ' path, including after failed steps.
        If oSPSite IsNot Nothing Then
            oSPSite.Close()
            oSPSite.Dispose()
            oSPSite = Nothing
        End If
    End Sub
#End Region

#Region " OptionalSettings "
    ''' <summary>
    ''' Keeps the audited URLs as one comma-separated string in the Url column of the first row of
    ''' AuditSettingsUrlList.xml, in the ARKSPSettings folder beside the executable. With QueryFlag
    ''' True it only reads the file and adds each stored URL missing from ConfiguredUrlList. With
    ''' False it appends the shared URL field and writes the file back.
    ''' </summary>
    Sub SyncUrlList(Optional ByVal QueryFlag As Boolean = False)
        Dim UrlExists As Boolean = False
        Dim ds As System.Data.DataSet = New DataSet("AuditSettings")
        Dim explode As String() = Nothing
        Dim dt As System.Data.DataTable = New DataTable("AuditSettingsUrlList")
        Dim urlList As String = ""
        Dim dr As DataRow = Nothing
        Try
            processStatusUpdater.MarqueeStyle = True
            ds.Tables.Add(dt)
            DataTableSchemas.AddUrlListColumns(dt)
            ' Without the file nothing is read, explode stays Nothing, and the write step creates
            ' a new row.
            If System.IO.File.Exists(AppPaths.ExecutingLocation & "\ARKSPSettings\AuditSettingsUrlList.xml") Then
                Try
                    processStatusUpdater.OnProcessStatusUpdate("Reading URLs from XML file...")
                    ds.ReadXml(AppPaths.ExecutingLocation & "\ARKSPSettings\AuditSettingsUrlList.xml")
                    dt = ds.Tables("AuditSettingsUrlList")
                    If dt IsNot Nothing And dt.Rows.Count > 0 Then
                        dr = dt.Rows(0)
                        urlList = CType(dr("Url"), String)
                        ' The first row's Url value is split at commas, so a stored "a,b" gives
                        ' explode = {"a", "b"}.
                        explode = urlList.Split(","c)
                        If QueryFlag Then
                            If explode.Length > 0 Then
                                For I As Integer = 0 To explode.Length - 1
                                    ' FindStringExact returns -1 for a string not in the list, so
                                    ' opening the tab again does not duplicate entries.
                                    If Me.ConfiguredUrlList.FindStringExact(explode(I)) < 0 Then
                                        Me.ConfiguredUrlList.Items.Add(explode(I))
                                    End If
                                Next
                            End If
                        End If
                    End If
                    ' Marks the file as read. The write step uses this flag to choose between
                    ' updating row 0 and adding a new row.
                    UrlExists = True
                    dr = Nothing

                Catch ex As Exception
                    ' The Exit Sub below still passes through the outer Finally, so the marquee is
                    ' turned off.
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("AuditSettings", Reflection.MethodBase.GetCurrentMethod.Name(), "Reading URLs", ex.Message)
                    ' The file is not rewritten, so the URLs it holds are not lost.
                    Exit Sub
                End Try
            End If
            ' Writing happens only when QueryFlag is False and UrlListBox holds at least one URL.
            ' So a site configured from the second tab while UrlListBox is empty is not written.
            If Not QueryFlag AndAlso UrlListBox.Items.Count > 0 Then
                processStatusUpdater.OnProcessStatusUpdate("Writing URLs into XML file...")
                If explode IsNot Nothing Then
                    ' Array.IndexOf is an exact, case-sensitive match. Stored "a,b" with URL "c"
                    ' becomes "a,b,c", while URL "a" leaves it unchanged.
                    Dim isExists As Integer = Array.IndexOf(explode, URL)
                    If isExists < 0 Then
                        urlList &= "," & URL
                    End If
                Else
                    urlList &= "," & URL
                End If
                ' With no earlier list, urlList starts empty, so appending "c" gives ",c"; the
                ' leading comma is cut to leave "c".
                If urlList.StartsWith(",") Then
                    urlList = urlList.Substring(1)
                End If
                If UrlExists Then
                    dr = dt.Rows(0)
                    dt.Rows(0)("Url") = urlList
                Else
                    dr = dt.NewRow()
                    dr("Url") = urlList
                    dt.Rows.Add(dr)
                End If
                ' The whole table is written back, but only its first row is ever read or changed.
                ds.Tables(0).WriteXml(AppPaths.ExecutingLocation & "\ARKSPSettings\AuditSettingsUrlList.xml")
                processStatusUpdater.OnProcessStatusUpdate("URLs written into XML file.")
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("AuditSettings", Reflection.MethodBase.GetCurrentMethod.Name(), ex.Message, urlList)
        Finally
            processStatusUpdater.MarqueeStyle = False
            urlList = ""
            dr = Nothing
            dt = Nothing
            ds = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Builds an SPAuditMaskType from the check boxes and saves it with SPAudit.Update, returning
    ''' False when Update raises an error. With DoNotOverwriteRadioButton checked, the site's
    ''' current flags are the starting point. Otherwise the mask starts at zero, so unchecked events
    ''' are switched off.
    ''' </summary>
    Function WriteAuditFlags(ByVal SPAudit As Microsoft.SharePoint.SPAudit) As Boolean
        Dim oAudit As Microsoft.SharePoint.SPAuditMaskType
        WriteAuditFlags = True
        On Error Resume Next
        If SPAudit IsNot Nothing Then
            Err.Clear()
            ' Example: the site audits Update and only View is checked. Keeping existing flags
            ' gives Update Or View, while replacing gives View alone.
            If DoNotOverwriteRadioButton.Checked Then
                oAudit = SPAudit.AuditFlags
                ' A failed read is logged, and oAudit keeps its default of zero, so only the
                ' checked events are written.
                If Err.Number <> 0 Then
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("AuditSettings", Reflection.MethodBase.GetCurrentMethod.Name & " - Get AuditFlags from auditInfo", Err.Number & vbTab & Err.Description & vbTab & URL)
                End If
            End If
            If ViewCheckBox.Checked Then
                oAudit = oAudit Or Microsoft.SharePoint.SPAuditMaskType.View
            End If
            If EditItemCheckBox.Checked Then
                oAudit = oAudit Or Microsoft.SharePoint.SPAuditMaskType.Update
            End If
            ' Several boxes each stand for a pair of mask bits, set together here and matched back
            ' to the box in CheckAuditBoxes.
            If CheckInOutCheckBox.Checked Then
                oAudit = oAudit Or Microsoft.SharePoint.SPAuditMaskType.CheckIn
                oAudit = oAudit Or Microsoft.SharePoint.SPAuditMaskType.CheckOut
            End If
            If CopyMoveCheckBox.Checked Then
                oAudit = oAudit Or Microsoft.SharePoint.SPAuditMaskType.Copy
                oAudit = oAudit Or Microsoft.SharePoint.SPAuditMaskType.Move
            End If
            If DeleteRestoreCheckBox.Checked Then
                oAudit = oAudit Or Microsoft.SharePoint.SPAuditMaskType.Delete
                oAudit = oAudit Or Microsoft.SharePoint.SPAuditMaskType.Undelete
            End If
            If ContentTypeCheckBox.Checked Then
                oAudit = oAudit Or Microsoft.SharePoint.SPAuditMaskType.ProfileChange
                oAudit = oAudit Or Microsoft.SharePoint.SPAuditMaskType.SchemaChange
            End If
            If SearchCheckBox.Checked Then
                oAudit = oAudit Or Microsoft.SharePoint.SPAuditMaskType.Search
            End If
            If PermissionsCheckBox.Checked Then
                oAudit = oAudit Or Microsoft.SharePoint.SPAuditMaskType.SecurityChange
            End If
            SPAudit.AuditFlags = oAudit
            ' Err is cleared just before Update, so an earlier logged error does not count as a
            ' failed save.
            Err.Clear()
            SPAudit.Update()
            If Err.Number <> 0 Then
                WriteAuditFlags = False
                ErrorLog.ActiveErrorLogWriter.WriteToLog("AuditSettings", Reflection.MethodBase.GetCurrentMethod.Name & " - Update Audit Events ", Err.Number & vbTab & Err.Description & vbTab & URL)
            End If
        End If
    End Function

    Private Sub ProcessStart_ProcessCancel(ByVal sender As Object, ByVal e As Pelvera.Office.Application.UI.ProcessCancelEventArgs) Handles processStatusUpdater.ProcessCancel
        processStatusUpdater.CanCancel = False
        e.Cancel = False
    End Sub

    Private Sub ProcessStart_ProcessStart(ByVal sender As Object, ByVal e As Pelvera.Office.Application.UI.ProcessStartEventArgs) Handles processStatusUpdater.ProcessStart
        ' CanCancel is switched on before each process runs, and the ProcessCancel handler
        ' switches it off again.
        processStatusUpdater.CanCancel = True
        ' Names must match the strings passed to StartProcess exactly; an unknown name runs
        ' nothing.
        If e.ProcessName = "Update Audit Events" Then
            UpdateAuditEvents()
        ElseIf e.ProcessName = "Get Audit Events" Then
            LoadAuditSettings()
        ElseIf e.ProcessName = "Audited URLs" Then
            SyncUrlList(True)
        ElseIf e.ProcessName = "Add URL" Then
            AddURL()
        End If
    End Sub

    ''' <summary>
    ''' Reads the audit mask of the selected site on the active tab and reflects it in the check
    ''' boxes. With nothing selected, only the marquee toggles.
    ''' </summary>
    Sub LoadAuditSettings()
        On Error Resume Next
        Dim oSPSite As Microsoft.SharePoint.SPSite = Nothing
        Dim SPAudit As Microsoft.SharePoint.SPAudit = Nothing
        Dim siteUrl As String = ""
        processStatusUpdater.MarqueeStyle = True
        If UrlsTabControl.SelectedIndex = 0 Then
            If UrlListBox.SelectedItem IsNot Nothing Then
                siteUrl = UrlListBox.SelectedItem.ToString
            End If
        ElseIf UrlsTabControl.SelectedIndex = 1 Then
            If ConfiguredUrlList.SelectedItem IsNot Nothing Then
                siteUrl = ConfiguredUrlList.SelectedItem.ToString
            End If
        End If

        If Not String.IsNullOrEmpty(siteUrl) Then
            processStatusUpdater.OnProcessStatusUpdate("Retrieving audit settings for '" & siteUrl & "'")
            Err.Clear()
            oSPSite = New Microsoft.SharePoint.SPSite(siteUrl)
            If Err.Number <> 0 Then
                ErrorLog.ActiveErrorLogWriter.WriteToLog("AuditSettings", Reflection.MethodBase.GetCurrentMethod().Name & " - Open Site", Err.Number & vbTab & Err.Description & vbTab & siteUrl)

            ElseIf oSPSite IsNot Nothing Then
                SPAudit = oSPSite.Audit
                If Err.Number <> 0 Then
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("AuditSettings", Reflection.MethodBase.GetCurrentMethod.Name() & " - Get Site Audit Info", Err.Number & vbTab & Err.Description & vbTab & siteUrl)
                Else

                    Dim strBuffer$
                    ' SessionState.GetAuditFlagsText turns the mask into text, and CheckAuditBoxes
                    ' looks for flag names within it.
                    strBuffer = SessionState.GetAuditFlagsText(SPAudit.AuditFlags)
                    Call CheckAuditBoxes(strBuffer)
                End If
            End If
        End If
        ' The site is disposed whether or not reading its audit settings succeeded.
        If oSPSite IsNot Nothing Then
            oSPSite.Close()
            oSPSite.Dispose()
            oSPSite = Nothing
        End If
        processStatusUpdater.MarqueeStyle = False

    End Sub

    ''' <summary>
    ''' Clears every box, then checks a box when the text contains the name of a mask value that
    ''' maps to it. The test is a substring match, so "Delete" is also found inside "ChildDelete";
    ''' both set DeleteRestoreCheckBox. For each pair that WriteAuditFlags writes, one name is
    ''' enough to check the box. SchemaChange is not looked for, so ContentTypeCheckBox follows
    ''' ProfileChange alone.
    ''' </summary>
    Public Sub CheckAuditBoxes(ByVal longvalue As String)

        ClearAuditChecks()
        If longvalue.Contains(Microsoft.SharePoint.SPAuditMaskType.Search.ToString) Then
            SearchCheckBox.Checked = True
        End If
        If longvalue.Contains(Microsoft.SharePoint.SPAuditMaskType.Move.ToString) Then
            CopyMoveCheckBox.Checked = True
        End If
        If longvalue.Contains(Microsoft.SharePoint.SPAuditMaskType.Copy.ToString) Then
            CopyMoveCheckBox.Checked = True
        End If
        If longvalue.Contains(Microsoft.SharePoint.SPAuditMaskType.Undelete.ToString) Then
            DeleteRestoreCheckBox.Checked = True
        End If
        If longvalue.Contains(Microsoft.SharePoint.SPAuditMaskType.SecurityChange.ToString) Then
            PermissionsCheckBox.Checked = True
        End If
        If longvalue.Contains(Microsoft.SharePoint.SPAuditMaskType.ChildDelete.ToString) Then
            DeleteRestoreCheckBox.Checked = True
        End If
        If longvalue.Contains(Microsoft.SharePoint.SPAuditMaskType.ProfileChange.ToString) Then
            ContentTypeCheckBox.Checked = True
        End If
        If longvalue.Contains(Microsoft.SharePoint.SPAuditMaskType.Update.ToString) Then
            EditItemCheckBox.Checked = True
        End If
        If longvalue.Contains(Microsoft.SharePoint.SPAuditMaskType.Delete.ToString) Then
            DeleteRestoreCheckBox.Checked = True
        End If
        If longvalue.Contains(Microsoft.SharePoint.SPAuditMaskType.View.ToString) Then
            ViewCheckBox.Checked = True
        End If
        If longvalue.Contains(Microsoft.SharePoint.SPAuditMaskType.CheckIn.ToString) Then
            CheckInOutCheckBox.Checked = True
        End If
        If longvalue.Contains(Microsoft.SharePoint.SPAuditMaskType.CheckOut.ToString) Then
            CheckInOutCheckBox.Checked = True
        End If
    End Sub

    ''' <summary>
    ''' Returns True when UrlListBox already holds URL, comparing case-insensitively after dropping
    ''' one trailing slash from the argument, so "Site/A/" matches a stored "site/a". A match also
    ''' stops the marquee and shows the message, so callers add nothing for it. An empty list
    ''' returns False without a message.
    ''' </summary>
    Function CheckSelectedURL(ByVal URL As String) As Boolean
        Dim ReturnValue As Boolean = False
        If (UrlListBox.Items IsNot Nothing) AndAlso (UrlListBox.Items.Count > 0) Then
            If URL.EndsWith("/") Then
                URL = Mid(URL, 1, Len(URL) - 1)
            End If
            Dim I As Long
            For I = 0 To (UrlListBox.Items.Count - 1)
                If UrlListBox.Items(CType(I, System.Int32)).ToString.ToLower() = URL.ToLower() Then
                    ReturnValue = True
                    Exit For
                Else
                    ReturnValue = False
                End If
            Next
        End If
        If ReturnValue Then
            processStatusUpdater.MarqueeStyle = False
            MsgBox("The URL '" & URL & "' is already exists.", MsgBoxStyle.Exclamation, AppPaths.AppPaths.GetAppIdentity().msgTitle)
        End If
        Return ReturnValue
    End Function

    ''' <summary>
    ''' Unchecks all eight event boxes and leaves DoNotOverwriteRadioButton as it is.
    ''' </summary>
    Sub ClearAuditChecks()
        CheckInOutCheckBox.Checked = False
        CopyMoveCheckBox.Checked = False
        DeleteRestoreCheckBox.Checked = False
        ContentTypeCheckBox.Checked = False
        EditItemCheckBox.Checked = False
        PermissionsCheckBox.Checked = False
        SearchCheckBox.Checked = False
        ViewCheckBox.Checked = False
    End Sub

    ''' <summary>
    ''' Lets a click on the label toggle its check box.
    ''' </summary>
    Private Sub ViewLabel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ViewLabel.Click
        If ViewCheckBox.Checked Then
            ViewCheckBox.Checked = False
        Else
            ViewCheckBox.Checked = True
        End If
    End Sub

    Private Sub UrlsTabControl_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UrlsTabControl.SelectedIndexChanged
        Try
            ' On the first tab, both buttons follow whether UrlListBox holds any URL.
            If UrlsTabControl.SelectedIndex = 0 Then
                If UrlListBox.Items.Count >= 1 Then
                    GetAuditInfoButton.Enabled = True
                    RemoveButton.Enabled = True
                Else
                    GetAuditInfoButton.Enabled = False
                    RemoveButton.Enabled = False
                End If
            ElseIf UrlsTabControl.SelectedIndex = 1 Then
                ' On the second tab, both buttons start disabled and the "Audited URLs" process
                ' reloads ConfiguredUrlList from the XML file. Get Audit Info is enabled here only
                ' if an item is already selected; otherwise ConfiguredUrlList_SelectedIndexChanged
                ' enables it later.
                RemoveButton.Enabled = False
                GetAuditInfoButton.Enabled = False
                processStatusUpdater.StartProcess(Me, "Audited URLs", Nothing)
                If ConfiguredUrlList.Items.Count >= 1 Then
                    If ConfiguredUrlList.SelectedItems.Count > 0 Then
                        GetAuditInfoButton.Enabled = True
                    End If
                Else
                    GetAuditInfoButton.Enabled = False
                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("AuditSettings", Reflection.MethodBase.GetCurrentMethod.Name() & " - Get Site Audit Info", ex.Message)
        End Try
    End Sub

    Private Sub ConfiguredUrlList_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ConfiguredUrlList.SelectedIndexChanged
        ' Enables Get Audit Info on any selection; this handler never disables it.
        If ConfiguredUrlList.SelectedItem IsNot Nothing Then
            GetAuditInfoButton.Enabled = True
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Declared WithEvents so the Handles clauses for ProcessStart and ProcessCancel are connected.
    ''' Every long-running action in the form is started through this instance.
    ''' </summary>
    Private WithEvents processStatusUpdater As New ProcessStatusUpdater(False)

End Class
