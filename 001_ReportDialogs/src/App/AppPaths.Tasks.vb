' The task manager's and task editor's members of the application layer (AppPaths).
Namespace Global.AppPaths
    Partial Public Class DataTableSchemas
        ''' <summary>The task history columns that the task runner writes (007 ReportTableManager).</summary>
        Public Shared Sub GetLogColumns(ByVal table As DataTable)
            GetTaskHistoryStructure(table)
        End Sub
        ''' <summary>The columns of a run's TaskHistory.xml and of ReportExportSettings.xml, before they are read.</summary>
        Public Shared Sub CreateTaskHistorySchema(ByVal table As DataTable)
            GetTaskHistoryStructure(table)
        End Sub
        Public Shared Sub CreateReportExportSettingsSchema(ByVal table As DataTable)
            CreateDataTableSchema(table)
        End Sub
    End Class

    Partial Public Class GroupByOptionsProvider
        ''' <summary>A time as the scheduler keeps it, e.g. "2:05 PM" gives "14:05".</summary>
        Public Shared Function ConvertTo24Time(ByVal time As String) As String
            Return AppCore.DateFieldHelper.ConvertTimeStamp(time)
        End Function
    End Class
End Namespace
