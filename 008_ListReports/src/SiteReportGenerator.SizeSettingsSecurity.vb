' Computes sizes of SharePoint webs and writes per-web settings and security rows into the report
' table. CalculateSiteSize finds a size through the object model. It walks the top web's root
' folder and then every descendant web's folder tree, summing file lengths in bytes, partly in the
' shared _scale accumulator, before converting to megabytes. GetWebSizeFromDatabase instead builds
' a WebID filter for the web and all its descendants and sums document and version sizes directly
' in each content database. WriteSiteSettings and WriteSiteSecurity add one row per web, push it
' through the data adapter, and recurse into subwebs when the report scope is 1 or 2. Most methods
' log errors and carry on rather than throw, so a partial failure gives a smaller total or a
' partly filled row.
Imports System.Data.SqlClient
Imports Microsoft.SharePoint
Imports Microsoft.SharePoint.Administration
Imports Pelvera.Office.Application.Logging

Partial Public Class SiteReportGenerator
    Inherits ReportBase

    ''' <summary>
    ''' Function to Get the Web Size by fetching the RootFolder
    ''' <DevComments> Interated to Get the Subwebs and Sub Subwebs Size Also</DevComments>
    ''' </summary>
    Private Function CalculateSiteSize(ByVal siteUrl As String) As Double
        ' Decimal is used so Decimal.Round can give two places. It stays 0 if the site or web
        ' cannot be opened, so such failures report 0 instead of throwing.
        Dim valueToBeReturned As Decimal
        Dim rootFolder As SPFolder
        Dim folderSize As Double
        Dim web As SPWeb
        Dim site As SPSite = Nothing
        Dim subWebs As SPWebCollection
        web = Nothing
        rootFolder = Nothing
        subWebs = Nothing
        folderSize = 0
        Try
            ' _scale is the running byte total that AddRootFolderSize adds into for every subweb.
            ' It is shared across calls, so it must be zeroed before each site.
            Me._scale = 0
            site = New SPSite(siteUrl)
            web = site.OpenWeb()
            If Not web Is Nothing Then
                Try
                    rootFolder = web.RootFolder
                    If Not rootFolder Is Nothing Then
                        ' Adds the bytes of every file under the top web's root folder, through
                        ' all subfolders, into the local folderSize rather than into _scale.
                        AddFolderSize(rootFolder, folderSize)
                        ' 1048576 bytes per megabyte; for example 3,670,016 bytes gives 3.5.
                        valueToBeReturned = CDec(folderSize / 1048576)
                        If valueToBeReturned > 0 Then
                            valueToBeReturned = Decimal.Round(valueToBeReturned, 2)
                        End If
                    End If
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteReportCategory", "GetWebSize() - SPWeb.RootFolder", ex.Message & " - " & siteUrl)
                End Try
                Try
                    ' Reset again so _scale holds only the subweb totals that CloseSubWebs adds,
                    ' before folderSize is added to it below.
                    Me._scale = 0
                    subWebs = web.Webs
                    If Not subWebs Is Nothing Then
                        For Each subWeb As SPWeb In subWebs
                            Try
                                If Not subWeb Is Nothing Then
                                    ' Measures this direct subweb and all of its descendants into
                                    ' _scale, then closes it.
                                    CloseSubWebs(subWeb)
                                    subWeb.Close()
                                    subWeb = Nothing
                                End If
                            Catch exm As Exception
                                ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteReportCategory", "GetWebSize() - Web enumeration", exm.Message & " - " & Me._errorMessage)
                            End Try
                        Next
                    End If
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteReportCategory", "GetWebSize() - SPWeb.Webs", Err.Number & vbTab & Err.Description & vbTab & Me._errorMessage)
                End Try
                ' Combined total: for example a root folder of 5,242,880 bytes plus 1,048,576
                ' bytes from subwebs gives 6,291,456 bytes, which is 6 MB. This value replaces the
                ' one computed from the root folder alone.
                Me._scale = Me._scale + folderSize
                valueToBeReturned = CDec(Me._scale / 1048576)
                If valueToBeReturned > 0 Then
                    ' Decimal.Round with two places uses banker's rounding by default, so 1.235
                    ' becomes 1.24 and 1.245 also becomes 1.24.
                    valueToBeReturned = Decimal.Round(valueToBeReturned, 2)
                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteReportCategory", "GetWebSize()", ex.Message & " - " & siteUrl)
        Finally
            ' The web and site are released in Finally, so they are freed whether sizing succeeded
            ' or failed.
            If Not web Is Nothing Then
                web.Close()
                web.Dispose()
                web = Nothing
            End If
            If Not site Is Nothing Then site.Dispose()
            rootFolder = Nothing
            subWebs = Nothing
        End Try
        ' Returned as Double; it is 0 when the site or web could not be opened.
        CalculateSiteSize = CDbl(valueToBeReturned)
    End Function

    ''' <summary>
    ''' Function to Enumerate the Web for Getting the Web Size.
    ''' </summary>
    Private Sub CloseSubWebs(ByRef web As SPWeb)
        ' Resume Next lets a failure in one web be logged and skipped. Err.Clear before each
        ' checked call makes the following Err.Number test reflect only that call.
        On Error Resume Next
        Dim subWebs As SPWebCollection = Nothing
        Dim subWeb As SPWeb = Nothing
        If Not web Is Nothing Then
            Err.Clear()
            ' Adds this web's whole folder tree into _scale before descending, so the total builds
            ' up depth-first.
            AddRootFolderSize(web)
            Err.Clear()
            subWebs = web.Webs
            If Err.Number <> 0 Then
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteReportCategory", "EnumerateWeb() - SPWeb.Webs", Err.Number & vbTab & Err.Description & vbTab & Me._errorMessage)
                Err.Clear()
            ElseIf Not subWebs Is Nothing Then
                For Each subWeb In subWebs
                    ' Under Resume Next, an error raised while fetching the next item leaves Err
                    ' set. It is logged at the top of the following iteration and that item is
                    ' skipped.
                    If Err.Number <> 0 Then
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteReportCategory", "EnumerateWeb() - Web enumeration", Err.Number & vbTab & Err.Description & vbTab & Me._errorMessage)
                        Err.Clear()
                    ElseIf Not subWeb Is Nothing Then
                        ' Recursion reaches every level of nesting. Each child is closed right
                        ' after its subtree is measured, so at most one enumerated web per depth
                        ' stays open.
                        CloseSubWebs(subWeb)
                        subWeb.Close()
                        subWeb = Nothing
                    End If
                Next
            End If
        End If
        If Not subWebs Is Nothing Then
            subWebs = Nothing
        End If
        ' After a normal loop subWeb is already Nothing. This only closes a web left over when an
        ' error cut the loop body short.
        If Not subWeb Is Nothing Then
            subWeb.Close()
            subWeb.Dispose()
            subWeb = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Function to Enumerate the Folder for Getting the Web Size
    ''' </summary>
    Private Sub AddFolderSize(ByRef folder As SPFolder, ByRef size As Double)
        On Error Resume Next
        Dim subFolder As SPFolder = Nothing
        Dim subFolders As SPFolderCollection = Nothing
        If Not folder Is Nothing Then
            ' Counts the files directly in this folder first, then recurses into each subfolder
            ' with the same ByRef accumulator. The caller's variable (folderSize or _scale)
            ' therefore ends up holding the byte total of the whole tree.
            size = size + GetFolderFileSize(folder)
            Err.Clear()
            subFolders = folder.SubFolders
            ' If SubFolders cannot be read, the failure is logged with the folder name. This
            ' folder's files still count; only its subfolders are lost.
            If Err.Number <> 0 Then
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteReportCategory", "EnumerateFolder() - SPFolder.SubFolders", Err.Number & vbTab & Err.Description & vbTab & Me._errorMessage & " - " & folder.Name)
                Err.Clear()
            ElseIf Not subFolders Is Nothing Then
                If subFolders.Count > 0 Then
                    For Each subFolder In subFolders
                        If Err.Number <> 0 Then
                            ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteReportCategory", "EnumerateFolder() - Folder enumeration ", Err.Number & vbTab & Err.Description & vbTab & Me._errorMessage & " - " & folder.Name)
                            Err.Clear()
                        ElseIf Not subFolder Is Nothing Then
                            AddFolderSize(subFolder, size)
                            subFolder = Nothing
                        End If
                    Next
                End If
            End If
            If Not subFolders Is Nothing Then
                subFolders = Nothing
            End If
        End If
    End Sub

    ''' <summary>
    ''' Function to Get the Folder Size which we are getting in AddFolderSize()
    ''' </summary>
    Private Function GetFolderFileSize(ByRef folder As SPFolder) As Double
        ' Sums only the files directly in the folder, not in subfolders. It returns 0 for a
        ' Nothing folder or an unreadable Files collection.
        On Error Resume Next
        Dim totalSize As Double = 0
        If Not folder Is Nothing Then
            Dim file As SPFile = Nothing
            Dim files As SPFileCollection = Nothing
            file = Nothing
            Err.Clear()
            files = folder.Files
            If Err.Number <> 0 Then
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteReportCategory", "GetFolderSize() - SPFolder.Files", Err.Number & vbTab & Err.Description & vbTab & Me._errorMessage & " - " & folder.Name)
            ElseIf Not files Is Nothing Then
                For Each file In files
                    If Err.Number <> 0 Then
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteReportCategory", "GetFolderSize() - File enumeration", Err.Number & vbTab & Err.Description & vbTab & Me._errorMessage & " - " & folder.Name)
                        Err.Clear()
                    ElseIf Not file Is Nothing Then
                        ' Only files whose Exists is True are counted; SPFile.Length is in bytes.
                        If file.Exists = True Then
                            Err.Clear()
                            totalSize = totalSize + file.Length
                            ' A Length read that fails is logged with the folder and file name,
                            ' and that file adds nothing.
                            If Err.Number <> 0 Then
                                ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteReportCategory", "GetFolderSize() - SPFile.length", Err.Number & vbTab & Err.Description & vbTab & Me._errorMessage & " - " & folder.Name & " - " & file.Name)
                                Err.Clear()
                            End If
                        End If
                        file = Nothing
                    End If
                Next
            End If
            If Not files Is Nothing Then
                files = Nothing
            End If
        End If
        Return totalSize
    End Function

    ''' <summary>
    ''' Function to Get the size of the Web Through RootFolder Property
    ''' </summary>
    Private Sub AddRootFolderSize(ByRef web As SPWeb)
        On Error Resume Next
        Dim rootFolder As SPFolder = Nothing
        If Not web Is Nothing Then
            rootFolder = web.RootFolder
            If Err.Number <> 0 Then
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteReportCategory", "GetWebSizeThroughRootFolderProperty - SPWeb.RootFolder", Err.Number & vbTab & Err.Description & vbTab & Me._errorMessage)
            ElseIf Not rootFolder Is Nothing Then
                ' Subwebs add straight into _scale, unlike the top web in CalculateSiteSize, which
                ' is why that method must reset _scale before enumerating subwebs.
                AddFolderSize(rootFolder, Me._scale)
            End If
        End If
        If Not rootFolder Is Nothing Then
            rootFolder = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Returns megabytes for the web and its descendant webs, documents plus versions. The .0 in
    ''' Size/1048576.0 makes SQL return a fractional result instead of doing integer division.
    ''' </summary>
    Private Function GetWebSizeFromDatabase(ByVal web As SPWeb) As Decimal
        Dim scalarValue As Decimal
        Dim totalSize As Decimal = 0
        Dim docsQuery As String = ""
        Dim siteFilter As String = ""
        Dim connectionString As String = ""
        Dim versionsQuery As String = ""
        Dim command As SqlCommand = Nothing
        Dim connection As SqlConnection = Nothing
        Dim webApp As SPWebApplication = Nothing
        ' Any failure is logged with the web URL, and Resume Next continues at the statement after
        ' the failing one, so one bad database does not stop the rest.
        On Error GoTo ErrorHandler
        webApp = web.Site.WebApplication
        siteFilter = BuildSiteIdFilter(web)
        docsQuery = "Select sum(Size/1048576.0) from AllDocs where (" & siteFilter & ") and Size is not null and DeleteTransactionId=0x "
        ' Versions are limited to ids of matching AllDocs rows, so only versions of documents in
        ' this web tree are summed.
        versionsQuery = "SELECT sum(Size/1048576.0) FROM AllDocVersions WHERE DeleteTransactionId =0x and id IN (SELECT id FROM AllDocs WHERE (" & siteFilter & ") and DeleteTransactionId =0x and Size is not null)"
        If webApp.ContentDatabases.Count > 0 Then
            ' Every content database of the web application is queried, and the WebID filter picks
            ' out this tree's rows wherever they are. A database with no matching rows returns
            ' NULL and adds nothing.
            For Each contentDatabase As SPContentDatabase In webApp.ContentDatabases
                connectionString = contentDatabase.DatabaseConnectionString
                connection = New SqlConnection(connectionString)
                connection.Open()
                If Not connection Is Nothing And connection.State = ConnectionState.Open Then
                    ' Queries run only when BuildSiteIdFilter produced a filter; otherwise the
                    ' WHERE clause would be empty parentheses.
                    If Not String.IsNullOrEmpty(siteFilter) Then
                        command = New SqlCommand(docsQuery, connection)
                        ' ExecuteScalar is called twice, once for the DBNull test and once to read
                        ' the value, so the query runs twice per database.
                        If Not IsDBNull(command.ExecuteScalar) Then
                            scalarValue = CDec(command.ExecuteScalar)
                        End If
                        totalSize = totalSize + scalarValue
                        command.Dispose()
                        command = Nothing
                        totalSize = totalSize + GetVersionsSize(connection, versionsQuery)
                        ' Reset so that a NULL result in the next database does not re-add this
                        ' database's value.
                        scalarValue = 0
                    End If
                    connection.Close()
                    connection.Dispose()
                    connection = Nothing
                End If
                connectionString = ""
            Next
        End If
        docsQuery = ""
        siteFilter = ""
        Return totalSize
