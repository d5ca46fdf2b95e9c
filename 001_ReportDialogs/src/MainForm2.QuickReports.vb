' The chosen quick report, handed to the shared report state that the report windows and the
' toolbar's tools (Refresh, Filter, Export, E-mail, Publish, error report) read.
Partial Public Class MainForm2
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
