' Sets up a task-manager form and handles its new-task button. The constructor gives its fields
' starting values before the designer builds the controls. A click opens a modal scheduling
' dialog, and an OK result becomes a new task node filled with the dialog's rows.
Imports System.IO
Imports Pelvera.Office.Application.UI

Partial Public Class TaskManagerForm
    Inherits System.Windows.Forms.Form

    Friend WithEvents IconList As System.Windows.Forms.ImageList
    Public WithEvents HistoryGrid As System.Windows.Forms.DataGridView
    Friend WithEvents ContentToolPanel As System.Windows.Forms.ToolStripContentPanel
    Friend WithEvents HistoryActionsLabel As System.Windows.Forms.Label
    Public WithEvents ProgressUpdater As Pelvera.Office.Application.UI.ProcessStatusUpdater

    Private ReadOnly Property TaskHistoryPath() As String
        Get
            ' Path.Combine places a fixed relative folder, ending in an application-info value,
            ' under an application path.
            Return System.IO.Path.Combine(AppPaths.AppPaths.__nee363d17e4e9ed4a6acce666, "ARKSPSettings\TaskHistory\" + AppGlobals.AppInfo.__nd7a56a788dd993b7c6d4a99f)
        End Get
    End Property

    ''' <summary>
    ''' Fields get their values before InitializeComponent, so they are already set when the
    ''' designer code runs.
    ''' </summary>
    Sub New()
        ProgressUpdater = New ProcessStatusUpdater(False)
        _pendingTaskName = ""
        _runAsAccount = ""
        _isHistoryVisible = False
        _historyHasRows = False
        ' CDate parses this text with the current culture. Both the day and the month are 1, so
        ' day-first and month-first formats give the same date.
        LastRun = CDate("1/1/1111")
        Me.InitializeComponent()
    End Sub

    Private Sub OnNewTaskClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NewTaskButton.Click
        Dim objNewTaskDialog As New TaskScheduleForm("New Task", "")
        AppGlobals.AppState.eGFajZ = False
        AppGlobals.AppState.boolIsNotCreateTaskDialog = False
        Try
            Using objNewTaskDialog
                ' These app-state strings are cleared before the dialog is shown, so no value from
                ' an earlier use remains.
                AppGlobals.AppState.__nfd3c1b486ae3826f3cecb5db = ""
                AppGlobals.AppState.__n37deecf46cc1521f7e711df3 = ""
                AppGlobals.AppState.__nf0b0c133a42aea3bb483b034 = ""
                objNewTaskDialog.ShowDialog()
                ' ShowDialog blocks until the dialog closes. Any result other than OK adds
                ' nothing.
                If objNewTaskDialog.DialogResult = Windows.Forms.DialogResult.OK Then
                    AddTaskNode(objNewTaskDialog.TaskNameTextBox.Text)
                    ' The node is added before its rows are loaded. If loading throws, the node
                    ' stays and the error is logged and shown.
                    LoadReportRows(objNewTaskDialog.TaskGrid)
                End If
            End Using
        Catch ex As Exception
            ' Any failure in the dialog or the loading ends here. The message is logged and shown
            ' to the user.
            Pelvera.Office.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskManager", "NewTaskButton_Click()", ex.Message)
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, AppGlobals.AppInfo.MessageBoxTitle)
        End Try
    End Sub
End Class