ErrorHandler:
        ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteReportCategory", "GetWebSizeFromContentDatabase()", Err.Number & vbTab & Err.Description, web.Url)
        Resume Next
    End Function

    ''' <summary>
    ''' Returns 0 when the scalar is NULL or the query fails, logging the failure. The command is
    ''' disposed in Finally, while the connection stays open for the caller to close.
    ''' </summary>
    Private Function GetVersionsSize(ByRef connection As SqlConnection, ByVal query As String) As Decimal
        Dim command As SqlCommand
        Dim versionsSize As Decimal
        versionsSize = 0
        command = Nothing
        Try
            command = New SqlCommand(query, connection)
            If Not IsDBNull(command.ExecuteScalar) Then
                versionsSize = CDec(command.ExecuteScalar)
            End If
            query = ""
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteReportCategory", "GetWebSizeForVersionsHistory()", ex.Message)
        Finally
            If command IsNot Nothing Then
                command.Dispose()
                command = Nothing
            End If
        End Try
        Return versionsSize
    End Function

    Private Function BuildSiteIdFilter(ByVal web As SPWeb) As String
        Dim sQuery As String = ""
        On Error GoTo ErrorHandler
        If Not web Is Nothing Then
            ' Builds an OR chain of WebID terms. With one subweb the result is "WebID='a' OR
            ' WebID='b' ", and with none it is "WebID='a' ".
            sQuery = sQuery & " WebID='" & web.ID.ToString & "' OR "
            If web.Webs.Count > 0 Then
                ' Appends the GUIDs of all descendant webs, at any depth.
                sQuery = GetSubSitesGUID(web, sQuery)
            End If
            sQuery = Trim(sQuery)
            If sQuery.StartsWith(",") Then
                sQuery.Remove(0, 1)
            End If
            ' Strips the trailing OR left by the last term. Each term ends in a quote, so only the
            ' connector can match.
            If sQuery.EndsWith("OR") Then
                sQuery = sQuery.Remove(sQuery.Length - 2, 2)
            End If
            web = Nothing
        End If
        Return sQuery
