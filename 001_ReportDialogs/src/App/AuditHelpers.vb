' Report-session state and SharePoint checks of the report windows and the audit settings (AuditHelpers);
' members hand on to the collectors' helpers (008 SharePointHelper) where those hold the same job.
Namespace Global.AuditHelpers
    Partial Public Class SessionState
        ''' <summary>The audit flags as text (008 SharePointHelper).</summary>
        Public Shared Function GetAuditFlagsText(ByVal flags As Double) As String
            Return ListReports.SharePointHelper.AuditFlagsToString(flags)
        End Function
        ''' <summary>True when the URL opens a web of the farm (008 SharePointHelper).</summary>
        Public Shared Function UrlExists(ByVal url As String, ByVal showError As Boolean, ByVal isSiteAdministration As Boolean) As Boolean
            Return ListReports.SharePointHelper.ValidateSiteUrl(url, showError, isSiteAdministration)
        End Function
        ''' <summary>True when the URL is a top-level site collection (008 SharePointHelper).</summary>
        Public Shared Function CheckSubsiteURL(ByVal url As String) As Boolean
            Return ListReports.SharePointHelper.IsValidSiteCollectionUrl(url)
        End Function
        Public Shared EndMonth As Object
        ''' <summary>The month columns of the last monthly usage collection, newest first (008 SharePointHelper).</summary>
        Public Shared ReadOnly Property MonthColumns() As ArrayList
            Get
                Return ListReports.SharePointHelper.KnownColumnNames
            End Get
        End Property
        ''' <summary>The name the library chooser shows for Central Administration's URL (008 SharePointHelper).</summary>
        Public Shared Function ReplaceString(ByVal url As String) As String
            Return ListReports.SharePointHelper.GetCentralAdminName2(url)
        End Function
        Public Shared ReadOnly Property ReportMonths() As ArrayList
            Get
                Return MonthColumns
            End Get
        End Property
        Public Shared StartMonth As Object
        Public Shared Property __n4f31bdb9eafa9efce7445fd2() As Object
            Get
                Return StartMonth
            End Get
            Set(ByVal value As Object)
                StartMonth = value
            End Set
        End Property
        Public Shared Function __naad393a5c0bc6eed100bad56(ByVal url As String) As Boolean
            Return CheckSubsiteURL(url)
        End Function
        Public Shared ReadOnly Property __nbbe2eea1c91be778dfb28396() As ArrayList
            Get
                Return MonthColumns
            End Get
        End Property
    End Class
End Namespace
