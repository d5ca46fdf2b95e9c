' The task editor's run-as and schedule options under the names its other files use; all of them
' are the settings that the Advanced and Password dialogs fill.
Partial Public Class TaskScheduleForm
    Private ReadOnly Property ScheduleOptions() As AppGlobals.RepeatSettings
        Get
            Return _repeatSettings
        End Get
    End Property
    Private ReadOnly Property ScheduleSettings() As AppGlobals.RepeatSettings
        Get
            Return _repeatSettings
        End Get
    End Property
    Private ReadOnly Property _connectionSettings() As AppGlobals.RepeatSettings
        Get
            Return _repeatSettings
        End Get
    End Property
    Friend ReadOnly Property RunAsCredentials() As AppGlobals.RepeatSettings
        Get
            Return _repeatSettings
        End Get
    End Property
    ''' <summary>Points 009's task settings at the task selected in the task manager.</summary>
    Friend Sub CreateReportObjectFromTaskname()
        ReportWizard.DatabaseManager.CurrentTaskName = CStr(AppGlobals.AppInfo.TaskName)
    End Sub
End Class

''' <summary>Add-report dialog of the task editor (009 NewReportForm).</summary>
Public Class ArsCriteriaProperties
    Inherits ReportWizard.NewReportForm
    Public Sub New(ByRef grid As DataGridView, ByVal editing As Boolean, ByVal isCarDir As Boolean)
        MyBase.New(grid, editing, isCarDir)
    End Sub
End Class

''' <summary>Edit-report dialog of the task editor (009 NewReportForm).</summary>
Public Class ReportPropertiesDialog
    Inherits ReportWizard.NewReportForm
    Public Sub New(ByRef grid As DataGridView, ByVal editing As Boolean, ByVal isCarDir As Boolean)
        MyBase.New(grid, editing, isCarDir)
    End Sub
End Class

''' <summary>Run-as password dialog of the task editor (009 SetPasswordForm).</summary>
Public Class PasswordDialog
    Inherits ReportWizard.SetPasswordForm
    Public Sub New(ByVal settings As AppGlobals.RepeatSettings)
        MyBase.New(settings)
    End Sub
End Class

''' <summary>View Report Settings: the selected report's summary, as 009's summary page shows it in its view mode.</summary>
Public Class TaskReportForm
    Inherits Form
    Public Sub New()
        Text = "View Report Settings"
        Size = New Size(640, 480)
        Dim summaryPage As New ReportWizard.PRReportSummaryPage(True)
        summaryPage.Dock = DockStyle.Fill
        Controls.Add(summaryPage)
    End Sub
End Class

''' <summary>The report that the task editor's report dialogs work on (009 ReportManager.CurrentReport).</summary>
Public Class ReportSelection
    ''' <summary>The report's name as the task grid shows it.</summary>
    Public Function GetFriendlyFilterText() As String
        Dim report As ReportWizard.ReportSettings = ReportWizard.ReportManager.CurrentReport
        Return If(ReportWizard.DatabaseManager.IsExistingReport, report.OutputFileName, report.ReportPath)
    End Function
    Public Function GetFriendlyFilterTextReportView() As String
        Return GetFriendlyFilterText()
    End Function
    Public Function getReportName() As String
        Return GetFriendlyFilterText()
    End Function
End Class

''' <summary>The permission-errors report (UserPermErrorTable), as the activity viewer names it.</summary>
Public Class PermissionErrorsForm
    Inherits ErrorReportForm
End Class
