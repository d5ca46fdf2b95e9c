' A wizard page on which the user builds, for the current report, a list of scope and URL rows
' kept in a six-column grid: Scope, URL, ListTemplate, GroupBy, Days and Criteria. BeforeEnter
' creates the columns, shows the option panel for the report kind (Web Application, Site or List)
' and refills the grid from the report's ReportData table. The Add button and the
' all-web-applications option pass the URL through IsValidInput and AddUrlToTheList, which
' normalise the trailing slash, reject duplicates and append a row. The SelectedScope field is the
' state the handlers share: option clicks and the option-status routines write it, and new rows
' and the panel VisibleChanged handlers read it. The grid is written back through
' ReportManager.UpdateValuesToReportTable on BeforeLeave and in ValidatePageData, and
' ReportManager.PendingReportCount is reset on entry and then follows rows added and removed.
Imports Microsoft.SharePoint
Imports System.Data.SqlClient
Imports Pelvera.Office.Application.Logging
Imports UiFramework
Imports AppCore
Imports LocalizedText

Public Class ScopeAndUrlPage
    Inherits WizardPageBase

    ''' <summary>
    ''' Scope text that AddUrlToTheList writes into column 0 of each new row. It is usually an
    ''' option's Text with every "&amp;" mnemonic marker removed, so that it equals plain strings
    ''' such as "Connected list only" that other handlers compare against.
    ''' </summary>
    Private SelectedScope As String
    ''' <summary>
    ''' Level handed to EditScopeForm. GetReportScopeLevel2 fills it: 0 for any report that is not a
    ''' Site report, 1 for the Site audit reports, 2 for "List Templates" and 3 for the other Site
    ''' reports.
    ''' </summary>
    Private ScopeLevel As Integer

#Region " Control Events "

#Region " Button Click and Control events "

#Region "cmdAdd_Click"
    ''' <summary>
    ''' AddUrlToTheList shows a message and adds no row when the URL is a duplicate. Comparing the
    ''' row count before and after the call therefore shows whether a row was really added, so the
    ''' pending count grows only then.
    ''' </summary>
    Private Sub AddButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles AddButton.Click
        Cursor.Current = Cursors.WaitCursor

        If IsValidInput() = True Then
            Dim intRowCountBefore As Integer = ScopeAndUrlGrid.RowCount
            AddUrlToTheList(SiteUrlComboBox.Text)
            ' Example: with 2 rows before the call and 3 after it, PendingReportCount rises by
            ' one. With 2 rows before and 2 after (a duplicate), it is left alone.
            If ScopeAndUrlGrid.RowCount > intRowCountBefore Then ReportManager.PendingReportCount += 1
        End If

        ' Focus goes back to the URL box so the next URL can be typed straight away, and the
        ' widths are recomputed because the new row may hold the longest text.
        SiteUrlComboBox.Focus()
        SetGridColumnsWidth()

        Cursor.Current = Cursors.Default
    End Sub
#End Region

#Region "optLevel_CheckedChanged"
    Private Sub SiteLevelOption_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs)
        If AllSitesOption.Checked Then
            SelectedScope = "All sites in web application"
        ElseIf ConnectedAndSubSitesOption.Checked Then
            SelectedScope = "Connected site and its sub-sites"
        ElseIf ConnectedSiteOnlyOption.Checked Then
            SelectedScope = "Connected site only"
        End If
    End Sub
#End Region

#Region "AfterEnter"
    ''' <summary>
    ''' Runs after BeforeEnter has reloaded the rows. The row-dependent buttons are enabled when
    ''' rows exist, and this handler leaves them as they were when the grid is empty.
    ''' </summary>
    Private Sub ScopeAndUrlPage_AfterEnter(ByVal page As WizardPageBase) Handles MyBase.AfterEnter
        ConnectedListOnlyOption.Focus()
        If ScopeAndUrlGrid.Rows.Count > 0 Then
            EditButton.Enabled = True
            RemoveButton.Enabled = True
            ApplyToButton.Enabled = True
        End If
    End Sub
#End Region

#Region "BeforeEnter"
    ''' <summary>
    ''' Resetting the counter here means it counts only the rows added and removed during this visit
    ''' to the page.
    ''' </summary>
    Private Sub ScopeAndUrlPage_BeforeEnter(ByVal page As WizardPageBase) Handles MyBase.BeforeEnter
        ' To keep track of number of rows to be inserted in report details table
        ReportManager.PendingReportCount = 0

        ' A new report shows its ReportPath in the label. A report that already exists in the
        ' database shows its OutputFileName.
        If Not DatabaseManager.IsExistingReport Then
            ReportNameLabel.Text = ReportManager.CurrentReport.ReportPath
        Else
            ReportNameLabel.Text = ReportManager.CurrentReport.OutputFileName
        End If

        ' This must run before the panel code below, because that code looks up the "ListTemplate"
        ' column by name, and the lookup fails until the columns exist.
        AddColumnsToScopeAndUrlGrid()

        Try
            ' ReportName chooses which of the three option panels is visible. Any other name
            ' leaves the panels as they are, and the page goes on to load the rows.
            If ReportManager.CurrentReport.ReportName = "Web Application" Then
                WebApplicationPanel.Visible = True
                SitePanel.Visible = False
                ListPanel.Visible = False
                ListTemplateButton.Visible = False
                ScopeAndUrlGrid.Columns("ListTemplate").Visible = False
                WebApplicationPanel.Focus()
                ' IsReportLoaded is False only while the user has not yet touched an option or the
                ' URL box. Only then is the default web application scope text set, so an earlier
                ' choice is kept on later visits.
                If DatabaseManager.IsReportLoaded = False Then
                    SelectedScope = "Connected web application only"
                End If
            ElseIf ReportManager.CurrentReport.ReportName = "Site" Then
                WebApplicationPanel.Visible = False
                SitePanel.Visible = True
                ListPanel.Visible = False
                ListTemplateButton.Visible = False
                ScopeAndUrlGrid.Columns("ListTemplate").Visible = False
                SitePanel.Focus()
                ' This sets which site options are enabled and checked for the report path, and it
                ' also sets SelectedScope.
                SetSiteOptionsStatus()
            ElseIf ReportManager.CurrentReport.ReportName = "List" Then
                WebApplicationPanel.Visible = False
                SitePanel.Visible = False
                ListPanel.Visible = True
                ListTemplateButton.Visible = True
                ListPanel.Focus()
                ' For List reports the template column is shown here only when rows already exist.
                ' RowsAdded shows it again as the rows below are loaded.
                If ScopeAndUrlGrid.Rows.Count > 0 Then
                    ScopeAndUrlGrid.Columns("ListTemplate").Visible = True
                End If
                SetListOptionsStatus()
            End If
        Catch ex As Exception
            ' Any failure while the panels are set up is only logged, and the page still loads its
            ' rows.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ScopeandURLPage", "ScopeandURLPage_BeforeEnter()", ex.Message)
        End Try

        ' On a fresh page the URL box is emptied and enabled together with Browse, ready for the
        ' first URL.
        If DatabaseManager.IsReportLoaded = False Then
            SiteUrlComboBox.Text = ""
            SiteUrlComboBox.Enabled = True
            BrowseButton.Enabled = True
        End If

        'Load grid data
        Try
            ' The grid is rebuilt from ReportData on every entry, so edits survive leaving the
            ' page only because BeforeLeave writes them back. Each data row's first six items are
            ' copied as text into grid columns 0 to 5 in order.
            ScopeAndUrlGrid.Rows.Clear()
            Dim I As Integer
            For I = 0 To ReportManager.CurrentReport.ReportData.Rows.Count - 1
                ' Raising RowCount appends one empty row, which fires RowsAdded and makes the
                ' Scope and URL columns visible.
                ScopeAndUrlGrid.RowCount += 1
                ScopeAndUrlGrid.Item(0, I).Value = ReportManager.CurrentReport.ReportData.Rows(I).Item(0).ToString
                ScopeAndUrlGrid.Item(1, I).Value = ReportManager.CurrentReport.ReportData.Rows(I).Item(1).ToString
                ScopeAndUrlGrid.Item(2, I).Value = ReportManager.CurrentReport.ReportData.Rows(I).Item(2).ToString
                ScopeAndUrlGrid.Item(3, I).Value = ReportManager.CurrentReport.ReportData.Rows(I).Item(3).ToString
                ScopeAndUrlGrid.Item(4, I).Value = ReportManager.CurrentReport.ReportData.Rows(I).Item(4).ToString
                ScopeAndUrlGrid.Item(5, I).Value = ReportManager.CurrentReport.ReportData.Rows(I).Item(5).ToString
            Next
        Catch ex As Exception
            ' If ReportData has fewer than six columns, or a value cannot be read, the loop stops
            ' here. The rows copied before the failure stay in the grid.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ScopeandURLPage", "ScopeandURLPage_BeforeEnter()- Load report details into grid", ex.Message)
        End Try

        ' These three columns stay hidden on this page. Because they are hidden,
        ' SetGridColumnsWidth skips them when it scans rows and sets widths.
        ScopeAndUrlGrid.Columns("GroupBy").Visible = False
        ScopeAndUrlGrid.Columns("Days").Visible = False
        ScopeAndUrlGrid.Columns("Criteria").Visible = False

        SetGridColumnsWidth()

        Try
            ' The template button follows the first selected row. It is disabled when that row's
            ' ListTemplate text is "Not Applicable" in any letter case, or when the column is
            ' hidden, and enabled otherwise.
            If ScopeAndUrlGrid.Rows.Count > 0 Then
                If ScopeAndUrlGrid.SelectedRows.Count > 0 Then
                    If ScopeAndUrlGrid.SelectedRows(0).Index >= 0 Then
                        If UCase(ScopeAndUrlGrid.Item("ListTemplate", ScopeAndUrlGrid.SelectedRows(0).Index).Value) = "NOT APPLICABLE" Then
                            ListTemplateButton.Enabled = False
                        Else
                            If ScopeAndUrlGrid.Columns("ListTemplate").Visible Then
                                ListTemplateButton.Enabled = True
                            Else
                                ListTemplateButton.Enabled = False
                            End If
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ScopeandURLPage", "ScopeandURLPage_BeforeEnter()", ex.Message)
        End Try

    End Sub
#End Region

#Region "cmdEdit_Click"
    ''' <summary>
    ''' Opens EditScopeForm for the selected row. Without a selected row nothing opens, and the
    ''' widths are then recomputed because the scope or URL text may have changed.
    ''' </summary>
    Private Sub EditButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles EditButton.Click
        ' Call function that lets user to edit the URL and column Data
        ShowScopeDialog()
        SetGridColumnsWidth()
    End Sub
#End Region

#Region "cmdRemove_Click"
    ''' <summary>
    ''' Only the first selected row is removed. The pending count drops by one for every removal,
    ''' including rows that were loaded from ReportData.
    ''' </summary>
    Private Sub RemoveButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RemoveButton.Click
        Try
            Dim RowIndex As Integer
            If ScopeAndUrlGrid.SelectedRows.Count > 0 Then
                RowIndex = ScopeAndUrlGrid.SelectedRows(0).Index ' Get the selected row index
                ' Remove rows and decrement count
                If ScopeAndUrlGrid.Rows.Count > 0 Then
                    ScopeAndUrlGrid.Rows.RemoveAt(RowIndex)
                    ReportManager.PendingReportCount -= 1
                Else
                    Exit Sub
                End If

                If ScopeAndUrlGrid.Rows.Count > 0 Then
                    EditButton.Enabled = True
                    RemoveButton.Enabled = True
                    ApplyToButton.Enabled = True

                    ' Selection moves to the row above the removed one. Example: removing index 3
                    ' of 5 selects index 2. Removing index 0 selects the new index 0, which was
                    ' the old row 1.
                    If RowIndex > 0 Then
                        ScopeAndUrlGrid.Rows(RowIndex - 1).Selected = True
                    Else
                        ScopeAndUrlGrid.Rows(RowIndex).Selected = True
                    End If

                Else
                    ' With the last row gone, the buttons that need a row are disabled.
                    EditButton.Enabled = False
                    RemoveButton.Enabled = False
                    ApplyToButton.Enabled = False
                End If

                SetGridColumnsWidth()

            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ScopeandURLPage", "cmdRemove_Click() - Removing a report", ex.Message)
        End Try
    End Sub
#End Region

#Region "cmdApplyTo_Click"
    ''' <summary>
    ''' ValidatePageData refuses an empty grid and saves the grid to the report table first, so
    ''' ApplyToForm works on the saved rows. ApplyToForm is opened with the report name and the
    ''' "ScopeandURL" string.
    ''' </summary>
    Private Sub ApplyToButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ApplyToButton.Click

        If ValidatePageData() = False Then
            Exit Sub
        End If

        Try
            Dim objScopedialog As ApplyToForm = New ApplyToForm(ReportManager.CurrentReport.ReportName, "ScopeandURL")
            Using objScopedialog
                objScopedialog.ShowDialog()
                If objScopedialog.DialogResult = DialogResult.OK Then
                    ' Only an OK result from the dialog sets ReportManager.IsReportLoaded. Cancel
                    ' leaves it unchanged.
                    ReportManager.IsReportLoaded = True
                End If
            End Using
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ScopeandURLPage", "cmdApplyTo_Click()", ex.Message)
        End Try

        Dim I As Integer
        Try
            ' Every column's AutoSizeMode is set to AllCells, so that each column sizes to fit all
            ' of its cells, and then SetGridColumnsWidth runs.
            For I = 0 To ScopeAndUrlGrid.Columns.Count - 1
                ScopeAndUrlGrid.Columns(I).AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
            Next
        Catch ex As Exception
            ' The Err object is filled for exceptions caught by Try/Catch as well, so its number
            ' and description are logged here.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ScopeandURLPage", "cmdApplyTo_Click() - auto sizing columns", CStr(Err.Number) & vbTab & Err.Description)
        End Try

        SetGridColumnsWidth()

    End Sub