ErrorHandler:
        ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteReportCategory", "GetSiteGUIDs()", Err.Number & vbTab & Err.Description)
        Resume Next
    End Function

    Private Function GetSubSitesGUID(ByVal web As SPWeb, ByVal filter As String) As String
        Dim subWebs As SPWebCollection = Nothing
        Dim subWeb As SPWeb
        On Error GoTo ErrorHandler
        subWebs = web.Webs
        If Not subWebs Is Nothing Then
            If subWebs.Count > 0 Then
                For Each subWeb In subWebs
                    If Not subWeb Is Nothing Then

                        ' Each term ends in " OR " and is trimmed to "OR", which BuildSiteIdFilter
                        ' removes at the end.
                        filter = filter & " WebID='" & subWeb.ID.ToString & "' OR "
                        filter = Trim(filter)

                        'Added Recursive calling for Getting Subsites GUID 
                        If (subWeb.Webs.Count > 0) Then
                            ' Pre-order walk: a child's GUID is appended before those of its own
                            ' children.
                            filter = GetSubSitesGUID(subWeb, filter)
                        End If

                    End If
                    ' Each enumerated subweb is disposed after its subtree has been added.
                    subWeb.Dispose()
                Next
            End If
            subWebs = Nothing
        End If

        filter = Trim(filter)
        Return filter
