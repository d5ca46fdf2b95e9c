' The quick reports' data collection (AuditHelpers.ReportDataFactory): each report window asks
' for its scope's collector, which 009 ReportManager builds from part 008, names the report and
' collects it into the application database.
Namespace Global.AuditHelpers
    Partial Public Class SessionState
        ''' <summary>True when the URL opens a document library of the farm (008 SharePointHelper).</summary>
        Public Shared Function IsSiteAccessible(ByVal libraryUrl As String) As Boolean
            Return ListReports.SharePointHelper.IsValidLibraryUrl(libraryUrl)
        End Function
    End Class

    ''' <summary>
    ''' Each public factory builds its collector through Create and differs only in the wrapper it
    ''' returns; the caller then names the report and starts the collection through that wrapper.
    ''' </summary>
    Public Class ReportDataFactory
        ''' <summary>The web application collector.</summary>
        Public Shared Function CreateReportData(ByVal database As String, ByVal category As String, ByVal scope As Integer, ByVal url As String, ByVal connection As String, ByVal days As Object, ByVal flag As Boolean, ByVal isRunNow As Boolean, ByVal taskName As String) As Object
            ' Web application collectors get the base wrapper, which has only AddReportsName and
            ' FilterQuery.
            Return New ReportDataSource2(Create(database, category, scope, url, days, flag, isRunNow, taskName))
        End Function
        ''' <summary>The list collector.</summary>
        Public Shared Function CreateAuditReport(ByVal database As String, ByVal category As String, ByVal scope As Integer, ByVal url As String, ByVal recursiveAll As Boolean, ByVal days As Object, ByVal flag As Boolean, ByVal isRunNow As Boolean, ByVal taskName As String) As Object
            ' The list collector's wrapper also exposes RefFromDate, which needs the collector to
            ' be a ListReportGenerator.
            Return New CachedItem(Create(database, category, scope, url, days, flag, isRunNow, taskName))
        End Function
        ''' <summary>The site collector.</summary>
        Public Shared Function CreateSiteReport(ByVal database As String, ByVal category As String, ByVal scope As Integer, ByVal url As String, ByVal listTemplate As String, ByVal days As Object, ByVal flag As Boolean, ByVal isRunNow As Boolean, ByVal taskName As String) As Object
            Return New ReportDataSource(Create(database, category, scope, url, days, flag, isRunNow, taskName))
        End Function
        ''' <summary>Callers name the database or give its connection string.</summary>
        Private Shared Function Create(ByVal database As String, ByVal category As String, ByVal scope As Integer, ByVal url As String, ByVal days As Object, ByVal flag As Boolean, ByVal isRunNow As Boolean, ByVal taskName As String) As ListReports.ReportBase
            ' A value containing "=" is read as a connection string and reduced to its catalog, so
            ' "Data Source=srv;Initial Catalog=Audit" gives "Audit", while "Audit" passes
            ' unchanged. A Nothing database throws here.
            If database.Contains("=") Then database = New System.Data.SqlClient.SqlConnectionStringBuilder(database).InitialCatalog
            ' Anything IsNumeric rejects, such as Nothing or "abc", becomes 0 days, and numeric
            ' text such as "30" becomes 30 through CInt.
            If Not IsNumeric(days) Then days = 0
            ' The category loses its spaces and is upper-cased, so "Site Usage" becomes
            ' "SITEUSAGE". The CType throws InvalidCastException when the manager returns an
            ' object that is not a ReportBase.
            Return CType(ReportWizard.ReportManager.GetReportCategoryInstance(database, UCase(Replace(category, " ", "")), scope, url, "All", CInt(days), flag, isRunNow, taskName), ListReports.ReportBase)
        End Function
    End Class

    ''' <summary>A collector as the report windows call it: name the report, then collect.</summary>
    Public Class ReportDataSource2
        ''' <summary>
        ''' Set once by the constructor and shared with the subclasses. Their extra members reach it
        ''' through the base methods or, for RefFromDate, directly.
        ''' </summary>
        Protected ReadOnly Collector As ListReports.ReportBase
        Public Sub New(ByVal collector As ListReports.ReportBase)
            Me.Collector = collector
        End Sub
        Public Sub AddReportsName(ByVal reportName As String)
            Collector.SetTabName(reportName)
        End Sub
        Public Sub FilterQuery(ByVal cancel As Boolean, ByVal scheduled As Boolean)
            Collector.GetReportDetails(cancel, scheduled)
        End Sub
    End Class

    ''' <summary>
    ''' Adds only forwarding members, so a call through either name runs the same base method on the
    ''' same collector.
    ''' </summary>
    Public Class ReportDataSource
        Inherits ReportDataSource2
        Public Sub New(ByVal collector As ListReports.ReportBase)
            MyBase.New(collector)
        End Sub
        Public Sub __n767d67e293bb87f09e288027(ByVal reportName As String)
            AddReportsName(reportName)
        End Sub
        Public Sub __n81c54cb6ad4aa142267b8f48(ByVal cancel As Boolean, ByVal scheduled As Boolean)
            FilterQuery(cancel, scheduled)
        End Sub
    End Class

    Public Class CachedItem
        Inherits ReportDataSource2
        Public Sub New(ByVal collector As ListReports.ReportBase)
            MyBase.New(collector)
        End Sub
        Public Sub SetListName(ByVal reportName As String)
            AddReportsName(reportName)
        End Sub
        Public Sub MakeQuery(ByVal cancel As Boolean, ByVal scheduled As Boolean)
            FilterQuery(cancel, scheduled)
        End Sub
        ''' <summary>The first date the list collector found data for.</summary>
        Public ReadOnly Property RefFromDate() As Date
            Get
                ' Throws InvalidCastException if the manager built a collector of another type for
                ' this scope and category.
                Return CType(Collector, ListReports.ListReportGenerator).ReportStartDate
            End Get
        End Property
    End Class
End Namespace
