' The application's global state and helpers (AppGlobals), written from the calls of part 001;
' members hand on to the application layer of 007/009 where that holds the same job.
Namespace Global.AppGlobals

    ''' <summary>
    ''' 001's name for the ReportDialogs context: the parameterless constructor runs the base's
    ''' parameterless constructor, and the other builds on a RecordState from 009.
    ''' </summary>
    Public Class ReportContext
        Inherits Global.ReportDialogs.ReportContext
        Public Sub New()
        End Sub
        Public Sub New(ByVal state As ReportWizard.RecordState)
            ' The record state goes to the ReportDialogs base constructor as it is.
            MyBase.New(state)
        End Sub
    End Class

    ''' <summary>The Quick Reports wizard (009 WizardForm); its result is the chosen report.</summary>
    Public Class QuickReportsWizard
        Inherits ReportWizard.WizardForm
        ''' <summary>
        ''' Builds a new ReportContext from the wizard's inherited Context on each call, so two
        ''' calls return two distinct objects.
        ''' </summary>
        Public Function GetSelectedReport() As ReportContext
            Return New ReportContext(Context)
        End Function
    End Class

    ''' <summary>The custom-report wizard's page host (009 PageContainer).</summary>
    Public Class WizardPageHost
        Inherits ReportWizard.PageContainer
        Implements WizardFramework.IWizardPage
        ''' <summary>
        ''' Raised only from OnPageShown, with the host's first-page flag in canGoBack, its
        ''' last-page flag in canGoNext and Nothing as the PageState.
        ''' </summary>
        Public Event PageActivated(ByVal canGoBack As Boolean, ByVal canGoNext As Boolean, ByVal ec As WizardFramework.PageState)
        Public Event PageMoved(ByVal canGoBack As Boolean, ByVal canGoNext As Boolean, ByVal ec As WizardFramework.PageState)
        Public Sub New(ByVal isEditMode As Boolean)
            ' isEditMode goes to 009's PageContainer as it is.
            MyBase.New(isEditMode)
            ' Subscribed in the constructor, before SetActivated can run, so any
            ' NavigationStateChanged the base raises after construction reaches OnPageShown.
            AddHandler NavigationStateChanged, AddressOf OnPageShown
        End Sub
        ' The form's buttons follow which end of the page list the shown page is at.
        Private Sub OnPageShown(ByVal isFirstPage As Boolean, ByVal isLastPage As Boolean, ByVal page As Wizard.WizardPage)
            ' The page argument is not passed on. Listeners get only the two position flags, in
            ' that order.
            RaiseEvent PageActivated(isFirstPage, isLastPage, Nothing)
        End Sub
        ''' <summary>
        ''' Shadows the base's ActivePage so that IWizardPage hands out a WizardPageView. A new view
        ''' wraps CurrentPage on every read and copies its Name, so two reads never return the same
        ''' object.
        ''' </summary>
        Public Shadows ReadOnly Property ActivePage() As Object Implements WizardFramework.IWizardPage.ActivePage
            Get
                Return New WizardPageView(CurrentPage)
            End Get
        End Property
        ''' <summary>Shows the first page.</summary>
        Public Sub SetActivated() Implements WizardFramework.IWizardPage.SetActivated
            ' Shown and docked before the first navigation, so the first page is laid out in a
            ' visible host that fills its parent.
            Visible = True
            Dock = DockStyle.Fill
            ' Calls MyBase.Navigate with the base's own direction type, so this class's Navigate
            ' overload is not involved.
            MyBase.Navigate(UiFramework.NavigationDirection.Next)
        End Sub
        Public Overloads Sub Navigate(ByVal direction As WizardFramework.PageDirection) Implements WizardFramework.IWizardPage.Navigate
            ' Back maps to Previous. Any other PageDirection value, of which only Next is
            ' declared, maps to Next.
            MyBase.Navigate(If(direction = WizardFramework.PageDirection.Back, UiFramework.NavigationDirection.Previous, UiFramework.NavigationDirection.Next))
        End Sub
    End Class

    ''' <summary>
    ''' A record cursor as the history view reads it: the current record's start and end time,
    ''' whether moving up or down is disabled, and the two moves.
    ''' </summary>
    Public Interface IExportJob
        ReadOnly Property StartTime() As Object
        ReadOnly Property EndTime() As Object
        ReadOnly Property IsUpDisabled() As Boolean
        ReadOnly Property IsDownDisabled() As Boolean
        Sub GetNextRecord()
        Sub GetPreviousRecord()
    End Interface

    ''' <summary>
    ''' Holds one history row's times and the up/down states as plain fields. ActivityList and
    ''' SourceGrid are Shared, so every entry sees the same two grids.
    ''' </summary>
    Public Class ActivityEntry
        Public Shared ActivityList As DataGridView
        Public Shared SourceGrid As DataGridView
        Public StartTime As Object
        Public EndTime As Object
        Public IsUpDisabled As Boolean
        Public IsDownDisabled As Boolean
        Public ShowAll As Boolean
        ''' <summary>
        ''' ShowAll is only stored here; nothing in this class reads it.
        ''' </summary>
        Public Sub New(ByVal showAll As Boolean)
            Me.ShowAll = showAll
        End Sub
        ''' <summary>The task manager's history row gives its start time (column 0) and end time (column 1) under these names.</summary>
        Public Sub SetTaskName(ByVal value As String)
            StartTime = value
        End Sub
        Public Sub SetLogID(ByVal value As String)
            EndTime = value
        End Sub
        ''' <summary>
        ''' SetStartTime and SetEndTime write the same fields as SetTaskName and SetLogID, so the
        ''' last of those calls decides each value.
        ''' </summary>
        Public Sub SetStartTime(ByVal value As Object)
            StartTime = value
        End Sub
        Public Sub SetEndTime(ByVal value As Object)
            EndTime = value
        End Sub
        Public Sub ShowNextButton(ByVal value As Boolean)
            ' Inverted: showing the Next button clears IsDownDisabled. ShowNextButton(False) sets
            ' it to True.
            IsDownDisabled = Not value
        End Sub
        Public Sub ShowPreviousButton(ByVal value As Boolean)
            IsUpDisabled = Not value
        End Sub
        Public Sub bIsFirstRowSelected(ByVal value As Boolean)
            ' Not inverted: a selected first row disables Up and a selected last row disables
            ' Down. For a one-row list with both calls True, both flags are True. Mixed with the
            ' Show calls, the last call wins.
            IsUpDisabled = value
        End Sub
        Public Sub bIsLastRowSelected(ByVal value As Boolean)
            IsDownDisabled = value
        End Sub
    End Class

    ''' <summary>The task editor's schedule options: its names give and take the members of 009's ScheduleSettings that the Advanced dialog writes and reads.</summary>
    Public Class RepeatSettings
        Inherits ReportWizard.ScheduleSettings
        ''' <summary>
        ''' Not mapped onto ScheduleSettings. InsertProfileRecord turns this value into text with
        ''' CStr.
        ''' </summary>
        Public ConnectionType As Object
        Public Property RunAs() As String
            Get
                ' RunAs and the base's UserName are one storage, so the Advanced dialog and the
                ' editor see the same account.
                Return UserName
            End Get
            Set(ByVal value As String)
                UserName = value
            End Set
        End Property
        ''' <summary>The editor's frequency index (3 is "Once", for which the dialog leaves the dates alone).</summary>
        Public Property ScheduleType() As Integer
            Get
                ' The frequency index is kept in the base's StartTicks, so choosing "Once" leaves
                ' StartTicks at 3.
                Return StartTicks
            End Get
            Set(ByVal value As Integer)
                StartTicks = value
            End Set
        End Property
        ''' <summary>The start date, kept as month/day/year text; none chosen is today.</summary>
        Public Property StartDate() As Date
            Get
                ' In VB a Nothing string also equals "", so an unset Arguments reads as Today too.
                If Arguments = "" Then Return Today
                ' The invariant culture reads the text month-first, as the setter wrote it,
                ' whatever the machine's culture. A day-first culture would swap day and month.
                Return Date.Parse(Arguments, System.Globalization.CultureInfo.InvariantCulture)
            End Get
            Set(ByVal value As Date)
                ' Written without leading zeros and without the time of day, so the getter returns
                ' midnight of the same day.
                Arguments = CStr(value.Month) & "/" & CStr(value.Day) & "/" & CStr(value.Year)
            End Set
        End Property
        Public Property EndDate() As String
            Get
                ' The end date stays text in Description and is never parsed here.
                Return Description
            End Get
            Set(ByVal value As String)
                Description = value
            End Set
        End Property
        Public Property HasEndDate() As Boolean
            Get
                ' HasEndDate is the base's IsPrompted flag.
                Return IsPrompted
            End Get
            Set(ByVal value As Boolean)
                IsPrompted = value
            End Set
        End Property
        Public Property IsRepeat() As Boolean
            Get
                ' IsRepeat is stored in the base's IsHidden flag.
                Return IsHidden
            End Get
            Set(ByVal value As Boolean)
                IsHidden = value
            End Set
        End Property
        Public Property RepeatTask() As Boolean
            Get
                ' Goes through IsRepeat, so RepeatTask, IsRepeat and IsHidden all read and write
                ' one flag.
                Return IsRepeat
            End Get
            Set(ByVal value As Boolean)
                IsRepeat = value
            End Set
        End Property
        ''' <summary>The repeat interval in minutes.</summary>
        Public Property RepeatInterval() As Object
            Get
                ' Kept as Object in the base's Tag, so no type or range is checked here and
                ' readers must convert it.
                Return Tag
            End Get
            Set(ByVal value As Object)
                Tag = value
            End Set
        End Property
        ''' <summary>The repeat duration in minutes.</summary>
        Public Property RepeatDuration() As Object
            Get
                ' Kept as Object in the base's Owner, unchecked like RepeatInterval.
                Return Owner
            End Get
            Set(ByVal value As Object)
                Owner = value
            End Set
        End Property
        ''' <summary>1 stops the task at the end of the duration.</summary>
        Public Property RepeatMode() As Integer
            Get
                ' RepeatMode is the base's RetryCount field.
                Return RetryCount
            End Get
            Set(ByVal value As Integer)
                RetryCount = value
            End Set
        End Property
    End Class

    Public Class MonthSelectionForm
        Inherits ReportWizard.MonthSelectionForm
        Public Sub New(ByVal isModify As Boolean, ByVal months As String)
            ' Both arguments go to 009's form unchanged.
            MyBase.New(isModify, months)
        End Sub
    End Class

    Public Class AdvancedOptionsForm
        Inherits ReportWizard.AdvancedScheduleForm
        Public Sub New(ByVal settings As RepeatSettings)
            ' Because RepeatSettings inherits ScheduleSettings, the dialog's writes land in the
            ' fields that the properties above expose to the task editor.
            MyBase.New(settings)
        End Sub
    End Class
