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
    Friend l4ruu As New ToolStripButton
    ' The report windows show the status bar's error button and ask whether the error alert is on
    ' under these names.
    Friend ReadOnly Property DateRange() As ToolStripButton
        Get
            Return ErrorButton
        End Get
    End Property
    Friend ReadOnly Property ReportWithDate() As MenuItem
        Get
            Return ShowErrorAlertMenuItem
        End Get
    End Property
    ' SiteForm enables the report tools under these names, in the order WebApplicationForm enables them by
    ' its readable names.
    Friend ReadOnly Property qoNLZ() As ToolStripButton
        Get
            Return FilterButton
        End Get
    End Property
    Friend ReadOnly Property yyEGNZ() As ToolStripButton
        Get
            Return CustomizeButton
        End Get
    End Property
    Friend ReadOnly Property aym() As ToolStripButton
        Get
            Return ReportViewerButton
        End Get
    End Property
    Friend ReadOnly Property ayl() As ToolStripButton
        Get
            Return RefreshButton
        End Get
    End Property
    Friend ReadOnly Property ayh() As ToolStripButton
        Get
            Return EmailButton
        End Get
    End Property
    Friend ReadOnly Property pTFyE() As ToolStripButton
        Get
            Return FindButton
        End Get
    End Property
    Friend ReadOnly Property ayj() As ToolStripButton
        Get
            Return ExportButton
        End Get
    End Property
    Friend ReadOnly Property azo() As ToolStripButton
        Get
            Return PublishButton
        End Get
    End Property
    Friend ReadOnly Property QUp2OZ() As ToolStripStatusLabel
        Get
            Return RowCountLabel
        End Get
    End Property
End Class
