' Turns the SharePoint audit entries of one web into report rows for group creation and deletion,
' group membership changes, permission changes, permission inheritance changes and permission
' levels. Each of the five public routines follows the same path. It walks the supplied entries,
' checks for cancellation, advances the shared _processedCount and reports progress. It then
' parses the entry's event data as XML, fills a new row of the shared _reportTable, and pushes
' that row through the shared _dataAdapter. ReportName decides which event-data element fills the
' group and permission-level columns, and errors are never raised to the caller; they are logged
' after the steps each routine watches.
Imports System.Xml
Imports System.Data.SqlClient
Imports Microsoft.SharePoint
Imports Pelvera.Office.Application.Logging

Partial Public Class SiteReportGenerator
    Inherits ReportBase

#Region "Member Variables"

    ' Variable to Hold Audit Event Title 

#End Region

#Region "Write AuditInfo Into DB"

    ''' <summary>
    ''' This function loops thru the audit entries of a site for "Site groups created and deleted" 
    ''' and write the essestial data into the DB 
    ''' </summary>
    ''' <param name="pobjSite"></param>
    ''' <param name="AuditEntryValues"></param>
    Public Sub WriteSiteGroupCreatedAndDeletedAuditInfo(ByVal pobjSite As SPWeb, ByVal AuditEntryValues As SPAuditEntryCollection)

        ' Any failing statement is skipped and execution continues with the next one, so a skipped
        ' assignment leaves that column of the row unset; the Err.Clear and Err.Number pairs below
        ' decide which failures get logged.
        On Error Resume Next
        Dim objAuditEntryValue As SPAuditEntry
        ' One XmlDocument is created per call and reused for every entry, each successful LoadXml
        ' replacing its content.
        Dim xmlDocArguments As New XmlDocument
        Dim strModerator As String
        Dim collSiteUsers As SPUserCollection

        Call Err.Clear()
        ' This read comes before the Nothing check on pobjSite; under Resume Next a failure here
        ' only sets Err and leaves collSiteUsers as Nothing for the later user lookups.
        collSiteUsers = pobjSite.SiteUsers

        If (Err.Number) Then
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteReportCategory", "WriteSiteGroupCreatedandDeletedAuditInfoIntoDB() - Get User Name", Err.Number & vbTab & Err.Description & vbTab & pobjSite.Url)
        End If

        'Validating the site object value whether it is Nothing
        If Not pobjSite Is Nothing Then
            ' Each entry yields at most one row; entries whose EventData is Nothing still count
            ' toward progress but add no row.
            For Each objAuditEntryValue In AuditEntryValues

                ' Cancellation is checked before the entry is counted, and rows already sent to
                ' the database by earlier iterations stay stored.
                If ShouldCancel() Then
                    Exit Sub
                End If

                ' _processedCount and _totalCount are class fields shared by all five routines, so
                ' the percentage runs across every call in a report run and _totalCount has to be
                ' set before the first call. Example: the third of twelve entries gives 3 / 12 *
                ' 100 = 25, since / is floating division in Visual Basic.
                _processedCount = _processedCount + 1

                'Logging the Progress Messages
                UpdateProgressStatus2("Retrieving  audit details for site groups in '" & pobjSite.Title & "'", (_processedCount / _totalCount) * 100)

                If Not (objAuditEntryValue.EventData Is Nothing) Then

                    ' Err is cleared first so the check below reports only a LoadXml failure; the
                    ' row is still built and stored after such a failure.
                    Call Err.Clear()
                    'Loading an XML document with AuditEntryValue's EventData and added the tags to make it a well formed XML
                    xmlDocArguments.LoadXml("<xml>" & objAuditEntryValue.EventData & "</xml>")


                    If Err.Number Then
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteReportCategory", "WriteSiteGroupCreatedandDeletedAuditInfoIntoDB() - Load XML Document", Err.Number & vbTab & Err.Description & vbTab & pobjSite.Url)
                    End If

                    ' NewRow gives a row with the table's columns, but it only joins the table at
                    ' Rows.Add below.
                    Dim objNewRow As DataRow
                    objNewRow = _reportTable.NewRow()
                    objNewRow.Item("Web URL") = pobjSite.Url
                    objNewRow.Item("Web Title") = pobjSite.Title

                    ' ChildNodes(0) is the wrapping xml element, and the string indexer returns
                    ' its first child element of that name or Nothing when absent; reading
                    ' InnerText of Nothing then fails and Resume Next leaves the column empty.
                    If Not xmlDocArguments Is Nothing Then
                        'Checks whether Audit Event is Audit - Group Created 
                        If ReportName = "Audit - Group Created" Then
                            ' ReportName picks the column: "Audit - Group Created" takes the group
                            ' title, any other report name takes the id from the groupid element.
                            objNewRow.Item("Group Name") = xmlDocArguments.ChildNodes(0)("title").InnerText
                        Else
                            objNewRow.Item("Group ID") = xmlDocArguments.ChildNodes(0)("groupid").InnerText
                        End If

                    End If

                    Call Err.Clear()

                    ' SPAuditEntry.Occurred is kept in UTC; this converts it to the web's regional
                    ' time zone, and on failure the column stays empty and the error is logged.
                    objNewRow.Item("Occurred") = pobjSite.RegionalSettings.TimeZone.UTCToLocalTime(objAuditEntryValue.Occurred)


                    If Err.Number Then
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteReportCategory", "WriteSiteGroupCreatedandDeletedAuditInfoIntoDB() - Get Time", Err.Number & vbTab & Err.Description & vbTab & pobjSite.Url)
                    End If

                    ' The acting user's numeric id is turned into a string for the lookup in the
                    ' user collection read before the loop.
                    strModerator = SharePointHelper.GetUserById(collSiteUsers, CStr(objAuditEntryValue.UserId))

                    objNewRow.Item("Performed By") = strModerator

                    Call Err.Clear()
                    ' Rows.Add puts the row in the Added state, which is what the Update below
                    ' inserts.
                    _reportTable.Rows.Add(objNewRow)

                    If Not objNewRow Is Nothing Then
                        ' Only the local reference is cleared; the row itself remains in
                        ' _reportTable.
                        objNewRow = Nothing
                    End If

                    ' Update runs once per entry and sends every row still pending in the table; a
                    ' successful insert marks its row unchanged so the next call sends only the
                    ' new row, while a failed insert keeps its row pending and the next call tries
                    ' it again.
                    Call _dataAdapter.Update(_reportTable)

                    If Err.Number Then
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteReportCategory", "WriteSiteGroupCreatedandDeletedAuditInfoIntoDB() - Update Recordset", Err.Number & vbTab & Err.Description & vbTab & pobjSite.Url)
                    End If


                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' This function loops thru the audit entries of a site for "Site group member added and deleted" 
    ''' and write the essestial data into the DB
    ''' </summary>
    ''' <param name="pobjSite"></param>
    ''' <param name="AuditEntryValues"></param>
    Public Sub WriteSiteGroupMemberAddedAndDeletedAuditInfo(ByVal pobjSite As SPWeb, ByVal AuditEntryValues As SPAuditEntryCollection)

        ' Same flow as the group created and deleted routine, but each row names both the member
        ' affected and the group, each resolved from an id in the event data.
        On Error Resume Next
        Dim objAuditEntryValue As SPAuditEntry
        Dim xmlDocArguments As New XmlDocument
        Dim strModerator As String
        Dim collSiteUsers As SPUserCollection
        Dim collSiteGroup As SPGroupCollection
        Dim strGroupName As String

        Call Err.Clear()
        collSiteUsers = pobjSite.SiteUsers

        If (Err.Number) Then
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteReportCategory", "WriteSiteGroupMemberAddedandDeletedAuditInfoIntoDB() - Get User Name", Err.Number & vbTab & Err.Description & vbTab & pobjSite.Url)
        End If

        Call Err.Clear()
        ' The site group collection serves the groupid lookup below; a failure here is logged
        ' separately from the user collection and leaves collSiteGroup as Nothing.
        collSiteGroup = pobjSite.SiteGroups

        If (Err.Number) Then
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteReportCategory", "WriteSiteGroupMemberAddedandDeletedAuditInfoIntoDB() - Get Group Name", Err.Number & vbTab & Err.Description & vbTab & pobjSite.Url)
        End If

        'Validating the site object value whether it is Nothing
        If Not pobjSite Is Nothing Then

            For Each objAuditEntryValue In AuditEntryValues

                If ShouldCancel() Then
                    Exit Sub
                End If

                ' Counted into the same shared progress fields as the other routines.
                _processedCount = _processedCount + 1

                'Logging the Progress Messages
                UpdateProgressStatus2("Retrieving audit details for group members in '" & pobjSite.Title & "'", (_processedCount / _totalCount) * 100)

                If Not objAuditEntryValue.EventData Is Nothing Then

                    Call Err.Clear()
                    'Loading an XML document with AuditEntryValue's EventData and added the tags to make it a well formed XML
                    xmlDocArguments.LoadXml("<xml>" & objAuditEntryValue.EventData & "</xml>")

                    'Check Error  
                    If Err.Number Then
                        ' After a load failure the row is still built, with the URL and title
                        ' columns set.
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteReportCategory", "WriteSiteGroupMemberAddedandDeletedAuditInfoIntoDB() - Load XML Document", Err.Number & vbTab & Err.Description & vbTab & pobjSite.Url)
                    End If

                    Dim objNewRow As DataRow
                    ' Adds Row to the New Created DataTable 
                    objNewRow = _reportTable.NewRow()
                    objNewRow.Item("Web URL") = pobjSite.Url
                    objNewRow.Item("Web Title") = pobjSite.Title
                    ' Both the member (user element) and the group (groupid element) arrive as ids
                    ' and are turned into names through the collections read before the loop; a
                    ' missing element leaves its column empty.
                    If Not xmlDocArguments Is Nothing Then

                        'Retrieving the user from the InnerText of the 'user' node
                        objNewRow.Item("User Name") = SharePointHelper.GetUserById(collSiteUsers, xmlDocArguments.ChildNodes(0)("user").InnerText)

                        'Retrieving the group from the InnerText of the 'groupid' node
                        strGroupName = SharePointHelper.GetGroupById(collSiteGroup, xmlDocArguments.ChildNodes(0)("groupid").InnerText)
                        objNewRow.Item("Group Name") = strGroupName

                    End If

                    Call Err.Clear()

                    objNewRow.Item("Occurred") = pobjSite.RegionalSettings.TimeZone.UTCToLocalTime(objAuditEntryValue.Occurred)

                    If Err.Number Then
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteReportCategory", "WriteSiteGroupMemberAddedandDeletedAuditInfoIntoDB() - Get Time", Err.Number & vbTab & Err.Description & vbTab & pobjSite.Url)
                    End If

                    ' Performed By is the user who made the change, kept apart from the member
                    ' written to User Name.
                    strModerator = SharePointHelper.GetUserById(collSiteUsers, CStr(objAuditEntryValue.UserId))

                    objNewRow.Item("Performed By") = strModerator

                    Call Err.Clear()

                    _reportTable.Rows.Add(objNewRow)

                    If Not objNewRow Is Nothing Then
                        objNewRow = Nothing
                    End If

                    ' Sent per entry so rows written before a cancellation or a later failure are
                    ' already stored.
                    Call _dataAdapter.Update(_reportTable)

                    If Err.Number Then
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteReportCategory", "WriteSiteGroupMemberAddedandDeletedAuditInfoIntoDB() - Update Recordset", Err.Number & vbTab & Err.Description & vbTab & pobjSite.Url)
                    End If

                End If
            Next

        End If

    End Sub

    ''' <summary>
    ''' Add Audit Entries for Permissions Changed applied to lists/libraries/documents for a specific Site
    ''' </summary>
    ''' <param name="pobjSite"></param>
    ''' <param name="AuditEntryValues"></param>
    Public Sub WriteSitePermissionChangedAuditInfo(ByVal pobjSite As SPWeb, ByVal AuditEntryValues As SPAuditEntryCollection)

        ' Rows here carry the audited item's location and the principal whose permissions were
        ' changed.
        On Error Resume Next
        Dim objAuditEntryValue As SPAuditEntry
        Dim xmlDocArguments As New XmlDocument
        Dim strChangedBy As String
        Dim collSiteUsers As SPUserCollection
        Dim strPermissionPrincipalName As String = ""

        Call Err.Clear()
        ' A failure here is logged and leaves collSiteUsers as Nothing for the Performed By
        ' lookup.
        collSiteUsers = pobjSite.SiteUsers

        If (Err.Number) Then
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteReportCategory", "WriteSitePermissionChangedAuditInfoIntoDB() - Get User Name", Err.Number & vbTab & Err.Description & vbTab & pobjSite.Url)
        End If

        'Validating the site object value whether it is Nothing
        If Not pobjSite Is Nothing Then

            For Each objAuditEntryValue In AuditEntryValues

                If ShouldCancel() Then
                    Exit Sub
                End If

                _processedCount = _processedCount + 1

                'Logging the Progress Messages
                UpdateProgressStatus2("Retrieving permission changed audit details in '" & pobjSite.Title & "'", (_processedCount / _totalCount) * 100)

                If Not objAuditEntryValue.EventData Is Nothing Then

                    Call Err.Clear()
                    'Loading an XML document with AuditEntryValue's EventData and added the tags to make it a well formed XML
                    xmlDocArguments.LoadXml("<xml>" & objAuditEntryValue.EventData & "</xml>")

                    If (Err.Number) Then
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteReportCategory", "WriteSitePermissionChangedAuditInfoIntoDB() - Load XML Document", Err.Number & vbTab & Err.Description & vbTab & pobjSite.Url)
                    End If

                    Dim objNewRow As DataRow
                    objNewRow = _reportTable.NewRow()
                    objNewRow.Item("Web URL") = pobjSite.Url
                    objNewRow.Item("Web Title") = pobjSite.Title

                    ' The URL column is filled from the entry's DocLocation rather than from the
                    ' event data.
                    objNewRow.Item("URL") = objAuditEntryValue.DocLocation

                    strPermissionPrincipalName = ""
                    ' The principalid lookup receives the whole web rather than the user
                    ' collection read above, so it can resolve the id as either a group or a user.
                    If Not xmlDocArguments Is Nothing Then
                        'Retrieving the group or user from the InnerText of the 'principalid' node
                        strPermissionPrincipalName = SharePointHelper.GetGroupOrUsernameById(pobjSite, xmlDocArguments.ChildNodes(0)("principalid").InnerText)
                    End If
                    ' strPermissionPrincipalName is declared outside the loop. If the lookup above
                    ' is skipped by an error, an empty string is written here.
                    objNewRow.Item("Groups/Users") = strPermissionPrincipalName

                    Call Err.Clear()

                    objNewRow.Item("Occurred") = pobjSite.RegionalSettings.TimeZone.UTCToLocalTime(objAuditEntryValue.Occurred)

                    If (Err.Number) Then
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteReportCategory", "WriteSitePermissionChangedAuditInfoIntoDB() - Get Time", Err.Number & vbTab & Err.Description & vbTab & pobjSite.Url)
                    End If

                    ' The acting user is resolved through the user collection, unlike the
                    ' principal above.
                    strChangedBy = SharePointHelper.GetUserById(collSiteUsers, CStr(objAuditEntryValue.UserId))

                    objNewRow.Item("Performed By") = strChangedBy

                    Call Err.Clear()
                    _reportTable.Rows.Add(objNewRow)

                    If Not objNewRow Is Nothing Then
                        objNewRow = Nothing
                    End If

                    ' A failed insert is logged, and the row stays pending in the table for the
                    ' next Update.
                    Call _dataAdapter.Update(_reportTable)

                    If (Err.Number) Then
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteReportCategory", "WriteSitePermissionChangedAuditInfoIntoDB() - Update Recordset", Err.Number & vbTab & Err.Description & vbTab & pobjSite.Url)
                    End If

                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' This function loops thru the audit entries of a site for "Site permission inheritance stopped and inherited" 
    ''' and write the essestial data into the DB 
    ''' </summary>
    ''' <param name="pobjSite"></param>
    ''' <param name="AuditEntryValues"></param>
    Public Sub WriteSitePermissionInheritanceChangedAuditInfo(ByVal pobjSite As SPWeb, ByVal AuditEntryValues As SPAuditEntryCollection)

        ' Rows here record the kind of inheritance event and the URL taken from the event data.
        On Error Resume Next
        Dim objAuditEntryValue As SPAuditEntry
        Dim xmlDocArguments As New XmlDocument
        Dim strInheritedBy As String
        Dim collSiteUsers As SPUserCollection

        Call Err.Clear()
        collSiteUsers = pobjSite.SiteUsers

        If (Err.Number) Then
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteReportCategory", "WriteSitePermissionInheritanceChangedAuditInfoIntoDB() - Get User Name", Err.Number & vbTab & Err.Description & vbTab & pobjSite.Url)
        End If

        'Validating the site object value whether it is Nothing
        If Not pobjSite Is Nothing Then

            ' Of the five routines only this one calls Progress.SetWorking(False), once before the
            ' loop and only when _taskName is non-empty.
            If Not String.IsNullOrEmpty(_taskName) Then
                Progress.SetWorking(False)
            End If

            For Each objAuditEntryValue In AuditEntryValues

                If ShouldCancel() Then
                    Exit Sub
                End If

                _processedCount = _processedCount + 1

                'Logging the Progress Messages
                UpdateProgressStatus2("Retrieving permission inheritance changed audit details in '" & pobjSite.Title & "'", (_processedCount / _totalCount) * 100)

                If Not objAuditEntryValue.EventData Is Nothing Then

                    Call Err.Clear()
                    'Loading an XML document with AuditEntryValue's EventData and added the tags to make it a well formed XML
                    xmlDocArguments.LoadXml("<xml>" & objAuditEntryValue.EventData & "</xml>")

                    If (Err.Number) Then
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteReportCategory", "WriteSitePermissionInheritanceChangedAuditInfoIntoDB() - Load XML Document", Err.Number & vbTab & Err.Description & vbTab & pobjSite.Url)
                    End If

                    Dim objNewRow As DataRow
                    objNewRow = _reportTable.NewRow()
                    objNewRow.Item("Web URL") = pobjSite.Url
                    objNewRow.Item("Web Title") = pobjSite.Title
                    ' The numeric Event value is cast to SPAuditEventType so the column gets the
                    ' enum member name, letting one report tell the event kinds apart; a value
                    ' with no matching member is written as its number.
                    objNewRow.Item("Event Name") = CType(objAuditEntryValue.Event, Microsoft.SharePoint.SPAuditEventType).ToString
                    If Not xmlDocArguments Is Nothing Then
                        ' Unlike the permission-changed routine, the URL comes from the url
                        ' element of the event data rather than from DocLocation.
                        objNewRow.Item("URL") = xmlDocArguments.ChildNodes(0)("url").InnerText
                    End If

                    Call Err.Clear()

                    objNewRow.Item("Occurred") = pobjSite.RegionalSettings.TimeZone.UTCToLocalTime(objAuditEntryValue.Occurred)

                    If (Err.Number) Then
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteReportCategory", "WriteSitePermissionInheritanceChangedAuditInfoIntoDB() - Get Time", Err.Number & vbTab & Err.Description & vbTab & pobjSite.Url)
                    End If

                    ' The user who made the change is looked up by id in the web's user
                    ' collection.
                    strInheritedBy = SharePointHelper.GetUserById(collSiteUsers, CStr(objAuditEntryValue.UserId))

                    objNewRow.Item("Performed By") = strInheritedBy

                    Call Err.Clear()
                    _reportTable.Rows.Add(objNewRow)

                    If Not objNewRow Is Nothing Then
                        objNewRow = Nothing
                    End If

                    ' Each entry's row is sent before the next entry is read.
                    Call _dataAdapter.Update(_reportTable)

                    If (Err.Number) Then
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteReportCategory", "WriteSitePermissionInheritanceChangedAuditInfoIntoDB() - Update Recordset", Err.Number & vbTab & Err.Description & vbTab & pobjSite.Url)
                    End If

                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' This function loops thru the audit entries of a site for "Site permission level deleted" 
    ''' and write the essestial data into the DB
    ''' </summary>
    ''' <param name="pobjSite"></param>
    ''' <param name="AuditEntryValues"></param>
    Public Sub WriteSitePermissionLevelAuditInfo(ByVal pobjSite As SPWeb, ByVal AuditEntryValues As SPAuditEntryCollection)

        ' Rows here record a permission level by id or by name, depending on the report being
        ' built.
        On Error Resume Next
        Dim objAuditEntryValue As SPAuditEntry
        Dim xmlDocArguments As New XmlDocument
        Dim strDeletedBy As String
        Dim collSiteUsers As SPUserCollection

        Call Err.Clear()
        collSiteUsers = pobjSite.SiteUsers

        If (Err.Number) Then
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteReportCategory", "WriteSitePermissionLevelAuditInfoIntoDB() - Get User Name", Err.Number & vbTab & Err.Description & vbTab & pobjSite.Url)
        End If

        'Validating the site object value whether it is Nothing
        If Not pobjSite Is Nothing Then

            For Each objAuditEntryValue In AuditEntryValues

                If ShouldCancel() Then
                    Exit Sub
                End If

                _processedCount = _processedCount + 1

                'Logging the Progress Messages
                UpdateProgressStatus2("Retrieving audit details for permission levels in '" & pobjSite.Title & "'", (_processedCount / _totalCount) * 100)

                If Not objAuditEntryValue.EventData Is Nothing Then

                    Call Err.Clear()
                    'Loading an XML document with AuditEntryValue's EventData and added the tags to make it a well formed XML
                    xmlDocArguments.LoadXml("<xml>" & objAuditEntryValue.EventData & "</xml>")

                    If (Err.Number) Then
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteReportCategory", "WriteSitePermissionLevelAuditInfoIntoDB() - Load XML Document", Err.Number & vbTab & Err.Description & vbTab & pobjSite.Url)
                    End If

                    Dim objNewRow As DataRow
                    objNewRow = _reportTable.NewRow()
                    objNewRow.Item("Web URL") = pobjSite.Url
                    objNewRow.Item("Web Title") = pobjSite.Title

                    ' DocLocation of the audited entry fills URL directly.
                    objNewRow.Item("URL") = objAuditEntryValue.DocLocation

                    If Not xmlDocArguments Is Nothing Then
                        ' "Audit - Permission Level Deleted" writes the id element to Permission
                        ' Level ID; any other report name writes the name element to Permission
                        ' Level, so only one of the two columns is filled per row.
                        If ReportName = "Audit - Permission Level Deleted" Then
                            objNewRow.Item("Permission Level ID") = xmlDocArguments.ChildNodes(0)("id").InnerText
                        Else
                            objNewRow.Item("Permission Level") = xmlDocArguments.ChildNodes(0)("name").InnerText
                        End If
                    End If

                    Call Err.Clear()

                    objNewRow.Item("Occurred") = pobjSite.RegionalSettings.TimeZone.UTCToLocalTime(objAuditEntryValue.Occurred)


                    If (Err.Number) Then
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteReportCategory", "WriteSitePermissionLevelAuditInfoIntoDB() - Get Time", Err.Number & vbTab & Err.Description & vbTab & pobjSite.Url)
                    End If

                    ' The acting user is resolved by id in the same way as in the other routines.
                    strDeletedBy = SharePointHelper.GetUserById(collSiteUsers, CStr(objAuditEntryValue.UserId))

                    objNewRow.Item("Performed By") = strDeletedBy

                    Call Err.Clear()
                    _reportTable.Rows.Add(objNewRow)

                    If Not objNewRow Is Nothing Then
                        objNewRow = Nothing
                    End If

                    ' The insert runs per entry, and a failure is logged under the
                    ' update-recordset label below.
                    Call _dataAdapter.Update(_reportTable)

                    If (Err.Number) Then
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteReportCategory", "WriteSitePermissionLevelAuditInfoIntoDB() - Update Recordset", Err.Number & vbTab & Err.Description & vbTab & pobjSite.Url)
                    End If

                End If
            Next

        End If

    End Sub
#End Region

End Class
