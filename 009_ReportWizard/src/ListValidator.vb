' SharePoint URL and settings checks under the names the pages use; part 008's SharePointHelper
' does each check.
Namespace Global.LocalizedText
    Public Class ListValidator
        ' A web application's URL.
        Public Shared Function __n0b69c1a4b3cc5e6f97be6298(ByVal url As String, ByVal showError As Boolean) As Boolean
            Return ListReports.SharePointHelper.ValidateWebApplicationUrl(url, showError)
        End Function
        Public Shared Function IsValidWebUrl(ByVal url As String, ByVal showError As Boolean) As Boolean
            Return ListReports.SharePointHelper.ValidateWebApplicationUrl(url, showError)
        End Function
        ' A list's URL.
        Public Shared Function IsValidListUrl(ByVal url As String, ByVal showError As Boolean) As Boolean
            Return ListReports.SharePointHelper.ValidateListUrl(url, showError)
        End Function
        ' A site's URL in the farm.
        Public Shared Function CheckForSiteUrl(ByVal url As String, ByVal showError As Boolean, ByVal isSiteAdministration As Boolean) As Boolean
            Return ListReports.SharePointHelper.ValidateSiteUrl(url, showError, isSiteAdministration)
        End Function
        ' A document library's URL.
        Public Shared Function IsValidLibraryUrl(ByVal url As String) As Boolean
            Return ListReports.SharePointHelper.IsValidLibraryUrl(url)
        End Function
        ' A site collection's URL.
        Public Shared Function IsAuditEnabled(ByVal url As String) As Boolean
            Return ListReports.SharePointHelper.IsValidSiteCollectionUrl(url)
        End Function
        ' The site audits the report's events.
        Public Shared Function IsAuditConfigured(ByVal url As String, ByVal reportName As String) As Boolean
            Return ListReports.SharePointHelper.CheckAuditSettings2(url, reportName)
        End Function
        ' Usage logging and processing are on.
        Public Shared Function IsUsageAnalysisEnabled() As Boolean
            Return ListReports.SharePointHelper.CheckStsLogging()
        End Function
        ' The title shown for Central Administration.
        Public Shared Function GetDisplayUrl(ByVal url As String) As String
            Return ListReports.SharePointHelper.GetCentralAdminName2(url)
        End Function
    End Class
End Namespace
