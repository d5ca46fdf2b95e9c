' Manages a report wizard page where the user picks a site URL and one of three site scopes, and
' stores the choice in a shared RecordState. The scope radio buttons write Order as 1, 2 or 3, and
' SavePageData writes the URL into Format. On PageLoading, defaults are applied only while
' DatabaseManager.IsReportLoaded is False; any scope or text change sets that flag, so later loads
' keep the user's values. Validation uses _isInputValueChanged to decide how strictly to check the
' URL, then adds usage or audit checks chosen by the report's Label.
Option Strict Off
Imports AppCore
Imports UiFramework
Imports Pelvera.Office.Application.Logging
'*****************************************************************************
'   The class which manages user input for Site Scope and URL of a report.
'   This is a wizard-page. 
'   **************************************************************************

Public Class SiteScopePage

Inherits WizardPageBase

#Region " Constructor "

Public Sub New(ByVal oRecordState As RecordState)
    MyBase.New() 'This call is required by the Windows Form Designer.
    ' Assign before InitializeComponent, because its Checked = True on ConnectedSiteOnlyOption
    ' can raise CheckedChanged, and that handler writes oReportDetails.Order.
    oReportDetails = oRecordState
    InitializeComponent() 'Add any initialization after the InitializeComponent() call

End Sub

#End Region

#Region "Variables..."
'*********************************************************************
'   VARIABLES used by the user interface (GUI)
'**********************************************************************
Private oReportDetails As RecordState
''' <summary>
''' Set True by any scope or URL text change, including programmatic ones, and reset to False only
''' after a URL is picked in the browse dialog, so a browsed URL skips the web-URL format check.
''' </summary>
Private _isInputValueChanged As Boolean
'**********************************************************************

#End Region

#Region "Construct and Check Functions..."

Public Overrides Sub OnPageShown()
    MyBase.OnPageShown()
End Sub

''' <summary>
''' Trims the URL, then checks it against the scope and the report type; any runtime error is logged
''' and treated as invalid input.
''' </summary>
Public Overrides Function DoesPageContainValidData4() As Boolean
    On Error GoTo Err_Validate_WebAppScope

    If Trim(SiteUrlBox.Text) = "" Then
        MsgBox("Please select or enter a valid URL.", MsgBoxStyle.Exclamation, AppEnvironment.AppInfo.ProductName)
        Return False
    End If

    ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteAreaScopeURLPage", "DoesPageContainValidData()", " _isInputValueChanged", _isInputValueChanged)
    ' When the input changed, scope 1 must pass IsValidWebUrl before CheckForSiteUrl runs, while
    ' scopes 2 and 3 go straight to CheckForSiteUrl. An Order outside 1 to 3 matches no case,
    ' leaves the result False and skips CheckForSiteUrl.
    If _isInputValueChanged Then
        Select Case oReportDetails.Order
            Case 1 'Referring the Portal DB
                If (LocalizedText.ListValidator.IsValidWebUrl(Trim(SiteUrlBox.Text), False) = True) Then
                    DoesPageContainValidData4 = True
                Else
                    DoesPageContainValidData4 = False
                End If
            Case 2, 3 ' Referring the portal farm's configuration DB
                DoesPageContainValidData4 = True
        End Select
        If DoesPageContainValidData4 = True Then
            If (LocalizedText.ListValidator.CheckForSiteUrl(Trim(SiteUrlBox.Text), False, True) = True) Then
                DoesPageContainValidData4 = True
            Else
                DoesPageContainValidData4 = False
            End If
        End If
    ElseIf oReportDetails.Order = 1 Then
        If (LocalizedText.ListValidator.CheckForSiteUrl(Trim(SiteUrlBox.Text), False, True) = True) Then
            DoesPageContainValidData4 = True
        Else
            DoesPageContainValidData4 = False
        End If
    Else
        DoesPageContainValidData4 = True
    End If
    If DoesPageContainValidData4 = True Then
        ' Only runs after the URL passed. Labels not listed below keep the True result.
        Select Case oReportDetails.Label

            Case "Page Hits", "Site Hits Summary", "Site Visitors", "Page Hits - Monthly Usage", "Site Visitors - Monthly Usage", "Site Hits Summary - Monthly Usage"
                ' Usage reports fail here without a message box from this page when usage analysis
                ' is off.
                If LocalizedText.ListValidator.IsUsageAnalysisEnabled() = True Then
                    DoesPageContainValidData4 = True
                Else
                    DoesPageContainValidData4 = False
                End If
            Case "Audit - Page Visits", "Audit - Deleted Sites", "Audit - Deleted Lists", "Audit - Search", "Audit - Group Created", "Audit - Group Deleted", "Audit - Group Member Added", "Audit - Group Member Deleted", "Audit - Permissions Changed", "Audit - Permission Inheritance Changed", "Audit - Permission Level Added", "Audit - Permission Level Modified", "Audit - Permission Level Deleted"
                ' Audit reports need auditing enabled for the site and then configured for this
                ' Label; only the second failure shows a message here.
                If LocalizedText.ListValidator.IsAuditEnabled(Trim(SiteUrlBox.Text)) = True Then
                    If LocalizedText.ListValidator.IsAuditConfigured(SiteUrlBox.Text, oReportDetails.Label) = True Then
                        DoesPageContainValidData4 = True
                    Else
                        MsgBox("Audit settings are not configured for the selected report.", MsgBoxStyle.Exclamation, AppEnvironment.AppInfo.ProductName)
                        DoesPageContainValidData4 = False
                    End If
                Else
                    DoesPageContainValidData4 = False
                End If
        End Select
    End If
    Exit Function
