<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("Tests")>

' The wizard page and container bases the pages inherit: part 010's Wizard.WizardPage and
' Wizard.WizardPageContainer, with the member names the pages and their forms use.
Namespace Global.UiFramework

    ''' <summary>
    ''' Every page event uses this delegate and passes the page that raised it.
    ''' </summary>
    Public Delegate Sub PageEventHandler(ByVal sender As WizardPageBase)

    ''' <summary>
    ''' The values are taken from Wizard.NavigationDirection, so the CType in
    ''' ContainerControlBase.Navigate maps one to one. Backward and Forward are aliases with the
    ''' same values as Previous and Next.
    ''' </summary>
    Public Enum NavigationDirection
        Previous = Wizard.NavigationDirection.Previous
        [Next] = Wizard.NavigationDirection.Next
        Backward = Previous
        Forward = [Next]
    End Enum

    Public Class WizardPageBase
        Inherits Wizard.WizardPage

        ' The direction of the navigation in progress: the page shown is told whether it was reached going forward.
        Friend Shared MovingForward As Boolean = True
        ''' <summary>
        ''' Backing field for IsEdited; nothing else in the class reads or writes it.
        ''' </summary>
        Private _isEdited As Boolean

        ' Raised when the page is about to show.
        Public Event BeforeEnter As PageEventHandler
        Public Event BeforeDisplay As PageEventHandler
        Public Event PageEnter As PageEventHandler
        Public Event PageLoading As PageEventHandler
        Public Event PageInitialize As PageEventHandler
        Public Event Initialize As PageEventHandler
        Public Event WizardPageCancel As PageEventHandler
        ' Raised once the page shows.
        Public Event AfterEnter As PageEventHandler
        Public Event AfterDisplay As PageEventHandler
        Public Event OnShown As PageEventHandler
        Public Event PageActivated As PageEventHandler
        ' Raised when the page is left.
        Public Event BeforeExit As PageEventHandler
        Public Event BeforeLeave As PageEventHandler
        Public Event PageExit As PageEventHandler
        Public Shadows Event LostFocus As PageEventHandler
        ' Raised when the page is about to show, by the direction it was reached in.
        Public Event WizardMovedForward As PageEventHandler
        Public Event WizardMovedBackward As PageEventHandler
        ' Raised by UpdateNavigation.
        Public Event StatusChanged As PageEventHandler

        ''' <summary>
        ''' Showing, Shown and Hiding are wired here, so every derived page runs the hook and event
        ''' sequences below without subscribing itself.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            AddHandler Showing, AddressOf PageShowing
            AddHandler Shown, AddressOf PageShown
            AddHandler Hiding, AddressOf PageHiding
        End Sub

        Private Sub PageShowing(ByVal page As Wizard.WizardPage)
            ' The overridable hooks run before any event is raised, so handlers see the state the
            ' overrides have set up. The direction event comes last and reads the shared
            ' MovingForward, which keeps its last value, True at first, when navigation does not
            ' go through ContainerControlBase.Navigate.
            Initialize2() : InitializePageState() : InitializeSession() : OnPageLoad() : OnPageShown()
            RaiseEvent PageInitialize(Me) : RaiseEvent Initialize(Me) : RaiseEvent PageLoading(Me)
            RaiseEvent WizardPageCancel(Me) : RaiseEvent BeforeDisplay(Me)
            RaiseEvent BeforeEnter(Me) : RaiseEvent PageEnter(Me)
            If MovingForward Then RaiseEvent WizardMovedForward(Me) Else RaiseEvent WizardMovedBackward(Me)
        End Sub

        Private Sub PageShown(ByVal page As Wizard.WizardPage)
            RaiseEvent AfterEnter(Me) : RaiseEvent AfterDisplay(Me)
            RaiseEvent OnShown(Me) : RaiseEvent PageActivated(Me)
        End Sub

        Private Sub PageHiding(ByVal page As Wizard.WizardPage)
            ' The leave events run before SaveSettings, so their handlers still see the page data
            ' as it was before the save hooks run.
            RaiseEvent BeforeExit(Me) : RaiseEvent BeforeLeave(Me) : RaiseEvent PageExit(Me)
            RaiseEvent LostFocus(Me)
            SaveSettings()
        End Sub

        Private Sub SaveSettings()
            ' The save hooks run in this fixed order: state, data and page state first, then the
            ' leave and deactivate hooks.
            SaveState() : SavePageData() : SavePageState() : OnLeavePage() : Deactivate() : OnPageDeactivated()
        End Sub

        ' One validation hook under each name a page overrides; Next asks them all.
        Public Overrides Function CanProceed() As Boolean
            ' AndAlso stops at the first False, so later hooks are not called at all. Since every
            ' default returns True, a page that overrides none of them may always proceed.
            Return ValidatePage() AndAlso IsSelectionValid() AndAlso ValidatePageData() AndAlso ContainsValidData() _
                AndAlso ValidateInput2() AndAlso HasValidData() AndAlso ValidateSettings() AndAlso DoesPageContainValidData2() _
                AndAlso DoesPageContainValidData3() AndAlso DoesPageContainValidData4() AndAlso DoesPageContainValidData5()
        End Function

        Public Overridable Function ValidatePage() As Boolean
            Return True
        End Function
        Public Overridable Function IsSelectionValid() As Boolean
            Return True
        End Function
        Public Overridable Function ValidatePageData() As Boolean
            Return True
        End Function
        Public Overridable Function ContainsValidData() As Boolean
            Return True
        End Function
        Public Overridable Function ValidateInput2() As Boolean
            Return True
        End Function
        Public Overridable Function HasValidData() As Boolean
            Return True
        End Function
        Public Overridable Function ValidateSettings() As Boolean
            Return True
        End Function
        Public Overridable Function DoesPageContainValidData2() As Boolean
            Return True
        End Function
        Public Overridable Function DoesPageContainValidData3() As Boolean
            Return True
        End Function
        Public Overridable Function DoesPageContainValidData4() As Boolean
            Return True
        End Function
        Public Overridable Function DoesPageContainValidData5() As Boolean
            Return True
        End Function

        ' Hooks run when the page shows.
        Public Overridable Sub Initialize2()
        End Sub
        Public Overridable Sub InitializePageState()
        End Sub
        Public Overridable Sub InitializeSession()
        End Sub
        Public Overridable Sub OnPageLoad()
        End Sub
        Public Overridable Sub OnPageShown()
        End Sub

        ' Hooks run when the page is refreshed.
        Public Overrides Sub RefreshContent()
            ' The base refresh runs first, then the two page hooks in order.
            MyBase.RefreshContent()
            OnPageRefresh() : OnRefreshState()
        End Sub
        Public Overridable Sub OnPageRefresh()
        End Sub
        Public Overridable Sub OnRefreshState()
        End Sub

        ' Hooks run when the page is left.
        Public Overridable Sub SaveState()
        End Sub
        Public Overridable Sub SavePageData()
        End Sub
        Public Overridable Sub SavePageState()
        End Sub
        Public Overridable Sub OnLeavePage()
        End Sub
        Public Overridable Sub Deactivate()
        End Sub
        Public Overridable Sub OnPageDeactivated()
        End Sub

        ' The quick-reports form validates and saves the active page on Finish.
        Public Function QuickReportsDataTreeView() As Boolean
            ' Same result as CanProceed, including its short-circuit order.
            Return CanProceed()
        End Function
        Public Sub ReadUISettings()
            ' Runs the save hooks without raising BeforeExit, BeforeLeave, PageExit or LostFocus.
            SaveSettings()
        End Sub

        ''' <summary>
        ''' AddHandler adds to the event's handler list, so registering the same handler twice makes
        ''' it run twice each time the page shows.
        ''' </summary>
        Public Sub SetPageShowHandler(ByVal handler As PageEventHandler)
            AddHandler BeforeEnter, handler
        End Sub
        Public Sub SetPageLeaveHandler(ByVal handler As PageEventHandler)
            AddHandler BeforeExit, handler
        End Sub

        Public Sub SkipPage(ByVal skip As Boolean)
            IsSkipped = skip
        End Sub

        Public Sub UpdateNavigation()
            ' Only raises StatusChanged; any change to button state is left to its handlers.
            RaiseEvent StatusChanged(Me)
        End Sub

        Public Property IsEdited() As Boolean
            Get
                Return _isEdited
            End Get
            Set(ByVal value As Boolean)
                _isEdited = value
            End Set
        End Property

        ''' <summary>
        ''' Title, PageTitle, PageHeaderTitle and SetTitle all read or write StepTitle, so setting
        ''' any one of them changes them all.
        ''' </summary>
        Public Property Title() As String
            Get
                Return StepTitle
            End Get
            Set(ByVal value As String)
                StepTitle = value
            End Set
        End Property
        ''' <summary>
        ''' Description, PageDescription, HelpText, SetDescription and __n7fc9f99984959c3a45b80cfe
        ''' all share StepDescription, so setting HelpText also replaces Description.
        ''' </summary>
        Public Property Description() As String
            Get
                Return StepDescription
            End Get
            Set(ByVal value As String)
                StepDescription = value
            End Set
        End Property
        Public Property PageTitle() As String
            Get
                Return StepTitle
            End Get
            Set(ByVal value As String)
                StepTitle = value
            End Set
        End Property
        Public Property PageDescription() As String
            Get
                Return StepDescription
            End Get
            Set(ByVal value As String)
                StepDescription = value
            End Set
        End Property
        Public Property PageHeaderTitle() As String
            Get
                Return StepTitle
            End Get
            Set(ByVal value As String)
                StepTitle = value
            End Set
        End Property
        Public Property HelpText() As String
            Get
                Return StepDescription
            End Get
            Set(ByVal value As String)
                StepDescription = value
            End Set
        End Property
        Public Sub SetTitle(ByVal value As String)
            StepTitle = value
        End Sub
        Public Sub SetDescription(ByVal value As String)
            StepDescription = value
        End Sub
        Public Sub __n7fc9f99984959c3a45b80cfe(ByVal value As String)
            StepDescription = value
        End Sub
    End Class

    Public Class ContainerControlBase
        Inherits Wizard.WizardPageContainer

        Public Event OnActiveWizardPageEnterValidateEvent(ByVal IsFirstPage As Boolean, ByVal IsFinalPage As Boolean, ByVal wizardpage As WizardPageBase)
        Public Event OnWizardFinishPageEnterValidateEvent(ByVal IsFirstPage As Boolean, ByVal IsFinalPage As Boolean, ByVal wizardpage As WizardPageBase)
        Public Event OnActiveWizardPageChangedEvent(ByVal oldPage As WizardPageBase, ByVal newPage As WizardPageBase)
        Public Shadows Event PageChanged(ByVal previousStep As Boolean, ByVal nextStep As Boolean, ByVal currentPage As WizardPageBase)
        Public Event PageChanging(ByVal previousStep As Boolean, ByVal nextStep As Boolean, ByVal currentPage As WizardPageBase)

        ''' <summary>
        ''' Turns the base container's events into the events the forms subscribe to, with the page
        ''' typed as WizardPageBase.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            AddHandler NavigationStateChanged, AddressOf StateChanged
            AddHandler NavigationStateUpdated, AddressOf StateUpdated
            AddHandler MyBase.PageChanged, AddressOf PageMoved
        End Sub

        Private Sub StateChanged(ByVal isFirst As Boolean, ByVal isLast As Boolean, ByVal page As Wizard.WizardPage)
            ' Each NavigationStateChanged raises two events with the same arguments. The page is
            ' passed where a WizardPageBase is expected, so pages added to this container must
            ' derive from it.
            RaiseEvent OnActiveWizardPageEnterValidateEvent(isFirst, isLast, page)
            RaiseEvent PageChanged(isFirst, isLast, page)
        End Sub

        Private Sub StateUpdated(ByVal isFirst As Boolean, ByVal isLast As Boolean, ByVal page As Wizard.WizardPage)
            ' NavigationStateUpdated is forwarded the same way to the finish-validate and
            ' PageChanging events.
            RaiseEvent OnWizardFinishPageEnterValidateEvent(isFirst, isLast, page)
            RaiseEvent PageChanging(isFirst, isLast, page)
        End Sub

        Private Sub PageMoved(ByVal oldPage As Wizard.WizardPage, ByVal newPage As Wizard.WizardPage)
            ' A move with no new page raises nothing.
            If newPage IsNot Nothing Then RaiseEvent OnActiveWizardPageChangedEvent(oldPage, newPage)
        End Sub

        ' Shows the first page.
        Public Overridable Sub Initialize()
            ' Overridable, so a derived container can replace or extend Start.
            Start()
        End Sub
        Public Sub LoadPage()
            Initialize()
            ' After Start, subscribers are told of the first page with oldPage set to Nothing.
            If CurrentPage IsNot Nothing Then RaiseEvent OnActiveWizardPageChangedEvent(Nothing, CurrentPage)
        End Sub

        ''' <summary>
        ''' AddControl, AddChildControl and AddDockedPage each only call AddPage.
        ''' </summary>
        Public Sub AddControl(ByVal page As WizardPageBase)
            AddPage(page)
        End Sub
        Public Sub AddChildControl(ByVal page As WizardPageBase)
            AddPage(page)
        End Sub
        Public Sub AddDockedPage(ByVal page As WizardPageBase)
            AddPage(page)
        End Sub

        Public Shadows ReadOnly Property CurrentPage() As WizardPageBase
            Get
                ' The base page is returned as WizardPageBase, so callers get the derived members
                ' without a cast.
                Return MyBase.CurrentPage
            End Get
        End Property
        Public Function ActivePage() As WizardPageBase
            Return CurrentPage
        End Function

        Public Shadows Sub Navigate(ByVal direction As NavigationDirection)
            ' MovingForward is set before the base navigation, so the next page's showing handler
            ' sees the direction. Navigate(Forward) compares equal to Next and gives True, while
            ' Previous or Backward gives False.
            WizardPageBase.MovingForward = (direction = NavigationDirection.Next)
            MyBase.Navigate(CType(direction, Wizard.NavigationDirection))
        End Sub
        Public Sub MoveFocus(ByVal direction As NavigationDirection)
            ' Same as Navigate, including the update of MovingForward.
            Navigate(direction)
        End Sub

        Public Sub RefreshStatus()
            ' Asks the base to recompute its navigation state, which may raise
            ' NavigationStateUpdated or NavigationStateChanged.
            UpdateNavigationState()
        End Sub
    End Class
End Namespace
