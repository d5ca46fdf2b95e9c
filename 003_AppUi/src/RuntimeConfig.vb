Imports System.Data.SqlClient
Imports AdminReport
Imports Pelvera.Office.Application.Logging

<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("Tests")>

''' <summary>
''' The runner's paths and run state. Its data root is the application layer's data folder
''' (AppCommon.AppDataPath), where the main program keeps ARKSPSettings, the logs and the exports.
''' </summary>
Public Class RuntimeConfig
    Public Shared g_ARKSPPath As String = ""
    Public Shared g_ARKSPUserDataPath As String = ""
    Public Shared g_ARKSPConfigFilePath As String = ""
    Public Shared g_ARKSPTaskFolderPath As String = ""
    ''' <summary>Starts each run's database name, so the clean-up wizard finds it by the product name.</summary>
    Public Const WorkFlowTaskPrefix As String = AppCommon.ProductAcronym
    Public Shared OverallPercentage As Integer

    Public Shared ReadOnly Property ApplicationPath() As String
        Get
            Return AppCommon.AppDataPath
        End Get
    End Property

    ''' <summary>Loads the data folder named by the configuration file (else the default one) and returns it.</summary>
    Public Shared Function ReturnTaskFolder() As String
        AppCommon.LoadAppDataFolderPaths()
        Return AppCommon.AppDataPath
    End Function

    Public Shared Sub WriteToLog(ByVal message As String, ByVal isTaskId As Boolean)
        ErrorLog.ActiveErrorLogWriter.WriteToLog(If(isTaskId, "Task ID", "TaskRunner"), "", message)
    End Sub

    ''' <summary>True when IIS log file directories are configured.</summary>
    Public Shared Function CheckIISDirPath() As Boolean
        Return AppCommon.CheckIisLogUsageSettings()
    End Function
End Class

Namespace General

    ''' <summary>Product, folder and mail services of the application layer under the runner's names.</summary>
    Public Class RuntimeConfig
        Public Enum Products
            SP64 = AppCommon.ProcessorArchitecture.X64
            SP32 = AppCommon.ProcessorArchitecture.X86
        End Enum

        ''' <summary>Numbered as the runner reads it: 0 is sent, 3 is an error; Invalid means not mailed.</summary>
        Public Enum MailResult
            Sent = 0
            Cancelled = 1
            Scheduled = 2
            [Error] = 3
            Saved = -1
            Invalid = -2
        End Enum

        Public Shared ReadOnly Property AppdataPath() As String
            Get
                Return AppCommon.AppDataPath
            End Get
        End Property

        Public Shared ReadOnly Property ProductType() As Products
            Get
                Return CType(AppCommon.Architecture, Products)
            End Get
        End Property

        Public Shared ReadOnly Property DeletedItemDates() As Date
            Get
                Return AppCommon.DataAvailableSince
            End Get
        End Property

        Public Shared Function GetSharePointVersion() As String
            Return AppCommon.GetSharePointVersion()
        End Function

        ''' <summary>Mails one report through the application layer; the arguments keep its order.</summary>
        Public Shared Function SendReportMail(ByVal scheduleMode As Boolean, ByVal logFile As String, ByVal rowsAsAttachment As Boolean, ByVal maxRows As Integer, ByVal serverName As String, ByVal category As String, ByVal reportName As String, ByVal reportTitle As String, ByVal scope As String, ByVal url As String, ByVal criteria As String, ByVal listTemplate As String, ByVal reportType As String, ByVal days As Integer, ByVal startDate As Date, ByVal endDate As Date, ByVal data As DataTable, ByVal subject As String, ByVal body As String, ByVal toAddress As String, ByVal cc As String, ByVal bcc As String, ByVal zipFile As String, ByVal attachmentName As String, ByVal attachZip As Boolean, ByVal headers As String) As MailResult
            Dim result As AppCommon.MailResult = AppCommon.SendReportEmailWithTemplate(scheduleMode, logFile, rowsAsAttachment, maxRows, serverName, category, reportName, reportTitle, scope, url, criteria, listTemplate, reportType, days, startDate, endDate, data, subject, body, toAddress, cc, bcc, zipFile, attachmentName, attachZip, headers)
            Return CType([Enum].Parse(GetType(MailResult), result.ToString()), MailResult)
        End Function
    End Class

    ''' <summary>Report name rules of the application layer under the runner's names.</summary>
    Public Class ReportHelper
        Public Shared Function IsSTSUsageEventID(ByVal reportName As String) As Boolean
            Return ReportHelpers.IsMonthlyUsageReport(reportName)
        End Function
        Public Shared Function IsCaml(ByVal reportName As String) As Boolean
            Return ReportHelpers.IsAuditStyleReport(reportName)
        End Function
        Public Shared Function CanBeDataAvailabileInDeletedItems(ByVal reportName As String) As Boolean
            Return ReportHelpers.IsActivityReport(reportName)
        End Function
        Public Shared Function GetHitDateDiffValue(ByVal fieldName As String) As String
            Return ReportHelpers.GetReportFieldDataType(fieldName)
        End Function
        Public Shared Sub ValidateFileName(ByRef fileName As String, ByVal replace As Boolean)
            ReportHelpers.CheckOrReplaceFileSystemChars(fileName, replace)
        End Sub
        ''' <summary>Drops a trailing export-format extension from a file name.</summary>
        Public Shared Sub TrimExtension(ByRef fileName As String, ByVal ignoreCase As Boolean)
            For Each extension As String In {".html", ".pdf", ".xls", ".csv", ".mdb", ".tiff"}
                If fileName.EndsWith(extension, If(ignoreCase, StringComparison.OrdinalIgnoreCase, StringComparison.Ordinal)) Then
                    fileName = fileName.Substring(0, fileName.Length - extension.Length)
                    Return
                End If
            Next
        End Sub
    End Class

    ''' <summary>Report tables, columns and task files of the application layer under the runner's names.</summary>
    Public Class ScheduleUtility
        Public Shared Sub LoadTaskProperties(ByVal table As DataTable)
            ReportTableManager.AddTaskScheduleColumns(table)
        End Sub
        Public Shared Function BuildCreateSQLStatement(ByVal scope As String, ByVal reportName As String) As Object
            Return ReportTableManager.GetTableName(scope, reportName)
        End Function
        Public Shared Function GetCriteriaFieldType(ByVal scope As String, ByVal tableName As String, ByVal fieldName As String) As String
            Return ReportTableManager.GetFieldDataType2(scope, tableName, fieldName)
        End Function
        Public Shared Function GetReportFieldNames(ByVal scope As String, ByVal reportName As String, ByVal showVersionInfo As Boolean) As String
            Return ReportTableManager.GetReportColumnList(scope, reportName, showVersionInfo)
        End Function
    End Class

    ''' <summary>The run database's connection and queries, handed on to DatabaseUtilities.</summary>
    Public Class SharePointAdapter
        Public Shared Function CreateSQLConnection(ByVal database As String, ByVal isRunNow As Boolean, ByVal taskName As String, ByVal caller As String) As SqlConnection
            Return DatabaseUtilities.OpenConnection2(database, isRunNow, taskName, caller)
        End Function
        Public Shared Function GetDataTableByRunningQuery(ByVal sql As String, ByVal connection As SqlConnection, ByVal caller As String) As DataTable
            Return DatabaseUtilities.QueryDataTable(sql, connection, caller)
        End Function
        Public Shared Sub ExecuteSQLCommandWithMonths(ByVal sql As String, ByVal connection As SqlConnection, ByVal caller As String)
            DatabaseUtilities.ExecuteQuery2(sql, connection, caller)
        End Sub
        ''' <summary>The monthly totals can be worked out when the monthly hits table was collected.</summary>
        Public Shared Function CreateSTSTotalHitsCalculationQuery(ByVal connection As SqlConnection, ByVal tableName As String, ByVal caller As String) As Boolean
            Return DatabaseUtilities.TableExists(connection, tableName, caller)
        End Function
    End Class

End Namespace

Namespace Core
    ''' <summary>The months chosen for the monthly-usage reports, and the Central Administration name.</summary>
    Public Class ReportHelper
        Public Shared SelectedMonths As New List(Of String)
        Public Shared Function GetAdministrationWebApplicationName(ByVal url As String) As String
            Return SharePointHelper.GetCentralAdminName2(url)
        End Function
    End Class
End Namespace
