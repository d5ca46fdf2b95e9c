Imports System.Data.SqlClient
Imports AdminReport

Namespace ReportSettings

    ''' <summary>
    ''' Progress of a scheduled collection, raised to the task runner through the events of
    ''' ProgressNotifier.
    ''' </summary>
    Public Class ReportContext
        Inherits ProgressNotifier

        ''' <summary>
        ''' Each of the three methods passes its arguments straight to a ProgressNotifier raise
        ''' method, so the runner sees them only through that class's events.
        ''' </summary>
        Public Sub SetWorking(ByVal marquee As Boolean)

            RaiseMarquee(marquee)

        End Sub
        Public Sub SetCancelEnabled(ByVal canAllowCancel As Boolean)
            RaiseCancelState(canAllowCancel)
        End Sub

        ''' <summary>
        ''' The percent is passed on without clamping or range checking.
        ''' </summary>
        Public Sub ReportProgress(ByVal message As String, ByVal percent As Integer)

            RaiseStatus(message, percent)

        End Sub
    End Class

    ''' <summary>The report database helpers under the collectors' names, handed on to DatabaseUtilities.</summary>
    Public Class DatabaseHelper

        ''' <summary>
        ''' One shared value for the whole process, so a filter set by one report stays in place for
        ''' later reports until it is reassigned.
        ''' </summary>
        Public Shared ReportFilter As String = ""

        ''' <summary>
        ''' Every wrapper here forwards its arguments unchanged and in order to DatabaseUtilities,
        ''' and the caller string travels with each call.
        ''' </summary>
        Public Shared Function OpenConnection(ByVal databaseName As String, ByVal adminTask As Boolean, ByVal taskName As String, ByVal caller As String) As SqlConnection
            Return DatabaseUtilities.OpenConnection2(databaseName, adminTask, taskName, caller)
        End Function

        Public Shared Function ExecuteNonQuery(ByVal sql As String, ByVal connection As SqlConnection, ByVal caller As String) As Boolean
            ' Returns whatever ExecuteQuery2 reports; no exception handling happens at this level.
            Return DatabaseUtilities.ExecuteQuery2(sql, connection, caller)
        End Function

        Public Shared Function ExecuteDataTable(ByVal sql As String, ByVal connection As SqlConnection, ByVal caller As String) As DataTable
            Return DatabaseUtilities.QueryDataTable(sql, connection, caller)
        End Function

        Public Shared Function ExecuteScalar(ByVal sql As String, ByVal connection As SqlConnection, ByVal caller As String) As Object
            Return DatabaseUtilities.ExecuteScalarQuery(sql, connection, caller)
        End Function

        Public Shared Function CheckTableExistence(ByVal connection As SqlConnection, ByVal tableName As String, ByVal caller As String) As Boolean
            Return DatabaseUtilities.TableExists(connection, tableName, caller)
        End Function

        Public Shared Sub DropTables(ByVal connection As SqlConnection, ByVal pattern As String, ByVal caller As String)
            DatabaseUtilities.DeleteSqlTablesByPattern(connection, pattern, caller)
        End Sub

        ''' <summary>
        ''' Results come back through the ByRef parameters; when expirationTime is omitted, Visual
        ''' Basic passes a temporary, so any value written to it is discarded.
        ''' </summary>
        Public Shared Sub GetLastRunTimeOfChangeLogJob(ByVal webApplicationUrl As String, ByRef lastRun As Date, ByRef neverRun As Boolean, Optional ByVal useExpirationTime As Boolean = False, Optional ByRef expirationTime As Date = Nothing)
            DatabaseUtilities.GetLastRunTimeOfChangeLogJob2(webApplicationUrl, lastRun, neverRun, useExpirationTime, expirationTime)
        End Sub
    End Class

    ''' <summary>The report table helpers under the collectors' names, handed on to ReportTableManager.</summary>
    Public Class DataUtilities

        ''' <summary>
        ''' Returns Object, so callers convert the result before using it as a table name.
        ''' </summary>
        Public Shared Function GetTableName(ByVal scope As String, ByVal reportName As String) As Object
            Return ReportTableManager.GetTableName(scope, reportName)
        End Function

        ''' <summary>Empties the report table before a collection.</summary>
        Public Shared Sub DeleteIfExists(ByVal connection As SqlConnection, ByVal tableName As String)
            ReportTableManager.ClearRequestedTable2(connection, tableName)
        End Sub

        ''' <summary>Drops a hits work table when it exists.</summary>
        Public Shared Sub DropTable(ByVal connection As SqlConnection, ByVal tableName As String)
            ReportTableManager.DropRequestedTable2(connection, tableName)
        End Sub
    End Class

    ''' <summary>
    ''' Options and state shared by the collectors. The date windows default to no limit; the
    ''' front-end server names are one value; the settings folder is the application data folder.
    ''' </summary>
    Public Class ReportGlobals

        ''' <summary>
        ''' These two bounds stand for no limit; Visual Basic date literals are read as
        ''' month/day/year.
        ''' </summary>
        Public Shared MINDATE As Date = #1/1/1900#
        Public Shared MAXDATE As Date = #12/31/9998#
        ''' <summary>
        ''' EndDate and ReportToDateTime stop one day short of MAXDATE, while the other upper dates
        ''' sit on MAXDATE itself.
        ''' </summary>
        Public Shared StartDate As Date = MINDATE, EndDate As Date = MAXDATE.AddDays(-1)
        Public Shared FromDate As Date = MINDATE, ToDate As Date = MAXDATE
        Public Shared LogStartDate As Date = MINDATE, LogEndDate As Date = MAXDATE
        Public Shared FirstDate As Date = MINDATE, LastDate As Date = MAXDATE
        Public Shared SelectedDate As Date = MINDATE, SelectedToDate As Date = MAXDATE
        Public Shared ReportFromDateTime As Date = MINDATE, ReportToDateTime As Date = MAXDATE.AddDays(-1)
        ''' <summary>
        ''' Neither has an initializer, so both start at the Date default, the earliest Date value,
        ''' which lies below MINDATE.
        ''' </summary>
        Public Shared ExportStartDate As Date, FirstLogDate As Date

        ''' <summary>
        ''' Every name in this list is an Integer that starts at 0; as shared fields, they keep
        ''' their values across reports in the same process.
        ''' </summary>
        Public Shared DaysBack, NumberOfDays, LastDaysCount, LogDays, LogonDays, SelectedDays, RetentionDays, NoOfDaysProcess, DaysToSubtract, DEFAULTRECENTMONTH As Integer

        ''' <summary>The report's days (True) or its date range, StartDate to EndDate, as the report windows chose them.</summary>
        Public Shared UseDaysBack As Boolean = True
        ''' <summary>The change-log reports read the same choice and range under these names.</summary>
        Public Shared Property IsSelectedDate() As Boolean
            Get
                ' An alias of UseDaysBack, so setting IsSelectedDate to False also switches every
                ' days-based reader over to the date range.
                Return UseDaysBack
            End Get
            Set(ByVal value As Boolean)
                UseDaysBack = value
            End Set
        End Property
        Public Shared ReadOnly Property IsDefaultEnd() As Boolean
            Get
                ' Always the opposite of UseDaysBack; for example, it is True when the report
                ' windows chose StartDate to EndDate.
                Return Not UseDaysBack
            End Get
        End Property
        ''' <summary>
        ''' Returns the current StartDate rather than a fixed default, so any earlier assignment
        ''' shows here.
        ''' </summary>
        Public Shared ReadOnly Property DefaultStartDate() As Date
            Get
                Return StartDate
            End Get
        End Property
        Public Shared ReadOnly Property DefaultEndDate() As Date
            Get
                Return EndDate
            End Get
        End Property

        ''' <summary>
        ''' All of these flags start False because none has an initializer.
        ''' </summary>
        Public Shared UseDaysFilter, IsDaysFilterSet, IsDaysBackSpecified, UseLogDays, OverrideLogDays, UseDefaultLogonDays, UseNoOfDaysProcess, UseRecentDays, UseRetentionDays, UseSelectedDays As Boolean
        Public Shared LastDaysOptionSelected, AdvancedOptionSpecified, IsIISLogFile, ISRECENTMONTHS, ISDEFAULTRECENTMONTHS, AdjustDate, LogFromDateTime, CancelRequested As Boolean

        Public Shared PermissionErrorFound, PermissionErrorsFound, HasErrorOccurred, gInsufficientPermission, Bracket As Boolean
        Public Shared StatusMessage As String = ""

        ''' <summary>
        ''' Four properties read this one field; CurrentServerName and CurrentServer also write it,
        ''' so a set through either one changes what ServerName and FrontendWebServer return.
        ''' </summary>
        Public Shared FrontEndServerName As String = ""
        Public Shared Property CurrentServerName() As String
            Get
                Return FrontEndServerName
            End Get
            Set(ByVal value As String)
                FrontEndServerName = value
            End Set
        End Property
        Public Shared Property CurrentServer() As String
            Get
                Return FrontEndServerName
            End Get
            Set(ByVal value As String)
                FrontEndServerName = value
            End Set
        End Property
        Public Shared ReadOnly Property FrontendWebServer() As String
            Get
                Return FrontEndServerName
            End Get
        End Property
        Public Shared ReadOnly Property ServerName() As String
            Get
                Return FrontEndServerName
            End Get
        End Property

        ''' <summary>
        ''' Both properties return the same folder, read again on each access.
        ''' </summary>
        Public Shared ReadOnly Property ConfigPath() As String
            Get
                Return AppCommon.AppDataPath
            End Get
        End Property
        Public Shared ReadOnly Property arkspPath() As String
            Get
                Return AppCommon.AppDataPath
            End Get
        End Property

        ''' <summary>
        ''' Every setting comes back through a ByRef parameter filled by AppCommon; this method only
        ''' forwards the path and the variables.
        ''' </summary>
        Public Shared Sub GetDomainSettings(ByVal path As String, ByRef server As String, ByRef authentication As String, ByRef sqlUser As String, ByRef sqlPassword As String, ByRef smtpServer As String, ByRef email As String, ByRef directoryServer As String, ByRef directoryOption As String, ByRef directoryUser As String, ByRef directoryPassword As String, ByRef truncationDays As Integer, ByRef lastTruncation As Date, ByRef truncationDisabled As Boolean)
            AppCommon.ReadServerSettingsFromXml(path, server, authentication, sqlUser, sqlPassword, smtpServer, email, directoryServer, directoryOption, directoryUser, directoryPassword, truncationDays, lastTruncation, truncationDisabled)
        End Sub

        Public Shared Sub GetADUserInfo(ByVal domain As String, ByVal user As String, ByVal password As String, ByVal name As String, ByVal sid As String, ByRef fullName As String, ByRef userName As String, ByRef title As String, ByRef company As String, ByRef failed As Boolean)
            ' The name values and failed come back through ByRef parameters set by AppCommon;
            ' domain, user and password are passed on as given.
            AppCommon.GetAdUserProperties(domain, user, password, name, sid, fullName, userName, title, company, failed)
        End Sub

        ''' <summary>Adds the display names of the members of the directory group with that SID to members.</summary>
        Public Shared Sub GetADGroupMembers(ByVal directoryServer As String, ByVal user As String, ByVal password As String, ByVal groupName As String, ByVal sid As String, ByRef members As List(Of String))
            ' Because members is ByRef, AppCommon can also replace the list the caller passed in.
            AppCommon.GetAdGroupMembers(directoryServer, user, password, groupName, sid, members)
        End Sub
    End Class

End Namespace
