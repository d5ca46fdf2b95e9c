' Collects per-web SharePoint data for the features and regional-settings reports, adding one
' DataTable row at a time and pushing each to SQL Server through _dataAdapter straight away.
' CollectWebFeatures and WriteRegionalSettings walk the web tree depth-first when _reportScope is
' 1 or 2. Before each child web they call CheckSitePermission2, which records missing rights in
' UserPermErrorTable. They also share the counters _processedCount, _percentComplete and
' _totalCount with the progress display, and they stop when ShouldCancel reports a cancellation.
' Errors are logged and skipped rather than raised, so one bad web or feature does not end the
' run. Helpers count webs, resolve template titles and test log files by date and header count.
Imports Microsoft.SharePoint
Imports Microsoft.SharePoint.Administration
Imports Pelvera.Office.Application.UI
Imports Pelvera.Office.Application.Logging
Imports System.IO
Imports System.Data.SqlClient

Partial Public Class SiteReportGenerator
    Inherits ReportBase
#Region "Private Variables Declarations"


#End Region





#Region "User Defined Functions"


    ''' <summary>
    ''' Loads the SiteFeatures report into the DB by iterating through the each and every web in its subweb
    ''' </summary>
    ''' <param name="siteWeb"></param>
    ''' <remarks></remarks>
    Private Sub CollectWebFeatures(ByVal siteWeb As SPWeb)
        ' A Nothing web adds no rows and walks no children.
        If Not siteWeb Is Nothing Then
            Dim spfcFeature As SPFeatureCollection
            Dim webUrl As String = ""
            Dim webTitle As String = ""
            ' URL and title are read in their own Try so that, if they fail, the features are
            ' still read and written with empty URL and title columns.
            Try
                webUrl = siteWeb.Url
                webTitle = siteWeb.Title
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteReportCategory", "GetSiteFeaturesFromWeb()", ex.Message)
            End Try
            Try
                spfcFeature = siteWeb.Features
                WriteFeatureRows(spfcFeature, webUrl, webTitle)
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteReportCategory", "GetSiteFeaturesFromWeb()", ex.Message & vbTab & siteWeb.Url)
            End Try
            ' Only scopes 1 and 2 descend into subwebs; any other value reports this web alone.
            If (_reportScope = 2 Or _reportScope = 1) Then
                Try
                    ' This returns only the direct children the current user can see; deeper
                    ' levels are reached because each child is passed back into this method.
                    Dim spwcWebcoll As SPWebCollection = siteWeb.GetSubwebsForCurrentUser
                    If Not spwcWebcoll Is Nothing Then
                        Try
                            Dim spwWeb As SPWeb
                            For Each spwWeb In spwcWebcoll
                                ' CheckSitePermission2 logs any missing rights, then closes and
                                ' disposes the web it is given before it returns.
                                CheckSitePermission2(spwWeb)
                                ' On cancel only this level returns; each enclosing level returns
                                ' when its own loop reaches ShouldCancel on its next child.
                                If ShouldCancel() = True Then
                                    spwWeb.Dispose()
                                    Return
                                End If
                                ' Percent is processed over total: with _totalCount 40, the 10th
                                ' child gives 10/40*100 = 25. The guard keeps a zero total from
                                ' reaching the division and holds progress at 0.
                                If _totalCount > 0 Then
                                    _processedCount = _processedCount + 1
                                    _percentComplete = CInt((CDbl(_processedCount) / CDbl(_totalCount)) * 100)
                                Else
                                    _processedCount = _processedCount + 0
                                    _percentComplete = 0
                                End If
                                ' IIf evaluates both branches; the label shows the title, or the
                                ' URL when the title is empty.
                                UpdateProgressStatus2("Retrieving " & ReportName & " information for '" & (IIf(spwWeb.Title.ToString() <> "", spwWeb.Title, spwWeb.Url)) & "'", _percentComplete)
                                ' Recursion is depth-first: this child's features and all of its
                                ' descendants are written before its next sibling.
                                CollectWebFeatures(spwWeb)
                                ' The child is disposed only after recursion, because its own
                                ' subwebs were enumerated from it.
                                spwWeb.Dispose()
                            Next
                        Catch ex As Exception
                            ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteReportCategory", "GetSiteFeaturesFromWeb()-get each child web in web collection", ex.Message & vbTab & siteWeb.Url)
                        End Try
                        spwcWebcoll = Nothing
                    End If


                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteReportCategory", "GetSiteFeaturesFromWeb()-get child webs: " & siteWeb.Url, ex.Message)
                End Try
            End If
        End If
    End Sub


    ''' <summary>
    ''' Writes the site Features info of the corresponding web into the SiteFeatures Table in the DB.
    ''' </summary>
    ''' <param name="sfcFeatures"></param>
    ''' <param name="strURL"></param>
    ''' <remarks></remarks>
    Private Sub WriteFeatureRows(ByVal sfcFeatures As SPFeatureCollection, ByRef strURL As String, ByRef strWebTitle As String)

        ' The SharePoint locale decides the language of titles and descriptions; if it cannot be
        ' read, nothing is written for this web and only a log line remains.
        Dim defLocaleId As Integer
        If SharePointHelper.TryGetLocaleId(defLocaleId) Then
            Dim defCulture As New System.Globalization.CultureInfo(defLocaleId)
            Try

                ' Each feature is handled inside its own Try blocks, so a failing feature loses
                ' only its own rows.
                For Each sfFeature As SPFeature In sfcFeatures
                    Try
                        Dim fdFeaturedef As Microsoft.SharePoint.Administration.SPFeatureDefinition
                        fdFeaturedef = sfFeature.Definition
                        Try
                            ' A feature with N activation dependencies yields N rows that differ
                            ' only in the dependency column; with 3 dependencies, 3 rows are
                            ' added. A feature without dependencies yields one row and leaves that
                            ' column unset.
                            If sfFeature.Definition.ActivationDependencies.Count > 0 Then
                                Dim sfdcActivationDepend As SPFeatureDependencyCollection
                                sfdcActivationDepend = fdFeaturedef.ActivationDependencies
                                If Not sfdcActivationDepend Is Nothing Then
                                    For Each sfdActivationDepend As SPFeatureDependency In sfdcActivationDepend
                                        Try
                                            Dim drNewRow As DataRow
                                            drNewRow = _reportTable.NewRow()
                                            drNewRow.Item("Web URL") = strURL
                                            drNewRow.Item("Web Title") = strWebTitle
                                            drNewRow.Item("Feature Name") = sfFeature.Definition.GetTitle(defCulture)
                                            drNewRow.Item("Feature Folder Name") = sfFeature.Definition.DisplayName
                                            drNewRow.Item("Description") = sfFeature.Definition.GetDescription(defCulture)
                                            Try
                                                ' The dependency's name is looked up among the
                                                ' farm's feature definitions by FeatureId; if the
                                                ' lookup fails, the row is still added without the
                                                ' name.
                                                drNewRow.Item("Action Dependency Feature") = sfFeature.Definition.Farm.FeatureDefinitions(sfdActivationDepend.FeatureId).DisplayName
                                            Catch ex As Exception
                                                ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteReportCategory", "WriteSiteFeatureInfoIntoDB()- get actionDependency name from farm", ex.Message)
                                            End Try
                                            drNewRow.Item("Hidden") = sfFeature.Definition.Hidden.ToString()
                                            _reportTable.Rows.Add(drNewRow)
                                            If drNewRow IsNot Nothing Then
                                                drNewRow = Nothing
                                            End If
                                            ' Update runs after every row, so each row reaches the
                                            ' database at once. Rows already sent are marked
                                            ' unchanged by the adapter, so later calls insert only
                                            ' the new row.
                                            _dataAdapter.Update(_reportTable)
                                        Catch ex As Exception
                                            ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteReportCategory", "WriteSiteFeatureInfoIntoDB()- add feature details into DB (dependency)", ex.Message)
                                        End Try
                                    Next
                                End If
                                sfdcActivationDepend = Nothing
                            Else
                                ' Same columns as the dependency branch, minus the dependency
                                ' name.
                                Try
                                    Dim drNewRow As DataRow
                                    drNewRow = _reportTable.NewRow()
                                    drNewRow.Item("Web URL") = strURL
                                    drNewRow.Item("Web Title") = strWebTitle
                                    drNewRow.Item("Feature Name") = sfFeature.Definition.GetTitle(defCulture)
                                    drNewRow.Item("Feature Folder Name") = sfFeature.Definition.DisplayName
                                    drNewRow.Item("Description") = sfFeature.Definition.GetDescription(defCulture)
                                    drNewRow.Item("Hidden") = sfFeature.Definition.Hidden.ToString()
                                    _reportTable.Rows.Add(drNewRow)
                                    If drNewRow IsNot Nothing Then
                                        drNewRow = Nothing
                                    End If
                                    _dataAdapter.Update(_reportTable)
                                Catch ex As Exception
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteReportCategory", "WriteSiteFeatureInfoIntoDB()- add feature details into DB", ex.Message)
                                End Try
                            End If
                        Catch ex As Exception
                            ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteReportCategory", "WriteSiteFeatureInfoIntoDB()- get actionDependencies", ex.Message)
                        End Try
                    Catch ex As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteReportCategory", "WriteSiteFeatureInfoIntoDB()- get featureDefinition", ex.Message)
                    End Try
                Next sfFeature
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteReportCategory", "WriteSiteFeatureInfoIntoDB()", ex.Message)
            End Try
        Else
            ' Logged once per web when the locale id is unavailable.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteReportCategory", "WriteSiteFeatureInfoIntoDB()", "Unable to gel SharePoint locale id")
        End If

    End Sub

    ''' <summary>
    ''' Loads the SiteRegionalSettings Report into the Db by picking the required attributes of SPWeb object of ever web and its subweb
    ''' </summary>
    ''' <param name="web"></param>
    ''' <remarks></remarks>
    Private Sub WriteRegionalSettings(ByVal web As SPWeb)
        ' Any failing statement below is logged by the handler at the end, and execution resumes
        ' at the next statement. A row can therefore be added with some columns unset, and the
        ' subweb walk still runs.
        On Error GoTo FillSitesDataError
        If Not web Is Nothing Then
            ' Only webs that pass ValidateSiteUrl, given _includeSubsites, get a row; their
            ' subwebs are still walked whatever the result.
            If SharePointHelper.ValidateSiteUrl(web.Url, _includeSubsites, False) Then
                Dim srs As RegionalSettingsInfo = Nothing
                srs = New RegionalSettingsInfo(web)
                If Not srs Is Nothing Then
                    Dim drNewRow As DataRow
                    drNewRow = _reportTable.NewRow()
                    drNewRow.Item("Web URL") = web.Url
                    drNewRow.Item("Web Title") = web.Title
                    drNewRow.Item("Locale") = srs.LocaleName
                    drNewRow.Item("Time Zone") = srs.TimeZoneName
                    drNewRow.Item("Calendar") = srs.CalendarName
                    drNewRow.Item("Alternate Calendar") = srs.AlternateCalendarName
                    drNewRow.Item("Work Days") = srs.WorkDays
                    drNewRow.Item("First Day of Week") = srs.FirstDayOfWeek
                    drNewRow.Item("First Week of Year") = srs.FirstWeekOfYear
                    drNewRow.Item("Start Time") = srs.WorkDayStart
                    drNewRow.Item("End Time") = srs.WorkDayEnd
                    drNewRow.Item("Time Format") = srs.TimeFormat
                    ' Progress is reported with the current _percentComplete; the counter is
                    ' advanced only in the subweb loop.
                    UpdateProgressStatus2("Retrieving " & ReportName & " information for '" & web.Url & "'", _percentComplete)
                    _reportTable.Rows.Add(drNewRow)
                    ' As with features, each row is pushed to the database as soon as it is added.
                    _dataAdapter.Update(_reportTable)
                    If drNewRow IsNot Nothing Then
                        drNewRow = Nothing
                    End If
                    srs = Nothing
                End If
            End If
            ' Same scope rule as the features walk: only 1 and 2 recurse.
            If ((_reportScope) = 2 Or (_reportScope = 1)) Then
                Dim listWebs As SPWebCollection = web.GetSubwebsForCurrentUser
                For Each wb As SPWeb In listWebs
                    ' Here cancellation is checked before the permission check, the reverse of the
                    ' order in CollectWebFeatures.
                    If ShouldCancel() = True Then
                        wb.Dispose()
                        Return
                    End If
                    ' Records missing rights for this child, then closes and disposes it.
                    CheckSitePermission2(wb)
                    If _totalCount > 0 Then
                        _processedCount = _processedCount + 1
                        _percentComplete = CInt((CDbl(_processedCount) / CDbl(_totalCount)) * 100)
                    Else
                        _processedCount = _processedCount + 0
                        _percentComplete = 0
                    End If
                    UpdateProgressStatus2("Retrieving " & ReportName & " information for '" & (IIf(wb.Title.ToString() <> "", wb.Title, wb.Url)) & "'", _percentComplete)
                    ' Depth-first: the child's row and all of its descendants come before its next
                    ' sibling.
                    WriteRegionalSettings(wb)
                    wb.Dispose()
                Next
                listWebs = Nothing
            End If
        End If
        Exit Sub
