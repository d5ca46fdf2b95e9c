' Wizard page where the user enters a SharePoint URL and a scope for a list report, checks them,
' and stores them on the shared RecordState. The three scope option buttons write a scope code
' into ReportMaster.Order. ValidatePage then branches on that code and on ReportMaster.Label to
' choose which ListValidator checks run. The isViewChanged flag lets validation skip the URL
' checks when the URL came straight from the ConnectForm browse dialog, and any later edit or
' scope change sets it again. Edits also set DatabaseManager.IsReportLoaded, which the cancel
' handler reads to decide whether to reset the controls to defaults.
Imports Pelvera.Office.Application.Logging

Imports Microsoft.SharePoint

Partial Public Class ListScopeUrlPage
    Inherits UiFramework.WizardPageBase

    ''' <summary>
    ''' Shared report record passed in by the wizard; this page reads Label and Order from it and
    ''' writes Order, Format and Pattern.
    ''' </summary>
    Dim ReportMaster As RecordState

    ''' <summary>
    ''' True when the URL text or scope changed after the browse dialog supplied a URL; False makes
    ''' ValidatePage skip the URL reachability checks.
    ''' </summary>
    Dim isViewChanged As Boolean

    Public Sub New(ByVal mstrForm As RecordState)
        MyBase.New()
        ' Kept as a field so the event handlers and SaveState read and update the same record.
        Me.ReportMaster = mstrForm

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    Public Overrides Sub OnPageLoad()
        MyBase.OnPageLoad()

    End Sub

    Public Overrides Function ValidatePage() As Boolean
        ' Any runtime error is logged and the function returns False.
        On Error GoTo errHandler
        Dim strmark1 As String = "Please ensure the following:" & vbCrLf & vbCrLf & _
        "- Valid library URL" & vbCrLf & _
        "- Basic rights (View Pages, Browse Directories) are enabled for the corresponding web application" & vbCrLf & _
        "- Currently logged on user account has basic rights (View Pages, Browse Directories) in the respective site" & vbCrLf & _
        "- Currently logged on user account must be an Application Pool user account or must be a member of" & vbCrLf & _
        "  Administrators group in SharePoint Server and Database Server"

        Dim isValid As Boolean, strURL As String

        ' The list-type box only matters while enabled; scope 3 disables its panel, which disables
        ' the box too, so connected-list reports skip this check.
        If ListTypeBox.Enabled = True And ListTypeBox.Text = "" Then
            MsgBox("Please choose a List type.", MsgBoxStyle.Exclamation, AppCore.AppEnvironment.AppInfo.Title)
            Return False
        End If

        If Trim(ListUrlBox.Text) = "" Then
            MsgBox("Please select or enter a valid URL.", MsgBoxStyle.Exclamation, AppCore.AppEnvironment.AppInfo.Title)
            Return False
        End If

        ' Reachability checks run only when the URL or scope changed after the browse dialog
        ' supplied it; otherwise the URL is accepted as it is.
        If isViewChanged = True Then

            Select Case ReportMaster.Order

                Case 3
                    strURL = IIf(Trim(ListUrlBox.Text).EndsWith("/") = True, _
                    Mid(Trim(ListUrlBox.Text), 1, Trim(ListUrlBox.Text).Length - 1), Trim(ListUrlBox.Text))

                    Select Case Me.ReportMaster.Label
                        ' Checked-out and version-history reports need a library URL; only this
                        ' branch tells the user why the URL failed and logs it.
                        Case "Checked Out Documents (Library only)", "Version History (Library only)", "Checked Out Documents", "Version History"

                            If LocalizedText.ListValidator.IsValidLibraryUrl(strURL) Then
                                isValid = True
                            Else
                                MsgBox("Unable to connect to '" & Trim(strURL) & "'. " & strmark1, MsgBoxStyle.Exclamation, AppCore.AppEnvironment.AppInfo.Title)
                                ErrorLog.ActiveErrorLogWriter.WriteToLog("ListScopeURLPage", "DoesPageContainValidData()", "Unable to connect to '" & Trim(strURL) & "'. Invalid library URL.")
                                isValid = False
                            End If

                        Case "List Visits"
                            If LocalizedText.ListValidator.IsValidListUrl(strURL, False) Then
                                isValid = True
                            Else
                                isValid = False
                            End If

                        Case Else
                            If LocalizedText.ListValidator.IsValidListUrl(strURL, False) Then
                                isValid = True
                            Else
                                isValid = False
                            End If
                    End Select

                ' Any scope code other than 3, such as 1 or 2 from the option handler, takes a
                ' site URL rather than a list URL, so the trimmed text goes to CheckForSiteUrl.
                Case Else
                    strURL = IIf(Trim(ListUrlBox.Text).EndsWith("/") = True, _
                    Mid(Trim(ListUrlBox.Text), 1, Trim(ListUrlBox.Text).Length - 1), Trim(ListUrlBox.Text))
                    If LocalizedText.ListValidator.CheckForSiteUrl(Trim(strURL), False, True) = True Then
                        isValid = True
                    Else
                        isValid = False
                    End If
            End Select
        Else
            isValid = True

        End If

        ' Second stage, reached only when the URL passed: some reports, chosen by Label, also need
        ' server-side settings.
        If isValid = True Then

            Select Case Me.ReportMaster.Label
                Case "List Hits"
                    If LocalizedText.ListValidator.IsUsageAnalysisEnabled() = True Then
                        isValid = True
                    Else
                        isValid = False
                    End If

                Case "Audit – Visited Items", "Audit – Updated Items", "Audit – Copied Items", "Audit – Renamed Items", "Audit – Checked-In Items", "Audit – Checked-Out Items", "Audit – Deleted Items", "Audit – Restored Items", "Audit – Profile Changed"
                    If LocalizedText.ListValidator.IsAuditConfigured(ListUrlBox.Text, Me.ReportMaster.Label) = True Then
                        isValid = True
                    Else
                        MsgBox("Audit settings are not configured for the selected report.", MsgBoxStyle.Exclamation, _
                        AppCore.AppEnvironment.AppInfo.Title)
                        isValid = False
                    End If

                Case Else
                    isValid = True
            End Select


        End If

        ' This check for connected-list scope runs even when isViewChanged was False, so a URL
        ' chosen in the browse dialog is still tested as a list URL here.
        If isValid = True Then
            If Me.ConnectedListOnlyOption.Checked = True Then
                isValid = LocalizedText.ListValidator.IsValidListUrl(Me.ListUrlBox.Text, False)
            End If
        End If

        Return isValid

