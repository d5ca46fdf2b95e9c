' Names that the report windows and the task manager use for the main window's report tools.
Partial Public Class MainForm2
    ''' <summary>The quick filter's query, kept in the field that BindGrid reads.</summary>
    Public Property FilterQuery() As String
        Get
            Return _filterExpression
        End Get
        Set(ByVal value As String)
            _filterExpression = value
        End Set
    End Property
    Public TotalHitsUpdateQuery As String = ""
    Friend ReadOnly Property ImageList1() As ImageList
        Get
            Return ImageListIcons
        End Get
    End Property
    Friend Addbtn, CancelRunMenuItem, ClearFilter, ClearFilterToolStripButton, CopyMenuItem, DeleteTaskMenuItem, EventViewer, ExportAll, ExportToBtn, FindNext, NextStepBtn, POLeftNavigator, PreviousStepBtn, PrintAll, PrintExcel, PrintGrid, PrintHTML, PrintMenuItem, PropertiesMenuItem, ReportTaskSummaryButton, RunNowMenuItem, SaveMenuItem, SendMailBtn, StopLoadingMenuItem, UseInScope, ViewHistoryMenuItem, btnCompilePR, btnDeleteHistory, btnNewPR, btnShowActivity, btnTMHelp, btnTMLogOff, btnTMLogOn, btnTMNew, btnTMOptions, cmdGo, editbtn, fieldCustomise, lblFilter, qtbTaskMgr, staticLaunchTaskManager, tbStatusLabel As New ToolStripButton
End Class
