' Builds SharePoint report rows about site permissions, groups, alerts and list templates, and
' saves each row through the shared report table and data adapter as soon as it is filled. The
' permission, group and alert writers each handle one web, then call themselves on each subweb the
' current user can reach when the report scope is 1 or 2. Between webs they share the processed
' and total counters and the percent field to drive progress messages. The list template path
' starts from the web application behind the site URL and visits every web of every site
' collection. Each method logs failures and carries on with the next statement.
Imports Pelvera.Office.Application.Logging
Imports Microsoft.SharePoint.Utilities
Imports Microsoft.SharePoint.Administration
Imports System.Data.SqlClient
Imports Microsoft.SharePoint

Partial Public Class SiteReportGenerator
    Inherits ReportBase

    ''' <summary>
    ''' Last computed progress percentage, shared by every writer here; when a step does not
    ''' recompute it, the previous value is shown again.
    ''' </summary>
    Private _percentComplete As Integer

    ''' <summary>
    ''' Writes one row per pair of account and permission level bound on this web, covering groups
    ''' first and then users, and descends into subwebs for scope 1 or 2.
    ''' </summary>
    Private Sub WriteSiteInvitedUsersFeatureStatusInfoIntoDB(ByVal e As SPWeb)
        On Error GoTo ErrorHandler
        Dim Email As String = ""
        Dim PermissionLevels As String = ""
        Dim AccountType As String = ""
        ' A null web or a URL rejected by the validator stops this web and its subtree, since
        ' recursion happens only further down.
        If (e Is Nothing) Then Return
        If (Not SharePointHelper.ValidateSiteUrl(e.Url, _includeSubsites, False)) Then
            'Site URL Check
            Exit Sub
        End If
        ' Every row from the group loop below carries this account type; the user loop replaces it
        ' per user.
        AccountType = "SharePoint group"
        Dim groups As SPGroupCollection = e.Groups
        If Not groups Is Nothing AndAlso groups.Count > 0 Then
            For Each group As SPGroup In groups
                If ShouldCancel() Then Return
                ' A group matches an assignment when its name equals the member's string form
                ' exactly, case included; each role bound to that assignment becomes its own row.
                Dim PermissionsCollection As SPRoleAssignmentCollection = e.RoleAssignments
                For Each permission As SPRoleAssignment In PermissionsCollection
                    If ShouldCancel() Then Return
                    If group.Name.ToString = permission.Member.ToString Then
                        For Each permissionlevel As SPRoleDefinition In permission.RoleDefinitionBindings
                            PermissionLevels = ""
                            PermissionLevels = permissionlevel.Name.ToString
                            ' Groups pass an empty display name and email with IsUser False, so
                            ' the row takes its account columns from the group object.
                            AddSiteInvitedUsersFeatureStatusToDatatable(e, "", AccountType, PermissionLevels, group, "", False)
                        Next
                    End If
                Next
            Next
        End If

        groups = Nothing
        Dim users As SPUserCollection = e.Users
        PermissionLevels = ""
        If Not users Is Nothing AndAlso users.Count > 0 Then
            For Each user As SPUser In users
                If ShouldCancel() Then Return
                ' A fresh list for each user, filled by GetAccountType2 together with the account
                ' type it returns.
                Dim list As New List(Of String)
                AccountType = GetAccountType2(user, list)
                Email = user.LoginName
                ' Users are matched without regard to case by comparing the lower-cased login with
                ' the member's string form, so "DOMAIN\Ann" matches "domain\ann".
                If list.Count = 0 Then
                    Dim PermissionsCollection As SPRoleAssignmentCollection = e.RoleAssignments
                    For Each permission As SPRoleAssignment In PermissionsCollection
                        If ShouldCancel() Then Return
                        If LCase(user.LoginName.ToString) = LCase(permission.Member.ToString) Then
                            For Each permissionlevel As SPRoleDefinition In permission.RoleDefinitionBindings
                                PermissionLevels = ""
                                PermissionLevels = permissionlevel.Name
                                AddSiteInvitedUsersFeatureStatusToDatatable(e, user.Name, AccountType, PermissionLevels, Nothing, Email, True)
                            Next
                        End If
                    Next
                Else
                    ' This branch writes the same rows as the empty-list branch; the Exit For
                    ' below stops the loop after its first entry, so a user in three list entries
                    ' still gets each matching permission row only once.
                    For Each groupname As Object In list
                        If ShouldCancel() Then Return
                        Dim PermissionsCollection As SPRoleAssignmentCollection = e.RoleAssignments
                        For Each permission As SPRoleAssignment In PermissionsCollection
                            If ShouldCancel() Then Return
                            If LCase(user.LoginName.ToString) = LCase(permission.Member.ToString) Then
                                For Each permissionlevel As SPRoleDefinition In permission.RoleDefinitionBindings
                                    PermissionLevels = ""
                                    PermissionLevels = permissionlevel.Name
                                    AddSiteInvitedUsersFeatureStatusToDatatable(e, user.Name, AccountType, PermissionLevels, Nothing, Email, True)
                                Next
                            End If
                        Next
                        Exit For
                    Next
                    list = Nothing
                End If
            Next
        End If
        If (_reportScope = 2 Or _reportScope = 1) Then
            ' Only subwebs the current user can access are returned; each one is disposed after
            ' its subtree is written, and also before returning on cancel.
            Dim subwebs As Microsoft.SharePoint.SPWebCollection = e.GetSubwebsForCurrentUser
            For Each subweb As SPWeb In subwebs
                If ShouldCancel() Then subweb.Dispose() : Return

                CheckSitePermission2(subweb)
                ' Example: 3 processed of 8 total gives 37.5, which CInt rounds to the even value
                ' 38; with no total the percentage stays 0 and nothing is divided.
                If _totalCount > 0 Then
                    _processedCount += 1
                    _percentComplete = CInt(_processedCount / _totalCount * 100)
                Else
                    _processedCount += 0
                    _percentComplete = 0
                End If
                ' The progress label uses the subweb title, or its URL when the title is blank.
                UpdateProgressStatus2("Retrieving " & ReportName & " information for '" & IIf(subweb.Title.ToString <> "", subweb.Title, subweb.Url) & "'", _percentComplete)
                WriteSiteInvitedUsersFeatureStatusInfoIntoDB(subweb)
                subweb.Dispose()
            Next
            subwebs = Nothing
        End If
        Exit Sub