Err_Validate_WebAppScope:
    ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteAreaScopeURLPage", "DoesPageContainValidData()", Err.Number & vbTab & Err.Description)
    Return False
End Function

''' <summary>
''' The URL is stored in Format exactly as typed, untrimmed, while validation used the trimmed text.
''' </summary>
Public Overrides Sub SavePageData()
    MyBase.SavePageData()

    oReportDetails.Format = SiteUrlBox.Text
End Sub


#End Region

#Region "Events..."

''' <summary>
''' Shared by all three scope buttons. Switching options raises this for both the unchecked and the
''' newly checked button, and each call reads whichever button is checked, so the result is the
''' same. Setting IsReportLoaded stops AddControlValue from restoring defaults on later page loads.
''' </summary>
Private Sub ReportScopeClickevent(ByVal sender As Object, ByVal e As EventArgs) Handles ConnectedSiteOnlyOption.CheckedChanged, ConnectedAndSubSitesOption.CheckedChanged, AllSitesOption.CheckedChanged
    If AllSitesOption.Checked = True Then
        oReportDetails.Order = 1
        SiteExampleLabel.Text = "e.g. http://Server Name"
    ElseIf ConnectedAndSubSitesOption.Checked = True Then
        oReportDetails.Order = 2
        SiteExampleLabel.Text = "e.g. http://Server Name/Site Name"
    ElseIf ConnectedSiteOnlyOption.Checked = True Then
        oReportDetails.Order = 3
        SiteExampleLabel.Text = "e.g. http://Server Name/Site Name"
    End If
    _isInputValueChanged = True
    DatabaseManager.IsReportLoaded = True
End Sub

'Procedure to open the Browse Website Dialog to display Site URLs
Private Sub cmdBrowseSite_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BrowseSiteButton.Click
    ' Opens ConnectForm modally with this page as its parent. On OK, the chosen URL is added to
    ' the list and shown in the box.
    On Error GoTo Err_cmdBrowse_Click

    Dim Browse_WebAppScope_Dialog As ConnectForm
    Browse_WebAppScope_Dialog = New ConnectForm(oReportDetails, False)
    Browse_WebAppScope_Dialog.ParentPage = Me
    Browse_WebAppScope_Dialog.ShowDialog()

    If Browse_WebAppScope_Dialog.DialogResult = Windows.Forms.DialogResult.OK Then
        SiteUrlBox.Items.Add(Browse_WebAppScope_Dialog.SelectedUrl)
        If SiteUrlBox.Items.Count > 0 Then
            ' Clearing Text and then setting SelectedText raises TextChanged, which sets
            ' _isInputValueChanged to True, so the reset to False must come after these two lines.
            SiteUrlBox.Text = ""
            SiteUrlBox.SelectedText = Browse_WebAppScope_Dialog.SelectedUrl
            _isInputValueChanged = False
        End If
    End If

    ' The dialog is disposed on the normal path only; an error jumps past this block to the log.
    If Not Browse_WebAppScope_Dialog Is Nothing Then
        Browse_WebAppScope_Dialog.Dispose()
        Browse_WebAppScope_Dialog = Nothing
    End If

    Exit Sub
