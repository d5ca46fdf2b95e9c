Imports Pelvera.Office.Application

Namespace CleanupWizard2
''' <summary>
''' This view welcomes the user to the cleanup wizard.
''' </summary>
Friend Class WelcomeView
    Inherits Pelvera.Office.Application.UI.FormView
    Implements Pelvera.Office.Application.UI.IWizardViewTransition

    Private m_Frame As [Shared].SharedState

    ''' <summary>
    ''' Used to intialize the view.
    ''' </summary>
    ''' <param name="viewName">The name of the view.</param>
    ''' <param name="frame">The shared state of the wizard.</param>
    Friend Sub New(ByVal viewName As String, ByVal frame As [Shared].SharedState)
        MyBase.New(viewName)

        m_Frame = frame
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' Gets whether the view can be cancelled.
    ''' </summary>
    Public ReadOnly Property SupportsCancel() As Boolean Implements Pelvera.Office.Application.UI.IWizardViewTransition.SupportsCancel
        Get
            ' Cancel is offered unconditionally on this page.
            Return True
        End Get
    End Property


    ''' <summary>
    ''' Gets whether the wizard can finish, that is when no next view follows.
    ''' </summary>
    Public ReadOnly Property SupportsFinish() As Boolean Implements Pelvera.Office.Application.UI.IWizardViewTransition.SupportsFinish
        Get
            ' VB's = treats Nothing as equal to String.Empty, so a Nothing next view name also
            ' allows finishing. This is always the opposite of SupportsNext, so exactly one of
            ' Finish and Next is offered.
            Return Me.Navigator.NextViewName = String.Empty
        End Get
    End Property


    ''' <summary>
    ''' Gets whether a previous view exists.
    ''' </summary>
    Public ReadOnly Property SupportsBack() As Boolean Implements Pelvera.Office.Application.UI.IWizardViewTransition.SupportsBack
        Get
            ' A Nothing previous view name also counts as empty here, so Back stays disabled.
            Return Me.Navigator.PreviousViewName <> String.Empty
        End Get
    End Property

    ''' <summary>
    ''' Gets whether a next view exists.
    ''' </summary>
    Public ReadOnly Property SupportsNext() As Boolean Implements Pelvera.Office.Application.UI.IWizardViewTransition.SupportsNext
        Get
            Return Me.Navigator.NextViewName <> String.Empty
        End Get
    End Property

    ''' <summary>
    ''' Gets whether the view is validated when going back.
    ''' </summary>
    Public ReadOnly Property ValidateOnBack() As Boolean Implements Pelvera.Office.Application.UI.IWizardViewTransition.ValidateOnBack
        Get
            ' Going back from this page never triggers validation.
            Return False
        End Get
    End Property

End Class
End Namespace