ErrorHandler:
        ' Logs the error number, description and web URL separated by tabs; Resume Next then
        ' continues with the following statement, so one failing group, user or subweb does not
        ' end the walk.
        ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteReportCategory", "WriteSiteInvitedUsersFeatureStatusInfoIntoDB()", Err.Number & vbTab & Err.Description & vbTab & e.Url)
        Resume Next
    End Sub

    ''' <summary>
    ''' IsUser chooses the name columns: for a user, the display name and the login passed as Email;
    ''' for a group, the group name in both columns.
    ''' </summary>
    Private Sub AddSiteInvitedUsersFeatureStatusToDatatable(ByVal e As SPWeb, ByVal DisplayName As String, ByVal AccountType As String, ByVal PermissionLevels As String, ByVal SiteGroupName As SPGroup, Optional ByVal Email As String = "", Optional ByVal IsUser As Boolean = False)
        On Error GoTo ErrorHandler
        Dim row As DataRow = _reportTable.NewRow
        row("Web URL") = e.Url
        row("Web Title") = e.Title
        If IsUser = True Then
            row("Account Display Name") = DisplayName
            row("Account Name") = Email
        Else
            row("Account Display Name") = SiteGroupName.Name
            row("Account Name") = SiteGroupName.Name
        End If
        row("Account Type") = AccountType
        row("Permission Levels") = PermissionLevels
        ' Feature ids looked up among the features activated on the web and on its site
        ' collection.
        Dim siteFeatureId As New Guid("0806D127-06E6-447a-980E-2E90B03101B8")
        Dim siteCollectionFeatureId As New Guid("8581A8A7-CF16-4770-AC54-260265DDB0B2")

        ' Only the root web reports the site collection feature; any other web always gets "No"
        ' there, even if its collection has it.
        If e.IsRootWeb Then
            Dim site As SPSite = e.Site
            If site.Features.Count > 0 Then
                ' The feature collection indexer gives Nothing when that feature is not activated,
                ' which maps to "No".
                If (Not site.Features(siteCollectionFeatureId) Is Nothing) Then
                    row("Enterprise Site Collection Features") = "Yes"
                Else
                    row("Enterprise Site Collection Features") = "No"
                End If
            Else
                row("Enterprise Site Collection Features") = "No"
            End If
        Else
            row("Enterprise Site Collection Features") = "No"
        End If

        If e.Features.Count > 0 Then
            If (Not e.Features(siteFeatureId) Is Nothing) Then
                row("Enterprise Site Features") = "Yes"
            Else
                row("Enterprise Site Features") = "No"
            End If
        Else
            row("Enterprise Site Features") = "No"
        End If
        siteFeatureId = Nothing
        siteCollectionFeatureId = Nothing
        ' Each row is added and then pushed through the adapter right away, so rows written before
        ' a cancel or an error are already stored.
        _reportTable.Rows.Add(row)
        If Not row Is Nothing Then row = Nothing
        _dataAdapter.Update(_reportTable)
        Exit Sub