End Namespace

Namespace Global.WizardFramework
    ''' <summary>
    ''' Only two values are declared. WizardPageHost.Navigate turns them into UiFramework
    ''' directions.
    ''' </summary>
    Public Enum PageDirection
        Back
        [Next]
    End Enum
    ''' <summary>
    ''' PageState has no members; the page host passes Nothing where one is expected.
    ''' </summary>
    Public Class PageState
    End Class
    ''' <summary>
    ''' What the wizard form calls on its page host: read the shown page, show the first page, and
    ''' move back or forward.
    ''' </summary>
    Public Interface IWizardPage
        ReadOnly Property ActivePage() As Object
        Sub SetActivated()
        Sub Navigate(ByVal direction As PageDirection)
    End Interface
End Namespace

Namespace Global.AppGlobals
    ''' <summary>The running session of the main program.</summary>
    Partial Public Class AppInfo

        ''' <summary>Prepares the application layer: product details, data folder, its settings folder and the error log.</summary>
        Public Shared Sub InitializeSession()
            ' Product info is initialized only while ProductCode is null or empty, so later calls
            ' leave the filled info as it is.
            If String.IsNullOrEmpty(AdminReport.AppCommon.ProductInfo.ProductCode) Then AdminReport.AppCommon.InitializeAppInfo()
            ' CreateDirectory leaves an existing folder in place, so the call can repeat on every
            ' start.
            System.IO.Directory.CreateDirectory(System.IO.Path.Combine(AppPaths.AppPaths.AppDataPath, "ARKSPSettings"))
            AdminReport.AppCommon.InitializeErrorLog(Nothing)
        End Sub
        ''' <summary>Keeps the task properties file and its owner (009 DatabaseManager).</summary>
        Public Shared Sub UpdateSessionState(ByVal isRefresh As Boolean, ByVal recordIndex As Integer, ByVal isCopy As Boolean, ByVal isCopiedProperties As Boolean)
            ' The four arguments pass unchanged through SplashScreen to
            ' DatabaseManager.SetTaskPropertiesIntoDB2, and the Boolean it returns is dropped.
            SplashScreen(isRefresh, recordIndex, isCopy, isCopiedProperties)
        End Sub
        Public Shared Sub CheckLicenseFile(ByVal refresh As Boolean)
            ' With False nothing happens; only True refreshes the identity that ApplicationTitle
            ' reads.
            If refresh Then AppPaths.AppPaths.RefreshAppIdentity()
        End Sub
        Public Shared ReadOnly Property ApplicationTitle() As String
            Get
                ' Every read calls GetAppIdentity again. The title properties below all return
                ' this same ShortName.
                Return AppPaths.AppPaths.GetAppIdentity().ShortName
            End Get
        End Property
        Public Shared ReadOnly Property ApplicationName() As String
            Get
                Return ApplicationTitle
            End Get
        End Property
        ''' <summary>1 when the task status shows at start-up (009 DatabaseManager).</summary>
        Public Shared Function GetToShowReportAtLaunchCurrentUserSetting() As Integer
            ' Returns DatabaseManager's flag as it is, as an Integer.
            Return ReportWizard.DatabaseManager.GetRecentTaskSummaryFlag2()
        End Function
        Public Shared Sub SetShowTaskHistoryAtLaunch(ByVal show As Boolean)
            ReportWizard.DatabaseManager.SetRecentTaskSummaryFlag2(show)
        End Sub
        ''' <summary>Makes every file below the folder writable, so that the folder can be deleted.</summary>
        Public Shared Sub ResetFolderAttributes(ByVal folder As String)
            ' AllDirectories reaches files in every subfolder. The folders' own attributes are not
            ' changed, and a missing folder makes GetFiles throw.
            For Each file As String In System.IO.Directory.GetFiles(folder, "*", System.IO.SearchOption.AllDirectories)
                ' Normal clears read-only, hidden and the other attributes together.
                System.IO.File.SetAttributes(file, System.IO.FileAttributes.Normal)
            Next
        End Sub