#End Region

#Region "BeforeLeave"
    ''' <summary>
    ''' The grid is saved whenever the wizard leaves this page, in either direction, and no
    ''' validation happens here. ValidatePageData is where an empty grid is refused.
    ''' </summary>
    Private Sub ScopeAndUrlPage_BeforeLeave(ByVal page As WizardPageBase) Handles MyBase.BeforeLeave
        ReportManager.UpdateValuesToReportTable(ReportManager.CurrentReport, ScopeAndUrlGrid)
    End Sub
#End Region

#Region "cmdListTemplate_Click"
    ''' <summary>
    ''' The selected row's ListTemplate value goes into the dialog through _selectedTemplates, and
    ''' it is written back to that row only when the dialog returns OK. With no selected row the
    ''' dialog is not shown.
    ''' </summary>
    Private Sub ListTemplateButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ListTemplateButton.Click
        Try
            Dim objListTemplate As ListTemplatesForm = New ListTemplatesForm
            Using objListTemplate
                If ScopeAndUrlGrid.SelectedRows.Count > 0 Then
                    objListTemplate._selectedTemplates = ScopeAndUrlGrid.SelectedRows(0).Cells("ListTemplate").Value
                    objListTemplate.ShowDialog()
                    If objListTemplate.DialogResult = DialogResult.OK Then
                        ScopeAndUrlGrid.Item("ListTemplate", ScopeAndUrlGrid.SelectedRows(0).Index).Value = objListTemplate._selectedTemplates
                    End If
                End If
            End Using
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ScopeandURLPage", "cmdListTemplate_Click()", ex.Message)
        End Try
    End Sub
#End Region

#End Region

#Region "DataGridView Control Events"

#Region "Click"
    Private Sub ScopeAndUrlGrid_Click(ByVal sender As Object, ByVal e As EventArgs)
        If ReportManager.CurrentReport.ReportName = "List" Then
            If ScopeAndUrlGrid.CurrentRow.Cells("ScopeColumn").Value = "Connected list only" Then
                ListTemplateButton.Enabled = False
            ElseIf ScopeAndUrlGrid.CurrentRow.Cells("ScopeColumn").Value = "All lists in the connected site" Or ScopeAndUrlGrid.CurrentRow.Cells("ScopeColumn").Value = "All lists in the connected site and its sub-sites" Then
                ListTemplateButton.Enabled = True
            Else
                ListTemplateButton.Enabled = False
            End If
        End If
    End Sub
#End Region

#Region "RowsAdded"
    ''' <summary>
    ''' When rows exist, Scope and URL are shown, and ListTemplate is shown too for List reports.
    ''' This is how the columns hidden by AddColumnsToScopeAndUrlGrid reappear when the first row is
    ''' added.
    ''' </summary>
    Private Sub ScopeAndUrlGrid_RowsAdded(ByVal sender As Object, ByVal e As DataGridViewRowsAddedEventArgs) Handles ScopeAndUrlGrid.RowsAdded
        If ScopeAndUrlGrid.Rows.Count > 0 Then
            ScopeAndUrlGrid.Columns("ScopeColumn").Visible = True
            ScopeAndUrlGrid.Columns("URL").Visible = True
            If ReportManager.CurrentReport.ReportName = "List" Then
                ScopeAndUrlGrid.Columns("ListTemplate").Visible = True
            End If
        Else
            ScopeAndUrlGrid.Columns("ScopeColumn").Visible = False
            ScopeAndUrlGrid.Columns("URL").Visible = False
            ScopeAndUrlGrid.Columns("ListTemplate").Visible = False
        End If
    End Sub
