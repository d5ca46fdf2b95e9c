Imports System.Data
Imports System.Reflection
Imports AdminReport
Imports ReportDialogs

' Part 001: the Custom Reports manager and its wizard over 009's custom-report pages, copy,
' delete and apply-to-tasks; the database clean-up dialog; the screens nothing else opens.
Public Class CustomReportsTests
    Inherits FormTests

    Public Sub New()
        MyBase.New("CustomReports", True)
    End Sub

    ' A step may open a further dialog, which the ticks drive while it is up.
    Protected Overrides ReadOnly Property StepsFromTheMessageLoop() As Boolean
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Looks up a non-public instance method by name on the owner's runtime type and invokes it
    ''' with the given arguments, so that a form's private event handler can run without a click. If
    ''' the name is misspelt, GetMethod returns Nothing and the call fails with a
    ''' NullReferenceException. An exception thrown inside the handler reaches the caller wrapped in
    ''' a TargetInvocationException.
    ''' </summary>
    Private Shared Sub Run(owner As Object, handler As String, ParamArray args As Object())
        owner.GetType().GetMethod(handler, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(owner, args)
    End Sub

    ''' <summary>
    ''' Reads one settings XML file under root\ARKSPSettings into a fresh DataSet and returns the
    ''' rows of the named table in file order. If the file has no such table, Tables returns Nothing
    ''' and the call throws. That is how a test can see that a save never happened.
    ''' </summary>
    Private Function Rows(file As String, table As String) As DataRow()
        Dim ds As New DataSet()
        ds.ReadXml(Path.Combine(root, "ARKSPSettings", file))
        Return ds.Tables(table).Rows.Cast(Of DataRow).ToArray()
    End Function

    ''' <summary>
    ''' Appends one custom report to CustomReportSettings.xml. The table is given its schema first
    ''' so the positional Rows.Add matches its columns. Any existing file is loaded before the add,
    ''' so repeated calls add rows rather than replace the file. Each row gets the description
    ''' "About " plus the name and the base report "Site Summary". Several fields are passed joined
    ''' by vbCrLf, as the wizard saves them.
    ''' </summary>
    Private Sub WriteReport(name As String, fields As String, criteria As String)
        Dim ds As New DataSet()
        Dim table As New DataTable("CustomReportSettings")
        ds.Tables.Add(table)
        AppPaths.DataTableSchemas.InitializeCustomReportTable(table)
        Dim file As String = Path.Combine(root, "ARKSPSettings", "CustomReportSettings.xml")
        If IO.File.Exists(file) Then ds.ReadXml(file)
        ' Values go in schema column order: name, description, base report, selected fields,
        ' criteria. The copy test reads these five back through ItemArray.
        table.Rows.Add(name, "About " & name, "Site Summary", fields, criteria)
        ds.WriteXml(file)
    End Sub

    ''' <summary>
    ''' Appends one scheduled task to ReportSettings.xml in the same way as WriteReport. Only the
    ''' task name, the report it runs and its criteria vary. The site URL, the "Site" scope and the
    ''' empty columns are fixed filler.
    ''' </summary>
    Private Sub WriteTask(task As String, report As String, criteria As String)
        Dim ds As New DataSet()
        Dim table As New DataTable("ReportSettings")
        ds.Tables.Add(table)
        AppPaths.DataTableSchemas.InitializeTable(table)
        Dim file As String = Path.Combine(root, "ARKSPSettings", "ReportSettings.xml")
        If IO.File.Exists(file) Then ds.ReadXml(file)
        ' Eight positional values in the order of InitializeTable's schema. The criteria sit in
        ' the sixth column, which the apply-to-tasks test reads back by name.
        table.Rows.Add(task, report, "http://localhost/sites/a", "Site", "", criteria, "", "")
        ds.WriteXml(file)
    End Sub

    ''' <summary>
    ''' Returns the first top-level node with exactly this text; child nodes are not searched. First
    ''' throws InvalidOperationException when nothing matches, so a missing entry fails the test at
    ''' once.
    ''' </summary>
    Private Shared Function Node(tree As TreeView, text As String) As TreeNode
        Return tree.Nodes.Cast(Of TreeNode).First(Function(n) n.Text = text)
    End Function

    ' The manager opened as the program opens it, with one step to run in it before it closes.
    Private Function ShowManager(steps As Action(Of Form)) As List(Of String)
        ' Filled by the handler after the steps have run, so it holds the manager's tree as it
        ' stands just before closing, not as it opened.
        Dim listed As New List(Of String)
        ' The handler runs the test's steps, records the top-level names of CustomReportsTree,
        ' closes the manager and returns True. Closing it lets the modal show started from
        ' MainForm2 return.
        handlers(GetType(ReportsManagerForm)) = Function(f As Form)
                                                    steps(f)
                                                    listed.AddRange(Find(Of TreeView)(f, "CustomReportsTree").Nodes.Cast(Of TreeNode).Select(Function(n) n.Text))
                                                    f.Close()
                                                    Return True
                                                End Function
        Using main As New MainForm2()
            ' Calls the main form's private click handler directly, with a Nothing sender and
            ' empty event args. The manager therefore opens through the same code path as the
            ' toolbar button.
            Run(main, "CustomReportsButton_Click", Nothing, EventArgs.Empty)
        End Using
        ' Cleared after every opening, so a later ShowManager call in the same test can drive a
        ' fresh manager.
        handled.Clear()
        ' Any recorded failure is raised here, with the first one as the inner exception. Without
        ' this, a failed assertion inside a dialog step would go unnoticed once the dialog had
        ' closed.
        If failures.Count > 0 Then Throw New InvalidOperationException("A dialog step failed.", failures(0))
        Return listed
    End Function

    <Fact>
    Public Sub WizardMakesACustomReportThatIsSavedListedAndEdited()
        Dim fields As New List(Of String)
        ' Criteria step: takes the first field and first operator, types "Projects", adds the
        ' clause with AND and confirms. The saved criteria are later checked only for the quoted
        ' value, since which field comes first depends on the report picked.
        handlers(GetType(ReportWizard.CriteriaForm)) = Function(f As Form)
                                                           Dim c As ReportWizard.CriteriaForm = CType(f, ReportWizard.CriteriaForm)
                                                           c.FieldCombo.SelectedIndex = 0
                                                           c.OperatorCombo.SelectedIndex = 0
                                                           c.FilterValueTextBox.Text = "Projects"
                                                           c.AndButton.PerformClick()
                                                           c.OkButton.PerformClick()
                                                           Return True
                                                       End Function
        handlers(GetType(CustomReportWizard)) = Function(f As Form)
                                                    Dim host As AppGlobals.WizardPageHost = Find(Of AppGlobals.WizardPageHost)(f, "currentPage")
                                                    Dim tree As TreeView = Find(Of TreeView)(host.CurrentPage, "ReportTree")
                                                    ' Returns False, with no further steps, while the
                                                    ' report tree on the first page is still empty.
                                                    If tree.Nodes.Count = 0 Then Return False
                                                    Dim site As TreeNode = tree.Nodes(0).Nodes.Cast(Of TreeNode).First(Function(n) n.Text = "Site")
                                                    tree.SelectedNode = site.Nodes.Cast(Of TreeNode).First(Function(n) n.Text = "Site Summary")
                                                    Find(Of Button)(f, "NextButton").PerformClick()
                                                    Dim available As ListBox = Find(Of ListBox)(host.CurrentPage, "AvailableFieldsList")
                                                    ' Each pass selects the top available field and adds
                                                    ' it. The three picked names are recorded in pick
                                                    ' order, f0, f1 and f2, which is the order they
                                                    ' reach SelectedFieldsList.
                                                    For i As Integer = 1 To 3
                                                        available.SelectedIndex = 0
                                                        fields.Add(CStr(available.SelectedItem))
                                                        Find(Of Button)(host.CurrentPage, "AddFieldButton").PerformClick()
                                                    Next
                                                    ' Move First keeps the picked fields in their order: f0, f2, f1.
                                                    Dim chosen As ListBox = Find(Of ListBox)(host.CurrentPage, "SelectedFieldsList")
                                                    chosen.ClearSelected()
                                                    chosen.SetSelected(0, True)
                                                    chosen.SetSelected(2, True)
                                                    Find(Of Button)(host.CurrentPage, "MoveFirstButton").PerformClick()
                                                    ' Reversing the two items from index 1 turns [f0,
                                                    ' f1, f2] into [f0, f2, f1]. This mirrors Move First
                                                    ' lifting the selected items 0 and 2 to the top
                                                    ' together.
                                                    fields.Reverse(1, 2)
                                                    Assert.Equal(fields, chosen.Items.Cast(Of String)())
                                                    Find(Of Button)(f, "NextButton").PerformClick()
                                                    ' This is the page's EditButton, not the manager's.
                                                    ' It opens the CriteriaForm, which the handler
                                                    ' registered above drives.
                                                    Find(Of Button)(host.CurrentPage, "EditButton").PerformClick()
                                                    Find(Of Button)(f, "NextButton").PerformClick()
                                                    ' A name containing a slash is refused. Finish shows
                                                    ' "Enter a valid custom report name." and leaves the
                                                    ' wizard visible, which the next assertion and the
                                                    ' message check after ShowManager both rely on.
                                                    Find(Of TextBox)(host.CurrentPage, "TemplateNameTextBox").Text = "Sites/A"
                                                    Find(Of TextBox)(host.CurrentPage, "DescriptionTextBox").Text = "Three fields of the sites"
                                                    Find(Of Button)(f, "FinishButton").PerformClick()
                                                    Assert.True(f.Visible)
                                                    Find(Of TextBox)(host.CurrentPage, "TemplateNameTextBox").Text = "Sites A"
                                                    Find(Of Button)(f, "FinishButton").PerformClick()
                                                    Return True
                                                End Function
        ' Only one report is listed after creation, so the rejected "Sites/A" attempt saved
        ' nothing.
        Dim listed As List(Of String) = ShowManager(Sub(m) Find(Of ToolStripButton)(m, "CreateButton").PerformClick())

        Assert.Contains("Enter a valid custom report name.", messages)
        Assert.Equal({"Sites A"}, listed)
        Dim row As DataRow = Rows("CustomReportSettings.xml", "CustomReportSettings").Single()
        ' Selected fields are stored as one string joined by vbCrLf, in the reordered sequence f0,
        ' f2, f1.
        Assert.Equal({"Sites A", "Three fields of the sites", "Site Summary", String.Join(vbCrLf, fields)}, {row("Custom Report Name"), row("Description"), row("Report Name"), row("Selected Fields")})
        Assert.Contains("'Projects'", CStr(row("Criteria")))

        ' Edit opens on the saved fields; dropping the last one and finishing saves two.
        handlers(GetType(CustomReportWizard)) = Function(f As Form)
                                                    Dim host As AppGlobals.WizardPageHost = Find(Of AppGlobals.WizardPageHost)(f, "currentPage")
                                                    Dim selected As ListBox = Find(Of ListBox)(host.CurrentPage, "SelectedFieldsList")
                                                    Assert.Equal(fields, selected.Items.Cast(Of String)())
                                                    selected.ClearSelected()
                                                    ' Index 2 holds f1 after the reorder. Removing it
                                                    ' leaves f0 and f2, which is exactly fields.Take(2)
                                                    ' in the check below.
                                                    selected.SelectedIndex = 2
                                                    Find(Of Button)(host.CurrentPage, "RemoveFieldButton").PerformClick()
                                                    Find(Of Button)(f, "FinishButton").PerformClick()
                                                    Return True
                                                End Function
        ShowManager(Sub(m)
                        Dim tree As TreeView = Find(Of TreeView)(m, "CustomReportsTree")
                        tree.SelectedNode = Node(tree, "Sites A")
                        Find(Of ToolStripButton)(m, "EditButton").PerformClick()
                    End Sub)
        row = Rows("CustomReportSettings.xml", "CustomReportSettings").Single()
        Assert.Equal(String.Join(vbCrLf, fields.Take(2)), row("Selected Fields"))
        ' The description is unchanged, so editing rewrites the existing row instead of saving a
        ' new one with default text.
        Assert.Equal("Three fields of the sites", row("Description"))
    End Sub

    <Fact>
    Public Sub AMonthlyUsageReportOffersItsFieldsAndTheMonthsAndTakesANumericCriterion()
        ' Expected available fields for the monthly usage report: four named fields, then Month1
        ' (Current Month), then Month2 through Month31. That is 35 entries in this exact order.
        Dim fields As New List(Of String) From {"Web URL", "Web Title", "List Name", "Total Hits", "Month1 (Current Month)"}
        For i As Integer = 2 To 31
            fields.Add("Month" & i)
        Next
        handlers(GetType(ReportWizard.CriteriaForm)) = Function(f As Form)
                                                           Dim c As ReportWizard.CriteriaForm = CType(f, ReportWizard.CriteriaForm)
                                                           ' The numeric Total Hits field must offer ">" among
                                                           ' its operators. The criterion built here is a
                                                           ' number comparison rather than a text match.
                                                           c.FieldCombo.SelectedItem = "Total Hits"
                                                           Assert.Contains(">", c.OperatorCombo.Items.Cast(Of String)())
                                                           c.OperatorCombo.SelectedItem = ">"
                                                           c.FilterValueTextBox.Text = "5"
                                                           c.AndButton.PerformClick()
                                                           c.OkButton.PerformClick()
                                                           Return True
                                                       End Function
        handlers(GetType(CustomReportWizard)) = Function(f As Form)
                                                    Dim host As AppGlobals.WizardPageHost = Find(Of AppGlobals.WizardPageHost)(f, "currentPage")
                                                    Dim tree As TreeView = Find(Of TreeView)(host.CurrentPage, "ReportTree")
                                                    If tree.Nodes.Count = 0 Then Return False
                                                    Dim list As TreeNode = tree.Nodes(0).Nodes.Cast(Of TreeNode).First(Function(n) n.Text = "List")
                                                    tree.SelectedNode = list.Nodes.Cast(Of TreeNode).First(Function(n) n.Text = "List Hits - Monthly Usage")
                                                    Find(Of Button)(f, "NextButton").PerformClick()
                                                    Dim available As ListBox = Find(Of ListBox)(host.CurrentPage, "AvailableFieldsList")
                                                    ' Order matters as well as content, since Equal
                                                    ' compares the two sequences item by item.
                                                    Assert.Equal(fields, available.Items.Cast(Of String)())
                                                    available.SelectedItem = "Total Hits"
                                                    Find(Of Button)(host.CurrentPage, "AddFieldButton").PerformClick()
                                                    Find(Of Button)(f, "NextButton").PerformClick()
                                                    Find(Of Button)(host.CurrentPage, "EditButton").PerformClick()
                                                    Find(Of Button)(f, "NextButton").PerformClick()
                                                    Find(Of TextBox)(host.CurrentPage, "TemplateNameTextBox").Text = "Busy lists"
                                                    Find(Of TextBox)(host.CurrentPage, "DescriptionTextBox").Text = "Lists by hits"
                                                    Find(Of Button)(f, "FinishButton").PerformClick()
                                                    Return True
                                                End Function
        ShowManager(Sub(m) Find(Of ToolStripButton)(m, "CreateButton").PerformClick())

        Dim row As DataRow = Rows("CustomReportSettings.xml", "CustomReportSettings").Single()
        ' The saved criterion is exactly "[Total Hits] >5". The number is stored without quotes,
        ' unlike the quoted text value in the first test, and with no leading AND.
        Assert.Equal({"Busy lists", "List Hits - Monthly Usage", "Total Hits", "[Total Hits] >5"}, {row("Custom Report Name"), row("Report Name"), row("Selected Fields"), row("Criteria")})
    End Sub

    <Fact>
    Public Sub EditAppliesTheNewCriteriaToTheTickedTaskOnly()
        ' One custom report and three tasks are set up. Two tasks use the report with its old
        ' criteria, and a third runs a different report with empty criteria. This makes it
        ' possible to tell the ticked task, the unticked one and the unrelated one apart
        ' afterwards.
        WriteReport("List Watch", "Title", "AND [Title] Contains 'a'")
        WriteTask("Nightly", "Site Summary", "")
        WriteTask("Weekly", "List Watch", "AND [Title] Contains 'a'")
        WriteTask("Monthly", "List Watch", "AND [Title] Contains 'a'")
        handlers(GetType(ReportWizard.CriteriaForm)) = Function(f As Form)
                                                           Dim c As ReportWizard.CriteriaForm = CType(f, ReportWizard.CriteriaForm)
                                                           ' Clear All drops the stored 'a' clause first, so
                                                           ' the saved criteria can contain only the new 'b'
                                                           ' clause.
                                                           c.ClearAllButton.PerformClick()
                                                           c.FieldCombo.SelectedIndex = 0
                                                           c.OperatorCombo.SelectedIndex = 0
                                                           c.FilterValueTextBox.Text = "b"
                                                           c.AndButton.PerformClick()
                                                           c.OkButton.PerformClick()
                                                           Return True
                                                       End Function
        handlers(GetType(CustomReportWizard)) = Function(f As Form)
                                                    Dim host As AppGlobals.WizardPageHost = Find(Of AppGlobals.WizardPageHost)(f, "currentPage")
                                                    ' The wizard opens on the existing report, so one
                                                    ' Next goes straight past report choice to fields.
                                                    ' Finish is pressed without renaming.
                                                    Find(Of Button)(f, "NextButton").PerformClick()
                                                    Find(Of Button)(host.CurrentPage, "EditButton").PerformClick()
                                                    Find(Of Button)(f, "FinishButton").PerformClick()
                                                    Return True
                                                End Function
        ' Shown after the edit is saved. Its task tree must list only the tasks that run this
        ' report, in file order. The Nightly task, which runs Site Summary, is absent.
        handlers(GetType(ApplyToTasksForm)) = Function(f As Form)
                                                  Dim tasks As TreeView = Find(Of TreeView)(f, "TaskTree")
                                                  Assert.Equal({"Weekly", "Monthly"}, tasks.Nodes.Cast(Of TreeNode).Select(Function(n) n.Text))
                                                  ' Only Monthly is ticked, so Weekly must keep the
                                                  ' old criteria.
                                                  Node(tasks, "Monthly").Checked = True
                                                  Find(Of Button)(f, "OkButton").PerformClick()
                                                  Return True
                                              End Function
        ShowManager(Sub(m)
                        Dim tree As TreeView = Find(Of TreeView)(m, "CustomReportsTree")
                        tree.SelectedNode = Node(tree, "List Watch")
                        Find(Of ToolStripButton)(m, "EditButton").PerformClick()
                    End Sub)
        Dim saved As String = CStr(Rows("CustomReportSettings.xml", "CustomReportSettings").Single()("Criteria"))
        Assert.Contains("'b'", saved)
        ' Tasks come back in file order: Nightly keeps its empty criteria, Weekly keeps the old
        ' clause, and Monthly now holds exactly the criteria saved on the custom report.
        Assert.Equal({"", "AND [Title] Contains 'a'", saved}, Rows("ReportSettings.xml", "ReportSettings").Select(Function(r) CStr(r("Criteria"))))
    End Sub

    <Fact>
    Public Sub CopyMakesASecondReportUnderANewNameOnly()
        WriteReport("Base", "Title" & vbCrLf & "Url", "AND [Title] Contains 'x'")
        ' The first attempt reuses the source name. The dialog stays open with DialogResult None
        ' after OK, and the second attempt with a new name is accepted.
        handlers(GetType(CopyReportForm)) = Function(f As Form)
                                                Find(Of TextBox)(f, "SaveAsTextBox").Text = "Base"
                                                Find(Of TextBox)(f, "DescriptionTextBox").Text = "A copy"
                                                Find(Of Button)(f, "OkButton").PerformClick()
                                                Assert.Equal(DialogResult.None, f.DialogResult)
                                                Find(Of TextBox)(f, "SaveAsTextBox").Text = "Base copy"
                                                Find(Of Button)(f, "OkButton").PerformClick()
                                                Return True
                                            End Function
        Dim listed As List(Of String) = ShowManager(Sub(m)
                                                        Dim tree As TreeView = Find(Of TreeView)(m, "CustomReportsTree")
                                                        tree.SelectedNode = Node(tree, "Base")
                                                        Find(Of ToolStripButton)(m, "CopyButton").PerformClick()
                                                    End Sub)
        Assert.Contains("Specified report 'Base' already exists. Enter a different name.", messages)
        Assert.Equal({"Base", "Base copy"}, listed)
        ' Index 1 is the appended copy, since the original stays first.
        Dim copy As DataRow = Rows("CustomReportSettings.xml", "CustomReportSettings")(1)
        ' All five columns are compared as strings. The copy takes the new name and description,
        ' but the base report, multi-line field list and criteria come from the source unchanged.
        Assert.Equal({"Base copy", "A copy", "Site Summary", "Title" & vbCrLf & "Url", "AND [Title] Contains 'x'"}, copy.ItemArray.Select(Function(v) CStr(v)))
    End Sub

    <Fact>
    Public Sub DeleteIsRefusedWhileATaskUsesTheReportAndRemovesAnUnusedOne()
        ' Both reports are written and one task refers to "Used", so only that one is in use when
        ' deletion is tried.
        WriteReport("Used", "Title", "")
        WriteReport("Unused", "Title", "")
        WriteTask("Monday", "Used", "")
        Dim listed As List(Of String) = ShowManager(Sub(m)
                                                        Dim tree As TreeView = Find(Of TreeView)(m, "CustomReportsTree")
                                                        ' Each name is selected in turn before Delete, so
                                                        ' both attempts happen in one opening of the
                                                        ' manager.
                                                        For Each name As String In {"Used", "Unused"}
                                                            tree.SelectedNode = Node(tree, name)
                                                            Find(Of ToolStripButton)(m, "DeleteButton").PerformClick()
                                                        Next
                                                    End Sub)
        ' Only the start of the refusal is checked, since the rest of the message is not fixed by
        ' this test.
        Assert.Contains(messages, Function(m) m.StartsWith("Unable to delete the custom report 'Used'."))
        Assert.Equal({"Used"}, listed)
        Assert.Equal("Used", Rows("CustomReportSettings.xml", "CustomReportSettings").Single()("Custom Report Name"))
    End Sub

    <Fact>
    Public Sub CleanupDialogListsTheProgramDatabasesAndDropsTheChosenOne()
        ' A random six-character suffix from a new Guid keeps these names apart from other runs'
        ' databases. Both still start with the ARKSPData- prefix.
        Dim names As String() = {"ARKSPData-Keep" & Guid.NewGuid().ToString("N").Substring(0, 6), "ARKSPData-Drop" & Guid.NewGuid().ToString("N").Substring(0, 6)}
        For Each name As String In names
            ' Creates each database with the program's schema, so the clean-up dialog has two real
            ' databases to show.
            Call New AppPaths.DataTableSchemas().EnsureDatabaseSchema(name)
        Next
        Dim listed As New List(Of String)
        handlers(GetType(DatabasesCleanupDialog)) = Function(f As Form)
                                                        Dim grid As DataGridView = Find(Of DataGridView)(f, "DatabasesGrid")
                                                        ' Column 1 of the grid holds the database name. The
                                                        ' row to drop is found by name, since its position
                                                        ' depends on what other databases exist.
                                                        Dim row As DataGridViewRow = grid.Rows.Cast(Of DataGridViewRow).First(Function(r) CStr(r.Cells(1).Value) = names(1))
                                                        ' Invokes the grid's private cell handler for column
                                                        ' 4 of that row, as if its content had been clicked.
                                                        ' The sender is the grid itself.
                                                        Run(f, "DatabasesGrid_CellContentClick", grid, New DataGridViewCellEventArgs(4, row.Index))
                                                        ' Read after the drop, so the list shows the grid as
                                                        ' the dialog refreshed it.
                                                        listed.AddRange(grid.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells(1).Value)))
                                                        f.Close()
                                                        Return True
                                                    End Function
        Using main As New MainForm2()
            Run(main, "DatabaseCleanupMenuItem_Click", Nothing, EventArgs.Empty)
        End Using
        If failures.Count > 0 Then Throw New InvalidOperationException("A dialog step failed.", failures(0))
        ' Exactly one message is expected: the confirmation for the dropped database. Keeping the
        ' other database raised none.
        Assert.Equal({"Are you sure you want to delete the database '" & names(1) & "'?"}, messages)
        Assert.Contains(names(0), listed)
        Assert.DoesNotContain(names(1), listed)
        Assert.False(DatabaseUtilities.DoesDatabaseExist(names(1)))
        ' Deleting the kept database both tidies up the server and proves it still existed, since
        ' DeleteDatabase must return True.
        Assert.True(DatabaseUtilities.DeleteDatabase(names(0)))
    End Sub

    <Fact>
    Public Sub CheckNamesWarnsAndStaysOpenWhenChangeHasNoNamePicked()
        ' The dialog is built from a semicolon-separated list of candidate entries and a search
        ' text. It is shown modeless so the test can drive it directly.
        Using dialog As New ReportDialogs.CheckNamesDialog("Ann Lee [ann@example.com];Anna Lee [anna@example.com];", "ann")
            dialog.Show()
            Find(Of ListBox)(dialog, "NameList").ClearSelected()
            Find(Of RadioButton)(dialog, "ChangeOption").Checked = True
            ' With Change chosen but no list entry selected, OK must warn and leave DialogResult
            ' short of OK.
            Find(Of Button)(dialog, "OkButton").PerformClick()
            Assert.Equal({"You must select a name if you want to choose from the list below."}, messages)
            Assert.NotEqual(DialogResult.OK, dialog.DialogResult)
        End Using
    End Sub

    <Fact>
    Public Sub ScreensNothingElseOpensOpenWithTheirResources()
        ' All six screens are constructed up front in the array, then shown one by one.
        For Each screen As Form In New Form() {New EmailSettingsForm(), New ReportDialogs.CheckNamesDialog("Ann Lee [ann@example.com];Anna Lee [anna@example.com]", "ann"), New EmailServerSettingsForm(),
                                               New DirectoryServerSettingsForm(), New LogFilePathSettingsForm(), New AuditSettingsForm()}
            Using screen
                ' Show runs the form's load code, and DoEvents processes pending messages before
                ' the check. A screen whose resources fail to load fails here, and the assertion
                ' message carries the screen's type name.
                screen.Show()
                Application.DoEvents()
                Assert.True(screen.Visible, screen.GetType().Name)
                ' Closed before the Using block disposes it, so each screen is gone before the
                ' next one opens.
                screen.Close()
            End Using
        Next
    End Sub

End Class
