' Builds the wizard's pages inside this container, choosing which pages to add from the mode flag
' given to the constructor and, in one mode, from the current report's wizard type. The
' constructor stores the grid, the mode and the checkbox status before calling InitializeSections,
' which reads them. Pages are added in a fixed sequence: an optional selection page, an optional
' scope page, then criteria, delivery, file settings and summary. The scope page is also published
' through a shared field.
Partial Public Class PageContainer2
    Inherits UiFramework.ContainerControlBase

    Dim bPageVisibility As Boolean
    Dim dataGridViewSourceGrid As DataGridView
    Dim bCheckBoxCheckedStatus As Boolean
    Private WithEvents selectOptionsPage As ReportSelectionPage2
    Private pageSelectOptions As ReportSelectionPage2
    Private pageCriteria As CriteriaPage
    Private pageScopeAndUrl As ScopeAndUrlPage
    Private pageDeliveryOptions As DeliveryOptionsPage
    Private pageFileSettings As FileSettingsPage
    Private pageReportSummary As PRReportSummaryPage
    Public Shared WzPageScopeandURL As ScopeAndUrlPage
    ''' <summary>
    ''' The three fields must be assigned before InitializeSections runs, because it reads all of
    ''' them.
    ''' </summary>
    Public Sub New(ByRef bSourceGrid As DataGridView, ByVal bMode As Boolean, ByVal bCheckBoxCheckedStatusValue As Boolean)
        bPageVisibility = bMode
        dataGridViewSourceGrid = bSourceGrid
        bCheckBoxCheckedStatus = bCheckBoxCheckedStatusValue
        InitializeSections()
        InitializeComponent()
    End Sub
    Public Sub InitializeSections()
        Dim bShowScopePage As Boolean
        Try
            ' The selection page is added only when the mode is False, and it receives the source
            ' grid.
            If (bPageVisibility = False) Then
                pageSelectOptions = New ReportSelectionPage2(dataGridViewSourceGrid, bPageVisibility)
                AddChildControl(pageSelectOptions)
            End If
            If bPageVisibility = True Then
                ' With mode True, the listed wizard types skip the scope page. For example,
                ' "Content Databases" gives False, while any other type gives True.
                Select Case (ReportManager.CurrentReport.wizardType)
                    Case "Web Application Summary", "Web Application Use Confirmation and Deletion", "Self Service Site Management", "Web Application General Settings", "Web Application E-Mail Settings", "Content Databases", "Data Retrieval Settings", "Web Part Pages Security", "Web Application User Permissions"
                        bShowScopePage = False
                    Case Else
                        bShowScopePage = True
                End Select
            Else
                bShowScopePage = True
            End If
            If bShowScopePage = True Then
                pageScopeAndUrl = New ScopeAndUrlPage()
                AddChildControl(pageScopeAndUrl)
                ' When the scope page is skipped, this shared field is not reset and keeps
                ' whatever it held before.
                WzPageScopeandURL = pageScopeAndUrl
            End If
            ' These four pages are added in every case, after the optional ones.
            pageCriteria = New CriteriaPage(bPageVisibility, bCheckBoxCheckedStatus)
            AddChildControl(pageCriteria)
            pageDeliveryOptions = New DeliveryOptionsPage(bPageVisibility)
            AddChildControl(pageDeliveryOptions)
            pageFileSettings = New FileSettingsPage()
            AddChildControl(pageFileSettings)
            pageReportSummary = New PRReportSummaryPage(False)
            AddChildControl(pageReportSummary)

        Catch exp As Exception
            ' Only the message is logged. Pages added before the failure stay in place, and later
            ' pages are never created.
            Pelvera.Office.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("PageContainer", "Initialize()", exp.Message)
        End Try
    End Sub
End Class