ErrorHandler:
        ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteReportCategory", "AddSiteInvitedUsersFeatureStatusToDatatable()", Err.Number & vbTab & Err.Description & vbTab & e.Url)
        Resume Next
    End Sub

    ''' <summary>
    ''' Writes one row per SharePoint group on the web, with its membership settings and its
    ''' permission levels on this web joined by commas, then descends into subwebs for scope 1 or 2.
    ''' </summary>
    Private Sub WriteSiteGroupsandUsersInfoIntoDB(ByVal e As SPWeb)
        On Error GoTo ErrorHandler
        Dim PermissionLevels As String = ""
        Dim AccountType As String = ""
        If (e Is Nothing) Then Return
        If (Not SharePointHelper.ValidateSiteUrl(e.Url, _includeSubsites, False)) Then
            'Site URL Check
            Exit Sub
        End If
        AccountType = "SharePoint group"
        Dim groups As SPGroupCollection = e.Groups
        ' With scope 3 the progress total becomes this web's group count, so the percentage
        ' advances per group and not per subweb.
        If _reportScope = 3 Then _totalCount = groups.Count
        For Each group As SPGroup In groups
            Dim myRow As DataRow = _reportTable.NewRow
            If _reportScope = 3 Then
                If _totalCount > 0 Then
                    _processedCount += 1
                    _percentComplete = CInt(_processedCount / _totalCount * 100)
                Else
                    _processedCount += 0
                    _percentComplete = 0
                End If
                UpdateProgressStatus2("Retrieving " & ReportName & " information of " & group.Name & " for '" & IIf(e.Title.ToString <> "", e.Title, e.Url) & "'", _percentComplete)
            End If
            myRow("Web URL") = e.Url
            myRow("Web Title") = e.Title
            myRow("Group Name") = group.Name
            myRow("Account Type") = AccountType
            ' Stored as the opposite of unique role assignments: a web with its own assignments
            ' shows "False".
            myRow("Inherits Permission") = (Not e.HasUniqueRoleAssignments).ToString
            ' Mapping: members-only visibility shows "Group Members", otherwise "Everyone";
            ' members who cannot edit show "Group Owner", otherwise "Group Members".
            myRow("View Membership") = IIf(group.OnlyAllowMembersViewMembership = True, "Group Members", "Everyone")
            myRow("Edit Membership") = IIf(group.AllowMembersEditMembership = False, "Group Owner", "Group Members")
            myRow("Join/Leave Group") = group.AllowRequestToJoinLeave
            myRow("Auto Accept") = group.AutoAcceptRequestToJoinLeave

            Dim roleAssignments As SPRoleAssignmentCollection = e.RoleAssignments
            For Each assignment As SPRoleAssignment In roleAssignments
                If group.Name.ToString = assignment.Member.ToString Then
                    For Each definition As SPRoleDefinition In assignment.RoleDefinitionBindings
                        ' Levels build up with a trailing separator, for example "Full Control,
                        ' Read, ", and the next step cuts the last two characters to give "Full
                        ' Control, Read".
                        PermissionLevels = PermissionLevels & definition.Name.ToString & ", "
                    Next
                End If
            Next
            If PermissionLevels.EndsWith(", ") Then PermissionLevels = Mid(PermissionLevels, 1, Len(PermissionLevels) - 2)
            myRow("Permission Levels") = PermissionLevels
            _reportTable.Rows.Add(myRow)
            If Not myRow Is Nothing Then myRow = Nothing
            _dataAdapter.Update(_reportTable)
            ' Cleared after each group because the loop above appends to it.
            PermissionLevels = ""
        Next
        If _reportScope = 2 Or _reportScope = 1 Then
            Dim subwebs As SPWebCollection = e.GetSubwebsForCurrentUser
            For Each subweb As SPWeb In subwebs
                If ShouldCancel() Then subweb.Dispose() : Return
                CheckSitePermission2(subweb)
                If _totalCount > 0 Then
                    _processedCount += 1
                    _percentComplete = CInt(_processedCount / _totalCount * 100)
                Else
                    _processedCount += 0
                    _percentComplete = 0
                End If
                UpdateProgressStatus2("Retrieving " & ReportName & " information for '" & IIf(subweb.Title.ToString <> "", subweb.Title, subweb.Url) & "'", _percentComplete)
                WriteSiteGroupsandUsersInfoIntoDB(subweb)
                subweb.Dispose()
            Next
        End If
        Exit Sub