Err_cmdBrowse_Click:
    ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteAreaScopeURLPage", "cmdBrowseSite_Click()", Err.Number & vbTab & Err.Description)
End Sub

''' <summary>
''' Applies defaults only on the first load of a report. For List Templates only all-sites scope
''' (Order 1) is allowed, and for audit reports only connected-site-only scope (Order 3). Other
''' reports enable all three options and default to Order 3.
''' </summary>
Private Sub AddControlValue(ByVal sender As WizardPageBase) Handles MyBase.PageLoading
    If DatabaseManager.IsReportLoaded = False Then
        Select Case oReportDetails.Label
            Case "List Templates"
                AllSitesOption.Checked = True
                ConnectedAndSubSitesOption.Enabled = False
                ConnectedSiteOnlyOption.Enabled = False
                AllSitesOption.Enabled = True
                ' Order is set directly because Checked = True raises CheckedChanged only if the
                ' button was not already checked.
                oReportDetails.Order = 1
            Case "Audit - Page Visits", "Audit - Deleted Sites", "Audit - Deleted Lists", "Audit - Search", "Audit - Group Created", "Audit - Group Deleted", "Audit - Group Member Added", "Audit - Group Member Deleted", "Audit - Permissions Changed", "Audit - Permission Inheritance Changed", "Audit - Permission Level Added", "Audit - Permission Level Modified", "Audit - Permission Level Deleted"
                AllSitesOption.Checked = False
                AllSitesOption.Enabled = False
                ConnectedAndSubSitesOption.Enabled = False
                ConnectedSiteOnlyOption.Enabled = True
                ConnectedSiteOnlyOption.Checked = True
                oReportDetails.Order = 3
            Case Else
                AllSitesOption.Checked = False
                AllSitesOption.Enabled = True
                ConnectedAndSubSitesOption.Enabled = True
                ConnectedSiteOnlyOption.Enabled = True
                ConnectedSiteOnlyOption.Checked = True
                oReportDetails.Order = 3
        End Select

        ' For site-type reports, the URL and scope from AppEnvironment are applied on top of the
        ' defaults. A stored ListUrl of "All" leaves the box unchanged.
        If UCase(AppEnvironment.ReportType) = "SITE" Then
            If AppEnvironment.ListUrl <> "All" Then
                SiteUrlBox.Text = AppEnvironment.ListUrl
            End If
            If AppEnvironment.Scope <> "" Then
                ' If the stored scope names an option that the report type disabled, the prefilled
                ' URL is cleared rather than mixing an allowed URL with a scope that is not
                ' allowed. For example, an audit report with "ALL SITES IN WEB APPLICATION" keeps
                ' scope 3 and an empty box.
                Select Case UCase(AppEnvironment.Scope)
                    Case "CONNECTED SITE ONLY"
                        If ConnectedSiteOnlyOption.Enabled = True Then
                            ConnectedSiteOnlyOption.Checked = True
                        Else
                            SiteUrlBox.Text = ""
                        End If
                    Case "CONNECTED SITE AND ITS SUB-SITES"
                        If ConnectedAndSubSitesOption.Enabled = True Then
                            ConnectedAndSubSitesOption.Checked = True
                        Else
                            SiteUrlBox.Text = ""
                        End If
                    Case "ALL SITES IN WEB APPLICATION"
                        If AllSitesOption.Enabled = True Then
                            AllSitesOption.Checked = True
                        Else
                            SiteUrlBox.Text = ""
                        End If
                End Select
            End If
        End If
    End If
End Sub

''' <summary>
''' Fires for typing, list selection and programmatic text changes alike, marking the URL for full
''' validation and the report as loaded.
''' </summary>
Private Sub cmbSiteURL_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles SiteUrlBox.TextChanged
    _isInputValueChanged = True
    DatabaseManager.IsReportLoaded = True
End Sub
#End Region

End Class
