' Builds a report wizard whose four pages all receive one RecordState, and reroutes the wizard
' each time the report-selection page signals a status change. InitializeWizard creates and adds
' the pages in order: selection, web application scope, site scope, then list scope. The
' constructor runs it before InitializeComponent. The status handler treats the chosen report's
' Tooltip as its scope and its Label as its name, records a caption in the shared state, and
' unskips at most one scope page. Errors in both routines go to the active error log.
Imports Pelvera.Office.Application.Logging
Imports Pelvera.WizardControl
Imports UiFramework

Partial Public Class QuickReportsWizardContainer : Inherits UiFramework.ContainerControlBase
    ''' <summary>
    ''' Handed to every page's constructor and exposed through WizardData.
    ''' </summary>
    Private m_myData As RecordState
    Private WithEvents m_SelectReportsPage As ReportSelectionPage3
    Private m_VirtualServerScopePage As VirtualServerScopePage
    Private m_SiteScopePage As SiteScopePage
    Private m_ListScopeUrlPage As ListScopeUrlPage

    Private Sub m_SelectReportsPage_StatusChanged(ByVal sender As WizardPageBase) Handles m_SelectReportsPage.StatusChanged
        On Error GoTo ErrHand
        Dim objWizardForm As WizardForm = FindForm()

        ' An unmatched Tooltip changes neither the caption nor any skip flag; only RefreshStatus
        ' runs.
        Select Case m_SelectReportsPage.Context.Tooltip
            Case "WEBAPPLICATION"
                m_myData.Caption = "WEBAPPLICATION"
                Select Case m_SelectReportsPage.Context.Label

                    ' These web application reports need a web application scope, so only that
                    ' page is shown, labelled with the report name.
                    Case "Site Collection Summary", "Site Collection Administrators", "Site Collection Quotas and Locks", "Page Visits", "Site Collection Workflow Templates", "Site Collection Features", "Blocked File Types"
                        m_VirtualServerScopePage.ReportNameValueLabel.Text = m_SelectReportsPage.Context.Label
                        m_VirtualServerScopePage.SkipPage(False)
                        m_SiteScopePage.SkipPage(True)
                        m_ListScopeUrlPage.SkipPage(True)

                    ' An empty label means no report is chosen yet, so Next stays enabled and
                    ' Finish disabled, and the skip flags keep their previous values.
                    Case ""
                        objWizardForm.NextButton.Enabled = True
                        objWizardForm.FinishButton.Enabled = False
                    ' Any other web application report needs no scope input: Order becomes 1, all
                    ' three scope pages are skipped, and the wizard can only finish.
                    Case Else
                        m_myData.Order = 1
                        Me.m_VirtualServerScopePage.SkipPage(True)
                        Me.m_SiteScopePage.SkipPage(True)
                        Me.m_ListScopeUrlPage.SkipPage(True)
                        objWizardForm.NextButton.Enabled = False
                        objWizardForm.FinishButton.Enabled = True

                End Select


            Case "SITE"
                ' The caption here is mixed case, unlike "WEBAPPLICATION" and "LIST", so code
                ' comparing Caption must match "Site" exactly.
                m_myData.Caption = "Site"
                m_SiteScopePage.ReportNameValue.Text = m_SelectReportsPage.Context.Label
                m_VirtualServerScopePage.SkipPage(True)
                m_SiteScopePage.SkipPage(False)
                m_ListScopeUrlPage.SkipPage(True)
            Case "LIST"
                m_myData.Caption = "LIST"
                m_ListScopeUrlPage.ReportNameLabel.Text = m_SelectReportsPage.Context.Label
                m_VirtualServerScopePage.SkipPage(True)
                m_SiteScopePage.SkipPage(True)
                m_ListScopeUrlPage.SkipPage(False)

        End Select

        ' Runs after every branch so the wizard picks up the skip flags just set.
        Me.RefreshStatus()
        Exit Sub
' There is no Resume here, so a failure is logged and the steps after the failing one are skipped.
ErrHand:
        ErrorLog.ActiveErrorLogWriter.WriteToLog("QuickReportsWizardContainer", "m_SelectReportsPage_StatusChanged()", CStr(Err.Number) & vbTab & Err().Description)
    End Sub

    Private Sub m_SelectReportsPage_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_SelectReportsPage.Disposed

    End Sub

    Public Property WizardData() As RecordState
        Get
            Return m_myData
        End Get
        Set(ByVal Value As RecordState)
            m_myData = Value
        End Set
    End Property


    Public Sub New(ByVal s As RecordState)
        MyBase.New()
        InitializeWizard(s)
        InitializeComponent()
    End Sub

    Public Overrides Sub Initialize()
        MyBase.Initialize()
    End Sub

    '*************************************************************
    '* Procedure - InitializeWizard 
    ' * Purpose - This sub procedure is wizard initialize method. It adds all pages to wizard.
    '*************************************************************
    Public Sub InitializeWizard(ByVal objtempMydata As RecordState)
        On Error GoTo ErrHand
        m_myData = objtempMydata
        m_SelectReportsPage = New ReportSelectionPage3(m_myData)
        AddControl(m_SelectReportsPage)
        m_VirtualServerScopePage = New VirtualServerScopePage(WizardData)
        AddControl(m_VirtualServerScopePage)
        m_SiteScopePage = New SiteScopePage(WizardData)
        AddControl(m_SiteScopePage)

        Me.m_ListScopeUrlPage = New ListScopeUrlPage(Me.WizardData)
        Me.AddControl(Me.m_ListScopeUrlPage)
        Exit Sub
ErrHand:
        ErrorLog.ActiveErrorLogWriter.WriteToLog("QuickReportsWizardContainer", "Initialize()", CStr(Err.Number) & vbTab & Err().Description)
        ' A failed step is logged and initialization carries on, so later pages are still added
        ' even if an earlier one failed.
        Resume Next
    End Sub

    Private Sub QuickReportsWizardContainer_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub
End Class
