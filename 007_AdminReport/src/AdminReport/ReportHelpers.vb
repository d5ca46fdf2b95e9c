Imports Pelvera.Office.Application.Logging

Namespace AdminReport
Public Module ReportHelpers

    ''' <summary>
    ''' Every error-log entry from this module names this value as its source.
    ''' </summary>
    Private Const moduleName As String = "CommonFunctions"

#Region "Migration"

    ''' <summary>
    ''' Returns the .NET type name of one column, such as "System.String", or "" on any failure. It
    ''' opens a connection, loads the table with SELECT * and reads the type from the resulting
    ''' DataTable's column. If the column name isn't in the table, the DataColumnCollection indexer
    ''' gives Nothing, the .DataType access throws, and the catch logs it and leaves the result as
    ''' "".
    ''' </summary>
    Public Function GetColumnDataType(ByVal tableName As String, ByVal colName As String) As String
        Dim datType As String = ""
        Dim dtCollection As DataTable = Nothing
        Dim dbConn As SqlClient.SqlConnection = Nothing

        Try
            dbConn = DatabaseUtilities.OpenConnection2(AppCommon.AppPaths.DataFolder, False, "", "")
            If dbConn IsNot Nothing Then
                If dbConn.State = ConnectionState.Open Then
                    ' Doubling each "]" keeps the table name inside the bracket quoting, so a name
                    ' such as a]b becomes [a]]b].
                    dtCollection = DatabaseUtilities.QueryDataTable("SELECT * FROM [" & Replace(tableName, "]", "]]") & "]", dbConn, "")

                    ' A table with no columns skips the lookup and returns "".
                    If dtCollection.Columns.Count > 0 Then
                        datType = dtCollection.Columns(colName).DataType.ToString
                    End If
                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(moduleName, "GetDataType()", Err.Number & vbTab & Err.Description)
        Finally
            ' The table and connection are released in Finally so they are freed on both the
            ' success path and the logged-error path.
            If dtCollection IsNot Nothing Then
                dtCollection.Dispose()
                dtCollection = Nothing
            End If
            If dbConn IsNot Nothing Then
                dbConn.Close()
                dbConn.Dispose()
                dbConn = Nothing
            End If
        End Try

        Return datType
    End Function

#End Region


#Region "Migration - Get Fields"

#Region "Get Group By Fields"

    ''' <summary>
    ''' Returns the field that gives a report's URL scope: "Web Application", "Web URL" or "Document
    ''' URL". Names are matched exactly, and the audit names use two different dash characters
    ''' ("Audit - Search" and "Audit – Deleted Items"), so a caller must pass the same character.
    ''' Any name not listed, such as "Site Features", falls to Case Else and returns "".
    ''' </summary>
    Public Function GetReportUrlScope(ByVal reportName As String) As String
        Dim result As String = ""

        Select Case reportName
            Case "Page Visits", "Site Collection Summary", "Site Collection Features"
                result = "Web Application"

            Case "Site Permission Levels", "Last Deleted Items", "Site User Logon", "Alerts", "Site Users", "Site Permissions", "Web Pages", "Site Visitors", "List Templates", "Site Summary", "Site Group Settings", "Site Users", "Site Permissions", "Web Pages", "Site Visitors", "List Templates", "Site Summary", "Audit - Page Visits", "Audit - Deleted Sites", "Audit - Deleted Lists", "Audit - Search", "Audit - Group Created", "Audit - Group Deleted", "Audit - Group Member Added", "Audit - Group Member Deleted", "Audit - Permissions Changed", "Audit - Permission Inheritance Changed", "Audit - Permission Level Added", "Audit - Permission Level Modified", "Audit - Permission Level Deleted", "Invited Users - Feature Status"
                result = "Web URL"

            Case "List Summary", "List General Settings", "Site Collection Workflow Templates", "Newly Added Items", "Last Modified Items", "List Columns", "List Views", "File Types", "List Permissions", "List Hits", "List Item Summary", "List Item Security", "List Folders Security", "Checked Out Documents (Library only)", "Audit – Visited Items", "Audit – Updated Items", "Audit – Checked-In Items", "Audit – Checked-Out Items", "Audit – Deleted Items", "Audit – Restored Items", "Audit – Visited Items", "Audit – Updated Items", "Audit – Checked-In Items", "Audit – Checked-Out Items", "Audit – Deleted Items", "Audit – Restored Items", "Audit – Profile Changed", "Audit – Copied Items", "Audit – Renamed Items"
                result = "Web URL"

            Case "List Visits"
                result = "Web URL"
            Case "Version History (Library only)"
                result = "Document URL"
            Case "List Activity", "Site Activity", "List Transaction"
                result = "Web URL"

            Case "Site Security"
                result = "Web URL"
            Case "List Workflow Status - Completed", "List Workflow Status - In Progress", "List Workflow Status - Not Started", "List Workflow Status - Failed", "List Workflow Status - Error Occurred", "List Workflow Status - Canceled"
                result = "Web URL"
            Case Else
                result = ""
        End Select
        Return result
    End Function

