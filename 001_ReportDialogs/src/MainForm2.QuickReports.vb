' The chosen quick report, handed to the shared report state that the report windows and the
' toolbar's tools (Refresh, Filter, Export, E-mail, Publish, error report) read.
Partial Public Class MainForm2
    ' The report windows enable the report tools under these names.
    Friend ReadOnly Property CollapseToolStripButton() As ToolStripButton
        Get
            Return FilterButton
        End Get
    End Property
    Friend ReadOnly Property ExpandToolStripButton() As ToolStripButton
        Get
            Return CustomizeButton
        End Get
    End Property
    Friend ReadOnly Property PrintToolStripButton() As ToolStripButton
        Get
            Return ReportViewerButton
        End Get
    End Property
    Friend ReadOnly Property ZoomInToolStripButton() As ToolStripButton
        Get
            Return RefreshButton
        End Get
    End Property
    Friend ReadOnly Property ZoomOutToolStripButton() As ToolStripButton
        Get
            Return EmailButton
        End Get
    End Property
    Friend ReadOnly Property FindToolStripButton() As ToolStripButton
        Get
            Return FindButton
        End Get
    End Property
    Friend ReadOnly Property ExportExcelToolStripButton() As ToolStripButton
        Get
            Return ExportButton
        End Get
    End Property
    Friend ReadOnly Property SaveTreeToolStripButton() As ToolStripButton
        Get
            Return PublishButton
        End Get
    End Property
    Friend ReadOnly Property MenuReport() As ToolStripButton
        Get
            Return FilterButton
        End Get
    End Property
    Friend ReadOnly Property ToolStripMenuItemReports() As ToolStripButton
        Get
            Return CustomizeButton
        End Get
    End Property
    Friend ReadOnly Property cmdPreviewReport() As ToolStripButton
        Get
            Return ReportViewerButton
        End Get
    End Property
    Friend ReadOnly Property cmdPrintReport() As ToolStripButton
        Get
            Return RefreshButton
        End Get
    End Property
    Friend ReadOnly Property ToolStripMenuItemReportDesign() As ToolStripButton
        Get
            Return FindButton
        End Get
    End Property
    Friend ReadOnly Property cmdSaveDataToExcel() As ToolStripButton
        Get
            Return ExportButton
        End Get
    End Property
    Friend ReadOnly Property cmdEmailToolStrip() As ToolStripButton
        Get
            Return EmailButton
        End Get
    End Property
    Friend ReadOnly Property ToolButtonReportSettings() As ToolStripButton
        Get
            Return PublishButton
        End Get
    End Property
    Friend ReadOnly Property LblRowCount() As ToolStripStatusLabel
        Get
            Return RowCountLabel
        End Get
    End Property
    Friend ReadOnly Property NumberofRows() As ToolStripStatusLabel
        Get
            Return RowCountLabel
        End Get
    End Property
    Private Sub PublishReportState()
        AppPaths.AppPaths.ReportScope = _reportContext.GetReportScope()
        AppPaths.AppPaths.ReportCategory = _reportContext.GetReportCategory()
        AppPaths.AppPaths.ReportTitle = _reportContext.GetReportName()
        AppPaths.AppPaths.ReportName = _reportContext.GetReportName()
        AppPaths.AppPaths.HeadingName = _reportContext.GetReportName()
        AdminReport.AppCommon.SelectedDomainName = _reportContext.GetReportName()
        AppPaths.AppPaths.SelectedItemName = _reportContext.GetReportName()
        AppPaths.AppPaths.gstrDisplayName = _reportContext.GetReportName()
        AppPaths.AppPaths.gstrReportListName = _reportContext.GetReportCategory()
        AppPaths.AppPaths.ScopeName = GridDisplayFunctions2.NormalizeReportType(_reportContext.GetReportScope())
        AppPaths.AppPaths.ScopeUrl = _reportContext.GetUrl()
        AppPaths.AppPaths.ReportUrl = _reportContext.GetUrl()
    End Sub
End Class
