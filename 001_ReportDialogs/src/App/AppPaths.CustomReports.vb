' The settings schemas and database helpers of the custom reports and the database clean-up.
Imports AdminReport
Namespace Global.AppPaths

    Partial Public Class DataTableSchemas
        ''' <summary>Columns of CustomReportSettings.xml (007 ReportTableManager).</summary>
        Public Shared Sub InitializeCustomReportTable(ByVal table As DataTable)
            ReportTableManager.AddCustomReportColumns(table)
        End Sub
        Public Shared Sub AddDefaultCustomRptSettingTableColumns(ByVal table As DataTable)
            InitializeCustomReportTable(table)
        End Sub
        ''' <summary>Columns of ReportSettings.xml, the reports of the Power Reports tasks.</summary>
        Public Shared Sub InitializeTable(ByVal table As DataTable)
            ReportTableManager.AddReportTaskColumns(table)
        End Sub
        Public Shared Sub CreateTableColumns(ByVal table As DataTable)
            InitializeTable(table)
        End Sub
    End Class

    Partial Public Class DatabaseHelper
        ''' <summary>The program's databases on the SQL server: name and creation date.</summary>
        Public Shared Function GetExistingDatabases() As DataTable
            Return DatabaseUtilities.GetApplicationDatabaseList()
        End Function
        Public Shared Function DropDatabase(ByVal name As String, Optional ByVal adminTask As Boolean = False, Optional ByVal processId As String = "") As Boolean
            Return DatabaseUtilities.DeleteDatabase(name, adminTask, processId)
        End Function
    End Class
End Namespace
