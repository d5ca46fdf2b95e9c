' Builds SharePoint site reports on content types with their columns, site columns, permission
' levels, and group and user permissions. Each Write method reads one web and, for report scopes 1
' and 2, recurses depth-first into the subwebs the current user can reach. Every row goes into the
' shared _reportTable and is pushed straight away through _dataAdapter, so the table must already
' hold the columns each method writes. Progress state in _totalCount, _processedCount and
' _progressPercent is shared across the recursion and reported through UpdateProgressStatus2, and
' ShouldCancel is polled to stop early. Permission rows come from matching the web's role
' assignments against its groups, its users and, for domain groups, the members returned by
' GetAccountType2, and AddPermissionRow writes each one.
Imports System.Data.SqlClient
Imports Pelvera.Office.Application.Logging
Imports Pelvera.ARKSP.Macro
Imports Pelvera.Office.Application.License
Imports Microsoft.SharePoint
Imports STSLogParser
Imports IISLog
Imports System.Web
Imports System.Xml


Partial Public Class SiteReportGenerator
    Inherits ReportBase

#Region " Variables "

    'Fields declared for counting the overall number of 
    'records and for storing the number of records 
    'that have already been processed.

    'Fields declared for data access.

    'Fields declared for storing variables.

#End Region

#Region " Site Category "