#End Region

    ''' <summary>
    ''' Returns True for reports treated as audit style and False for any other name. The parameter
    ''' is ByRef but is only read, so the caller's string is never changed. "List Activity" appears
    ''' in both lists, and the first matching Case returns.
    ''' </summary>
    Public Function IsAuditStyleReport(ByRef reportName As String) As Boolean
        Select Case reportName
            Case "Site User Logon", "Audit - Page Visits", "Audit - Deleted Sites", "Audit - Deleted Lists", "Audit - Search", "Audit - Group Created", "Audit - Group Deleted", "Audit - Group Member Added", "Audit - Group Member Deleted", "Audit - Permissions Changed", "Audit - Permission Inheritance Changed", "Audit - Permission Level Added", "Audit - Permission Level Modified", "Audit - Permission Level Deleted", "List Activity"
                Return True
            Case "Last Deleted Items", "Newly Added Items", "Last Modified Items", "Checked Out Documents (Library only)", "List Hits", "List Visits", "Audit – Visited Items", "Audit – Updated Items", "Audit – Copied Items", "Audit – Renamed Items", "Audit – Checked-In Items", "Audit – Checked-Out Items", "Audit – Deleted Items", "Audit – Restored Items", "Audit – Profile Changed", "List Activity", "List Transaction"
                Return True
            Case "Page Visits"
                Return True
            Case Else
                Return False
        End Select
    End Function

    ''' <summary>
    ''' Only these six names count as activity reports. Matching is exact, so any variation in
    ''' spelling or dashes returns False.
    ''' </summary>
    Public Function IsActivityReport(ByVal reportName As String) As Boolean
        Select Case reportName
            Case "Last Deleted Items", "Newly Added Items", "Last Modified Items", "List Activity", "Site Activity", "List Transaction"
                Return True
            Case Else
                Return False
        End Select
    End Function

    ''' <summary>
    ''' An empty or Nothing name falls back to AppCommon.SelectedDomainName before matching. Only
    ''' the four "- Monthly Usage" names return True. Errors are logged and the result stays False.
    ''' </summary>
    Public Function IsMonthlyUsageReport(Optional ByVal reportName As String = "") As Boolean 'Detect if a report is a enhanced usage report
        Dim result As Boolean = False
        Try

            If String.IsNullOrEmpty(reportName) Then
                reportName = AppCommon.SelectedDomainName
            End If

            Select Case reportName
                Case "Page Hits - Monthly Usage", "Site Visitors - Monthly Usage", "Site Hits Summary - Monthly Usage", "List Hits - Monthly Usage"
                    result = True
            End Select

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(moduleName, "IsEnhancedSTSUsageReport()", ex.Message)
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Returns the pipe-separated headers for one of the four monthly usage reports, e.g. "List
    ''' Hits - Monthly Usage" gives Web URL|Web Title|List Name|Total Hits. An unknown name returns
    ''' "". The minimal "Web URL|Total Hits" list is returned only when an exception is caught.
    ''' </summary>
    Public Function GetUsageReportHeaders(ByVal reportName As String) As String 'Get field list of a usage STS report
        Dim result As String = ""
        Try

            ' Uses the same fallback to the selected name as IsMonthlyUsageReport, so both
            ' functions resolve an empty argument the same way.
            If String.IsNullOrEmpty(reportName) Then
                reportName = AppCommon.SelectedDomainName
            End If

            Select Case reportName
                Case "Page Hits - Monthly Usage"
                    result = "Web URL|Web Title|Page URL|Total Hits"
                    Exit Select
                Case "Site Visitors - Monthly Usage"
                    result = "Web URL|Web Title|User|Total Hits"
                    Exit Select
                Case "Site Hits Summary - Monthly Usage"
                    result = "Web URL|Web Title|Total Hits"
                    Exit Select
                Case "List Hits - Monthly Usage"
                    result = "Web URL|Web Title|List Name|Total Hits"
            End Select
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(moduleName, "IsEnhancedSTSUsageReport()", ex.Message)
            result = "Web URL|Total Hits"
        End Try

        Return result
    End Function

    ''' <summary>
    ''' Maps a usage-report header to a .NET type name. The five text fields give System.String and
    ''' "Last Accessed Date" gives System.DateTime. Any other name, including "Total Hits" and
    ''' unrecognised names, gives System.Int32.
    ''' </summary>
    Public Function GetReportFieldDataType(ByVal fieldName As String) As String 'Get data type of a usage STS report
        Dim result As String = ""
        Try
            If fieldName = "Web URL" Or fieldName = "Web Title" Or fieldName = "Page URL" Or fieldName = "User" Or fieldName = "List Name" Then
                result = "System.String"
            ElseIf fieldName = "Last Accessed Date" Then
                result = "System.DateTime"
            Else
                result = "System.Int32"
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(moduleName, "GetDataTypeOfSTSReportField()", ex.Message)
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Returns the pipe-separated grouping columns for a report, or "" for an unlisted name.
    ''' Callers can split the result on "|". isSite only affects "List Visits", where True adds a
    ''' leading "Web URL" column, giving five columns instead of four.
    ''' </summary>
    Public Function GetReportColumns(ByVal reportName As String, Optional ByVal isSite As Boolean = False) As String
        Dim result As String = ""

        Select Case reportName
            Case "Alerts"
                result = "Web URL|List URL|List Name|Owner"

            Case "Page Visits"
                result = "Web Application|Page URL|User|Visited Date"

            Case "Site Collection Summary"
                result = "Web Application|Primary Owner Name|Secondary Owner Name"

            Case "Site Users"
                result = "Web URL|Login Name"

            Case "Site Permissions"
                result = "Web URL|Groups/Users|Group Owner|Permission Levels|Members"

            Case "Invited Users - Feature Status"
                result = "Web URL|Account Display Name|Account Name|Account Type|Permission Levels"

            Case "Web Pages"
                result = "Web URL|Web Page Title|Web Part Title"

            Case "Site Visitors"
                result = "Web URL|User"

            Case "List Templates"
                result = "Web URL|List Template"

            Case "Site Summary"
                result = "Web URL|Author"

            Case "Site Group Settings"
                result = "Web URL|Group Name|Account Type|Permission Levels"

            Case "Audit - Page Visits", "Audit - Deleted Sites", "Audit - Deleted Lists", "Audit - Search", "Audit - Group Created", "Audit - Group Deleted", "Audit - Group Member Added", "Audit - Group Member Deleted", "Audit - Permissions Changed", "Audit - Permission Inheritance Changed", "Audit - Permission Level Added", "Audit - Permission Level Modified", "Audit - Permission Level Deleted"
                result = "Web URL|Occurred|Performed By"

            Case "List Summary", "List General Settings", "List Columns", "List Views", "File Types"
                result = "Web URL|Base Template|List Name"

            Case "List Permissions"
                result = "Web URL|Base Template|List Name|Groups/Users|Permission Levels"

            Case "List Hits"
                result = "Web URL|Last Accessed Day"

            Case "List Visits"
                ' For a site-level List Visits report, rows from several webs need the Web URL
                ' column to tell them apart. A list-level report starts at Item URL.
                If isSite Then
                    result = "Web URL|Item URL|Item Name|Visited By|Visited Date"
                Else
                    result = "Item URL|Item Name|Visited By|Visited Date"
                End If

            Case "List Item Summary"
                result = "Web URL|Base Template|List Name|Item Name|Created By|Created Date|Modified By|Modified Date"

            Case "List Item Security"
                result = "Web URL|Base Template|List Name|Groups/Users"

            Case "List Folders Security"
                result = "Web URL|Folder URL|Groups/Users"

            Case "Newly Added Items"
                result = "Web URL|Item URL|Created By - User Name|Created By - Display Name|Created Date"

            Case "Last Modified Items"
                result = "Web URL|Item URL|Modified By - User Name|Modified By - Display Name|Modified Date"

            Case "Last Deleted Items"
                result = "Web URL|Item URL|Deleted By - User Name|Deleted By - Display Name|Deleted Date"

            Case "Checked Out Documents (Library only)"
                result = "Web URL|Item URL|Created By|Created Date|Checked Out By|Checked Out Date"

            Case "Version History (Library only)"
                result = "Document URL|Created By|Created Date|Modified By|Modified Date"

            Case "Audit – Visited Items", "Audit – Copied Items", "Audit – Updated Items", "Audit – Checked-In Items", "Audit – Checked-Out Items", "Audit – Restored Items"
                result = "Web URL|Item Type|Item Name|Occurred|Performed By"

            Case "Audit – Deleted Items"
                result = "Web URL|Item Type|Occurred|Performed By"

            Case "Audit – Renamed Items", "Audit – Profile Changed"
                result = "Web URL|Occurred|Performed By"

            Case "Site Features"
                result = "Web URL|Feature Name|Feature Folder Name"

            Case "Web Application Features", "Site Collection Features"
                result = "Web Application|Feature Name|Feature Folder Name"

            Case "Site User Logon"
                result = "Web URL|User Name|Logon Date|Front-end Web Server|Client IP"

            Case "List Activity"
                result = "Web URL|List Name|First Activity Date|Last Activity Date"

            Case "Site Activity"
                result = "Web URL|First Activity Date|Last Activity Date"

            Case "List Transaction"
                result = "Web URL|Item URL|Item Name|Transaction|Transaction Date|Performed By - User Name|Performed By - Display Name"

            Case "Site Permission Levels"
                result = "Web URL|Permission Level"

            Case "Site Security"
                result = "Web URL|Allow Anonymous Access|Authentication Mode"

            Case "List Workflow Status - Completed", "List Workflow Status - In Progress", "List Workflow Status - Not Started", "List Workflow Status - Failed", "List Workflow Status - Error Occurred", "List Workflow Status - Canceled"
                result = "Web URL|List Name|Item URL|Workflow Name|Initiator|Started On|Last Run|Due Date"

            Case "List Workflow Settings"
                result = "Web URL|List Name|Workflow Name"

            Case Else
                result = ""

        End Select
        Return result
    End Function