#End Region

#Region "RowsRemoved"
    ''' <summary>
    ''' After a removal that leaves rows, List reports hide the template column for the three
    ''' item-based report paths and show it for every other path. An empty grid hides all three
    ''' columns.
    ''' </summary>
    Private Sub ScopeAndUrlGrid_RowsRemoved(ByVal sender As Object, ByVal e As DataGridViewRowsRemovedEventArgs) Handles ScopeAndUrlGrid.RowsRemoved

        If ScopeAndUrlGrid.Rows.Count > 0 Then
            ScopeAndUrlGrid.Columns("ScopeColumn").Visible = True
            ScopeAndUrlGrid.Columns("URL").Visible = True

            If ReportManager.CurrentReport.ReportName = "List" Then
                ' The comparison is exact, so a path that differs only in letter case falls into
                ' the branch that shows the column.
                If ReportManager.CurrentReport.ReportPath = "Newly Added items" Or ReportManager.CurrentReport.ReportPath = "Last Modified Items" Or ReportManager.CurrentReport.ReportPath = "Last Deleted Items" Then
                    ScopeAndUrlGrid.Columns("ListTemplate").Visible = False
                Else
                    ScopeAndUrlGrid.Columns("ListTemplate").Visible = True
                End If
            End If
        Else
            ScopeAndUrlGrid.Columns("ScopeColumn").Visible = False
            ScopeAndUrlGrid.Columns("URL").Visible = False
            ScopeAndUrlGrid.Columns("ListTemplate").Visible = False
        End If
    End Sub
#End Region

#Region "RowStateChanged"
    ''' <summary>
    ''' This fires for every row whose Selected state flips, whether it turns on or off. The button
    ''' is then set from that row's ListTemplate cell, using the same rule as BeforeEnter.
    ''' </summary>
    Private Sub ScopeAndUrlGrid_RowStateChanged(ByVal sender As Object, ByVal e As DataGridViewRowStateChangedEventArgs) Handles ScopeAndUrlGrid.RowStateChanged
        If e.StateChanged = DataGridViewElementStates.Selected Then
            If ScopeAndUrlGrid.Rows.Count > 0 Then
                If UCase(ScopeAndUrlGrid.Item("ListTemplate", e.Row.Index).Value) = "NOT APPLICABLE" Then
                    ListTemplateButton.Enabled = False
                Else
                    If ScopeAndUrlGrid.Columns("ListTemplate").Visible Then
                        ListTemplateButton.Enabled = True
                    Else
                        ListTemplateButton.Enabled = False
                    End If
                End If
            End If
        End If
    End Sub
#End Region

#Region "SelectionChanged"
    Private Sub ScopeAndUrlGrid_SelectionChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ScopeAndUrlGrid.SelectionChanged

    End Sub
#End Region

#End Region

#Region "OtherControls"
    Private Sub SetListTemplateButtonStatus(ByVal intIndex As Integer)
        If ScopeAndUrlGrid.Rows(intIndex).State = DataGridViewElementStates.Selected Then
            If ScopeAndUrlGrid.Rows.Count > 0 Then
                If UCase(ScopeAndUrlGrid.Item("ListTemplate", intIndex).Value) = "NOT APPLICABLE" Then
                    ListTemplateButton.Enabled = False
                Else
                    If ScopeAndUrlGrid.Columns("ListTemplate").Visible Then
                        ListTemplateButton.Enabled = True
                    Else
                        ListTemplateButton.Enabled = False
                    End If
                End If
            End If
        End If
    End Sub
#End Region

#End Region

#Region "Constructor"
    ''' <summary>
    ''' Constructor
    ''' </summary>
    Public Sub New()
        MyBase.New()
        'This method call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub
#End Region

#Region "Private Methods/Function"

#Region "SetGridColumnsWidth"
    ''' <summary>
    ''' Set the width of the grid columns
    ''' </summary>
    Private Sub SetGridColumnsWidth()
        ' Each column is made 6 pixels per character of its longest text, where the texts counted
        ' are the header and every cell, with a floor of 10 characters. Example: the header "URL"
        ' has 3 characters and the longest URL has 30, so the width is 180. If the only URL is
        ' "All", the longest is 3, the floor raises it to 10, and the width is 60.
        Try
            Dim ScopeWidth As Integer = ScopeAndUrlGrid.Columns("ScopeColumn").HeaderText.Length
            Dim ListTemplateWidth As Integer = ScopeAndUrlGrid.Columns("ListTemplate").HeaderText.Length
            Dim URLWidth As Integer = ScopeAndUrlGrid.Columns("URL").HeaderText.Length
            Dim GroupbyWidth As Integer = ScopeAndUrlGrid.Columns("GroupBy").HeaderText.Length
            Dim DaysWidth As Integer = ScopeAndUrlGrid.Columns("Days").HeaderText.Length
            Dim ScopeCriteriaWidth As Integer = ScopeAndUrlGrid.Columns("Criteria").HeaderText.Length

            Dim I As Integer
            For I = 0 To ScopeAndUrlGrid.Rows.Count - 1
                ' Cell values are read late-bound through .length. A cell whose Value is Nothing
                ' throws here, and the catch then logs the error before any width has been
                ' changed.
                If ScopeWidth < ScopeAndUrlGrid.Item("ScopeColumn", I).Value.length Then
                    ScopeWidth = ScopeAndUrlGrid.Item("ScopeColumn", I).Value.length
                End If

                ' Hidden optional columns are skipped while scanning. Scope and URL are always
                ' scanned and sized, even while they are hidden.
                If ScopeAndUrlGrid.Columns("ListTemplate").Visible = True Then
                    If ListTemplateWidth < ScopeAndUrlGrid.Item("ListTemplate", I).Value.length Then
                        ListTemplateWidth = ScopeAndUrlGrid.Item("ListTemplate", I).Value.length
                    End If
                End If

                If URLWidth < ScopeAndUrlGrid.Item("URL", I).Value.length Then
                    URLWidth = ScopeAndUrlGrid.Item("URL", I).Value.length
                End If

                If ScopeAndUrlGrid.Columns("GroupBy").Visible = True Then
                    If GroupbyWidth < ScopeAndUrlGrid.Item("GroupBy", I).Value.length Then
                        GroupbyWidth = ScopeAndUrlGrid.Item("GroupBy", I).Value.length
                    End If
                End If

                If ScopeAndUrlGrid.Columns("Days").Visible = True Then
                    If DaysWidth < ScopeAndUrlGrid.Item("Days", I).Value.length Then
                        DaysWidth = ScopeAndUrlGrid.Item("Days", I).Value.length
                    End If
                End If

                If ScopeAndUrlGrid.Columns("Criteria").Visible = True Then

                    If ScopeCriteriaWidth < ScopeAndUrlGrid.Item("Criteria", I).Value.length Then
                        ScopeCriteriaWidth = ScopeAndUrlGrid.Item("Criteria", I).Value.length
                    End If

                End If

            Next

            ' The floor of 10 characters keeps short headers and short values from producing a
            ' very narrow column.
            ScopeWidth = IIf(ScopeWidth < 10, 10, ScopeWidth)
            URLWidth = IIf(URLWidth < 10, 10, URLWidth)

            'Set the scope column width
            ScopeAndUrlGrid.Columns("ScopeColumn").Width = 6 * ScopeWidth

            If ScopeAndUrlGrid.Columns("ListTemplate").Visible = True Then
                ListTemplateWidth = IIf(ListTemplateWidth < 10, 10, ListTemplateWidth)

                'Set the ListTemplate column width
                ScopeAndUrlGrid.Columns("ListTemplate").Width = 6 * ListTemplateWidth
            End If

            'Set the URL column width
            ScopeAndUrlGrid.Columns("URL").Width = 6 * URLWidth

            If ScopeAndUrlGrid.Columns("GroupBy").Visible = True Then
                GroupbyWidth = IIf(GroupbyWidth < 10, 10, GroupbyWidth)

                'Set the Group By column width
                ScopeAndUrlGrid.Columns("GroupBy").Width = 6 * GroupbyWidth
            End If

            If ScopeAndUrlGrid.Columns("Days").Visible = True Then
                DaysWidth = IIf(DaysWidth < 10, 10, DaysWidth)
                'Set the Days column width
                ScopeAndUrlGrid.Columns("Days").Width = 6 * DaysWidth
            End If

            If ScopeAndUrlGrid.Columns("Criteria").Visible = True Then

                ScopeCriteriaWidth = IIf(ScopeCriteriaWidth < 10, 10, ScopeCriteriaWidth)

                ScopeAndUrlGrid.Columns("Criteria").Width = 6 * ScopeCriteriaWidth

            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ScopeandURLPage", "SetGridColumnsWidth()", ex.Message)
        End Try
    End Sub
#End Region

#Region "AddColumnsToScopeAndURLGrid"
    ''' <summary>
    ''' Add columns to the Grid and set the properties
    ''' </summary>
    Private Sub AddColumnsToScopeAndUrlGrid()

        Try
            ' Users cannot type into cells. Rows change only through the dialogs, AddUrlToTheList,
            ' Remove and the load in BeforeEnter.
            ScopeAndUrlGrid.EditMode = DataGridViewEditMode.EditProgrammatically
            Dim objColumnList As DataGridViewColumnCollection = ScopeAndUrlGrid.Columns
            ' Check whether columns are already added
            If objColumnList.Count = 0 Then
                ' Add the Columns to the Data Grid
                objColumnList.Add("ScopeColumn", "Scope")
                ' These column names are the keys that every other method looks up. The header
                ' texts also give the starting lengths in SetGridColumnsWidth.
                objColumnList.Add("URL", "URL")
                objColumnList.Add("ListTemplate", "List Template")
                objColumnList.Add("GroupBy", "Group By")
                objColumnList.Add("Days", "Days")
                objColumnList.Add("Criteria", "Criteria")
            End If
            objColumnList = Nothing

            ' Show the Column Headers
            ScopeAndUrlGrid.ColumnHeadersVisible = True
            ScopeAndUrlGrid.AllowUserToResizeColumns = True
            ' Turning off user adding and deleting keeps the row count in step with
            ' PendingReportCount, which only Add, Remove and the all-web-applications option
            ' change.
            ScopeAndUrlGrid.AllowUserToAddRows = False
            ScopeAndUrlGrid.AllowUserToDeleteRows = False
            ScopeAndUrlGrid.ScrollBars = System.Windows.Forms.ScrollBars.Both

            ' Do not show the row headers
            ScopeAndUrlGrid.RowHeadersVisible = False

            'Do not show the columns listtemplate,GroupBy,Days,Criteria
            ScopeAndUrlGrid.Columns("ListTemplate").Visible = False
            ' The optional columns start hidden. For List reports, RowsAdded and RowsRemoved show
            ' ListTemplate again.
            ScopeAndUrlGrid.Columns("GroupBy").Visible = False
            ScopeAndUrlGrid.Columns("Days").Visible = False
            ScopeAndUrlGrid.Columns("Criteria").Visible = False

            ' Hide the Datagridview
            If ScopeAndUrlGrid.Rows.Count = 0 Then
                ' With no rows, the two main columns are hidden as well, so an empty grid shows no
                ' columns at all.
                ScopeAndUrlGrid.Columns("ScopeColumn").Visible = False
                ScopeAndUrlGrid.Columns("URL").Visible = False
                ScopeAndUrlGrid.Columns("ListTemplate").Visible = False
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ScopeandURLPage", "AddColumnsToScopeAndURLGrid() - adding Columns", ex.Message)
        End Try

    End Sub