#Region " WriteSiteContentTypesInfoIntoDB "

    ''' <summary>
    ''' Gets Content types information for the site and subsites and 
    ''' write content types information into DB.
    ''' </summary>
    ''' <param name="currentWeb">site object for which the content 
    ''' type information needs to be obtained.</param>
    ''' <remarks></remarks>
    Private Sub WriteContentTypesInfo(ByVal currentWeb As SPWeb)

        ' Any runtime error jumps to ErrMsg, which logs it and resumes at the statement after the
        ' failing one. One bad content type or field therefore does not end the walk.
        On Error GoTo ErrMsg

        If Not currentWeb Is Nothing Then
            ' Webs rejected by ValidateSiteUrl are skipped together with all their subwebs,
            ' because the recursion sits inside this check.
            If SharePointHelper.ValidateSiteUrl(currentWeb.Url, Me._includeSubsites, False) Then

                Dim ContTypes As SPContentTypeCollection
                ContTypes = currentWeb.ContentTypes

                ' For scope 3 (current site only), progress is measured in content types of this
                ' web. Other scopes leave _totalCount as it is here.
                If Me._reportScope = 3 Then Me._totalCount = ContTypes.Count

                'Web information
                Dim wUrl As String = ""
                Dim wTitle As String = ""
                ' Url and Title are read once and reused for every row written for this web.
                wUrl = currentWeb.Url
                wTitle = currentWeb.Title

                Dim ct As SPContentType
                For Each ct In ContTypes
                    ' Returning on cancel also skips the subweb recursion below for this web.
                    If Me.ShouldCancel() Then
                        Return
                    End If

                    'If user selects only the current site.
                    If Me._reportScope = 3 Then
                        ' Percent is processed over total times 100, rounded by CInt. With 8
                        ' content types the first gives 12.5, which CInt rounds to 12, and the
                        ' fourth gives 50. The zero-total branch keeps a division by zero out of
                        ' CInt.
                        If Me._totalCount > 0 Then
                            Me._processedCount += 1
                            Me._progressPercent = CInt((Me._processedCount / Me._totalCount) * 100)
                        Else
                            Me._processedCount += 0
                            Me._progressPercent = 0
                        End If

                        'Raise progress changed event  for the current web
                        Me.UpdateProgressStatus2(("Retrieving " & Me.ReportName) & _
                                " information for '" & _
                                 CStr(IIf((Not currentWeb.Title.ToString() = ""), currentWeb.Title, currentWeb.Url)) & _
                                "'" & vbCrLf & "Content Type: " & _
                                ct.Name, _
                                 Me._progressPercent)
                    Else
                        'Raise progress changed event for the current web
                        Me.UpdateProgressStatus2(("Retrieving " & Me.ReportName) & " information for '" & _
                        CStr(IIf((Not currentWeb.Title.ToString() = ""), currentWeb.Title, currentWeb.Url)) & "'" & _
                                 vbCrLf & "Content Type: " & _
                                ct.Name, _
                                 Me._progressPercent)
                    End If


                    'Ignore hidden content type
                    If ct.Group.ToLower() <> "_hidden" Then

                        'Column references
                        Dim ColumnRefTitle As String = ""

                        Dim objField As SPField

                        Dim row As DataRow

                        ' One row is written per field of a content type whose group is not
                        ' "_hidden", and the group is lowercased first so the check ignores case.
                        ' The content type details repeat on each row, so 5 fields give 5 rows and
                        ' a content type with no fields gives none.
                        For Each objField In ct.Fields

                            row = Me._reportTable.NewRow()
                            row("Web URL") = wUrl
                            row("Web Title") = wTitle
                            row("Content Type") = ct.Name
                            row("Description") = ct.Description
                            row("Group") = ct.Group.ToString()
                            row("Document Template") = ct.DocumentTemplate
                            row("Document Template URL") = ct.DocumentTemplateUrl
                            row("Read Only") = ct.ReadOnly
                            ' Column References holds a single field title per row rather than a
                            ' joined list.
                            row("Column References") = objField.Title
                            row("Version") = ct.Version

                            Me._reportTable.Rows.Add(row)
                            ' Update runs after every Add so the new row reaches the database at
                            ' once. Rows saved by earlier Updates are already accepted, so each
                            ' call inserts only the latest row.
                            Me._dataAdapter.Update(Me._reportTable)

                            ' Clearing the variable only drops this local reference; the row stays
                            ' in _reportTable.
                            If Not row Is Nothing Then
                                row = Nothing
                            End If
                        Next

                    End If

                Next

                ' Only scopes 1 and 2 recurse, and scope 3 stops at this web.
                ' GetSubwebsForCurrentUser lists just the subwebs the current user may access.
                If Me._reportScope = 2 Or Me._reportScope = 1 Then

                    'if all sites or only subsites is selected
                    Dim tmpWeb As SPWebCollection
                    tmpWeb = currentWeb.GetSubwebsForCurrentUser()

                    Dim subWeb As SPWeb

                    'recursive call to get all other subsites
                    For Each subWeb In tmpWeb

                        ' A subweb taken from the collection is disposed here before returning on
                        ' cancel, and after its recursion below otherwise.
                        If Me.ShouldCancel() Then
                            subWeb.Dispose()
                            Return
                        End If

                        Me.CheckSitePermission2(subWeb)

                        ' For scopes 1 and 2, progress advances once per subweb visited, measured
                        ' against a _totalCount this method does not set for those scopes.
                        If Me._totalCount > 0 Then
                            Me._processedCount += 1
                            Me._progressPercent = CInt((Me._processedCount / Me._totalCount) * 100)
                        Else
                            Me._processedCount += 0
                            Me._progressPercent = 0
                        End If

                        'Raise progress changed event of the current subweb
                        Me.UpdateProgressStatus2(("Retrieving " & Me.ReportName) & " information for '" & CStr(IIf(Not subWeb.Title.ToString() = "", subWeb.Title, subWeb.Url)) & _
                        "'", Me._progressPercent)

                        ' The recursive call repeats every step for the subweb, including its own
                        ' subwebs, so the whole tree under the starting web is walked depth-first.
                        Me.WriteContentTypesInfo(subWeb)

                        subWeb.Dispose()
                    Next

                End If

            End If

        End If

        Exit Sub
ErrMsg:
        '    Raise Error
        ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteReportCategory", "WriteSiteContentTypesInfoIntoDB()", Err.Number & vbTab & Err.Description & vbTab & currentWeb.Url)

        ' The log entry carries the error number, text and web URL, and Resume Next then continues
        ' with the statement after the one that failed.
        Resume Next

    End Sub

#End Region

#Region " WriteSiteColumnsInfoIntoDB "

    ''' <summary>
    ''' Gets Site columns information for the site and subsites
    ''' </summary>
    ''' <param name="currentWeb">site object for which the site columns information needs to be obtained.</param>
    ''' <remarks></remarks>
    Private Sub WriteSiteColumnsInfo(ByVal currentWeb As SPWeb)
        ' This method uses Try/Catch rather than On Error. The first exception ends the remaining
        ' fields and subwebs of the web where it occurs, and only its message is logged. Recursive
        ' calls catch their own exceptions, so a parent web carries on with its next subweb.
        Try
            If Not currentWeb Is Nothing Then
                If SharePointHelper.ValidateSiteUrl(currentWeb.Url, Me._includeSubsites, False) Then

                    Dim currentFieldCollection As SPFieldCollection
                    currentFieldCollection = currentWeb.Fields

                    ' For scope 3, the total is the count of all fields of this web, including
                    ' those skipped below.
                    If Me._reportScope = 3 Then Me._totalCount = currentFieldCollection.Count

                    Dim field As SPField
                    Dim row As DataRow
                    ' Progress counts every field, but rows are written only for fields outside
                    ' the "_hidden" group (case-insensitive) that IsProperField2 accepts. With 40
                    ' fields of which 10 are skipped, the percent still reaches 100 at the last
                    ' field while 30 rows are written.
                    For Each field In currentFieldCollection

                        If Me.ShouldCancel() Then
                            Return
                        End If
                        'If user selects only the current site.
                        If Me._reportScope = 3 Then
                            If Me._totalCount > 0 Then
                                Me._processedCount += 1
                                Me._progressPercent = CInt((Me._processedCount / Me._totalCount) * 100)
                            Else
                                Me._processedCount += 0
                                Me._progressPercent = 0
                            End If

                        End If

                        'Ignore hidden system column
                        If field.Group.ToLower() <> "_hidden" Then

                            ' IsProperField2 is a further filter from SharePointHelper, applied
                            ' after the hidden-group check.
                            If SharePointHelper.IsProperField2(field) Then

                                row = Me._reportTable.NewRow
                                row.Item("Web URL") = currentWeb.Url
                                row.Item("Web Title") = currentWeb.Title
                                row.Item("Column Name") = field.Title
                                ' Type Internal Name is the SPFieldType enum name, and Type
                                ' Display Name is the friendly type text.
                                row.Item("Type Internal Name") = field.Type.ToString()
                                row.Item("Type Display Name") = field.TypeDisplayName.ToString()
                                row.Item("Group") = field.Group.ToString()
                                row.Item("Description") = field.Description
                                ' Required is stored as the Boolean's text, True or False, while
                                ' the three flags that follow are mapped to Yes or No.
                                row.Item("Required") = field.Required.ToString()
                                row.Item("Default Value") = field.DefaultValue
                                ' IIf evaluates both of its branches, which is harmless here
                                ' because both are string literals.
                                row.Item("Push Changes To Lists") = IIf(field.PushChangesToLists, "Yes", "No")
                                row.Item("ReadOnly Field") = IIf(field.ReadOnlyField, "Yes", "No")
                                row.Item("Used In Web Content Types") = IIf(field.UsedInWebContentTypes, "Yes", "No")
                                row.Item("Version") = field.Version

                                'Raise progress changed event
                                'of the current web
                                Me.UpdateProgressStatus2(("Retrieving " & Me.ReportName) & _
                                             " information for '" & _
                                             field.Title & _
                                             "' in '" & _
                                             currentWeb.Url & "'", _
                                             Me._progressPercent)

                                ' As in the content type report, the row is saved at once by the
                                ' Update that follows.
                                Me._reportTable.Rows.Add(row)
                                Me._dataAdapter.Update(Me._reportTable)

                                If Not row Is Nothing Then
                                    row = Nothing
                                End If
                            End If

                        End If

                    Next

                    ' Recursion into accessible subwebs happens only for scopes 1 and 2, with the
                    ' same dispose-on-cancel handling.
                    If Me._reportScope = 2 Or Me._reportScope = 1 Then

                        'if all sites or only subsites is selected
                        Dim tmpWeb As SPWebCollection
                        tmpWeb = currentWeb.GetSubwebsForCurrentUser()

                        Dim subWeb As SPWeb
                        For Each subWeb In tmpWeb
                            If Me.ShouldCancel() Then
                                subWeb.Dispose()
                                Return
                            End If

                            Me.CheckSitePermission2(subWeb)

                            If Me._totalCount > 0 Then
                                Me._processedCount += 1
                                Me._progressPercent = CInt((Me._processedCount / Me._totalCount) * 100)
                            Else
                                Me._processedCount += 0
                                Me._progressPercent = 0
                            End If

                            'Raise progress changed event of the current subweb
                            Me.UpdateProgressStatus2(("Retrieving " & Me.ReportName) & " information for '" & CStr(IIf(Not subWeb.Title.ToString() = "", subWeb.Title, subWeb.Url)) & _
                            "'", Me._progressPercent)

                            'Recursive call to get all other sub webs
                            Call Me.WriteSiteColumnsInfo(subWeb)

                            subWeb.Dispose()

                        Next
                        ' Only the collection reference is dropped here; each subweb was already
                        ' disposed inside the loop.
                        tmpWeb = Nothing
                    End If
                End If
            End If
        Catch ex As Exception
            ' The log holds just the exception message, without the web URL.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteReportCategory", "WriteSiteColumnsInfoIntoDB()", ex.Message)

        End Try

    End Sub

