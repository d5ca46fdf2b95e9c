' The members of the application layer (AppPaths) that the quick reports and their tools call:
' the report windows' queries, the report tables of 007 ReportTableManager, and e-mail through
' 007 AppCommon.SendReportEmail.
Imports System.Data.SqlClient
Imports AdminReport

Namespace Global.AppPaths
    Partial Public Module AppPaths
        ''' <summary>The application database, under the name the web application window reads.</summary>
        Public Class ReportDatabase
            Public ReadOnly Property DatabaseFolder() As String
                Get
                    Return DatabaseName
                End Get
            End Property
        End Class
        Public Function objRepComboObjects() As ReportDatabase
            Return New ReportDatabase
        End Function


        ''' <summary>The site window's connection details.</summary>
        Public Class SiteConnection
            Public ReadOnly Property ConnectionString() As String
                Get
                    Return GetConnectionInfo().ConnectionString
                End Get
            End Property
        End Class
        Public Function __n37f0011195e16e094cd7f840() As SiteConnection
            Return New SiteConnection
        End Function

        ''' <summary>E-mails the report (007 AppCommon.SendReportEmail); the mail server is the program's configured one.</summary>
        Public Function ExportAndEmailReport(ByVal scheduleMode As Boolean, ByVal errorLog As String, ByVal isEvaluation As Boolean, ByVal maxRows As Integer, ByVal serverName As String, ByVal category As String, ByVal reportName As String, ByVal reportTitle As String, ByVal scope As String, ByVal url As String, ByVal criteria As String, ByVal listTemplate As String, ByVal reportType As String, ByVal days As Integer, ByVal fromDate As Date, ByVal toDate As Date, ByVal data As DataTable, ByVal subject As String, ByVal body As String, ByVal toAddress As String, ByVal cc As String, ByVal bcc As String, ByVal zipFile As String, ByVal folder As String, ByVal attach As Boolean) As ExportEmailStatus
            If AppCommon.SendReportEmail(scheduleMode, errorLog, isEvaluation, maxRows, serverName, category, reportName, reportTitle, scope, url, criteria, listTemplate, reportType, days, fromDate, toDate, data, subject, body, toAddress, cc, bcc, zipFile, folder, attach) = Pelvera.DirectoryServices.Mailer.MailResult.Sent Then
                Return ExportEmailStatus.ReportEMailedSuccessfully
            End If
            Return ExportEmailStatus.ReportExported
        End Function
    End Module

    Partial Public Class DatabaseHelper
        Private Shared Function OpenConnectionString(ByVal connectionString As String) As SqlConnection
            Dim connection As New SqlConnection(connectionString)
            connection.Open()
            Return connection
        End Function
        Public Shared Function __nb9b1a7da17cc43d7221b6a2c(ByVal name As String, Optional ByVal adminTask As Boolean = False, Optional ByVal processId As String = "", Optional ByVal caller As String = "") As SqlConnection
            Return OpenConnection(name, adminTask, processId, caller)
        End Function
        Public Shared Function GetDataTable(ByVal sql As String, ByRef connection As SqlConnection, Optional ByVal caller As String = "") As DataTable
            Return DatabaseUtilities.QueryDataTable(sql, connection, caller)
        End Function
        Public Shared Function __n4332a333bbef901110670a36(ByVal sql As String, ByRef connection As SqlConnection, Optional ByVal caller As String = "") As DataTable
            Return GetDataTable(sql, connection, caller)
        End Function
        Public Shared Function __naeea3326130e4a14fc221e52(ByVal sql As String, ByRef connection As SqlConnection, Optional ByVal caller As String = "") As Boolean
            Return ExecuteCommand(sql, connection, caller)
        End Function
    End Class

    Partial Public Class DataTableSchemas
        ''' <summary>The report's table in the application database (007 ReportTableManager).</summary>
        Public Shared Function Filters(ByVal category As String, ByVal reportName As String) As String
            Return CStr(ReportTableManager.GetTableName(category, reportName))
        End Function
        Public Shared Function __n8af4396c748cbceb94310773(ByVal category As String, ByVal reportName As String) As String
            Return Filters(category, reportName)
        End Function
        ''' <summary>Creates the report's table, into which the collector writes.</summary>
        Public Shared Sub CreatePopulationTable(ByRef connection As SqlConnection, ByVal reportName As String, ByVal category As String, ByVal tableName As String)
            ReportTableManager.CreateRequestedDatabaseTable3(connection, reportName, category, tableName)
        End Sub
        ''' <summary>The .NET type name of a field of the report's table.</summary>
        Public Shared Function GetColumnDataType(ByVal category As String, ByVal tableName As String, ByVal fieldName As String) As String
            Return ReportTableManager.GetFieldDataType2(category, tableName, fieldName)
        End Function
        ''' <summary>The report's fields, "|"-separated.</summary>
        Public Shared Function GetFieldName(ByVal category As String, ByVal reportName As String, ByVal showVersionInfo As Boolean) As String
            Return ReportTableManager.GetReportColumnList(category, reportName, showVersionInfo)
        End Function
    End Class

    Partial Public Class GroupByOptionsProvider
        ''' <summary>"" asks about the current report (007 ReportHelpers).</summary>
        Public Shared Function IsMonthlyUsageReport(ByVal reportName As String) As Boolean
            Return ReportHelpers.IsMonthlyUsageReport(reportName)
        End Function
        ''' <summary>Reports over a date range, and those whose data reach back only so far (007 ReportHelpers).</summary>
        Public Shared Function IsDateRangeReport(ByVal reportName As String) As Boolean
            Return ReportHelpers.IsAuditStyleReport(reportName)
        End Function
        Public Shared Function IsDataSinceReport(ByVal reportName As String) As Boolean
            Return ReportHelpers.IsActivityReport(reportName)
        End Function
        ''' <summary>The report's group-by fields, "|"-separated (007 ReportHelpers).</summary>
        Public Shared Function WebApplicationGroupByFields(ByVal reportName As String, ByVal isSite As Boolean) As String
            Return ReportHelpers.GetReportColumns(reportName, isSite)
        End Function
        ''' <summary>The .NET type name of a monthly usage report's field (007 ReportHelpers).</summary>
        Public Shared Function GetFieldType(ByVal fieldName As String) As String
            Return ReportHelpers.GetReportFieldDataType(fieldName)
        End Function
    End Class
End Namespace