ErrorHandler:
        ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteReportCategory", "WriteSiteGroupsandUsersInfoIntoDB()", Err.Number & vbTab & Err.Description & vbTab & e.Url)
        Resume Next
    End Sub

    ''' <summary>
    ''' Writes one row per alert on the web, giving its schedule, owner, target, list, filter and
    ''' status, then descends into subwebs for scope 1 or 2.
    ''' </summary>
    Private Sub WriteSiteAlertsInfoIntoDB(ByVal e As SPWeb)
        On Error GoTo ErrorHandler
        Dim AlertEvent As String = ""
        Dim items As String = ""
        Dim listname As String = ""
        Dim Filter As Integer
        Dim PropertyBag As SPPropertyBag
        If (e Is Nothing) Then Return
        If (Not SharePointHelper.ValidateSiteUrl(e.Url, _includeSubsites, False)) Then
            'Site URL Check
            Exit Sub
        End If
        Dim AlertsCollection As SPAlertCollection = e.Alerts
        ' With scope 3 the total is this web's alert count; otherwise the message below repeats
        ' whatever percentage was computed last.
        If _reportScope = 3 Then _totalCount = AlertsCollection.Count
        For Each alert As SPAlert In AlertsCollection
            If _reportScope = 3 Then
                If _totalCount > 0 Then
                    _processedCount += 1
                    _percentComplete = CInt(_processedCount / _totalCount * 100)
                Else
                    _processedCount += 0
                    _percentComplete = 0
                End If
            End If
            UpdateProgressStatus2("Retrieving " & ReportName & " information for '" & alert.Title & "' in '" & e.Url & "'", _percentComplete)
            Dim row As DataRow = _reportTable.NewRow
            row("Web URL") = e.Url
            row("Web Title") = e.Title
            row("Alert Title") = alert.Title
            row("Alert Type") = alert.EventType.ToString
            row("Alert Frequency") = alert.AlertFrequency.ToString
            ' Weekly alerts record day and time, daily alerts only the time, and other frequencies
            ' leave both columns empty.
            If alert.AlertFrequency = SPAlertFrequency.Weekly Then
                row("Alert Day") = alert.AlertTime.DayOfWeek.ToString
                row("Alert Time") = alert.AlertTime.ToShortTimeString
            ElseIf alert.AlertFrequency = SPAlertFrequency.Daily Then
                row("Alert Time") = alert.AlertTime.ToShortTimeString
            End If
            If Not IsNothing(alert.User) Then
                AlertEvent = alert.User.ToString()
            Else
                AlertEvent = ""
            End If
            row("Owner") = AlertEvent
            ' List, item and custom alerts get a readable target; any other alert type leaves "Set
            ' for" empty.
            If alert.AlertType = SPAlertType.List Then
                row("Set for") = "SharePoint List or Document Library"
            ElseIf alert.AlertType = SPAlertType.Item Then
                row("Set for") = "SharePoint List Item"
            ElseIf alert.AlertType = SPAlertType.Custom Then
                row("Set for") = "Custom object"
            End If
            ' Only item alerts name an item; all others store an empty item name.
            If alert.AlertType = SPAlertType.Item Then
                items = alert.Item.Name
                row("Item Name") = items
            Else
                items = ""
                row("Item Name") = items
            End If
            row("List URL") = alert.List.RootFolder.ServerRelativeUrl
            listname = alert.List.Title
            row("List Name") = listname
            PropertyBag = alert.Properties
            Filter = 0
            ' A missing filterindex reads as Nothing, which CInt turns into 0 and so "Anything
            ' changes"; values above 3 leave the filter column empty.
            Filter = CInt(PropertyBag("filterindex"))
            If Filter = 0 Then
                row("Alert Filter") = "Anything changes"
            ElseIf Filter = 1 Then
                row("Alert Filter") = "Someone else changes a document"
            ElseIf Filter = 2 Then
                row("Alert Filter") = "Someone else changes a document created by me"
            ElseIf Filter = 3 Then
                row("Alert Filter") = "Someone else changes a document last modified by me"
            End If
            row("Email Recipient") = alert.User.Email
            row("Alert Status") = alert.Status.ToString
            _reportTable.Rows.Add(row)
            If Not row Is Nothing Then row = Nothing
            _dataAdapter.Update(_reportTable)
        Next

        If _reportScope = 2 Or _reportScope = 1 Then
            Dim subwebs As SPWebCollection = e.GetSubwebsForCurrentUser
            For Each subweb As SPWeb In subwebs
                If ShouldCancel() Then subweb.Dispose() : Return
                CheckSitePermission2(subweb)
                If _totalCount > 0 Then
                    _processedCount += 1
                    _percentComplete = CInt(_processedCount / _totalCount * 100)
                Else
                    _processedCount += 0
                    _percentComplete = 0
                End If
                UpdateProgressStatus2("Retrieving " & ReportName & " information for '" & IIf(subweb.Title.ToString <> "", subweb.Title, subweb.Url) & "'", _percentComplete)
                WriteSiteAlertsInfoIntoDB(subweb)
                subweb.Dispose()
            Next
        End If
        Exit Sub
