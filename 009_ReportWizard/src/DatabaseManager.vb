' Stores report-wizard tasks as XML files in the ARKSPSettings folder under
' AppCore.AppEnvironment.LocalRootFolderPath, working on each file through a DataSet and DataTable
' whose columns come from AppCore.ReportCatalog. Nearly every method builds a table, applies the
' catalog structure, reads the file if it exists, picks rows by name with DataTable.Select,
' changes them and writes the file back. One task is spread across TaskProperties.xml,
' ReportSettings.xml, ReportExportSettings.xml and a TaskHistory subfolder, all keyed by task
' name, so copy and delete visit each store in turn. Save methods take the task name from
' ReportManager.ReportTitle and the rows from ReportManager.ReportGrid, while load methods filter
' by the module field CurrentTaskName. Schedules are read and written through a late-bound COM
' scheduler object.
Imports System.IO
Imports Pelvera.Office.Application.Logging

Public Module DatabaseManager
    Public IsReportLoaded As Boolean
    Public IsExportLoaded As Boolean
    Public IsPublishLoaded As Boolean
    ''' <summary>
    ''' Set for each report while GetTaskDetailsFromDB2 loads a task: True when the report has no
    ''' scope and was looked up as a custom report. It picks how ReportPath and OutputFileName are
    ''' filled, and after a load it holds the last report's value.
    ''' </summary>
    Public IsExistingReport As Boolean
    ''' <summary>
    ''' Receives the Criteria column of a custom report through the ByRef argument of
    ''' GetCustomReportSettings2 during GetTaskDetailsFromDB2. A null column leaves the value from
    ''' an earlier report in place.
    ''' </summary>
    Public CriteriaText As String
    ''' <summary>
    ''' Filled the same way as CriteriaText, from the Selected Fields column of a custom report.
    ''' </summary>
    Public SelectedFieldsText As String
    Public IsScheduleSaved As Boolean
    ''' <summary>
    ''' Passed as the first argument to WriteToLog by the methods here, except
    ''' CheckAndDeletePRDatabases2, which logs under "Task Manager".
    ''' </summary>
    Private Const ModuleName As String = "DatabaseManager"
    ''' <summary>
    ''' Name of the task being loaded. LoadReports3 and GetTaskDetailsFromDB2 filter rows with it,
    ''' while the save methods use ReportManager.ReportTitle instead, so both must name the same
    ''' task when a task is edited and saved again.
    ''' </summary>
    Public CurrentTaskName As String = ""
    ''' <summary>
    ''' Set once, when the module is first used, from the product name reported by AppInfo.
    ''' DeleteTaskSettings uses it as the caption of its error box.
    ''' </summary>
    Public ApplicationTitle As String = AppCore.AppEnvironment.AppInfo().ProductName
    Public IsTaskSaved As Boolean = False
    Public PendingReportNames As New List(Of String)

    ''' <summary>
    ''' Returns True when CustomReportSettings.xml has at least one row whose Custom Report Name
    ''' equals templateName. A missing file, no match or any exception gives False, and the
    ''' exception is logged. Single quotes in the name are doubled before it goes into the filter,
    ''' so a name such as Q1's totals becomes the literal 'Q1''s totals' and cannot end the string
    ''' early.
    ''' </summary>
    Public Function IsTemplateAlreadyExists2(ByVal templateName As String) As Boolean
        Dim retVal As Boolean = False
        Dim dsSettings As New System.Data.DataSet
        Dim dtSettings As New DataTable("CustomReportSettings")
        Try
            dsSettings.Tables.Add(dtSettings)
            ' The catalog structure is applied before ReadXml so the file is read into the
            ' catalog's columns instead of columns inferred from the XML.
            AppCore.ReportCatalog.GetReportCustomReportSettingsStructure(dtSettings)
            If (File.Exists(AppCore.AppEnvironment.LocalRootFolderPath & "\ARKSPSettings\CustomReportSettings.xml")) Then
                dsSettings.ReadXml(AppCore.AppEnvironment.LocalRootFolderPath & "\ARKSPSettings\CustomReportSettings.xml")
                ' The table is fetched again by name after the read. If the column named in the
                ' filter below were missing, Select would throw, and the catch would return False,
                ' the same as "not found".
                dtSettings = dsSettings.Tables("CustomReportSettings")
                Dim sortedDataRow As DataRow() = dtSettings.Select("[Custom Report Name]='" & Replace(templateName, "'", "''") & "'")
                If Not sortedDataRow Is Nothing Then
                    ' A zero-length array means no template has this name. Any count of one or
                    ' more counts as existing, so duplicate names are not told apart.
                    If sortedDataRow.Length = 0 Then ' row is not exist
                        retVal = False
                    Else
                        retVal = True
                    End If
                    sortedDataRow = Nothing
                End If
            End If
        Catch exp As Exception
            ' Any failure while reading or filtering is reported to the caller as "does not
            ' exist", so the caller cannot tell a read error from a free name.
            retVal = False
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ModuleName, "IsTemplateAlreadyExists()", exp.Message)
        Finally
            If Not dtSettings Is Nothing Then
                dtSettings = Nothing
            End If
            If Not dsSettings Is Nothing Then
                dsSettings = Nothing
            End If
        End Try
        Return retVal
    End Function

    ''' <summary>
    ''' Creates the ARKSPSettings folder when it is missing. Because of On Error Resume Next, a
    ''' failing CreateDirectory or flag write is skipped silently. Only when the folder is new does
    ''' it write Show Recent Tasks = 1, so a fresh folder starts with recent tasks shown. The
    ''' launch-settings file cannot exist in a folder that was just created, so
    ''' SetRecentTaskSummaryFlag2 takes its add-a-row branch.
    ''' </summary>
    Public Sub EnsureSettingsDirectory()
        On Error Resume Next
        If Not Directory.Exists(AppCore.AppEnvironment.LocalRootFolderPath & "\ARKSPSettings") Then
            Directory.CreateDirectory(AppCore.AppEnvironment.LocalRootFolderPath & "\ARKSPSettings")
            SetRecentTaskSummaryFlag2(True)
        End If
    End Sub

    ''' <summary>
    ''' Looks up a custom report by name in CustomReportSettings.xml. It returns its Description and
    ''' passes back, through the ByRef arguments, its base report name, selected fields and
    ''' criteria. A null column leaves that argument as the caller passed it. If several rows share
    ''' the name, each one overwrites the previous values, so the last matching row wins. On an
    ''' exception the description is "" but the ByRef arguments keep whatever was assigned before
    ''' the failure.
    ''' </summary>
    Public Function GetCustomReportSettings2(ByVal customReportName As String, ByRef reportName As String, ByRef fieldList As String, ByRef criteria As String) As String
        Dim description As String = ""
        Dim dsSettings As New System.Data.DataSet
        Dim dtSettings As New DataTable("CustomReportSettings")
        Try
            dsSettings.Tables.Add(dtSettings)
            AppCore.ReportCatalog.GetReportCustomReportSettingsStructure(dtSettings)
            If (File.Exists(AppCore.AppEnvironment.LocalRootFolderPath & "\ARKSPSettings\CustomReportSettings.xml")) Then
                dsSettings.ReadXml(AppCore.AppEnvironment.LocalRootFolderPath & "\ARKSPSettings\CustomReportSettings.xml")
                dtSettings = dsSettings.Tables("CustomReportSettings")
                ' The check guards against a DataSet that holds no table with this name after the
                ' read.
                If (dtSettings IsNot Nothing) Then
                    Dim sortedDataRow As DataRow() = dtSettings.Select("[Custom Report Name]='" & Replace(customReportName, "'", "''") & "'")
                    For Each row As DataRow In sortedDataRow
                        If Not IsDBNull(row("Description")) Then
                            description = CType(row("Description"), String)
                        End If
                        If Not IsDBNull(row("Selected Fields")) Then
                            fieldList = CType(row("Selected Fields"), String)
                        End If
                        If Not IsDBNull(row("Criteria")) Then
                            criteria = CType(row("Criteria"), String)
                        End If
                        If Not IsDBNull(row("Report Name")) Then
                            reportName = CType(row("Report Name"), String)
                        End If
                    Next
                    sortedDataRow = Nothing
                End If
            End If
        Catch exp As Exception
            description = ""
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ModuleName, "GetCustomReportSettings()", exp.Message)
        Finally
            If Not dtSettings Is Nothing Then
                dtSettings = Nothing
            End If
        End Try
        Return description
    End Function

    ''' <summary>
    ''' Writes the TaskProperties.xml row for the task being saved, in one of three modes. With
    ''' isRefresh False, it creates or reuses a row for ReportManager.ReportTitle. With isRefresh
    ''' and isCopy, it prepares the file for a copied task. With isRefresh alone, it restamps the
    ''' rows of ReportManager.ReportTitle. It returns True only on paths that write the file;
    ''' exceptions are logged and give False.
    ''' </summary>
    Public Function SetTaskPropertiesIntoDB2(ByRef isRefresh As Boolean, Optional ByVal recordIndex As Integer = 1, Optional ByVal isCopy As Boolean = False, Optional ByVal isCopiedProperties As Boolean = False) As Boolean
        Dim existFile As Boolean
        Dim tempOwner As String
        Dim dsTaskProperties As New DataSet
        Dim dtTaskProperties As New DataTable("TaskProperties")
        Dim retVal As Boolean = False
        existFile = False
        Dim NewRow As DataRow = Nothing
        Dim NewRow1 As DataRow = Nothing
        Try
            tempOwner = Environment.UserDomainName & "\" & Environment.UserName
            dsTaskProperties.Tables.Add(dtTaskProperties)
            AppCore.ReportCatalog.GetTaskPropertiesTableStructure(dtTaskProperties)
            ' existFile records whether the table holds file data or only the empty structure.
            ' Several branches below write only when it is True.
            If (File.Exists(AppCore.AppEnvironment.LocalRootFolderPath & "\ARKSPSettings\TaskProperties.xml")) Then
                dsTaskProperties.ReadXml(AppCore.AppEnvironment.LocalRootFolderPath & "\ARKSPSettings\TaskProperties.xml")
                dtTaskProperties = dsTaskProperties.Tables("TaskProperties")
                existFile = True
            End If
            If (isRefresh) Then
                If (isCopy) Then   ' indicates this task created from copy option
                    If (isCopiedProperties) Then
                        If (existFile) Then
                            ' The file exists but has no rows, so a placeholder row with an empty
                            ' Task Name is added. The non-refresh branch later reuses such a lone
                            ' placeholder instead of appending a second row.
                            If (dtTaskProperties.Rows.Count < 1) Then
                                NewRow = dtTaskProperties.NewRow()
                                NewRow("Owner User") = tempOwner
                                NewRow("Task Name") = ""
                                NewRow("Created Date") = Now
                                NewRow("Last Modified Date") = Now
                                dtTaskProperties.Rows.Add(NewRow)
                            Else
                                ' Changing the column's DefaultValue affects only rows created
                                ' from this table afterwards. Rows already in the table keep the
                                ' Owner User they were read with.
                                dtTaskProperties.BeginInit()
                                dtTaskProperties.Columns("Owner User").DefaultValue = tempOwner
                                dtTaskProperties.EndInit()
                                dtTaskProperties.AcceptChanges()
                            End If
                            dsTaskProperties.Tables(0).WriteXml(AppCore.AppEnvironment.LocalRootFolderPath & "\ARKSPSettings\TaskProperties.xml")
                            retVal = True
                        Else
                            ' There is no file yet, so one is created holding a single placeholder
                            ' row with an empty Task Name, the current owner and both timestamps
                            ' set to now.
                            NewRow1 = dtTaskProperties.NewRow()
                            NewRow1("Owner User") = tempOwner
                            NewRow1("Task Name") = ""
                            NewRow1("Created Date") = Now
                            NewRow1("Last Modified Date") = Now
                            dtTaskProperties.Rows.Add(NewRow1)
                            dsTaskProperties.Tables(0).WriteXml(AppCore.AppEnvironment.LocalRootFolderPath & "\ARKSPSettings\TaskProperties.xml")
                            retVal = True
                        End If
                    Else
                        ' For a copy without copied properties, the file is rewritten only if it
                        ' already exists. Otherwise nothing is written and the method returns
                        ' False.
                        If (existFile) Then
                            dtTaskProperties.BeginInit()
                            dtTaskProperties.Columns("Owner User").DefaultValue = tempOwner
                            dtTaskProperties.EndInit()
                            dtTaskProperties.AcceptChanges()
                            dsTaskProperties.Tables(0).WriteXml(AppCore.AppEnvironment.LocalRootFolderPath & "\ARKSPSettings\TaskProperties.xml")
                            retVal = True
                        End If
                    End If
                Else
                    ' Edit of an existing task: each row named ReportManager.ReportTitle keeps its
                    ' name and Created Date but gets the current owner and a new Last Modified
                    ' Date. If no row matches, the file is still rewritten unchanged and the
                    ' result is True. If there is no file, nothing happens and the result is
                    ' False.
                    If (existFile) Then
                        Dim dataSortedDataRow As DataRow
                        Dim tempCreatedDate As DateTime
                        Dim tempName As String

                        ' Select returns a separate array, so changing the matched rows inside the
                        ' loop does not disturb the iteration.
                        Dim sortedDataRow As DataRow() = dtTaskProperties.Select("[Task Name] = '" & Replace(ReportManager.ReportTitle, "'", "''") & "'")
                        For Each dataSortedDataRow In sortedDataRow
                            tempCreatedDate = dataSortedDataRow("Created Date")
                            tempName = dataSortedDataRow("Task Name")

                            dtTaskProperties.BeginInit()
                            dataSortedDataRow("Owner User") = tempOwner
                            dataSortedDataRow("Task Name") = tempName
                            dataSortedDataRow("Created Date") = tempCreatedDate
                            dataSortedDataRow("Last Modified Date") = Now

                            dtTaskProperties.EndInit()
                            ' AcceptChanges marks the edited rows as unchanged. WriteXml writes
                            ' the current values either way.
                            dtTaskProperties.AcceptChanges()
                        Next
                        dsTaskProperties.Tables(0).WriteXml(AppCore.AppEnvironment.LocalRootFolderPath & "\ARKSPSettings\TaskProperties.xml")
                        retVal = True
                    End If
                End If
            Else
                If (existFile) Then
                    dtTaskProperties = dsTaskProperties.Tables("TaskProperties")
                End If
                Dim taskRow As DataRow = Nothing
                Dim isNewRow As Boolean = False
                ' Row choice for a new task. With more than one row, a new row is always appended.
                ' With exactly one row, that row is reused when its Task Name is empty, for
                ' example the placeholder written by the copy path, and a new row is appended
                ' otherwise. With zero rows, a new row is appended. So a file holding only a
                ' placeholder ends up with one row named after the task.
                If dtTaskProperties.Rows.Count > 1 Then
                    taskRow = dtTaskProperties.NewRow()
                    isNewRow = True
                ElseIf dtTaskProperties.Rows.Count = 1 Then
                    If dtTaskProperties.Rows(0)("Task Name") = "" Then
                        taskRow = dtTaskProperties.Rows(0)
                    Else
                        taskRow = dtTaskProperties.NewRow()
                        isNewRow = True
                    End If
                Else
                    taskRow = dtTaskProperties.NewRow()
                    isNewRow = True
                End If
                ' All four columns are overwritten, so a reused placeholder loses its earlier
                ' Created Date and owner.
                dtTaskProperties.BeginInit()
                taskRow("Task Name") = ReportManager.ReportTitle
                taskRow("Created Date") = Now
                taskRow("Last Modified Date") = Now
                taskRow("Owner User") = tempOwner
                dtTaskProperties.EndInit()
                ' A new row still has to be attached to the table. A reused row is already in it,
                ' so only its changes are committed before the write.
                If isNewRow Then
                    dtTaskProperties.Rows.Add(taskRow)
                Else
                    dtTaskProperties.AcceptChanges()
                End If
                dsTaskProperties.Tables("TaskProperties").WriteXml(AppCore.AppEnvironment.LocalRootFolderPath & "\ARKSPSettings\TaskProperties.xml")
                retVal = True
            End If
        Catch exp As Exception
            retVal = False
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ModuleName, "SetTaskPropertiesIntoDB()", exp.Message)
        End Try
        Return retVal
    End Function

    ''' <summary>
    ''' Stores the show-recent-tasks choice as 1 or 0 in the Show Recent Tasks column of the first
    ''' row of ApplicationLaunchSettings.xml. When the table has no rows, including when the file is
    ''' missing and only the empty structure is present, a row is added first. Exceptions are logged
    ''' and not passed on.
    ''' </summary>
    Public Sub SetRecentTaskSummaryFlag2(ByVal flag As Boolean)
        Dim dsSettings As New System.Data.DataSet
        Dim dtSettings As New DataTable("ApplicationLaunchSettings")
        Dim setFlag As Integer
        Dim exitFlag As Boolean = False

        Try
            If flag = True Then
                setFlag = 1
            Else
                setFlag = 0
            End If
            dsSettings.Tables.Add(dtSettings)
            AppCore.ReportCatalog.GetApplicationLaunchSettingsStructure(dtSettings)
            If (File.Exists(AppCore.AppEnvironment.LocalRootFolderPath & "\ARKSPSettings\ApplicationLaunchSettings.xml")) Then
                dsSettings.ReadXml(AppCore.AppEnvironment.LocalRootFolderPath & "\ARKSPSettings\ApplicationLaunchSettings.xml")
                dtSettings = dsSettings.Tables("ApplicationLaunchSettings")
            End If
            ' exitFlag here means "a row already exists". An empty table gets a new row written at
            ' once, and otherwise row 0 is overwritten and the file rewritten. Rows after the
            ' first are never read or changed.
            If Not dtSettings Is Nothing Then
                If (dtSettings.Rows.Count = 0) Then
                    Dim dataRow As DataRow
                    dataRow = dtSettings.NewRow()
                    dataRow("Show Recent Tasks") = setFlag
                    dtSettings.Rows.Add(dataRow)
                    dataRow = Nothing
                    dsSettings.Tables("ApplicationLaunchSettings").WriteXml(AppCore.AppEnvironment.LocalRootFolderPath & "\ARKSPSettings\ApplicationLaunchSettings.xml")
                    exitFlag = False
                Else
                    exitFlag = True
                End If
                If exitFlag = True Then
                    dtSettings.Rows(0).Item("Show Recent Tasks") = setFlag
                    dsSettings.Tables("ApplicationLaunchSettings").WriteXml(AppCore.AppEnvironment.LocalRootFolderPath & "\ARKSPSettings\ApplicationLaunchSettings.xml")
                End If
            End If
        Catch exp As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ModuleName, "SetRecentTaskSummaryFlag()", exp.Message)
        Finally
            dsSettings = Nothing
            dtSettings = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Reads the show-recent-tasks value from the first row of ApplicationLaunchSettings.xml. A
    ''' file with no rows gives 1. A missing file gives 0, because the Integer is never assigned. An
    ''' exception, including converting a null cell, gives 0 and is logged. After
    ''' EnsureSettingsDirectory creates a new folder, the file holds 1 and 1 is returned.
    ''' </summary>
    Public Function GetRecentTaskSummaryFlag2() As Integer
        Dim dsSettings As New System.Data.DataSet
        Dim dtSettings As New DataTable("ApplicationLaunchSettings")
        Dim showRecentTasks As Integer
        Try
            If (File.Exists(AppCore.AppEnvironment.LocalRootFolderPath & "\ARKSPSettings\ApplicationLaunchSettings.xml")) Then
                dsSettings.Tables.Add(dtSettings)
                AppCore.ReportCatalog.GetApplicationLaunchSettingsStructure(dtSettings)
                dsSettings.ReadXml(AppCore.AppEnvironment.LocalRootFolderPath & "\ARKSPSettings\ApplicationLaunchSettings.xml")
                dtSettings = dsSettings.Tables("ApplicationLaunchSettings")
                If Not dtSettings Is Nothing Then
                    If (dtSettings.Rows.Count > 0) Then
                        Dim temp As DataRow = dtSettings.Rows(0)
                        showRecentTasks = CType(temp("Show Recent Tasks"), Integer)
                    Else
                        showRecentTasks = 1
                    End If
                    dsSettings = Nothing
                    dtSettings = Nothing
                End If
            End If
        Catch exp As Exception
            showRecentTasks = 0
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ModuleName, "GetRecentTaskSummaryFlag()", exp.Message)
        End Try
        Return showRecentTasks
    End Function

    ''' <summary>
    ''' Saves the task's report list from ReportManager.ReportGrid into ReportSettings.xml under
    ''' ReportManager.ReportTitle. With isEdit, the task's existing rows are removed and the file
    ''' written first, and then one row per grid row is appended. Without isEdit, rows are only
    ''' appended, so saving the same task twice without isEdit duplicates its rows. It returns False
    ''' only when an exception is caught.
    ''' </summary>
    Public Function SetTasksReportsSettings2(ByRef isEdit As Boolean) As Boolean
        Dim row1 As DataGridViewRow
        Dim dtSettings As New DataTable("ReportSettings")
        Dim dsSettings As DataSet
        Dim retVal As Boolean = True
        Dim dataNewRow As DataRow
        Try
            If isEdit = True Then
                dsSettings = New DataSet
                dsSettings.Tables.Add(dtSettings)
                AppCore.ReportCatalog.GetReportSettingsStructure(dtSettings)
                If File.Exists(AppCore.AppEnvironment.LocalRootFolderPath & "\ARKSPSettings\ReportSettings.xml") Then
                    dsSettings.ReadXml(AppCore.AppEnvironment.LocalRootFolderPath & "\ARKSPSettings\ReportSettings.xml")
                    dtSettings = dsSettings.Tables("ReportSettings")
                    ' Every row with the task's name is removed, matching the doubled-quote filter
                    ' used elsewhere. The file is written here, before the new rows are built.
                    Dim sortedDataRow As DataRow() = dtSettings.Select("[Task Name] = '" & Replace(ReportManager.ReportTitle, "'", "''") & "'")
                    For Each data As DataRow In sortedDataRow
                        dtSettings.Rows.Remove(data)
                    Next
                    dsSettings.Tables(0).WriteXml(AppCore.AppEnvironment.LocalRootFolderPath & "\ARKSPSettings\ReportSettings.xml")
                End If
                dtSettings = Nothing
                dsSettings = Nothing
                retVal = True
            End If
            ' retVal is True on every path that reaches this point, so the append step always runs
            ' after the optional delete.
            If retVal Then
                ' The file is read again from disk into a fresh DataSet, so the removal written
                ' above is the starting point for the rows that are appended.
                dsSettings = New DataSet
                dtSettings = New DataTable("ReportSettings")
                dsSettings.Tables.Add(dtSettings)
                AppCore.ReportCatalog.GetReportSettingsStructure(dtSettings)
                If File.Exists(AppCore.AppEnvironment.LocalRootFolderPath & "\ARKSPSettings\ReportSettings.xml") Then
                    dsSettings.ReadXml(AppCore.AppEnvironment.LocalRootFolderPath & "\ARKSPSettings\ReportSettings.xml")
                    dtSettings = dsSettings.Tables("ReportSettings")
                End If
                ' With no grid assigned, nothing is appended or written. In edit mode that leaves
                ' the task with no rows in ReportSettings.xml.
                If Not ReportManager.ReportGrid Is Nothing Then
                    For Each row1 In ReportManager.ReportGrid.Rows
                        dataNewRow = dtSettings.NewRow
                        ' An empty title leaves Task Name null in the new row.
                        If ReportManager.ReportTitle <> "" Then
                            dataNewRow("Task Name") = ReportManager.ReportTitle
                        End If
                        ' Each text column is copied only when the cell is not DBNull and not
                        ' empty. VB treats a cell value of Nothing as equal to "", so Nothing is
                        ' skipped too and the column stays null.
                        If Not IsDBNull(row1.Cells("ReportName").Value) AndAlso row1.Cells("ReportName").Value <> "" Then
                            dataNewRow("Report Name") = CType(row1.Cells("ReportName").Value, String)
                        End If
                        If Not IsDBNull(row1.Cells("URL").Value) AndAlso row1.Cells("URL").Value <> "" Then
                            dataNewRow("URL") = CType(row1.Cells("URL").Value, String)
                        End If
                        If Not IsDBNull(row1.Cells("Scope").Value) AndAlso row1.Cells("Scope").Value <> "" Then
                            dataNewRow("Scope") = CType(row1.Cells("Scope").Value, String)
                        End If
                        If Not IsDBNull(row1.Cells("Criteria").Value) AndAlso row1.Cells("Criteria").Value <> "" Then
                            dataNewRow("Criteria") = CType(row1.Cells("Criteria").Value, String)
                        End If
                        If Not IsDBNull(row1.Cells("GroupBy").Value) AndAlso row1.Cells("GroupBy").Value <> "" Then
                            dataNewRow("Group By") = CType(row1.Cells("GroupBy").Value, String)
                        End If
                        ' Days is the one column that always gets a value: a null, empty or
                        ' single-space cell stores 0. For example " " stores 0 and "7" stores "7".
                        If Not IsDBNull(row1.Cells("Days").Value) AndAlso row1.Cells("Days").Value <> "" AndAlso row1.Cells("Days").Value <> " " Then
                            dataNewRow("Days") = CType(row1.Cells("Days").Value, String)
                        Else
                            dataNewRow("Days") = 0
                        End If
                        If Not IsDBNull(row1.Cells("ListTemplate").Value) AndAlso row1.Cells("ListTemplate").Value <> "" Then
                            dataNewRow("List Template") = CType(row1.Cells("ListTemplate").Value, String)
                        End If
                        dtSettings.Rows.Add(dataNewRow)
                        If dataNewRow IsNot Nothing Then
                            dataNewRow = Nothing
                        End If
                    Next
                    ' The file is written once, after all grid rows have been added.
                    dsSettings.Tables(0).WriteXml(AppCore.AppEnvironment.LocalRootFolderPath & "\ARKSPSettings\ReportSettings.xml")
                    dtSettings = Nothing
                    dsSettings = Nothing
                End If
            End If
        Catch exp As Exception
            retVal = False
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ModuleName, "SetTasksReportsSettings()", exp.Message)
        End Try
        Return retVal
    End Function

    ''' <summary>
    ''' Saves the delivery, export, publish, page and e-mail settings of the visible rows of
    ''' ReportManager.ReportGrid into ReportExportSettings.xml under ReportManager.ReportTitle. With
    ''' isEdit and an existing file, the task's old rows are removed and written out first. The file
    ''' is then read again and the new rows are appended. It returns False only when an exception is
    ''' caught.
    ''' </summary>
    Public Function SetTasksReportsExportSettings2(ByRef isEdit As Boolean) As Boolean
        Dim isRowAdded As Boolean
        Dim rowResult As DataGridViewRow
        Dim dtSettings As DataTable
        Dim dsSettings As DataSet
        Dim retVal As Boolean = True
        dsSettings = New DataSet
        dtSettings = New DataTable("ReportExportSettings")
        Try
            If File.Exists(AppCore.AppEnvironment.LocalRootFolderPath & "\ARKSPSettings\ReportExportSettings.xml") Then
                Dim sortedDataRow As DataRow()
                Dim dataSortedDataRow As DataRow
                dsSettings.Tables.Add(dtSettings)
                AppCore.ReportCatalog.GetReportExportSettingsStructure(dtSettings)
                dsSettings.ReadXml(AppCore.AppEnvironment.LocalRootFolderPath & "\ARKSPSettings\ReportExportSettings.xml")
                dtSettings = dsSettings.Tables("ReportExportSettings")

                ' The delete step needs both isEdit and an existing file. Without a file there is
                ' nothing to remove, and the append step creates the file.
                If isEdit = True Then
                    sortedDataRow = dtSettings.Select("[Task Name]='" & Replace(ReportManager.ReportTitle, "'", "''") & "'")
                    For Each dataSortedDataRow In sortedDataRow
                        dtSettings.Rows.Remove(dataSortedDataRow)
                    Next
                    dsSettings.Tables(0).WriteXml(AppCore.AppEnvironment.LocalRootFolderPath & "\ARKSPSettings\ReportExportSettings.xml")
                    dtSettings = Nothing
                    dsSettings = Nothing
                    retVal = True
                End If

            End If

            ' retVal is still True here unless an exception jumped to the catch, so the append
            ' step runs on every normal path.
            If retVal = True Then
                Dim dataNewRow As DataRow
                dsSettings = New DataSet
                dtSettings = New DataTable("ReportExportSettings")
                dsSettings.Tables.Add(dtSettings)
                AppCore.ReportCatalog.GetReportExportSettingsStructure(dtSettings)

                If File.Exists(AppCore.AppEnvironment.LocalRootFolderPath & "\ARKSPSettings\ReportExportSettings.xml") Then
                    dsSettings.ReadXml(AppCore.AppEnvironment.LocalRootFolderPath & "\ARKSPSettings\ReportExportSettings.xml")
                    dtSettings = dsSettings.Tables("ReportExportSettings")
                End If
                If Not ReportManager.ReportGrid Is Nothing Then
                    For Each rowResult In ReportManager.ReportGrid.Rows
                        ' Hidden grid rows are not saved, unlike SetTasksReportsSettings2, which
                        ' saves every grid row.
                        If rowResult.Visible Then
                            dataNewRow = dtSettings.NewRow()
                            dataNewRow("Task Name") = ReportManager.ReportTitle
                            ' Cell values are copied as they are, with no null or empty checks.
                            ' Grid column names map to file columns by position in this list, for
                            ' example the Print cell goes to Print Settings and the FileSettings
                            ' cell to File Options.
                            dataNewRow("Report Name") = rowResult.Cells("ReportName").Value
                            dataNewRow("Delivery Options") = rowResult.Cells("DeliveryOption").Value
                            dataNewRow("Export Path") = rowResult.Cells("ExportPath").Value
                            dataNewRow("Export Format") = rowResult.Cells("ExportFormat").Value
                            dataNewRow("Publish Path") = rowResult.Cells("PublishPath").Value
                            dataNewRow("Publish Format") = rowResult.Cells("PublishFormat").Value
                            dataNewRow("Publish Option") = rowResult.Cells("PublishOption").Value
                            dataNewRow("Print Settings") = rowResult.Cells("Print").Value
                            dataNewRow("File Options") = rowResult.Cells("FileSettings").Value
                            dataNewRow("File Name Mask") = rowResult.Cells("FileNameMask").Value
                            dataNewRow("Header Name Masks") = rowResult.Cells("HeaderNameMasks").Value

                            ' The page orientation, margin and paper-size cells are stored here,
                            ' and GetTaskDetailsFromDB2 reads them back with its own defaults for
                            ' missing values.
                            dataNewRow("IsLandscape Mode") = rowResult.Cells("IsLandscapeMode").Value
                            dataNewRow("Page Right Margin") = rowResult.Cells("PageRightMargin").Value
                            dataNewRow("Page Left Margin") = rowResult.Cells("PageLeftMargin").Value
                            dataNewRow("Page Top Margin") = rowResult.Cells("PageTopMargin").Value
                            dataNewRow("Page Bottom Margin") = rowResult.Cells("PageBottomMargin").Value

                            dataNewRow("Page Raw Kind") = rowResult.Cells("PageRawKind").Value
                            dataNewRow("Page Height") = rowResult.Cells("PageHeight").Value
                            dataNewRow("Page Width") = rowResult.Cells("PageWidth").Value

                            dataNewRow("SMTP Server Name") = rowResult.Cells("SMTPServerName").Value
                            dataNewRow("Email Sender Address") = rowResult.Cells("EmailSenderAddress").Value
                            dataNewRow("Email Outbound Address") = rowResult.Cells("EmailOutboundAddress").Value
                            dataNewRow("Email Subject") = rowResult.Cells("EmailSubject").Value
                            dataNewRow("Email Body Text") = rowResult.Cells("EmailBodyText").Value
                            dataNewRow("Email Attachment Format") = rowResult.Cells("EmailAttachmentFormat").Value
                            dataNewRow("Zip Status") = rowResult.Cells("ZipStatus").Value
                            dtSettings.Rows.Add(dataNewRow)
                            ' The whole table is written after each added row, so if the loop
                            ' fails partway the file already holds the rows added up to that
                            ' point.
                            dsSettings.Tables("ReportExportSettings").WriteXml(AppCore.AppEnvironment.LocalRootFolderPath & "\ARKSPSettings\ReportExportSettings.xml")
                            isRowAdded = True
                            If isRowAdded Then
                                Continue For
                            End If
                            retVal = False
                            Exit For
                        End If
                    Next
                End If
            End If
        Catch exp As Exception
            retVal = False
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ModuleName, "SetTasksReportsExportSettings()", exp.Message)
        End Try
        Return retVal
    End Function

    ''' <summary>
    ''' Loads the task named by CurrentTaskName into the given grid. It binds the grid as
    ''' ReportManager.ReportGrid, gets the task's report names from ReportExportSettings.xml through
    ''' LoadReports3, and for each name builds a ReportSettings from its ReportSettings.xml rows and
    ''' its export row. Each one is handed to ReportManager.LoadReportDetailsIntoTaskGrid2. retVal
    ''' is never changed, so the result is always True; failures show up only in the log.
    ''' </summary>
    Public Function GetTaskDetailsFromDB2(ByVal dataGridView As DataGridView) As Boolean
        Dim comboBoxReports As ComboBox
        Dim reportIndex As Integer
        Dim strCriteria As String
        Dim ds1 As DataRow
        Dim days As String
        Dim dtSettings As DataTable
        Dim dtReportSettings As DataTable
        Dim emailAttachmentFormat, emailBodyText, emailOutboundAddress, emailSenderAddress, emailSubject As String
        Dim dsExportSettings As DataSet
        Dim exportFormat, exportPath, fileNameMask, fileOptions, groupByField, headerNameMasks, listTemplateName, printSettings, strPublishFormat, strPublishOption, strPublishPath As String
        Dim finalSummary As New ReportSettings
        Dim dsTaskSettings As DataSet
        Dim strCustomReportName As String
        Dim reportName As String
        Dim retVal As Boolean = True
        Dim scope As String
        Dim smtpServerName As String
        Dim url As String
        Dim sortedDataRowTask As DataRow()
        Dim dataRowTask As DataRow
        Dim dataRowReportExport As DataRow
        Dim landScapeValue As Boolean
        Dim pageRightMargin, pageLeftMargin, pageTopMargin, pageBottomMargin, pageRawKind, pageHeight, pageWidth As Int32
        Dim sortedDataRowReportExport As DataRow()
        Dim result As String()
        Dim loopVar As Integer

        reportName = ""
        smtpServerName = ""
        emailSubject = ""
        emailSenderAddress = ""
        emailOutboundAddress = ""
        emailBodyText = ""
        emailAttachmentFormat = ""
        Dim zip As Boolean = False
        ' The passed grid becomes ReportManager.ReportGrid, which is the grid the save methods
        ' read later, so a task loaded here is saved from the same grid.
        ReportManager.ReportGrid = New DataGridView
        ReportManager.ReportGrid = dataGridView
        ' The combo box is never shown. It only collects the distinct report names from
        ' LoadReports3.
        comboBoxReports = New ComboBox
        dsTaskSettings = New System.Data.DataSet
        dsExportSettings = New System.Data.DataSet
        dtSettings = New DataTable("ReportExportSettings")
        dtReportSettings = New DataTable("ReportSettings")
        Try
            ' The export DataSet and its structured table are set up once, before the loop, and
            ' the export file is read into this same DataSet for every report.
            dsExportSettings.Tables.Add(dtSettings)
            AppCore.ReportCatalog.GetReportExportSettingsStructure(dtSettings)

            'For Report Settings for each report

            If LoadReports3(comboBoxReports) Then
                ' Reports are processed in the order their names first appear in the export file
                ' for this task.
                For reportIndex = 0 To comboBoxReports.Items.Count - 1
                    strCustomReportName = Trim(comboBoxReports.Items(reportIndex).ToString)
                    ' A report with no scope is handled as a custom report. Its base report name,
                    ' fields and criteria are fetched into reportName and the module fields, and
                    ' because those arguments are ByRef, a null column keeps the value left by an
                    ' earlier report.
                    If Trim(ReportManager.GetReportScope(strCustomReportName)) = "" Then
                        GetCustomReportSettings2(strCustomReportName, reportName, SelectedFieldsText, CriteriaText)
                        IsExistingReport = True
                    Else
                        IsExistingReport = False
                    End If
                    ' A fresh ReportSettings per report. SetReportTableProperties2 shapes its
                    ' ReportData table before rows are added, and the positional writes below
                    ' expect its first six columns to be, in order, scope, URL, list template,
                    ' group by, days and criteria.
                    finalSummary = New ReportSettings
                    ReportManager.SetReportTableProperties2(finalSummary.ReportData)

                    'Get the Report Details from Report Settings 
                    Try
                        If (File.Exists(AppCore.AppEnvironment.LocalRootFolderPath & "\ARKSPSettings\ReportSettings.xml")) Then
                            dsTaskSettings = New System.Data.DataSet
                            dtReportSettings = New DataTable("ReportSettings")
                            AppCore.ReportCatalog.GetReportSettingsStructure(dtReportSettings)
                            dsTaskSettings.Tables.Add(dtReportSettings)
                            dsTaskSettings.ReadXml(AppCore.AppEnvironment.LocalRootFolderPath & "\ARKSPSettings\ReportSettings.xml")
                            dtReportSettings = dsTaskSettings.Tables("ReportSettings")
                            ' A row must match both the task and the report. For task Weekly and
                            ' report Q1's sales, the filter reads [Task Name] = 'Weekly' AND
                            ' [Report Name] = 'Q1''s sales'.
                            sortedDataRowTask = dtReportSettings.Select("[Task Name] = '" & Replace(CurrentTaskName, "'", "''") & "' AND [Report Name] = '" & Replace(strCustomReportName, "'", "''") & "'")
                            For Each dataRowTask In sortedDataRowTask
                                ds1 = finalSummary.ReportData.NewRow
                                ' A field that this row leaves null stays empty instead of keeping the previous row's value.
                                scope = Nothing : url = Nothing : listTemplateName = Nothing : groupByField = Nothing : days = Nothing : strCriteria = Nothing
                                If Not IsDBNull(dataRowTask("Scope")) Then
                                    scope = dataRowTask("Scope").ToString()
                                End If
                                If Not IsDBNull(dataRowTask("URL")) Then
                                    url = dataRowTask("URL").ToString()
                                End If
                                If Not IsDBNull(dataRowTask("List Template")) Then
                                    listTemplateName = dataRowTask("List Template").ToString()
                                End If

                                If Not IsDBNull(dataRowTask("Group By")) Then
                                    groupByField = dataRowTask("Group By").ToString()
                                End If
                                If Not IsDBNull(dataRowTask("Days")) Then
                                    days = dataRowTask("Days").ToString()
                                End If
                                If Not IsDBNull(dataRowTask("Criteria")) Then
                                    strCriteria = dataRowTask("Criteria").ToString()
                                End If
                                ' Columns are set by index, not by name, so changing the column
                                ' order in SetReportTableProperties2 would move these values into
                                ' other columns.
                                ds1(0) = scope
                                ds1(1) = url
                                ds1(2) = listTemplateName
                                ds1(3) = groupByField
                                ds1(4) = days
                                ds1(5) = strCriteria

                                finalSummary.ReportData.Rows.Add(ds1)
                                dsTaskSettings = Nothing
                                dtReportSettings = Nothing
                            Next
                        End If
                    Catch exp As Exception
                        ' A failure here is logged with a ReportSettings prefix, and the export
                        ' part below still runs for the same report.
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ModuleName, "GetTaskDetailsFromDB()", "ReportSettings - " & exp.Message)
                    End Try

                    ' Without an export file the report still reaches the grid, but only its
                    ' ReportData is filled.
                    If File.Exists(AppCore.AppEnvironment.LocalRootFolderPath & "\ARKSPSettings\ReportExportSettings.xml") Then
                        dsExportSettings.ReadXml(AppCore.AppEnvironment.LocalRootFolderPath & "\ARKSPSettings\ReportExportSettings.xml")
                        dtSettings = dsExportSettings.Tables("ReportExportSettings")
                        sortedDataRowReportExport = dtSettings.Select("[Task Name] = '" & Replace(CurrentTaskName, "'", "''") & "' AND [Report Name] = '" & Replace(strCustomReportName, "'", "''") & "'")
                        ' Only the first matching export row is used. The names come from this
                        ' file under the same task filter, so a match is normally there; if none
                        ' is found, indexing the empty array throws, and the outer catch logs it
                        ' and ends the loop for the remaining reports.
                        dataRowReportExport = sortedDataRowReportExport(0)
                        ' Likewise, a null export value stays empty instead of keeping the previous report's value.
                        exportPath = Nothing : exportFormat = Nothing : strPublishPath = Nothing : strPublishFormat = Nothing : strPublishOption = Nothing : fileOptions = Nothing : printSettings = Nothing : fileNameMask = Nothing : headerNameMasks = Nothing
                        smtpServerName = "" : emailSenderAddress = "" : emailOutboundAddress = "" : emailSubject = "" : emailBodyText = "" : emailAttachmentFormat = "" : zip = False

                        'For Export Path

                        If Not IsDBNull(dataRowReportExport("Export Path")) Then
                            exportPath = dataRowReportExport("Export Path").ToString()
                        End If

                        'For Export Format

                        If Not IsDBNull(dataRowReportExport("Export Format")) Then
                            exportFormat = dataRowReportExport("Export Format").ToString()
                        End If

                        'For StrPublishPath

                        If Not IsDBNull(dataRowReportExport("Publish Path")) Then
                            strPublishPath = dataRowReportExport("Publish Path").ToString()
                        End If

                        'For PublishFormat

                        If Not IsDBNull(dataRowReportExport("Publish Format")) Then
                            strPublishFormat = dataRowReportExport("Publish Format").ToString()
                        End If

                        'For PublishOption
                        If Not IsDBNull(dataRowReportExport("Publish Option")) Then
                            strPublishOption = dataRowReportExport("Publish Option").ToString()
                        End If

                        ' File Options is converted with CType rather than ToString. A non-null
                        ' value gives the same text either way.
                        If Not IsDBNull(dataRowReportExport("File Options")) Then
                            fileOptions = CType(dataRowReportExport("File Options"), String)
                        End If
                        If Not IsDBNull(dataRowReportExport("Print Settings")) Then
                            printSettings = dataRowReportExport("Print Settings").ToString()
                        End If
                        If Not IsDBNull(dataRowReportExport("File Name Mask")) Then
                            fileNameMask = dataRowReportExport("File Name Mask").ToString()
                        End If
                        If Not IsDBNull(dataRowReportExport("Header Name Masks")) Then
                            headerNameMasks = dataRowReportExport("Header Name Masks").ToString()
                        End If
                        ' A report with a scope stores its own name as ReportPath. A custom report
                        ' stores its custom name as OutputFileName and the base report name from
                        ' GetCustomReportSettings2 as ReportPath.
                        If IsExistingReport = False Then
                            finalSummary.ReportPath = strCustomReportName
                        Else
                            finalSummary.OutputFileName = strCustomReportName
                            finalSummary.ReportPath = reportName
                        End If

                        'For the report export settings
                        finalSummary.Author = exportPath
                        ' Export and publish values are kept in ReportSettings properties whose
                        ' names do not match their content: Author holds the export path, Subject
                        ' the export format, Keywords the publish path, Comments the publish
                        ' format, Company the publish option, Header the file options, Footer the
                        ' print settings and Watermark the file-name mask.
                        ' LoadReportDetailsIntoTaskGrid2 must read them from these same
                        ' properties.
                        finalSummary.Subject = exportFormat
                        finalSummary.Keywords = strPublishPath
                        finalSummary.Comments = strPublishFormat
                        finalSummary.Company = strPublishOption
                        finalSummary.Header = fileOptions
                        finalSummary.Footer = printSettings
                        finalSummary.Watermark = fileNameMask
                        ' The masks are stored one per line. Each piece is trimmed, so surrounding
                        ' spaces and leftover line-break characters are dropped; for example
                        ' "Name" and " Date" on two lines give the field names Name and Date.
                        If headerNameMasks <> "" Then
                            result = headerNameMasks.Split(vbCrLf)
                            For loopVar = 0 To result.Length - 1
                                result(loopVar) = result(loopVar).Trim()
                            Next

                            finalSummary.FieldNames = result
                        Else
                            ' Array.Resize to length 0 leaves FieldNames as an empty array, even
                            ' when it was Nothing before.
                            Array.Resize(finalSummary.FieldNames, 0)
                        End If

                        If Not IsDBNull(dataRowReportExport("SMTP Server Name")) Then
                            smtpServerName = dataRowReportExport("SMTP Server Name").ToString()
                        End If
                        If Not IsDBNull(dataRowReportExport("Email Sender Address")) Then
                            emailSenderAddress = dataRowReportExport("Email Sender Address").ToString()
                        End If
                        If Not IsDBNull(dataRowReportExport("Email Outbound Address")) Then
                            emailOutboundAddress = dataRowReportExport("Email Outbound Address").ToString()
                        End If
                        If Not IsDBNull(dataRowReportExport("Email Subject")) Then
                            emailSubject = dataRowReportExport("Email Subject").ToString()
                        End If
                        If Not IsDBNull(dataRowReportExport("Email Body Text")) Then
                            emailBodyText = dataRowReportExport("Email Body Text").ToString()
                        End If
                        If Not IsDBNull(dataRowReportExport("Email Attachment Format")) Then
                            emailAttachmentFormat = dataRowReportExport("Email Attachment Format").ToString()
                        End If
                        ' Zip Status "1" gives True and any other non-null value gives False. Null
                        ' keeps the False set at the reset above.
                        If Not IsDBNull(dataRowReportExport("Zip Status")) Then
                            If (dataRowReportExport("Zip Status").ToString() = "1") Then
                                zip = True
                            Else
                                zip = False
                            End If
                        End If
                        ' E-mail settings also go into properties with other names: PrinterName
                        ' holds the SMTP server, OutputFolder the sender, Format the outbound
                        ' address, Filter the subject, SummaryText the attachment format, GroupBy
                        ' the body text and PrintToFile the zip flag.
                        finalSummary.PrinterName = smtpServerName
                        finalSummary.OutputFolder = emailSenderAddress
                        finalSummary.Format = emailOutboundAddress
                        finalSummary.Filter = emailSubject
                        finalSummary.SummaryText = emailAttachmentFormat
                        finalSummary.GroupBy = emailBodyText
                        finalSummary.PrintToFile = zip

                        ' Landscape is True only when the stored value compares equal to "True".
                        ' Null, any other value or a failing comparison leaves it False, and a
                        ' failure is logged.
                        landScapeValue = False
                        Try
                            If ((Not IsDBNull(dataRowReportExport("IsLandscape Mode")) AndAlso dataRowReportExport("IsLandscape Mode") = "True")) Then
                                landScapeValue = True
                            End If
                        Catch exp As Exception
                            landScapeValue = False
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ModuleName, "GetTaskDetailsFromDB()", "IsLandscape - " & exp.Message)
                        End Try
                        Try
                            ' Each margin is taken only when the stored value is non-null and
                            ' above zero. Zero, a negative number or null leaves the variable as
                            ' it was: 0 for the first report, otherwise the previous report's
                            ' value, because these locals are declared outside the loop. A failed
                            ' read or comparison sets 100.
                            If (Not IsDBNull(dataRowReportExport("Page Right Margin")) AndAlso dataRowReportExport("Page Right Margin") > 0) Then
                                pageRightMargin = dataRowReportExport("Page Right Margin")
                            End If
                        Catch exp As Exception
                            pageRightMargin = 100
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ModuleName, "GetTaskDetailsFromDB()", "Page Right Margin - " & exp.Message)
                        End Try

                        Try
                            If (Not IsDBNull(dataRowReportExport("Page Left Margin")) AndAlso dataRowReportExport("Page Left Margin") > 0) Then
                                pageLeftMargin = dataRowReportExport("Page Left Margin")
                            End If
                        Catch exp As Exception
                            pageLeftMargin = 100
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ModuleName, "GetTaskDetailsFromDB()", "pageLeftMargin-" & exp.Message)
                        End Try
                        Try
                            If (Not IsDBNull(dataRowReportExport("Page Top Margin")) AndAlso dataRowReportExport("Page Top Margin") > 0) Then
                                pageTopMargin = dataRowReportExport("Page Top Margin")
                            End If
                        Catch exp As Exception
                            pageTopMargin = 100
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ModuleName, "GetTaskDetailsFromDB()", "pageTopMargin-" & exp.Message)
                        End Try
                        Try
                            If (Not IsDBNull(dataRowReportExport("Page Bottom Margin")) AndAlso dataRowReportExport("Page Bottom Margin") > 0) Then
                                pageBottomMargin = dataRowReportExport("Page Bottom Margin")
                            End If
                        Catch exp As Exception
                            pageBottomMargin = 100
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ModuleName, "GetTaskDetailsFromDB()", "pageBottMargin-" & exp.Message)
                        End Try

                        Try
                            ' Paper raw kind: null leaves the variable unchanged, zero or less
                            ' gives 1, and a failed read gives 1.
                            If (Not IsDBNull(dataRowReportExport("Page Raw Kind"))) Then
                                If (dataRowReportExport("Page Raw Kind") > 0) Then
                                    pageRawKind = dataRowReportExport("Page Raw Kind")
                                Else
                                    pageRawKind = 1
                                End If
                            End If
                        Catch exp As Exception
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ModuleName, "GetTaskDetailsFromDB()", "Page Raw Kind" & exp.Message)
                            pageRawKind = 1
                        End Try

                        Try
                            ' Paper height: null leaves the variable unchanged, zero or less gives
                            ' 1100, and a failed read gives 1100. Width below follows the same
                            ' rule with 850.
                            If (Not IsDBNull(dataRowReportExport("Page Height"))) Then
                                If (dataRowReportExport("Page Height") > 0) Then
                                    pageHeight = dataRowReportExport("Page Height")
                                Else
                                    pageHeight = 1100
                                End If
                            End If
                        Catch exp As Exception
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ModuleName, "GetTaskDetailsFromDB()", "Page Height" & exp.Message)
                            pageHeight = 1100
                        End Try

                        Try
                            If (Not IsDBNull(dataRowReportExport("Page Width"))) Then
                                If (dataRowReportExport("Page Width") > 0) Then
                                    pageWidth = dataRowReportExport("Page Width")
                                Else
                                    pageWidth = 850
                                End If
                            End If
                        Catch exp As Exception
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ModuleName, "GetTaskDetailsFromDB()", "Page width" & exp.Message)
                            pageWidth = 850
                        End Try

                        ' The orientation, margins and paper size are copied onto the
                        ' ReportSettings only on the path where the export file exists.
                        finalSummary.IsLandscape = landScapeValue
                        finalSummary.PageMargins.Right = pageRightMargin
                        finalSummary.PageMargins.Left = pageLeftMargin
                        finalSummary.PageMargins.Top = pageTopMargin
                        finalSummary.PageMargins.Bottom = pageBottomMargin

                        finalSummary.SelectedPaperSize.RawKind = pageRawKind
                        finalSummary.SelectedPaperSize.Height = pageHeight
                        finalSummary.SelectedPaperSize.Width = pageWidth

                    End If

                    ' Each report is added to the grid whether or not its export row was found, as
                    ' long as the loop got this far.
                    ReportManager.LoadReportDetailsIntoTaskGrid2(finalSummary, ReportManager.ReportGrid)

                    If finalSummary IsNot Nothing Then
                        finalSummary = Nothing
                    End If

                Next
            End If

        Catch exp As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ModuleName, "GetTaskDetailsFromDB()", exp.Message)
        End Try
        Return retVal
    End Function

    ''' <summary>
    ''' Returns the names of every task in TaskProperties.xml joined with "|" in file order, with
    ''' null names skipped. For example, rows A, null and B give "A|B", and rows "" and A give "|A",
    ''' because an empty name still adds a separator. A missing file gives "".
    ''' </summary>
    Public Function GetTasksFromDB2() As String
        Dim dsTaskProperties As System.Data.DataSet
        Dim dtTaskProperties As New DataTable("TaskProperties")
        dsTaskProperties = New System.Data.DataSet
        Dim strTask As String = ""
        Dim dataRowTaskProp As DataRow

        Try
            'Read the data from DB

            If File.Exists(AppCore.AppEnvironment.LocalRootFolderPath & "\ARKSPSettings\TaskProperties.xml") Then
                ' The structured table is never added to this DataSet, so ReadXml infers its
                ' tables from the file. The lookup may then return Nothing, for example when the
                ' file holds no task rows, which the check below covers.
                AppCore.ReportCatalog.GetTaskPropertiesTableStructure(dtTaskProperties)
                dsTaskProperties.ReadXml(AppCore.AppEnvironment.LocalRootFolderPath & "\ARKSPSettings\TaskProperties.xml")
                dtTaskProperties = dsTaskProperties.Tables("TaskProperties")
                If Not dtTaskProperties Is Nothing AndAlso dtTaskProperties.Rows.Count >= 1 Then
                    For Each dataRowTaskProp In dtTaskProperties.Rows
                        If Not IsDBNull(dataRowTaskProp("Task Name")) Then
                            strTask = strTask & "|" & dataRowTaskProp("Task Name")
                        End If
                    Next
                End If
                If Not dtTaskProperties Is Nothing Then
                    dtTaskProperties = Nothing
                End If
            End If
            ' The leading separator added before the first name is removed. Mid starting at 2
            ' drops one character, so "|A|B" becomes "A|B".
            If strTask.StartsWith("|") = True Then
                strTask = Mid(strTask, 2, Len(strTask))
            End If

        Catch exp As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ModuleName, "GetTasksFromDB()", exp.Message)
        End Try
        Return strTask
    End Function

    ''' <summary>
    ''' Adds to the combo box each distinct, non-null Report Name that ReportExportSettings.xml
    ''' lists for CurrentTaskName, keeping any items already present. It returns True whenever the
    ''' file exists and was read, even with no matches, and False when the file is missing or an
    ''' exception is logged.
    ''' </summary>
    Public Function LoadReports3(ByRef listBoxReports As ComboBox) As Boolean
        Dim dsTaskSettings As System.Data.DataSet
        Dim dtReportExportSettings As DataTable
        Dim ReportName As String
        Dim retVal As Boolean = False
        dsTaskSettings = New System.Data.DataSet
        dtReportExportSettings = New DataTable("ReportExportSettings")
        Dim reportColl As DataRow()
        Dim row As DataRow
        Try
            dsTaskSettings.Tables.Add(dtReportExportSettings)
            AppCore.ReportCatalog.GetReportExportSettingsStructure(dtReportExportSettings)
            If File.Exists(AppCore.AppEnvironment.LocalRootFolderPath & "\ARKSPSettings\ReportExportSettings.xml") Then
                dsTaskSettings.ReadXml(AppCore.AppEnvironment.LocalRootFolderPath & "\ARKSPSettings\ReportExportSettings.xml")
                dtReportExportSettings = dsTaskSettings.Tables("ReportExportSettings")
                reportColl = dtReportExportSettings.Select("[Task Name] = '" & Replace(CurrentTaskName, "'", "''") & "'")
                For Each row In reportColl
                    If Not IsDBNull(row("Report Name")) Then
                        ReportName = CType(row("Report Name"), String)
                        ' Contains compares the string items by value, so a report that has
                        ' several rows for the task is listed once.
                        If Not listBoxReports.Items.Contains(ReportName) Then
                            listBoxReports.Items.Add(ReportName)
                        End If
                    End If
                Next
                retVal = True
            End If
        Catch exp As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ModuleName, "LoadReports()".ToString(), exp.Message)
        End Try
        Return retVal
    End Function

    ''' <summary>
    ''' Copies a task under a new name, one store at a time: properties, report list, export
    ''' settings, and then the schedule. Each step catches and logs its own errors, so a failure in
    ''' one does not stop the next. The schedule is copied only when icmObj is supplied, and
    ''' GetTaskScheduleDetails2 fills icmObj from the existing job before it creates the new one.
    ''' </summary>
    Public Function CopyTaskSettings(ByRef existingTaskName As String, ByRef newTaskName As String, ByRef icmObj As ScheduleSettings) As Boolean
        CopyTaskProperties2(existingTaskName, newTaskName)
        CopyTaskReportsSettings2(existingTaskName, newTaskName)
        CopyTaskExportSettings2(existingTaskName, newTaskName)
        GetTaskScheduleDetails2(existingTaskName, newTaskName, icmObj)
    End Function

    ''' <summary>
    ''' Appends one TaskProperties row for the new task with both timestamps set to now and Source
    ''' set to the task it was copied from. Owner User is left at its column default. Nothing is
    ''' written when the file does not exist, and an existing row with the new name is not checked
    ''' for.
    ''' </summary>
    Public Function CopyTaskProperties2(ByRef existingTaskName As String, ByRef newTaskName As String) As Boolean
        Dim dsTaskProperties As New DataSet
        Dim dtTaskProperties As New DataTable("TaskProperties")
        Try
            dsTaskProperties.Tables.Add(dtTaskProperties)
            AppCore.ReportCatalog.GetTaskPropertiesTableStructure(dtTaskProperties)
            If (File.Exists(AppCore.AppEnvironment.LocalRootFolderPath & "\ARKSPSettings\TaskProperties.xml")) Then
                dsTaskProperties.ReadXml(AppCore.AppEnvironment.LocalRootFolderPath & "\ARKSPSettings\TaskProperties.xml")
                dtTaskProperties = dsTaskProperties.Tables("TaskProperties")
                If dtTaskProperties IsNot Nothing Then
                    Dim NewRow As DataRow = dtTaskProperties.NewRow()
                    NewRow("Task Name") = newTaskName
                    NewRow("Created Date") = Now
                    NewRow("Last Modified Date") = Now
                    NewRow("Source") = existingTaskName
                    dtTaskProperties.Rows.Add(NewRow)
                    dsTaskProperties.Tables("TaskProperties").WriteXml(AppCore.AppEnvironment.LocalRootFolderPath & "\ARKSPSettings\TaskProperties.xml")
                    If (NewRow IsNot Nothing) Then
                        NewRow = Nothing
                    End If
                    dtTaskProperties = Nothing
                End If
            End If
        Catch exp As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ModuleName, "CopyTaskProperties()", exp.Message)
        End Try
    End Function

    ''' <summary>
    ''' Duplicates every ReportSettings.xml row of the existing task under the new name. The
    ''' structure is applied before the file check, but the table joins the DataSet only when the
    ''' file exists. A failure is logged and also shown in a message box, which the other copy steps
    ''' do not do.
    ''' </summary>
    Public Function CopyTaskReportsSettings2(ByRef existingTaskName As String, ByRef newTaskName As String) As Boolean
        Dim dtSettings As DataTable
        Dim dsSettings As New DataSet
        dtSettings = New DataTable("ReportSettings")
        Dim sortedDataRowTask As DataRow()
        Dim dataRowTask, newNewRowTask As DataRow
        Try
            AppCore.ReportCatalog.GetReportSettingsStructure(dtSettings)
            If (File.Exists(AppCore.AppEnvironment.LocalRootFolderPath & "\ARKSPSettings\ReportSettings.xml")) Then
                dsSettings.Tables.Add(dtSettings)
                dsSettings.ReadXml(AppCore.AppEnvironment.LocalRootFolderPath & "\ARKSPSettings\ReportSettings.xml")
                dtSettings = dsSettings.Tables("ReportSettings")
                If Not dtSettings Is Nothing Then
                    ' Select returns its array before the loop starts, so rows added inside the
                    ' loop are not visited again and the copy does not repeat itself.
                    sortedDataRowTask = dtSettings.Select("[Task Name] = '" & Replace(existingTaskName, "'", "''") & "'")
                    For Each dataRowTask In sortedDataRowTask
                        newNewRowTask = dtSettings.NewRow()
                        newNewRowTask("Task Name") = newTaskName
                        newNewRowTask("Report Name") = dataRowTask("Report Name")
                        newNewRowTask("Scope") = dataRowTask("Scope")
                        newNewRowTask("URL") = dataRowTask("URL")
                        newNewRowTask("List Template") = dataRowTask("List Template")
                        newNewRowTask("Group By") = dataRowTask("Group By")
                        newNewRowTask("Days") = dataRowTask("Days")
                        newNewRowTask("Criteria") = dataRowTask("Criteria")
                        dtSettings.Rows.Add(newNewRowTask)
                        newNewRowTask = Nothing
                    Next
                    dsSettings.Tables(0).WriteXml(AppCore.AppEnvironment.LocalRootFolderPath & "\ARKSPSettings\ReportSettings.xml")
                    dtSettings = Nothing
                End If
            End If
        Catch exp As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ModuleName, "CopyTaskReportsSettings()", exp.Message)
            MessageBox.Show(exp.Message, "Copy Task", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Function

    ''' <summary>
    ''' Duplicates every ReportExportSettings.xml row of the existing task under the new name,
    ''' column by column. A column that the catalog structure defines but this list does not name
    ''' keeps its default in the copy.
    ''' </summary>
    Public Function CopyTaskExportSettings2(ByRef existingTaskName As String, ByRef newTaskName As String) As Boolean
        Dim dtSettings As DataTable
        Dim dsSettings As DataSet
        Dim sortedDataRowTask As DataRow()
        Dim dataRowTask, newNewRowTask As DataRow
        Try
            dsSettings = New DataSet
            dtSettings = New DataTable("ReportExportSettings")
            If File.Exists(AppCore.AppEnvironment.LocalRootFolderPath & "\ARKSPSettings\ReportExportSettings.xml") Then
                AppCore.ReportCatalog.GetReportExportSettingsStructure(dtSettings)
                dsSettings.Tables.Add(dtSettings)
                dsSettings.ReadXml(AppCore.AppEnvironment.LocalRootFolderPath & "\ARKSPSettings\ReportExportSettings.xml")
                dtSettings = dsSettings.Tables("ReportExportSettings")

                If Not dtSettings Is Nothing Then
                    sortedDataRowTask = dtSettings.Select("[Task Name] = '" & Replace(existingTaskName, "'", "''") & "'")
                    For Each dataRowTask In sortedDataRowTask
                        newNewRowTask = dtSettings.NewRow()
                        newNewRowTask("Task Name") = newTaskName
                        newNewRowTask("Report Name") = dataRowTask("Report Name")
                        newNewRowTask("Delivery Options") = dataRowTask("Delivery Options")
                        newNewRowTask("Export Path") = dataRowTask("Export Path")
                        newNewRowTask("Export Format") = dataRowTask("Export Format")
                        newNewRowTask("Publish Path") = dataRowTask("Publish Path")
                        newNewRowTask("Publish Format") = dataRowTask("Publish Format")
                        newNewRowTask("Publish Option") = dataRowTask("Publish Option")
                        newNewRowTask("File Options") = dataRowTask("File Options")
                        newNewRowTask("Print Settings") = dataRowTask("Print Settings")
                        newNewRowTask("File Name Mask") = dataRowTask("File Name Mask")
                        newNewRowTask("Header Name Masks") = dataRowTask("Header Name Masks")
                        newNewRowTask("IsLandscape Mode") = dataRowTask("IsLandscape Mode")
                        newNewRowTask("Page Raw Kind") = dataRowTask("Page Raw Kind")
                        newNewRowTask("Page Width") = dataRowTask("Page Width")
                        newNewRowTask("Page Height") = dataRowTask("Page Height")

                        newNewRowTask("Page Right Margin") = dataRowTask("Page Right Margin")
                        newNewRowTask("Page Left Margin") = dataRowTask("Page Left Margin")
                        newNewRowTask("Page Top Margin") = dataRowTask("Page Top Margin")
                        newNewRowTask("Page Bottom Margin") = dataRowTask("Page Bottom Margin")

                        newNewRowTask("SMTP Server Name") = dataRowTask("SMTP Server Name")
                        newNewRowTask("Email Sender Address") = dataRowTask("Email Sender Address")
                        newNewRowTask("Email Outbound Address") = dataRowTask("Email Outbound Address")
                        newNewRowTask("Email Subject") = dataRowTask("Email Subject")
                        newNewRowTask("Email Body Text") = dataRowTask("Email Body Text")
                        newNewRowTask("Email Attachment Format") = dataRowTask("Email Attachment Format")
                        newNewRowTask("Zip Status") = dataRowTask("Zip Status")
                        dtSettings.Rows.Add(newNewRowTask)
                        If Not newNewRowTask Is Nothing Then
                            newNewRowTask = Nothing
                        End If
                    Next
                    dsSettings.Tables(0).WriteXml(AppCore.AppEnvironment.LocalRootFolderPath & "\ARKSPSettings\ReportExportSettings.xml")
                    dtSettings = Nothing
                End If
            End If
        Catch exp As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ModuleName, "CopyTaskExportSettings()", exp.Message)
        End Try
    End Function

    ''' <summary>
    ''' Reads the scheduled job of the existing task through the late-bound scheduler object and
    ''' copies its schedule into icmObj. The ScheduleSettings members are reused for other meanings:
    ''' StartTicks holds the schedule type, and Action, Target, Trigger, TimeoutTicks and
    ''' IntervalTicks hold the type's parameters. It then calls SetTaskScheduleDetails2 to create
    ''' the job for the new task. It returns True only when the existing job was found, and On Error
    ''' Resume Next means a failing statement is skipped instead of ending the method.
    ''' </summary>
    Public Function GetTaskScheduleDetails2(ByRef existingTaskName As String, ByRef newTaskName As String, ByRef icmObj As ScheduleSettings) As Boolean
        On Error Resume Next
        Dim scheduleInfo As Object = Nothing
        Dim scheduleHandle As Object = Nothing
        Dim scheduleObj As Object = Nothing
        Dim repeatDuration As Object = Nothing
        Dim val1 As Object = Nothing
        Dim val2 As Object = Nothing
        Dim val3 As Object = Nothing
        Dim val4 As Object = Nothing
        Dim val5 As Object = Nothing
        GetTaskScheduleDetails2 = False
        ' Without a settings object there is nowhere to put the schedule, so the method returns
        ' False at once.
        If (icmObj Is Nothing) Then
            Exit Function
        End If
        'Create scheduler component
        Err.Clear()
        ' The empty second argument of CreateObject makes the object on the local machine.
        scheduleHandle = CreateObject("VSSSCHEDULEMGR.JobScheduler", "")
        scheduleHandle.ScheduleHandle = "VSSSCHEDULEMGRLIB_1286"
        ' Only two Err checks are made: after creating the scheduler and after looking up the job.
        ' Errors in the copying steps further on are passed over by Resume Next.
        If Err.Number <> 0 Then
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ModuleName, "GetTaskScheduleDetails() - object creation for scheduler component", Err.Description)
        Else
            Err.Clear()
            scheduleInfo = scheduleHandle.Job(existingTaskName)
            If Err.Number <> 0 Then
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ModuleName, "GetTaskScheduleDetails() - " & CurrentTaskName, Err.Description)
                MessageBox.Show("Unable to find the scheduled task '" & CurrentTaskName & "'. It may renamed or deleted by the user.", "Collecting Task properties")
            ElseIf scheduleInfo IsNot Nothing Then
                GetTaskScheduleDetails2 = True
                ' The job's schedule object provides the type and the type-specific getters used
                ' below.
                scheduleObj = scheduleInfo.Schedule(1)  'value 1 to enable EndDate property.
                ' The schedule type is kept in StartTicks, and both Select Case blocks here and in
                ' SetTaskScheduleDetails2 branch on it.
                icmObj.StartTicks = scheduleObj.ScheduleType
                ' Parameters per schedule type: 0 fills Action; 1 fills Action and Target; 2 fills
                ' Action and Trigger; 3 fills TimeoutTicks, IntervalTicks and Trigger; 7 fills
                ' Action and Target from the job's idle-time getter; 5 and 6 read nothing. For
                ' type 4 the start date set here is replaced in the next block.
                Select Case scheduleObj.ScheduleType
                    Case 0
                        scheduleObj.GetDaysInterval(icmObj.Action)
                    Case 1
                        scheduleObj.GetWeekInfo(val1, val2)
                        icmObj.Action = val1
                        icmObj.Target = val2
                    Case 2
                        scheduleObj.GetMonthlyDateInfo(val1, val3)
                        icmObj.Action = val1
                        icmObj.Trigger = val3
                    Case 3
                        scheduleObj.GetMonthlyDOWInfo(val4, val5, val3)
                        icmObj.TimeoutTicks = val4
                        icmObj.IntervalTicks = val5
                        icmObj.Trigger = val3
                    Case 4
                        icmObj.Arguments = scheduleObj.StartDate
                    Case 5
                    Case 6
                    Case 7
                        scheduleInfo.GetTaskIdleTime(val1, val3)
                        icmObj.Action = val1
                        icmObj.Target = val3
                End Select

                ' Types 0 to 4 also carry dates, start time and repeat settings. Start and end
                ' dates are formatted as MM/dd/yyyy, IsPrompted records whether an end date is
                ' set, and IsHidden is True only when both repeat values are non-zero; for example
                ' 15 and 60 give True, while 0 and 60 give False. Other types clear both flags.
                Select Case scheduleObj.ScheduleType
                    Case 0, 1, 2, 3, 4
                        icmObj.Arguments = Format(scheduleObj.StartDate, "MM/dd/yyyy")
                        icmObj.Description = Format(scheduleObj.EndDate, "MM/dd/yyyy")
                        icmObj.Domain = scheduleObj.StartTime
                        icmObj.IsPrompted = scheduleObj.EndDate <> ""
                        scheduleObj.GetRepeatTask(icmObj.Tag, icmObj.Owner, repeatDuration)
                        icmObj.IsHidden = icmObj.Tag <> 0 And icmObj.Owner <> 0
                        ' The repeat duration is copied into RetryCount only when the getter gave
                        ' a value back.
                        If repeatDuration IsNot Nothing Then
                            icmObj.RetryCount = repeatDuration
                        End If
                    Case Else
                        icmObj.IsPrompted = False
                        icmObj.IsHidden = False
                End Select
                ' The new task's job is created only on the path where the existing job was found
                ' and read.
                SetTaskScheduleDetails2(existingTaskName, newTaskName, icmObj)
            End If
        End If
        If scheduleObj IsNot Nothing Then
            scheduleObj = Nothing
        End If
        If scheduleInfo IsNot Nothing Then
            scheduleInfo = Nothing
        End If
        If scheduleHandle IsNot Nothing Then
            scheduleHandle = Nothing
        End If
    End Function

    ''' <summary>
    ''' Creates a scheduled job named after the new task from the values in icmObj. The job runs the
    ''' task-runner executable in the application folder, under the stored account and password,
    ''' with the quoted task name as its argument. The schedule is set by the same type-to-member
    ''' mapping that GetTaskScheduleDetails2 uses to read it. On Error Resume Next means only the
    ''' checks after creating the scheduler, adding the task and saving can stop the method.
    ''' </summary>
    Public Function SetTaskScheduleDetails2(ByRef existingTaskName As String, ByRef newTaskName As String, ByRef icmObj As ScheduleSettings) As Boolean
        On Error Resume Next
        Dim taskRunnerPath As String
        ' The runner is expected next to the running application, in
        ' My.Application.Info.DirectoryPath.
        taskRunnerPath = My.Application.Info.DirectoryPath & "\ARKSPTaskRunner.exe"
        Err.Clear()
        Dim scheduleTask As Object
        Dim scheduleHandle As Object = CreateObject("VSSSCHEDULEMGR.JobScheduler", "")
        Dim scheduleObj As Object
        If Err.Number <> 0 Then
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ModuleName, "SetTaskScheduleDetails() - object creation for scheduler component", Err.Description)
        Else
            Err.Clear()
            Dim dateValue As String
            Dim val4 As Long
            Dim val1, val2, val3 As Object
            Dim val5 As Long
            scheduleHandle.ScheduleHandle = "VSSSCHEDULEMGRLIB_1286"
            ' A failure to add the job is logged, and nothing further is set or saved.
            scheduleHandle.AddTask(newTaskName)
            If Err.Number <> 0 Then
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ModuleName, "SetTaskScheduleDetails() - adding scheduled task", Err.Description)
            Else
                scheduleTask = scheduleHandle.EditTask(newTaskName)
                scheduleTask.account = Trim(icmObj.UserName)
                scheduleTask.Password = Trim(icmObj.Password)
                ' The path and the task name are wrapped in double quotes so that spaces keep each
                ' as one argument; for example, task Weekly Sales is passed as "Weekly Sales".
                scheduleTask.ApplicationName = """" & taskRunnerPath & """"
                scheduleTask.Parameters = """" & Trim(newTaskName) & """"
                Err.Clear()
                scheduleObj = scheduleTask.EditSchedule(1)
                ' Reverse of the read mapping: type 0 uses Action as the day interval; 1 uses
                ' Action and Target for the week info; 2 passes Action and Trigger to the
                ' monthly-date setter; 3 passes TimeoutTicks, IntervalTicks and Trigger to the
                ' monthly day-of-week setter; 4 to 6 set only the type; 7 also sets the idle time
                ' from Action and Target.
                Select Case icmObj.StartTicks
                    Case 0
                        scheduleObj.SetDaysInterval(icmObj.Action)
                        val2 = icmObj.Action
                    Case 1
                        scheduleObj.SetWeekInfo(icmObj.Action, icmObj.Target)
                        val2 = icmObj.Action
                        val1 = icmObj.Target
                    Case 2
                        val4 = icmObj.Action
                        val1 = icmObj.Trigger
                        scheduleObj.SetMonthlyDateInfo(val4, val1)
                    Case 3
                        val4 = icmObj.TimeoutTicks
                        val5 = icmObj.IntervalTicks
                        val3 = icmObj.Trigger
                        scheduleObj.SetMonthlyDOWInfo(val4, val5, val3)
                    Case 4
                        scheduleObj.ScheduleType = 4
                    Case 5
                        scheduleObj.ScheduleType = 5
                    Case 6
                        scheduleObj.ScheduleType = 6
                    Case 7
                        scheduleObj.ScheduleType = 7
                        val4 = icmObj.Action
                        scheduleTask.SetTaskIdleTime(val4, icmObj.Target)
                End Select

                ' For types 0 to 4 the start date and time are set, the time after conversion by
                ' DateFieldHelper.ConvertTimeStamp. The end date is set only when IsPrompted is
                ' True and is cleared otherwise. Repeat uses Tag, Owner and RetryCount when
                ' IsHidden is True and 0, 0, 0 otherwise.
                Select Case icmObj.StartTicks
                    Case 0, 1, 2, 3, 4
                        dateValue = icmObj.Arguments
                        scheduleObj.StartDate = dateValue
                        dateValue = icmObj.Domain
                        scheduleObj.StartTime = AppCore.DateFieldHelper.ConvertTimeStamp(dateValue)
                        If icmObj.IsPrompted Then
                            dateValue = icmObj.Description
                            scheduleObj.EndDate = dateValue
                        Else
                            scheduleObj.EndDate = ""
                        End If
                        If icmObj.IsHidden Then
                            scheduleObj.SetRepeatTask(icmObj.Tag, icmObj.Owner, icmObj.RetryCount)
                            val2 = icmObj.Tag
                            val1 = icmObj.Owner
                            val4 = icmObj.RetryCount
                            scheduleObj.SetRepeatTask(val2, val1, val4)
                        Else
                            scheduleObj.SetRepeatTask(0, 0, 0)
                        End If
                End Select

                'commit the changes
                On Error Resume Next
                Err.Clear()
                ' The job is kept only when SaveTask succeeds, and Err is cleared just before so
                ' the check reflects only the save.
                scheduleHandle.SaveTask()
                ' On a failed save the user sees the scheduler's error text with the product name
                ' as caption, the references are released, and the method ends early. The account
                ' is cleared only on the in-memory object, which is not saved again.
                If Err.Number <> 0 Then
                    Dim msg As String
                    msg = "The task may not run because the account information could not be set." & vbCrLf & "The specific error is:" & vbCrLf & Err.Description & vbCrLf
                    MessageBox.Show(msg, AppCore.AppEnvironment.AppInfo().ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                    scheduleTask.Account = ""
                    scheduleHandle = Nothing
                    scheduleTask = Nothing
                    scheduleObj = Nothing
                    Exit Function
                End If
            End If
        End If
        scheduleHandle = Nothing
        scheduleTask = Nothing
        scheduleObj = Nothing
    End Function

    ''' <summary>
    ''' Deletes everything stored for a task. Its rows are removed from TaskProperties.xml,
    ''' ReportSettings.xml and ReportExportSettings.xml in that order, then its history databases
    ''' are dropped and its TaskHistory folder is deleted. It returns True when at least one of the
    ''' three files existed and was rewritten, even if no row matched. Any error jumps to
    ''' ErrHandler, which shows the message and returns False; steps already finished are not
    ''' undone.
    ''' </summary>
    Public Function DeleteTaskSettings(ByRef taskname As String) As Boolean
        On Error GoTo ErrHandler
        Dim dtTaskExportSettings, dtTaskHistory, dtTaskSettings, dtReportSettings As DataTable
        Dim dsTaskSettings As DataSet
        DeleteTaskSettings = False
        dsTaskSettings = New DataSet
        dtTaskSettings = New DataTable("TaskProperties")
        dtTaskExportSettings = New DataTable("ReportExportSettings")
        dtReportSettings = New DataTable("ReportSettings")
        dtTaskHistory = New DataTable("TaskHistory")
        Dim taskHistoryPath As String = ""
        Dim taskPropertiesPath As String = ""
        Dim taskExportSettingsPath As String
        Dim reportSettingsPath As String = ""
        taskExportSettingsPath = ""
        ' Path.Combine joins the root with the relative paths, so the root can be given with or
        ' without a trailing backslash.
        taskPropertiesPath = IO.Path.Combine(AppCore.AppEnvironment.LocalRootFolderPath, "ARKSPSettings\TaskProperties.xml")
        reportSettingsPath = IO.Path.Combine(AppCore.AppEnvironment.LocalRootFolderPath, "ARKSPSettings\ReportSettings.xml")
        taskExportSettingsPath = IO.Path.Combine(AppCore.AppEnvironment.LocalRootFolderPath, "ARKSPSettings\ReportExportSettings.xml")
        taskHistoryPath = IO.Path.Combine(AppCore.AppEnvironment.LocalRootFolderPath, "ARKSPSettings\TaskHistory\" & taskname)
        dsTaskSettings = New DataSet
        dsTaskSettings.Tables.Add(dtTaskSettings)
        Dim taskRow, reportRow, exportRow As DataRow
        'For delete taskname from TaskProperties XML Settings
        If File.Exists(taskPropertiesPath) Then
            AppCore.ReportCatalog.GetTaskPropertiesTableStructure(dtTaskSettings)
            dsTaskSettings.ReadXml(taskPropertiesPath)
            dtTaskSettings = dsTaskSettings.Tables("TaskProperties")
            ' Select gives an array apart from the table's row collection, so removing the matched
            ' rows inside the loop is allowed.
            For Each taskRow In dtTaskSettings.Select("[Task Name] = '" & Replace(taskname, "'", "''") & "'")
                dtTaskSettings.Rows.Remove(taskRow)
            Next
            dsTaskSettings.Tables(0).WriteXml(taskPropertiesPath)
            dtTaskSettings = Nothing
            dsTaskSettings = Nothing
            DeleteTaskSettings = True
        End If

        'For delete taskname from ReportSettings XML Settings
        dsTaskSettings = New DataSet
        ' Each file gets a new DataSet holding only its own table, because the write uses
        ' Tables(0) and must not pick up another file's table.
        dsTaskSettings.Tables.Add(dtReportSettings)
        If File.Exists(reportSettingsPath) Then
            AppCore.ReportCatalog.GetReportSettingsStructure(dtReportSettings)
            dsTaskSettings.ReadXml(reportSettingsPath)
            dtReportSettings = dsTaskSettings.Tables("ReportSettings")
            For Each reportRow In dtReportSettings.Select("[Task Name] = '" & Replace(taskname, "'", "''") & "'")
                dtReportSettings.Rows.Remove(reportRow)
            Next
            dsTaskSettings.Tables(0).WriteXml(reportSettingsPath)
            dtReportSettings = Nothing
            dsTaskSettings = Nothing
            DeleteTaskSettings = True
        End If

        'For delete taskname from ReportExportSettings XML Settings
        dsTaskSettings = New DataSet
        dsTaskSettings.Tables.Add(dtTaskExportSettings)
        If File.Exists(taskExportSettingsPath) Then
            AppCore.ReportCatalog.GetReportExportSettingsStructure(dtTaskExportSettings)
            dsTaskSettings.ReadXml(taskExportSettingsPath)
            dtTaskExportSettings = dsTaskSettings.Tables("ReportExportSettings")
            For Each exportRow In dtTaskExportSettings.Select("[Task Name] = '" & Replace(taskname, "'", "''") & "'")
                dtTaskExportSettings.Rows.Remove(exportRow)
            Next
            dsTaskSettings.Tables(0).WriteXml(taskExportSettingsPath)
            dtTaskExportSettings = Nothing
            dsTaskSettings = Nothing
            DeleteTaskSettings = True
        End If

        '****task history folder 
        ' An empty task name would make this the whole TaskHistory folder, so it is left alone.
        If taskname <> "" AndAlso Directory.Exists(taskHistoryPath) Then
            'To Check PR datases are exist or not
            CheckAndDeletePRDatabases2(taskHistoryPath)
            ' Recursive delete removes the task's history subfolders and files. A failure here
            ' still goes to ErrHandler and returns False, even though the XML rows are already
            ' gone.
            Directory.Delete(taskHistoryPath, True)
        End If

        Exit Function
ErrHandler:
        ' Errors are shown to the user in a message box instead of being logged, captioned with
        ' ApplicationTitle.
        MsgBox(Err.Description, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, ApplicationTitle)
        Return False
    End Function

    ''' <summary>
    ''' Looks one level down under a task's history folder. In each subfolder that has a
    ''' TaskHistory.xml, it reads the Database Name from the first row, and when that name is
    ''' non-empty and the database exists, it deletes the database and logs the deletion. An error
    ''' in one subfolder is logged with the file path and the loop goes on to the next. An empty or
    ''' null path only writes a log entry.
    ''' </summary>
    Public Sub CheckAndDeletePRDatabases2(ByVal taskHistoryPath As String)
        Dim databaseName As String
        Dim TaskHistoryFilePath As String = ""
        databaseName = ""
        Dim folderName As String
        Try
            If Not String.IsNullOrEmpty(taskHistoryPath) Then
                For Each folderName In Directory.GetDirectories(taskHistoryPath)
                    ' The path is reset first, so the log entry for a failed subfolder names that
                    ' subfolder's file and not the previous one.
                    TaskHistoryFilePath = ""
                    Try
                        TaskHistoryFilePath = Path.Combine(folderName, "TaskHistory.xml")
                        If (File.Exists(TaskHistoryFilePath)) Then
                            Using tasksDS As New DataSet
                                Dim tasksDT As DataTable
                                Dim rowData As DataRow
                                tasksDT = New DataTable("TaskHistory")
                                ' As in GetTasksFromDB2, the structured table is not added to the
                                ' DataSet, so the read infers its tables from the file.
                                AppCore.ReportCatalog.GetTaskHistoryTableStructure(tasksDT)
                                tasksDS.ReadXml(TaskHistoryFilePath)
                                tasksDT = tasksDS.Tables("TaskHistory")
                                If Not tasksDT Is Nothing Then
                                    rowData = Nothing
                                    databaseName = ""
                                    ' Only the first history row is read. A table with no rows
                                    ' makes this index throw, and that subfolder is then logged
                                    ' and skipped.
                                    rowData = tasksDT.Rows(0)
                                    If Not IsDBNull(rowData("Database Name")) Then
                                        databaseName = rowData("Database Name")
                                    End If
                                    ' AndAlso stops at the first False: DeleteDatabase is called
                                    ' only for a non-empty name that DatabaseExists confirms, and
                                    ' the log entry is written only when the delete returns True.
                                    If databaseName <> "" AndAlso AppCore.SqlDatabaseHelper.DatabaseExists(databaseName, False, "") AndAlso AppCore.SqlDatabaseHelper.DeleteDatabase(databaseName, False, "") Then
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog("Task Manager", "CheckAndDeletePRDatabases()", "Database " & databaseName & " deleted ")
                                    End If
                                    rowData = Nothing
                                    tasksDT.Dispose()
                                    tasksDT = Nothing
                                End If
                            End Using
                        End If
                    Catch ex As Exception
                        ' The per-folder handler keeps one unreadable history file from stopping
                        ' the databases of the remaining subfolders from being dropped.
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("Task Manager", "CheckAndDeletePRDatabases()", "TaskHistoryFilePath: " & TaskHistoryFilePath, ex.Message)
                    End Try
                Next
            Else
                ErrorLog.ActiveErrorLogWriter.WriteToLog("Task Manager", "CheckAndDeletePRDatabases()", "TaskHistory.xml file is not available.")
            End If
        Catch excp As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Task Manager", "CheckAndDeletePRDatabases()", excp.Message)
        End Try
    End Sub

End Module
