Imports System.Data.SqlClient
Imports System.IO
Imports AdminReport

''' <summary>The run's SQL database: created with its common tables, queried, tidied at the end.</summary>
Public Class SqlDatabase
    Public Shared Function CheckAndCreateSQLDBTables(ByVal database As String, ByVal isRunNow As Boolean, ByVal taskName As String) As Boolean
        Dim tables As New ReportTableManager()
        tables.CreateDatabaseAndCommonTables(database, isRunNow, taskName)
        Return DatabaseUtilities.DoesDatabaseExist(database, isRunNow, taskName)
    End Function

    ''' <summary>Empties the run's filter table once every report is exported; the collected tables stay for the history.</summary>
    Public Shared Sub FinalizeTaskData(ByVal database As String, ByVal isRunNow As Boolean, ByVal taskName As String)
        Dim connection As SqlConnection = ConnectSQLServerDB(database, isRunNow, taskName, "FinalizeTaskData()")
        If connection Is Nothing Then Return
        ReportTableManager.ClearListTables2(connection)
        connection.Close()
    End Sub

    Public Shared Function ConnectSQLServerDB(ByVal database As String, ByVal isRunNow As Boolean, ByVal taskName As String, ByVal caller As String) As SqlConnection
        Return DatabaseUtilities.OpenConnection2(database, isRunNow, taskName, caller)
    End Function

    Public Shared Function GetSelectedDBRecords(ByVal sql As String, ByVal connection As SqlConnection, ByVal caller As String) As DataTable
        Return DatabaseUtilities.QueryDataTable(sql, connection, caller)
    End Function
End Class

''' <summary>The task's settings files and the run database's report tables.</summary>
Public Class TaskDatabase
    Public Shared Sub CreateTaskHistoryDatableSchema(ByVal table As DataTable)
        ReportTableManager.AddTaskLogColumns(table)
    End Sub

    Public Shared Sub CreateTaskReportsDatatableSchema(ByVal table As DataTable)
        ReportTableManager.AddReportTaskColumns(table)
    End Sub

    ''' <summary>Creates the table the report's collector writes to in the run database.</summary>
    Public Shared Sub UpdateReportNameInSPReportsTable(ByVal database As String, ByVal reportName As String, ByVal category As String, ByVal isRunNow As Boolean, ByVal taskName As String)
        ReportTableManager.CreateRequestedDatabaseTable2(database, reportName, category, isRunNow, taskName)
    End Sub

    ''' <summary>Checks that the run database answers before the reports are collected.</summary>
    Public Sub GetReportDetailsFromDB(ByVal database As String, ByVal isRunNow As Boolean, ByVal taskName As String)
        Dim connection As SqlConnection = SqlDatabase.ConnectSQLServerDB(database, isRunNow, taskName, "GetReportDetailsFromDB()")
        If connection Is Nothing Then Throw New InvalidOperationException("The database '" & database & "' is not available.")
        connection.Close()
    End Sub
End Class

''' <summary>The custom reports the main program keeps in CustomReportSettings.xml.</summary>
Public Class ReportCatalog
    ''' <summary>The built-in report a custom report is made from, its chosen fields and its title.</summary>
    Public Shared Sub RetrieveReportTypeInstance(ByVal customReportName As String, ByRef sourceName As String, ByRef fieldList As String, ByRef title As String)
        Dim settings As New DataSet
        Dim table As New DataTable("CustomReportSettings")
        settings.Tables.Add(table)
        ReportTableManager.AddCustomReportColumns(table)
        settings.ReadXml(Path.Combine(AppCommon.AppDataPath, "ARKSPSettings\CustomReportSettings.xml"))
        For Each row As DataRow In table.Select("[Custom Report Name]='" & customReportName.Replace("'", "''") & "'")
            sourceName = CStr(row("Report Name"))
            fieldList = CStr(row("Selected Fields"))
            title = customReportName
        Next
    End Sub
End Class