errHandler:
        ErrorLog.ActiveErrorLogWriter.WriteToLog("ListScopeURLPage", "DoesPageContainValidData()", Err.Number & vbTab & Err.Description)
        Return False
    End Function

    Public Overrides Sub SaveState()
        MyBase.SaveState()
        ' The URL text is stored in Format and the list type in Pattern.
        Me.ReportMaster.Format = ListUrlBox.Text
        Me.ReportMaster.Pattern = ListTypeBox.Text

    End Sub

    ''' <summary>
    ''' One handler for all three scope buttons; the first checked button in the If chain sets the
    ''' Order code (1 sub-sites, 2 site lists, 3 connected list) and whether list types can be
    ''' chosen.
    ''' </summary>
    Private Sub optList_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ConnectedListOnlyOption.CheckedChanged, AllSubSitesOption.CheckedChanged, AllSiteListsOption.CheckedChanged

        If AllSubSitesOption.Checked = True Then
            Me.ReportMaster.Order = 1
            UrlExampleLabel.Text = "e.g. http://Server Name/Site Name"
            Me.ListTypePanel.Enabled = True
        ElseIf AllSiteListsOption.Checked = True Then
            Me.ReportMaster.Order = 2
            UrlExampleLabel.Text = "e.g. http://Server Name/Site Name"
            Me.ListTypePanel.Enabled = True
        ElseIf ConnectedListOnlyOption.Checked = True Then
            Me.ReportMaster.Order = 3
            UrlExampleLabel.Text = "e.g. http://Server Name/Site Name/List Name"
            ' A single list needs no list-type filter, so the panel is disabled, which also makes
            ' ValidatePage skip its list-type check.
            Me.ListTypePanel.Enabled = False
        End If

        isViewChanged = True
        ErrorLog.ActiveErrorLogWriter.WriteToLog("ListScopeURLPage", "DoesPageContainValidData()", "optList_CheckedChanged", isViewChanged)
        ' Marks the page as edited so the cancel handler will not reset it.
        DatabaseManager.IsReportLoaded = True
    End Sub

    Private Sub cmdListTypes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListTypesButton.Click
        On Error GoTo errHandler
        Me.Cursor = Cursors.WaitCursor
        ' Validates first so templates are only fetched from a URL that passed the page checks; a
        ' failed validation leaves the box as it was.
        If ValidatePage() Then
            If ListTypeBox.Items.Count > 0 Then ListTypeBox.Items.Clear()

            Dim eURL As String = ListUrlBox.Text
            Dim webcol As Microsoft.SharePoint.SPListTemplateCollection
            Dim site As SPSite = New SPSite(eURL)
            Dim web As Microsoft.SharePoint.SPWeb = site.OpenWeb
            webcol = web.ListTemplates
            Dim listtemp As Microsoft.SharePoint.SPListTemplate

            ' "All" is added before any template, so SelectedIndex 0 below picks it.
            ListTypeBox.Items.Add("All")

            For Each listtemp In webcol

                ' Report names ending in "(Library only)" list only document and picture library
                ' templates; other reports list every template except the three catalog types.
                If ReportNameLabel.Text.EndsWith("(Library only)") = True Then

                    If listtemp.Type = SPListTemplateType.DocumentLibrary Or listtemp.Type = SPListTemplateType.PictureLibrary Then

                        ListTypeBox.Items.Add(listtemp.Name)

                    End If

                Else

                    If listtemp.Type <> SPListTemplateType.ListTemplateCatalog And listtemp.Type <> SPListTemplateType.WebTemplateCatalog And listtemp.Type <> SPListTemplateType.WebPartCatalog Then

                        ListTypeBox.Items.Add(listtemp.Name)

                    End If


                End If

            Next

            ListTypeBox.SelectedIndex = 0

            If Not web Is Nothing Then
                ' Closes the web before the site that opened it is disposed.
                web.Close()
                web.Dispose()
                web = Nothing
            End If
            site.Dispose()
        End If
        GC.Collect()
        Me.Cursor = Cursors.Default
        Exit Sub
errHandler:
        ErrorLog.ActiveErrorLogWriter.WriteToLog("ListScopeURLPage", "cmdListTypes_Click()", Err.Number & vbTab & Err.Description)
        ' Makes sure the box holds at least "All" so SelectedIndex 0 is valid even if the failure
        ' came before anything was added.
        If ListTypeBox.Items.Count = 0 Then ListTypeBox.Items.Add("All")
        ListTypeBox.SelectedIndex = 0
        Me.Cursor = Cursors.Default
        MsgBox("Unable to load list types from '" & Trim(ListUrlBox.Text) & "'.", MsgBoxStyle.Exclamation, AppCore.AppEnvironment.AppInfo.Title)
    End Sub

    Private Sub OpenURL(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BrowseListButton.Click
        Dim libURLPage As New ConnectForm(Me.ReportMaster, False)
        libURLPage.ParentPage = Me
        libURLPage.ShowDialog()
        ' Only an OK result changes the URL; any other result leaves the box and isViewChanged as
        ' they were.
        If libURLPage.DialogResult = Windows.Forms.DialogResult.OK Then
            Me.ListUrlBox.Items.Add(libURLPage.SelectedUrl)
            If ListUrlBox.Items.Count > 0 Then
                Me.ListUrlBox.Text = ""
                Me.ListUrlBox.SelectedText = libURLPage.SelectedUrl
                ' Must follow the two text assignments: they raise TextChanged, whose handler sets
                ' the flag True, so resetting it here lets ValidatePage skip the URL checks for
                ' the URL chosen in the dialog.
                isViewChanged = False
            End If
        End If
        If Not libURLPage Is Nothing Then
            libURLPage.Dispose()
            libURLPage = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Runs on wizard cancel; if the page has not been edited it restores defaults: connected-list
    ''' scope, and for List Visits the two wider scopes disabled.
    ''' </summary>
    Private Sub ListScopeURLPage_Cancel(ByVal sender As UiFramework.WizardPageBase) Handles MyBase.WizardPageCancel

        If DatabaseManager.IsReportLoaded = False Then
            Me.ListTypeBox.SelectedIndex = 0
            Select Case Me.ReportMaster.Label
                Case "List Visits"
                    AllSubSitesOption.Enabled = False
                    AllSiteListsOption.Enabled = False
                    ' Checking this raises CheckedChanged when the state changes, which sets Order
                    ' 3 and IsReportLoaded True through optList_CheckedChanged.
                    ConnectedListOnlyOption.Checked = True
                    ConnectedListOnlyOption.Enabled = True
                Case Else
                    AllSubSitesOption.Checked = False
                    AllSubSitesOption.Enabled = True
                    AllSiteListsOption.Checked = False
                    AllSiteListsOption.Enabled = True
                    ConnectedListOnlyOption.Checked = True
                    ConnectedListOnlyOption.Enabled = True
            End Select
            ' Set directly because CheckedChanged does not fire if the button was already checked.
            Me.ReportMaster.Order = 3


            ' For list reports, values from AppEnvironment prefill the URL and scope; a ListUrl of
            ' "All" is not copied into the box.
            If UCase(AppCore.AppEnvironment.ReportType) = "LIST" Then

                If AppCore.AppEnvironment.ListUrl <> "All" Then
                    ListUrlBox.Text = AppCore.AppEnvironment.ListUrl
                End If

                If AppCore.AppEnvironment.Scope <> "" Then
                    ' If the requested scope's button is disabled, as the two wider scopes are for
                    ' List Visits, the URL is cleared instead of selecting that scope.
                    Select Case UCase(AppCore.AppEnvironment.Scope)
                        Case "CONNECTED LIST ONLY"
                            If ConnectedListOnlyOption.Enabled = True Then
                                ConnectedListOnlyOption.Checked = True
                            Else
                                ListUrlBox.Text = ""
                            End If

                        Case "ALL LISTS IN THE CONNECTED SITE"
                            If AllSiteListsOption.Enabled = True Then
                                AllSiteListsOption.Checked = True
                            Else
                                ListUrlBox.Text = ""
                            End If

                        Case "ALL LISTS IN THE CONNECTED SITE AND ITS SUB-SITES"
                            If AllSubSitesOption.Enabled = True Then
                                AllSubSitesOption.Checked = True
                            Else
                                ListUrlBox.Text = ""
                            End If


                    End Select

                End If

            End If

        End If
    End Sub

    ''' <summary>
    ''' Any typing or text change marks the URL as changed and the page as edited.
    ''' </summary>
    Private Sub cmbListURL_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListUrlBox.TextUpdate, ListUrlBox.TextChanged
        isViewChanged = True
        DatabaseManager.IsReportLoaded = True
    End Sub
End Class
