Imports System.Drawing.Printing
Imports Pelvera.Office.Application.Logging

''' <summary>
''' Every member is Shared, so the grids, name lists, flags and CurrentReport are one set of state
''' for the whole process, and each wizard step that calls these methods reads and changes the same
''' values.
''' </summary>
Public Class ReportManager
	Public Shared ReportTitle As String
	''' <summary>
	''' Holds the last flag passed to the scope-and-URL page's SkipPage. It is updated only after
	''' SkipPage and Refresh both return without an exception.
	''' </summary>
	Public Shared ScopeUrlSkipped As Boolean
	Public Shared IsReportLoaded As Boolean
	''' <summary>
	''' Passed to each of the three DatabaseManager calls in WriteTaskDetailsToDatabase.
	''' </summary>
	Public Shared TaskDetailsWritten As Boolean
	''' <summary>
	''' Filled by LoadReportDetailsIntoTaskGrid2 as "|"-separated display names, each with a leading
	''' "|". For example, loading web application reports A and then B gives "|A|B".
	''' </summary>
	Public Shared WebApplicationNames As String
	Public Shared SiteNames As String
	Public Shared ListNames As String
	Public Shared IsExportEnabled As Boolean
	Public Shared PendingReportCount As Integer
	''' <summary>
	''' Source of the values UpdateApplyToValues spreads onto ReportGrid rows, so it must hold the
	''' edited report before that method is called.
	''' </summary>
	Public Shared CurrentReport As New ReportSettings
	Private Const ReportManagerLog As String = "ReportManager"
	''' <summary>
	''' A user32 import. Passing a window handle stops that window from repainting, and passing
	''' IntPtr.Zero lets it repaint again.
	''' </summary>
	Public Declare Function LockWindowUpdate Lib "user32" (ByVal hwndLock As IntPtr) As Integer
	''' <summary>
	''' The task grid that UpdateApplyToValues scans and appends rows to. Its first cell holds the
	''' report name.
	''' </summary>
	Public Shared ReportGrid As New DataGridView
	Public Shared DetailGrid As New DataGridView
	Public Shared SummaryGrid As New DataGridView
	Public Shared DefaultPageSetup As PageSetup

	''' <summary>
	''' Gives an empty table the six scope columns in a fixed order: Scope, URL, ListTemplate,
	''' GroupBY, Days, Criteria. Other methods here address them by position 0 to 5. A Nothing
	''' table, or one that already has any columns, is left unchanged, so repeated calls are
	''' harmless.
	''' </summary>
	Public Shared Sub SetReportTableProperties2(ByVal ReportTable As DataTable)
		Try
			If Not ReportTable Is Nothing Then
				If ReportTable.Columns.Count = 0 Then
					ReportTable.Columns.Add("Scope")
					ReportTable.Columns.Add("URL")
					ReportTable.Columns.Add("ListTemplate")
					ReportTable.Columns.Add("GroupBY")
					ReportTable.Columns.Add("Days")
					ReportTable.Columns.Add("Criteria")
				End If
			End If
		Catch ex As Exception
			ErrorLog.ActiveErrorLogWriter.WriteToLog(ReportManagerLog, "SetReportTableProperties()", ex.Message)
		End Try
	End Sub

	''' <summary>
	''' Replaces every row of ReportData with one row per grid row, copying cells 0 to 5 by
	''' position. With the default Nothing grid, or a Nothing report, the method does nothing.
	''' ReportData must already have at least six columns; otherwise the first assignment throws,
	''' the error is logged, and the table is left cleared.
	''' </summary>
	Public Shared Sub UpdateValuesToReportTable(ByRef ReportDetails As ReportSettings, Optional ByRef Grid As DataGridView = Nothing)
		Dim Rowtable As DataRow
		Dim i As Integer
		Try
			If Not (ReportDetails Is Nothing) AndAlso Not (Grid Is Nothing) Then
				ReportDetails.ReportData.Rows.Clear()
				For i = 0 To Grid.RowCount - 1
					Rowtable = ReportDetails.ReportData.NewRow
					Rowtable(0) = Grid(0, i).Value
					Rowtable(1) = Grid(1, i).Value
					Rowtable(2) = Grid(2, i).Value
					Rowtable(3) = Grid(3, i).Value
					' A Criteria cell that is empty or Nothing is stored as a single space, not as
					' an empty string.
					Rowtable(5) = IIf(Grid(5, i).Value = "", " ", Grid(5, i).Value)
					' The Days value is kept only when HasDaysFilter accepts the report path.
					' Every other report gets 0 in column 4, whatever the grid shows.
					If AppCore.DateFieldHelper.HasDaysFilter(ReportDetails.ReportPath) Then
						Rowtable(4) = Grid(4, i).Value
					Else
						Rowtable(4) = 0
					End If
					ReportDetails.ReportData.Rows.Add(Rowtable)
				Next
			End If
		Catch ex As Exception
			ErrorLog.ActiveErrorLogWriter.WriteToLog(ReportManagerLog, "UpdateValuestoReportTable()", ex.Message)
		End Try
	End Sub

	''' <summary>
	''' Decides whether the scope-and-URL wizard page is skipped. A Web Application report gives
	''' True unless it is one of the seven listed names. Any other ReportObject gives False. For
	''' example, ("Web Application Summary", "Web Application") gives True, ("Page Visits", "Web
	''' Application") gives False, and ("Page Visits", "Site") gives False.
	''' </summary>
	Public Shared Sub SkipScopeAndUrlPage(ByRef Scopename As String, ByRef ReportObject As String)
		Dim eModeFlag As Boolean
		If ReportObject = "Web Application" Then
			Select Case Scopename
				Case "Blocked File Types", "Site Collection Summary", "Site Collection Administrators", "Site Collection Quotas and Locks", "Page Visits", "Site Collection Workflow Templates", "Site Collection Features"
					eModeFlag = False
				Case Else
					eModeFlag = True
			End Select
		Else
			eModeFlag = False
		End If
		Try
			' If SkipPage or Refresh throws, the error is logged and ScopeUrlSkipped keeps its
			' previous value.
			PageContainer2.WzPageScopeandURL.SkipPage(eModeFlag)
			PageContainer2.WzPageScopeandURL.Refresh()
			ScopeUrlSkipped = eModeFlag
		Catch ex As Exception
			ErrorLog.ActiveErrorLogWriter.WriteToLog(ReportManagerLog, "SkipScopeandURLPage()", ex.Message)
		End Try
	End Sub

	''' <summary>
	''' Appends one grid row for each ReportData row. Scope values come from that data row, and the
	''' report-level settings, which are the same on every added row, go into named columns.
	''' ReadReportSettingsFromGrid reads the same column-to-field pairs back, so a change to one
	''' mapping must be made in both methods. Nothing happens when ReportPath is empty. The row
	''' filling and the name-list update are separate Try blocks, so a failure in the first still
	''' lets names be registered.
	''' </summary>
	Public Shared Sub LoadReportDetailsIntoTaskGrid2(ByRef ReportDetails As ReportSettings, ByRef Grid As DataGridView)
		'Load values to the Grid.
		If Not (ReportDetails Is Nothing) AndAlso Not (Grid Is Nothing) Then
			If ReportDetails.ReportPath.Length > 0 Then
				' Sets ReportName to the scope from GetReportScope ("Web Application", "Site",
				' "List" or ""). Both the ListTemplate choice and the name-list choice below
				' depend on it.
				ReportDetails.ReportName = GetReportScope(ReportDetails.ReportPath)
				Try
					Dim Dgrow As DataRow
					For Each Dgrow In ReportDetails.ReportData.Rows
						Grid.Rows.Add()
						' The ReportName cell holds ReportPath for a new report and OutputFileName
						' for an existing one. ReadReportSettingsFromGrid uses the same rule to
						' match rows on the first cell.
						If DatabaseManager.IsExistingReport = False Then
							Grid.Rows(Grid.RowCount - 1).Cells("ReportName").Value = ReportDetails.ReportPath
						Else
							Grid.Rows(Grid.RowCount - 1).Cells("ReportName").Value = ReportDetails.OutputFileName
						End If
						Grid.Rows(Grid.RowCount - 1).Cells("Scope").Value = Dgrow(0).ToString()
						Grid.Rows(Grid.RowCount - 1).Cells("URL").Value = Dgrow(1).ToString()
						Grid.Rows(Grid.RowCount - 1).Cells("Criteria").Value = Dgrow(5).ToString()
						Grid.Rows(Grid.RowCount - 1).Cells(3).Style.WrapMode = DataGridViewTriState.True
						' Only List reports fill ListTemplate. Any other report hides the whole
						' column, which also hides it for List rows added earlier.
						If ReportDetails.ReportName = "List" Then
							Grid.Rows(Grid.RowCount - 1).Cells("ListTemplate").Value = Dgrow(2).ToString()
						Else
							Grid.Columns("ListTemplate").Visible = False
						End If
						Grid.Rows(Grid.RowCount - 1).Cells("GroupBy").Value = Dgrow(3).ToString()
						Grid.Rows(Grid.RowCount - 1).Cells("Days").Value = Dgrow(4).ToString()
						' DeliveryOption is always written as "Export,Publish".
						' ReadReportSettingsFromGrid overwrites it with the same text.
						Grid.Rows(Grid.RowCount - 1).Cells("DeliveryOption").Value = "Export,Publish"
						Grid.Rows(Grid.RowCount - 1).Cells("ExportPath").Value = ReportDetails.Author
						Grid.Rows(Grid.RowCount - 1).Cells("ExportFormat").Value = ReportDetails.Subject
						Grid.Rows(Grid.RowCount - 1).Cells("PublishPath").Value = ReportDetails.Keywords
						Grid.Rows(Grid.RowCount - 1).Cells("PublishFormat").Value = ReportDetails.Comments
						Grid.Rows(Grid.RowCount - 1).Cells("PublishOption").Value = ReportDetails.Company
						Grid.Rows(Grid.RowCount - 1).Cells("FileSettings").Value = ReportDetails.Header
						Grid.Rows(Grid.RowCount - 1).Cells("FileNameMask").Value = ReportDetails.Watermark
						Dim Header As String = ""
						Dim j As Integer
						' Trims each field name in place on ReportDetails, then joins the names
						' with CR LF. For example, {" A", "B "} becomes "A" CR LF "B".
						' ReadReportSettingsFromGrid splits on CR and trims away the LF that is
						' left.
						For j = 0 To ReportDetails.FieldNames.Length - 1
							ReportDetails.FieldNames(j) = ReportDetails.FieldNames(j).Trim()
							Header = IIf(Header = "", ReportDetails.FieldNames(j), (Header + Chr(13) & Chr(10) + ReportDetails.FieldNames(j)))
						Next
						Grid.Rows(Grid.RowCount - 1).Cells("HeaderNameMasks").Value = Header
						Grid.Rows(Grid.RowCount - 1).Cells("Print").Value = ReportDetails.Footer
						Grid.Rows(Grid.RowCount - 1).Cells("SMTPServerName").Value = ReportDetails.PrinterName
						Grid.Rows(Grid.RowCount - 1).Cells("EmailSenderAddress").Value = ReportDetails.OutputFolder
						Grid.Rows(Grid.RowCount - 1).Cells("EmailOutboundAddress").Value = ReportDetails.Format
						Grid.Rows(Grid.RowCount - 1).Cells("EmailSubject").Value = ReportDetails.Filter
						Grid.Rows(Grid.RowCount - 1).Cells("EmailBodyText").Value = ReportDetails.GroupBy
						Grid.Rows(Grid.RowCount - 1).Cells("EmailAttachmentFormat").Value = ReportDetails.SummaryText
						' PrintToFile is stored as the text "1" or "0". The reader treats only "1"
						' as True.
						If ReportDetails.PrintToFile = True Then
							Grid.Rows(Grid.RowCount - 1).Cells("ZipStatus").Value = "1"
						Else
							Grid.Rows(Grid.RowCount - 1).Cells("ZipStatus").Value = "0"
						End If
						Grid.Rows(Grid.RowCount - 1).Cells("IsLandscapeMode").Value = ReportDetails.IsLandscape
						Grid.Rows(Grid.RowCount - 1).Cells("PageRightMargin").Value = ReportDetails.PageMargins.Right
						Grid.Rows(Grid.RowCount - 1).Cells("PageLeftMargin").Value = ReportDetails.PageMargins.Left
						Grid.Rows(Grid.RowCount - 1).Cells("PageTopMargin").Value = ReportDetails.PageMargins.Top
						Grid.Rows(Grid.RowCount - 1).Cells("PageBottomMargin").Value = ReportDetails.PageMargins.Bottom
						Grid.Rows(Grid.RowCount - 1).Cells("PageRawKind").Value = ReportDetails.SelectedPaperSize.RawKind
						Grid.Rows(Grid.RowCount - 1).Cells("PageHeight").Value = ReportDetails.SelectedPaperSize.Height
						Grid.Rows(Grid.RowCount - 1).Cells("PageWidth").Value = ReportDetails.SelectedPaperSize.Width
					Next
				Catch ex As Exception
					ErrorLog.ActiveErrorLogWriter.WriteToLog(ReportManagerLog, "LoadReportDetailsIntoTaskGrid()- Load values to grid", ex.Message)
				End Try
				' Adds the display name to the list that matches the report's scope. A report
				' whose scope is "" goes into none of the three lists.
				Try
					Dim DisplayName As String
					If DatabaseManager.IsExistingReport = False Then
						DisplayName = ReportDetails.ReportPath
					Else
						DisplayName = ReportDetails.OutputFileName
					End If
					If ReportDetails.ReportName = "Web Application" Then
						' Each list starts with "|", so an empty string means the list has no
						' names yet. The first name A gives "|A".
						If WebApplicationNames = "" Then
							WebApplicationNames = "|" & DisplayName
						Else
							' The name is matched between separators, so only an identical
							' entry already present counts as present and is not added.
							If (WebApplicationNames & "|").Contains("|" & DisplayName & "|") = False Then
								WebApplicationNames = WebApplicationNames & "|" & DisplayName
							End If
						End If
					ElseIf ReportDetails.ReportName = "Site" Then
						If SiteNames = "" Then
							SiteNames = "|" & DisplayName
						Else
							If (SiteNames & "|").Contains("|" & DisplayName & "|") = False Then
								SiteNames = SiteNames & "|" & DisplayName
							End If
						End If
					ElseIf ReportDetails.ReportName = "List" Then
						If ListNames = "" Then
							ListNames = "|" & DisplayName
						Else
							If (ListNames & "|").Contains("|" & DisplayName & "|") = False Then
								ListNames = ListNames & "|" & DisplayName
							End If
						End If
					End If
					' Runs over every grid row, including rows from earlier loads, to set wrapping
					' on cells 3 and 15.
					Dim i As Long
					For i = 0 To Grid.Rows.Count - 1
						Grid.Rows(i).Cells(3).Style.WrapMode = DataGridViewTriState.True
						Grid.Rows(i).Cells(15).Style.WrapMode = DataGridViewTriState.True
					Next
				Catch ex As Exception
					ErrorLog.ActiveErrorLogWriter.WriteToLog(ReportManagerLog, "LoadReportDetailsIntoTaskGrid()- Add reports into list", ex.Message)
				End Try
			End If
		End If
	End Sub

	''' <summary>
	''' Maps a report display name to its scope: "Web Application", "Site" or "List". Any name not
	''' listed returns "". Matching is on the exact text. The Site audit names use a hyphen, while
	''' the List audit names use an en dash, so a lookalike dash does not match. "Page Visits" maps
	''' to Web Application, but "Audit - Page Visits" maps to Site.
	''' </summary>
	Public Shared Function GetReportScope(ByVal Reportname As String) As String
		Dim Scope As String = ""
		Select Case Reportname
			Case "Content Databases", "Data Retrieval Settings", "Page Visits", "Self Service Site Management", "Site Collection Administrators", "Site Collection Features", "Site Collection Quotas and Locks", "Site Collection Summary", "Site Collection Workflow Templates", "Web Application E-Mail Settings", "Web Application Features", "Web Application General Settings", "Web Application Summary", "Web Application Use Confirmation and Deletion", "Web Part Pages Security", "Web Application User Permissions", "Blocked File Types"
				Scope = "Web Application"
			Case "Alerts", "Audit - Deleted Sites", "Audit - Deleted Lists", "Audit - Search", "Audit - Group Created", "Audit - Group Deleted", "Audit - Group Member Added", "Audit - Group Member Deleted", "Audit - Page Visits", "Audit - Permissions Changed", "Audit - Permission Inheritance Changed", "Audit - Permission Level Added", "Audit - Permission Level Modified", "Audit - Permission Level Deleted", "List Templates", "Page Hits", "Site Columns", "Recycle Bin Summary", "Site Content Types", "Site Features", "Site Hits Summary", "Site Group Settings", "Site Permission Levels", "Site Summary", "Site Settings", "Site Security", "Site Visitors", "Site Permissions", "Web Parts", "Web Pages", "Web Parts Utilization", "Site User Logon", "Regional Settings", "Page Hits - Monthly Usage", "Site Visitors - Monthly Usage", "Site Hits Summary - Monthly Usage", "Invited Users - Feature Status"
				Scope = "Site"
			Case "Last Deleted Items", "Audit – Checked-In Items", "Audit – Checked-Out Items", "Audit – Copied Items", "Audit – Renamed Items", "Audit – Deleted Items", "Audit – Restored Items", "Audit – Profile Changed", "Audit – Visited Items", "Audit – Updated Items", "Checked Out Documents (Library only)", "File Types", "Last Modified Items", "List Folders Security", "List General Settings", "List Columns", "List Hits", "List Visits", "List Item Summary", "List Item Security", "List Views", "List Permissions", "List Summary", "List Workflow Settings", "List Workflow Status - Completed", "List Workflow Status - In Progress", "List Workflow Status - Not Started", "List Workflow Status - Failed", "List Workflow Status - Error Occurred", "List Workflow Status - Canceled", "Newly Added Items", "Version History (Library only)", "Added Items", "Modified Items", "Deleted Items", "List Activity", "List Hits - Monthly Usage"
				Scope = "List"
		End Select
		Return Scope
	End Function

	''' <summary>
	''' Builds a new ReportSettings from one grid row. It also writes the DeliveryOption cell of
	''' that row. The settings fields are read in one Try block. Path, scope and ReportData are read
	''' in a second block only when UpdateValuestoDataTable is True. A failure partway through is
	''' logged, and the object is still returned with the fields filled up to that point.
	''' </summary>
	Public Shared Function ReadReportSettingsFromGrid(ByRef Grid As DataGridView, ByRef RowIndex As Integer, Optional ByRef UpdateValuestoDataTable As Boolean = True) As ReportSettings
		Dim Dgrow As DataRow
		Dim ReportDetails As New ReportSettings
		Dim CurrentReportName As String
		Dim ActualReportName As String = ""
		Try
			Grid.Rows(RowIndex).Cells("DeliveryOption").Value = "Export,Publish"
			ReportDetails.Author = Grid.Rows(RowIndex).Cells("ExportPath").Value
			ReportDetails.Subject = Grid.Rows(RowIndex).Cells("ExportFormat").Value
			ReportDetails.Keywords = Grid.Rows(RowIndex).Cells("PublishPath").Value
			ReportDetails.Comments = Grid.Rows(RowIndex).Cells("PublishFormat").Value
			ReportDetails.Company = Grid.Rows(RowIndex).Cells("PublishOption").Value
			ReportDetails.Header = Grid.Rows(RowIndex).Cells("FileSettings").Value
			ReportDetails.Watermark = Grid.Rows(RowIndex).Cells("FileNameMask").Value

			' Splits the text on CR and trims each piece, which removes the LF. For example, "A"
			' CR LF "B" gives {"A", "B"}. An empty cell gives a zero-length FieldNames array
			' instead of Nothing.
			If Convert.ToString(Grid.Rows(RowIndex).Cells("HeaderNameMasks").Value) <> "" Then
				Dim HeaderNameMasks() As String = Grid.Rows(RowIndex).Cells("HeaderNameMasks").Value.ToString().Split(Chr(13))
				Dim i As Integer
				For i = 0 To HeaderNameMasks.Length - 1
					HeaderNameMasks(i) = HeaderNameMasks(i).Trim()
				Next
				ReportDetails.FieldNames = HeaderNameMasks
			Else
				Array.Resize(ReportDetails.FieldNames, 0)
			End If

			ReportDetails.Footer = Grid.Rows(RowIndex).Cells("Print").Value
			' Margins, paper size and orientation fall back to the new object's own values when a
			' cell does not convert.
			ReportDetails.IsLandscape = CellToBoolean(Grid.Rows(RowIndex).Cells("IsLandscapeMode").Value, ReportDetails.IsLandscape)
			' Addition for margin and papersize.
			ReportDetails.PageMargins.Right = CellToInteger(Grid.Rows(RowIndex).Cells("PageRightMargin").Value, ReportDetails.PageMargins.Right)
			ReportDetails.PageMargins.Left = CellToInteger(Grid.Rows(RowIndex).Cells("PageLeftMargin").Value, ReportDetails.PageMargins.Left)
			ReportDetails.PageMargins.Top = CellToInteger(Grid.Rows(RowIndex).Cells("PageTopMargin").Value, ReportDetails.PageMargins.Top)
			ReportDetails.PageMargins.Bottom = CellToInteger(Grid.Rows(RowIndex).Cells("PageBottomMargin").Value, ReportDetails.PageMargins.Bottom)
			ReportDetails.SelectedPaperSize.RawKind = CellToInteger(Grid.Rows(RowIndex).Cells("PageRawKind").Value, ReportDetails.SelectedPaperSize.RawKind)
			ReportDetails.SelectedPaperSize.Height = CellToInteger(Grid.Rows(RowIndex).Cells("PageHeight").Value, ReportDetails.SelectedPaperSize.Height)
			ReportDetails.SelectedPaperSize.Width = CellToInteger(Grid.Rows(RowIndex).Cells("PageWidth").Value, ReportDetails.SelectedPaperSize.Width)
			ReportDetails.PrinterName = Grid.Rows(RowIndex).Cells("SMTPServerName").Value
			ReportDetails.OutputFolder = Grid.Rows(RowIndex).Cells("EmailSenderAddress").Value
			ReportDetails.Format = Grid.Rows(RowIndex).Cells("EmailOutboundAddress").Value
			ReportDetails.Filter = Grid.Rows(RowIndex).Cells("EmailSubject").Value
			ReportDetails.SummaryText = Grid.Rows(RowIndex).Cells("EmailAttachmentFormat").Value
			ReportDetails.GroupBy = Grid.Rows(RowIndex).Cells("EmailBodyText").Value
			If Grid.Rows(RowIndex).Cells("ZipStatus").Value = "1" Then
				ReportDetails.PrintToFile = True
			Else
				ReportDetails.PrintToFile = False
			End If
		Catch ex As Exception
			ErrorLog.ActiveErrorLogWriter.WriteToLog(ReportManagerLog, "SetReportSettingsDetails()- Add grid values to report details", ex.Message)
		End Try
		' When this is False, ReportPath, ReportName, OutputFileName and ReportData keep the
		' values a new ReportSettings has.
		If UpdateValuestoDataTable = True Then
			Try
				If DatabaseManager.IsExistingReport = False Then
					ReportDetails.ReportPath = Grid.Rows(RowIndex).Cells("ReportName").Value
					ReportDetails.ReportName = GetReportScope(ReportDetails.ReportPath)
					CurrentReportName = ReportDetails.ReportPath
				Else
					ReportDetails.OutputFileName = Grid.Rows(RowIndex).Cells("ReportName").Value
					' For an existing report, the stored name is looked up through
					' GetCustomReportSettings2. The ActualReportName it returns becomes
					' ReportPath, and the scope is derived from it.
					DatabaseManager.GetCustomReportSettings2(Grid.Rows(RowIndex).Cells("ReportName").Value, ActualReportName, DatabaseManager.SelectedFieldsText, DatabaseManager.CriteriaText)
					ReportDetails.ReportPath = ActualReportName
					ReportDetails.ReportName = GetReportScope(ActualReportName)
					CurrentReportName = ReportDetails.OutputFileName
				End If
				' Ensures ReportData has the six positional columns before rows are added to it.
				Call SetReportTableProperties2(ReportDetails.ReportData)
				For j As Integer = 0 To Grid.RowCount - 1
					' Collects every grid row whose first cell equals this report's name,
					' whichever row RowIndex pointed at. A report spread over several scope rows
					' therefore comes back as one settings object with one data row per grid row.
					If Grid.Rows(j).Cells(0).Value = CurrentReportName Then
						Dgrow = ReportDetails.ReportData.NewRow
						Dgrow(0) = Grid.Rows(j).Cells("Scope").Value
						Dgrow(1) = Grid.Rows(j).Cells("URL").Value
						Dgrow(2) = Grid.Rows(j).Cells("ListTemplate").Value
						Dgrow(3) = Grid.Rows(j).Cells("GroupBy").Value
						Dgrow(4) = Grid.Rows(j).Cells("Days").Value
						Dgrow(5) = Grid.Rows(j).Cells("Criteria").Value
						ReportDetails.ReportData.Rows.Add(Dgrow)
					End If
				Next
			Catch ex As Exception
				ErrorLog.ActiveErrorLogWriter.WriteToLog(ReportManagerLog, "SetReportSettingsDetails()- Set reports details into datatable", ex.Message)
			End Try
		End If
		Return ReportDetails
	End Function

	''' <summary>
	''' CInt rounds to the nearest even number on .5, so "12.5" gives 12. A Nothing cell gives 0.
	''' Non-numeric text or DBNull throws; the error is logged and Current is returned.
	''' </summary>
	Private Shared Function CellToInteger(ByVal Value As Object, ByVal Current As Integer) As Integer
		Try
			Return CInt(Value)
		Catch ex As Exception
			ErrorLog.ActiveErrorLogWriter.WriteToLog(ReportManagerLog, "CellToInteger()", ex.Message)
			Return Current
		End Try
	End Function

	''' <summary>
	''' CBool accepts "True", "False" and numeric text such as "1". A Nothing cell gives False.
	''' Other text throws; the error is logged and Current is returned.
	''' </summary>
	Private Shared Function CellToBoolean(ByVal Value As Object, ByVal Current As Boolean) As Boolean
		Try
			Return CBool(Value)
		Catch ex As Exception
			ErrorLog.ActiveErrorLogWriter.WriteToLog(ReportManagerLog, "CellToBoolean()", ex.Message)
			Return Current
		End Try
	End Function

	''' <summary>
	''' Copies one section of CurrentReport onto the ReportGrid rows of each report named in
	''' changedReports. Control selects the section, and any other Control value does nothing. Empty
	''' names are skipped. Each section has its own Try block, so a failure is logged and the rest
	''' of that section is abandoned.
	''' </summary>
	Public Shared Sub UpdateApplyToValues(ByVal Control As String, ByVal changedReports() As String)
		Dim index As Integer
		Dim StringCount As Integer
		Dim CriteriaIndex As Integer
		Dim ScopeAndURLRow As DataGridViewRow
		Dim changedReport As String
		Dim DtTMpRow As DataRow
		Dim checkFlag As Boolean
		Dim objTmpRowOr As DataGridViewRow
		objTmpRowOr = New DataGridViewRow
		checkFlag = False
		Select Case Control
			Case "ScopeandURL"
				Try
					For StringCount = 0 To UBound(changedReports)
						changedReport = changedReports(StringCount)
						If changedReport.Length > 0 Then
							' For each scope row of CurrentReport, scans the grid rows of the
							' report. checkFlag True means the scope row is already represented
							' and nothing is added.
							For Each DtTMpRow In CurrentReport.ReportData.Rows
								checkFlag = False
								For Each ScopeAndURLRow In ReportGrid.Rows
									If ScopeAndURLRow.Cells(0).Value = changedReport Then
										Select Case changedReport
											' For these reports, a matching URL in cell 2, or "Not
											' Applicable" there, counts as present. A grid row of
											' the report with a different scope in cell 1 also
											' stops the scan. A row with the same scope but a
											' different URL becomes the template.
											Case "List Item Summary", "List Folders Security", "List Item Security", "Version History (Library only)", "Newly Added Items", "Last Modified Items", "Added Items", "Modified Items", "Deleted Items", "Checked Out Documents (Library only)", "Last Deleted Items", "List Visits", "List Workflow Status - Completed", "List Workflow Status - In Progress", "List Workflow Status - Not Started", "List Workflow Status - Failed", "List Workflow Status - Error Occurred", "List Workflow Status - Canceled", "Audit – Visited Items", "Audit – Updated Items", "Audit – Copied Items", "Audit – Renamed Items", "Audit – Checked-In Items", "Audit – Checked-Out Items", "Audit – Deleted Items", "Audit – Restored Items", "Audit – Profile Changed", "List Templates", "Audit - Page Visits", "Audit - Deleted Sites", "Audit - Deleted Lists", "Audit - Search", "Audit - Group Created", "Audit - Group Deleted", "Audit - Group Member Added", "Audit - Group Member Deleted", "Audit - Permissions Changed", "Audit - Permission Inheritance Changed", "Audit - Permission Level Added", "Audit - Permission Level Modified", "Audit - Permission Level Deleted", "Content Databases", "Data Retrieval Settings", "Self Service Site Management", "Site Collection Features", "Web Application E-Mail Settings", "Web Application Features", "Web Application General Settings", "Web Application Summary", "Web Application Use Confirmation and Deletion", "Web Application User Permissions", "Web Part Pages Security"
												If ScopeAndURLRow.Cells(2).Value = DtTMpRow(1).ToString Or ScopeAndURLRow.Cells(2).Value = "Not Applicable" Then
													checkFlag = True
													' Exit For leaves only the scan over grid rows and
													' continues with the next ReportData row.
													Exit For
												End If
												If ScopeAndURLRow.Cells(1).Value <> DtTMpRow(0).ToString Then
													checkFlag = True
													Exit For
												Else
													checkFlag = False
													objTmpRowOr = ScopeAndURLRow
												End If
											Case Else
												If ScopeAndURLRow.Cells(2).Value = DtTMpRow(1).ToString Or ScopeAndURLRow.Cells(2).Value = "Not Applicable" Then
													checkFlag = True
													Exit For
												End If
												checkFlag = False
												objTmpRowOr = ScopeAndURLRow
										End Select
									End If
								Next
								' objTmpRowOr is not reset for each data row. If no grid row of
								' the report was scanned, the template is whatever was stored
								' last, which at first is an empty row with no cells, so only the
								' six named cells get values.
								If checkFlag = False Then
									ReportGrid.Rows.Add()
									ReportGrid.Item("Scope", ReportGrid.RowCount - 1).Value = DtTMpRow(0).ToString()
									ReportGrid.Item("URL", ReportGrid.RowCount - 1).Value = DtTMpRow(1).ToString
									ReportGrid.Item("ListTemplate", ReportGrid.RowCount - 1).Value = DtTMpRow(2).ToString
									ReportGrid.Item("GroupBY", ReportGrid.RowCount - 1).Value = DtTMpRow(3).ToString
									ReportGrid.Item("Days", ReportGrid.RowCount - 1).Value = DtTMpRow(4).ToString
									ReportGrid.Item("Criteria", ReportGrid.RowCount - 1).Value = DtTMpRow(5).ToString
									For index = 0 To objTmpRowOr.Cells.Count - 1
										' Cells 1 to 6 are not copied from the template. Every
										' other cell, including the report name in cell 0, comes
										' from the template row.
										If index <> 1 And index <> 2 And index <> 3 And index <> 4 And index <> 5 And index <> 6 Then
											ReportGrid.Item(index, ReportGrid.RowCount - 1).Value = objTmpRowOr.Cells(index).Value
										End If
									Next
									' Rows appended here are hidden.
									ReportGrid.Rows(ReportGrid.RowCount - 1).Visible = False
								End If
							Next
						End If
					Next
				Catch ex As Exception
					ErrorLog.ActiveErrorLogWriter.WriteToLog(ReportManagerLog, "UpdateApplytoValues()- ScopeandURL", ex.Message)
				End Try
			Case "Criteria"
				Try
					For StringCount = 0 To UBound(changedReports)
						changedReport = changedReports(StringCount)
						If changedReport.Length > 0 Then
							' Updates Criteria only on grid rows of the report whose scope in cell
							' 1 and URL in cell 2 both equal a CurrentReport data row.
							CriteriaIndex = ReportGrid.Columns("Criteria").Index
							For Each DtTMpRow In CurrentReport.ReportData.Rows
								For Each ScopeAndURLRow In ReportGrid.Rows
									If ScopeAndURLRow.Cells(0).Value = changedReport Then
										If ScopeAndURLRow.Cells(1).Value = DtTMpRow(0).ToString And ScopeAndURLRow.Cells(2).Value = DtTMpRow(1).ToString Then
											ScopeAndURLRow.Cells(CriteriaIndex).Value = DtTMpRow(5).ToString
										End If
									End If
									ScopeAndURLRow = Nothing
								Next
								DtTMpRow = Nothing
							Next
						End If
					Next
				Catch ex As Exception
					ErrorLog.ActiveErrorLogWriter.WriteToLog(ReportManagerLog, "UpdateApplytoValues()- Criteria", ex.Message)
				End Try
			Case "DeliveryOptions"
				Try
					For StringCount = 0 To UBound(changedReports)
						changedReport = changedReports(StringCount)
						If changedReport.Length > 0 Then
							' The same five values are written once for each ReportData row. The
							' result is the same each time, but if ReportData is empty, nothing is
							' written.
							For Each DtTMpRow In CurrentReport.ReportData.Rows
								For Each ScopeAndURLRow In ReportGrid.Rows
									If ScopeAndURLRow.Cells(0).Value = changedReport Then
										' Cells 8 to 12 are addressed by index, so they line up
										' with ExportPath through PublishOption only while the
										' grid keeps those columns in those positions.
										ReportGrid.Item(8, ScopeAndURLRow.Index).Value = CurrentReport.Author
										ReportGrid.Item(9, ScopeAndURLRow.Index).Value = CurrentReport.Subject
										ReportGrid.Item(10, ScopeAndURLRow.Index).Value = CurrentReport.Keywords
										ReportGrid.Item(11, ScopeAndURLRow.Index).Value = CurrentReport.Comments
										ReportGrid.Item(12, ScopeAndURLRow.Index).Value = CurrentReport.Company
									End If
								Next
							Next
						End If
					Next
				Catch ex As Exception
					ErrorLog.ActiveErrorLogWriter.WriteToLog(ReportManagerLog, "UpdateApplytoValues()- DeliveryOptions", ex.Message)
				End Try
			Case "FileSettings"
				Try
					For StringCount = 0 To UBound(changedReports)
						changedReport = changedReports(StringCount)
						If changedReport.Length > 0 Then
							For Each DtTMpRow In CurrentReport.ReportData.Rows
								For Each ScopeAndURLRow In ReportGrid.Rows
									If ScopeAndURLRow.Cells(0).Value = changedReport Then
										' Cells 13 and 14 are written by index and line up with
										' FileSettings and FileNameMask only at those positions.
										' As above, an empty ReportData means nothing is written.
										ReportGrid.Item(13, ScopeAndURLRow.Index).Value = CurrentReport.Header
										ReportGrid.Item(14, ScopeAndURLRow.Index).Value = CurrentReport.Watermark
									End If
								Next
							Next
						End If
					Next
				Catch ex As Exception
					ErrorLog.ActiveErrorLogWriter.WriteToLog(ReportManagerLog, "UpdateApplytoValues()- FileSettings", ex.Message)
				End Try
		End Select
	End Sub

	''' <summary>
	''' Resizes DestGrid to the source's column and row counts, then copies column names and cell
	''' values one cell at a time. Setting the two counts happens outside the Try block, so an
	''' exception there reaches the caller. Column names are set inside the row loop, so a source
	''' with no rows leaves the destination's column names as they were.
	''' </summary>
	Public Shared Sub CopyGridValues2(ByVal sourceGrid As DataGridView, ByVal DestGrid As DataGridView)
		DestGrid.ColumnCount = sourceGrid.ColumnCount
		DestGrid.RowCount = sourceGrid.RowCount
		Dim colIndex As Integer
		Dim rowIndex As Integer
		Try
			For rowIndex = 0 To sourceGrid.RowCount - 1
				For colIndex = 0 To sourceGrid.ColumnCount - 1
					DestGrid.Columns(colIndex).Name = sourceGrid.Columns(colIndex).Name
					DestGrid.Item(colIndex, rowIndex).Value = sourceGrid.Item(colIndex, rowIndex).Value
				Next
			Next
		Catch ex As Exception
			ErrorLog.ActiveErrorLogWriter.WriteToLog(ReportManagerLog, "CopyGridValues()", ex.Message)
		End Try
	End Sub

	''' <summary>
	''' Runs three writes in a fixed order, and each starts only if the previous one returned True.
	''' The result is True only when all three return True. An exception is logged and gives False.
	''' Only the first write receives iNode.
	''' </summary>
	Public Shared Function WriteTaskDetailsToDatabase(ByVal iNode As Integer) As Boolean
		Dim bData As Boolean = True
		Try
			DatabaseManager.EnsureSettingsDirectory()
			If DatabaseManager.SetTaskPropertiesIntoDB2(TaskDetailsWritten, iNode, False, False) Then
				If DatabaseManager.SetTasksReportsSettings2(TaskDetailsWritten) Then
					If DatabaseManager.SetTasksReportsExportSettings2(TaskDetailsWritten) = False Then
						bData = False
					End If
				Else
					bData = False
				End If
			Else
				bData = False
			End If
			Return bData
		Catch EX As Exception
			ErrorLog.ActiveErrorLogWriter.WriteToLog(ReportManagerLog, "WriteTaskDetailsIntoDBs()", EX.Message)
			Return False
		End Try
	End Function

	''' <summary>
	''' Bundles page settings from System.Drawing.Printing with a printer name. Margins, PaperSize
	''' and PaperSource are classes, so copying the structure shares those objects instead of
	''' duplicating them.
	''' </summary>
	Public Structure PageSetup
		'Variables used for page setup.
		Public PageMargins As Margins
		Public Paper As PaperSize
		Public PrintRangeMode As PrintRange
		Public Tray As PaperSource
		Public PrintInLandscape As Boolean
		Public PrinterName As String
		Public Sub New(ByVal newMargins As Margins, _
				 ByVal newPaperSize As PaperSize, _
				 ByVal newPrintRange As PrintRange, ByVal newPaperSource As PaperSource, _
				  ByVal newLandscapeMode As Boolean, ByVal newPrinterName As String)
			Me.PageMargins = newMargins
			Me.Paper = newPaperSize
			Me.PrintRangeMode = newPrintRange
			Me.Tray = newPaperSource
			Me.PrintInLandscape = newLandscapeMode
			Me.PrinterName = newPrinterName
		End Sub
	End Structure
	' The collector a scheduled task runs for one report: part 008's web application, site or list
	' report, given the database, scope key, scope option, URL, list template, days and run flags.
	Public Shared Function GetReportCategoryInstance(ByVal database As String, ByVal category As String, ByVal scope As Integer, ByVal url As String, ByVal listTemplate As String, ByVal days As Integer, ByVal flag As Boolean, ByVal isRunNow As Boolean, ByVal taskName As String) As Object
		Select Case category
			Case "WEBAPPLICATION"
				Return New ListReports.WebApplicationReport(database, category, scope, url, days, flag, isRunNow, taskName)
			Case "SITE"
				Return New ListReports.SiteReport(database, category, scope, url, days, flag, isRunNow, taskName)
			Case "LIST"
				Return New ListReports.ListReport(database, category, scope, url, listTemplate, days, flag, isRunNow, taskName)
		End Select
		' Any category other than the three exact uppercase keys returns Nothing. listTemplate is
		' passed only to the list collector.
		Return Nothing
	End Function

End Class
