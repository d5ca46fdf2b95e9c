' A wizard page that scopes a report either to all web applications or to one connected web
' application picked by URL. Choosing a scope radio button toggles the URL controls and writes a
' scope code into the shared RecordState: 1 for all applications, 2 for a connected one. The
' Browse button opens ConnectForm to add and select a URL. On show, before any report is marked
' loaded, the page pre-fills the URL and scope from AppCore.AppEnvironment. Any user edit sets
' DatabaseManager.IsReportLoaded, so later shows skip that pre-fill.
Imports Pelvera.Office.Application.Logging

Partial Public Class VirtualServerScopePage
    Inherits UiFramework.WizardPageBase

    ''' <summary>
    ''' Record passed in by the caller; this page writes its Format (the URL) and Order (the scope
    ''' code).
    ''' </summary>
    Private oReportDetails As RecordState
    ''' <summary>
    ''' Set by a scope change or URL edit and cleared after a browsed URL is selected; the URL text
    ''' is checked only while it is set.
    ''' </summary>
    Private bIsModified As Boolean
#Region " VirtualServerScopePage"
    Public Sub New(ByVal oReportDetails As RecordState)
        MyBase.New()
        ' FirstImportTimeData is registered as the show handler before oReportDetails is assigned,
        ' which works only if the base class raises that handler later.
        MyBase.SetPageShowHandler(New UiFramework.PageEventHandler(AddressOf FirstImportTimeData))
        Me.oReportDetails = oReportDetails

        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub
#End Region

#Region " OnPageShown"
    Public Overrides Sub OnPageShown()
        MyBase.OnPageShown()
    End Sub
#End Region

#Region " DoesPageContainValidData5"
    Public Overrides Function DoesPageContainValidData5() As Boolean
        On Error GoTo L0
        Dim bIsValid As Boolean
        ' An unmodified page, or one whose URL box is disabled (all-applications scope), passes
        ' without checking the text. Otherwise the trimmed text must pass the ListValidator check.
        If bIsModified = True Then
            If VirtualServerComboBox.Enabled = False Then
                bIsValid = True
            Else
                If LocalizedText.ListValidator.__n0b69c1a4b3cc5e6f97be6298(Trim(VirtualServerComboBox.Text), False) = True Then
                    bIsValid = True
                Else
                    bIsValid = False
                End If
            End If
        Else
            bIsValid = True
        End If
        If bIsValid = True Then
            If oReportDetails.Label = "Page Visits" Then
                bIsValid = True
            Else
                bIsValid = True
            End If
        End If
        Return bIsValid
L0:
        ErrorLog.ActiveErrorLogWriter.WriteToLog("VirtualServerScopeURLPage", "DoesPageContainValidData()", Err.Number & vbTab & Err.Description)
    End Function
#End Region

#Region " SavePageState"
    Public Overrides Sub SavePageState()
        MyBase.SavePageState()
        ' The URL is stored only for the connected scope; choosing all applications already
        ' cleared Format.
        If ConnectedWebApplicationOption.Checked = True Then
            oReportDetails.Format = VirtualServerComboBox.Text
        End If
    End Sub
#End Region

#Region " Event Handlers"
    Private Sub ScopeSelection(ByVal sender As Object, ByVal e As EventArgs) _
        Handles AllWebApplicationsOption.CheckedChanged, ConnectedWebApplicationOption.CheckedChanged
        ' Example: ticking all applications sets Format to "" and Order to 1 and disables the URL
        ' controls; ticking the connected option sets Order to 2 and enables them.
        If AllWebApplicationsOption.Checked = True Then
            oReportDetails.Format = ""
            VirtualServerUrlLabel.Enabled = False
            VirtualServerComboBox.Enabled = False
            BrowseButton.Enabled = False
            ExampleUrlLabel.Enabled = False
            oReportDetails.Order = 1
        Else
            VirtualServerUrlLabel.Enabled = True
            VirtualServerComboBox.Enabled = True
            BrowseButton.Enabled = True
            ExampleUrlLabel.Enabled = True
            oReportDetails.Order = 2
        End If
        bIsModified = True
        ' Marking the report loaded stops FirstImportTimeData from overwriting the user's choice
        ' on a later show.
        DatabaseManager.IsReportLoaded = True
    End Sub

    Private Sub cmdBrowseVS_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles BrowseButton.Click
        On Error GoTo L0
        Dim frmSelectVirtualServer As New ConnectForm(oReportDetails, False)
        frmSelectVirtualServer.ParentPage = Me
        frmSelectVirtualServer.ShowDialog()
        If frmSelectVirtualServer.DialogResult = DialogResult.OK Then
            ' Each OK appends the returned URL, even if the list already holds it.
            Call VirtualServerComboBox.Items.Add(frmSelectVirtualServer.SelectedUrl)
        End If
        If frmSelectVirtualServer.DialogResult = DialogResult.OK AndAlso VirtualServerComboBox.Items.Count > 0 Then
            VirtualServerComboBox.SelectedItem = frmSelectVirtualServer.SelectedUrl
            ' Setting SelectedItem changes the text and raises TextChanged, which sets
            ' bIsModified. Clearing it here means a browsed URL is not revalidated.
            bIsModified = False
        End If
        frmSelectVirtualServer.Dispose()
        Exit Sub
L0:
        ErrorLog.ActiveErrorLogWriter.WriteToLog("VirtualServerScopeURLPage", "cmdBrowseVS_Click()", Err.Number & vbTab & Err.Description)
    End Sub

    Private Sub FirstImportTimeData(ByVal sender As UiFramework.WizardPageBase)
        ' Comparisons use UCase, so ReportType and the scope name match case-insensitively. The
        ' value "All" is never copied into the URL box. If the named option is disabled, the URL
        ' text is blanked instead.
        If DatabaseManager.IsReportLoaded = False Then
            If UCase(AppCore.AppEnvironment.ReportType) = "WEBAPPLICATION" Then
                If AppCore.AppEnvironment.__n44e50735949f44cf15161f1c <> "All" Then
                    VirtualServerComboBox.Text = AppCore.AppEnvironment.__n44e50735949f44cf15161f1c
                End If
                If AppCore.AppEnvironment.__n10c63c5851a26f5fdee69a81 <> "" Then
                    Select Case UCase(AppCore.AppEnvironment.__n10c63c5851a26f5fdee69a81)
                        Case "CONNECTED WEB APPLICATION"
                            If ConnectedWebApplicationOption.Enabled = True Then
                                ConnectedWebApplicationOption.Checked = True
                            Else
                                VirtualServerComboBox.Text = ""
                            End If
                        Case "ALL WEB APPLICATIONS"
                            If AllWebApplicationsOption.Enabled = True Then
                                AllWebApplicationsOption.Checked = True
                            Else
                                VirtualServerComboBox.Text = ""
                            End If
                    End Select
                End If
            End If
        End If
    End Sub

    Private Sub VirtualServerScopePage_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Syncs Order with the initial radio state; if neither option is checked, Order is left as
        ' it was.
        If AllWebApplicationsOption.Checked = True Then
            oReportDetails.Order = 1
        ElseIf ConnectedWebApplicationOption.Checked = True Then
            oReportDetails.Order = 2
        End If
    End Sub

    Private Sub VirtualServerURLModified(ByVal sender As Object, ByVal e As EventArgs) _
        Handles VirtualServerComboBox.TextChanged
        ' Typing a URL also counts as a user edit, so it disables the startup pre-fill.
        bIsModified = True
        DatabaseManager.IsReportLoaded = True
    End Sub
#End Region
End Class
