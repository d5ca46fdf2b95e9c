' The Power Reports task manager's and task editor's members of the application's global state;
' the task files are read and written by 009's DatabaseManager and ReportManager.
<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("Tests")>
Namespace Global.AppGlobals
    Partial Public Class AppInfo
        ''' <summary>The task selected in the task manager (set by SelectTask); the screens read it under the names below.</summary>
        Public Shared interim_report_name As Object = ""
        Public Shared Property TaskName() As Object
            Get
                Return interim_report_name
            End Get
            Set(ByVal value As Object)
                interim_report_name = value
            End Set
        End Property
        Public Shared ReadOnly Property CurrentTaskName() As Object
            Get
                Return interim_report_name
            End Get
        End Property
        ''' <summary>The task whose history the task status and the activity view show; the same task as TaskName.</summary>
        Public Shared Property ActiveTaskName() As Object
            Get
                Return interim_report_name
            End Get
            Set(ByVal value As Object)
                interim_report_name = value
            End Set
        End Property
        Public Shared Property LogErrorTaskName() As String
            Get
                Return CStr(interim_report_name)
            End Get
            Set(ByVal value As String)
                interim_report_name = value
            End Set
        End Property
        Public Shared ReadOnly Property __nd7a56a788dd993b7c6d4a99f() As Object
            Get
                Return interim_report_name
            End Get
        End Property

        Public Shared Function GetTaskNames() As String
            Return ReportWizard.DatabaseManager.GetTasksFromDB2()
        End Function

        ''' <summary>Loads the selected task's reports into the grid, which the task manager and the editor then read.</summary>
        Public Shared Function LoadExistingReportSettings(ByVal grid As DataGridView) As Boolean
            ReportWizard.DatabaseManager.CurrentTaskName = CStr(TaskName)
            Dim loaded As Boolean = ReportWizard.DatabaseManager.GetTaskDetailsFromDB2(grid)
            AppState.ReportSettingsGrid = grid
            AppState.CopyGridRows(grid, AppState.CriteriaGrid)
            Return loaded
        End Function

        Public Shared Function CopyScheduledTask(ByVal source As String, ByVal target As String, ByVal settings As RepeatSettings) As Boolean
            ReportWizard.DatabaseManager.CurrentTaskName = source
            Return ReportWizard.DatabaseManager.CopyTaskSettings(source, target, settings)
        End Function

        Public Shared Function DeleteTaskMarkers(ByVal taskName As String) As Boolean
            Return ReportWizard.DatabaseManager.DeleteTaskSettings(taskName)
        End Function
    End Class

    Partial Public Class AppState
        ''' <summary>The task editor's report rows while a report dialog is open.</summary>
        Public Shared CriteriaGrid As DataGridView = NewReportGrid()
        Public Shared FriendlyFilterCriteriaDetails As Global.ReportDialogs.ReportSelection

        ''' <summary>True while the task editor edits an existing task (set by the task manager's Edit, cleared by New and Delete).</summary>
        Public Shared ReadOnly Property IsLoadTask() As Boolean
            Get
                Return boolIsNotCreateTaskDialog IsNot Nothing AndAlso CBool(boolIsNotCreateTaskDialog)
            End Get
        End Property
        Public Shared ReadOnly Property IsTempTask() As Boolean
            Get
                Return IsLoadTask
            End Get
        End Property

        ''' <summary>Writes the task's properties, reports and delivery settings from ReportGrid.</summary>
        Public Shared Function SaveTask(ByVal taskId As Integer) As Boolean
            Dim name As String = CStr(AppInfo.TaskName)
            ReportWizard.ReportManager.ReportTitle = name
            ReportWizard.ReportManager.ReportGrid = CType(ReportGrid, DataGridView)
            ReportWizard.ReportManager.TaskDetailsWritten = Array.IndexOf(Split(ReportWizard.DatabaseManager.GetTasksFromDB2(), "|"), name) >= 0
            Return ReportWizard.ReportManager.WriteTaskDetailsToDatabase(taskId)
        End Function

        Public Shared Function GetReportFromByReportName(ByVal reportName As String) As String
            Return ReportWizard.ReportManager.GetReportScope(reportName)
        End Function

        ''' <summary>Makes the report of a grid row (or, for a new report, an empty one) the report that the dialogs work on.</summary>
        Public Shared Function GetFriendlyFilterCriteria(ByVal grid As DataGridView, ByVal rowIndex As Integer, ByVal selected As Boolean) As Global.ReportDialogs.ReportSelection
            If selected Then
                ReportWizard.ReportManager.CurrentReport = ReportWizard.ReportManager.ReadReportSettingsFromGrid(grid, rowIndex, True)
            Else
                ReportWizard.ReportManager.CurrentReport = New ReportWizard.ReportSettings()
            End If
            Return New Global.ReportDialogs.ReportSelection()
        End Function

        ''' <summary>Adds the rows of the report that the dialog left (ReportManager.CurrentReport) to the grid.</summary>
        Public Shared Sub FillFilterCriteriaDetails(ByVal details As Global.ReportDialogs.ReportSelection, ByVal grid As DataGridView)
            ReportWizard.ReportManager.LoadReportDetailsIntoTaskGrid2(ReportWizard.ReportManager.CurrentReport, grid)
        End Sub

        ''' <summary>The report that the Edit dialog works on, under the names that the task editor's Edit uses.</summary>
        Public Shared IndexCriteria As Object
        Public Shared Function GetCriteria(ByVal grid As DataGridView, ByVal rowIndex As Integer, ByVal selected As Boolean) As Global.ReportDialogs.ReportSelection
            Return GetFriendlyFilterCriteria(grid, rowIndex, selected)
        End Function
        Public Shared Sub SetCriteria(ByVal details As Global.ReportDialogs.ReportSelection, ByVal grid As DataGridView)
            FillFilterCriteriaDetails(details, grid)
        End Sub
        Public Shared Sub CopyGridView(ByVal source As DataGridView, ByRef target As Object)
            If target Is source Then Return
            If target Is Nothing Then target = NewReportGrid()
            CopyGridRows(source, CType(target, DataGridView))
        End Sub

        ''' <summary>A grid of report rows, with no row for the user to add.</summary>
        Private Shared Function NewReportGrid() As DataGridView
            Dim grid As New DataGridView
            grid.AllowUserToAddRows = False
            Return grid
        End Function

        Public Shared Sub CopyGridRows(ByVal source As DataGridView, ByVal target As DataGridView)
            target.Rows.Clear()
            If target.Columns.Count = 0 Then
                For Each column As DataGridViewColumn In source.Columns
                    target.Columns.Add(column.Name, column.HeaderText)
                Next
            End If
            For Each row As DataGridViewRow In source.Rows
                Dim values(row.Cells.Count - 1) As Object
                For Each cell As DataGridViewCell In row.Cells
                    values(cell.ColumnIndex) = cell.Value
                Next
                target.Rows.Add(values)
            Next
        End Sub
    End Class
End Namespace