#End Region

#Region " WriteSitePermissionLevelsInfoIntoDB "

    ''' <summary>
    ''' Gets Site permission level details and write site permission level information into db.
    ''' </summary>
    ''' <param name="currentWeb">site object for which the site permission level information needs to be obtained.</param>
    ''' <remarks></remarks>
    Private Sub WritePermissionLevelsInfo(ByVal currentWeb As SPWeb)
        ' Errors are logged and execution resumes at the next statement, so a failing role
        ' definition still leaves later ones processed.
        On Error GoTo ErrMsg
        If Not currentWeb Is Nothing Then
            If SharePointHelper.ValidateSiteUrl(currentWeb.Url, Me._includeSubsites, False) Then

                'Retrieve RoleDefinitions
                Dim currentRoleDefinitions As SPRoleDefinitionCollection
                currentRoleDefinitions = currentWeb.RoleDefinitions

                ' For scope 3, progress is counted in role definitions (permission levels) of this
                ' web.
                If Me._reportScope = 3 Then Me._totalCount = currentRoleDefinitions.Count

                Dim roleDef As SPRoleDefinition
                Dim row As DataRow
                ' One row per permission level of the web. There is no ShouldCancel check in this
                ' loop; cancellation is seen only in the subweb loop below.
                For Each roleDef In currentRoleDefinitions
                    row = Me._reportTable.NewRow()
                    If Me._reportScope = 3 Then
                        'If user selects only the current site.
                        If Me._totalCount > 0 Then
                            Me._processedCount += 1
                            Me._progressPercent = CInt((Me._processedCount / Me._totalCount) * 100)
                        Else
                            Me._processedCount += 0
                            Me._progressPercent = 0
                        End If
                    End If

                    'Raise progress changed event of the current web
                    Me.UpdateProgressStatus2(("Retrieving " & Me.ReportName & _
                             " information of " & roleDef.Name & _
                             " for '" & CStr(IIf(Not currentWeb.Title.ToString() = "", currentWeb.Title, currentWeb.Url)) & _
                             "'"), Me._progressPercent)

                    row.Item("Web URL") = currentWeb.Url
                    row.Item("Web Title") = currentWeb.Title
                    row.Item("Permission Level") = roleDef.Name
                    row.Item("Description") = roleDef.Description
                    ' BasePermissions is a flags value, so ToString renders the combined
                    ' permission names as comma-separated text.
                    row.Item("Permissions") = roleDef.BasePermissions.ToString()
                    Me._reportTable.Rows.Add(row)
                    If Not row Is Nothing Then
                        row = Nothing
                    End If
                    ' The row was already added to the table before the variable was cleared, so
                    ' this Update still saves it.
                    Me._dataAdapter.Update(Me._reportTable)

                Next

                ' Scopes 1 and 2 recurse into accessible subwebs, disposing each one after its
                ' recursion or on cancel.
                If Me._reportScope = 2 Or Me._reportScope = 1 Then

                    'if all sites or only subsites is selected
                    Dim tmpWeb As SPWebCollection
                    tmpWeb = currentWeb.GetSubwebsForCurrentUser()

                    Dim subWeb As SPWeb
                    For Each subWeb In tmpWeb 'recursive

                        If Me.ShouldCancel() Then
                            subWeb.Dispose()
                            Return
                        End If

                        Me.CheckSitePermission2(subWeb)

                        If Me._totalCount > 0 Then
                            Me._processedCount += 1
                            Me._progressPercent = CInt((Me._processedCount / Me._totalCount) * 100)
                        Else
                            Me._processedCount += 0
                            Me._progressPercent = 0
                        End If


                            'Raise progress changed event of the current subweb
                            Me.UpdateProgressStatus2(("Retrieving " & Me.ReportName) & " information for '" & CStr(IIf(Not subWeb.Title.ToString() = "", subWeb.Title, subWeb.Url)) & _
                            "'", Me._progressPercent)
                            ' The recursive call writes the permission levels of the subweb and,
                            ' in turn, of its own subwebs.
                            Call Me.WritePermissionLevelsInfo(subWeb)

                            subWeb.Dispose()

                    Next
                End If

            End If
        End If
        Exit Sub
ErrMsg:
        ' The log holds the error number, text and web URL; Resume Next then continues after the
        ' failing statement.
        ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteReportCategory", "WriteSitePermissionLevelsInfoIntoDB()", Err.Number & vbTab & Err.Description & vbTab & currentWeb.Url)

        Resume Next

    End Sub

#End Region

#Region " WriteSitePermissionsInfoIntoDB "

    ''' <summary>
    ''' Gets the Site permission details for all the site and subsites
    ''' </summary>
    ''' <param name="currentWeb">site object for which the site permission information needs to be obtained.</param>
    ''' <remarks>
    ''' </remarks>
    Private Sub WriteSitePermissionsInfo(ByVal currentWeb As SPWeb)
        ' Errors are logged and skipped. A failure in one group or user therefore does not stop
        ' the rest of this web or its subwebs.
        On Error GoTo ErrMsg
        If Not currentWeb Is Nothing Then
            If SharePointHelper.ValidateSiteUrl(currentWeb.Url, Me._includeSubsites, False) Then

                Dim strPermissionLevel As String = ""
                Dim AccountType As String = ""

                ' Every group row uses this account type. The variable is reassigned per user in
                ' the second pass below.
                AccountType = "SharePoint group"

                'GET the group collection of the current web
                Dim grpcol As SPGroupCollection
                grpcol = currentWeb.Groups
                'LOOP through the collection
                Dim group As SPGroup
                ' First pass: for each SharePoint group of the web, find the role assignments
                ' whose member is that group and write one row per permission level bound to it.
                For Each group In grpcol
                    If Me.ShouldCancel() Then
                        Return
                    End If

                    'Get the users for each SPGroup
                    Dim grpUsers As SPUserCollection
                    grpUsers = group.Users

                    'If users exist for a group
                    If Not grpUsers Is Nothing And grpUsers.Count > 0 Then

                        Dim strUser As SPUser
                        For Each strUser In grpUsers
                            If Me.ShouldCancel() Then
                                Return
                            End If

                            'GET the role assignments for the current user
                            Dim roleAssgn As SPRoleAssignmentCollection
                            ' Role assignments are re-read for every user, but the match compares
                            ' only the group name, so each user of a group gets the same levels. A
                            ' group of 3 users bound to Contribute and Read yields 6 rows.
                            roleAssgn = currentWeb.RoleAssignments
                            Dim role As SPRoleAssignment

                            For Each role In roleAssgn
                                If Me.ShouldCancel() Then
                                    Return
                                End If

                                'Get the key for SPUserCollection from the SPMember
                                If group.Name.ToString() = role.Member.ToString() Then

                                    'get the rights for the group
                                    Dim rightsCol As SPRoleDefinitionBindingCollection
                                    rightsCol = role.RoleDefinitionBindings
                                    Dim elem As SPRoleDefinition

                                    For Each elem In rightsCol
                                        strPermissionLevel = ""
                                        strPermissionLevel = elem.Name.ToString()

                                         ' The user's login name goes into Members, and the group
                                         ' supplies the name, description and owner.
                                         Me.AddPermissionRow(currentWeb, strUser.LoginName, AccountType, strPermissionLevel, group)
                                    Next elem

                                End If
                            Next role

                        Next strUser

                    Else

                        'GET the role assignments for the current user
                        Dim roleAssgn As SPRoleAssignmentCollection
                        ' This is the empty-group branch, with the same matching as above but no
                        ' member name.
                        roleAssgn = currentWeb.RoleAssignments
                        Dim role As SPRoleAssignment

                        For Each role In roleAssgn
                            If Me.ShouldCancel() Then
                                Return
                            End If

                            'Get the key for SPUserCollection from the SPMember
                            If group.Name.ToString() = role.Member.ToString() Then

                                'get the rights for the group
                                Dim rightsCol As SPRoleDefinitionBindingCollection
                                rightsCol = role.RoleDefinitionBindings
                                Dim elem As SPRoleDefinition

                                For Each elem In rightsCol
                                    strPermissionLevel = ""
                                    strPermissionLevel = elem.Name.ToString()

                                    ' An empty member string records the group's levels without
                                    ' any member.
                                    Me.AddPermissionRow(currentWeb, "", AccountType, strPermissionLevel, group)
                                Next elem

                            End If
                        Next role

                    End If

                Next group

                'loop users
                Dim users As SPUserCollection
                ' Second pass: the web's user entries, each matched to role assignments by login
                ' name rather than through group membership.
                users = currentWeb.Users

                strPermissionLevel = ""

                Dim user As SPUser
                For Each user In users
                    If Me.ShouldCancel() Then
                        Return
                    End If

                    ' A fresh list is passed to GetAccountType2 for each user. For a domain group
                    ' it may be filled with directory members; otherwise it stays empty.
                    Dim lstUsers As New List(Of String)

                    'GET ACCOUNT TYPE
                    AccountType = Me.GetAccountType2(user, lstUsers)

                    ' With an empty list, whether for a plain user or a domain group whose members
                    ' were not resolved, one row is written per permission level of the account
                    ' itself.
                    If lstUsers.Count = 0 Then

                        'GET the role assignments for the current user
                        Dim roleAssgn As SPRoleAssignmentCollection
                        roleAssgn = currentWeb.RoleAssignments
                        Dim role As SPRoleAssignment

                        For Each role In roleAssgn
                            If Me.ShouldCancel() Then
                                Return
                            End If

                            'Get the key for SPUserCollection from the SPMember
                            If LCase(user.LoginName.ToString()) = LCase(role.Member.ToString()) Then

                                'get the rights for the group
                                Dim rightsCol As SPRoleDefinitionBindingCollection
                                ' The match lowercases both sides, so login names are compared
                                ' without regard to case.
                                rightsCol = role.RoleDefinitionBindings
                                Dim elem As SPRoleDefinition
                                For Each elem In rightsCol
                                    strPermissionLevel = ""
                                    strPermissionLevel = elem.Name

                                    ' User rows put the display name in Groups/Users and leave
                                    ' Members empty. bUser selects that layout, so no SPGroup is
                                    ' needed.
                                    Me.AddPermissionRow(currentWeb, user.Name, AccountType, strPermissionLevel, Nothing, True)
                                Next elem

                            End If
                        Next role

                    Else

                        ' For a resolved domain group, the group's own permission levels are
                        ' repeated once per directory member, with the member text in Members. A
                        ' group of 4 members bound to Read yields 4 rows.
                        For Each usr As Object In lstUsers
                            If Me.ShouldCancel() Then
                                Return
                            End If

                            'GET the role assignments for the current user
                            Dim roleAssgn As SPRoleAssignmentCollection
                            ' The match still uses the domain group's login name, not the
                            ' member's, so every member gets the group's levels.
                            roleAssgn = currentWeb.RoleAssignments
                            Dim role As SPRoleAssignment

                            For Each role In roleAssgn
                                If Me.ShouldCancel() Then
                                    Return
                                End If

                                'Get the key for SPUserCollection from the SPMember
                                If LCase(user.LoginName.ToString()) = LCase(role.Member.ToString()) Then

                                    'get the rights for the group
                                    Dim rightsCol As SPRoleDefinitionBindingCollection
                                    rightsCol = role.RoleDefinitionBindings
                                    Dim elem As SPRoleDefinition
                                    For Each elem In rightsCol
                                        strPermissionLevel = ""
                                        strPermissionLevel = elem.Name

                                        ' usr.ToString() supplies the member text recorded in the
                                        ' Members column.
                                        Me.AddPermissionRow(currentWeb, user.Name, AccountType, strPermissionLevel, Nothing, True, usr.ToString())
                                    Next elem

                                End If
                            Next role

                        Next

                        ' The list is built per user, so dropping it here only ends this user's
                        ' use of it.
                        lstUsers = Nothing

                    End If

                Next


                ' Scopes 1 and 2 repeat both passes for each accessible subweb, disposing it after
                ' its recursion or on cancel.
                If Me._reportScope = 2 Or Me._reportScope = 1 Then

                    'if all sites or only subsites is selected
                    Dim tmpWeb As SPWebCollection
                    tmpWeb = currentWeb.GetSubwebsForCurrentUser()

                    Dim subWeb As SPWeb

                    For Each subWeb In tmpWeb

                        If Me.ShouldCancel() Then
                            subWeb.Dispose()
                            Return
                        End If

                        Me.CheckSitePermission2(subWeb)

                        If Me._totalCount > 0 Then
                            Me._processedCount += 1
                            Me._progressPercent = CInt((Me._processedCount / Me._totalCount) * 100)
                        Else
                            Me._processedCount += 0
                            Me._progressPercent = 0
                        End If


                            'Raise progress changed event of the current subweb
                            Me.UpdateProgressStatus2(("Retrieving " & Me.ReportName) & " information for '" & CStr(IIf(Not subWeb.Title.ToString() = "", subWeb.Title, subWeb.Url)) & _
                            "'", Me._progressPercent)

                            'Recursive call to get all other sub webs
                            Call Me.WriteSitePermissionsInfo(subWeb)

                            subWeb.Dispose()

                    Next
                End If

            End If
        End If
        Exit Sub
ErrMsg:
        ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteReportCategory", "WriteSitePermissionsInfoIntoDB()", Err.Number & vbTab & Err.Description & vbTab & currentWeb.Url)

        ' Resume Next continues with the statement after the failing one, so the remaining groups,
        ' users or subwebs are still processed.
        Resume Next

    End Sub

    ''' <summary>
    ''' GET ACCOUNT TYPE
    ''' </summary>
    ''' <param name="user"></param>
    ''' <param name="lstUser"></param>
    ''' <returns>The account type of the user</returns>
    ''' <remarks></remarks>
    Private Function GetAccountType2(ByVal user As SPUser, ByRef lstUser As List(Of String)) As String

        ' Stays empty only if an exception is raised before either account type is assigned.
        Dim AccountType As String = ""

        Try
            ' Domain groups are reported as "AD group" and may have their members expanded into
            ' lstUser. Any other account is "User" with the list left untouched.
            If user.IsDomainGroup Then

                AccountType = "AD group"

                Dim ID As String = ""
                Dim Domain As String = ""
                Dim UserName As String = ""
                Dim Password As String = ""
                Dim Group As String = ""
                Dim ConnectionName As String = ""
                Dim ConnectionType As String = ""
                Dim Server As String = ""
                Dim Path As String = ""
                Dim LDAPQuery As String = ""
                Dim LDAPAttributes As String = ""
                Dim FetchType As Integer = 2
                Dim dtLastFetched As DateTime = #1/1/1111#
                Dim bIsEnabled As Boolean = False

                ' The settings come back through ByRef parameters. Of these, only ID, Domain,
                ' UserName and Password are used below.
                ReportSettings.ReportGlobals.GetDomainSettings(Group, ConnectionName, ConnectionType, Server, Path, LDAPQuery, LDAPAttributes, ID, Domain, UserName, Password, FetchType, dtLastFetched, bIsEnabled)

                ' When Domain holds this exact text, the stored credentials are cleared before the
                ' member lookup.
                If Domain = "Use currently logged on user" Then

                    UserName = ""
                    Password = ""

                End If
                ' Members are looked up only when the settings return a non-empty ID. Otherwise
                ' "AD group" is returned with an empty list, and the caller writes rows for the
                ' group account itself.
                If ID <> "" Then

                    Dim xmlDoc As New XmlDocument()
                    ' user.Xml is parsed to read the account's Sid attribute. If parsing fails or
                    ' the attribute is missing, the exception is caught below and the list is left
                    ' as it was.
                    xmlDoc.LoadXml(user.Xml)

                    If xmlDoc Is Nothing Then
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteReportCategory", "WriteSitePermissionsInfoIntoDB()", Err.Number & vbTab & Err.Description & vbTab & "Error in loading xml data")
                    Else
                        ' The Sid is taken from the attributes of the document's first node.
                        Dim sSID As String = xmlDoc.FirstChild.Attributes("Sid").Value.ToString()
                        ' GetADGroupMembers fills lstUser, which is the caller's list because it
                        ' is passed ByRef here and in the caller's call.
                        ReportSettings.ReportGlobals.GetADGroupMembers(ID, UserName, Password, user.Name, sSID, lstUser)
                    End If

                    xmlDoc = Nothing

                End If

            Else
                AccountType = "User"
            End If
        Catch ex As Exception
            ' The log holds the message and the user's name. The return value keeps whatever
            ' account type was assigned before the failure.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteReportCategory", "GetAccountType()", ex.Message & " - " & user.Name)
        End Try

        Return AccountType

    End Function

    ''' <summary>
    ''' Add permission information to the datatable for permission report
    ''' </summary>
    ''' <param name="currentWeb"></param>
    ''' <param name="strGroupUser"></param>
    ''' <param name="AccountType"></param>
    ''' <param name="Permissions"></param>
    ''' <param name="group"></param>
    ''' <param name="bUser"></param>
    ''' <param name="OwnerGroup"></param>
    ''' <remarks></remarks>
    Private Sub AddPermissionRow(ByVal currentWeb As SPWeb, ByVal strGroupUser As String, ByVal AccountType As String, ByVal Permissions As String, ByVal group As SPGroup, Optional ByVal bUser As Boolean = False, Optional ByVal OwnerGroup As String = "")

        ' Errors are logged and skipped. A failing column assignment leaves that column unset,
        ' while the row is still added and saved.
        On Error GoTo err_handler

        'Create new row and add information to data table
        Dim row As DataRow
        row = Me._reportTable.NewRow()

        row("Web URL") = currentWeb.Url
        row("Web Title") = currentWeb.Title

        ' User rows put the account name in Groups/Users and the optional member in Members, and
        ' leave Description and Group Owner unset. Group rows take name, description and owner
        ' from the SPGroup.
        If bUser = True Then
            row("Groups/Users") = strGroupUser
            ' OwnerGroup holds the directory member text for expanded domain groups and is empty
            ' otherwise.
            row("Members") = OwnerGroup
        Else
            ' When bUser is False, the group argument must be an SPGroup, since its name,
            ' description and owner are read here.
            row("Groups/Users") = group.Name
            row("Description") = group.Description
            ' The owner is stored as its ToString text.
            row("Group Owner") = group.Owner.ToString()
            row("Members") = strGroupUser
        End If

        row("Account Type") = AccountType
        row("Permission Levels") = Permissions
        ' The row is added before the local reference is cleared, and the Update below then saves
        ' it.
        Me._reportTable.Rows.Add(row)

        If Not row Is Nothing Then
            row = Nothing
        End If
        'Update the table from data table for updating
        Me._dataAdapter.Update(Me._reportTable)

        Exit Sub
err_handler:
        ' The log holds the error number, text and web URL, and Resume Next continues at the
        ' following statement.
        ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteReportCategory", "AddSitePermissionsToDatatable()", Err.Number & vbTab & Err.Description & vbTab & currentWeb.Url)

        Resume Next

    End Sub

#End Region


#End Region
End Class