#Region "The task manager's and task editor's shared state, titles and task helpers"
        Public Shared Function AddExportPropValue(Optional ByVal a0 As Object = Nothing, Optional ByVal a1 As Object = Nothing, Optional ByVal a2 As Object = Nothing, Optional ByVal a3 As Object = Nothing) As Object
            Return Nothing
        End Function
        Public Shared ReadOnly Property AppName() As String
            Get
                Return ApplicationTitle
            End Get
        End Property
        ''' <summary>Leaves the selected task's reports in the task editor's shared grid.</summary>
        Public Shared Function ClearFilterCollection(ByVal grid As DataGridView) As Boolean
            ' Reloads the grid through LoadExistingReportSettings, which also copies its rows into
            ' AppState.CriteriaGrid and returns the load's result.
            Return LoadExistingReportSettings(grid)
        End Function
        ''' <summary>The task editor's report rows.</summary>
        Public Shared ReadOnly Property CriteriaData() As DataGridViewRowCollection
            Get
                ' The live row collection of the shared grid, so adding or removing rows here
                ' changes CriteriaGrid itself.
                Return AppState.CriteriaGrid.Rows
            End Get
        End Property
        Public Shared FlagEditExport As Object
        Public Shared Function InitializeTaskGrid(ByVal grid As DataGridView) As Boolean
            ' The same load as ClearFilterCollection, under the name the task grid's set-up uses.
            Return LoadExistingReportSettings(grid)
        End Function
        Public Shared IsTreeViewClicked As Object
        Public Shared ReadOnly Property MessageBoxTitle() As String
            Get
                Return ApplicationTitle
            End Get
        End Property
        Public Shared ReadOnly Property MessageCaption() As String
            Get
                Return ApplicationTitle
            End Get
        End Property
        Public Shared ReadOnly Property MsgTitle() As String
            Get
                Return ApplicationTitle
            End Get
        End Property
        Public Shared ReadOnly Property Msg_Com() As String
            Get
                Return ApplicationTitle
            End Get
        End Property
        Public Shared Sub OpenLicense()
            ' Only refreshes the application identity, through CheckLicenseFile(True).
            CheckLicenseFile(True)
        End Sub
        Public Shared ParentApplicationView As Object
        Public Shared ReadOnly Property ProductTitle() As String
            Get
                Return ApplicationTitle
            End Get
        End Property
        Public Shared ReadOnly Property ProjectName() As String
            Get
                Return ApplicationTitle
            End Get
        End Property
        Public Shared ReportToGridStr As Object
        Public Shared ReportToGridValStr As Object
        Public Shared ReadOnly Property SelectedTaskName() As Object
            Get
                ' Reads AppInfo.TaskName, the selected task, and not the separate
                ' AppState.TaskName field.
                Return TaskName
            End Get
        End Property
        Public Shared Function SplashScreen(ByVal isRefresh As Boolean, ByVal recordIndex As Integer, ByVal isCopy As Boolean, ByVal isCopiedProperties As Boolean) As Boolean
            ' Returns DatabaseManager's result, which UpdateSessionState discards.
            Return ReportWizard.DatabaseManager.SetTaskPropertiesIntoDB2(isRefresh, recordIndex, isCopy, isCopiedProperties)
        End Function
        Public Shared ReadOnly Property Title() As String
            Get
                Return ApplicationTitle
            End Get
        End Property
        Public Shared ReadOnly Property UIMessageTitle() As String
            Get
                Return ApplicationTitle
            End Get
        End Property
