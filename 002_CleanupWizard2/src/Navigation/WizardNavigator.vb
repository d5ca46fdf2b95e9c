' Supplies the wizard's three views and starts the cleanup work. Initialize registers the view
' names, and CreateFormView builds the matching view on demand, each with the same SharedState
' from the form. It keeps the CleanupProcess view so RunCleanup can later call BeginCleanup on it.
' The activator from the form goes only to that last view.
Imports CleanupWizard2
Imports [Shared]
Imports CleanupWizard
Imports Pelvera.Office.Application.UI
Imports Pelvera.Office.Application.Logging
Namespace Navigation
    Friend Class WizardNavigator
        Inherits NavigatorBase
#Region "Declarations"
        Private m_reportDocument As SharedState
        ''' <summary>
        ''' Set only when CreateFormView builds the CleanupProcess view; RunCleanup depends on it.
        ''' </summary>
        Private homePageReportView As CleanupProcessView
        Dim UninstallApp As IWizardActivator
#End Region
#Region " Constructor"
        ''' <summary>
        '''  Constructor
        ''' </summary>
        Sub New(ByVal containerPanel As Panel, ByVal reportDocument As SharedState, ByVal wizardClose As IWizardActivator)
            MyBase.New(containerPanel)
            Me.IsWelcomeViewAttached = True
            Me.m_reportDocument = reportDocument
            Me.UninstallApp = wizardClose
        End Sub
#End Region
#Region "Initialize"
        ''' <summary>
        ''' Initialize of Views
        ''' </summary>
    Protected Overrides Sub Initialize()
        'This method specifies the view to be displayed when the wizard starts.
        Me.RegisteredViews.AddLast("Welcome") ' Start by showing the Welcome View
        ' Each name here must match a Case in CreateFormView, because an unmatched name yields
        ' Nothing.
        Me.RegisteredViews.AddLast("CleanupOptions")
        Me.RegisteredViews.AddLast("CleanupProcess")
    End Sub
#End Region
#Region "CreateFormView"
        Protected Overrides Function CreateFormView(ByVal viewName As String) As Pelvera.Office.Application.UI.FormView
            Dim view As FormView = Nothing
            Select Case viewName
                Case "Welcome"
                    view = New WelcomeView(viewName, Me.m_reportDocument)
                Case "CleanupOptions"
                    view = New CleanupOptionsView(viewName, Me.m_reportDocument)
                Case "CleanupProcess"
                    ' Kept in a field as well as returned, because RunCleanup needs this same
                    ' instance.
                    homePageReportView = New CleanupProcessView(viewName, Me.m_reportDocument, Me.UninstallApp)
                    view = homePageReportView
            End Select
            Return view
        End Function
#End Region
#Region "DoCleanup"
        Public Sub RunCleanup()
            Try
                ' Exceptions from BeginCleanup are logged here and not rethrown, so the Catch in
                ' the form's FinishButton_Click does not see them.
                Me.homePageReportView.BeginCleanup()
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("DefaultNavigator", "DoCleanup", ex.Message)
            End Try
        End Sub
#End Region
    End Class
End Namespace