#End Region

#Region "AddURLToTheList"
    ''' <summary>
    ''' Adds the URL to the list of selected URLs to the list in the ScopeAndURLPage
    ''' </summary>
    ''' <param name="strSelectedURL">Selected URL for which reports needs to be generated
    ''' </param>
    Private Sub AddUrlToTheList(ByVal strSelectedURL As String)
        Dim strURL As String = Trim(strSelectedURL)

        Dim strScopeCriteriaValue As String
        Try

            ' Adds code to remove if any / at the end of the URL and also adds the / if necessary
            If UCase(ReportManager.GetReportScope(ReportManager.CurrentReport.ReportPath)) = "WEB APPLICATION" Then
                If Not strURL.EndsWith("/") Then
                    strURL = strURL & "/"
                End If
            Else
                If strURL.EndsWith("/") Then
                    strURL = Mid(strURL, 1, strURL.Length - 1)
                End If
            End If

            ' "All" and "Not Applicable" are placeholders rather than URLs. Under a web
            ' application scope they gained a "/" above, and this step takes it back off, so
            ' "All/" becomes "All" again.
            If UCase(strURL) = "ALL/" Or UCase(strURL) = "NOT APPLICABLE/" Then
                If strURL.EndsWith("/") Then
                    strURL = Mid(strURL, 1, strURL.Length - 1)
                End If
            End If

            ' Check whether URL already exists if yes then don't add
            If DoesUrlExist((Trim(strURL))) = False Then
                ' The new row is last, at index RowCount - 1. Columns are filled by index: 0 holds
                ' the scope, 1 the URL, 3 the default GroupBy for the report path and 4 a Days
                ' value of 7. Column 5 is left empty.
                ScopeAndUrlGrid.RowCount += 1
                ' While the all-web-applications option is checked, its own text replaces
                ' SelectedScope for this row.
                If AllWebApplicationsOption.Checked = True Then
                    SelectedScope = Replace(AllWebApplicationsOption.Text, "&", "")
                End If

                ScopeAndUrlGrid.Item(0, ScopeAndUrlGrid.RowCount - 1).Value = SelectedScope
                ScopeAndUrlGrid.Item(1, ScopeAndUrlGrid.RowCount - 1).Value = strURL
                ScopeAndUrlGrid.Item(3, ScopeAndUrlGrid.RowCount - 1).Value = DateFieldHelper.GetDefaultGroupBy(ReportManager.CurrentReport.ReportPath)
                ScopeAndUrlGrid.Item(4, ScopeAndUrlGrid.RowCount - 1).Value = 7

                SiteUrlComboBox.Text = ""
                EditButton.Enabled = True
                RemoveButton.Enabled = True
                ApplyToButton.Enabled = True

                '-initialize string variable
                strScopeCriteriaValue = ""

                strScopeCriteriaValue = ReportManager.CurrentReport.ReportPath

                'Add All to the list if the scope is all lists in the connected site, with or without its sub-sites
                If SelectedScope = "All lists in the connected site and its sub-sites" Or SelectedScope = "All lists in the connected site" Then
                    ListTemplateButton.Enabled = True
                    ScopeAndUrlGrid.Item(2, ScopeAndUrlGrid.RowCount - 1).Value = "All"
                ElseIf SelectedScope = "Connected list only" Then
                    ListTemplateButton.Enabled = False
                    ScopeAndUrlGrid.Item(2, ScopeAndUrlGrid.RowCount - 1).Value = "Not Applicable"
                End If

                ' Selecting only the new row makes RowStateChanged set the template button from
                ' that row.
                Me.ScopeAndUrlGrid.ClearSelection()
                Me.ScopeAndUrlGrid.Rows(ScopeAndUrlGrid.RowCount - 1).Selected = True
            Else
                MsgBox("Specified URL already exists.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, DatabaseManager.ApplicationTitle)
            End If

            ' Fix Default URL to empty after adding
            If AllWebApplicationsOption.Checked Then
                ' If option 1 is checked then check option 2 and set the option1 variable, Enable url , browse and add buttons
                ConnectedWebApplicationOption.Checked = True
                SelectedScope = Replace(ConnectedWebApplicationOption.Text, "&", "")

                'Reset the SiteURL combo after adding a site URL
                SiteUrlComboBox.Text = ""
                SiteUrlComboBox.Enabled = True
                AddButton.Enabled = True
                BrowseButton.Enabled = True
            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ScopeandURLPage", "AddURLToTheList()", ex.Message)
        End Try
    End Sub
#End Region

#Region "ValidatePageData"

    ''' <summary>
    ''' An empty grid gives False after showing a message and focusing the URL box. Otherwise the
    ''' grid is written to the report table, and the result is True unless that write throws.
    ''' </summary>
    Public Overrides Function ValidatePageData() As Boolean
        ValidatePageData = False
        If ScopeAndUrlGrid.RowCount > 0 Then
            Try
                ' Update Selected Report Informations into the report table
                ReportManager.UpdateValuesToReportTable(ReportManager.CurrentReport, ScopeAndUrlGrid)
                ValidatePageData = True
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("ScopeandURLPage", "DoesPageContainValidData()", ex.Message)
                ValidatePageData = False
            End Try

        Else
            MsgBox("Please specify the scope and URL.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, DatabaseManager.ApplicationTitle)
            SiteUrlComboBox.Focus()
            ValidatePageData = False
            Exit Function
        End If
    End Function
#End Region

#Region "OnPageDeactivated"
    Public Overrides Sub OnPageDeactivated()
        MyBase.OnPageDeactivated()
    End Sub
#End Region

#Region "ShowScopedialog"
    ''' <summary>
    ''' To Show the Report properties page as a dialog page
    ''' </summary>
    Private Sub ShowScopeDialog()
        ' Check whether Grid contains Data
        If ScopeAndUrlGrid.Rows.Count > 0 And ScopeAndUrlGrid.SelectedRows.Count > 0 Then
            ' Sets the grid cell for which the data will be populated in the Report property page
            ReportManager.SummaryGrid = Nothing
            ReportManager.SummaryGrid = ScopeAndUrlGrid
            ' Get the Apply To Level
            ScopeLevel = GetReportScopeLevel2()

            Try
                Dim objReportProperty As EditScopeForm = New EditScopeForm(ScopeAndUrlGrid.SelectedRows(0).Cells(0).Value, ScopeAndUrlGrid.SelectedRows(0).Cells(1).Value, ReportManager.CurrentReport.ReportName, ScopeLevel)

                ' Shows the report properties page as a dialog
                Using objReportProperty
                    objReportProperty.ShowDialog()
                    If objReportProperty.DialogResult = DialogResult.OK Then
                        ScopeAndUrlGrid.SelectedRows(0).Cells(0).Value = objReportProperty.ScopeComboBox.Text
                        ScopeAndUrlGrid.SelectedRows(0).Cells(1).Value = objReportProperty.UrlTextBox.Text
                    End If
                End Using
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("ScopeandURLPage", "ShowScopedialog()", ex.Message)

            End Try
            Dim I As Integer
            Try
                ' Auto sizing the grid columns only upto showing the row data Columns not the header
                For I = 0 To ScopeAndUrlGrid.Columns.Count - 1
                    ' All columns are then set to size to their cell contents. EditButton_Click
                    ' runs SetGridColumnsWidth after this.
                    ScopeAndUrlGrid.Columns(I).AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
                Next
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("ScopeandURLPage", "ShowScopedialog() - auto sizing columns", CStr(Err.Number) & vbTab & Err.Description)
            End Try
        End If
    End Sub
