' Runs a report wizard dialog that adds or edits a report. The constructor stores the grid and
' mode flags, and Load builds the PageContainer2 wizard inside MainPanel from those same values.
' The wizard's PageChanged and PageChanging events set which of Back, Next and Finish are enabled,
' and the button clicks call Navigate on the wizard. Finish sets an OK result according to mode
' and current page, then clears the pending report names.
Imports System
Imports System.Windows.Forms
Imports UiFramework

Public Class NewReportForm
    'variable declarations

    Private WithEvents wizard As PageContainer2

    Private m_Editing As Boolean
    Private m_ReportGrid As DataGridView
    Private m_IsCarDir As Boolean
    ''' <summary>
    ''' Set to True only during the nested back-and-forward step in NextButton_Click, so that step
    ''' runs just one level deep.
    ''' </summary>
    Private m_FirstTime As Boolean = False
    Private Title As String = "PRNewReport"

    Public Sub New(ByRef ReportGrid As DataGridView, ByVal Editing As Boolean, ByVal IsCarDir As Boolean)
        InitializeComponent()
        m_Editing = Editing

        m_ReportGrid = ReportGrid
        m_IsCarDir = IsCarDir

        If m_Editing Then
            Me.Text = "Reports Wizard - Edit Report"
            ' In edit mode Finish starts enabled, and SetNavigationState never changes it
            ' afterwards.
            FinishButton.Enabled = True
        Else
            Me.Text = "Reports Wizard - Add Report"
        End If
    End Sub

    Private Sub F_Closing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        ' Only a Cancel result asks for confirmation, and answering No keeps the form open.
        If Me.DialogResult = Windows.Forms.DialogResult.Cancel Then
            If MsgBox("Do you want to cancel from Reports wizard?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, DatabaseManager.ApplicationTitle) = MsgBoxResult.Yes Then
                e.Cancel = False
            Else
                e.Cancel = True
            End If
        End If
    End Sub

    Private Sub NewReportForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        wizard = New PageContainer2(m_ReportGrid, m_Editing, m_IsCarDir)
        wizard.Parent = MainPanel
        wizard.Initialize()
    End Sub

    Public Sub SetNavigationState(ByVal previousStep As Boolean, ByVal nextStep As Boolean, ByVal currentPage As WizardPageBase) Handles wizard.PageChanged

        ' Both flags are inverted, so a True flag disables its button. In add mode, nextStep True
        ' turns Next off and turns Finish on with focus.
        BackButton.Enabled = Not previousStep
        NextButton.Enabled = Not nextStep
        If m_Editing = False Then
            FinishButton.Enabled = nextStep
            If FinishButton.Enabled = True Then
                FinishButton.Focus()
            End If
        End If
    End Sub

    Public Sub SetDirectNavigationState(ByVal previousStep As Boolean, ByVal nextStep As Boolean, ByVal currentPage As WizardPageBase) Handles wizard.PageChanging
        ' Only nextStep is used here. For example, False enables Back and disables Next.
        BackButton.Enabled = Not nextStep
        NextButton.Enabled = nextStep
    End Sub

    Private Sub NextButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles NextButton.Click
        wizard.Navigate(NavigationDirection.Next)

        ' On reaching the criteria or summary page, the form steps back and then forward once
        ' more. The nested call sees m_FirstTime as True and skips this block.
        If Not m_FirstTime AndAlso ((wizard.CurrentPage.Name = "PRCriteriaPage") Or (wizard.CurrentPage.Name = "PRReportSummaryPage")) Then
            m_FirstTime = True
            BackButton_Click(Me, Nothing)
            NextButton_Click(Me, Nothing)
            m_FirstTime = False
        End If

        Me.Focus()
    End Sub

    Private Sub BackButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BackButton.Click
        wizard.Navigate(NavigationDirection.Previous)
        Me.Focus()
    End Sub

    Private Sub FinishButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FinishButton.Click
        If m_Editing Then

            ' Away from the summary page, OK is set only if the page is edited, Next is enabled
            ' and the user confirms. Otherwise DialogResult is left as it was.
            If wizard.CurrentPage.Name <> "PRReportSummaryPage" Then
                If wizard.CurrentPage.IsEdited And NextButton.Enabled = True Then
                    If MsgBox("Do you want to save the report data?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, DatabaseManager.ApplicationTitle) = MsgBoxResult.Yes Then
                        Me.DialogResult = Windows.Forms.DialogResult.OK
                    End If
                End If
            Else
                Me.DialogResult = Windows.Forms.DialogResult.OK
            End If
        Else
            Me.DialogResult = Windows.Forms.DialogResult.OK
        End If

        Try
            ' Pending names are cleared in every branch, and any exception is logged instead of
            ' raised.
            If DatabaseManager.PendingReportNames.Count > 0 Then
                DatabaseManager.PendingReportNames.Clear()
            End If
        Catch ex As Exception
            Pelvera.Office.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Title, "cmdFinish_Click()", ex.Message)
        End Try
    End Sub
End Class