ErrorHandler:
        ' Logs and resumes, so a failing subweb is skipped and the filter gathered so far is kept.
        ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteReportCategory", "GetSubSitesGUID()", Err.Number & vbTab & Err.Description)
        Resume Next
    End Function

    Private Sub WriteSiteSettings(ByVal web As SPWeb)
        On Error GoTo ErrorHandler
        If Not web Is Nothing Then
            ' Only webs for which ValidateSiteUrl returns True get a row or are descended into.
            If SharePointHelper.ValidateSiteUrl(web.Url, Me._includeSubsites, False) = True Then
                Dim row As DataRow = Nothing
                row = Me._reportTable.NewRow
                row("Web URL") = web.Url
                row("Web Title") = web.Title
                row("Description") = web.Description
                row("Time Zone") = web.RegionalSettings.TimeZone.Description
                row("Theme") = web.Theme.ToString
                row("Template") = web.WebTemplate
                row("Quick Launch Enabled") = web.QuickLaunchEnabled
                row("Tree View Enabled") = web.TreeViewEnabled
                row("RSS Enabled") = web.SyndicationEnabled
                Me._reportTable.Rows.Add(row)
                ' Update after each added row writes rows to the data source as they are
                ' collected, not at the end.
                Me._dataAdapter.Update(Me._reportTable)
                If row IsNot Nothing Then
                    row = Nothing
                End If
                ' Scope 3 covers only this web, so progress jumps to 100 once its single row is
                ' saved.
                If Me._reportScope = 3 Then
                    UpdateProgressStatus2("Retrieving " & Me.ReportName & " information for '" & IIf(web.Title.ToString <> "", web.Title, web.Url) & "'", 100)
                End If
                ' Scopes 1 and 2 recurse through the subwebs the current user can see; each call
                ' adds its own row and then descends.
                If Me._reportScope = 2 Or Me._reportScope = 1 Then
                    Dim subWebs As SPWebCollection = web.GetSubwebsForCurrentUser
                    For Each subWeb As SPWeb In subWebs
                        ' On cancellation the current subweb is disposed and this level exits.
                        ' Each enclosing level stops at its next iteration only if ShouldCancel
                        ' still returns True.
                        If ShouldCancel() = True Then subWeb.Dispose() : Exit Sub
                        If Me._totalCount > 0 Then
                            Me._processedCount = Me._processedCount + 1
                            ' For example, with _totalCount 8 and the fourth web processed,
                            ' progress is 50. The counter is shared across recursion levels, so
                            ' the percentage covers every web visited so far.
                            Me._progressPercent = Me._processedCount / Me._totalCount * 100
                        Else
                            ' With a total of 0, progress stays 0 instead of dividing by a zero
                            ' total.
                            Me._processedCount = Me._processedCount + 0
                            Me._progressPercent = 0
                        End If
                        UpdateProgressStatus2("Retrieving " & Me.ReportName & " information for '" & IIf(subWeb.Title.ToString <> "", subWeb.Title, subWeb.Url) & "'", Me._progressPercent)
                        CheckSitePermission2(subWeb)
                        WriteSiteSettings(subWeb)
                        subWeb.Dispose()
                    Next
                End If

            End If
        End If
        Exit Sub