#End Region

#Region "SetSiteOptionsStatus"

#Region "SetSiteOptionsStatus"
    ''' <summary>
    ''' The option setup depends on the report path. "List Templates" allows only the all-sites
    ''' option. The audit reports allow only the connected-site-only option. Other paths enable all
    ''' three options and default a fresh report to connected site only. SelectedScope is then taken
    ''' from the checked option.
    ''' </summary>
    Private Sub SetSiteOptionsStatus()
        Try
            Select Case ReportManager.CurrentReport.ReportPath
                Case "List Templates"
                    AllSitesOption.Checked = True
                    ConnectedAndSubSitesOption.Enabled = False
                    ConnectedSiteOnlyOption.Enabled = False
                    AllSitesOption.Enabled = True
                    SelectedScope = Replace(AllSitesOption.Text, "&", "")
                Case "Audit - Page Visits", "Audit - Deleted Sites", "Audit - Deleted Lists", "Audit - Search", "Audit - Group Created", "Audit - Group Deleted", "Audit - Group Member Added", "Audit - Group Member Deleted", "Audit - Permissions Changed", "Audit - Permission Inheritance Changed", "Audit - Permission Level Added", "Audit - Permission Level Modified", "Audit - Permission Level Deleted"
                    AllSitesOption.Checked = False
                    AllSitesOption.Enabled = False
                    ConnectedAndSubSitesOption.Enabled = False
                    ConnectedSiteOnlyOption.Enabled = True
                    ConnectedSiteOnlyOption.Checked = True
                    SelectedScope = Replace(ConnectedSiteOnlyOption.Text, "&", "")
                Case Else
                    ' IsReportLoaded is False only before the user has interacted with the page.
                    ' That is the only case in which the defaults are forced, so a returning user
                    ' keeps the option they chose.
                    If DatabaseManager.IsReportLoaded = False Then AllSitesOption.Checked = False
                    AllSitesOption.Enabled = True
                    ConnectedAndSubSitesOption.Enabled = True
                    ConnectedSiteOnlyOption.Enabled = True
                    If DatabaseManager.IsReportLoaded = False Then
                        ConnectedSiteOnlyOption.Checked = True
                    End If
                    ' The scope text follows the checked option, so a loaded report keeps its choice.
                    If AllSitesOption.Checked Then
                        SelectedScope = Replace(AllSitesOption.Text, "&", "")
                    ElseIf ConnectedAndSubSitesOption.Checked Then
                        SelectedScope = Replace(ConnectedAndSubSitesOption.Text, "&", "")
                    Else
                        SelectedScope = Replace(ConnectedSiteOnlyOption.Text, "&", "")
                    End If
            End Select
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ScopeandURLPage", "SetSiteOptionsStatus()", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' "List Visits" allows only the single-list option. For every path, a fresh report defaults to
    ''' connected list only, and SelectedScope is then taken from whichever option is checked.
    ''' </summary>
    Private Sub SetListOptionsStatus()
        Try
            Select Case ReportManager.CurrentReport.ReportPath
                Case "List Visits"
                    AllListsInConnectedAndSubSitesOption.Enabled = False
                    AllListsInConnectedSiteOption.Enabled = False
                    ' For "List Visits" the single-list option is checked here whether or not a
                    ' report is loaded, because the other two options are disabled.
                    ConnectedListOnlyOption.Checked = True
                    ConnectedListOnlyOption.Enabled = True
                Case Else
                    If DatabaseManager.IsReportLoaded = False Then AllListsInConnectedAndSubSitesOption.Checked = False
                    AllListsInConnectedAndSubSitesOption.Enabled = True
                    If DatabaseManager.IsReportLoaded = False Then AllListsInConnectedSiteOption.Checked = False
                    AllListsInConnectedSiteOption.Enabled = True
            End Select
            If DatabaseManager.IsReportLoaded = False Then
                ConnectedListOnlyOption.Checked = True
            End If
            ConnectedListOnlyOption.Enabled = True
            ' The scope text follows the checked option, so a loaded report keeps its choice.
            If AllListsInConnectedAndSubSitesOption.Checked Then
                SelectedScope = Replace(AllListsInConnectedAndSubSitesOption.Text, "&", "")
            ElseIf AllListsInConnectedSiteOption.Checked Then
                SelectedScope = Replace(AllListsInConnectedSiteOption.Text, "&", "")
            Else
                SelectedScope = Replace(ConnectedListOnlyOption.Text, "&", "")
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ScopeandURLPage", "SetListOptionsStatus()", ex.Message)
        End Try
    End Sub
#End Region


#End Region

