' Reads SharePoint's audit log for one list, limited to a single event type and a date window, and
' turns each audit entry into one row of the shared report table. Each row is sent to the data
' store through the report adapter as soon as it is added. The method depends on state shared with
' the rest of the class: _taskName, _daysBack, _reportName, _totalCount, _processedCount,
' _reportTable and _reportAdapter. Errors are handled with On Error Resume Next, using a clear,
' run, check and log pattern. A failure in setting up the audit query ends the method after
' logging, while a failure on a single entry is logged and the loop continues. _reportName decides
' which columns are filled, so the table must already have those columns.
Imports Pelvera.Office.Application
Imports Microsoft.SharePoint
Imports System.Data.SqlClient

Partial Public Class ListReportGenerator
    Inherits ReportBase

#Region "Private Variables"

#End Region


    'Gets the SharePoint List's audit information
    Public Sub GenerateReport(ByVal objWeb As SPWeb, ByVal objList As SPList, ByVal auditEventType As SPAuditEventType)

        ' Error Handler Line
        On Error Resume Next

        ' These start as Nothing so that the Is Nothing checks further down can tell an assignment
        ' that was skipped by Resume Next apart from a real result.
        Dim objAuditQuery As SPAuditQuery = Nothing
        Dim objAuditEntryCollection As SPAuditEntryCollection = Nothing
        Dim objAuditEntry As SPAuditEntry = Nothing
        Dim objAuditInfo As SPAudit = Nothing
        Dim datEndDate As DateTime
        Dim datStartDate As DateTime
        Dim objUserCollection As SPUserCollection
        Dim rowRecordsetRow As DataRow
        Dim userDisplayName As String
        Dim userFullName As String
        Dim usaDesignation As String
        Dim usaCompany As String
        ' One XmlDocument is reused for every entry, and it is never Nothing after this line, so
        ' the XmlDoc Is Nothing checks below always pass.
        Dim XmlDoc As New System.Xml.XmlDocument
        ' Apart from being passed to FillUserDetails, this flag is only read in this method. While
        ' it is False, the visited-items branch fills the user detail columns.
        Dim boolNeedUserDetails As Boolean
        Dim objuser As SPUser
        Dim itemId As System.Guid
        Dim listitem As SPListItem
        Dim folder As SPFolder
        Dim item As SPListItem
        Dim currentweb As SPWeb
        Dim siteID As System.Guid
        Dim objSite As SPSite
        Dim website As SPWeb
        Dim CurrentWebId As System.Guid
        Dim currentsite As SPSite


        objUserCollection = Nothing
        boolNeedUserDetails = False
        ' With no resolver, LoadXml will not fetch external resources such as DTDs that the audit
        ' event data might reference.
        XmlDoc.XmlResolver = Nothing
        ' If either the web or the list is Nothing, the method returns without logging anything
        ' and without touching the table.
        If Not (objWeb Is Nothing) Then
            If Not (objList Is Nothing) Then

                ' Err is cleared before each risky step so that the Err.Number test that follows
                ' reflects only that step.
                Err.Clear()
                'fetching the users present in the web
                objUserCollection = objWeb.SiteUsers
                ' A failure here is only logged. objUserCollection stays Nothing and the loop
                ' still runs, passing it to GetUserById and GetByID.
                If Err.Number <> 0 Then
                    Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("ListReportCategory", System.Reflection.MethodBase.GetCurrentMethod().Name & " - Get Users", CStr(Err.Number) & vbTab & Err.Description & vbTab & objWeb.Url)
                End If

                'clearing the error if the user is not present in the web.
                Err.Clear()

                'gets start date and end date
                If ReportSettings.ReportGlobals.UseDaysBack Then
                    ' A run with a task name keeps whatever _daysBack already holds. Only runs
                    ' without a task name take DaysBack from the global settings, and only when it
                    ' was specified.
                    If String.IsNullOrEmpty(_taskName) Then
                        If ReportSettings.ReportGlobals.IsDaysBackSpecified Then
                            _daysBack = ReportSettings.ReportGlobals.DaysBack
                        End If
                    End If
                    ' The window ends at the moment of the run. For example, a _daysBack of 7
                    ' covers the 168 hours before now.
                    datStartDate = Now.AddDays(-_daysBack)
                    datEndDate = Now
                Else
                    datStartDate = ReportSettings.ReportGlobals.StartDate
                    ' One day is added to the end so the configured last day is included in full.
                    ' If EndDate is a midnight, the bound moves to the next midnight.
                    datEndDate = ReportSettings.ReportGlobals.EndDate.AddDays(1)
                End If

                ' The _daysBack value is included in the log so the lookback that was in use can
                ' be seen.
                If Err.Number <> 0 Then
                    Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("ListReportCategory", System.Reflection.MethodBase.GetCurrentMethod().Name & " - Set Start Date " & _daysBack, CStr(Err.Number) & vbTab & Err.Description & vbTab & objWeb.Url)
                End If

                'gets Audit Information for the list
                Err.Clear()
                objAuditInfo = objList.Audit
                If Err.Number <> 0 Then
                    Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("ListReportCategory", System.Reflection.MethodBase.GetCurrentMethod().Name & " - Get Audit Info", CStr(Err.Number) & vbTab & Err.Description & vbTab & objWeb.Url)
                Else
                    'Get AuditQuery object to extract Sharepoint audit information
                    objAuditQuery = New SPAuditQuery(objWeb.Site)
                    ' The query is built on the web's whole site collection and is narrowed to
                    ' this list by the filters below.
                    If Err.Number <> 0 Then
                        Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("ListReportCategory", System.Reflection.MethodBase.GetCurrentMethod().Name & " - Get Audit Query", CStr(Err.Number) & vbTab & Err.Description & vbTab & objWeb.Url)
                    Else
                        If Not objAuditQuery Is Nothing Then
                            'sets query filter for object auditquery
                            objAuditQuery.AddEventRestriction(auditEventType)
                            objAuditQuery.RestrictToList(objList)
                            objAuditQuery.SetRangeStart(datStartDate)
                            objAuditQuery.SetRangeEnd(datEndDate)
                            ' Err is checked once after all four filter calls. Under Resume Next
                            ' the remaining calls still run, and a failure in any of them skips
                            ' the whole list with a single log entry.
                            If Err.Number <> 0 Then
                                Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("ListReportCategory", System.Reflection.MethodBase.GetCurrentMethod().Name & " - Set Audit Query filter values", CStr(Err.Number) & vbTab & Err.Description & vbTab & objWeb.Url)
                            Else
                                ' Audit can yield Nothing without raising an error, so this is
                                ' checked separately from Err.
                                If Not (objAuditInfo Is Nothing) Then
                                    'gets all the audit entries based on the query
                                    objAuditEntryCollection = objAuditInfo.GetEntries(objAuditQuery)
                                    If Err.Number <> 0 Then
                                        Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("ListReportCategory", System.Reflection.MethodBase.GetCurrentMethod().Name & " - Get Audit Entries", CStr(Err.Number) & vbTab & Err.Description & vbTab & objWeb.Url)
                                    Else
                                        ' The count is taken once before the loop and used as the
                                        ' denominator for progress.
                                        If Not objAuditEntryCollection Is Nothing Then
                                            'gets the total audit count in the list
                                            _totalCount = objAuditEntryCollection.Count
                                            'iterating number of audit count
                                            If Not String.IsNullOrEmpty(_taskName) Then
                                                ' Only runs with a non-empty _taskName make this
                                                ' call, and they make it once before the first
                                                ' entry.
                                                Session.SetWorking(False)
                                            End If
                                            ' Each entry produces exactly one row, unless
                                            ' cancellation ends the loop early.
                                            For Each objAuditEntry In objAuditEntryCollection

                                                ' Cancellation is checked at the top of each pass.
                                                ' Rows that were already added and updated stay;
                                                ' only the remaining entries are skipped.
                                                If NeedToCancelReportDataCollection2() Then
                                                    Exit For
                                                End If
                                                ' This method increments _processedCount but never
                                                ' resets it.
                                                _processedCount = _processedCount + 1
                                                ' This keeps the denominator at least 1 so the
                                                ' progress division cannot divide by zero.
                                                If _totalCount = 0 Then
                                                    _totalCount = 1
                                                End If
                                                ' CInt rounds halves to the even number. For
                                                ' example, 1 of 8 entries gives 12.5, which reports
                                                ' as 12, and 3 of 8 gives 37.5, which reports as 38.
                                                ReportProgress("Retrieving audit details for '" + objAuditEntry.DocLocation + "' in '" + objList.Title + "'", CInt((_processedCount / _totalCount) * 100))
                                                ' NewRow gives a row with the table's columns, but
                                                ' it is not part of the table until Rows.Add below.
                                                rowRecordsetRow = _reportTable.NewRow
                                                rowRecordsetRow.Item("Web URL") = objWeb.Url
                                                rowRecordsetRow.Item("Web Title") = objWeb.Title
                                                rowRecordsetRow.Item("List Name") = objList.Title

                                                'gets the time on audit entry occurred, which is then converted to local time
                                                Err.Clear()
                                                ' The audit time is converted with the web's own
                                                ' regional time zone, so the same moment can show
                                                ' differently on webs set to different zones. If the
                                                ' conversion fails, the column is left unset.
                                                rowRecordsetRow.Item("Occurred") = objWeb.RegionalSettings.TimeZone.UTCToLocalTime(objAuditEntry.Occurred)
                                                If Err.Number <> 0 Then
                                                    Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("ListReportCategory", System.Reflection.MethodBase.GetCurrentMethod().Name & " - Get Time", CStr(Err.Number) & vbTab & Err.Description & vbTab & objWeb.Url)
                                                End If
                                                'clear the error even if the time is not converted.
                                                Err.Clear()
                                                'Get the UserName using userId. userId is got from audit entry object
                                                rowRecordsetRow.Item("Performed By") = SharePointHelper.GetUserById(objUserCollection, CStr(objAuditEntry.UserId))
                                                'Gets the user details if the user is still part of the SharePoint
                                                If _reportName = "Audit – Visited Items" And Not boolNeedUserDetails Then
                                                    ' These are reset for every entry so values from an
                                                    ' earlier entry never carry into this row.
                                                    userFullName = ""
                                                    userDisplayName = ""
                                                    usaDesignation = ""
                                                    usaCompany = ""
                                                    ' A UserId of -1 gets no lookup, which leaves all
                                                    ' four detail columns empty.
                                                    Select Case objAuditEntry.UserId.ToString
                                                        Case "-1"
                                                        Case Else
                                                            objuser = Nothing
                                                            ' objuser is set to Nothing just before the call. If
                                                            ' GetByID raises an error, Resume Next leaves it
                                                            ' Nothing, the details are skipped, and the error is
                                                            ' logged at the check below.
                                                            objuser = objUserCollection.GetByID(objAuditEntry.UserId)
                                                            ' Details are not filled for the System Account.
                                                            If Not (objuser Is Nothing) AndAlso Not (objuser.Name = "System Account") Then
                                                                FillUserDetails(objuser, userFullName, userDisplayName, usaDesignation, usaCompany, boolNeedUserDetails)
                                                            End If
                                                    End Select
                                                    ' These columns are written even when no lookup
                                                    ' happened, so they hold empty strings rather than
                                                    ' DBNull.
                                                    rowRecordsetRow.Item("Display Name") = userDisplayName
                                                    rowRecordsetRow.Item("Full Name") = userFullName
                                                    rowRecordsetRow.Item("Designation") = usaDesignation
                                                    rowRecordsetRow.Item("Company Name") = usaCompany
                                                End If
                                                ' Err was last cleared before GetUserById, so this
                                                ' one check covers that call and the visited-items
                                                ' lookup together.
                                                If Err.Number <> 0 Then
                                                    Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("ListReportCategory", System.Reflection.MethodBase.GetCurrentMethod().Name & " - Get User using UserID", CStr(Err.Number) & vbTab & Err.Description & vbTab & objWeb.Url)
                                                End If
                                                'gets the event information for copied, renamed, profile changed 
                                                'items only.
                                                If _reportName = "Audit – Copied Items" Or _reportName = "Audit – Renamed Items" Or _reportName = "Audit – Profile Changed" Then
                                                    ' This clear ensures that only an XML parse failure
                                                    ' is logged below.
                                                    Err.Clear()
                                                    ' The event data is wrapped in an <xml> root so it
                                                    ' parses as one document even when it holds several
                                                    ' top-level elements or only text. InnerText then
                                                    ' joins all of its text.
                                                    XmlDoc.LoadXml("<xml>" + objAuditEntry.EventData + "</xml>")
                                                    ' A failed load is only logged, and the columns
                                                    ' below are still read from XmlDoc.
                                                    If Err.Number <> 0 Then
                                                        Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("ListReportCategory", System.Reflection.MethodBase.GetCurrentMethod().Name & " - Load XML Document", CStr(Err.Number) & vbTab & Err.Description & vbTab & objWeb.Url)
                                                    End If
                                                    If _reportName = "Audit – Copied Items" Then
                                                        ' For copy events, the audit location is the source
                                                        ' and the text of the event data is written as the
                                                        ' destination.
                                                        rowRecordsetRow.Item("Source URL") = objAuditEntry.DocLocation
                                                        If Not XmlDoc Is Nothing Then
                                                            rowRecordsetRow.Item("Destination URL") = XmlDoc.InnerText
                                                        End If
                                                    ElseIf _reportName = "Audit – Renamed Items" Then
                                                        rowRecordsetRow.Item("Old Name") = objAuditEntry.DocLocation
                                                        If Not XmlDoc Is Nothing Then
                                                            rowRecordsetRow.Item("New Name") = XmlDoc.InnerText
                                                        End If
                                                    ElseIf _reportName = "Audit – Profile Changed" Then
                                                        If Not XmlDoc Is Nothing Then
                                                            ' ChildNodes(0) is the <xml> wrapper, and
                                                            ' ("ContentType") picks its first ContentType child,
                                                            ' whose Name and Group attributes are read. If
                                                            ' either is absent, the statement raises an error,
                                                            ' Resume Next skips it, and the column is left
                                                            ' unset.
                                                            rowRecordsetRow.Item("Content Type Name") = XmlDoc.ChildNodes(0)("ContentType").Attributes.GetNamedItem("Name").InnerText
                                                            rowRecordsetRow.Item("Group Name") = XmlDoc.ChildNodes(0)("ContentType").Attributes.GetNamedItem("Group").InnerText
                                                        End If
                                                    End If
                                                Else
                                                    ' Every report other than copied, renamed and
                                                    ' profile-changed writes the audit location as Item
                                                    ' URL.
                                                    rowRecordsetRow.Item("Item URL") = objAuditEntry.DocLocation
                                                End If

                                                'gets the guid of the item present in the event
                                                If _reportName <> "Audit – Profile Changed" Then
                                                    ' Profile-changed rows get no item type or item name
                                                    ' at all.
                                                    itemId = objAuditEntry.ItemId
                                                    'gets the item type
                                                    If _reportName <> "Audit – Deleted Items" Then
                                                        Select Case objAuditEntry.ItemType
                                                            Case SPAuditItemType.Document
                                                                rowRecordsetRow.Item("Item Type") = "Document"
                                                                'gets the item from the audit event 
                                                                listitem = objList.GetItemByUniqueId(itemId)
                                                                ' A failed lookup under Resume Next leaves listitem
                                                                ' holding whatever an earlier entry set. The
                                                                ' UniqueId comparison keeps another item's name out
                                                                ' of this row and writes NA instead.
                                                                If Not listitem Is Nothing Then
                                                                    If itemId.ToString = listitem.UniqueId.ToString Then
                                                                        rowRecordsetRow.Item("Item Name") = listitem.Name
                                                                    Else
                                                                        rowRecordsetRow.Item("Item Name") = "NA"
                                                                    End If
                                                                Else
                                                                    rowRecordsetRow.Item("Item Name") = "NA"
                                                                End If
                                                            Case SPAuditItemType.Folder
                                                                rowRecordsetRow.Item("Item Type") = "Folder"
                                                                ' Folders are looked up on the web by guid, and the
                                                                ' same id comparison guards against a stale or
                                                                ' mismatched result.
                                                                folder = objWeb.GetFolder(itemId)
                                                                If Not folder Is Nothing Then
                                                                    If folder.UniqueId.ToString = itemId.ToString Then
                                                                        rowRecordsetRow.Item("Item Name") = folder.Name
                                                                    Else
                                                                        rowRecordsetRow.Item("Item Name") = "NA"
                                                                    End If
                                                                Else
                                                                    rowRecordsetRow.Item("Item Name") = "NA"
                                                                End If
                                                            Case SPAuditItemType.List
                                                                rowRecordsetRow.Item("Item Type") = "List"
                                                                ' For list events, the item name is the title of the
                                                                ' audited list itself.
                                                                rowRecordsetRow.Item("Item Name") = objList.Title
                                                            Case SPAuditItemType.ListItem
                                                                rowRecordsetRow.Item("Item Type") = "ListItem"
                                                                ' This uses the same lookup and id check as
                                                                ' documents, but with its own variable.
                                                                item = objList.GetItemByUniqueId(itemId)
                                                                If Not item Is Nothing Then
                                                                    If itemId.ToString = item.UniqueId.ToString Then
                                                                        rowRecordsetRow.Item("Item Name") = item.Name
                                                                    Else
                                                                        rowRecordsetRow.Item("Item Name") = "NA"
                                                                    End If
                                                                Else
                                                                    rowRecordsetRow.Item("Item Name") = "NA"
                                                                End If
                                                            Case SPAuditItemType.Site
                                                                rowRecordsetRow.Item("Item Type") = "Site"
                                                                ' The placeholder stays in the column only if the
                                                                ' site or its root web cannot be opened. Otherwise
                                                                ' it is overwritten with the web title two lines
                                                                ' down.
                                                                rowRecordsetRow.Item("Item Name") = "siteCollection"
                                                                siteID = objAuditEntry.SiteId
                                                                currentsite = New SPSite(siteID)
                                                                currentweb = currentsite.OpenWeb
                                                                rowRecordsetRow.Item("Item Name") = currentweb.Title
                                                                ' The site and web are created here for this entry
                                                                ' only, so they are disposed straight away, web
                                                                ' first and then site.
                                                                If Not currentweb Is Nothing Then currentweb.Dispose()
                                                                If Not currentsite Is Nothing Then currentsite.Dispose()
                                                                ' Setting these back to Nothing means that if
                                                                ' opening fails on a later entry, no disposed object
                                                                ' from this entry is read or disposed again.
                                                                currentweb = Nothing
                                                                currentsite = Nothing
                                                            Case SPAuditItemType.Web
                                                                rowRecordsetRow.Item("Item Type") = "Web"
                                                                rowRecordsetRow.Item("Item Name") = "WebSite"
                                                                ' For web events, the entry's ItemId is taken as the
                                                                ' web's id and opened inside the site collection
                                                                ' named by SiteId.
                                                                CurrentWebId = objAuditEntry.ItemId
                                                                objSite = New SPSite(objAuditEntry.SiteId)
                                                                website = objSite.OpenWeb(CurrentWebId)
                                                                rowRecordsetRow.Item("Item Name") = website.Title
                                                                If Not website Is Nothing Then website.Dispose()
                                                                If Not objSite Is Nothing Then objSite.Dispose()
                                                                website = Nothing
                                                                objSite = Nothing
                                                        End Select
                                                    Else
                                                        ' The type becomes the enum member's name, so
                                                        ' SPAuditItemType.Document gives Document. No name
                                                        ' lookup is made for deleted-items reports.
                                                        rowRecordsetRow.Item("Item Type") = System.Enum.GetName(GetType(SPAuditItemType), objAuditEntry.ItemType)
                                                    End If

                                                End If
                                                ' Any unlogged errors from the item lookups above
                                                ' are discarded here, so the check below reflects
                                                ' only Rows.Add and Update.
                                                Err.Clear()
                                                'adding row in the table
                                                _reportTable.Rows.Add(rowRecordsetRow)
                                                ' This only drops the local reference; the table
                                                ' still holds the row.
                                                If Not rowRecordsetRow Is Nothing Then
                                                    rowRecordsetRow = Nothing
                                                End If
                                                'updating the table
                                                _reportAdapter.Update(_reportTable)
                                                ' Update runs once per entry, sending the rows with
                                                ' pending changes to the store. As a result, rows
                                                ' already sent are kept even if a later entry
                                                ' cancels the run.
                                                If Err.Number <> 0 Then
                                                    Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("ListReportCategory", System.Reflection.MethodBase.GetCurrentMethod().Name & " - Update Recordset", CStr(Err.Number) & vbTab & Err.Description & vbTab & objWeb.Url)
                                                End If
                                            Next
                                        Else
                                            ' Here the collection came back as Nothing without an
                                            ' error, so the logged error number is 0 and the
                                            ' description is empty.
                                            Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("ListReportCategory", System.Reflection.MethodBase.GetCurrentMethod().Name & " - Audit Entries is nothing", CStr(Err.Number) & vbTab & Err.Description & vbTab & objWeb.Url)
                                        End If
                                    End If
                                Else
                                    ' This is reached when Audit gave Nothing without raising an
                                    ' error, so no entries are read for this list.
                                    Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("ListReportCategory", System.Reflection.MethodBase.GetCurrentMethod().Name & " - Audit Info is nothing", CStr(Err.Number) & vbTab & Err.Description & vbTab & objWeb.Url)
                                End If
                            End If
                        Else
                            ' This is reached when the query object is Nothing even though its
                            ' creation raised no error.
                            Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("ListReportCategory", System.Reflection.MethodBase.GetCurrentMethod().Name & " - Audit Query is nothing", CStr(Err.Number) & vbTab & Err.Description & vbTab & objWeb.Url)
                        End If
                    End If
                End If

            End If
        End If
    End Sub


End Class