#End Region

#Region "Get Fomatted Time"

    ''' <summary>
    ''' Converts text in the form "h:mm AM" or "hh:mm PM" to "HH:mm". Example: "1:05 PM" finds the
    ''' colon at 2 and the space at 5, so the hour is 1 and the minutes are read from "05 ". PM adds
    ''' 12, giving "13:05". "12:30 AM" gives "00:30". Any input that fails to parse returns "" after
    ''' logging.
    ''' </summary>
    Public Function ConvertTo24HourTime(ByVal inpStr As String) As String
        Dim time As String = ""
        Dim Ampm, strTime As String
        Dim ColON, Space, Hr, mins As Integer
        Try
            ColON = InStr(inpStr, ":") 'First Colon
            ' With no colon, ColON is 0 and Mid is asked for length -1. That throws, so the catch
            ' returns "".
            Hr = CInt(Mid(inpStr, 1, ColON - 1))
            Space = InStr(inpStr, " ") 'Space
            ' The length Space - ColON reaches the space itself. This relies on a space following
            ' the minutes.
            mins = CInt(Mid(inpStr, ColON + 1, Space - ColON))
            ' Only the last two characters are checked, and anything other than "pm" in any letter
            ' case is treated as AM.
            Ampm = Microsoft.VisualBasic.Right(inpStr, 2) 'AM or PM
            If LCase(Ampm) = "pm" Then
                If Hr < 12 Then
                    Hr = Hr + 12
                End If
            Else
                If Hr = 12 Then
                    Hr = Hr - 12
                End If
            End If
            ' The "0#" format pads to two digits, so hour 0 becomes "00" and 5 minutes becomes
            ' "05".
            time = Format(Hr, "0#") + ":" + Format(mins, "0#")

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(moduleName, "GetFormattedTime()", ex.Message)
            ConvertTo24HourTime = time
            Exit Function
        End Try
        Return time
    End Function

