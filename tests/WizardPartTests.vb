Imports System.Data
Imports System.Reflection
Imports AdminReport
Imports ReportWizard

' Part 009: the quick-reports wizard, the reports wizard and the task settings files, driven
' through the forms against the SharePoint stand-in's sample farm.
Public Class WizardPartTests
    Inherits FormTests

    Private ReadOnly savedFarm As String = Environment.GetEnvironmentVariable("SHAREPOINT_FARM_FILE")

    Public Sub New()
        ' The base class receives the name and flag, and supplies root, handlers, messages and the
        ' pumping helpers used below.
        MyBase.New("WizardPart", False)
        Dim repo As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", ".."))
        ' The sample farm is copied into this test's root, so the farm the forms browse is private
        ' to the test.
        File.Copy(Path.Combine(repo, "stubs", "SharePoint", "SampleFarm.xml"), Path.Combine(root, "farm.xml"))
        Environment.SetEnvironmentVariable("SHAREPOINT_FARM_FILE", Path.Combine(root, "farm.xml"))
        ' Scheduled jobs go to a jobs folder under root, where the copy test reads them back.
        Environment.SetEnvironmentVariable("ARKSP_SCHEDULER_DIR", Path.Combine(root, "jobs"))
        ' These static fields keep their values between tests in the same process, so each is
        ' reset to a fresh state before the test's forms read them.
        AppCore.AppEnvironment.SelectedReportNode = Nothing
        DatabaseManager.IsReportLoaded = False
        DatabaseManager.IsExistingReport = False
        ReportManager.CurrentReport = New ReportSettings()
        ReportManager.ReportTitle = ""
        ReportManager.TaskDetailsWritten = False
    End Sub

    Public Overrides Sub Dispose()
        ' The base class is disposed first, then the farm variable goes back to the value read
        ' when this instance was created.
        MyBase.Dispose()
        Environment.SetEnvironmentVariable("SHAREPOINT_FARM_FILE", savedFarm)
    End Sub

    ' A farm browser: waits for each node of the path to load, opens it, then picks the last, OK.
    Private Shared Function Browse(ParamArray path As String()) As Func(Of Form, Boolean)
        Return Function(f As Form)
                   ' The target tree is a private field of the browse form, read by reflection;
                   ' every form this handler serves has a _TargetTree field and an OkButton
                   ' property.
                   Dim tree As TreeView = CType(f.GetType().GetField("_TargetTree", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f), TreeView)
                   Dim nodes As TreeNodeCollection = tree.Nodes
                   Dim node As TreeNode = Nothing
                   For i As Integer = 0 To path.Length - 1
                       node = FindNode(nodes, path(i))
                       ' False leaves the form waiting: a node not yet loaded is looked up again
                       ' on the next try.
                       If node Is Nothing Then Return False
                       ' A closed intermediate node is expanded and the handler returns False, so
                       ' its children can load before the walk goes deeper; the last node is
                       ' selected without being expanded.
                       If i < path.Length - 1 AndAlso Not node.IsExpanded Then node.Expand() : Return False
                       nodes = node.Nodes
                   Next
                   tree.SelectedNode = node
                   ' OK is found by reflection too, since the handler serves more than one form
                   ' type.
                   CType(f.GetType().GetProperty("OkButton").GetValue(f), Button).PerformClick()
                   Return True
               End Function
    End Function

    ' The task grid as the task editor builds it.
    Private Shared Function TaskGrid() As DataGridView
        Dim grid As New DataGridView()
        For Each name As String In {"ReportName", "Scope", "URL", "Criteria", "ListTemplate", "GroupBy", "Days", "DeliveryOption", "ExportPath", "ExportFormat",
                "PublishPath", "PublishFormat", "PublishOption", "FileSettings", "FileNameMask", "HeaderNameMasks", "Print", "IsLandscapeMode", "PageRightMargin",
                "PageLeftMargin", "PageTopMargin", "PageBottomMargin", "PageRawKind", "PageHeight", "PageWidth", "SMTPServerName", "EmailSenderAddress",
                "EmailOutboundAddress", "EmailSubject", "EmailBodyText", "EmailAttachmentFormat", "ZipStatus"}
            grid.Columns.Add(name, name)
        Next
        ' Without the new-row placeholder, RowCount counts only real report rows; otherwise the
        ' checks on two rows would be off by one.
        grid.AllowUserToAddRows = False
        Return grid
    End Function

    Private Function Settings(file As String, table As String) As DataTable
        Dim ds As New DataSet()
        ' The file is read from the settings folder under root; if the named table is not in it,
        ' Tables returns Nothing.
        ds.ReadXml(Path.Combine(root, "ARKSPSettings", file))
        Return ds.Tables(table)
    End Function

    ' The filter builder: Web Title = 'Projects'.
    Private Shared Function FilterOnTitle(f As Form) As Boolean
        Dim c As CriteriaForm2 = CType(f, CriteriaForm2)
        ' The field is chosen by its exact displayed text, "Web Title", so the filter does not
        ' depend on the combo's item order.
        c.FieldCombo.SelectedIndex = c.FieldCombo.FindStringExact("Web Title")
        c.OperatorCombo.SelectedIndex = 0
        c.FilterValueTextBox.Text = "Projects"
        ' AND adds the condition to the filter before OK is pressed.
        c.AndButton.PerformClick()
        c.OkButton.PerformClick()
        Return True
    End Function

    ' The reports wizard adds a site report on two URLs with a filter, export, publish, e-mail
    ' and a file-name mask; the task editor then saves the task.
    Private Function AddReportTask(task As String) As DataGridView
        Dim grid As DataGridView = TaskGrid()
        ' The shared grid is set before the wizard opens, since the wizard and the later save both
        ' work with the task grid.
        ReportManager.ReportGrid = grid
        handlers(GetType(CriteriaForm2)) = AddressOf FilterOnTitle
        handlers(GetType(TargetSelectionForm)) = Browse("SharePoint - 80", "Portal", "Shared Documents")
        handlers(GetType(EmailSettingsDialog)) = Function(f As Form)
                                                     Dim m As EmailSettingsDialog = CType(f, EmailSettingsDialog)
                                                     m.SubjectTextBox.Text = "Weekly sites"
                                                     m.BodyTextBox.Text = "See the attachment."
                                                     ' A checked Zip box is stored as "1" in the export
                                                     ' settings.
                                                     m.ZipCheckBox.Checked = True
                                                     m.OkButton.PerformClick()
                                                     Return True
                                                 End Function
        Using wizard As New NewReportForm(grid, False, False)
            wizard.Show()
            Pump()
            ' The wizard's page container is the first control of its main panel; CurrentPage
            ' follows each Next.
            Dim pages As PageContainer2 = CType(wizard.MainPanel.Controls(0), PageContainer2)
            Dim selection As ReportSelectionPage2 = CType(pages.CurrentPage, ReportSelectionPage2)
            selection.ReportTree.SelectedNode = FindNode(selection.ReportTree.Nodes, "Site Summary")
            wizard.NextButton.PerformClick()

            Dim scope As ScopeAndUrlPage = CType(pages.CurrentPage, ScopeAndUrlPage)
            ' Both URLs are added with the connected-site scope, in this order, which is the row
            ' order the settings file keeps.
            scope.ConnectedSiteOnlyOption.Checked = True
            For Each url As String In {"http://localhost", "http://localhost/sites/projects"}
                scope.SiteUrlComboBox.Text = url
                scope.AddButton.PerformClick()
            Next
            wizard.NextButton.PerformClick()

            Dim criteria As CriteriaPage = CType(pages.CurrentPage, CriteriaPage)
            criteria.CriteriaGrid.CurrentCell = criteria.CriteriaGrid(1, 1)
            criteria.EditButton.PerformClick()
            wizard.NextButton.PerformClick()

            Dim delivery As DeliveryOptionsPage = CType(pages.CurrentPage, DeliveryOptionsPage)
            delivery.ExportCheckBox.Checked = True
            ' Exports go straight to root, which the saved Export Path must equal.
            delivery.ExportPathTextBox.Text = root
            delivery.ExportFileTypeComboBox.SelectedIndex = 1
            delivery.PublishCheckBox.Checked = True
            ' Browse opens the target form, answered by the Browse handler registered above.
            delivery.UrlBrowseButton.PerformClick()
            delivery.EmailCheckBox.Checked = True
            delivery.ToAddressTextBox.Text = "jane@contoso.test"
            ' Customize opens the e-mail dialog, whose handler fills in subject, body and zip.
            delivery.CustomizeButton.PerformClick()
            delivery.EmailFormatComboBox.SelectedIndex = 0
            wizard.NextButton.PerformClick()

            Dim files As FileSettingsPage = CType(pages.CurrentPage, FileSettingsPage)
            files.FileNameMaskTextBox.Text = "<SiteName> <DateandTimeStamp>"
            wizard.NextButton.PerformClick()
            ' After the file-settings page, Next must reach the summary page, the last before
            ' Finish.
            Assert.IsType(Of PRReportSummaryPage)(pages.CurrentPage)
            wizard.FinishButton.PerformClick()
            Assert.Equal(DialogResult.OK, wizard.DialogResult)
        End Using
        ' The finished report is copied from CurrentReport into the grid, then the whole grid is
        ' saved as the task under the given title.
        ReportManager.LoadReportDetailsIntoTaskGrid2(ReportManager.CurrentReport, grid)
        ReportManager.ReportTitle = task
        Assert.True(ReportManager.WriteTaskDetailsToDatabase(1))
        Return grid
    End Function

    Private Shared Function QuickPages(wizard As WizardForm) As QuickReportsWizardContainer
        ' The quick wizard's page container is the first control in its container panel.
        Return CType(wizard.WizardContainerPanel.Controls(0), QuickReportsWizardContainer)
    End Function

    <Fact>
    Public Sub EveryDialogOpensWithItsResources()
        Dim state As New RecordState()
        ' Each dialog is built with constructor arguments just good enough to open; a form whose
        ' resources fail to load would throw here or on Show.
        Dim forms As Form() = {New WizardForm(), New ConnectForm(state), New TargetSelectionForm(5), New ApplyToForm("Site", "Criteria"),
            New ListTemplatesForm(), New EmailSettingsDialog(), New MonthSelectionForm(False, ""), New SetPasswordForm(New ScheduleSettings()),
            New CriteriaForm("Site Summary", "Site Summary"), New CriteriaForm2("Site", "Site Summary", "http://localhost", New DataGridView(), ""),
            New EditScopeForm("Connected site only", "http://localhost", "Site", 2), New ApplyToUrlsDialog("Criteria", "http://localhost"),
            New FileOptionForm("FileNameMask"), New AdvancedScheduleForm(New ScheduleSettings()), New NewReportForm(New DataGridView(), False, False)}
        For Each f As Form In forms
            f.Show()
            Pump(5)
            ' The type name is the failure message, so a failing form can be told apart from the
            ' others.
            Assert.True(f.Visible, f.GetType().Name)
            f.Close()
        Next
        Dim pages As Control() = {New ReportSelectionPage3(state), New SiteScopePage(state), New ReportSelectionPage(), New FieldSelectionPage(False),
            New CriteriaPage2(False), New ReportSummaryPage(False), New PRReportSummaryPage(False), New FileSettingsPage()}
        Assert.All(pages, Sub(p) Assert.NotNull(p.Controls))
        ' The custom-report wizard's pages start at the report tree.
        Using host As New Form()
            Dim custom As New PageContainer()
            ' The container gets a parent that is shown before Initialize, and Initialize then has
            ' to land on the report tree page.
            custom.Parent = host
            host.Show()
            custom.Initialize()
            Assert.IsType(Of ReportSelectionPage)(custom.CurrentPage)
        End Using
    End Sub

    <Fact>
    Public Sub QuickWizardReturnsReportScopeAndBrowsedUrl()
        handlers(GetType(ConnectForm)) = Browse("SharePoint - 80", "Projects")
        Using wizard As New WizardForm()
            wizard.Show()
            Pump()
            Dim selection As ReportSelectionPage3 = CType(QuickPages(wizard).CurrentPage, ReportSelectionPage3)
            selection.ReportsTree.SelectedNode = FindNode(selection.ReportsTree.Nodes, "Site Summary")
            wizard.NextButton.PerformClick()
            Dim scope As SiteScopePage = CType(QuickPages(wizard).CurrentPage, SiteScopePage)
            scope.ConnectedSiteOnlyOption.Checked = True
            scope.BrowseSiteButton.PerformClick()
            Assert.Equal("http://localhost/sites/projects", scope.SiteUrlBox.Text)
            ' After the scope page there is no further page, so Next is off and Finish ends the
            ' wizard.
            Assert.False(wizard.NextButton.Enabled)
            wizard.FinishButton.PerformClick()
            Assert.Equal(DialogResult.OK, wizard.DialogResult)
            ' The wizard's Context carries the result: label, tooltip, order and the browsed URL
            ' in Format.
            Assert.Equal("Site Summary", wizard.Context.Label)
            Assert.Equal("SITE", wizard.Context.Tooltip)
            Assert.Equal(3, wizard.Context.Order)
            Assert.Equal("http://localhost/sites/projects", wizard.Context.Format)
            Assert.Equal("Site", AppCore.AppEnvironment.CurrentQuickReportsWizardId)
        End Using
    End Sub

    <Fact>
    Public Sub ReportsWizardSavesReportUrlsCriteriaAndDeliveryInTheTaskFiles()
        AddReportTask("Weekly")
        ' An exact match on 'Weekly' selects this task's rows only; one row per URL, in the order
        ' they were added.
        Dim reports As DataRow() = Settings("ReportSettings.xml", "ReportSettings").Select("[Task Name] = 'Weekly'")
        Assert.Equal({"http://localhost", "http://localhost/sites/projects"}, reports.Select(Function(r) CStr(r("URL"))).ToArray())
        Assert.All(reports, Sub(r) Assert.Equal("Site Summary", r("Report Name")))
        ' Only the second URL carries the Web Title filter; the first has none.
        Assert.DoesNotContain("Projects", CStr(reports(0)("Criteria")))
        Assert.Contains("[Web Title]", CStr(reports(1)("Criteria")))
        Assert.Contains("Projects", CStr(reports(1)("Criteria")))
        Dim export As DataRow = Settings("ReportExportSettings.xml", "ReportExportSettings").Select("[Task Name] = 'Weekly'")(0)
        Assert.Equal(root, export("Export Path"))
        Assert.Equal("http://localhost/Shared Documents", export("Publish Path"))
        Assert.Equal("jane@contoso.test", export("Email Outbound Address"))
        Assert.Equal("Weekly sites", export("Email Subject"))
        Assert.Equal("See the attachment.", export("Email Body Text"))
        Assert.Equal("1", export("Zip Status"))
        Assert.Equal("<SiteName> <DateandTimeStamp>", export("File Name Mask"))
        ' One task gets exactly one row in TaskProperties.
        Assert.Single(Settings("TaskProperties.xml", "TaskProperties").Select("[Task Name] = 'Weekly'"))
    End Sub

    <Fact>
    Public Sub EditingCopyingAndDeletingTheTaskChangeItsFilesAndJob()
        AddReportTask("Weekly")
        ' Tag 15 and Owner 60 come back as the job's repeat interval 15 and duration 60 in the
        ' copy checks below, for both the task and its copy.
        Dim schedule As New ScheduleSettings() With {.StartTicks = 0, .Action = 1, .Arguments = "12/20/2026", .Domain = "09:30", .IsHidden = True, .Tag = 15, .Owner = 60, .RetryCount = 1}
        DatabaseManager.SetTaskScheduleDetails2("", "Weekly", schedule)

        ' Edit: the task is loaded into the editor's grid, the wizard drops one URL, the task is saved again.
        Dim grid As DataGridView = TaskGrid()
        DatabaseManager.CurrentTaskName = "Weekly"
        ' Loading the saved task fills the editor grid with its two URL rows.
        Assert.True(DatabaseManager.GetTaskDetailsFromDB2(grid))
        Assert.Equal(2, grid.RowCount)
        ' Row 0 becomes the report being edited; the wizard opened with True starts on the scope
        ' page.
        ReportManager.CurrentReport = ReportManager.ReadReportSettingsFromGrid(grid, 0, True)
        Using wizard As New NewReportForm(grid, True, False)
            wizard.Show()
            Pump()
            Dim pages As PageContainer2 = CType(wizard.MainPanel.Controls(0), PageContainer2)
            Dim scope As ScopeAndUrlPage = CType(pages.CurrentPage, ScopeAndUrlPage)
            scope.ScopeAndUrlGrid.ClearSelection()
            scope.ScopeAndUrlGrid.Rows(1).Selected = True
            scope.RemoveButton.PerformClick()
            ' Four Nexts go criteria, delivery, file settings, summary.
            For i As Integer = 1 To 4
                wizard.NextButton.PerformClick()
            Next
            Assert.IsType(Of PRReportSummaryPage)(pages.CurrentPage)
            wizard.FinishButton.PerformClick()
            Assert.Equal(DialogResult.OK, wizard.DialogResult)
        End Using
        ' The grid is emptied and rebuilt from the edited report, so the save holds one URL and
        ' not the two it loaded.
        grid.Rows.Clear()
        ReportManager.LoadReportDetailsIntoTaskGrid2(ReportManager.CurrentReport, grid)
        ' TaskDetailsWritten is set before this save of an existing task, so the write replaces
        ' the task's rows rather than adding to them.
        ReportManager.TaskDetailsWritten = True
        Assert.True(ReportManager.WriteTaskDetailsToDatabase(1))
        Assert.Equal({"http://localhost"}, Settings("ReportSettings.xml", "ReportSettings").Select("[Task Name] = 'Weekly'").Select(Function(r) CStr(r("URL"))).ToArray())
        Assert.Single(Settings("ReportExportSettings.xml", "ReportExportSettings").Select("[Task Name] = 'Weekly'"))

        ' Copy: settings rows and the scheduled job, with its repeat interval and duration.
        DatabaseManager.CopyTaskSettings("Weekly", "Weekly copy", New ScheduleSettings())
        Assert.Single(Settings("TaskProperties.xml", "TaskProperties").Select("[Task Name] = 'Weekly copy'"))
        Assert.Equal("http://localhost", Settings("ReportSettings.xml", "ReportSettings").Select("[Task Name] = 'Weekly copy'")(0)("URL"))
        Assert.Equal("jane@contoso.test", Settings("ReportExportSettings.xml", "ReportExportSettings").Select("[Task Name] = 'Weekly copy'")(0)("Email Outbound Address"))
        Dim scheduler As Object = CreateObject("VSSSCHEDULEMGR.JobScheduler")
        For Each job As String In {"Weekly", "Weekly copy"}
            Dim interval As Object = Nothing, duration As Object = Nothing, mode As Object = Nothing
            scheduler.Job(job).Schedule(1).GetRepeatTask(interval, duration, mode)
            Assert.Equal({15, 60}, {CInt(interval), CInt(duration)})
        Next
        ' The copy's job parameters name the copy in quotes, so running it runs the copy and not
        ' the original.
        Assert.Contains("""Weekly copy""", CStr(scheduler.Job("Weekly copy").Parameters))

        ' Delete: the task's rows go, the copy's stay.
        Assert.True(DatabaseManager.DeleteTaskSettings("Weekly"))
        For Each file As String In {"TaskProperties", "ReportSettings", "ReportExportSettings"}
            ' An exact-name filter on 'Weekly' does not match 'Weekly copy', so each side is
            ' checked on its own.
            Assert.Empty(Settings(file & ".xml", file).Select("[Task Name] = 'Weekly'"))
            Assert.NotEmpty(Settings(file & ".xml", file).Select("[Task Name] = 'Weekly copy'"))
        Next
    End Sub

    <Fact>
    Public Sub ATaskNamedWithAnApostropheLoadsSavesAndDeletesOnlyItsOwnSettings()
        AddReportTask("Jane's weekly")
        Dim file As String = Path.Combine(root, "ARKSPSettings", "ReportSettings.xml")
        Dim reports As DataSet = New DataSet()
        reports.ReadXml(file)
        ' This root holds a single task, so row 1 is its second URL; its criteria become a
        ' database null in the file.
        reports.Tables("ReportSettings").Rows(1)("Criteria") = DBNull.Value
        reports.WriteXml(file)

        ' Load: the second URL has no filter of its own and takes none from the first.
        Dim grid As DataGridView = TaskGrid()
        DatabaseManager.CurrentTaskName = "Jane's weekly"
        Assert.True(DatabaseManager.GetTaskDetailsFromDB2(grid))
        Assert.Equal(2, grid.RowCount)
        ' The null criteria load as an empty string and do not take the first URL's filter.
        Assert.Equal("", grid.Rows(1).Cells("Criteria").Value)
        ' Save, with a cell that holds a database null.
        grid.Rows(1).Cells("GroupBy").Value = DBNull.Value
        ReportManager.ReportTitle = "Jane's weekly"
        ReportManager.TaskDetailsWritten = True
        Assert.True(ReportManager.WriteTaskDetailsToDatabase(1))
        ' In a DataTable filter a doubled apostrophe stands for one, so 'Jane''s weekly' matches
        ' the task's name.
        Assert.Equal(2, Settings("ReportSettings.xml", "ReportSettings").Select("[Task Name] = 'Jane''s weekly'").Length)

        ' Delete: an empty name leaves every task's history, the task's own name removes its own.
        Dim history As String = Path.Combine(root, "ARKSPSettings", "TaskHistory")
        Directory.CreateDirectory(Path.Combine(history, "Jane's weekly"))
        Directory.CreateDirectory(Path.Combine(history, "Daily"))
        ' An empty name must remove no history folder at all; after the named delete only the
        ' other task's folder is left.
        DatabaseManager.DeleteTaskSettings("")
        Assert.True(Directory.Exists(Path.Combine(history, "Jane's weekly")))
        Assert.True(DatabaseManager.DeleteTaskSettings("Jane's weekly"))
        Assert.Equal({Path.Combine(history, "Daily")}, Directory.GetDirectories(history))
    End Sub

    <Fact>
    Public Sub EmptyUrlAndMissingDeliveryOptionAreRefused()
        ReportManager.ReportGrid = TaskGrid()
        Using wizard As New NewReportForm(ReportManager.ReportGrid, False, False)
            wizard.Show()
            Pump()
            Dim pages As PageContainer2 = CType(wizard.MainPanel.Controls(0), PageContainer2)
            Dim selection As ReportSelectionPage2 = CType(pages.CurrentPage, ReportSelectionPage2)
            selection.ReportTree.SelectedNode = FindNode(selection.ReportTree.Nodes, "List Summary")
            wizard.NextButton.PerformClick()
            Dim scope As ScopeAndUrlPage = CType(pages.CurrentPage, ScopeAndUrlPage)
            ' Adding an empty URL adds no row, and Next then stays on the scope page with both
            ' messages, in this order.
            scope.SiteUrlComboBox.Text = ""
            scope.AddButton.PerformClick()
            Assert.Equal(0, scope.ScopeAndUrlGrid.RowCount)
            wizard.NextButton.PerformClick()
            Assert.Same(scope, pages.CurrentPage)
            Assert.Equal({"Please select or enter a valid URL.", "Please specify the scope and URL."}, messages)

            For i As Integer = 1 To 2
                ' The same URL is added twice; Next then reports the duplicate.
                scope.SiteUrlComboBox.Text = "http://localhost/Shared Documents"
                scope.AddButton.PerformClick()
            Next
            ' The pending count is read before that Next; one report is pending when the duplicate
            ' is refused.
            Dim pending As Integer = ReportManager.PendingReportCount
            wizard.NextButton.PerformClick()
            Assert.Equal("Specified URL already exists.", messages.Last())
            Assert.Equal(1, pending)
            wizard.NextButton.PerformClick()
            Dim delivery As DeliveryOptionsPage = CType(pages.CurrentPage, DeliveryOptionsPage)
            delivery.ExportCheckBox.Checked = False
            ' With Export unticked and nothing else chosen, Next stays on the delivery page.
            wizard.NextButton.PerformClick()
            Assert.Same(delivery, pages.CurrentPage)
            Assert.Equal("Select at least one delivery option.", messages.Last())

            ' Ticking Publish again keeps the checked overwrite choice; an address after "; " is valid.
            delivery.PublishCheckBox.Checked = True
            delivery.PublishUrlTextBox.Text = "http://localhost/Shared Documents"
            delivery.OverwriteRadioButton.Checked = True
            ' Publish is unticked and ticked again after choosing Overwrite; the saved choice must
            ' still be Overwrite.
            delivery.PublishCheckBox.Checked = False
            delivery.PublishCheckBox.Checked = True
            delivery.EmailCheckBox.Checked = True
            delivery.ToAddressTextBox.Text = "jane@contoso.test; joe@example.org"
            wizard.NextButton.PerformClick()
            Assert.NotSame(delivery, pages.CurrentPage)
            Assert.Equal("Overwrite", ReportManager.CurrentReport.PublishFormat)
            ' The two addresses are stored joined by ";" with the space dropped.
            Assert.Equal("jane@contoso.test;joe@example.org", ReportManager.CurrentReport.EmailReportTo)
        End Using
    End Sub

    <Fact>
    Public Sub QuickWizardRefusesASiteOutsideTheFarm()
        Using wizard As New WizardForm()
            wizard.Show()
            Pump()
            Dim selection As ReportSelectionPage3 = CType(QuickPages(wizard).CurrentPage, ReportSelectionPage3)
            selection.ReportsTree.SelectedNode = FindNode(selection.ReportsTree.Nodes, "Site Summary")
            wizard.NextButton.PerformClick()
            Dim scope As SiteScopePage = CType(QuickPages(wizard).CurrentPage, SiteScopePage)
            scope.ConnectedSiteOnlyOption.Checked = True
            ' The URL is not in the sample farm, so Finish is refused with a single message and
            ' the wizard does not return OK.
            scope.SiteUrlBox.Text = "http://elsewhere.test/sites/team"
            wizard.FinishButton.PerformClick()
            Assert.NotEqual(DialogResult.OK, wizard.DialogResult)
            Assert.Equal("Please select or enter a valid URL.", Assert.Single(messages))
        End Using
    End Sub

    <Fact>
    Public Sub QuickWizardFinishesAtOnceForAWebApplicationReport()
        Using wizard As New WizardForm()
            wizard.Show()
            Pump()
            Dim selection As ReportSelectionPage3 = CType(QuickPages(wizard).CurrentPage, ReportSelectionPage3)
            selection.ReportsTree.SelectedNode = FindNode(selection.ReportsTree.Nodes, "Web Application Summary")
            ' A web application report needs no further pages, so Finish is on straight from the
            ' report tree.
            Assert.False(wizard.NextButton.Enabled)
            Assert.True(wizard.FinishButton.Enabled)
            wizard.FinishButton.PerformClick()
            Assert.Equal(DialogResult.OK, wizard.DialogResult)
            Assert.Equal("WEBAPPLICATION", wizard.Context.Caption)
            Assert.Equal(1, wizard.Context.Order)
        End Using
    End Sub

    <Fact>
    Public Sub CriteriaApplyToCopiesTheFilterToAnotherReportOfTheTask()
        Dim grid As DataGridView = TaskGrid()
        ReportManager.ReportGrid = grid
        ' LoadReportDetailsIntoTaskGrid2 appends to SiteNames, so it is cleared first.
        ReportManager.SiteNames = ""
        Dim other As New ReportSettings With {.ReportPath = "Site Settings"}
        ReportManager.SetReportTableProperties2(other.ReportData)
        ' Site Settings is loaded into the grid first, as the other report of the task that Apply
        ' To can reach.
        other.ReportData.Rows.Add("Connected site only", "http://localhost", "", "", "0", " ")
        ReportManager.LoadReportDetailsIntoTaskGrid2(other, grid)
        handlers(GetType(CriteriaForm2)) = AddressOf FilterOnTitle
        handlers(GetType(ApplyToForm)) = Function(f As Form)
                                             Dim a As ApplyToForm = CType(f, ApplyToForm)
                                             FindNode(a.ReportTree.Nodes, "Site Settings").Checked = True
                                             a.OkButton.PerformClick()
                                             Return True
                                         End Function
        Using wizard As New NewReportForm(grid, False, False)
            wizard.Show()
            Pump()
            Dim pages As PageContainer2 = CType(wizard.MainPanel.Controls(0), PageContainer2)
            Dim selection As ReportSelectionPage2 = CType(pages.CurrentPage, ReportSelectionPage2)
            selection.ReportTree.SelectedNode = FindNode(selection.ReportTree.Nodes, "Site Summary")
            wizard.NextButton.PerformClick()
            Dim scope As ScopeAndUrlPage = CType(pages.CurrentPage, ScopeAndUrlPage)
            scope.ConnectedSiteOnlyOption.Checked = True
            scope.SiteUrlComboBox.Text = "http://localhost"
            scope.AddButton.PerformClick()
            wizard.NextButton.PerformClick()
            Dim criteria As CriteriaPage = CType(pages.CurrentPage, CriteriaPage)
            criteria.EditButton.PerformClick()
            ' Editing the Site Summary filter leaves Site Settings' criteria at " "; only Apply To
            ' copies the filter across.
            Assert.Equal(" ", grid.Rows(0).Cells("Criteria").Value)
            criteria.ApplyToButton.PerformClick()
        End Using
        Assert.Contains("Projects", CStr(grid.Rows(0).Cells("Criteria").Value))
    End Sub

    <Fact>
    Public Sub TheTaskRunnerGetsTheCollectorOfTheReportsScope()
        ' Each scope text gives its own collector type, from web application down to list.
        Assert.IsType(Of ListReports.WebApplicationReport)(ReportManager.GetReportCategoryInstance("ARKSPData", "WEBAPPLICATION", 1, "http://localhost/", "", 7, True, False, "Weekly"))
        Assert.IsType(Of ListReports.SiteReport)(ReportManager.GetReportCategoryInstance("ARKSPData", "SITE", 3, "http://localhost", "", 7, True, False, "Weekly"))
        Assert.IsType(Of ListReports.ListReport)(ReportManager.GetReportCategoryInstance("ARKSPData", "LIST", 1, "http://localhost", "All", 7, True, False, "Weekly"))
    End Sub

    <Fact>
    Public Sub QuickWizardReturnsAListBrowsedInTheFarm()
        handlers(GetType(ConnectForm)) = Browse("SharePoint - 80", "Portal", "Announcements")
        Using wizard As New WizardForm()
            wizard.Show()
            Pump()
            Dim selection As ReportSelectionPage3 = CType(QuickPages(wizard).CurrentPage, ReportSelectionPage3)
            selection.ReportsTree.SelectedNode = FindNode(selection.ReportsTree.Nodes, "List Summary")
            wizard.NextButton.PerformClick()
            Dim scope As ListScopeUrlPage = CType(QuickPages(wizard).CurrentPage, ListScopeUrlPage)
            ' A list report opens with the connected-list option already chosen.
            Assert.True(scope.ConnectedListOnlyOption.Checked)
            scope.BrowseListButton.PerformClick()
            wizard.FinishButton.PerformClick()
            Assert.Empty(messages)
            Assert.Equal(DialogResult.OK, wizard.DialogResult)
            Assert.Equal({"List Summary", "LIST", "3", "http://localhost/Lists/Announcements"}, {wizard.Context.Label, wizard.Context.Caption, CStr(wizard.Context.Order), wizard.Context.Format})
        End Using
    End Sub

    <Fact>
    Public Sub QuickWizardChecksAWebApplicationUrlTypedAfterACancelledBrowse()
        ' The first browse stops at the web application node itself.
        handlers(GetType(ConnectForm)) = Browse("SharePoint - 80")
        Using wizard As New WizardForm()
            wizard.Show()
            Pump()
            Dim selection As ReportSelectionPage3 = CType(QuickPages(wizard).CurrentPage, ReportSelectionPage3)
            selection.ReportsTree.SelectedNode = FindNode(selection.ReportsTree.Nodes, "Site Collection Summary")
            wizard.NextButton.PerformClick()
            Dim scope As VirtualServerScopePage = CType(QuickPages(wizard).CurrentPage, VirtualServerScopePage)
            scope.ConnectedWebApplicationOption.Checked = True
            scope.BrowseButton.PerformClick()
            ' The handler is swapped so the second browse is cancelled and the typed URL stays in
            ' the box.
            handlers(GetType(ConnectForm)) = Function(f As Form)
                                                 f.DialogResult = DialogResult.Cancel
                                                 Return True
                                             End Function
            scope.VirtualServerComboBox.Text = "http://elsewhere.test/"
            scope.BrowseButton.PerformClick()
            wizard.FinishButton.PerformClick()
            ' The URL typed outside the farm is still checked, so Finish does not return OK.
            Assert.NotEqual(DialogResult.OK, wizard.DialogResult)
        End Using
    End Sub

    <Fact>
    Public Sub ReportsWizardKeepsTheChosenSiteScopeOnReturn()
        ReportManager.ReportGrid = TaskGrid()
        Using wizard As New NewReportForm(ReportManager.ReportGrid, False, False)
            wizard.Show()
            Pump()
            Dim pages As PageContainer2 = CType(wizard.MainPanel.Controls(0), PageContainer2)
            Dim selection As ReportSelectionPage2 = CType(pages.CurrentPage, ReportSelectionPage2)
            selection.ReportTree.SelectedNode = FindNode(selection.ReportTree.Nodes, "Site Summary")
            wizard.NextButton.PerformClick()
            Dim scope As ScopeAndUrlPage = CType(pages.CurrentPage, ScopeAndUrlPage)
            ' All sites is chosen before the first URL is added.
            scope.AllSitesOption.PerformClick()
            scope.SiteUrlComboBox.Text = "http://localhost"
            scope.AddButton.PerformClick()
            wizard.NextButton.PerformClick()
            ' Back returns to the same scope page object, whose scope option must still be All
            ' sites.
            wizard.BackButton.PerformClick()
            Dim kept As Boolean = scope.AllSitesOption.Checked
            scope.SiteUrlComboBox.Text = "http://localhost/sites/projects"
            scope.AddButton.PerformClick()
            ' Column 0 of row 1 is the scope of the second URL, added after returning; it must
            ' also read All sites.
            Dim added As Object = scope.ScopeAndUrlGrid.Item(0, 1).Value
            ' Leaves the scope page first: under Mono, disposing its grid runs RowsRemoved with no
            ' columns.
            wizard.NextButton.PerformClick()
            Assert.True(kept)
            Assert.Equal("All sites in web application", added)
        End Using
    End Sub

    <Fact>
    Public Sub TheTaskGridListsAReportWhoseNameIsPartOfAnother()
        ReportManager.SiteNames = ""
        ' SiteNames starts empty and gains "|" plus each name: first "|Web Parts Utilization",
        ' then "|Web Parts Utilization|Web Parts".
        For Each name As String In {"Web Parts Utilization", "Web Parts"}
            Dim report As New ReportSettings With {.ReportPath = name}
            ReportManager.SetReportTableProperties2(report.ReportData)
            report.ReportData.Rows.Add("Connected site only", "http://localhost", "", "", "0", " ")
            ReportManager.LoadReportDetailsIntoTaskGrid2(report, TaskGrid())
        Next
        ' The second name is kept even though it is part of the first, so the list is not built by
        ' a plain substring check.
        Assert.Equal("|Web Parts Utilization|Web Parts", ReportManager.SiteNames)
    End Sub
End Class