ErrorHandler:
        ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteReportCategory", "WriteSiteAlertsInfoIntoDB()", Err.Number & vbTab & Err.Description & vbTab & e.Url)
        Resume Next
    End Sub

    ''' <summary>
    ''' Reports list templates for every web in every site collection of the web application that
    ''' contains the configured site URL, disposing each web and site once it is done.
    ''' </summary>
    Private Sub GetListTemplatesInformation()
        On Error GoTo ErrorHandler
        Dim web As SPWeb
        UpdateProgressStatus2("Retrieving details for '" + _siteUrl + "'", 0)
        ' If no web application is found for the URL, the method stops before any count or row is
        ' made.
        Dim webApplication As SPWebApplication = SPWebApplication.Lookup(New Uri(_siteUrl))
        If webApplication Is Nothing Then Exit Sub

        ' The total comes from counting every web in the application first, so the percentage
        ' reflects progress across all site collections.
        _totalCount = CInt(CountAllWebs(webApplication))
        Dim sites As SPSiteCollection = webApplication.Sites
        For Each site As SPSite In sites
            Dim webs As SPWebCollection = site.AllWebs
            For Each web In webs
                ' On cancel both the open web and its site are disposed before returning.
                If ShouldCancel() Then web.Dispose() : site.Dispose() : Return
                CheckSitePermission2(web)
                If _totalCount > 0 Then
                    _processedCount += 1
                Else
                    _processedCount += 0
                End If
                If Not String.IsNullOrEmpty(_taskName) Then Progress.SetWorking(False)
                UpdateProgressStatus2("Retrieving " & ReportName & " information for '" & IIf(web.Title.ToString <> "", web.Title, web.Url) & "'", CInt(_processedCount / _totalCount * 100))
                WriteListTemplatesInfoIntoDB(web)
                web.Dispose()
            Next
            site.Dispose()
        Next
        webApplication = Nothing
        Exit Sub
ErrorHandler:
        ' The log names the current web's URL when one has been reached, and the configured site
        ' URL before that.
        ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteReportCategory", "GetListTemplatesInformation()", Err.Number & vbTab & Err.Description & vbTab & If(web Is Nothing, _siteUrl, web.Url))
        Resume Next
    End Sub

    ''' <summary>
    ''' Writes one row for each list template available on the given web, one web at a time with no
    ''' recursion, since the caller already visits every web.
    ''' </summary>
    Private Sub WriteListTemplatesInfoIntoDB(e As SPWeb)
        On Error GoTo ErrorHandler
        Dim templates As SPListTemplateCollection = e.ListTemplates
        For Each template As SPListTemplate In templates
            Dim row As DataRow = _reportTable.NewRow
            row("Web URL") = e.Url
            row("Web Title") = e.Title
            row("List Template") = template.Name
            row("Internal Name") = template.InternalName
            row("Description") = template.Description
            row("Document Template") = template.DocumentTemplate
            row("Type") = template.Type.ToString
            row("Base Type") = template.BaseType.ToString
            row("Category Type") = template.CategoryType.ToString
            row("On Quick Launch") = template.OnQuickLaunch
            row("Is Custom Template") = template.IsCustomTemplate
            _reportTable.Rows.Add(row)
            If Not row Is Nothing Then row = Nothing
            _dataAdapter.Update(_reportTable)
        Next
        Exit Sub
ErrorHandler:
        ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteReportCategory", "WriteListTemplatesInfoIntoDB()", Err.Number & vbTab & Err.Description & vbTab & e.Url)
        Resume Next
    End Sub

End Class
