Imports System.Data
Imports System.Reflection
Imports System.Xml.Linq
Imports AdminReport
Imports ReportDialogs

' Part 001's quick reports: a report window collects its report from the SharePoint stand-in's
' sample farm into the SQL Server stand-in and shows the rows; the main window's tools then work
' on the window.
Public Class QuickReportsTests
    Inherits FormTests

    ''' <summary>
    ''' Read once at construction so Dispose can put back whatever value the variable had before
    ''' this class pointed it at its own farm copy, including no value at all.
    ''' </summary>
    Private ReadOnly _farmBefore As String = Environment.GetEnvironmentVariable("SHAREPOINT_FARM_FILE")
    Private _farm As XDocument

    Public Sub New()
        MyBase.New("QuickReports", True)
        ' The repository root is taken as two folders above the test binaries' base directory,
        ' which is where the stubs folder is looked up.
        Dim repo As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", ".."))
        _farm = XDocument.Load(Path.Combine(repo, "stubs", "SharePoint", "SampleFarm.xml"))
        ' Saves a private copy of the sample farm under the base class's root folder. Tests can
        ' then change the farm and save it without touching the sample file, and each test
        ' instance gets a fresh copy.
        _farm.Save(Path.Combine(root, "farm.xml"))
        ' Programs that read this variable now see the copy. Tests that change the farm save back
        ' to the path in this variable, so the program reads their changes.
        Environment.SetEnvironmentVariable("SHAREPOINT_FARM_FILE", Path.Combine(root, "farm.xml"))
        ' The schema has to exist before ChooseReport clears FilterTable and ReportCustomizeTable
        ' and rebuilds the population table.
        Call New AppPaths.DataTableSchemas().EnsureDatabaseSchema(AppPaths.AppPaths.DatabaseName)
    End Sub

    ''' <summary>
    ''' The base class is disposed first, then the process-wide settings changed here are put back
    ''' so the next test starts from them.
    ''' </summary>
    Public Overrides Sub Dispose()
        MyBase.Dispose()
        Environment.SetEnvironmentVariable("SHAREPOINT_FARM_FILE", _farmBefore)
        ' Reset to True on every teardown, so each test starts with this flag True whatever an
        ' earlier test left in it.
        AppPaths.AppPaths.useDays = True
    End Sub

    ' The chosen report handed to the main window as the Quick Reports wizard hands it, with its
    ' report table created as the main window creates it.
    Private Shared Function ChooseReport(main As MainForm2, category As String, report As String, Optional scope As Integer = 1, Optional url As String = "") As AppGlobals.ReportContext
        ' Scope defaults to 1 and the URL to an empty string, which the web application reports
        ' use. The site and list reports pass scope 2 and a web URL.
        Dim context As New AppGlobals.ReportContext With {.NameOfReport = report, .Category = category, .ScopeOfReport = scope, .GetVariable = url}
        ' The context goes into the main window's private field by reflection, because the tests
        ' fill it in without running the wizard.
        GetType(MainForm2).GetField("_reportContext", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(main, context)
        ' Runs the main window's private PublishReportState after the field is set, so the main
        ' window's own handling of the new context runs as it would after the wizard.
        GetType(MainForm2).GetMethod("PublishReportState", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(main, Nothing)
        Using connection = AppPaths.DatabaseHelper.OpenConnection(AppPaths.AppPaths.DatabaseName)
            ' A filter or custom view saved by an earlier test would otherwise carry into this
            ' one. For example, the Version column that CustomViewHidesAnUncheckedColumn unchecks
            ' would stay hidden.
            AppPaths.DatabaseHelper.ExecuteCommand("DELETE FROM FilterTable", connection)
            AppPaths.DatabaseHelper.ExecuteCommand("DELETE FROM ReportCustomizeTable", connection)
            ' The population table's name comes from the category and report pair, so each report
            ' gets its own table.
            Dim table As String = AppPaths.DataTableSchemas.GetPopulationTableName(category, report)
            ' Dropping before creating means the create runs against a name that no longer exists,
            ' so the report starts with an empty table in the current schema.
            AppPaths.DataTableSchemas.DropTable(connection, table)
            AppPaths.DataTableSchemas.CreatePopulationTable(connection, report, category, table)
        End Using
        ' The same context object that was put into the main window is returned, so a report
        ' window and the main window share one instance.
        Return context
    End Function

    ' The main window as the program runs it: the default instance that the report windows and
    ' tools reach through My.Forms.
    Private Shared Function DefaultMain() As MainForm2
        ' The My namespace's MyProject type sits in the program's assembly and is not public, so
        ' it is reached by name through reflection.
        Dim my = GetType(MainForm2).Assembly.GetType("ReportDialogs.My.MyProject")
        ' Forms is a non-public shared property, read with no instance.
        Dim forms = my.GetProperty("Forms", BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing)
        ' Reading the MainForm2 property of My.Forms gives the default instance, which VB creates
        ' on first access. The report windows and tools that go through My.Forms therefore reach
        ' this same window.
        Return CType(forms.GetType().GetProperty("MainForm2").GetValue(forms), MainForm2)
    End Function

    Private Shared Function GridValues(grid As DataGridView, column As String) As String()
        ' Values are sorted so that comparisons do not depend on the grid's row order. For
        ' example, rows "SharePoint - 8080" and "SharePoint - 80" come back as {"SharePoint - 80",
        ' "SharePoint - 8080"}.
        Return grid.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells(column).Value)).OrderBy(Function(s) s).ToArray()
    End Function

    <Fact>
    Public Sub WebApplicationQuickReportShowsTheFarmsWebApplications()
        ' The default instance is used, not a new MainForm2, because the report window reaches the
        ' main window through My.Forms.
        Dim main As MainForm2 = DefaultMain()
        Using window As New WebApplicationForm()
            window.Context = ChooseReport(main, "WEBAPPLICATION", "Web Application Summary")
            window.Show()
            ' Pump lets queued window messages run so the report can be collected and bound before
            ' the grid is read.
            Pump(40)
            Dim shown = GridValues(Find(Of DataGridView)(window, "GridVirtualServer"), "Web Application")
            ' The grid holds one row per WebApplication element of the farm, so adding an element
            ' to the sample farm changes the expected count.
            Assert.Equal(_farm.Root.Elements("WebApplication").Count(), shown.Length)
            ' The shown names must include both web applications. Other names, such as the central
            ' administration, may appear too.
            Assert.Subset(New HashSet(Of String)(shown), New HashSet(Of String)({"SharePoint - 80", "SharePoint - 8080"}))
            ' The eight main-window tools that follow the active report window.
            Dim tools = {main.FilterButton, main.CustomizeButton, main.FindButton, main.RefreshButton, main.PublishButton, main.ExportButton, main.EmailButton, main.ReportViewerButton}
            ' The private activation handler is called directly, as the MDI activation would raise
            ' it. It has to enable all eight tools.
            Activate(window, "WebApplicationForm_Activated")
            Assert.All(tools, Sub(b) Assert.True(b.Enabled, b.Name))
            ' Deactivation must disable the same eight tools again.
            Activate(window, "WebApplicationForm_Deactivate")
            Assert.All(tools, Sub(b) Assert.False(b.Enabled, b.Name))
        End Using
    End Sub

    ' Sets the quick filter's field, operator and value, then presses OK.
    Private Sub FilterWith(field As String, op As String, value As String)
        ' Only registers what to do when the quick filter opens. Nothing is shown until a
        ' QuickFilterForm's ShowDialog is called.
        OnOpen(GetType(QuickFilterForm), Sub(f As Form)
                                                 ' The field is chosen by its display text, so it
                                                 ' must match an item the dialog lists for the
                                                 ' current report.
                                                 Find(Of ComboBox)(f, "FieldNameComboBox").SelectedItem = field
                                                 Find(Of ComboBox)(f, "OperatorComboBox").SelectedItem = op
                                                 Find(Of TextBox)(f, "FilterTextBox").Text = value
                                                 ' OK is pressed from the handler, so the dialog
                                                 ' closes with DialogResult.OK when the input is
                                                 ' accepted.
                                                 Find(Of Button)(f, "OkButton").PerformClick()
                                             End Sub)
    End Sub

    <Fact>
    Public Sub QuickFilterNarrowsTheRowsAndSurvivesRefresh()
        Dim main As MainForm2 = DefaultMain()
        Using window As New WebApplicationForm()
            window.Context = ChooseReport(main, "WEBAPPLICATION", "Web Application Summary")
            window.Show()
            Pump(40)
            Dim grid = Find(Of DataGridView)(window, "GridVirtualServer")
            ' The handler is set before the dialog below is shown, so it is in place when
            ' ShowDialog opens it.
            FilterWith("Web Application", "=", "SharePoint - 80")
            ' As the Quick Filter button does: the dialog's query, bound to the report window.
            main._filterExpression = ""
            Using filter As New QuickFilterForm()
                Assert.Equal(DialogResult.OK, filter.ShowDialog())
            End Using
            ' The grid is bound to the main window's filter expression, as the Quick Filter button
            ' binds it.
            window.BindGrid(main._filterExpression)
            Assert.Equal({"SharePoint - 80"}, GridValues(grid, "Web Application"))
            ' Reloading the report data must keep the filter. The second assertion checks that the
            ' same single row remains.
            window.LoadReportData()
            Assert.Equal({"SharePoint - 80"}, GridValues(grid, "Web Application"))
        End Using
    End Sub

    <Fact>
    Public Sub QuickFilterRefusesTextForANumberField()
        Dim main As MainForm2 = DefaultMain()
        ' Only the main window's context matters here. No report window is opened, and the
        ' returned context is not needed.
        ChooseReport(main, "WEBAPPLICATION", "Web Application Summary")
        Using filter As New QuickFilterForm()
            Dim result As DialogResult = DialogResult.None
            ' The press runs outside the driver's tick, so the driver can answer the message box.
            OnOpen(GetType(QuickFilterForm), Sub(f As Form) f.BeginInvoke(New MethodInvoker(Sub()
                                                                                                      Find(Of ComboBox)(f, "FieldNameComboBox").SelectedItem = "Port Number"
                                                                                                      Find(Of TextBox)(f, "FilterTextBox").Text = "eighty"
                                                                                                      Find(Of Button)(f, "OkButton").PerformClick()
                                                                                                      ' DialogResult is read right after OK. If it is
                                                                                                      ' still None, OK refused to close the dialog.
                                                                                                      result = f.DialogResult
                                                                                                      ' Setting Cancel closes the modal dialog, so
                                                                                                      ' ShowDialog below returns and the test goes on.
                                                                                                      f.DialogResult = DialogResult.Cancel
                                                                                                  End Sub)))
            filter.ShowDialog()
            ' None means the text "eighty" was rejected for the number field "Port Number".
            Assert.Equal(DialogResult.None, result)
        End Using
        ' messages holds the texts of message boxes shown during the test.
        Assert.Contains("Invalid Number.", messages)
    End Sub

    <Fact>
    Public Sub SiteQuickReportShowsTheSitesWebsAndGroupsThem()
        Dim main As MainForm2 = DefaultMain()
        Using window As New SiteForm()
            ' Scope 2 with a web URL asks for the sites report of that web, not of the whole farm.
            window.Context = ChooseReport(main, "SITE", "Site Summary", 2, "http://localhost")
            window.Show()
            Pump(40)
            Dim grid = Find(Of DataGridView)(window, "SiteGrid")
            Assert.Contains("http://localhost", GridValues(grid, "Web URL"))
            Dim groupBy = Find(Of ComboBox)(window, "GroupByCombo")
            ' The site report offers exactly two group-by fields, in this order.
            Assert.Equal({"Web URL", "Author"}, groupBy.Items.Cast(Of String)().ToArray())
            ' Choosing a field moves that column to the first display position. Pump(20) lets the
            ' change take effect before the columns are read.
            groupBy.SelectedItem = "Author"
            Pump(20)
            ' Columns are ordered by DisplayIndex, not by collection order, because grouping moves
            ' a column on screen without reordering the collection.
            Assert.Equal("Author", grid.Columns.Cast(Of DataGridViewColumn)().OrderBy(Function(c) c.DisplayIndex).First().Name)
        End Using
    End Sub

    <Fact>
    Public Sub ListQuickReportShowsTheListsViewsAndGroupsThem()
        Dim main As MainForm2 = DefaultMain()
        Using window As New ListForm()
            window.ReportContext = ChooseReport(main, "LIST", "List Views", 2, "http://localhost")
            window.Show()
            Pump(40)
            Dim grid = Find(Of DataGridView)(window, "ListGrid")
            ' The expected rows come from the farm's Web element with this URL.
            Dim root = _farm.Descendants("Web").First(Function(w) CStr(w.Attribute("Url")) = "http://localhost")
            ' Each list contributes one "List/View" pair per View element. Sorting makes the
            ' comparison independent of row order, and a list with no views adds nothing.
            Dim expected = root.Elements("List").SelectMany(Function(l) l.Elements("View").Select(Function(v) CStr(l.Attribute("Title")) & "/" & CStr(v.Attribute("Title")))).OrderBy(Function(x) x).ToArray()
            ' The grid's rows are joined the same way and compared as one sorted array, so a
            ' missing, extra or duplicated pair fails.
            Assert.Equal(expected, grid.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells("List Name").Value) & "/" & CStr(r.Cells("View Name").Value)).OrderBy(Function(x) x).ToArray())
            Dim groupBy = Find(Of ComboBox)(window, "CmbGrpBy")
            ' Group by: the report's group-by fields, the chosen one shown first.
            Assert.Equal({"Web URL", "Base Template", "List Name"}, groupBy.Items.Cast(Of String)().ToArray())
            groupBy.SelectedItem = "List Name"
            ' Checked with no pump, so the column move has to be done by the time SelectedItem
            ' returns.
            Assert.Equal("List Name", grid.Columns.Cast(Of DataGridViewColumn)().OrderBy(Function(c) c.DisplayIndex).First().Name)
        End Using
        ' The workflow settings report shows the group-by panel too; its grouped column leads.
        Using window As New ListForm()
            ' A second report in a new window, with a fresh population table from ChooseReport.
            window.ReportContext = ChooseReport(main, "LIST", "List Workflow Settings", 2, "http://localhost")
            window.Show()
            Pump(40)
            Dim grid = Find(Of DataGridView)(window, "ListGrid")
            Dim groupBy = Find(Of ComboBox)(window, "CmbGrpBy")
            ' Whatever field the combo starts on, its column leads the grid, so the test does not
            ' fix which field that is.
            Assert.Equal(groupBy.Text, grid.Columns.Cast(Of DataGridViewColumn)().OrderBy(Function(c) c.DisplayIndex).First().Name)
        End Using
    End Sub

    <Fact>
    Public Sub CustomViewHidesAnUncheckedColumn()
        Dim main As MainForm2 = DefaultMain()
        Using window As New WebApplicationForm()
            window.Context = ChooseReport(main, "WEBAPPLICATION", "Web Application Summary")
            window.Show()
            Pump(40)
            Dim grid = Find(Of DataGridView)(window, "GridVirtualServer")
            ' Checked first, so the later absence of Version can only come from the custom view.
            Assert.True(grid.Columns.Contains("Version"))
            OnOpen(GetType(CustomizeForm), Sub(f As Form)
                                                   ' Single requires exactly one top-level node with
                                                   ' the text Version. Unchecking it drops that column
                                                   ' from the custom view.
                                                   Find(Of TreeView)(f, "FieldsTreeView").Nodes.Cast(Of TreeNode)().Single(Function(n) n.Text = "Version").Checked = False
                                                   Find(Of Button)(f, "OkButton").PerformClick()
                                               End Sub)
            ' As the Custom View button does: OK rebuilds the report window's query.
            Using customize As New CustomizeForm()
                ' OK has to close the dialog with DialogResult.OK. The window's query is then
                ' rebuilt below.
                Assert.Equal(DialogResult.OK, customize.ShowDialog())
            End Using
            ' BuildQuery reads the saved custom view, and the grid is rebound to the new query.
            window.BindGrid(window.BuildQuery())
            Assert.False(grid.Columns.Contains("Version"))
            ' Host Name stays, which shows that only the unchecked column was removed.
            Assert.True(grid.Columns.Contains("Host Name"))
        End Using
    End Sub

    ' Modify: the day count chosen in the day or date-range dialog re-runs the report over those
    ' days when Go is pressed; a count beyond the change log's retention is refused.
    <Fact>
    Public Sub ModifyWithSevenDaysRerunsTheReportOverTheLastWeek()
        ' An announcement added 20 days ago and updated 3 days ago, under a 60-day change log.
        Dim changes = _farm.Descendants("List").Single(Function(l) CStr(l.Attribute("Title")) = "Announcements").Elements("ChangeItem").ToList()
        ' The "s" format with a trailing Z gives a sortable UTC time. For example, 20 days before
        ' now becomes an ISO timestamp ending in Z.
        changes(0).SetAttributeValue("Time", DateTime.UtcNow.AddDays(-20).ToString("s") & "Z")
        ' The middle change is removed, leaving exactly two changes to place in time: the add 20
        ' days ago and the update 3 days ago.
        changes(1).Remove()
        changes(2).SetAttributeValue("Time", DateTime.UtcNow.AddDays(-3).ToString("s") & "Z")
        ' The job's last run is put one hour ago, so the change log counts as recently collected.
        _farm.Descendants("JobDefinition").First().SetAttributeValue("LastRunTime", DateTime.UtcNow.AddHours(-1).ToString("s") & "Z")
        ' "60.00:00:00" is a TimeSpan of 60 days. That is the limit the 90-day request exceeds
        ' below.
        _farm.Descendants().First(Function(e) e.Attribute("ChangeLogRetentionPeriod") IsNot Nothing).SetAttributeValue("ChangeLogRetentionPeriod", "60.00:00:00")
        ' Written to the farm file the program reads, so the report sees these times.
        _farm.Save(Environment.GetEnvironmentVariable("SHAREPOINT_FARM_FILE"))
        Dim main As MainForm2 = DefaultMain()
        Using window As New ListForm()
            window.ReportContext = ChooseReport(main, "LIST", "List Activity", 2, "http://localhost")
            window.Show()
            Pump(40)
            Dim grid = Find(Of DataGridView)(window, "ListGrid")
            ' Each count in the array is entered and confirmed in turn within one opening of the
            ' dialog. Go then re-runs the report with whatever was accepted.
            Dim modify = Sub(days As Integer())
                             OnOpen(GetType(ReportDaysDateRangeDialog), Sub(f As Form) f.BeginInvoke(New MethodInvoker(Sub()
                                                                                                                                 For Each count In days
                                                                                                                                     Find(Of NumericUpDown)(f, "DaysUpDown").Value = count
                                                                                                                                     Find(Of Button)(f, "CmdOk").PerformClick()
                                                                                                                                 Next
                                                                                                                             End Sub)))
                             ' Modify opens the day or date-range dialog; its handler, set up just
                             ' above, fills it in.
                             Find(Of Button)(window, "CmdModify").PerformClick()
                             Find(Of Button)(window, "CmdGo").PerformClick()
                         End Sub
            ' Evaluated at each call, so it reads the grid as it stands after the latest Go.
            Dim firstActivity = Function() CDate(grid.Rows.Cast(Of DataGridViewRow)().Single(Function(r) CStr(r.Cells("List Name").Value) = "Announcements").Cells("First Activity Date").Value)
            ' 90 is over the 60-day retention and is refused. 30 is then accepted in the same
            ' dialog.
            modify({90, 30})
            Assert.Contains("As per the Change Log configuration, List Activity report can be generated for 60 days only. Refer Change Log Reports help section for more information.", messages)
            ' Over 30 days the first activity is the add 20 days ago. Only the date part is
            ' compared, so the time of day does not matter.
            Assert.Equal(DateTime.Today.AddDays(-20), firstActivity().Date)
            modify({7})
            ' The label names the chosen window.
            Assert.Equal("Last 7 days", Find(Of Label)(window, "LblLast").Text)
            ' Over 7 days the add 20 days ago falls outside, so the first activity is the update 3
            ' days ago.
            Assert.Equal(DateTime.Today.AddDays(-3), firstActivity().Date)
            ' The report's printout names the range.
            Dim headers As String = Nothing
            ' The viewer form's type is not public, so it is looked up by name in the viewer
            ' library's assembly. The handler keeps the single label's text and cancels.
            OnOpen(GetType(Pelvera.ReportViewer.Manager.Main).Assembly.GetType("Pelvera.ReportViewer.Manager.ViewerForm"), Sub(f As Form)
                                                                                                                            headers = f.Controls.OfType(Of Label)().Single().Text
                                                                                                                            f.DialogResult = DialogResult.Cancel
                                                                                                                        End Sub)
            ' Activation makes this window the main window's active report, so the viewer button
            ' prints it.
            Activate(window, "ListForm_Activated")
            Click(main, "ReportViewerButton_Click")
            ' The printout's header includes the day range set by the last Modify.
            Assert.Contains("Date range: Last 7 days", headers)
            ' A date range from 25 to 15 days ago holds only the older change.
            OnOpen(GetType(ReportDaysDateRangeDialog), Sub(f As Form) f.BeginInvoke(New MethodInvoker(Sub()
                                                                                                                 Find(Of RadioButton)(f, "OptDateRange").Checked = True
                                                                                                                 ' From 25 to 15 days ago: the add 20 days ago falls
                                                                                                                 ' inside, and the update 3 days ago falls outside.
                                                                                                                 Find(Of DateTimePicker)(f, "StartDatePicker").Value = DateTime.Today.AddDays(-25)
                                                                                                                 Find(Of DateTimePicker)(f, "EndDatePicker").Value = DateTime.Today.AddDays(-15)
                                                                                                                 Find(Of Button)(f, "CmdOk").PerformClick()
                                                                                                             End Sub)))
            Find(Of Button)(window, "CmdModify").PerformClick()
            Find(Of Button)(window, "CmdGo").PerformClick()
            ' The expected text is built by joining the dates to strings, so it follows the
            ' default string conversion of a Date.
            Assert.Equal("Between " & DateTime.Today.AddDays(-15) & " and " & DateTime.Today.AddDays(-25), Find(Of Label)(window, "LblLast").Text)
            ' With only the add in range, its day is also the last activity.
            Assert.Equal(DateTime.Today.AddDays(-20), CDate(grid.Rows.Cast(Of DataGridViewRow)().Single(Function(r) CStr(r.Cells("List Name").Value) = "Announcements").Cells("Last Activity Date").Value).Date)
        End Using
    End Sub

    ' Modify of a monthly usage report: Go re-runs it over the month range chosen; a start month
    ' after the end month is refused.
    <Fact>
    Public Sub ModifyOfAMonthlyUsageReportShowsTheChosenMonths()
        ' A uniquely named temporary folder keeps this log apart from other runs.
        Dim logs As String = Path.Combine(Path.GetTempPath(), "usage-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(logs)
        ' Five tab-separated hits on one list page, dated 70, 40, 35, 10 and 2 days ago. The
        ' fields are timestamp, web URL, page and user, so the hits fall into several months.
        File.WriteAllLines(Path.Combine(logs, "usage.log"), {70, 40, 35, 10, 2}.Select(Function(d) DateTime.Now.AddDays(-d).ToString("yyyy-MM-dd HH:mm:ss") & vbTab & "http://localhost" & vbTab & "Lists/Announcements/AllItems.aspx" & vbTab & "CONTOSO\jane"))
        ' Points the program at this log folder. It is cleared in Finally even if an assertion
        ' fails.
        Environment.SetEnvironmentVariable("STS_USAGE_LOG_DIR", logs)
        Try
            Dim main As MainForm2 = DefaultMain()
            Using window As New ListForm()
                window.ReportContext = ChooseReport(main, "LIST", "List Hits - Monthly Usage", 2, "http://localhost")
                window.Show()
                Pump(40)
                Dim grid = Find(Of DataGridView)(window, "ListGrid")
                ' The month columns of the report as the session recorded them.
                Dim months = AuditHelpers.SessionState.MonthColumns.Cast(Of String)().ToArray()
                ' The first row's hits for the first two month columns. After the range is
                ' narrowed to those months, Total Hits must equal this sum.
                Dim lastTwo As Integer = CInt(grid.Rows(0).Cells(months(0)).Value) + CInt(grid.Rows(0).Cells(months(1)).Value)
                ' The Quick Filter offers the month columns as fields.
                Dim fields As String() = Nothing
                ' The quick filter only lists its fields here. Closing it returns from ShowDialog
                ' without a result being used.
                OnOpen(GetType(QuickFilterForm), Sub(f As Form)
                                                         fields = Find(Of ComboBox)(f, "FieldNameComboBox").Items.Cast(Of String)().ToArray()
                                                         f.Close()
                                                     End Sub)
                Using filter As New QuickFilterForm()
                    filter.ShowDialog()
                End Using
                ' Every month column must be among the filter's fields.
                Assert.Subset(New HashSet(Of String)(fields), New HashSet(Of String)(months))
                OnOpen(GetType(MonthRangeDialog), Sub(f As Form) f.BeginInvoke(New MethodInvoker(Sub()
                                                                                                           ' Both orders of the same two months are tried in
                                                                                                           ' one dialog opening. One is refused with the
                                                                                                           ' message checked below, and the other is accepted
                                                                                                           ' and closes the dialog.
                                                                                                           For Each range In {New String() {months(0), months(1)}, New String() {months(1), months(0)}}
                                                                                                               Find(Of ComboBox)(f, "StartMonthCombo").SelectedItem = range(0)
                                                                                                               Find(Of ComboBox)(f, "EndMonthCombo").SelectedItem = range(1)
                                                                                                               Find(Of Button)(f, "OkButton").PerformClick()
                                                                                                           Next
                                                                                                       End Sub)))
                Find(Of Button)(window, "CmdModify").PerformClick()
                Find(Of Button)(window, "CmdGo").PerformClick()
                Assert.Contains("Start month should be less than End month.", messages)
                ' After the accepted range, the grid has the four fixed columns followed by
                ' exactly the two chosen months, in this order.
                Assert.Equal({"Web URL", "Web Title", "List Name", "Total Hits", months(0), months(1)}, grid.Columns.Cast(Of DataGridViewColumn)().Select(Function(c) c.Name).ToArray())
                ' Total Hits covers only the chosen months. For example, 1 and 2 hits in the two
                ' months give 3.
                Assert.Equal(lastTwo, CInt(grid.Rows(0).Cells("Total Hits").Value))
            End Using
        Finally
            Environment.SetEnvironmentVariable("STS_USAGE_LOG_DIR", Nothing)
        End Try
    End Sub

    ' The error report: a list report collected by a user who may not manage the list shows the
    ' status bar's error button and the error alert, whose View shows the permission errors; its
    ' check box turns the alert off, and the next report shows only the button.
    <Fact>
    Public Sub ErrorAlertViewShowsThePermissionErrorsOfTheReport()
        ' The farm's current user is changed, so collecting the list report yields permission
        ' errors. The new value is saved where the program reads the farm.
        _farm.Root.SetAttributeValue("CurrentUser", "CONTOSO\sales")
        _farm.Save(Environment.GetEnvironmentVariable("SHAREPOINT_FARM_FILE"))
        Dim main As MainForm2 = DefaultMain()
        ' The alert is switched on, so the first report shows it.
        main.ShowErrorAlertMenuItem.Checked = True
        Dim category As String = Nothing
        Dim resolutions As String() = Nothing
        Dim alerts As Integer = 0
        ' The error report's category and resolutions are kept for the checks, and the form is
        ' closed.
        OnOpen(GetType(ErrorReportForm), Sub(f As Form)
                                                 category = Find(Of Label)(f, "CategoryLabel").Text
                                                 resolutions = GridValues(Find(Of DataGridView)(f, "ReportGrid"), "Resolution")
                                                 f.Close()
                                             End Sub)
        ' BeginInvoke lets the alert finish opening before it is driven. Each opening of the alert
        ' adds one to the count.
        OnOpen(GetType(ErrorMessageForm), Sub(f As Form) f.BeginInvoke(New MethodInvoker(Sub()
                                                                                                    alerts += 1
                                                                                                    ' Checking this box is what turns the alert off. The
                                                                                                    ' menu item reads unchecked afterwards.
                                                                                                    Find(Of CheckBox)(f, "OptionCheckBox").Checked = True
                                                                                                    ' View opens the error report, which the handler
                                                                                                    ' above reads.
                                                                                                    Find(Of Button)(f, "ViewButton").PerformClick()
                                                                                                End Sub)))
        ' The report chosen in the main window's Quick Reports: List Summary of the connected list.
        OnOpen(GetType(AppGlobals.QuickReportsWizard), Sub(f As Form)
                                                           ' The wizard form is driven through its pages in
                                                           ' order: report selection, Next, list scope, Finish.
                                                           Dim wizard = CType(f, ReportWizard.WizardForm)
                                                           Dim pages = CType(wizard.WizardContainerPanel.Controls(0), ReportWizard.QuickReportsWizardContainer)
                                                           Dim tree = CType(pages.CurrentPage, ReportWizard.ReportSelectionPage3).ReportsTree
                                                           tree.SelectedNode = FindNode(tree.Nodes, "List Summary")
                                                           wizard.NextButton.PerformClick()
                                                           Dim scope = CType(pages.CurrentPage, ReportWizard.ListScopeURLPage)
                                                           ' Only the connected list is collected, and it is
                                                           ' named by the list URL below.
                                                           scope.ConnectedListOnlyOption.Checked = True
                                                           scope.ListUrlBox.Text = "http://localhost/Shared Documents"
                                                           wizard.FinishButton.PerformClick()
                                                       End Sub)
        ' The same report runs twice. The alert count must stay at 1 because the first alert's
        ' check box turned it off, while the error button still shows.
        For Each expectedAlerts As Integer In {1, 1}
            ' The main window has to count as shown for the Quick Reports menu to run its wizard
            ' and report.
            AsShown(main, Sub()
                              main.QuickReportsMenu.PerformClick()
                              Pump(40)
                          End Sub)
            Assert.True(main.ErrorButton.Available)
            Assert.Equal(expectedAlerts, alerts)
            Assert.Equal("List Summary (List)", category)
            ' Exactly one error is expected, and its resolution mentions the Manage Lists
            ' permission.
            Assert.Contains("Manage Lists", resolutions.Single())
            Assert.False(main.ShowErrorAlertMenuItem.Checked)
        Next
    End Sub

    ' The main window counts as shown while the step runs, as the program runs it after its start-up;
    ' its start-up, with the licence check, is not run.
    Private Shared Sub AsShown(main As MainForm2, run As Action)
        ' The two private fields behind a control's visibility and a form's having been shown.
        ' Setting them makes the window count as shown without Show running its start-up.
        Dim shown As FieldInfo() = {GetType(Control).GetField("is_visible", BindingFlags.NonPublic Or BindingFlags.Instance), GetType(Form).GetField("has_been_visible", BindingFlags.NonPublic Or BindingFlags.Instance)}
        ' Reading Handle creates the window's handle first, so the steps run against a window that
        ' has one.
        Dim handle As IntPtr = main.Handle
        Try
            ' Both fields are set before the step runs.
            shown(0).SetValue(main, True)
            shown(1).SetValue(main, True)
            run()
        Finally
            ' Reset in Finally, so the default main window reads as not shown for later tests even
            ' if the step fails.
            shown(0).SetValue(main, False)
            shown(1).SetValue(main, False)
        End Try
    End Sub

    ' A toolbar button's handler of the main window, run as its click runs it.
    Private Shared Sub Click(main As MainForm2, handler As String)
        ' The handler is called with the main window as sender and empty event arguments.
        ' Reflection wraps any exception it throws in a TargetInvocationException.
        GetType(MainForm2).GetMethod(handler, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(main, {main, EventArgs.Empty})
    End Sub

    ' The report window's activation, as the main window's MDI activation raises it.
    Private Shared Sub Activate(window As Form, handler As String)
        ' Same reflection call as Click, on the report window's private handler.
        window.GetType().GetMethod(handler, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(window, {window, EventArgs.Empty})
    End Sub

    <Fact>
    Public Sub EmailButtonMailsTheReportUnderItsTitle()
        Dim main As MainForm2 = DefaultMain()
        ' Writes the program's server settings with a loopback SMTP host and a sender mailbox, so
        ' the e-mail goes to a local server.
        AppCommon.WriteServerSettingsToXml("", Nothing, 2, "", "", "", "", "127.0.0.1", "reports@arksp.test")
        Using window As New WebApplicationForm()
            window.Context = ChooseReport(main, "WEBAPPLICATION", "Web Application Summary")
            window.Show()
            Pump(40)
            Dim fields As New Dictionary(Of String, String)
            ' A unique recipient lets the test pick its own message out of the sink folder.
            Dim recipient As String = Guid.NewGuid().ToString("N") & "@arksp.test"
            ' The mail dialog is a plain Form. Its text boxes are read, and the To box is filled
            ' in before OK.
            OnOpen(GetType(Form), Sub(f As Form)
                                          For Each box In f.Controls.OfType(Of TextBox)()
                                              ' Each text box's caption is the label whose top
                                              ' sits 3 pixels below the box's top. Single requires
                                              ' exactly one such label.
                                              Dim caption As String = f.Controls.OfType(Of Label)().Single(Function(l) l.Top = box.Top + 3).Text
                                              fields(caption) = box.Text
                                              If caption = "To:" Then box.Text = recipient
                                          Next
                                          f.DialogResult = DialogResult.OK
                                      End Sub)
            Click(main, "EmailButton_Click")
            ' The subject defaults to the report's name, and the message body defaults to empty.
            Assert.Equal("Web Application Summary", fields("Subject:"))
            Assert.Equal("", fields("Message:"))
            ' The mail goes to the SMTP server of the program's configuration.
            Dim folder As String = If(Environment.GetEnvironmentVariable("SMTP_SINK_DIR"), "/tmp/arksp-mail")
            ' Single requires exactly one mail to this unique recipient.
            Dim message As String = Directory.GetFiles(folder, "*.eml").Select(Function(f) File.ReadAllText(f)).Single(Function(m) m.Contains(recipient))
            Assert.Contains("Subject: Web Application Summary", message)
            ' The report travels as a CSV attachment named after the report.
            Assert.Contains("filename=""Web Application Summary.csv""", message)
            Assert.Contains("Report e-mailed successfully.", messages)
        End Using
    End Sub

    ' Find searches the grid of the main window's active report window, as the quick report
    ' opens it (MDI child, kept in the main window's field).
    <Theory>
    <InlineData("*8080*", 3)>
    Public Sub FindHighlightsAndCountsTheMatchingCells(text As String, found As Integer)
        Dim main As MainForm2 = DefaultMain()
        AsShown(main, Sub()
                          Using window As New WebApplicationForm()
                              window.Context = ChooseReport(main, "WEBAPPLICATION", "Web Application Summary")
                              ' The window is made an MDI child of the main window, as the quick
                              ' report opens it.
                              window.MdiParent = main
                              window.Show()
                              Pump(40)
                              ' The private field is what the Find handler reads to reach the
                              ' active report window's grid.
                              GetType(MainForm2).GetField("_webApplicationForm", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(main, window)
                              Activate(window, "WebApplicationForm_Activated")
                              OnOpen(GetType(FindForm), Sub(f As Form)
                                                                Find(Of TextBox)(f, "KeyTextBox").Text = text
                                                                Find(Of Button)(f, "FindAllButton").PerformClick()
                                                            End Sub)
                              ' Find is run after activation, so it searches this window's grid.
                              Click(main, "FindButton_Click")
                              ' Matching cells are recognized by their LightYellow back colour.
                              ' Cells are counted, not rows.
                              Dim highlighted As Integer = window.GridVirtualServer.Rows.Cast(Of DataGridViewRow)().SelectMany(Function(r) r.Cells.Cast(Of DataGridViewCell)()).Count(Function(c) c.Style.BackColor = Drawing.Color.LightYellow)
                              Assert.Equal(found, highlighted)
                              ' The message names the key without its asterisks. For example,
                              ' "*8080*" gives "3 occurrences of '8080' found."
                              Assert.Contains(found & " occurrences of '" & text.Trim("*"c) & "' found.", messages)
                          End Using
                      End Sub)
    End Sub

    ' Export asks for the file and its type in the save dialog, then writes the rows there.
    <Theory>
    <InlineData(4, "csv")>
    Public Sub ExportWritesTheReportRowsToTheChosenFile(filterIndex As Integer, extension As String)
        Dim main As MainForm2 = DefaultMain()
        ' A unique temporary folder receives the exported file and is deleted at the end.
        Dim target As String = Path.Combine(Path.GetTempPath(), "export-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(target)
        Using window As New WebApplicationForm()
            window.Context = ChooseReport(main, "WEBAPPLICATION", "Web Application Summary")
            window.Show()
            Pump(40)
            Activate(window, "WebApplicationForm_Activated")
            ' The save dialog runs in a nested private form type of CommonDialog, so the handler
            ' is registered for that type.
            OnOpen(GetType(CommonDialog).GetNestedType("DialogForm", BindingFlags.NonPublic),
                Sub(f As Form) f.BeginInvoke(New MethodInvoker(Sub()
                                                                   Dim all As New List(Of Control)
                                                                   ' Walks the dialog's control tree depth first,
                                                                   ' collecting every control, because the combo boxes
                                                                   ' and buttons are nested.
                                                                   Dim walk As Action(Of Control) = Sub(c As Control)
                                                                                                        all.Add(c)
                                                                                                        For Each child As Control In c.Controls
                                                                                                            walk(child)
                                                                                                        Next
                                                                                                    End Sub
                                                                   walk(f)
                                                                   Dim boxes = all.OfType(Of ComboBox)()
                                                                   ' The file-type list is the drop-down list with six
                                                                   ' items. filterIndex is 1-based, so 4 selects index
                                                                   ' 3.
                                                                   boxes.Single(Function(b) b.DropDownStyle = ComboBoxStyle.DropDownList AndAlso b.Items.Count = 6).SelectedIndex = filterIndex - 1
                                                                   ' The visible editable combo takes the full path of
                                                                   ' the file to write.
                                                                   boxes.Single(Function(b) b.DropDownStyle = ComboBoxStyle.DropDown AndAlso b.Visible).Text = Path.Combine(target, "Farm." & extension)
                                                                   ' The Save button is found by its text with the
                                                                   ' mnemonic ampersand removed.
                                                                   all.OfType(Of Button)().Single(Function(b) b.Text.Replace("&", "") = "Save").PerformClick()
                                                               End Sub)))
            Click(main, "ExportButton_Click")
        End Using
        ' Read only after the window is disposed, once the export has finished.
        Dim written As String = File.ReadAllText(Path.Combine(target, "Farm." & extension))
        ' The farm's web applications, the central administration under its own title.
        Assert.Contains("Central Administration", written)
        ' Web applications without the administration attribute must appear under their own names.
        ' The administration one is checked above under its title instead.
        For Each name As String In _farm.Root.Elements("WebApplication").Where(Function(w) w.Attribute("IsAdministrationWebApplication") Is Nothing).Select(Function(w) CStr(w.Attribute("Name")))
            Assert.Contains(name, written)
        Next
        Directory.Delete(target, True)
    End Sub

    <Fact>
    Public Sub PrintPreviewShowsTheReportRowsUnderItsHeaders()
        Dim main As MainForm2 = DefaultMain()
        Using window As New WebApplicationForm()
            window.Context = ChooseReport(main, "WEBAPPLICATION", "Web Application Summary")
            window.Show()
            Pump(40)
            ' rows starts at -1, so a viewer that never opens fails the row count check.
            Dim headers As String = Nothing, rows As Integer = -1
            OnOpen(GetType(Pelvera.ReportViewer.Manager.Main).Assembly.GetType("Pelvera.ReportViewer.Manager.ViewerForm"), Sub(f As Form)
                                                                                                                            headers = f.Controls.OfType(Of Label)().Single().Text
                                                                                                                            ' The viewer has one grid, and its row count must
                                                                                                                            ' equal the farm's web application count.
                                                                                                                            rows = f.Controls.OfType(Of DataGridView)().Single().Rows.Count
                                                                                                                            f.DialogResult = DialogResult.Cancel
                                                                                                                        End Sub)
            Activate(window, "WebApplicationForm_Activated")
            Click(main, "ReportViewerButton_Click")
            Assert.Contains("Report Name: Web Application Summary", headers)
            Assert.Equal(_farm.Root.Elements("WebApplication").Count(), rows)
        End Using
    End Sub

    <Theory>
    <InlineData("HTML")>
    Public Sub PublishExportsTheReportAndUploadsItIntoTheLibrary(fileType As String)
        Dim main As MainForm2 = DefaultMain()
        Using window As New WebApplicationForm()
            window.Context = ChooseReport(main, "WEBAPPLICATION", "Web Application Summary")
            window.Show()
            Pump(40)
            Activate(window, "WebApplicationForm_Activated")
            ' BeginInvoke lets the publish form finish opening before it is filled in and its
            ' Publish button pressed.
            OnOpen(GetType(PublishReportForm), Sub(f As Form) f.BeginInvoke(New MethodInvoker(Sub()
                                                                                                          Find(Of ComboBox)(f, "FileTypeComboBox").SelectedItem = fileType
                                                                                                          ' The file name is "Farm" followed by the type, for
                                                                                                          ' example "FarmHTML".
                                                                                                          Find(Of TextBox)(f, "ExportFileNameTextBox").Text = "Farm" & fileType
                                                                                                          Find(Of ComboBox)(f, "PublishToComboBox").Text = "http://localhost/Shared Documents"
                                                                                                          Find(Of Button)(f, "PublishButton").PerformClick()
                                                                                                          ' OK closes the form after publishing.
                                                                                                          f.DialogResult = DialogResult.OK
                                                                                                      End Sub)))
            Click(main, "PublishButton_Click")
        End Using
        Assert.Contains("Published successfully.", messages)
        ' The farm is read again from disk, because the upload was written to the file and the
        ' in-memory copy does not have it.
        Dim library = XDocument.Load(Environment.GetEnvironmentVariable("SHAREPOINT_FARM_FILE")).Descendants("List").First(Function(l) CStr(l.Attribute("Title")) = "Shared Documents")
        ' Exactly one file in the library must have the name plus the type as its extension,
        ' compared without regard to case. For example, "FarmHTML.HTML".
        Assert.Single(library.Descendants("File"), Function(x) String.Equals(CStr(x.Attribute("Name")), "Farm" & fileType & "." & fileType, StringComparison.OrdinalIgnoreCase))
        ' The farm stand-in keeps an uploaded file's content beside its farm file.
        Dim exported As String = File.ReadAllText(Directory.GetFiles(Path.Combine(Path.GetDirectoryName(Environment.GetEnvironmentVariable("SHAREPOINT_FARM_FILE")), "files", "Shared Documents"), "Farm" & fileType & ".*").Single())
        ' The published content includes the farm's rows.
        Assert.Contains("SharePoint - 8080", exported)
        ' The whole file goes up, its last byte too.
        Assert.EndsWith("</html>" & vbLf, exported)
    End Sub
End Class
