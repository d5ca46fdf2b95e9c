Imports System.Data.SqlClient
Imports AdminReport

Namespace AppConfiguration

    ''' <summary>Message caption, log details and the settings folder that SharePointHelper reads.</summary>
    Public Class ReportSettings

        ''' <summary>
        ''' These are Shared, so every caller sees the same login and item name whichever instance
        ''' it holds.
        ''' </summary>
        Public Shared LoginName As String = ""
        Public Shared ItemName As String = ""

        Public Title As String

        ''' <summary>
        ''' Each call builds a new object with only Title set.
        ''' </summary>
        Public Shared Function GetMessageOwner() As ReportSettings
            Dim owner As New ReportSettings
            owner.Title = AppCommon.ProductTitleWithAcronym
            Return owner
        End Function

        ''' <summary>
        ''' AppCommon.AppDataPath is read on every access, so the folder follows any change made
        ''' there.
        ''' </summary>
        Public Shared ReadOnly Property ARKSharepointDLLFolderPath() As String
            Get
                Return AppCommon.AppDataPath
            End Get
        End Property
    End Class

    ''' <summary>SharePointHelper's database helpers, handed on to the collectors' ReportSettings.DatabaseHelper.</summary>
    Public Class DatabaseHelper

        ''' <summary>
        ''' Each method only passes its arguments to the matching ListReports DatabaseHelper method
        ''' and returns its result. No work is done here.
        ''' </summary>
        Public Shared Function ExecuteSQLQuery(ByVal sql As String, ByVal connection As SqlConnection, ByVal caller As String) As Boolean
            Return Global.ListReports.ReportSettings.DatabaseHelper.ExecuteNonQuery(sql, connection, caller)
        End Function

        Public Shared Function SQLQueryForDataTable(ByVal sql As String, ByVal connection As SqlConnection, ByVal caller As String) As DataTable
            Return Global.ListReports.ReportSettings.DatabaseHelper.ExecuteDataTable(sql, connection, caller)
        End Function

        ''' <summary>
        ''' Unlike the other two methods, this one takes the connection first and the table name
        ''' second.
        ''' </summary>
        Public Shared Function SQLTableMatch(ByVal connection As SqlConnection, ByVal tableName As String, ByVal caller As String) As Boolean
            Return Global.ListReports.ReportSettings.DatabaseHelper.CheckTableExistence(connection, tableName, caller)
        End Function
    End Class

End Namespace