FillSitesDataError:
        ' Logs the error number, description and the URL of the web being processed.
        ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteReportCategory", "WriteSiteRegionalSettingsInfoIntoDB()", CType(Err.Number, String) & vbTab & Err.Description & vbTab & web.Url)
        Resume Next
    End Sub


    ''' <summary>
    ''' Cancels the processing of the Report
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="Cea"></param>
    ''' <remarks></remarks>
    Private Sub OnProcessCancel(ByVal sender As Object, ByVal Cea As ProcessCancelEventArgs) Handles ProcessStatusUpdater.ProcessCancel
        ' Cancellation is only recorded here and further cancel requests are turned off. The
        ' collectors stop only where they call ShouldCancel, between child webs.
        IsCanceled = True
        ProcessStatusUpdater.CanCancel = False
        Cea.Cancel = False
        ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteReportCategory", "processStatusUpdater_ProcessCancel()", "Data collection has been canceled by the user.")
    End Sub

    ''' <summary>
    ''' Begins the processing of the Report
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="Ev"></param>
    ''' <remarks></remarks>
    Private Sub OnProcessStart(ByVal sender As Object, ByVal Ev As ProcessStartEventArgs) Handles ProcessStatusUpdater.ProcessStart
        ' Cancel is enabled before the collection call so it can be requested while the report
        ' runs.
        ProcessStatusUpdater.CanCancel = True
        CollectSiteReportData2()
    End Sub

    Public Sub CheckSitePermission2(ByVal web As SPWeb)
        ' Errors are logged by the handler at the end, and execution resumes at the next
        ' statement.
        On Error GoTo PermissionError
        Dim messageDetails As String = ""

        ' ReportName chooses which rights are checked; a report name not listed in any Case gets
        ' no check, and no permission row is written.
        Select Case ReportName
            Case "Site People and Groups", "Site Permissions", "Web Pages", "Web Parts", "Site Summary", "Invited Users - Feature Status"

                ' Every failed check in a group sets the same full list of rights, so one missing
                ' right is enough to produce the whole message, whatever the order of checks.
                If web.DoesUserHavePermissions(SPBasePermissions.BrowseDirectories) = False Then
                    messageDetails = "- Browse Directories" & vbNewLine & "- View Pages" & vbNewLine & "- Manage Web Site"
                End If

                If web.DoesUserHavePermissions(SPBasePermissions.ViewPages) = False Then
                    messageDetails = "- Browse Directories" & vbNewLine & "- View Pages" & vbNewLine & "- Manage Web Site"
                End If

                If web.DoesUserHavePermissions(SPBasePermissions.ManageWeb) = False Then
                    messageDetails = "- Browse Directories" & vbNewLine & "- View Pages" & vbNewLine & "- Manage Web Site"
                End If

            ' These reports need only browse and view rights.
            Case "Alerts", _
                "Site Settings", "List Templates", "Site Content Types", "Site Security", "Site Permission Levels", _
                "Recycle Bin Summary", "Site Columns"

                If web.DoesUserHavePermissions(SPBasePermissions.BrowseDirectories) = False Then
                    messageDetails = "- Browse Directories" & vbNewLine & "- View Pages"
                End If

                If web.DoesUserHavePermissions(SPBasePermissions.ViewPages) = False Then
                    messageDetails = "- Browse Directories" & vbNewLine & "- View Pages"
                End If

            ' Usage and audit reports also need ManageWeb and ViewUsageData, so their message
            ' lists four rights.
            Case "Site Features", "Page Hits", "Site Visitors", "Site Hits Summary", _
                "Audit - Page Visits", _
                "Audit - Deleted Sites", "Audit - Deleted Lists", "Audit - Search", "Audit - Group Created", "Audit - Group Deleted", _
                "Audit - Group Member Added", "Audit - Group Member Deleted", "Audit - Permissions Changed", "Audit - Permission Inheritance Changed", _
                "Audit - Permission Level Added", "Audit - Permission Level Modified", "Audit - Permission Level Deleted", _
                "Page Hits - Monthly Usage", "Site Visitors - Monthly Usage", "Site Hits Summary - Monthly Usage"

                If web.DoesUserHavePermissions(SPBasePermissions.BrowseDirectories) = False Then
                    messageDetails = "- Browse Directories" & vbNewLine & "- View Pages" & vbNewLine & "- Manage Web Site" & vbNewLine & "- View Usage Data"
                End If

                If web.DoesUserHavePermissions(SPBasePermissions.ViewPages) = False Then
                    messageDetails = "- Browse Directories" & vbNewLine & "- View Pages" & vbNewLine & "- Manage Web Site" & vbNewLine & "- View Usage Data"
                End If

                If web.DoesUserHavePermissions(SPBasePermissions.ManageWeb) = False Then
                    messageDetails = "- Browse Directories" & vbNewLine & "- View Pages" & vbNewLine & "- Manage Web Site" & vbNewLine & "- View Usage Data"
                End If

                If web.DoesUserHavePermissions(SPBasePermissions.ViewUsageData) = False Then
                    messageDetails = "- Browse Directories" & vbNewLine & "- View Pages" & vbNewLine & "- Manage Web Site" & vbNewLine & "- View Usage Data"
                End If

        End Select

        ' A non-empty message sets the global error flag and adds one row to UserPermErrorTable.
        If Not messageDetails = "" Then

            Dim dtPermission As DataTable
            ErrorLog.ActiveErrorLogWriter.WriteToLog(messageDetails, "", "")
            ReportSettings.ReportGlobals.HasErrorOccurred = True

            ' SELECT * gives the command builder a schema to derive the insert command from. Fill
            ' loads the existing rows, but Update inserts only the one added below.
            Dim sqlDaNew As New SqlDataAdapter("SELECT * FROM UserPermErrorTable", Connection)
            If Not sqlDaNew Is Nothing Then
                Dim sqlCbNew As New SqlCommandBuilder(sqlDaNew)
                sqlDaNew.InsertCommand = sqlCbNew.GetInsertCommand()
                dtPermission = New DataTable()
                sqlDaNew.Fill(dtPermission)
                If Not dtPermission Is Nothing Then
                    Dim drPermission As DataRow
                    drPermission = dtPermission.NewRow()
                    drPermission.Item("Web Application") = web.Site.WebApplication.Name
                    drPermission.Item("Web URL") = web.Url
                    ' The resolution names the Windows account of the running process together
                    ' with the missing rights.
                    drPermission.Item("Resolution") = "Ensure '" & Environment.UserDomainName & "\" & Environment.UserName & "' has the following rights at web application level:" & vbNewLine & messageDetails


                    dtPermission.Rows.Add(drPermission)
                    If drPermission IsNot Nothing Then
                        drPermission = Nothing
                    End If
                    sqlDaNew.Update(dtPermission)
                    dtPermission.Dispose()
                    dtPermission = Nothing
                End If
                If sqlCbNew Is Nothing = False Then
                    sqlCbNew.Dispose()
                    sqlCbNew = Nothing
                End If
                sqlDaNew.Dispose()
                sqlDaNew = Nothing
            End If


            ' When subsites are included, a second log line adds the web's URL so the entries can
            ' be told apart.
            If _includeSubsites Then

                ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteReportCategory", "CheckSitePermission()", "Ensure '" & Environment.UserDomainName & "\" & Environment.UserName & "' has the following rights at web application level:" & vbNewLine & messageDetails & "(URL-" & web.Url & ")")

            End If

        End If
        ' The caller's web object is closed and disposed here, whether or not a right was missing.
        If Not web Is Nothing Then
            web.Close()
            web.Dispose()
            web = Nothing
        End If
        ' A full garbage collection is forced after each check.
        GC.Collect()

        Return