#Region "optConnectedSiteOnly_CheckedChanged"
    ''' <summary>
    ''' One handler serves every scope option button. It refreshes SelectedScope for the current
    ''' report kind, and it marks the report as loaded so that later passes through BeforeEnter keep
    ''' the option the user picked.
    ''' </summary>
    Private Sub ScopeOption_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _
    ConnectedWebApplicationOption.Click, _
    ConnectedSiteOnlyOption.Click, AllSitesOption.Click, ConnectedAndSubSitesOption.Click, AllListsInConnectedAndSubSitesOption.Click, AllListsInConnectedSiteOption.Click, AllWebApplicationsOption.Click, ConnectedListOnlyOption.Click

        Try
            Select Case ReportManager.CurrentReport.ReportName
                Case "Site"
                    ' The first checked option in the order tested wins. If none is checked,
                    ' SelectedScope keeps its previous value.
                    If ConnectedSiteOnlyOption.Checked Then
                        SelectedScope = Replace(ConnectedSiteOnlyOption.Text, "&", "")
                    Else
                        If AllSitesOption.Checked Then
                            SelectedScope = Replace(AllSitesOption.Text, "&", "")
                        Else
                            If ConnectedAndSubSitesOption.Checked Then
                                SelectedScope = Replace(ConnectedAndSubSitesOption.Text, "&", "")
                            End If
                        End If
                    End If
                Case "List"
                    If AllListsInConnectedAndSubSitesOption.Checked Then
                        SelectedScope = Replace(AllListsInConnectedAndSubSitesOption.Text, "&", "")
                    Else
                        If AllListsInConnectedSiteOption.Checked Then
                            SelectedScope = Replace(AllListsInConnectedSiteOption.Text, "&", "")
                        Else
                            If ConnectedListOnlyOption.Checked Then
                                SelectedScope = Replace(ConnectedListOnlyOption.Text, "&", "")
                            End If
                        End If
                    End If
                Case "Web Application"
                    'User selects all the sites in web application option

                    If AllWebApplicationsOption.Checked Then
                        SiteUrlComboBox.Text = "All"
                        SiteUrlComboBox.Enabled = False
                        AddButton.Enabled = False
                        BrowseButton.Enabled = False

                        If IsValidInput() = True Then
                            Dim intRowCountBefore As Integer = ScopeAndUrlGrid.RowCount
                            AddUrlToTheList(SiteUrlComboBox.Text)
                            ' As with the Add button, the pending count grows only when a row was
                            ' really added.
                            If ScopeAndUrlGrid.RowCount > intRowCountBefore Then ReportManager.PendingReportCount += 1
                        End If

                        SetGridColumnsWidth()
                    Else
                        ' The connected option clears the URL box and re-enables manual entry and
                        ' browsing.
                        SiteUrlComboBox.Text = ""
                        AddButton.Enabled = True
                        SiteUrlComboBox.Enabled = True
                        BrowseButton.Enabled = True
                    End If

                    ' SelectedScope follows whichever web application option is checked at this
                    ' point, and AddUrlToTheList above may just have changed which one that is.
                    If AllWebApplicationsOption.Checked Then
                        SelectedScope = Replace(AllWebApplicationsOption.Text, "&", "")
                    Else
                        If ConnectedWebApplicationOption.Checked Then
                            SelectedScope = Replace(ConnectedWebApplicationOption.Text, "&", "")
                        End If
                    End If


            End Select
            ' After any option click, IsReportLoaded is True, so SetSiteOptionsStatus,
            ' SetListOptionsStatus and BeforeEnter stop forcing their defaults.
            DatabaseManager.IsReportLoaded = True
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ScopeandURLPage", "optConnectedSiteOnly_CheckedChanged()", ex.Message)
        End Try
    End Sub
#End Region

#Region "DoesURLExist"

    ''' <summary>
    ''' Each URL in column 1 is checked in turn. Both sides lose one trailing slash and are compared
    ''' in upper case. If the check throws, for example on an empty URL cell, the error is logged
    ''' and False is returned, so the URL is treated as new.
    ''' </summary>
    Private Function DoesUrlExist(ByVal strURL As String) As Boolean
        Dim I As Integer
        Dim strExistURL As String

        Try
            For I = 0 To ScopeAndUrlGrid.Rows.Count - 1

                strExistURL = ScopeAndUrlGrid.Item(1, I).Value

                If strExistURL.EndsWith("/") Then
                    strExistURL = Mid(strExistURL, 1, strExistURL.Length - 1)
                End If

                If strURL.EndsWith("/") Then
                    strURL = Mid(strURL, 1, strURL.Length - 1)
                End If

                If UCase(strExistURL) = UCase(strURL) Then
                    DoesUrlExist = True
                    Exit Function
                End If

            Next

            ' return False if the selected URL does not exist in the Grid list window
            DoesUrlExist = False
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ScopeandURLPage", "DoesURLExist()", ex.Message)
            Return False
        End Try
    End Function
#End Region

#Region "GetReportScopeLevel"

    ''' <summary>
    ''' Only Site reports get a non-zero level, chosen by report path. The audit paths listed here
    ''' are the same ones that SetSiteOptionsStatus and IsValidSiteData2 single out.
    ''' </summary>
    Public Function GetReportScopeLevel2() As Integer
        Try
            If ReportManager.CurrentReport.ReportName = "Site" Then
                Select Case ReportManager.CurrentReport.ReportPath
                    Case "Audit - Page Visits", "Audit - Deleted Sites", "Audit - Deleted Lists", "Audit - Search", "Audit - Group Created", "Audit - Group Deleted", "Audit - Group Member Added", "Audit - Group Member Deleted", "Audit - Permissions Changed", "Audit - Permission Inheritance Changed", "Audit - Permission Level Added", "Audit - Permission Level Modified", "Audit - Permission Level Deleted"
                        ScopeLevel = 1
                    Case "List Templates"
                        ScopeLevel = 2
                    Case Else
                        ScopeLevel = 3
                End Select
            Else
                ScopeLevel = 0
            End If
            Return ScopeLevel
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ScopeandURLPage", "GetReportScopeLevel()", ex.Message)
            Return ""
        End Try
    End Function

#End Region

#Region "cmbSiteURL_KeyDown"
    ''' <summary>
    ''' Enter only moves focus to the Add button. The URL is added when that button is pressed.
    ''' </summary>
    Private Sub SiteUrlComboBox_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles SiteUrlComboBox.KeyDown
        If e.KeyValue = Keys.Enter Then
            AddButton.Focus()
        End If
    End Sub
#End Region

#Region "cmbSiteURL_TextChanged"
    ''' <summary>
    ''' NotifyDefault(True) makes the Add button look like the default button. Typing also marks the
    ''' report as loaded, so BeforeEnter will not clear the text or reset the options on a later
    ''' visit.
    ''' </summary>
    Private Sub SiteUrlComboBox_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles SiteUrlComboBox.TextChanged
        AddButton.NotifyDefault(True)
        DatabaseManager.IsReportLoaded = True
    End Sub
#End Region

#Region "ScopeandURLGrid_CellDoubleClick"
    ''' <summary>
    ''' Double-clicking a column header gives RowIndex -1, which is ignored, so only a double-click
    ''' on a cell opens the edit dialog.
    ''' </summary>
    Private Sub ScopeAndUrlGrid_CellDoubleClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles ScopeAndUrlGrid.CellDoubleClick
        ' Call function that lets user to edit the URL and column Data
        If e.RowIndex >= 0 Then
            ShowScopeDialog()
        End If
    End Sub
#End Region

#Region "cmdBrowse_Click"
    Private Sub BrowseButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BrowseButton.Click
        Cursor.Current = Cursors.WaitCursor

        Me.ShowBrowseDialog()
        Cursor.Current = Cursors.Default
        SetGridColumnsWidth()
    End Sub

    ''' <summary>
    ''' The RecordState gets the upper-cased report kind in Tooltip, with "WEB APPLICATION"
    ''' rewritten to "WEBAPPLICATION", and the browse level from GetBrowseLevel in Order. The
    ''' matching browse dialog is then opened. Any other report name opens nothing.
    ''' </summary>
    Private Sub ShowBrowseDialog()
        Dim objBrowse As RecordState = New RecordState()

        objBrowse.Tooltip = UCase(ReportManager.CurrentReport.ReportName)
        Select Case objBrowse.Tooltip
            Case "WEB APPLICATION"
                objBrowse.Tooltip = "WEBAPPLICATION"
                objBrowse.Order = GetBrowseLevel(objBrowse.Tooltip)
                ShowWebApplicationBrowseDialog(objBrowse)

            Case "SITE"
                objBrowse.Order = GetBrowseLevel(objBrowse.Tooltip)
                ShowSiteBrowseDialog(objBrowse)

            Case "LIST"
                objBrowse.Order = GetBrowseLevel(objBrowse.Tooltip)
                ShowListBrowseDialog(objBrowse)

        End Select
    End Sub


    ''' <summary>
    ''' On OK, the chosen URL is added to the combo's items and shown as its text. The user still
    ''' has to press Add to put it into the grid.
    ''' </summary>
    Private Sub ShowWebApplicationBrowseDialog(ByVal objBrowseSite As RecordState)
        On Error GoTo ErrHandler
        Dim IOforsharePointSite As ConnectForm = New ConnectForm(objBrowseSite, True)

        IOforsharePointSite.ShowDialog()
        If IOforsharePointSite.DialogResult = DialogResult.OK Then
            SiteUrlComboBox.Items.Add(IOforsharePointSite.SelectedUrl)
            SiteUrlComboBox.Text = IOforsharePointSite.SelectedUrl
        End If
        IOforsharePointSite.Dispose()
        IOforsharePointSite = Nothing

        Exit Sub


ErrHandler:
        ' Errors jump here and are logged under a different page name than the other handlers use.
        ErrorLog.ActiveErrorLogWriter.WriteToLog("VirtualServerScopeURLPage", "ShowWebApplicationBrowseDialog()", CStr(Err.Number) & vbTab & Err.Description)
    End Sub

    ''' <summary>
    ''' This works the same way as the web application version, with its own log name.
    ''' </summary>
    Private Sub ShowSiteBrowseDialog(ByVal objBrowseSite As RecordState)
        On Error GoTo ErrHandler

        Dim IOforsharePointSite As ConnectForm

        IOforsharePointSite = New ConnectForm(objBrowseSite, True)
        IOforsharePointSite.ShowDialog()
        If IOforsharePointSite.DialogResult = DialogResult.OK Then
            SiteUrlComboBox.Items.Add(IOforsharePointSite.SelectedUrl)
            SiteUrlComboBox.Text = IOforsharePointSite.SelectedUrl
        End If

        IOforsharePointSite.Dispose()
        IOforsharePointSite = Nothing

        Exit Sub