#End Region

    Public Function ConvertAdDistinguishedName(ByVal LDAP As Integer, ByVal UserName As String) As String
        ' On any runtime error the handler logs it and Resume Next continues after the failing
        ' statement. NewUName then keeps whatever it already held, usually the original name.
        On Error GoTo ErrHandler
        Dim NewUName As String = ""
        Dim arr As Object
        If UserName = "" Then
        Else
            If LDAP = 1 Then
                NewUName = UserName
                ' IndexOf > 0 needs a backslash after at least one character, so a leading "\"
                ' skips the split.
                If UserName.IndexOf("\") > 0 Then
                    arr = UserName.Split("\")
                    NewUName = "cn=" + arr(1) + ",dc=" + arr(0) & ",cn=admin"
                Else
                    ' IndexOf = 0 is true only when the string starts with ",cn=admin". Otherwise
                    ' the name is returned as given.
                    If UserName.IndexOf(",cn=admin") = 0 Then
                        NewUName = UserName & ",cn=admin"
                    Else
                        NewUName = UserName
                    End If
                End If
            ElseIf LDAP = 0 Then
                NewUName = UserName
                ' IndexOf <> 0 also holds when the text is absent (-1), so a plain "user1" reaches
                ' the split. Its single element makes arr(1) fail, and through the error handler
                ' the original name is returned.
                If UserName.IndexOf(",cn=admin") <> 0 Then
                    UserName = UserName.Replace(",cn=admin", "")
                    UserName = UserName.Replace("cn=", "")
                    UserName = UserName.Replace("dc=", "")
                    arr = UserName.Split(",")
                    NewUName = arr(1) & "\" & arr(0)
                Else
                    If UserName.IndexOf(",dc=") <> 0 Then
                        UserName = UserName.Replace(",cn=admin", "")
                        UserName = UserName.Replace("cn=", "")
                        UserName = UserName.Replace("dc=", "")
                        arr = UserName.Split(",")
                        NewUName = arr(1) & "\" & arr(0)
                    Else
                        NewUName = UserName
                    End If
                End If
            End If
        End If
        ConvertAdDistinguishedName = NewUName
        Exit Function
ErrHandler:
        ErrorLog.ActiveErrorLogWriter.WriteToLog("CommonFunctions", "GetUserNameinADORNTFormat()", Err.Number & vbTab & Err.Description)
        Resume Next
    End Function

    ''' <summary>
    ''' Returns True if inputString contains any of the ten listed characters, judged before any
    ''' replacement. When replaceFlag is True, each one is also replaced with "_" in the caller's
    ''' variable through ByRef. For example, "a/b:c" gives True and becomes "a_b_c". A Nothing input
    ''' throws on Contains, is logged, and returns False.
    ''' </summary>
    Public Function CheckOrReplaceFileSystemChars(ByRef inputString As String, ByVal replaceFlag As Boolean) As Boolean
        Dim specialChars() As String
        Dim i As Integer
        Dim bFlag As Boolean

        specialChars = {"/", "\", ":", "*", "?", """", ",", "<", ">", "|"}
        i = 0

        Try
            For i = 0 To UBound(specialChars)
                If inputString.Contains(specialChars(i)) Then
                    bFlag = True
                    Exit For
                End If
                ' Resetting to False after each miss is harmless because a hit exits the loop at
                ' once. The flag ends True only if some character matched.
                bFlag = False
            Next

            If replaceFlag Then
                For i = 0 To UBound(specialChars)
                    If inputString.Contains(specialChars(i)) Then
                        inputString = inputString.Replace(specialChars(i), "_")
                    End If
                Next
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("CommonFunctions", "CheckOrReplaceFSSpecialCharacters()", Err.Number.ToString, ex.Message & "-" & inputString)
        End Try
        Return bFlag
    End Function

    ''' <summary>
    ''' Works the same way as CheckOrReplaceFileSystemChars but with the six characters # { } % ~
    ''' &amp;. For example, "R&amp;D #1" returns True and, with replaceFlag, becomes "R_D _1".
    ''' </summary>
    Public Function CheckOrReplaceSharePointChars(ByRef inputString As String, ByVal replaceFlag As Boolean) As Boolean
        Dim specialChars() As String
        Dim i As Integer
        Dim bFlag As Boolean

        specialChars = {"#", "{", "}", "%", "~", "&"}
        i = 0

        Try
            For i = 0 To UBound(specialChars)
                If inputString.Contains(specialChars(i)) Then
                    bFlag = True
                    Exit For
                End If
                bFlag = False
            Next

            If replaceFlag Then
                For i = 0 To UBound(specialChars)
                    If inputString.Contains(specialChars(i)) Then
                        ' Each character is replaced everywhere it appears. The Contains check
                        ' only skips work, since Replace would leave the string unchanged anyway.
                        inputString = inputString.Replace(specialChars(i), "_")
                    End If
                Next
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("CommonFunctions", "CheckOrReplaceSPSpecialCharacters()", Err.Number.ToString, ex.Message & "-" & inputString)
        End Try
        Return bFlag
    End Function

End Module
End Namespace