PermissionError:
        ' Logs the error number, description and URL, then resumes at the next statement.
        ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteReportCategory", "CheckSitePermission()", CType(Err.Number, String) & vbTab & Err.Description & vbTab & web.Url)
        Resume Next

    End Sub


    ''' <summary>
    ''' Gets the number of webs present in the web application.
    ''' </summary>
    ''' <param name="webapp"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CountAllWebs(ByVal webapp As SPWebApplication)
        ' Errors are skipped with no log entry; the function has no declared return type, so it
        ' returns Object.
        On Error GoTo ReadError

        Dim siteCol As SPSiteCollection = webapp.Sites
        Dim totalSitesCount As Integer = 0
        Dim site As SPSite
        For Each site In siteCol
            ' The result is the sum of AllWebs.Count over every site collection; site collections
            ' with 5 and 12 webs give 17.
            totalSitesCount = totalSitesCount + site.AllWebs.Count
            ' Each SPSite is disposed once it has been counted.
            site.Dispose()
        Next
        siteCol = Nothing
        CountAllWebs = totalSitesCount
        Exit Function
ReadError:
        Resume Next

    End Function

    ''' <summary>
    ''' Gets the Site Template of the given web.
    ''' </summary>
    ''' <param name="website"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetWebTemplateName(ByVal website As SPWeb) As String
        ' Templates are read for LCID 1033 only; the result is the title of the template whose
        ' name matches the web's template and configuration, and an empty string otherwise.
        Dim Webtemplt_Coll As SPWebTemplateCollection = website.Site.GetWebTemplates(1033)
        GetWebTemplateName = ""
        Dim Webtemplt As SPWebTemplate
        For Each Webtemplt In Webtemplt_Coll
            ' The key is template plus "#" plus configuration, such as "STS#0" for template "STS"
            ' and configuration 0. If several templates match, the last one wins.
            If website.WebTemplate.ToString & "#" & website.Configuration.ToString() = Webtemplt.Name Then
                GetWebTemplateName = Webtemplt.Title
            End If

        Next
        Webtemplt_Coll = Nothing
    End Function

    ''' <summary>
    ''' Exposes the Results list through a method.
    ''' </summary>
    Public Function GetResults2() As ArrayList
        Return Results
    End Function

    Public Sub SetResults2(ByVal value As ArrayList)
        Results = value
    End Sub

    ''' <summary>
    ''' Exposes the IsBusy flag through a method.
    ''' </summary>
    Public Function GetIsBusy() As Boolean
        Return IsBusy
    End Function

    Public Sub SetIsBusy(ByVal value As Boolean)
        IsBusy = value
    End Sub

    ''' <summary>
    ''' Decides whether a log file's last write time puts it in range. IIS logs use a retention
    ''' window counted in days back from today; other logs use the FirstDate..LastDate range. The
    ''' default and any error give False.
    ''' </summary>
    Private Function NeedToProcessLogFile3(ByVal filepath As String) As Boolean
        NeedToProcessLogFile3 = False
        Try

            If ReportSettings.ReportGlobals.IsIISLogFile Then
                If Not Me._includeSubsites Then
                    ' The retention override applies only when subsites are excluded, and it
                    ' writes to the LogRetentionDays field, so it persists for later calls.
                    If ReportSettings.ReportGlobals.UseNoOfDaysProcess Then
                        LogRetentionDays = ReportSettings.ReportGlobals.NoOfDaysProcess
                    End If
                End If

                Dim currentTime As DateTime = DateTime.UtcNow

                Dim currentTimeDate As DateTime = currentTime.Date

                Dim fileLastModifiedTime As DateTime = Directory.GetLastWriteTimeUtc(filepath)

                ' Whole UTC days are compared. Today the 10th, a file modified on the 3rd and
                ' retention 7: 7 >= 7 gives False. Modified on the 4th: 6 gives True.
                If currentTimeDate.Subtract(fileLastModifiedTime.Date).Days >= LogRetentionDays Then
                    Return False
                Else
                    Return True
                End If
            Else

                ' Both ends are inclusive and only the date part is compared; a date outside the
                ' range falls through to the default False.
                If Directory.GetLastWriteTimeUtc(filepath).Date >= ReportSettings.ReportGlobals.FirstDate And Directory.GetLastWriteTimeUtc(filepath).Date <= ReportSettings.ReportGlobals.LastDate Then
                    Return True
                End If

            End If
        Catch ex As Exception
            ' Logged with the Err number and description; the function then returns its default
            ' False.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteReportCategory", "NeedToProcessLogFile()", CType(Err.Number, String) & vbTab & Err.Description)
        End Try
    End Function


    ''' <summary>
    ''' Reads the whole file into memory and returns True only when it holds more than one header
    ''' block after filtering by GetUniqueHeaders. An empty file or an error returns False.
    ''' </summary>
    Private Function NeedToSplitLogFiles3(ByVal filepath As String, ByVal webApp As SPWebApplication) As Boolean
        Dim sarrLines() As String = New String() {}
        Dim sfltdStsHost() As String
        Dim sarrSpLogLines() As String = New String() {}
        NeedToSplitLogFiles3 = False
        Try
            sarrLines = File.ReadAllLines(filepath)

            If Not sarrLines Is Nothing And sarrLines.Length > 0 Then
                ' IsFieldsHeader selects the header lines from all lines.
                sfltdStsHost = Array.FindAll(sarrLines, AddressOf IsFieldsHeader)

                If sfltdStsHost.Length > 1 Then
                    ' GetUniqueHeaders fills sarrSpLogLines from the headers found; the result
                    ' depends on how many entries it leaves.
                    GetUniqueHeaders(sfltdStsHost, sarrSpLogLines)

                    If sarrSpLogLines.Length > 1 Then
                        NeedToSplitLogFiles3 = True
                    Else
                        NeedToSplitLogFiles3 = False
                    End If
                ElseIf sfltdStsHost.Length = 1 Then
                    NeedToSplitLogFiles3 = False
                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteReportCategory", "NeedToSplitLogFiles()", CType(Err.Number, String) & vbTab & Err.Description)
        Finally
            ' References are cleared on every path, including after an error.
            sarrLines = Nothing
            sfltdStsHost = Nothing
            sarrSpLogLines = Nothing
        End Try
    End Function
#End Region

End Class
