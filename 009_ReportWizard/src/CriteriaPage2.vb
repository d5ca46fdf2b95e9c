''' <summary>
''' Wizard page that shows the report's current condition string and lets the user change it through
''' a criteria dialog. The constructor attaches the base page's display and exit events. Before each
''' display, the page copies the display name and condition from ReportWindow.DefaultOptions and
''' keeps a trimmed copy. Opening the dialog refreshes the text box from DefaultOptions.ConditionStr
''' once it closes. ContainsValidData then compares the box with the saved copy to set
''' DatabaseManager's loaded flags.
''' </summary>
Public Class CriteriaPage2

    Dim _blnFirstTime As Boolean
    Private _strCriteria As String

#Region "Constructor"

    Public Sub New(ByVal blnEditMode As Boolean)
        AddHandler MyBase.AfterDisplay, AddressOf Page_AfterDisplay
        AddHandler MyBase.BeforeExit, AddressOf CriteriaPage_BeforeExit
        AddHandler MyBase.BeforeDisplay, AddressOf Page_BeforeDisplay
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        _blnFirstTime = blnEditMode
    End Sub

#End Region

#Region "Public Sub-New"
    Public Overrides Function ContainsValidData() As Boolean
        Try
            ' The publish flag is cleared on every call and set again only if the trimmed criteria
            ' differ from the copy saved before display. For example, saved "A=1" and box " A=2 "
            ' set IsPublishLoaded to True, and also IsExportLoaded if it was False. An unchanged
            ' box leaves IsPublishLoaded False and IsExportLoaded untouched.
            DatabaseManager.IsPublishLoaded = False
            If (DatabaseManager.IsExportLoaded = False) Then
                If _strCriteria <> Trim(CriteriaTextBox.Text) Then
                    DatabaseManager.IsPublishLoaded = True
                    DatabaseManager.IsExportLoaded = True
                End If
            End If
            If _strCriteria <> Trim(CriteriaTextBox.Text) Then
                DatabaseManager.IsPublishLoaded = True
            End If
            ContainsValidData = True
        Catch ex As Exception
            ' On an exception the error is only logged, and ContainsValidData returns the default
            ' False.
            Pelvera.Office.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("CRCriteriaPage", "DoesPageContainValidData()", ex.Message)
        End Try
    End Function
#End Region

#Region "Private Sub-New"

    Private Sub Page_AfterDisplay(ByVal sender As UiFramework.WizardPageBase)
        ' Puts the focus on the edit button once the page is on screen.
        EditButton.Focus()
    End Sub

    Private Sub Page_BeforeDisplay(ByVal sender As UiFramework.WizardPageBase)
        SiteSummaryLabel.Text = ReportWindow.DefaultOptions.ReportDisplayName
        CriteriaTextBox.Text = ReportWindow.DefaultOptions.ConditionStr
        'Store the original criteria
        _strCriteria = Trim(ReportWindow.DefaultOptions.ConditionStr)
    End Sub

    Private Sub CriteriaPage_BeforeExit(ByVal sender As UiFramework.WizardPageBase)
        Try
            'Do nothing
        Catch ex As Exception
            Pelvera.Office.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("CRCriteriaPage", "CriteriaPage_BeforeExit()", ex.Message)
        End Try
    End Sub

    Private Sub ShowCriteriaDialog()
        Using objCriteriaDialog As New CriteriaForm(ReportWindow.DefaultOptions.ReportName, ReportWindow.DefaultOptions.ReportDisplayName, ReportWindow.DefaultOptions.ConditionStr)
            Try
                objCriteriaDialog.ShowDialog()
                'Fetch the conditions
                CriteriaTextBox.Text = ReportWindow.DefaultOptions.ConditionStr
            Catch ex As Exception
                Pelvera.Office.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("CRCriteriaPage", "ShowCriteriaDialog()", ex.Message)
            End Try
        End Using
    End Sub
#End Region

#Region "Private Events"
    Private Sub EditButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditButton.Click
        ShowCriteriaDialog()
    End Sub

    Private Sub TasksGrid_CellDoubleClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs)
        ' A RowIndex of -1 is the header row, so only cells in data rows open the dialog.
        If e.RowIndex >= 0 Then
            ShowCriteriaDialog()
        End If
    End Sub
#End Region

End Class