ErrHandler:
        ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteAreaScopeURLPage", "ShowSiteBrowseDialog()", CStr(Err.Number) & vbTab & Err.Description)

    End Sub


    ''' <summary>
    ''' This works the same way as the other browse dialogs, but has no error handler of its own.
    ''' </summary>
    Private Sub ShowListBrowseDialog(ByVal objBrowseSite As RecordState)
        Dim IOforsharePointSite As ConnectForm

        IOforsharePointSite = New ConnectForm(objBrowseSite, True)
        IOforsharePointSite.ShowDialog()
        If IOforsharePointSite.DialogResult = DialogResult.OK Then
            SiteUrlComboBox.Items.Add(IOforsharePointSite.SelectedUrl)
            SiteUrlComboBox.Text = IOforsharePointSite.SelectedUrl
        End If
        IOforsharePointSite.Dispose()
        IOforsharePointSite = Nothing
    End Sub


    ''' <summary>
    ''' Each report kind maps its widest option to 1. Site and List reports map their middle option
    ''' to 2 and their narrowest to 3. For web applications, all applications gives 1 and connected
    ''' gives 2. If none of the kind's options is checked, the result is 0, the Integer default.
    ''' </summary>
    Private Function GetBrowseLevel(ByVal scope As String) As Integer
        Select Case UCase(scope)
            Case "WEB APPLICATION", "WEBAPPLICATION"
                GetBrowseLevel = IIf(AllWebApplicationsOption.Checked, 1, 2)
            Case "SITE"
                If AllSitesOption.Checked Then
                    GetBrowseLevel = 1
                ElseIf ConnectedAndSubSitesOption.Checked Then
                    GetBrowseLevel = 2
                ElseIf ConnectedSiteOnlyOption.Checked Then
                    GetBrowseLevel = 3
                End If
            Case "LIST"

                If AllListsInConnectedAndSubSitesOption.Checked Then
                    GetBrowseLevel = 1
                ElseIf AllListsInConnectedSiteOption.Checked Then
                    GetBrowseLevel = 2
                ElseIf ConnectedListOnlyOption.Checked Then
                    GetBrowseLevel = 3
                End If

        End Select

    End Function