ErrorHandler:
        ' Resume Next continues after the failing line, so a property that throws leaves its
        ' column unset while the row is still added.
        ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteReportCategory", "WriteSiteSettingsInfoIntoDB()", Err.Number & vbTab & Err.Description & vbTab & web.Url)
        Resume Next
    End Sub

    ''' <summary>
    ''' Function to collect security information in case of report type being security report
    ''' </summary>
    Private Sub WriteSiteSecurity(ByVal sWeb As SPWeb)
        On Error GoTo ErrorHandler
        If Not sWeb Is Nothing Then
            If SharePointHelper.ValidateSiteUrl(sWeb.Url, Me._includeSubsites, False) = True Then
                Dim dr As DataRow = Nothing
                Me._reportTable.NewRow()
                dr = Me._reportTable.NewRow

                If Me._reportScope = 3 Then
                    ' Progress for a scope 3 run is reported at 40 before the properties are read
                    ' and at 100 after the row is saved.
                    UpdateProgressStatus2("Retrieving " & Me.ReportName & " information for '" & IIf(sWeb.Title.ToString <> "", sWeb.Title, sWeb.Url) & "'", 40)
                End If
                'Following properties are widely used securitu categories
                dr("Web URL") = sWeb.Url
                dr("Web Title") = sWeb.Title
                dr("Allow Anonymous Access") = sWeb.AllowAnonymousAccess
                dr("Anonymous State") = sWeb.AnonymousState.ToString
                dr("Allow Unsafe Updates") = sWeb.AllowUnsafeUpdates
                dr("Authentication Mode") = sWeb.AuthenticationMode.ToString
                dr("Has External Security Provider") = sWeb.HasExternalSecurityProvider
                ' These two columns store the inverse of HasUniqueRoleAssignments and
                ' HasUniqueRoleDefinitions, so True means the web inherits them.
                dr("Inherits Role Assignments") = Not sWeb.HasUniqueRoleAssignments
                dr("Inherits Role Definitions") = Not sWeb.HasUniqueRoleDefinitions
                dr("Request Access Enabled") = sWeb.RequestAccessEnabled
                dr("Request Access E-Mail") = sWeb.RequestAccessEmail

                Me._reportTable.Rows.Add(dr)
                ' As in WriteSiteSettings, each row is pushed through the data adapter as soon as
                ' it is added.
                Me._dataAdapter.Update(Me._reportTable)
                If dr IsNot Nothing Then
                    dr = Nothing
                End If
                If Me._reportScope = 3 Then
                    UpdateProgressStatus2("Retrieving " & Me.ReportName & " information for '" & IIf(sWeb.Title.ToString <> "", sWeb.Title, sWeb.Url) & "'", 100)
                End If
                If Me._reportScope = 2 Or Me._reportScope = 1 Then
                    Dim subWebs As SPWebCollection = sWeb.GetSubwebsForCurrentUser
                    For Each web As SPWeb In subWebs
                        If ShouldCancel() = True Then web.Dispose() : Exit Sub
                        ' Here CheckSitePermission2 runs before the progress update, whereas
                        ' WriteSiteSettings calls it after.
                        CheckSitePermission2(web)
                        If Me._totalCount > 0 Then
                            Me._processedCount = Me._processedCount + 1
                            Me._progressPercent = Me._processedCount / Me._totalCount * 100
                        Else
                            Me._processedCount = Me._processedCount + 0
                            Me._progressPercent = 0
                        End If
                        UpdateProgressStatus2("Retrieving " & Me.ReportName & " information for '" & IIf(web.Title.ToString <> "", web.Title, web.Url) & "'", Me._progressPercent)
                        WriteSiteSecurity(web)
                        web.Dispose()
                    Next

                End If
            End If
        End If
        Exit Sub
ErrorHandler:
        ' Resume Next continues after the failing statement, so an unreadable security property
        ' leaves only its own column empty.
        ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteReportCategory", "WriteSiteSecurityInfoIntoDB()", Err.Number & vbTab & Err.Description & vbTab & sWeb.Url)
        Resume Next
    End Sub

End Class
