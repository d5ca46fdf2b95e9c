' Recomputes two per-row counters in the report table, [Total Visit Count] and [Visit Count],
' according to the active report filter. Both columns are first set to null for every row. The
' filter then picks a grouping: one GROUP BY query fills the total for each coarse group, and a
' second, finer GROUP BY query fills the visit count for each sub-group. Each aggregate row
' becomes one UPDATE statement built by concatenating strings against _tableName over _connection.
' Failures do not stop the run: they are read from Err after each query and written to the active
' error log.
Imports System.Data.SqlClient

Partial Public Class ListReportGenerator
    Inherits ReportBase

    ''' <summary>
    ''' Needs _tableName and _connection to be set before the call. ReportFilter is matched against
    ''' "Visited Date", "Visited By" and "Item Name"; any other value, including an empty one, takes
    ''' the Case Else grouping by [Item URL].
    ''' </summary>
    Public Sub UpdateVisitCounts()
        ' With Resume Next, a failing query does not throw; execution moves on to the next
        ' statement. Err.Number is then the only failure signal, which is why Err.Clear comes
        ' before most database calls, so an earlier error is not reported against a later
        ' statement.
        On Error Resume Next
        Dim rst, rstVisitCount, rstHits As DataTable
        Dim rstSiteCollection As DataTable
        Dim strQuery As String
        Dim strExecuteQuery As String
        Err.Clear()
        ' The reset runs first so that rows no UPDATE below reaches end up null instead of keeping
        ' counts from an earlier run. For example, rows skipped because their grouping key is
        ' empty stay null.
        strQuery = "UPDATE " & _tableName & " SET [Visit Count] = null"
        Err.Clear()
        ' ExecuteScalar is used here to run an UPDATE; its return value is ignored and an error
        ' from this reset is not logged.
        ReportSettings.DatabaseHelper.ExecuteScalar(strQuery, _connection, "")
        strQuery = "UPDATE " & _tableName & " SET [Total Visit Count] = null"
        Err.Clear()
        ReportSettings.DatabaseHelper.ExecuteScalar(strQuery, _connection, "")
        ' strExecuteQuery is also reset after every row, so a log entry never carries the
        ' statement from a previous iteration.
        strExecuteQuery = ""
        Select Case ReportSettings.DatabaseHelper.ReportFilter
            Case "Visited Date"
                ' Counts rows per distinct [Visited Date]. For example, three rows sharing one
                ' date value give DatewiseHits = 3, and the loop below writes Total Visit Count =
                ' 3 to all three of them.
                rst = ReportSettings.DatabaseHelper.ExecuteDataTable("Select [Visited Date], count([Visited Date]) as DatewiseHits from " & _tableName & " Group By [Visited Date]", _connection, "")
                ' If the read failed, the whole total-count loop for this grouping is skipped and
                ' only the error is logged; the second, finer query below still runs.
                If Err.Number <> 0 Then
                    Pelvera.Office.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("ListReportCategory", "GetListItemsVisitsCount() - Open Recordset", Err.Number & vbTab & Err.Description)
                Else
                    If rst IsNot Nothing Then
                        If rst.Rows.Count > 0 Then
                            For Each vRCDRG As DataRow In rst.Rows
                                If Not IsDBNull(vRCDRG("Visited Date").ToString) Then
                                    ' The date value is turned into text, and its single quotes
                                    ' are doubled so it can sit inside a quoted SQL literal. The
                                    ' count is concatenated as a bare number.
                                    strExecuteQuery = "UPDATE " & _tableName & " SET [Total Visit Count] = " & vRCDRG("DatewiseHits") & " WHERE [Visited Date] = '" & CStr(vRCDRG("Visited Date")).Replace("'", "''") & "'"
                                    Err.Clear()
                                    ReportSettings.DatabaseHelper.ExecuteScalar(strExecuteQuery, _connection, "GetListItemsVisitsCount(Visited Date1)")
                                    ' A failed UPDATE is logged with its number, description and
                                    ' the statement text, separated by tabs, and the loop goes on
                                    ' to the next group.
                                    If Err.Number <> 0 Then
                                        Pelvera.Office.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("ListReportCategory", "GetListItemsVisitsCount() - Execute Query", Err.Number & vbTab & Err.Description & vbTab & strExecuteQuery)
                                    End If
                                End If
                                strExecuteQuery = ""
                            Next
                        End If
                    End If
                End If
                ' The first table is dropped before the variable is reused for the finer grouping.
                If rst IsNot Nothing Then rst = Nothing
                ' Counts rows per pair of date and [Item URL]. Example: on one date, item A is
                ' visited twice and item B once. Rows for A get Visit Count 2, the row for B gets
                ' 1, and all three already hold Total Visit Count 3 from the pass above.
                rst = ReportSettings.DatabaseHelper.ExecuteDataTable("Select [Item URL],[Visited Date], count([Visited Date]) as DatewiseHits from " & _tableName & " Group By [Visited Date],[Item URL]", _connection, "")
                If Err.Number <> 0 Then
                    Pelvera.Office.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("ListReportCategory", "GetListItemsVisitsCount() - Open Recordset", Err.Number & vbTab & Err.Description)
                Else
                    If rst IsNot Nothing Then
                        If rst.Rows.Count > 0 Then
                            For Each vRCDRG As DataRow In rst.Rows
                                If Not IsDBNull(vRCDRG("Visited Date").ToString) Then
                                    ' The WHERE clause matches both the date and the item. The
                                    ' date is quoted inline, while [Item URL] is wrapped by
                                    ' StringFormat.Quotes.
                                    strExecuteQuery = "UPDATE " & _tableName & " SET [Visit Count] = " & vRCDRG("DatewiseHits") & " WHERE [Visited Date] = '" & CStr(vRCDRG("Visited Date")).Replace("'", "''") & "' and [Item URL] =  " & Pelvera.Office.Application.Text.StringFormat.Quotes(vRCDRG("Item URL"))
                                    Err.Clear()
                                    ReportSettings.DatabaseHelper.ExecuteScalar(strExecuteQuery, _connection, "GetListItemsVisitsCount(Visited date2)")
                                    If Err.Number <> 0 Then
                                        Pelvera.Office.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("ListReportCategory", "GetListItemsVisitsCount() - Execute Query", Err.Number & vbTab & Err.Description & vbTab & strExecuteQuery)
                                    End If
                                End If
                                strExecuteQuery = ""
                            Next
                        End If
                    End If
                End If
                If rst IsNot Nothing Then rst = Nothing
            ' The same two-pass scheme, keyed by the visitor instead of the date.
            Case "Visited By"
                ' Counts rows per distinct [Visited By]; the count is written to Total Visit Count
                ' for every row of that visitor.
                rstVisitCount = ReportSettings.DatabaseHelper.ExecuteDataTable("Select [Visited By], count([Visited By]) as UserwiseHits from " & _tableName & " Group By [Visited By]", _connection, "")
                If Err.Number <> 0 Then
                    Pelvera.Office.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("ListReportCategory", "GetListItemsVisitsCount() - Open Recordset", Err.Number & vbTab & Err.Description)
                Else
                    If rstVisitCount IsNot Nothing Then
                        If rstVisitCount.Rows.Count > 0 Then
                            For Each RCDRG As DataRow In rstVisitCount.Rows
                                If Not IsDBNull(RCDRG("Visited By").ToString) Then
                                    ' ToString comes before Replace, so a non-string column value
                                    ' still yields text whose quotes are doubled.
                                    strExecuteQuery = "UPDATE " & _tableName & " SET [Total Visit Count] = " & RCDRG("UserwiseHits") & " WHERE [Visited By] = '" & RCDRG("Visited By").ToString.Replace("'", "''") & "'"
                                    Err.Clear()
                                    ReportSettings.DatabaseHelper.ExecuteScalar(strExecuteQuery, _connection, "GetListItemsVisitsCount(Visited by1)")
                                    If Err.Number <> 0 Then
                                        Pelvera.Office.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("ListReportCategory", "GetListItemsVisitsCount() - Execute Query", Err.Number & vbTab & Err.Description & vbTab & strExecuteQuery)
                                    End If
                                End If
                                strExecuteQuery = ""
                            Next
                        End If
                    End If
                End If
                If rstVisitCount IsNot Nothing Then rstVisitCount = Nothing
                ' Finer grouping by visitor and [Item URL]. Example: user U has four rows, three
                ' on item A and one on item B. All four rows hold Total 4; the A rows get Visit
                ' Count 3 and the B row gets 1.
                rstVisitCount = ReportSettings.DatabaseHelper.ExecuteDataTable("Select [Item URL], [Visited By], count([Visited By]) as UserwiseHits from " & _tableName & " Group By [Visited By], [Item URL]", _connection, "")
                If Err.Number <> 0 Then
                    Pelvera.Office.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("ListReportCategory", "GetListItemsVisitsCount() - Open Recordset", Err.Number & vbTab & Err.Description)
                Else
                    If rstVisitCount IsNot Nothing Then
                        If rstVisitCount.Rows.Count > 0 Then
                            For Each RCDRG As DataRow In rstVisitCount.Rows
                                If Not IsDBNull(RCDRG("Visited By").ToString) Then
                                    strExecuteQuery = "UPDATE " & _tableName & " SET [Visit Count] = " & RCDRG("UserwiseHits") & " WHERE [Visited By] = '" & RCDRG("Visited By").ToString.Replace("'", "''") & "' and [Item URL] = " & Pelvera.Office.Application.Text.StringFormat.Quotes(RCDRG("Item URL"))
                                    Err.Clear()
                                    ReportSettings.DatabaseHelper.ExecuteScalar(strExecuteQuery, _connection, "GetListItemsVisitsCount(Visited by2)")
                                    If Err.Number <> 0 Then
                                        Pelvera.Office.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("ListReportCategory", "GetListItemsVisitsCount() - Execute Query", Err.Number & vbTab & Err.Description & vbTab & strExecuteQuery)
                                    End If
                                End If
                                strExecuteQuery = ""
                            Next
                        End If
                    End If
                End If
                If rstVisitCount IsNot Nothing Then rstVisitCount = Nothing
            ' Unlike the other cases, the total here is grouped by name and [Item URL] together,
            ' and the visit count by name and [Item Visit URL].
            Case "Item Name"
                ' Counts rows per pair of [Item Name] and [Item URL]. Two items with the same name
                ' but different URLs therefore get separate totals.
                rst = ReportSettings.DatabaseHelper.ExecuteDataTable("Select [Item URL],[Item Name], count([Item Name]) as TitleHits from " & _tableName & " Group By [Item Name],[Item URL]", _connection, "")
                If Err.Number <> 0 Then
                    Pelvera.Office.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("ListForm", "GetListItemsVisitsCount() - Open Recordset", Err.Number & vbTab & Err.Description)
                Else
                    If rst IsNot Nothing Then
                        If rst.Rows.Count > 0 Then
                            For Each vRCDRG As DataRow In rst.Rows
                                ' ToString on a DBNull gives an empty string, so rows with a null
                                ' or empty name are skipped and keep the null set by the reset.
                                If vRCDRG("Item Name").ToString <> "" Then
                                    ' Both the name and the URL go through StringFormat.Quotes
                                    ' rather than the inline quote doubling used in the date and
                                    ' visitor branches.
                                    strExecuteQuery = "UPDATE " & _tableName & " SET [Total Visit Count] = " & vRCDRG("TitleHits") & " WHERE [Item Name] = " & Pelvera.Office.Application.Text.StringFormat.Quotes(vRCDRG("Item Name")) & " and [Item URL] = " & Pelvera.Office.Application.Text.StringFormat.Quotes(vRCDRG("Item URL"))
                                    Err.Clear()
                                    ReportSettings.DatabaseHelper.ExecuteScalar(strExecuteQuery, _connection, "")
                                    If Err.Number <> 0 Then
                                        Pelvera.Office.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("ListForm", "GetListItemsVisitsCount() - Execute Query", Err.Number & vbTab & Err.Description & vbTab & strExecuteQuery)
                                    End If
                                End If
                                strExecuteQuery = ""
                            Next
                        End If
                    End If
                End If
                If rst IsNot Nothing Then rst = Nothing
                ' The second pass groups by name and [Item Visit URL]. Each distinct visit URL
                ' under a name receives its own Visit Count.
                rst = ReportSettings.DatabaseHelper.ExecuteDataTable("Select [Item Name],[Item Visit URL], count([Item Visit URL]) as TitleHits from " & _tableName & " Group By [Item Name],[Item Visit URL]", _connection, "")
                If Err.Number <> 0 Then
                    Pelvera.Office.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("ListForm", "GetListItemsVisitsCount() - Open Recordset", Err.Number & vbTab & Err.Description)
                Else
                    If rst IsNot Nothing Then
                        If rst.Rows.Count > 0 Then
                            For Each vRCDRG As DataRow In rst.Rows
                                If vRCDRG("Item Name").ToString <> "" Then
                                    ' The WHERE clause keys on [Item Visit URL], not [Item URL],
                                    ' so it matches the grouping of the query above.
                                    strExecuteQuery = "UPDATE " & _tableName & " SET [Visit Count] = " & vRCDRG("TitleHits") & " WHERE [Item Name] =" & Pelvera.Office.Application.Text.StringFormat.Quotes(vRCDRG("Item Name")) & " and [Item Visit URL] =" & Pelvera.Office.Application.Text.StringFormat.Quotes(vRCDRG("Item Visit URL"))
                                    Err.Clear()
                                    ReportSettings.DatabaseHelper.ExecuteScalar(strExecuteQuery, _connection, "")
                                    If Err.Number <> 0 Then
                                        Pelvera.Office.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("ListForm", "GetListItemsVisitsCount() - Execute Query", Err.Number & vbTab & Err.Description & vbTab & strExecuteQuery)
                                    End If
                                End If
                                strExecuteQuery = ""
                            Next
                        End If
                    End If
                End If
                If rst IsNot Nothing Then rst = Nothing
            Case Else
                ' The default grouping counts rows per [Item URL]. Example: an item URL found on
                ' five rows gets Total Visit Count 5 on each of those rows.
                rstSiteCollection = ReportSettings.DatabaseHelper.ExecuteDataTable("Select [Item URL], count([Item URL]) as Hits from " & _tableName & " Group By [Item URL]", _connection, "")
                If Err.Number <> 0 Then
                    Pelvera.Office.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("ListReportCategory", "GetListItemsVisitsCount() - Open Recordset", Err.Number & vbTab & Err.Description)
                Else
                    If rstSiteCollection IsNot Nothing Then
                        If rstSiteCollection.Rows.Count > 0 Then
                            For Each vRCDRG As DataRow In rstSiteCollection.Rows
                                ' Rows whose [Item URL] is null or empty are skipped, so those
                                ' rows keep null totals.
                                If vRCDRG("Item URL").ToString <> "" Then
                                    strExecuteQuery = "UPDATE " & _tableName & " SET [Total Visit Count] = " & vRCDRG("Hits") & " WHERE [Item URL] =" & Pelvera.Office.Application.Text.StringFormat.Quotes(vRCDRG("Item URL"))
                                    ReportSettings.DatabaseHelper.ExecuteScalar(strExecuteQuery, _connection, "")
                                    If Err.Number <> 0 Then
                                        ' The log entry includes the full statement, so the
                                        ' failing item URL can be found from the log.
                                        Pelvera.Office.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("ListReportCategory", "GetListItemsVisitsCount() - Execute Query", Err.Number & vbTab & Err.Description & vbTab & strExecuteQuery)
                                    End If
                                End If
                                strExecuteQuery = ""
                            Next
                        End If
                    End If
                End If
                If rstSiteCollection IsNot Nothing Then rstSiteCollection = Nothing
                ' Counts rows per pair of [Item URL] and [Item Visit URL]. Example: an item with
                ' five rows, split three and two across two visit URLs, gets Visit Count 3 and 2
                ' on the matching rows, while the total stays 5.
                rstSiteCollection = ReportSettings.DatabaseHelper.ExecuteDataTable("Select [Item URL],[Item Visit URL], count([Item Visit URL]) as Hits from " & _tableName & " Group By [Item URL],[Item Visit URL]", _connection, "")
                If Err.Number <> 0 Then
                    Pelvera.Office.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("ListForm", "GetListItemsVisitsCount() - Open Recordset", Err.Number & vbTab & Err.Description)
                Else
                    If rstSiteCollection IsNot Nothing Then
                        If rstSiteCollection.Rows.Count > 0 Then
                            For Each vRCDRG As DataRow In rstSiteCollection.Rows
                                ' The skip test looks only at [Item URL]; the visit URL is passed
                                ' to StringFormat.Quotes as it is.
                                If vRCDRG("Item URL").ToString <> "" Then
                                    ' Both keys are needed in the WHERE clause, since the same
                                    ' visit URL may appear under more than one item URL.
                                    strExecuteQuery = "UPDATE " & _tableName & " SET [Visit Count] = " & vRCDRG("Hits") & " WHERE [Item Visit URL] =" & Pelvera.Office.Application.Text.StringFormat.Quotes(vRCDRG("Item Visit URL")) & " and [Item URL] = " & Pelvera.Office.Application.Text.StringFormat.Quotes(vRCDRG("Item URL"))
                                    Err.Clear()
                                    ReportSettings.DatabaseHelper.ExecuteScalar(strExecuteQuery, _connection, "")
                                    If Err.Number <> 0 Then
                                        Pelvera.Office.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("ListForm", "GetListItemsVisitsCount() - Execute Query", Err.Number & vbTab & Err.Description & vbTab & strExecuteQuery)
                                    End If
                                End If
                                strExecuteQuery = ""
                            Next
                        End If
                    End If
                End If
                ' The table reference is released at the end of the last branch, as in every other
                ' branch.
                If rstSiteCollection IsNot Nothing Then rstSiteCollection = Nothing
        End Select
    End Sub
End Class
