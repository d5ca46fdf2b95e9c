' The Power Reports task manager window as the main window's code names it (My.Forms.TaskRunState).
Public Class TaskRunState
    Inherits TaskManagerForm
End Class
Partial Public Class TaskManagerForm
    Public EvalEndDate As Date
    ''' <summary>The end time that a run not yet finished keeps in its history.</summary>
    Public ReadOnly Property DefaultEndTime() As Date
        Get
            Return LastRun
        End Get
    End Property
    Public ReadOnly Property TaskTreeView() As TreeView
        Get
            Return TasksTree
        End Get
    End Property
    Public Function IsProcessRunningNow(ByVal silent As Boolean) As Boolean
        Return IsTaskRunning(silent)
    End Function
    Public Sub UpdateTaskStatusConditionally(ByVal status As String, ByVal startTime As Date, ByVal endTime As String)
        UpdateTaskStatus2(status, startTime, endTime)
    End Sub
    ''' <summary>Deletes the folder of a run's log file; the shared application error log stays.</summary>
    Public Sub DeleteXMLFile(ByVal logFilePath As Object)
        If System.IO.Path.Combine(System.IO.Path.Combine(AppPaths.AppPaths.AppDataPath, "Log"), "ARKSPErrorLog.txt") <> CStr(logFilePath) Then
            DeleteLogDirectory(CStr(logFilePath))
        End If
    End Sub
End Class