#End Region
    End Class
    Partial Public Class AppState
        Public Shared AutoRefreshEnabled As Object
        Public Shared CallFromHistoryTab As Object
        Public Shared CallFromPublicFolderView As Object
        Public Shared CallFromReportHistoryView As Object
        ''' <summary>The report's scope: "Web Application", "Site" or "List" (009 ReportManager).</summary>
        Public Shared Function GetReportType(ByVal reportName As String) As String
            ' GetReportType and GetReportLevel both return the scope text from
            ' ReportManager.GetReportScope.
            Return ReportWizard.ReportManager.GetReportScope(reportName)
        End Function
        Public Shared Function GetReportLevel(ByVal reportName As String) As String
            Return GetReportType(reportName)
        End Function
        Public Shared ListSelectedStr As Object
        ''' <summary>
        ''' Held as Object. SaveTask casts it with CType to DataGridView, so it must hold a grid or
        ''' Nothing when a task is saved.
        ''' </summary>
        Public Shared ReportGrid As Object
        ''' <summary>
        ''' LoadExistingReportSettings points this at the grid it just filled.
        ''' </summary>
        Public Shared ReportSettingsGrid As Object
        Public Shared ReportToFlag As Object
        Public Shared Result As Object
        ''' <summary>Locks the window's drawing while its grids fill; 0 releases it.</summary>
        Public Shared Sub SetActiveWindowHandle(ByVal handle As Integer)
            ' The handle is passed straight to LockWindowUpdate as an Integer.
            Global.ReportDialogs.GridDisplayFunctions2.LockWindowUpdate(handle)
        End Sub
        Public Shared SiteCollectionSelectedStr As Object
        ''' <summary>
        ''' A separate field from AppInfo.TaskName: setting one leaves the other unchanged.
        ''' </summary>
        Public Shared TaskName As Object
        Public Shared WebApplicationSelectedStr As Object
        Public Shared __n37deecf46cc1521f7e711df3 As Object
        Public Shared __nf0b0c133a42aea3bb483b034 As Object
        Public Shared __nfd3c1b486ae3826f3cecb5db As Object
        ''' <summary>
        ''' IsLoadTask reads this as False while it is Nothing, and otherwise as CBool of its value.
        ''' </summary>
        Public Shared boolIsNotCreateTaskDialog As Object
        Public Shared curr_object_name As Object
        Public Shared curr_server_name As Object
        Public Shared curr_site_url As Object
        Public Shared eGFajZ As Object
    End Class
    Partial Public Class Tasks
    End Class
End Namespace