#End Region

    ''' <summary>
    ''' Checks the validity of selected input for the web application.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function IsValidInput() As Boolean
        'Initialize the function to false
        IsValidInput = False
        Try
            Dim strSelectedURL As String
            strSelectedURL = Trim(SiteUrlComboBox.Text)
            If strSelectedURL = "" Then
                MsgBox("Please select or enter a valid URL.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, AppEnvironment.AppInfo().ProductName)

                Return False
            Else
                If AllWebApplicationsOption.Checked = True Then
                Else
                    If Not LCase(strSelectedURL).StartsWith("http://") And Not LCase(strSelectedURL).StartsWith("https://") Then
                        MsgBox("Invalid URI. The format of the URL could not be determined.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, AppEnvironment.AppInfo().ProductName)

                        Return False
                    End If
                End If
                IsValidInput = True
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ScopeandURLPage", "IsValidInput()", ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Performs the validations for web application level
    ''' </summary>
    ''' <param name="strApplyToURL"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function IsValidWebApplicationData2(ByVal strApplyToURL As String) As Boolean
        ' While the URL box is disabled, as in the all-web-applications mode, the check passes
        ' without looking at the URL. Otherwise the result comes from ListValidator.IsValidWebUrl,
        ' and a failed check leaves the function value at its default of False.
        On Error GoTo ErrorHandler
        If SiteUrlComboBox.Enabled = False Then
            Return True
        Else
            Dim bValidSiteURL As Boolean
            If ListValidator.IsValidWebUrl(Trim(strApplyToURL), False) = True Then
                bValidSiteURL = True
            Else
                bValidSiteURL = False
            End If


            If bValidSiteURL = True Then
                If UCase(ReportManager.CurrentReport.ReportPath) = "PAGE VISITS" Then
                    IsValidWebApplicationData2 = True
                Else
                    IsValidWebApplicationData2 = True
                End If
            End If
        End If
        Exit Function

ErrorHandler:
        ErrorLog.ActiveErrorLogWriter.WriteToLog("ScopeandURLPage", "IsValidWebApplicationData()", CStr(Err.Number) & vbTab & Err.Description)
        IsValidWebApplicationData2 = False
    End Function

    ''' <summary>
    ''' Performs the validations for site level
    ''' </summary>
    ''' <param name="strApplyToURL"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function IsValidSiteData2(ByVal strApplyToURL As String) As Boolean
        ' The checks run as a chain, and each one runs only if the previous one passed.
        ' IsValidWebUrl runs only for the all-sites option. CheckForSiteUrl runs next. Then
        ' usage-analysis reports need usage analysis enabled, and audit reports need auditing both
        ' enabled and configured for the path. Paths in neither list pass once the URL checks
        ' succeed.
        On Error GoTo ErrorHandler
        Dim bIsSearchEnabled As Boolean
        Dim objMsg As AppEnvironment.AppInfo2
        If Trim(strApplyToURL) = "" Then
            objMsg = AppEnvironment.AppInfo()
            MsgBox("Please select or enter a valid URL.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, objMsg.ProductName)
            Return False
        Else

            If AllSitesOption.Checked Then

                If ListValidator.IsValidWebUrl(Trim(strApplyToURL), False) = True Then
                    bIsSearchEnabled = True
                Else
                    bIsSearchEnabled = False
                End If
            Else
                bIsSearchEnabled = True
            End If

            If bIsSearchEnabled = True Then
                If ListValidator.CheckForSiteUrl(Trim(strApplyToURL), False, True) = True Then
                    bIsSearchEnabled = True
                Else
                    bIsSearchEnabled = False
                End If

            End If

            If bIsSearchEnabled = True Then

                Select Case ReportManager.CurrentReport.ReportPath

                    Case "Page Hits", "Site Hits Summary", "Site Visitors", "Page Hits - Monthly Usage", "Site Visitors - Monthly Usage", "Site Hits Summary - Monthly Usage"

                        If ListValidator.IsUsageAnalysisEnabled() = True Then
                            bIsSearchEnabled = True
                        Else
                            bIsSearchEnabled = False
                        End If

                    Case "Audit - Page Visits", "Audit - Deleted Sites", "Audit - Deleted Lists", "Audit - Search", "Audit - Group Created", "Audit - Group Deleted", "Audit - Group Member Added", "Audit - Group Member Deleted", "Audit - Permissions Changed", "Audit - Permission Inheritance Changed", "Audit - Permission Level Added", "Audit - Permission Level Modified", "Audit - Permission Level Deleted"
                        ' For audit reports, auditing must be enabled for the URL and configured
                        ' for this report path. Only the configuration failure shows a message to
                        ' the user.
                        If ListValidator.IsAuditEnabled(Trim(strApplyToURL)) Then
                            If ListValidator.IsAuditConfigured(strApplyToURL, ReportManager.CurrentReport.ReportPath) Then
                                bIsSearchEnabled = True
                            Else
                                objMsg = AppEnvironment.AppInfo()
                                MsgBox("Audit settings are not configured for the selected report.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, objMsg.ProductName)
                                bIsSearchEnabled = False
                            End If
                        Else
                            bIsSearchEnabled = False
                        End If
                End Select
            End If

            IsValidSiteData2 = bIsSearchEnabled

        End If
        Exit Function
ErrorHandler:
        ' An error jumps here before the result is assigned, so the function returns False.
        ErrorLog.ActiveErrorLogWriter.WriteToLog("ScopeandURLPage", "IsValidSiteData()", CStr(Err.Number) & vbTab & Err.Description)
    End Function

    ''' <summary>
    ''' Performs the validations for list level
    ''' </summary>
    ''' <param name="strApplyToURL"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function IsValidListData2(ByVal strApplyToURL As String) As Boolean
        ' This message is shown only when a library URL cannot be validated for the library report
        ' paths.
        On Error GoTo ErrorHandler
        Dim strTemp As String
        Dim strErrorMessage As String

        strErrorMessage = "Please ensure the following:" & vbCrLf & vbCrLf & _
                        "- Valid library URL" & vbCrLf & _
                        "- Basic rights (View Pages, Browse Directories) are enabled for the corresponding web application" & vbCrLf & _
                        "- Currently logged on user account has basic rights (View Pages, Browse Directories) in the respective site" & vbCrLf & _
                        "- Currently logged on user account must be an Application Pool user account or must be a member of" & vbCrLf & "  Administrators group in SharePoint Server and Database Server"

        ' A blank URL is refused before any validator is called.
        If Trim(strApplyToURL) = "" Then
            Dim objMsg As AppEnvironment.AppInfo2 = AppEnvironment.AppInfo()
            MsgBox("Please select or enter a valid URL.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, objMsg.ProductName)
            Return False
        End If

        Dim bIsSearchEnabled As Boolean

        ' For a single list, one trailing slash is removed first. Library report paths must pass
        ' IsValidLibraryUrl, and all other paths must pass IsValidListUrl. For the two all-lists
        ' scopes, the URL only needs to pass CheckForSiteUrl.
        If ConnectedListOnlyOption.Checked Then
            strTemp = IIf(Trim(strApplyToURL).EndsWith("/"), Mid(Trim(strApplyToURL), 1, Trim(strApplyToURL).Length - 1), Trim(strApplyToURL))
            Select Case ReportManager.CurrentReport.ReportPath

                Case "Checked Out Documents (Library only)", "Version History (Library only)", "Checked Out Documents", "Version History"
                    If ListValidator.IsValidLibraryUrl(strTemp) Then
                        If ReportManager.CurrentReport.ReportPath = "Last Deleted Items (Library only)" Then
                            bIsSearchEnabled = True
                        Else
                            bIsSearchEnabled = True
                        End If
                    Else
                        Dim objMsg As AppEnvironment.AppInfo2 = AppEnvironment.AppInfo()
                        MsgBox("Unable to connect to '" & Trim(strTemp) & "'. " & strErrorMessage, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, objMsg.ProductName)
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("ScopeandURLPage", "IsValidListData()", "Unable to connect to '" & Trim(strTemp) & "'. " & "Invalid library URL.")
                        bIsSearchEnabled = False
                    End If
                Case "List Visits"
                    If ListValidator.IsValidListUrl(strTemp, False) Then
                        bIsSearchEnabled = True
                    Else
                        bIsSearchEnabled = False
                    End If
                Case Else
                    If ListValidator.IsValidListUrl(strTemp, False) Then
                        bIsSearchEnabled = True
                    Else
                        bIsSearchEnabled = False
                    End If
            End Select
        Else
            If ListValidator.CheckForSiteUrl(Trim(strApplyToURL), False, True) = True Then
                bIsSearchEnabled = True
            Else
                bIsSearchEnabled = False
            End If
        End If

        ' Per-path checks run only if the URL checks passed. "List Hits" needs usage analysis, the
        ' list audit paths need auditing configured, and every other path passes.
        If bIsSearchEnabled = True Then

            Select Case ReportManager.CurrentReport.ReportPath
                Case "List Hits"
                    If ListValidator.IsUsageAnalysisEnabled() = True Then
                        bIsSearchEnabled = True
                    Else
                        bIsSearchEnabled = False
                    End If
                Case "Last Deleted Items (Library only)"
                    bIsSearchEnabled = True

                ' Report paths are matched exactly, so these list audit names must keep the dash
                ' character written here, which differs from the hyphen used in the site audit
                ' names.
                Case "Audit – Visited Items", "Audit – Updated Items", "Audit – Copied Items", "Audit – Renamed Items", "Audit – Checked-In Items", "Audit – Checked-Out Items", "Audit – Deleted Items", "Audit – Restored Items", "Audit – Profile Changed"
                    If ListValidator.IsAuditConfigured(strApplyToURL, ReportManager.CurrentReport.ReportPath) Then
                        bIsSearchEnabled = True
                    Else
                        Dim objMsg As AppEnvironment.AppInfo2 = AppEnvironment.AppInfo()
                        MsgBox("Audit settings are not configured for the selected report.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, objMsg.ProductName)
                        bIsSearchEnabled = False
                    End If

                Case Else ' For Modified Items, Newly Added Items, Deleted Items and Last Modified Items 
                    bIsSearchEnabled = True
            End Select
        End If

        ' For a single list, the final result also requires IsValidListUrl to accept the URL
        ' exactly as passed in, not the copy with its slash removed.
        If bIsSearchEnabled = True Then
            If ConnectedListOnlyOption.Checked Then
                bIsSearchEnabled = ListValidator.IsValidListUrl(strApplyToURL, False)
            End If
        End If

        IsValidListData2 = bIsSearchEnabled

        Exit Function

ErrorHandler:
        ErrorLog.ActiveErrorLogWriter.WriteToLog("ScopeandURLPage", "IsValidListData()", CStr(Err.Number) & vbTab & Err.Description)
        ' An error ends the checks, and the URL is treated as not valid.
        IsValidListData2 = False

    End Function

#Region "Panel Events"

    Private Sub SitePanel_GotFocus(ByVal sender As Object, ByVal e As EventArgs) Handles SitePanel.GotFocus

    End Sub

    ''' <summary>
    ''' This fires whenever the panel's Visible flips, including in BeforeEnter. It checks the
    ''' option whose text without "&amp;" equals SelectedScope, and changes nothing when no option
    ''' matches.
    ''' </summary>
    Private Sub ListPanel_VisibleChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ListPanel.VisibleChanged
        If SelectedScope = Replace(AllListsInConnectedSiteOption.Text, "&", "") Then
            AllListsInConnectedSiteOption.Checked = True
        ElseIf SelectedScope = Replace(AllListsInConnectedAndSubSitesOption.Text, "&", "") Then
            AllListsInConnectedAndSubSitesOption.Checked = True
        ElseIf SelectedScope = Replace(ConnectedListOnlyOption.Text, "&", "") Then
            ConnectedListOnlyOption.Checked = True
        End If
    End Sub

    ''' <summary>
    ''' This works like the list panel handler and restores the checked web application option from
    ''' SelectedScope.
    ''' </summary>
    Private Sub WebApplicationPanel_VisibleChanged(ByVal sender As Object, ByVal e As EventArgs) Handles WebApplicationPanel.VisibleChanged
        If SelectedScope = Replace(AllWebApplicationsOption.Text, "&", "") Then
            AllWebApplicationsOption.Checked = True
        ElseIf SelectedScope = Replace(ConnectedWebApplicationOption.Text, "&", "") Then
            ConnectedWebApplicationOption.Checked = True
        End If
    End Sub

    ''' <summary>
    ''' This works like the list panel handler and restores the checked site option from
    ''' SelectedScope.
    ''' </summary>
    Private Sub SitePanel_VisibleChanged(ByVal sender As Object, ByVal e As EventArgs) Handles SitePanel.VisibleChanged
        If SelectedScope = Replace(AllSitesOption.Text, "&", "") Then
            AllSitesOption.Checked = True
        ElseIf SelectedScope = Replace(ConnectedAndSubSitesOption.Text, "&", "") Then
            ConnectedAndSubSitesOption.Checked = True
        ElseIf SelectedScope = Replace(ConnectedSiteOnlyOption.Text, "&", "") Then
            ConnectedSiteOnlyOption.Checked = True
        End If
    End Sub

#End Region


#End Region

End Class
